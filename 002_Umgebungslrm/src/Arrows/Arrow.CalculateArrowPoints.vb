Imports System.Drawing
Namespace Arrows
Partial Public Class Arrow

    ''' <summary>
    ''' Umriss des Pfeils von StartPoint nach EndPoint: Schaft (Breite ShaftWidth), dahinter die
    ''' Spitze (Länge ArrowHeadLength, Breite ArrowHeadWidth), deren Widerhaken um
    ''' ArrowHeadLengthFromShaft hinter dem Schaftende liegen. Mit ArrowHeadMiddleWidth > 0 neun
    ''' Punkte (3 und 5 führen die Kurven der Spitze), sonst sieben.
    ''' </summary>
    Private Function CalculateArrowPoints() As Point()
        Dim dx As Double = m_endPoint.X - m_startPoint.X
        Dim dy As Double = m_endPoint.Y - m_startPoint.Y
        Dim L As Double = Math.Sqrt(dx * dx + dy * dy)
        Dim cosA As Double = If(L > 0, dx / L, 1)
        Dim sinA As Double = If(L > 0, dy / L, 0)
        Dim w As Double = m_shaftWidth / 2
        Dim W2 As Double = m_arrowHeadWidth / 2
        Dim M As Double = m_arrowHeadMiddleWidth / 2
        Dim Schaftende As Double = L - m_arrowHeadLength
        Dim Haken As Double = Schaftende - m_arrowHeadLengthFromShaft

        Dim Lokal As New List(Of PointF)
        Lokal.Add(New PointF(0, -w))
        Lokal.Add(New PointF(Schaftende, -w))
        Lokal.Add(New PointF(Haken, -W2))
        If m_arrowHeadMiddleWidth > 0 Then Lokal.Add(New PointF(L - m_arrowHeadLength / 2, -M))
        Lokal.Add(New PointF(L, 0))
        If m_arrowHeadMiddleWidth > 0 Then Lokal.Add(New PointF(L - m_arrowHeadLength / 2, M))
        Lokal.Add(New PointF(Haken, W2))
        Lokal.Add(New PointF(Schaftende, w))
        Lokal.Add(New PointF(0, w))

        Dim Punkte(Lokal.Count - 1) As Point
        For i As Integer = 0 To Lokal.Count - 1
            Punkte(i) = New Point(CInt(m_startPoint.X + Lokal(i).X * cosA - Lokal(i).Y * sinA),
                                  CInt(m_startPoint.Y + Lokal(i).X * sinA + Lokal(i).Y * cosA))
        Next
        Return Punkte
    End Function

End Class
End Namespace
