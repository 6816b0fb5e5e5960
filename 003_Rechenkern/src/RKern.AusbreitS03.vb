' Computes sound propagation from one source point on a rail segment to the current receiver,
' whose position is held in the shared IP11 fields. AusbreitS03 produces a single reference level
' plus diagnostic sums, while AusbreitS03_14 produces per-band energy sums for two or three source
' heights. Both first derive the source height from the rail object, then work out distance,
' directivity and attenuation terms, and then call the shared shielding routines and the
' reflection routines. VoxelReflexionIP gathers reflecting edges around the receiver, and
' Mach_ReflexKFeld appends those around the source point, so VoxelReflexionIP must run first.
' Small helpers blend ground factors and compute per-band diffraction and ground terms.
Imports Rechenkern.Mathematik
Imports Rechenkern.Geometrie
Imports System.Math
Imports System.Xml

Partial Public Class RKern




    ''' <summary>
    ''' Writes one XML element called Name containing the RGB colour and the three vertex
    ''' coordinates. Testwriter must already be open and positioned where a child element is
    ''' allowed. Each Double uses its default ToString, so the decimal separator follows the current
    ''' thread culture.
    ''' </summary>
    Friend Sub TestWriteTriangle(Name As String, X1 As Double, Y1 As Double, Z1 As Double, _
    X2 As Double, Y2 As Double, Z2 As Double, _
    X3 As Double, Y3 As Double, Z3 As Double, R As Integer, G As Integer, B As Integer)
        Testwriter.WriteStartElement(Name)
        Testwriter.WriteElementString("ColorR", R.ToString())
        Testwriter.WriteElementString("ColorG", G.ToString())
        Testwriter.WriteElementString("ColorB", B.ToString())
        Testwriter.WriteElementString("X1", X1.ToString)
        Testwriter.WriteElementString("Y1", Y1.ToString())
        Testwriter.WriteElementString("Z1", Z1.ToString())
        Testwriter.WriteElementString("X2", X2.ToString())
        Testwriter.WriteElementString("Y2", Y2.ToString())
        Testwriter.WriteElementString("Z2", Z2.ToString())
        Testwriter.WriteElementString("X3", X3.ToString)
        Testwriter.WriteElementString("Y3", Y3.ToString())
        Testwriter.WriteElementString("Z3", Z3.ToString())
        Testwriter.WriteEndElement()
    End Sub

    Friend Sub BestimmeGStrichTrajet(dp As Double, Gs As Double, zs As Double, zr As Double, GTrajet As Double, ByRef GStrichTrajet As Double)
        Dim hs As Double
        ' hs is the blending distance, which grows with the summed source and receiver heights.
        ' For example, zs = 1 and zr = 4 give hs = 150.
        hs = 30 * (zs + zr)
        ' Beyond hs the path ground factor is used unchanged. Closer in, the result is a linear
        ' blend that equals Gs at dp = 0 and reaches GTrajet at dp = hs.
        If dp > hs Then
            GStrichTrajet = GTrajet
        Else
            ' Worked example: dp = 60 and hs = 150 give 0.4 * GTrajet + 0.6 * Gs. With GTrajet =
            ' 0.5 and Gs = 0 the result is 0.2. If zs and zr are both zero, hs is 0 and this
            ' branch divides by zero.
            GStrichTrajet = dp * GTrajet / hs + Gs * (1 - dp / hs)
        End If
    End Sub

    ''' <summary>
    ''' Only bands 2 to 7 are written. Krf is applied only when HinSchnittIndex &gt; 0, and eweg
    ''' must then be nonzero. For small Fresnel2, Krf is about 3. For large Fresnel2, Krf approaches
    ''' 1.
    ''' </summary>
    Friend Sub DeltaDiffBest(HinSchnittIndex As Double, ZTestH As Double, ZTestF As Double, eweg As Double, ByRef DeltaDifH_SR() As Double, ByRef DeltaDifF_SR() As Double)
        ' Fresnel2 and Krf are recomputed for every band, because OktavL differs from band to
        ' band. The arrays passed in must reach at least index 7.
        Dim Fresnel2, Krf, xz As Double
        For i As Integer = 2 To 7
            If HinSchnittIndex > 0 Then
                Fresnel2 = (5 * OktavL(i) / eweg) ^ 2
                Krf = (1 + Fresnel2) / (0.3333333 + Fresnel2)
            Else
                Krf = 1
            End If

            ' xz scales the path difference ZTestH or ZTestF per band. For OktavL(i) = 0.68 and
            ' Krf = 1, xz is about 58.8.
            xz = 40 / OktavL(i) * Krf

            ' The -2 threshold keeps the Log10 argument at 1 or more. For xz = 58.8 and ZTestH =
            ' 0.1, the argument is 8.88 and the result is about 9.5 dB.
            If xz * ZTestH >= -2 Then
                DeltaDifH_SR(i) = 10 * Log10(3 + xz * ZTestH)
            Else
                DeltaDifH_SR(i) = 0
            End If
            ' Both results are clamped to the range 0 to 25 dB. Large path differences therefore
            ' saturate at 25 dB.
            If DeltaDifH_SR(i) < 0 Then DeltaDifH_SR(i) = 0
            If DeltaDifH_SR(i) > 25 Then DeltaDifH_SR(i) = 25

            ' Same computation as for ZTestH, but for the second path difference. It shares the xz
            ' value of the current band.
            If xz * ZTestF >= -2 Then
                DeltaDifF_SR(i) = 10 * Log10(3 + xz * ZTestF)
            Else
                DeltaDifF_SR(i) = 0
            End If
            If DeltaDifF_SR(i) < 0 Then DeltaDifF_SR(i) = 0
            If DeltaDifF_SR(i) > 25 Then DeltaDifF_SR(i) = 25
        Next i
    End Sub
    ''' <summary>
    ''' Single-path overload with the same Krf, xz, threshold and clamping rules as the two-path
    ''' version. It is used when only one path difference is needed.
    ''' </summary>
    Friend Sub DeltaDiffBest(HinSchnittIndex As Double, ZTestHF As Double, eweg As Double, ByRef DeltaDifHF_SR() As Double)
        Dim Fresnel2, Krf, xz As Double
        For i As Integer = 2 To 7
            If HinSchnittIndex > 0 Then
                Fresnel2 = (5 * OktavL(i) / eweg) ^ 2
                Krf = (1 + Fresnel2) / (0.3333333 + Fresnel2)
            Else
                Krf = 1
            End If
            ' xz is built exactly as in the two-path overload, so both overloads give identical
            ' values for equal inputs.
            xz = 40 / OktavL(i) * Krf
            If xz * ZTestHF >= -2 Then
                DeltaDifHF_SR(i) = 10 * Log10(3 + xz * ZTestHF)
            Else
                DeltaDifHF_SR(i) = 0
            End If

            ' The clamp to the range 0 to 25 dB matches the two-path overload.
            If DeltaDifHF_SR(i) < 0 Then DeltaDifHF_SR(i) = 0

            If DeltaDifHF_SR(i) > 25 Then DeltaDifHF_SR(i) = 25

        Next i
    End Sub

    ''' <summary>
    ''' Fills AsolH(2) to AsolH(7) with a ground term per band from the source height zs, the
    ''' receiver height zr, the distance dp1, the path ground factor Gtrajet and the blended factor
    ''' GStrichtrajet. dp1 must be nonzero, because it divides xe1.
    ''' </summary>
    Friend Sub BestimmeAsolH(zs As Double, zr As Double, dp1 As Double, Gtrajet As Double, GStrichtrajet As Double, ByRef AsolH() As Double)
        Dim FCKurz, HK1, xe1, xe3, GK1, Wurz, Nenner1, Nenner2, ExpArg, Faktor1 As Double
        Dim Zaehler, Faktor2, HK2 As Double

        ' A ground factor of exactly zero short-circuits every band to -3. This also keeps the
        ' zero power terms in Wurz out of the calculation.
        If Gtrajet = 0 Then
            For I As Integer = 2 To 7
                AsolH(I) = -3
            Next I
            Exit Sub
        End If
        ' HK1 is the lower bound applied to every band. For example, GStrichtrajet = 0.2 gives
        ' -2.4, and GStrichtrajet = 1 gives 0.
        HK1 = -3 * (1 - GStrichtrajet)

        For Io As Integer = 2 To 7
            FCKurz = OktavF(Io)
            ' Wurz depends on the band value OktavF(Io) and on Gtrajet. It feeds both the
            ' denominator and the exponential correction of Faktor1.
            Wurz = 0.0185 * (FCKurz ^ 2.5 * Gtrajet ^ 2.6) / (FCKurz ^ 1.5 * Gtrajet ^ 2.6 + 1.3 * 10 ^ 3 * FCKurz ^ 0.75 * Gtrajet ^ 1.3 + 1160 * 10 ^ 3)
            Nenner1 = 1 + Wurz * dp1
            ExpArg = -Sqrt(Wurz * dp1)
            Nenner2 = 1 + 3 * Wurz * dp1 * Exp(ExpArg)
            Zaehler = dp1 * Nenner2

            ' Faktor1 equals dp1 * (1 + 3w·dp1·e^(-√(w·dp1))) / (1 + w·dp1), with w = Wurz. As
            ' w·dp1 approaches 0, Faktor1 tends to dp1.
            Faktor1 = Zaehler / Nenner1
            Faktor2 = PI2_c * FCKurz
            ' HK2 and Faktor1 / Faktor2 define the same quadratic in height that is applied to
            ' both zs and zr. xe1 scales their product by the inverse square of dp1.
            HK2 = Sqrt(2 * Faktor1 / Faktor2)
            xe1 = 4 * Faktor2 * Faktor2 / (dp1 * dp1)

            AsolH(Io) = -10 * Log10(xe1 * (zs * zs - HK2 * zs + Faktor1 / Faktor2) * _
                                                    (zr * zr - HK2 * zr + Faktor1 / Faktor2))
            ' Results below HK1 are raised to HK1, so the band values never fall below the bound
            ' set by GStrichtrajet.
            If AsolH(Io) < HK1 Then AsolH(Io) = HK1

        Next Io
    End Sub

    ''' <summary>
    ''' Computes LmiReferenz for one source point PMit on segment AI of rail object RI, as seen from
    ''' the receiver IP11. It writes the day and evening metric terms when the VBUSCH rule set is
    ''' active, and it accumulates diagnostics into ErgebnisPegelS03_Day/Evening when IPNr is not
    ''' -1. It also sets the shared field sm3dl.
    ''' </summary>
    Friend Sub AusbreitS03(sm2dl As Double, S03dl As Double, PMitX As Double, PMitY As Double, _
    P11X As Double, P11Y As Double, P22X As Double, P22Y As Double, RI As Integer, AI As Integer, _
    ByRef LmiReferenz As Double, ByRef DmetDay As Double, ByRef DmetEvening As Double)

        Dim Index_P As Integer
        Dim freifeld As Boolean = False
        Dim FreifeldBr As Boolean
        Dim Gamma2_geo, Abar_k, Dz As Double
        Dim RefK(0) As Double
        Dim PRefX, PRefY As Double
        Dim Vdl, cRefl As Double
        Dim AnzBr As Integer = 0
        Dim AnzHin As Integer
        Dim Adif, Agamma, DoppeltEin, Aatm_Sum, Abar_sum As Double
        Dim Bridge As Boolean = False
        Dim HHin As Double
        Dim SmHin As Double
        Dim Hm As Double
        Dim NrBr As Integer
        Dim KIndex, Brunr As Integer
        Dim SchnittY, SchnittX, SchnittZ As Double
        Dim eLinksX As Double
        Dim eLinksY As Double
        Dim qLinks As Boolean
        Dim Abstand As Double

        Dim Hgelände As Double
        Dim Calpha As Double
        Dim h, hFlaeche As Double

        Dim Agr_Wasser As Double

        ' Hgelände is the terrain height at the source point. Relative objects add it to the track
        ' height. Absolute objects subtract it to get the height above ground.
        GelandeHohe(RailObject(RI).Is_Abs, PMitX, PMitY, RailObject(RI).Bridge(AI), Hgelände)

        If Not RailObject(RI).Is_Abs Then
            ' On a sloped object the height is interpolated along the segment using the 2D
            ' distance from the segment start. Otherwise the height of point AI is used directly.
            If RailObject(RI).IsSteig = True Then
                Abstand = Rechenkern.Geometrie.Dist(RailObject(RI).x1(AI), RailObject(RI).y1(AI), _
                                       PMitX, PMitY)
                hAufLinie_inAbst(Abstand, RailObject(RI).l2D(AI), RailObject(RI).zRel(AI), RailObject(RI).zRel(AI + 1), Calpha)
            Else
                Calpha = RailObject(RI).zRel(AI)
            End If
            h = Calpha + Hgelände
            hFlaeche = Calpha

            sm3dl = Dist3D(PMitX, PMitY, h, IP11X, IP11Y, IP11hAbs)
        Else
            If RailObject(RI).IsSteig = True Then
                Abstand = Rechenkern.Geometrie.Dist(RailObject(RI).x1(AI), RailObject(RI).y1(AI), _
                                        PMitX, PMitY)
                hAufLinie_inAbst(Abstand, RailObject(RI).l2D(AI), RailObject(RI).zAbs(AI), RailObject(RI).zAbs(AI + 1), Calpha)
            Else
                Calpha = RailObject(RI).zAbs(AI)
            End If
            h = Calpha
            sm3dl = Dist3D(PMitX, PMitY, h, IP11X, IP11Y, IP11hAbs)
            ' For absolute objects the height above terrain is floored at 0, so a track lying
            ' below the terrain counts as lying on the ground.
            hFlaeche = Calpha - Hgelände
            If hFlaeche < 0 Then hFlaeche = 0
        End If


        qLinks = False


        Dim LwiFreifeld As Double


        ' Both distances are floored at 0.2 m, which keeps the logarithm and the divisions below
        ' finite when the source and receiver coincide.
        If sm2dl < 0.2 Then sm2dl = 0.2
        If sm3dl < 0.2 Then sm3dl = 0.2

        Dim Agr As Double

        ' Geometric spreading is 10·log10(1/(2π·d²)). For d = 10 m this gives about -28 dB.
        Agr = 10 * Log10(1 / (sm3dl * sm3dl * 2 * Pi))


        'Dämpfung durch Luft
        Dim Aatm As Double
        ' Air absorption is negative and linear in distance, for example -0.5 dB at 100 m.
        Aatm = -sm3dl / 200


        If Setup.RegRail = Rechenkern.RailRoad.VBUSCH Then
            DmetKalk(hFlaeche, IP11hRel, sm2dl, DmetDay, DmetEvening)
        End If '' END Metrik================================================================================================================================================

        ' eLinks is whichever segment end point P11 or P22 lies closer to the receiver. The
        ' direction toward it serves as the horizontal axis of the segment for the directivity
        ' angle.
        If Rechenkern.Geometrie.Dist(P11.X, P11.Y, IP11X, IP11Y) <
                        Rechenkern.Geometrie.Dist(P22.X, P22.Y, IP11X, IP11Y) Then
            eLinksX = P11.X
            eLinksY = P11.Y
        Else
            eLinksX = P22.X
            eLinksY = P22.Y
        End If

        Dim Vka As Vector_3D
        Dim VkL As Vector_3D
        Dim fi As Double

        Vka.X = IP11X - PMitX
        Vka.Y = IP11Y - PMitY
        Vka.Z = IP11hAbs - h

        VkL.X = eLinksX - PMitX
        VkL.Y = eLinksY - PMitY
        VkL.Z = 0

        ' When the source point coincides with that end point, the axis has zero length, so fi
        ' keeps its default of 0. That yields the minimum directivity.
        If Not (VkL.X = 0 And VkL.Y = 0) Then
            fi = Vector3Angle(Vka, VkL)
        End If

        Dim Cmet As Double

        ' Directivity ranges from about -6.6 dB along the segment (fi = 0) to about +1.7 dB
        ' perpendicular to it (fi = π/2).
        Cmet = 10 * Log10(0.22 + 1.27 * Sin(fi) ^ 2)

        Dim DZaune As Double
        '============================================================================================================================================================================= ' Mit
        VoxelAbschirm(IP11X, IP11Y, PMitX, PMitY)
        ' DoppeltEin stays 0 unless the shielding branch below sets it, so an unshielded path adds
        ' no barrier term.
        DoppeltEin = 0

        If AbschKFeld(0) > 0 Then
            Brunr = RailObject(RI).Bridge(AI)
            Call SuchSchirme(False, 0, False, sm2dl, PMitX, PMitY, h, IP11X, IP11Y, IP11hAbs, freifeld, AnzHin, SmHin, NrBr, SchnittX, SchnittY, SchnittZ, HHin, 0)

            ' A bridge that does not itself block the path (FreifeldBr) contributes its edge NrBr
            ' as one more obstacle. That edge is appended after the obstacles found by
            ' SuchSchirme.
            If BridgeAnzahl > 0 And Brunr > -1 Then ' Brunr = Nummer der Brücke 
                Call BruckeAbschirm(False, Brunr, sm2dl, sm3dl, PMitX, PMitY, h, IP11X, IP11Y, IP11hAbs, FreifeldBr)
                If FreifeldBr = True Then
                    If NrBr > -1 Then
                        AnzHin = AnzHin + 1
                        HindernisDBSm(AnzHin) = SmHin
                        HindernisDB(AnzHin).KIndex = NrBr
                        HindernisDB(AnzHin).schnittx = SchnittX
                        HindernisDB(AnzHin).schnitty = SchnittY
                        HindernisDB(AnzHin).Schnittz = SchnittZ
                        HindernisDB(AnzHin).HHin = HHin

                    End If
                End If
            End If
            If AnzHin > -1 Then

                ' The obstacles are sorted by SmHin over entries 0 to AnzHin, so the detour
                ' routines receive them in ascending SmHin order. HindernisDB entries move
                ' together with their keys.
                Array.Sort(HindernisDBSm, HindernisDB, 0, AnzHin + 1)

                Call UmwegUber(freifeld, sm3dl, h, IP11hAbs, sm2dl, AnzHin, Bridge, Dz, PRefX, PRefY, Vdl, 0)
                Call DzUber_Stra_Schie(freifeld, LArt_Enum.Schiene, True, sm3dl, Dz, PRefX, PRefY, Vdl, DZaune, DoppeltEin)
            End If

        End If

        'avert :
        Dim Avert As Double
        Call BestimmeHm(sm2dl, sm3dl, PMitX, PMitY, h, IP11X, IP11Y, IP11hAbs, Hm)
        ' Avert = Hm/d·(34 + 600/d) − 4.8, capped at 0. For example, Hm = 1 and d = 50 give 0.92 −
        ' 4.8 = −3.88.
        Avert = Hm / sm3dl * (34 + 600 / sm3dl) - 4.8
        If Avert > 0 Then Avert = 0

        ' The barrier and ground terms are combined and capped at 0 before foliage is added.
        ' Element 4 of BewuchsFeld is then added on top.
        Abar_sum = -(DoppeltEin + Avert)
        If Abar_sum > 0 Then Abar_sum = 0
        If FoliageAnzahl > 0 Then
            Call BewuchsKalk(LArt_Enum.Schiene, sm3dl, sm2dl, PMitX, PMitY, h, IP11X, IP11Y, IP11hAbs, BewuchsFeld)
            Abar_sum = Abar_sum + BewuchsFeld(4)
        End If


        ' Reflections are only evaluated when reflections are enabled. The Ampel surcharges are
        ' reset before every reflection call.
        If Setup.RefZahl > 0 Then ' Beginn Reflexnanteil================================================================================================================================================
            AmpelZuschlagDay = 0
            AmpelZuschlagEvening = 0
            AmpelZuschlagNight = 0
            Call Reflexion(LArt_Enum.Schiene, QArt_Enum.Linie, 1, RailObject(RI).Is_Aero, -1, RI, AI, -1, P11.X, P11.Y, P22.X, P22.Y, _
                PMitX, PMitY, hFlaeche, h, IP11X, IP11Y, IP11hRel, IP11hAbs, S03dl, sm2dl)

            If Reflector3DAnzahl > 0 Then
                Call ReflexionAn3DRef(LArt_Enum.Schiene, QArt_Enum.Linie, 1, RailObject(RI).Is_Aero, -1, RI, AI, -1, P11.X, P11.Y, P22.X, P22.Y, _
       PMitX, PMitY, hFlaeche, h, IP11X, IP11Y, IP11hRel, IP11hAbs, S03dl, sm2dl)
            End If


        End If   ' Ende Reflexanteil=================================================================================================================================================

        ' Terms are summed in dB. The negative values Agr, Aatm, Avert and Abar_sum lower the
        ' level, and SBonus is subtracted.
        LmiReferenz = RailObject(RI).LmEReferenz + 19.2 + S03dl + Cmet + Agr + Aatm + Avert + Abar_sum - SBonus
        ' Diagnostics accumulate over calls. The Agr and Abar fields receive the negated Avert and
        ' Abar_sum, so they hold positive attenuations, and Anz counts how many contributions were
        ' summed.
        If IPNr <> -1 Then
            ErgebnisPegelS03_Day(RI).CmetWert += DmetDay
            ErgebnisPegelS03_Evening(RI).CmetWert += DmetEvening

            ErgebnisPegelS03_Day(RI).dp += sm3dl

            ErgebnisPegelS03_Day(RI).Aatm -= Aatm

            ErgebnisPegelS03_Day(RI).Agr -= Avert

            ErgebnisPegelS03_Day(RI).Abar -= Abar_sum

            ErgebnisPegelS03_Day(RI).Anz += 1

        End If

    End Sub

    ''' <summary>
    ''' Per-band variant for the rail case. For each source height index (0 and 1, plus 2 when
    ''' Flag5m is set) it writes linear energy sums of the direct and reflected day and night levels
    ''' into LpLogJeAbDay and LpLogJeAbNgiht at (height, band).
    ''' </summary>
    Friend Sub AusbreitS03_14(Flag5m As Boolean, sm2dl As Double, S03dl As Double, _
   PMitX As Double, PMitY As Double, P11X As Double, P11Y As Double, P22X As Double, P22Y As Double, RI As Integer, AI As Integer, _
   ByRef LpLogJeAbDay(,) As Double, ByRef LpLogJeAbNgiht(,) As Double)
        Dim Abar_k, Abar_kEinfach, Agamma, Aatm_F, Abar_F As Double
        Dim Aatm_Sum, Abar_sum As Double

        Dim Vdl, N, Alpha15L_g, Alpha15Lr, LogaDz_, Delta_DP, SumLin_LRef, SumLin_NRef, LogaWirksam, DefaultID As Double
        Dim IPunktX, IPunktY As Double

        Dim PRefX, PRefY As Double
        Dim Dz As Double
        Dim AnzBr As Integer = 0
        Dim AnzHin As Integer
        Dim freifeld As Boolean
        Dim Hm, HindernisLaenge As Double
        Dim Schnitt As Double
        Dim FreifeldBr As Boolean
        Dim HHin As Double
        Dim SmHin As Double

        Dim NrBr, Brunr As Integer
        Dim RefKreturn(0) As Double
        Dim SchnittY, SchnittX, SchnittZ As Double
        Dim eLinksX As Double
        Dim eLinksY As Double
        Dim qLinks As Boolean
        Dim Abstand As Double
        Dim Hgelände As Double
        Dim Calpha As Double

        Dim Gs, Gr, Gm, dgE1, dgE2, dgG1, dgGm, Gtrajet As Double
        Dim L15E1, L15E2, L15gE1, L15gE2 As Double
        Dim TestPunkt As Coord

        Dim Agr_Wasser As Double
        Dim Fzug1 As Double
        Dim Fzug2 As Double
        Dim eStrom0 As Double
        Dim eStromL As Double
        Dim Verteilungssumme As Double
        Dim Li_i As Double
        Dim S03R_Delta As Double
        Dim GesamtPegel As Double
        Dim LwiFreified_L As Double
        Dim O, xq, L15g_, L15_ As Double
        Dim OmegaP_q As Double

        Dim FreiFeldL As Double
        Dim LwiFreifeldNacht As Double
        Dim LiD, LiN As Double

        Dim Hc, L15gF, L15F As Double

        Dim EckeP As Coord
        Dim SchattenP As Coord
        Dim LP As Coord

        Dim jj_a As Double

        Dim Index_P As Integer
        Dim LogaRefD(8), LogaRefN(8) As Double
        Dim AgrIP, CmetIP, AatmIP, AbarIP, OmegaIP As Double

        Dim h(2), hFlaeche(2) As Double
        Dim ZHoehe, ZFlaeche As Double


        GelandeHohe(RailObject(RI).Is_Abs, PMitX, PMitY, RailObject(RI).Bridge(AI), Hgelände)

        ' The source height is derived as in AusbreitS03. ZHoehe is the absolute height, and
        ' ZFlaeche is the height above terrain, floored at 0 for absolute objects.
        If Not RailObject(RI).Is_Abs Then

            If RailObject(RI).IsSteig = True Then
                Abstand = Dist(RailObject(RI).x1(AI), RailObject(RI).y1(AI), _
                                    PMitX, PMitY)
                hAufLinie_inAbst(Abstand, RailObject(RI).l2D(AI), RailObject(RI).zRel(AI), RailObject(RI).zRel(AI + 1), Calpha)
            Else
                Calpha = RailObject(RI).zRel(AI)
            End If

            ZFlaeche = Calpha
            ZHoehe = ZFlaeche + Hgelände

        Else

            If RailObject(RI).IsSteig = True Then
                Abstand = Dist(RailObject(RI).x1(AI), RailObject(RI).y1(AI), _
                                   PMitX, PMitY)
                hAufLinie_inAbst(Abstand, RailObject(RI).l2D(AI), RailObject(RI).zAbs(AI), RailObject(RI).zAbs(AI + 1), Calpha)
            Else
                Calpha = RailObject(RI).zAbs(AI)
            End If

            ZHoehe = Calpha
            ZFlaeche = Calpha - Hgelände
            If ZFlaeche < 0 Then ZFlaeche = 0

        End If

        ' The three source heights sit at the track and 4 m and 5 m above it. Each height drives a
        ' separate pass of the loop below.
        h(0) = ZHoehe
        h(1) = ZHoehe + 4
        h(2) = ZHoehe + 5

        hFlaeche(0) = ZFlaeche
        hFlaeche(1) = ZFlaeche + 4
        hFlaeche(2) = ZFlaeche + 5


        Dim LwiFreifeld As Double

        Dim Io As Integer

        Dim IH As Integer
        Dim Is_Flag5m As Integer

        If Flag5m = True Then
            IH = 2
        Else
            IH = 1
        End If

        qLinks = False

        ' Each pass recomputes sm3dl for its own height, so sm3dl holds the value of the last pass
        ' when the loop ends.
        For Is_Flag5m = 0 To IH
            sm3dl = Dist3D(PMitX, PMitY, h(Is_Flag5m), IP11X, IP11Y, IP11hAbs)


            If sm2dl < 0.2 Then sm2dl = 0.2
            If sm3dl < 0.2 Then sm3dl = 0.2

            'Dämpfung durch Luft

            If sm3dl > 0 Then DsWert = 10.9920986 + BewSchw * Log10(sm3dl)

            ' Air absorption is per band, as the coefficient AlphaL_S03_14(Io) times the 3D
            ' distance, and is recomputed for each height.
            For Io = 1 To 8
                AatmFeld_S03_14(Io) = AlphaL_S03_14(Io) * sm3dl
            Next Io


            Dim Lmw As Double = 0


            If Rechenkern.Geometrie.Dist(P11.X, P11.Y, IP11X, IP11Y) <
            Rechenkern.Geometrie.Dist(P22.X, P22.Y, IP11X, IP11Y) Then
                eLinksX = P11.X
                eLinksY = P11.Y
            Else
                eLinksX = P22.X
                eLinksY = P22.Y
            End If

            Dim Vka As Vector_3D
            Dim VkL As Vector_3D
            Dim fi As Double

            Vka.X = IP11X - PMitX
            Vka.Y = IP11Y - PMitY
            Vka.Z = IP11hAbs - h(Is_Flag5m)

            VkL.X = eLinksX - PMitX
            VkL.Y = eLinksY - PMitY
            VkL.Z = 0

            If Not (VkL.X = 0 And VkL.Y = 0) Then
                fi = Vector3Angle(Vka, VkL)
            End If

            Dim Cmet As Double


            Cmet = 10 * Log10(0.22 + 1.27 * Sin(fi) ^ 2)

            OmegaP_q = 0
            ' OmegaP_q is reset before DOmega so that each height pass starts from 0.
            Call DOmega(sm2dl, hFlaeche(Is_Flag5m), IP11hRel, OmegaP_q)

            Dim DZaune As Double

            '============================================================================================================================================================================= ' Mit
            VoxelAbschirm(IP11X, IP11Y, PMitX, PMitY)
            ' InitDz resets the detour and diffraction state, so obstacles from the previous
            ' height pass do not carry over.
            Call InitDz()

            If AbschKFeld(0) > 0 Then
                Brunr = RailObject(RI).Bridge(AI)
                Call SuchSchirme(False, 0, True, sm2dl, PMitX, PMitY, h(Is_Flag5m), IP11X, IP11Y, IP11hAbs, freifeld, AnzHin, SmHin, NrBr, SchnittX, SchnittY, SchnittZ, HHin, 0)

                If BridgeAnzahl > 0 And Brunr > -1 Then ' Brunr = Nummer der Brücke 
                    Call BruckeAbschirm(False, Brunr, sm2dl, sm3dl, PMitX, PMitY, h(Is_Flag5m), IP11X, IP11Y, IP11hAbs, FreifeldBr)
                    If FreifeldBr = True Then
                        If NrBr > -1 Then
                            AnzHin = AnzHin + 1
                            HindernisDBSm(AnzHin) = SmHin
                            HindernisDB(AnzHin).KIndex = NrBr
                            HindernisDB(AnzHin).schnittx = SchnittX
                            HindernisDB(AnzHin).schnitty = SchnittY
                            HindernisDB(AnzHin).Schnittz = SchnittZ
                            HindernisDB(AnzHin).HHin = HHin

                        End If
                    End If
                End If

                ' The obstacle path runs only when at least one obstacle exists and the direct
                ' path is blocked. Lateral diffraction is added only within
                ' Setup.Lateral_Diffraction_Radius.
                If AnzHin > -1 AndAlso freifeld = False Then

                    If Not freifeld And SeitBeug And sm2dl < Setup.Lateral_Diffraction_Radius Then
                        Call SeitDzKalk(AnzHin, 40, sm2dl, PMitX, PMitY, h(Is_Flag5m), IP11X, IP11Y, IP11hAbs, DzUmRFeld, DzUmLFeld)
                    End If

                    Array.Sort(HindernisDBSm, HindernisDB, 0, AnzHin + 1)


                    ' After sorting, entry 0 is the first obstacle in the SmHin order. Its edge's
                    ' horizontal distance from the source (Hc) and its height above ground decide
                    ' the adjustment below.
                    EckeP.X = Kanten(HindernisDB(0).KIndex).x1
                    EckeP.Y = Kanten(HindernisDB(0).KIndex).y1
                    SchattenP.X = Kanten(HindernisDB(0).KIndex).x2
                    SchattenP.Y = Kanten(HindernisDB(0).KIndex).y2
                    LP.X = PMitX
                    LP.Y = PMitY

                    FindClosestPointOnLineSegment(LP, EckeP, SchattenP, TestPunkt)
                    Hc = Dist(PMitX, PMitY, TestPunkt.X, TestPunkt.Y)
                    HindernisLaenge = Kanten(HindernisDB(0).KIndex).z1Abs - Kanten(HindernisDB(0).KIndex).z1Abs_Boden
                    Schnitt = Kanten(HindernisDB(0).KIndex).z1Abs ' Höhe oberste Kante

                    ' An edge between 0.5 m and 1 m high lying within 2 m of the source has its
                    ' HHin reduced to 70 %. For example, HHin = 2 becomes 1.4.
                    If HindernisLaenge < 1 And HindernisLaenge > 0.5 And Hc < 2 Then ' Fertiggewordenekante
                        HindernisDB(0).HHin = HindernisDB(0).HHin * 0.7
                    End If


                    Call UmwegUber_S03_14(freifeld, sm3dl, h(Is_Flag5m), IP11hAbs, sm2dl, AnzHin, _
                        Dz, PRefX, PRefY, PMitX, PMitY, IP11X, IP11Y, Vdl)

                    Call Schiene_14_DzUber(freifeld, False, AnzHin, sm3dl, Dz, PRefX, PRefY, Vdl, DzFeld)

                End If

            End If

            Dim Adif As Double

            'avert :
            Dim Avert As Double
            Call BestimmeHm(sm2dl, sm3dl, PMitX, PMitY, h(Is_Flag5m), IP11X, IP11Y, IP11hAbs, Hm)

            ' Avert = 4.8 − Hm/d·(34 + 600/d), floored at 0. This is the negated form of the
            ' AusbreitS03 value, kept positive here so it can be subtracted.
            Avert = 4.8 - 2 * Hm / sm3dl * (17 + 300 / sm3dl)
            If Avert < 0 Then Avert = 0

            Call Agr_WasserKalk(sm2dl, PMitX, PMitY, IP11X, IP11Y, Agr_Wasser, Adif)
            '======================================================================================================================================================================================
            Agamma = Avert + Adif
            ' AbarFeld is cleared in every pass. When the path is free it stays 0 in all bands.
            ReDim AbarFeld(8)
            If freifeld = False Then
                For Io = 1 To 8
                    ' The barrier term is reduced by the ground and vertical terms already counted
                    ' in Agamma, and floored at 0.
                    AbarFeld(Io) = DzFeld(Io) - Agamma
                    If AbarFeld(Io) < 0 Then AbarFeld(Io) = 0

                    Abar_F = AbarFeld(Io)
                    If SeitBeug = True Then
                        ' Above the threshold, the paths over the top, to the right, to the left
                        ' and under the bridge are combined energetically as
                        ' −10·log10(Σ10^(−0.1·A)). The over-top path is included only when it is
                        ' positive. At or below the threshold, only a positive bridge value
                        ' replaces the result.
                        If DzFeld(Io) > 4.771212547196624 Then
                            If DzBrFeld(Io) > 0 Then
                                If AbarFeld(Io) > 0 Then
                                    Abar_F = -10 * Log10(10 ^ (-0.1 * AbarFeld(Io)) + _
                                                10 ^ (-0.1 * DzUmRFeld(Io)) + 10 ^ (-0.1 * DzUmLFeld(Io)) + 10 ^ (-0.1 * DzBrFeld(Io)))
                                Else
                                    Abar_F = -10 * Log10( _
                                               10 ^ (-0.1 * DzUmRFeld(Io)) + 10 ^ (-0.1 * DzUmLFeld(Io)) + 10 ^ (-0.1 * DzBrFeld(Io)))
                                End If
                            Else
                                Abar_F = -10 * Log10(10 ^ (-0.1 * AbarFeld(Io)) + _
                                    10 ^ (-0.1 * DzUmRFeld(Io)) + 10 ^ (-0.1 * DzUmLFeld(Io)))
                            End If

                        Else
                            If DzBrFeld(Io) > 0 Then
                                Abar_F = DzBrFeld(Io)
                            End If
                        End If

                        AbarFeld(Io) = Abar_F
                        If AbarFeld(Io) < 0 Then AbarFeld(Io) = 0 'nur für Brücke ???

                    End If

                    ' The barrier term is capped at 25 dB per band.
                    If AbarFeld(Io) > 25 Then AbarFeld(Io) = 25
                Next Io
            End If

            ReDim S03RDelta_14(8)

            ' Source-side reflecting edges are appended after the receiver's edges gathered by
            ' VoxelReflexionIP. SekReflex_14 then returns the per-band reflected levels in
            ' LogaRefD and LogaRefN.
            Call Mach_ReflexKFeld(PMitX, PMitY, IndRMax)
            For Index_P = 1 To Setup.RefZahl_S03_12
                ReDim LogaMRInd_1Q_Okt_AlleAb_D(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_E(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_N(8)
                Call SekReflex_14(VkL, Is_Flag5m, Index_P, RI, AI, PMitX, PMitY, _
                                  hFlaeche(Is_Flag5m), h(Is_Flag5m), IP11X, IP11Y, IP11hRel, IP11hAbs, _
                                  sm2dl, sm3dl, OmegaP_q, LogaRefD, LogaRefN)

            Next Index_P
            For Io = 1 To 8

                ' S03R_Delta is the total propagation change for the band. Directivity and solid
                ' angle raise the level, while spreading, air absorption, ground and barrier terms
                ' lower it.
                S03R_Delta = S03dl + Cmet + OmegaP_q - DsWert - AatmFeld_S03_14(Io) - Agamma - AbarFeld(Io)

                LiD = RailObject(RI).LwOktDay(Is_Flag5m, Io) + S03R_Delta
                LiN = RailObject(RI).LwOktNight(Is_Flag5m, Io) + S03R_Delta

                ' Direct and reflected levels are summed as energies (10^(0.1·L)). The caller
                ' converts the sum back to dB.
                LpLogJeAbDay(Is_Flag5m, Io) = 10 ^ (0.1 * LiD) + 10 ^ (0.1 * LogaRefD(Io))
                LpLogJeAbNgiht(Is_Flag5m, Io) = 10 ^ (0.1 * LiN) + 10 ^ (0.1 * LogaRefN(Io))

                If LogaRefD(Io) > 0 Then
                    ' Only positive reflected levels are added to the running traffic totals,
                    ' which keep growing across calls.
                    LogaVerkehr_1Q_R_1Ab_D = LogaVerkehr_1Q_R_1Ab_D + 10 ^ (0.1 * LogaRefD(Io))
                    LogaVerkehr_1Q_R_1Ab_N = LogaVerkehr_1Q_R_1Ab_N + 10 ^ (0.1 * LogaRefN(Io))
                End If

                ' For diagnostics only band 5 is recorded. The later height pass overwrites the
                ' values of the earlier one.
                If IPNr <> -1 AndAlso Io = 5 Then
                    AgrIP = Agamma
                    CmetIP = Cmet
                    AatmIP = AatmFeld_S03_14(Io)
                    AbarIP = AbarFeld(Io)
                    OmegaIP = OmegaP_q
                End If

            Next Io
        Next Is_Flag5m

        ' Diagnostics use sm3dl, DsWert and the band 5 values from the last height pass and are
        ' added once per call.
        If IPNr <> -1 Then
            ErgebnisPegelS03_Day(RI).dp += sm3dl
            ErgebnisPegelS03_Day(RI).DI += CmetIP
            ErgebnisPegelS03_Day(RI).DOmega += OmegaIP
            ErgebnisPegelS03_Day(RI).Adiv += DsWert
            ErgebnisPegelS03_Day(RI).Aatm += AatmIP
            ErgebnisPegelS03_Day(RI).Agr += AgrIP
            ErgebnisPegelS03_Day(RI).Abar += AbarIP
            ErgebnisPegelS03_Day(RI).Anz += 1

        End If

    End Sub

    ''' <summary>
    ''' Collects every reflecting edge in the voxels around the receiver, meaning edge types 3 and 8
    ''' whose status is not -1. They go into ReflexKFeld starting at index 1, and ReflexKIP holds
    ''' the count.
    ''' </summary>
    Friend Sub VoxelReflexionIP()
        Dim ReVoxelIP, ReVIKI, X1, Y1 As Integer
        Dim RefInd As Integer
        Dim I1, J1 As Integer

        If Setup.RefZahl > 0 Then
            Call VoxelUmPunktIndBest(IP11X, IP11Y, ReVoxelIP, IndRMax)
            RefInd = 1
            For I1 = 0 To ReVoxelIP - 1
                X1 = ReVIndQIPX(I1)
                Y1 = ReVIndQIPY(I1)

                For J1 = 1 To VoxelInt(X1, Y1, 0)
                    ReVIKI = VoxelInt(X1, Y1, J1) ' Kantenindex
                    ' Each edge is stamped with the current StrahlIDDz, so an edge listed in
                    ' several voxels is taken only once in this pass.
                    If KantenStrahlIDDz(ReVIKI) <> StrahlIDDz Then ' Kannte schon abgearbeitet. Nicht doppelt abarbeiten.
                        KantenStrahlIDDz(ReVIKI) = StrahlIDDz
                        If (Kanten(ReVIKI).Art = 3 Or Kanten(ReVIKI).Art = 8) AndAlso Kanten(ReVIKI).Status <> -1 Then  ' Art 3 Wand Art 8 Ufer
                            ReflexKFeld(RefInd) = ReVIKI
                            RefInd = RefInd + 1
                        End If
                    End If

                Next
            Next
            ' nach Abarbeit Strahl Strahlindex um 1 hochsetzen!
            StrahlIDDz = StrahlIDDz + 1
            ReflexKIP = RefInd - 1

        End If

    End Sub

    ''' <summary>
    ''' Appends the reflecting edges around the source point after the ReflexKIP receiver entries
    ''' and writes the new total into ReflexKFeld(0). For example, ReflexKIP = 4 plus two edges
    ''' found here fill indices 5 and 6 and set the total to 6.
    ''' </summary>
    Public Sub Mach_ReflexKFeld(PMitX As Double, PMitY As Double, IndRmax As Integer)

        Dim IP, JP, Rp As Integer
        Dim X1, Y1, ReVoxelPM As Integer

        ' Ermittelt Kantenfeld ReflexKFeld(0 bis ReflexK) für Punkt PM

        Call VoxelUmPunktIndBest(PMitX, PMitY, ReVoxelPM, IndRmax)
        ' Filling starts after the receiver's entries, so ReflexKIP must be current, which means
        ' VoxelReflexionIP has run for this receiver. Each call overwrites the previous source's
        ' entries.
        Rp = ReflexKIP + 1

        For IP = 0 To ReVoxelPM - 1
            X1 = ReVIndQIPX(IP)
            Y1 = ReVIndQIPY(IP)

            ' Unlike VoxelReflexionIP there is no stamp check here, so an edge listed in several
            ' source voxels, or already present among the receiver's entries, appears more than
            ' once.
            For JP = 1 To VoxelInt(X1, Y1, 0)
                If (Kanten(VoxelInt(X1, Y1, JP)).Art = 3 Or Kanten(VoxelInt(X1, Y1, JP)).Art = 8) AndAlso Kanten(VoxelInt(X1, Y1, JP)).Status <> -1 Then
                    ReflexKFeld(Rp) = VoxelInt(X1, Y1, JP)
                    Rp = Rp + 1
                End If
            Next JP
        Next IP
        ReflexKFeld(0) = Rp - 1

    End Sub


End Class
