''' <summary>
''' Filters points before a convex hull step, alongside a comparer that wraps a Comparison delegate,
''' a generic swap, point and rectangle structures and two geometric predicates. HullCull2 gets a
''' rectangle from GetMinMaxBox, which builds it from four diagonal-extreme points that
''' GetMinMaxCorners finds over indices 1 to MaxIndex. Index 0 is always copied; other points are
''' copied into Result only if they lie on or outside the rectangle, and only X and Y are copied.
''' </summary>
Friend Class FunctionComparer(Of T)
    Implements IComparer(Of T)
    Private ReadOnly m_Func As Comparison(Of T)

    Public Sub New(ByVal Func As Comparison(Of T))
        m_Func = Func
    End Sub

    Public Function Compare(ByVal x As T, ByVal y As T) As Integer Implements IComparer(Of T).Compare
        Return m_Func.Invoke(x, y)
    End Function
End Class

Friend Module Helper
    Public Sub Swap(Of T)(ByRef a As T, ByRef b As T)
        ' The old value passes through an Object, so a value type is boxed and later unboxed by
        ' CType.
        Dim temp As Object = a
        a = b
        b = CType(temp, T)
    End Sub
End Module

Friend Module GrahamScan
    Public Structure PointD
        Public X As Double
        Public Y As Double

        Public Sub New(ByVal _x As Double, ByVal _y As Double)
            X = _x
            Y = _y
        End Sub
    End Structure

    Public Structure Rect
        Public Left As Double
        Public Right As Double
        Public Top As Double
        Public Bottom As Double

        ''' <summary>
        ''' New Rect(1, 2, 3, 4) gives Left 1, Bottom 2, Right 4, Top 6.
        ''' </summary>
        Public Sub New(ByVal _x As Double, ByVal _y As Double, ByVal _width As Double, ByVal _height As Double)
            Left = _x
            Bottom = _y
            Top = Bottom + _height
            Right = Left + _width
        End Sub
    End Structure

    ''' <summary>
    ''' This is the cross product of AB and AC, and it is zero when the points are collinear;
    ''' A(0,0), B(1,0), C(0,1) gives 1.
    ''' </summary>
    Private Function Orientation(ByVal A As PointD, ByVal B As PointD, ByVal C As PointD) As Double
        Return (B.X - A.X) * (C.Y - A.Y) - _
               (C.X - A.X) * (B.Y - A.Y)
    End Function

    Private Function Less(ByVal A As PointD, ByVal B As PointD) As Boolean
        ' Orders by Y, then by X on ties.
        If A.Y < B.Y OrElse (A.Y = B.Y And A.X < B.X) Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub HullCull2(ByRef points() As RKern.Coord3D, ByVal MaxIndex As Integer, ByRef Result() As RKern.Coord3D, ByRef IZahl As Integer)
        Dim box As Rect = GetMinMaxBox(points, MaxIndex)
        Dim Pos As Integer

        Result(0).X = points(0).X
        Result(0).Y = points(0).Y
        Pos = 1
        For i As Integer = 1 To MaxIndex
            ' Points strictly inside are dropped; points on an edge are kept.
            If points(i).X <= box.Left OrElse _
               points(i).X >= box.Right OrElse _
               points(i).Y <= box.Bottom OrElse _
               points(i).Y >= box.Top Then
                Result(Pos).X = points(i).X
                Result(Pos).Y = points(i).Y
                Pos = Pos + 1
            End If
        Next
        ' IZahl is the last filled index, not a count: with index 0 and three kept points, Pos
        ' ends at 4 and IZahl is 3.
        IZahl = Pos - 1
        Exit Sub
    End Sub

    Private Function GetMinMaxBox(ByRef points() As RKern.Coord3D, ByVal MaxIndex As Integer) As Rect
        Dim ul As New RKern.Coord3D(0, 0, 0), ur As New RKern.Coord3D(0, 0, 0), ll As New RKern.Coord3D(0, 0, 0), lr As New RKern.Coord3D(0, 0, 0)
        GetMinMaxCorners(points, ul, ur, ll, lr, MaxIndex)
        Dim L As Double = ul.X
        Dim R As Double = ur.X
        Dim T As Double = ul.Y
        Dim B As Double = lr.Y

        ' L and T take the larger candidate, R and B the smaller.
        If T < ur.Y Then T = ur.Y
        If R > lr.X Then R = lr.X
        If B > ll.Y Then B = ll.Y
        If L < ll.X Then L = ll.X

        Return New Rect(L, T, Math.Abs(R - L), Math.Abs(-B + T))
    End Function

    Private Sub GetMinMaxCorners(ByRef points() As RKern.Coord3D, ByRef ul As RKern.Coord3D, ByRef ur As RKern.Coord3D, ByRef ll As RKern.Coord3D, ByRef lr As RKern.Coord3D, ByVal MaxIndex As Integer)
        ' Index 0 never affects the extremes; strict comparisons keep the earlier point on ties.
        ul = points(1)
        ur = ul
        ll = ul
        lr = ul
        For i As Integer = 1 To MaxIndex
            If (-points(i).X - points(i).Y) > (-ul.X - ul.Y) Then ul = points(i)
            If (points(i).X - points(i).Y) > (ur.X - ur.Y) Then ur = points(i)
            If (-points(i).X + points(i).Y) > (-ll.X + ll.Y) Then ll = points(i)
            If (points(i).X + points(i).Y) > (lr.X + lr.Y) Then lr = points(i)
        Next
    End Sub
End Module
