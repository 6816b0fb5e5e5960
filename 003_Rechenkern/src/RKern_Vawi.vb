' Adds to RKern the value type dTriangle with three Integer fields.
Partial Public Class RKern

    Public Structure dTriangle
        Public vv0 As Integer
        Public vv1 As Integer
        Public vv2 As Integer
    End Structure

End Class
