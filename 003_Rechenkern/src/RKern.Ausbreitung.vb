Imports System.Math
Imports Rechenkern.Geometrie

Partial Public Class RKern

    ''' <summary>
    ''' Ein Weg über Spiegelquellen: die reflektierenden Kanten in Laufrichtung, die
    ''' Reflexionspunkte und die Länge des entfalteten 3D-Weges.
    ''' </summary>
    Private Structure SpiegelWeg
        Public KantenNr() As Integer
        Public RX() As Double
        Public RY() As Double
        Public RZ() As Double
        Public Laenge2D As Double
        Public Laenge3D As Double
    End Structure

    ''' <summary>
    ''' Bodendämpfung nach DIN ISO 9613-2, 7.3.1 (Tabelle 3) für die Oktaven 63 Hz bis 8 kHz in
    ''' Agr(1..8): Quellbereich (hs, Gs), Mittelbereich (Gm) und Empfängerbereich (hr, Gr) über
    ''' die Projektion dp des Weges. Positive Werte dämpfen.
    ''' </summary>
    Friend Sub AgrKalk(ByVal hs As Double, ByVal Gs As Double, ByVal Gm As Double, ByVal Gr As Double, ByVal hr As Double, ByVal dp As Double, ByRef Agr() As Double)
        Dim As_(8), Ar(8) As Double
        Dim q As Double

        If hs < 0 Then hs = 0
        If hr < 0 Then hr = 0

        BodenBereich(hs, Gs, dp, As_)
        BodenBereich(hr, Gr, dp, Ar)

        ' Der Mittelbereich zählt erst, wenn dp länger ist als 30 (hs + hr).
        If dp <= 30.0 * (hs + hr) Then
            q = 0.0
        Else
            q = 1.0 - 30.0 * (hs + hr) / dp
        End If

        For i As Integer = 1 To 8
            If i = 1 Then
                Agr(i) = As_(i) + Ar(i) - 3.0 * q
            Else
                Agr(i) = As_(i) + Ar(i) - 3.0 * q * (1.0 - Gm)
            End If
            If Setup.Agr_Aatm_Cmet_0 Then Agr(i) = 0
        Next i
    End Sub

    ''' <summary>
    ''' As bzw. Ar der Tabelle 3 in DIN ISO 9613-2 für die Höhe h und den Bodenfaktor G.
    ''' </summary>
    Private Shared Sub BodenBereich(ByVal h As Double, ByVal G As Double, ByVal dp As Double, ByVal A() As Double)
        Dim e50 As Double = 1.0 - Exp(-dp / 50.0)
        Dim a_ As Double = 1.5 + 3.0 * Exp(-0.12 * (h - 5.0) ^ 2) * e50 + 5.7 * Exp(-0.09 * h ^ 2) * (1.0 - Exp(-0.0000028 * dp ^ 2))
        Dim b_ As Double = 1.5 + 8.6 * Exp(-0.09 * h ^ 2) * e50
        Dim c_ As Double = 1.5 + 14.0 * Exp(-0.46 * h ^ 2) * e50
        Dim d_ As Double = 1.5 + 5.0 * Exp(-0.9 * h ^ 2) * e50

        A(1) = -1.5
        A(2) = -1.5 + G * a_
        A(3) = -1.5 + G * b_
        A(4) = -1.5 + G * c_
        A(5) = -1.5 + G * d_
        A(6) = -1.5 * (1.0 - G)
        A(7) = -1.5 * (1.0 - G)
        A(8) = -1.5 * (1.0 - G)
    End Sub

    ''' <summary>
    ''' Meteorologiekorrektur der VBUS/VBUSch für Tag und Abend (die Nacht bleibt ohne):
    ''' Dmet = -C0 (1 - 10 (hs + hr) / dp) für dp > 10 (hs + hr), sonst 0. Die Wege von Straße
    ''' und Schiene tragen keine Richtung, daher gilt C0 als Mittel der 36 Sektoren des
    ''' Zeitraums. Der Wert wird zum Pegel addiert, ist also nicht positiv.
    ''' </summary>
    Friend Sub DmetKalk(ByVal hs As Double, ByVal hr As Double, ByVal dp As Double, ByRef DmetDay As Double, ByRef DmetEvening As Double)
        Dim C0D As Double = 0.0
        Dim C0E As Double = 0.0

        DmetDay = 0
        DmetEvening = 0
        If Setup.Agr_Aatm_Cmet_0 Then Exit Sub
        If dp <= 10.0 * (hs + hr) Then Exit Sub

        For i As Integer = 0 To 35
            C0D += WittC0Day(i)
            C0E += WittC0Evening(i)
        Next
        C0D /= 36.0
        C0E /= 36.0

        Dim Mult As Double = 1.0 - 10.0 * (hs + hr) / dp
        DmetDay = -C0D * Mult
        DmetEvening = -C0E * Mult
    End Sub

    ''' <summary>
    ''' Dämpfung durch Bewuchs nach DIN ISO 9613-2, Anhang A.1 (dichtes Laub), je Oktave in
    ''' Feld(1..8). Maßgeblich ist die Länge df des Strahls zwischen Quelle (QX, QY, QZ) und
    ''' Empfänger (IX, IY, IZ), die in Bewuchsflächen unter deren Wuchshöhe verläuft; ATT_PARAM
    ''' einer Fläche gewichtet ihre Länge (0 zählt wie 1). Für die Schiene (Schall 03) wirkt das
    ''' Maß als Pegelkorrektur und wird negativ abgegeben.
    ''' </summary>
    Friend Sub BewuchsKalk(ByVal LarmArt As LArt_Enum, ByVal sm3D As Double, ByVal sm2D As Double, ByVal QX As Double, ByVal QY As Double, ByVal QZ As Double, _
                           ByVal IX As Double, ByVal IY As Double, ByVal IZ As Double, ByRef Feld() As Double)
        ' Dämpfung in dB je m für 20 m bis 200 m und Festwerte für 10 m bis 20 m (Tabelle A.1).
        Dim JeMeter() As Double = {0, 0.02, 0.03, 0.04, 0.05, 0.06, 0.08, 0.09, 0.12}
        Dim Bis20m() As Double = {0, 0, 1, 1, 1, 1, 1, 2, 3}
        Dim df As Double = 0.0

        For i As Integer = 1 To 8
            Feld(i) = 0.0
        Next
        If sm2D <= 0 Then Exit Sub

        For f As Integer = 0 To FoliageAnzahl - 1
            Dim Wichtung As Double = FoliageObject(f).ATT_PARAM
            If Wichtung = 0 Then Wichtung = 1.0
            df += Wichtung * StrahlInFlaeche(FoliageObject(f).x1, FoliageObject(f).y1, FoliageObject(f).z1Abs, QX, QY, QZ, IX, IY, IZ)
        Next

        If df < 10.0 Then Exit Sub
        If df > 200.0 Then df = 200.0

        For i As Integer = 1 To 8
            If df <= 20.0 Then
                Feld(i) = Bis20m(i)
            Else
                Feld(i) = JeMeter(i) * df
            End If
            If LarmArt = LArt_Enum.Schiene Then Feld(i) = -Feld(i)
        Next
    End Sub

    ''' <summary>
    ''' Länge des 3D-Strahls Q-I innerhalb des Polygons (x, y), soweit er unter der Höhe zOben
    ''' verläuft.
    ''' </summary>
    Private Shared Function StrahlInFlaeche(ByVal x() As Double, ByVal y() As Double, ByVal zOben As Double, _
                                            ByVal QX As Double, ByVal QY As Double, ByVal QZ As Double, _
                                            ByVal IX As Double, ByVal IY As Double, ByVal IZ As Double) As Double
        If IsNothing(x) OrElse x.Length < 3 Then Return 0.0
        Dim n As Integer = x.Length
        Dim t As New List(Of Double) From {0.0, 1.0}
        Dim dx As Double = IX - QX
        Dim dy As Double = IY - QY

        ' Schnittparameter des Strahls mit allen Polygonkanten (auch der schließenden).
        For i As Integer = 0 To n - 1
            Dim j As Integer = (i + 1) Mod n
            Dim ex As Double = x(j) - x(i)
            Dim ey As Double = y(j) - y(i)
            Dim nenner As Double = dx * ey - dy * ex
            If nenner <> 0 Then
                Dim s As Double = ((x(i) - QX) * ey - (y(i) - QY) * ex) / nenner
                Dim u As Double = ((x(i) - QX) * dy - (y(i) - QY) * dx) / nenner
                If s > 0 And s < 1 And u >= 0 And u <= 1 Then t.Add(s)
            End If
        Next
        t.Sort()

        Dim Laenge3D As Double = Dist3D(QX, QY, QZ, IX, IY, IZ)
        Dim Summe As Double = 0.0
        For k As Integer = 0 To t.Count - 2
            Dim ta As Double = t(k)
            Dim tb As Double = t(k + 1)
            If tb - ta <= 0 Then Continue For
            Dim tm As Double = (ta + tb) / 2
            If Not PunktInPolygon(x, y, QX + tm * dx, QY + tm * dy) Then Continue For
            ' Nur der Teil unter der Wuchshöhe zählt; die Strahlhöhe ändert sich linear.
            Dim za As Double = QZ + ta * (IZ - QZ)
            Dim zb As Double = QZ + tb * (IZ - QZ)
            If za > zOben And zb > zOben Then Continue For
            If za > zOben Then
                ta = ta + (tb - ta) * (za - zOben) / (za - zb)
            ElseIf zb > zOben Then
                tb = ta + (tb - ta) * (zOben - za) / (zb - za)
            End If
            Summe += (tb - ta) * Laenge3D
        Next
        Return Summe
    End Function

    Private Shared Function PunktInPolygon(ByVal x() As Double, ByVal y() As Double, ByVal px As Double, ByVal py As Double) As Boolean
        Dim Innen As Boolean = False
        Dim j As Integer = x.Length - 1
        For i As Integer = 0 To x.Length - 1
            If ((y(i) > py) <> (y(j) > py)) AndAlso (px < (x(j) - x(i)) * (py - y(i)) / (y(j) - y(i)) + x(i)) Then Innen = Not Innen
            j = i
        Next
        Return Innen
    End Function

    ''' <summary>
    ''' Sammelt in ReVIndQIPX/ReVIndQIPY die Voxelzellen (Zählung ab 1 wie in VoxelFeld) um den
    ''' Punkt (x, y), deren Rand höchstens IndR Zellen vom Punkt entfernt liegt; Anzahl erhält
    ''' ihre Zahl.
    ''' </summary>
    Friend Sub VoxelUmPunktIndBest(ByVal x As Double, ByVal y As Double, ByRef Anzahl As Integer, ByVal IndR As Integer)
        Dim ZX As Integer = Int(Floor((x - Setup.ModelMinX) / DGXY) + 1)
        Dim ZY As Integer = Int(Floor((y - Setup.ModelMinY) / DGXY) + 1)
        Dim MaxX As Integer = UBound(VoxelInt, 1)
        Dim MaxY As Integer = UBound(VoxelInt, 2)
        Dim Groesse As Integer = (2 * IndR + 1) * (2 * IndR + 1)

        If UBound(ReVIndQIPX) < Groesse Then
            ReDim ReVIndQIPX(Groesse)
            ReDim ReVIndQIPY(Groesse)
        End If

        Anzahl = 0
        For i As Integer = ZX - IndR To ZX + IndR
            If i < 0 Or i > MaxX Then Continue For
            For j As Integer = ZY - IndR To ZY + IndR
                If j < 0 Or j > MaxY Then Continue For
                Dim di As Integer = Math.Max(Math.Abs(i - ZX) - 1, 0)
                Dim dj As Integer = Math.Max(Math.Abs(j - ZY) - 1, 0)
                If di * di + dj * dj > IndR * IndR Then Continue For
                ReVIndQIPX(Anzahl) = i
                ReVIndQIPY(Anzahl) = j
                Anzahl += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Überträgt die Bezugszeiten und Zuschläge der Beurteilungszeiträume aus Setup: Industrie
    ''' nach den eigenen Bezugszeiten oder sonst nach TA Lärm (Tag, Ruhezeit, Nacht), Verkehr
    ''' nach den Bezugszeiten, so wie die Oberfläche die Einwirkzeiten vorbelegt.
    ''' </summary>
    Friend Sub BestimmePan_Ref()
        If Setup.UseCustomReferenceTimes Then
            RefTime_Indu_D = Setup.ReferenceTime_D
            RefTime_Indu_E = Setup.ReferenceTime_E
            RefTime_Indu_N = Setup.ReferenceTime_N
        Else
            RefTime_Indu_D = Setup.Time_TALaerm_D
            RefTime_Indu_E = Setup.Time_TALaerm_RZ
            RefTime_Indu_N = Setup.Time_TALaerm_N
        End If

        RefTime_Traffic_D = Setup.ReferenceTime_D
        RefTime_Traffic_E = Setup.ReferenceTime_E
        RefTime_Traffic_N = Setup.ReferenceTime_N

        TimePenalty_D = Setup.TimePenalty_D
        TimePenalty_E = Setup.TimePenalty_E
        TimePenalty_N = Setup.TimePenalty_N
    End Sub

    ''' <summary>
    ''' Pegel eines an einer Kante reflektierten Straßenweges nach RLS-90 (auch VBUS) und Summe
    ''' als Energie in LogaVerkehr_1Q_R_1Ab_D/E/N: LmE + 10 lg l + 11,2 - 20 lg s - s/200 mit s
    ''' = Weg Quelle-Reflexionspunkt-Empfänger (3D), abzüglich Mehrstreifenfaktor,
    ''' Abschirm-/Bodenmaß Dz und Reflexionsverlust RL; RefFaktor gewichtet den Anteil, DmetD/E
    ''' sind die Meteorologiekorrekturen von Tag und Abend.
    ''' </summary>
    Friend Sub ReflRLSAusbreit(ByVal AbdB As Double, ByVal LmE As Double, ByVal StrBFaktor As Double, ByVal DistIPSpiegel As Double, _
                               ByVal DistQR3D As Double, ByVal DistIR3D As Double, ByVal ReflHoheMax As Double, ByVal Dz As Double, _
                               ByVal RL As Double, ByVal RefFaktor As Double, ByVal DmetD As Double, ByVal DmetE As Double)
        Dim s As Double = DistQR3D + DistIR3D
        If s < 0.2 Then s = 0.2

        Dim L As Double = LmE + AbdB + 11.2 - BewSchw * Log10(s) - s / 200.0 - StrBFaktor - Dz - RL

        LogaVerkehr_1Q_R_1Ab_D += RefFaktor * 10.0 ^ (0.1 * (L + DmetD))
        LogaVerkehr_1Q_R_1Ab_E += RefFaktor * 10.0 ^ (0.1 * (L + DmetE))
        LogaVerkehr_1Q_R_1Ab_N += RefFaktor * 10.0 ^ (0.1 * L)
    End Sub

    ''' <summary>
    ''' Pegel eines an einer Kante reflektierten Schienenweges nach Schall 03 und Summe als
    ''' Energie in LogaVerkehr_1Q_R_1Ab_D/E/N: LmE + 19,2 + 10 lg l + Richtwirkung DI + 10 lg
    ''' (1/(2 pi s²)) - s/200 mit s = Weg über den Reflexionspunkt (3D), abzüglich Dz,
    ''' Reflexionsverlust RL und Schienenbonus.
    ''' </summary>
    Friend Sub ReflS03Ausbreit(ByVal AbdB As Double, ByVal DI As Double, ByVal LmE As Double, ByVal DistIPSpiegel As Double, _
                               ByVal DistQR3D As Double, ByVal DistIR3D As Double, ByVal ReflHoheMax As Double, ByVal Dz As Double, _
                               ByVal RL As Double, ByVal RefFaktor As Double, ByVal DmetD As Double, ByVal DmetE As Double)
        Dim s As Double = DistQR3D + DistIR3D
        If s < 0.2 Then s = 0.2

        Dim L As Double = LmE + 19.2 + AbdB + DI + 10.0 * Log10(1.0 / (2.0 * PI * s * s)) - s / 200.0 - Dz - RL - SBonus

        LogaVerkehr_1Q_R_1Ab_D += RefFaktor * 10.0 ^ (0.1 * (L + DmetD))
        LogaVerkehr_1Q_R_1Ab_E += RefFaktor * 10.0 ^ (0.1 * (L + DmetE))
        LogaVerkehr_1Q_R_1Ab_N += RefFaktor * 10.0 ^ (0.1 * L)
    End Sub

    ''' <summary>
    ''' Reflexionen der Ordnung Ordnung (ab 2) für Industriequellen nach DIN ISO 9613-2, 7.5,
    ''' über Spiegelquellen an den Kanten in ReflexKFeld. Je Oktave: Lw + AbdB + Richtwirkung +
    ''' DOmega - Adiv - Aatm - Agr des Weges - Reflexionsverluste - Cmet; die Energien gehen in
    ''' LogaMRInd_1Q_Okt_AlleAb_D/E/N.
    ''' </summary>
    Friend Sub SekReflex_1(ByVal QuellArt As QArt_Enum, ByVal SSS As Integer, ByVal Ordnung As Integer, ByVal RI As Integer, ByVal AI As Integer, _
                           ByVal QuX As Double, ByVal QuY As Double, ByVal QuZRel As Double, ByVal QuZAbs As Double, _
                           ByVal IPX As Double, ByVal IPY As Double, ByVal IPhRel As Double, ByVal IPhAbs As Double, _
                           ByVal AbdB As Double, ByVal sm2 As Double, ByVal sm2dl As Double)
        Dim Wege As List(Of SpiegelWeg) = SpiegelWegeSuchen(Ordnung, QuX, QuY, QuZAbs, IPX, IPY, IPhAbs)
        Dim AgrW(8) As Double
        Dim Okt(8) As Double

        For OK As Integer = 1 To 8
            Select Case QuellArt
                Case QArt_Enum.PQ, QArt_Enum.PQ_vor_Geb, QArt_Enum.Pq_über_Dach
                    Okt(OK) = PointObject(RI).OktavReferenz(OK)
                Case QArt_Enum.Linie
                    Okt(OK) = LineObject(RI).OktavReferenz(OK)
                Case QArt_Enum.waag_Fq
                    Okt(OK) = HAreaObject(RI).OktavReferenz(OK)
                Case QArt_Enum.senkr_Fq
                    Okt(OK) = VAreaObject(RI).OktavReferenz(OK)
                Case QArt_Enum.Parkplatz
                    Okt(OK) = ParkObject(RI).OktavReferenz(OK)
            End Select
        Next

        For Each W As SpiegelWeg In Wege
            Dim n As Integer = W.KantenNr.Length

            ' Boden über die entfaltete Projektion; im GL10-Verfahren gilt dessen Wert des
            ' direkten Weges für alle Oktaven.
            If (Setup.GL10Flag = 1) Or (SSS = 1) Then
                AgrW = AgrFeld.Clone
            Else
                Dim Gr, Gs, Gm As Double
                If GValidFlag Then
                    Call BestimmeG(QuX, QuY, QuZRel, IPX, IPY, IPhRel, sm2, Gr, Gs, Gm)
                Else
                    Gr = Setup.DefaultG : Gs = Setup.DefaultG : Gm = Setup.DefaultG
                End If
                Call AgrKalk(QuZRel, Gs, Gm, Gr, IPhRel, W.Laenge2D, AgrW)
            End If

            Dim Adiv As Double = 10.9920986 + BewSchw * Log10(W.Laenge3D)
            ' Wie beim ersten Reflex gewichtet der Abstand des letzten Reflexionspunktes zum
            ' Empfänger den Anteil.
            Dim ringV As Double = InterpolVonBis(Dist(W.RX(n - 1), W.RY(n - 1), IPX, IPY))
            If ringV = 0 Then Continue For

            For OK As Integer = 1 To 8
                Dim Aatm As Double = AlphaL(OK) * W.Laenge3D
                If Setup.Agr_Aatm_Cmet_0 Then Aatm = 0
                Dim L As Double = Okt(OK) + AbdB + DIMw0 + KoGl10 - Adiv - Aatm - AgrW(OK) - ReflVerluste(W, OK, IPX, IPY)

                LogaMRInd_1Q_Okt_AlleAb_D(OK) += ringV * 10.0 ^ (0.1 * (L - CmetDay))
                LogaMRInd_1Q_Okt_AlleAb_E(OK) += ringV * 10.0 ^ (0.1 * (L - CmetEvening))
                LogaMRInd_1Q_Okt_AlleAb_N(OK) += ringV * 10.0 ^ (0.1 * (L - CmetNight))
            Next OK
        Next
    End Sub

    ''' <summary>
    ''' Reflexionen der Ordnung Ordnung für ein Schienenteilstück nach Schall 03 (2014) in der
    ''' Höhe Hoehe (Index der Oktavspektren LwOktDay/LwOktNight). Je Oktave: Lw + 10 lg l + DI
    ''' (Winkel zur Gleisrichtung VkL) + DOmega - Adiv - Aatm - Agr - Reflexionsverluste. Die
    ''' Ordnung 1 beginnt die Summe neu; LogaRefD/N halten die energetische Summe in dB.
    ''' </summary>
    Friend Sub SekReflex_14(ByVal VkL As Vector_3D, ByVal Hoehe As Integer, ByVal Ordnung As Integer, ByVal RI As Integer, ByVal AI As Integer, _
                            ByVal PMitX As Double, ByVal PMitY As Double, ByVal hRel As Double, ByVal hAbs As Double, _
                            ByVal IPX As Double, ByVal IPY As Double, ByVal IPhRel As Double, ByVal IPhAbs As Double, _
                            ByVal sm2dl As Double, ByVal sm3dl As Double, ByVal OmegaP_q As Double, _
                            ByRef LogaRefD() As Double, ByRef LogaRefN() As Double)
        Dim ED(8), EN(8) As Double

        For Io As Integer = 1 To 8
            If Ordnung > 1 Then
                If LogaRefD(Io) > 0 Then ED(Io) = 10.0 ^ (0.1 * LogaRefD(Io))
                If LogaRefN(Io) > 0 Then EN(Io) = 10.0 ^ (0.1 * LogaRefN(Io))
            End If
        Next

        Dim Teil As Double = Dist(P11.X, P11.Y, P22.X, P22.Y)
        Dim LTeil As Double = 0.0
        If Teil > 0 Then LTeil = 10.0 * Log10(Teil)

        For Each W As SpiegelWeg In SpiegelWegeSuchen(Ordnung, PMitX, PMitY, hAbs, IPX, IPY, IPhAbs)
            Dim n As Integer = W.KantenNr.Length
            Dim ringV As Double = InterpolVonBis(Dist(W.RX(n - 1), W.RY(n - 1), IPX, IPY))
            If ringV = 0 Then Continue For

            ' Abstrahlrichtung zum ersten Reflexionspunkt gegen die Gleisachse.
            Dim Vab As Vector_3D
            Vab.X = W.RX(0) - PMitX
            Vab.Y = W.RY(0) - PMitY
            Vab.Z = W.RZ(0) - hAbs
            Dim fi As Double = 0.0
            If Not (VkL.X = 0 And VkL.Y = 0) Then fi = Vector3Angle(Vab, VkL)
            Dim DI As Double = 10.0 * Log10(0.22 + 1.27 * Sin(fi) ^ 2)

            Dim Adiv As Double = 10.9920986 + BewSchw * Log10(W.Laenge3D)
            ' Bodendämpfung mit der mittleren Höhe des Weges (DIN ISO 9613-2, Gl. 10).
            Dim hm As Double = (hRel + IPhRel) / 2.0
            Dim Agr As Double = 4.8 - (2.0 * hm / W.Laenge3D) * (17.0 + 300.0 / W.Laenge3D)
            If Agr < 0 Then Agr = 0

            For Io As Integer = 1 To 8
                Dim Aatm As Double = AlphaL_S03_14(Io) * W.Laenge3D
                Dim Delta As Double = LTeil + DI + OmegaP_q - Adiv - Aatm - Agr - ReflVerluste(W, Io, IPX, IPY)
                ED(Io) += ringV * 10.0 ^ (0.1 * (RailObject(RI).LwOktDay(Hoehe, Io) + Delta))
                EN(Io) += ringV * 10.0 ^ (0.1 * (RailObject(RI).LwOktNight(Hoehe, Io) + Delta))
            Next
        Next

        For Io As Integer = 1 To 8
            LogaRefD(Io) = If(ED(Io) > 0, 10.0 * Log10(ED(Io)), 0.0)
            LogaRefN(Io) = If(EN(Io) > 0, 10.0 * Log10(EN(Io)), 0.0)
        Next
    End Sub

    ''' <summary>
    ''' Summe der Reflexionsverluste eines Weges in der Oktave OK: RL der Kante in dB; bei
    ''' Schallschirmen (Art 8) die Seite, von der der Schall kommt, und bei RL -1 der Wert
    ''' -10 lg(1 - Absorptionsgrad) der Oktave.
    ''' </summary>
    Private Function ReflVerluste(ByVal W As SpiegelWeg, ByVal OK As Integer, ByVal IPX As Double, ByVal IPY As Double) As Double
        Dim Summe As Double = 0.0
        Dim n As Integer = W.KantenNr.Length
        For i As Integer = 0 To n - 1
            Dim K As HindernisK = Kanten(W.KantenNr(i))
            Dim cRel As Double = K.RL_L
            If K.Art = 8 Then
                ' Der Punkt nach der Reflexion liegt auf der beschallten Seite.
                Dim NX As Double = IPX, NY As Double = IPY
                If i < n - 1 Then NX = W.RX(i + 1) : NY = W.RY(i + 1)
                If WhichSide(K.x1, K.y1, K.x2, K.y2, NX, NY) = 1 Then
                    cRel = K.RL_R
                    If cRel = -1.0 Then cRel = -10.0 * Log10(1.0 - ScreenObject(K.No).Absorption_R(OK))
                Else
                    If cRel = -1.0 Then cRel = -10.0 * Log10(1.0 - ScreenObject(K.No).Absorption_L(OK))
                End If
            End If
            Summe += cRel
        Next
        Return Summe
    End Function

    ''' <summary>
    ''' Sucht alle gültigen Wege mit genau Ordnung Reflexionen an den Kanten aus ReflexKFeld:
    ''' Spiegelquellen der Reihe nach, dann vom Empfänger rückwärts die Reflexionspunkte, die
    ''' auf der jeweiligen Kante und zwischen deren Fuß und Oberkante liegen müssen. Eine Kante
    ''' wird nur gespiegelt, wenn der vorige Punkt höchstens ReflRadius von ihr entfernt ist und
    ''' sie vor der zuletzt spiegelnden Kante liegt.
    ''' </summary>
    Private Function SpiegelWegeSuchen(ByVal Ordnung As Integer, ByVal QX As Double, ByVal QY As Double, ByVal QZ As Double, _
                                       ByVal IX As Double, ByVal IY As Double, ByVal IZ As Double) As List(Of SpiegelWeg)
        Dim Wege As New List(Of SpiegelWeg)
        If Ordnung < 1 Then Return Wege

        Dim Kandidaten As New List(Of Integer)
        For i As Integer = 1 To ReflexKFeld(0)
            Dim k As Integer = ReflexKFeld(i)
            If Not Kandidaten.Contains(k) AndAlso (Kanten(k).Art = 3 Or Kanten(k).Art = 8) AndAlso Kanten(k).Status <> -1 Then Kandidaten.Add(k)
        Next

        Dim Kette(Ordnung - 1) As Integer
        Dim BX(Ordnung) As Double
        Dim BY(Ordnung) As Double
        BX(0) = QX
        BY(0) = QY
        SpiegelKette(0, Ordnung, Kandidaten, Kette, BX, BY, QZ, IX, IY, IZ, Wege)
        Return Wege
    End Function

    Private Sub SpiegelKette(ByVal Tiefe As Integer, ByVal Ordnung As Integer, ByVal Kandidaten As List(Of Integer), ByVal Kette() As Integer, _
                             ByVal BX() As Double, ByVal BY() As Double, ByVal QZ As Double, _
                             ByVal IX As Double, ByVal IY As Double, ByVal IZ As Double, ByVal Wege As List(Of SpiegelWeg))
        If Tiefe = Ordnung Then
            Dim W As SpiegelWeg
            If WegPruefen(Ordnung, Kette, BX, BY, QZ, IX, IY, IZ, W) Then Wege.Add(W)
            Exit Sub
        End If

        For Each k As Integer In Kandidaten
            Dim K_ As HindernisK = Kanten(k)
            If Tiefe > 0 Then
                If Kette(Tiefe - 1) = k Then Continue For
                ' Die nächste Kante muss auf der Seite der vorigen liegen, von der reflektiert wird.
                Dim V As HindernisK = Kanten(Kette(Tiefe - 1))
                Dim SeiteQ As Integer = WhichSide(BX(Tiefe - 1), BY(Tiefe - 1), V.x1, V.y1, V.x2, V.y2)
                If WhichSide(K_.x1, K_.y1, V.x1, V.y1, V.x2, V.y2) <> SeiteQ And WhichSide(K_.x2, K_.y2, V.x1, V.y1, V.x2, V.y2) <> SeiteQ Then Continue For
            End If
            If WhichSide(BX(Tiefe), BY(Tiefe), K_.x1, K_.y1, K_.x2, K_.y2) = 0 Then Continue For

            Dim SX, SY As Double
            SpiegelP(K_.x1, K_.y1, K_.x2, K_.y2, BX(Tiefe), BY(Tiefe), SX, SY)
            If Dist(SX, SY, BX(Tiefe), BY(Tiefe)) / 2.0 > Setup.ReflRadius Then Continue For

            Kette(Tiefe) = k
            BX(Tiefe + 1) = SX
            BY(Tiefe + 1) = SY
            SpiegelKette(Tiefe + 1, Ordnung, Kandidaten, Kette, BX, BY, QZ, IX, IY, IZ, Wege)
        Next
    End Sub

    Private Function WegPruefen(ByVal Ordnung As Integer, ByVal Kette() As Integer, ByVal BX() As Double, ByVal BY() As Double, ByVal QZ As Double, _
                                ByVal IX As Double, ByVal IY As Double, ByVal IZ As Double, ByRef W As SpiegelWeg) As Boolean
        ReDim W.KantenNr(Ordnung - 1)
        ReDim W.RX(Ordnung - 1)
        ReDim W.RY(Ordnung - 1)
        ReDim W.RZ(Ordnung - 1)

        W.Laenge2D = Dist(BX(Ordnung), BY(Ordnung), IX, IY)
        If W.Laenge2D <= 0 Then Return False
        W.Laenge3D = Sqrt(W.Laenge2D * W.Laenge2D + (IZ - QZ) * (IZ - QZ))

        ' Vom Empfänger rückwärts: Reflexionspunkt i liegt auf der Linie von Spiegelquelle i+1
        ' zum zuletzt gefundenen Punkt.
        Dim PX As Double = IX, PY As Double = IY
        Dim AbEmpf As Double = 0.0
        For i As Integer = Ordnung - 1 To 0 Step -1
            Dim K As HindernisK = Kanten(Kette(i))
            Dim RX, RY As Double
            If Not SegmentsIntersect(K.x1, K.y1, K.x2, K.y2, BX(i + 1), BY(i + 1), PX, PY, RX, RY) Then Return False
            AbEmpf += Dist(RX, RY, PX, PY)
            Dim RZ As Double = IZ + (QZ - IZ) * AbEmpf / W.Laenge2D
            Dim zUnten As Double = Math.Max(K.z1Abs_Boden, K.z1Abs_unten)
            Dim zOben As Double = K.z1Abs
            If K.Steig Then Call hAufAbschnitt_anKoord(K.l2D, K.x1, K.y1, K.z1Abs, K.x2, K.y2, K.z2Abs, RX, RY, zOben)
            If RZ > zOben Or RZ < zUnten Then Return False

            W.KantenNr(i) = Kette(i)
            W.RX(i) = RX
            W.RY(i) = RY
            W.RZ(i) = RZ
            PX = RX
            PY = RY
        Next
        Return True
    End Function

End Class
