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
    ''' A menu item of the main window outside the File menu, by its name.
    ''' </summary>
    Private Shared Function Eintrag(ByVal Form1 As Form, ByVal Name As String) As ToolStripItem
        Return CType(GetType(Umgebungslärm.Form1).GetProperty(Name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Form1), ToolStripItem)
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
    ''' File › New after a project with a layer: the legend lists the new project's layers, not the old layer.
    ''' </summary>
    <Fact>
    Public Sub NewProjectLegendListsOnlyItsLayers()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        NeuesProjekt(Form1, "Alt")
        Form1.CreateNewLayer("Punkte", TGIS_ShapeType.Point, Umgebungslärm.Objektarten.Immissionspunkte, Umgebungslärm.LayerVerwaltung.dBFelder.Immissionspunkt, Umgebungslärm.LayerVerwaltung.dBFelder.ImmissionspunktErg)
        NeuesProjekt(Form1, "Neu")
        Dim Liste As ListBox = Steuerelement(Of TGIS_ControlLegend)(Form1, "GIS_Legend").Controls.OfType(Of ListBox).First
        Dim Einträge As List(Of String) = Liste.Items.Cast(Of Object).Select(Function(Eintrag) Eintrag.ToString).ToList
        Dim Layer As List(Of String) = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Items.Where(Function(l) Not l.HideFromLegend).Select(Function(l) l.Name).ToList
        Form1.Close()

        Assert.DoesNotContain("Punkte", Einträge)
        Assert.Equal(Layer, Einträge)
    End Sub

    ''' <summary>
    ''' File › Save, the program closed and started again, then File › Open of the saved project.
    ''' </summary>
    Private Shared Function SpeichernUndÖffnen(ByVal Form1 As Form, ByVal Datei As String) As Umgebungslärm.Form1
        Menüpunkt(Form1, "SaveToolStripMenuItem").PerformClick()
        Form1.Close()
        Dim Neu As Umgebungslärm.Form1 = Hauptfenster()
        Beantworte(Datei)
        Menüpunkt(Neu, "OpenToolStripMenuItem").PerformClick()
        Return Neu
    End Function

    ''' <summary>
    ''' File › Save, then File › Open of the saved project: the receiver layer comes back with its point,
    ''' the map with the coordinate system set for it (Set coordinate system), the tile service of
    ''' Import › Tile Map Service with its URL, shown as the first layer.
    ''' </summary>
    <Fact>
    Public Sub SavedProjectOpensWithItsLayer()
        Const Kacheln As String = "https://tile.openstreetmap.org/{z}/{x}/{y}.png"
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Projekt")
        Bedienen(Of Form)(Sub(Eingabe)
                              Alle(Eingabe).OfType(Of TextBox).First().Text = Kacheln
                              Alle(Eingabe).OfType(Of Button).First(Function(k) k.Text = "OK").PerformClick()
                          End Sub)
        Eintrag(Form1, "TileMapServiceToolStripMenuItem").PerformClick()
        Form1.CreateNewLayer("Punkte", TGIS_ShapeType.Point, Umgebungslärm.Objektarten.Immissionspunkte, Umgebungslärm.LayerVerwaltung.dBFelder.Immissionspunkt, Umgebungslärm.LayerVerwaltung.dBFelder.ImmissionspunktErg)
        Dim GIS As TGIS_ViewerWnd = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS")
        Dim shp As TGIS_Shape = CType(GIS.Get("Punkte"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Point)
        shp.AddPart()
        shp.AddPoint(New TGIS_Point(1500, 1600))
        Bedienen(Of Umgebungslärm.Set_Coordinate_System)(Sub(Dialog)
                                                             Steuerelement(Of NumericUpDown)(Dialog, "NumericUpDown1").Value = 25832
                                                             Steuerelement(Of Button)(Dialog, "Button1").PerformClick()
                                                         End Sub)
        Eintrag(Form1, "SetCoordinateSystemToolStripMenuItem").PerformClick()

        Form1 = SpeichernUndÖffnen(Form1, Path.Combine(Ordner, "Projekt.MKS"))
        GIS = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS")
        Dim Layer As TGIS_LayerVector = CType(GIS.Get("Punkte"), TGIS_LayerVector)
        Form1.Close()

        Assert.Equal(1600.0, Layer.GetShape(shp.Uid).GetPoint(0, 0).Y)
        Assert.Equal(25832, GIS.CS.EPSG)
        Assert.Equal(Kacheln, GIS.Items(0).Path)
        Assert.Equal(Drawing.Color.Blue.ToArgb, Layer.Params.Marker.Color.ToArgb)
    End Sub

    ''' <summary>
    ''' File › Export › Create project copy of a reopened project: the copy's project file names the
    ''' copy's shapefiles, not the original's; File lists each recent project once.
    ''' </summary>
    <Fact>
    Public Sub ProjectCopyUsesItsOwnShapefiles()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Original")
        Form1.CreateNewLayer("Punkte", TGIS_ShapeType.Point, Umgebungslärm.Objektarten.Immissionspunkte, Umgebungslärm.LayerVerwaltung.dBFelder.Immissionspunkt, Umgebungslärm.LayerVerwaltung.dBFelder.ImmissionspunktErg)
        Form1 = SpeichernUndÖffnen(Form1, Path.Combine(Ordner, "Original.MKS"))
        Dim Kopie As String = Path.Combine(Path.GetDirectoryName(Ordner), "Kopie")
        Beantworte(Kopie & ".MKS")
        Menüpunkt(Form1, "ExportToolStripMenuItem", "CreateProjectCopyToolStripMenuItem").PerformClick()

        Beantworte(Path.Combine(Kopie, "Kopie.MKS"))
        Menüpunkt(Form1, "OpenToolStripMenuItem").PerformClick()
        Dim Layer As TGIS_LayerAbstract = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Get("Punkte")
        Dim Zuletzt As String() = Menüpunkt(Form1).DropDownItems.Cast(Of ToolStripItem).Where(Function(p) p.Name.StartsWith("MenuFile")).Select(Function(p) p.Text.Substring(2).Replace("\", "/")).ToArray
        Form1.Close()

        Assert.Equal(Path.Combine(Kopie, "Kopie_ShapeFiles", "Punkte.shp"), Layer.Path.Replace("\", "/"))
        Assert.Equal(Zuletzt.Distinct.Count, Zuletzt.Length)
    End Sub

    ''' <summary>
    ''' Help › Cad: the vertical areas of a CadnaA CSV (polygons of two points) stay in the project
    ''' after File › Save and File › Open; a header line adds no shape.
    ''' </summary>
    <Fact>
    Public Sub CadVerticalAreasStayAfterReopen()
        Dim Datei As String = Path.ChangeExtension(Path.GetTempFileName(), ".csv")
        File.WriteAllText(Datei, "NAME;NR;GROUP;X1;Y1;Z1;X2;Y2;Z2;SPECT" & vbLf & "Wand;1;G1;1000;2000;3;1010;2000;5;S1" & vbLf)
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Cad")
        Beantworte(Datei)
        Eintrag(Form1, "CadToolStripMenuItem").PerformClick()
        Dim Formen As Integer = CType(Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Get(Path.GetFileNameWithoutExtension(Datei)), TGIS_LayerVector).GetLastUid

        Form1 = SpeichernUndÖffnen(Form1, Path.Combine(Ordner, "Cad.MKS"))
        Dim Fläche As TGIS_Shape = CType(Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Get(Path.GetFileNameWithoutExtension(Datei)), TGIS_LayerVector).GetShape(1)
        Form1.Close()

        Assert.Equal(1, Formen)
        Assert.Equal({"1000", "1010", "1000"}, Enumerable.Range(0, Fläche.GetPartSize(0)).Select(Function(i) CStr(Fläche.GetPoint(0, i).X)))
        Assert.Equal(5.0, CDbl(Fläche.GetField("Z2_Rel")))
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
    ''' File › Import › Gebäude NRW: the buildings of a CityGML file (LoD1 solids of ground, wall and
    ''' roof) go, when asked, into the project's building layer, each once, its measured height cut
    ''' to four characters as relative height.
    ''' </summary>
    <Fact>
    Public Sub NrwGmlBuildingsGoIntoBuildingLayer()
        Dim Haus = Function(x As Integer, h As String)
                       Dim Fläche = Function(z1 As String, y As Integer, z2 As String) "<gml:surfaceMember><gml:Polygon><gml:exterior><gml:LinearRing><gml:posList srsDimension=""3"">" &
                           $"{x} 0 {z1} {x + 10} 0 {z1} {x + 10} {y} {z2} {x} 0 {z1}</gml:posList></gml:LinearRing></gml:exterior></gml:Polygon></gml:surfaceMember>"
                       Return $"<core:cityObjectMember><bldg:Building><bldg:measuredHeight>{h}</bldg:measuredHeight><bldg:lod1Solid><gml:Solid><gml:exterior><gml:CompositeSurface>" &
                           Fläche("0", 8, "0") & Fläche("0", 0, h) & Fläche(h, 8, h) & "</gml:CompositeSurface></gml:exterior></gml:Solid></bldg:lod1Solid></bldg:Building></core:cityObjectMember>"
                   End Function
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".gml")
        File.WriteAllText(Datei, "<core:CityModel xmlns:core=""http://www.opengis.net/citygml/1.0"" xmlns:bldg=""http://www.opengis.net/citygml/building/1.0"" xmlns:gml=""http://www.opengis.net/gml"">" &
                          Haus(1000, "12.345") & Haus(1050, "9.876") & "</core:CityModel>")
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        NeuesProjekt(Form1, "Nrw")
        Form1.CreateNewLayer("Geb", TGIS_ShapeType.Polygon, Umgebungslärm.Objektarten.Gebäude, Umgebungslärm.LayerVerwaltung.dBFelder.Gebäude, Umgebungslärm.LayerVerwaltung.dBFelder.GebäudeErg)
        Beantworte(Datei, "Yes")
        Menüpunkt(Form1, "ImportToolStripMenuItem", "GebäudeNRWToolStripMenuItem").PerformClick()
        Dim Geb As TGIS_LayerVector = CType(Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Get("Geb"), TGIS_LayerVector)
        Dim Höhen As Double() = Geb.Loop(Geb.Extent, "", Nothing, "", True).Cast(Of TGIS_Shape).Select(Function(s) CDbl(s.GetField("Z1_Rel"))).ToArray()
        Form1.Close()

        Assert.Equal({12.3, 9.87}, Höhen)
    End Sub

    ''' <summary>
    ''' File › Import › OSM: the nodes with tags, the ways and the closed ways of an .osm file become
    ''' points, lines and areas with their tags as fields; the coordinate system the import sets
    ''' does not stay for the next new project.
    ''' </summary>
    <Fact>
    Public Sub OsmImportGivesPointsLinesAndAreas()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".osm")
        File.WriteAllText(Datei, "<osm><node id=""1"" lat=""51"" lon=""7""/><node id=""2"" lat=""51"" lon=""7.001""/><node id=""3"" lat=""51.001"" lon=""7.001""><tag k=""amenity"" v=""school""/></node>" &
                          "<way id=""4""><nd ref=""1""/><nd ref=""2""/><nd ref=""3""/><nd ref=""1""/><tag k=""building"" v=""yes""/></way>" &
                          "<way id=""5""><nd ref=""1""/><nd ref=""3""/><tag k=""highway"" v=""residential""/><tag k=""maxspeed"" v=""30""/></way></osm>")
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        NeuesProjekt(Form1, "Osm")
        Bedienen(Of Form)(Sub(Eingabe)
                              Alle(Eingabe).OfType(Of TextBox).First().Text = Datei
                              Alle(Eingabe).OfType(Of Button).First(Function(k) k.Text = "OK").PerformClick()
                          End Sub)
        Menüpunkt(Form1, "ImportToolStripMenuItem", "OSMToolStripMenuItem").PerformClick()
        Dim GIS As TGIS_ViewerWnd = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS")
        Dim Layer As TGIS_LayerVector = CType(GIS.Get(Path.GetFileNameWithoutExtension(Datei)), TGIS_LayerVector)
        Dim Formen As TGIS_ShapeType() = Layer.Loop(Layer.Extent, "", Nothing, "", True).Cast(Of TGIS_Shape).Select(Function(s) s.ShapeType).ToArray()
        Dim Tempo As Object = Layer.GetShape(3).GetField("maxspeed")
        NeuesProjekt(Form1, "Neu")
        Dim EPSG As Integer = GIS.CS.EPSG
        Form1.Close()

        Assert.Equal({TGIS_ShapeType.Point, TGIS_ShapeType.Polygon, TGIS_ShapeType.Arc}, Formen)
        Assert.Equal(30.0, CDbl(Tempo))
        Assert.Equal(0, EPSG)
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
    ''' File › Export › QSI, then File › Import › QSI into a new project: source, building and
    ''' receiver layers come back with their type, coordinates, heights and values (the building
    ''' height from a field of another name assigned to Z1_Rel, USE_POINT_Z from its field cut to
    ''' 10 characters) and the source's spectrum with its values.
    ''' </summary>
    <Fact>
    Public Sub QsiExportImportsBackIntoNewProject()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Modell")
        Dim GIS As TGIS_ViewerWnd = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS")
        Dim Felder As Umgebungslärm.dBFelderZuordnung = Umgebungslärm.LayerVerwaltung.dBFelder
        Dim LayerV As Umgebungslärm.LayerVerwaltung = CType(GetType(Umgebungslärm.Form1).Assembly.GetType("Umgebungslärm.Module1").GetField("LayerV").GetValue(Nothing), Umgebungslärm.LayerVerwaltung)
        Form1.CreateNewLayer("Quellen", TGIS_ShapeType.Point, Umgebungslärm.Objektarten.Punktquelle, Felder.Punktquelle, Felder.PunktquelleErg)
        Form1.CreateNewLayer("Haeuser", TGIS_ShapeType.Polygon, Umgebungslärm.Objektarten.Gebäude, Felder.Gebäude, Felder.GebäudeErg)
        Form1.CreateNewLayer("Empfaenger", TGIS_ShapeType.Point, Umgebungslärm.Objektarten.Immissionspunkte, Felder.Immissionspunkt, Felder.ImmissionspunktErg)
        Dim Quelle As TGIS_Shape = CType(GIS.Get("Quellen"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Point)
        Quelle.AddPart()
        Quelle.AddPoint3D(TGIS_Utils.GisPoint3D(1500, 1600, 2))
        Quelle.SetField("NAME", "Lüfter")
        Quelle.SetField("SPECT_ID", "SP1")
        Quelle.SetField("USE_POINT_Z", 1)
        BerechnungTests.Modul("Spek_dB").AddSpektrum(New Umgebungslärm.SpekternClass.Spektrum("Lüfter", "SP1", 80, 85, 90, 93, 95, 93, 88, 80.5, "", 0, 0, 0, ""))
        Dim Häuser As TGIS_LayerVector = CType(GIS.Get("Haeuser"), TGIS_LayerVector)
        Häuser.AddField("HOEHE", TGIS_FieldType.Float, 0, 1)
        LayerV.LayerListe("Haeuser").SetFeldZuordnung("Z1_Rel") = New Umgebungslärm.dBFeld("HOEHE", Häuser.FindField("HOEHE"))
        Dim Haus As TGIS_Shape = Häuser.CreateShape(TGIS_ShapeType.Polygon)
        Haus.AddPart()
        For Each Ecke As TGIS_Point In {New TGIS_Point(0, 0), New TGIS_Point(0, 8), New TGIS_Point(10, 8), New TGIS_Point(0, 0)}
            Haus.AddPoint(Ecke)
        Next
        Haus.SetField("HOEHE", 12)
        Dim Empfänger As TGIS_Shape = CType(GIS.Get("Empfaenger"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Point)
        Empfänger.AddPart()
        Empfänger.AddPoint(New TGIS_Point(1520, 1600))
        Empfänger.SetField("Z1_Rel", 4)
        Menüpunkt(Form1, "ExportToolStripMenuItem", "QSIExportToolStripMenuItem1").PerformClick()

        NeuesProjekt(Form1, "Kopie")
        Beantworte(Path.Combine(Ordner, "QSI_Export_Modell", "QSI_Export_Modell.qsi"))
        Menüpunkt(Form1, "ImportToolStripMenuItem", "QSIToolStripMenuItem").PerformClick()
        Dim Liste As Dictionary(Of String, Umgebungslärm.Layer) = LayerV.LayerListe
        Quelle = CType(GIS.Get("Quellen"), TGIS_LayerVector).GetShape(1)
        Haus = CType(GIS.Get("Haeuser"), TGIS_LayerVector).GetShape(1)
        Empfänger = CType(GIS.Get("Empfaenger"), TGIS_LayerVector).GetShape(1)
        Dim Spektrum As Umgebungslärm.SpekternClass.Spektrum = BerechnungTests.Modul("Spek_dB").FindSpektrumByID(CStr(Quelle.GetField(Liste("Quellen")("SPECT_ID"))))
        Form1.Close()

        Assert.Equal({Umgebungslärm.Objektarten.Punktquelle, Umgebungslärm.Objektarten.Gebäude, Umgebungslärm.Objektarten.Immissionspunkte},
                     {Liste("Quellen").Objektart, Liste("Haeuser").Objektart, Liste("Empfaenger").Objektart})
        Assert.Equal({"Lüfter", "1600", "2", "1"}, {CStr(Quelle.GetField(Liste("Quellen")("NAME"))), CStr(Quelle.GetPoint3D(0, 0).Y), CStr(Quelle.GetPoint3D(0, 0).Z), CStr(Quelle.GetField(Liste("Quellen")("USE_POINT_Z")))})
        Assert.Equal({85, 80.5}, {Spektrum.S125, Spektrum.S8000})
        Assert.Equal({"12", "10", "8"}, {CStr(Haus.GetField(Liste("Haeuser")("Z1_Rel"))), CStr(Haus.GetPoint(0, 2).X), CStr(Haus.GetPoint(0, 2).Y)})
        Assert.Equal({"4", "1520"}, {CStr(Empfänger.GetField(Liste("Empfaenger")("Z1_Rel"))), CStr(Empfänger.GetPoint(0, 0).X)})
    End Sub

    ''' <summary>
    ''' File › Import › BNA: a file of polygons (one with a hole), an ellipse, a line and a point gives a
    ''' polygon, a line and a point layer named after it, with the shapes at their coordinates and the
    ''' record names in NAME, NAME2; the hole is the polygon's second part, the ellipse a ring round its centre.
    ''' </summary>
    <Fact>
    Public Sub BnaPolygonsAndLineBecomeShapes()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".bna")
        File.WriteAllText(Datei, """Haus 1"",""A"",5" & vbLf & "0,0" & vbLf & "10,0" & vbLf & "10,10" & vbLf & "0,10" & vbLf & "0,0" & vbLf &
                          """Haus 2"",""B"",4" & vbLf & "20,0" & vbLf & "30.5,0" & vbLf & "30.5,10" & vbLf & "20,0" & vbLf &
                          """Weg, Nord"",""C"",-2" & vbLf & "0,20" & vbLf & "30,25" & vbLf & """Mast"",""D"",1" & vbLf & "40,45" & vbLf &
                          """Hof"",""E"",10" & vbLf & "0,0" & vbLf & "9,0" & vbLf & "9,9" & vbLf & "0,9" & vbLf & "0,0" & vbLf &
                          "3,3" & vbLf & "6,3" & vbLf & "6,6" & vbLf & "3,6" & vbLf & "3,3" & vbLf & """Teich"",""F"",2" & vbLf & "50,50" & vbLf & "5,3" & vbLf)
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        NeuesProjekt(Form1, "Bna")
        Beantworte(Datei)
        Menüpunkt(Form1, "ImportToolStripMenuItem", "BNAToolStripMenuItem").PerformClick()
        Dim GIS As TGIS_ViewerWnd = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS")
        Dim Flächen As TGIS_LayerVector = CType(GIS.Get(Path.GetFileNameWithoutExtension(Datei) & "_Polygon"), TGIS_LayerVector)
        Dim Wege As TGIS_LayerVector = CType(GIS.Get(Path.GetFileNameWithoutExtension(Datei) & "_Linie"), TGIS_LayerVector)
        Dim Mast As TGIS_Shape = CType(GIS.Get(Path.GetFileNameWithoutExtension(Datei) & "_Punkt"), TGIS_LayerVector).GetShape(1)
        Form1.Close()

        Assert.Equal(4, Flächen.GetLastUid)
        Assert.Equal({"Mast", "Point", "40", "45"}, {CStr(Mast.GetField("NAME")), Mast.ShapeType.ToString, CStr(Mast.GetPoint(0, 0).X), CStr(Mast.GetPoint(0, 0).Y)})
        Assert.Equal({2, 5, 6, 6}, {Flächen.GetShape(3).GetNumParts, Flächen.GetShape(3).GetPartSize(1), CInt(Flächen.GetShape(3).GetPoint(1, 2).X), CInt(Flächen.GetShape(3).GetPoint(1, 2).Y)})
        Assert.Equal({"Teich", "55", "53"}, {CStr(Flächen.GetShape(4).GetField("NAME")), CStr(Flächen.GetShape(4).GetPoint(0, 0).X), CStr(Math.Round(Flächen.GetShape(4).GetPoint(0, 18).Y, 9))})
        Assert.Equal({"Haus 2", "B", "30.5", "10"}, {CStr(Flächen.GetShape(2).GetField("NAME")), CStr(Flächen.GetShape(2).GetField("NAME2")),
                     Flächen.GetShape(2).GetPoint(0, 2).X.ToString(Globalization.CultureInfo.InvariantCulture), CStr(Flächen.GetShape(2).GetPoint(0, 2).Y)})
        Assert.Equal({"Weg, Nord", "30", "25"}, {CStr(Wege.GetShape(1).GetField("NAME")), CStr(Wege.GetShape(1).GetPoint(0, 1).X), CStr(Wege.GetShape(1).GetPoint(0, 1).Y)})
    End Sub

    ''' <summary>
    ''' File › Import › Noise map: an ESRI ASCII grid becomes a noise-map layer over its extent; after
    ''' File › Save and File › Open its cells are drawn in the colours they had after the import,
    ''' their palette classes' colours.
    ''' </summary>
    <Fact>
    Public Sub ImportedNoiseMapCoversItsGrid()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".grd")
        File.WriteAllText(Datei, "ncols 3" & vbLf & "nrows 2" & vbLf & "xllcorner 100" & vbLf & "yllcorner 200" & vbLf & "cellsize 10" & vbLf &
                          "NODATA_value -9999" & vbLf & "50 52 53" & vbLf & "54 55 56" & vbLf)
        Dim Farben = Function(Fenster As Form) As Integer()
                         Dim GIS As TGIS_ViewerWnd = Steuerelement(Of TGIS_ViewerWnd)(Fenster, "GIS")
                         Dim Bild As String = Path.GetTempFileName() & ".png"
                         GIS.ExportToImage(Bild, GIS.Get(Path.GetFileName(Datei)).Extent, 3, 2, 0, 0, 96)
                         Using Karte As New Drawing.Bitmap(Bild)
                             Return Enumerable.Range(0, 6).Select(Function(i) Karte.GetPixel(i Mod 3, i \ 3).ToArgb).ToArray
                         End Using
                     End Function
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Karte")
        Beantworte(Datei)
        Menüpunkt(Form1, "ImportToolStripMenuItem", "NoiseMapToolStripMenuItem").PerformClick()
        Dim Layer As TGIS_LayerAbstract = Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Get(Path.GetFileName(Datei))
        Dim Vorher As Integer() = Farben(Form1)
        Form1 = SpeichernUndÖffnen(Form1, Path.Combine(Ordner, "Karte.MKS"))
        Dim Nachher As Integer() = Farben(Form1)
        Dim Palette As Umgebungslärm.FarbDefinitionLärmkarte.FarbDefinition = Form1.FarbDefinitionLK.myDef(Form1.FarbDefinitionLK.StandartPalette)
        Form1.Close()

        Assert.Equal({100.0, 130.0, 200.0, 220.0}, {Layer.Extent.XMin, Layer.Extent.XMax, Layer.Extent.YMin, Layer.Extent.YMax})
        Assert.Equal(Vorher, Nachher)
        Assert.Equal({50, 52, 53, 54, 55, 56}.Select(Function(Wert) Palette.FindColor(Wert, Drawing.Color.Empty).ToArgb).ToArray, Vorher)
    End Sub

    ''' <summary>
    ''' File › Import › Lärmkarte SAOS of an ERT file before version 2004 without a cell size: the
    ''' grids get the spacing of the header's extent over the columns, 20 m over 3 columns.
    ''' </summary>
    <Fact>
    Public Sub SaosNoiseMapTakesCellSizeFromExtent()
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".ert")
        File.WriteAllText(Datei, "ERT" & vbLf & "  1.000  2.000  1.020  2.020" & vbLf & Space(20) & "      3      2" & vbLf & Space(39) & "  2000" & vbLf &
                          String.Concat(Enumerable.Repeat(Space(19) & "   50.0   40.0" & vbLf, 6)))
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Ordner As String = NeuesProjekt(Form1, "Saos")
        Beantworte(Datei, "OK")
        Menüpunkt(Form1, "ImportToolStripMenuItem", "LärmkarteSAOSToolStripMenuItem").PerformClick()
        Form1.Close()

        Assert.Contains("CELLSIZE 10", File.ReadAllLines(Path.Combine(Ordner, "Saos_GridFiles", "LK_Tag.grd")))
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
    ''' Tools › Export tables to Word while a noise map is the active layer: the source layer's
    ''' table is written with its object, and the source table with reference times is built for it.
    ''' </summary>
    <Fact>
    Public Sub GeometryAndWordExportsListSource()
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
        Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Add(New TGIS_LayerPixel With {.Name = "Lärmkarte"})
        Form1.ALayerName = "Lärmkarte"
        Antworten(MsgBoxResult.Ok)
        Bedienen(Of Umgebungslärm.FormComboSelection)(Sub(Auswahl) Auswahl.Close())
        Eintrag(Form1, "ExportCalcTabelsToWordToolStripMenuItem").PerformClick()
        Dim Quellentabelle As DataGridView = Form1.ErstelleQuellenLayerTable("Quellen", True, 16, 6, 23)
        Form1.Close()

        Dim Text As String = File.ReadAllText(Datei)
        Assert.Contains("Name:Lüfter", Text)
        Assert.Contains("POINT Z(1500 1600 0)", Text)
        Assert.Contains("Lüfter", File.ReadAllText(Path.Combine(Ordner, "Export_Results", "Quellen.doc")))
        Assert.Contains("Lüfter", Quellentabelle.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(c) Convert.ToString(c.Value)))
    End Sub

    ''' <summary>
    ''' Tools › Export tables to HTML before any project is open (no receiver results): the report
    ''' is written out to its last table.
    ''' </summary>
    <Fact>
    Public Sub HtmlExportWithoutProjectIsWrittenWhole()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        ' As at the program's start: the settings of no project.
        GetType(Umgebungslärm.Form1).Assembly.GetType("Umgebungslärm.Module1").GetField("ProjSetup").SetValue(Nothing, New Umgebungslärm.SetupClass2)
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".html")
        Beantworte(Datei)
        Eintrag(Form1, "ExportCalTablesToHtmlToolStripMenuItem").PerformClick()
        Form1.Close()

        Assert.Contains("<h3 id=""RSpektren"">", File.ReadAllText(Datei))
    End Sub

    ''' <summary>
    ''' File › Print: the preview opens with the project's print templates and writes the first
    ''' template for the map component. Before any project it offers the default templates.
    ''' </summary>
    <Fact>
    Public Sub PrintPreviewOffersTemplates()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        ' As at the program's start: no print dialog made yet and no templates (no project has brought its own).
        Dim Formulare As Object = GetType(Umgebungslärm.Form1).Assembly.GetType("Umgebungslärm.My.MyProject").GetProperty("Forms", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).GetValue(Nothing)
        Formulare.GetType.GetProperty("PrintPreview").SetValue(Formulare, Nothing)
        BerechnungTests.Modul("PrintTemplates")._Templates.Clear()
        Dim Vorher As New List(Of String)
        Bedienen(Of Umgebungslärm.PrintPreview)(Sub(Vorschau) Vorher.AddRange(Steuerelement(Of ComboBox)(Vorschau, "cmbPrintT").Items.Cast(Of String)))
        Menüpunkt(Form1, "PrintToolStripMenuItem").PerformClick()
        NeuesProjekt(Form1, "Druck")
        Dim Vorlagen As New List(Of String)
        Bedienen(Of Umgebungslärm.PrintPreview)(Sub(Vorschau) Vorlagen.AddRange(Steuerelement(Of ComboBox)(Vorschau, "cmbPrintT").Items.Cast(Of String)))
        Menüpunkt(Form1, "PrintToolStripMenuItem").PerformClick()
        Form1.Close()

        Assert.Equal("Printtemplate", Vorher.FirstOrDefault)
        Assert.Equal("Printtemplate", Vorlagen.First)
        Dim Vorlage As String = File.ReadAllText(Path.Combine(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, "Printtemplates", "printtemplate.tpl"))
        Assert.StartsWith("[TatukGIS PrintTemplate]", Vorlage)
        ' The page box of the default template stays after the templates are saved and read back.
        Assert.Contains("BOX1=", Vorlage)
    End Sub

    ''' <summary>
    ''' File › Print, the dialog's Print button: a window shows the page the viewer prints, the
    ''' project's map drawn in the template: a polygon over the whole view fills the page's centre
    ''' with its own fill colour.
    ''' </summary>
    <Fact>
    Public Sub PrintButtonShowsPage()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        NeuesProjekt(Form1, "Seite")
        Form1.CreateNewLayer("Gebiet", TGIS_ShapeType.Polygon, Umgebungslärm.Objektarten.Nicht_Zugewiesen, Umgebungslärm.LayerVerwaltung.dBFelder.NichtZugeordnet, Umgebungslärm.LayerVerwaltung.dBFelder.NichtZugeordnetErg)
        Dim Gebiet As TGIS_LayerVector = CType(Steuerelement(Of TGIS_ViewerWnd)(Form1, "GIS").Get("Gebiet"), TGIS_LayerVector)
        Dim shp As TGIS_Shape = Gebiet.CreateShape(TGIS_ShapeType.Polygon)
        shp.AddPart()
        For Each Ecke As TGIS_Point In {New TGIS_Point(0, 0), New TGIS_Point(3000, 0), New TGIS_Point(3000, 3000), New TGIS_Point(0, 3000)}
            shp.AddPoint(Ecke)
        Next
        Gebiet.Params.Area.Color = Drawing.Color.Red
        Dim Seite As Drawing.Bitmap = Nothing
        Dim Uhr As New Timer With {.Interval = 50}
        AddHandler Uhr.Tick, Sub()
                                 Dim Blatt As TGIS_ControlPrintPreview = Application.OpenForms.Cast(Of Form).SelectMany(Function(f) f.Controls.OfType(Of TGIS_ControlPrintPreview)).FirstOrDefault
                                 If Blatt Is Nothing Then Exit Sub
                                 Uhr.Stop()
                                 Seite = New Drawing.Bitmap(Blatt.Width, Blatt.Height)
                                 Blatt.DrawToBitmap(Seite, Blatt.ClientRectangle)
                                 Blatt.FindForm.Close()
                             End Sub
        Bedienen(Of Umgebungslärm.PrintPreview)(Sub(Vorschau)
                                                    Uhr.Start()
                                                    Steuerelement(Of Button)(Vorschau, "Button4").PerformClick()
                                                End Sub)
        Menüpunkt(Form1, "PrintToolStripMenuItem").PerformClick()
        Uhr.Stop()
        Form1.Close()

        Assert.NotNull(Seite)
        Assert.Equal(Drawing.Color.Red.ToArgb, Seite.GetPixel(Seite.Width \ 2, Seite.Height \ 2).ToArgb)
    End Sub

End Class
