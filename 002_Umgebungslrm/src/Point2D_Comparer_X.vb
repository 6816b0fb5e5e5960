''' <summary>
''' Orders 2D points by X, smallest first (crossings of a scan line along the line).
''' </summary>
Public Class Point2D_Comparer_X
    Implements IComparer(Of devDept.Geometry.Point2D)

    Public Function Compare(ByVal x As devDept.Geometry.Point2D, ByVal y As devDept.Geometry.Point2D) As Integer Implements System.Collections.Generic.IComparer(Of devDept.Geometry.Point2D).Compare
        Return x.X.CompareTo(y.X)
    End Function
End Class
