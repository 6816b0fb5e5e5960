Partial Public Class Draw

    ''' <summary>
    ''' Schneiden sich die Strecken (x1,y1)-(x2,y2) und (x3,y3)-(x4,y4)? Wenn ja, steht der
    ''' Schnittpunkt in px, py. Parallele Strecken schneiden sich nicht.
    ''' </summary>
    Public Shared Function SegmentsIntersectP(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                              ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double,
                                              ByRef px As Double, ByRef py As Double) As Boolean
        Dim Nenner As Double = (x2 - x1) * (y4 - y3) - (y2 - y1) * (x4 - x3)
        If Nenner = 0 Then Return False
        Dim t As Double = ((x3 - x1) * (y4 - y3) - (y3 - y1) * (x4 - x3)) / Nenner
        Dim u As Double = ((x3 - x1) * (y2 - y1) - (y3 - y1) * (x2 - x1)) / Nenner
        If t < 0 Or t > 1 Or u < 0 Or u > 1 Then Return False
        px = x1 + t * (x2 - x1)
        py = y1 + t * (y2 - y1)
        Return True
    End Function

End Class
