Imports System.Windows.Forms
Imports TatukGIS.NDK

Public Class ProjektTests

    ''' <summary>
    ''' File › New, a receiver layer with one point, File › Save, then File › Open of the saved
    ''' project: the layer comes back with its point.
    ''' </summary>
    <Fact>
    Public Sub SavedProjectOpensWithItsLayer()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Projekt.MKS")
        Form1.CreateNewProject(Datei)
        Form1.CreateNewLayer("Punkte", TGIS_ShapeType.Point, Umgebungslärm.Objektarten.Immissionspunkte, Umgebungslärm.LayerVerwaltung.dBFelder.Immissionspunkt, Umgebungslärm.LayerVerwaltung.dBFelder.ImmissionspunktErg)
        Dim GIS As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(Form1, "GIS")
        Dim shp As TGIS_Shape = CType(GIS.Get("Punkte"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Point)
        shp.AddPart()
        shp.AddPoint(New TGIS_Point(1500, 1600))
        CType(Form1.MainMenuStrip.Items(0), ToolStripMenuItem).DropDownItems("SaveToolStripMenuItem").PerformClick()

        Form1.OpenProject(Path.Combine(Path.GetDirectoryName(Datei), "Projekt", "Projekt.MKS"))
        Dim Layer As TGIS_LayerVector = CType(GIS.Get("Punkte"), TGIS_LayerVector)
        Form1.Close()

        Assert.Equal(1600.0, Layer.GetShape(shp.Uid).GetPoint(0, 0).Y)
    End Sub

End Class
