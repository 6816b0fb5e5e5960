' Computes sound propagation to one receiver from subdivided source segments and from single
' industrial source points, and accumulates the resulting levels per octave band and period.
' AusbreitProjStpS03_14 and AusbreitProjStpIndu walk the projected subdivision points in
' ProjStpFeld. They turn each pair of accepted points into a partial segment and propagate from
' its midpoint, weighted by 10·log10 of its length. For industrial sources, AusbreitPunktInd fills
' shared attenuation fields (DzFeld, AgrFeld, AatmFeld, the Cmet values, DsWert, DIMw0, KoGl10),
' and InduErgebnisse must run right after it to fold them into ErgebnisPegelIndu(RI).DeltaL.
' Kriterium05 builds subdivision points in Proj05StpFeld1 and Proj05StpFeld2 that lie denser near
' the receiver. Most results pass through class-level fields rather than return values.
Imports System.Math

Partial Public Class RKern

    'Anzahl aller Reflektoren im Raum

    'Quellenfelder
    '############################################################################
    '#######################

    'Ergebnisfelder
    '############################################################################
    '###############################

    'Projezierter Abstand als Sonderfall im 5deg-Kriterium
    '-------------------------------------------------------------------
    '-------------------------------------------------------------------

    'Globale Hilfsgrößen
    '############################################################################

    Friend Sub AusbreitProjStpS03_14(Abstp As Integer, QuIndex As Integer, _
                    LAb As Double)
        ' Walks ProjStpFeld(0..Abstp) for a rail source and treats each accepted point, together
        ' with the last accepted point, as one partial segment whose midpoint goes to
        ' AusbreitS03_14. The eight-band sums LAOK1 (from BAlt) and LAOK2 (from Br) are then added
        ' either to the per-rail receiver results or to the all-rail totals. A point is skipped
        ' when its ProjStpFeldSm is -1 or equals the preceding entry's value; the segment start
        ' then stays put, so the next segment spans from the last accepted point.
        Dim sm1d, x1D, y1D, x2D, y2D As Double
        Dim PktGrundGL10 As Boolean
        Dim uu, ii As Integer
        Dim i, GPCounter As Integer
        Dim LAOK1, LAOK2 As Double
        Dim LP As Double

        Dim BAlt(,), Br(,) As Double


        x1D = ProjStpFeld(0).x
        y1D = ProjStpFeld(0).y
        ' ii is this source's rail object index; ReDim gives that object's FzZahl indices 0..10
        ' and discards its previous content on every call.
        ii = QuellenSub(QuIndex).RID
        ReDim RailObject(ii).FzZahl(10)

        PktGrundGL10 = False
        ' Set when the (2,4) entry of either the night or the day octave emission table is above
        ' zero, and passed unchanged to AusbreitS03_14 for every segment.
        If (RailObject(ii).LwOktNight(2, 4) > 0.0) Or (RailObject(ii).LwOktDay(2, 4) > 0.0) Then _
                           PktGrundGL10 = True

        ' Both arrays take indices 0..2 by 0..8; only columns 1..8 are summed below, and the same
        ' arrays are reused for every segment without being cleared here.
        ReDim BAlt(2, 8)
        ReDim Br(2, 8)


        For i = 1 To Abstp
            ' Reset per point, so AusbreitS03_14 starts each segment from zero; only the D and N
            ' values are added further down.
            LogaVerkehr_1Q_R_1Ab_D = 0.0
            LogaVerkehr_1Q_R_1Ab_E = 0.0
            LogaVerkehr_1Q_R_1Ab_N = 0.0
            If ProjStpFeldSm(i) <> -1.0 Then
                If ProjStpFeldSm(i) <> ProjStpFeldSm(i - 1) Then
                    x2D = ProjStpFeld(i).x
                    y2D = ProjStpFeld(i).y

                    ' Segment length from the last accepted point; LAbschnittGes is a running
                    ' total that this method never resets.
                    sm1d = Geometrie.Dist(x1D, y1D, x2D, y2D)
                    LAbschnittGes = LAbschnittGes + sm1d
                    '####################################
                    P11.X = x1D                                         'jede Projezierter Stp als Seg 1 und in die Mitte = P3
                    P11.Y = y1D
                    P22.X = x2D
                    P22.Y = y2D
                    P33.X = Geometrie.MidLine(P11, P22).X
                    P33.Y = Geometrie.MidLine(P11, P22).Y

                    ' Length weighting of the segment: a 4 m piece gives 10·log10(4) ≈ 6.02 dB, a
                    ' 1 m piece 0 dB, and a zero length would give negative infinity.
                    LP = 10.0 * Log10(sm1d)
                    ' sm2dl is a class-level field holding the horizontal distance from the
                    ' segment midpoint to the receiver IP11.
                    sm2dl = Geometrie.Dist(P33.X, P33.Y, IP11X, IP11Y)

                    AusbreitS03_14(PktGrundGL10, sm2dl, LP, P33.X, P33.Y, P11.X, P11.Y, P22.X, _
                            P22.Y, QuellenSub(QuIndex).RID, QuellenSub(QuIndex).AID, BAlt, Br)

                    LAOK1 = 0.0
                    LAOK2 = 0.0

                    ' Adds all three rows of the eight octave columns, so LAOK1 and LAOK2 are
                    ' plain sums of what AusbreitS03_14 stored; BAlt feeds the day results and Br
                    ' the night results.
                    For GPCounter = 1 To 8
                        LAOK1 = LAOK1 + BAlt(0, GPCounter) + BAlt(1, GPCounter) + BAlt(2, GPCounter)
                        LAOK2 = LAOK2 + Br(0, GPCounter) + Br(1, GPCounter) + Br(2, GPCounter)
                    Next GPCounter


                    ' With a receiver number set, the sums go to the day and night S03 entries
                    ' indexed by this rail object's No, and the _Ref totals receive only the
                    ' LogaVerkehr share. Otherwise they go to the all-rail totals, and only for
                    ' objects whose Status is not 1.
                    If IPNr <> -1 Then
                        uu = RailObject(QuellenSub(QuIndex).RID).No
                        ErgebnisPegelS03_Day(uu).ILogaPegel = ErgebnisPegelS03_Day(uu).ILogaPegel _
                                                + LAOK1 + LogaVerkehr_1Q_R_1Ab_D
                        ErgebnisPegelS03_Night(uu).ILogaPegel = ErgebnisPegelS03_Night(uu).ILogaPegel _
                                                + LAOK2 + LogaVerkehr_1Q_R_1Ab_N

                        ErgebnisPegelS03_Day(uu).ILogaPegel_Ref = ErgebnisPegelS03_Day(uu).ILogaPegel_Ref _
                                        + LogaVerkehr_1Q_R_1Ab_D
                        ErgebnisPegelS03_Night(uu).ILogaPegel_Ref = ErgebnisPegelS03_Night(uu).ILogaPegel_Ref _
                                        + LogaVerkehr_1Q_R_1Ab_N
                    ElseIf RailObject(QuellenSub(QuIndex).RID).Status <> 1 Then
                        LAIsoLogaGesAlleRailQD = LAIsoLogaGesAlleRailQD + LAOK1 + LogaVerkehr_1Q_R_1Ab_D
                        LAIsoLogaGesAlleRailQN = LAIsoLogaGesAlleRailQN + LAOK2 + LogaVerkehr_1Q_R_1Ab_N
                    End If

                    ' Only an accepted point becomes the start of the next segment.
                    x1D = ProjStpFeld(i).x
                    y1D = ProjStpFeld(i).y
                End If
            End If
        Next i
    End Sub

    Friend Sub AusbreitProjStpIndu(VorGebKant As Integer, QuellArt As QArt_Enum, Abstp As Integer, _
                    RI1 As Integer, AI1 As Integer, LAb As Double)
        ' Same segment walk for industrial sources. Every point whose ProjStpFeldSm is not -1
        ' closes a segment from the last accepted point; the segment midpoint gets a source height
        ' by source type, is propagated by AusbreitPunktInd and converted by InduErgebnisse, and
        ' the result is summed energetically per octave and period. Unlike the rail variant,
        ' repeated ProjStpFeldSm values are not skipped.
        Dim sm1d, x1D, y1D, x2D, y2D As Double
        Dim i As Integer
        Dim zQAbs, zQRel As Double
        Dim LP As Double
        Dim DvK0 As Double

        DvK0 = 0.0
        x1D = ProjStpFeld(0).x
        y1D = ProjStpFeld(0).y


        For i = 1 To Abstp

            If ProjStpFeldSm(i) <> -1.0 Then

                x2D = ProjStpFeld(i).x
                y2D = ProjStpFeld(i).y

                sm1d = Geometrie.Dist(x1D, y1D, x2D, y2D)
                LAbschnittGes = LAbschnittGes + sm1d
                '####################################
                P11.X = x1D                                         'jede Projezierter Stp als Seg 1 und in die Mitte = P3
                P11.Y = y1D
                P22.X = x2D
                P22.Y = y2D
                P33.X = Geometrie.MidLine(P11, P22).X
                P33.Y = Geometrie.MidLine(P11, P22).Y

                ' Heights zQRel (above ground) and zQAbs (absolute) are chosen per source type.
                ' The point source types set nothing, so they use the values from the previous
                ' segment, or 0 on the first one.
                Select Case QuellArt
                    Case QArt_Enum.PQ, QArt_Enum.PQ_vor_Geb, QArt_Enum.Pq_über_Dach

                    Case QArt_Enum.Linie

                        DvK0 = 0.0
                        ' GelandeHohe returns the ground height at the midpoint in DvK0, which
                        ' links the relative and absolute heights.
                        Call GelandeHohe(LineObject(RI1).Is_Abs, P33.X, P33.Y, LineObject(RI1).Bridge(AI1), _
                                         DvK0) 'Linien aufpunkt gelhöhe Abshöhe

                        ' With relative heights on a sloped element, the height is interpolated
                        ' between zRel(AI1) and zRel(AI1+1) at the midpoint's distance sm from the
                        ' element start, so index AI1+1 must exist; a flat element uses zRel(AI1).
                        If LineObject(RI1).Is_Abs = False Then
                            If LineObject(RI1).IsSteig Then
                                Dim sm As Double
                                sm = Geometrie.Dist(LineObject(RI1).x1(AI1), LineObject(RI1).y1(AI1), P33.X, P33.Y)
                                Geometrie.hAufLinie_inAbst(sm, LineObject(RI1).l2D(AI1), LineObject(RI1).zRel(AI1), LineObject(RI1).zRel(AI1 + 1), zQRel)
                            Else
                                zQRel = LineObject(RI1).zRel(AI1)
                            End If
                            ' Example: zQRel 2.5 m on ground at 110 m gives zQAbs 112.5 m.
                            zQAbs = zQRel + DvK0
                        Else
                            If LineObject(RI1).IsSteig Then
                                Dim sm As Double
                                sm = Geometrie.Dist(LineObject(RI1).x1(AI1), LineObject(RI1).y1(AI1), P33.X, P33.Y)
                                Geometrie.hAufLinie_inAbst(sm, LineObject(RI1).l2D(AI1), LineObject(RI1).zAbs(AI1), LineObject(RI1).zAbs(AI1 + 1), zQAbs)
                            Else
                                zQAbs = LineObject(RI1).zAbs(AI1)

                            End If
                            ' Absolute heights work the other way round: the relative height is
                            ' the absolute one minus the ground, clamped to 0, so zQAbs 108 over
                            ' ground at 110 gives 0 instead of -2.
                            zQRel = zQAbs - DvK0
                            If zQRel < 0.0 Then zQRel = 0.0
                        End If

                    Case QArt_Enum.waag_Fq

                        DvK0 = 0.0
                        Call GelandeHohe(HAreaObject(RI1).Is_Abs, P33.X, P33.Y, HAreaObject(RI1).Bridge, _
                                            DvK0)

                        ' Horizontal areas, and parking areas below, use their first stored height
                        ' for every segment; the ground height from GelandeHohe does not enter
                        ' these values.
                        zQRel = HAreaObject(RI1).zRel(0)
                        zQAbs = HAreaObject(RI1).zAbs(0)

                    Case QArt_Enum.senkr_Fq

                        DvK0 = 0.0
                        Call GelandeHohe(VAreaObject(RI1).Is_Abs, P33.X, P33.Y, VAreaObject(RI1).Bridge, _
                                            DvK0)
                        ' Vertical areas take their heights from the class-level fields VAreaZRel
                        ' and VAreaZ.
                        zQRel = VAreaZRel
                        zQAbs = VAreaZ

                    Case QArt_Enum.Parkplatz

                        DvK0 = 0.0
                        Call GelandeHohe(ParkObject(RI1).Is_Abs, P33.X, P33.Y, ParkObject(RI1).Bridge, _
                                            DvK0)


                        zQRel = ParkObject(RI1).zRel(0)
                        zQAbs = ParkObject(RI1).zAbs(0)

                End Select

                LP = 10.0 * Log10(sm1d)

                '---------- Beugung, Reflexion
                Call AusbreitPunktInd(QuellArt, VorGebKant, RI1, AI1, P33.X, P33.Y, zQRel, zQAbs, LP)

                InduErgebnisse(RI1)


                '--------------------------------------------
                Dim sm2dl, sm3d As Double
                Dim tel As Double
                ' Recomputes DsWert from the midpoint's 3D distance to the receiver, for the Adiv
                ' sum below; at zero distance DsWert keeps its previous value.
                If IPNr <> -1 Then
                    tel = (P33.X - IP11X) * (P33.X - IP11X) + (P33.Y - IP11Y) * (P33.Y - IP11Y)
                    sm2dl = Math.Sqrt(tel)

                    sm3d = Math.Sqrt(tel + (zQAbs - IP11hAbs) * (zQAbs - IP11hAbs))
                    If sm3d > 0.0 Then
                        DsWert = 10.9920986 + BewSchw * Log10(sm3d)
                    End If
                End If
                '###########################################################################
                Dim loga1ok, logaokD, logaokE, logaokN, LAKalk As Double
                Dim LOKalkDay, LOKalkEve, LOKalkNight As Double
                Dim OK As Integer

                ' Per octave the level is the reference value plus this source's DeltaL plus the
                ' length weighting, e.g. 90 - 40 + 6 = 56 dB. Removing a CmetDay of 2 dB gives 54
                ' dB, which adds 10^5.4 ≈ 251189 to the day sum; energies, not dB values, are
                ' summed across segments.
                For OK = 1 To 8
                    LAKalk = OktavReferenz(OK) + ErgebnisPegelIndu(RI1).DeltaL(OK) + LP

                    LOKalkDay = LAKalk - CmetDay        'ohne cmet Day

                    LOKalkEve = LAKalk - CmetEvening    'ohne cmet

                    LOKalkNight = LAKalk - CmetNight    'ohne cmet


                    LALogaInd_1Q_Okt_AlleAb_D(OK) = LALogaInd_1Q_Okt_AlleAb_D(OK) + _
                              10.0 ^ (0.1 * LOKalkDay)
                    LALogaInd_1Q_Okt_AlleAb_E(OK) = LALogaInd_1Q_Okt_AlleAb_E(OK) + _
                              10.0 ^ (0.1 * LOKalkEve)
                    LALogaInd_1Q_Okt_AlleAb_N(OK) = LALogaInd_1Q_Okt_AlleAb_N(OK) + _
                              10.0 ^ (0.1 * LOKalkNight)

                    ' For a receiver, each partial sum adds one term back to the day level before
                    ' summing the energies, so comparing it with the full sum shows the share of
                    ' barrier, air, ground, meteorology or divergence; evening and night are
                    ' handled only for Cmet.
                    If IPNr <> -1 Then
                        '---------- Addiert Logs
                        loga1ok = LOKalkDay + AbarFeld(OK)    'Abar addieren
                        AbarLoga = AbarLoga + 10.0 ^ (0.1 * loga1ok)

                        loga1ok = LOKalkDay + AatmFeld(OK)    'Aatm addieren
                        AtmLoga = AtmLoga + 10.0 ^ (0.1 * loga1ok)

                        loga1ok = LOKalkDay + AgrFeld(OK)    'Agr addieren
                        AgrLoga = AgrLoga + 10.0 ^ (0.1 * loga1ok)

                        logaokD = LOKalkDay + CmetDay    'Cmet Day addieren
                        logaokE = LOKalkEve + CmetEvening
                        logaokN = LOKalkNight + CmetNight
                        CmetDayLoga = CmetDayLoga + 10.0 ^ (0.1 * logaokD)
                        CmetEveningLoga = CmetEveningLoga + 10.0 ^ (0.1 * logaokE)
                        CmetNightLoga = CmetNightLoga + 10.0 ^ (0.1 * logaokN)

                        loga1ok = LOKalkDay + DsWert    'Adiv
                        AdivLoga = AdivLoga + 10.0 ^ (0.1 * loga1ok)

                    End If
                Next OK

                x1D = ProjStpFeld(i).x
                y1D = ProjStpFeld(i).y
            End If
        Next i
    End Sub


    Friend Sub AusbreitPunktInd(ByVal QuellArt As QArt_Enum, ByVal VorGebKant As Integer, _
            RI As Integer, AI As Integer, QuX As Double, QuY As Double, QuZRel As Double, QuZAbs As Double, _
            AbdB As Double)
        ' Computes all per-octave propagation terms from one source point to the receiver IP11 and
        ' leaves them in class-level fields: DsWert, DzFeld with its lateral and bridge fields,
        ' AatmFeld, AgrFeld, the three Cmet values, KoGl10 and DIMw0, plus the reflection and
        ' secondary-reflection sums. InitDz resets the screening fields before any screen is
        ' evaluated, and foliage is added to DzFeld only afterwards, so this call order has to be
        ' kept.
        Dim Lk0 As Double
        Dim Alpha1RW As Double
        Dim FiH0, FiK0 As Double
        Dim Ll As Double
        Dim GL10Wert As Double
        Dim Agrp As Double
        Dim loopind, HindZ As Integer
        Dim Ds3D As Double
        Dim sm2 As Double
        Dim Pk1Fl As Boolean
        Dim SSS As Integer
        Dim DKreu As Double
        Dim bauch As Integer
        Dim errordach As Boolean
        Dim i As Integer
        Dim DeltaDzTemp(8) As Double
        Dim DeltaDw As Double
        Dim SchnittX, SchnittY, SchnittZ As Double
        Dim kvadrzahl, kvadrticf As Integer
        Dim Dw As Double
        Dim DFlag As Boolean
        Dim tel, sm2dl As Double
        Dim StahleU As Boolean
        Dim DvO As Double
        Dim SeitR As Boolean = False



        Ds3D = -1.0
        ' tel is the squared horizontal distance; sm2 is the horizontal and sm2dl the 3D distance.
        ' E.g. dx 30 and dy 40 give sm2 = 50, and with a 120 m height difference sm2dl = 130.
        tel = (QuX - IP11X) * (QuX - IP11X) + (QuY - IP11Y) * (QuY - IP11Y)
        sm2 = Math.Sqrt(tel)
        sm2dl = Math.Sqrt(tel + (QuZAbs - IP11hAbs) * (QuZAbs - IP11hAbs))

        ' Ground factors come from BestimmeG only when GValidFlag is set; otherwise all three take
        ' Setup.DefaultG.
        If GValidFlag Then
            Call BestimmeG(QuX, QuY, QuZRel, IP11X, IP11Y, IP11hRel, sm2, Lk0, FiK0, FiH0) ' g Wert
        Else
            Lk0 = Setup.DefaultG
            FiK0 = Setup.DefaultG
            FiH0 = Setup.DefaultG
        End If

        ' At zero 3D distance DsWert is left as it was.
        If sm2dl > 0.0 Then
            DsWert = 10.9920986 + BewSchw * Log10(sm2dl)
        End If


        Call VoxelAbschirm(IP11X, IP11Y, QuX, QuY)

        Call InitDz()

        ' tw stays -1 and SSS stays 0 unless bridges exist, so without bridges no bridge screening
        ' runs and the GL10 ground path depends only on Setup.GL10Flag.
        Dim tw As Integer = -1

        If BridgeAnzahl > 0 Then
            Select Case QuellArt
                Case QArt_Enum.PQ, QArt_Enum.Pq_über_Dach, QArt_Enum.PQ_vor_Geb
                    tw = PointObject(RI).Bridge
                    SSS = PointObject(RI).EMITYPE
                Case QArt_Enum.Linie
                    tw = LineObject(RI).Bridge(AI)
                    SSS = LineObject(RI).EMITYPE

                Case QArt_Enum.waag_Fq
                    tw = HAreaObject(RI).Bridge
                    SSS = HAreaObject(RI).EMITYPE

                Case QArt_Enum.senkr_Fq
                    tw = VAreaObject(RI).Bridge
                    SSS = VAreaObject(RI).EMITYPE

                Case QArt_Enum.Parkplatz
                    tw = ParkObject(RI).Bridge
                    SSS = ParkObject(RI).EMITYPE

            End Select
        End If

        ' Screening is evaluated only when AbschKFeld(0) is above zero; otherwise DzFeld stays as
        ' InitDz left it.
        If AbschKFeld(0) > 0 Then


            '--------------
            Call SuchSchirme(False, 0, True, sm2, QuX, QuY, QuZAbs, _
                                IP11X, IP11Y, IP11hAbs, DFlag, loopind, DKreu, HindZ, SchnittX, SchnittY, SchnittZ, DeltaDw, kvadrzahl)

            '--------------
            If BridgeAnzahl > 0 And tw > -1 Then

                ' SuchSchirme has filled HindernisDB up to index loopind and returned one
                ' candidate obstacle (HindZ, DKreu, intersection point, DeltaDw). For a source on
                ' a bridge, errordach selects either DachAbschirm, which writes DzBrFeld, or the
                ' TribWandAbschirm and BruckeAbschirm path.
                Call SchirmtDach_nachoben(tw, sm2, QuX, QuY, QuZAbs, _
                        IP11X, IP11Y, IP11hAbs, errordach)

                If errordach Then

                    Call DachAbschirm(False, tw, sm2, sm2dl, QuX, QuY, QuZAbs, _
                            IP11X, IP11Y, IP11hAbs, DzBrFeld, DFlag, StahleU)

                Else

                    Call TribWandAbschirm(tw, sm2, QuX, QuY, QuZAbs, IP11X, IP11Y, _
                     IP11hAbs, DFlag, StahleU, errordach)
                    If (StahleU = False) Then
                        Call BruckeAbschirm(False, tw, sm2, sm2dl, QuX, QuY, QuZAbs, _
                         IP11X, IP11Y, IP11hAbs, Pk1Fl)

                        ' Only when BruckeAbschirm sets Pk1Fl and SuchSchirme reported a candidate
                        ' is that candidate appended as one more HindernisDB entry, keyed by
                        ' DKreu.
                        If Pk1Fl Then
                            If HindZ > -1 Then
                                loopind = loopind + 1
                                HindernisDBSm(loopind) = DKreu
                                HindernisDB(loopind).KIndex = HindZ
                                HindernisDB(loopind).schnittx = SchnittX
                                HindernisDB(loopind).schnitty = SchnittY
                                HindernisDB(loopind).Schnittz = SchnittZ
                                HindernisDB(loopind).HHin = DeltaDw
                            End If
                        End If
                    End If
                End If
            End If

            'Kleinster ZielWert --> Sort Hindernisdatenbank
            If loopind > -1 Then
                ' Sorts the first loopind+1 entries of HindernisDB in ascending order of the keys
                ' in HindernisDBSm, keeping both arrays aligned before they are passed on with
                ' loopind.
                System.Array.Sort(HindernisDBSm, HindernisDB, 0, loopind + 1)

                ' With kvadrzahl > 0, the path over the top is evaluated band by band for bands
                ' 1..kvadrzahl, each call writing into DeltaDzTemp; higher bands skip the calls
                ' but still copy their DeltaDzTemp entry into DzFeld, and Ds3D ends as the last
                ' Dw. When SeitR is set, both side fields of that band become 50.
                If kvadrzahl > 0 Then
                    For kvadrticf = 1 To 8
                        If (Not (kvadrticf >= (kvadrzahl + 1))) Then
                            Call UmwegUber(DFlag, sm2dl, QuZAbs, IP11hAbs, sm2, loopind, SeitR, Ll, _
                                            GL10Wert, Agrp, Dw, kvadrticf)
                            If SeitR Then
                                DzUmRFeld(kvadrticf) = 50.0
                                DzUmLFeld(kvadrticf) = 50.0
                            End If
                            Call InduDzUber(kvadrticf, kvadrticf, DFlag, StahleU, loopind, sm2dl, Ll, _
                             GL10Wert, Agrp, Dw, DeltaDzTemp)
                        End If
                        Ds3D = Dw
                        DzFeld(kvadrticf) = DeltaDzTemp(kvadrticf)
                    Next kvadrticf

                Else
                    ' Otherwise a single call covers bands 1 to 8 directly in DzFeld; when SeitR
                    ' is set, InitDz resets the fields first.
                    Call UmwegUber(DFlag, sm2dl, QuZAbs, IP11hAbs, sm2, loopind, SeitR, Ll, _
                                   GL10Wert, Agrp, Dw, 0)
                    If SeitR Then
                        Call InitDz()
                    End If

                    Call InduDzUber(1, 8, DFlag, StahleU, loopind, sm2dl, Ll, _
                                    GL10Wert, Agrp, Dw, DzFeld)
                End If
                ' Lateral diffraction is added only with DFlag off, SeitBeug on, errordach and
                ' SeitR off, and the 3D distance below Setup.Lateral_Diffraction_Radius.
                If (DFlag = False) And (SeitBeug = True) And (errordach = False) And (SeitR = False) _
                                     And sm2dl < Setup.Lateral_Diffraction_Radius Then

                    Call SeitDzKalk(loopind, BewSchw, sm2, QuX, QuY, QuZAbs, _
                          IP11X, IP11Y, IP11hAbs, DzUmRFeld, DzUmLFeld)

                End If
                ' A value of 1.0 in element 0 of DzUmLFeld triggers a reset through InitDzSeit.
                If DzUmLFeld(0) = 1.0 Then Call InitDzSeit()
            End If
        End If

        ' Air absorption comes from the 3D distance. Ground attenuation then uses the GL10 routine
        ' when Setup.GL10Flag is 1 or SSS is 1; otherwise AgrKalk uses the ground factors from
        ' above.
        Call AatmKalk(sm2dl)

        'Boden und Meterologischer Term
        If (Setup.GL10Flag = 1) Or (SSS = 1) Then
            Call AgrKalkGL10(QuX, QuY, QuZAbs, sm2, sm2dl, AgrFeld)
        Else
            Call AgrKalk(QuZRel, FiK0, FiH0, Lk0, IP11hRel, sm2, AgrFeld)
        End If

        Dim PRefV, PQuell As Geometrie.Vector_3D
        Dim QuelldeltaAlfa As Double

        ' Winkel für Cmet
        PRefV.X = 0.0                                        'Bezugsvektor definieren Y-Pfeil
        ' Bearing for the meteorological correction: the angle between +Y and the horizontal
        ' direction from receiver to source, turned into 2π minus that angle when the source lies
        ' at negative X. E.g. a source due east gives 90°, due west 270°. A source straight above
        ' the receiver keeps Alpha1RW at 0, and exactly 360 wraps to 0.
        PRefV.Y = 1.0
        PRefV.Z = 0.0
        PQuell.X = QuX - IP11X
        PQuell.Y = QuY - IP11Y
        PQuell.Z = 0.0
        If (PQuell.X <> 0.0) Or (PQuell.Y <> 0.0) Then
            Alpha1RW = Geometrie.Vector3Angle(PRefV, PQuell)
        End If
        If PQuell.X < 0.0 Then
            Alpha1RW = 2.0 * PI - Alpha1RW
        End If
        QuelldeltaAlfa = Geometrie.Degrees(Alpha1RW)
        If QuelldeltaAlfa >= 360.0 Then QuelldeltaAlfa = 0.0

        Call CmetKalk(QuelldeltaAlfa, sm2, QuZRel, IP11hRel, _
                    CmetDay, CmetEvening, CmetNight)

        Dim p0g As Double

        p0g = 0.0
        ' KoGl10 is DOmega's result only on the GL10 path and 0 otherwise; InduErgebnisse adds it
        ' to every band.
        If (Setup.GL10Flag = 1) Or (SSS = 1) Then
            Call DOmega(sm2, QuZRel, IP11hRel, p0g)
        End If

        KoGl10 = p0g


        DIMw0 = 0.0
        ' Directivity DIMw0 is computed only for the three point source types; all other types
        ' keep 0.
        If (QuellArt = QArt_Enum.PQ) Or (QuellArt = QArt_Enum.Pq_über_Dach) Or (QuellArt = QArt_Enum.PQ_vor_Geb) Then
            Call Richtwirkung(QuX, QuY, RI, DIMw0)
        End If
        'Save Zwischenergebn
        DvO = DIMw0

        ' Reflections run only when Setup.RefZahl > 0; 3D surface reflectors get an extra pass
        ' when any exist.
        If (Setup.RefZahl > 0) Then
            Call Reflexion(LArt_Enum.Indu, QuellArt, SSS, False, tw, RI, AI, VorGebKant, _
                                0.0, 0.0, 0.0, 0.0, QuX, QuY, QuZRel, QuZAbs, _
                                IP11X, IP11Y, IP11hRel, IP11hAbs, _
                                AbdB, sm2)

            'Flächenreflektor
            If Reflector3DAnzahl > 0 Then
                Call ReflexionAn3DRef(LArt_Enum.Indu, QuellArt, SSS, False, tw, RI, AI, _
                             VorGebKant, _
                                    0.0, 0.0, 0.0, 0.0, QuX, QuY, QuZRel, QuZAbs, _
                                    IP11X, IP11Y, IP11hRel, IP11hAbs, _
                                    AbdB, sm2)

            End If
        End If

        ' Foliage attenuation is added band by band onto DzFeld, so in InduErgebnisse it counts as
        ' part of Abar and shares the 25 dB cap.
        If FoliageAnzahl > 0 Then
            Call BewuchsKalk(LArt_Enum.Indu, sm2dl, sm2, QuX, QuY, QuZAbs, _
                           IP11X, IP11Y, IP11hAbs, BewuchsFeld)
            For bauch = 1 To 8
                DzFeld(bauch) = DzFeld(bauch) + BewuchsFeld(bauch)
            Next bauch
        End If

        If SekRef Then
            Dim lqR As Integer

            ' For secondary reflections of orders 2..RefZahl, the LogaMR arrays are recreated
            ' empty for each order, SekReflex_1 fills them, and the results are added to the
            ' LogaRInd totals per band.
            For lqR = 2 To Setup.RefZahl

                ReDim LogaMRInd_1Q_Okt_AlleAb_D(8)  'Summe log. Sekundärreflex
                ReDim LogaMRInd_1Q_Okt_AlleAb_E(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_N(8)
                SekReflex_1(QuellArt, SSS, lqR, RI, AI, QuX, QuY, QuZRel, QuZAbs, IP11X, IP11Y, IP11hRel, IP11hAbs, _
                                     AbdB, sm2, sm2dl)

                For i = 1 To 8
                    LogaRInd_1Q_Okt_AlleAb_D(i) = LogaRInd_1Q_Okt_AlleAb_D(i) + LogaMRInd_1Q_Okt_AlleAb_D(i)
                    LogaRInd_1Q_Okt_AlleAb_E(i) = LogaRInd_1Q_Okt_AlleAb_E(i) + LogaMRInd_1Q_Okt_AlleAb_E(i)
                    LogaRInd_1Q_Okt_AlleAb_N(i) = LogaRInd_1Q_Okt_AlleAb_N(i) + LogaMRInd_1Q_Okt_AlleAb_N(i)
                Next i

            Next lqR

        End If

    End Sub
    Friend Sub InduErgebnisse(RI As Integer)
        ' Turns the fields left by AusbreitPunktInd into ErgebnisPegelIndu(RI).DeltaL per octave:
        ' the divergence and directivity part, minus barrier, ground and air attenuation, plus
        ' KoGl10.
        Dim bauch As Integer
        Dim DzMn As Double = 0.0
        Dim DLGesa As Double
        Dim PreisStd As Double

        ' Band-independent part, e.g. DsWert 50 and DIMw0 3 give -47.
        DzMn = -DsWert + DIMw0

        For bauch = 1 To 8

            ' A positive Agr is subtracted from DzFeld to give Abar; a zero or negative Agr leaves
            ' DzFeld unchanged.
            If AgrFeld(bauch) > 0.0 Then
                AbarFeld(bauch) = (DzFeld(bauch) - AgrFeld(bauch))
            Else
                AbarFeld(bauch) = DzFeld(bauch)

            End If

            ' With lateral diffraction, the over-top, right and left paths (plus the bridge path
            ' when DzBrFeld > 0) are combined energetically. E.g. Abar 10, right 15 and left 15
            ' give 0.1 + 0.0316 + 0.0316 = 0.163, so -10·log10 yields 7.87 dB. A non-positive Abar
            ' is left out of the bridge combination, and the result is clamped at 0.
            If SeitBeug = True Then
                If DzBrFeld(bauch) > 0.0 Then
                    If AbarFeld(bauch) > 0.0 Then
                        PreisStd = -10.0 * Log10(10.0 ^ (-0.1 * AbarFeld(bauch)) + 10.0 ^ (-0.1 * DzUmRFeld(bauch)) _
                                               + 10.0 ^ (-0.1 * DzUmLFeld(bauch)) + 10.0 ^ (-0.1 * DzBrFeld(bauch)))
                    Else
                        PreisStd = -10.0 * Log10(10.0 ^ (-0.1 * DzUmRFeld(bauch)) _
                                                + 10.0 ^ (-0.1 * DzUmLFeld(bauch)) + 10.0 ^ (-0.1 * DzBrFeld(bauch)))
                    End If
                Else
                    PreisStd = -10.0 * Log10(10.0 ^ (-0.1 * AbarFeld(bauch)) + 10.0 ^ (-0.1 * DzUmRFeld(bauch)) + 10.0 ^ (-0.1 * DzUmLFeld(bauch)))
                End If
                AbarFeld(bauch) = PreisStd
                If AbarFeld(bauch) < 0.0 Then AbarFeld(bauch) = 0.0
            End If

            ' A larger value from DzRef3DFeld replaces Abar; the result is then capped at 25 dB.
            If DzRef3DFeld(bauch) > AbarFeld(bauch) Then
                AbarFeld(bauch) = DzRef3DFeld(bauch)
            End If

            If AbarFeld(bauch) > 25.0 Then AbarFeld(bauch) = 25.0
            ' Example: DzMn -47, Abar 7.87, Agr 2, Aatm 0.5 and KoGl10 0 give DeltaL = -57.37 dB
            ' for that band.
            DLGesa = DzMn - AbarFeld(bauch) - AgrFeld(bauch) - AatmFeld(bauch) + KoGl10
            'Immissionsanteil
            ErgebnisPegelIndu(RI).DeltaL(bauch) = DLGesa

        Next bauch

    End Sub

    Friend Sub AbarPlusSeit(ByVal MehrfachBeug As Integer, ByVal AbarUber As Double, ByVal DzUmR As Double, ByVal DzUmL As Double, _
                        ByRef AbarGes As Double)

        ' AbarGes returns AbarUber unchanged up to 4.7 dB; above that it becomes the energetic
        ' combination with the right and left lateral values, e.g. 10, 15 and 15 give about 7.87
        ' dB.
        AbarGes = AbarUber
        If AbarUber > 4.7 Then 'Wert festgelegt, da sonst Unterdrückungen auftreten
            AbarGes = -10.0 * Log10(10.0 ^ (-0.1 * AbarUber) + 10.0 ^ (-0.1 * DzUmR) + 10.0 ^ (-0.1 * DzUmL))

        End If
    End Sub

    Friend Sub Kriterium05(AbschL1 As Double, Stx1 As Double, Sty1 As Double, _
         Stx2 As Double, Sty2 As Double, _
         ByRef Proj05Index11 As Integer, ByRef Proj05Index22 As Integer)


        ' Builds subdivision points for the segment from Stx1/Sty1 to Stx2/Sty2 when the segment
        ' is long compared with its distance to the receiver IP11. Starting at the receiver's foot
        ' point on the segment, it walks toward each end, storing points in Proj05StpFeld1 (toward
        ' end 1) and Proj05StpFeld2 (toward end 2) with the counts returned in the two ByRef
        ' indices. Teil05Flag is set when subdivision took place.
        Dim Parts As Integer

        Dim sm2D As Double
        Dim Dx1, Dy1, Dx2, Dy2, DAbst As Double
        Dim Glb As Boolean
        Dim DIx, Abst1 As Double
        Dim Punkt5 As Geometrie.Coord
        '______________________________________________________________________

        Try
            ' Counts start at 0 on every call, so earlier contents of both point arrays are
            ' overwritten, not extended.
            Proj05Index11 = 0 'reset leeren
            Proj05Index22 = 0

            '2D sm
            Dim Seg11, Seg22 As Geometrie.Coord
            Seg11.X = Stx1
            Seg11.Y = Sty1

            Seg22.X = Stx2
            Seg22.Y = Sty2


            ' Distance from the receiver to the segment, floored at 0.5 before the step Abst1 =
            ' Krit05Fakt·sm2D is formed. E.g. with a factor of 0.1 and a distance of 10 m, any
            ' segment longer than 1 m is split.
            sm2D = Geometrie.DistToSegmentN(IP11X, IP11Y, Seg11.X, Seg11.Y, Seg22.X, Seg22.Y)

            '_______________________
            If sm2D < 0.5 Then sm2D = 0.5
            Abst1 = Krit05Fakt * sm2D
            If AbschL1 > Abst1 Then

                'Temp IP11 to ProjectPointOnLine

                Dim IPTemp11 As Geometrie.Coord
                IPTemp11.X = IP11X
                IPTemp11.Y = IP11Y

                ' Punkt5 is the point of the segment closest to the receiver; if it coincides with
                ' an end, that side produces no points.
                Call Geometrie.FindClosestPointOnLineSegment(IPTemp11, Seg11, Seg22, Punkt5)

                If Punkt5.X <> Stx1 Or Punkt5.Y <> Sty1 Then

                    'ProjectPoint1

                    Proj05StpFeld1(Proj05Index11).x = Punkt5.X
                    Proj05StpFeld1(Proj05Index11).y = Punkt5.Y
                    Proj05Index11 = Proj05Index11 + 1

                    DAbst = Geometrie.Dist(Punkt5.X, Punkt5.Y, Seg11.X, Seg11.Y)

                    DIx = Abst1
                    ' The first point lies Abst1 from the foot point toward end 1, and each
                    ' further step is Krit05Fakt times that point's distance to the receiver (at
                    ' least 1 m), so spacing grows away from the receiver. With factor 0.1 and 10
                    ' m distance, offsets run 1, about 2.005, and so on. A point is stored only
                    ' while its offset is within DAbst, and the end point is appended afterwards;
                    ' sides of 1 m or less get only the foot and end points.
                    If DAbst > 1.0 Then
                        Parts = Geometrie.KoordInAbstand(DIx, Punkt5.X, Punkt5.Y, Seg11.X, Seg11.Y, Dx1, Dy1, Glb)
                        Do While DIx <= DAbst
                            Parts = Geometrie.KoordInAbstand(DIx, Punkt5.X, Punkt5.Y, Seg11.X, Seg11.Y, Dx1, Dy1, Glb)
                            sm2D = Geometrie.Dist(IP11X, IP11Y, Dx1, Dy1)
                            If sm2D < 1.0 Then sm2D = 1.0
                            DIx = DIx + Krit05Fakt * sm2D
                            Proj05StpFeld1(Proj05Index11).x = Dx1
                            Proj05StpFeld1(Proj05Index11).y = Dy1
                            Proj05Index11 = Proj05Index11 + 1
                        Loop

                    End If


                    Proj05StpFeld1(Proj05Index11).x = Stx1
                    Proj05StpFeld1(Proj05Index11).y = Sty1
                    Proj05Index11 = Proj05Index11 + 1
                End If

                If Punkt5.X <> Stx2 Or Punkt5.Y <> Sty2 Then ' punkt nicht gleich schirm K

                    Proj05StpFeld2(Proj05Index22).x = Punkt5.X
                    Proj05StpFeld2(Proj05Index22).y = Punkt5.Y
                    Proj05Index22 = Proj05Index22 + 1

                    DAbst = Geometrie.Dist(Punkt5.X, Punkt5.Y, Seg22.X, Seg22.Y)

                    DIx = Abst1
                    ' Same walk toward end 2, filling Proj05StpFeld2.
                    If DAbst > 1.0 Then
                        Parts = Geometrie.KoordInAbstand(DIx, Punkt5.X, Punkt5.Y, Seg22.X, Seg22.Y, Dx2, Dy2, Glb)
                        Do While DIx <= DAbst
                            Parts = Geometrie.KoordInAbstand(DIx, Punkt5.X, Punkt5.Y, Seg22.X, Seg22.Y, Dx2, Dy2, Glb)
                            sm2D = Geometrie.Dist(IP11X, IP11Y, Dx2, Dy2)
                            If sm2D < 1.0 Then sm2D = 1.0
                            DIx = DIx + Krit05Fakt * sm2D
                            Proj05StpFeld2(Proj05Index22).x = Dx2
                            Proj05StpFeld2(Proj05Index22).y = Dy2
                            Proj05Index22 = Proj05Index22 + 1
                        Loop

                    End If

                    Proj05StpFeld2(Proj05Index22).x = Stx2
                    Proj05StpFeld2(Proj05Index22).y = Sty2
                    Proj05Index22 = Proj05Index22 + 1
                End If
                ' Set only when subdivision took place. Any exception ends the method silently,
                ' leaving the counts where they had reached and, if it occurs before this line,
                ' Teil05Flag unchanged.
                Teil05Flag = True
            End If

        Catch ex As Exception

        End Try

    End Sub

End Class
