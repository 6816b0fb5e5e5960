' Computes the extra path length of sound over shielding edges and turns it into shielding
' reductions, as part of the RKern class. The UmwegUber variants read obstacle tops from the
' shared HindernisDB and HindernisDBSm arrays and return the detour ZWert, the two end legs and
' eweg. InduDzUber, Schiene_14_DzUber and DzUber_Stra_Schie convert these into per-octave values
' via OktavL and BewSchw, or into a single value. DachAbschirm, TribWandAbschirm and
' SchirmtDach_nachoben test the plan outline of a BridgeObject, taking zAbs(0) as its height,
' against the source-to-receiver line, and read HindernisDB right after calling SuchSchirme. The
' routines share class fields such as P11/P22, XAPES/YAPES, H_EVMax and SeitPunkte, and the
' UmwegUber variants set MaxOkt to 0 on every top they use, which changes later selections
' filtered by AbOkt.
Imports System.Xml.XPath
Imports System.Xml.Serialization

Imports System.Math
Imports Rechenkern.Geometrie

Partial Public Class RKern

    ' Enthält alle für die Terrainmodelle benötigten Daten
    ' Setup = Terrainmodelle und alle anderen Infos

    ' Globale Felder

    ' Für die Berechnung der Anteiligen Schallanteile durch die Bewuchsabschrimung

    ' für Apex Ermittlung

#Region "Deklaration von lokalen Variablen"

#End Region

#Region "Allgemeines Verhalten der Berechnung"

    ' RefFlag: LArt=4 ->  Refraktionsrechnung. Die über dem Bauteil liegenden Abschnitte sind nicht abzuschirmen, also zu überspringen.
    ' RefFlag: LArt<>4 ->  relevant nur für oberen Anschlußknoten. Die Berechnung bei Falschrichtung ist nicht nötig
    Friend Sub DachAbschirm(ByVal RefFlag As Boolean, ByVal BruckeID As Integer, ByVal sm2D1 As Double, ByVal sm3D1 As Double, ByVal QX As Double, ByVal QY As Double, ByVal QZ As Double, ByVal IOX As Double, ByVal IOY As Double, ByVal IOZ As Double, ByRef DzBr() As Double, ByRef SichtV As Boolean, ByRef TribWandSchirmt As Boolean)
        ' Bestimmung der Minimalen Weglänge

        Dim Index As Integer
        ' DachAbschirm works per edge of the BridgeObject outline (vertices J1 and J1+1, held in
        ' the shared P11/P22), stores one detour length per edge in TriWOktave, then combines
        ' these energetically into DzBr(1..8). The roof height zW = zAbs(0) is used as the height
        ' of every edge. I_Obstacle remembers the last edge crossed by the direct Q–IO line more
        ' than 0.1 m from Q; it stays -1 when no such edge exists.
        Dim I_Obstacle As Integer = -1
        Dim AnzEP As Integer
        Dim SX1, SY1 As Double
        Dim SX2, SY2 As Double
        Dim anz As Integer
        Dim sD1, Dz1 As Double
        Dim SichtV2D As Boolean
        Dim EmPkt As Coord
        Dim OK As Boolean

        ' bestimme ob die Brücke den Dachbereich schirmen kann

        ' suche untere Kante, da Brücke vom Katasterobjekt geschirmt wird, nicht vom Terrain

        AnzEP = BridgeObject(BruckeID).StpZahl

        Dim zW As Double
        Dim DzNaechsteReihe As Double
        zW = BridgeObject(BruckeID).zAbs(0)
        Dim F3 As Double
        Dim SX4, SY4, SZ4 As Double
        Dim M3 As Integer
        Dim SW3 As Double
        Dim S124 As Double
        Dim RefFaktor As Double

        ' One slot per outline edge, indices 0 to AnzEP-2. A slot stays 0 when the edge gives no
        ' crossing, receives 50 in the wall case and otherwise holds the detour in metres.
        Dim TriWOktave(AnzEP - 2) As Double
        Dim WandGefunden As Boolean = False
        For J1 = 0 To AnzEP - 2   ' Bettzeugprüfung: Was soll J1 bedeuten?
            P11.X = BridgeObject(BruckeID).x1(J1)
            P11.Y = BridgeObject(BruckeID).y1(J1)

            P22.X = BridgeObject(BruckeID).x1(J1 + 1)
            P22.Y = BridgeObject(BruckeID).y1(J1 + 1)

            ' The direct Q–IO line is tested against the edge first; SX1/SY1 receive the crossing
            ' point that the rest of this pass uses.
            OK = SegmentsIntersect(P11.X, P11.Y, P22.X, P22.Y, QX, QY, IOX, IOY, SX1, SY1)
            If (OK = True) Then
                ' A crossing within 0.1 m of Q counts as starting on the edge, so it does not set
                ' I_Obstacle, although the detour below is still computed.
                If (Dist(QX, QY, SX1, SY1) > 0.1) Then
                    I_Obstacle = J1 ' bei Linksabknickung kann die aktuelle Strecke übersprungen werden
                End If
            Else
                ' When the direct line misses the edge, Q is mirrored on the edge's extended line
                ' and the line from the mirrored point to IO is tested instead, so the edge can
                ' still get a crossing point and a detour.
                SpiegelP(P11.X, P11.Y, P22.X, P22.Y, QX, QY, SX4, SY4)   ' spiegelung über Verlängerung der Strecke
                OK = SegmentsIntersect(P11.X, P11.Y, P22.X, P22.Y, SX4, SY4, IOX, IOY, SX1, SY1)
            End If
            If OK = True Then
                S124 = Dist(QX, QY, SX1, SY1)
                ' SX2/SY2 receive the point the helper returns for distance S124 + 0.2 from Q
                ' toward the crossing, so the obstacle search below reaches just past the edge.
                anz = KoordInAbstand1(S124 + 0.2, QX, QY, SX1, SY1, SX2, SY2)
                ' The search runs horizontally at height QZ from Q to SX2/SY2; M3 is then read as
                ' the last filled HindernisDB index, with -1 meaning nothing was found.
                SuchSchirme(False, 0, False, 1, QX, QY, QZ, SX2, SY2, QZ, SichtV2D, M3, 0, -1, 0, 0, 0, 0, 0)
                If M3 > -1 Then
                    For Z = 0 To M3
                        Index = HindernisDB(Z).KIndex
                        ' An Art 8 edge whose z1Abs_unten is exactly 0 marks the wall case: the
                        ' edge slot becomes 50, TribWandSchirmt is raised for the caller and the
                        ' obstacle scan stops.
                        If Kanten(Index).Art = 8 Then
                            If Kanten(Index).z1Abs_unten > -1 Then
                                If Kanten(Index).z1Abs_unten = 0 Then
                                    TribWandSchirmt = True
                                    TriWOktave(J1) = 50
                                    WandGefunden = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next

                End If
                ' Once the wall case is found the edge scan stops as well, so later edges keep 0
                ' and drop out of the octave sum below.
                If WandGefunden Then Exit For
                ' The detour runs from Q to the crossing at roof height zW and on to IO;
                ' subtracting sm3D1 leaves only the extra length. Example: sD1 = 12, F3 = 10,
                ' sm3D1 = 21 gives Dz1 = 1 m.
                sD1 = Dist3D(QX, QY, QZ, SX1, SY1, zW)
                F3 = Dist3D(SX1, SY1, zW, IOX, IOY, IOZ)
                Dz1 = sD1 + F3 - sm3D1
                TriWOktave(J1) = Dz1
            End If
        Next

        ' With RefFlag only the edge in I_Obstacle keeps its detour. If no edge was crossed away
        ' from Q (I_Obstacle = -1), every slot becomes 0 and each DzBr value ends at the BewSchw
        ' cap below.
        If RefFlag = True Then
            ' Bei Refraktion über dem Bauwerk die obere Bauwerkskante als Umweg verwenden
            For J1 = 0 To AnzEP - 2
                If J1 <> I_Obstacle Then
                    TriWOktave(J1) = 0
                End If
            Next
        End If

        ' RefFaktor is fixed at 1 here, so SW3 is BewSchw times the edge detour.
        RefFaktor = 1

        For J2 = 1 To 8   ' Bettzeugprüfung: Bedeutet J2-Iteration die Oktaven ?
            ' SW3 in this guard still holds the value from the last contributing edge of the
            ' previous octave, or 0 on the first pass.
            If 3 + SW3 / OktavL(J2) > 0 Then

                DzNaechsteReihe = 0
                For J1 = 0 To AnzEP - 2
                    ' Edges with zero or negative detour are left out of the sum entirely.
                    If TriWOktave(J1) > 0 Then
                        SW3 = BewSchw * TriWOktave(J1) * RefFaktor
                        Dz1 = 10 * Log10(3 + SW3 / OktavL(J2))
                        ' Each edge reduction is turned back into a linear share 10^(-Dz1/10) and
                        ' summed, so edges combine like parallel paths: two edges of 10 dB each
                        ' give 0.1 + 0.1 = 0.2 and DzBr = -10·log10(0.2) ≈ 7 dB.
                        DzNaechsteReihe = DzNaechsteReihe + 10 ^ (-0.1 * (Dz1))
                    End If
                Next
                ' With no contributing edge the sum is 0, Log10 returns negative infinity and DzBr
                ' becomes positive infinity, which the next line caps to BewSchw.
                DzBr(J2) = -10 * Log10(DzNaechsteReihe)
                ' Results lie between 0 and BewSchw; only DzBr(1) to DzBr(8) are written, so the
                ' array needs at least nine slots.
                If DzBr(J2) > BewSchw Then DzBr(J2) = BewSchw
                If DzBr(J2) < 0 Then DzBr(J2) = 0
            End If
        Next

    End Sub

    ' Für den Anschlußknoten oben wenn der Dach/Wand Oktavspektrum übergeben wurde
    Friend Sub TribWandAbschirm(ByVal BruckeID As Integer, ByVal sm2D1 As Double, ByVal QX As Double, ByVal QY As Double, ByVal QZ As Double, ByVal IOX As Double, ByVal IOY As Double, ByVal IOZ As Double, ByRef SichtV As Boolean, ByRef TribWandSchirmt As Boolean, ByRef TribDachSchirmt As Boolean)

        ' Bestimmung der Minimalen Weglänge

        Dim Index As Integer
        ' TribWandAbschirm tests each outline edge crossed by the direct Q–IO line; for a crossing
        ' it searches obstacles from Q to 0.2 m past it and returns TribWandSchirmt = True at the
        ' first Art 8 edge with z1Abs_unten = 0. TribDachSchirmt is not written here and keeps the
        ' caller's value.
        Dim I_Obstacle As Integer = -1 ' leere Kante
        Dim AnzEP As Integer
        Dim SX1, SY1 As Double
        Dim anz As Integer
        Dim SichtV2D As Boolean
        Dim OK As Boolean

        AnzEP = BridgeObject(BruckeID).StpZahl
        Dim zW As Double
        zW = BridgeObject(BruckeID).zAbs(0)

        ' Reset first so that a call without a matching edge reports False.
        TribWandSchirmt = False

        Dim SX4, SY4 As Double
        Dim M3 As Integer
        Dim S124 As Double
        For J1 = 0 To AnzEP - 2
            P11.X = BridgeObject(BruckeID).x1(J1)
            P11.Y = BridgeObject(BruckeID).y1(J1)
            P22.X = BridgeObject(BruckeID).x1(J1 + 1)
            P22.Y = BridgeObject(BruckeID).y1(J1 + 1)

            ' Unlike DachAbschirm there is no mirrored test here; edges the direct line misses are
            ' skipped.
            OK = SegmentsIntersect(QX, QY, IOX, IOY, P11.X, P11.Y, P22.X, P22.Y, SX1, SY1)
            If OK = True Then
                S124 = Dist(QX, QY, SX1, SY1)
                anz = KoordInAbstand1(S124 + 0.2, QX, QY, SX1, SY1, SX4, SY4)
                ' VoxelAbschirm is called on the same plan stretch, Q to SX4/SY4, before the
                ' obstacle search.
                VoxelAbschirm(QX, QY, SX4, SY4)
                SuchSchirme(False, 0, False, 1, QX, QY, QZ, SX4, SY4, QZ, SichtV2D, M3, 0, -1, 0, 0, 0, 0, 0)
                If M3 > -1 Then
                    For Z = 0 To M3
                        Index = HindernisDB(Z).KIndex
                        If Kanten(Index).Art = 8 Then
                            If Kanten(Index).z1Abs_unten > -1 Then
                                If Kanten(Index).z1Abs_unten = 0 Then
                                    TribWandSchirmt = True
                                    ' Returns on the first hit, so later edges are not examined.
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        Next

    End Sub
    ''' <summary>
    ''' Decides roof shielding only when QZ lies below the roof height zAbs(0); otherwise
    ''' TribDachSchirmt is left as the caller set it. Two tests can set it True: the path height at
    ''' the first crossing with the outline, and IO lying inside the outline while above the roof.
    ''' </summary>
    Friend Sub SchirmtDach_nachoben(ByVal BruckeID As Integer, ByVal sm2D1 As Double, ByVal QX As Double, ByVal QY As Double, ByVal QZ As Double, ByVal IOX As Double, ByVal IOY As Double, ByVal IOZ As Double, ByRef TribDachSchirmt As Boolean)


        Dim AnzEP As Integer
        Dim SX1, SY1 As Double
        Dim OK As Boolean

        AnzEP = BridgeObject(BruckeID).StpZahl
        Dim zW As Double
        zW = BridgeObject(BruckeID).zAbs(0)

        Dim hAPE As Double
        Dim PIF As Integer
        If QZ < zW Then ' Empfänger unterhalb Dach

            TribDachSchirmt = False

            Dim S123 As Double
            For J1 = 0 To AnzEP - 2
                P11.X = BridgeObject(BruckeID).x1(J1)
                P11.Y = BridgeObject(BruckeID).y1(J1)
                P22.X = BridgeObject(BruckeID).x1(J1 + 1)
                P22.Y = BridgeObject(BruckeID).y1(J1 + 1)

                OK = SegmentsIntersect(QX, QY, IOX, IOY, P11.X, P11.Y, P22.X, P22.Y, SX1, SY1)
                If OK = True Then
                    S123 = Dist(QX, QY, SX1, SY1)
                    ' hAPE receives the helper's height for plan distance S123 between QZ and IOZ
                    ' over sm2D1; a value above the roof height means the path passes over the
                    ' roof at that edge.
                    hAufLinie_inAbst(S123, sm2D1, QZ, IOZ, hAPE)
                    If hAPE > BridgeObject(BruckeID).zAbs(0) Then
                        ' Schirmung von Dach
                        TribDachSchirmt = True
                        Exit For
                    End If
                    ' Only the first edge crossed is checked whatever the height result, since
                    ' both branches leave the loop.
                    Exit For
                End If
            Next

            ' Outline vertices 0 to AnzEP-2 are copied into the shared XAPES/YAPES arrays, and
            ' slot AnzEP-1 repeats vertex 0, so PInside receives a closed ring of AnzEP points.
            For J4 = 0 To AnzEP - 2
                XAPES(J4) = BridgeObject(BruckeID).x1(J4)
                YAPES(J4) = BridgeObject(BruckeID).y1(J4)
            Next
            XAPES(AnzEP - 1) = XAPES(0)
            YAPES(AnzEP - 1) = YAPES(0)
            PInside(XAPES, YAPES, AnzEP, IOX, IOY, PIF)
            ' A PInside result of 4 together with QZ below and IOZ above the roof height sets
            ' shielding even when the crossing test above did not.
            If PIF = 4 And QZ < zW And IOZ > zW Then
                ' Schirmung von Dach
                TribDachSchirmt = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' Builds the path from the source (height Qz at plan distance 0) over tops in
    ''' HindernisDB(0..HinSchnittMaxIndex) to the receiver (height IOhGel at sm2d). Without sight it
    ''' follows the upper tangent chain, like a string stretched over the tops; with sight it picks
    ''' the single top with the shortest two-leg path. The chain search only looks at higher
    ''' indices, so entries must be ordered by growing HindernisDBSm. Returns the source leg Weg_aQ,
    ''' receiver leg Weg_aA, top-to-top length eweg and zWert = total length minus sm3D1.
    ''' </summary>
    Friend Sub UmwegUber(ByVal SichtV As Boolean, ByVal sm3D1 As Double, ByVal Qz As Double, ByVal IOhGel As Double, ByVal sm2d As Double, ByVal HinSchnittMaxIndex As Integer, ByRef HLJa As Boolean, ByRef eweg As Double, ByRef Weg_aQ As Double, ByRef Weg_aA As Double, ByRef zWert As Double, Optional ByVal AbOkt As Integer = 0)
        ' 'sm3D1' ist die Gesamtweglänge über alle horizontalen Streckenabschnitte und Hindernisse hinweg.
        ' 'zWert' ist die Summe der Differenzen der Weglängen aller beteiligter Kanten minus 'sm3D1'.

        Dim sGesamt As Double

        Dim sDelta_x As Double
        Dim sDelta_z As Double
        Dim Weg_z As Double

        Dim Delta_h1 As Double

        Dim Tang2Punk As Integer
        Dim Tang1Punk As Integer

        Dim tang As Double
        Dim MaxTang As Double
        Dim akttang As Double
        Dim h1 As Double
        Dim h2 As Double
        Dim s2d1 As Double
        Dim h21 As Double
        Dim WegU As Double = 0.0
        Dim dhn As Double

        MaxTang = -99999
        Dim MinTang As Double = 99999
        Weg_aQ = 0#
        Weg_aA = 0#
        eweg = 0#
        H_EVMax = 0


        Tang1Punk = 0 'Tangente 1 Punkt - Brückenkante n+1 Elem 0

        h1 = Qz
        Dim WegMin As Double = 999999
        Dim WMax As Integer
        For I1 = Tang1Punk To HinSchnittMaxIndex
            ' Alleinstehende Sperren
            If HindernisDB(I1).MaxOkt = 0 Or HindernisDB(I1).MaxOkt > AbOkt Then
                h2 = HindernisDB(I1).HHin
                ' akttang is the slope from the source height to the top, and the steepest one
                ' becomes the first tangent point. Example: tops at 10 m/5 m and 15 m/6 m with Qz
                ' = 0 give 0.5 and 0.4, so the first wins.
                akttang = (h2 - h1) / HindernisDBSm(I1)

                If SichtV = False Then
                    If akttang > MaxTang Then
                        MaxTang = akttang
                        Tang2Punk = I1
                    End If
                Else
                    ' With sight, each top's two legs are summed and the smallest total wins, with
                    ' WMax holding its index. If no entry passes the filter, WMax and Tang2Punk
                    ' keep their default 0.
                    Weg_aQ = Sqrt(HindernisDBSm(I1) * HindernisDBSm(I1) + (HindernisDB(I1).HHin - h1) * (HindernisDB(I1).HHin - h1))
                    s2d1 = sm2d - HindernisDBSm(I1)
                    Weg_aA = Sqrt(s2d1 * s2d1 + (HindernisDB(I1).HHin - IOhGel) * (HindernisDB(I1).HHin - IOhGel))
                    sGesamt = Weg_aQ + Weg_aA
                    If sGesamt < WegMin Then
                        WegMin = sGesamt
                        WMax = I1
                    End If
                End If
            End If
        Next

        If SichtV = True Then
            Tang2Punk = WMax
        End If
        Dim hW As Integer = Tang2Punk
        ' Art 5 of the chosen top's edge sets HLJa; it is not reset to False here, so the caller
        ' must initialise it.
        If Kanten(HindernisDB(hW).KIndex).Art = 5 Then HLJa = True
        Weg_aQ = Sqrt(HindernisDBSm(hW) * HindernisDBSm(hW) + (HindernisDB(hW).HHin - h1) * (HindernisDB(hW).HHin - h1))
        Dim APEH As Double
        ' APEH receives the helper's height at the top's plan distance between Qz and IOhGel; h21
        ' is how far the top rises above that, and H_EVMax, reset to 0 at the start, keeps the
        ' largest rise over all tops used.
        hAufLinie_inAbst(HindernisDBSm(hW), sm2d, Qz, IOhGel, APEH)
        h21 = HindernisDB(hW).HHin - APEH
        If h21 > H_EVMax Then H_EVMax = h21 ' 'H_EVMax' ist die maximale Höhe durch ein EV oder eine HL
        WegU = Weg_aQ
        HindernisDB(hW).MaxOkt = 0
        ' The chain needs more than one obstacle and no sight; otherwise the path is source,
        ' chosen top, receiver.
        If HinSchnittMaxIndex > 0 And SichtV = False Then
            Do
                MaxTang = -99999
                Tang1Punk = Tang2Punk

                'Sichtlinie zwischen EM Pkt und Tang1Punk
                Delta_h1 = sm2d - HindernisDBSm(Tang1Punk)
                ' The 0.1 m floor keeps the division finite when the top sits at the receiver's
                ' plan distance.
                If Delta_h1 < 0.1 Then Delta_h1 = 0.1
                ' sichtTang is the slope from the current top straight to the receiver; a later
                ' top joins the path only if it is steeper. Continuing the example with the
                ' receiver at 20 m/0 m: sichtTang = -0.5, the top at 15 m/6 m has slope 0.2, so it
                ' joins with leg √(25 + 1) ≈ 5.10.
                Dim sichtTang As Double = (IOhGel - HindernisDB(Tang1Punk).HHin) / (Delta_h1)

                For I4 = Tang1Punk + 1 To HinSchnittMaxIndex
                    dhn = HindernisDBSm(I4) - HindernisDBSm(Tang1Punk)
                    If dhn > 0.1 Then
                        'Tangente zwischen Pkt1 und Pkt2
                        tang = (HindernisDB(I4).HHin - HindernisDB(Tang1Punk).HHin) / dhn

                        If tang > MaxTang Then
                            MaxTang = tang
                            Tang2Punk = I4
                        End If
                    Else
                        ' Tops within 0.1 m in plan of the current one get no slope; the higher of
                        ' the pair I4 and I4-1 is taken instead, without updating MaxTang, and
                        ' later entries can still replace it.
                        If HindernisDB(I4).HHin > HindernisDB(I4 - 1).HHin Then
                            Tang2Punk = I4
                        Else
                            Tang2Punk = I4 - 1
                        End If
                    End If
                Next

                'MaxIndex = HinSchnittMaxIndex = Index letztes Element (wald)
                If MaxTang <= sichtTang Then
                    ' When no later top rises above the line to the receiver, the current top is
                    ' the last one and the loop ends; a pass starting at the last index has an
                    ' empty inner loop and leaves MaxTang at -99999.
                    Tang2Punk = Tang1Punk
                    If Kanten(HindernisDB(Tang2Punk).KIndex).Art = 5 Then
                        HLJa = True
                    End If
                    Exit Do
                End If

                hW = Tang2Punk
                If Kanten(HindernisDB(hW).KIndex).Art = 5 Then HLJa = True
                sDelta_x = HindernisDBSm(hW) - HindernisDBSm(Tang1Punk)
                sDelta_z = HindernisDB(hW).HHin - HindernisDB(Tang1Punk).HHin
                Weg_z = Sqrt(sDelta_x * sDelta_x + sDelta_z * sDelta_z)
                ' WegU grows by each top-to-top leg, and eweg collects these same legs only,
                ' without the two end legs.
                WegU += Weg_z
                HindernisDB(hW).MaxOkt = 0
                eweg += Weg_z
                hAufLinie_inAbst(HindernisDBSm(hW), sm2d, Qz, IOhGel, APEH)
                h21 = HindernisDB(hW).HHin - APEH

                If h21 > H_EVMax Then H_EVMax = h21 ' 'H_EVMax' ist die maximale Höhe durch ein EV oder eine HL

            Loop Until Tang1Punk >= HinSchnittMaxIndex
        End If

        ' Closing leg from the last top to the receiver. Example: from 15 m/6 m to 20 m/0 m gives
        ' √(25 + 36) ≈ 7.81, so WegU ≈ 11.18 + 5.10 + 7.81 = 24.09.
        s2d1 = sm2d - HindernisDBSm(Tang2Punk)
        Weg_aA = Sqrt(s2d1 * s2d1 + (HindernisDB(Tang2Punk).HHin - IOhGel) * (HindernisDB(Tang2Punk).HHin - IOhGel))
        WegU += Weg_aA

        ' With a single 5 m top midway over a flat 20 m path, zWert = 2·√125 − 20 ≈ 2.36.
        zWert = WegU - sm3D1 ' Wegdifferenz berechnen

    End Sub
    ''' <summary>
    ''' Same tangent-chain path as UmwegUber but without the AbOkt filter, HLJa and H_EVMax; it also
    ''' compares edge slopes into the local flag nj1.
    ''' </summary>
    Friend Sub UmwegUber_S03_14(ByVal SichtV As Boolean, ByVal sm3D1 As Double, ByVal Qz As Double, ByVal IOhGel As Double, ByVal sm2d As Double, ByVal HinSchnittMaxIndex As Integer, ByRef eweg As Double, ByRef Weg_aQ As Double, ByRef Weg_aA As Double, ByRef Qx As Double, ByVal Qy As Double, ByVal IPx As Double, ByVal IPy As Double, ByRef ZWert As Double)
        ' 'sm3D1' ist die Gesamtweglänge über alle horizontalen Streckenabschnitte und Hindernisse hinweg.
        ' 'zWert' ist die Summe der Differenzen der Weglängen aller beteiligter Kanten minus 'sm3D1'.

        Dim sGesamt As Double

        Dim sDelta_x As Double
        Dim sDelta_z As Double
        Dim Weg_z As Double

        Dim Tang2Punk As Integer
        Dim Tang1Punk As Integer

        Dim tang As Double
        Dim MaxTang As Double
        Dim akttang As Double
        Dim h1 As Double
        Dim s2d1 As Double
        Dim WegU As Double = 0.0
        Dim h4 As Double

        Dim dhn As Double

        MaxTang = -99999
        Dim MinTang As Double = 99999
        Weg_aQ = 0#
        Weg_aA = 0#
        eweg = 0#

        Tang1Punk = 0 'Tangente 1 Punkt - Brückenkante n+1 Elem 0

        h1 = Qz
        Dim WegMin As Double = 999999
        Dim WMax As Integer
        ' Every entry from 0 to HinSchnittMaxIndex is a candidate here, whatever its MaxOkt.
        For I1 = Tang1Punk To HinSchnittMaxIndex
            h4 = HindernisDB(I1).HHin
            akttang = (h4 - h1) / HindernisDBSm(I1)
            If SichtV = False Then
                If akttang > MaxTang Then
                    MaxTang = akttang
                    Tang2Punk = I1
                End If
            Else
                Weg_aQ = Sqrt(HindernisDBSm(I1) * HindernisDBSm(I1) + (HindernisDB(I1).HHin - h1) * (HindernisDB(I1).HHin - h1))
                s2d1 = sm2d - HindernisDBSm(I1)
                Weg_aA = Sqrt(s2d1 * s2d1 + (HindernisDB(I1).HHin - IOhGel) * (HindernisDB(I1).HHin - IOhGel))
                sGesamt = Weg_aQ + Weg_aA
                If sGesamt < WegMin Then
                    WegMin = sGesamt
                    WMax = I1
                End If
            End If
        Next

        If SichtV = True Then
            Tang2Punk = WMax
        End If
        Dim hW As Integer = Tang2Punk
        Weg_aQ = Sqrt(HindernisDBSm(hW) * HindernisDBSm(hW) + (HindernisDB(hW).HHin - h1) * (HindernisDB(hW).HHin - h1))
        WegU = Weg_aQ

        ' Marks the chosen top with MaxOkt = 0, as UmwegUber does.
        HindernisDB(hW).MaxOkt = 0

        ' Chain over later tops only without sight and with more than one obstacle; it stops once
        ' the receiver is visible from the current top.
        If HinSchnittMaxIndex > 0 And SichtV = False Then
            Do
                MaxTang = -99999
                Tang1Punk = Tang2Punk

                'Sichtlinie zwischen EM Pkt und Tang1Punk
                Dim GSm As Double = sm2d - HindernisDBSm(Tang1Punk)
                If GSm < 0.1 Then GSm = 0.1
                Dim sichtTang As Double = (IOhGel - HindernisDB(Tang1Punk).HHin) / GSm

                For I4 = Tang1Punk + 1 To HinSchnittMaxIndex
                    dhn = HindernisDBSm(I4) - HindernisDBSm(Tang1Punk)
                    If dhn > 0.1 Then
                        'Tangente zwischen Pkt1 und Pkt2
                        tang = (HindernisDB(I4).HHin - HindernisDB(Tang1Punk).HHin) / dhn

                        If tang > MaxTang Then
                            MaxTang = tang
                            Tang2Punk = I4
                        End If
                    Else
                        If HindernisDB(I4).HHin > HindernisDB(I4 - 1).HHin Then
                            Tang2Punk = I4
                        Else
                            Tang2Punk = I4 - 1
                        End If

                    End If
                Next

                'MaxIndex = HinSchnittMaxIndex = Index letztes Element (wald)

                If MaxTang <= sichtTang Then
                    Tang2Punk = Tang1Punk
                    Exit Do
                End If

                hW = Tang2Punk
                sDelta_x = HindernisDBSm(hW) - HindernisDBSm(Tang1Punk)
                sDelta_z = HindernisDB(hW).HHin - HindernisDB(Tang1Punk).HHin
                Weg_z = Sqrt(sDelta_x * sDelta_x + sDelta_z * sDelta_z)
                WegU += Weg_z
                HindernisDB(hW).MaxOkt = 0

                eweg += Weg_z

            Loop Until Tang1Punk >= HinSchnittMaxIndex
        End If

        ' Closing leg from the last top to the receiver height IOhGel.
        s2d1 = sm2d - HindernisDBSm(Tang2Punk)
        Weg_aA = Sqrt(s2d1 * s2d1 + (HindernisDB(Tang2Punk).HHin - IOhGel) * (HindernisDB(Tang2Punk).HHin - IOhGel))
        WegU += Weg_aA

        ' Prüfung, ob alle beteiligten Kanten parallel verlaufen
        Dim Id As Integer
        Dim beta, gamma As Double
        Dim nj1 As Boolean = True
        Dim TolSteig As Double = 0.01
        ' nj1 starts True and turns False at the first obstacle edge whose slope dy/dx differs
        ' from the reference by more than TolSteig; edges failing the 0.0001 tests get 9999
        ' instead of a slope. The reference is taken from Kanten(0) directly, while compared edges
        ' come through HindernisDB(hW).KIndex.
        If HinSchnittMaxIndex > 0 Then
            If Abs(Kanten(0).x2 - Kanten(0).x1) > 0.0001 Then
                beta = (Kanten(0).y2 - Kanten(0).y1) / (Kanten(0).x2 - Kanten(0).x1)
            Else
                beta = 9999
            End If
            For hW = 1 To HinSchnittMaxIndex
                Id = HindernisDB(hW).KIndex
                If Abs(Kanten(Id).y2 - Kanten(Id).y1) > 0.0001 Then
                    gamma = (Kanten(Id).y2 - Kanten(Id).y1) / (Kanten(Id).x2 - Kanten(Id).x1)
                Else
                    gamma = 9999
                End If
                If Abs(beta - gamma) > TolSteig Then
                    nj1 = False
                    Exit For
                End If
            Next
        End If

        ' Extra length of the chosen path over sm3D1.
        ZWert = WegU - sm3D1    ' Wegdifferenz berechnen

    End Sub
    ''' <summary>
    ''' Same top selection as UmwegUber_S03_14, but only tops with HHin above 0 qualify. It also
    ''' returns the plan point, height and plan distance of the first and last top. Unless the road
    ''' rule is RLS90 or the rail rule is SCHALL03 or SCHALL03_14, it builds a second path WegUP
    ''' over tops raised by a parabolic offset and returns the difference in ZWertP.
    ''' </summary>
    Friend Sub UmwegUber_Erweitert(ByVal LArt As Integer, ByVal SichtV As Boolean, ByVal sm3D1 As Double, ByVal Qz As Double, ByVal IOhGel As Double, ByVal sm2d As Double, ByVal HinSchnittMaxIndex As Integer, ByRef eweg As Double, ByRef Weg_aQ As Double, ByRef Weg_aA As Double, ByRef SPAnfX_DBM As Double, ByRef SPAnfY_DBM As Double, ByRef SPAnfh_DBM As Double, ByRef SPEndX_DBM As Double, ByRef SPEndY_DBM As Double, ByRef SPEndh_DBM As Double, ByRef SPAnf_sm2_DBM As Double, ByRef SPEnd_sm2_DBM As Double, ByRef ZWert As Double, ByRef ZWertP As Double)
        ' 'sm3D1' ist die Gesamtweglänge über alle horizontalen Streckenabschnitte und Hindernisse hinweg.
        ' 'zWert' ist die Summe der Differenzen der Weglängen aller beteiligter Kanten minus 'sm3D1'.

        ' beugung entlang Hindernis einbeziehen
        Dim OhneBeugungV As Boolean = True
        Dim sGesamt As Double
        Dim sDelta_x As Double
        Dim sDelta_z As Double
        Dim Weg_z As Double
        Dim Tang2Punk As Integer
        Dim Tang1Punk As Integer
        Dim tang As Double
        Dim MaxTang As Double
        Dim akttang As Double
        Dim h1 As Double
        Dim s2d1 As Double
        Dim WegU As Double
        Dim h4 As Double
        Dim dhn As Double

        Dim BK As Double
        Dim BE As Double
        Dim SBK_Q As Double
        Dim Bex, sbex, HoeheMW As Double
        Dim SBK_aQ As Double
        Dim BKDz As Double
        Dim Dist_pAN As Double
        Dim WegUP As Double
        Dim SynWu3 As Double
        If LArt = LArt_Enum.Straße And Setup.RegRoad = Road.RLS90 Then OhneBeugungV = False
        If LArt = LArt_Enum.Schiene AndAlso (Setup.RegRail = RailRoad.SCHALL03 Or Setup.RegRail = RailRoad.SCHALL03_14) Then OhneBeugungV = False

        If OhneBeugungV = True Then
            ' SynWu3 is 8·sm3D1 but at least 1000, and BE = 1/(2·SynWu3); BK is the squared ratio
            ' of 3D to plan length, 1 for a level path. Example: sm3D1 = sm2d = 100 gives SynWu3 =
            ' 1000, BE = 0.0005 and BK = 1. sm2d must not be 0.
            SynWu3 = 8 * sm3D1
            If SynWu3 <= 1000 Then SynWu3 = 1000.0
            BE = 1.0 / (2 * SynWu3)

            WegUP = 0.0
            BK = sm3D1 * sm3D1 / (sm2d * sm2d)
        End If

        WegU = 0.0
        ' MaxTang starts at -1 here, not -99999, so without sight a top needs a slope above -1 to
        ' be picked; if none qualifies, Tang2Punk keeps 0.
        MaxTang = -1
        Weg_aQ = 0#
        Weg_aA = 0#
        eweg = 0#

        Tang1Punk = 0 'Tangente 1 Punkt - Brückenkante n+1 Elem 0

        h1 = Qz

        sGesamt = 0.0
        Dim WegMin As Double = 999999
        Dim WMax As Integer
        For I1 = Tang1Punk To HinSchnittMaxIndex
            h4 = HindernisDB(I1).HHin
            ' Tops with HHin of 0 or below are skipped in this first scan only, not in the chain
            ' loop.
            If h4 > 0 Then
                If SichtV = False Then
                    akttang = (h4 - h1) / HindernisDBSm(I1)
                    If akttang > MaxTang Then
                        MaxTang = akttang
                        Tang2Punk = I1


                    End If

                Else
                    Weg_aQ = Sqrt(HindernisDBSm(I1) * HindernisDBSm(I1) + (HindernisDB(I1).HHin - h1) * (HindernisDB(I1).HHin - h1))
                    s2d1 = sm2d - HindernisDBSm(I1)
                    Weg_aA = Sqrt(s2d1 * s2d1 + (HindernisDB(I1).HHin - IOhGel) * (HindernisDB(I1).HHin - IOhGel))
                    sGesamt = Weg_aQ + Weg_aA
                    If sGesamt < WegMin Then
                        WegMin = sGesamt
                        WMax = I1

                    End If
                End If
            End If

        Next


        If SichtV = True Then
            Tang2Punk = WMax
        End If
        Dim hW As Integer = Tang2Punk
        Weg_aQ = Sqrt(HindernisDBSm(hW) * HindernisDBSm(hW) + (HindernisDB(hW).HHin - h1) * (HindernisDB(hW).HHin - h1))
        WegU = Weg_aQ

        HindernisDB(hW).MaxOkt = 0
        '***************

        SPAnfX_DBM = HindernisDB(hW).schnittx
        ' The start outputs describe the first chosen top: its plan crossing point
        ' schnittx/schnitty, its height and its plan distance from the source.
        SPAnfY_DBM = HindernisDB(hW).schnitty
        SPAnfh_DBM = HindernisDB(hW).HHin
        SPAnf_sm2_DBM = HindernisDBSm(hW)

        If OhneBeugungV = True Then
            SBK_Q = SPAnf_sm2_DBM
            SBK_aQ = sm2d - SBK_Q
            ' Bex = s·(sm2d − s)·BE·BK is largest at mid path: with the example values, a top at
            ' 50 m rises by 50·50·0.0005·1 = 1.25 m. The raised height starts from Schnittz, not
            ' HHin.
            Bex = SBK_Q * SBK_aQ * BE * BK
            HoeheMW = HindernisDB(hW).Schnittz + Bex
            Dist_pAN = SPAnf_sm2_DBM * SPAnf_sm2_DBM
            sbex = Qz - HoeheMW
            ' WegUP starts with the leg from the source height Qz to the first raised top.
            WegUP = Sqrt(Dist_pAN + sbex * sbex)
            BKDz = HoeheMW
        End If

        If HinSchnittMaxIndex > 0 And SichtV = False Then
            Do
                MaxTang = -99999
                Tang1Punk = Tang2Punk

                'Sichtlinie zwischen EM Pkt und Tang1Punk
                Dim GSm As Double = sm2d - HindernisDBSm(Tang1Punk)
                If GSm < 0.1 Then GSm = 0.1
                Dim sichtTang As Double = (IOhGel - HindernisDB(Tang1Punk).HHin) / GSm

                For I4 = Tang1Punk + 1 To HinSchnittMaxIndex
                    dhn = HindernisDBSm(I4) - HindernisDBSm(Tang1Punk)
                    If dhn > 0.1 Then
                        'Tangente zwischen Pkt1 und Pkt2
                        tang = (HindernisDB(I4).HHin - HindernisDB(Tang1Punk).HHin) / dhn

                        If tang > MaxTang Then
                            MaxTang = tang
                            Tang2Punk = I4
                        End If
                    Else
                        If HindernisDB(I4).HHin > HindernisDB(I4 - 1).HHin Then
                            Tang2Punk = I4
                        Else
                            Tang2Punk = I4 - 1
                        End If

                    End If
                Next

                'MaxIndex = HinSchnittMaxIndex = Index letztes Element (wald)

                If MaxTang <= sichtTang Then
                    Tang2Punk = Tang1Punk
                    Exit Do
                End If

                hW = Tang2Punk

                sDelta_x = HindernisDBSm(hW) - HindernisDBSm(Tang1Punk)
                sDelta_z = HindernisDB(hW).HHin - HindernisDB(Tang1Punk).HHin
                Weg_z = Sqrt(sDelta_x * sDelta_x + sDelta_z * sDelta_z)

                WegU += Weg_z
                HindernisDB(hW).MaxOkt = 0

                eweg += Weg_z

                If OhneBeugungV = True Then
                    SBK_Q = HindernisDBSm(hW)
                    SBK_aQ = sm2d - SBK_Q
                    Bex = SBK_Q * SBK_aQ * BE * BK
                    HoeheMW = HindernisDB(hW).Schnittz + Bex
                    ' Bex is reused here as the plan distance between the two tops, and BKDz
                    ' carries the previous raised height, so each leg joins raised point to raised
                    ' point.
                    Bex = HindernisDBSm(hW) - HindernisDBSm(Tang1Punk)
                    sbex = HoeheMW - BKDz
                    WegUP += Sqrt(Bex * Bex + sbex * sbex)
                    BKDz = HoeheMW
                End If

            Loop Until Tang1Punk >= HinSchnittMaxIndex
        End If

        s2d1 = sm2d - HindernisDBSm(Tang2Punk)
        Weg_aA = Sqrt(s2d1 * s2d1 + (HindernisDB(Tang2Punk).HHin - IOhGel) * (HindernisDB(Tang2Punk).HHin - IOhGel))
        WegU += Weg_aA

        ZWert = WegU - sm3D1    ' Wegdifferenz berechnen
        ' The end outputs describe the last top; SPEnd_sm2_DBM is its plan distance to the
        ' receiver, not from the source.
        SPEndX_DBM = HindernisDB(Tang2Punk).schnittx
        SPEndY_DBM = HindernisDB(Tang2Punk).schnitty
        SPEndh_DBM = HindernisDB(Tang2Punk).HHin
        SPEnd_sm2_DBM = s2d1

        ' recheneinstieg von unten
        ' ZWertP: Wegdifferenz von Emissionspunkt an Beugungskante von unten
        ' muß bei Ermittlung der Schallachse berücksichtigt werden
        If OhneBeugungV = True Then
            SBK_Q = HindernisDBSm(Tang2Punk)
            SBK_aQ = sm2d - SBK_Q
            Bex = SBK_Q * SBK_aQ * BE * BK
            HoeheMW = HindernisDB(Tang2Punk).Schnittz + Bex
            sbex = IOhGel - HoeheMW
            ' Final raised leg to the receiver height; ZWertP is then the unraised path minus the
            ' raised path.
            WegUP += Sqrt(s2d1 * s2d1 + sbex * sbex)
            ZWertP = WegU - WegUP
            ' With sight ZWert is negated and ZWertP becomes (sm3D1 − WegU) + (sm3D1 − WegUP);
            ' these sign changes occur only when OhneBeugungV is True.
            If SichtV = True Then
                ZWert = -ZWert
                ZWertP = 2 * sm3D1 - WegUP - WegU
            End If
        End If

    End Sub

    ''' <summary>
    ''' Turns the detour ZWert and the leg lengths into reductions for octaves Okt1..Okt2 in DzFeld;
    ''' other slots keep the caller's values. A path without tops between the legs uses the plain
    ''' formula capped at BewSchw; one with tops uses an extra factor from eweg and a cap of 25. A
    ''' final pass zeroes any octave whose detour is too negative to give a positive result.
    ''' </summary>
    Friend Sub InduDzUber(ByVal Okt1 As Integer, ByVal Okt2 As Integer, ByVal SichtV As Boolean, ByVal TribWandSchirmt As Boolean, ByVal HinSchnittMaxIndex As Integer, ByVal sm3D1 As Double, ByVal eweg As Double, ByVal Weg_aQ As Double, ByVal Weg_aA As Double, ByVal ZWert As Double, ByRef DzFeld() As Double)

        ' 'eweg' ist die Summe der Längen aller beteiligten oberen Kanten - die Hindernisse.
        ' 'ZWert' ist die Differenz der Weglänge zur direkten Entfernung, positiv/negativ oder null.
        ' 'Dz1Wert1'&'Dz1Wert2' sind die zur jeweiligen Frequenz gehörigen Schallminderungen.

        Dim Dz1Wert1, Dz1Wert2, a_xaus As Double
        Dim Dz1Wert(8) As Double
        Dim x_xaus, aaxaus, SchirmC2 As Double
        Dim Teil1 As Double
        Dim ix As Integer

        If TribWandSchirmt = True Then
            ' The wall case fills all nine slots 0..8 with 50, regardless of Okt1 and Okt2.
            For ix = 0 To 8
                DzFeld(ix) = 50
            Next
            Exit Sub
        End If



        ' With sight, obstacles and eweg > 0, DzFeld is left unchanged; ZWert is passed ByVal, so
        ' zeroing it has no effect outside. Otherwise a sight path is treated as a negative
        ' detour.
        If SichtV = True Then
            If HinSchnittMaxIndex > 0 And eweg > 0 Then 'Hindernis
                ZWert = 0 'Dämpfung Null
                Exit Sub
            Else
                ZWert = -Abs(ZWert)
            End If
        End If

        If ZWert > 0.000001 Then
            ' SchirmC2 is below 1 for a positive detour and shrinks as the legs grow. Example:
            ' Weg_aQ = Weg_aA = 100, sm3D1 = 200, ZWert = 1 gives √1,000,000 = 1000 and SchirmC2 =
            ' e^−0.5 ≈ 0.61.
            SchirmC2 = Exp(-0.0005 * Sqrt(Weg_aQ * Weg_aA * sm3D1 / (2.0 * ZWert)))
        Else
            SchirmC2 = 1.0
        End If

        ' Without tops between the legs the reduction is 10·log10(3 + x/OktavL) with x =
        ' BewSchw·ZWert·SchirmC2, limited to 0..BewSchw; Dz1Wert = 1 records that no obstacle
        ' factor applies. If the log argument is not positive, the slot keeps its old value until
        ' the threshold loop below.
        If HinSchnittMaxIndex = 0 Or eweg = 0 Then ' Keine Hindernisse, nur horizontale Kanten
            x_xaus = BewSchw * ZWert * SchirmC2
            For J8 = Okt1 To Okt2
                Dz1Wert(J8) = 1.0
                If (3 + x_xaus / OktavL(J8)) > 0 Then
                    Dz1Wert1 = 10 * Log10(3 + x_xaus / (OktavL(J8)))
                    If Dz1Wert1 > BewSchw Then Dz1Wert1 = BewSchw
                    If Dz1Wert1 < 0 Then Dz1Wert1 = 0
                    DzFeld(J8) = Dz1Wert1
                End If
            Next
        End If

        If HinSchnittMaxIndex > 0 And eweg > 0 Then ' Hindernisse
            x_xaus = BewSchw * ZWert * SchirmC2
            If eweg > 0 Then
                For J8 = Okt1 To Okt2
                    ' Berechnung a_xaus_lim
                    ' (K35) bzw. Tabelle B.1
                    ' Teil1
                    Teil1 = 5 * OktavL(J8) / eweg
                    ' The factor is a = (1 + t²)/(0.3333 + t²) with t = 5·OktavL/eweg, near 1 for
                    ' a short eweg and near 3 for a long one. Example: eweg = 5·OktavL gives t = 1
                    ' and a = 2/1.3333 = 1.5.
                    aaxaus = Teil1 * Teil1
                    ' Teil2
                    a_xaus = (1 + aaxaus) / (0.3333 + aaxaus)

                    Dz1Wert(J8) = a_xaus
                    If (3 + a_xaus * x_xaus / OktavL(J8)) > 0 Then
                        Dz1Wert2 = 10 * Log10(3 + a_xaus * x_xaus / OktavL(J8))
                        ' The obstacle case is capped at 25 rather than BewSchw.
                        If Dz1Wert2 > 25 Then Dz1Wert2 = 25
                        If Dz1Wert2 < 0 Then Dz1Wert2 = 0
                        DzFeld(J8) = Dz1Wert2
                    End If
                Next
            Else
                Dz1Wert2 = 0
            End If
        End If

        ' minimaler frequenz abhängiger Schirmungswert negative eweg
        For J8 = Okt1 To Okt2
            ' a_xaus here is the detour at which the log argument 3 +
            ' Dz1Wert·BewSchw·ZWert·SchirmC2/OktavL falls to 1, since the −2 cancels the 3 down to
            ' 1, giving 0 dB. At or below it the slot is forced to 0, which also covers the
            ' octaves the guards above skipped.
            a_xaus = -2 * OktavL(J8) / (BewSchw * Dz1Wert(J8) * SchirmC2)
            If ZWert <= a_xaus Then
                DzFeld(J8) = 0
            End If
        Next

    End Sub

    ''' <summary>
    ''' Uses the same formulas as InduDzUber for octaves 1 to 8, with PegelMax as multiplier:
    ''' BewSchw when Rangier, otherwise 40. There is no wall case, no threshold loop, and results
    ''' below 0 are not raised to 0. Where the log argument is not positive, the slot keeps the
    ''' caller's value.
    ''' </summary>
    Friend Sub Schiene_14_DzUber(ByVal SichtV As Boolean, ByVal Rangier As Boolean, ByVal HinSchnittMaxIndex As Integer, ByVal sm3D1 As Double, ByVal eweg As Double, ByVal Weg_aQ As Double, ByVal Weg_aA As Double, ByVal ZWert As Double, ByRef DzFeld() As Double)

        ' 'eweg' ist die Summe der Längen aller beteiligten oberen Kanten - die Hindernisse.
        ' 'ZWert' ist die Differenz der Weglänge zur direkten Entfernung, positiv/negativ oder null.
        ' 'Dz1Wert1'&'Dz1Wert2' sind die zur jeweiligen Frequenz gehörigen Schallminderungen.

        Dim Dz1Wert1, Dz1Wert2, a_xaus As Double
        Dim x_xaus, aaxaus, SchirmC2 As Double
        Dim Teil1 As Double
        Dim PegelMax As Double

        If Rangier Then
            PegelMax = BewSchw
        Else
            ' ICE
            PegelMax = 40
        End If


        If SichtV = True Then
            If HinSchnittMaxIndex > 0 And eweg > 0 Then 'Hindernis
                ZWert = 0 'Dämpfung Null
                Exit Sub
            Else
                ZWert = -Abs(ZWert)
            End If
        End If

        If ZWert > 0.000001 Then
            SchirmC2 = Exp(-0.0005 * Sqrt(Weg_aQ * Weg_aA * sm3D1 / (2.0 * ZWert)))
        Else
            SchirmC2 = 1.0
        End If

        If HinSchnittMaxIndex = 0 Or eweg = 0 Then ' Keine Hindernisse, nur horizontale Kanten

            x_xaus = PegelMax * ZWert * SchirmC2
            For J8 = 1 To 8
                If (3 + x_xaus / OktavL(J8)) > 0 Then
                    Dz1Wert1 = 10 * Log10(3 + x_xaus / (OktavL(J8)))
                    ' The no-obstacle result is capped at BewSchw even when PegelMax is 40.
                    If Dz1Wert1 > BewSchw Then Dz1Wert1 = BewSchw
                    DzFeld(J8) = Dz1Wert1
                End If
            Next

        End If

        If HinSchnittMaxIndex > 0 And eweg > 0 Then ' Hindernisse
            x_xaus = PegelMax * ZWert * SchirmC2
            If eweg > 0 Then
                For J8 = 1 To 8
                    ' Berechnung a_xaus_lim
                    ' (K35) bzw. Tabelle B.1
                    ' Teil1
                    Teil1 = 5 * OktavL(J8) / eweg
                    aaxaus = Teil1 * Teil1
                    ' Teil2
                    a_xaus = (1 + aaxaus) / (0.3333 + aaxaus)
                    If (3 + a_xaus * x_xaus / OktavL(J8)) > 0 Then
                        Dz1Wert2 = 10 * Log10(3 + a_xaus * x_xaus / OktavL(J8))
                        If Dz1Wert2 > 25 Then Dz1Wert2 = 25
                        DzFeld(J8) = Dz1Wert2
                    End If
                Next
            Else
                Dz1Wert2 = 0
            End If
        End If
    End Sub
    ''' <summary>
    ''' Produces a single reduction RLSDzWert1 = 10·log10(3 + k·ZWert·SchirmC2) + DZBr, where k is
    ''' 60 or 80 and the VBUS road rule drops SchirmC2.
    ''' </summary>
    Friend Sub DzUber_Stra_Schie(ByVal SichtV As Boolean, ByVal LArt As Integer, ByVal S03AbFlag1 As Boolean, ByVal sm3D1 As Double, ByVal eweg As Double, ByVal Weg_aQ As Double, ByVal Weg_aA As Double, ByVal ZWert As Double, ByRef DZBr As Double, ByRef RLSDzWert1 As Double)
        ' 'eweg' ist die Summe der Längen aller beteiligten oberen Kanten - die Hindernisse.
        ' 'ZWert' ist die Differenz der Weglänge zur direkten Entfernung, positiv/negativ oder null.


        Dim SWert, SchirmC2 As Double

        ' SWert adds eweg to the longer leg before multiplying by the shorter one; for example,
        ' legs 30 and 20 with eweg 5 give 35·20 = 700.
        If Weg_aQ > Weg_aA Then
            SWert = (Weg_aQ + eweg) * Weg_aA
        Else
            SWert = Weg_aQ * (Weg_aA + eweg)
        End If

        If SichtV = True Then
            ' With sight and S03AbFlag1 the detour is made negative and floored at −0.033, just
            ' above the −0.03333333 limit below, so it still yields a value: −0.033 gives
            ' 10·log10(3 − 1.98) ≈ 0.09 dB plus DZBr.
            If S03AbFlag1 = True Then   ' Abfang Anfangspunkt :0.033 zum Ende
                ZWert = -Abs(ZWert)
                If ZWert < -0.033 Then ZWert = -0.033
            Else
                ' With sight under RLS90, both ZWert and RLSDzWert1 become 0.
                If Setup.RegRoad = Road.RLS90 Then
                    ZWert = 0
                    RLSDzWert1 = 0
                    Exit Sub
                End If
            End If
        End If


        ' −0.03333333 is where 3 + 60·ZWert reaches 1, i.e. 0 dB; at or below it the VBUS branch
        ' returns 0.
        If LArt = LArt_Enum.Straße And Setup.RegRoad = Road.VBUS Then
            If ZWert > -0.03333333 Then
                RLSDzWert1 = 10 * Log10(3 + 60 * ZWert) + DZBr
            Else
                RLSDzWert1 = 0
            End If

        ElseIf ZWert > -0.03333333 Then
            ' For the other rules, a ZWert at or below −0.03333333 leaves RLSDzWert1 unwritten, so
            ' it keeps the caller's value.
            If ZWert > 0.000001 Then
                SchirmC2 = Exp(-0.0005 * Sqrt(SWert * sm3D1 / (2.0 * ZWert)))
            Else
                SchirmC2 = 1.0
            End If
            ' Factor 60 with S03AbFlag1, else 80.
            If S03AbFlag1 = True Then
                RLSDzWert1 = 10 * Log10(3 + 60 * ZWert * SchirmC2) + DZBr
            Else
                RLSDzWert1 = 10 * Log10(3 + 80 * ZWert * SchirmC2) + DZBr
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends the point (SeitKX, SeitKY) to the shared SeitPunkte list unless the Super_Grid
    ''' height at that point from triangle _t lies above SeitKZ. The Z field stores GultFlag, not a
    ''' height.
    ''' </summary>
    Friend Sub SammelStpKH(ByVal _t As Super_Grid_Triangle, ByVal SeitKX As Double, ByVal SeitKY As Double, ByVal SeitKZ As Double, ByVal GultFlag As Integer)
        ' Punkt hinzufügen
        Dim SeitKZ2 As Double
        SeitKZ2 = Super_Grid.CalcSuperZ(_t, SeitKX, SeitKY)
        If SeitKZ2 > SeitKZ Then
            Exit Sub
        End If
        ' Appending stops three slots short of SeitPMax, and further points are dropped without
        ' notice; SeitPIndex is raised before writing, so after the call it points at the last
        ' stored point.
        If (SeitPIndex < (SeitPMax - 3)) Then
            SeitPIndex += 1
            SeitPunkte(SeitPIndex).X = SeitKX
            SeitPunkte(SeitPIndex).Y = SeitKY
            SeitPunkte(SeitPIndex).Z = GultFlag
        End If
    End Sub


#End Region

End Class
