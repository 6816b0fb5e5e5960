Imports System.Reflection
Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' Objects are digitised with the tool bar's buttons and clicks on the map; Undo takes
''' the last one back.
''' </summary>
Public Class DigitalisierenTests

    ''' <summary>
    ''' A mouse event on the map as the viewer raises it (Down, Move).
    ''' </summary>
    Private Shared Sub Maus(ByVal Karte As Control, ByVal Art As String, ByVal Taste As MouseButtons, ByVal X As Integer, ByVal Y As Integer)
        GetType(Control).GetMethod("OnMouse" & Art, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Karte, {New MouseEventArgs(Taste, 1, X, Y, 0)})
    End Sub

    ''' <summary>
    ''' The control that has the keyboard focus, where the message loop hands a pressed key.
    ''' </summary>
    Private Shared Function Fokus(ByVal C As Control) As Control
        If C.Focused Then Return C
        Return C.Controls.Cast(Of Control).Select(Function(K) Fokus(K)).FirstOrDefault(Function(K) K IsNot Nothing)
    End Function

    ''' <summary>
    ''' A new project with a building layer, on which a triangle is drawn with the polygon tool:
    ''' three clicks (the cursor moved to each first) and a right click to end.
    ''' </summary>
    Private Shared Function Dreieck_digitalisiert(ByRef Layer As TGIS_LayerVector) As Form1
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Test.MKS"))
        Assert.True(F.CreateNewLayer("GB", TGIS_ShapeType.Polygon, Objektarten.Gebäude, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg))
        F.ALayerName = "GB"
        Steuerelement(Of ToolStrip)(F, "ToolStrip1").Items("BtnPolygon").PerformClick()
        Dim Karte As Control = Steuerelement(Of Control)(F, "GIS")
        For Each P As Drawing.Point In {New Drawing.Point(100, 100), New Drawing.Point(200, 100), New Drawing.Point(100, 200)}
            Maus(Karte, "Move", MouseButtons.None, P.X, P.Y)
            Maus(Karte, "Down", MouseButtons.Left, P.X, P.Y)
        Next
        Maus(Karte, "Move", MouseButtons.None, 150, 150)
        Maus(Karte, "Down", MouseButtons.Right, 150, 150)
        Layer = CType(CType(Karte, TatukGIS.NDK.WinForms.TGIS_ViewerWnd).Get("GB"), TGIS_LayerVector)
        Return F
    End Function

    <Fact>
    Public Sub PolygonToolDigitisesTheClickedCorners()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Dreieck_digitalisiert(Layer)
        Dim Zoom As Double = CType(Steuerelement(Of Control)(F, "GIS"), TatukGIS.NDK.WinForms.TGIS_ViewerWnd).Zoom
        Dim Objekte As List(Of TGIS_Shape) = Layer.Loop().Cast(Of TGIS_Shape).ToList
        F.Close()

        Assert.Single(Objekte)
        Assert.Equal(100 * 100 / 2 / Zoom / Zoom, Objekte(0).Area, 6)
        Assert.Equal(4, Objekte(0).GetPartSize(0))
    End Sub

    <Fact>
    Public Sub UndoRemovesTheDigitisedPolygon()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Dreieck_digitalisiert(Layer)
        Steuerelement(Of ToolStrip)(F, "ToolStrip2").Items("BtnUndo").PerformClick()
        Dim Shp As TGIS_Shape = Layer.FindFirst(Layer.Extent, "", Nothing, "", True)
        F.Close()

        Assert.Null(Shp)
    End Sub

    ''' <summary>
    ''' Edit > Copy takes the digitised (selected) polygon, Paste adds it again.
    ''' </summary>
    <Fact>
    Public Sub CopyAndPasteDuplicateTheSelectedPolygon()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Dreieck_digitalisiert(Layer)
        Dim Bearbeiten As ToolStripMenuItem = CType(Steuerelement(Of MenuStrip)(F, "MenuStrip1").Items("EditToolStripMenuItem"), ToolStripMenuItem)
        Bearbeiten.DropDownItems("CopyToolStripMenuItem").PerformClick()
        Bearbeiten.DropDownItems("PasteToolStripMenuItem").PerformClick()
        Dim Objekte As List(Of TGIS_Shape) = Layer.Loop().Cast(Of TGIS_Shape).ToList
        F.Close()

        Assert.Equal(2, Objekte.Count)
        Assert.Equal(Objekte(0).ExportToWKT, Objekte(1).ExportToWKT)
    End Sub

    ''' <summary>
    ''' Edit > Paste as polygon: two copied lines meeting at both ends, the second with corners of its
    ''' own and drawn either way round, give one closed outline through all their corners.
    ''' </summary>
    <Fact>
    Public Sub PasteAsPolygonJoinsCopiedLinesIntoOneOutline()
        Dim Dach As TGIS_Point() = {New TGIS_Point(100, 100), New TGIS_Point(50, 150), New TGIS_Point(0, 100), New TGIS_Point(0, 0)}
        For Each Zweite As TGIS_Point() In {Dach, Enumerable.Reverse(Dach).ToArray()}
            Dim F As Form1 = Hauptfenster()
            F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Test.MKS"))
            Assert.True(F.CreateNewLayer("L", TGIS_ShapeType.Arc, Objektarten.Schallschirme, LayerVerwaltung.dBFelder.Schallschirm, LayerVerwaltung.dBFelder.SchallschirmErg))
            Assert.True(F.CreateNewLayer("GB", TGIS_ShapeType.Polygon, Objektarten.Gebäude, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg))
            Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
            Dim Liste As ToolStripComboBox = CType(GetType(Form1).GetProperty("cmbShpId", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripComboBox)
            F.SetInfo("L", -1)
            Liste.Items.Add("All")
            For Each Linie As TGIS_Point() In {New TGIS_Point() {New TGIS_Point(0, 0), New TGIS_Point(100, 0), New TGIS_Point(100, 100)}, Zweite}
                Dim Shp As TGIS_Shape = CType(Karte.Get("L"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Arc)
                Shp.AddPart()
                For Each P As TGIS_Point In Linie
                    Shp.AddPoint(P)
                Next
                Liste.Items.Add(Shp.Uid)
            Next
            Liste.SelectedIndex = 0
            F.ALayerName = "GB"
            Dim Bearbeiten As ToolStripMenuItem = CType(Steuerelement(Of MenuStrip)(F, "MenuStrip1").Items("EditToolStripMenuItem"), ToolStripMenuItem)
            Bearbeiten.DropDownItems("CopyToolStripMenuItem").PerformClick()
            Bearbeiten.DropDownItems("PasteAsPolygonToolStripMenuItem").PerformClick()
            Dim Objekte As List(Of TGIS_Shape) = CType(Karte.Get("GB"), TGIS_LayerVector).Loop().Cast(Of TGIS_Shape).ToList
            F.Close()

            Assert.Single(Objekte)
            Assert.Equal(6, Objekte(0).GetPartSize(0))
            Assert.Equal(12500, Objekte(0).Area, 6)
        Next
    End Sub

    ''' <summary>
    ''' Edit geometry: the first corner of the digitised polygon is dragged 20 pixels left and OK
    ''' keeps it there.
    ''' </summary>
    <Fact>
    Public Sub VertexDraggedInEditGeometryMovesTheCorner()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Dreieck_digitalisiert(Layer)
        Dim Werkzeuge As ToolStrip = Steuerelement(Of ToolStrip)(F, "ToolStrip1")
        Dim Karte As Control = Steuerelement(Of Control)(F, "GIS")
        Dim Ziel As TGIS_Point = F.GetKoords(80, 100)
        Werkzeuge.Items("btnEditShp").PerformClick()
        Maus(Karte, "Down", MouseButtons.Left, 101, 99)
        Maus(Karte, "Move", MouseButtons.Left, 80, 100)
        Maus(Karte, "Up", MouseButtons.Left, 80, 100)
        Werkzeuge.Items("BtnEditOK").PerformClick()
        Dim Ecke As TGIS_Point = Layer.FindFirst(Layer.Extent, "", Nothing, "", True).GetPoint(0, 0)
        F.Close()

        Assert.Equal(Ziel.X, Ecke.X, 6)
        Assert.Equal(Ziel.Y, Ecke.Y, 6)
    End Sub

    ''' <summary>
    ''' A point source clicked near the selected building snaps to 0.1 off its edge, and the layer
    ''' holds it once.
    ''' </summary>
    <Fact>
    Public Sub PointSourceNearSelectedBuildingSnapsToItsEdge()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Dreieck_digitalisiert(Layer)
        Assert.True(F.CreateNewLayer("PQ", TGIS_ShapeType.Point, Objektarten.Punktquelle, LayerVerwaltung.dBFelder.Punktquelle, LayerVerwaltung.dBFelder.PunktquelleErg))
        Dim Karte As Control = Steuerelement(Of Control)(F, "GIS")
        Dim Punkte As TGIS_LayerVector = CType(CType(Karte, TatukGIS.NDK.WinForms.TGIS_ViewerWnd).Get("PQ"), TGIS_LayerVector)
        Steuerelement(Of ToolStrip)(F, "ToolStrip1").Items("BtnPoint").PerformClick()
        Maus(Karte, "Down", MouseButtons.Left, 150, 95)
        Dim Objekte As List(Of TGIS_Shape) = Punkte.Loop().Cast(Of TGIS_Shape).ToList
        Dim Kante As Double = Layer.FindFirst(Layer.Extent, "", Nothing, "", True).Extent.YMax
        F.Close()

        Assert.Single(Objekte)
        Assert.Equal(Kante + 0.1, Objekte(0).GetPoint(0, 0).Y, 6)
    End Sub

    ''' <summary>A line source's vertex clicked near the selected building snaps to 0.1 off its edge as well.</summary>
    <Fact>
    Public Sub LineSourceVertexNearSelectedBuildingSnapsToItsEdge()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Dreieck_digitalisiert(Layer)
        Assert.True(F.CreateNewLayer("LQ", TGIS_ShapeType.Arc, Objektarten.Linienquelle, LayerVerwaltung.dBFelder.Linienquelle, LayerVerwaltung.dBFelder.LinienquelleErg))
        Dim Karte As Control = Steuerelement(Of Control)(F, "GIS")
        Steuerelement(Of ToolStrip)(F, "ToolStrip1").Items("BtnLine").PerformClick()
        For Each P As Drawing.Point In {New Drawing.Point(300, 300), New Drawing.Point(150, 95)}
            Maus(Karte, "Move", MouseButtons.None, P.X, P.Y)
            Maus(Karte, "Down", MouseButtons.Left, P.X, P.Y)
        Next
        Maus(Karte, "Down", MouseButtons.Right, 150, 95)
        Dim Linie As TGIS_Shape = CType(CType(Karte, TatukGIS.NDK.WinForms.TGIS_ViewerWnd).Get("LQ"), TGIS_LayerVector).FindFirst()
        Dim Kante As Double = Layer.FindFirst().Extent.YMax
        F.Close()

        Assert.Equal(Kante + 0.1, Linie.GetPoint(0, 1).Y, 6)
    End Sub

    ''' <summary>
    ''' Create buffer around the selected polygon (default distance 50 m): the buffer lands in the
    ''' Selection layer, made anew when it is missing, and covers the polygon.
    ''' </summary>
    <Fact>
    Public Sub BufferAroundSelectedPolygonGoesToSelectionLayer()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Dreieck_digitalisiert(Layer)
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = CType(Steuerelement(Of Control)(F, "GIS"), TatukGIS.NDK.WinForms.TGIS_ViewerWnd)
        Karte.Delete("Selection")
        Bedienen(Of Form)(Sub(Eingabe) Eingabe.AcceptButton.PerformClick())
        CType(GetType(Form1).GetProperty("CreateBufferToolStripMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripMenuItem).PerformClick()
        Dim Auswahl As TGIS_LayerVector = CType(Karte.Get("Selection"), TGIS_LayerVector)
        Dim Puffer As TGIS_Shape = Auswahl.FindFirst(Auswahl.Extent, "", Nothing, "", True)
        Dim Dreieck As TGIS_Shape = Layer.FindFirst(Layer.Extent, "", Nothing, "", True)
        F.Close()

        Assert.True(Dreieck.IsInsidePolygon(Puffer))
        Assert.True(Puffer.Area > Dreieck.Area + 50 * Dreieck.Length)
    End Sub

    ''' <summary>
    ''' Select by polygon (ToolStripButton28): a triangle drawn around the digitised polygon selects it.
    ''' Escape, pressed where the keys go once the map has been clicked, ends a begun one: the next
    ''' click adds no corner. After a map click, an arrow key pans by a fifth of the view and the
    ''' map keeps the keys (+ zooms in next).
    ''' </summary>
    <Fact>
    Public Sub SelectionPolygonSelectsTheShapeInside()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Dreieck_digitalisiert(Layer)
        Dim Karte As Control = Steuerelement(Of Control)(F, "GIS")
        Layer.DeselectAll()
        Steuerelement(Of ToolStrip)(F, "ToolStrip1").Items("ToolStripButton28").PerformClick()
        For Each P As Drawing.Point In {New Drawing.Point(50, 50), New Drawing.Point(300, 50), New Drawing.Point(50, 300)}
            Maus(Karte, "Move", MouseButtons.None, P.X, P.Y)
            Maus(Karte, "Down", MouseButtons.Left, P.X, P.Y)
        Next
        Maus(Karte, "Down", MouseButtons.Right, 150, 150)
        Dim Gewählt As Boolean = Layer.FindFirst(Layer.Extent, "", Nothing, "", True).IsSelected
        Steuerelement(Of ToolStrip)(F, "ToolStrip1").Items("ToolStripButton28").PerformClick()
        Maus(Karte, "Down", MouseButtons.Left, 50, 50)
        Druecken(Fokus(F), Keys.Escape)
        Maus(Karte, "Down", MouseButtons.Left, 300, 50)
        Dim Auswahlpolygone As Integer = CType(CType(Karte, TatukGIS.NDK.WinForms.TGIS_ViewerWnd).Get("Selection"), TGIS_LayerVector).Loop().Cast(Of TGIS_Shape).Count
        Dim Vorher As TGIS_Extent = CType(Karte, TatukGIS.NDK.WinForms.TGIS_ViewerWnd).VisibleExtent
        Druecken(Fokus(F), Keys.Left)
        Dim Verschoben As Double = (Vorher.XMin - CType(Karte, TatukGIS.NDK.WinForms.TGIS_ViewerWnd).VisibleExtent.XMin) / (Vorher.XMax - Vorher.XMin)
        Dim Zoom As Double = CType(Karte, TatukGIS.NDK.WinForms.TGIS_ViewerWnd).Zoom
        Druecken(Fokus(F), Keys.Add)
        Dim Vergrößert As Double = CType(Karte, TatukGIS.NDK.WinForms.TGIS_ViewerWnd).Zoom / Zoom
        F.Close()

        Assert.True(Gewählt)
        Assert.Equal(0, Auswahlpolygone)
        Assert.Equal(0.2, Verschoben, 6)
        Assert.Equal(1.5, Vergrößert, 6)
    End Sub

    ''' <summary>
    ''' Select by polygon while a polygon is being digitised: Yes to "abort digitising?" ends it and
    ''' starts the selection polygon; No keeps digitising.
    ''' </summary>
    <Fact>
    Public Sub SelectionPolygonAbortsDigitisingOnYesOnly()
        Dim Ergebnisse As New List(Of String)
        For Each Antwort As MsgBoxResult In {MsgBoxResult.Yes, MsgBoxResult.No}
            Dim F As Form1 = Hauptfenster()
            F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Test.MKS"))
            Assert.True(F.CreateNewLayer("GB", TGIS_ShapeType.Polygon, Objektarten.Gebäude, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg))
            F.ALayerName = "GB"
            Steuerelement(Of ToolStrip)(F, "ToolStrip1").Items("BtnPolygon").PerformClick()
            Dim Karte As Control = Steuerelement(Of Control)(F, "GIS")
            Maus(Karte, "Move", MouseButtons.None, 100, 100)
            Maus(Karte, "Down", MouseButtons.Left, 100, 100)
            Dim Begonnen As Boolean = F.DigAktiv
            Antworten(Antwort)
            Steuerelement(Of ToolStrip)(F, "ToolStrip1").Items("ToolStripButton28").PerformClick()
            Ergebnisse.Add(F.DigAktiv & " " & F.ALayerName)
            F.Escape()
            F.Close()
            Assert.True(Begonnen)
        Next

        Assert.Equal({"False Selection", "True GB"}, Ergebnisse)
    End Sub

    ''' <summary>
    ''' Two overlapping squares, selected with a selection polygon around them, combined with key C:
    ''' the layer holds one shape, the first square with its name and Uid, with the union's area.
    ''' </summary>
    <Fact>
    Public Sub KeyCCombinesOverlappingSquaresIntoTheFirst()
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Test.MKS"))
        Assert.True(F.CreateNewLayer("GB", TGIS_ShapeType.Polygon, Objektarten.Gebäude, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg))
        F.ALayerName = "GB"
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = CType(Steuerelement(Of Control)(F, "GIS"), TatukGIS.NDK.WinForms.TGIS_ViewerWnd)
        Dim Layer As TGIS_LayerVector = CType(Karte.Get("GB"), TGIS_LayerVector)
        For Each Ecke As Integer In {100, 150}
            Dim Quadrat As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Polygon)
            Quadrat.AddPart()
            For Each P As Drawing.Point In {New Drawing.Point(Ecke, Ecke), New Drawing.Point(Ecke + 100, Ecke), New Drawing.Point(Ecke + 100, Ecke + 100), New Drawing.Point(Ecke, Ecke + 100)}
                Quadrat.AddPoint(F.GetKoords(P.X, P.Y))
            Next
            Quadrat.SetField("NAME", "Q" & Ecke)
        Next
        Dim Erstes As Integer = Layer.FindFirst(Layer.Extent, "", Nothing, "", True).Uid
        Steuerelement(Of ToolStrip)(F, "ToolStrip1").Items("ToolStripButton28").PerformClick()
        For Each P As Drawing.Point In {New Drawing.Point(50, 50), New Drawing.Point(300, 50), New Drawing.Point(300, 300), New Drawing.Point(50, 300)}
            Maus(Karte, "Move", MouseButtons.None, P.X, P.Y)
            Maus(Karte, "Down", MouseButtons.Left, P.X, P.Y)
        Next
        Maus(Karte, "Down", MouseButtons.Right, 150, 150)
        Druecken(Fokus(F), Keys.C)
        Dim Objekte As List(Of TGIS_Shape) = Layer.Loop().Cast(Of TGIS_Shape).ToList
        F.Close()

        Assert.Single(Objekte)
        Assert.Equal(Erstes, Objekte(0).Uid)
        Assert.Equal("Q100", Objekte(0).GetField("NAME"))
        Assert.Equal(17500 / Karte.Zoom / Karte.Zoom, Objekte(0).Area, 6)
    End Sub

    ''' <summary>
    ''' A reference point clicked on the map shows its red marker on the screen (drawn after the map).
    ''' </summary>
    <Fact>
    Public Sub ReferencePointMarkerIsOnScreen()
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Test.MKS"))
        Dim Karte As Control = Steuerelement(Of Control)(F, "GIS")
        CType(GetType(Form1).GetProperty("ReferencePointsToolStripMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripMenuItem).PerformClick()
        Maus(Karte, "Down", MouseButtons.Left, 300, 300)
        For i As Integer = 1 To 20
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Next
        Dim Rot As Integer = 0
        Using Bild As New Drawing.Bitmap(9, 9)
            Using G As Drawing.Graphics = Drawing.Graphics.FromImage(Bild)
                G.CopyFromScreen(Karte.PointToScreen(New Drawing.Point(296, 296)), Drawing.Point.Empty, Bild.Size)
            End Using
            For x As Integer = 0 To 8
                For y As Integer = 0 To 8
                    If Bild.GetPixel(x, y).ToArgb = Drawing.Color.Red.ToArgb Then Rot += 1
                Next
            Next
        End Using
        F.Close()

        Assert.True(Rot > 0)
    End Sub

    ''' <summary>
    ''' LineSimplify drops the vertex after a segment shorter than the tolerance on a straight line
    ''' and keeps the end point once.
    ''' </summary>
    <Fact>
    Public Sub LineSimplifyDropsShortSegmentAndKeepsEndOnce()
        Dim Linie As TGIS_Shape = New TGIS_LayerVector().CreateShape(TGIS_ShapeType.Arc)
        Linie.AddPart()
        For Each X As Double In {0, 0.5, 100, 200}
            Linie.AddPoint(New TGIS_Point(X, 0))
        Next
        Linie = Funktionen.LineSimplify(Linie, 1, Math.PI)

        Assert.Equal({0.0, 100.0, 200.0}, Enumerable.Range(0, Linie.GetNumPoints).Select(Function(i) Linie.GetPoint(0, i).X))
    End Sub

End Class
