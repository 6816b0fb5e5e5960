Imports System.Reflection
Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' The external programs that the GUI writes out of its resources and starts (Terrain.exe, Contouring.exe),
''' run through the dialogs that start them, and austal2000.exe that AUSTAL › Calculate starts.
''' </summary>
Public Class ExterneProgrammeTests

    Private Shared Function Modul(ByVal Name As String) As Object
        Return GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetField(Name).GetValue(Nothing)
    End Function

    Private Shared Sub Klicke(ByVal F As Form1, ByVal Menue As String)
        CType(GetType(Form1).GetProperty(Menue, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripItem).PerformClick()
    End Sub

    ''' <summary>Pumps the message loop until Fertig holds, 60 s at most.</summary>
    Private Shared Sub Warte(ByVal Fertig As Func(Of Boolean))
        Dim Ende As Date = Date.Now.AddSeconds(60)
        While Not Fertig() AndAlso Date.Now < Ende
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Calculation › Erstelle Gelände › Erstelle Grid on the project of F, which is closed; returns TerrainGrid.grd opened.</summary>
    Private Shared Function GelaendeGrid(ByVal F As Form1) As Rechenkern.EsriGrid
        Dim Grid As String = Modul("ProjSetup").General.PathToGridFolder.Replace("\", "/") & "/TerrainGrid.grd"
        Bedienen(Of CreateTerrain)(Sub(T)
                                       Steuerelement(Of Button)(T, "Create_Grid").PerformClick()
                                       Warte(Function() File.Exists(Grid))
                                   End Sub)
        Klicke(F, "CreateTerrainGridToolStripMenuItem")
        F.Close()

        Dim Gelaende As New Rechenkern.EsriGrid With {.Path = Grid}
        Gelaende.Open()
        Return Gelaende
    End Function

    ''' <summary>
    ''' Calculation › Erstelle Gelände › Erstelle Grid: Terrain.exe grids the height points of the plane
    ''' z = 100 + 0.01 x, and the grid lands in the project's grid folder as TerrainGrid.grd.
    ''' </summary>
    <Fact>
    Public Sub GelaendeGridAusHoehenpunkten()
        Dim F As Form1 = BerechnungTests.Projekt()
        Assert.True(F.CreateNewLayer("Hoehe", TGIS_ShapeType.Point, Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg))
        Dim Layer As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Hoehe")
        For Each x As Double In {900, 1000, 1100, 1200}
            For Each y As Double In {900, 1000, 1100}
                Dim shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Point)
                shp.AddPart()
                shp.AddPoint(New TGIS_Point(x, y))
                shp.SetField("Z_Abs", 100 + 0.01 * x)
            Next
        Next
        Dim Gelaende As Rechenkern.EsriGrid = GelaendeGrid(F)
        Assert.Equal(301, Gelaende.NCOLS)
        Assert.Equal(110.5, Gelaende.GridValueXY(1050, 1000), 3)
    End Sub

    ''' <summary>
    ''' As above from two embankments of three vertices rising from 100 to 110 m over their 200 m: the grid
    ''' follows the rise along the whole line, 107.5 m at x 1050.
    ''' </summary>
    <Fact>
    Public Sub GelaendeGridAusBoeschungen()
        Dim F As Form1 = BerechnungTests.Projekt()
        Assert.True(F.CreateNewLayer("Boe", TGIS_ShapeType.Arc, Objektarten.Böschung, LayerVerwaltung.dBFelder.Böschung, LayerVerwaltung.dBFelder.BöschungErg))
        Dim Layer As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Boe")
        For Each y As Double In {900, 1100}
            Dim shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Arc)
            shp.AddPart()
            For Each x As Double In {900, 1000, 1100}
                shp.AddPoint(New TGIS_Point(x, y))
            Next
            shp.SetField("Z1_Abs", 100)
            shp.SetField("Z2_Abs", 110)
        Next
        Dim Gelaende As Rechenkern.EsriGrid = GelaendeGrid(F)
        Assert.InRange(Gelaende.GridValueXY(1050, 1000), 107.0, 108.0)
    End Sub

    ''' <summary>
    ''' Noise map → polygons: Contouring.exe traces the levels of a noise map falling off around a source,
    ''' and the triangles built on its lines are classed by the palette's levels.
    ''' </summary>
    <Fact>
    Public Sub LaermkarteZuPolygonen()
        Dim F As Form1 = BerechnungTests.Projekt()
        Dim Karte As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".grd")
        Using w As New StreamWriter(Karte)
            w.WriteLine("ncols 60" & vbLf & "nrows 60" & vbLf & "xllcenter 1000" & vbLf & "yllcenter 1000" & vbLf & "cellsize 5" & vbLf & "NODATA_value -9999")
            For Zeile As Integer = 59 To 0 Step -1
                Dim r As Integer = Zeile
                w.WriteLine(String.Join(" ", Enumerable.Range(0, 60).Select(Function(c) (100 - 25 * Math.Log10(Math.Max(1, Math.Sqrt((c - 30) ^ 2 + (r - 30) ^ 2) * 5))).ToString(Globalization.CultureInfo.InvariantCulture))))
            Next
        End Using
        F.Import_Gridfile(Karte)
        F.ALayerName = Path.GetFileName(Karte)
        Dim GIS = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Bedienen(Of ConvertGrid_to_Area)(Sub(D)
                                             Steuerelement(Of ComboBox)(D, "ComboBox1").SelectedItem = "DIN 18005"
                                             Steuerelement(Of Button)(D, "Button1").PerformClick()
                                             Warte(Function() GIS.Get("LKarte") IsNot Nothing)
                                         End Sub)
        Klicke(F, "ConvertGridToAreaToolStripMenuItem")
        Dim Flaechen As TGIS_LayerVector = GIS.Get("LKarte")
        Dim Klassen = Flaechen.Loop().Cast(Of TGIS_Shape).Select(Function(s) CInt(s.GetField("Color_ID"))).Distinct.ToList
        F.Close()

        ' Levels 42 .. 100 dB(A) lie on the map: the classes 45 - 50 up to 80 - 180 (keys 3 .. 10) all have triangles.
        For Klasse As Integer = 3 To 10
            Assert.Contains(Klasse, Klassen)
        Next
    End Sub

    ''' <summary>
    ''' Contour lines → grid (ExternTerrain) while Terrain.exe computes for a while without writing a line:
    ''' the window stays free, and Exit Calculation stops the tool and closes it at once.
    ''' </summary>
    <Fact>
    Public Sub HoehenlinienGridBleibtWaehrendDerRechnungBedienbar()
        Dim F As Form1 = BerechnungTests.Projekt()
        Assert.True(F.CreateNewLayer("HL", TGIS_ShapeType.Arc, Objektarten.Höhenlinien, LayerVerwaltung.dBFelder.Höhenlinie, LayerVerwaltung.dBFelder.HöhenlinieErg))
        Dim shp As TGIS_Shape = CType(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("HL"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Arc)
        shp.AddPart()
        shp.AddPoint(New TGIS_Point(900, 1000))
        shp.AddPoint(New TGIS_Point(1100, 1000))
        F.ALayerName = "HL"
        ' A Terrain.exe that computes 5 s between its progress lines.
        Dim Daten As String = Microsoft.VisualBasic.FileIO.SpecialDirectories.CurrentUserApplicationData
        File.WriteAllText(Daten & "/Terrain.exe", "#!/bin/sh" & vbLf & "echo Calc:10" & vbLf & "sleep 5" & vbLf & "echo Calc:100" & vbLf)
        Sh(Daten, "chmod +x Terrain.exe" & vbLf)
        Dim D As New ExternTerrain
        D.Show()
        Steuerelement(Of Button)(D, "Button2").PerformClick()
        Dim Uhr As Stopwatch = Stopwatch.StartNew
        Warte(Function() Uhr.ElapsedMilliseconds > 1000)
        Steuerelement(Of Button)(D, "Button1").PerformClick()
        Dim Dauer As Long = Uhr.ElapsedMilliseconds
        F.Close()

        Assert.True(D.IsDisposed)
        Assert.InRange(Dauer, 1000, 3000)
    End Sub

    ''' <summary>Runs the lines of Befehle through sh in the folder Ordner.</summary>
    Private Shared Sub Sh(ByVal Ordner As String, ByVal Befehle As String)
        Dim p As Process = Process.Start(New ProcessStartInfo("sh") With {.WorkingDirectory = Ordner, .UseShellExecute = False, .RedirectStandardInput = True})
        p.StandardInput.Write(Befehle)
        p.StandardInput.Close()
        p.WaitForExit()
    End Sub

    ''' <summary>
    ''' AUSTAL › Calculate on two point sources, the AUSTAL2000 folder laid out in the working folder as the README says:
    ''' the stand-in's DMNA grid holds each source's SO2 in its cell, and AUSTAL › Load DMNA of that grid (as C:\test.dmna)
    ''' writes the ASCII grid with the same values.
    ''' </summary>
    <Fact>
    Public Sub AustalRechnungUndDmnaGrid()
        Dim Arbeit As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim Programm As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../stubs/Austal2000/bin/austal2000.exe"))
        Directory.CreateDirectory(Arbeit)
        Sh(Arbeit, "mkdir -p C:/AustalTest/Meteodata" & vbLf &
                   "install -D -m 755 '" & Programm & "' C:/AustalTest/AUSTAL2000/austal2000.exe" & vbLf &
                   "touch C:/AustalTest/Meteodata/anno99.akt" & vbLf &
                   "ln -s AustalTest C:/austaltest" & vbLf &
                   "ln -s C:/austaltest/AUSTAL2000/austal2000.exe 'C:\austaltest\AUSTAL2000\austal2000.exe'" & vbLf)
        Dim Vorher As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Arbeit
        Dim Zeilen() As String
        Try
            Dim F As Form1 = Hauptfenster()
            F.CreateNewProject(Path.Combine(Arbeit, "Projekt", "Austal.MKS"))
            KarteTests.Eingeben("Quellen")
            Klicke(F, "PointSourceToolStripMenuItem1")
            Dim Layer As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Quellen")
            ' The grid runs from gx, gy = 2570823, 5649310 less 1250 m in 50 m cells.
            For Each Quelle As Double() In {New Double() {2570800, 5649230, 10, 5}, New Double() {2571040, 5648930, 20, 7.5}}
                Dim shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Polygon)
                shp.AddPart()
                shp.AddPoint(New TGIS_Point(Quelle(0), Quelle(1)))
                shp.AddPoint(New TGIS_Point(Quelle(0) + 1, Quelle(1)))
                shp.AddPoint(New TGIS_Point(Quelle(0), Quelle(1) + 1))
                shp.SetField("Hq", Quelle(2))
                shp.SetField("SO2", Quelle(3))
            Next
            Klicke(F, "CalcToolStripMenuItem")
            Dim Grid As String = "C:/AustalTest/so2-j00z.dmna"
            Warte(Function() File.Exists(Grid) AndAlso File.ReadAllText(Grid).Contains("***"))
            File.Copy(Grid, "C:/test.dmna")
            Klicke(F, "LoadDmnaToolStripMenuItem")
            Zeilen = File.ReadAllLines("C:/Test_DMNA_Grd.grd")
            F.Close()
        Finally
            Environment.CurrentDirectory = Vorher
            Sh(Path.GetTempPath(), "rm -rf '" & Arbeit & "'" & vbLf)
        End Try

        ' The cell each source lies in (from 0): source 1 column 24, row 23 from the south (26 from the top); source 2 column 29,
        ' row 17 (32 from the top). All other cells 0.
        Dim Werte = Zeilen.Skip(6).Select(Function(z) z.Split(" "c).Where(Function(w) w <> "").Select(Function(w) Double.Parse(w, Globalization.CultureInfo.InvariantCulture)).ToArray).ToArray
        Assert.Equal(50, Werte.Length)
        Assert.Equal(5.0, Werte(26)(24))
        Assert.Equal(7.5, Werte(32)(29))
        Assert.Equal(12.5, Werte.Sum(Function(r) r.Sum))
    End Sub

End Class
