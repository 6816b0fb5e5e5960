' Computes, per octave band, the attenuation for sound bending sideways around buildings and
' screens between a source point Q and a receiver point IO, once for the right side and once for
' the left. Obstacles chosen near the direct line are walked edge by edge, and their side points
' are collected into the shared SeitPunkte list. The detour then comes from a shortest-path search
' around footprint polygons when Q or IO lies inside a status-1 building's hull, and from a convex
' hull per side otherwise. Heights along the path come from Super_Grid.CalcSuperZ on a triangle
' through Q, IO and a third point. The detour beyond the direct distance feeds a logarithmic
' formula that writes elements 1 to 8 of the two output arrays.
Partial Public Class RKern

    ''' <summary>
    ''' DzUmRFeld1 and DzUmLFeld1 must have at least 9 elements. Slots 1 to 8 are overwritten only
    ''' for bands where a positive detour on that side yields a value; the other slots keep what the
    ''' caller put in. sm2D1 is compared exactly against hull edge lengths, so an edge of exactly
    ''' that length is left out of the perimeter sums. C2 scales the detour in the final formula.
    ''' </summary>
    Friend Sub SeitDzKalk(ByVal MaxIndex As Integer, ByVal C2 As Double, ByVal sm2D1 As Double, ByVal QX As Double, ByVal QY As Double, _
                          ByVal QZ As Double, ByVal IOX As Double, ByVal IOY As Double, ByVal IOZ As Double, ByRef DzUmRFeld1() As Double, _
                          ByRef DzUmLFeld1() As Double)

        Dim AktGS As New Super_Grid_Triangle
        Dim polyS As New polySet
        Dim Dm, obsp, sgm, Dz As Double
        Dim BoWiR1, LenRIO, BoWiL1, LenLIO As Double
        Dim LenR2D, LenL2D As Double
        Dim ObArray() As Coord3D
        Dim SeitKennung As Integer
        Dim d3D1, d3D2, RZr As Double
        Dim Insi As Integer
        Dim Bgh As Boolean
        Dim Koeffiz1L, Koeffiz1R As Double
        Dim InsideFlag As Integer
        Dim AnzahlSh, ObjTyp, ObIndex, Ifrom As Integer
        Dim PfadOk As Boolean
        Dim Seite, NeueZahl As Integer
        Dim SHINDEX(,) As Integer
        Dim A1, A2, B1, B2, Dzob, Dz1L, Dz2L As Double
        Dim NeueSeitp() As Coord3D
        Dim UmfangL, sin2DSumL, UmfangR, sin2DSumR, LenL3D, LenR3D As Double
        Dim ShMax As Integer
        Dim d1, LenP, Distx As Double
        Dim PfadRX(), PfadRY() As Double
        Dim PfadKnoten As Integer
        Dim PfadLX(200) As Double
        Dim PfadLY(200) As Double
        Dim v, x2DR, x3DR, x2DL, x3DL As Double
        Dim DzHL, Fmw As Double
        Dim i, ii, sp, ob, StpZahl As Integer

        ReDim PfadRX(200)
        ReDim PfadRY(200)

        ShMax = 1000
        ' SHINDEX is read below as follows: column 0 is the object index, column 1 the object
        ' type, and columns 2 and 5 are flags that become the side code. It has room for 1001
        ' rows.
        ReDim SHINDEX(ShMax, 5)
        ReDim NeueSeitp(SeitPMax)

        ' Distx, the direct 3D distance from receiver to source, is later subtracted from every
        ' path length, so LenR3D and LenL3D end up holding only the detour.
        Distx = Geometrie.Dist3D(IOX, IOY, IOZ, QX, QY, QZ)

        ' All point lists here are read from index 1 on, so the counters start at 0 and the first
        ' stored point goes to slot 1.
        SeitPIndexR = 0
        SeitPIndexL = 0
        ReDim SeitPunkteR(SeitPMax)
        ReDim SeitPunkteL(SeitPMax)
        SeitPIndex = 0

        UmfangR = 0.0
        UmfangL = 0.0

        Dim Punkt1() As Coord3D = Nothing

        ' AktGS is the triangle used for every height lookup: Q, IO, and a point from
        ' Geometrie.LinieSekrecht at the receiver height. Path corners get their Z from CalcSuperZ
        ' on this triangle, not from the obstacle heights.
        AktGS.p1.x = QX
        AktGS.p1.y = QY
        AktGS.p1.z = QZ
        AktGS.p2.x = IOX
        AktGS.p2.y = IOY
        AktGS.p2.z = IOZ

        Dim SenkX, SenkY As Double
        Geometrie.LinieSekrecht(QX, QY, IOX, IOY, SenkX, SenkY)
        AktGS.p3.x = SenkX
        AktGS.p3.y = SenkY
        AktGS.p3.z = IOZ

        ' H_EVMax is not a local, so the factor of 8 and the cap of 50 change the stored value.
        ' For example, 4 becomes 32 here, and a second call would raise it to the cap of 50.
        H_EVMax *= 8.0
        If H_EVMax > 50.0 Then H_EVMax = 50.0

        SammelSeitHindernisse3(MaxIndex, H_EVMax, QX, QY, IOX, IOY, SHINDEX, AnzahlSh)

        Bgh = False
        ' Each selected obstacle contributes points through SammelStpKH and
        ' SammelSchnittMitOberkanten. Buildings with Status 1 are taken even when neither side
        ' flag is set, and then pass side code 0.
        For sp = 0 To AnzahlSh - 1

            Ifrom = SHINDEX(sp, 0)
            ObjTyp = SHINDEX(sp, 1)
            If ObjTyp = 3 AndAlso ((SHINDEX(sp, 2) = 1) Or (SHINDEX(sp, 5) = 1) Or BuildingObject(Ifrom).Status = 1) Then

                StpZahl = BuildingObject(Ifrom).StpZahl

                'Test, ob Gebäude vor der Rejewand liegt:

                If BuildingObject(Ifrom).Status = 1 Then
                    ' ObArray is filled from slot 1, leaving slot 0 at its default, and
                    ' MakeConvexHull gets StpZahl-1 as the last index. The hull is read from slots
                    ' 1 to Insi, which is why the copy below shifts it down by one into XAPES and
                    ' YAPES.
                    ReDim ObArray(StpZahl - 1)
                    For i = 1 To StpZahl - 1
                        ObArray(i).X = BuildingObject(Ifrom).x1(i)
                        ObArray(i).Y = BuildingObject(Ifrom).y1(i)
                    Next

                    NeueZahl = MakeConvexHull(ObArray, BuildingObject(Ifrom).StpZahl - 1, Insi)
                    ' Bgh is cleared once before the loop, so any status-1 building that contains
                    ' the source or receiver decides which branch runs below.
                    For i = 0 To Insi - 1
                        XAPES(i) = ObArray(i + 1).X
                        YAPES(i) = ObArray(i + 1).Y
                    Next
                    ' Both the source and the receiver are tested against the hull. A flag of 4
                    ' for either one switches the method to the shortest-path branch after the
                    ' loop.
                    Geometrie.INSIDE(XAPES, YAPES, Insi - 1, QX, QY, InsideFlag)
                    If InsideFlag = 4 Then
                        Bgh = True
                    Else
                        Geometrie.INSIDE(XAPES, YAPES, Insi - 1, IOX, IOY, InsideFlag)
                        If InsideFlag = 4 Then
                            Bgh = True
                        End If
                    End If
                End If

                'Die Q muss ich bei InsideDiesemGebaude übergeben, nicht x1, y1 !!!
                InsideDiesemGebaude(QX, QY, Ifrom, InsideFlag)

                ' A building that holds the source is skipped entirely, so its edges add no side
                ' points.
                If InsideFlag = 4 Then
                    Continue For
                End If

                ' Objects whose StpZahl is not below SeitPMax-2 add no points at all.
                If StpZahl < SeitPMax - 2 Then

                    For i = 0 To StpZahl - 3

                        'Koordinaten des Punktes:
                        A1 = BuildingObject(Ifrom).x1(i)
                        B1 = BuildingObject(Ifrom).y1(i)
                        Dzob = BuildingObject(Ifrom).zAbs(i)

                        'Koordinaten des nächsten Punktes:
                        A2 = BuildingObject(Ifrom).x1(i + 1)
                        B2 = BuildingObject(Ifrom).y1(i + 1)

                        ' The side code is 1 for column 2 only, 2 for column 5 only, 3 for both
                        ' and 0 for neither. The hull branch after the loop admits SeitPunkte with
                        ' Z 1 or 3 to the left list and 2 or 3 to the right list.
                        SeitKennung = 0
                        If SHINDEX(sp, 2) = 1 Then SeitKennung = 1
                        If SHINDEX(sp, 5) = 1 Then SeitKennung = 2
                        If (SHINDEX(sp, 2) = 1) And (SHINDEX(sp, 5) = 1) Then SeitKennung = 3

                        SammelStpKH(AktGS, A1, B1, Dzob, SeitKennung)

                        ' The edge loop stops at StpZahl-3, so the end corner of the last edge is
                        ' collected once here. For example, with StpZahl 6 the edges run from 0-1
                        ' to 3-4, and corner 4 is added when i is 3.
                        If i = StpZahl - 3 Then SammelStpKH(AktGS, A2, B2, Dzob, SeitKennung)

                        SammelSchnittMitOberkanten(A1, B1, Dzob, A2, B2, Dzob, AktGS.p3.x, AktGS.p3.y, AktGS.p3.z, QX, QY, QZ, IOX, IOY, IOZ)
                    Next

                End If
            End If

            'Schirmobjekt:
            If (ObjTyp = 8 Or ObjTyp = 12) AndAlso ((SHINDEX(sp, 2) = 1) Or (SHINDEX(sp, 5) = 1)) Then

                StpZahl = ScreenObject(Ifrom).StpZahl

                'Bei einem Schirmobjekt wird im Moment nur die oberste Kante beachtet,
                'die nun in einzelne Kanten zerlegt wird:

                'Die Q muss ich bei InsideDiesemBottich übergeben, nicht x1, y1 !!!
                InsideDiesemBottich(QX, QY, Ifrom, InsideFlag)

                ' Unlike a building, a screen that contains the source is not skipped. It only
                ' sets element 0 of the left output to 1.0, and its edges are still collected.
                If InsideFlag = 4 Then DzUmLFeld1(0) = 1.0

                If StpZahl < SeitPMax - 2 Then

                    ' Screens use edges up to StpZahl-2, one more than buildings, and add the last
                    ' corner at i = StpZahl-2. Each collected point uses the lower of the two top
                    ' heights, while the crossing test gets both heights.
                    For i = 0 To StpZahl - 2

                        'Koordinaten des Punktes:
                        A1 = ScreenObject(Ifrom).x1(i)
                        B1 = ScreenObject(Ifrom).y1(i)
                        Dz1L = ScreenObject(Ifrom).zoAbs(i)

                        'Koordinaten des nächsten Punktes:
                        A2 = ScreenObject(Ifrom).x1(i + 1)
                        B2 = ScreenObject(Ifrom).y1(i + 1)
                        Dz2L = ScreenObject(Ifrom).zoAbs(i + 1)

                        'Dzob hier noch tiefster Punkt der beiden Oberkanten:
                        Dzob = Math.Min(Dz1L, Dz2L)

                        SeitKennung = 0
                        If SHINDEX(sp, 2) = 1 Then SeitKennung = 1
                        If SHINDEX(sp, 5) = 1 Then SeitKennung = 2
                        If (SHINDEX(sp, 2) = 1) And (SHINDEX(sp, 5) = 1) Then SeitKennung = 3

                        SammelStpKH(AktGS, A1, B1, Dzob, SeitKennung)

                        If i = StpZahl - 2 Then SammelStpKH(AktGS, A2, B2, Dzob, SeitKennung)

                        SammelSchnittMitOberkanten(A1, B1, Dz1L, A2, B2, Dz2L, AktGS.p3.x, AktGS.p3.y, AktGS.p3.z, QX, QY, QZ, IOX, IOY, IOZ)

                    Next
                End If

            End If

        Next

        ' The search area is a rectangle reaching 10 units beyond every side point, Q and IO,
        ' closed by repeating its first corner in slot 4. Building footprints follow as obstacle
        ' polygons from slot 1 onward.
        If Bgh Then

            ReDim polyS.poly(0)
            ReDim polyS.poly(0).x(4), polyS.poly(0).y(4)

            Dim xmin, ymin, xmax, ymax As Double
            xmin = 999999999999.0
            ymin = 999999999999.0
            xmax = -999999999999.0
            ymax = -999999999999.0

            For i = 1 To SeitPIndex
                If SeitPunkte(i).X < xmin Then xmin = SeitPunkte(i).X
                If SeitPunkte(i).Y < ymin Then ymin = SeitPunkte(i).Y
                If SeitPunkte(i).X > xmax Then xmax = SeitPunkte(i).X
                If SeitPunkte(i).Y > ymax Then ymax = SeitPunkte(i).Y
            Next

            If QX < xmin Then xmin = QX
            If QY < ymin Then ymin = QY
            If QX > xmax Then xmax = QX
            If QY > ymax Then ymax = QY

            If IOX < xmin Then xmin = IOX
            If IOY < ymin Then ymin = IOY
            If IOX > xmax Then xmax = IOX
            If IOY > ymax Then ymax = IOY

            xmin -= 10
            ymin -= 10
            xmax += 10
            ymax += 10

            polyS.poly(0).x(0) = xmin
            polyS.poly(0).y(0) = ymin

            polyS.poly(0).x(1) = xmax
            polyS.poly(0).y(1) = ymin

            polyS.poly(0).x(2) = xmax
            polyS.poly(0).y(2) = ymax

            polyS.poly(0).x(3) = xmin
            polyS.poly(0).y(3) = ymax

            polyS.poly(0).x(4) = xmin
            polyS.poly(0).y(4) = ymin

            ObIndex = 0
            For i = 0 To AnzahlSh - 1
                Ifrom = SHINDEX(i, 0)
                ObjTyp = SHINDEX(i, 1)
                ' Only buildings with a side flag become obstacles here. Status-1 buildings
                ' without a flag, which may have triggered this branch, and screens are not added.
                If ObjTyp = 3 AndAlso ((SHINDEX(i, 2) = 1) Or (SHINDEX(i, 5) = 1)) Then

                    StpZahl = BuildingObject(Ifrom).StpZahl

                    ReDim Preserve polyS.poly(ObIndex + 1)
                    ReDim polyS.poly(ObIndex + 1).x(StpZahl - 1)
                    ReDim polyS.poly(ObIndex + 1).y(StpZahl - 1)
                    For ii = 0 To StpZahl - 1
                        polyS.poly(ObIndex + 1).x(ii) = BuildingObject(Ifrom).x1(ii)
                        polyS.poly(ObIndex + 1).y(ii) = BuildingObject(Ifrom).y1(ii)
                    Next

                    ObIndex += 1

                End If

            Next

            ' The first call (False) writes the right path into PfadRX and PfadRY, which are also
            ' passed as inputs. The second call (True) writes the left path into PfadLX and PfadLY
            ' and sets PfadKnoten again for it.
            PfadOk = shortestPath(False, QX, QY, IOX, IOY, PfadRX, PfadRY, polyS, PfadRX, PfadRY, PfadKnoten)

            ' If the right-side search returns no nodes, both sides get fixed values: 100 for
            ' LenR3D and LenL3D and 10000 for the 2D lengths, so the formula below still runs.
            If PfadKnoten > 0 Then
                LenR3D = 0.0
                d3D1 = Super_Grid.CalcSuperZ(AktGS, PfadRX(0), PfadRY(0))
                d1 = Geometrie.Dist3D(QX, QY, QZ, PfadRX(0), PfadRY(0), d3D1)

                ' The length is Q to the first node, plus the node-to-node segments, plus the last
                ' node to IO, with node heights from CalcSuperZ. LenR2D keeps only the
                ' node-to-node part, and RZr from the last iteration serves as the last node's
                ' height.
                For i = 0 To PfadKnoten - 2
                    d3D2 = Super_Grid.CalcSuperZ(AktGS, PfadRX(i), PfadRY(i))
                    RZr = Super_Grid.CalcSuperZ(AktGS, PfadRX(i + 1), PfadRY(i + 1))

                    v = Geometrie.Dist3D(PfadRX(i), PfadRY(i), d3D2, PfadRX(i + 1), PfadRY(i + 1), RZr)
                    LenR3D += v
                Next
                LenP = Geometrie.Dist3D(PfadRX(PfadKnoten - 1), PfadRY(PfadKnoten - 1), RZr, IOX, IOY, IOZ)

                LenR2D = LenR3D
                LenR3D = LenR3D + d1 + LenP
                ' Subtracting Distx leaves only the detour. For example, legs of 12, 30 and 15
                ' against a direct distance of 50 give LenR3D 7 and LenR2D 30.
                LenR3D -= Distx

                PfadOk = shortestPath(True, QX, QY, IOX, IOY, PfadRX, PfadRY, polyS, PfadLX, PfadLY, PfadKnoten)

                LenL3D = 0.0

                d3D1 = Super_Grid.CalcSuperZ(AktGS, PfadLX(0), PfadLY(0))
                d1 = Geometrie.Dist3D(QX, QY, QZ, PfadLX(0), PfadLY(0), d3D1)

                For i = 0 To PfadKnoten - 2
                    d3D2 = Super_Grid.CalcSuperZ(AktGS, PfadLX(i), PfadLY(i))
                    RZr = Super_Grid.CalcSuperZ(AktGS, PfadLX(i + 1), PfadLY(i + 1))

                    v = Geometrie.Dist3D(PfadLX(i), PfadLY(i), d3D2, PfadLX(i + 1), PfadLY(i + 1), RZr)
                    LenL3D += v
                Next
                LenP = Geometrie.Dist3D(PfadLX(PfadKnoten - 1), PfadLY(PfadKnoten - 1), RZr, IOX, IOY, IOZ)

                LenL2D = LenL3D
                LenL3D = LenL3D + d1 + LenP
                LenL3D -= Distx

            Else
                LenR2D = 10000
                LenR3D = 100.0

                LenL2D = 10000
                LenL3D = 100.0

            End If

        Else

            SeitPIndexR = 0
            SeitPIndexL = 0

            ' Points on side -1 of the Q-IO line go to the left list only with code 1 or 3. All
            ' other points go to the right list only with code 2 or 3.
            For i = 1 To SeitPIndex

                Seite = Geometrie.WhichSide(SeitPunkte(i).X, SeitPunkte(i).Y, QX, QY, IOX, IOY)
                If Seite = -1 Then

                    If SeitPunkte(i).Z = 1.0 Or SeitPunkte(i).Z = 3.0 Then
                        SeitPIndexL += 1

                        SeitPunkteL(SeitPIndexL).X = SeitPunkte(i).X
                        SeitPunkteL(SeitPIndexL).Y = SeitPunkte(i).Y
                    End If
                Else
                    If SeitPunkte(i).Z = 2.0 Or SeitPunkte(i).Z = 3.0 Then
                        SeitPIndexR += 1
                        SeitPunkteR(SeitPIndexR).X = SeitPunkte(i).X
                        SeitPunkteR(SeitPIndexR).Y = SeitPunkte(i).Y
                    End If
                End If
            Next

            ' Both lists need two free slots for IO and Q. If either one is too full, neither side
            ' is computed and both detours stay 0.
            If SeitPIndexR < SeitPMax - 2 And SeitPIndexL < SeitPMax - 2 Then

                'Rechte Seite
                If SeitPIndexR > 0 Then

                    'Die Immissionspunkte spielen bei der Bildung einer neuen, kleinen Konvexhülle eine wichtige Rolle:
                    SeitPIndexR += 1
                    SeitPunkteR(SeitPIndexR).X = IOX
                    SeitPunkteR(SeitPIndexR).Y = IOY

                    SeitPIndexR += 1
                    SeitPunkteR(SeitPIndexR).X = QX
                    SeitPunkteR(SeitPIndexR).Y = QY

                    ' This copies slots 0 to SeitPIndexR, so the point just added for Q is
                    ' in the backup.
                    Array.Copy(SeitPunkteR, NeueSeitp, SeitPIndexR + 1)
                    ' MakeConvexHull rearranges SeitPunkteR in place and reports the hull size in
                    ' Insi. The copy in NeueSeitp lets the points be restored when it returns 1.
                    NeueZahl = MakeConvexHull(SeitPunkteR, SeitPIndexR, Insi)

                    If NeueZahl = 1 Then
                        Array.Copy(NeueSeitp, SeitPunkteR, SeitPIndexR + 1)

                        'IO-Q-Punkte weg:
                        SeitPunkteR = SeitPunkteR.Distinct.ToArray
                        SeitPIndexR = SeitPunkteR.Count - 1

                        NeueZahl = MakeConvexHull(SeitPunkteR, SeitPIndexR, Insi)

                    End If

                    UmfangR = 0.0

                    ' The perimeter runs over hull points 1 to Insi. After the loop, i equals
                    ' Insi, so the closing edge joins the last hull point to point 1; with Insi 1
                    ' the loop is empty and that edge has length 0.
                    For i = 1 To Insi - 1
                        x2DR = Geometrie.Dist(SeitPunkteR(i).X, SeitPunkteR(i).Y, SeitPunkteR(i + 1).X, SeitPunkteR(i + 1).Y)
                        If x2DR <> sm2D1 Then UmfangR += x2DR
                    Next

                    'Der Rückweg:
                    x2DR = Geometrie.Dist(SeitPunkteR(i).X, SeitPunkteR(i).Y, SeitPunkteR(1).X, SeitPunkteR(1).Y)
                    If x2DR <> sm2D1 Then UmfangR += Geometrie.Dist(SeitPunkteR(i).X, SeitPunkteR(i).Y, SeitPunkteR(1).X, SeitPunkteR(1).Y)

                    'Die Punkte müssen nach der Größe des Winkels des Strahlengangs sortiert werden:

                    SortQ_IO(Insi, QX, QY, IOX, IOY, SeitPunkteR, Punkt1)

                    ' Slot 0 of the sorted points takes the source height, and every following
                    ' corner gets its height from CalcSuperZ before the 3D segment is measured.
                    Punkt1(0).Z = QZ
                    ' The first segment is kept in BoWiR1 and the last in LenRIO, and LenR2D
                    ' subtracts both, leaving the corner-to-corner part. For example, segments 5,
                    ' 20 and 6 give LenR3D 31 and LenR2D 20 before Distx is removed.
                    For i = 0 To Insi - 2

                        x2DR = Geometrie.Dist(Punkt1(i).X, Punkt1(i).Y, Punkt1(i + 1).X, Punkt1(i + 1).Y)
                        sin2DSumR += x2DR

                        d3D1 = Super_Grid.CalcSuperZ(AktGS, Punkt1(i + 1).X, Punkt1(i + 1).Y)
                        Punkt1(i + 1).Z = d3D1
                        x3DR = Geometrie.Dist3D(Punkt1(i).X, Punkt1(i).Y, Punkt1(i).Z, Punkt1(i + 1).X, Punkt1(i + 1).Y, Punkt1(i + 1).Z)
                        If i = 0 Then BoWiR1 = x3DR
                        If i = Insi - 2 Then LenRIO = x3DR
                        LenR3D += x3DR

                    Next

                    LenR2D = LenR3D - BoWiR1 - LenRIO

                    'Strahlengang ermäßigen:
                    LenR3D -= Distx

                End If

                'Linke Seite
                If SeitPIndexL > 0 Then

                    'Die Immissionspunkte spielen bei der Bildung einer neuen, kleinen Konvexhülle eine wichtige Rolle:
                    SeitPIndexL += 1
                    SeitPunkteL(SeitPIndexL).X = IOX
                    SeitPunkteL(SeitPIndexL).Y = IOY

                    SeitPIndexL += 1
                    SeitPunkteL(SeitPIndexL).X = QX
                    SeitPunkteL(SeitPIndexL).Y = QY

                    Array.Copy(SeitPunkteL, NeueSeitp, SeitPIndexL + 1)
                    NeueZahl = MakeConvexHull(SeitPunkteL, SeitPIndexL, Insi)

                    If NeueZahl = 1 Then
                        Array.Copy(NeueSeitp, SeitPunkteL, SeitPIndexL + 1)

                        'IO-Q-Punkte weg:
                        SeitPunkteL = SeitPunkteL.Distinct.ToArray
                        SeitPIndexL = SeitPunkteL.Count - 1

                        NeueZahl = MakeConvexHull(SeitPunkteL, SeitPIndexL, Insi)

                    End If

                    UmfangL = 0.0

                    For i = 1 To Insi - 1
                        x2DL = Geometrie.Dist(SeitPunkteL(i).X, SeitPunkteL(i).Y, SeitPunkteL(i + 1).X, SeitPunkteL(i + 1).Y)
                        If x2DL <> sm2D1 Then UmfangL += x2DL
                    Next

                    x2DL = Geometrie.Dist(SeitPunkteL(i).X, SeitPunkteL(i).Y, SeitPunkteL(1).X, SeitPunkteL(1).Y)
                    If x2DL <> sm2D1 Then UmfangL += Geometrie.Dist(SeitPunkteL(i).X, SeitPunkteL(i).Y, SeitPunkteL(1).X, SeitPunkteL(1).Y)

                    SortQ_IO(Insi, QX, QY, IOX, IOY, SeitPunkteL, Punkt1)

                    Punkt1(0).Z = QZ
                    ' This is the same walk as on the right side, with BoWiL1 and LenLIO as the
                    ' first and last segments.
                    For i = 0 To Insi - 2

                        x2DL = Geometrie.Dist(Punkt1(i).X, Punkt1(i).Y, Punkt1(i + 1).X, Punkt1(i + 1).Y)
                        sin2DSumL += x2DL

                        d3D1 = Super_Grid.CalcSuperZ(AktGS, Punkt1(i + 1).X, Punkt1(i + 1).Y)
                        Punkt1(i + 1).Z = d3D1
                        x3DL = Geometrie.Dist3D(Punkt1(i).X, Punkt1(i).Y, Punkt1(i).Z, Punkt1(i + 1).X, Punkt1(i + 1).Y, Punkt1(i + 1).Z)
                        If i = 0 Then BoWiL1 = x3DL
                        If i = Insi - 2 Then LenLIO = x3DL
                        LenL3D += x3DL
                    Next
                    LenL2D = LenL3D - BoWiL1 - LenLIO

                    LenL3D -= Distx

                End If

            End If

        End If

        'Beugungsrichtung nach rechts (von IO aus: Blickrichtung Q):

        Koeffiz1R = 1.0

        Koeffiz1L = 1.0

        If LenL3D > 0 Or LenR3D > 0 Then

            ' DzHL is C2 times the right detour, since the coefficient is 1.0. Dm is near 3 when
            ' LenR2D is large compared with 5*OktavL(ob) and falls toward 1 in the opposite case.
            ' For example, with LenR2D 10 and OktavL 1, obsp is 0.5, sgm is 0.25 and Dm is
            ' 1.25/0.5833, about 2.14. With DzHL 10, Dz = 10*log10(3 + 21.4), about 13.9.
            DzHL = C2 * LenR3D * Koeffiz1R

            If LenR3D > 0 Then

                For ob = 1 To 8

                    If LenR2D > 0.0 Then

                        obsp = 5.0 * OktavL(ob) / LenR2D
                        sgm = obsp * obsp
                        Dm = (1.0 + sgm) / (0.3333 + sgm)

                    Else

                        ' A corner path length that is not positive uses Dm 1.
                        Dm = 1.0
                    End If

                    Fmw = 3.0 + (DzHL / OktavL(ob))

                    ' Fmw checks 3 + DzHL/OktavL(ob) without Dm. Bands where it is not positive
                    ' keep the caller's value.
                    If Fmw > 0.0 Then

                        Dz = 10.0 * Math.Log10(3.0 + DzHL * Dm / OktavL(ob))
                        DzUmRFeld1(ob) = Dz
                    End If

                Next

            End If

            If LenL3D > 0 Then

                ' The left side repeats the band formula with its own detour and corner length.
                ' With the fallback LenL2D of 10000 from the path branch, obsp is tiny and Dm is
                ' about 3.
                DzHL = C2 * LenL3D * Koeffiz1L

                For ob = 1 To 8

                    If LenL2D > 0.0 Then

                        obsp = 5.0 * OktavL(ob) / LenL2D
                        sgm = obsp * obsp
                        Dm = (1.0 + sgm) / (0.3333 + sgm)

                    Else

                        Dm = 1.0
                    End If

                    Fmw = 3.0 + (DzHL / OktavL(ob))

                    If Fmw > 0.0 Then

                        Dz = 10.0 * Math.Log10(3.0 + DzHL * Dm / OktavL(ob))

                        DzUmLFeld1(ob) = Dz

                    End If

                Next

            End If

        End If

    End Sub

End Class
