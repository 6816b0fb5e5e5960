' Geometry helpers for the calculation core: point-in-polygon tests against screens, buildings,
' bridges and crown outlines, a gift-wrapping convex hull, a shortest path through polygon
' corners, line fitting and perpendicular offsets, and the projection of edge corners onto a
' segment. Most routines read shared class state (ScreenObject, BuildingObject, BridgeObject,
' Kanten, the voxel and strip tables). They return results through ByRef parameters or class
' fields such as P11, P22, P33 and the ProjStpFeld arrays. shortestPath relies on
' lineInPolygonSet, which in turn asks pointInPolygonSet about a segment's midpoint. Projektion
' reads IP11X/IP11Y, the strip tables and KantenEck, and leaves its sorted, thinned points in
' ProjStpFeld and ProjStpFeldSm.
Option Strict Off
Option Explicit On

Partial Public Class RKern

  'Loc1 = 1     Punkt liegt nicht im Polygon           HINAUS
  'Loc1 = 4     Der Punkt liegt innerhalb des Polygons   HINEIN
  Friend Sub InsideDiesemBottich(ByVal PPolyX As Double, ByVal PPolyY As Double, ByVal KSchirm As Integer, ByRef Loc1 As Integer)
    Dim PolyX() As Double = Nothing
    Dim PolyY() As Double = Nothing
    ReDim PolyX(ScreenObject(KSchirm).StpZahl)  'X-Koordinaten des Polygones
    ReDim PolyY(ScreenObject(KSchirm).StpZahl)  'Y-Koordinaten des Polygones
    ' The polygon is tested only when the first and last stored x-coordinates differ by less than
    ' 0.1. In that case all StpZahl points are copied and INSIDE receives StpZahl - 1 as its
    ' count. Otherwise Loc1 is set to 0 without any test.
    Dim poly2 As Integer = ScreenObject(KSchirm).StpZahl - 1 'Zahl der Polygonpunkte
    If Math.Abs(ScreenObject(KSchirm).x1(0) - ScreenObject(KSchirm).x1(poly2)) < 0.1 Then
      For j As Integer = 0 To ScreenObject(KSchirm).StpZahl - 1
        PolyX(j) = ScreenObject(KSchirm).x1(j)   'X-Koordinaten des Polygones
        PolyY(j) = ScreenObject(KSchirm).y1(j)   'Y-Koordinaten des Polygones
      Next
      INSIDE(PolyX, PolyY, ScreenObject(KSchirm).StpZahl - 1, PPolyX, PPolyY, Loc1)
    Else
      Loc1 = 0
    End If
  End Sub

  'Lage
  '0 = der Punkt liegt auónerhalb des Polygons        nicht auf einer Verbindungslinie
  '1 = der Punkt liegt in einer Ecke des Polygones    auf einer Verbindungslinie
  '2 = der Punkt liegt auf einer Kante des Polygons   auf einer Verbindungslinie
  '4 = der Punkt liegt innerhalb des Polygons         nicht auf einer Verbindungslinie

  Friend Function InsideIrgendEinGebaude(ByVal IPPosX1 As Double, ByVal IPPosY1 As Double, ByVal IPZ1_Abs As Double) As Boolean

    Dim Lage1 As Integer = Nothing

    Dim ZX As Integer
    Dim ZY As Integer
    Dim Kl As Integer
    Dim Zi As Integer
    Dim KSchirm As Integer

    Dim IPPosX_Kl As Double
    Dim IPPosY_Kl As Double

    InsideIrgendEinGebaude = False

    ' Map the point onto the voxel grid of cell size DGXY, with 1-based cells: ModelMinX = 100,
    ' DGXY = 10 and x = 125 give 2.5, floor 2, so ZX = 3.
    IPPosX_Kl = (IPPosX1 - Setup.ModelMinX) / DGXY
    IPPosY_Kl = (IPPosY1 - Setup.ModelMinY) / DGXY

    ZX = Int(Math.Floor(IPPosX_Kl) + 1)
    ZY = Int(Math.Floor(IPPosY_Kl) + 1)

    ' VoxelInt(ZX, ZY, 0) holds the number of edge indices stored for the cell, and entries 1 to
    ' that count hold the indices themselves.
    For Zi = 1 To VoxelInt(ZX, ZY, 0)

      Kl = VoxelInt(ZX, ZY, Zi)

      ' Edges whose stamp already equals the current StrahlIDDz are skipped. Only edges of Art 3
      ' are tested, and their No is used as the building index.
      If KantenStrahlIDDz(Kl) <> StrahlIDDz Then

        If Kanten(Kl).Art = 3 Then
          KSchirm = Kanten(Kl).No
          InsideDiesemGebaude(IPPosX1, IPPosY1, KSchirm, Lage1)
          ' A hit needs Lage1 = 4, strictly inside, so a point on an edge or corner does not
          ' count. The building's zAbs(0) must also reach at least IPZ1_Abs.
          If Lage1 = 4 Then
            If BuildingObject(KSchirm).zAbs(0) >= IPZ1_Abs Then
              Return True
            End If
          End If
        End If

      End If

    Next Zi

    ' The counter advances only when no building matched, because a hit returns before reaching
    ' this line.
    StrahlIDDz = StrahlIDDz + 1

  End Function

  ''' <summary>
  ''' Gift-wrapping convex hull over 1-based points. HullCull2 first fills the candidate array, then
  ''' the lowest point (leftmost on ties) is swapped to index 1. Each further hull point is the
  ''' remaining candidate with the smallest AngleValue not below the previous angle, swapped into
  ''' the next slot. On return m_Points(1..m_NumHullPoints) holds the hull in wrapping order. The
  ''' function result is 1 only through the early exit and otherwise stays at its default 0.
  ''' </summary>
  Friend Function MakeConvexHull(ByRef m_Points() As Coord3D, ByVal m_NumEligiblePoints As Integer, ByRef m_NumHullPoints As Integer) As Integer

    Dim IndexMinY As Integer
    Dim IndexMinAngle As Integer
    Dim MinAngle As Double
    Dim PreviousAngle As Double
    Dim Angle As Double
    Dim PointSave As Coord3D
    Dim Loop2 As Integer
    Dim X3 As Double
    Dim Y3 As Double

    Dim Points(m_NumEligiblePoints) As Coord3D

    ' m_NumEligiblePoints is passed as both count arguments. m_Points is then replaced by the
    ' filled Points array, so the caller's array reference changes.
    HullCull2(m_Points, m_NumEligiblePoints, Points, m_NumEligiblePoints)
    m_Points = Points

    ' Find the point with the lowest y value.
    IndexMinY = 1
    For loopVar As Integer = 2 To m_NumEligiblePoints
      If ((m_Points(loopVar).Y < m_Points(IndexMinY).Y) Or ((m_Points(loopVar).Y = m_Points(IndexMinY).Y) And (m_Points(loopVar).X < m_Points(IndexMinY).X))) Then
        IndexMinY = loopVar
      End If
    Next loopVar

    ' Add this point to the convex hull.
    m_NumHullPoints = 1
    PointSave = m_Points(m_NumHullPoints)
    m_Points(m_NumHullPoints) = m_Points(IndexMinY)
    m_Points(IndexMinY) = PointSave

    ' Start looking for new points that are
    ' linked to the previous point by a line
    ' with the minimum angle to the Y axis.
    PreviousAngle = 0

    Do
      With m_Points(m_NumHullPoints)
        X3 = .X
        Y3 = .Y
      End With

      ' IndexMinAngle 0 and MinAngle 360 mean nothing has been found yet. Angles below
      ' PreviousAngle are ignored so the wrap keeps turning one way.
      IndexMinAngle = 0
      MinAngle = 360 'degrees

      ' Check all the nodes to find the one
      ' with the next smallest angle.
      For Loop2 = m_NumHullPoints + 1 To m_NumEligiblePoints
        With m_Points(Loop2)
          Angle = AngleValue(X3, Y3, .X, .Y)
        End With
        If Angle >= PreviousAngle Then
          ' If this angle is smaller than the
          ' minimum so far, this node is the
          ' best choice yet.
          If MinAngle > Angle Then
            MinAngle = Angle
            IndexMinAngle = Loop2
          End If
        End If
      Next Loop2

      ' If the minimum angle from this point is
      ' the angle to point 1, we have wrapped
      ' around and we are done.

      With m_Points(1)
        Angle = AngleValue(X3, Y3, .X, .Y)
      End With

      ' Closing test: if point 1 is reachable at an angle not below PreviousAngle and no candidate
      ' beats it, the hull is complete.
      If ((Angle >= PreviousAngle) And (MinAngle >= Angle)) Then
        Exit Do
      End If

      ' See if we found any more points.
      If m_NumHullPoints > m_NumEligiblePoints Then
        MakeConvexHull = 1
        Exit Function
      End If

      ' Add this point to the convex hull.
      m_NumHullPoints = m_NumHullPoints + 1
      ' Swapping instead of copying keeps every point in the array, so points not yet on the hull
      ' stay available beyond m_NumHullPoints.
      PointSave = m_Points(m_NumHullPoints)
      m_Points(m_NumHullPoints) = m_Points(IndexMinAngle)
      m_Points(IndexMinAngle) = PointSave

      PreviousAngle = MinAngle

    Loop

  End Function

  ''' <summary>
  ''' Dijkstra-style shortest path from (sX, sY) to (eX, eY) whose legs run between polygon corners.
  ''' Node 0 is the start, the corners follow in polygon order and the end is the last node. Each
  ''' round picks the cheapest edge from a settled node to an unsettled one that lineInPolygonSet
  ''' accepts, then swaps the chosen node to the end of the settled prefix. Returns False if a round
  ''' finds no usable edge. On True the intermediate corners go into solutionX/solutionY and their
  ''' count into solutionNodes.
  ''' </summary>
  Public Function shortestPath(ByVal RLFlag As Boolean, ByVal sX As Double, ByVal sY As Double, ByVal eX As Double, ByVal eY As Double, ByRef AltX() As Double, ByRef AltY() As Double, ByVal allPolys As polySet, ByVal solutionX() As Double, ByVal solutionY() As Double, ByRef solutionNodes As Integer) As Boolean
    Dim best As Double, bestNode As Integer, a As Int32, b As Int32, bestNode2 As Integer, ts As Double, total As Integer
    Dim bestPrev As Integer
    Dim tempPoint As Point
    ' myNodes has room for 1001 nodes: start, end and up to 999 corners. 9999999.0 is used as
    ' infinite distance.
    Dim myNodes(1000) As Point
    Dim e2 As Int32
    Dim AltQ As Boolean

    myNodes(0).x = sX : myNodes(0).y = sY : myNodes(0).totalDist = 9999999.0 : myNodes(0).prev = Nothing
    total = 1
    For a = 0 To allPolys.Count - 1
      For b = 0 To allPolys.poly(a).corners - 1
        myNodes(total).x = allPolys.poly(a).x(b) : myNodes(total).y = allPolys.poly(a).y(b) : myNodes(total).totalDist = 9999999.0 : myNodes(total).prev = Nothing : total = total + 1
      Next
    Next

    myNodes(total).x = eX : myNodes(total).y = eY : myNodes(total).totalDist = 9999999.0 : myNodes(total).prev = Nothing : total = total + 1

    ' Settled nodes occupy positions 0 to bestNode - 1 and never move. The end node stays at
    ' position total - 1 until it is chosen, so the loop stops exactly when bestNode2 reaches it.
    bestNode = 0
    myNodes(bestNode).totalDist = 0
    bestNode2 = Nothing
    While bestNode2 < total - 1
      best = 9999999.0
      For a = 0 To bestNode
        For b = bestNode To total - 1

          AltQ = True
          ' With RLFlag set, a source node whose coordinates exactly match an (AltX, AltY) pair
          ' may not start an edge; this includes the start node. AltY needs at least as many
          ' entries as AltX.
          If RLFlag = True Then
            For e2 = 0 To UBound(AltX)
              If AltX(e2) = myNodes(a).x And AltY(e2) = myNodes(a).y Then AltQ = False
            Next
          End If

          If AltQ = True Then
            If lineInPolygonSet(myNodes(a).x, myNodes(a).y, myNodes(b).x, myNodes(b).y, allPolys) Then
              ' Candidate cost is the source's settled distance plus the straight-line length, and
              ' the lowest cost over all pairs wins the round.
              ts = myNodes(a).totalDist + Dist(myNodes(a).x, myNodes(a).y, myNodes(b).x, myNodes(b).y)
              If ts < best Then
                best = ts
                bestPrev = a
                bestNode2 = b
              End If
            End If
          End If
        Next
      Next
      ' If no accepted edge leaves any settled node, the end is unreachable.
      If best = 9999999.0 Then Return False
      myNodes(bestNode2).prev = bestPrev
      myNodes(bestNode2).totalDist = best
      ' Swap the new node into position bestNode, extending the settled prefix by one.
      tempPoint = myNodes(bestNode2) : myNodes(bestNode2) = myNodes(bestNode) : myNodes(bestNode) = tempPoint
      bestNode = bestNode + 1
    End While

    ' Count hops back from the end, now at bestNode - 1, to position 0; solutionNodes ends as hops
    ' minus one. Example: start, corner c, end gives two hops and solutionNodes = 1, while a
    ' direct line gives 0.
    solutionNodes = -1
    a = bestNode - 1
    While a > 0
      a = myNodes(a).prev : solutionNodes = solutionNodes + 1
    End While

    ' Fill from the back, following prev once per step: slot solutionNodes - 1 receives the end's
    ' predecessor and slot 0 the corner right after the start. Neither endpoint is written, and
    ' the caller's arrays must already be large enough.
    a = bestNode - 1
    For b = solutionNodes - 1 To 0 Step -1
      a = myNodes(a).prev : solutionX(b) = myNodes(a).x : solutionY(b) = myNodes(a).y
    Next

    Return True

  End Function

  ''' <summary>
  ''' Returns False if the segment properly crosses any polygon edge, or if it shares a line with an
  ''' edge that overlaps it and reaches beyond either of its ends. Otherwise the answer is
  ''' pointInPolygonSet for the segment's midpoint. A segment identical to a polygon edge, in either
  ''' direction, returns True at once.
  ''' </summary>
  Public Function lineInPolygonSet(ByVal testSX As Double, ByVal testSY As Double, ByVal testEX As Double, ByVal testEY As Double, ByVal allPolys As polySet) As Boolean
    Dim givenLengthSqr As Double, givenLength As Double, givenNormSX As Double, givenNormSY As Double, polyNormEX As Double
    Dim polyNormEY As Double, polyNormSX As Double, polyNormSY As Double, startEdgeSX As Double, startEdgeSY As Double, edgeCrossingX As Double, edgeCrossingY As Double
    Dim sideLength As Double
    Dim i As Int32
    Dim a2 As Int32, b2 As Int32

    ' Translate so givenSX is at origin.
    testEX = testEX - testSX
    testEY = testEY - testSY

    ' Zero length returns True, so in shortestPath a pair of a node with itself costs nothing.
    givenLengthSqr = (testEX * testEX) + (testEY * testEY)
    givenLength = System.Math.Sqrt(givenLengthSqr)

    ' A line without length counts as inside.
    If givenLength = 0 Then Return True

    ' Rotate clockwise about givenSX/SY so givenEX/EY is on x axis pointing in
    '  positive direction.
    givenNormSX = testEX / givenLength
    givenNormSY = testEY / givenLength
    With allPolys
      For a2 = 0 To .Count - 1
        For b2 = 0 To .poly(a2).corners - 1
          ' Translate and Rotate so givenSX is at origin and edgeSX is on x axis.
          ' (Rotating clockwise by magnitude of angle in clockwise rotation matrix.)
          ' Check if line crosses edge.
          i = b2 + 1 : If i = .poly(a2).corners Then i = 0
          ' polyNormE* holds corner b2 and polyNormS* the following corner i, both shifted so the
          ' segment start is the origin.
          polyNormEX = .poly(a2).x(b2) - testSX
          polyNormEY = .poly(a2).y(b2) - testSY
          polyNormSX = .poly(a2).x(i) - testSX
          polyNormSY = .poly(a2).y(i) - testSY

          If polyNormEX = 0 And polyNormEY = 0 And polyNormSX = testEX And polyNormSY = testEY Then
            Return True
          ElseIf polyNormSX = 0 And polyNormSY = 0 And polyNormEX = testEX And polyNormEY = testEY Then
            Return True
          End If

          ' Rotate both corners by the segment direction (cos = givenNormSX, sin = givenNormSY) so
          ' the segment lies on the positive x axis from 0 to givenLength. The Y parts become
          ' signed distances from the segment's line.
          startEdgeSX = polyNormEX * givenNormSX + polyNormEY * givenNormSY
          startEdgeSY = polyNormEY * givenNormSX - polyNormEX * givenNormSY
          edgeCrossingX = polyNormSX * givenNormSX + polyNormSY * givenNormSY
          edgeCrossingY = polyNormSY * givenNormSX - polyNormSX * givenNormSY

          ' Check if line intersects edge or goes through end point.
          ' givenNormSY = edgeSY as they are on x axis.
          ' givenNormEY = edgeEY as they are on x axis.

          If (startEdgeSY < 0 And edgeCrossingY > 0) Or (edgeCrossingY < 0 And startEdgeSY > 0) Then
            ' Line crosses edge (excluding end points), calculate point of intersection.
            ' Find point where line crosses other line.
            ' Only need Ex as other line and given line pass through given SX.
            sideLength = startEdgeSX + (edgeCrossingX - startEdgeSX) * (-startEdgeSY) / (edgeCrossingY - startEdgeSY)
            ' The edge ends lie strictly on opposite sides of the line, and sideLength is where
            ' the edge meets the x axis by linear interpolation. Example: rotated corners (2, -1)
            ' and (4, 1) give 2 + 2 * 1 / 2 = 3, so a segment of length 5 is rejected. An edge end
            ' touching the line is not a crossing.
            If sideLength >= 0 And sideLength <= givenLength Then
              Return False
            End If
          End If

          ' For an edge collinear with the segment, one lying within 0..givenLength is tolerated.
          ' One that overlaps the segment and extends below 0 or beyond givenLength rejects it.
          ' Example with givenLength 10: an edge from -2 to 3 returns False, while edges from 2 to
          ' 5 or from 12 to 15 pass.
          If startEdgeSY = 0 And edgeCrossingY = 0 Then   ' givenEY=edgeSY=edgeEY as they're on x axis.
            ' Line is on same line as a given side, this means that it must overlap the
            ' polygon side.
            If startEdgeSX >= 0 Or edgeCrossingX >= 0 Then
              If startEdgeSX <= givenLength Or edgeCrossingX <= givenLength Then
                If startEdgeSX < 0 Or edgeCrossingX < 0 Then Return False
                If startEdgeSX > givenLength Then Return False
                If edgeCrossingX > givenLength Then Return False
              End If
            End If
          End If

        Next
      Next
    End With

    ' With no crossing found, the segment lies wholly on one side of every edge, so its midpoint
    ' decides for the whole segment.
    testSX = testSX + (testEX / 2)
    testSY = testSY + (testEY / 2)

    ' Line is not bisected by edges, so whole line is either
    ' in or out of the polygon.
    Return pointInPolygonSet(testSX, testSY, allPolys)

  End Function

  ''' <summary>
  ''' Even-odd rule over all polygons together: each edge that straddles testY and meets the
  ''' horizontal through the point left of testX flips result. A point inside two overlapping
  ''' polygons therefore comes out False.
  ''' </summary>
  Public Function pointInPolygonSet(ByVal testX As Double, ByVal testY As Double, ByVal allPolys As polySet) As Boolean
    ' Uses the ray casting algorithm.  It's fast and works really well in the circumstance
    ' as you can "knock up" a point that is survely outside the polygons.
    ' For each polygon.
    Dim i As Int32
    Dim result As Boolean = False
    Dim x As Int32
    Dim y As Int32
    For x = 0 To allPolys.Count - 1
      ' Each side, the last one wrapping around to the first point.
      With allPolys.poly(x)
        For y = 0 To .corners - 1
          i = y + 1
          If i = .corners Then i = 0
          ' The half-open test (one end below testY, the other at or above) counts a vertex
          ' exactly at testY once. It also guarantees .y(i) <> .y(y), so the division below is
          ' never by zero.
          If ((.y(y) < testY) And (.y(i) >= testY) Or (.y(i) < testY) And (.y(y) >= testY)) Then
            If (.x(y) + (testY - .y(y)) / (.y(i) - .y(y)) * (.x(i) - .x(y)) < testX) Then
              result = Not result
            End If
          End If
        Next
      End With
    Next
    Return result
  End Function

  ''' <summary>
  ''' Finds a point on the perpendicular bisector of A(XA, YA)–E(XE, YE). midPt is the midpoint, and
  ''' ptC starts where the bisector meets y = YA; for Abst &gt; 0 it is moved along the bisector to
  ''' distance Abst from midPt. Example: A(0,0), E(2,2) give midPt (1,1), bisector y = -x + 2 and
  ''' ptC (2,0); Abst = 1 moves ptC to about (1.707, 0.293).
  ''' </summary>
  Public Sub SenkrLinie(ByVal Abst As Double, ByVal XA As Double, ByVal YA As Double, ByVal XE As Double, ByVal YE As Double, ByRef midPt As Coord, ByRef ptC As Coord)
    Dim m_slope As Double
    Dim dy As Double, dy2 As Double
    Dim dx2 As Double
    Dim DistanceHalbieren As Double

    ' The 0.1 nudges avoid division by zero for horizontal or vertical segments, and they also
    ' shift midPt slightly.
    If YE - YA = 0 Then YE += 0.1
    If XE - XA = 0 Then XE += 0.1
    midPt.X = (XA + XE) / 2
    midPt.Y = (YA + YE) / 2
    'Apply the point/slope formula to find b.
    m_slope = (YE - YA) / (XE - XA)
    dy = (-1 * (1 / m_slope))
    dy2 = midPt.Y - (dy * midPt.X)

    ptC.X = (YA - dy2) / dy
    ptC.Y = YA

    dx2 = Dist(midPt.X, midPt.Y, ptC.X, ptC.Y)
    ' Dividing the offset by dx2 / Abst rescales it to length Abst. When Abst is not positive, ptC
    ' keeps the intersection with y = YA.
    DistanceHalbieren = dx2 / Abst
    If Abst > 0 Then
      ptC.X = (ptC.X - midPt.X) / DistanceHalbieren + midPt.X
      ptC.Y = (ptC.Y - midPt.Y) / DistanceHalbieren + midPt.Y
    End If
  End Sub

  'Lineare Regression fuer einen Linienzug
  Friend Sub LineareRegression(ByVal MaxIndex As Integer, ByVal X() As Double, ByVal Y() As Double, ByRef z1 As Double, ByRef z2 As Double, ByRef m_value As Double)
    ' Least-squares line through points 0..MaxIndex. The sums give slope m_value and intercept
    ' c_value, and the line is cut to the points' x-range and stored in the fields P11 and P22. z1
    ' and z2 return the distances of the first and last point to that segment.
    Dim Loop1 As Integer = 0
    Dim X2 As Double
    Dim X1 As Double
    Dim Y1 As Double
    Dim Y2 As Double

    Dim m As Integer
    Dim P3 As Coord
    Dim c_value As Double
    Dim XMin As Double
    Dim XMa As Double
    Dim Loop0 As Integer


    ' X2 = sum of x², X1 = sum of x, Y1 = sum of x·y, Y2 = sum of y.
    While Loop1 <= MaxIndex
      X2 = (X(Loop1) * X(Loop1)) + X2
      X1 = X(Loop1) + X1
      Y1 = X(Loop1) * Y(Loop1) + Y1
      Y2 = Y(Loop1) + Y2
      Loop1 = Loop1 + 1
    End While

    m = MaxIndex + 1
    ' Normal-equation solution. Example: points (0,0), (1,1), (2,2) give sums 3, 5, 5, 3 with m =
    ' 3, so slope (9 - 15) / (9 - 15) = 1 and intercept 0. If all x are equal the shared
    ' denominator is zero and the results are not finite.
    m_value = (X1 * Y2 - Y1 * m) / (X1 * X1 - X2 * m)
    c_value = (X1 * Y1 - X2 * Y2) / (X1 * X1 - X2 * m)

    XMin = 999999999.0#

    ' Starting far below any coordinate lets XMa follow the largest x, even when all x are negative.
    XMa = -999999999.0#

    Loop0 = 0

    While Loop0 <= MaxIndex
      If X(Loop0) < XMin Then XMin = X(Loop0)
      If X(Loop0) > XMa Then XMa = X(Loop0)

      Loop0 = Loop0 + 1
    End While

    P11.X = XMin
    P11.Y = m_value * XMin + c_value
    P22.X = XMa
    P22.Y = m_value * XMa + c_value

    P3.X = X(0)
    P3.Y = Y(0)
    ' FindClosestPointOnLineSegment writes its result into the field P33, which is then measured
    ' against the original point.
    FindClosestPointOnLineSegment(P3, P11, P22, P33)
    z1 = Dist(P33.X, P33.Y, P3.X, P3.Y)
    If z1 < 0.0# Then z1 = 0.0#

    P3.X = X(MaxIndex)
    P3.Y = Y(MaxIndex)
    FindClosestPointOnLineSegment(P3, P11, P22, P33)
    z2 = Dist(P33.X, P33.Y, P3.X, P3.Y)
    If z2 < 0.0# Then z2 = 0.0#

  End Sub

  ''' <summary>
  ''' Collects points on the segment (dx1,dy1)–(DX2,DY2) where lines from edge corners to (IP11X,
  ''' IP11Y) meet it. Corners inside the triangle of both endpoints and IP11 are found strip by
  ''' strip and projected, and reflection projections may be added. The results are sorted by
  ''' distance from (dx1, dy1) into ProjStpFeldSm/ProjStpFeld, with index 0 the start and
  ''' MaxProjIndex the end. Points closer together than a distance-scaled spacing are then marked
  ''' with -1.
  ''' </summary>
  Friend Sub Projektion(ByVal TestGraf As Integer, ByVal Dsges As Double, ByVal dx1 As Double, ByVal dy1 As Double, ByVal DX2 As Double, ByVal DY2 As Double, ByRef MaxProjIndex As Integer)
    ' Any exception is caught and ignored, leaving the arrays and MaxProjIndex as far as they were
    ' filled.
    Try

      Dim Index1 As Integer
      Dim Index2 As Integer
      Dim ProjIndexStart As Integer

      Dim TEST1 As Boolean
      Dim DZ As Double


      Dim YMinYMax As Double, YMaxYMin As Double
      Dim NewYMin As Integer, NewYMax As Integer, YMin As Double, YMax As Double
      Dim Loc7, co1 As Integer
      Dim IndexMin As Integer, IndexMax As Integer
      Dim KNr As Integer
      Dim Ltest1 As Double

      Dim Loop3 As Integer
      Dim Loop2 As Integer

      Dim loop333 As Integer

      Dim Test5 As Double
      Dim loop444 As Integer

      Dim LOY1 As Double, LOX1 As Double

      Dim YOK As Double
      Dim YUK As Double

      MaxProjIndex = 0

      ProjIndex = 1

      ' Segments shorter than 3, or a KantenAbschZahl of 0, give just the two endpoints with
      ' MaxProjIndex = 1.
      If Dsges < 3 Or KantenAbschZahl = 0 Then
        ProjStpFeldSm(0) = 0
        ProjStpFeld(0).x = dx1
        ProjStpFeld(0).y = dy1
        ProjStpFeldSm(1) = Dsges
        ProjStpFeld(1).x = DX2
        ProjStpFeld(1).y = DY2
        MaxProjIndex = 1
        Exit Sub
      End If

      DreieckX(0) = dx1
      DreieckX(1) = DX2
      DreieckX(2) = IP11X

      DreieckY(0) = dy1
      DreieckY(1) = DY2
      DreieckY(2) = IP11Y

      ' DreieckX and DreieckY, sorted independently, give the triangle's bounding box, with V0 the
      ' minimum and V2 the maximum.
      Array.Sort(DreieckX)
      Array.Sort(DreieckY)

      V0X = DreieckX(0)
      V2X = DreieckX(2)
      V0Y = DreieckY(0)
      V2Y = DreieckY(2)

      Dreieck_X(0) = IP11X
      Dreieck_X(1) = dx1
      Dreieck_X(2) = DX2

      Dreieck_Y(0) = IP11Y
      Dreieck_Y(1) = dy1
      Dreieck_Y(2) = DY2

      ' Sorting Y with X as paired items keeps each vertex intact: V0_ is the vertex with the
      ' largest y, V2_ the smallest and V1_ the middle one.
      Array.Sort(Dreieck_Y, Dreieck_X)

      V0_X = Dreieck_X(2)
      V1_X = Dreieck_X(1)
      V2_X = Dreieck_X(0)
      V0_Y = Dreieck_Y(2)
      V1_Y = Dreieck_Y(1)
      V2_Y = Dreieck_Y(0)

      Ltest1 = (V2_X - V0_X) * (V1_Y - V0_Y) - (V1_X - V0_X) * (V2_Y - V0_Y)

      TEST1 = False

      If Ltest1 < 0 Then TEST1 = True

      ' dxleft, dxrightO and dxrightU are inverse slopes dx/dy of the three triangle edges. A
      ' horizontal edge gets 5000 instead of a division by zero.
      If V2_Y <> V0_Y Then
        dxleft = (V2_X - V0_X) / (V2_Y - V0_Y)
      Else
        dxleft = 5000
      End If
      If V1_Y <> V0_Y Then
        dxrightO = (V1_X - V0_X) / (V1_Y - V0_Y)
      Else
        dxrightO = 5000
      End If
      If V2_Y <> V1_Y Then
        dxrightU = (V2_X - V1_X) / (V2_Y - V1_Y)
      Else
        dxrightU = 5000
      End If

      ' Strip indices come from x divided by StreifenBreite: ModelMinX = 0, width 50 and x from
      ' 120 to 260 cover strips 2 to 5. The lower index is clamped to 0.
      IndexMin = Int((V0X - Setup.ModelMinX) / StreifenBreite)
      IndexMax = Int((V2X - Setup.ModelMinX) / StreifenBreite)
      If IndexMin < 0 Then IndexMin = 0
      YOK = V2Y
      YUK = V0Y

      For KNr = IndexMin To IndexMax
        co1 = 0
        If V0_X > KlassenGrenze(KNr).XMin And V0_X < KlassenGrenze(KNr).XMax Then
          YOK = V0_Y
          YMax = V0_Y
          co1 = 1
        End If
        If V2_X > KlassenGrenze(KNr).XMin And V2_X < KlassenGrenze(KNr).XMax Then
          YUK = V2_Y
          YMin = V2_Y
          co1 = 1
        End If
        If KNr < IndexMax Then
          StreifenY(KlassenGrenze(KNr).XMax, dxleft, dxrightO, dxrightU, IP11X, IP11Y, dx1, dy1, DX2, DY2, YMax, YMin)
        Else
          YMax = V2Y
          YMin = V0Y
        End If
        ' YOK/YUK carry the y-range at the previous strip boundary, so the searched range covers
        ' where the triangle enters and leaves this strip.
        YMaxYMin = System.Math.Max(YOK, YMax)
        YMinYMax = System.Math.Min(YUK, YMin)

        'Test 1
        If KantenEck(KNr).KantenEckY(0) > 0.0# Then
          ' Strips whose first y value is 0 or less are skipped. Array.BinarySearch returns the
          ' bitwise complement of the insertion index when the value is absent, and Xor -1 turns
          ' it back: searching 4 in {1, 3, 5} gives -3, then 2. NewYMax is reduced by one so only
          ' corners with y below the upper bound are visited.
          NewYMin = Array.BinarySearch(KantenEck(KNr).KantenEckY, YMinYMax) : If NewYMin < 0 Then NewYMin = NewYMin Xor -1
          NewYMax = Array.BinarySearch(KantenEck(KNr).KantenEckY, YMaxYMin) : If NewYMax < 0 Then NewYMax = NewYMax Xor -1
          NewYMax = NewYMax - 1
          'Test 2
          For loop333 = NewYMin To NewYMax
            XK = KantenEck(KNr).KantenEckX(loop333)
            YK = KantenEck(KNr).KantenEckY(loop333)

            ' Only corners for which PunktInDreieck reports 1 are projected. The line from the
            ' corner toward IP11 is intersected with the segment, and when LINE_INTERSECTION
            ' returns False the crossing is stored with its distance from (dx1, dy1) as sort key.
            PunktInDreieck(XK, YK, dx1, dy1, DX2, DY2, IP11X, IP11Y, Loc7)
            If Loc7 = 1 Then

              TEST1 = LINE_INTERSECTION(XK, YK, IP11X, IP11Y, dx1, dy1, DX2, DY2, LOX1, LOY1)

              If TEST1 = False Then
                ProjStpFeldSm(ProjIndex) = Dist(dx1, dy1, LOX1, LOY1)
                ProjStpFeld(ProjIndex).x = LOX1
                ProjStpFeld(ProjIndex).y = LOY1
                ProjIndex = ProjIndex + 1
              End If
            End If
          Next loop333
        End If
        YOK = YMax
        YUK = YMin
      Next

      ' Reflection projections run only when LminP_L is below 0.009 and RefZahl is positive.
      ' Raising StrahlIDProjRef starts a new stamp, so each edge is handed to RefProjektion at
      ' most once across the centre line and the Nlin offset lines.
      If Setup.LminP_L < 0.009 Then

        StrahlIDProjRef = StrahlIDProjRef + 1
        If Setup.RefZahl > 0 Then
          ThickLineN(Nlin, dx1, dy1, DX2, DY2, 10.0#, vx1N, vy1N, vx2N, vy2N, vx3N, vy3N, vx4N, vy4N)
          VoxelAbschirm(dx1, dy1, DX2, DY2)
          ' AbschKFeld(0) holds the number of edge indices filled by VoxelAbschirm, which are
          ' stored in entries 1 to that count.
          For Loop3 = AbschKFeld(0) To 1 Step -1
            KNr = AbschKFeld(Loop3)

            If KantenStrahlIDProjRef(KNr) <> StrahlIDProjRef Then
              RefProjektion(Kanten(KNr).x1, Kanten(KNr).y1, Kanten(KNr).x2, Kanten(KNr).y2, dx1, dy1, DX2, DY2, IP11X, IP11Y)
            End If
            KantenStrahlIDProjRef(KNr) = StrahlIDProjRef
          Next Loop3

          For Loop2 = 1 To Nlin

            VoxelAbschirm(vx1N(Loop2), vy1N(Loop2), vx2N(Loop2), vy2N(Loop2))

            For loop333 = AbschKFeld(0) To 1 Step -1
              KNr = AbschKFeld(loop333)

              If (KantenStrahlIDProjRef(KNr) <> StrahlIDProjRef) Then
                RefProjektion(Kanten(KNr).x1, Kanten(KNr).y1, Kanten(KNr).x2, Kanten(KNr).y2, dx1, dy1, DX2, DY2, IP11X, IP11Y)
              End If
              KantenStrahlIDProjRef(KNr) = StrahlIDProjRef
            Next loop333

            VoxelAbschirm(vx3N(Loop2), vy3N(Loop2), vx4N(Loop2), vy4N(Loop2))

            For loop444 = AbschKFeld(0) To 1 Step -1
              KNr = AbschKFeld(loop444)
              If KantenStrahlIDProjRef(KNr) <> StrahlIDProjRef Then
                RefProjektion(Kanten(KNr).x1, Kanten(KNr).y1, Kanten(KNr).x2, Kanten(KNr).y2, dx1, dy1, DX2, DY2, IP11X, IP11Y)
              End If
              KantenStrahlIDProjRef(KNr) = StrahlIDProjRef
            Next loop444
          Next Loop2
        End If

      End If

      If ProjIndex > 1 Then
        ' Sort entries 0 to ProjIndex - 1 by their distance key, carrying the coordinates along.
        ' Slot 0 is overwritten with the start afterwards, and the end goes right after the last
        ' found point.
        Array.Sort(ProjStpFeldSm, ProjStpFeld, 0, ProjIndex)
      End If

      ProjStpFeldSm(0) = 0.0#
      ProjStpFeld(0).x = dx1
      ProjStpFeld(0).y = dy1
      ProjStpFeldSm(ProjIndex) = Dsges
      ProjStpFeld(ProjIndex).x = DX2
      ProjStpFeld(ProjIndex).y = DY2

      ' MaxProjIndex becomes the end's index, which is 1 when no points were found.
      ProjIndex = ProjIndex + 1

      If ProjIndex > 1 Then
        MaxProjIndex = ProjIndex - 1
      Else
        MaxProjIndex = 1
      End If

      ProjIndexStart = 0

      If MaxProjIndex > 1 Then

        ' Thinning measures each gap DZ from the last kept point Index2 and marks every point
        ' within Test5 of it with -1. Test5 is LminP_L times the distance to IP11, so spacing
        ' grows with distance: LminP_L 0.1 at 50 units keeps no point closer than 5. The end at
        ' MaxProjIndex is never marked, and marked points stay in the arrays.
        Index2 = 0
        Index1 = 1
        Do
          Test5 = Setup.LminP_L * Dist(ProjStpFeld(Index1).x, ProjStpFeld(Index1).y, IP11X, IP11Y)
          DZ = ProjStpFeldSm(Index1) - ProjStpFeldSm(Index2)
          If DZ < Test5 Then
            Do While DZ < Test5
              If Index1 > MaxProjIndex Then
                Exit Do
              Else
                DZ = ProjStpFeldSm(Index1) - ProjStpFeldSm(Index2)
                If Index1 < MaxProjIndex And DZ < Test5 Then
                  ProjStpFeldSm(Index1) = -1
                End If
              End If
              Index1 = Index1 + 1
            Loop
          Else
            Index1 = Index1 + 1
          End If
          Index2 = Index1 - 1
        Loop Until Index1 > MaxProjIndex

      End If

    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Maps IntAbst linearly from IntvonW..IntbisW onto 0..1 and clamps: IntvonW 10, IntbisW 30 and
  ''' IntAbst 20 give 0.5, while 35 gives 1. With an empty or reversed range it becomes a step, 0
  ''' below IntbisW and 1 from IntbisW on.
  ''' </summary>
  Friend Function InterpolVonBis(ByVal IntAbst As Double) As Double
    Try
      If IntbisW - IntvonW > 0.0# Then
        InterpolVonBis = (1 / (IntbisW - IntvonW)) * IntAbst - IntvonW / (IntbisW - IntvonW)
      Else
        If IntbisW > IntAbst Then
          InterpolVonBis = 0.0#
        Else
          InterpolVonBis = 1.0#
        End If
      End If
      If InterpolVonBis < 0.0# Then InterpolVonBis = 0.0#
      If InterpolVonBis > 1.0# Then InterpolVonBis = 1.0#

    Catch ex As Exception

    End Try

  End Function

  'Loc7
  '0 = der Punkt liegt aus!erhalb des Polygons        nicht auf einer Verbindungslinie 
  '1 = der Punkt liegt in einer Ecke des Polygones    auf einer Verbindungslinie
  '2 = der Punkt liegt auf einer Kante des Polygons   auf einer Verbindungslinie
  '4 = der Punkt liegt innerhalb des Polygons         nicht auf einer Verbindungslinie

  Friend Sub PointOnBridge(ByVal BIndex As Integer, ByVal PPBrX As Double, ByVal PPBrY As Double, ByRef OnBridge As Integer)

    ' Searches one bridge when BIndex is 0 or more, otherwise all BridgeAnzahl bridges. Returns
    ' the No of the first bridge whose outline holds the point inside or on an edge; a corner hit
    ' does not count, and -1 means none.
    Dim BridNr As Integer
    Dim BrNF As Integer
    Dim Loc7 As Integer
    Dim PBrPolyX() As Double = Nothing
    Dim PBrPolyY() As Double = Nothing
    Dim Endindex As Integer
    Dim Startindex As Integer

    OnBridge = -1

    Startindex = 0
    Endindex = BridgeAnzahl - 1

    If BIndex > -1 Then
      Startindex = BIndex
      Endindex = BIndex
    End If

    For BridNr = Startindex To Endindex
      ReDim PBrPolyX(BridgeObject(BridNr).StpZahl)
      ReDim PBrPolyY(BridgeObject(BridNr).StpZahl)
      ' Only points 0 to StpZahl - 2 are copied, and slot StpZahl - 1 is set to point 0. The
      ' polygon is therefore always closed, whatever the stored last point was.
      For BrNF = 0 To BridgeObject(BridNr).StpZahl - 2
        PBrPolyX(BrNF) = BridgeObject(BridNr).x1(BrNF)
        PBrPolyY(BrNF) = BridgeObject(BridNr).y1(BrNF)
      Next BrNF

      PBrPolyX(BridgeObject(BridNr).StpZahl - 1) = PBrPolyX(0)
      PBrPolyY(BridgeObject(BridNr).StpZahl - 1) = PBrPolyY(0)

      INSIDE(PBrPolyX, PBrPolyY, BridgeObject(BridNr).StpZahl, PPBrX, PPBrY, Loc7)

      If Loc7 = 4 Or Loc7 = 2 Then
        OnBridge = BridgeObject(BridNr).No
        Exit For
      End If

    Next BridNr

  End Sub

  ''' <summary>
  ''' For each screen with CrownType &gt; 0, builds a four-corner outline from CrownRect rows: type
  ''' 1 uses rows 0–3, type 2 rows 0, 1, 4, 5, and type 3 tries the second set only when the first
  ''' does not give 4. It reports the screen's No when the first point lies inside or on an edge. It
  ''' also does so when the segment between both points crosses outline edges 2–3, 0–3 or 1–2; edge
  ''' 0–1 is not tested, and -1 means no match.
  ''' </summary>
  Friend Sub PointUnderCrown(ByVal BIndex As Integer, ByVal PCrX1 As Double, ByVal PCrY1 As Double, ByVal PCrX2 As Double, ByVal PCrY2 As Double, ByRef UnderCrown As Integer)

    Dim Loc7 As Integer
    Dim Loop2_S As Integer
    Dim CrownPolyX(4) As Double
    Dim CrownPolyY(4) As Double
    Dim isect_Kante4567 As Boolean
    Dim isect_X As Double, isect_Y As Double

    UnderCrown = -1

    For Loop2_S = 0 To ScreenAnzahl - 1

      If ScreenObject(Loop2_S).CrownType > 0 Then

        For loop33 As Integer = 0 To ScreenObject(Loop2_S).StpZahl - 2

          Select Case ScreenObject(Loop2_S).CrownType
            Case 1
              CrownPolyX(0) = ScreenObject(Loop2_S).CrownRect(0, 0)
              CrownPolyY(0) = ScreenObject(Loop2_S).CrownRect(0, 1)
              CrownPolyX(1) = ScreenObject(Loop2_S).CrownRect(1, 0)
              CrownPolyY(1) = ScreenObject(Loop2_S).CrownRect(1, 1)
              CrownPolyX(2) = ScreenObject(Loop2_S).CrownRect(2, 0)
              CrownPolyY(2) = ScreenObject(Loop2_S).CrownRect(2, 1)
              CrownPolyX(3) = ScreenObject(Loop2_S).CrownRect(3, 0)
              CrownPolyY(3) = ScreenObject(Loop2_S).CrownRect(3, 1)
              INSIDE(CrownPolyX, CrownPolyY, 4, PCrX1, PCrY1, Loc7)
            Case 2
              CrownPolyX(0) = ScreenObject(Loop2_S).CrownRect(0, 0)
              CrownPolyY(0) = ScreenObject(Loop2_S).CrownRect(0, 1)
              CrownPolyX(1) = ScreenObject(Loop2_S).CrownRect(1, 0)
              CrownPolyY(1) = ScreenObject(Loop2_S).CrownRect(1, 1)
              CrownPolyX(2) = ScreenObject(Loop2_S).CrownRect(4, 0)
              CrownPolyY(2) = ScreenObject(Loop2_S).CrownRect(4, 1)
              CrownPolyX(3) = ScreenObject(Loop2_S).CrownRect(5, 0)
              CrownPolyY(3) = ScreenObject(Loop2_S).CrownRect(5, 1)
              INSIDE(CrownPolyX, CrownPolyY, 4, PCrX1, PCrY1, Loc7)
            Case 3
              CrownPolyX(0) = ScreenObject(Loop2_S).CrownRect(0, 0)
              CrownPolyY(0) = ScreenObject(Loop2_S).CrownRect(0, 1)
              CrownPolyX(1) = ScreenObject(Loop2_S).CrownRect(1, 0)
              CrownPolyY(1) = ScreenObject(Loop2_S).CrownRect(1, 1)
              CrownPolyX(2) = ScreenObject(Loop2_S).CrownRect(2, 0)
              CrownPolyY(2) = ScreenObject(Loop2_S).CrownRect(2, 1)
              CrownPolyX(3) = ScreenObject(Loop2_S).CrownRect(3, 0)
              CrownPolyY(3) = ScreenObject(Loop2_S).CrownRect(3, 1)
              INSIDE(CrownPolyX, CrownPolyY, 4, PCrX1, PCrY1, Loc7)
              If Loc7 <> 4 Then
                CrownPolyX(0) = ScreenObject(Loop2_S).CrownRect(0, 0)
                CrownPolyY(0) = ScreenObject(Loop2_S).CrownRect(0, 1)
                CrownPolyX(1) = ScreenObject(Loop2_S).CrownRect(1, 0)
                CrownPolyY(1) = ScreenObject(Loop2_S).CrownRect(1, 1)
                CrownPolyX(2) = ScreenObject(Loop2_S).CrownRect(4, 0)
                CrownPolyY(2) = ScreenObject(Loop2_S).CrownRect(4, 1)
                CrownPolyX(3) = ScreenObject(Loop2_S).CrownRect(5, 0)
                CrownPolyY(3) = ScreenObject(Loop2_S).CrownRect(5, 1)
                INSIDE(CrownPolyX, CrownPolyY, 4, PCrX1, PCrY1, Loc7)
              End If
          End Select

          ' Exit For leaves only the inner loop, so the outer loop goes on and a later matching
          ' screen overwrites UnderCrown; the last match wins.
          If Loc7 > 0 And Loc7 <> 1 Then
            UnderCrown = ScreenObject(Loop2_S).No
            Exit For
          End If

          isect_Kante4567 = SegmentsIntersect(PCrX1, PCrY1, PCrX2, PCrY2, CrownPolyX(2), CrownPolyY(2), CrownPolyX(3), CrownPolyY(3), isect_X, isect_Y)
          If isect_Kante4567 = True Then
            UnderCrown = ScreenObject(Loop2_S).No
            Exit For
          End If

          isect_Kante4567 = SegmentsIntersect(PCrX1, PCrY1, PCrX2, PCrY2, CrownPolyX(0), CrownPolyY(0), CrownPolyX(3), CrownPolyY(3), isect_X, isect_Y)
          If isect_Kante4567 = True Then
            UnderCrown = ScreenObject(Loop2_S).No
            Exit For
          End If

          isect_Kante4567 = SegmentsIntersect(PCrX1, PCrY1, PCrX2, PCrY2, CrownPolyX(1), CrownPolyY(1), CrownPolyX(2), CrownPolyY(2), isect_X, isect_Y)
          If isect_Kante4567 = True Then
            UnderCrown = ScreenObject(Loop2_S).No
            Exit For
          End If

        Next loop33
      End If

    Next Loop2_S

  End Sub

End Class
