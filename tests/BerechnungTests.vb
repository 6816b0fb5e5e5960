Imports System.Reflection
Imports System.Xml.Linq
Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' Calculation menu: a new project with one industry point source, one building and receivers,
''' calculated as the user runs it.
''' </summary>
Public Class BerechnungTests

    Friend Shared Function Modul(ByVal Name As String) As Object
        Dim Module1 As Type = GetType(Form1).Assembly.GetType("Umgebungslärm.Module1")
        If IsNothing(Module1.GetField(Name)) Then Return Module1.GetProperty(Name).GetValue(Nothing)
        Return Module1.GetField(Name).GetValue(Nothing)
    End Function

    Friend Shared Sub Klicke(ByVal F As Form1, ByVal Menue As String)
        CType(GetType(Form1).GetProperty(Menue, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripItem).PerformClick()
    End Sub

    Private Shared Function Shape(ByVal Layer As TGIS_LayerVector, ByVal Art As TGIS_ShapeType, ByVal Felder As Dictionary(Of String, Object), ParamArray Punkte() As Double) As TGIS_Shape
        Dim shp As TGIS_Shape = Layer.CreateShape(Art)
        shp.AddPart()
        For i As Integer = 0 To Punkte.Length - 1 Step 2
            shp.AddPoint(New TGIS_Point(Punkte(i), Punkte(i + 1)))
        Next
        For Each Feld In Felder
            shp.SetField(Feld.Key, Feld.Value)
        Next
        Return shp
    End Function

    ''' <summary>
    ''' Point source Lw 100 dB(A) 2 m high at (1000, 1000), a 10 m high building south of it,
    ''' receivers 4 m high at 50 m (IP1) and 100 m (IP2) east.
    ''' </summary>
    Friend Shared Function Projekt() As Form1
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Rechnung.MKS"))
        Dim Felder = LayerVerwaltung.dBFelder
        Assert.True(F.CreateNewLayer("PQ", TGIS_ShapeType.Point, Objektarten.Punktquelle, Felder.Punktquelle, Felder.PunktquelleErg))
        Assert.True(F.CreateNewLayer("Haus", TGIS_ShapeType.Polygon, Objektarten.Gebäude, Felder.Gebäude, Felder.GebäudeErg))
        Assert.True(F.CreateNewLayer("IP", TGIS_ShapeType.Point, Objektarten.Immissionspunkte, Felder.Immissionspunkt, Felder.ImmissionspunktErg))
        Dim GIS = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Dim Spek As New SpekternClass.Spektrum("Pumpe", "SP1", 80, 85, 90, 93, 95, 93, 88, 80, "", 0, 0, 0, "")
        Modul("Spek_dB").AddSpektrum(Spek)
        Shape(GIS.Get("PQ"), TGIS_ShapeType.Point, New Dictionary(Of String, Object) From {{"NAME", "Pumpe"}, {"SPECT_ID", "SP1"}, {"LW_D", 100}, {"LW_E", 100}, {"LW_N", 100}, {"Z1_Rel", 2}}, 1000, 1000)
        Shape(GIS.Get("Haus"), TGIS_ShapeType.Polygon, New Dictionary(Of String, Object) From {{"NAME", "Haus"}, {"Z1_Rel", 10}}, 980, 940, 1020, 940, 1020, 960, 980, 960)
        Shape(GIS.Get("IP"), TGIS_ShapeType.Point, New Dictionary(Of String, Object) From {{"NAME", "IP1"}, {"Z1_Rel", 4}}, 1050, 1000)
        Shape(GIS.Get("IP"), TGIS_ShapeType.Point, New Dictionary(Of String, Object) From {{"NAME", "IP2"}, {"Z1_Rel", 4}}, 1100, 1000)
        Return F
    End Function

    ''' <summary>
    ''' Calculation › Einzelpunkt, then the receiver table: levels fall with distance. The kernel's
    ''' result table path names the file the calculation wrote.
    ''' </summary>
    <Fact>
    Public Sub EinzelpunktRechnungZeigtPegelInDerErgebnistabelle()
        Dim F As Form1 = Projekt()
        Klicke(F, "SinglePointToolStripMenuItem")
        Assert.True(File.Exists(CStr(Modul("RKern").SetErgTabPath).Replace("\", "/")), Modul("RKern").SetErgTabPath)
        Klicke(F, "ResultTableToolStripMenuItem")
        Dim Tabelle As Form = Modul("EinzelPunkt_Erg_Form")
        Dim Zeilen As DataGridView = Steuerelement(Of DataGridView)(Tabelle, "DataGridView1")
        Dim Lde As New Dictionary(Of String, Double)
        For Each IP As String In {"IP1", "IP2"}
            Steuerelement(Of ComboBox)(Tabelle, "CmbIP").SelectedItem = IP
            Steuerelement(Of Button)(Tabelle, "Button6").PerformClick()
            Lde(CStr(Zeilen("IPName", 0).Value)) = CDbl(Zeilen("Lde", 0).Value)
        Next
        Tabelle.Close()
        F.Close()

        ' TA Lärm day: Lw 99.7 - Adiv 45.0 - Aatm 0.3 + 3 (hard ground) + 10 lg((12 + 4·10^0.6)/16) = 59.3 dB(A) at 50 m.
        Assert.Equal(59.3, Lde("IP1"), 1)
        Assert.True(Lde("IP1") > Lde("IP2"))
    End Sub

    ''' <summary>
    ''' Calculation › Vorbereitung opens with the project's grid width; OK stores a new grid width and a
    ''' constant C0 that the next calculation file (Calculation › Erzeuge Berechnungsdateien) carries.
    ''' </summary>
    <Fact>
    Public Sub SetupSpeichertRasterweiteUndC0FuerDieBerechnungsdatei()
        Dim F As Form1 = Projekt()
        Dim Geoeffnet As Decimal
        Bedienen(Of Setup)(Sub(S)
                               Geoeffnet = Steuerelement(Of NumericUpDown)(S, "GridWidth").Value
                               Steuerelement(Of NumericUpDown)(S, "GridWidth").Value = 5
                               Steuerelement(Of RadioButton)(S, "RBtnKonstant").Checked = True
                               Steuerelement(Of NumericUpDown)(S, "C0_Konst_Val").Value = 3
                               Steuerelement(Of Button)(S, "Button2").PerformClick()
                           End Sub)
        Klicke(F, "PreparationToolStripMenuItem")
        Klicke(F, "CreateToolStripMenuItem")
        Dim Setup = Modul("ProjSetup")
        Dim Datei As XElement = XElement.Load(Path.Combine(Setup.General.PathToCalculationFolder.Replace("\", "/"), "CalcXML.xml"))
        ' Written in the German export culture, a C0 of 2.5 keeps its decimal comma apart from the list separator.
        Setup.Meteorologie.C0_KonstantFactor_D = 2.5
        Setup.General.changeculture_calcXML = True
        Dim Deutsch As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".xml")
        Assert.True(GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetMethod("Write_Calc_XML").Invoke(Nothing, {Deutsch, Nothing, Nothing, False, Nothing}))
        Setup.General.changeculture_calcXML = False
        F.Close()

        Assert.Equal(10D, Geoeffnet)
        Assert.Equal("5", Datei.Element("Setup").Element("GridWidth").Value)
        Assert.StartsWith("3,3,3,", Datei.Element("Setup").Element("C0_D").Value)
        Assert.Equal(Enumerable.Repeat("2,5", 36), XElement.Load(Deutsch).Element("Setup").Element("C0_D").Value.Split(";"c))
    End Sub

    ''' <summary>
    ''' Calculation › Lärmkarte (or another calculation of BerechnungsInfo), waiting for the background calculation to end.
    ''' </summary>
    Private Shared Sub Laermkarte(ByVal F As Form1, Optional ByVal Menue As String = "RasterToolStripMenuItem")
        Klicke(F, Menue)
        Dim Info As Form = Application.OpenForms.OfType(Of BerechnungsInfo).First
        Dim Ende As Date = Now.AddSeconds(60)
        While Not Steuerelement(Of Button)(Info, "Button1").Enabled And Now < Ende
            Application.DoEvents()
        End While
        Info.Close()
    End Sub

    ''' <summary>
    ''' Tools › Grid-Operationen: the day and night noise maps added energetically into a new grid.
    ''' </summary>
    <Fact>
    Public Sub GridOperationAddiertLaermkartenEnergetisch()
        Dim F As Form1 = Projekt()
        Dim Setup = Modul("ProjSetup")
        Setup.Raster.XMin = 950 : Setup.Raster.XMax = 1150 : Setup.Raster.YMin = 900 : Setup.Raster.YMax = 1100
        Laermkarte(F)
        Dim Ordner As String = Setup.General.PathToResultsFolder.Replace("\", "/")
        Klicke(F, "GridOperationsToolStripMenuItem")
        Dim Dialog As Form = Application.OpenForms.OfType(Of GridOperations).First
        Steuerelement(Of TextBox)(Dialog, "TextBox1").Text = Path.Combine(Ordner, "Rechnung_Indu_D.grd")
        Steuerelement(Of TextBox)(Dialog, "TextBox2").Text = Path.Combine(Ordner, "Rechnung_Indu_N.grd")
        Steuerelement(Of Button)(Dialog, "BtnGesammt").Text = "++"
        Steuerelement(Of TextBox)(Dialog, "TextBox7").Text = "Summe"
        Steuerelement(Of Button)(Dialog, "BtnCalc").PerformClick()
        ' The plain sum "+" adds the levels of both maps.
        Steuerelement(Of Button)(Dialog, "BtnGesammt").Text = "+"
        Steuerelement(Of TextBox)(Dialog, "TextBox7").Text = "Plus"
        Steuerelement(Of Button)(Dialog, "BtnCalc").PerformClick()
        Dialog.Close()
        F.Close()
        Dim Wert As Func(Of String, Integer, Double) = Function(Name, Zeile) Val(File.ReadAllLines(Path.Combine(Ordner, Name & ".grd"))(6 + Zeile).Split(" "c)(10))

        ' Each row of the result lies where the rows of the noise maps lie, the top and bottom ones too.
        For Each Zeile As Integer In {0, 10, 19}
            Assert.Equal(10 * Math.Log10(10 ^ (Wert("Rechnung_Indu_D", Zeile) / 10) + 10 ^ (Wert("Rechnung_Indu_N", Zeile) / 10)), Wert("Summe", Zeile), 1)
            Assert.Equal(Wert("Rechnung_Indu_D", Zeile) + Wert("Rechnung_Indu_N", Zeile), Wert("Plus", Zeile), 1)
        Next
    End Sub

    ''' <summary>
    ''' Calculation › Lärmkarte: the noise map grid of the project's grid extent is calculated in the
    ''' background and written to the results folder.
    ''' </summary>
    <Fact>
    Public Sub LaermkarteRechnetRasterImHintergrund()
        Dim F As Form1 = Projekt()
        Dim Setup = Modul("ProjSetup")
        Setup.Raster.XMin = 950 : Setup.Raster.XMax = 1150 : Setup.Raster.YMin = 900 : Setup.Raster.YMax = 1100
        Laermkarte(F)
        Dim Zeilen() As String = File.ReadAllLines(Path.Combine(Setup.General.PathToResultsFolder.Replace("\", "/"), "Rechnung_Indu_DE.grd"))
        ' The building unticked in the Calculation Layers tab, calculated again.
        Steuerelement(Of TabControl)(F, "TabControl1").SelectedTab = Steuerelement(Of TabPage)(F, "TabPage3")
        Steuerelement(Of ListView)(F, "ListView2").FindItemWithText("Haus").Checked = False
        Laermkarte(F)
        Dim Ohne() As String = File.ReadAllLines(Path.Combine(Setup.General.PathToResultsFolder.Replace("\", "/"), "Rechnung_Indu_DE.grd"))
        F.Close()
        Dim Pegel As Func(Of Integer, Integer, Double) = Function(Zeile, Spalte) Val(Zeilen(6 + Zeile).Split(" "c)(Spalte))

        Assert.Equal("NCOLS 20", Zeilen(0))
        ' Cell centre (1055, 995), 55 m east of the source: as the receiver IP1 (59.3 dB at 50 m).
        Assert.InRange(Pegel(10, 10), 57.0, 59.3)
        ' 75 m north in the open and 75 m south behind the building.
        Assert.True(Pegel(2, 5) - Pegel(17, 5) > 5, Pegel(2, 5) & " / " & Pegel(17, 5))
        ' Without the building both lie in the open.
        Assert.Equal(Pegel(2, 5), Val(Ohne(6 + 17).Split(" "c)(5)), 1)
    End Sub

    ''' <summary>
    ''' Calculation › results › Summenpegel after the single-point calculation: one row per receiver;
    ''' the calculation protocol lists its messages.
    ''' </summary>
    <Fact>
    Public Sub SummenpegelTabelleZeigtJedenEmpfaenger()
        Dim F As Form1 = Projekt()
        Klicke(F, "SinglePointToolStripMenuItem")
        Klicke(F, "SumLevelToolStripMenuItem")
        Dim Tabelle As Rechenkern.Gesammt_Erg = Modul("Gesammt_Erg_Form")
        Dim Zeilen As DataGridView = Tabelle.GetSumTab
        Dim Namen As String = String.Join(" ", Zeilen.Rows.Cast(Of DataGridViewRow).Select(Function(z) z.Cells("IPName").Value))
        Dim Lde As Double = CDbl(Zeilen("Lde", 0).Value)
        Tabelle.Close()
        Klicke(F, "CalculationInfoToolStripMenuItem")
        Dim Protokoll As Form = Application.OpenForms.OfType(Of RKern_Protokoll).First
        Dim Meldungen As String = Steuerelement(Of Control)(Protokoll, "RichTextBoxPrintCtrl1").Text
        Protokoll.Close()
        F.Close()

        Assert.Contains("ProjectName: Rechnung", Meldungen)
        Assert.Equal("IP1 IP2", Namen)
        Assert.Equal(59.3, Lde, 1)
    End Sub

    ''' <summary>
    ''' A module (.mdx, written as Calculation › Erstelle Modul writes it) holding the point source, placed
    ''' by a module layer; Calculation › Modul Berechnung writes its levels per receiver to Modulberechnung.csv.
    ''' </summary>
    <Fact>
    Public Sub ModulBerechnungSchreibtPegelJeEmpfaenger()
        Dim F As Form1 = Projekt()
        Dim Setup = Modul("ProjSetup")
        Dim Layer = Modul("LayerV").LayerListe
        Dim Datei As String = Setup.General.PathToCalculationFolder & "\Pumpe.mdx"
        Dim GIS = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        ' IP3 1 m over a flat terrain at 100 m, given by its absolute height.
        Shape(GIS.Get("IP"), TGIS_ShapeType.Point, New Dictionary(Of String, Object) From {{"NAME", "IP3"}, {"Z1_Abs", 101}}, 1000, 1200)
        Assert.True(F.CreateNewLayer("Hoehe", TGIS_ShapeType.Point, Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg))
        For Each x As Double In {900, 1200}
            For Each y As Double In {900, 1300}
                Shape(GIS.Get("Hoehe"), TGIS_ShapeType.Point, New Dictionary(Of String, Object) From {{"Z_Abs", 100}}, x, y)
            Next
        Next
        Bedienen(Of CreateTerrain)(Sub(T) Steuerelement(Of Button)(T, "Button1").PerformClick())
        Klicke(F, "CreateTerrainGridToolStripMenuItem")
        Klicke(F, "SinglePointToolStripMenuItem")
        Dim Einzelpunkt() As Double = {"IP1", "IP3"}.Select(Function(IP) CDbl(Modul("RKern").ErgTab.ds.Ergebnisse.Select("IPName = '" & IP & "'")(0)("Lde"))).ToArray
        Layer("IP").VerwendeInBerechnung = False
        Layer("Haus").VerwendeInBerechnung = False
        Setup.General.CalcArt = "1/Einzelpunkt"
        Assert.True(GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetMethod("Write_Calc_XML").Invoke(Nothing, {Datei, Nothing, Nothing, False, Nothing}))
        Layer("IP").VerwendeInBerechnung = True
        Layer("Haus").VerwendeInBerechnung = True
        Layer("PQ").VerwendeInBerechnung = False
        Assert.True(F.CreateNewLayer("Module", TGIS_ShapeType.Point, Objektarten.Modul, LayerVerwaltung.dBFelder.Modul, LayerVerwaltung.dBFelder.ModulErg))
        Shape(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Module"), TGIS_ShapeType.Point,
              New Dictionary(Of String, Object) From {{"ID", "M1"}, {"NAME", "Pumpe"}, {"MOD_PATH", Datei}, {"STATUS", 0}, {"ANGLE", 0}}, 1000, 1000)
        ' At the end the program opens the CSV with its associated program; none here, so a message box.
        Antworten(MsgBoxResult.Ok)
        Klicke(F, "ModuleCalculationToolStripMenuItem")
        Dim Zeilen() As String = File.ReadAllLines(Path.Combine(Setup.General.PathToResultsFolder.Replace("\", "/"), "Modulberechnung.csv"))
        Klicke(F, "ShowModulesToolStripMenuItem")
        Dim Ansicht As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("MODUL_VIEW")
        Dim Quelle As TGIS_Shape = Ansicht.FindFirst(Ansicht.Extent)
        F.Close()

        ' Calculation › Zeige zugeordnete Module shows the module's source where the module is placed.
        Assert.Equal("Pumpe", CStr(Quelle.GetField("NAME")))
        Assert.Equal(1000.0, Quelle.GetPoint(0, 0).X, 3)

        Assert.Equal(4, Zeilen.Length)
        Dim IP1() As String = Zeilen(1).Split(";"c), IP2() As String = Zeilen(2).Split(";"c)
        Assert.Equal({"M1", "Pumpe", "IP1"}, IP1.Take(3))
        ' The same receiver and source calculated as single point (Calculation › Einzelpunkt) give the same level.
        Assert.Equal(Einzelpunkt(0), Val(IP1(9)), 1)
        Assert.Equal(Einzelpunkt(1), Val(Zeilen(3).Split(";"c)(9)), 1)
        Assert.True(Val(IP1(9)) > Val(IP2(9)))
    End Sub

    ''' <summary>
    ''' A receiver layer that is listed but no longer in the map is left out of the calculation file;
    ''' the receivers of a later receiver layer are still written.
    ''' </summary>
    <Fact>
    Public Sub FehlenderEmpfaengerLayerUebergehtNurDiesenLayer()
        Dim F As Form1 = Projekt()
        Dim GIS = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Assert.True(F.CreateNewLayer("IP_B", TGIS_ShapeType.Point, Objektarten.Immissionspunkte, LayerVerwaltung.dBFelder.Immissionspunkt, LayerVerwaltung.dBFelder.ImmissionspunktErg))
        Shape(GIS.Get("IP_B"), TGIS_ShapeType.Point, New Dictionary(Of String, Object) From {{"NAME", "IP4"}, {"Z1_Rel", 4}}, 1000, 1100)
        GIS.Delete("IP")
        Modul("ProjSetup").General.CalcArt = "1/Einzelpunkt"
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".xml")
        Assert.True(GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetMethod("Write_Calc_XML").Invoke(Nothing, {Datei, Nothing, Nothing, False, Nothing}))
        F.Close()

        Assert.Equal({"IP4"}, XElement.Load(Datei).Descendants("IP").Select(Function(IP) IP.Element("NAME").Value))
    End Sub

    ''' <summary>
    ''' Calculation › Emissions-Tabelle lists the point source with its sound power.
    ''' </summary>
    <Fact>
    Public Sub EmissionstabelleZeigtDieQuelle()
        Dim F As Form1 = Projekt()
        Klicke(F, "EmissionTableToolStripMenuItem")
        Dim Tabelle As Form = Application.OpenForms.OfType(Of Emission_Alle_Quellen).First
        Dim Zeilen As DataGridView = Steuerelement(Of DataGridView)(Tabelle, "DataGridView1")
        Dim Zeile As String = String.Join(" ", {"LAYER", "NAME", "LW_D"}.Select(Function(Spalte) Zeilen(Spalte, 0).Value))
        ' The key V alone pastes nothing; pasting 95 into LW_D, then Undo, gives back 100; Reload after the source is deleted leaves no row.
        Dim Quelle As TGIS_Shape = CType(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("PQ"), TGIS_LayerVector).FindFirst()
        Clipboard.SetText("95")
        Zeilen.CurrentCell = Zeilen("LW_D", 0)
        Druecken(Zeilen, Keys.V)
        Dim NachV As Object = Quelle.GetField("LW_D")
        CType(Tabelle, Emission_Alle_Quellen).PasteData(Zeilen)
        Steuerelement(Of ToolStrip)(F, "ToolStrip2").Items("BtnUndo").PerformClick()
        Dim LwD As Object = Quelle.GetField("LW_D")
        Quelle.Delete()
        CType(GetType(Emission_Alle_Quellen).GetProperty("ToolStripButton1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Tabelle), ToolStripItem).PerformClick()
        Dim Rest As Integer = Zeilen.RowCount
        Tabelle.Close()
        F.Close()

        Assert.Equal("PQ Pumpe 100", Zeile)
        Assert.Equal(100.0, CDbl(NachV))
        Assert.Equal(100.0, CDbl(LwD))
        Assert.Equal(0, Rest)
    End Sub

    ''' <summary>
    ''' Calculation › Erstelle Gelände from a layer of height points on a tilted plane z = 100 + 0.01 x:
    ''' the saved terrain gives the plane's height between the points and the project uses it.
    ''' </summary>
    <Fact>
    Public Sub GelaendeAusHoehenpunkten()
        Dim F As Form1 = Projekt()
        Assert.True(F.CreateNewLayer("Hoehe", TGIS_ShapeType.Point, Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg))
        Dim Layer = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Hoehe")
        For Each x As Double In {900, 1000, 1100, 1200}
            For Each y As Double In {900, 1000, 1100}
                Shape(Layer, TGIS_ShapeType.Point, New Dictionary(Of String, Object) From {{"Z_Abs", 100 + 0.01 * x}}, x, y)
            Next
        Next
        Bedienen(Of CreateTerrain)(Sub(T) Steuerelement(Of Button)(T, "Button1").PerformClick())
        Klicke(F, "CreateTerrainGridToolStripMenuItem")
        Dim Setup = Modul("ProjSetup")
        Dim Gelaende As New Rechenkern.Super_Grid
        Dim Geoeffnet As Boolean = Gelaende.open(Setup.General.PathToTerrainFile.Replace("\", "/"), 1)
        Dim Verwendet As Boolean = Setup.Terrain.UseTerrain
        Klicke(F, "ShowTriangulationToolStripMenuItem")
        Dim Dreiecke As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Triangulation")
        Dim Anzahl As Integer = Dreiecke.Loop().Cast(Of TGIS_Shape).Count
        Antworten(MsgBoxResult.Ok)
        Klicke(F, "ExportTerrainToGridToolStripMenuItem")
        Dim Raster() As String = File.ReadAllLines(Setup.General.PathToGridFolder.Replace("\", "/") & "/Terrain_Grid.grd")
        F.Close()

        Assert.True(Geoeffnet)
        Assert.True(Verwendet)
        ' 4 x 3 points: 3 x 2 squares of two triangles each.
        Assert.Equal(12, Anzahl)
        ' Tools › export terrain to grid: cells inside the terrain (NODATA 0 outside) hold the plane's heights.
        Dim Hoehen = Raster.Skip(6).SelectMany(Function(Zeile) Zeile.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)).Select(Function(Wert) Val(Wert)).Where(Function(z) z <> 0).ToList
        Assert.Equal(30 * 20, Hoehen.Count)
        Assert.True(Hoehen.All(Function(z) z >= 109 And z <= 112))
        Assert.Equal(110.53, Gelaende.Get_Super_Z(1053, 1021), 6)
    End Sub

    ''' <summary>
    ''' Calculation › Einzelpunkt over a terrain (Erstelle Gelände) at 100 m with a 115 m ridge at x 1025,
    ''' between the source and IP1: the crest is a terrain edge that screens IP1 below its 59.3 dB(A) over flat ground.
    ''' </summary>
    <Fact>
    Public Sub GelaenderueckenSchirmtEmpfaengerAb()
        Dim F As Form1 = Projekt()
        Assert.True(F.CreateNewLayer("Hoehe", TGIS_ShapeType.Point, Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg))
        For Each x As Double In {900, 1000, 1025, 1100}
            For Each y As Double In {900, 1100}
                Shape(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Hoehe"), TGIS_ShapeType.Point, New Dictionary(Of String, Object) From {{"Z_Abs", If(x = 1025, 115, 100)}}, x, y)
            Next
        Next
        Bedienen(Of CreateTerrain)(Sub(T) Steuerelement(Of Button)(T, "Button1").PerformClick())
        Klicke(F, "CreateTerrainGridToolStripMenuItem")
        Klicke(F, "SinglePointToolStripMenuItem")
        Dim Lde As Double = Modul("RKern").ErgTab.ds.Ergebnisse.Select("IPName = 'IP1'")(0)("Lde")
        F.Close()

        Assert.InRange(Lde, 25.0, 54.0)
    End Sub

    ''' <summary>
    ''' Calculation › Varianten: a new variant takes all sources of the active layer.
    ''' </summary>
    <Fact>
    Public Sub VarianteNimmtQuellenDesAktivenLayers()
        Dim F As Form1 = Projekt()
        F.ALayerName = "PQ"
        Klicke(F, "VariantsToolStripMenuItem")
        Dim Varianten As Emission_Tabelle = Application.OpenForms.OfType(Of Emission_Tabelle).First
        Varianten.InitNewTab("A")
        CType(GetType(Emission_Tabelle).GetProperty("InsertAllSourcesFromActiveLayerToolStripMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Varianten), ToolStripItem).PerformClick()
        Dim Zeilen As DataGridView = Steuerelement(Of DataGridView)(Varianten, "DataGridView1")
        Dim Quellen As String = String.Join(" ", Zeilen.Rows.Cast(Of DataGridViewRow).Where(Function(z) Not z.IsNewRow AndAlso Not IsDBNull(z.Cells("Layer").Value)).Select(Function(z) z.Cells("Layer").Value & "/" & z.Cells("Kommentar").Value))
        ' Subtotals (NR "ZS") below the source, the second one over a section without sources; Refresh table.
        Dim Zeile As Integer = Zeilen.Rows.Cast(Of DataGridViewRow).First(Function(z) Not IsDBNull(z.Cells("Layer").Value)).Index
        Zeilen("NR", Zeile + 1).Value = "ZS"
        Zeilen("NR", Zeile + 2).Value = "ZS"
        CType(GetType(Emission_Tabelle).GetProperty("ToolStripButton7", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Varianten), ToolStripItem).PerformClick()
        Dim Summen As List(Of Object) = Enumerable.Range(Zeile, 3).Select(Function(i) Zeilen("Lw_LmE_D", i).Value).ToList
        Varianten.Close()
        F.Close()

        Assert.Equal("PQ/Pumpe", Quellen)
        ' The first subtotal is the source's level, the one over no source stays empty (not -Infinity).
        Assert.Equal(Summen(0), Summen(1))
        Assert.Equal(DBNull.Value, Summen(2))
    End Sub

    ''' <summary>
    ''' Calculation › Varianten, CSV export of a variant with rail sources of both kinds (Schall 03 and
    ''' Schall 03-2012), right after they are inserted: each kind's sources keep their own rail file,
    ''' and a train row can be deleted in the train tables afterwards.
    ''' </summary>
    <Fact>
    Public Sub VarianteExportiertBeideSchienenartenAlsCsv()
        Dim F As Form1 = Projekt()
        Dim Felder = LayerVerwaltung.dBFelder
        Assert.True(F.CreateNewLayer("Bahn", TGIS_ShapeType.Arc, Objektarten.Schiene, Felder.Schiene, Felder.SchieneErg))
        Assert.True(F.CreateNewLayer("Bahn12", TGIS_ShapeType.Arc, Objektarten.Schall_03_2012, Felder.Schall03_12, Felder.Schall03_12Erg))
        Shape(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Bahn"), TGIS_ShapeType.Arc, New Dictionary(Of String, Object) From {{"NAME", "Altstrecke"}}, 900, 1100, 1100, 1100)
        Shape(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Bahn12"), TGIS_ShapeType.Arc, New Dictionary(Of String, Object) From {{"NAME", "Neustrecke"}}, 900, 1150, 1100, 1150)
        Klicke(F, "VariantsToolStripMenuItem")
        Dim Varianten As Emission_Tabelle = Application.OpenForms.OfType(Of Emission_Tabelle).First
        Varianten.InitNewTab("A")
        CType(GetType(Emission_Tabelle).GetProperty("InsertAllSourcesToolStripMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Varianten), ToolStripItem).PerformClick()
        ' Exported under a German culture, a train count of 2.5 and the pump spectrum's level
        ' 99.68 keep their decimal point.
        Modul("Zug_dB_Schall_03_12").ZugBL(0).Anz_Tag_h = 2.5
        Dim Kultur As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        CType(GetType(Emission_Tabelle).GetProperty("CsvExportToolStripMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Varianten), ToolStripItem).PerformClick()
        Threading.Thread.CurrentThread.CurrentCulture = Kultur
        Varianten.Close()
        Dim Ergebnisse As String = Modul("ProjSetup").General.PathToResultsFolder.Replace("\", "/")
        ' The rail files of a folder, each with the sources it lists.
        Dim Schienendateien As Func(Of String, String) = Function(Ordner) String.Join(" ", Directory.GetFiles(Ergebnisse & Ordner, "rail*").OrderBy(Function(D) D).Select(
            Function(D) Path.GetFileName(D) & ":" & String.Join("+", {"Altstrecke", "Neustrecke"}.Where(Function(Name) File.ReadAllText(D).Contains(Name)))))
        Dim Variante As String = Schienendateien("/CSV_A")
        Dim Dezimalwerte As String = File.ReadAllText(Ergebnisse & "/CSV_A/rail_2012_category.csv") & File.ReadAllText(Ergebnisse & "/CSV_A/spec.csv")
        ' Tools › calculation tables to CSV: the same for the project's layers.
        Klicke(F, "SinglePointToolStripMenuItem")
        Bedienen(Of FormComboSelection)(Sub(D) Steuerelement(Of Button)(D, "Button1").PerformClick())
        Klicke(F, "XportCalcTablesToCSVToolStripMenuItem")
        Dim Gesamt As String = Schienendateien("/CSV")
        ' View › Train Classes after the exports: in each table a row is added from its menu,
        ' then selected and deleted with the Delete key, so the list is as long as before.
        Dim Listen As IList() = {Modul("Zug_dB").ZugBL, Modul("Zug_dB_Schall_03_12").ZugBL}
        Dim Vorher As Integer() = Listen.Select(Function(L) L.Count).ToArray
        For Each Tabelle As String() In {({"ZugkategorieDBaseToolStripMenuItem", "ToolStripButton3"}), ({"TrainClassesSchall032012ToolStripMenuItem", "MS_AddRow"})}
            Bedienen(Of Form)(Sub(Z)
                                  CType(Z.GetType.GetProperty(Tabelle(1), BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Z), ToolStripItem).PerformClick()
                                  Dim Raster As DataGridView = Steuerelement(Of DataGridView)(Z, "DataGridView1")
                                  Raster.Rows(Raster.Rows.Count - 1).Selected = True
                                  Druecken(Raster, Keys.Delete)
                              End Sub)
            Klicke(F, Tabelle(0))
        Next
        Dim Nachher As Integer() = Listen.Select(Function(L) L.Count).ToArray
        F.Close()

        Assert.Equal("rail_.csv:Altstrecke rail_2012_.csv:Neustrecke rail_2012_category.csv: rail_category.csv:", Variante)
        Assert.Equal("rail_.csv:Altstrecke rail_2012_.csv:Neustrecke rail_category.csv:", Gesamt)
        Assert.Equal(Vorher, Nachher)
        Assert.Contains(",2.5,", Dezimalwerte)
        Assert.Contains(",99.68,", Dezimalwerte)
    End Sub

    ''' <summary>
    ''' Tools › calculation tables to CSV where a file cannot be written (a folder of its name stands in
    ''' its place): the user is told in a message box.
    ''' </summary>
    <Fact>
    Public Sub CsvExportMeldetNichtGeschriebeneDatei()
        Dim F As Form1 = Projekt()
        Klicke(F, "SinglePointToolStripMenuItem")
        ' Under Schall 03-2012 the train categories go to rail_category.csv.
        Modul("ProjSetup").General.Regulation_Railroad = RailRoad.SCHALL03_12
        Dim Dateien() As String = {"calculation_info.csv", "rail_category.csv"}
        For Each Datei As String In Dateien
            Directory.CreateDirectory(Modul("ProjSetup").General.PathToResultsFolder.Replace("\", "/") & "/CSV/" & Datei)
        Next
        Dim Meldungen As New List(Of String)
        Dim Uhr As New Timer With {.Interval = 50}
        AddHandler Uhr.Tick, Sub()
                                 Dim Box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(M) M.Visible AndAlso M.GetType.Name = "MessageBoxForm")
                                 If Box Is Nothing Then Exit Sub
                                 Meldungen.Add(CStr(Box.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Box)))
                                 Box.DialogResult = DialogResult.OK
                             End Sub
        Uhr.Start()
        Bedienen(Of FormComboSelection)(Sub(D) Steuerelement(Of Button)(D, "Button1").PerformClick())
        Klicke(F, "XportCalcTablesToCSVToolStripMenuItem")
        Uhr.Stop()
        F.Close()

        For Each Datei As String In Dateien
            Assert.Contains(Meldungen, Function(M) M.Contains("/" & Datei))
        Next
    End Sub

    ''' <summary>
    ''' Calculation › Gebäude-Lärmkarte for the building marked for it: the facade levels are
    ''' written to the .BNM file chosen in the save dialog, whose result table shows the highest level per floor.
    ''' </summary>
    <Fact>
    Public Sub GebaeudeLaermkarteSchreibtFassadenpegel()
        Dim F As Form1 = Projekt()
        Dim Haus As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Haus")
        Haus.FindFirst(Haus.Extent).SetField("GLK", "j")
        Dim Setup = Modul("ProjSetup")
        Dim Datei As String = Setup.General.PathToResultsFolder.Replace("\", "/") & "/Haus.BNM"
        Bedienen(Of Form)(Sub(D)
                              D.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Datei
                              D.Controls.OfType(Of Button).First(Function(k) k.Text = "Save").PerformClick()
                          End Sub)
        Laermkarte(F, "BuildingNoiseMapToolStripMenuItem")
        ' Result tables › building opens the file: the ground floor row shows the loudest facade's level.
        Bedienen(Of Form)(Sub(D)
                              D.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Datei
                              D.Controls.OfType(Of Button).First(Function(k) k.Text = "Open").PerformClick()
                          End Sub)
        Klicke(F, "BuildingToolStripMenuItem1")
        Dim Tabelle As Form = Application.OpenForms.OfType(Of GLK_Erg_Tabelle).First
        Dim Tabellenwert As Double = CDbl(Steuerelement(Of DataGridView)(Tabelle, "DataGridView1")("LeqD", 0).Value)
        Tabelle.Close()
        ' Cancel in the save dialog starts no calculation (which would overwrite the file and disable the menu item).
        Bedienen(Of Form)(Sub(D) D.DialogResult = DialogResult.Cancel)
        Klicke(F, "BuildingNoiseMapToolStripMenuItem")
        Dim Frei As Boolean = CType(GetType(Form1).GetProperty("BuildingNoiseMapToolStripMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripItem).Enabled
        F.Close()

        Assert.True(Frei)
        Dim Erdgeschoss As Func(Of String, Double) = Function(Richtung) Val(XElement.Load(Datei).Descendants("Facade").First(Function(Fassade) Fassade.Element("Direction").Value = Richtung).Element("Col").Element("LeqD_n").Value.Split(";"c)(0))
        ' North facade 40 m from the source: 99.7 - 43.0 - 0.2 + 3 = 59.5 dB(A); the south facade lies in its shadow.
        Assert.InRange(Erdgeschoss("North"), 58.0, 62.0)
        Assert.True(Erdgeschoss("South") < Erdgeschoss("North") - 15)
        Assert.Equal(XElement.Load(Datei).Descendants("Col").Max(Function(Spalte) Val(Spalte.Element("LeqD_n").Value.Split(";"c)(0))), Tabellenwert, 1)
    End Sub

    ''' <summary>
    ''' Calculation › Zeige Gebäude-Lärmkarte on a .BNM file that breaks off early: the user is told
    ''' in a message box.
    ''' </summary>
    <Fact>
    Public Sub GebaeudeLaermkarteMeldetAbgebrocheneDatei()
        Dim F As Form1 = Projekt()
        Dim Ordner As String = Modul("ProjSetup").General.PathToResultsFolder.Replace("\", "/")
        Directory.CreateDirectory(Ordner)
        File.WriteAllText(Ordner & "/Haus.BNM", "<BuildingNoiseMap><Building><Name>Haus</Name>")
        Bedienen(Of Form)(Sub(D)
                              D.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Ordner & "/Haus.BNM"
                              D.Controls.OfType(Of Button).First(Function(k) k.Text = "Open").PerformClick()
                          End Sub)
        Dim Meldung As Form = Nothing
        Dim Uhr As New Timer With {.Interval = 50}
        AddHandler Uhr.Tick, Sub()
                                 Meldung = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(M) M.Visible AndAlso M.GetType.Name = "MessageBoxForm")
                                 If Meldung Is Nothing Then Exit Sub
                                 Uhr.Stop()
                                 Meldung.DialogResult = DialogResult.OK
                             End Sub
        Uhr.Start()
        Klicke(F, "ShowBuildingNoiseMapToolStripMenuItem")
        Uhr.Stop()
        F.Close()

        Assert.NotNull(Meldung)
    End Sub

    ''' <summary>
    ''' Calculation › Vertikale Lärmkarte along a section line 50 m north of the source.
    ''' </summary>
    <Fact>
    Public Sub VertikaleLaermkarteEntlangDesSchnitts()
        Dim F As Form1 = Projekt()
        Assert.True(F.CreateNewLayer("Schnitt", TGIS_ShapeType.Arc, Objektarten.VGrid, LayerVerwaltung.dBFelder.VGrid, LayerVerwaltung.dBFelder.VGridErg))
        Shape(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Schnitt"), TGIS_ShapeType.Arc,
              New Dictionary(Of String, Object) From {{"NAME", "S1"}, {"ID", "S1"}, {"Z1_Rel", 20}}, 950, 1050, 1050, 1050)
        Laermkarte(F, "VerticalGridToolStripMenuItem")
        Dim Datei As String = Modul("ProjSetup").General.PathToResultsFolder.Replace("\", "/") & "/Rechnung_VGrid.xml"
        F.Close()
        Dim LeqD As List(Of Double) = XElement.Load(Datei).Descendants("Col").Select(Function(Spalte) Val(Spalte.Element("LeqD").Value.Split(";"c)(0))).ToList

        ' One column every 10 m from the start of the line (the first one half wide at the start).
        Assert.Equal(10, LeqD.Count)
        ' Highest above the source (x 1000), falling to both ends of the section.
        Assert.Equal(LeqD.Max, LeqD(5))
        Assert.True(LeqD(5) > LeqD(0) + 1 And LeqD(5) > LeqD(9) + 1)
    End Sub

    ''' <summary>
    ''' Calculation › VBEB: the inhabitants of the building are counted in the level classes of the
    ''' VBEB table.
    ''' </summary>
    <Fact>
    Public Sub VBEBZaehltBelasteteEinwohner()
        Dim F As Form1 = Projekt()
        Dim Haus As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Haus")
        Haus.FindFirst(Haus.Extent).SetField("EZ", 10)
        ' A second, quiet building 500 m away: its inhabitants fall in no level class.
        Shape(Haus, TGIS_ShapeType.Polygon, New Dictionary(Of String, Object) From {{"NAME", "Haus2"}, {"Z1_Rel", 10}, {"EZ", 1000}}, 1480, 940, 1520, 940, 1520, 960, 1480, 960)
        Laermkarte(F, "VBEBBelastetenzahlenToolStripMenuItem")
        Dim Tabelle As String = File.ReadAllText(Modul("ProjSetup").General.PathToResultsFolder.Replace("\", "/") & "/VBEB.html")
        F.Close()
        Dim Zelle As Func(Of String, Double) = Function(Zeile) Val(Split(Split(Tabelle, "<th>" & Zeile & "</th><th>")(1), "<")(0))

        ' Lden at the facade facing the source (40 m) lies in 60 - 64 dB; no one is counted louder.
        Assert.InRange(Zelle("Insgesamt:"), 0.1, 10.0)
        Assert.Equal(Zelle("Insgesamt:"), Zelle("60 - 64"))
    End Sub

    ''' <summary>
    ''' Calculation › VBEB from the noise map: the project's road noise maps (Lden and night, where the
    ''' grid calculation writes them) class the inhabitants of the building.
    ''' </summary>
    <Fact>
    Public Sub VBEBAusDerLaermkarte()
        Dim F As Form1 = Projekt()
        Dim Haus As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Haus")
        Haus.FindFirst(Haus.Extent).SetField("EZ", 10)
        Dim Ordner As String = Modul("ProjSetup").General.PathToResultsFolder.Replace("\", "/")
        For Each Karte In {"DEN 62", "N 52"}
            Dim Zeilen As New List(Of String) From {"ncols 30", "nrows 30", "xllcenter 855", "yllcenter 805", "cellsize 10", "NODATA_value -99"}
            Zeilen.AddRange(Enumerable.Repeat(String.Join(" ", Enumerable.Repeat(Karte.Split(" "c)(1), 30)), 30))
            File.WriteAllLines(Ordner & "/Rechnung_Road_" & Karte.Split(" "c)(0) & ".grd", Zeilen)
        Next
        Laermkarte(F, "VBEBBelastetenzahlenfromNoiseMapToolStripMenuItem")
        Dim Tabelle As String = File.ReadAllText(Ordner & "/VBEB.html")
        F.Close()
        Dim Zelle As Func(Of String, Double) = Function(Zeile) Val(Split(Split(Tabelle, "<th>" & Zeile & "</th><th>")(1), "<")(0))

        ' Lden 62 dB at every facade point: all 10 inhabitants lie in 60 - 64 dB.
        Assert.Equal(10.0, Zelle("60 - 64"), 1)
    End Sub

    ''' <summary>
    ''' Tools › Erstelle Konturlinien on the noise map grid (loaded as File › Import › noise map
    ''' loads it): isolines at 45, 50 and 55 dB(A) in a new layer.
    ''' </summary>
    <Fact>
    Public Sub IsolinienAusDerLaermkarte()
        Dim F As Form1 = Projekt()
        Dim Setup = Modul("ProjSetup")
        Setup.Raster.XMin = 950 : Setup.Raster.XMax = 1150 : Setup.Raster.YMin = 900 : Setup.Raster.YMax = 1100
        Laermkarte(F)
        Dim Karte As New TGIS_LayerGRD With {.Path = Setup.General.PathToResultsFolder & "\Rechnung_Indu_D.grd", .Name = "Rechnung_Indu_D.grd"}
        Karte.Open()
        Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Add(Karte)
        Modul("LayerV").LayerListe.Add(Karte.Name, New Layer With {.LayerName = Karte.Name, .LayerDateiname = Karte.Path, .Objektart = Objektarten.Lärmkarte, .TatukLayerType = TatukLayerTypes.LayerGRD})
        F.ALayerName = Karte.Name
        Bedienen(Of Extern)(Sub(D)
                                Steuerelement(Of TextBox)(D, "MinVal").Text = "45"
                                Steuerelement(Of TextBox)(D, "MaxVal").Text = "55"
                                Steuerelement(Of TextBox)(D, "StepWidth").Text = "5"
                                Steuerelement(Of TextBox)(D, "LayerName").Text = "Iso"
                                Steuerelement(Of Button)(D, "Button3").PerformClick()
                            End Sub)
        Klicke(F, "CreateContoursToolStripMenuItem1")
        Dim Isolinien As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Iso")
        Dim Pegel As List(Of Double) = Isolinien.Loop().Cast(Of TGIS_Shape).Select(Function(Linie) CDbl(Linie.GetField("Z"))).Distinct.OrderBy(Function(z) z).ToList
        F.Close()

        Assert.Equal({45.0, 50.0, 55.0}, Pegel)
    End Sub

    ''' <summary>
    ''' File › Import › module points: rows entered in the table become points of the active module layer.
    ''' </summary>
    <Fact>
    Public Sub ModulpunkteAusTabelle()
        Dim F As Form1 = Projekt()
        Assert.True(F.CreateNewLayer("Module", TGIS_ShapeType.Point, Objektarten.Modul, LayerVerwaltung.dBFelder.Modul, LayerVerwaltung.dBFelder.ModulErg))
        F.ALayerName = "Module"
        Bedienen(Of Modul_Import)(Sub(D)
                                      Dim Tabelle As DataGridView = Steuerelement(Of DataGridView)(D, "DataGridView1")
                                      Tabelle("X", 0).Value = 1200.0
                                      Tabelle("Y", 0).Value = 1000.0
                                      Tabelle("NAME", 0).Value = "Pumpe 2"
                                      Steuerelement(Of Button)(D, "Button1").PerformClick()
                                  End Sub)
        Klicke(F, "ToolStripMenuItem5")
        Dim Layer As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Module")
        Dim Punkte As String = String.Join(" ", Layer.Loop().Cast(Of TGIS_Shape).Select(Function(P) P.GetField("NAME") & "@" & P.GetPoint(0, 0).X))
        F.Close()

        Assert.Equal("Pumpe 2@1200", Punkte)
    End Sub

    ''' <summary>
    ''' Calculation › results › Gruppenergebnisse: the level of the source's group at each receiver.
    ''' </summary>
    <Fact>
    Public Sub GruppenergebnisseJeEmpfaenger()
        Dim F As Form1 = Projekt()
        Dim Quellen As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("PQ")
        Quellen.FindFirst(Quellen.Extent).SetField("GROUP", "Pumpen")
        Klicke(F, "SinglePointToolStripMenuItem")
        Klicke(F, "GroupLevelToolStripMenuItem")
        Dim Gruppen As Form = Modul("Group_Erg_Form")
        Dim Tag As DataGridView = Gruppen.Controls.OfType(Of TabControl).First.TabPages(0).Controls.OfType(Of DataGridView).First
        Dim Zeile As String = String.Join(" ", Tag.Rows(0).Cells.Cast(Of DataGridViewCell).Select(Function(z) z.Value))
        Gruppen.Close()
        F.Close()

        ' One source in the group: its day level as in the receiver table (59.3 dB(A) at IP1).
        Assert.Equal("IP1 59.3", Zeile)
    End Sub

    ''' <summary>
    ''' Tools › results to clipboard: the spectra, then each source layer; a source without spectrum or
    ''' insulation spectrum is listed with none. A layer whose spectrum field is not assigned still
    ''' lists its insulation spectra.
    ''' </summary>
    <Fact>
    Public Sub ErgebnisseInDieZwischenablage()
        Dim F As Form1 = Projekt()
        Shape(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("PQ"), TGIS_ShapeType.Point, New Dictionary(Of String, Object) From {{"NAME", "Lüfter"}, {"LW_D", 90}}, 1010, 1000)
        Dim Wand As New RSpekternClass.RSpektrum("Wand", 20, 25, 30, 35, 40, 45, 50, 55, 0, "")
        Modul("RSpek_dB").AddSpektrum(Wand)
        Assert.True(F.CreateNewLayer("PQ2", TGIS_ShapeType.Point, Objektarten.Punktquelle, LayerVerwaltung.dBFelder.Punktquelle, LayerVerwaltung.dBFelder.PunktquelleErg))
        Modul("LayerV").LayerListe("PQ2").FeldZuordnung.Remove("SPECT_ID")
        Shape(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("PQ2"), TGIS_ShapeType.Point, New Dictionary(Of String, Object) From {{"NAME", "Tor"}, {"R_ID", Wand.UID}}, 1020, 1000)
        Klicke(F, "ExportCalcTabelsToClipboardToolStripMenuItem")
        Dim Text As String = Clipboard.GetText()
        Modul("RSpek_dB").RSpektrenBL.Remove(Wand)
        F.Close()

        Assert.Contains("1" & vbTab & "Pumpe" & vbTab & "80" & vbTab, Text)
        Assert.DoesNotContain("2" & vbTab & "Pumpe", Text)
        Assert.Contains(vbTab & "Lüfter" & vbTab, Text)
        Assert.Contains("1" & vbTab & "Wand" & vbTab & "20" & vbTab, Text)
        Assert.Contains("Layer: PQ2", Text)
    End Sub

End Class
