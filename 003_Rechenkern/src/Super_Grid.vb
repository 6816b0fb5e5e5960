''' <summary>
''' Terrain model: the triangulated terrain points (Triangulation) and a grid of square cells over
''' XMin..XMax, YMin..YMax, each listing the triangles that reach into it, so a height is found by
''' searching only the triangles of one cell. Row 0 is the southern row, column 0 the western one.
''' </summary>
Public Class Super_Grid

    Public Triangulation As New Triangulation(IO.Path.GetTempPath)

    Public XMin, XMax, YMin, YMax As Double
    Public NODATA_VALUE As Double = -9999
    Public MinValue, MaxValue As Double
    ''' <summary>
    ''' Height in m by which the terrain may bend at a triangle edge before the edge counts as a
    ''' terrain edge in Create_Barrier_Segments.
    ''' </summary>
    Public Tolleranz As Double
    Public UID As String = ""

    Public CELLSIZE As Double
    Public NCOLS, NROWS As Integer
    Public Values(,) As Super_Grid_Heights

    ''' <summary>Set by Get_Super_Z when it is asked for a point outside the triangles.</summary>
    Public Outside_of_Terrain_falag As Boolean

    ''' <summary>Progress of the grid building in percent.</summary>
    Public Event Fortschritt(ByVal obj As Object, ByVal data As Integer)

    ''' <summary>
    ''' Triangulates the points that the caller wrote to terrain.poly (_constrained_delaunay) or
    ''' terrain.node in Triangulation.Path and builds the grid over the extent set before.
    ''' </summary>
    Public Function Create_SuperGrid4(ByVal Zellweite As Double, ByVal Tolleranz As Double, ByVal _constrained_delaunay As Boolean) As Boolean
        Me.Tolleranz = Tolleranz
        If Not Triangulation.Delaunay_Triangulation_Poly_File(_constrained_delaunay) Then Return False
        If Triangulation.t_list.Count = 0 Then Return False
        Create_Grid(Zellweite)
        UID = Guid.NewGuid.ToString
        Return True
    End Function

    ''' <summary>
    ''' Builds the model from the terrain points "x y z" of the point file beside the calculation
    ''' file (same name, extension .xyz), shifted by the offsets of the calculation.
    ''' </summary>
    Public Function Create_SuperGrid5(ByVal Path As String, ByVal Zellweite As Double, ByVal Tolleranz As Double, ByVal OffsetX As Double, ByVal OffsetY As Double) As Boolean
        Triangulation.p_list.Clear()
        If Not Triangulation.Load_XYZ_File(IO.Path.ChangeExtension(Path, ".xyz")) Then Return False
        If Triangulation.p_list.Count < 3 Then Return False
        XMin = Double.MaxValue : YMin = Double.MaxValue : XMax = Double.MinValue : YMax = Double.MinValue
        MinValue = Double.MaxValue : MaxValue = Double.MinValue
        For i As Integer = 0 To Triangulation.p_list.Count - 1
            Dim p As PointZ = Triangulation.p_list(i)
            p.x += OffsetX : p.y += OffsetY
            Triangulation.p_list(i) = p
            XMin = Math.Min(XMin, p.x) : XMax = Math.Max(XMax, p.x)
            YMin = Math.Min(YMin, p.y) : YMax = Math.Max(YMax, p.y)
            MinValue = Math.Min(MinValue, p.z) : MaxValue = Math.Max(MaxValue, p.z)
        Next
        ' Numbered from 1 like the node file that CreateTerrain writes.
        Using w As New IO.StreamWriter(Triangulation.Path & "terrain.node")
            w.WriteLine(Triangulation.p_list.Count & "  2 0 0")
            For i As Integer = 0 To Triangulation.p_list.Count - 1
                With Triangulation.p_list(i)
                    w.WriteLine((i + 1) & " " & .x.ToString(Globalization.CultureInfo.InvariantCulture) & " " & .y.ToString(Globalization.CultureInfo.InvariantCulture))
                End With
            Next
        End Using
        Return Create_SuperGrid4(Zellweite, Tolleranz, False)
    End Function

    ''' <summary>
    ''' Sorts every triangle into the cells its bounding box touches and gives every cell the
    ''' terrain height at its centre (h1).
    ''' </summary>
    Private Sub Create_Grid(ByVal Zellweite As Double)
        CELLSIZE = Zellweite
        NCOLS = CInt(Math.Floor((XMax - XMin) / CELLSIZE)) + 1
        NROWS = CInt(Math.Floor((YMax - YMin) / CELLSIZE)) + 1
        ReDim Values(NCOLS - 1, NROWS - 1)
        For c As Integer = 0 To NCOLS - 1
            For r As Integer = 0 To NROWS - 1
                Values(c, r).Triangles = New List(Of Integer)
            Next
        Next

        Dim Anzahl As Integer = Triangulation.t_list.Count
        Dim Prozent As Integer = -1
        For i As Integer = 0 To Anzahl - 1
            Dim t As Super_Grid_Triangle = Triangulation.GetTriangle(i)
            Dim c1 As Integer = Zelle(Math.Min(t.p1.x, Math.Min(t.p2.x, t.p3.x)), XMin, NCOLS)
            Dim c2 As Integer = Zelle(Math.Max(t.p1.x, Math.Max(t.p2.x, t.p3.x)), XMin, NCOLS)
            Dim r1 As Integer = Zelle(Math.Min(t.p1.y, Math.Min(t.p2.y, t.p3.y)), YMin, NROWS)
            Dim r2 As Integer = Zelle(Math.Max(t.p1.y, Math.Max(t.p2.y, t.p3.y)), YMin, NROWS)
            For c As Integer = Math.Max(c1, 0) To Math.Min(c2, NCOLS - 1)
                For r As Integer = Math.Max(r1, 0) To Math.Min(r2, NROWS - 1)
                    Values(c, r).Triangles.Add(i)
                Next
            Next
            If (100 * i) \ Anzahl <> Prozent Then
                Prozent = (100 * i) \ Anzahl
                RaiseEvent Fortschritt(Me, Prozent)
            End If
        Next

        For c As Integer = 0 To NCOLS - 1
            For r As Integer = 0 To NROWS - 1
                Values(c, r).h1 = Get_Super_Z_2(XMin + (c + 0.5) * CELLSIZE, YMin + (r + 0.5) * CELLSIZE)
            Next
        Next
        RaiseEvent Fortschritt(Me, 100)
    End Sub

    ''' <summary>Cell index of a coordinate, below 0 or past the last cell when outside.</summary>
    Private Function Zelle(ByVal Wert As Double, ByVal Min As Double, ByVal Anzahl As Integer) As Integer
        Dim i As Double = Math.Floor((Wert - Min) / CELLSIZE)
        If i < 0 Then Return -1
        If i >= Anzahl Then Return Anzahl
        Return CInt(i)
    End Function

    ''' <summary>Column of x, -1 outside the grid.</summary>
    Public Function Get_Col(ByVal x As Double) As Integer
        Dim c As Integer = Zelle(x, XMin, NCOLS)
        If x = XMax Then c = NCOLS - 1
        If c >= NCOLS Then Return -1
        Return c
    End Function

    ''' <summary>Row of y, -1 outside the grid.</summary>
    Public Function Get_Row(ByVal y As Double) As Integer
        Dim r As Integer = Zelle(y, YMin, NROWS)
        If y = YMax Then r = NROWS - 1
        If r >= NROWS Then Return -1
        Return r
    End Function

    ''' <summary>
    ''' Height of the plane through the three corners of the triangle at x, y (also outside the
    ''' triangle). A triangle standing vertically gives the height of its first corner.
    ''' </summary>
    Public Shared Function CalcSuperZ(ByVal t As Super_Grid_Triangle, ByVal x As Double, ByVal y As Double) As Double
        Dim ax As Double = t.p2.x - t.p1.x, ay As Double = t.p2.y - t.p1.y, az As Double = t.p2.z - t.p1.z
        Dim bx As Double = t.p3.x - t.p1.x, by As Double = t.p3.y - t.p1.y, bz As Double = t.p3.z - t.p1.z
        Dim nx As Double = ay * bz - az * by
        Dim ny As Double = az * bx - ax * bz
        Dim nz As Double = ax * by - ay * bx
        If nz = 0 Then Return t.p1.z
        Return t.p1.z - (nx * (x - t.p1.x) + ny * (y - t.p1.y)) / nz
    End Function

    ''' <summary>Terrain height at x, y; NODATA_VALUE outside the triangles.</summary>
    Public Function Get_Super_Z_2(ByVal x As Double, ByVal y As Double) As Double
        Dim z As Double
        If Finde_Hoehe(x, y, z) Then Return z
        Return NODATA_VALUE
    End Function

    ''' <summary>
    ''' Like Get_Super_Z_2, and a point outside the triangles sets Outside_of_Terrain_falag.
    ''' </summary>
    Public Function Get_Super_Z(ByVal x As Double, ByVal y As Double) As Double
        Dim z As Double
        If Finde_Hoehe(x, y, z) Then Return z
        Outside_of_Terrain_falag = True
        Return NODATA_VALUE
    End Function

    Private Function Finde_Hoehe(ByVal x As Double, ByVal y As Double, ByRef z As Double) As Boolean
        If IsNothing(Values) Then Return False
        Dim c As Integer = Get_Col(x)
        Dim r As Integer = Get_Row(y)
        If c < 0 Or r < 0 Then Return False
        For Each i As Integer In Values(c, r).Triangles
            Dim t As Super_Grid_Triangle = Triangulation.GetTriangle(i)
            Dim d1 As Double = (t.p2.x - t.p1.x) * (y - t.p1.y) - (t.p2.y - t.p1.y) * (x - t.p1.x)
            Dim d2 As Double = (t.p3.x - t.p2.x) * (y - t.p2.y) - (t.p3.y - t.p2.y) * (x - t.p2.x)
            Dim d3 As Double = (t.p1.x - t.p3.x) * (y - t.p3.y) - (t.p1.y - t.p3.y) * (x - t.p3.x)
            ' Inside or on an edge: no two of the three sides see the point on opposite sides.
            If Not ((d1 < 0 Or d2 < 0 Or d3 < 0) And (d1 > 0 Or d2 > 0 Or d3 > 0)) Then
                z = CalcSuperZ(t, x, y)
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' The terrain edges that reach into the given box: triangle edges where the
    ''' terrain bends down (crest, embankment top) so much that the far corner of one neighbour
    ''' triangle lies more than Tolleranz below the plane of the other. Art 5 = terrain edge.
    ''' </summary>
    Public Function Create_Barrier_Segments(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As RKern.HindernisK()
        Dim Liste As New List(Of RKern.HindernisK)
        Dim Kanten As New Dictionary(Of Long, Integer)
        Dim pl As List(Of PointZ) = Triangulation.p_list

        For i As Integer = 0 To Triangulation.t_list.Count - 1
            Dim tr As Triangulation.Triangle = Triangulation.t_list(i)
            Dim Ecke() As Integer = {tr.p1, tr.p2, tr.p3}
            For k As Integer = 0 To 2
                Dim a As Integer = Ecke(k), b As Integer = Ecke((k + 1) Mod 3), c As Integer = Ecke((k + 2) Mod 3)
                Dim Schluessel As Long = CLng(Math.Min(a, b)) * Integer.MaxValue + Math.Max(a, b)
                If Not Kanten.ContainsKey(Schluessel) Then
                    Kanten.Add(Schluessel, c)
                    Continue For
                End If
                Dim d As Integer = Kanten(Schluessel)
                Dim pa As PointZ = pl(a), pb As PointZ = pl(b)
                If Not Im_Bereich(pa, pb, x0, y0, x1, y1) Then Continue For
                Dim Ebene As New Super_Grid_Triangle(pa, pb, pl(c))
                If CalcSuperZ(Ebene, pl(d).x, pl(d).y) - pl(d).z <= Tolleranz Then Continue For

                Dim h As New RKern.HindernisK
                h.LayerName = "Terrain"
                h.UID = CStr(Liste.Count) ' read as a number by SuchSchirme
                h.No = Liste.Count
                h.Art = 5
                h.Is_Abs = True
                h.x1 = pa.x : h.y1 = pa.y : h.z1Abs = pa.z : h.z1Abs_Boden = pa.z
                h.x2 = pb.x : h.y2 = pb.y : h.z2Abs = pb.z : h.z2Abs_Boden = pb.z
                h.l2D = Geometrie.Dist(pa.x, pa.y, pb.x, pb.y)
                Liste.Add(h)
            Next
        Next
        Return Liste.ToArray
    End Function

    Private Shared Function Im_Bereich(ByVal pa As PointZ, ByVal pb As PointZ, ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double) As Boolean
        Return Math.Max(pa.x, pb.x) >= x0 And Math.Min(pa.x, pb.x) <= x1 And Math.Max(pa.y, pb.y) >= y0 And Math.Min(pa.y, pb.y) <= y1
    End Function

    ''' <summary>
    ''' Writes the model as binary terrain file: extent, values, UID, points and triangles. The
    ''' grid is built again by open.
    ''' </summary>
    Public Sub Save(ByVal Path As String)
        Using w As New IO.BinaryWriter(IO.File.Create(Path))
            w.Write("Super_Grid")
            w.Write(UID)
            w.Write(XMin) : w.Write(XMax) : w.Write(YMin) : w.Write(YMax)
            w.Write(NODATA_VALUE) : w.Write(MinValue) : w.Write(MaxValue)
            w.Write(CELLSIZE)
            w.Write(Triangulation.p_list.Count)
            For Each p As PointZ In Triangulation.p_list
                w.Write(p.x) : w.Write(p.y) : w.Write(p.z)
            Next
            w.Write(Triangulation.t_list.Count)
            For Each t As Triangulation.Triangle In Triangulation.t_list
                w.Write(t.p1) : w.Write(t.p2) : w.Write(t.p3)
            Next
        End Using
    End Sub

    ''' <summary>Reads a terrain file written by Save. False when it is missing or not readable.</summary>
    Public Function open(ByVal Path As String, ByVal Tolleranz As Double) As Boolean
        If Not IO.File.Exists(Path) Then Return False
        Try
            Using rd As New IO.BinaryReader(IO.File.OpenRead(Path))
                If rd.ReadString <> "Super_Grid" Then Return False
                UID = rd.ReadString
                XMin = rd.ReadDouble : XMax = rd.ReadDouble : YMin = rd.ReadDouble : YMax = rd.ReadDouble
                NODATA_VALUE = rd.ReadDouble : MinValue = rd.ReadDouble : MaxValue = rd.ReadDouble
                Dim Zellweite As Double = rd.ReadDouble
                Triangulation.p_list.Clear()
                Triangulation.t_list.Clear()
                For i As Integer = 1 To rd.ReadInt32
                    Triangulation.p_list.Add(New PointZ(rd.ReadDouble, rd.ReadDouble, rd.ReadDouble))
                Next
                For i As Integer = 1 To rd.ReadInt32
                    Triangulation.t_list.Add(New Triangulation.Triangle(rd.ReadInt32, rd.ReadInt32, rd.ReadInt32))
                Next
                Me.Tolleranz = Tolleranz
                Create_Grid(Zellweite)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>Writes the cell heights (h1) as ESRI ASCII grid.</summary>
    Public Sub Extract_Grid(ByVal Path As String)
        Dim Grid As New EsriGrid(NCOLS, NROWS, XMin + CELLSIZE / 2, YMin + CELLSIZE / 2, CELLSIZE, CSng(NODATA_VALUE), Path)
        For c As Integer = 0 To NCOLS - 1
            For r As Integer = 0 To NROWS - 1
                Grid(c, NROWS - 1 - r) = Values(c, r).h1
            Next
        Next
        Grid.Save()
    End Sub
End Class
