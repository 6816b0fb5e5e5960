Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms

''' <summary>
''' File menu jobs: new project, save and open, imports of vector, raster and terrain data, exports and print preview.
''' </summary>
Public Class ProjektTests

    Private Shared Function Menüpunkt(ByVal Form1 As Form, ByVal ParamArray Namen() As String) As ToolStripMenuItem
        Dim Punkt As ToolStripMenuItem = CType(Form1.MainMenuStrip.Items("FileToolStripMenuItem"), ToolStripMenuItem)
        For Each Name As String In Namen
            Punkt = CType(Punkt.DropDownItems(Name), ToolStripMenuItem)
        Next
        Return Punkt
    End Function

    ''' <summary>
    ''' Answers the modal dialogs the program shows next, in order: a file dialog takes the answer
    ''' as file name and is confirmed, another dialog gets the button of that caption clicked.
    ''' </summary>
    Private Shared Sub Beantworte(ByVal ParamArray Antworten() As String)
        Dim Offen As New Queue(Of String)(Antworten)
        Dim Uhr As New Timer With {.Interval = 200}
        AddHandler Uhr.Tick, Sub()
                                 Dim Dialog As Form = Application.OpenForms(Application.OpenForms.Count - 1)
                                 If Offen.Count = 0 Then Uhr.Stop() : Exit Sub
                                 If Not Dialog.Modal Then Exit Sub
                                 If Dialog.GetType.Name = "DialogForm" Then
                                     Dialog.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Offen.Dequeue()
                                     Dialog.Controls.OfType(Of Button).First(Function(k) k.Text = "Open" Or k.Text = "Save").PerformClick()
                                 Else
                                     Dim Antwort As String = Offen.Dequeue()
                                     Alle(Dialog).OfType(Of Button).First(Function(k) k.Text = Antwort).PerformClick()
                                 End If
                             End Sub
        Uhr.Start()
    End Sub

    Private Shared Function Alle(ByVal Element As Control) As IEnumerable(Of Control)
        Return Element.Controls.Cast(Of Control).SelectMany(Function(c) Alle(c).Prepend(c))
    End Function

    Private Shared Function NeuesProjekt(ByVal Form1 As Form, ByVal Name As String) As String
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), Name & ".MKS")
        Directory.CreateDirectory(Path.GetDirectoryName(Datei))
        Beantworte(Datei)
        Menüpunkt(Form1, "NewToolStripMenuItem").PerformClick()
        Return Path.Combine(Path.GetDirectoryName(Datei), Name)
    End Function

    ''' <summary>
    ''' File › New: the project folder with its sub-folders and the zipped project file.
    ''' </summary>
    <Fact>
    Public Sub NewProjectCreatesFolderAndProjectFile()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Neu")
        Form1.Close()

        Assert.True(File.Exists(Path.Combine(Ordner, "Neu.MKS")))
        Assert.True(Directory.Exists(Path.Combine(Ordner, "Neu_ShapeFiles")))
    End Sub

    ''' <summary>
    ''' File › Save, then File › Open of the saved project: the receiver layer comes back with its point.
    ''' </summary>
    <Fact>
    Public Sub SavedProjectOpensWithItsLayer()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Projekt")
        Form1.CreateNewLayer("Punkte", TGIS_ShapeType.Point, Umgebungslärm.Objektarten.Immissionspunkte, Umgebungslärm.LayerVerwaltung.dBFelder.Immissionspunkt, Umgebungslärm.LayerVerwaltung.dBFelder.ImmissionspunktErg)
        Dim GIS As TGIS_ViewerWnd = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS")
        Dim shp As TGIS_Shape = CType(GIS.Get("Punkte"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Point)
        shp.AddPart()
        shp.AddPoint(New TGIS_Point(1500, 1600))
        Menüpunkt(Form1, "SaveToolStripMenuItem").PerformClick()

        Beantworte(Path.Combine(Ordner, "Projekt.MKS"))
        Menüpunkt(Form1, "OpenToolStripMenuItem").PerformClick()
        Dim Layer As TGIS_LayerVector = CType(GIS.Get("Punkte"), TGIS_LayerVector)
        Form1.Close()

        Assert.Equal(1600.0, Layer.GetShape(shp.Uid).GetPoint(0, 0).Y)
    End Sub

    ''' <summary>
    ''' File › Import › Shapefile: the file is copied into the project and shown as a layer. Made a
    ''' layer of point sources (no field holds a spectrum), a point chosen in Select mode shows as a
    ''' source without spectrum.
    ''' </summary>
    <Fact>
    Public Sub ImportedShapefileBecomesProjectLayer()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Shape")
        Beantworte(Path.Combine(Path.GetDirectoryName(GetType(ProjektTests).Assembly.Location), "data", "Punkte.shp"))
        Menüpunkt(Form1, "ImportToolStripMenuItem", "ShapeFileToolStripMenuItem").PerformClick()
        Dim GIS As TGIS_ViewerWnd = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS")
        Dim Layer As TGIS_LayerVector = CType(GIS.Get("Punkte"), TGIS_LayerVector)
        Steuerelement(Of TabControl)(Form1, "TabControl1").SelectedTab = Steuerelement(Of TabPage)(Form1, "TabPage2")
        Dim Legende As ListBox = Steuerelement(Of Control)(Form1, "GIS_Legend").Controls.OfType(Of ListBox).First
        Legende.SelectedIndex = Legende.FindStringExact("Punkte")
        Steuerelement(Of ComboBox)(Form1, "CmbObjektarten").SelectedItem = New Umgebungslärm.ObjektTypListe(Umgebungslärm.Sprachen.english).GetObjName(Umgebungslärm.Objektarten.Punktquelle)
        Steuerelement(Of ToolStrip)(Form1, "ToolStrip1").Items("ToolStripButton3").PerformClick()
        Dim Punkt As Drawing.Point = GIS.MapToScreen(Layer.GetShape(1).GetPoint(0, 0))
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(GIS, {New MouseEventArgs(MouseButtons.Left, 1, Punkt.X, Punkt.Y, 0)})
        Dim Spektrum As String = Steuerelement(Of Label)(Form1, "Label2").Text
        Form1.Close()

        Assert.True(File.Exists(Path.Combine(Ordner, "Shape_ShapeFiles", "Punkte.dbf")))
        Assert.Equal(1500.0, Layer.GetShape(1).GetPoint(0, 0).X)
        Assert.True(Layer.GetShape(1).IsSelected)
        Assert.Equal(" (-99 dB)", Spektrum)
    End Sub

    ''' <summary>
    ''' File › Import › Calc XML of the file Calculation › Create calculation files wrote: a new project
    ''' holds its receivers and sources, and its ground factor 0.5.
    ''' </summary>
    <Fact>
    Public Sub CalcXmlImportRebuildsReceiversAndSources()
        Dim Form1 As Umgebungslärm.Form1 = BerechnungTests.Projekt()
        Dim Setup = BerechnungTests.Modul("ProjSetup")
        Setup.General.DefaultG = 0.5
        ' The receivers' layer has no field for the absolute height, as an imported layer may not.
        BerechnungTests.Modul("LayerV").LayerListe("IP").FeldZuordnung.Remove("Z1_Abs")
        BerechnungTests.Klicke(Form1, "CreateToolStripMenuItem")
        Dim Datei As String = Path.Combine(Setup.General.PathToCalculationFolder.Replace("\", "/"), "CalcXML.xml")
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Ordner)
        Beantworte(Datei, Path.Combine(Ordner, "Calc.MKS"))
        Menüpunkt(Form1, "ImportToolStripMenuItem", "CalcXMLToolStripMenuItem").PerformClick()
        Dim GIS As TGIS_ViewerWnd = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS")
        Dim Empfänger As TGIS_Shape = CType(GIS.Get("IP_Objects"), TGIS_LayerVector).GetShape(2)
        Dim Quelle As TGIS_Shape = CType(GIS.Get("Pq_Indu"), TGIS_LayerVector).GetShape(1)
        Form1.Close()

        Assert.Equal(0.5, CDbl(BerechnungTests.Modul("ProjSetup").General.DefaultG))
        Assert.Equal({"IP2", "1100", "4"}, {CStr(Empfänger.GetField("NAME")), CStr(Empfänger.GetPoint(0, 0).X), CStr(Empfänger.GetField("Z1_Rel"))})
        Assert.Equal({"Pumpe", "99.68"}, {CStr(Quelle.GetField("NAME")), CStr(Quelle.GetField("Lw_D"))})
    End Sub

    ''' <summary>
    ''' File › Import › Noise map: an ESRI ASCII grid becomes a noise-map layer over its extent.
    ''' </summary>
    <Fact>
    Public Sub ImportedNoiseMapCoversItsGrid()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".grd")
        File.WriteAllText(Datei, "ncols 3" & vbLf & "nrows 2" & vbLf & "xllcorner 100" & vbLf & "yllcorner 200" & vbLf & "cellsize 10" & vbLf &
                          "NODATA_value -9999" & vbLf & "50 52 53" & vbLf & "54 55 56" & vbLf)
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        NeuesProjekt(Form1, "Karte")
        Beantworte(Datei)
        Menüpunkt(Form1, "ImportToolStripMenuItem", "NoiseMapToolStripMenuItem").PerformClick()
        Dim Layer As TGIS_LayerAbstract = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Get(Path.GetFileName(Datei))
        Form1.Close()

        Assert.Equal({100.0, 130.0, 200.0, 220.0}, {Layer.Extent.XMin, Layer.Extent.XMax, Layer.Extent.YMin, Layer.Extent.YMax})
    End Sub

    ''' <summary>
    ''' File › Import › XYZ: each line with positive x, y and z becomes a terrain point with its height.
    ''' </summary>
    <Fact>
    Public Sub XyzPointsBecomeTerrainPoints()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".xyz")
        File.WriteAllText(Datei, "1000.5 2000.5 55.5" & vbLf & "1010;2010;56" & vbLf & "1020 2020 -1" & vbLf)
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Gelaende")
        Beantworte(Datei, "OK", Path.Combine(Ordner, "Gelaende_ShapeFiles", "Hoehen.shp"))
        Menüpunkt(Form1, "ImportToolStripMenuItem", "XYZToolStripMenuItem").PerformClick()
        Dim Layer As TGIS_LayerVector = CType(Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Get("Hoehen"), TGIS_LayerVector)
        Form1.Close()

        Assert.Equal(2, Layer.GetLastUid)
        Assert.Equal(56.0, CDbl(Layer.GetShape(2).GetField("Z_Abs")))
    End Sub

    ''' <summary>
    ''' Tools › Export geometry: every calculation layer with its objects' names and coordinates as text.
    ''' </summary>
    <Fact>
    Public Sub GeometryExportListsSourceWithCoordinates()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Export")
        Form1.CreateNewLayer("Quellen", TGIS_ShapeType.Point, Umgebungslärm.Objektarten.Punktquelle, Umgebungslärm.LayerVerwaltung.dBFelder.Punktquelle, Umgebungslärm.LayerVerwaltung.dBFelder.PunktquelleErg)
        Dim shp As TGIS_Shape = CType(Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Get("Quellen"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Point)
        shp.AddPart()
        shp.AddPoint(New TGIS_Point(1500, 1600))
        shp.SetField("NAME", "Lüfter")
        Dim Datei As String = Path.Combine(Ordner, "Koordinaten.txt")
        Beantworte(Datei)
        CType(Form1.MainMenuStrip.Items("ToolsToolStripMenuItem"), ToolStripMenuItem).DropDownItems("ExportGeometrieToolStripMenuItem").PerformClick()
        Form1.Close()

        Dim Text As String = File.ReadAllText(Datei)
        Assert.Contains("Name:Lüfter", Text)
        Assert.Contains("POINT Z(1500 1600 0)", Text)
    End Sub

    ''' <summary>
    ''' File › Print: the preview opens with the project's print templates and writes the first
    ''' template for the map component.
    ''' </summary>
    <Fact>
    Public Sub PrintPreviewOffersTemplates()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        NeuesProjekt(Form1, "Druck")
        Dim Vorlagen As New List(Of String)
        Bedienen(Of Umgebungslärm.PrintPreview)(Sub(Vorschau) Vorlagen.AddRange(Steuerelement(Of ComboBox)(Vorschau, "cmbPrintT").Items.Cast(Of String)))
        Menüpunkt(Form1, "PrintToolStripMenuItem").PerformClick()
        Form1.Close()

        Assert.Equal("Printtemplate", Vorlagen.First)
        Assert.StartsWith("[TatukGIS PrintTemplate]", File.ReadAllText(Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "Printtemplates", "printtemplate.tpl")))
    End Sub

End Class
