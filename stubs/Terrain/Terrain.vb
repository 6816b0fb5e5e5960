' Stand-in for the external program Terrain.exe: interpolates the xyz points linearly in their Delaunay triangulation onto an ESRI ASCII grid.
Imports System.Globalization
Imports System.IO

''' <summary>
''' Command lines as the GUI starts it:
''' CreateTerrain: "&lt;xyz file&gt;" RasterX;RasterY;count "&lt;grid file&gt;";
''' ExternTerrain: "&lt;data folder&gt;" "RasterX;RasterY;count" "temp\&lt;name&gt;.grd", the points then lie in
''' temp\tmpxyz.xyz of that folder and the grid path is relative to it.
''' Each xyz line is "x,y,z" (also separated by blanks, semicolons or tabs). The grid has its cell centres from the
''' smallest x and y of the points on in steps of RasterX; cells outside the triangulated points get NODATA_value.
''' Progress goes to standard output as "Calc:NN", other lines are shown as text by the GUI.
''' </summary>
Module Terrain

    Const NoData As Double = -9999

    Function Main(ByVal args() As String) As Integer
        Dim Inv As CultureInfo = CultureInfo.InvariantCulture
        If args.Length < 3 Then
            Console.WriteLine("Terrain: ""<xyz file>"" ""RasterX;RasterY;count"" ""<grid file>""")
            Return 1
        End If
        Dim XyzDatei As String = args(0).Trim(""""c).Replace("\", "/")
        Dim GridDatei As String = args(2).Trim(""""c).Replace("\", "/")
        If Directory.Exists(XyzDatei) Then
            GridDatei = Path.Combine(XyzDatei, GridDatei)
            XyzDatei = Path.Combine(XyzDatei, "temp/tmpxyz.xyz")
        End If
        Dim Raster() As String = args(1).Trim(""""c).Split(";"c)
        Dim Zelle As Double = Double.Parse(Raster(0).Replace(",", "."), Inv)
        If Zelle <= 0 Then Zelle = 1

        ' Points
        Dim x As New List(Of Double), y As New List(Of Double), z As New List(Of Double)
        Dim Trenner As Char() = {","c, " "c, ";"c, ControlChars.Tab}
        For Each Zeile As String In File.ReadLines(XyzDatei)
            Dim f() As String = Zeile.Split(Trenner, StringSplitOptions.RemoveEmptyEntries)
            Dim px, py, pz As Double
            If f.Length >= 3 AndAlso Double.TryParse(f(0), NumberStyles.Float, Inv, px) AndAlso
               Double.TryParse(f(1), NumberStyles.Float, Inv, py) AndAlso Double.TryParse(f(2), NumberStyles.Float, Inv, pz) Then
                x.Add(px) : y.Add(py) : z.Add(pz)
            End If
        Next
        Console.WriteLine("Points read: " & x.Count)
        If x.Count < 3 Then
            Console.WriteLine("Too few points for a terrain grid.")
            Return 1
        End If
        Console.WriteLine("Calc:10")

        ' Triangulation through the triangle.exe stand-in (.node in, .1.ele out)
        Dim Basis As String = Path.Combine(Path.GetTempPath(), "terrain_" & Process.GetCurrentProcess().Id)
        Using w As New StreamWriter(Basis & ".node")
            w.WriteLine(x.Count & "  2  0  0")
            For i As Integer = 0 To x.Count - 1
                w.WriteLine(i & "  " & x(i).ToString("R", Inv) & "  " & y(i).ToString("R", Inv))
            Next
        End Using
        TriangleProgramm.Ausfuehren("-z """ & Basis & ".node""")
        Dim Ecken As New List(Of Integer)
        Dim Ele() As String = File.ReadAllLines(Basis & ".1.ele")
        For i As Integer = 1 To Ele.Length - 1
            Dim f() As String = Ele(i).Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length >= 4 Then
                Ecken.Add(CInt(f(1))) : Ecken.Add(CInt(f(2))) : Ecken.Add(CInt(f(3)))
            End If
        Next
        File.Delete(Basis & ".node")
        File.Delete(Basis & ".1.ele")
        Console.WriteLine("Triangles: " & Ecken.Count \ 3)
        Console.WriteLine("Calc:40")

        ' Grid: linear interpolation inside each triangle
        Dim XMin As Double = x.Min, YMin As Double = y.Min
        Dim NCols As Integer = CInt(Math.Floor((x.Max - XMin) / Zelle)) + 1
        Dim NRows As Integer = CInt(Math.Floor((y.Max - YMin) / Zelle)) + 1
        Dim Werte(NCols - 1, NRows - 1) As Double
        For c As Integer = 0 To NCols - 1
            For r As Integer = 0 To NRows - 1
                Werte(c, r) = NoData
            Next
        Next
        Dim Anzahl As Integer = Ecken.Count \ 3
        For t As Integer = 0 To Anzahl - 1
            Dim a As Integer = Ecken(3 * t), b As Integer = Ecken(3 * t + 1), d As Integer = Ecken(3 * t + 2)
            Dim Det As Double = (y(b) - y(d)) * (x(a) - x(d)) + (x(d) - x(b)) * (y(a) - y(d))
            If Det = 0 Then Continue For
            Dim c0 As Integer = Math.Max(0, CInt(Math.Ceiling((Math.Min(x(a), Math.Min(x(b), x(d))) - XMin) / Zelle)))
            Dim c1 As Integer = Math.Min(NCols - 1, CInt(Math.Floor((Math.Max(x(a), Math.Max(x(b), x(d))) - XMin) / Zelle)))
            Dim r0 As Integer = Math.Max(0, CInt(Math.Ceiling((Math.Min(y(a), Math.Min(y(b), y(d))) - YMin) / Zelle)))
            Dim r1 As Integer = Math.Min(NRows - 1, CInt(Math.Floor((Math.Max(y(a), Math.Max(y(b), y(d))) - YMin) / Zelle)))
            For c As Integer = c0 To c1
                Dim px As Double = XMin + c * Zelle
                For r As Integer = r0 To r1
                    Dim py As Double = YMin + r * Zelle
                    Dim l1 As Double = ((y(b) - y(d)) * (px - x(d)) + (x(d) - x(b)) * (py - y(d))) / Det
                    Dim l2 As Double = ((y(d) - y(a)) * (px - x(d)) + (x(a) - x(d)) * (py - y(d))) / Det
                    Dim l3 As Double = 1 - l1 - l2
                    Const Eps As Double = -0.000000001
                    If l1 >= Eps AndAlso l2 >= Eps AndAlso l3 >= Eps Then
                        Werte(c, r) = l1 * z(a) + l2 * z(b) + l3 * z(d)
                    End If
                Next
            Next
            If t Mod 1000 = 0 Then Console.WriteLine("Calc:" & (40 + CInt(50.0 * t / Anzahl)))
        Next

        ' ESRI ASCII grid, northern row first
        Dim Ordner As String = Path.GetDirectoryName(Path.GetFullPath(GridDatei))
        If Not Directory.Exists(Ordner) Then Directory.CreateDirectory(Ordner)
        Using w As New StreamWriter(GridDatei)
            w.WriteLine("ncols " & NCols)
            w.WriteLine("nrows " & NRows)
            w.WriteLine("xllcenter " & XMin.ToString("R", Inv))
            w.WriteLine("yllcenter " & YMin.ToString("R", Inv))
            w.WriteLine("cellsize " & Zelle.ToString("R", Inv))
            w.WriteLine("NODATA_value " & NoData.ToString(Inv))
            Dim Zeile As New Text.StringBuilder
            For r As Integer = NRows - 1 To 0 Step -1
                Zeile.Clear()
                For c As Integer = 0 To NCols - 1
                    If c > 0 Then Zeile.Append(" ")
                    Zeile.Append(Math.Round(Werte(c, r), 3).ToString(Inv))
                Next
                w.WriteLine(Zeile.ToString)
            Next
        End Using
        Console.WriteLine("Calc:100")
        Console.WriteLine("Grid written: " & NCols & " x " & NRows & " cells")
        Return 0
    End Function

End Module
