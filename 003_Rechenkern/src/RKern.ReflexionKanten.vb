' Adds the level contributions of first-order reflected paths from one source point to one
' receiver point into per-octave energy sums held by RKern. For industrial sources in a bridge
' object whose deck lies above the source, it first traces a path with the source height mirrored
' about the deck. It then mirrors the source at each reflecting edge from Mach_ReflexKFeld and
' intersects the mirror-to-receiver line with the edge. Edges that pass the distance and height
' tests are screened on both legs via VoxelAbschirm and SuchSchirme, and per-kind screening,
' ground and angle terms are summed. KantenStrahlIDRef and StrahlIDRef let each edge count once
' per call.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Linq

Partial Public Class RKern


    'Unterprogramme zur Berechnung der Y-tes Reflexion
    '**************************************************
    Friend Sub Reflexion(ByVal LarmArt As LArt_Enum,
                         ByVal QuellArt As QArt_Enum,
                         ByVal EMITyp As Integer,
                         ByVal AeroFlag As Boolean,
                         ByVal BruckeID As Integer,
                         ByVal RI As Integer,
                         ByVal AI As Integer,
                         ByVal VorGebKant As Integer,
                         ByVal Qu11X_A As Double,
                         ByVal Qu11Y_A As Double,
                         ByVal Qu11X_E As Double,
                         ByVal Qu11Y_E As Double,
                         ByVal Qu11X_1 As Double,
                         ByVal Qu11Y_1 As Double,
                         ByVal Qu11h_Rel As Double,
                         ByVal Qu11h_Abs As Double,
                         ByVal IP11X_1 As Double,
                         ByVal IP11Y_1 As Double,
                         ByVal IP11h_1Rel As Double,
                         ByVal IP11h_1Abs As Double,
                         ByVal AbdB As Double,
                         ByVal sm2D As Double)


        ' Set by KoordInAbstand1 to a point 0.2 beyond the bridge-edge crossing, measured from the
        ' source. The first screen search on the bridge path ends there, so a screen standing
        ' right at the crossing is still found.
        Dim Qu11X_1AbschirmindRefl As Double
        Dim Qu11Y_1AbschirmindRefl As Double

        ' Working copies of the source heights. The height tests, ray heights and distances
        ' further down read these copies rather than the parameters.
        Dim Qu11h_AbsDz As Double
        Dim Qu11h_RelDz As Double

        Dim uL, tL, abWinkG, AbdBQ As Double

        Dim HindernisExist As Boolean = False

        Dim z1Abs, hmin As Double

        Dim AnzRefl As Integer
        Dim anzRef_str, anzRef_strCmin As Integer

        ' Spreading term of the bridge path: a fixed offset plus BewSchw times log10 of the 3D
        ' length uL. For uL = 100 the log factor is 2, so the term is the offset plus 2·BewSchw.
        Dim sm2DBMin As Double
        ' Energy weight of a path. The bridge path sets it to 1. Each edge takes InterpolVonBis of
        ' its receiver-side distance, and a weight of 0 drops the edge before any screening work.
        Dim ringV As Double

        'Reflexion an den Kanten
        Dim k, ReflKante As Integer
        Dim KantenSchnitt As Boolean
        Dim AbArx, AbAry As Double
        ' abst_IP_Spiegel is the horizontal distance from the receiver to the mirror point. ref_ab
        ' and ab_refxy_ip are the horizontal legs from the source and from the receiver to the
        ' reflection point, so their sum is the unfolded horizontal path.
        Dim abst_IP_Spiegel, ref_ab, ab_refxy_ip As Double
        Dim hdiff, h1, h1Korr As Double
        ' Indices into HindernisDB of the obstacles that bracket the reflection point along the
        ' unfolded path, found by the distance searches below. -1 means none, and the source or
        ' the receiver then stands in as the neighbour.
        Dim sm2DMin, sm2DPlu As Integer
        ' thoehe is the height of the straight source–receiver ray at the reflection point.
        ' ReflMinDis is the horizontal leg from the lower of the two ends, over which that height
        ' is interpolated.
        Dim hStrahlBasis, ReflMinDis, thoehe, ReflRelHoeheGuenXK As Double
        Dim hreflKAbs11, hRefl_bis_Qu, cmin1gesamtw As Double
        Dim HindZaehl_Bruecke As Integer
        Dim vtrA, vtrE, vtrO As Geometrie.Vector_3D
        Dim reflNeigung As Double
        ' HindernisQ and HindernisIP report obstacles on the source leg and the receiver leg.
        ' HindernisFlag is set from them only when both legs report one.
        Dim HindernisFlag, HindernisQ, HindernisIP As Boolean
        Dim test_brueck, test_dachabschirm As Boolean
        Dim sm2D_minus, sm2D_plus, zaehl_refl As Double
        Dim hElement, hElement2, hElSumme, hElSumme2 As Double
        Dim WF1_N5, WF1_N6, cmin1 As Double
        Dim RufA, Rufe, RufB As Double
        Dim RAqBk, RAqBz, RAeBk, RAeBz, RAqBa, RaqB, RaeBa, RaeB As Double
        Dim HoeheUmwegFeld, HDzUmwegFeld As Double
        Dim Dz As Double
        Dim cRel As Double
        Dim lr_temp As Integer
        Dim st_refl, en_refl_oben As Geometrie.Coord
        Dim DTS_Immi_refl_w As Double
        Dim w1cmin, w1cmin_Local, winkelGrad As Double
        ' bbs is the edge height h1 scaled by the cosine of half the angle seen at the reflection
        ' point. bbs_Cmet_0_pkt02 derives from it and decides which octaves the edge may reflect.
        Dim bbs, bbs_Cmet_0_pkt02, dist_Refl3D, dz_uber As Double
        ' iHG and the GDi/direkt counters are cell counts returned by GCalc. They weight the
        ' averages of ground factors from neighbouring stretches.
        Dim iHG, Direkt_iHG, direkt_iHWith, GDi1, GDi2 As Integer
        Dim distDirekt, distDirektIP, FeldAbstdG As Double
        Dim SchnittpunktAuBFlag1, SchnittpunktAuBFlag2, SchnittpunktAuBFlag3 As Boolean
        Dim kG210degax, kG210degay, kG210degbx, kG210degby, DiGAbAq, DiGAbAe As Double
        Dim Gw, GTer, GTer_WB, GWand, GDirektRef, GFeldAbschn2 As Double
        Dim Cmin_WLe, Cmet_E_WLe, Cmet_N_WLe As Double
        Dim Cmin_Qu, Cmet_E_Qu, Cmet_N_Qu As Double
        Dim Cmin_IP, Cmet_E_IP, Cmet_N_IP As Double
        Dim Cmet_W_WLe, Cmet_S_WLe As Double
        Dim DOmgeFeld, DOmgeF As Double
        Dim alpha, DIMwRefl, Cmins As Double
        Dim DifferenzD, DifferenzE, DifferenzN As Double
        Dim StrBFaktor As Double
        Dim ReflCmin As Integer
        Dim HK1, HK2, HKFeldmittel, CminRange, AbsDiff As Double
        Dim GesamtpegelD, RwStreuD, RwStreuE, RwStreuN As Double
        ' Octave arrays filled by AusbreitStrasseNMPB. Slots 1 to 8 line up with the octave loops
        ' elsewhere, but the NMPB summation reads only slots 2 to 7.
        Dim PegelFeldD(8) As Double
        Dim AbschirmFeldD(8) As Double
        Dim PegelFeldWB(8) As Double
        Dim AbschirmFeldWB(8) As Double
        Dim ReflekPegDWirkt, reflekPegelFeldD, reflekPegelFeldWB As Double
        Dim SpiegelA_X, SpiegelA_Y, SpiegelE_X, SpiegelE_Y As Double
        Dim GLx, GLy As Double

        ' Heights are copied once, so every later distance and interpolation uses the same source
        ' height as the shielding searches.
        Qu11h_AbsDz = Qu11h_Abs
        Qu11h_RelDz = Qu11h_Rel

        ' Resets the reflection screening state before the bridge path. The same call runs again
        ' for each edge further down, so no edge starts from values left by an earlier one.
        Call InitRefDz()


        ' -1 marks "no obstacle entries yet". Counts here are last indices, so entries run from 0
        ' to the value and a sort covers value + 1 elements.
        AnzRefl = -1
        anzRef_str = -1
        anzRef_strCmin = -1



        '--------------------------------------
        '1. Die Punktquelle wird schräg ueber das Zwischengebiet reflektiert
        '--------------------------------------


        Dim Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, XAbschnAngrTest, YAbschnAngrTest As Double
        Dim distanz_range, distanz_Fehler As Double
        Dim i_start_transf As Integer
        Dim werteInters As Boolean
        Dim Qu11_ZgebX, Qu11_ZgebH As Double
        Dim Varx_Qu11Rel_UZRef As Double
        Dim SpiegelHeigth As Double
        Dim anzRef_transfer As Integer

        ' The bridge path runs only for industrial sources that have a bridge object, and only
        ' when the deck's first height is above the source. Road and rail sources go straight to
        ' the edge loop.
        If LarmArt = LArt_Enum.Indu AndAlso BruckeID > -1 Then

            If BridgeObject(BruckeID).zAbs(0) > Qu11h_AbsDz Then

                Dim QUzRel_temp, QUzAbs_temp As Double
                Dim anz_stp_temp As Integer

                QUzRel_temp = BridgeObject(BruckeID).zRel(0)
                QUzAbs_temp = BridgeObject(BruckeID).zAbs(0)
                anz_stp_temp = BridgeObject(BruckeID).StpZahl

                Dim schnitt_t As Boolean

                ' This holds whenever the outer test passed, since the deck being above the source
                ' implies the source is at or below it.
                If Qu11h_AbsDz <= QUzAbs_temp Then

                    ' Only the height is mirrored on this path. The horizontal source position
                    ' stays at the real source, and the relative height used for ground effect is
                    ' taken from the deck.
                    Varx_Qu11X_UZRef = Qu11X_1 'Qu11.X
                    Varx_Qu11Y_UZRef = Qu11Y_1 'Qu11.Y

                    Varx_Qu11Rel_UZRef = BridgeObject(BruckeID).zRel(0)

                    Qu11_ZgebH = QUzAbs_temp

                    ' Places the source as far above the deck as it lies below it. Example: source
                    ' at 2 m and deck at 5 m give 2 + 2·(5 − 2) = 8 m.
                    SpiegelHeigth = Qu11h_AbsDz + (2 * (BridgeObject(BruckeID).zAbs(0) - Qu11h_AbsDz))

                    schnitt_t = False


                    ' Walks the deck outline as consecutive point pairs. StpZahl points give
                    ' StpZahl − 1 segments, and an outline with fewer than two points gives no
                    ' segments, so nothing is added.
                    For iQuZgeb_Ref As Integer = 0 To anz_stp_temp - 2

                        'Für jedes Segment des Zwischengebietes
                        P11.X = BridgeObject(BruckeID).x1(iQuZgeb_Ref)
                        P11.Y = BridgeObject(BruckeID).y1(iQuZgeb_Ref)
                        P22.X = BridgeObject(BruckeID).x1(iQuZgeb_Ref + 1)
                        P22.Y = BridgeObject(BruckeID).y1(iQuZgeb_Ref + 1)

                        ' The horizontal source–receiver segment must cross a deck segment.
                        ' XAbschnAngrTest/YAbschnAngrTest receive the crossing point used for the
                        ' height test and the screening limit.
                        If Geometrie.SegmentsIntersect(Varx_Qu11X_UZRef,
                                          Varx_Qu11Y_UZRef,
                                          IP11X_1,
                                          IP11Y_1,
                                          P11.X,
                                          P11.Y,
                                          P22.X,
                                          P22.Y, XAbschnAngrTest, YAbschnAngrTest) Then


                            'bestimmung der entfernung xa, xsp in zgeb
                            'ohne hoehenunterschied in zgeb
                            distanz_range = Geometrie.Dist(Qu11X_1, Qu11Y_1, XAbschnAngrTest, YAbschnAngrTest)
                            ' distanz_range is the horizontal distance from the source to the
                            ' crossing and distanz_Fehler the full horizontal source–receiver
                            ' distance. uL is the 3D length from the mirrored height to the
                            ' receiver.
                            distanz_Fehler = Geometrie.Dist(Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, IP11X_1, IP11Y_1)
                            uL = Geometrie.Dist3D(Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, SpiegelHeigth, IP11X_1, IP11Y_1, IP11h_1Abs)

                            'neue quellhöhe in zgeb ermitteln
                            Geometrie.hAufLinie_inAbst(distanz_range, distanz_Fehler, SpiegelHeigth, IP11h_1Abs, Qu11_ZgebX)
                            ' The path counts only if the line from mirrored height to receiver
                            ' height is below the deck where it crosses the outline. The first
                            ' such crossing ends the search. If no crossing qualifies, schnitt_t
                            ' stays False and the bridge path adds nothing.
                            If Qu11_ZgebX < QUzAbs_temp Then

                                schnitt_t = True

                                Exit For

                            End If
                        End If
                    Next iQuZgeb_Ref


                    ' From here the bridge path is evaluated once, using the crossing and the
                    ' distances from the last loop pass.
                    If schnitt_t = True Then


                        ' Same spreading form as dz_uber further down, applied to the 3D length of
                        ' the mirrored path.
                        sm2DBMin = 10.9920986 + (BewSchw * Math.Log10(uL))

                        ' Without valid ground data all three ground factors fall back to
                        ' Setup.DefaultG, so AgrKalk still receives defined values.
                        If GValidFlag = True Then
                            Call BestimmeG(Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, Varx_Qu11Rel_UZRef, IP11X_1, IP11Y_1, IP11h_1Rel, distanz_Fehler, _
                                GTer, Gw, GTer_WB)
                        Else
                            GTer = Setup.DefaultG
                            Gw = Setup.DefaultG
                            GTer_WB = Setup.DefaultG
                        End If

                        ' Either GL10Flag or emission type 1 selects the AgrKalkGL10 form, which
                        ' takes positions and the 3D length. Otherwise AgrKalk uses the three
                        ' ground factors. Both fill AgrRFeld per octave.
                        If Setup.GL10Flag = 1 Or EMITyp = 1 Then
                            'Beim Remissionswert braucht kein 3D DZ und keine anderen Nebenrechnungen ausser Agr zu r
                            Call AgrKalkGL10(Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef,
                                            Varx_Qu11Rel_UZRef, distanz_Fehler, uL, AgrRFeld)
                        Else
                            Call AgrKalk(Qu11h_RelDz, Gw, GTer_WB, GTer, IP11h_1Rel, distanz_Fehler, AgrRFeld)
                        End If

                        ' VoxelAbschirm collects candidate screens along the source-to-crossing
                        ' stretch before SuchSchirme reads them. KoordInAbstand1 then supplies the
                        ' end point just past the crossing.
                        Call VoxelAbschirm(Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, XAbschnAngrTest, YAbschnAngrTest)

                        'berechnet abstand vom quellaufpunkt bis zum ersten segmentknick eines hindernisses in richtung des immisionspunktes
                        'distanzbereich xa bis xplot bzw winkel alpha1 (qa-qe)
                        i_start_transf = Geometrie.KoordInAbstand1(distanz_range + 0.2, Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, XAbschnAngrTest, YAbschnAngrTest,
                                                 Qu11X_1AbschirmindRefl, Qu11Y_1AbschirmindRefl)

                        'Berechnet Abschirmmaß
                        SuchSchirme(False, 0, True, distanz_Fehler, Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, Qu11_ZgebH, Qu11X_1AbschirmindRefl, Qu11Y_1AbschirmindRefl, Qu11_ZgebH, HindernisFlag, anzRef_transfer, 0.0, -1, 0.0, 0.0, 0.0, 0.0, 0)

                        ' Only a path with no obstacle between the source and the deck crossing
                        ' continues. If any screen was found there, this bridge path adds nothing.
                        If anzRef_transfer <= -1 Then

                            VoxelAbschirm(Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef,
                                                      IP11X_1, IP11Y_1)

                            ' The whole source–receiver line is searched for screens only if
                            ' VoxelAbschirm found candidates. Otherwise DzRFeld keeps what
                            ' InitRefDz left.
                            If AbschKFeld(0) > 0 Then
                                'Test ob Dach schirmt
                                'Hier wird Dachabchirmung mit einbezogen falls kantenobjekte vorhanden sind

                                SuchSchirme(False, 0, True, distanz_Fehler, Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, Qu11_ZgebH, IP11X_1, IP11Y_1, IP11h_1Abs, HindernisFlag, anzRef_transfer, 0.0, -1, 0.0, 0.0, 0.0, 0.0, 0)

                                ' SuchSchirme fills HindernisDB in search order. Sorting by the
                                ' distance keys in HindernisDBSm puts obstacles in path order,
                                ' which UmwegUber and InduDzUber need for the detour.
                                If anzRef_transfer > -1 Then

                                    'Reorder the heights
                                    Array.Sort(Of Double, HinDZ)(HindernisDBSm, HindernisDB, 0, anzRef_transfer + 1)

                                    UmwegUber(HindernisFlag, uL, Qu11_ZgebH, IP11h_1Abs, distanz_Fehler, anzRef_transfer, HindernisExist,
                                                       RufA, Rufe, RufB, HoeheUmwegFeld, 0)

                                    'Berechnung für Doppeflächen im Fremdgeb 
                                    InduDzUber(1, 8, HindernisFlag, False, anzRef_transfer, uL, RufA, Rufe, RufB, HoeheUmwegFeld, DzRFeld)

                                End If
                            End If

                            'Berechnung im Zwischengebiet

                            cRel = BridgeObject(BruckeID).RL_L
                            ' The deck's own reflection loss comes from its RL_L value. ringV is 1
                            ' because the bridge path has no receiver-distance weighting.
                            ringV = 1

                            ' Ground effect is taken off the screening loss so the two are not
                            ' counted twice, and the result never goes below zero. Example: Dz 15
                            ' and Agr 3 give 12. With Agr ≤ 0 the value stays 15. Dz 2 and Agr 5
                            ' give −3, clamped to 0.
                            For OK As Integer = 1 To 8

                                If AgrRFeld(OK) > 0.0 Then
                                    AbarRFeld(OK) = DzRFeld(OK) - AgrRFeld(OK)
                                Else
                                    AbarRFeld(OK) = DzRFeld(OK)
                                End If
                                If AbarRFeld(OK) < 0.0 Then AbarRFeld(OK) = 0.0

                            Next OK

                            ' The angle is measured from the +Y axis (vtrA) to the
                            ' receiver-to-source direction. When the direction has negative X, the
                            ' angle is turned into 2π minus itself, giving a full 0–360° bearing.
                            ' Example: direction (−1, 0) gives 90°, then 270°.
                            vtrA.X = 0.0
                            vtrA.Y = 10.0
                            vtrA.Z = 0.0

                            vtrE.X = Qu11X_1 - IP11X_1
                            vtrE.Y = Qu11Y_1 - IP11Y_1
                            vtrE.Z = 0.0

                            ' A zero horizontal direction would make the angle undefined, so
                            ' w1cmin keeps its earlier value.
                            If vtrE.X <> 0.0 Or vtrE.Y <> 0.0 Then
                                w1cmin = Geometrie.Vector3Angle(vtrA, vtrE)
                            End If

                            If vtrE.X < 0.0 Then w1cmin = 2.0 * Math.PI - w1cmin

                            winkelGrad = Geometrie.Degrees(w1cmin)

                            ' Exactly 360° is folded to 0 so CmetKalk only sees bearings in 0 up
                            ' to 360.
                            If winkelGrad >= 360.0 Then winkelGrad = 0

                            ' CmetKalk returns three meteorological corrections for this bearing
                            ' and these heights. They are subtracted separately in the D, E and N
                            ' sums.
                            Call CmetKalk(winkelGrad, distanz_Fehler, Qu11h_RelDz, IP11h_1Rel, Cmin_WLe, Cmet_E_WLe,
                                                 Cmet_N_WLe)

                            DOmgeFeld = 0.0
                            ' DOmega is added only in the GL10 or emission-type-1 form. In every
                            ' other case DOmgeF stays 0.
                            If Setup.GL10Flag = 1 Or EMITyp = 1 Then
                                Call DOmega(distanz_Fehler, Qu11h_RelDz, IP11h_1Rel, DOmgeFeld)
                            End If


                            DOmgeF = DOmgeFeld

                            For OK As Integer = 1 To 8

                                ' Air absorption is the per-octave coefficient times the 3D
                                ' length. Setup.Agr_Aatm_Cmet_0 switches it off completely.
                                alpha = AlphaL(OK) * uL
                                If Setup.Agr_Aatm_Cmet_0 Then
                                    alpha = 0.0
                                End If

                                ' Directivity is reset for each octave and filled by Richtwirkung
                                ' only for the three point-source kinds. All other kinds add 0.
                                DIMw0 = 0.0

                                If QuellArt = QArt_Enum.PQ Or _
                                   QuellArt = QArt_Enum.Pq_über_Dach Or _
                                   QuellArt = QArt_Enum.PQ_vor_Geb Then

                                    Call Richtwirkung(Qu11X_1, Qu11Y_1, RI, DIMw0)

                                End If

                                ' All losses are subtracted from the source value and the
                                ' solid-angle and directivity gains are added. For example, cRel
                                ' 1, spreading 50, alpha 0.5, Agr 2, Abar 3 and DOmgeF 3 with no
                                ' directivity give −53.5.
                                Cmins = -cRel - sm2DBMin - alpha - AgrRFeld(OK) - AbarRFeld(OK) + DOmgeF + DIMw0

                                ' The reference spectrum comes from the object list that matches
                                ' the source kind, indexed by RI. Any other kind leaves
                                ' OktavReferenz(OK) as it already was.
                                Select Case QuellArt

                                    Case QArt_Enum.PQ, QArt_Enum.PQ_vor_Geb, QArt_Enum.Pq_über_Dach

                                        OktavReferenz(OK) = PointObject(RI).OktavReferenz(OK)

                                    Case QArt_Enum.Linie

                                        OktavReferenz(OK) = LineObject(RI).OktavReferenz(OK)

                                    Case QArt_Enum.waag_Fq

                                        OktavReferenz(OK) = HAreaObject(RI).OktavReferenz(OK)

                                    Case QArt_Enum.senkr_Fq

                                        OktavReferenz(OK) = VAreaObject(RI).OktavReferenz(OK)

                                End Select

                                ' Each sum uses its own meteorological correction, plus the AbdB
                                ' offset passed in by the caller.
                                DifferenzD = OktavReferenz(OK) + Cmins - Cmin_WLe + AbdB
                                DifferenzE = OktavReferenz(OK) + Cmins - Cmet_E_WLe + AbdB
                                DifferenzN = OktavReferenz(OK) + Cmins - Cmet_N_WLe + AbdB

                                ' Levels are added as energies. A difference of 40 dB adds 10^4 =
                                ' 10000, and a difference of 30 dB adds 1000, so the strongest
                                ' paths dominate the total.
                                LogaRInd_1Q_Okt_AlleAb_D(OK) = LogaRInd_1Q_Okt_AlleAb_D(OK) + (10.0 ^ (0.1 * DifferenzD))
                                LogaRInd_1Q_Okt_AlleAb_E(OK) = LogaRInd_1Q_Okt_AlleAb_E(OK) + (10.0 ^ (0.1 * DifferenzE))
                                LogaRInd_1Q_Okt_AlleAb_N(OK) = LogaRInd_1Q_Okt_AlleAb_N(OK) + (10.0 ^ (0.1 * DifferenzN))

                                LogaRInd_1Q_Okt_AlleAb_D(OK) = LogaRInd_1Q_Okt_AlleAb_D(OK) * ringV
                                LogaRInd_1Q_Okt_AlleAb_E(OK) = LogaRInd_1Q_Okt_AlleAb_E(OK) * ringV
                                LogaRInd_1Q_Okt_AlleAb_N(OK) = LogaRInd_1Q_Okt_AlleAb_N(OK) * ringV

                            Next OK

                        End If

                    End If

                End If

            End If

        End If


        ' Builds the list of edges that may reflect for this source point. ReflexKFeld(0) holds
        ' the count and entries 1 onward hold edge indices into Kanten.
        Call Mach_ReflexKFeld(Qu11X_1, Qu11Y_1, IndRMax)

        ' Each listed edge goes through a chain of rejection tests, and any Continue For drops
        ' just that edge. Only edges that pass every test reach the level summation at the end.
        For k = 1 To ReflexKFeld(0)  'für alle reflektierenden Kanten der ZgebKanten
            ReflKante = ReflexKFeld(k)

            ' An edge stamped with the current StrahlIDRef was already handled in this call, so a
            ' duplicate list entry is skipped. The stamp is written before any other test, so a
            ' rejected edge is not tried twice either.
            If KantenStrahlIDRef(ReflKante) <> StrahlIDRef Then

                KantenStrahlIDRef(ReflKante) = StrahlIDRef

                ' VorGebKant is the edge the caller excludes from reflecting, passed in as a
                ' parameter.
                If ReflKante <> VorGebKant Then

                    ' Varx_Qu11X_UZRef/Y now hold the source mirrored at this edge. From here on
                    ' they are the mirror point for this edge, replacing the bridge path's values.
                    Call Geometrie.SpiegelP(Kanten(ReflKante).x1, Kanten(ReflKante).y1, Kanten(ReflKante).x2, Kanten(ReflKante).y2, Qu11X_1, Qu11Y_1, Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef)

                    ' Half the source-to-mirror distance is compared with Setup.ReflRadius. Edges
                    ' farther from the source than that radius are dropped before any intersection
                    ' work.
                    If Geometrie.Dist(Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, Qu11X_1, Qu11Y_1) / 2.0 > Setup.ReflRadius Then
                        Continue For
                    End If

                    ' The mirror-to-receiver segment must cross the edge segment. AbArx/AbAry
                    ' receive the crossing, which becomes the reflection point.
                    KantenSchnitt = Geometrie.SegmentsIntersect(Kanten(ReflKante).x1, Kanten(ReflKante).y1, Kanten(ReflKante).x2, Kanten(ReflKante).y2,
                        Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, IP11X_1, IP11Y_1, AbArx, AbAry)

                    ' A crossing within 0.1 in both X and Y of either end of the edge is treated
                    ' as hitting a corner and dropped. Example: edge start (0, 0) and crossing
                    ' (0.05, 0.08) is skipped.
                    If Math.Abs(AbArx - Kanten(ReflKante).x1) < 0.1 And Math.Abs(AbAry - Kanten(ReflKante).y1) < 0.1 Then

                        Continue For

                    End If

                    If Math.Abs(AbArx - Kanten(ReflKante).x2) < 0.1 And Math.Abs(AbAry - Kanten(ReflKante).y2) < 0.1 Then

                        Continue For

                    End If

                    If KantenSchnitt Then 'INTERSECT

                        ' The reflection point is recomputed by LINE_INTERSECTION, which
                        ' overwrites AbArx/AbAry. All distances below are taken from this result.
                        werteInters = Geometrie.LINE_INTERSECTION(Kanten(ReflKante).x1, Kanten(ReflKante).y1, Kanten(ReflKante).x2, Kanten(ReflKante).y2,
                                                        Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, IP11X_1, IP11Y_1, AbArx, AbAry)

                        abst_IP_Spiegel = Geometrie.Dist(IP11X_1, IP11Y_1, Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef)

                        ref_ab = Geometrie.Dist(Qu11X_1, Qu11Y_1, AbArx, AbAry)

                        ab_refxy_ip = Geometrie.Dist(IP11X_1, IP11Y_1, AbArx, AbAry)

                        'Abstand vom Immi zum refpIn X-Y -Ebene
                        Dim xy_abPkt, dist_Ges As Double

                        ' The unfolded horizontal length is the sum of the two legs. dist_Ges adds
                        ' the height difference of source and receiver. Example: legs 30 and 40
                        ' with a 5 m height difference give √(70² + 5²) ≈ 70.18.
                        xy_abPkt = ref_ab + ab_refxy_ip

                        dist_Ges = Math.Sqrt(xy_abPkt * xy_abPkt + (IP11h_1Abs - Qu11h_AbsDz) *
                                    (IP11h_1Abs - Qu11h_AbsDz))


                        ' At least one leg must be shorter than Setup.ReflRadius. An edge far from
                        ' both source and receiver is not evaluated.
                        If ab_refxy_ip < Setup.ReflRadius Or ref_ab < Setup.ReflRadius Then

                            '2 D Vernachlässigung wie in Lwi Def
                            z1Abs = Kanten(ReflKante).z1Abs

                            ' On a sloped type-8 edge the top height is interpolated at the
                            ' reflection point. Other edges keep their stored z1Abs.
                            If Kanten(ReflKante).Art = 8 And Kanten(ReflKante).Steig = True Then
                                'Höhe auf dem jeweiligen Teil der Schräge bestimmen

                                Call hAufAbschnitt_anKoord(Kanten(ReflKante).l2D, Kanten(ReflKante).x1, Kanten(ReflKante).y1, Kanten(ReflKante).z1Abs, Kanten(ReflKante).x2, Kanten(ReflKante).y2, Kanten(ReflKante).z2Abs, AbArx, AbAry, z1Abs)

                            End If

                            ' The bottom of the edge is its top minus the stored top-to-ground
                            ' height, raised to z1Abs_unten when that is higher. hdiff is then the
                            ' visible height of the reflecting face.
                            hmin = z1Abs - (Kanten(ReflKante).z1Abs - Kanten(ReflKante).z1Abs_Boden)
                            If Kanten(ReflKante).z1Abs_unten > hmin Then hmin = Kanten(ReflKante).z1Abs_unten

                            'Entweder 2D Länge der Kante oder Höhe
                            'Verkürzung der Kantenhöhe weil sonst zu große Differenz
                            hdiff = Kanten(ReflKante).z1Abs - hmin

                            ' The face height used for reflection is capped at the edge's
                            ' horizontal length. Example: a face 12 m high on a 5 m edge counts as
                            ' 5 m.
                            If hdiff > Kanten(ReflKante).l2D Then
                                h1 = Kanten(ReflKante).l2D
                            Else
                                h1 = hdiff
                            End If

                            ' For road and rail sources, a face lower than 0.3·√(ref_ab) is
                            ' dropped. At ref_ab = 100 the face must be at least 3 m high;
                            ' industrial sources skip this test.
                            If LarmArt <> LArt_Enum.Indu Then
                                If hdiff < 0.3 * Math.Sqrt(ref_ab) Then Continue For
                            End If

                            Call InitRefDz()

                            'Max und Min Werte für berechnungen deFinieren
                            sm2DMin = -1
                            sm2DPlu = -1


                            ' The receiver-side distance sets the weight. A weight of exactly 0
                            ' skips the edge with no screening or level work at all.
                            ringV = InterpolVonBis(ab_refxy_ip)

                            If ringV <> 0.0 Then

                                ' The ray height is interpolated from the lower of source and
                                ' receiver, over that end's horizontal leg. Example: source 2 m,
                                ' receiver 10 m, mirror distance 40 and ref_ab 10 give 8/40·10 + 2
                                ' = 4 m.
                                If IP11h_1Abs > Qu11h_AbsDz Then
                                    hStrahlBasis = Qu11h_AbsDz
                                    ReflMinDis = ref_ab
                                Else
                                    hStrahlBasis = IP11h_1Abs
                                    ReflMinDis = ab_refxy_ip
                                End If

                                'Höhe des einfallenden strahles auf Boden gemäß Richtungsvektor
                                'auf den k-ten Gelände punkt
                                thoehe = Math.Abs(IP11h_1Abs - Qu11h_AbsDz) / abst_IP_Spiegel * ReflMinDis + hStrahlBasis

                                ' The relative-height version of the ray height is needed only by
                                ' the NMPB road calculation, so it is computed only for that
                                ' regulation.
                                If Setup.RegRoad = Road.NMPBInterim Then
                                    ReflRelHoeheGuenXK = Math.Abs(IP11h_1Rel - Qu11h_RelDz) / abst_IP_Spiegel * ReflMinDis + _
                                                         IP11h_1Rel
                                End If

                                'Berechnung: vom IP11 aus bis zur Kante im RefPunkt
                                hreflKAbs11 = Geometrie.Dist3D(IP11X_1, IP11Y_1, IP11h_1Abs, AbArx, AbAry, thoehe)

                                ' 3D lengths from the receiver and from the source to the
                                ' reflection point at ray height. Their sum is the reflected path
                                ' length used for spreading and screening.
                                hRefl_bis_Qu = Geometrie.Dist3D(Qu11X_1, Qu11Y_1, Qu11h_AbsDz, AbArx, AbAry, thoehe)

                                'minimale höhendifferenz zum gelände
                                If Kanten(ReflKante).Art = 8 And Kanten(ReflKante).z1Abs <> Kanten(ReflKante).z2Abs Then

                                    'der absolute wert der höhe der kante auf der strecke
                                    Call hAufAbschnitt_anKoord(Kanten(ReflKante).l2D, Kanten(ReflKante).x1, Kanten(ReflKante).y1, Kanten(ReflKante).z1Abs, Kanten(ReflKante).x2, Kanten(ReflKante).y2, Kanten(ReflKante).z2Abs, AbArx, AbAry, h1Korr)

                                    cmin1gesamtw = h1Korr

                                Else

                                    cmin1gesamtw = Kanten(ReflKante).z1Abs

                                End If

                                ' The ray must meet the face between its bottom and its top at the
                                ' reflection point. The top, cmin1gesamtw, is interpolated on a
                                ' sloped type-8 edge. Example: top 10, bottom 0 and ray height 4
                                ' pass; a ray height of 11 is dropped here.
                                If thoehe < cmin1gesamtw Then

                                    hmin = Kanten(ReflKante).z1Abs - (Kanten(ReflKante).z1Abs - Kanten(ReflKante).z1Abs_Boden)

                                    If Kanten(ReflKante).z1Abs_unten > hmin Then
                                        hmin = Kanten(ReflKante).z1Abs_unten
                                    End If

                                    If thoehe > hmin Then

                                        ' 1 marks an edge that goes on to screening and summation.
                                        ' Type-3 edges whose bend angle comes out below 180° are
                                        ' set to 4, and then neither step runs for them.
                                        HindZaehl_Bruecke = 1

                                        If Kanten(ReflKante).Art = 3 Then

                                            vtrA.X = Kanten(ReflKante).x2
                                            vtrA.Y = Kanten(ReflKante).y2
                                            vtrE.X = AbArx
                                            vtrE.Y = AbAry
                                            vtrO.X = Qu11X_1
                                            vtrO.Y = Qu11Y_1

                                            ' The angle at the reflection point between the edge's
                                            ' far end and the source is taken in the order the
                                            ' edge's winding demands. This keeps the same side of
                                            ' the edge measured either way round.
                                            If Kanten(ReflKante).Clockwise = True Then

                                                reflNeigung = Geometrie.GetAngle123(vtrA.X, vtrA.Y, vtrE.X, vtrE.Y, vtrO.X, vtrO.Y)
                                            Else

                                                reflNeigung = Geometrie.GetAngle123(vtrO.X, vtrO.Y, vtrE.X, vtrE.Y, vtrA.X, vtrA.Y)

                                            End If

                                            reflNeigung = Geometrie.Degrees(reflNeigung)

                                            ' Converts the signed angle to 0–360°. Example: 30°
                                            ' becomes 330° and stays valid, while −30° becomes
                                            ' 30°, which is below 180°, so the edge is excluded.
                                            If reflNeigung > 0.0 Then
                                                reflNeigung = 360.0 - reflNeigung
                                            Else
                                                reflNeigung = -reflNeigung
                                            End If

                                            'verkehrspiegelung - ungerechnet
                                            If reflNeigung < 180.0 Then
                                                HindZaehl_Bruecke = 4
                                            End If
                                        End If

                                        If HindZaehl_Bruecke = 1 Then

                                            Call VoxelAbschirm(Qu11X_1, Qu11Y_1, AbArx, AbAry)

                                            ' Screens are searched from the source to the
                                            ' reflection point at ray height. anzRef_transfer
                                            ' returns the last filled index, or −1 if there are
                                            ' none.
                                            Call SuchSchirme(False, 0, True, ref_ab, Qu11X_1, Qu11Y_1, Qu11h_AbsDz, _
                                                             AbArx, AbAry, thoehe, HindernisQ, anzRef_transfer,
                                                             0.0, -1, 0.0, 0.0, 0.0, 0.0, 0)

                                            ' The next search appends after the source-leg
                                            ' entries. anzRef_strCmin remembers where the
                                            ' receiver-leg entries start, so their distances can
                                            ' be shifted later.
                                            anzRef_str = anzRef_transfer + 1

                                            'Hindernisse von Immiziert bis Kante
                                            Call VoxelAbschirm(AbArx, AbAry, IP11X_1, IP11Y_1)

                                            anzRef_strCmin = anzRef_str

                                            ' The receiver-leg search starts at the reflection
                                            ' point at ray height and writes from index anzRef_str
                                            ' on. Afterwards anzRef_str holds the last index over
                                            ' both legs.
                                            Call SuchSchirme(False, anzRef_str, True, ab_refxy_ip, AbArx, AbAry, thoehe,
                                                             IP11X_1, IP11Y_1, IP11h_1Abs, HindernisIP, anzRef_transfer,
                                                             0.0, -1, 0.0, 0.0, 0.0, 0.0, 0)

                                            anzRef_str = anzRef_transfer

                                            'Add screening by bridge if inside Brucke is true
                                            If BridgeAnzahl > 0 And BruckeID > -1 Then

                                                ' If the bridge's walls or roof screen the direct
                                                ' source–receiver line, the reflected path through
                                                ' this edge is dropped.
                                                Call TribWandAbschirm(BruckeID, sm2D,
                                                    Qu11X_1, Qu11Y_1, Qu11h_AbsDz, _
                                                    IP11X_1, IP11Y_1, IP11hAbs, _
                                                    HindernisFlag, test_brueck, test_dachabschirm)

                                                If test_brueck = True Or test_dachabschirm = True Then Continue For

                                            End If

                                            ' Receiver-leg distances are measured from the
                                            ' reflection point. Adding ref_ab turns them into
                                            ' distances from the source along the unfolded path,
                                            ' so they sort together with the source-leg entries.
                                            If anzRef_strCmin > -1 And anzRef_str > -1 Then
                                                For iheight2 As Integer = anzRef_strCmin To anzRef_str
                                                    HindernisDBSm(iheight2) = HindernisDBSm(iheight2) + ref_ab
                                                Next iheight2
                                            End If

                                            'Reorder the heights
                                            If anzRef_transfer > -1 Then
                                                ' The sort covers indices 0 to anzRef_str over both
                                                ' legs, keyed on the path distances.
                                                Array.Sort(Of Double, HinDZ)(HindernisDBSm, HindernisDB, 0, anzRef_str + 1)
                                            End If

                                            ' The detour routines treat the path as obstructed
                                            ' only when both legs have obstacles.
                                            If HindernisQ And HindernisIP Then
                                                HindernisFlag = True
                                            Else
                                                HindernisFlag = False
                                            End If

                                            '3D Abstand
                                            tL = hRefl_bis_Qu + hreflKAbs11


                                            ' For industrial sources inside a bridge, screening
                                            ' toward the receiver is added either by the roof
                                            ' (DachAbschirm, which fills DzBrRFeld) or by the
                                            ' walls (TribWandAbschirm), depending on whether the
                                            ' roof screens upward.
                                            If LarmArt = LArt_Enum.Indu Then

                                                'Add screening by bridge if inside Brucke is true
                                                If BridgeAnzahl > 0 And BruckeID > -1 Then

                                                    'Ein Dach überhaupt vorhanden?
                                                    Call SchirmtDach_nachoben(BruckeID, ab_refxy_ip,
                                                        AbArx, AbAry, thoehe, _
                                                        IP11X_1, IP11Y_1, IP11h_1Abs, _
                                                        test_dachabschirm)

                                                    If test_dachabschirm = True Then

                                                        DachAbschirm(False, BruckeID,
                                                            ab_refxy_ip, hreflKAbs11, AbArx,
                                                            AbAry, thoehe, IP11X_1, IP11Y_1,
                                                            IP11h_1Abs, DzBrRFeld, HindernisFlag,
                                                            test_brueck)

                                                    Else

                                                        Call TribWandAbschirm(BruckeID, sm2D,
                                                            AbArx, AbAry, thoehe, _
                                                            IP11X_1, IP11Y_1, IP11h_1Abs, _
                                                            HindernisFlag, test_brueck, test_dachabschirm)

                                                    End If

                                                End If

                                            End If

                                            ' Dz is reset for the road and rail branches. The
                                            ' industrial branch writes its result into DzRFeld
                                            ' instead.
                                            Dz = 0.0
                                            If anzRef_transfer > -1 Then

                                                Select Case LarmArt

                                                    Case LArt_Enum.Indu

                                                        'Berechnung für Doppflächen außerhalb der Zgeb 
                                                        Call UmwegUber(HindernisFlag, tL, Qu11h_AbsDz, IP11h_1Abs,
                                                                       xy_abPkt, anzRef_transfer, HindernisExist, RufA, Rufe, RufB,
                                                                       HoeheUmwegFeld, 0)

                                                        sm2D_minus = sm2D
                                                        sm2D_plus = sm2D

                                                        ' Finds the obstacles around the reflection point
                                                        ' within sm2D on each side. The bound is not
                                                        ' tightened, so the last qualifying index wins.
                                                        ' Example: ref_ab 20, sm2D 15 and sorted distances
                                                        ' 8, 12, 25, 30 give sm2DMin 1 (12) and sm2DPlu 3
                                                        ' (30).
                                                        For abbauind As Integer = 0 To anzRef_transfer

                                                            zaehl_refl = ref_ab - HindernisDBSm(abbauind)

                                                            If zaehl_refl < sm2D_minus And zaehl_refl > 0.0 Then

                                                                sm2DMin = abbauind

                                                            End If


                                                            zaehl_refl = HindernisDBSm(abbauind) - ref_ab

                                                            If zaehl_refl < sm2D_plus And zaehl_refl > 0.0 Then

                                                                sm2DPlu = abbauind

                                                            End If

                                                        Next abbauind


                                                        'bestimmt hle,zwinkle im ortsfesten system
                                                        If anzRef_strCmin > -1 Then

                                                            ' Missing neighbours are replaced by the source at
                                                            ' distance 0 or the receiver at the full horizontal
                                                            ' length. This way the interpolation always has two
                                                            ' ends.
                                                            If sm2DMin > -1 Then
                                                                hElement = HindernisDB(sm2DMin).HHin
                                                                hElSumme = HindernisDBSm(sm2DMin)
                                                            Else
                                                                hElement = Qu11h_AbsDz
                                                                hElSumme = 0.0
                                                            End If

                                                            If sm2DPlu > -1 Then
                                                                hElement2 = HindernisDB(sm2DPlu).HHin
                                                                hElSumme2 = HindernisDBSm(sm2DPlu)
                                                            Else
                                                                hElement2 = IP11h_1Abs
                                                                hElSumme2 = xy_abPkt
                                                            End If

                                                            ' cmin1 is the height of the line between the two
                                                            ' bracketing obstacle tops, taken at the reflection
                                                            ' point's distance. For obstacle tops at 12 and 30
                                                            ' and a point at 20, that is 8 of 18 along the line.
                                                            WF1_N5 = ref_ab - hElSumme
                                                            WF1_N6 = hElSumme2 - hElSumme
                                                            Call Geometrie.hAufLinie_inAbst(WF1_N5, WF1_N6, hElement, hElement2, cmin1)

                                                            ' If the line over the neighbouring obstacles passes
                                                            ' above the face top at the reflection point, the
                                                            ' edge cannot reflect this path and is dropped.
                                                            If cmin1 > cmin1gesamtw Then Continue For

                                                        End If

                                                        ' InduDzUber turns the detour values from UmwegUber
                                                        ' into per-octave screening for octaves 1 to 8 in
                                                        ' DzRFeld.
                                                        Call InduDzUber(1, 8, HindernisFlag, test_brueck, anzRef_transfer, tL,
                                                                        RufA, Rufe, RufB, HoeheUmwegFeld, DzRFeld)

                                                    Case LArt_Enum.Straße

                                                        ' The road and rail branches compute screening only
                                                        ' when HindernisFlag is false, meaning at most one
                                                        ' leg has obstacles. Otherwise Dz stays 0 for them.
                                                        Dz = 0.0
                                                        'Berechnung für Kantenobjekt
                                                        If HindernisFlag = False Then
                                                            'Berechnung für Doppflächen außerhalb der Zgeb 
                                                            Call UmwegUber_Erweitert(LarmArt, HindernisFlag, tL, Qu11h_AbsDz, _
                                                                                  IP11h_1Abs, xy_abPkt, anzRef_transfer, RufA, Rufe, RufB, _
                                                                                  RAqBk, RAqBz, RAeBk, RAeBz, _
                                                                                  RAqBa, RaqB, RaeBa, RaeB, _
                                                                                  HoeheUmwegFeld, HDzUmwegFeld)

                                                            ' Under the VBUS road regulation, the height field
                                                            ' from the extended detour replaces the standard one
                                                            ' before screening.
                                                            If Setup.RegRoad = Road.VBUS Then
                                                                HoeheUmwegFeld = HDzUmwegFeld
                                                            End If

                                                            sm2D_minus = sm2D
                                                            sm2D_plus = sm2D

                                                            sm2DMin = -1
                                                            sm2DPlu = -1

                                                            For abbauind As Integer = 0 To anzRef_transfer

                                                                zaehl_refl = ref_ab - HindernisDBSm(abbauind)

                                                                If zaehl_refl < sm2D_minus And zaehl_refl > 0.0 Then

                                                                    sm2DMin = abbauind

                                                                End If


                                                                zaehl_refl = HindernisDBSm(abbauind) - ref_ab

                                                                If zaehl_refl < sm2D_plus And zaehl_refl > 0.0 Then

                                                                    sm2DPlu = abbauind

                                                                End If

                                                            Next abbauind


                                                            'bestimmt hle,zwinkle im ortsfesten system
                                                            If anzRef_strCmin > -1 Then

                                                                If sm2DMin > -1 Then
                                                                    hElement = HindernisDB(sm2DMin).HHin
                                                                    hElSumme = HindernisDBSm(sm2DMin)
                                                                Else
                                                                    hElement = Qu11h_AbsDz
                                                                    hElSumme = 0.0
                                                                End If

                                                                If sm2DPlu > -1 Then
                                                                    hElement2 = HindernisDB(sm2DPlu).HHin
                                                                    hElSumme2 = HindernisDBSm(sm2DPlu)
                                                                Else
                                                                    hElement2 = IP11h_1Abs
                                                                    hElSumme2 = xy_abPkt
                                                                End If

                                                                WF1_N5 = ref_ab - hElSumme
                                                                WF1_N6 = hElSumme2 - hElSumme
                                                                Call Geometrie.hAufLinie_inAbst(WF1_N5, WF1_N6, hElement, hElement2, cmin1)

                                                                If cmin1 > cmin1gesamtw Then Continue For

                                                            End If

                                                            ' A single screening value Dz is returned for the
                                                            ' road path. The third argument is False here and
                                                            ' True in the rail branch.
                                                            Call DzUber_Stra_Schie _
                                                                (HindernisFlag, LarmArt, False, tL, _
                                                                 RufA, Rufe, RufB, HoeheUmwegFeld, 0.0, Dz)

                                                        End If

                                                    Case LArt_Enum.Schiene

                                                        Dz = 0.0

                                                        'Berechnung für Kantenobjekt
                                                        If HindernisFlag = False Then

                                                            'Berechnung für Doppflächen außerhalb der Zgeb 
                                                            Call UmwegUber_Erweitert(LarmArt, HindernisFlag, tL, Qu11h_AbsDz, _
                                                                                  IP11h_1Abs, xy_abPkt, anzRef_transfer, RufA, Rufe, RufB, _
                                                                                  RAqBk, RAqBz, RAeBk, RAeBz, _
                                                                                  RAqBa, RaqB, RaeBa, RaeB, _
                                                                                  HoeheUmwegFeld, HDzUmwegFeld)

                                                            ' Under VBUSCH rail rules, the extended detour
                                                            ' height field replaces the standard one, as VBUS
                                                            ' does for roads.
                                                            If Setup.RegRail = RailRoad.VBUSCH Then
                                                                HoeheUmwegFeld = HDzUmwegFeld
                                                            End If

                                                            If anzRef_strCmin > -1 Then

                                                                sm2D_minus = sm2D
                                                                sm2D_plus = sm2D

                                                                sm2DMin = -1
                                                                sm2DPlu = -1

                                                                For abbauind As Integer = 0 To anzRef_transfer

                                                                    zaehl_refl = ref_ab - HindernisDBSm(abbauind)

                                                                    If zaehl_refl < sm2D_minus And zaehl_refl > 0.0 Then

                                                                        sm2DMin = abbauind

                                                                    End If


                                                                    zaehl_refl = HindernisDBSm(abbauind) - ref_ab

                                                                    If zaehl_refl < sm2D_plus And zaehl_refl > 0.0 Then

                                                                        sm2DPlu = abbauind

                                                                    End If

                                                                Next abbauind


                                                                'bestimmt hle,zwinkle im ortsfesten system
                                                                If sm2DMin > -1 Then
                                                                    hElement = HindernisDB(sm2DMin).HHin
                                                                    hElSumme = HindernisDBSm(sm2DMin)
                                                                Else
                                                                    hElement = Qu11h_AbsDz
                                                                    hElSumme = 0.0
                                                                End If

                                                                If sm2DPlu > -1 Then
                                                                    hElement2 = HindernisDB(sm2DPlu).HHin
                                                                    hElSumme2 = HindernisDBSm(sm2DPlu)
                                                                Else
                                                                    hElement2 = IP11h_1Abs
                                                                    hElSumme2 = xy_abPkt
                                                                End If

                                                                WF1_N5 = ref_ab - hElSumme
                                                                WF1_N6 = hElSumme2 - hElSumme
                                                                Call Geometrie.hAufLinie_inAbst(WF1_N5, WF1_N6, hElement, hElement2, cmin1)

                                                                If cmin1 > cmin1gesamtw Then Continue For

                                                            End If

                                                            Call DzUber_Stra_Schie _
                                                                (HindernisFlag, LarmArt, True, tL, _
                                                                 RufA, Rufe, RufB, HoeheUmwegFeld, 0.0, Dz)

                                                        End If

                                                    Case LArt_Enum.Schiene_14

                                                        ' Schiene_14 runs the detour and the neighbour test
                                                        ' without checking HindernisFlag first. Its
                                                        ' screening goes per octave into DzRFeld through
                                                        ' Schiene_14_DzUber.
                                                        Dz = 0.0

                                                        'Berechnung für Doppflächen außerhalb der Zgeb 
                                                        Call UmwegUber_Erweitert(LarmArt, HindernisFlag, tL, Qu11h_AbsDz, _
                                                                              IP11h_1Abs, xy_abPkt, anzRef_transfer, RufA, Rufe, RufB, _
                                                                              RAqBk, RAqBz, RAeBk, RAeBz, _
                                                                              RAqBa, RaqB, RaeBa, RaeB, _
                                                                              HoeheUmwegFeld, HDzUmwegFeld)

                                                        If anzRef_strCmin > -1 Then

                                                            sm2D_minus = sm2D
                                                            sm2D_plus = sm2D

                                                            sm2DMin = -1
                                                            sm2DPlu = -1

                                                            For abbauind As Integer = 0 To anzRef_transfer

                                                                zaehl_refl = ref_ab - HindernisDBSm(abbauind)

                                                                If zaehl_refl < sm2D_minus And zaehl_refl > 0.0 Then

                                                                    sm2DMin = abbauind

                                                                End If


                                                                zaehl_refl = HindernisDBSm(abbauind) - ref_ab

                                                                If zaehl_refl < sm2D_plus And zaehl_refl > 0.0 Then

                                                                    sm2DPlu = abbauind

                                                                End If

                                                            Next abbauind


                                                            'bestimmt hle,zwinkle im ortsfesten system
                                                            If sm2DMin > -1 Then
                                                                hElement = HindernisDB(sm2DMin).HHin
                                                                hElSumme = HindernisDBSm(sm2DMin)
                                                            Else
                                                                hElement = Qu11h_AbsDz
                                                                hElSumme = 0.0
                                                            End If

                                                            If sm2DPlu > -1 Then
                                                                hElement2 = HindernisDB(sm2DPlu).HHin
                                                                hElSumme2 = HindernisDBSm(sm2DPlu)
                                                            Else
                                                                hElement2 = IP11h_1Abs
                                                                hElSumme2 = xy_abPkt
                                                            End If

                                                            WF1_N5 = ref_ab - hElSumme
                                                            WF1_N6 = hElSumme2 - hElSumme
                                                            Call Geometrie.hAufLinie_inAbst(WF1_N5, WF1_N6, hElement, hElement2, cmin1)

                                                            If cmin1 > cmin1gesamtw Then Continue For

                                                        End If

                                                        Call Schiene_14_DzUber _
                                                            (HindernisFlag, False, anzRef_transfer, tL, _
                                                             RufA, Rufe, RufB, HoeheUmwegFeld, DzRFeld)

                                                End Select

                                            End If

                                        End If


                                        'höhe lamda bekannt zrel ergibt als differenz zu thoehe h0
                                        cRel = Kanten(ReflKante).RL_L

                                        'ungleicher Querschnitt für Kante
                                        If Kanten(ReflKante).Art = 8 Then
                                            ' A type-8 edge whose two faces differ, or where
                                            ' either face has no fixed value (−1), picks its face
                                            ' by which side of the edge the receiver lies on.
                                            ' WhichSide returning 1 selects RL_R.
                                            If Kanten(ReflKante).RL_R <> Kanten(ReflKante).RL_L _
                                                Or Kanten(ReflKante).RL_R = -1.0 _
                                                Or Kanten(ReflKante).RL_L = -1.0 Then

                                                lr_temp = Geometrie.WhichSide(Kanten(ReflKante).x1, Kanten(ReflKante).y1, _
                                                       Kanten(ReflKante).x2, Kanten(ReflKante).y2, _
                                                       IP11X_1, IP11Y_1)

                                                If lr_temp = 1 Then
                                                    cRel = Kanten(ReflKante).RL_R
                                                Else
                                                    cRel = Kanten(ReflKante).RL_L
                                                End If

                                            End If
                                        End If

                                        ' Level work runs only for edges still marked 1. Edges
                                        ' marked 4 have set no screening and add nothing.
                                        If HindZaehl_Bruecke = 1 Then

                                            'Frage ob Reflexions-Schirm existiert, Wenn kleiner radius kein Schirm
                                            If Setup.Refl_IP_ignore_own_facede = True Then

                                                st_refl.X = Kanten(ReflKante).x1
                                                st_refl.Y = Kanten(ReflKante).y1

                                                en_refl_oben.X = Kanten(ReflKante).x2
                                                en_refl_oben.Y = Kanten(ReflKante).y2

                                                DTS_Immi_refl_w = Geometrie.DistToSegmentN(IP11X, IP11Y, st_refl.X, st_refl.Y, en_refl_oben.X, en_refl_oben.Y)

                                                ' When the setting is on, an edge that lies within
                                                ' IntvonW of the receiver is treated as the
                                                ' receiver's own facade and dropped.
                                                If DTS_Immi_refl_w <= IntvonW Then

                                                    Continue For

                                                End If

                                            End If

                                            'Fallunterscheidung LArm
                                            Select Case LarmArt

                                                Case LArt_Enum.Indu

                                                    ' With no obstacles on either leg, cmin1 is the
                                                    ' height of the straight unfolded ray at the
                                                    ' reflection point: source height to receiver height
                                                    ' over xy_abPkt, taken at ref_ab.
                                                    If anzRef_transfer <= -1 Then
                                                        Call Geometrie.hAufLinie_inAbst(ref_ab, xy_abPkt, Qu11h_AbsDz, IP11h_1Abs, cmin1)
                                                    End If
                                                    ' Two vectors run from the reflection point at
                                                    ' height cmin1 to the neighbouring obstacle tops.
                                                    ' Where a neighbour is missing, the vector runs to
                                                    ' the receiver or the source. Half the angle between
                                                    ' them tilts the effective face height.
                                                    If sm2DPlu > -1 Then

                                                        vtrA.X = HindernisDB(sm2DPlu).schnittx - AbArx
                                                        vtrA.Y = HindernisDB(sm2DPlu).schnitty - AbAry
                                                        vtrA.Z = HindernisDB(sm2DPlu).HHin - cmin1

                                                    Else

                                                        vtrA.X = IP11X_1 - AbArx
                                                        vtrA.Y = IP11Y_1 - AbAry
                                                        vtrA.Z = IP11h_1Abs - cmin1

                                                    End If

                                                    If sm2DMin > -1 Then

                                                        vtrE.X = HindernisDB(sm2DMin).schnittx - AbArx
                                                        vtrE.Y = HindernisDB(sm2DMin).schnitty - AbAry
                                                        vtrE.Z = HindernisDB(sm2DMin).HHin - cmin1

                                                    Else

                                                        vtrE.X = Qu11X_1 - AbArx
                                                        vtrE.Y = Qu11Y_1 - AbAry
                                                        vtrE.Z = Qu11h_AbsDz - cmin1

                                                    End If


                                                    ' Only the horizontal part of vtrE is checked. If it
                                                    ' is zero, w1cmin_Local keeps its value from the
                                                    ' previous edge.
                                                    If vtrE.X <> 0.0 Or vtrE.Y <> 0.0 Then
                                                        w1cmin_Local = Geometrie.Vector3Angle(vtrA, vtrE) / 2.0
                                                    End If

                                                    ' The face height is projected by the cosine of that
                                                    ' half angle. A 10 m face seen at a half angle of
                                                    ' 60° counts as 5 m.
                                                    bbs = h1 * Math.Cos(w1cmin_Local)

                                                    ' The value grows as the face gets smaller relative
                                                    ' to the two legs. Example: bbs 5 with legs 20 and
                                                    ' 20 give 2/25·400/40 = 0.8.
                                                    bbs_Cmet_0_pkt02 = 2.0 / (bbs * bbs) * hRefl_bis_Qu * hreflKAbs11 /
                                                        (hRefl_bis_Qu + hreflKAbs11)

                                                    dist_Refl3D = hreflKAbs11 + hRefl_bis_Qu

                                                    ' Spreading over the reflected 3D length, in the
                                                    ' same form used for the bridge path.
                                                    dz_uber = 10.9920986 + (BewSchw * Math.Log10(dist_Refl3D))

                                                    If GValidFlag = True Then

                                                        iHG = 0
                                                        ' The ground-factor search near the source reaches
                                                        ' 30 times its relative height. At a relative height
                                                        ' of 0.5 that is 15 m.
                                                        distDirekt = 30.0 * Qu11h_RelDz

                                                        'Direkt G vom Quellpunkt zur Kante
                                                        Call GCalc(distDirekt, Qu11X_1, Qu11Y_1, AbArx, AbAry, _
                                                                   kG210degax, kG210degay, SchnittpunktAuBFlag1, _
                                                                   Direkt_iHG, Gw)

                                                        ' If the source-side stretch reaches the reflection
                                                        ' point, the rest of that 30·h stretch continues
                                                        ' from the reflection point toward the receiver. The
                                                        ' result is merged with Gw.
                                                        If SchnittpunktAuBFlag1 = True Then

                                                            'Direkter G vom Ref Immi bis Kante
                                                            Call GCalc(distDirekt - ref_ab, AbArx, AbAry, IP11X_1, _
                                                                       IP11Y_1, kG210degax, kG210degay, _
                                                                       SchnittpunktAuBFlag2, _
                                                                       direkt_iHWith, GDirektRef)

                                                            iHG = Direkt_iHG + direkt_iHWith

                                                            If iHG > 0 Then
                                                                ' The two ground factors are averaged by their cell
                                                                ' counts. Example: Gw 0.2 from 3 cells and
                                                                ' GDirektRef 1.0 from 1 cell give (0.6 + 1.0)/4 =
                                                                ' 0.4.
                                                                Gw = (Gw * Direkt_iHG + GDirektRef * direkt_iHWith) / iHG
                                                            End If

                                                        End If

                                                        'Direkter G vom Immipunkt bis zur Kante
                                                        iHG = 0
                                                        ' The receiver-side stretch reaches 30 times the
                                                        ' receiver's relative height and, past the
                                                        ' reflection point, continues toward the source.
                                                        distDirektIP = 30.0 * IP11h_1Rel

                                                        Call GCalc(distDirektIP, IP11X_1, IP11Y_1, AbArx, AbAry, _
                                                                   kG210degbx, kG210degby, SchnittpunktAuBFlag3, _
                                                                   Direkt_iHG, GTer)

                                                        If SchnittpunktAuBFlag3 = True Then

                                                            Call GCalc(distDirektIP - ab_refxy_ip, AbArx, AbAry, Qu11X_1, _
                                                                   Qu11Y_1, kG210degbx, kG210degby, _
                                                                   SchnittpunktAuBFlag2, direkt_iHWith, GWand)

                                                            iHG = Direkt_iHG + direkt_iHWith
                                                            If iHG > 0 Then
                                                                GTer = (GTer * Direkt_iHG + GWand * direkt_iHWith) / iHG
                                                            End If
                                                        End If

                                                        'Direkter G im Feld zw. QPkt und IPkt
                                                        iHG = 0
                                                        ' Whatever remains of the mirror distance after both
                                                        ' end stretches is the middle stretch. Its ground
                                                        ' factor feeds GTer_WB only when that remainder is
                                                        ' positive.
                                                        FeldAbstdG = abst_IP_Spiegel - (distDirekt + distDirektIP)

                                                        If abst_IP_Spiegel > distDirekt + distDirektIP Then

                                                            ' If exactly one end stretch reached the reflection
                                                            ' point, the middle stretch runs between the two
                                                            ' stretch ends. Otherwise it is split at the
                                                            ' reflection point and the two halves are combined
                                                            ' by cell count.
                                                            If SchnittpunktAuBFlag1 And Not SchnittpunktAuBFlag3 _
                                                            Or Not SchnittpunktAuBFlag1 And SchnittpunktAuBFlag3 _
                                                            Then

                                                                Call GCalc(FeldAbstdG, kG210degax, kG210degay,
                                                                           kG210degbx, kG210degby, DiGAbAq, DiGAbAe,
                                                                           SchnittpunktAuBFlag2, GDi1, GTer_WB)
                                                                GDi2 = 0

                                                            Else

                                                                'G Berechnung auf neuem Feldabschnitt Cmet - ref
                                                                Call GCalc(FeldAbstdG, kG210degax, kG210degay,
                                                                            AbArx, AbAry, DiGAbAq, DiGAbAe, _
                                                                            SchnittpunktAuBFlag2, GDi1, GTer_WB)
                                                                'G Berechnung auf neuem Feldabschnitt Cmet - refpIn
                                                                Call GCalc(FeldAbstdG, kG210degbx, kG210degby, _
                                                                           AbArx, AbAry, DiGAbAq, DiGAbAe, _
                                                                           SchnittpunktAuBFlag2, GDi2, GFeldAbschn2)

                                                            End If

                                                            iHG = GDi1 + GDi2
                                                            If iHG > 0 Then
                                                                GTer_WB = (GTer_WB * GDi1 + GFeldAbschn2 * GDi2) / iHG
                                                            End If

                                                        End If

                                                    Else

                                                        ' Without valid ground data, all three ground
                                                        ' factors fall back to Setup.DefaultG, as on the
                                                        ' bridge path.
                                                        GTer = Setup.DefaultG
                                                        Gw = Setup.DefaultG
                                                        GTer_WB = Setup.DefaultG

                                                    End If

                                                    ' In the GL10 form the ground term uses the mirror
                                                    ' point as the source position and the reflected 3D
                                                    ' length.
                                                    If Setup.GL10Flag = 1 Or EMITyp = 1 Then
                                                        'Beim Remissionswert braucht kein 3D DZ und keine anderen Nebenrechnungen ausser Agr zu r
                                                        Call AgrKalkGL10(Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef, _
                                                        Qu11h_RelDz, xy_abPkt, dist_Refl3D, AgrRFeld)
                                                    Else
                                                        Call AgrKalk(Qu11h_RelDz, Gw, GTer_WB, GTer, IP11h_1Rel, _
                                                                     xy_abPkt, AgrRFeld)
                                                    End If


                                                    'Abschirmung - zuordnung der Grenzen
                                                    For OK As Integer = 1 To 8

                                                        If AgrRFeld(OK) > 0.0 Then
                                                            AbarRFeld(OK) = DzRFeld(OK) - AgrRFeld(OK)
                                                        Else
                                                            AbarRFeld(OK) = DzRFeld(OK)
                                                        End If
                                                        If AbarRFeld(OK) < 0.0 Then AbarRFeld(OK) = 0.0

                                                        ' Inside a bridge, a screening above 4.7 is combined
                                                        ' with the bridge screening DzBrRFeld as energies.
                                                        ' Example: 10 and 10 give −10·log10(0.1 + 0.1) ≈
                                                        ' 6.99. At 4.7 or below, a positive DzBrRFeld
                                                        ' replaces the value.
                                                        If BruckeID > -1 Then
                                                            If AbarRFeld(OK) > 4.7 Then

                                                                If DzBrRFeld(OK) > 0.0 Then _
                                                                AbarRFeld(OK) = -10.0 * Math.Log10(10.0 ^ (-0.1 * AbarRFeld(OK)) +
                                                                10.0 ^ (-0.1 * DzBrRFeld(OK)))

                                                            ElseIf DzBrRFeld(OK) > 0.0 Then
                                                                AbarRFeld(OK) = DzBrRFeld(OK)
                                                            End If
                                                        End If

                                                    Next OK

                                                    'Winkelmaß
                                                    vtrA.X = 0.0
                                                    vtrA.Y = 10.0
                                                    vtrA.Z = 0.0

                                                    ' The bearing from the reflection point to the
                                                    ' source sets the source-side meteorological
                                                    ' correction over ref_ab. The +Y reference in vtrA
                                                    ' stays as set just above.
                                                    vtrE.X = Qu11X_1 - AbArx
                                                    vtrE.Y = Qu11Y_1 - AbAry
                                                    vtrE.Z = 0.0

                                                    If vtrE.X <> 0.0 Or vtrE.Y <> 0.0 Then
                                                        w1cmin = Geometrie.Vector3Angle(vtrA, vtrE)
                                                    End If

                                                    If vtrE.X < 0.0 Then w1cmin = 2.0 * Math.PI - w1cmin

                                                    winkelGrad = Geometrie.Degrees(w1cmin)

                                                    If winkelGrad >= 360.0 Then winkelGrad = 0

                                                    Call CmetKalk(winkelGrad, ref_ab, Qu11h_RelDz, IP11h_1Rel, Cmin_Qu,
                                                                  Cmet_E_Qu, _
                                                                  Cmet_N_Qu)

                                                    ' The same bearing step toward the receiver gives
                                                    ' the receiver-side correction over ab_refxy_ip.
                                                    vtrE.X = IP11X_1 - AbArx
                                                    vtrE.Y = IP11Y_1 - AbAry
                                                    vtrE.Z = 0.0

                                                    If vtrE.X <> 0.0 Or vtrE.Y <> 0.0 Then
                                                        w1cmin = Geometrie.Vector3Angle(vtrA, vtrE)
                                                    End If

                                                    If vtrE.X < 0.0 Then w1cmin = 2.0 * Math.PI - w1cmin

                                                    winkelGrad = Geometrie.Degrees(w1cmin)

                                                    If winkelGrad >= 360.0 Then winkelGrad = 0

                                                    Call CmetKalk(winkelGrad, ab_refxy_ip, Qu11h_RelDz, IP11h_1Rel, _
                                                                  Cmin_IP, Cmet_E_IP, Cmet_N_IP)

                                                    ' Per correction, the larger of the two legs is
                                                    ' kept.
                                                    Cmin_WLe = Math.Max(Cmin_Qu, Cmin_IP)
                                                    Cmet_E_WLe = Math.Max(Cmet_E_Qu, Cmet_E_IP)
                                                    Cmet_N_WLe = Math.Max(Cmet_N_Qu, Cmet_N_IP)

                                                    ' As on the bridge path, the solid-angle term is
                                                    ' added only in the GL10 or emission-type-1 form.
                                                    ' Here it is computed over the unfolded horizontal
                                                    ' length.
                                                    DOmgeFeld = 0.0
                                                    If Setup.GL10Flag = 1 Or EMITyp = 1 Then
                                                        Call DOmega(xy_abPkt, Qu11h_RelDz, IP11h_1Rel, DOmgeFeld)
                                                    End If

                                                    DOmgeF = DOmgeFeld

                                                    For OK As Integer = 1 To 8

                                                        ' An octave is counted only if 1/OktavL exceeds the
                                                        ' face-size value. With a value of 0.8, octaves with
                                                        ' OktavL of 1.25 or more add nothing for this edge.
                                                        If (1.0 / OktavL(OK)) > bbs_Cmet_0_pkt02 Then

                                                            alpha = AlphaL(OK) * dist_Refl3D
                                                            If Setup.Agr_Aatm_Cmet_0 Then
                                                                alpha = 0.0
                                                            End If

                                                            DIMwRefl = 0.0
                                                            ' Bearing of the reflection point seen from the
                                                            ' source, measured against a point 10 north of it.
                                                            ' It is wrapped into 0–360° before the directivity
                                                            ' lookup.
                                                            w1cmin = Geometrie.GetAngle123(AbArx, AbAry, Qu11X_1, Qu11Y_1, Qu11X_1, Qu11Y_1 + 10.0)
                                                            winkelGrad = Geometrie.Degrees(w1cmin)
                                                            If winkelGrad < 0.0 Then winkelGrad = 360.0 + winkelGrad
                                                            If winkelGrad < 0.0 Then winkelGrad = 360.0 + winkelGrad
                                                            If winkelGrad > 360.0 Then winkelGrad = winkelGrad - 360.0

                                                            If QuellArt = QArt_Enum.PQ Or _
                                                                QuellArt = QArt_Enum.PQ_vor_Geb Or _
                                                                QuellArt = QArt_Enum.Pq_über_Dach Then

                                                                ' Directivity is looked up only for point sources
                                                                ' that carry a Directivity table. Otherwise DIMwRefl
                                                                ' stays 0.
                                                                If Not IsNothing(PointObject(RI).Directivity) Then

                                                                    Call DIBestimmung(winkelGrad, _
                                                                                PointObject(RI).Directivity, DIMwRefl)

                                                                End If

                                                            End If

                                                            If Kanten(ReflKante).Art = 8 Then

                                                                'Falls andere Seite -1 und die aktuelle Seite nicht - 
                                                                'anderes Einfallswinkel ansetzen für andere Seite

                                                                If lr_temp = 1 Then

                                                                    ' A face with no fixed value (−1) uses per-octave
                                                                    ' absorption of the screen object instead:
                                                                    ' −10·log10(1 − α). α = 0.5 gives about 3.01.
                                                                    ' lr_temp is set only when the faces differ, and
                                                                    ' when they match neither face is −1, so these tests
                                                                    ' fail anyway.
                                                                    If Kanten(ReflKante).RL_R = -1.0 Then

                                                                        cRel = -10.0 * Math.Log10(1.0 - _
                                                                       ScreenObject(Kanten(ReflKante).No).Absorption_R(OK))

                                                                    End If

                                                                Else
                                                                    If Kanten(ReflKante).RL_L = -1.0 Then

                                                                        cRel = -10.0 * Math.Log10(1.0 - _
                                                                       ScreenObject(Kanten(ReflKante).No).Absorption_L(OK))

                                                                    End If
                                                                End If
                                                            End If
                                                            ' Same loss balance as the bridge path. The
                                                            ' spreading term here is dz_uber over the reflected
                                                            ' 3D length, and directivity uses the bearing to the
                                                            ' reflection point.
                                                            Cmins = -cRel - dz_uber - alpha - AgrRFeld(OK) - AbarRFeld(OK) + DOmgeF + DIMwRefl


                                                            Select Case QuellArt

                                                                Case QArt_Enum.PQ, QArt_Enum.PQ_vor_Geb, QArt_Enum.Pq_über_Dach

                                                                    OktavReferenz(OK) = PointObject(RI).OktavReferenz(OK)

                                                                Case QArt_Enum.Linie

                                                                    OktavReferenz(OK) = LineObject(RI).OktavReferenz(OK)

                                                                Case QArt_Enum.waag_Fq

                                                                    OktavReferenz(OK) = HAreaObject(RI).OktavReferenz(OK)

                                                                Case QArt_Enum.senkr_Fq

                                                                    OktavReferenz(OK) = VAreaObject(RI).OktavReferenz(OK)

                                                            End Select

                                                            DifferenzD = OktavReferenz(OK) + Cmins - Cmin_WLe + AbdB
                                                            DifferenzE = OktavReferenz(OK) + Cmins - Cmet_E_WLe + AbdB
                                                            DifferenzN = OktavReferenz(OK) + Cmins - Cmet_N_WLe + AbdB

                                                            ' ringV scales only this edge's term, not what the
                                                            ' bridge path and earlier edges already added. Edges
                                                            ' where ringV is 0 never get here because of
                                                            ' the ringV test further up.
                                                            LogaRInd_1Q_Okt_AlleAb_D(OK) = LogaRInd_1Q_Okt_AlleAb_D(OK) + ringV * (10.0 ^ (0.1 * DifferenzD))
                                                            LogaRInd_1Q_Okt_AlleAb_E(OK) = LogaRInd_1Q_Okt_AlleAb_E(OK) + ringV * (10.0 ^ (0.1 * DifferenzE))
                                                            LogaRInd_1Q_Okt_AlleAb_N(OK) = LogaRInd_1Q_Okt_AlleAb_N(OK) + ringV * (10.0 ^ (0.1 * DifferenzN))

                                                        End If
                                                    Next OK

                                                Case LArt_Enum.Straße

                                                    If Kanten(ReflKante).Art = 8 Then

                                                        'Falls andere Seite -1 und die aktuelle Seite nicht - 
                                                        'anderes Einfallswinkel ansetzen für andere Seite

                                                        If lr_temp = 1 Then

                                                            If Kanten(ReflKante).RL_R = -1.0 Then

                                                                ' Roads take the face absorption from octave slot 5
                                                                ' alone, because the road calculation below works
                                                                ' with a single cRel rather than per octave.
                                                                cRel = -10.0 * Math.Log10(1.0 - _
                                                                ScreenObject(Kanten(ReflKante).No).Absorption_R(5))

                                                            End If

                                                        Else
                                                            If Kanten(ReflKante).RL_L = -1.0 Then

                                                                cRel = -10.0 * Math.Log10(1.0 - _
                                                                ScreenObject(Kanten(ReflKante).No).Absorption_L(5))

                                                            End If

                                                        End If

                                                    End If

                                                    'Strassen streifen ungleich
                                                    If RoadObject(RI).StrBreite > 1.0 Then StrBFaktor = 3.01

                                                    ' StrBFaktor is set to 3.01 only for roads wider
                                                    ' than 1. It is then passed to ReflRLSAusbreit
                                                    ' together with the road's emission value.
                                                    ReflCmin = 0

                                                    ' VBUS first gets two meteorological terms from
                                                    ' DmetKalk for the heights and unfolded length. It
                                                    ' then floors the screening with a height-based
                                                    ' minimum.
                                                    If Setup.RegRoad = Road.VBUS Then

                                                        Call DmetKalk(
                                                        Qu11h_RelDz, IP11h_1Rel, xy_abPkt, Cmet_W_WLe, Cmet_S_WLe)

                                                        ' The mean height over the path is weighted by leg
                                                        ' length. Example: HK1 4 over 30 and HK2 6 over 70
                                                        ' give 5.4.
                                                        If Dz < 4.8 Then
                                                            Call BestimmeHm(ref_ab, hRefl_bis_Qu, AbArx, AbAry, thoehe,
                                                                              Qu11X_1, Qu11Y_1, Qu11h_Abs, HK1)
                                                            Call BestimmeHm(ab_refxy_ip, hreflKAbs11, AbArx, AbAry,
                                                                            thoehe, IP11X_1, IP11Y_1, IP11h_1Abs, HK2)
                                                            HKFeldmittel = (HK1 * ref_ab + HK2 * ab_refxy_ip) / xy_abPkt
                                                            ' Example: mean height 5 over dist_Ges 100 gives
                                                            ' 5/100·(34 + 6) = 2.0, so CminRange = 2.8, floored
                                                            ' at 0. Dz 1 then becomes AbsDiff 2.8.
                                                            CminRange = 4.8 - HKFeldmittel / dist_Ges * (34.0 + 600.0 /
                                                                dist_Ges)
                                                            If CminRange < 0.0 Then CminRange = 0.0
                                                            AbsDiff = Math.Max(Dz, CminRange)
                                                        Else

                                                            AbsDiff = Dz
                                                        End If

                                                        ReflRLSAusbreit(AbdB, RoadObject(RI).LmEReferenz, StrBFaktor, abst_IP_Spiegel,
                                                                        hRefl_bis_Qu, hreflKAbs11, cmin1gesamtw, AbsDiff, cRel,
                                                                        ringV, Cmet_W_WLe, Cmet_S_WLe)
                                                    End If

                                                    'RLS 90

                                                    If Setup.RegRoad = Road.RLS90 Then
                                                        'Bestimme Cmin

                                                        If Dz > 0.0 Then
                                                            ' Under RLS90, a positive Dz is used unchanged.
                                                            ' Otherwise the height term is taken with the
                                                            ' opposite sign and capped at 0, so with the same
                                                            ' numbers CminRange = −2.8 and AbsDiff = 0 + 2.8.
                                                            CminRange = 0.0
                                                        Else
                                                            Call BestimmeHm(ref_ab, hRefl_bis_Qu, AbArx, AbAry, thoehe,
                                                                              Qu11X_1, Qu11Y_1, Qu11h_AbsDz, HK1)
                                                            Call BestimmeHm(ab_refxy_ip, hreflKAbs11, AbArx, AbAry,
                                                                            thoehe, IP11X_1, IP11Y_1, IP11h_1Abs, HK2)
                                                            HKFeldmittel = (HK1 * ref_ab + HK2 * ab_refxy_ip) / xy_abPkt
                                                            CminRange = HKFeldmittel / dist_Ges * (34.0 + 600.0 / dist_Ges) - 4.8
                                                            If CminRange > 0.0 Then CminRange = 0.0
                                                        End If

                                                        'Minderung für Strassenstreifen
                                                        AbsDiff = Dz - CminRange

                                                        ReflRLSAusbreit(AbdB, RoadObject(RI).LmEReferenz, StrBFaktor, abst_IP_Spiegel,
                                                                        hRefl_bis_Qu, hreflKAbs11, cmin1gesamtw, AbsDiff, cRel, ringV,
                                                                        Cmet_W_WLe, Cmet_S_WLe)
                                                    End If


                                                    If Setup.RegRoad = Road.NMPBInterim Then

                                                        ' AusbreitStrasseNMPB is called with the mirror
                                                        ' point as the source position. It returns the total
                                                        ' level, three blend weights and per-band level and
                                                        ' screening arrays for the two conditions.
                                                        AusbreitStrasseNMPB(True, anzRef_transfer, AbdB, Varx_Qu11X_UZRef, Varx_Qu11Y_UZRef,
                                                                            Qu11h_AbsDz, Qu11h_RelDz, _
                                                                            AbArx, AbAry, ReflRelHoeheGuenXK, thoehe,
                                                                            RI, AI,
                                                                            GesamtpegelD,
                                                                            RwStreuD,
                                                                            RwStreuE,
                                                                            RwStreuN,
                                                                            PegelFeldD,
                                                                            AbschirmFeldD,
                                                                            PegelFeldWB,
                                                                            AbschirmFeldWB)


                                                        'Summation über alle Frequenzbänder
                                                        For sin As Integer = 2 To 7

                                                            'Wirkanteil der reflektierten Strahlen
                                                            ReflekPegDWirkt = (RoadObject(RI).LmEReferenz + NMPBSpek(sin) + AbdB - cRel) + 10.0 * Math.Log10(ringV)

                                                            ' 10·log10(ringV) applies the edge weight in dB. It
                                                            ' is finite here because edges with ringV 0 were
                                                            ' dropped.
                                                            reflekPegelFeldD = ReflekPegDWirkt - GesamtpegelD - AatmFeld(sin) - PegelFeldD(sin) - AbschirmFeldD(sin)
                                                            reflekPegelFeldWB = ReflekPegDWirkt - GesamtpegelD - AatmFeld(sin) - PegelFeldWB(sin) - AbschirmFeldWB(sin)

                                                            ' Each band adds a blend of the two conditions as
                                                            ' energies. A weight RwStreuD of 0.3 takes 30 % from
                                                            ' the first field and 70 % from the second.
                                                            LogaVerkehr_1Q_R_1Ab_D = LogaVerkehr_1Q_R_1Ab_D + RwStreuD * _
                                                            (10.0 ^ (0.1 * reflekPegelFeldD)) + (1.0 - RwStreuD) * _
                                                            (10.0 ^ (0.1 * reflekPegelFeldWB))

                                                            LogaVerkehr_1Q_R_1Ab_E = LogaVerkehr_1Q_R_1Ab_E + RwStreuE * _
                                                            (10.0 ^ (0.1 * reflekPegelFeldD)) + (1.0 - RwStreuE) * _
                                                            (10.0 ^ (0.1 * reflekPegelFeldWB))

                                                            LogaVerkehr_1Q_R_1Ab_N = LogaVerkehr_1Q_R_1Ab_N + RwStreuN * _
                                                            (10.0 ^ (0.1 * reflekPegelFeldD)) + (1.0 - RwStreuN) * _
                                                            (10.0 ^ (0.1 * reflekPegelFeldWB))
                                                        Next sin

                                                    End If

                                                Case LArt_Enum.Schiene

                                                    'RVBUS-CH
                                                    If Setup.RegRail = RailRoad.VBUSCH Then

                                                        ' Under VBUSCH the two meteorological terms come
                                                        ' from DmetKalk, as for VBUS roads. Other rail rules
                                                        ' pass on whatever Cmet_W_WLe and Cmet_S_WLe hold.
                                                        Call DmetKalk(
                                                        Qu11h_RelDz, IP11h_1Rel, xy_abPkt, Cmet_W_WLe, Cmet_S_WLe)

                                                    End If

                                                    ' Same minimum-screening rule as RLS90: a positive
                                                    ' Dz is used unchanged, otherwise the capped height
                                                    ' term is subtracted.
                                                    If Dz > 0.0 Then

                                                        CminRange = 0.0

                                                    Else

                                                        Call BestimmeHm(ref_ab, hRefl_bis_Qu, AbArx, AbAry, thoehe,
                                                                              Qu11X_1, Qu11Y_1, Qu11h_AbsDz, HK1)
                                                        Call BestimmeHm(ab_refxy_ip, hreflKAbs11, AbArx, AbAry,
                                                                            thoehe, IP11X_1, IP11Y_1, IP11h_1Abs, HK2)
                                                        HKFeldmittel = (HK1 * ref_ab + HK2 * ab_refxy_ip) / xy_abPkt
                                                        CminRange = HKFeldmittel / dist_Ges * (34.0 + 600.0 / dist_Ges) - 4.8
                                                        If CminRange > 0.0 Then CminRange = 0.0

                                                    End If

                                                    AbsDiff = Dz - CminRange


                                                    'Nebenrechnung für Miss-Reflexion
                                                    Call Geometrie.SpiegelP(Kanten(ReflKante).x1, Kanten(ReflKante).y1,
                                                                  Kanten(ReflKante).x2, Kanten(ReflKante).y2,
                                                                  Qu11X_A, Qu11Y_A,
                                                                  SpiegelA_X, SpiegelA_Y)

                                                    ' Both ends of the line source are mirrored at the
                                                    ' edge, and the mirrored end closer to the
                                                    ' reflection point is taken for the angle.
                                                    Call Geometrie.SpiegelP(Kanten(ReflKante).x1, Kanten(ReflKante).y1,
                                                                  Kanten(ReflKante).x2, Kanten(ReflKante).y2,
                                                                  Qu11X_E, Qu11Y_E,
                                                                  SpiegelE_X, SpiegelE_Y)

                                                    If Geometrie.Dist(SpiegelA_X, SpiegelA_Y, AbArx, AbAry) < Geometrie.Dist(SpiegelE_X, SpiegelE_Y,
                                                                                           AbArx, AbAry) Then

                                                        GLx = SpiegelA_X
                                                        GLy = SpiegelA_Y

                                                    Else

                                                        GLx = SpiegelE_X
                                                        GLy = SpiegelE_Y

                                                    End If

                                                    ' The angle lies between the 3D ray from the mirror
                                                    ' point to the receiver and the horizontal direction
                                                    ' from the mirror point to that mirrored end. A zero
                                                    ' horizontal direction keeps abWinkG from earlier.
                                                    vtrA.X = IP11X_1 - Varx_Qu11X_UZRef
                                                    vtrA.Y = IP11Y_1 - Varx_Qu11Y_UZRef
                                                    vtrA.Z = IP11h_1Abs - Qu11h_AbsDz

                                                    vtrE.X = GLx - Varx_Qu11X_UZRef
                                                    vtrE.Y = GLy - Varx_Qu11Y_UZRef
                                                    vtrE.Z = 0.0

                                                    If vtrE.X <> 0.0 Or vtrE.Y <> 0.0 Then
                                                        abWinkG = Geometrie.Vector3Angle(vtrA, vtrE)
                                                    End If

                                                    ' The angle term ranges from 10·log10(0.22) ≈ −6.58
                                                    ' when the sine is 0 to 10·log10(1.49) ≈ 1.73 when
                                                    ' the sine is 1.
                                                    AbdBQ = 10.0 * Math.Log10(0.22 + 1.27 * _
                                                            Math.Sin(abWinkG) ^ 2.0)

                                                    ' ReflS03Ausbreit receives the rail emission, both
                                                    ' angle offsets, the path lengths, the face top, the
                                                    ' screening, the face loss, the edge weight and the
                                                    ' two meteorological terms.
                                                    ReflS03Ausbreit(AbdB, AbdBQ, RailObject(RI).LmEReferenz, abst_IP_Spiegel,
                                                                    hRefl_bis_Qu, hreflKAbs11, cmin1gesamtw, AbsDiff, cRel, ringV,
                                                                    Cmet_W_WLe, Cmet_S_WLe)

                                                Case LArt_Enum.Schiene_14

                                            End Select

                                        End If

                                    End If

                                End If

                            End If

                        End If 'Intersection mit Schnittpunkt berechnet (0 oder 1 Schnittpunkt)

                    End If ' (Kantenintersect)

                End If 'Reflexion der Kante verhindert

            End If 'Prüfung Reflexion der Kante war vorhanden

        Next k

        ' Advancing the stamp makes every edge fresh for the next call, so KantenStrahlIDRef never
        ' has to be cleared.
        StrahlIDRef = StrahlIDRef + 1


    End Sub


End Class
