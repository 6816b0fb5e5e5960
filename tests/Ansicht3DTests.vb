Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' J29: the 3D view opens from the main menu and builds its scene from the model.
''' </summary>
Public Class Ansicht3DTests

    ''' <summary>
    ''' A project with one building and one point source: 3D › Build › Create makes entities for both.
    ''' </summary>
    <Fact>
    Public Sub ViewFromMenuBuildsSceneOfTheModel()
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Szene.MKS"))
        Assert.True(F.CreateNewLayer("PQ", TGIS_ShapeType.Point, Objektarten.Punktquelle, LayerVerwaltung.dBFelder.Punktquelle, LayerVerwaltung.dBFelder.PunktquelleErg))
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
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

        Dim Menue As ToolStripMenuItem = F.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).First(Function(m) m.Name = "DToolStripMenuItem1")
        Menue.PerformClick()
        Dim Ansicht As Form = Application.OpenForms.OfType(Of Ansicht3D_v6).First()
        Dim Erstellen As ToolStripMenuItem = Steuerelement(Of MenuStrip)(Ansicht, "MenuStrip1").Items.OfType(Of ToolStripMenuItem).SelectMany(Function(m) m.DropDownItems.OfType(Of ToolStripMenuItem)).First(Function(m) m.Name = "ToolStripMenuItem1")
        Erstellen.PerformClick()
        Dim Szene As Object = Steuerelement(Of Control)(Ansicht, "SingleViewportLayout2")
        Dim Anzahl As Integer = Szene.Entities.Count
        Ansicht.Close()
        F.Close()

        Assert.True(Anzahl >= 2, "Entities: " & Anzahl)
    End Sub

End Class
