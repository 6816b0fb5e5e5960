' Stand-in for the external program austal2000.exe (not a dispersion model): reads austal2000.txt of the folder it is
' given and writes a DMNA grid of the calculation grid defined there, holding each source's so2 in the cell where the
' source lies and 0 elsewhere, plus a log of what it read.
Imports System.Globalization
Imports System.IO

''' <summary>
''' Command line as AUSTAL › Calculate starts it: the folder, e.g. C:\AustalTest\ (under Mono relative to the working
''' folder). The input keys are those the program writes: ti, az, qs, gx, gy, x0, y0, dd, nx, ny, z0 one value each,
''' xq, yq, hq, so2 one value per source; lines starting with "-" or "'" are comments.
''' Output in the folder: so2-j00z.dmna (header XMIN, YMIN, DELTA, GAKRX, GAKRY, hghb nx ny, then "*", then the rows of
''' the grid, northern row first, west to east) and austal2000.log.
''' </summary>
Module Austal2000

    Function Main(ByVal args() As String) As Integer
        Dim Inv As CultureInfo = CultureInfo.InvariantCulture
        If args.Length < 1 Then
            Console.WriteLine("austal2000: <folder holding austal2000.txt>")
            Return 1
        End If
        Dim Ordner As String = args(0).Trim(""""c).Replace("\", "/")
        Dim Eingabe As String = Path.Combine(Ordner, "austal2000.txt")
        If Not File.Exists(Eingabe) Then
            Console.WriteLine("austal2000: " & Eingabe & " not found")
            Return 1
        End If

        ' Key -> values as written
        Dim Werte As New Dictionary(Of String, String())
        For Each Zeile As String In File.ReadAllLines(Eingabe)
            If Zeile.Trim = "" OrElse Zeile.StartsWith("-") OrElse Zeile.StartsWith("'") Then Continue For
            Dim f() As String = Zeile.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            Werte(f(0).ToLowerInvariant) = f.Skip(1).Select(Function(s) s.Trim(""""c)).ToArray
        Next
        Dim Zahlen = Function(Key As String) If(Werte.ContainsKey(Key), Werte(Key), New String() {}).Select(Function(s) Val(s.Replace(",", "."))).ToArray
        Dim Zahl = Function(Key As String) Zahlen(Key).DefaultIfEmpty(0).First

        Dim x0 As Double = Zahl("x0"), y0 As Double = Zahl("y0"), dd As Double = Zahl("dd")
        Dim nx As Integer = CInt(Zahl("nx")), ny As Integer = CInt(Zahl("ny"))
        Dim xq() As Double = Zahlen("xq"), yq() As Double = Zahlen("yq"), hq() As Double = Zahlen("hq"), so2() As Double = Zahlen("so2")
        Dim Gitter(Math.Max(nx, 1) - 1, Math.Max(ny, 1) - 1) As Double

        Using Log As New StreamWriter(Path.Combine(Ordner, "austal2000.log"))
            Log.WriteLine("austal2000 stand-in: no dispersion computed, each source's so2 is put into its grid cell.")
            For Each Key As String In {"ti", "az", "qs", "gx", "gy", "x0", "y0", "dd", "nx", "ny", "z0"}
                Log.WriteLine(Key & " " & If(Werte.ContainsKey(Key), String.Join(" ", Werte(Key)), "(missing)"))
            Next
            For q As Integer = 0 To Math.Min(xq.Length, yq.Length) - 1
                Dim Wert As Double = If(q < so2.Length, so2(q), 0)
                Dim i As Integer = CInt(Math.Floor((xq(q) - x0) / dd)), j As Integer = CInt(Math.Floor((yq(q) - y0) / dd))
                Dim Innen As Boolean = dd > 0 AndAlso i >= 0 AndAlso i < nx AndAlso j >= 0 AndAlso j < ny
                If Innen Then Gitter(i, j) += Wert
                Log.WriteLine("source " & (q + 1) & ": xq " & xq(q).ToString(Inv) & " yq " & yq(q).ToString(Inv) &
                              " hq " & If(q < hq.Length, hq(q), 0).ToString(Inv) & " so2 " & Wert.ToString(Inv) &
                              If(Innen, " -> cell " & (i + 1) & "," & (j + 1), " -> outside the grid"))
            Next
            Log.WriteLine("output: so2-j00z.dmna, " & nx & " x " & ny & " cells")
        End Using

        Using w As New StreamWriter(Path.Combine(Ordner, "so2-j00z.dmna"))
            w.WriteLine("XMIN" & vbTab & x0.ToString(Inv))
            w.WriteLine("YMIN" & vbTab & y0.ToString(Inv))
            w.WriteLine("DELTA" & vbTab & dd.ToString(Inv))
            w.WriteLine("GAKRX" & vbTab & Zahl("gx").ToString(Inv))
            w.WriteLine("GAKRY" & vbTab & Zahl("gy").ToString(Inv))
            w.WriteLine("hghb" & vbTab & nx & vbTab & ny)
            w.WriteLine("*")
            For j As Integer = ny - 1 To 0 Step -1
                w.WriteLine(String.Join(vbTab, Enumerable.Range(0, nx).Select(Function(i) Gitter(i, j).ToString(Inv))))
            Next
            w.WriteLine("***")
        End Using
        Return 0
    End Function

End Module
