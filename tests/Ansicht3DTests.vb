Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' The 3D view opens from the main menu and builds its scene from the model.
''' </summary>
Public Class Ansicht3DTests

    ''' <summary>
    ''' A project with one building, one point source and one road: 3D › Build › Create makes entities
    ''' for them; with the road selected, Animation moves the camera's target along it, to its corner
    ''' (100, 0) and on to its end (100, 100).
    ''' </summary>
    <Fact>
    Public Sub ViewFromMenuBuildsSceneOfTheModelAndAnimatesAlongARoad()
        Dim F As Form1 = Hauptfenster()
        ' A new random folder under the temp path gives each run its own project file, so no
        ' project from an earlier run is reused.
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Szene.MKS"))
        ' Every layer creation is asserted, so a layer that could not be made stops the test
        ' before shapes are put into it.
        Assert.True(F.CreateNewLayer("PQ", TGIS_ShapeType.Point, Objektarten.Punktquelle, LayerVerwaltung.dBFelder.Punktquelle, LayerVerwaltung.dBFelder.PunktquelleErg))
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        ' The layer is looked up by name and cast to a vector layer; AddPart opens the part that
        ' the following AddPoint calls fill.
        Dim Q As TGIS_Shape = CType(Karte.Get("PQ"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Point)
        Q.AddPart()
        Q.AddPoint(New TGIS_Point(50, 50))
        Assert.True(F.CreateNewLayer("GEB", TGIS_ShapeType.Polygon, Objektarten.Gebäude, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg))
        Dim G As TGIS_Shape = CType(Karte.Get("GEB"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Polygon)
        G.AddPart()
        G.AddPoint(New TGIS_Point(0, 0))
        G.AddPoint(New TGIS_Point(20, 0))
        G.AddPoint(New TGIS_Point(20, 20))
        G.AddPoint(New TGIS_Point(0, 20))
        Assert.True(F.CreateNewLayer("STR", TGIS_ShapeType.Arc, Objektarten.Strasse, LayerVerwaltung.dBFelder.Strasse, LayerVerwaltung.dBFelder.StrasseErg))
        ' The road runs from (0, 0) to its corner (100, 0) and on to its end (100, 100); these two
        ' points are the camera targets that the last assertions look for.
        Dim S As TGIS_Shape = CType(Karte.Get("STR"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Arc)
        S.AddPart()
        S.AddPoint(New TGIS_Point(0, 0))
        S.AddPoint(New TGIS_Point(100, 0))
        S.AddPoint(New TGIS_Point(100, 100))
        Assert.True(F.CreateNewLayer("NUT", TGIS_ShapeType.Polygon, Objektarten.Nutzung, LayerVerwaltung.dBFelder.Nutzung, LayerVerwaltung.dBFelder.NutzungErg))
        ' Two 10 × 10 land-use squares, at x 30 to 40 and 60 to 70, both with y 30 to 40, lie
        ' clear of the building and the road.
        For Each x0 As Integer In {30, 60}
            Dim N As TGIS_Shape = CType(Karte.Get("NUT"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Polygon)
            N.AddPart()
            N.AddPoint(New TGIS_Point(x0, 30)) : N.AddPoint(New TGIS_Point(x0 + 10, 30)) : N.AddPoint(New TGIS_Point(x0 + 10, 40)) : N.AddPoint(New TGIS_Point(x0, 40))
        Next

        ' The top-level menu is found by its name; First throws if it is missing, and the click
        ' must open the 3D view that the next line takes from the open forms.
        Dim Menue As ToolStripMenuItem = F.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).First(Function(m) m.Name = "DToolStripMenuItem1")
        Menue.PerformClick()
        Dim Ansicht As Ansicht3D_v6 = Application.OpenForms.OfType(Of Ansicht3D_v6).First()
        ' This query is evaluated anew each time it is used, so it serves both the build item here
        ' and the Animation item further down.
        Dim Punkte As IEnumerable(Of ToolStripMenuItem) = Steuerelement(Of MenuStrip)(Ansicht, "MenuStrip1").Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem))
        Punkte.First(Function(m) m.Name = "ToolStripMenuItem1").PerformClick()
        Dim Szene As devDept.Eyeshot.ViewportLayout = Steuerelement(Of Control)(Ansicht, "SingleViewportLayout2")
        ' The results are read into locals while the view is open; the assertions run only after
        ' both forms are closed, so a failing assertion still leaves no window open.
        Dim Anzahl As Integer = Szene.Entities.Count
        ' Entities without EntityData are skipped; for each land-use mesh the Z of its first
        ' vertex is taken as its height.
        Dim Nutzung As List(Of Double) = Szene.Entities.Where(Function(E) E.EntityData IsNot Nothing AndAlso E.EntityData.Typ = Objektarten.Nutzung).Select(Function(E) CType(E, devDept.Eyeshot.Entities.Mesh).Vertices(0).Z).ToList
        ' Selecting the road by its ID gives Animation the road to follow.
        Ansicht.SelectTabelle(Objektarten.Strasse, Szene.Entities.First(Function(E) E.EntityData IsNot Nothing AndAlso E.EntityData.Typ = Objektarten.Strasse).EntityData.ID)
        Dim Ziele As New List(Of String)
        ' Each repaint records the camera target as "X Y"; whole-number doubles such as 100 print
        ' without a decimal separator, so the text matches "100 0" in any culture.
        AddHandler Szene.Paint, Sub() Ziele.Add(Szene.Camera.Target.X & " " & Szene.Camera.Target.Y)
        Punkte.First(Function(m) m.Name = "AnimationToolStripMenuItem").PerformClick()
        Ansicht.Close()
        F.Close()

        ' One building, one point source and one road give at least three entities.
        Assert.True(Anzahl >= 3, "Entities: " & Anzahl)
        ' Two land-use areas on flat ground lie at the same height.
        Assert.Equal(2, Nutzung.Count)
        Assert.Equal(Nutzung(0), Nutzung(1))
        Assert.Contains("100 0", Ziele)
        Assert.Contains("100 100", Ziele)
    End Sub

    ''' <summary>
    ''' A receiver whose 3D settings give a radius (RAD=3) is drawn as the dodecahedron of that radius.
    ''' </summary>
    <Fact>
    Public Sub ReceiverTakesTheRadiusOfIts3DSettings()
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Radius.MKS"))
        Assert.True(F.CreateNewLayer("IP", TGIS_ShapeType.Point, Objektarten.Immissionspunkte, LayerVerwaltung.dBFelder.Immissionspunkt, LayerVerwaltung.dBFelder.ImmissionspunktErg))
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Dim P As TGIS_Shape = CType(Karte.Get("IP"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Point)
        P.AddPart()
        P.AddPoint(New TGIS_Point(10, 10))
        P.SetField("VALUES_3D", "RAD=3")

        F.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).First(Function(m) m.Name = "DToolStripMenuItem1").PerformClick()
        Dim Ansicht As Ansicht3D_v6 = Application.OpenForms.OfType(Of Ansicht3D_v6).First()
        ' The timer from Antworten runs only around the build click and is stopped right after it.
        Dim Fehler As Timer = Antworten(MsgBoxResult.Ok)
        Steuerelement(Of MenuStrip)(Ansicht, "MenuStrip1").Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(m) m.Name = "ToolStripMenuItem1").PerformClick()
        Fehler.Stop()
        Dim Szene As devDept.Eyeshot.ViewportLayout = Steuerelement(Of Control)(Ansicht, "SingleViewportLayout2")
        ' FirstOrDefault gives Nothing when no receiver mesh exists, and Assert.NotNull reports
        ' that once the forms are closed.
        Dim Punkt As devDept.Eyeshot.Entities.Mesh = Szene.Entities.OfType(Of devDept.Eyeshot.Entities.Mesh).FirstOrDefault(Function(E) E.EntityData IsNot Nothing AndAlso E.EntityData.Typ = Objektarten.Immissionspunkte)
        Ansicht.Close()
        F.Close()

        ' The 108-point array is filled with the dodecahedron of radius 3 as a reference shape.
        Dim Form(107) As devDept.Geometry.Point3D
        Draw.DodekaederFeld(3, Form)
        Assert.NotNull(Punkt)
        ' Both sides are widths in X (maximum minus minimum), so the receiver's position at (10,
        ' 10) drops out and only the size set by RAD=3 is compared, to six decimal places.
        Assert.Equal(Form.Max(Function(V) V.X) - Form.Min(Function(V) V.X), Punkt.Vertices.Max(Function(V) V.X) - Punkt.Vertices.Min(Function(V) V.X), 6)
    End Sub

    ''' <summary>
    ''' The ground triangulation of a ground area 40 × 30 gives one flat mesh over the whole area, at the
    ''' height of the land-use areas (0.5 above the ground).
    ''' </summary>
    <Fact>
    Public Sub GroundTriangulationCoversTheGroundAreaAtLandUseHeight()
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Boden.MKS"))
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Assert.True(F.CreateNewLayer("BOD", TGIS_ShapeType.Polygon, Objektarten.Bodeneigenschaften, LayerVerwaltung.dBFelder.Bodeneigenschaften, LayerVerwaltung.dBFelder.BodeneigenschaftenErg))
        Dim B As TGIS_Shape = CType(Karte.Get("BOD"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Polygon)
        B.AddPart()
        ' The ground area is 40 × 30, so its area is 1200.
        B.AddPoint(New TGIS_Point(0, 0)) : B.AddPoint(New TGIS_Point(40, 0)) : B.AddPoint(New TGIS_Point(40, 30)) : B.AddPoint(New TGIS_Point(0, 30))
        Assert.True(F.CreateNewLayer("NUT", TGIS_ShapeType.Polygon, Objektarten.Nutzung, LayerVerwaltung.dBFelder.Nutzung, LayerVerwaltung.dBFelder.NutzungErg))
        Dim N As TGIS_Shape = CType(Karte.Get("NUT"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Polygon)
        N.AddPart()
        ' This land-use square lies outside the ground area; only its height is used below.
        N.AddPoint(New TGIS_Point(50, 0)) : N.AddPoint(New TGIS_Point(60, 0)) : N.AddPoint(New TGIS_Point(60, 10)) : N.AddPoint(New TGIS_Point(50, 10))

        F.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).First(Function(m) m.Name = "DToolStripMenuItem1").PerformClick()
        Dim Ansicht As Ansicht3D_v6 = Application.OpenForms.OfType(Of Ansicht3D_v6).First()
        Steuerelement(Of MenuStrip)(Ansicht, "MenuStrip1").Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(m) m.Name = "ToolStripMenuItem1").PerformClick()
        Dim Szene As devDept.Eyeshot.SingleViewportLayout = Steuerelement(Of devDept.Eyeshot.SingleViewportLayout)(Ansicht, "SingleViewportLayout2")
        ' Record.Exception catches whatever the triangulation throws, so the forms are closed
        ' before Assert.Null checks it.
        Dim Fehler As Exception = Record.Exception(Sub() Draw.MachGround3D_Triang(Szene))
        Dim Netze As List(Of devDept.Eyeshot.Entities.Mesh) = Szene.Entities.OfType(Of devDept.Eyeshot.Entities.Mesh).Where(Function(E) E.EntityData IsNot Nothing).ToList
        Ansicht.Close()
        F.Close()

        Assert.Null(Fehler)
        ' Single requires exactly one ground mesh.
        Dim Boden As devDept.Eyeshot.Entities.Mesh = Netze.Single(Function(E) E.EntityData.Typ = Objektarten.Gelände)
        Dim V As devDept.Geometry.Point3D() = Boden.Vertices
        ' Each triangle's area is half the absolute cross product of two edge vectors; for
        ' example, (0, 0), (40, 0), (40, 30) gives |40·30 − 40·0| / 2 = 600, and two such
        ' triangles add up to 1200 = 40 × 30.
        Assert.Equal(1200.0, Boden.Triangles.Sum(Function(T) Math.Abs((V(T.V2).X - V(T.V1).X) * (V(T.V3).Y - V(T.V1).Y) - (V(T.V3).X - V(T.V1).X) * (V(T.V2).Y - V(T.V1).Y)) / 2), 6)
        Dim Höhe As Double = Netze.Single(Function(E) E.EntityData.Typ = Objektarten.Nutzung).Vertices(0).Z
        ' Every ground vertex must sit at the land-use height, so the mesh is flat.
        Assert.All(V, Sub(P) Assert.Equal(Höhe, P.Z))
    End Sub

End Class
