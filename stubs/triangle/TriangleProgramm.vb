' Stand-in for the external program triangle.exe: reads terrain.node/.poly, writes the Delaunay triangles to terrain.1.ele.
Imports System.Globalization

''' <summary>
''' Takes the command line that Triangulation passes to triangle.exe ("-pczF "...terrain.poly"",
''' "-D "...terrain.node"", "-z "...terrain.node""). The vertices are triangulated (Delaunay,
''' convex hull); with -p the segments of the .poly file are then made edges by flipping the edges
''' that cross them (no points are added, so crossing segments are not both kept). The .ele file
''' is numbered like the input: from the number of its first vertex, from 0 with -z when the file
''' has no vertex.
''' </summary>
Friend Module TriangleProgramm

    Private px() As Double
    Private py() As Double
    Private Ecke As List(Of Integer)
    Private Nachbar As List(Of Integer)
    ''' <summary>One triangle at each point.</summary>
    Private Dreieck_an() As Integer
    ''' <summary>For a point that repeats an earlier one, that earlier point; else the point itself.</summary>
    Private Vertreter() As Integer

    Public Function Ausfuehren(ByVal Argumente As String) As Integer
        Dim Schalter As String = ""
        Dim Datei As String = Argumente.Trim
        If Datei.StartsWith("-") Then
            Dim i As Integer = Datei.IndexOf(" ")
            Schalter = Datei.Substring(1, i - 1)
            Datei = Datei.Substring(i + 1).Trim
        End If
        Datei = Datei.Trim(""""c)

        Dim Zeilen As New List(Of String())
        For Each z As String In IO.File.ReadAllLines(Datei)
            If z.Contains("#") Then z = z.Substring(0, z.IndexOf("#"))
            Dim f() As String = z.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length > 0 Then Zeilen.Add(f)
        Next

        Dim Anzahl As Integer = CInt(Zeilen(0)(0))
        Dim ErsteNummer As Integer = If(Schalter.Contains("z"), 0, 1)
        If Anzahl > 0 Then ErsteNummer = CInt(Zeilen(1)(0))
        Dim x(Anzahl - 1), y(Anzahl - 1) As Double
        For i As Integer = 0 To Anzahl - 1
            x(i) = Double.Parse(Zeilen(i + 1)(1), CultureInfo.InvariantCulture)
            y(i) = Double.Parse(Zeilen(i + 1)(2), CultureInfo.InvariantCulture)
        Next

        Dim Segmente As New List(Of Integer)
        If Schalter.Contains("p") Then
            For i As Integer = Anzahl + 2 To Anzahl + 1 + CInt(Zeilen(Anzahl + 1)(0))
                Segmente.Add(CInt(Zeilen(i)(1)) - ErsteNummer)
                Segmente.Add(CInt(Zeilen(i)(2)) - ErsteNummer)
            Next
        End If

        Dim Dreiecke As List(Of Integer) = Delaunay(x, y, Segmente)

        Dim Basis As String = Datei.Substring(0, Datei.LastIndexOf("."))
        Using w As New IO.StreamWriter(Basis & ".1.ele")
            w.WriteLine(Dreiecke.Count \ 3 & "  3  0")
            For t As Integer = 0 To Dreiecke.Count \ 3 - 1
                w.WriteLine((t + ErsteNummer) & "  " & (Dreiecke(3 * t) + ErsteNummer) & "  " & (Dreiecke(3 * t + 1) + ErsteNummer) & "  " & (Dreiecke(3 * t + 2) + ErsteNummer))
            Next
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' Incremental insertion with edge flips inside a large enclosing triangle. Returns three
    ''' counterclockwise point indices per triangle; points that repeat an earlier one are left out.
    ''' </summary>
    Private Function Delaunay(ByVal x() As Double, ByVal y() As Double, ByVal Segmente As List(Of Integer)) As List(Of Integer)
        Dim n As Integer = x.Length
        Dim Ergebnis As New List(Of Integer)
        If n < 3 Then Return Ergebnis
        Dim minX As Double = x.Min, minY As Double = y.Min
        Dim D As Double = Math.Max(Math.Max(x.Max - minX, y.Max - minY), 1)
        ReDim px(n + 2), py(n + 2)
        For i As Integer = 0 To n - 1
            px(i) = x(i) - minX
            py(i) = y(i) - minY
        Next
        Dim M As Double = 1000 * D
        px(n) = -M : py(n) = -M
        px(n + 1) = M : py(n + 1) = -M
        px(n + 2) = D / 2 : py(n + 2) = M
        Ecke = New List(Of Integer) From {n, n + 1, n + 2}
        Nachbar = New List(Of Integer) From {-1, -1, -1}
        ReDim Dreieck_an(n + 2), Vertreter(n + 2)
        For i As Integer = 0 To n + 2
            Vertreter(i) = i
        Next

        ' Insertion order along rows of buckets, every other row backwards, so each walk is short.
        Dim Zelle As Double = D / Math.Max(1, Math.Sqrt(n / 4))
        Dim Reihe(n - 1) As Integer
        For i As Integer = 0 To n - 1
            Reihe(i) = i
        Next
        Dim Schluessel(n - 1) As Double
        For i As Integer = 0 To n - 1
            Dim r As Integer = CInt(Math.Floor(py(i) / Zelle))
            Dim s As Double = px(i) / (D + 1)
            Schluessel(i) = r + If(r Mod 2 = 0, s, 1 - s)
        Next
        Array.Sort(Schluessel, Reihe)

        Dim t As Integer = 0
        For Each p As Integer In Reihe
            t = Einfuegen(p, t)
        Next
        For i As Integer = 0 To Segmente.Count - 2 Step 2
            Segment_einfuegen(Segmente(i), Segmente(i + 1))
        Next

        For t = 0 To Ecke.Count \ 3 - 1
            If Ecke(3 * t) < n And Ecke(3 * t + 1) < n And Ecke(3 * t + 2) < n Then
                Ergebnis.Add(Ecke(3 * t)) : Ergebnis.Add(Ecke(3 * t + 1)) : Ergebnis.Add(Ecke(3 * t + 2))
            End If
        Next
        Return Ergebnis
    End Function

    Private Function Orient(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer) As Double
        Return (px(b) - px(a)) * (py(c) - py(a)) - (py(b) - py(a)) * (px(c) - px(a))
    End Function

    Private Function ImKreis(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal d As Integer) As Boolean
        Dim adx As Double = px(a) - px(d), ady As Double = py(a) - py(d)
        Dim bdx As Double = px(b) - px(d), bdy As Double = py(b) - py(d)
        Dim cdx As Double = px(c) - px(d), cdy As Double = py(c) - py(d)
        Dim ad As Double = adx * adx + ady * ady, bd As Double = bdx * bdx + bdy * bdy, cd As Double = cdx * cdx + cdy * cdy
        Return adx * (bdy * cd - bd * cdy) - ady * (bdx * cd - bd * cdx) + ad * (bdx * cdy - bdy * cdx) > 0
    End Function

    ''' <summary>Corner k (0 to 2, taken cyclically) of triangle t.</summary>
    Private Function E(ByVal t As Integer, ByVal k As Integer) As Integer
        Return Ecke(3 * t + (k Mod 3))
    End Function

    Private Sub Ersetze_Nachbar(ByVal t As Integer, ByVal Alt As Integer, ByVal Neu As Integer)
        If t < 0 Then Return
        For k As Integer = 0 To 2
            If Nachbar(3 * t + k) = Alt Then Nachbar(3 * t + k) = Neu : Return
        Next
    End Sub

    Private Function Neues_Dreieck(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal na As Integer, ByVal nb As Integer, ByVal nc As Integer) As Integer
        Ecke.Add(a) : Ecke.Add(b) : Ecke.Add(c)
        Nachbar.Add(na) : Nachbar.Add(nb) : Nachbar.Add(nc)
        Dim t As Integer = Ecke.Count \ 3 - 1
        Dreieck_an(a) = t : Dreieck_an(b) = t : Dreieck_an(c) = t
        Return t
    End Function

    Private Sub Setze(ByVal t As Integer, ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal na As Integer, ByVal nb As Integer, ByVal nc As Integer)
        Ecke(3 * t) = a : Ecke(3 * t + 1) = b : Ecke(3 * t + 2) = c
        Nachbar(3 * t) = na : Nachbar(3 * t + 1) = nb : Nachbar(3 * t + 2) = nc
        Dreieck_an(a) = t : Dreieck_an(b) = t : Dreieck_an(c) = t
    End Sub

    ''' <summary>Turns triangle t so that its corner k becomes corner 2.</summary>
    Private Sub Drehe(ByVal t As Integer, ByVal k As Integer)
        Setze(t, E(t, k + 1), E(t, k + 2), E(t, k), Nachbar(3 * t + (k + 1) Mod 3), Nachbar(3 * t + (k + 2) Mod 3), Nachbar(3 * t + k))
    End Sub

    ''' <summary>
    ''' Flips the edge opposite corner 2 (p) of triangle s: s (x, y, p) and its neighbour g (d, y, x)
    ''' become s (x, d, p) and g (d, y, p).
    ''' </summary>
    Private Sub Kippen(ByVal s As Integer)
        Dim g As Integer = Nachbar(3 * s + 2)
        Dim j As Integer = 0
        Do While Nachbar(3 * g + j) <> s
            j += 1
        Loop
        Dim x As Integer = E(s, 0), y As Integer = E(s, 1), p As Integer = E(s, 2), d As Integer = E(g, j)
        Dim nyp As Integer = Nachbar(3 * s), npx As Integer = Nachbar(3 * s + 1)
        Dim nxd As Integer = Nachbar(3 * g + (j + 1) Mod 3), ndy As Integer = Nachbar(3 * g + (j + 2) Mod 3)
        Setze(s, x, d, p, g, npx, nxd)
        Setze(g, d, y, p, nyp, s, ndy)
        Ersetze_Nachbar(nxd, g, s)
        Ersetze_Nachbar(nyp, s, g)
    End Sub

    Private Function Index_in(ByVal t As Integer, ByVal v As Integer) As Integer
        For k As Integer = 0 To 2
            If E(t, k) = v Then Return k
        Next
        Return -1
    End Function

    ''' <summary>A triangle with corners u and v, found by turning around u; -1 when there is none.</summary>
    Private Function Dreieck_mit(ByVal u As Integer, ByVal v As Integer) As Integer
        Dim t As Integer = Dreieck_an(u)
        For i As Integer = 0 To 1000
            If Index_in(t, v) >= 0 Then Return t
            t = Nachbar(3 * t + (Index_in(t, u) + 1) Mod 3)
            If t < 0 Or t = Dreieck_an(u) Then Return -1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Makes the segment a-b an edge: collects the edges it crosses, walking from a, and flips
    ''' them until none crosses it. A point lying on the segment splits it in two.
    ''' </summary>
    Private Sub Segment_einfuegen(ByVal a As Integer, ByVal b As Integer)
        If a < 0 Or b < 0 Or a >= Dreieck_an.Length - 3 Or b >= Dreieck_an.Length - 3 Then Return
        a = Vertreter(a) : b = Vertreter(b)
        If a = b Then Return
        If Dreieck_mit(a, b) >= 0 Then Return
        ' The triangle at a whose angle at a holds the direction to b.
        Dim t As Integer = Dreieck_an(a)
        Dim r, l As Integer
        For i As Integer = 0 To 1000
            Dim k As Integer = Index_in(t, a)
            r = E(t, k + 1) : l = E(t, k + 2)
            If Orient(a, r, b) >= 0 And Orient(a, l, b) <= 0 Then Exit For
            t = Nachbar(3 * t + (k + 1) Mod 3)
            If i = 1000 Then Return
        Next
        For Each v As Integer In {r, l}
            If Orient(a, b, v) = 0 Then
                Segment_einfuegen(v, b)
                Return
            End If
        Next

        Dim Kreuzende As New Queue(Of Integer())
        Do
            Kreuzende.Enqueue({r, l})
            Dim u As Integer = Nachbar(3 * t + (3 - Index_in(t, r) - Index_in(t, l)))
            Dim w As Integer = E(u, 3 - Index_in(u, r) - Index_in(u, l))
            t = u
            If w = b Then Exit Do
            Dim o As Double = Orient(a, b, w)
            If o = 0 Then
                Kanten_kippen(Kreuzende, a, w)
                Segment_einfuegen(w, b)
                Return
            End If
            If o > 0 Then l = w Else r = w
        Loop
        Kanten_kippen(Kreuzende, a, b)
    End Sub

    Private Sub Kanten_kippen(ByVal Kreuzende As Queue(Of Integer()), ByVal a As Integer, ByVal b As Integer)
        Dim Grenze As Integer = 100 * Kreuzende.Count + 100
        Do While Kreuzende.Count > 0 And Grenze > 0
            Grenze -= 1
            Dim uv() As Integer = Kreuzende.Dequeue
            Dim s As Integer = Dreieck_mit(uv(0), uv(1))
            If s < 0 Then Continue Do
            Dim k As Integer = 3 - Index_in(s, uv(0)) - Index_in(s, uv(1))
            Dim p As Integer = E(s, k)
            Dim g As Integer = Nachbar(3 * s + k)
            Dim d As Integer = E(g, 3 - Index_in(g, uv(0)) - Index_in(g, uv(1)))
            ' Only a convex quadrilateral can take the other diagonal.
            If Math.Sign(Orient(p, d, uv(0))) * Math.Sign(Orient(p, d, uv(1))) < 0 Then
                Drehe(s, k)
                Kippen(s)
                If Math.Sign(Orient(a, b, p)) * Math.Sign(Orient(a, b, d)) < 0 Then Kreuzende.Enqueue({p, d})
            Else
                Kreuzende.Enqueue(uv)
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Finds the triangle holding point p by walking from triangle t, splits it (or the two
    ''' triangles at the edge p lies on) and restores the Delaunay property by flips.
    ''' Neighbour k of a triangle lies across the edge opposite corner k.
    ''' </summary>
    Private Function Einfuegen(ByVal p As Integer, ByVal t As Integer) As Integer
        Dim Schritte As Integer = 0
        Dim Weiter As Boolean = True
        Do While Weiter
            Weiter = False
            For k As Integer = 0 To 2
                If Orient(E(t, k + 1), E(t, k + 2), p) < 0 Then
                    t = Nachbar(3 * t + k) : Weiter = True : Exit For
                End If
            Next
            Schritte += 1
            If Weiter And Schritte > Ecke.Count Then
                ' Walk runs in a circle: search all triangles
                For t = 0 To Ecke.Count \ 3 - 1
                    If Orient(E(t, 0), E(t, 1), p) >= 0 And Orient(E(t, 1), E(t, 2), p) >= 0 And Orient(E(t, 2), E(t, 0), p) >= 0 Then Exit For
                Next
                Weiter = False
            End If
        Loop

        For k As Integer = 0 To 2
            If px(E(t, k)) = px(p) And py(E(t, k)) = py(p) Then
                Vertreter(p) = E(t, k)
                Return t
            End If
        Next

        Dim Stapel As New Stack(Of Integer)
        Dim Kante As Integer = -1
        For k As Integer = 0 To 2
            If Orient(E(t, k + 1), E(t, k + 2), p) = 0 AndAlso Nachbar(3 * t + k) >= 0 Then Kante = k
        Next

        If Kante < 0 Then
            Dim a As Integer = E(t, 0), b As Integer = E(t, 1), c As Integer = E(t, 2)
            Dim na As Integer = Nachbar(3 * t), nb As Integer = Nachbar(3 * t + 1), nc As Integer = Nachbar(3 * t + 2)
            Dim t1 As Integer = Neues_Dreieck(b, c, p, -1, t, na)
            Dim t2 As Integer = Neues_Dreieck(c, a, p, t, t1, nb)
            Nachbar(3 * t1) = t2
            Setze(t, a, b, p, t1, t2, nc)
            Ersetze_Nachbar(na, t, t1)
            Ersetze_Nachbar(nb, t, t2)
            Stapel.Push(t) : Stapel.Push(t1) : Stapel.Push(t2)
        Else
            Dim c As Integer = E(t, Kante), a As Integer = E(t, Kante + 1), b As Integer = E(t, Kante + 2)
            Dim nbc As Integer = Nachbar(3 * t + (Kante + 1) Mod 3), nca As Integer = Nachbar(3 * t + (Kante + 2) Mod 3)
            Dim u As Integer = Nachbar(3 * t + Kante)
            Dim j As Integer = 0
            Do While Nachbar(3 * u + j) <> t
                j += 1
            Loop
            Dim d As Integer = E(u, j)
            Dim nad As Integer = Nachbar(3 * u + (j + 1) Mod 3), ndb As Integer = Nachbar(3 * u + (j + 2) Mod 3)
            Dim t2 As Integer = Neues_Dreieck(b, c, p, t, u, nbc)
            Dim t4 As Integer = Neues_Dreieck(a, d, p, u, t, nad)
            Setze(t, c, a, p, t4, t2, nca)
            Setze(u, d, b, p, t2, t4, ndb)
            Ersetze_Nachbar(nbc, t, t2)
            Ersetze_Nachbar(nad, u, t4)
            Stapel.Push(t) : Stapel.Push(t2) : Stapel.Push(u) : Stapel.Push(t4)
        End If

        ' Every triangle on the stack has p as corner 2; its edge opposite p is checked.
        Do While Stapel.Count > 0
            Dim s As Integer = Stapel.Pop
            Dim g As Integer = Nachbar(3 * s + 2)
            If g < 0 Then Continue Do
            Dim j As Integer = 0
            Do While Nachbar(3 * g + j) <> s
                j += 1
            Loop
            Dim x As Integer = E(s, 0), y As Integer = E(s, 1), d As Integer = E(g, j)
            If ImKreis(x, y, p, d) Then
                Kippen(s)
                Stapel.Push(s) : Stapel.Push(g)
            End If
        Loop
        Return t
    End Function
End Module
