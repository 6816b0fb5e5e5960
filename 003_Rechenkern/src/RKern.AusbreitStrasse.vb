' Computes, for one point on a road segment and the current receiver, the propagation terms of
' road noise in two calculation schemes, and writes test geometry as XML. AusbreitStrasseRLS works
' out source heights, a distance term, screening by obstacles, bridges and tree crowns, a ground
' and meteorological term, a traffic-light surcharge and reflections. It returns one level in
' LmiReferenz and adds its parts to the per-road result records. AusbreitStrasseNMPB instead
' produces per-octave ground terms for homogeneous and favourable conditions, or diffraction
' fields built from the direct path, an image source and an image receiver, plus Adiv and the
' occurrence factors of the direction sector. Both methods share class state: the distance fields,
' and the obstacle arrays HindernisDB/HindernisDBSm that SuchSchirme fills and that Array.Sort
' must order before UmwegUber_Erweitert reads them.
Imports Rechenkern.Rechenkern.Strings
Imports Rechenkern.Geometrie
Imports Rechenkern.Berechnung.Acoustic

Imports Rechenkern.modErrors

Imports Rechenkern.ResultCodes
Imports Rechenkern.KKDprecision

Partial Public Class RKern

#Region "Deklarationen"


    'Temporäre Größen für die Lm25 Berechnung

    'Neu CWerte Straße

#End Region

    ''' <summary>
    ''' Level at the receiver IP11 (class fields IP11X, IP11Y, IP11hAbs, IP11hRel) for the road
    ''' point PMitX/PMitY, computed as LmEReferenz + DistanzQu + RLSdl - Agr. DmetDay and
    ''' DmetEvening are set only in VBUS mode and otherwise keep what the caller passed. Along the
    ''' way the method overwrites the class field sm3dl and the AmpelZuschlag fields. When IPNr
    ''' &lt;&gt; -1 it also adds to the per-road records.
    ''' </summary>
    Friend Sub AusbreitStrasseRLS(sm2dl As Double, RLSdl As Double, PMitX As Double, PMitY As Double, RI As Int32, AI As Int32, ByRef LmiReferenz As Double, ByRef DmetDay As Double, ByRef DmetEvening As Double)

        ' Hme is the source height relative to ground and HE2 the absolute height. HE2 is the one
        ' used for every 3D path below.
        Dim Hme As Double
        Dim HE2 As Double
        Dim Lmi2 As Double

        'Verschiebung QuellHöhe
        Dim QSL As Double
        Dim QuH As Double

        Dim G As Double
        Dim Bmw As Double
        Dim Agr As Double
        ' Dz50 stays 0 when no screening is computed. The VBUS selection at the end reads 0 as
        ' "unscreened".
        Dim Dz As Double
        Dim Dz25 As Double
        Dim Dz50 As Double
        Dim DistanzQu As Double
        Dim Fehlercode As Int32

        Dim x1a As Int32
        Dim AbschirmFlag As Boolean
        Dim HindernisKF As Int32
        Dim Crossingindex As Int32
        Dim AbschErf As Boolean
        Dim sm2dlKF As Double
        Dim hmx As Double
        Dim hmy As Double
        Dim hmz As Double
        Dim Hmax As Double

        'Umweg und Verdeckungshöhen
        Dim DzUmweg As Double
        Dim DHm As Double
        Dim HmU As Double

        'OBERFLÄCHEN WERTE HINTER BARRIERE
        Dim HOSx As Double
        Dim HOSy As Double
        Dim HOSz As Double
        Dim AttP As Double
        Dim AdivEmp As Double
        Dim Hm As Double
        Dim HmAlt As Double
        'OBERFLÄCHEN WERTE VOR BARRIERE
        Dim HOSxV As Double
        Dim HOSyV As Double
        Dim DHmV As Double
        Dim SchnittP As Double
        Dim Emp As Double
        Dim HmV As Double

        Dim hmta As Double
        Dim SS1 As Double
        Dim SS2 As Double

        'Crown
        Dim ForestIndex As Int32
        Dim GCrownfp As Boolean
        Dim i2 As Int32
        Dim i3 As Int32
        Dim IP(4) As Double
        Dim IP2(4) As Double
        Dim Crownindex As Int32
        Dim InFlag As Int32
        Dim Numx As Double
        Dim Numy As Double
        Dim Crownsm2dl As Double
        Dim sm2dlIPX As Double
        Dim sm2dlIPY As Double
        Dim sm2dlIPXKF As Double
        Dim sm2dlKFHin As Double
        Dim CrownHin As Double
        'Crown End

        'Deklaration Ampel'
        Dim d As Double
        Dim a As Double
        Dim AmpelLi As Double
        Dim AmpelO As Int32
        Dim msd As Int32

        'Höhendefinition am Anfang
        GelandeHohe(RoadObject(RI).Is_Abs, PMitX, PMitY, RoadObject(RI).Bridge(AI), QSL)

        If RoadObject(RI).Is_Abs = False Then

            ' On a sloped segment, the height comes from interpolation along the segment. Lmi2 is
            ' the 2D distance from the segment start, and hAufLinie_inAbst uses it between
            ' zRel(AI) and zRel(AI + 1), so index AI + 1 must exist.
            If RoadObject(RI).IsSteig = True Then
                Lmi2 = Dist(RoadObject(RI).x1M(AI), RoadObject(RI).y1M(AI), PMitX, PMitY)
                hAufLinie_inAbst(Lmi2, RoadObject(RI).l2D(AI), RoadObject(RI).zRel(AI), RoadObject(RI).zRel(AI + 1), QuH)

            Else

                QuH = RoadObject(RI).zRel(AI)

            End If

            Hme = QuH
            HE2 = Hme + QSL
        Else

            If RoadObject(RI).IsSteig = True Then
                Lmi2 = Dist(RoadObject(RI).x1M(AI), RoadObject(RI).y1M(AI), PMitX, PMitY)
                hAufLinie_inAbst(Lmi2, RoadObject(RI).l2D(AI), RoadObject(RI).zAbs(AI), RoadObject(RI).zAbs(AI + 1), QuH)

            Else
                QuH = RoadObject(RI).zAbs(AI)

            End If

            HE2 = QuH
            Hme = QuH - QSL
            ' Absolute road heights below the terrain height would give a negative relative
            ' height, which is clamped to 0. For example, QuH 100 and QSL 101.5 give -1.5, which
            ' becomes 0.
            If Hme < 0 Then
                Hme = 0
            End If


        End If

        ' Only VBUS computes the meteorological correction here. In other modes the incoming
        ' DmetDay and DmetEvening are still added to the results at the end.
        If Setup.RegRoad = Road.VBUS Then
            DmetKalk(Hme, IP11hRel, sm2dl, DmetDay, DmetEvening)
        End If


        ' sm3dl is a class field, not a local, so other code that reads it sees this path. Both
        ' distances are clamped to at least 0.2 so that Log10 and the divisions by sm3dl further
        ' down stay finite. For example, a receiver standing on the point gives 0.2, not 0.
        sm3dl = Dist3D(PMitX, PMitY, HE2, IP11X, IP11Y, IP11hAbs)
        If sm2dl < 0.2 Then sm2dl = 0.2
        If sm3dl < 0.2 Then sm3dl = 0.2

        ' For example, sm3dl = 200 gives DistanzQu = 11.2 - BewSchw*2.301 - 1, and G = 0.208 + 1 =
        ' 1.208. G is later summed as Aatm.
        Dz25 = BewSchw * Math.Log10(sm3dl)
        'Abstandsmaß Tabelle für Straße
        DistanzQu = 11.2 - Dz25 - (sm3dl / 200)
        G = 0.208 + (sm3dl / 200)

        ' Subtracting 3.01 corresponds to halving the energy, because 10*log10(2) is about 3.01.
        If RoadObject(RI).StrBreite > 1 Then
            'Tabellen-Korrektur bei mehrstreifigen Strasen
            DistanzQu = DistanzQu - 3.01
        End If

        ' Has to run before the AbschKFeld(0) test that follows. Every screen search in this
        ' method is skipped when that entry is not positive after this call.
        VoxelAbschirm(IP11X, IP11Y, PMitX, PMitY)
        Bmw = 0
        Fehlercode = 0
        Dz50 = 0 'Hindergrundabschirmung

        'Prüfung Brücken und KF

        If AbschKFeld(0) > 0 Then
            ' Crossingindex is the segment's bridge index, and -1 means no bridge. SuchSchirme
            ' fills HindernisDB/HindernisDBSm up to index HindernisKF. It also returns one extra
            ' candidate (x1a, sm2dlKF, hmx..hmz, Hmax), which is used only if the bridge check
            ' confirms screening.
            Crossingindex = RoadObject(RI).Bridge(AI)
            SuchSchirme(False, 0, False, sm2dl, PMitX, PMitY, HE2, IP11X, IP11Y, IP11hAbs, AbschirmFlag, HindernisKF, sm2dlKF, x1a, hmx, hmy, hmz, Hmax, 0)

            If BridgeAnzahl > 0 And Crossingindex > -1 Then
                BruckeAbschirm(False, Crossingindex, sm2dl, sm3dl, PMitX, PMitY, HE2, IP11X, IP11Y, IP11hAbs, AbschErf)

                If AbschErf = True Then
                    If x1a > -1 Then
                        ' HindernisKF holds the highest used index, so it is incremented before
                        ' writing. This keeps the entry inside the range that the sort and
                        ' UmwegUber_Erweitert use.
                        HindernisKF = HindernisKF + 1
                        HindernisDBSm(HindernisKF) = sm2dlKF
                        HindernisDB(HindernisKF).KIndex = x1a
                        HindernisDB(HindernisKF).schnittx = hmx
                        HindernisDB(HindernisKF).schnitty = hmy
                        HindernisDB(HindernisKF).Schnittz = hmz
                        HindernisDB(HindernisKF).HHin = Hmax


                    End If
                End If
            End If
            ' If AbschirmFlag comes back True, every barrier computation below is skipped. Dz50
            ' then stays 0 and the path is treated as unscreened.
            If AbschirmFlag = False Then


                ' −1 means the segment is not under a crown. Otherwise the value is the number of
                ' the screen whose crown covers it.
                If RoadObject(RI).UnderCrown(AI) = -1 Then
                    ' The sort uses HindernisDBSm as keys and HindernisDB as items over the first
                    ' HindernisKF + 1 entries, which keeps the two arrays aligned and orders
                    ' obstacles by 2D distance. A count of -1 gives length 0, and nothing is
                    ' sorted.
                    Array.Sort(HindernisDBSm, HindernisDB, 0, HindernisKF + 1)
                    ' Returns the path difference DzUmweg, the partial 3D distances Emp and
                    ' AdivEmp, the surface points before and after the barrier, the 2D stretches
                    ' SchnittP and AttP, and the heights DHm and HmU. The VBUS block at the end
                    ' reuses these.
                    UmwegUber_Erweitert(LArt_Enum.Straße, AbschirmFlag, sm3dl, HE2, IP11hAbs, sm2dl, HindernisKF, DzUmweg, Emp, AdivEmp, HOSxV, HOSyV, DHmV, HOSx, HOSy, HOSz, SchnittP, AttP, DHm, HmU)

                    If Setup.RegRoad = Road.VBUS Then
                        DHm = HmU
                    End If

                    ' Turns the detour into the attenuation Dz and the barrier value Dz50. Dz50 is
                    ' the only one used afterwards.
                    DzUber_Stra_Schie(AbschirmFlag, LArt_Enum.Straße, False, sm3dl, DzUmweg, Emp, AdivEmp, DHm, Dz, Dz50)

                Else

                    ' UnderCrown(AI) is used as an index into both HindernisDB and ScreenObject.
                    ForestIndex = HindernisDB(RoadObject(RI).UnderCrown(AI)).KIndex
                    Crownindex = RoadObject(RI).UnderCrown(AI)
                    CrownHin = ScreenObject(Crownindex).CrownHor

                    ' CrownType selects which rows of CrownRect form the tested quadrilateral,
                    ' with column 0 as x and column 1 as y. Type 1 uses rows 0-3, and type 2 uses
                    ' rows 0, 1, 4 and 5. Type 3 tries rows 0-3 first and switches to rows 0, 1, 4
                    ' and 5 only when INSIDE does not return 4.
                    Select Case (ScreenObject(Crownindex).CrownType)
                        Case 1 'Waldrechteck
                            IP(0) = ScreenObject(Crownindex).CrownRect(0, 0)
                            IP2(0) = ScreenObject(Crownindex).CrownRect(0, 1)

                            IP(1) = ScreenObject(Crownindex).CrownRect(1, 0)
                            IP2(1) = ScreenObject(Crownindex).CrownRect(1, 1)

                            IP(2) = ScreenObject(Crownindex).CrownRect(2, 0)
                            IP2(2) = ScreenObject(Crownindex).CrownRect(2, 1)

                            IP(3) = ScreenObject(Crownindex).CrownRect(3, 0)
                            IP2(3) = ScreenObject(Crownindex).CrownRect(3, 1)
                            Call INSIDE(IP, IP2, 4, PMitX, PMitY, InFlag)

                        Case 2 'Trapez 4 punkte
                            IP(0) = ScreenObject(Crownindex).CrownRect(0, 0)
                            IP2(0) = ScreenObject(Crownindex).CrownRect(0, 1)

                            IP(1) = ScreenObject(Crownindex).CrownRect(1, 0)
                            IP2(1) = ScreenObject(Crownindex).CrownRect(1, 1)

                            IP(2) = ScreenObject(Crownindex).CrownRect(4, 0)
                            IP2(2) = ScreenObject(Crownindex).CrownRect(4, 1)

                            IP(3) = ScreenObject(Crownindex).CrownRect(5, 0)
                            IP2(3) = ScreenObject(Crownindex).CrownRect(5, 1)
                            Call INSIDE(IP, IP2, 4, PMitX, PMitY, InFlag)

                        Case 3 ' Trapez mehrpeckig 4 punkte
                            IP(0) = ScreenObject(Crownindex).CrownRect(0, 0)
                            IP2(0) = ScreenObject(Crownindex).CrownRect(0, 1)

                            IP(1) = ScreenObject(Crownindex).CrownRect(1, 0)
                            IP2(1) = ScreenObject(Crownindex).CrownRect(1, 1)

                            IP(2) = ScreenObject(Crownindex).CrownRect(2, 0)
                            IP2(2) = ScreenObject(Crownindex).CrownRect(2, 1)

                            IP(3) = ScreenObject(Crownindex).CrownRect(3, 0)
                            IP2(3) = ScreenObject(Crownindex).CrownRect(3, 1)
                            Call INSIDE(IP, IP2, 4, PMitX, PMitY, InFlag)
                            If InFlag = 4 Then
                                'Koordinatenpunkt im Trapez Betrachtung Dreieck Fläche unter Trapez
                            Else
                                'Keine Krone im Trapez
                                IP(0) = ScreenObject(Crownindex).CrownRect(0, 0)
                                IP2(0) = ScreenObject(Crownindex).CrownRect(0, 1)

                                IP(1) = ScreenObject(Crownindex).CrownRect(1, 0)
                                IP2(1) = ScreenObject(Crownindex).CrownRect(1, 1)

                                IP(2) = ScreenObject(Crownindex).CrownRect(4, 0)
                                IP2(2) = ScreenObject(Crownindex).CrownRect(4, 1)

                                IP(3) = ScreenObject(Crownindex).CrownRect(5, 0)
                                IP2(3) = ScreenObject(Crownindex).CrownRect(5, 1)
                                Call INSIDE(IP, IP2, 4, PMitX, PMitY, InFlag)
                            End If
                    End Select


                    ' When INSIDE gives anything but 1, the line from the point to the receiver is
                    ' intersected with the edge IP(2)-IP(3) of the last tested quadrilateral.
                    ' Crownsm2dl is the part from the point to that crossing, and sm2dlIPXKF is
                    ' the part from the crossing to the receiver.
                    If InFlag <> 1 Then

                        'Kreuzung mit Kronendreieck (nur eine Fläche möglich)
                        GCrownfp = LINE_INTERSECTION(IP(2), IP2(2), IP(3), IP2(3), PMitX, PMitY, IP11X, IP11Y, Numx, Numy)
                        'Crownsm2dl Im Wald
                        Crownsm2dl = Dist(PMitX, PMitY, Numx, Numy)

                        sm2dlIPXKF = Dist(Numx, Numy, IP11X, IP11Y)

                        sm2dlKFHin = Crownsm2dl + sm2dlIPXKF

                        ' sm2dlIPX/sm2dlIPY is derived from the receiver, the crossing and the
                        ' summed length sm2dlKFHin. It replaces PMitX/PMitY as the start of the
                        ' screen search.
                        i2 = KoordInAbstand_offen(sm2dlKFHin, IP11X, IP11Y, Numx, Numy, sm2dlIPX, sm2dlIPY)

                        ' Repeats the voxel step for the new start point, so the AbschKFeld(0)
                        ' test that follows refers to this path and not to the one from the first
                        ' call.
                        VoxelAbschirm(sm2dlIPX, sm2dlIPY, IP11X, IP11Y)

                        If AbschKFeld(0) > 0 Then

                            ' Same inputs as the call two steps above. The screen search that
                            ' follows passes True as its first argument and dummy bridge outputs,
                            ' so no bridge obstacle is appended on this path.
                            i2 = KoordInAbstand_offen(sm2dlKFHin, IP11X, IP11Y, Numx, Numy, sm2dlIPX, sm2dlIPY)

                            'Prüfung ob zwischen IP11 und Crown Gebäudemäßige Abschirmung vorhanden

                            Call SuchSchirme(True, 0, False, sm2dlKFHin, sm2dlIPX, sm2dlIPY, HE2, IP11X, IP11Y, IP11hAbs, AbschirmFlag, HindernisKF, 0, -1, 0, 0, 0, 0, 0)

                            If AbschirmFlag = False Then

                                Array.Sort(HindernisDBSm, HindernisDB, 0, HindernisKF + 1)

                                ' Obstacles closer than the crown stretch lose their height. For
                                ' example, with Crownsm2dl = 15, a key of 10 is set to HHin 0,
                                ' while 14.95 is kept because it is not below 14.9.
                                For i3 = 0 To HindernisKF
                                    If HindernisDBSm(i3) < (Crownsm2dl - 0.1) Then
                                        HindernisDB(i3).HHin = 0

                                    End If
                                Next


                                ' Uses the whole length sm2dlKFHin as the 2D path, where the
                                ' unscreened branch uses sm2dl.
                                UmwegUber_Erweitert(LArt_Enum.Straße, AbschirmFlag, sm3dl, HE2, IP11hAbs, sm2dlKFHin, HindernisKF, DzUmweg, Emp, AdivEmp, HOSxV, HOSyV, DHmV, HOSx, HOSy, HOSz, SchnittP, AttP, DHm, HmU)

                                If Setup.RegRoad = Road.VBUS Then
                                    DHm = HmU
                                End If
                                DzUber_Stra_Schie(AbschirmFlag, LArt_Enum.Straße, False, sm3dl, DzUmweg, Emp, AdivEmp, DHm, Dz, Dz50)
                            End If


                        End If


                    End If

                End If


            End If


        End If

        ' VBUS selects on Dz50. At 0 (unscreened), Hm covers the full path. For example, Hm = 2
        ' and sm3dl = 100 give 4.8 - 0.02*40 = 4.0, so Agr = max(0, 4.0) = 4.0.
        If Setup.RegRoad = Road.VBUS Then
            'VBUS
            Select Case Dz50
                Case Is = 0

                    BestimmeHm(sm2dl, sm3dl, PMitX, PMitY, HE2, IP11X, IP11Y, IP11hAbs, Hm)
                    Bmw = (4.8 - Hm / sm3dl * (34 + 600 / sm3dl))


                    If Bmw < 0 Then
                        Bmw = 0
                    End If
                    Agr = Math.Max(Dz50, Bmw)

                Case Is < 4.8  '0 < Dz50 < 4.8
                    ' HmV covers the stretch before the barrier and HmAlt the stretch behind it.
                    ' Both use the surface points and lengths returned by UmwegUber_Erweitert.
                    BestimmeHm(SchnittP, Emp, PMitX, PMitY, HE2, HOSxV, HOSyV, DHmV, HmV)
                    BestimmeHm(AttP, AdivEmp, HOSx, HOSy, HOSz, IP11X, IP11Y, IP11hAbs, HmAlt)


                    'Teil zwischen den Schirmen
                    SS1 = sm2dl - SchnittP - AttP

                    ' When SS1 <= 0, hmta is not computed and keeps 0, so that term drops out of
                    ' the weighted height.
                    If SS1 > 0 Then
                        SS2 = sm3dl - Emp - AdivEmp
                        BestimmeHm(SS1, SS2, HOSxV, HOSyV, DHmV, HOSx, HOSy, HOSz, hmta)
                    End If

                    'Höhe in der Waldsituation

                    Hm = (HmV * SchnittP + HmAlt * AttP + hmta * SS1) / (SS1 + SchnittP + AttP)
                    ' The weights SchnittP + AttP + SS1 add up to sm2dl. For example, SchnittP 20,
                    ' AttP 50 and sm2dl 100 give SS1 30. With HmV 3, HmAlt 5 and hmta 8, this
                    ' gives Hm = (60 + 250 + 240)/100 = 5.5.
                    Bmw = (4.8 - Hm / sm3dl * (34 + 600 / sm3dl))


                    If Bmw < 0 Then
                        Bmw = 0
                    End If
                    Agr = Math.Max(Dz50, Bmw)

                Case Else 'Dz50 ist >4.8

                    ' This case is reached for any Dz50 of 4.8 or more, and Bmw stays 0.
                    Agr = Dz50
            End Select
        Else

            ' Outside VBUS, Bmw has the opposite sign and is clamped to at most 0, with Agr = Dz50
            ' - Bmw. For example, Hm 2 and sm3dl 100 give Bmw = 0.8 - 4.8 = -4.0 and Agr = 4.0.
            ' The Bmw sums stored per road therefore differ in sign between the two modes.
            If Dz50 > 0 Then 'Im der Verdeckung 0, keine höhenbestimmung, kein Bmw
                Bmw = 0
            Else
                BestimmeHm(sm2dl, sm3dl, PMitX, PMitY, HE2, IP11X, IP11Y, IP11hAbs, Hm)
                Bmw = ((Hm / sm3dl) * (34 + (600 / sm3dl)) - 4.8)
                If Bmw > 0 Then
                    Bmw = 0
                End If
            End If

            Agr = Dz50 - Bmw
        End If


        'AMPEL' AMPEL' AMPEL' AMPEL
        If Setup.RegRoad = Road.RLS90 Then
            ' Only RLS90 does this. It finds the crossing nearest to the receiver IP11, not to the
            ' road point.
            d = 99999
            If CrossingAnzahl > 0 Then
                For msd = 0 To CrossingAnzahl - 1
                    a = Dist(IP11X, IP11Y, CrossingObject(msd).x1, CrossingObject(msd).y1)

                    If a < d Then
                        d = a
                        AmpelO = msd
                    End If
                Next
            End If

            AmpelLi = 0
            ' Surcharge by distance: 3 up to 40 m, 2 above 40 up to 70 m, 1 above 70 up to 100 m,
            ' and 0 beyond. For example, a crossing at 55 m gives 2.
            If d < 99999 Then
                If d <= 40 Then
                    AmpelLi = 3
                End If
                If d > 40 And d <= 70 Then
                    AmpelLi = 2
                End If
                If d > 70 And d <= 100 Then
                    AmpelLi = 1
                End If
            End If

            'Ampelzuschlag zuordnung
            Select Case CrossingObject(AmpelO).OP_TIME
                ' OP_TIME decides which of the day, evening and night fields get the surcharge.
                ' Values outside 1-7 leave all three fields unchanged. The surcharge is stored in
                ' class fields and is not part of LmiReferenz here.
                Case 1
                    AmpelZuschlagDay = AmpelLi
                    AmpelZuschlagEvening = 0
                    AmpelZuschlagNight = 0
                Case 2
                    AmpelZuschlagDay = 0
                    AmpelZuschlagEvening = 0
                    AmpelZuschlagNight = AmpelLi
                Case 3
                    AmpelZuschlagDay = AmpelLi
                    AmpelZuschlagEvening = 0
                    AmpelZuschlagNight = AmpelLi
                Case 4
                    AmpelZuschlagDay = 0
                    AmpelZuschlagEvening = AmpelLi
                    AmpelZuschlagNight = 0
                Case 5 '06-22
                    AmpelZuschlagDay = AmpelLi
                    AmpelZuschlagEvening = AmpelLi
                    AmpelZuschlagNight = 0
                Case 6
                    AmpelZuschlagDay = 0
                    AmpelZuschlagEvening = AmpelLi
                    AmpelZuschlagNight = AmpelLi
                Case 7
                    AmpelZuschlagDay = AmpelLi
                    AmpelZuschlagEvening = AmpelLi
                    AmpelZuschlagNight = AmpelLi
            End Select
        End If

        If Setup.RefZahl > 0 Then
            ' Reflections run only when Setup.RefZahl > 0, and 3D reflectors only when some also
            ' exist. Their results do not come back through this method's parameters.
            Reflexion(LArt_Enum.Straße, QArt_Enum.Linie, 1, False, -1, RI, AI, -1, 0, 0, 0, 0, PMitX, PMitY, Hme, HE2, IP11X, IP11Y, IP11hRel, IP11hAbs, RLSdl, sm2dl)
            If Reflector3DAnzahl > 0 Then
                ReflexionAn3DRef(LArt_Enum.Straße, QArt_Enum.Linie, 1, False, -1, RI, AI, -1, 0, 0, 0, 0, PMitX, PMitY, Hme, HE2, IP11X, IP11Y, IP11hRel, IP11hAbs, RLSdl, sm2dl)

            End If
        End If

        ' For example, LmEReferenz 60, DistanzQu -15, RLSdl 3 and Agr 4 give LmiReferenz 44.
        LmiReferenz = RoadObject(RI).LmEReferenz + DistanzQu + RLSdl - Agr 'DM

        'ergebnisdaten pro Richtstrahl übertragen

        If IPNr <> -1 Then
            ' Per road RI, the code sums the met corrections, sm3dl as dp, G as Aatm, Bmw as Agr
            ' and Dz50 as Abar. Anz counts the contributions, and the evening record receives only
            ' its met value.
            ErgebnisPegelRLS_Day(RI).CmetWert = ErgebnisPegelRLS_Day(RI).CmetWert + DmetDay
            ErgebnisPegelRLS_Evening(RI).CmetWert = ErgebnisPegelRLS_Evening(RI).CmetWert + DmetEvening
            ErgebnisPegelRLS_Day(RI).dp = ErgebnisPegelRLS_Day(RI).dp + sm3dl
            ErgebnisPegelRLS_Day(RI).Aatm = ErgebnisPegelRLS_Day(RI).Aatm + G

            ErgebnisPegelRLS_Day(RI).Agr = ErgebnisPegelRLS_Day(RI).Agr + Bmw
            ErgebnisPegelRLS_Day(RI).Abar = ErgebnisPegelRLS_Day(RI).Abar + Dz50
            ErgebnisPegelRLS_Day(RI).Anz = ErgebnisPegelRLS_Day(RI).Anz + 1
        End If


    End Sub



    Friend Sub Crown_Raum()
        'Test Funktion zur Kronen Versichtigung -- Abbruch
    End Sub




    ''' <summary>
    ''' Computes, for the road point and receiver IO11, per-octave terms for octave indices 2-7.
    ''' AsolH/AsolF are filled only where no diffraction applies, and DzFeldH/DzFeldF only where it
    ''' does. It also returns the occurrence factors of the direction sector and Adiv, and
    ''' overwrites the class fields sm2dl and sm3dl.
    ''' </summary>
    Friend Sub AusbreitStrasseNMPB(Refflag As Boolean, MaxIndex_R As Int32, RLSdl As Double, PMitX As Double, PMitY As Double, QuL11h As Double, QuL11hRel As Double, IO11X As Double, IO11Y As Double, IO11hRel As Double, IO11hGel As Double, RI As Int32, AI As Int32, ByRef Adiv As Double, ByRef pFDay As Double, ByRef pFEvening As Double, ByRef pFNight As Double, ByRef AsolH() As Double, ByRef DzFeldH() As Double, ByRef AsolF() As Double, ByRef DzFeldF() As Double)

        'Beugung relevant homogen / günstig
        Dim BeugF As Boolean
        Dim BeugH As Boolean

        'G-Werte
        Dim g_Mitte As Double
        Dim gLeft As Double
        Dim gRight As Double
        Dim GStrich As Double
        Dim GTraj As Double
        Dim GBerech As Boolean

        'Brücke
        Dim Gindex As Int32
        Dim WarAbschirm As Boolean

        Dim Umweg As Double
        Dim BeugAnz As Int32
        Dim Steigung As Double
        Dim AnzPkt As Int32

        'Spiegelquelle und Spiegelimmissionsort
        Dim IOSpX As Double
        Dim IOSpY As Double
        Dim IOSpZ As Double
        Dim SpAbstIO As Double
        Dim QSpX As Double
        Dim QSpY As Double
        Dim QSpZ As Double
        Dim SpAbstQ As Double
        Dim sm2dlSp As Double
        Dim sm3dlSp As Double

        Dim AbschirmFlag As Boolean

        'Schnittpunkte mit Hindernissen
        Dim x1a As Int32
        Dim sm2dlBK1 As Double
        Dim BKPx As Double
        Dim BKPy As Double
        Dim BKPz As Double
        Dim HHinK As Double

        'Beugungskanten
        Dim KanteVX As Double
        Dim KanteVY As Double
        Dim KanteVZ As Double
        Dim KanteHX As Double
        Dim KanteHY As Double
        Dim KanteHZ As Double
        Dim sm2dlV As Double
        Dim sm2dlH As Double
        Dim sm3dlV As Double
        Dim sm3dlH As Double
        Dim DeltaH As Double
        Dim DeltaF As Double

        'Höhen über der mittleren Ebene
        Dim QSL As Double
        Dim HoeheQ As Double
        Dim HoeheIO As Double
        Dim HoeheKV As Double
        Dim HoeheKH As Double

        Dim WinkelMet As Double
        Dim Angle As Double
        Dim Sektor As Int32
        Dim FiSOL As Double   'Vertikale Winkel
        Dim Lambda5e As Double
        Dim CZweistrich As Double
        Dim VInteger As Int32

        Dim DzH(8) As Double
        Dim DzSpIH(8) As Double
        Dim DzSpQH(8) As Double
        Dim DzF(8) As Double
        Dim DzSpIF(8) As Double
        Dim DzSpQF(8) As Double
        Dim AsolQH(8) As Double
        Dim AsolQF(8) As Double
        Dim AsolIH(8) As Double
        Dim AsolIF(8) As Double

        Dim DeltaQH(8) As Double
        Dim DeltaIH(8) As Double
        Dim DeltaQF(8) As Double
        Dim DeltaIF(8) As Double

        Dim Teil1 As Double
        Dim Teil2 As Double
        Dim iH As Int32
        Dim [iF] As Int32
        Dim iB As Int32

        ' A local copy, so obstacles appended for a bridge never change the caller's count.
        Dim MaxIndex As Int32 = MaxIndex_R 'Größe aus Transfer

        sm2dl = Dist(PMitX, PMitY, IO11X, IO11Y)
        sm3dl = Dist3D(PMitX, PMitY, QSL + QuL11h, IO11X, IO11Y, IO11hGel)

        'Liniearregressionsdeklaration
        Dim Sm2(AnzhmStp + 1) As Double
        Dim hmV2(AnzhmStp + 1) As Double
        Dim DzQ2(8) As Double

        ' The angle between the receiver and a point 10 m in +y from the source is converted with
        ' Betay and then binned into sectors 0-17. Values outside that range fall back to sector
        ' 0. For example, WinkelMet 0 gives Int(-0.01/BewSchw) = -1, which becomes 0.
        Angle = GetAngle123(IO11X, IO11Y, PMitX, PMitY + 10, PMitX, PMitY)
        WinkelMet = C0MetWinkel(Angle, Betay)
        Sektor = CInt(Int((WinkelMet - 0.01) / BewSchw))
        If Sektor > 17 Then
            Sektor = 0
        End If
        If Sektor < 0 Then
            Sektor = 0
        End If

        pFDay = DayF(Sektor)
        pFEvening = EveningF(Sektor)
        pFNight = NightF(Sektor)

        ' Without terrain, the given heights are used directly. With terrain, BestimmeHmStpNMPB
        ' samples the profile into Sm2/hmV2, and LineareRegression fits a line whose end heights
        ' become HoeheQ and HoeheIO.
        If Setup.GelFlag = 0 Then
            HoeheQ = QuL11h
            HoeheIO = IO11hGel
        Else
            BestimmeHmStpNMPB(sm2dl, PMitX, PMitY, IO11X, IO11Y, Sm2, hmV2, AnzPkt)
            LineareRegression(AnzPkt, Sm2, hmV2, HoeheQ, HoeheIO, Steigung)
        End If

        If AbschKFeld(0) > 0 Then
            ' Gindex is the segment's bridge index, and -1 means none. BeugH and BeugF stay False
            ' unless the diffraction test below passes.
            Gindex = RoadObject(RI).Bridge(AI)
            ' With Refflag set, no search takes place and the caller's obstacle list up to
            ' MaxIndex is used as it is.
            If Refflag = False Then
                SuchSchirme(False, 0, False, sm2dl, PMitX, PMitY, QuL11h, IO11X, IO11Y, IO11hGel, AbschirmFlag, MaxIndex, sm2dlBK1, x1a, BKPx, BKPy, BKPz, HHinK, 0)

                If BridgeAnzahl > 0 And Gindex > -1 Then
                    BruckeAbschirm(False, Gindex, sm2dl, sm3dl, PMitX, PMitY, QuL11h, IO11X, IO11Y, IO11hGel, WarAbschirm)
                    If WarAbschirm AndAlso x1a > -1 Then
                        MaxIndex = MaxIndex + 1
                        HindernisDBSm(MaxIndex) = sm2dlBK1
                        HindernisDB(MaxIndex).KIndex = x1a
                        HindernisDB(MaxIndex).schnittx = BKPx
                        HindernisDB(MaxIndex).schnitty = BKPy
                        HindernisDB(MaxIndex).Schnittz = BKPz
                        HindernisDB(MaxIndex).HHin = HHinK
                    End If
                End If
            End If

            If MaxIndex > -1 Then
                Array.Sort(HindernisDBSm, HindernisDB, 0, MaxIndex + 1)
                UmwegUber_Erweitert(LArt_Enum.Straße, AbschirmFlag, sm3dl, QuL11h, IO11hGel, sm2dl, MaxIndex, Umweg, sm3dlV, sm3dlH, KanteVX, KanteVY, KanteVZ, KanteHX, KanteHY, KanteHZ, sm2dlV, sm2dlH, DeltaH, DeltaF)

                ' For example, Lambda5e = 0 gives a C'' of about 3, while a large Lambda5e brings
                ' C'' towards 1.
                If BeugAnz > 0 Then
                    Lambda5e = (5 * OktavL(4) / Umweg) ^ 2
                    CZweistrich = (1 + Lambda5e) / (0.3333333 + Lambda5e)
                Else
                    CZweistrich = 1
                End If

                ' Diffraction counts when 40/lambda * C'' * delta >= -2. For example, with C'' = 1
                ' and lambda 0.5, delta -0.02 gives -1.6 and counts, while -0.03 gives -2.4 and
                ' does not. Homogeneous and favourable conditions are tested separately.
                If 40 / OktavL(4) * CZweistrich * DeltaH >= -2 Then
                    BeugH = True
                End If
                If 40 / OktavL(4) * CZweistrich * DeltaF >= -2 Then
                    BeugF = True
                End If
            Else
                BeugH = False
                BeugF = False
            End If
        End If

        'Bodenabsorption
        GBerech = False
        ' Ground is computed when either end has a non-zero table value or the mean g_Mitte is
        ' positive. When GValidFlag is False, the defaults are filled in but GBerech stays False,
        ' so the fixed -3 values below apply.
        If GValidFlag = True Then
            If GroundValLesen(PMitX, PMitY) <> 0 Or GroundValLesen(IO11X, IO11Y) <> 0 Then
                GBerech = True
            Else
                BestimmeG(PMitX, PMitY, QuL11hRel, IO11X, IO11Y, IO11hRel, sm2dl, gLeft, gRight, g_Mitte)
                If g_Mitte > 0 Then
                    GBerech = True
                End If
            End If
        Else
            'Default Standard wenn G-Wert-Tabelle nicht definiert ist
            gLeft = Setup.DefaultG
            gRight = Setup.DefaultG
            g_Mitte = Setup.DefaultG
        End If

        If GBerech = True Then
            ' GStrich and GTraj feed the homogeneous result via BestimmeAsolH and the favourable
            ' result via AgrKalk. Each is computed only for a condition without diffraction.
            BestimmeG_NMPB(PMitX, PMitY, QuL11hRel, IO11X, IO11Y, IO11hRel, sm2dl, gLeft, gRight, g_Mitte, GStrich)
            BestimmeGStrichTrajet(sm2dl, 0, HoeheQ, HoeheIO, GStrich, GTraj)
            If BeugH = False Then
                BestimmeAsolH(HoeheQ, HoeheIO, sm2dl, GStrich, GTraj, AsolH)
            End If
            If BeugF = False Then
                AgrKalk(QuL11hRel, gRight, GStrich, gLeft, IO11hRel, sm2dl, AsolF)
            End If
        Else
            If BeugH = False Then
                For iH = 2 To 7
                    AsolH(iH) = -3
                Next
            End If
            If BeugF = False Then
                For [iF] = 2 To 7
                    AsolF([iF]) = -3
                Next
            End If
        End If

        ' At least one condition diffracts. The diffraction is evaluated on the direct path, from
        ' an image source to the receiver, and from the source to an image receiver, and then
        ' combined with the ground terms.
        If BeugH Or BeugF Then
            If Setup.GelFlag <> 0 Then
                'Spiegelquelle
                BestimmeHmStpNMPB(sm2dl, PMitX, PMitY, KanteVX, KanteVY, Sm2, hmV2, AnzPkt)
                LineareRegression(AnzPkt, Sm2, hmV2, HoeheQ, HoeheKV, Steigung)
                FiSOL = Math.Atan(Steigung)
                SpAbstQ = Math.Sin(-FiSOL) * 2 * HoeheQ
                VInteger = KoordInAbstand_offen(SpAbstQ, PMitX, PMitY, IO11X, IO11Y, QSpX, QSpY)
                QSpZ = QuL11h - Math.Sqrt(SpAbstQ * SpAbstQ + HoeheQ * HoeheQ)

                'Spiegelimmissionsort
                BestimmeHmStpNMPB(sm2dl, IO11X, IO11Y, KanteHX, KanteHY, Sm2, hmV2, AnzPkt)
                LineareRegression(AnzPkt, Sm2, hmV2, HoeheIO, HoeheKH, Steigung)
                FiSOL = Math.Atan(Steigung)
                SpAbstIO = Math.Sin(-FiSOL) * 2 * HoeheIO
                VInteger = KoordInAbstand_offen(SpAbstIO, IO11X, IO11Y, PMitX, PMitY, IOSpX, IOSpY)
                IOSpZ = IO11hGel - Math.Sqrt(SpAbstIO * SpAbstIO + HoeheIO * HoeheIO)
            Else
                ' On flat ground the source and receiver heights are mirrored about z = 0, and the
                ' edge heights come straight from the diffraction edges.
                QSpX = PMitX
                QSpY = PMitY
                QSpZ = -QuL11h
                IOSpX = IO11X
                IOSpY = IO11Y
                IOSpZ = -IO11hGel
                HoeheKV = KanteVZ
                HoeheKH = KanteHZ
            End If

            ' The direct-path values must be taken here. The later UmwegUber_Erweitert calls
            ' overwrite Umweg, DeltaH, DeltaF and the edge coordinates.
            DeltaDiffBest(BeugAnz, DeltaH, Umweg, DzH)
            DeltaDiffBest(BeugAnz, DeltaF, Umweg, DzF)

            'Spiegelquelle - Immissionsort
            sm2dlSp = Dist(QSpX, QSpY, IO11X, IO11Y)
            sm3dlSp = Dist3D(IO11X, IO11Y, IO11hGel, QSpX, QSpY, QSpZ)

            If Refflag = False Then
                SuchSchirme(False, 0, False, sm2dlSp, QSpX, QSpY, QSpZ, IO11X, IO11Y, IO11hGel, AbschirmFlag, MaxIndex, 0, -1, 0, 0, 0, 0, 0)
                If BridgeAnzahl > 0 And Gindex > -1 Then
                    BruckeAbschirm(False, Gindex, sm2dlSp, sm3dlSp, QSpX, QSpY, QSpZ, IO11X, IO11Y, IO11hGel, WarAbschirm)
                End If
            End If

            ' With no obstacles, Umweg and the deltas keep their earlier values, so the image-path
            ' results repeat the previous path.
            If MaxIndex > -1 Then
                Array.Sort(HindernisDBSm, HindernisDB, 0, MaxIndex + 1)
                UmwegUber_Erweitert(LArt_Enum.Straße, AbschirmFlag, sm3dlSp, QSpZ, IO11hGel, sm2dlSp, MaxIndex, Umweg, sm3dlV, sm3dlH, KanteVX, KanteVY, KanteVZ, KanteHX, KanteHY, KanteHZ, sm2dlV, sm2dlH, DeltaH, DeltaF)
            End If

            DeltaDiffBest(BeugAnz, DeltaH, Umweg, DzSpQH)
            DeltaDiffBest(BeugAnz, DeltaF, Umweg, DzSpQF)

            'Quelle - Spiegelimmissionsort
            QSpX = PMitX
            QSpY = PMitY
            QSpZ = QuL11h
            sm2dlSp = Dist(PMitX, PMitY, IOSpX, IOSpY)
            sm3dlSp = Dist3D(PMitX, PMitY, QuL11h, IOSpX, IOSpY, IOSpZ)

            If Refflag = False Then
                SuchSchirme(False, 0, False, sm2dlSp, QSpX, QSpY, QSpZ, IOSpX, IOSpY, IOSpZ, AbschirmFlag, MaxIndex, 0, -1, 0, 0, 0, 0, 0)
                If BridgeAnzahl > 0 And Gindex > -1 Then
                    BruckeAbschirm(False, Gindex, sm2dlSp, sm3dlSp, QSpX, QSpY, QSpZ, IOSpX, IOSpY, IOSpZ, WarAbschirm)
                End If
            End If

            If MaxIndex > -1 Then
                Array.Sort(HindernisDBSm, HindernisDB, 0, MaxIndex + 1)
                UmwegUber_Erweitert(LArt_Enum.Straße, AbschirmFlag, sm3dlSp, QSpZ, IOSpZ, sm2dlSp, MaxIndex, Umweg, sm3dlV, sm3dlH, KanteVX, KanteVY, KanteVZ, KanteHX, KanteHY, KanteHZ, sm2dlV, sm2dlH, DeltaH, DeltaF)
            End If

            DeltaDiffBest(BeugAnz, DeltaH, Umweg, DzSpIH)
            DeltaDiffBest(BeugAnz, DeltaF, Umweg, DzSpIF)

            'Bodenabsorption Quelle - Beugungskante
            BestimmeG_NMPB(PMitX, PMitY, HoeheQ, KanteVX, KanteVY, HoeheKV, sm2dlV, gLeft, gRight, g_Mitte, GStrich)
            BestimmeGStrichTrajet(sm2dlV, 0, HoeheQ, HoeheKV, GStrich, GTraj)
            BestimmeAsolH(HoeheQ, HoeheKV, sm2dlV, GStrich, GTraj, AsolQH)
            g_Mitte = GTraj
            gLeft = GTraj
            AgrKalk(HoeheQ, 0, g_Mitte, gLeft, HoeheKV, sm2dlV, AsolQF)

            'Bodenabsorption Beugungskante - Immissionsort
            BestimmeG_NMPB(KanteHX, KanteHY, HoeheKH, IO11X, IO11Y, HoeheIO, sm2dlH, gLeft, gRight, g_Mitte, GStrich)
            BestimmeAsolH(HoeheKH, HoeheIO, sm2dlH, GStrich, GStrich, AsolIH)
            gRight = GStrich
            g_Mitte = GStrich
            gLeft = GStrich
            AgrKalk(HoeheKH, gRight, g_Mitte, gLeft, HoeheIO, sm2dlH, AsolIF)

            ' Per octave, delta = -20*log10(1 + (10^(-Asol/BewSchw) - 1) * 10^(-(Dz_image -
            ' Dz)/BewSchw)). For example, Asol = 0 makes the bracket 1 and delta 0, so that ground
            ' segment adds nothing to DzFeld = Dz + deltaQ + deltaI.
            For iB = 2 To 7
                Teil1 = -AsolQH(iB) / BewSchw
                Teil2 = -(DzSpQH(iB) - DzH(iB)) / BewSchw
                DeltaQH(iB) = -20 * Math.Log10(1 + (10 ^ Teil1 - 1) * 10 ^ Teil2)
                Teil1 = -AsolIH(iB) / BewSchw
                Teil2 = -(DzSpIH(iB) - DzH(iB)) / BewSchw
                DeltaIH(iB) = -20 * Math.Log10(1 + (10 ^ Teil1 - 1) * 10 ^ Teil2)
                DzFeldH(iB) = DzH(iB) + DeltaQH(iB) + DeltaIH(iB)

                Teil1 = -AsolQF(iB) / BewSchw
                Teil2 = -(DzSpQF(iB) - DzF(iB)) / BewSchw
                DeltaQF(iB) = -20 * Math.Log10(1 + (10 ^ Teil1 - 1) * 10 ^ Teil2)
                Teil1 = -AsolIF(iB) / BewSchw
                Teil2 = -(DzSpIF(iB) - DzF(iB)) / BewSchw
                DeltaIF(iB) = -20 * Math.Log10(1 + (10 ^ Teil1 - 1) * 10 ^ Teil2)
                DzFeldF(iB) = DzF(iB) + DeltaQF(iB) + DeltaIF(iB)
            Next
        End If

        ' The geometric divergence and the atmospheric term both use the unclamped field sm3dl set
        ' at the start.
        Adiv = BewSchw * Math.Log10(sm3dl) + 11
        AatmKalk(sm3dl)
    End Sub


    ''' <summary>
    ''' Writes one XML element named Name with an RGB color and two 3D end points as child elements,
    ''' so Testwriter must have an element open to write into. Double.ToString() uses the current
    ''' culture, so the decimal separator follows the system settings.
    ''' </summary>
    Friend Sub TestWriteLine(Name As String, X1 As Double, Y1 As Double, Z1 As Double, X2 As Double, Y2 As Double, Z2 As Double, R As Int32, G As Int32, B As Int32)
        Testwriter.WriteStartElement(Name)
        Testwriter.WriteElementString("ColorR", R.ToString())
        Testwriter.WriteElementString("ColorG", G.ToString())
        Testwriter.WriteElementString("ColorB", B.ToString())
        Testwriter.WriteElementString("X1", X1.ToString())
        Testwriter.WriteElementString("Y1", Y1.ToString())
        Testwriter.WriteElementString("Z1", Z1.ToString())
        Testwriter.WriteElementString("X2", X2.ToString())
        Testwriter.WriteElementString("Y2", Y2.ToString())
        Testwriter.WriteElementString("Z2", Z2.ToString())
        Testwriter.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Writes a "Point" element with an RGB color and one 3D coordinate, in the same
    ''' culture-dependent number format as TestWriteLine.
    ''' </summary>
    Friend Sub TestWritePoint(Name As String, X1 As Double, Y1 As Double, Z1 As Double, R As Int32, G As Int32, B As Int32)
        Testwriter.WriteStartElement("Point")
        Testwriter.WriteElementString("ColorR", R.ToString())
        Testwriter.WriteElementString("ColorG", G.ToString())
        Testwriter.WriteElementString("ColorB", B.ToString())
        Testwriter.WriteElementString("X1", X1.ToString())
        Testwriter.WriteElementString("Y1", Y1.ToString())
        Testwriter.WriteElementString("Z1", Z1.ToString())
        Testwriter.WriteEndElement()
    End Sub


End Class
