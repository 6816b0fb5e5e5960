' Stand-in for the external program Contouring.exe: traces the contour lines of the grid temp\tmpgrid.grd (marching squares) into temp\tmpgrid.asc.
Imports System.Globalization
Imports System.IO

''' <summary>
''' Command line as the GUI starts it: "&lt;data folder&gt;" "zmin;step;zmax" (the numbers may carry a decimal comma;
''' the two bounds are taken in either order). Reads the ESRI ASCII grid temp\tmpgrid.grd of that folder and writes
''' temp\tmpgrid.asc, one contour line a line: "&lt;number&gt; &lt;level&gt;;x y;x y;...", the points at the cell
''' centres' linear crossings of the level. NODATA cells bound the lines.
''' Progress goes to standard output as "Calc:NN".
''' </summary>
Module Contouring

    Private Inv As CultureInfo = CultureInfo.InvariantCulture
    Private NCols, NRows As Integer
    Private X0, Y0, Zelle, NoData As Double
    ''' <summary>Values(column, row), row 0 in the south.</summary>
    Private Werte(,) As Double

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("Contouring: ""<folder>"" ""zmin;step;zmax""")
            Return 1
        End If
        Dim Ordner As String = args(0).Trim(""""c).Replace("\", "/")
        Dim Werte3() As String = args(1).Trim(""""c).Split(";"c)
        Dim a As Double = Zahl(Werte3(0)), Schritt As Double = Zahl(Werte3(1)), b As Double = Zahl(Werte3(2))
        Dim Von As Double = Math.Min(a, b), Bis As Double = Math.Max(a, b)

        Lies_Grid(Path.Combine(Ordner, "temp/tmpgrid.grd"))
        Console.WriteLine("Grid: " & NCols & " x " & NRows & " cells")

        Dim Stufen As New List(Of Double)
        Stufen.Add(Von)
        If Schritt > 0 Then
            Dim i As Integer = 1
            While Von + i * Schritt <= Bis + Schritt * 0.000001
                Stufen.Add(Von + i * Schritt)
                i += 1
            End While
        End If

        Dim Nummer As Integer = 0
        Using w As New StreamWriter(Path.Combine(Ordner, "temp/tmpgrid.asc"))
            For s As Integer = 0 To Stufen.Count - 1
                For Each Linie As List(Of Double()) In Linien(Stufen(s))
                    Nummer += 1
                    Dim sb As New Text.StringBuilder
                    sb.Append(Nummer).Append(" ").Append(Stufen(s).ToString("R", Inv))
                    For Each p As Double() In Linie
                        sb.Append(";").Append(Math.Round(p(0), 3).ToString(Inv)).Append(" ").Append(Math.Round(p(1), 3).ToString(Inv))
                    Next
                    w.WriteLine(sb.ToString)
                Next
                Console.WriteLine("Calc:" & CInt(100.0 * (s + 1) / Stufen.Count))
            Next
        End Using
        Console.WriteLine("Contour lines: " & Nummer)
        Return 0
    End Function

    Private Function Zahl(ByVal Text As String) As Double
        Return Double.Parse(Text.Trim.Replace(",", "."), NumberStyles.Float, Inv)
    End Function

    Private Sub Lies_Grid(ByVal Datei As String)
        Dim Ecke As Boolean = False
        Dim Zahlen As New List(Of Double)
        For Each Zeile As String In File.ReadLines(Datei)
            Dim f() As String = Zeile.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length = 0 Then Continue For
            Select Case f(0).ToUpperInvariant
                Case "NCOLS" : NCols = CInt(Zahl(f(1)))
                Case "NROWS" : NRows = CInt(Zahl(f(1)))
                Case "XLLCENTER" : X0 = Zahl(f(1))
                Case "YLLCENTER" : Y0 = Zahl(f(1))
                Case "XLLCORNER" : X0 = Zahl(f(1)) : Ecke = True
                Case "YLLCORNER" : Y0 = Zahl(f(1)) : Ecke = True
                Case "CELLSIZE" : Zelle = Zahl(f(1))
                Case "NODATA_VALUE" : NoData = Zahl(f(1))
                Case Else
                    For Each t As String In f
                        Zahlen.Add(Zahl(t))
                    Next
            End Select
        Next
        If Ecke Then X0 += Zelle / 2 : Y0 += Zelle / 2
        ReDim Werte(NCols - 1, NRows - 1)
        For r As Integer = 0 To NRows - 1
            For c As Integer = 0 To NCols - 1
                Dim k As Integer = r * NCols + c
                Werte(c, NRows - 1 - r) = If(k < Zahlen.Count, Zahlen(k), NoData)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Marching squares over the cells between four neighbouring centres; the crossing points are keyed by the
    ''' grid edge they lie on, so the pieces join into lines (closed lines repeat their first point).
    ''' </summary>
    Private Function Linien(ByVal Stufe As Double) As List(Of List(Of Double()))
        Dim Punkt As New Dictionary(Of Long, Double())
        Dim Nachbarn As New Dictionary(Of Long, List(Of Long))
        For c As Integer = 0 To NCols - 2
            For r As Integer = 0 To NRows - 2
                Dim v0 As Double = Werte(c, r), v1 As Double = Werte(c + 1, r), v2 As Double = Werte(c + 1, r + 1), v3 As Double = Werte(c, r + 1)
                If v0 = NoData Or v1 = NoData Or v2 = NoData Or v3 = NoData Then Continue For
                ' Edges: 0 south, 1 east, 2 north, 3 west
                Dim Schnitt As New List(Of Integer)
                If (v0 >= Stufe) <> (v1 >= Stufe) Then Schnitt.Add(0)
                If (v1 >= Stufe) <> (v2 >= Stufe) Then Schnitt.Add(1)
                If (v2 >= Stufe) <> (v3 >= Stufe) Then Schnitt.Add(2)
                If (v3 >= Stufe) <> (v0 >= Stufe) Then Schnitt.Add(3)
                If Schnitt.Count = 2 Then
                    Verbinde(Kante(c, r, Schnitt(0), Stufe, Punkt), Kante(c, r, Schnitt(1), Stufe, Punkt), Nachbarn)
                ElseIf Schnitt.Count = 4 Then
                    ' Saddle: the mean of the four corners decides which corners are joined.
                    Dim Mitte As Boolean = (v0 + v1 + v2 + v3) / 4 >= Stufe
                    If Mitte = (v0 >= Stufe) Then
                        Verbinde(Kante(c, r, 0, Stufe, Punkt), Kante(c, r, 1, Stufe, Punkt), Nachbarn)
                        Verbinde(Kante(c, r, 2, Stufe, Punkt), Kante(c, r, 3, Stufe, Punkt), Nachbarn)
                    Else
                        Verbinde(Kante(c, r, 0, Stufe, Punkt), Kante(c, r, 3, Stufe, Punkt), Nachbarn)
                        Verbinde(Kante(c, r, 1, Stufe, Punkt), Kante(c, r, 2, Stufe, Punkt), Nachbarn)
                    End If
                End If
            Next
        Next

        Dim Ergebnis As New List(Of List(Of Double()))
        Dim Besucht As New HashSet(Of Long)
        ' Open lines start at an end (one neighbour), then the closed rings remain.
        For Durchgang As Integer = 0 To 1
            For Each k As Long In Nachbarn.Keys
                If Besucht.Contains(k) Then Continue For
                If Durchgang = 0 And Nachbarn(k).Count <> 1 Then Continue For
                Dim Linie As New List(Of Double())
                Dim Vorher As Long = -1, Jetzt As Long = k
                Do
                    Besucht.Add(Jetzt)
                    Linie.Add(Punkt(Jetzt))
                    Dim Weiter As Long = -1
                    For Each n As Long In Nachbarn(Jetzt)
                        If n <> Vorher AndAlso Not Besucht.Contains(n) Then Weiter = n : Exit For
                    Next
                    If Weiter = -1 Then
                        If Durchgang = 1 Then Linie.Add(Punkt(k))
                        Exit Do
                    End If
                    Vorher = Jetzt : Jetzt = Weiter
                Loop
                Ergebnis.Add(Linie)
            Next
        Next
        Return Ergebnis
    End Function

    ''' <summary>Key and crossing point of the level on edge e of cell (c, r).</summary>
    Private Function Kante(ByVal c As Integer, ByVal r As Integer, ByVal e As Integer, ByVal Stufe As Double, ByVal Punkt As Dictionary(Of Long, Double())) As Long
        Dim ca, ra, cb, rb As Integer
        Dim Senkrecht As Integer = 0
        Select Case e
            Case 0 : ca = c : ra = r : cb = c + 1 : rb = r
            Case 1 : ca = c + 1 : ra = r : cb = c + 1 : rb = r + 1 : Senkrecht = 1
            Case 2 : ca = c : ra = r + 1 : cb = c + 1 : rb = r + 1
            Case Else : ca = c : ra = r : cb = c : rb = r + 1 : Senkrecht = 1
        End Select
        Dim Schluessel As Long = (CLng(ra) * NCols + ca) * 2 + Senkrecht
        If Not Punkt.ContainsKey(Schluessel) Then
            Dim va As Double = Werte(ca, ra), vb As Double = Werte(cb, rb)
            Dim t As Double = (Stufe - va) / (vb - va)
            Punkt(Schluessel) = New Double() {X0 + (ca + t * (cb - ca)) * Zelle, Y0 + (ra + t * (rb - ra)) * Zelle}
        End If
        Return Schluessel
    End Function

    Private Sub Verbinde(ByVal a As Long, ByVal b As Long, ByVal Nachbarn As Dictionary(Of Long, List(Of Long)))
        If Not Nachbarn.ContainsKey(a) Then Nachbarn(a) = New List(Of Long)
        If Not Nachbarn.ContainsKey(b) Then Nachbarn(b) = New List(Of Long)
        Nachbarn(a).Add(b)
        Nachbarn(b).Add(a)
    End Sub

End Module
