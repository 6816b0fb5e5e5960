' Models an arrow between two points as a GDI+ GraphicsPath that can be painted and hit-tested.
' Both constructors and every setter store their value and then rebuild the path through
' CalculateGraphicsPath. That method first refreshes the point array from CalculateArrowPoints,
' then joins the points with straight lines, plus two cardinal curves when the head has a middle
' width. Path, Points, Paint and IsPointInside all work on that cached result, while Length and
' CenterPoint are computed directly from the two end points.
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Drawing
Namespace Arrows
Partial Public Class Arrow
    Private m_startPoint As Point
    Private m_endPoint As Point
    Private m_shaftWidth As Integer
    Private m_arrowHeadLength As Integer
    Private m_arrowHeadLengthFromShaft As Integer
    Private m_arrowHeadWidth As Integer
    Private m_arrowHeadMiddleWidth As Integer
    ''' <summary>
    ''' Starts at 1.0 so the constructor without a tension argument still draws curved head sides; a
    ''' tension of 0 makes GDI+ draw those curves as straight segments.
    ''' </summary>
    Private m_arrowHeadCurveTension As Single = 1.0F
    ''' <summary>
    ''' Outline points produced together with the path and returned by Points.
    ''' </summary>
    Private m_points As Point()
    ''' <summary>
    ''' Cached outline, replaced by a new object on every change, so a caller holding an earlier
    ''' Path reference keeps the old shape.
    ''' </summary>
    Private m_path As GraphicsPath

#Region "Eigenschaften"

    ''' <summary>
    ''' Like every setter below, assigning rebuilds m_points and m_path at once, so setting several
    ''' values in a row rebuilds the path once per assignment.
    ''' </summary>
    Public Property StartPoint() As Point
        Get
            Return Me.m_startPoint
        End Get
        Set(ByVal Value As Point)
            Me.m_startPoint = Value
            m_path = CalculateGraphicsPath()
        End Set
    End Property

    Public Property EndPoint() As Point
        Get
            Return Me.m_endPoint
        End Get
        Set(ByVal Value As Point)
            Me.m_endPoint = Value
            m_path = CalculateGraphicsPath()
        End Set
    End Property

    Public Property ShaftWidth() As Integer
        Get
            Return Me.m_shaftWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_shaftWidth = Value
            m_path = CalculateGraphicsPath()
        End Set
    End Property

    Public Property ArrowHeadLength() As Integer
        Get
            Return Me.m_arrowHeadLength
        End Get
        Set(ByVal Value As Integer)
            Me.m_arrowHeadLength = Value
            m_path = CalculateGraphicsPath()
        End Set
    End Property

    Public Property ArrowHeadLengthFromShaft() As Integer
        Get
            Return Me.m_arrowHeadLengthFromShaft
        End Get
        Set(ByVal Value As Integer)
            Me.m_arrowHeadLengthFromShaft = Value
            m_path = CalculateGraphicsPath()
        End Set
    End Property

    Public Property ArrowHeadWidth() As Integer
        Get
            Return Me.m_arrowHeadWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_arrowHeadWidth = Value
            m_path = CalculateGraphicsPath()
        End Set
    End Property

    Public Property ArrowHeadMiddleWidth() As Integer
        Get
            Return Me.m_arrowHeadMiddleWidth
        End Get
        Set(ByVal Value As Integer)
            Me.m_arrowHeadMiddleWidth = Value
            m_path = CalculateGraphicsPath()
        End Set
    End Property

    Public Property ArrowHeadCurveTension() As Single
        Get
            Return Me.m_arrowHeadCurveTension
        End Get
        Set(ByVal Value As Single)
            Me.m_arrowHeadCurveTension = Value
            m_path = CalculateGraphicsPath()
        End Set
    End Property


#End Region

    '/ <summary>
    '/ Konstruktor 1
    '/ </summary>
    '/ <param name="startPoint">Startpunkt</param>
    '/ <param name="endPoint">Endpunkt</param>
    '/ <param name="shaftWidth">Breite des Pfeilschwanzes</param>
    '/ <param name="arrowHeadLength">Länge der Pfeilspitze</param>
    '/ <param name="arrowHeadLengthFromShaft">Länge zwischen schwanz und Spitze</param>
    '/ <param name="arrowHeadWidth">Breite der Pfeilspitze</param>
    '/ <param name="arrowHeadMiddleWidth">Breite der Pfeilspitze</param>
    Public Sub New(ByVal startPoint As Point, ByVal endPoint As Point, ByVal shaftWidth As Integer, ByVal arrowHeadLength As Integer, ByVal arrowHeadLengthFromShaft As Integer, ByVal arrowHeadWidth As Integer, ByVal arrowHeadMiddleWidth As Integer)
        Me.m_startPoint = startPoint
        Me.m_endPoint = endPoint
        Me.m_shaftWidth = shaftWidth
        Me.m_arrowHeadLength = arrowHeadLength
        ' Assigned through the property, whose setter already builds a path from the fields set so
        ' far; the constructor's last line rebuilds it once all fields are filled.
        Me.ArrowHeadLengthFromShaft = arrowHeadLengthFromShaft
        Me.m_arrowHeadWidth = arrowHeadWidth
        Me.m_arrowHeadMiddleWidth = arrowHeadMiddleWidth
        Me.m_path = CalculateGraphicsPath()
    End Sub

    '/ <summary>
    '/ Konstruktor 2
    '/ </summary>
    '/ <param name="startPoint">Startpunkt</param>
    '/ <param name="endPoint">Endpunkt</param>
    '/ <param name="shaftWidth">Breite des Pfeilschwanzes</param>
    '/ <param name="arrowHeadLength">Länge der Pfeilspitze</param>
    '/ <param name="arrowHeadLengthFromShaft">Länge zwischen schwanz und Spitze</param>
    '/ <param name="arrowHeadWidth">Breite der Pfeilspitze</param>
    '/ <param name="arrowHeadMiddleWidth">Breite der Pfeilspitze</param>
    '/ <param name="arrowHeadCurveTension">Krümmung der Pfeilspitze</param>
    Public Sub New(ByVal startPoint As Point, ByVal endPoint As Point, ByVal shaftWidth As Integer, ByVal arrowHeadLength As Integer, ByVal arrowHeadLengthFromShaft As Integer, ByVal arrowHeadWidth As Integer, ByVal arrowHeadMiddleWidth As Integer, ByVal arrowHeadCurveTension As Single)
        Me.m_startPoint = startPoint
        Me.m_endPoint = endPoint
        Me.m_shaftWidth = shaftWidth
        Me.m_arrowHeadLength = arrowHeadLength
        Me.ArrowHeadLengthFromShaft = arrowHeadLengthFromShaft
        Me.m_arrowHeadWidth = arrowHeadWidth
        Me.m_arrowHeadMiddleWidth = arrowHeadMiddleWidth
        Me.m_arrowHeadCurveTension = arrowHeadCurveTension
        Me.m_path = CalculateGraphicsPath()
    End Sub

    '/ <summary>
    '/ Länge des Pfeiles
    '/ </summary>
    Public ReadOnly Property Length() As Integer
        Get
            Dim dx As Integer
            Dim dy As Integer
            Dim result As Integer
            Dim x1n As Integer = m_startPoint.X
            Dim y1n As Integer = m_startPoint.Y
            Dim x2n As Integer = m_endPoint.X
            Dim y2n As Integer = m_endPoint.Y
            dx = x2n - x1n
            dy = y2n - y1n
            ' Distance between start and end, truncated toward zero: (0,0) to (3,4) gives 5, and
            ' (0,0) to (1,1) gives 1 because 1.414 is cut off. The ^ operator works in Double, so
            ' squaring large deltas does not overflow Integer.
            result = CInt(Truncate(Sqrt((dx ^ 2) + (dy ^ 2))))
            Return result
        End Get
    End Property

    '/ <summary>
    '/ Mittelpunkt des Pfeiles
    '/ </summary>
    Public ReadOnly Property CenterPoint() As PointF
        Get
            ' Halving each delta as Single keeps the midpoint exact for odd distances: (0,0) to
            ' (5,3) gives (2.5, 1.5).
            Dim x As Single = (m_endPoint.X - m_startPoint.X) / 2.0F
            Dim y As Single = (m_endPoint.Y - m_startPoint.Y) / 2.0F
            Return New PointF(m_startPoint.X + x, m_startPoint.Y + y)
        End Get
    End Property

    Public ReadOnly Property Points() As Point()
        Get
            ' Returns the stored array itself, so editing its elements does not change the cached
            ' path.
            Return Me.m_points
        End Get
    End Property

    Public ReadOnly Property Path() As GraphicsPath
        Get
            Return Me.m_path
        End Get
    End Property

    '/ <summary>
    '/ Malen
    '/ </summary>
    '/ <param name="g">Objekt dass malt</param>
    '/ <param name="pen">Begrenzungslinien</param>
    '/ <param name="brush">Farbe</param>
    Public Sub Paint(ByVal g As Graphics, ByVal pen As Pen, ByVal brush As Brush)
        ' Fill comes first so the outline drawn afterwards stays visible on top of it.
        g.FillPath(brush, m_path)
        g.DrawPath(pen, m_path)
    End Sub

    '/ <summary>
    '/ Prüft ob Punkt innerhalb d. Pfeilkoordinaten
    '/ </summary>
    '/ <param name="point">Punkt</param>
    '/ <returns>true wenn Punkt innerhalb d. Pfeilkoordinaten liegt</returns>
    Public Function IsPointInside(ByVal point As Point) As Boolean
        ' Tests against the interior of the cached path, curves included, so the result follows
        ' the last rebuilt shape.
        Return m_path.IsVisible(point)
    End Function

    ''' <summary>
    ''' Besides returning the new path, replaces m_points, which keeps Points and Path in step.
    ''' </summary>
    Private Function CalculateGraphicsPath() As GraphicsPath
        'Berechnung der Punkte
        m_points = CalculateArrowPoints()

        ' Bestimmen der Koordinaten des Pfeils
        CalculateGraphicsPath = New GraphicsPath()
        ' This branch reads indexes 0 through 8, so the point array must hold at least nine
        ' points: 0-1-2 straight, 2-3-4 and 4-5-6 curved, 6-7-8 straight.
        If m_arrowHeadMiddleWidth > 0 Then

            'Erste Kurve (Punkt 2 - Punkt 3 - Punkt 4)
            CalculateGraphicsPath.AddLine(m_points(0), m_points(1))
            CalculateGraphicsPath.AddLine(m_points(1), m_points(2))
            ' The tension sets how far each curve bends through its middle point; m_points(4) ends
            ' the first curve and starts the second, keeping the outline continuous.
            CalculateGraphicsPath.AddCurve(New Point() {m_points(2), m_points(3), m_points(4)}, m_arrowHeadCurveTension)

            'Zweite Kurve (Punkt 4 - Punkt 5 - Punkt 6)
            CalculateGraphicsPath.AddCurve(New Point() {m_points(4), m_points(5), m_points(6)}, m_arrowHeadCurveTension)

            CalculateGraphicsPath.AddLine(m_points(6), m_points(7))
            CalculateGraphicsPath.AddLine(m_points(7), m_points(8))

        Else

            ' Without a middle width the points are joined by straight lines in array order.
            CalculateGraphicsPath.AddLines(m_points)

        End If

        ' Closes the outline back to m_points(0), so the last point need not repeat the first.
        CalculateGraphicsPath.CloseFigure()

    End Function

    '/ <summary>
    '/ Berechnung des Winkels eines Punktes aus Sicht des Mittelpunktes
    '/ </summary>
    '/ <param name="point">Punkt</param>
    '/ <returns>Winkel vom Mittelpunkt auf Punkt</returns>
    '/ <remarks>Bsp. (Mittelpunkt (50, 70)): Punkt 50,69 aus Sicht von Mittelpunkt gegeben
    '/ Winkel 179 Grad</remarks>
    Private Function CalcAngleFromPoint(ByVal point As Point) As Single
        Dim a As Integer
        Dim h As Integer
        Dim z As Integer
        ' The point is taken as an offset from the center in screen coordinates (Y grows
        ' downward), and the angle runs clockwise from straight up: (1,-1) gives 45, (1,1) gives
        ' 135, (-1,1) gives 225, (-1,-1) gives 315.
        If point.X >= 0 And point.Y < 0 Then
            'I. Quadrant
            a = point.X
            h = point.Y * -1
            ' Each branch picks a and h so that z minus atan(h/a) falls inside that quadrant's 90
            ' degree range.
            z = 90
        ElseIf point.X >= 0 And point.Y >= 0 Then
            'II. Quadrant
            a = point.Y
            h = point.X
            z = 180
        ElseIf point.X < 0 And point.Y >= 0 Then
            'III. Quadrant
            a = point.X * -1
            h = point.Y
            z = 270
        Else
            'IV. Quadrant
            h = point.X * -1
            a = point.Y * -1
            z = 360
        End If
        ' The / operator returns Double even for Integer operands, so a zero a gives Infinity and
        ' Atan gives 90 degrees: (1,0) enters the second branch with a = 0 and returns 180 - 90 =
        ' 90. An offset of (0,0) gives 0/0, which is NaN, so NaN is returned.
        Dim rad As Double = Atan(h / a)
        Return z - CSng((rad * 180) / PI)
    End Function

End Class
End Namespace
