Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Public Class Geometrie
    Public Structure Vector_3D

        Public X As Double
        Public Y As Double
        Public Z As Double

    End Structure

    Public Structure Dreieck3D

        ''' <summary>
        ''' Nothing until Initialize is called; after that, indices 0 to 2 hold the vertices.
        ''' </summary>
        Public S() As Vector_3D

        Public Sub Initialize()
            ReDim S(2)
        End Sub

    End Structure

    Public Structure Coord
        Public X, Y As Double
        Sub New(ByVal _x As Double, ByVal _y As Double)
            ' The "New" sub MUST take at least ONE parameter.
            X = _x : Y = _y
        End Sub
    End Structure

    Public Structure Segment
        Public X1 As Double
        Public Y1 As Double
        Public X2 As Double
        Public Y2 As Double
        Public Schnittzahl As Integer
        Public XS() As Double
        Public YS() As Double
        Public XAb1() As Double
        Public XAb2() As Double
        Public YAb1() As Double
        Public YAb2() As Double
    End Structure

    ''' <summary>
    ''' Pseudo-angle of the direction from (x1,y1) to (x2,y2). dy/(|dx|+|dy|) is mapped to 0..4 by
    ''' quadrant and scaled by 90, giving values in [0, 360) that rise with the true angle but equal
    ''' degrees only at multiples of 45. Examples: (1,1) gives 45, (-1,0) gives 180, (0,-1) gives
    ''' 270, and (1,2) gives 60 where the true angle is about 63.4. Equal points give 40 * 90 =
    ''' 3600, outside the normal range.
    ''' </summary>
    Public Shared Function AngleValue(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        '----------------------------------------------------------
        ' CALCULATES ANGLE OF LINE WITHIN 1ST. QUADRANT. 1=90 DEGREES, 2=180, ETC
        '
        Dim dx As Double
        Dim dy As Double

        Dim XX As Double
        Dim YY As Double
        dx = x2 - x1
        XX = System.Math.Abs(dx)
        dy = y2 - y1
        YY = System.Math.Abs(dy)
        If (XX + YY) = 0.0 Then
            AngleValue = 40.0
        Else
            AngleValue = dy / (XX + YY)
        End If

        If (dx < 0.0) Then
            AngleValue = (2.0 - AngleValue)
        ElseIf (dy < 0.0) Then
            AngleValue = (4.0 + AngleValue)
        End If
        'convert mathematical unites to degrees [360,000=360]
        AngleValue = AngleValue * 90
        'return the angle value in degrees
        Return AngleValue
    End Function

    ''' <summary>
    ''' Scales by about 0.9: 100 becomes 90 and 400 becomes 360, up to the rounding of the truncated
    ''' divisor.
    ''' </summary>
    Public Shared Function An360(ByVal An As Double) As Double
        Dim Grad As Double

        If An <> 0 Then
            Grad = An / 1.11111111111111
        Else
            Grad = 0
        End If

        Return Grad

    End Function

    ''' <summary>
    ''' Arctangent of opp/adj placed in the quadrant of the point (adj, opp), in (-pi, pi]. When
    ''' |adj| &lt; 0.0001, the result is pi/2 or -pi/2 by the sign of opp alone, and pi/2 when opp
    ''' is 0.
    ''' </summary>
    Public Shared Function ATan22(ByVal opp As Double, ByVal adj As Double) As Double
        Dim theta As Double

        ' Get the basic result.
        If System.Math.Abs(adj) < 0.0001 Then
            theta = System.Math.PI / 2.0
        Else
            theta = System.Math.Abs(System.Math.Atan(opp / adj))
        End If

        ' Place in correct quadrant.
        If adj < 0 Then
            theta = System.Math.PI - theta
        End If

        If opp < 0 Then
            theta = -theta
        End If
        ATan22 = theta

    End Function

    ''' <summary>
    ''' Z component of (A - B) x (C - B), which is twice the signed area of the triangle. It is
    ''' positive when C lies counterclockwise from A around B in a y-up system.
    ''' </summary>
    Public Shared Function CrossProductLength(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal cx As Double, ByVal cy As Double) As Double

        ' Get the vectors' coordinates.
        Dim BAx As Double
        Dim BAy As Double
        Dim BCx As Double
        Dim BCy As Double

        BAx = Ax - Bx
        BAy = Ay - By
        BCx = cx - Bx
        BCy = cy - By

        ' Calculate the Z coordinate of the cross product.
        CrossProductLength = BAx * BCy - BAy * BCx

    End Function

    Public Shared Function Cross(ByVal vVector1 As Vector_3D, ByVal vVector2 As Vector_3D) As Vector_3D
        Dim vCross As Vector_3D

        vCross.X = ((vVector1.Y * vVector2.Z) - (vVector1.Z * vVector2.Y))
        vCross.Y = ((vVector1.Z * vVector2.X) - (vVector1.X * vVector2.Z))
        vCross.Z = ((vVector1.X * vVector2.Y) - (vVector1.Y * vVector2.X))
        Return vCross
    End Function

    Public Shared Function VecProd(ByRef P1 As Vector_3D, ByRef P2 As Vector_3D) As Vector_3D

        ' RETURNS VECTOR PRODUCT OF P1 AND P2
        '	This function returns the vector product or sometimes called
        '	the crossproduct of two supplied vectors.  The vector product
        '	of two vectors is the vector which is perpendicular to both.
        '	(i.e. the plane between the two).
        Dim f As Vector_3D

        f.X = P1.Y * P2.Z - P1.Z * P2.Y
        f.Y = P1.Z * P2.X - P1.X * P2.Z
        f.Z = P1.X * P2.Y - P1.Y * P2.X
        Return f

    End Function

    ''' <summary>
    ''' A zero vector divides by zero and gives NaN components; no exception is raised.
    ''' </summary>
    Public Shared Function Normalize(ByVal vVector As Vector_3D) As Vector_3D
        Dim magnitudeValue As Double

        magnitudeValue = Magnitude(vVector)
        Normalize.X = (vVector.X / magnitudeValue)
        Normalize.Y = (vVector.Y / magnitudeValue)
        Normalize.Z = (vVector.Z / magnitudeValue)

    End Function

    Public Shared Function Magnitude(ByVal vVector As Vector_3D) As Double

        ' This function returns the magnitude of a normal
        Return System.Math.Sqrt((vVector.X * vVector.X) + (vVector.Y * vVector.Y) + (vVector.Z * vVector.Z))
    End Function

    Public Shared Function Degrees(ByVal Angle As Double) As Double
        ' Rechnet Bogenmaß in Grad um
        Degrees = Angle * 180 / System.Math.PI
    End Function

    Public Shared Function Dist(ByVal sX As Double, ByVal sY As Double, ByVal eX As Double, ByVal eY As Double) As Double
        'Rückgabe ist die Entfernung  von P1(sx,sy) nach PE(ex,ey)
        eX = eX - sX
        eY = eY - sY

        Return (System.Math.Sqrt((eX * eX) + (eY * eY)))

    End Function

    ''' <summary>
    ''' Distance from (pX,pY) to the segment. EndFlag is True only when the projection parameter t
    ''' falls outside [0,1] and an endpoint is used. It stays False for a projection landing exactly
    ''' on an endpoint and for a zero-length segment. Example: segment (0,0)-(10,0) and point (3,4)
    ''' give t=0.3 and distance 4; point (-3,4) gives t=-0.3, distance 5 and EndFlag True.
    ''' </summary>
    Public Shared Function DistToSegmentAE(ByVal pX As Double, ByVal pY As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef EndFlag As Boolean) As Double
        'Rückgabe ist die Entfernung des Punktes vom Liniensegment
        'EndFlag ist true wenn der nächste Punkt vom Linien Navf Endpunkten liegt

        Dim dx As Double
        Dim dy As Double

        Dim t As Double

        EndFlag = False
        dx = x2 - x1
        dy = y2 - y1
        If (dx = 0 And dy = 0) Then
            ' x1, y1 and x2, y2 points are the same point.
            ' The distance from pt to any point along
            ' the segment is the same. Use x1, y1 as the
            ' nearest point.
            dx = pX - x1
            dy = pY - y1
            Return System.Math.Sqrt(dx * dx + dy * dy)
        End If

        ' t is pt's position along the segment.
        ' If t < 0, the nearest point is x1, y1.
        ' if t > 1, the nearest point is x2, y2.
        ' If 0 <= t <= 1, the nearest point is between
        ' x1, y1 and x2, y2.
        t = ((pX - x1) * dx + (pY - y1) * dy) / (dx * dx + dy * dy)
        If (t < 0) Then
            DistToSegmentAE = Dist(pX, pY, x1, y1)
            EndFlag = True
            Return DistToSegmentAE
        ElseIf (t > 1) Then
            DistToSegmentAE = Dist(pX, pY, x2, y2)
            EndFlag = True
            Return DistToSegmentAE
        End If

        DistToSegmentAE = Dist(pX, pY, (1 - t) * x1 + t * x2, (1 - t) * y1 + t * y2)
        Return DistToSegmentAE
    End Function

    ''' <summary>
    ''' Same distance as DistToSegmentAE, without the end flag.
    ''' </summary>
    Public Shared Function DistToSegmentN(ByVal pX As Double, ByVal pY As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        'Rückgabe ist die Entfernung des Punktes vom Liniensegment
        Dim dx As Double
        Dim dy As Double
        Dim t As Double

        dx = x2 - x1
        dy = y2 - y1

        If (dx = 0 And dy = 0) Then
            ' x1, y1 and x2, y2 points are the same point.
            ' The distance from pt to any point along
            ' the segment is the same. Use x1, y1 as the
            ' nearest point.
            dx = pX - x1
            dy = pY - y1
            Return System.Math.Sqrt(dx * dx + dy * dy)
        End If
        ' t is pt's position along the segment.
        ' If t < 0, the nearest point is x1, y1.
        ' if t > 1, the nearest point is x2, y2.
        ' If 0 <= t <= 1, the nearest point is between
        ' x1, y1 and x2, y2.
        t = ((pX - x1) * dx + (pY - y1) * dy) / (dx * dx + dy * dy)
        If (t < 0) Then
            DistToSegmentN = Dist(pX, pY, x1, y1)
            Return DistToSegmentN
        ElseIf (t > 1) Then
            DistToSegmentN = Dist(pX, pY, x2, y2)
            Return DistToSegmentN
        End If
        DistToSegmentN = Dist(pX, pY, (1 - t) * x1 + t * x2, (1 - t) * y1 + t * y2)
    End Function

    Public Shared Function Dist3D(ByVal x1 As Double, ByVal y1 As Double, ByVal h1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal h2 As Double) As Double

        'Rückgabe ist die Entfernung  von P1(x1,y1,h1) nach PE(x2,y2,h2)
        Return (System.Math.Sqrt((x1 - x2) * (x1 - x2) + (y1 - y2) * (y1 - y2) + (h1 - h2) * (h1 - h2)))

    End Function

    Public Shared Function DOTProduct3D(ByVal v As Vector_3D, ByVal w As Vector_3D) As Double
        ' RETURNS DOT PRODUCT OF V AND W
        'This function returns the dot product of two supplied vectors via
        ' their arguement.
        Return (v.X * w.X + v.Y * w.Y + v.Z * w.Z)
    End Function

    ''' <summary>
    ''' Returns P1 + f * P2, so f = -1 gives P1 - P2. The ByRef arguments are only read.
    ''' </summary>
    Public Shared Function VecAdd(ByRef P1 As Vector_3D, ByRef P2 As Vector_3D, Optional ByRef f As Double = 1.0#) As Vector_3D

        ' RETURNS VECTOR (P1 + F * P2)

        ' This function returns the resultand vector from
        ' adding vectors P1 and P2. (optional: f)

        Dim R As Vector_3D

        R.X = P1.X + f * P2.X
        R.Y = P1.Y + f * P2.Y
        R.Z = P1.Z + f * P2.Z
        Return R
    End Function

    Public Shared Function VecSub(ByRef P1 As Vector_3D, ByRef P2 As Vector_3D) As Vector_3D

        ' RETURNS VECTOR (P1 - P2}
        Dim R As Vector_3D

        R.X = P1.X - P2.X
        R.Y = P1.Y - P2.Y
        R.Z = P1.Z - P2.Z
        Return R

    End Function

    ''' <summary>
    ''' Angle between the two vectors in radians, 0 to pi. A zero vector on either side gives NaN.
    ''' </summary>
    Public Shared Function Vector3Angle(ByVal V1 As Vector_3D, ByVal V2 As Vector_3D) As Double
        Dim DT As Double
        V1 = Normalize(V1)
        V2 = Normalize(V2)

        DT = DOTProduct3D(V1, V2)

        Return System.Math.Acos(DT)
    End Function


    ''' <summary>
    ''' Ray/triangle test in the Moller-Trumbore form. orig is the ray start and endpunkt is used as
    ''' the ray direction, so the hit is orig + t * endpunkt. A miss, a ray parallel to the triangle
    ''' (|det| &lt; 1e-6) and a hit exactly at orig all return 0, and t is not checked for sign.
    ''' Trig.S must hold three vertices.
    ''' </summary>
    Public Shared Function Schnitt_Dreieck_Vector(ByRef orig As Vector_3D, ByRef endpunkt As Vector_3D, ByRef Trig As Dreieck3D) As Double

        Dim edge1, edge2, tvec, pvec, qvec As Vector_3D
        Dim det, inv_det, u, v, t As Double

        edge1 = VecSub(Trig.S(1), Trig.S(0))
        edge2 = VecSub(Trig.S(2), Trig.S(0))
        pvec = VecProd(endpunkt, edge2)

        det = DOTProduct3D(edge1, pvec)

        If Not (det > -0.000001 And det < 0.000001) Then
            inv_det = 1.0 / det
            tvec = VecSub(orig, Trig.S(0))
            u = DOTProduct3D(tvec, pvec) * inv_det
            ' u and v are barycentric coordinates of the hit. Both in [0,1] with u + v <= 1 means
            ' inside the triangle or on its border.
            If (u < 0) Or (u > 1) Then
                ' Return Nothing in a Double function returns 0.
                Return Nothing ' false
            End If
            qvec = VecProd(tvec, edge1)
            v = DOTProduct3D(endpunkt, qvec) * inv_det
            If (v < 0) Or ((u + v) > 1) Then
                Return Nothing ' false

            End If
            t = DOTProduct3D(edge2, qvec) * inv_det
        End If

        Schnitt_Dreieck_Vector = t
    End Function

    ''' <summary>
    ''' Area-weighted centroid of the polygon in FKoord. The cross-term sum and the area both read
    ''' entries 0..m_NumPoints, the area with the sign convention of SignedPolygonArea.
    ''' </summary>
    Public Shared Sub FindCentroid(ByRef FKoord() As Coord, ByVal m_NumPoints As Integer, ByRef X As Double, ByRef Y As Double)
        Dim i As Integer
        Dim temp As Double

        ' ReDim Preserve resizes the caller's array to m_NumPoints + 2 entries. It grows the array
        ' with zeroed Coords or drops any entries past that index.
        ReDim Preserve FKoord(m_NumPoints + 1)
        X = 0 : Y = 0
        For i = 0 To m_NumPoints - 1
            temp = FKoord(i).X * FKoord(i + 1).Y - FKoord(i + 1).X * FKoord(i).Y
            X = X + (FKoord(i).X + FKoord(i + 1).X) * temp
            Y = Y + (FKoord(i).Y + FKoord(i + 1).Y) * temp
        Next

        ' assuming SignedArea<>0 because the polygon must have an area
        Dim SignedArea As Double = SignedPolygonArea(FKoord, m_NumPoints)

        ' A zero area gives infinite or NaN coordinates rather than an exception, since these are
        ' Double divisions.
        X = X / 6 / SignedArea
        Y = Y / 6 / SignedArea
        ' Both coordinates are negated, since SignedPolygonArea has the opposite sign to the
        ' cross-term sum.
        X = -X
        Y = -Y
    End Sub

    ''' <summary>
    ''' Closest point on the segment to ptNearbyPoint, written to ptClosestPoint. Returns True
    ''' unless an exception is caught.
    ''' </summary>
    Public Shared Function FindClosestPointOnLineSegment( _
       ByRef ptNearbyPoint As Coord, _
       ByRef ptLineSegmentEnd1 As Coord, _
       ByRef ptLineSegmentEnd2 As Coord, _
       ByRef ptClosestPoint As Coord) _
    As Boolean

        '//
        '// StartSegmentPoint = P1
        '// EndSegmentPoint = P2
        '// NearbyPoint = P3
        '// IntersectionPoint = P4

        '// grb.cpp  Graphics Gems

        Dim DistPoint1 As Double
        Dim DistPoint2 As Double
        Dim SlopeLineSegment As Double
        Dim SlopePoints1And4 As Double
        Dim SlopePoints2And4 As Double
        Dim TotalLineSegmentDistance As Double
        Dim PercentAlongSegment As Double
        Dim SmallX As Double
        Dim MidpointSpace As Double
        Dim LargeX As Double
        Dim LargeY As Double
        Dim SmallY As Double
        Dim XB As Double
        Dim XD As Double
        Dim YB As Double
        Dim YD As Double
        Dim LineSegmentStart As Double

        Try
            FindClosestPointOnLineSegment = False
            ' A point within 0.1 of an endpoint on both axes, a square box rather than a radius,
            ' snaps straight to that endpoint. End1 is checked first.
            If System.Math.Abs(ptLineSegmentEnd1.X - ptNearbyPoint.X) < 0.1 And System.Math.Abs(ptLineSegmentEnd1.Y - ptNearbyPoint.Y) < 0.1 Then
                ptClosestPoint.X = ptLineSegmentEnd1.X
                ptClosestPoint.Y = ptLineSegmentEnd1.Y

                FindClosestPointOnLineSegment = True
                Return FindClosestPointOnLineSegment
            End If
            If System.Math.Abs(ptLineSegmentEnd2.X - ptNearbyPoint.X) < 0.1 And System.Math.Abs(ptLineSegmentEnd2.Y - ptNearbyPoint.Y) < 0.1 Then
                ptClosestPoint.X = ptLineSegmentEnd2.X
                ptClosestPoint.Y = ptLineSegmentEnd2.Y

                FindClosestPointOnLineSegment = True
                Return FindClosestPointOnLineSegment

            End If

            '// Get the equation of the line and the equation of its
            '// perpendicular through ptLoc
            If ptLineSegmentEnd1.X > ptLineSegmentEnd2.X Then
                SmallX = ptLineSegmentEnd2.X
                LargeX = ptLineSegmentEnd1.X
                SmallY = ptLineSegmentEnd2.Y
                LargeY = ptLineSegmentEnd1.Y
            Else
                SmallX = ptLineSegmentEnd1.X
                LargeX = ptLineSegmentEnd2.X
                SmallY = ptLineSegmentEnd1.Y
                LargeY = ptLineSegmentEnd2.Y
            End If

            '// A calculation for LineSegmentStart is formed, for use to
            '// compare the location of ptLoc to the location of the line
            '// projection
            MidpointSpace = LargeX - SmallX
            YD = LargeY - SmallY
            ' Equal X (vertical, including a zero-length segment) and equal Y take their own
            ' branches, because the slope or its inverse would be zero or infinite.
            If MidpointSpace = 0 Then
                ' If the line segment is vertical then use the line segment's height as the distance margin, not radius
                ptClosestPoint.X = LargeX
                ptClosestPoint.Y = ptNearbyPoint.Y
            ElseIf YD = 0 Then
                ' If the line segment is horizontal the use the line segment's height as the distance margin, not radius
                ptClosestPoint.Y = LargeY
                ptClosestPoint.X = ptNearbyPoint.X
            Else
                ' Intersects y = m*x + b with the perpendicular y = -x/m + (Py + Px/m). Example:
                ' segment (0,0)-(2,2) and point (2,0) give m=1, b=0 and a constant of 2, so x =
                ' 2/(1+1) = 1 and the result is (1,1).
                SlopeLineSegment = YD / MidpointSpace
                LineSegmentStart = SmallY - (SlopeLineSegment * SmallX)
                SlopePoints2And4 = ptNearbyPoint.Y + (ptNearbyPoint.X / SlopeLineSegment)
                '     Solve simultaneously for px = Xloc and py = YLoc
                ptClosestPoint.X = (SlopePoints2And4 - LineSegmentStart) / (SlopeLineSegment + (1 / SlopeLineSegment))
                ptClosestPoint.Y = (SlopeLineSegment * ptClosestPoint.X) + LineSegmentStart
            End If

            ' PointIsBetween is a bounding-box test with 0.1 of slack, so a foot up to 0.1 past an
            ' end is kept as is. Otherwise the endpoint nearer the foot is used, with End2 winning
            ' a tie.
            If PointIsBetween(ptLineSegmentEnd1, ptLineSegmentEnd2, ptClosestPoint) = False Then
                ' If the line projection is outside of the segment then use the closest end of the segment.  This WILL be visible
                ' because the line projection is outside the segment (shortest dist to segment end PAST the segment end)
                DistPoint1 = System.Math.Sqrt(((ptClosestPoint.X - ptLineSegmentEnd1.X) * (ptClosestPoint.X - ptLineSegmentEnd1.X)) + ((ptClosestPoint.Y - ptLineSegmentEnd1.Y) * (ptClosestPoint.Y - ptLineSegmentEnd1.Y)))
                DistPoint2 = System.Math.Sqrt(((ptClosestPoint.X - ptLineSegmentEnd2.X) * (ptClosestPoint.X - ptLineSegmentEnd2.X)) + ((ptClosestPoint.Y - ptLineSegmentEnd2.Y) * (ptClosestPoint.Y - ptLineSegmentEnd2.Y)))
                If DistPoint1 < DistPoint2 Then
                    ptClosestPoint.X = ptLineSegmentEnd1.X
                    ptClosestPoint.Y = ptLineSegmentEnd1.Y
                Else
                    ptClosestPoint.X = ptLineSegmentEnd2.X
                    ptClosestPoint.Y = ptLineSegmentEnd2.Y
                End If
            End If

            ' If the line projection is within the segment then simply return ptClosestPoint

            FindClosestPointOnLineSegment = True
        Catch ex As Exception
            FindClosestPointOnLineSegment = False
        End Try
    End Function

    ''' <summary>
    ''' Same as FindClosestPointOnLineSegment except that the foot is not clamped, so it can lie
    ''' anywhere on the infinite line. The 0.1 endpoint snap still applies.
    ''' </summary>
    Public Shared Function FindClosestPointOnLine(ByRef ptNearbyPoint As Coord, ByRef ptLineSegmentEnd1 As Coord,
                                           ByRef ptLineSegmentEnd2 As Coord, ByRef ptClosestPoint As Coord) As Boolean

        '//
        '// StartSegmentPoint = P1
        '// EndSegmentPoint = P2
        '// NearbyPoint = P3
        '// IntersectionPoint = P4

        '// grb.cpp  Graphics Gems

        Dim SlopeLineSegment As Double
        Dim SlopePoints1And4 As Double
        Dim SlopePoints2And4 As Double
        Dim TotalLineSegmentDistance As Double
        Dim PercentAlongSegment As Double
        Dim SmallX As Double
        Dim MidpointSpace As Double
        Dim LargeX As Double
        Dim LargeY As Double
        Dim SmallY As Double
        Dim XB As Double
        Dim XD As Double
        Dim YB As Double
        Dim YD As Double
        Dim LineSegmentStart As Double

        Try
            FindClosestPointOnLine = False
            If System.Math.Abs(ptLineSegmentEnd1.X - ptNearbyPoint.X) < 0.1 And System.Math.Abs(ptLineSegmentEnd1.Y - ptNearbyPoint.Y) < 0.1 Then
                ptClosestPoint.X = ptLineSegmentEnd1.X
                ptClosestPoint.Y = ptLineSegmentEnd1.Y

                FindClosestPointOnLine = True
                Return FindClosestPointOnLine
            End If
            If System.Math.Abs(ptLineSegmentEnd2.X - ptNearbyPoint.X) < 0.1 And System.Math.Abs(ptLineSegmentEnd2.Y - ptNearbyPoint.Y) < 0.1 Then
                ptClosestPoint.X = ptLineSegmentEnd2.X
                ptClosestPoint.Y = ptLineSegmentEnd2.Y

                FindClosestPointOnLine = True
                Return FindClosestPointOnLine

            End If

            '// Get the equation of the line and the equation of its
            '// perpendicular through ptLoc
            If ptLineSegmentEnd1.X > ptLineSegmentEnd2.X Then
                SmallX = ptLineSegmentEnd2.X
                LargeX = ptLineSegmentEnd1.X
                SmallY = ptLineSegmentEnd2.Y
                LargeY = ptLineSegmentEnd1.Y
            Else
                SmallX = ptLineSegmentEnd1.X
                LargeX = ptLineSegmentEnd2.X
                SmallY = ptLineSegmentEnd1.Y
                LargeY = ptLineSegmentEnd2.Y
            End If

            '// A calculation for LineSegmentStart is formed, for use to
            '// compare the location of ptLoc to the location of the line
            '// projection
            MidpointSpace = LargeX - SmallX
            YD = LargeY - SmallY
            If MidpointSpace = 0 Then
                ' If the line segment is vertical then use the line segment's height as the distance margin, not radius
                ptClosestPoint.X = LargeX
                ptClosestPoint.Y = ptNearbyPoint.Y
            ElseIf YD = 0 Then
                ' If the line segment is horizontal the use the line segment's height as the distance margin, not radius
                ptClosestPoint.Y = LargeY
                ptClosestPoint.X = ptNearbyPoint.X
            Else
                SlopeLineSegment = YD / MidpointSpace
                LineSegmentStart = SmallY - (SlopeLineSegment * SmallX)
                SlopePoints2And4 = ptNearbyPoint.Y + (ptNearbyPoint.X / SlopeLineSegment)
                '     Solve simultaneously for px = Xloc and py = YLoc
                ptClosestPoint.X = (SlopePoints2And4 - LineSegmentStart) / (SlopeLineSegment + (1 / SlopeLineSegment))
                ptClosestPoint.Y = (SlopeLineSegment * ptClosestPoint.X) + LineSegmentStart
            End If

            FindClosestPointOnLine = True
        Catch ex As Exception
            FindClosestPointOnLine = False
        End Try
    End Function
    ''' <summary>
    ''' Intersects the infinite lines through (x11,y11)-(x12,y12) and (x21,y21)-(x22,y22). inter_x
    ''' and inter_y hold the unclamped crossing. inter_x1/inter_y1 and inter_x2/inter_y2 are the
    ''' points on each segment after clamping each line parameter to [0,1]. When Parallel is set,
    ''' all outputs keep their incoming values.
    ''' </summary>
    Public Shared Sub FindLineIntersection(ByVal x11 As Double, ByVal y11 As Double, ByVal x12 As Double, ByVal y12 As Double, ByVal x21 As Double, ByVal y21 As Double, ByVal x22 As Double, ByVal y22 As Double, ByRef inter_x As Double, ByRef inter_y As Double, ByRef inter_x1 As Double, ByRef inter_y1 As Double, ByRef inter_x2 As Double, ByRef inter_y2 As Double, ByRef Parallel As Boolean)
        '//
        '// StartSegmentPoint = P1
        '// EndSegmentPoint = P2
        '// NearbyPoint = P3
        '// IntersectionPoint = P4

        '// grb.cpp  Graphics Gems

        Dim SlopeLineSegment As Double
        Dim SlopePoints1And4 As Double
        Dim SlopePoints2And4 As Double
        Dim TotalLineSegmentDistance As Double
        Dim PercentAlongSegment As Double
        Dim SmallX As Double
        Dim MidpointSpace As Double
        Dim LargeX As Double
        Dim LargeY As Double
        Dim SmallY As Double
        Dim XB As Double
        Dim XD As Double
        Dim YB As Double
        Dim YD As Double
        Dim XX As Double
        Dim XI2 As Double
        Dim denom As Double
        Parallel = False

        XB = x12 - x11
        YB = y12 - y11
        XD = x22 - x21
        YD = y22 - y21
        Try
            denom = (YB * XD) - (XB * YD)
            ' Dividing a Double by zero gives Infinity or NaN, not an exception, so computing XX
            ' before the denom test does not throw.
            XX = ((x11 - x21) * YD + (y21 - y11) * XD) / denom
            If denom = 0 Or VB.Err().Number <> 0 Then
                ' Parallel lines
                Parallel = True
                Exit Sub
            End If
            ' XI2 is the same crossing expressed as a parameter along the second line. Example:
            ' (0,0)-(2,0) against (1,-1)-(1,1) gives denom -4, XX = 0.5 and XI2 = 0.5, both at
            ' (1,0).
            XI2 = ((x21 - x11) * YB + (y11 - y21) * XB) / -denom
            inter_x = x11 + XB * XX
            inter_y = y11 + YB * XX
            If XX < 0.0# Then
                XX = 0.0#
            ElseIf XX > 1.0# Then
                XX = 1.0#
            End If
            If XI2 < 0.0# Then
                XI2 = 0.0#
            ElseIf XI2 > 1.0# Then
                XI2 = 1.0#
            End If
            inter_x1 = x11 + XB * XX
            inter_y1 = y11 + YB * XX
            inter_x2 = x21 + XD * XI2
            inter_y2 = y21 + YD * XI2
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Signed angle at B from BA to BC in radians, in (-pi, pi]. It is positive when BC lies
    ''' counterclockwise of BA in a y-up system. Example: A(1,0), B(0,0), C(0,1) gives pi/2.
    ''' </summary>
    Public Shared Function GetAngle123(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal cx As Double, ByVal cy As Double) As Double

        Dim opp As Double
        Dim adj As Double
        Dim TP As Double

        ' Get the dot product of BA and BC.
        adj = DotProduct2D(Ax, Ay, Bx, By, cx, cy)

        ' Get the cross product of BA and BC.
        opp = CrossProductLength(Ax, Ay, Bx, By, cx, cy)

        ' Calculate the inverse tangent of opp / adj to get the angle.
        TP = ATan22(opp, adj)

        ' for winkelausgabe
        GetAngle123 = TP

    End Function

    Public Shared Function DotProduct2D(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal cx As Double, ByVal cy As Double) As Double
        ' Get the vectors' coordinates.
        Dim BAx As Double
        Dim BAy As Double
        Dim BCx As Double
        Dim BCy As Double

        BAx = Ax - Bx
        BAy = Ay - By
        BCx = cx - Bx
        BCy = cy - By

        DotProduct2D = BAx * BCx + BAy * BCy

    End Function

    ''' <summary>
    ''' Converts HorZw3P from radians, moves a negative angle into [0,360) and returns 360 - (Betay
    ''' - angle), with Betay in degrees. Only values above 360 are reduced, at most twice; a result
    ''' below 0 is returned as is. Example: pi/2 with Betay 30 gives 420, reduced to 60.
    ''' </summary>
    Public Shared Function Winkel_3_P(ByVal HorZw3P As Double, ByVal Betay As Double) As Double
        ' Rechnet Bogenmaß in Grad um
        Dim WinkelAlpha As Double

        WinkelAlpha = Degrees(HorZw3P)
        If WinkelAlpha < 0 Then
            WinkelAlpha = 360 + WinkelAlpha
        End If
        WinkelAlpha = 360 - (Betay - WinkelAlpha)
        If WinkelAlpha > 360 Then WinkelAlpha = WinkelAlpha - 360
        If WinkelAlpha > 360 Then WinkelAlpha = WinkelAlpha - 360

        Winkel_3_P = WinkelAlpha

    End Function


    ''' <summary>
    ''' Linear height at distance Sx1 along a run of length Sges, from ha1 at the start to he1 at
    ''' the end. Both branches give ha1 + Sx1/Sges * (he1 - ha1). Example: Sx1 25, Sges 100, ha1 2,
    ''' he1 6 gives 3. Sges = 0 with differing heights gives Infinity or NaN.
    ''' </summary>
    Public Shared Sub hAufLinie_inAbst(ByVal Sx1 As Double, ByVal Sges As Double, ByVal ha1 As Double, ByVal he1 As Double, ByRef hx1 As Double)
        '---------------------------------------------------------------
        If he1 = ha1 Then
            hx1 = ha1
            Exit Sub
        End If
        If he1 > ha1 Then
            hx1 = (Sx1 / Sges) * (he1 - ha1) + ha1
        Else
            hx1 = ((Sges - Sx1) / Sges) * (ha1 - he1) + he1
        End If
    End Sub

    ''' <summary>
    ''' Classifies (xpt, ypt) against a polygon by summing the angles its edges turn through as seen
    ''' from the point. Vertices sit at 0..napex-1, and the arrays must also have index napex, which
    ''' is overwritten here with a copy of vertex 0. Loc is 0 for fewer than 3 vertices, 2 on an
    ''' exact vertex match, 3 when a step angle is exactly pi, and 1 or 4 from the angle sum. It is
    ''' left untouched when the sum falls between 0.0001 and pi.
    ''' </summary>
    Public Shared Sub INSIDE(ByRef XAPEX() As Double, ByRef yAPEX() As Double, ByVal napex As Integer, ByVal xpt As Double, ByVal ypt As Double, ByRef Loc As Integer)
        '   PURPOSE: To Determine if a Point is Within a Polygon
        '   INPUTS:  XAPEX(),YAPEX()= arrays containing the polygon vertices
        '           NAPEX=the number of polygon vertices 
        '           xpt,ypt = X and Y coordinate of point of interest
        '   RETURNS: LOC=location switch
        '                      0 = outside
        '                      1 = inside
        '                      2 = on the edge
        '   NOTE:    Zero Return Also Indicates Indeterminate Result

        Dim j As Integer
        Dim i As Integer
        Dim iLast As Integer
        Dim theta As Double
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim x As Double
        Dim y As Double
        Dim phi As Double
        Dim anglesum As Double

        If napex < 3 Then
            Loc = 0
            Exit Sub
        End If
        '   First Check to see if the Point Lies on a Vertice
        For j = 0 To napex
            ' The scan reaches index napex too, so it also compares against the value held there
            ' before that slot is replaced with vertex 0.
            If xpt = XAPEX(j) And ypt = yAPEX(j) Then
                Loc = 2
                Exit Sub
            End If
        Next j
        '   Close the Polygon
        XAPEX(napex) = XAPEX(0)
        yAPEX(napex) = yAPEX(0)
        '   Initialize the Loop
        anglesum = 0
        iLast = napex - 1
        '
        '  Calculate the  Sum of the Angles
        For i = 0 To iLast
            x1 = XAPEX(i) - xpt
            y1 = yAPEX(i) - ypt
            x2 = XAPEX(i + 1) - xpt
            y2 = yAPEX(i + 1) - ypt
            ' Rotating the next vertex by -theta puts the current vertex on the positive X axis.
            ' phi is then the signed angle from vertex i to vertex i+1 as seen from the point, in
            ' (-pi, pi].
            theta = System.Math.Atan2(y1, x1)
            x = x2 * System.Math.Cos(theta) + y2 * System.Math.Sin(theta)
            y = y2 * System.Math.Cos(theta) - x2 * System.Math.Sin(theta)
            '   F5=OUTPOLY
            phi = System.Math.Atan2(y, x)
            ' An angle of exactly pi means the two vertices lie on opposite sides of the point on
            ' one line, so the point is on that edge. The comparison is exact.
            If phi = System.Math.PI Then
                '         Point Lies On a Line
                Loc = 3
                Exit Sub
            End If
            anglesum = anglesum + phi
        Next i
        If System.Math.Abs(anglesum) < 0.0001 Then
            ' The sum is about plus or minus 2pi when the polygon winds around the point and about
            ' 0 when it does not. Here a near-zero sum yields 1 and a sum beyond pi yields 4.
            Loc = 1
            Exit Sub
        ElseIf System.Math.Abs(anglesum) > System.Math.PI Then
            Loc = 4
            Exit Sub
        End If

    End Sub
    Public Sub PInRectangle()
        '
        Dim r As New System.Drawing.Rectangle(70, 70, 100, 150)

    End Sub
    ''' <summary>
    ''' Point at distance D1 from (x1,y1) toward (x2,y2), clamped at (x2,y2) with EndP = True once
    ''' D1 reaches the full length. D1 &lt;= 0 returns the start point. The function value is never
    ''' assigned and is always 0; results come through Xneu and Yneu. Example: D1 3 from (0,0)
    ''' toward (0,10) gives (0,3).
    ''' </summary>
    Public Shared Function KoordInAbstand(ByVal D1 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef Xneu As Double, ByRef Yneu As Double, ByRef EndP As Boolean) As Integer

        '---------------------------------------------------------------
        Dim Xan As Double
        Dim Yan As Double

        Dim Abstand As Double
        Dim Verh As Double
        ' * * * * * * * * * *
        ' * GLEICH P2 SETZEN
        ' * * * * * * * * * *
        EndP = False
        If D1 <= 0 Then
            Yneu = y1
            Xneu = x1
            EndP = False
            Exit Function
        End If
        Abstand = Dist(x1, y1, x2, y2)
        Verh = Abstand / D1

        ' A zero-length segment with D1 > 0 skips this division and is then set to (x2,y2) with
        ' EndP True.
        If Verh > 0 Then

            Yneu = (y2 - y1) / Verh + y1
            Xneu = (x2 - x1) / Verh + x1

        End If
        ' ABSTAND X2,Y2 von X1,Y1 ist kleiner Z Abstand D1
        ' Diagonale anfassen an 2ten Punkt
        If D1 >= Abstand Then Yneu = y2 : Xneu = x2 : EndP = True
    End Function

    ''' <summary>
    ''' 3D form of KoordInAbstand, with the same clamping and EndP rule.
    ''' </summary>
    Public Shared Function KoordInAbstand3D(ByVal D1 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal z1 As Double,
                                     ByVal x2 As Double, ByVal y2 As Double, ByVal z2 As Double,
                                     ByRef Xneu As Double, ByRef Yneu As Double, ByRef Zneu As Double, ByRef EndP As Boolean) As Integer

        '---------------------------------------------------------------
        ' Trigonometrische Line3D verdoppeln
        Dim Xan As Double
        Dim Yan As Double

        Dim Abstand As Double
        Dim Verh As Double
        ' * * * * * * * * * *
        ' * GLEICH P2 SETZEN
        ' * * * * * * * * * *
        EndP = False
        If D1 <= 0 Then
            Yneu = y1
            Xneu = x1
            Zneu = z1
            EndP = False
            Exit Function
        End If
        Abstand = Dist3D(x1, y1, z1, x2, y2, z2)
        Verh = Abstand / D1

        If Verh > 0 Then

            Xneu = (x2 - x1) / Verh + x1
            Yneu = (y2 - y1) / Verh + y1
            Zneu = (z2 - z1) / Verh + z1
        End If
        ' ABSTAND X2,Y2 von X1,Y1 ist kleiner Z Abstand D1
        ' Diagonale anfassen an 2ten Punkt
        If D1 >= Abstand Then
            Xneu = x2
            Yneu = y2
            Zneu = z2
            EndP = True
        End If

    End Function

    ''' <summary>
    ''' Like KoordInAbstand but not clamped: a D1 beyond the segment length extends past (x2,y2), so
    ''' D1 15 on a length of 10 lands at 1.5 times the segment. A zero-length segment leaves Xneu
    ''' and Yneu unchanged.
    ''' </summary>
    Public Shared Function KoordInAbstand_offen(ByVal D1 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef Xneu As Double, ByRef Yneu As Double) As Integer

        '---------------------------------------------------------------
        Dim Xan As Double
        Dim Yan As Double

        Dim Abstand As Double
        Dim Verh As Double
        ' * * * * * * * * * *
        ' * GLEICH P2 SETZEN
        ' * * * * * * * * * *
        If D1 <= 0 Then
            Yneu = y1
            Xneu = x1
            Exit Function
        End If
        Abstand = Dist(x1, y1, x2, y2)
        Verh = Abstand / D1

        If Abstand > 0 Then
            ' ganze Linie nach x2,y2 verlängern
            ' Fuß der Tangente zur Linie
            Yneu = (y2 - y1) / Verh + y1
            Xneu = (x2 - x1) / Verh + x1

        End If

    End Function


    ''' <summary>
    ''' Same unclamped point as KoordInAbstand_offen, computed from a unit direction. A zero-length
    ''' segment leaves Xneu and Yneu unchanged.
    ''' </summary>
    Public Shared Function KoordInAbstand1(ByVal D1 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef Xneu As Double, ByRef Yneu As Double) As Integer

        '---------------------------------------------------------------
        Dim Xan As Double
        Dim Yan As Double

        Dim Abstand As Double
        Dim Verh As Double
        ' * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * *
        ' to get the coordinates of the line starting at (x1,y1),
        ' of length D1 in the direction of (x2,y2)
        ' * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * * *


        If D1 <= 0 Then
            Yneu = y1
            Xneu = x1
            Exit Function
        End If
        Abstand = Dist(x1, y1, x2, y2)

        If Abstand > 0 Then
            ' Fuß der Tangente zur Linie
            Yneu = (y2 - y1) / Abstand * D1 + y1
            Xneu = (x2 - x1) / Abstand * D1 + x1

        End If
    End Function

    ''' <summary>
    ''' Walks the polyline from vertex KlIndex1. The arrays need index KlIndex2 + 1, since each step
    ''' reads the vertex after KlIndex3.
    ''' </summary>
    Public Shared Function KoordInAbstPolyline(ByVal KlVarAb As Double, ByRef XAPEX() As Double, ByRef yAPEX() As Double, ByVal KlIndex1 As Integer, ByVal KlIndex2 As Integer, ByRef Index1AufPol As Integer, ByRef XAufPol As Double, ByRef YAufPol As Double) As Integer

        '---------------------------------------------------------------
        Dim WorkAb As Double
        Dim WorkKlVarAb As Double
        Dim Index2AufPol As Integer


        For KlIndex3 As Integer = KlIndex1 To KlIndex2
            WorkAb = WorkAb + Dist(XAPEX(KlIndex3), yAPEX(KlIndex3), XAPEX(KlIndex3 + 1), yAPEX(KlIndex3 + 1))
            ' At the first segment whose cumulative end passes KlVarAb, WorkKlVarAb is the length
            ' left to that segment's end. If no segment passes it, WorkKlVarAb stays 0 and
            ' Index1AufPol keeps its incoming value.
            If KlVarAb < WorkAb Then
                WorkKlVarAb = WorkAb - KlVarAb
                Index1AufPol = KlIndex3
                KoordInAbstand1(Dist(XAPEX(KlIndex3), yAPEX(KlIndex3), XAPEX(KlIndex3 + 1), yAPEX(KlIndex3 + 1)) - WorkKlVarAb, XAPEX(KlIndex3), yAPEX(KlIndex3), XAPEX(KlIndex3 + 1), yAPEX(KlIndex3 + 1), XAufPol, YAufPol)
                Exit Function
            End If
        Next
        KoordInAbstand1(WorkKlVarAb, XAPEX(KlIndex2 - 1), yAPEX(KlIndex2 - 1), XAPEX(KlIndex2), yAPEX(KlIndex2), XAufPol, YAufPol)
    End Function

    ''' <summary>
    ''' Same infinite-line crossing as FindLineIntersection, without the clamped points. inter_x and
    ''' inter_y are untouched when Parallel is set.
    ''' </summary>
    Public Shared Sub LinienSchnitt(ByVal x11 As Double, ByVal y11 As Double, ByVal x12 As Double, ByVal y12 As Double, ByVal x21 As Double, ByVal y21 As Double, ByVal x22 As Double, ByVal y22 As Double, ByRef inter_x As Double, ByRef inter_y As Double, ByRef Parallel As Boolean)
        '

        Parallel = False

        Dim XB As Double
        Dim YD As Double
        Dim YB As Double
        Dim XD As Double

        XB = x12 - x11
        YB = y12 - y11
        XD = x22 - x21
        YD = y22 - y21

        Dim denom As Double
        Dim u As Double
        '
        denom = (YB * XD) - (XB * YD)
        u = ((x11 - x21) * YD + (y21 - y11) * XD) / denom
        If denom = 0 Or VB.Err().Number <> 0 Then ' Behelf gegen Pro. bei ganz spitzen Winkeln
            ' Parallel lines
            Parallel = True
            Exit Sub
        End If

        inter_x = x11 + XB * u
        inter_y = y11 + YB * u
    End Sub

    Public Shared Sub LineBresenham(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal Intervall1 As Single)
        '
        Dim dx As Integer
        Dim dy As Integer
        ' dx and dy are Integer, so the Double differences are rounded on assignment, with halves
        ' going to even (2.5 becomes 2).
        dx = x2 - x1
        Dim StepX As Double
        Dim StepY As Double
        Dim NumberOfPoints As Integer
        dy = y2 - y1
        Dim AbsDX, AbsDY As Integer

        ' Zaehlen der Bytes die mit Bresenham Algorithmus unterwegs sind
        '
        AbsDX = Math.Abs(dx)
        AbsDY = Math.Abs(dy)
        Dim x, xk, y, yk As Double
        Dim CI As Integer

        Dim A As Double
        Dim XX2 As Double
        Dim YY2 As Double
        Dim i As Integer

        ' Special-Case für waagrechte, senkrechte und 45-Grad-Linien
        '
        ' Test ob Punkt,dann sofort verlassen
        ' is auch drin in den anderen Lines
        '
        If AbsDX > AbsDY Then
            ' Fall 1: mehr horizontale als vertikale Bytes
            NumberOfPoints = System.Math.Abs(dx) + 1

        Else
            ' Fall 2: mehr vertikale als horizontale Bytes
            NumberOfPoints = System.Math.Abs(dy) + 1

        End If
        ' Anzahl der Punkte die reingesetzt werden um auf einer Linie zu bleiben
        ' To avoid looping on equal numbers
        StepX = dx / NumberOfPoints
        StepY = dy / NumberOfPoints

        x = x1 + 0.5
        xk = x1
        y = y1 + 0.5
        yk = y1

        For i = 1 To NumberOfPoints

            ' Ist AbstandPunkt1 > Intervall ==> setze punkt , action 5
            ' ansonsten jump schleife

            If System.Math.Sqrt((x - xk) * (x - xk) + (y - yk) * (y - yk)) >= Intervall1 Then
                xk = x
                yk = y
            End If
            x = x + StepX
            y = y + StepY

        Next
        '
        ' alle Punkte auf Linie gefunden
        '

    End Sub
    ''' <summary>
    ''' Perpendicular distance from (x0,y0) to the infinite line through the two points. Equal
    ''' points count as a vertical line through x1. Example: line (0,0)-(4,3) and point (0,5) give
    ''' |0 - 20 + 0 - 0| / 5 = 4.
    ''' </summary>
    Public Shared Function LINE_DISTANCE(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Double
        ' ESTABLISH THE LINES VALUES Ax + By + C = 0, True Distance Value Of Point
        Dim A As Double
        Dim B As Double
        Dim c As Double
        ' Special handling for horizontal and vertical lines
        If x1 = x2 Then
            LINE_DISTANCE = System.Math.Abs(x1 - x0)
            Exit Function
        ElseIf y1 = y2 Then
            LINE_DISTANCE = System.Math.Abs(y1 - y0)
            Exit Function
        End If
        A = x2 - x1
        B = y2 - y1
        LINE_DISTANCE = System.Math.Abs((B * x0 - A * y0 + x2 * y1 - x1 * y2)) / System.Math.Sqrt(A * A + B * B)
    End Function
    ''' <summary>
    ''' Crossing of the infinite lines in slope form. It returns True for parallel lines, including
    ''' two vertical ones, and then leaves xi and yi unchanged; False means xi and yi hold the
    ''' crossing. Slopes are compared exactly.
    ''' </summary>
    Public Shared Function LINE_INTERSECTION(
        ByVal x1 As Double,
        ByVal y1 As Double,
        ByVal x2 As Double,
        ByVal y2 As Double,
        ByVal X3 As Double,
        ByVal Y3 As Double,
        ByVal X4 As Double,
        ByVal Y4 As Double,
        ByRef xi As Double,
        ByRef yi As Double) _
        As Boolean

        ' FIND THE INTERSECTION POINT OF TWO LINES
        ' Input: x1,y1,x2,y2 are the two lines coordinates
        ' x3,y3,x4,y4 are the two lines coordinates
        ' Output:    xi,yi = intersect point
        ' Returns:   True = no Match? / parallel

        Dim A1 As Double
        Dim B1 As Double
        Dim c1 As Double
        Dim A2 As Double
        Dim B2 As Double
        Dim c2 As Double
        Dim ParallelFlag As Boolean

        If x1 = x2 Then
            ' First line is vertical
            If X3 = X4 Then
                ' Both lines are vertical, so they are parallel
                ParallelFlag = True
            Else
                xi = x1
                yi = (Y4 - Y3) * (xi - X3) / (X4 - X3) + Y3
            End If
        ElseIf X3 = X4 Then
            ' Second line is vertical
            xi = X3
            yi = (y2 - y1) * (xi - x1) / (x2 - x1) + y1
        Else

            ' Get the coefficients of line AB
            B1 = (y2 - y1) / (x2 - x1)
            c1 = y1 - x1 * B1

            ' Get the coefficients of line CD
            B2 = (Y4 - Y3) / (X4 - X3)
            c2 = Y3 - X3 * B2

            If B1 = B2 Then
                ' Parallel lines don't intersect
                ParallelFlag = True
            Else
                ' Now solve values for px = xi and py = yi
                xi = (c2 - c1) / (B1 - B2)
                yi = xi * B1 + c1
            End If
        End If
        LINE_INTERSECTION = ParallelFlag
    End Function
    Public Shared Sub LotVec(ByVal Xa As Double, ByVal yA As Double, ByVal XE As Double, ByVal YE As Double, ByRef ex As Double, ByRef ey As Double, ByRef EXN As Double, ByRef EYN As Double)

        'called by OUTPOLY
        'D P1: Xa, Ya   Linie
        'DP2: XE, YE
        ' liefert wenn XE , YE  belegt, sonst den Einheitsvektor EX und EY
        ' sowie den senkrechten dazu EXN,EYN
        Dim A1 As Double
        Dim A2 As Double
        Dim Abst1 As Double

        A1 = XE - Xa
        A2 = YE - yA

        Abst1 = System.Math.Sqrt(A1 * A1 + A2 * A2)
        If Abst1 <> 0 Then
            ex = A1 / Abst1
            ey = A2 / Abst1
        Else
            ex = 0
            ey = 0
        End If


        ' SENKRECHT DAZU , NACH LINKS
        EXN = -ey
        ' Together with EXN = -ey, this turns (ex, ey) a quarter turn counterclockwise in a y-up
        ' system. A zero-length line gives (0,0).
        EYN = ex

    End Sub
    ''' <summary>
    ''' Midpoint of P1 and P2; every branch reduces to ((x1+x2)/2, (y1+y2)/2). Example: (0,0) and
    ''' (4,2) give (2,1).
    ''' </summary>
    Public Shared Function MidLine(ByRef P1 As Coord, ByRef P2 As Coord) As Coord
        Dim Mi1 As Double
        Dim Aco As Coord
        Dim Eco As Coord

        If P1.X = P2.X Then
            Mi1 = System.Math.Max(P1.Y, P2.Y) - System.Math.Abs(P1.Y - P2.Y) * 0.5
            Eco.X = P2.X
            Eco.Y = Mi1
        ElseIf P1.Y = P2.Y Then
            Mi1 = System.Math.Max(P1.X, P2.X) - System.Math.Abs(P1.X - P2.X) * 0.5
            Eco.X = Mi1
            Eco.Y = P2.Y
        Else
            Dim A1, A2, B1, B2 As Double
            A1 = System.Math.Min(P1.X, P2.X) : B1 = System.Math.Min(P1.Y, P2.Y)
            A2 = System.Math.Max(P1.X, P2.X) : B2 = System.Math.Max(P1.Y, P2.Y)
            Eco.X = A2 - (A2 - A1) * 0.5
            Eco.Y = B2 - (B2 - B1) * 0.5
        End If
        MidLine = Eco
    End Function
    ''' <summary>
    ''' Orientation of the turn P to Q to R, taken from the vertices of Vert. It has the same value
    ''' range as Orientation.
    ''' </summary>
    Public Shared Function orienta(ByVal Vert() As Coord, ByVal Pnr As Integer, ByVal Qnr As Integer, ByVal RNr As Integer) As Integer

        ' VI. 71 ff
        ' Laut Sedgewick: FL 8.9.98 anders:
        ' Rueckgabe  + xPos
        ' - Rechts
        ' o auf Linie
        ' a auf Linie in XPos
        Dim MX As Double
        Dim cmax As Integer
        Dim LP2 As Integer
        Dim LP4 As Integer
        Dim LP6 As Integer
        Dim Iii2 As Integer

        ' Orientierung des Dreiecks
        ' Rückgabe: 0 heißt unterschiedlich, o+ right - left

        orienta = Orientation(Vert(Qnr).X - Vert(Pnr).X, Vert(Qnr).Y - Vert(Pnr).Y,
                                     Vert(RNr).X - Vert(Pnr).X, Vert(RNr).Y - Vert(Pnr).Y)


    End Function
    ''' <summary>
    ''' Computes the 2D cross product u x v, with u1 and U2 floored by Int first. Values of f from
    ''' -250 to 250 are returned as they are, not reduced to a sign; only results beyond that are
    ''' clamped to -1 or 1. Example: u=(10,0) and v=(0,20) give 200, while v=(0,30) gives 1.
    ''' </summary>
    Public Shared Function Orientation(ByVal u1 As Double, ByVal U2 As Double, ByVal V1 As Double, ByVal V2 As Double) As Long

        Dim f As Integer
        '   Wenn hier abgethread oder aufgeteilt wird, alles in routine ohne declare global

        On Error Resume Next
        ' f is an Integer, so the Double product is rounded on assignment, with halves going to
        ' even. A product outside the Integer range raises an overflow, which Resume Next skips,
        ' leaving f at 0.
        f = Int(u1) * V2 - Int(U2) * V1
        If f < -250 Then
            Return -1
        End If
        If f > 250 Then
            Return 1
        End If
        Return f
    End Function
    ''' <summary>
    ''' Trapezoid form of the shoelace sum over edges i to i+1 for i = 0..m_NumPoints-1. The arrays
    ''' therefore need index m_NumPoints, and the polygon closes only if that entry repeats vertex
    ''' 0. Counterclockwise order in a y-up system gives a negative value: the unit square
    ''' (0,0),(1,0),(1,1),(0,1),(0,0) gives -1.
    ''' </summary>
    Public Shared Function PolygonFlacheSign(ByRef XAPE() As Double, ByRef YAPE() As Double, ByVal m_NumPoints As Integer) As Double
        '
        ' SIGNED AREA  S der vorliegenden Polyline , auch ' True Shoelace formula '
        ' durch 2 dividieren ( von britische Geometer gefunden 1795 , Gauß)
        Dim AreaFlach As Double
        Dim i As Integer
        AreaFlach = 0
        For i = 0 To m_NumPoints - 1
            AreaFlach = AreaFlach + (XAPE(i + 1) - XAPE(i)) * (YAPE(i + 1) + YAPE(i)) / 2
        Next
        PolygonFlacheSign = AreaFlach
    End Function
    ''' <summary>
    ''' True when ptInBetween lies in the axis-aligned bounding box of pt1 and pt2, widened by 0.1
    ''' on every side. It does not test whether the point is on the line.
    ''' </summary>
    Public Shared Function PointIsBetween(ByRef pt1 As Coord, ByRef pt2 As Coord, ByRef ptInBetween As Coord) As Boolean

        Dim TheLeft As Double
        Dim TheRight As Double
        Dim TheBottom As Double
        Dim theTop As Double

        PointIsBetween = False
        If pt1.X > pt2.X Then
            TheLeft = pt2.X : TheRight = pt1.X
        Else
            TheLeft = pt1.X : TheRight = pt2.X
        End If
        If pt1.Y > pt2.Y Then
            TheBottom = pt2.Y : theTop = pt1.Y
        Else
            TheBottom = pt1.Y : theTop = pt2.Y
        End If
        If ((ptInBetween.X + 0.1) >= TheLeft) And ((ptInBetween.X - 0.1) <= TheRight) And ((ptInBetween.Y + 0.1) >= TheBottom) And ((ptInBetween.Y - 0.1) <= theTop) Then PointIsBetween = True

    End Function
    ''' <summary>
    ''' Compares three points axis by axis. It returns 1 when p lies strictly between q and t in X
    ''' or in Y, otherwise 3 when q lies strictly between p and t, otherwise 0. And binds tighter
    ''' than Or, so each test reads as (X condition) Or (Y condition).
    ''' </summary>
    Public Shared Function PunktAufSegment(ByVal pX As Double, ByVal pY As Double, ByVal qx As Double, ByVal qy As Double, ByVal tx As Double, ByVal ty As Double) As Integer
        '
        ' wenn PraktAufSegment 1 ist dann geht der Strahl durch Segment ,wenn 2 berühren sich die Grenzpunkte,
        ' wenn 3 dann treffen Seiten in Punkt pX,py, = Grenzpunkt zusammen
        PunktAufSegment = 0
        If qx < pX And pX < tx Or qy < pY And pY < ty Then
            '        . . . q  p . . .  t  p innen , zyklisch weiterlaufen in Polygon1
            PunktAufSegment = 1
        ElseIf tx < pX And pX < qx Or ty < pY And pY < qy Then
            '        . . . t  p . . . q   p innen , zyklisch weiterlaufen in Polygon1
            PunktAufSegment = 1
        ElseIf pX < qx And qx < tx Or pY < qy And qy < ty Then
            '        . . . p . . . q . . .  t  berührt Q Linie , Strahl berührt left point  verändern leftpoint = true, zyklisch weiterlaufen
            PunktAufSegment = 3
        ElseIf tx < qx And qx < pX Or ty < qy And qy < pY Then
            '        . . . t  . . . q  p  . .  berührt Q Linie , Strahl berührt left point  verändern leftpoint = true zyklisch weiterlaufen
            PunktAufSegment = 3
        End If
    End Function
    ''' <summary>
    ''' PIn = 1 when P0 is inside the triangle or on its border, for either winding, because the
    ''' three edge cross products then share a sign or are zero. Otherwise PIn is 0.
    ''' </summary>
    Public Shared Sub PunktInDreieck(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal X3 As Double, ByVal Y3 As Double, ByRef PIn As Integer)
        Dim a1, a2, a3 As Double
        PIn = 0
        '
        ' Ist P0 0 oder 3 ==> innerhalb oder auf Randlinie
        '
        a1 = (x2 - x1) * (y0 - y1) - (x0 - x1) * (y2 - y1)
        a2 = (X3 - x2) * (y0 - y2) - (x0 - x2) * (Y3 - y2)
        a3 = (x1 - X3) * (y0 - Y3) - (x0 - X3) * (y1 - Y3)
        If a1 >= 0 And a2 >= 0 And a3 >= 0 Then
            PIn = 1
            Exit Sub
        End If

        If a1 <= 0 And a2 <= 0 And a3 <= 0 Then
            PIn = 1
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Same test for a quadrilateral split along the diagonal P1-P3 into triangles (P1,P2,P3) and
    ''' (P3,P4,P1). Vertices must be given in order around the outline, and the split covers the
    ''' shape only when that diagonal lies inside it.
    ''' </summary>
    Public Shared Sub PunktInRechteck(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal X3 As Double, ByVal Y3 As Double, ByVal X4 As Double, ByVal Y4 As Double, ByRef PIn As Integer)
        ' ' hier wird Rechteck geteilt !

        PIn = 0


        ' Ist P0 0 oder 3 ==> innerhalb oder auf Randlinie


        Dim AR1 As Double
        Dim AR2 As Double
        Dim AR3 As Double

        AR1 = (x2 - x1) * (y0 - y1) - (x0 - x1) * (y2 - y1)
        AR2 = (X3 - x2) * (y0 - y2) - (x0 - x2) * (Y3 - y2)
        AR3 = (x1 - X3) * (y0 - Y3) - (x0 - X3) * (y1 - Y3)

        If AR1 >= 0 And AR2 >= 0 And AR3 >= 0 Then
            PIn = 1
            Exit Sub
        End If

        If AR1 <= 0 And AR2 <= 0 And AR3 <= 0 Then
            PIn = 1
            Exit Sub
        End If

        AR1 = (X4 - X3) * (y0 - Y3) - (x0 - X3) * (Y4 - Y3)
        AR2 = (x1 - X4) * (y0 - Y4) - (x0 - X4) * (y1 - Y4)
        AR3 = (X3 - x1) * (y0 - y1) - (x0 - x1) * (Y3 - y1)
        If AR1 >= 0 And AR2 >= 0 And AR3 >= 0 Then
            PIn = 1
            Exit Sub
        End If

        If AR1 <= 0 And AR2 <= 0 And AR3 <= 0 Then
            PIn = 1
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Crossing-number test that counts the edges passing above the point on a vertical line
    ''' through it. It reports 4 for an odd count and 0 otherwise. The edge from vertex napex-1 back
    ''' to vertex 0 is always included, so the polygon need not be closed by a repeated vertex.
    ''' </summary>
    Public Shared Sub PInside(ByRef XAPEX() As Double, ByRef yAPEX() As Double, ByVal napex As Integer, ByVal xpt As Double, ByVal ypt As Double, ByRef INSIDE As Integer)
        '   PURPOSE: To Determine if a Point is Inside a Polygon
        '                which is not closed 
        '                Abstand eines Punktes über Polyline
        '   INPUTS:  XAPEX(),YAPEX()= arrays containing the polygon vertices
        '           NAPEX=the number of polygon vertices 
        '           xpt,ypt = X and Y coordinate of point of interest
        '   RETURNS: LOC=location switch
        '                      0 = outside
        '                      4 = inside

        Dim DX1 As Double
        INSIDE = 0
        If napex < 3 Then
            INSIDE = 0
            Exit Sub
        End If
        '
        Dim I1 As Integer
        Dim dz1 As Double
        Dim Dz2 As Double
        Dim Dz3 As Double
        ' Punkt links , rechts, darüber, darunter , spannt ein Rechteck auf
        Dim XMin As Double
        Dim XMax As Double
        Dim JYMin As Double
        Dim jymax As Double
        Dim iymin As Double
        Dim iymax As Double
        Dim ix As Double
        Dim IY As Double
        Dim jx As Double
        Dim jy As Double
        '
        '
        ix = XAPEX(napex - 1)

        ' Visual Basic names are case-insensitive, so iy and IY are the same variable.
        iy = yAPEX(napex - 1)


        For I1 = 0 To napex - 1
            DX1 = XAPEX(I1)
            Dz2 = yAPEX(I1)
            ' Sorting the edge ends by X gives XMax > XMin whenever the test below can pass. That
            ' test needs the edge to span xpt in the half-open sense, so a vertex lying exactly on
            ' the vertical line counts for only one of its two edges. It then checks ypt below the
            ' edge at xpt without dividing.
            If (DX1 > ix) Then
                XMin = ix
                XMax = DX1
                iymin = iy
                iymax = Dz2
            Else
                XMin = DX1
                XMax = ix
                iymin = Dz2
                iymax = iy
            End If
            '
            If ((DX1 < xpt) = (xpt <= ix)) And (((ypt - iymin) * (XMax - XMin)) < ((iymax - iymin) * (xpt - XMin))) Then
                ' Not on an Integer flips between 0 and -1, so INSIDE toggles once per crossing.
                INSIDE = Not (INSIDE)
            End If
            ix = DX1
            iy = Dz2
        Next I1
        If INSIDE <> 0 Then INSIDE = 4
    End Sub
    Public Shared Function RadW(ByVal Angle As Double) As Double
        ' Rechnet Grad in Bogenmaß 
        RadW = Angle * System.Math.PI / 180
    End Function
    ''' <summary>
    ''' Turns p about the origin by Angle degrees, counterclockwise in a y-up system; Angle is ByRef
    ''' but not changed. Example: (1,0) turned by 90 gives about (0,1).
    ''' </summary>
    Public Shared Function Rotate(ByRef p As Coord, ByRef Angle As Double) As Coord
        ' Rotate point around origin(X=0,Y=0)
        ' call : rotatedPoint = Rotate(origPoint, DegreeAngle)

        Dim sine As Double
        Dim cosine As Double

        If Angle <> 0 Then
            sine = System.Math.Sin(RadW(Angle))
            cosine = System.Math.Cos(RadW(Angle))
            Dim x_new, y_new As Double
            x_new = (cosine * p.X) - (sine * p.Y)
            y_new = (sine * p.X) + (cosine * p.Y)
            With Rotate
                .X = x_new
                .Y = y_new
            End With
        Else
            Rotate = p
        End If
    End Function
    ''' <summary>
    ''' Turns punkt about Punkt_Ursprung by rot degrees, clockwise in a y-up system because rot is
    ''' negated first: (1,0) about the origin by 90 gives about (0,-1). The point is rebuilt from
    ''' its distance and angle, so its distance to the centre is kept.
    ''' </summary>
    Public Shared Function rotatepoint360(ByVal punkt As Coord, ByVal Punkt_Ursprung As Coord, ByVal rot As Double) As Coord
        'rotiert einen punkt , 5 parameter, matheo 4.4.0 , koordinatensystem winkel von der x achse der dreht wie uhrzeigersinn

        Dim dis As Double
        rot = rot * -1

        punkt.X = punkt.X - Punkt_Ursprung.X
        punkt.Y = punkt.Y - Punkt_Ursprung.Y

        'Abstand Hauptpunkt - Punkt
        dis = System.Math.Sqrt(punkt.X * punkt.X + punkt.Y * punkt.Y)

        rot = rot + System.Math.Atan2(punkt.Y, punkt.X) * 180 / System.Math.PI

        Dim a As Double = rot / 180 * System.Math.PI

        punkt.X = System.Math.Cos(a) * dis + Punkt_Ursprung.X
        punkt.Y = System.Math.Sin(a) * dis + Punkt_Ursprung.Y

        rotatepoint360 = punkt

    End Function
    ''' <summary>
    ''' Returns a point on the perpendicular to the line at (XE,YE). Spgre is used as an offset in X
    ''' (in Y for a horizontal line), so the distance along the perpendicular grows with the slope.
    ''' Example: (0,0)-(10,10) gives (50,-30).
    ''' </summary>
    Public Shared Sub LinieSekrecht(ByVal XA As Double, ByVal YA As Double, ByVal XE As Double, ByVal YE As Double, ByRef xs As Double, ByRef ys As Double)
        ' Line 2 senkrecht in Endpunkt xs,ys
        ' Line 1 von xa,ya nach xe,ye
        '
        Dim bc, m1 As Double
        Dim Spgre As Double     ' Steigungswinkel der senkrechten , 40 = 40 Grad Spreizung
        Spgre = 40
        '
        ' Input XA,YA, Xe,ye
        ' Output XS,YS
        '
        '
        ' 90 Grad zu Abtafel
        '
        If XA = XE Then
            xs = XE + Spgre
            ys = YE
            Exit Sub
        End If
        If YA = YE Then
            xs = XE
            ys = YE + Spgre
            Exit Sub
        End If
        m1 = (YE - YA) / (XE - XA)
        m1 = -1 / m1
        bc = YE - m1 * XE

        xs = XE + Spgre
        ys = m1 * xs + bc

    End Sub
    ''' <summary>
    ''' ja is True when (px,py) lies within 0.01 in Y of the line through the two points and inside
    ''' their bounding box. For a vertical segment the slope is infinite or NaN and every comparison
    ''' fails, so ja is False. The tolerance is vertical, so for a steep line the accepted band
    ''' measured across the line is narrower.
    ''' </summary>
    Public Shared Sub PunktAufSegment2(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal px As Double, ByVal py As Double, ByRef ja As Boolean) ' geometrie.pas
        ' so viel ich weiß dient das dazu zu berechnen ob unser linkpunkt auf der Linie Px-TX unseres "dets".liegt
        Dim Dx As Double
        Dim dy As Double
        Dim m1 As Double
        Dim bc As Double
        Dim Zwgan As Double
        Dim xmin As Double ' X linker Koordinatenpunkt
        Dim xmax As Double ' X rechter Koordinatenpunkt
        Dim YMIN As Double ' Y unterer Koordinatenpunkt
        Dim YMAX As Double ' Y oberer Koordinatenpunkt

        dy = y2 - y1
        Dx = x2 - x1
        m1 = dy / Dx
        ' Zwischenergebnis
        bc = y1 - m1 * x1

        ' Ablesen der jeweiligen Y-Werte in x1-y1 bzw. x2-y2 oder mehr
        If x1 < x2 Then
            xmin = x1
            xmax = x2
        Else
            xmin = x2
            xmax = x1
        End If

        If y1 < y2 Then
            YMIN = y1
            YMAX = y2
        Else
            YMIN = y2
            YMAX = y1
        End If

        If m1 * px + bc > py - 0.01 And m1 * px + bc < py + 0.01 Then 'Abfrage ob ein Punkt auf der Linie liegt mit einer Toleranz von 0,02cm
            If px >= xmin And px <= xmax And py >= YMIN And py <= YMAX Then
                ja = True '  Nur wenn beides zutrifft ist unser Punkt im Umriss
            Else
                ja = False
            End If
        Else
            ja = False
        End If
    End Sub

    ''' <summary>
    ''' Int floors, so halves round toward positive infinity: 1.125 becomes 1.13 and -1.125 becomes
    ''' -1.12.
    ''' </summary>
    Public Shared Function Rund2(ByVal Zahl As Double) As Double
        'Rundung auf 2 Kommastellen

        Return (VB.Int(Zahl * 100 + 0.5) / 100)

    End Function
    ''' <summary>
    ''' Segment crossing test. The bounding-box checks reject segments that lie fully apart on one
    ''' axis. Parallel and collinear segments return False even when they overlap. phi is the
    ''' parameter along the first segment and theta along the second. XiS and YiS receive the
    ''' crossing of the infinite lines whenever they are not parallel, even when False is returned.
    ''' Example: (0,0)-(2,0) and (1,-1)-(1,1) give theta = phi = 0.5 and (1,0).
    ''' </summary>
    Public Shared Function SegmentsIntersect(
    ByVal x1 As Double,
    ByVal y1 As Double,
    ByVal x2 As Double,
    ByVal y2 As Double,
    ByVal A1 As Double,
    ByVal B1 As Double,
    ByVal A2 As Double,
    ByVal B2 As Double,
    ByRef XiS As Double,
    ByRef YiS As Double) _
    As Boolean
        ' DETERMINE IF AND WHERE THE TWO LINE SEGMENTS INTERSECT
        ' RETURNS: False = no intersection or parallel
        ' True = Intersect

        ' LINE #1 = (X1, Y1) to (X2, Y2)
        ' LINE #2 = (A1, B1) to (A2, B2)
        Dim DX1 As Double
        Dim DX2 As Double
        Dim dy1 As Double
        Dim dy2 As Double

        Dim theta As Double
        Dim phi As Double
        Dim D As Double

        ' both segments lie apart from each other: no intersection
        If x1 < A1 And x2 < A1 And (x1 < A2 And x2 < A2) Then
            SegmentsIntersect = False
            Exit Function
        End If
        If x1 > A1 And x2 > A1 And (x1 > A2 And x2 > A2) Then
            SegmentsIntersect = False
            Exit Function
        End If
        If y1 < B1 And y2 < B1 And (y1 < B2 And y2 < B2) Then
            SegmentsIntersect = False
            Exit Function
        End If
        If y1 > B1 And y2 > B1 And (y1 > B2 And y2 > B2) Then
            SegmentsIntersect = False
            Exit Function
        End If

        DX1 = x2 - x1
        dy1 = y2 - y1
        DX2 = A2 - A1
        dy2 = B2 - B1
        If (DX2 * dy1 - dy2 * DX1) = 0 Then
            SegmentsIntersect = False
            Exit Function
        End If
        ' compute the X & Y intersection of the lines AB and CD
        theta = (DX1 * (B1 - y1) + dy1 * (x1 - A1)) / (DX2 * dy1 - dy2 * DX1)
        phi = (DX2 * (y1 - B1) + dy2 * (A1 - x1)) / (dy2 * DX1 - DX2 * dy1)
        ' if both of these numbers are between 0 and 1 then the line segments intersect
        If (theta >= 0 And theta <= 1 And phi >= 0 And phi <= 1) Then
            SegmentsIntersect = True
        Else
            SegmentsIntersect = False
        End If

        ' * Compute the X & Y intersection point for non-colinear lines
        XiS = x1 + phi * DX1
        YiS = y1 + phi * dy1
    End Function

    ''' <summary>
    ''' Works like SegmentsIntersect but without the bounding-box rejection. Parallel or collinear
    ''' segments return True and leave XiS and YiS unchanged.
    ''' </summary>
    Public Shared Function SegmentsIntersectP(
    ByVal x1 As Double,
    ByVal y1 As Double,
    ByVal x2 As Double,
    ByVal y2 As Double,
    ByVal A1 As Double,
    ByVal B1 As Double,
    ByVal A2 As Double,
    ByVal B2 As Double,
    ByRef XiS As Double,
    ByRef YiS As Double) _
     As Boolean
        ' DETERMINE IF AND WHERE THE TWO LINE SEGMENTS INTERSECT
        ' RETURNS: False = no intersection
        ' True = Intersect or parallel

        ' LINE #1 = (X1, Y1) to (X2, Y2)
        ' LINE #2 = (A1, B1) to (A2, B2)
        Dim DX1 As Double
        Dim DX2 As Double
        Dim dy1 As Double
        Dim dy2 As Double

        Dim theta As Double
        Dim phi As Double
        Dim D As Double

        DX1 = x2 - x1
        dy1 = y2 - y1
        DX2 = A2 - A1
        dy2 = B2 - B1
        If (DX2 * dy1 - dy2 * DX1) = 0 Then
            SegmentsIntersectP = True
            Exit Function
        End If
        ' compute the X & Y intersection of the lines AB and CD
        theta = (DX1 * (B1 - y1) + dy1 * (x1 - A1)) / (DX2 * dy1 - dy2 * DX1)
        phi = (DX2 * (y1 - B1) + dy2 * (A1 - x1)) / (dy2 * DX1 - DX2 * dy1)
        ' if both of these numbers are between 0 and 1 then the line segments intersect
        If (theta >= 0 And theta <= 1 And phi >= 0 And phi <= 1) Then
            SegmentsIntersectP = True
        Else
            SegmentsIntersectP = False
        End If

        ' * Compute the X & Y intersection point for non-colinear lines
        XiS = x1 + phi * DX1
        YiS = y1 + phi * dy1
    End Function
    ''' <summary>
    ''' Same sum as PolygonFlacheSign over points(0..MaxIndex). Counterclockwise order in a y-up
    ''' system gives a negative area.
    ''' </summary>
    Public Shared Function SignedPolygonArea(ByRef points() As Coord, ByVal MaxIndex As Integer) As Double

        Dim i As Integer
        Dim area As Double
        ' get the areas

        area = 0

        For i = 0 To MaxIndex - 1
            ' Shoelace formula
            area = area + ((points(i + 1).X - points(i).X) * (points(i + 1).Y + points(i).Y) / 2)
        Next i

        SignedPolygonArea = area
    End Function
    ''' <summary>
    ''' Mirrors (QuX,QuY) across the infinite line through the two points. (A2, e22) is the unit
    ''' normal and qu1 the signed distance along it. Flipping both together leaves qu1 times the
    ''' normal, and so the mirror point, the same. A zero-length line returns the point unchanged.
    ''' Example: line (0,0)-(1,0) and point (2,3) give qu1 = -3 and (2,-3).
    ''' </summary>
    Public Shared Sub SpiegelP(ByVal Xa As Double, ByVal yA As Double, ByVal XE As Double, ByVal YE As Double, ByVal QuX As Double, ByVal QuY As Double, ByRef SPX As Double, ByRef SPY As Double)
        Dim E1 As Double
        Dim E2 As Double
        Dim A1 As Double

        Dim A2 As Double
        Dim e11 As Double
        Dim e22 As Double
        Dim qu1 As Double
        Dim w1 As Double
        Dim Ablot As Double

        '
        E1 = XE - Xa
        E2 = YE - yA
        w1 = System.Math.Sqrt(E1 * E1 + E2 * E2)

        ' SPIEGELUNG DES PUNKTES QU UM DIE LINIE P1.P2
        If w1 = 0 Then
            e11 = 0
            A1 = 0
        Else
            e11 = E1 / w1
            A1 = E2 / w1
        End If
        A2 = -A1
        e22 = e11

        qu1 = Xa * A2 - QuX * A2 + yA * e22 - QuY * e22

        If qu1 > 0 Then
            e11 = -e11
            e22 = -e22
            A2 = -A2
            A1 = -A1
            qu1 = -qu1
        End If

        SPX = QuX + 2 * qu1 * A2
        SPY = QuY + 2 * qu1 * e22

    End Sub
    ''' <summary>
    ''' Outline of the segment offset by thickness on each side, so the band is 2 * thickness wide.
    ''' Corners run v1, v2, v3, v4 around the outline, with v1 and v4 at the start and v2 and v3 at
    ''' the end. A zero-length segment leaves all outputs unchanged. Example: (0,0)-(10,0) with
    ''' thickness 2 gives (0,-2), (10,-2), (10,2), (0,2).
    ''' </summary>
    Public Shared Sub ThickLine(ByVal X As Double, ByVal Y As Double, ByVal x_ As Double, ByVal y_ As Double, ByVal thickness As Double, ByRef vx1 As Double, ByRef vy1 As Double, ByRef vx2 As Double, ByRef vy2 As Double, ByRef vx3 As Double, ByRef vy3 As Double, ByRef vx4 As Double, ByRef vy4 As Double)

        ' Berechnet die 4 Eckpunkte einer Linie, die die Dicke"thickness" hat und durch die Punkte X und Y & x_ und y_ geht,
        ' Eckpunkte werden in den Parametern vx1 vy1 ; vx2 vy2; vx3 vy3; vx4 vy4 angegeben

        Dim Abst1 As Double
        Dim DX1 As Double
        Dim dy As Double
        Dim dx_ As Double
        Dim dy_ As Double

        DX1 = X - x_
        dy = Y - y_


        Abst1 = System.Math.Sqrt(DX1 * DX1 + dy * dy)

        If Abst1 = 0 Then Exit Sub

        dx_ = thickness * dy / Abst1
        ' dy is reused here; from this line on it holds the scaled X difference.
        dy = thickness * DX1 / Abst1

        vx1 = X - dx_
        vy1 = Y + dy
        vx4 = X + dx_
        vy4 = Y - dy

        vx3 = x_ + dx_
        vy3 = y_ - dy

        vx2 = x_ - dx_
        vy2 = y_ + dy

    End Sub
    ''' <summary>
    ''' Builds Nlin nested outlines like ThickLine, with outline i offset by i * thickness. The
    ''' arrays are filled at indices 1..Nlin and must reach index Nlin. For i = 1 the corners match
    ''' ThickLine.
    ''' </summary>
    Public Shared Sub ThickLineN(ByVal Nlin As Integer, ByVal x As Double, ByVal y As Double, ByVal x_ As Double, ByVal y_ As Double, ByVal thickness As Double, ByRef vx1() As Double, ByRef vy1() As Double, ByRef vx2() As Double, ByRef vy2() As Double, ByRef vx3() As Double, ByRef vy3() As Double, ByRef vx4() As Double, ByRef vy4() As Double)

        ' Berechnet die 4 Eckpunkte einer Linie, die die Dicke"thickness" hat und durch die Punkte X und Y & x_ und y_ geht,
        ' Eckpunkte werden in den Parametern vx1 vy1 ; vx2 vy2; vx3 vy3; vx4 vy4 angegeben

        Dim Abst1 As Double
        Dim DX1 As Double
        Dim dy As Double
        Dim dx_ As Double
        Dim dy_ As Double

        DX1 = x - x_
        dy = y - y_


        Abst1 = System.Math.Sqrt(DX1 * DX1 + dy * dy)

        If Abst1 = 0 Then Exit Sub

        '   Anzahl Nlin Linien vom Init-Punkt nach Punkt aus Iniciale in je 1 pix Entfernung

        dx_ = thickness * DX1 / Abst1
        dy = thickness * dy / Abst1

        For i As Integer = 1 To Nlin

            vx1(i) = x - dy * i
            vy1(i) = y + dx_ * i
            vx2(i) = x_ - dy * i
            vy2(i) = y_ + dx_ * i
            vx3(i) = x_ + dy * i
            vy3(i) = y_ - dx_ * i
            vx4(i) = x + dy * i
            vy4(i) = y - dx_ * i

        Next

    End Sub
    ''' <summary>
    ''' Only the v3/v4 side of ThickLine: (x_,y_) and (X,Y) shifted by thickness toward the same
    ''' side. Example: (0,0)-(10,0) with thickness 2 gives v3 (10,2) and v4 (0,2).
    ''' </summary>
    Public Shared Sub ThickLineInside(ByVal X As Double, ByVal Y As Double, ByVal x_ As Double, ByVal y_ As Double, ByVal thickness As Double, ByRef vx3 As Double, ByRef vy3 As Double, ByRef vx4 As Double, ByRef vy4 As Double)

        ' Berechnet die 2 Eckpunkte der von X Y & x_ y_ gehenden Linie,
        ' die die Dicke"thickness" hat und die 4 Eckpunkte einer Linie welche parallel im Abstand thickness
        ' nach innen verläuft, innere Linie zur Linie von X,Y nach x_ y_
        ' Eckpunkte werden in den Parametern vx1 vy1 ; vx2 vy2; vx3 vy3; vx4 vy4 angegeben

        Dim Abst1 As Double
        Dim DX1 As Double
        Dim dy As Double
        Dim dx_ As Double
        Dim dy_ As Double

        DX1 = X - x_
        dy = Y - y_


        Abst1 = System.Math.Sqrt(DX1 * DX1 + dy * dy)
        If Abst1 = 0 Then Exit Sub
        ' Abnächer Vektor nach innen
        dx_ = thickness * dy / Abst1
        dy = thickness * DX1 / Abst1

        vx3 = x_ + dx_
        vy3 = y_ - dy

        vx4 = X + dx_
        vy4 = Y - dy

    End Sub
    ''' <summary>
    ''' Newell normal, added onto the incoming N1. Only pairs i, i+1 up to index napex-1 are used,
    ''' so the closing edge counts only when the last entry repeats the first. Collinear points give
    ''' a zero sum and NaN after normalizing.
    ''' </summary>
    Public Shared Sub PolyNormale(ByRef xAPEX() As Double, ByRef yAPEX() As Double, ByRef zAPEX() As Double, ByVal napex As Integer, ByRef N1 As Vector_3D)
        ' N1 muß bei Aufruf reininitialised sein N1.x=0 , N1.y=0, N1.z=0
        ' Normale von polygon p(0).p(np-1) , durch direkte berechnung ohne doppeltes Kreuzprodukt,  Newell method
        Dim I1 As Integer
        For I1 = 0 To napex - 2
            N1.X = N1.X + (yAPEX(I1) - yAPEX(I1 + 1)) * (zAPEX(I1) + zAPEX(I1 + 1))
            N1.Y = N1.Y + (zAPEX(I1) - zAPEX(I1 + 1)) * (xAPEX(I1) + xAPEX(I1 + 1))
            N1.Z = N1.Z + (xAPEX(I1) - xAPEX(I1 + 1)) * (yAPEX(I1) + yAPEX(I1 + 1))
        Next

        N1 = Normalize(N1)

    End Sub
    ''' <summary>
    ''' Unit normal by the right-hand rule: the points run counterclockwise when seen from its tip.
    ''' Collinear points give NaN components.
    ''' </summary>
    Public Shared Function ComputeNormal(ByVal P1 As Vector_3D, ByVal P2 As Vector_3D, ByVal P3 As Vector_3D) As Vector_3D

        ' Given 3 points on a plane, this function will return to us the 
        ' normal of that plane.  This is useful in collision detection (CD).
        ' To find this normal, we just need to take 2 vectors on that plane 
        ' and take the cross product of them.  This gives us a perpendicular
        ' vector to those 2 vectors, which is the definition of a normal.
        ' Usually, the 3 points would be 3 vertices of a polygon.
        Dim vNormal As Vector_3D
        Dim vPoly0 As Vector_3D
        Dim vPoly1 As Vector_3D
        Dim vPoly2 As Vector_3D

        ' First, let's get 3 vectors from the 3 points given.
        ' You usually want to make these points in clockwise order.

        vPoly0.X = P1.X
        vPoly0.Y = P1.Y
        vPoly0.Z = P1.Z

        vPoly1.X = P2.X
        vPoly1.Y = P2.Y
        vPoly1.Z = P2.Z

        vPoly2.X = P3.X
        vPoly2.Y = P3.Y
        vPoly2.Z = P3.Z

        Dim vVector1 As Vector_3D
        Dim vVector2 As Vector_3D

        ' Next, we create vectors out of those points and get the cross
        ' product of those vectors.  Now we have our normal!
        vVector1 = VecSub(vPoly1, vPoly0)
        vVector2 = VecSub(vPoly2, vPoly0)

        vNormal = Cross(vVector1, vVector2)

        vNormal = Normalize(vNormal)
        ComputeNormal.X = vNormal.X
        ComputeNormal.Y = vNormal.Y
        ComputeNormal.Z = vNormal.Z
        ' Return the normal
        Return ComputeNormal

    End Function
    ''' <summary>
    ''' Mirrors OrigP across the plane of the triangle: SpP = OrigP - 2n(n.OrigP) + 2n(n.TriP1),
    ''' where n.TriP1 is the plane's offset. Example: a triangle in z = 1 with normal (0,0,1) and
    ''' OrigP (0,0,3) give z = 3 - 6 + 2 = -1.
    ''' </summary>
    Public Shared Sub SpiegelAnDreieck(ByVal OrigP As Vector_3D, ByVal TriP1 As Vector_3D, ByVal TriP2 As Vector_3D, ByVal TriP3 As Vector_3D, ByRef SpP As Vector_3D)

        Dim tri_Normale As Vector_3D
        Dim thedotproduct As Double

        '  Compute the Unit Normal of the Tangent Triangle
        tri_Normale = ComputeNormal(TriP1, TriP2, TriP3)

        '  Compute the Dot product between the triangles Unit Normal and ray.
        '  Dot products between two unit length vectors will result in the cosine
        '  of the angle between these two vectors.  We need to ensure the normal comes
        '  from the back face, else we'll be reflecting in the wrong direction.
        thedotproduct = TriP1.X * tri_Normale.X + TriP1.Y * tri_Normale.Y + TriP1.Z * tri_Normale.Z
        '  Compute the reflectance by doubling the dot product between the two unit length
        '  vectors and the multiplying by the Normal of the Triangle. Simply add the result
        '  to the incident ray to find the reflectance.
        SpP.X = OrigP.X - 2.0# * tri_Normale.X * (OrigP.X * tri_Normale.X + OrigP.Y * tri_Normale.Y + OrigP.Z * tri_Normale.Z) + 2.0# * tri_Normale.X * thedotproduct
        SpP.Y = OrigP.Y - 2.0# * tri_Normale.Y * (OrigP.X * tri_Normale.X + OrigP.Y * tri_Normale.Y + OrigP.Z * tri_Normale.Z) + 2.0# * tri_Normale.Y * thedotproduct
        SpP.Z = OrigP.Z - 2.0# * tri_Normale.Z * (OrigP.X * tri_Normale.X + OrigP.Y * tri_Normale.Y + OrigP.Z * tri_Normale.Z) + 2.0# * tri_Normale.Z * thedotproduct

    End Sub
    ''' <summary>
    ''' Same mirror, for the plane through PPoly with normal N. The formula assumes N has length 1.
    ''' </summary>
    Public Shared Sub SpiegelP3D(ByVal PPoly As PointZ, ByRef P1x As Double, ByRef P1y As Double, ByRef P1z As Double, ByRef N As Vector_3D, ByRef SpP As Vector_3D)
        Dim PPolyx As Double
        Dim PPolyy As Double
        Dim PPolyz As Double
        ' PNormale reinkommen muss auf 1.00 normalised
        Dim thedotproduct As Double


        '  Compute the Dot product between the triangles Unit Normal and ray.
        '  Dot products between two unit length vectors will result in the cosine
        '  of the angle between these two vectors.

        thedotproduct = PPoly.x * N.X + PPoly.y * N.Y + PPoly.z * N.Z
        '  Compute the reflectance by doubling the dot product between the two unit length
        '  vectors and the multiplying by the Normal of the Triangle. Simply add the result
        '  to the incident ray to find the reflectance.
        SpP.X = P1x - 2.0# * N.X * (P1x * N.X + P1y * N.Y + P1z * N.Z) + 2.0# * N.X * thedotproduct
        SpP.Y = P1y - 2.0# * N.Y * (P1x * N.X + P1y * N.Y + P1z * N.Z) + 2.0# * N.Y * thedotproduct
        SpP.Z = P1z - 2.0# * N.Z * (P1x * N.X + P1y * N.Y + P1z * N.Z) + 2.0# * N.Z * thedotproduct

    End Sub
    ''' <summary>
    ''' Finds the foot of (XP,YP) on the segment, then the point at distance Abst from that foot
    ''' toward (XP,YP), stopping at (XP,YP). Example: segment (0,0)-(10,0), point (4,6) and Abst 2
    ''' give (4,2).
    ''' </summary>
    Public Shared Sub VorFassade(ByVal Abst As Double, ByVal XP As Double, ByVal YP As Double, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByRef X05 As Double, ByRef Y05 As Double)
        ' wird in Hinweisauswertung verwendet für die Abstandsmessung
        ' Berechnet die Entfernung eines Punktes Xp,Yp zu der Abstandmessung von x1,y1 nach x2,y2
        ' zu der der Abstand Abst reinkommt ( in Weltmaß cm , mm )
        Dim xF1 As Double
        Dim YF1 As Double
        Dim XP2 As Double
        Dim yp2 As Double
        Dim pri1 As Coord
        Dim pri2 As Coord
        Dim pri3 As Coord
        Dim pri4 As Coord
        Dim XP3 As Double
        Dim YP3 As Double
        Dim Endp As Boolean


        ' rechnet nur einen Punkt aus !
        pri1.X = XP : pri1.Y = YP
        pri2.X = x1 : pri2.Y = y1
        pri4.X = x2 : pri4.Y = y2
        ' So ermitteln wir zuerst die Position, wo im Punkt p1.x,p1.y auf der Verbindungsline p1,p2 rechtwinklig getroffen wird
        FindClosestPointOnLineSegment(pri1, pri2, pri4, pri3)

        ' der Abstand Abst ab p1 auf der Strecke p1,p2 berechnet und fürt PIS , Punkt in Strahle
        ' Zu finden wäre der Schnittpunkt des in Abst festgelegten Punktes mit einer Senkrechten von p3 und der Linie p1,p2
        '
        ' Dann Senkrechte auf p1,p2 XS,YS auf Verbindungsline von Punkt3 (X, Y) und Pc  / Wan

        ' DSTAB : Abstand p3 nach p4,    DiSTanz A , B
        KoordInAbstand(Abst, pri3.X, pri3.Y, XP, YP, XP3, YP3, Endp)

        X05 = XP3
        Y05 = YP3

        ' Punkt auf der Verbindung zweier Abstandspunkte mit Abstand Abst, welcher von XP,YP Rechtwinklig
        ' (Minimalster Abstand des Punktes von der Line) getroffen wird, = XP3,YP3
        '
    End Sub
    ''' <summary>
    ''' Sign of the cross product, -1 for left and 1 for right in a y-up system; (0,1) against
    ''' (0,0)-(1,0) gives -1. Only an exact zero counts as on the line.
    ''' </summary>
    Public Shared Function WhichSide(
    ByVal xp As Double,
    ByVal yp As Double,
    ByVal x1 As Double,
    ByVal y1 As Double,
    ByVal x2 As Double,
    ByVal y2 As Double) _
    As Integer

        ' DETERMINES IF A POINT IS LEFT OF, RIGHT OF, OR ON A LINE.
        ' RETURNS -1 IF POINT xp,yp IS LEFT OF LINE x1,y1, x2,y2
        ' RETURNS 1 IF point xp,yp IS RIGHT OF LINE
        ' RETURNS 0 IF point xp,yp IS ON LINE

        Dim d As Double

        d = (yp - y1) * (x2 - x1) - (y2 - y1) * (xp - x1)
        If d > 0 Then
            WhichSide = -1
        ElseIf d = 0 Then
            WhichSide = 0
        Else
            WhichSide = 1
        End If
    End Function
    ''' <summary>
    ''' Intersects the line through LP1 and LP2 with the plane through EP1..EP3, whose equation ia*x
    ''' + ib*y + iC*z + id = 0 is built from the three points. The line is parametrised by X: ZA is
    ''' the X of the crossing, and Y and Z are interpolated from it. Example: plane z = 1 and line
    ''' (0,0,0)-(1,0,2) give ZA = 0.5 and z = 1.
    ''' </summary>
    Public Shared Function SPLinieEbene(ByVal EP1 As Vector_3D, ByVal EP2 As Vector_3D, ByVal EP3 As Vector_3D, ByVal LP1 As Vector_3D, ByVal LP2 As Vector_3D) As Vector_3D
        ' hier wird Routine zur Berechnung der Intersection einer Line mit einer Ebene reingebracht
        '       InterSLinieEbene   intersection point of the line and the plane----

        Dim ia As Double
        Dim ib As Double
        Dim iC As Double
        Dim id As Double
        ' Punkte 1 2 3 Stirnseite unseres Polygons

        'The parameter determines where along the line between the end points the intersection with the plane occurs

        Dim SLE As Vector_3D
        Dim SLP As Double

        ia = EP2.Y * EP3.Z - EP2.Y * EP1.Z - EP1.Y * EP3.Z - EP2.Z * EP3.Y + EP2.Z * EP1.Y + EP1.Z * EP3.Y
        ib = -EP2.X * EP3.Z + EP2.X * EP1.Z + EP1.X * EP3.Z + EP3.X * EP2.Z - EP3.X * EP1.Z - EP1.X * EP2.Z
        iC = EP2.X * EP3.Y - EP3.X * EP2.Y - EP2.X * EP1.Y - EP1.X * EP3.Y + EP3.X * EP1.Y + EP1.X * EP2.Y
        id = EP3.X * EP2.Y * EP1.Z + EP1.X * EP2.Z * EP3.Y - EP1.X * EP2.Y * EP3.Z + EP2.X * EP1.Y * EP3.Z - EP2.X * EP1.Z * EP3.Y - EP3.X * EP2.Z * EP1.Y

        ' Beginn Schnittpunkt Linie mit Ebene , P1 und P2 der eigenen Senkrechten als Vector angeben
        Dim L1, L2, ZA As Double
        L1 = LP1.X : L2 = LP2.X
        ' Nudging L2 by 0.0001 keeps L2 - L1 from being zero, so a line with equal X at both ends
        ' is handled as slightly tilted. A line parallel to the plane makes the denominator zero
        ' and yields Infinity or NaN.
        If L1 = L2 Then L2 = L2 + 0.0001
        Dim ZB1 As Double
        Dim ZB2 As Double

        ZB1 = LP1.Y
        ZB2 = LP2.Y
        Dim zb3 As Double
        Dim zb4 As Double
        zb3 = LP1.Z  ' Z-Koord
        zb4 = LP2.Z
        ZA = -(ib * L1 * ZB2 - ib * ZB1 * L2 + iC * L1 * zb4 - iC * zb3 * L2 - id * L2 + id * L1) / (-ia * L2 + ia * L1 - ib * ZB2 + ib * ZB1 - iC * zb4 + iC * zb3)
        SLE.X = ZA
        ' erster Punkt der S/L Line
        SLE.Y = (ZA - L1) / (L2 - L1) * (ZB2 - ZB1) + ZB1 '  abhängig von X und Y
        SLE.Z = (ZA - L1) / (L2 - L1) * (zb4 - zb3) + zb3

        Return SLE

    End Function

End Class ' Geometrie
