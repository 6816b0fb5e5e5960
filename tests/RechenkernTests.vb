Imports Rechenkern

Public Class RechenkernTests

    ' The receivers' total levels (_Results.xml) are written after a single point calculation and
    ' read again by the result tables.
    <Fact>
    Public Sub Summentabelle_speichern_und_laden()
        Dim Datei As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & "_Results.xml")
        Dim Erg As New Gesammt_Erg_Class
        For i As Integer = 1 To 2
            Dim ip As New IP_Gesammt_Erg
            ip.IP_Name = "IO " & i : ip.LayerName = "Immissionsorte" : ip.UID = CStr(10 + i)
            ip.Ld = 50.04 + i : ip.Le = 45.3 : ip.Ln = 40.25 - i : ip.Lde = 51.1 : ip.Lden = 52.7
            ip.Z = 4.5 : ip.x = 3512345.67 : ip.y = 5712345.6 + i
            Erg.IP_Liste.Add(ip)
        Next
        Erg.SaveAsXML(Datei, "Projekt")
        Dim Geladen As New Gesammt_Erg_Class
        Geladen.LoadXML(Datei)
        File.Delete(Datei)
        Assert.Equal(2, Geladen.IP_Liste.Count)
        For i As Integer = 0 To 1
            Dim a = Erg.IP_Liste(i), b = Geladen.IP_Liste(i)
            Assert.Equal({a.IP_Name, a.LayerName, a.UID}, {b.IP_Name, b.LayerName, b.UID})
            Assert.Equal({a.Ld, a.Le, a.Ln, a.Lde, a.Lden, a.Z, a.x, a.y}, {b.Ld, b.Le, b.Ln, b.Lde, b.Lden, b.Z, b.x, b.y})
        Next
    End Sub

    ' An ESRI ASCII grid with centre origin: the extent starts half a cell below the lowest centre
    ' and the last (southernmost) data line is read too.
    <Fact>
    Public Sub Raster_Ausdehnung_und_letzte_Zeile()
        Dim Datei As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".asc")
        File.WriteAllLines(Datei, {"ncols 2", "nrows 2", "xllcenter 505", "yllcenter 805", "cellsize 10", "NODATA_value -9999", "1 2", "3 4"})
        Dim Raster As New GridInfo(Datei)
        Raster.CalcXYExtent()
        Raster.ReadValues()
        File.Delete(Datei)
        Assert.Equal({800.0, 820.0}, {Raster.YMin, Raster.YMax})
        Assert.Equal({3.0F, 4.0F}, {Raster.Values(0, 0), Raster.Values(1, 0)})
    End Sub

    ' Showing the total level table tells the caller that it is shown.
    <Fact>
    Public Sub Summentabelle_anzeigen_meldet_Erfolg()
        Assert.True(New RKern(Nothing).Show_Sum_Erg(Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & "_Results.xml"), True))
        Dim Tabelle As Gesammt_Erg = System.Windows.Forms.Application.OpenForms.OfType(Of Gesammt_Erg).Single
        Assert.Equal("Summenpegel", Tabelle.Text)
        Tabelle.Close()
    End Sub

    ' A grid saved into a folder that does not exist: Save lets its caller know.
    <Fact>
    Public Sub Raster_speichern_meldet_Fehler()
        Dim Raster As New EsriGrid(2, 2, 5, 5, 10, -99, Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"), "Karte.grd"))
        Assert.ThrowsAny(Of IOException)(Sub() Raster.Save())
    End Sub

    ' A sloping grid 200 columns wide and 10 rows high, simplified to XYZ: every point lies on the
    ' grid and has a height.
    <Fact>
    Public Sub Raster_vereinfachen_nur_Punkte_im_Raster()
        Dim Datei As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".xyz")
        Dim Raster As New EsriGrid(200, 10, 0.5, 0.5, 1, -99, "")
        For Spalte As Integer = 0 To 199
            For Zeile As Integer = 0 To 9
                Raster(Spalte, Zeile) = Spalte
            Next
        Next
        EsriGrid.Simplify_Grid_to_XYZ(Raster, Datei, 2)
        Dim Punkte As List(Of String) = File.ReadAllLines(Datei).Skip(1).ToList
        File.Delete(Datei)
        Assert.NotEmpty(Punkte)
        Assert.All(Punkte, Sub(p) Assert.True(Double.Parse(p.Split(";"c)(0)) < 200 And Not Double.IsNaN(Double.Parse(p.Split(";"c)(2))), p))
    End Sub

    ' Tools › Grid-Interpolation of a terrain grid whose east column is nodata (-9999): the finer grid
    ' has the height 20 or nodata, nothing blended with -9999.
    <Fact>
    Public Sub Raster_Interpolation_ohne_NODATA_Werte()
        Dim Ordner As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Ordner)
        File.WriteAllLines(Path.Combine(Ordner, "Gelaende.grd"), {"ncols 3", "nrows 3", "xllcenter 5", "yllcenter 5", "cellsize 10", "NODATA_value -9999", "20 20 -9999", "20 20 -9999", "20 20 -9999"})
        Dim Interpolation As New Grid_Interpolation
        Interpolation.InterpolateGrid(Path.Combine(Ordner, "Gelaende.grd"), Path.Combine(Ordner, "Fein.grd"), 5)
        Dim Fein As New EsriGrid With {.Path = Path.Combine(Ordner, "Fein.grd")}
        Assert.True(Fein.Open())
        Directory.Delete(Ordner, True)
        Assert.Equal(6, Fein.NCOLS)
        For Spalte As Integer = 0 To 5
            For Zeile As Integer = 0 To 5
                Assert.Contains(Fein(Spalte, Zeile), {20.0, Fein.NODATA_VALUE})
            Next
        Next
    End Sub

    ' Selected rows of a table to CSV under a German culture: a decimal number keeps its point
    ' and is not run together by the "," delimiter.
    <Fact>
    Public Sub Ausgewaehlte_Zeilen_als_CSV_mit_Dezimalpunkt()
        Dim Datei As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString("N") & ".csv")
        Dim Tabelle As New System.Windows.Forms.DataGridView
        Tabelle.Columns.Add("Lw", "Lw")
        Tabelle.Rows.Add(52.3)
        Tabelle.Rows(0).Selected = True
        Dim Alt As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            RKern.ExportDGVToCSV_only_SelectedRows(Datei, Tabelle, True, ",")
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Alt
        End Try
        Assert.Equal({"Lw", "52.3"}, File.ReadAllLines(Datei))
        File.Delete(Datei)
    End Sub

End Class
