' Builds one result row describing a single source's contribution at the current receiver, and
' adds that source's levels to the class-wide energy totals for industry, road or rail. It
' branches first on LArt and, for industry, on QuellArt. Point sources derive their octave
' spectrum and propagation terms from their own octave data. Line, area and parking sources derive
' them from per-octave energy arrays and accumulators already held on the class, so those must
' hold this source's results before the call. Day, evening and night levels arrive as arguments,
' and LeqDayPlusEvening and LeqDayPlusEveningPlusNight combine them into Lde and Lden. Totals grow
' only when Status1 is not 1, and the row is filled and passed to ErgTab.AddSource only when
' OutputFlag is set.
Option Strict Off
Option Explicit On

Partial Public Class RKern


#Region "Formerly local"

    ''' <summary>
    ''' Write Table
    ''' </summary>
    ''' <history>Adapted 09-02-2021</history>
    Friend Sub SchreibErgTable(Status1% _
                          , ByVal OutputFlag As Boolean _
                          , ByVal LArt As Integer _
                          , ByVal QuellArt As QArt_Enum _
                          , ByVal LeqDay As Double _
                          , ByVal LeqEvening As Double _
                          , ByVal LeqNight As Double _
                          , ByVal RI1 As Integer _
                          , ByVal GesamtLdB As Double)

        Dim AbarWert#, AdivWert#, Agroundday#
        Dim Anz0%
        Dim aatmDay#
        ' delt_Aj uses indices 1 to 8, one per octave band; index 0 is allocated but never
        ' written.
        Dim delt_Aj#(8)

        ' A new EP_Erg is created on every call, so each row handed to ErgTab is a separate
        ' object. Fields that a branch never sets keep the values the new object starts with.
        Dim Erg_Quelle As EP_Erg
        Dim Calc_Lde As Boolean

        Dim TE_D#, TE_E#
        Dim LdbAroundDay#
        Dim LdbAroundEvening#
        Dim LdbAroundNight#
        Dim LdrTrenn#
        Dim Ldr_N#    ' Pegel der Mittelungsschallquellen nach DIN ISO 9613-2, Abschn8, GL15 bzw. 16
        Dim LwSumOctave_Sum As Double  'Summenpegel 8 - Oktavbänder - Quelle
        Dim l_LdbAroundDay#, l_LdbAroundEvening#, l_LdbAroundNight#
        Dim LdbAround_Sum As Double

        Dim LdbAround As Double()
        ' LdbAround(0) collects the energy total across octaves, and LdbAround(1) to LdbAround(8)
        ' hold the per-band energies from 63 Hz to 8000 Hz, matching the I63 to I8000 columns.
        LdbAround = New Double(8) {}
        Erg_Quelle = New EP_Erg

        Dim IM2f#, LwDay#, LwEvening#, LwNight#
        Dim LwSumOktave_Variabel As Double
        Dim Tmp_LdbAroundOctaveSum As Double
        Dim Delta1, Delta2 As Double
        Dim N_Anteil#
        Dim LdRefl_D#, Ldr_E#, LdRefl_E#, LdRefl_N#
        Dim IM1f#
        Dim tmp_TEdB_D As Double
        Dim dpWert#                 ' Path length correction
        Dim tmp_TEdB_E As Double
        Dim j%, k%
        Dim CmetWert_D#, CmetWert_E#, CmetWert_N#

        ' Any LArt value other than the three handled cases skips every branch. With OutputFlag
        ' set, only the common tail then runs and adds a row with just Status and an empty
        ' NameLayer.
        Select Case LArt
            Case LArt_Enum.Indu  ' Industrie
                ' Immission an einem Rechenpunkt

                If QuellArt = QArt_Enum.PQ Or QuellArt = QArt_Enum.PQ_vor_Geb Or QuellArt = QArt_Enum.Pq_über_Dach Then

#Region "PQ, ueber Dach bzw. vor Geb"

                    ' für Rechenpunkte in der Gesamtliste nicht erzeugen!
                    LwDay = PointObject(RI1).LwDay
                    LwEvening = PointObject(RI1).LwEvening
                    LwNight = PointObject(RI1).LwNight

                    ' TE_D and TE_E are read here only to be passed on to LeqDayPlusEvening
                    ' further down.
                    TE_D = PointObject(RI1).TE_D
                    TE_E = PointObject(RI1).TE_E

                    ' The magnitude is taken so that subtracting it always lowers the band level,
                    ' whatever sign DeltaL was stored with. For example, a DeltaL of -12.5 and one
                    ' of 12.5 both lower the band by 12.5 dB.
                    For j = 1 To 8
                        delt_Aj(j) = System.Math.Abs(ErgebnisPegelIndu(RI1).DeltaL(j))
                    Next

                    ' The identity columns are copied only when a row will actually be written.
                    ' The level calculations below run either way, because they also feed the
                    ' totals.
                    If OutputFlag Then
                        ' Input List
                        ' mit -1= NULL

                        Erg_Quelle.NameReceiver = ReceiverObject(IPNr).Komment
                        Erg_Quelle.NoSource = PointObject(RI1).Nr_Komment
                        Erg_Quelle.NameSource = PointObject(RI1).Komment
                        Erg_Quelle.NameLayer = PointObject(RI1).LayerName
                        Erg_Quelle.LwDay = LwDay
                        Erg_Quelle.LwEvening = LwEvening
                        Erg_Quelle.LwNight = LwNight
                        Erg_Quelle.UID = PointObject(RI1).UID
                        Erg_Quelle.Group = PointObject(RI1).Group
                        Erg_Quelle.SR = PointObject(RI1).SR

                    End If

                    'Length of PQ : initialize temporary variables
                    IM1f = 0

                    ' Quell- und Ok-Index
                    ' Fall keiner Emission für Nacht vorhanden

                    AbarLoga = 0 : AgrLoga = 0 : AtmLoga = 0

                    ' Both sums receive identical terms in the loop below, so in this branch they
                    ' stay equal. They are used as alternative references when the propagation
                    ' terms are derived later.
                    LwSumOctave_Sum = 0 : LdbAround_Sum = 0

                    ' Val is applied to LwDay here, while the loop tests LwDay directly. When the
                    ' day level does not count as positive, the night level decides whether the
                    ' octave bands are summed at all.
                    If Val(LwDay) > 0 Then
                        LwSumOktave_Variabel = LwDay
                    Else
                        LwSumOktave_Variabel = LwNight
                    End If

                    LdbAround(0) = 0

                    ' Each pass turns one octave band into energy and adds it to the spectrum and
                    ' to the barrier, ground and air accumulators.
                    For k = 1 To 8

                        ' A chosen level of -90 or less is treated as no emission. In that case
                        ' every band is skipped, all sums stay 0 and the octave share columns
                        ' below are never written.
                        If LwSumOktave_Variabel > -90 Then
                            ' Converts the attenuated band level into energy as 10^(0.1*(L - dA)).
                            ' Example: a reference of 80 dB with 20 dB attenuation gives
                            ' 10^(0.1*60) = 10^6.
                            LwSumOctave_Sum = LwSumOctave_Sum + (10 ^ (0.1 * (PointObject(RI1).OktavReferenz(k) - delt_Aj(k))))

                            LdbAround_Sum = LdbAround_Sum + (10 ^ (0.1 * (PointObject(RI1).OktavReferenz(k) - delt_Aj(k))))

                            ' A band's energy includes the day reflection energy when a day level
                            ' exists, and otherwise the night reflection energy. With neither,
                            ' LdbAround(k) keeps 0, the value it has after New.
                            If LwDay > 0 Then
                                LdbAround(k) = (10.0 ^ (0.1 * (PointObject(RI1).OktavReferenz(k) - delt_Aj(k)))) _
                                             + LogaRInd_1Q_Okt_AlleAb_D(k)

                            ElseIf LwNight > 0 Then
                                LdbAround(k) = (10.0 ^ (0.1 * (PointObject(RI1).OktavReferenz(k) - delt_Aj(k)))) _
                                             + LogaRInd_1Q_Okt_AlleAb_N(k)

                            End If

                            ' Octave Sum from 63 Hz to 8000 Hz
                            LdbAround(0) = LdbAround(0) + LdbAround(k)

                            'Length of PQ - loga IM2:
                            AbarLoga = AbarLoga + (10 ^ (0.1 * (PointObject(RI1).OktavReferenz(k) - AbarFeld(k))))
                            ' Ground and air terms add AgrFeld(k) and AatmFeld(k) to the
                            ' attenuated band level. Comparing these sums with LdbAround_Sum later
                            ' gives the energy-weighted shift those arrays cause.
                            AgrLoga = AgrLoga + (10 ^ (0.1 * (PointObject(RI1).OktavReferenz(k) - delt_Aj(k) + AgrFeld(k))))
                            AtmLoga = AtmLoga + (10 ^ (0.1 * (PointObject(RI1).OktavReferenz(k) - delt_Aj(k) + AatmFeld(k))))

                        End If

                    Next 'k


                    ' When no energy was collected, I63 to I8000 are left unset. Each share is the
                    ' band level minus the total level, so it is 0 or negative; a band holding
                    ' half the energy gives about -3.01 dB.
                    If LdbAround(0) > 0 Then
                        Tmp_LdbAroundOctaveSum = 10 * System.Math.Log10(LdbAround(0))

                        If LdbAround(1) > 0 Then Erg_Quelle.I63 = 10 * System.Math.Log10(LdbAround(1)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(2) > 0 Then Erg_Quelle.I125 = 10 * System.Math.Log10(LdbAround(2)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(3) > 0 Then Erg_Quelle.I250 = 10 * System.Math.Log10(LdbAround(3)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(4) > 0 Then Erg_Quelle.I500 = 10 * System.Math.Log10(LdbAround(4)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(5) > 0 Then Erg_Quelle.I1000 = 10 * System.Math.Log10(LdbAround(5)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(6) > 0 Then Erg_Quelle.I2000 = 10 * System.Math.Log10(LdbAround(6)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(7) > 0 Then Erg_Quelle.I4000 = 10 * System.Math.Log10(LdbAround(7)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(8) > 0 Then Erg_Quelle.I8000 = 10 * System.Math.Log10(LdbAround(8)) - Tmp_LdbAroundOctaveSum

                    End If

                    ' Sums the day reflection energy over all eight bands and adds the source's
                    ' NormD. The value -99 marks that there is no reflection energy; the -50 test
                    ' at output turns it into NaN.
                    IM2f = 0
                    For j = 1 To 8
                        IM2f = IM2f + LogaRInd_1Q_Okt_AlleAb_D(j)
                    Next
                    If (IM2f > 0) Then
                        LdRefl_D = 10 * System.Math.Log10(IM2f) + PointObject(RI1).NormD
                    Else
                        LdRefl_D = -99
                    End If

                    IM2f = 0
                    For j = 1 To 8
                        IM2f = IM2f + LogaRInd_1Q_Okt_AlleAb_E(j)
                    Next
                    If (IM2f > 0) Then
                        LdRefl_E = 10 * System.Math.Log10(IM2f) + PointObject(RI1).NormE
                    Else
                        LdRefl_E = -99
                    End If

                    ' Combines the day and evening reflection levels into one assessment value.
                    ' Whatever tmp_TEdB_E and tmp_TEdB_D hold after these calls is what ET_D and
                    ' ET_E report, because this method never assigns them itself.
                    Ldr_E = LeqDayPlusEvening(Status1, RefTime_Indu_D, RefTime_Indu_E _
                                              , TimePenalty_D, TimePenalty_E _
                                              , LdRefl_D, LdRefl_E _
                                              , TE_D, TE_E, tmp_TEdB_E, tmp_TEdB_D)

                    'Night 03 2021
                    IM2f = 0
                    ' Night reflection uses the night arrays and NormN, and keeps the same -99
                    ' marker when there is no energy.
                    For j = 1 To 8
                        IM2f = IM2f + LogaRInd_1Q_Okt_AlleAb_N(j)
                    Next
                    If (IM2f > 0) Then
                        LdRefl_N = 10 * System.Math.Log10(IM2f) + PointObject(RI1).NormN
                    Else
                        LdRefl_N = -99
                    End If


                    '*********************************************************************************
                    'Propagation Ausbreitungsmaß
                    'day and evening run together -  only one propagation part
                    '*********************************************************************************

                    AbarWert = PointObject(RI1).OktavReferenz(0) - 10 * System.Math.Log10(AbarLoga)

                    'new method
                    If Val(LwDay) > 0 Then

                        ' Agroundday is 10*log10(AgrLoga) - 10*log10(LdbAround_Sum), the
                        ' energy-weighted mean of AgrFeld across bands. Example: +3 dB in every
                        ' band makes AgrLoga about 1.995 times the sum, so Agroundday is about
                        ' 3.0. With a zero sum, both terms keep their starting value 0.
                        If LdbAround_Sum > 0 Then
                            Agroundday = -10 * System.Math.Log10(LdbAround_Sum) + 10 * System.Math.Log10(AgrLoga)
                            aatmDay = -10 * System.Math.Log10(LdbAround_Sum) + 10 * System.Math.Log10(AtmLoga)
                        End If

                    ElseIf LwSumOctave_Sum > 0 Then
                        ' With no positive day level, LwSumOctave_Sum serves as the reference
                        ' instead. It was built from the same terms, so it gives the same result
                        ' here.
                        Agroundday = -10 * System.Math.Log10(LwSumOctave_Sum) + 10 * System.Math.Log10(AgrLoga)
                        aatmDay = -10 * System.Math.Log10(LwSumOctave_Sum) + 10 * System.Math.Log10(AtmLoga)
                    End If

                    ' Path length correction  acc to pyhisics 
                    dpWert = 10.0 ^ ((DsWert - 10.9920986) / BewSchw)


                    'back to the original call day, evening, night uses night values

                    If OutputFlag Then

                        ' Do_ combines the class-level KoGl10 with the source's own KO_W.
                        Erg_Quelle.Do_ = KoGl10 + PointObject(RI1).KO_W
                        Erg_Quelle.CmetDay = CmetDay
                        Erg_Quelle.CmetEvening = CmetEvening
                        Erg_Quelle.CmetNight = CmetNight

                        ' dpWert was derived from DsWert, and Adiv below receives DsWert directly,
                        ' so dp and Adiv in this row follow from the same distance value.
                        Erg_Quelle.dp = dpWert
                        Erg_Quelle.DI = DIMw0

                        Erg_Quelle.Abar = AbarWert
                        Erg_Quelle.Adiv = DsWert

                        Erg_Quelle.Aatm = aatmDay
                        Erg_Quelle.Agr = Agroundday

                        ' The -50 threshold separates the -99 no-reflection marker from real
                        ' levels, so an empty reflection shows as NaN rather than as -99.
                        If LdRefl_D > -50 Then  'day
                            Erg_Quelle.Refl_D = Ldr_E
                        Else
                            Erg_Quelle.Refl_D = Double.NaN
                        End If

                        If LdRefl_N > -50 Then  'night
                            Erg_Quelle.Refl_N = LdRefl_N
                        Else
                            Erg_Quelle.Refl_N = Double.NaN
                        End If

                    End If
                    '------------------------------------------------------------------------------

                    LdrTrenn = LeqDayPlusEvening(Status1, RefTime_Indu_D, RefTime_Indu_E, TimePenalty_D, TimePenalty_E, LeqDay, LeqEvening, TE_D, TE_E, tmp_TEdB_E, tmp_TEdB_D)
                    ' Lden uses separate reference times and penalties for day, evening and night.
                    ' Unlike the Lde call, it takes neither Status1 nor the TE terms.
                    Ldr_N = LeqDayPlusEveningPlusNight(RefTime_Indu_D, RefTime_Indu_E, RefTime_Indu_N, TimePenalty_D, TimePenalty_E, TimePenalty_N, LeqDay, LeqEvening, LeqNight)

                    ' A Status1 of 1 keeps the source out of the all-source totals, but its row is
                    ' still written. Totals are sums of energy: two 50 dB sources add 2 * 10^5,
                    ' which is 53.01 dB after 10*log10.
                    If Status1 <> 1 Then
                        LogaInd_AlleQ_D = LogaInd_AlleQ_D + (10 ^ (0.1 * LdrTrenn))
                        LogaInd_AlleQ_E = LogaInd_AlleQ_E + (10 ^ (0.1 * LeqEvening))
                        LogaInd_AlleQ_DEN = LogaInd_AlleQ_DEN + (10 ^ (0.1 * Ldr_N))
                    End If

                    If OutputFlag Then
                        ' DemoDelta is added to every level column of the row. It never enters the
                        ' totals summed above.
                        Erg_Quelle.Lde = LdrTrenn + DemoDelta
                        Erg_Quelle.Ln = LeqNight + DemoDelta

                        ' Ld, Le and Lden are reported only under the VBUI regulation. Otherwise
                        ' they are NaN, and NaN plus DemoDelta stays NaN.
                        If Setup.RegIndu = Industry.VBUI Then
                            Erg_Quelle.Ld = LeqDay + DemoDelta
                            Erg_Quelle.Le = LeqEvening + DemoDelta
                            Erg_Quelle.Lden = Ldr_N + DemoDelta
                        Else
                            Erg_Quelle.Ld = Double.NaN + DemoDelta
                            Erg_Quelle.Le = Double.NaN + DemoDelta
                            Erg_Quelle.Lden = Double.NaN + DemoDelta
                        End If


                        ' ET_N is the negated TEdB_N of the source, while the day and evening ET
                        ' columns take the tmp values left by the LeqDayPlusEvening calls.
                        Erg_Quelle.ET_D = tmp_TEdB_E
                        Erg_Quelle.ET_E = tmp_TEdB_D
                        Erg_Quelle.ET_N = -PointObject(RI1).TEdB_N
                        ' The tonal and impulse corrections are reported as a single summed
                        ' column.
                        Erg_Quelle.KT_KI = PointObject(RI1).KI + PointObject(RI1).KT

                    End If

#End Region

                End If

                ' This is a separate If rather than an ElseIf. The two QuellArt groups share no
                ' value, so at most one block runs for a given source.
                If QuellArt = QArt_Enum.Linie Or QuellArt = QArt_Enum.waag_Fq Or QuellArt = QArt_Enum.senkr_Fq Or QuellArt = QArt_Enum.Parkplatz Then

#Region "Linie, Fläche waagr, senkr, Parkplatz"

                    ' Only the times and the day and night levels are fetched here. The evening
                    ' level of these source types is read only when the row is filled.
                    Select Case QuellArt
                        Case QArt_Enum.Linie
                            TE_D = LineObject(RI1).TE_D : TE_E = LineObject(RI1).TE_E
                            LwDay = LineObject(RI1).LwDay
                            LwNight = LineObject(RI1).LwNight
                        Case QArt_Enum.waag_Fq
                            TE_D = HAreaObject(RI1).TE_D : TE_E = HAreaObject(RI1).TE_E
                            LwDay = HAreaObject(RI1).LwDay
                            LwNight = HAreaObject(RI1).LwNight
                        Case QArt_Enum.senkr_Fq
                            TE_D = VAreaObject(RI1).TE_D : TE_E = VAreaObject(RI1).TE_E
                            LwDay = VAreaObject(RI1).LwDay
                            LwNight = VAreaObject(RI1).LwNight
                        Case QArt_Enum.Parkplatz
                            TE_D = ParkObject(RI1).TE_D : TE_E = ParkObject(RI1).TE_E
                            LwDay = ParkObject(RI1).LwDay
                            LwNight = ParkObject(RI1).LwNight
                    End Select
                    ' if night restriction apply than overwrite the call at evening

                    LdbAround(0) = 0

                    ' A band's energy is the direct part plus the reflected part, taken from the
                    ' day arrays when LwDay is positive and otherwise from the night arrays.
                    ' Unlike point sources, this loop has no -90 gate.
                    For j = 1 To 8
                        If LwDay > 0 Then
                            LdbAround(j) = LALogaInd_1Q_Okt_AlleAb_D(j) + LogaRInd_1Q_Okt_AlleAb_D(j)
                        ElseIf LwNight > 0 Then
                            LdbAround(j) = LALogaInd_1Q_Okt_AlleAb_N(j) + LogaRInd_1Q_Okt_AlleAb_N(j)
                        End If

                        LdbAround(0) = LdbAround(0) + LdbAround(j)
                    Next

                    ' old way - go in a loop and than lookup if higher or not
                    If LdbAround(0) > 0 Then
                        ' The octave shares are computed as for point sources: band level minus
                        ' total level, written only for bands holding positive energy.
                        Tmp_LdbAroundOctaveSum = 10 * System.Math.Log10(LdbAround(0))

                        If LdbAround(1) > 0 Then Erg_Quelle.I63 = 10 * System.Math.Log10(LdbAround(1)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(2) > 0 Then Erg_Quelle.I125 = 10 * System.Math.Log10(LdbAround(2)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(3) > 0 Then Erg_Quelle.I250 = 10 * System.Math.Log10(LdbAround(3)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(4) > 0 Then Erg_Quelle.I500 = 10 * System.Math.Log10(LdbAround(4)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(5) > 0 Then Erg_Quelle.I1000 = 10 * System.Math.Log10(LdbAround(5)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(6) > 0 Then Erg_Quelle.I2000 = 10 * System.Math.Log10(LdbAround(6)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(7) > 0 Then Erg_Quelle.I4000 = 10 * System.Math.Log10(LdbAround(7)) - Tmp_LdbAroundOctaveSum
                        If LdbAround(8) > 0 Then Erg_Quelle.I8000 = 10 * System.Math.Log10(LdbAround(8)) - Tmp_LdbAroundOctaveSum

                    End If

                    ' Ende Oktaven ausgabe


                    l_LdbAroundDay = 0

                    ' The day direct energy over all bands becomes a level relative to GesamtLdB.
                    ' The attenuation formulas below add GesamtLdB back, so that offset cancels.
                    For j = 1 To 8
                        l_LdbAroundDay = l_LdbAroundDay + LALogaInd_1Q_Okt_AlleAb_D(j)
                    Next
                    'Day (630D)
                    If l_LdbAroundDay > 0 Then
                        LdbAroundDay = 10 * System.Math.Log10(l_LdbAroundDay) - GesamtLdB
                    End If

                    l_LdbAroundEvening = 0
                    ' Evening direct energy is treated like day energy. It only feeds the evening
                    ' Cmet value below.
                    For j = 1 To 8
                        l_LdbAroundEvening = l_LdbAroundEvening + LALogaInd_1Q_Okt_AlleAb_E(j)
                    Next
                    If l_LdbAroundEvening > 0 Then
                        LdbAroundEvening = 10 * System.Math.Log10(l_LdbAroundEvening) - GesamtLdB
                    End If

                    ' Night direct energy is treated the same way and only feeds the night Cmet
                    ' value.
                    For j = 1 To 8
                        l_LdbAroundNight = l_LdbAroundNight + LALogaInd_1Q_Okt_AlleAb_N(j)
                    Next
                    If l_LdbAroundNight > 0 Then
                        LdbAroundNight = 10 * System.Math.Log10(l_LdbAroundNight) - GesamtLdB
                    End If

                    '************************************
                    'Diese Werte werden nicht angezeigt
                    If AbarLoga > 0 Then
                        ' LdbAroundDay + GesamtLdB equals 10*log10(day direct energy), so this is
                        ' the dB gap between the direct energy and AbarLoga. Example: 10^6 against
                        ' 10^4 gives 20 dB. These accumulators are read as the class holds them on
                        ' entry; this branch does not reset them.
                        AbarWert = Math.Abs(LdbAroundDay - 10 * System.Math.Log10(AbarLoga) + GesamtLdB)
                    End If

                    If AtmLoga > 0 Then
                        aatmDay = Math.Abs(-LdbAroundDay + 10 * System.Math.Log10(AtmLoga) - GesamtLdB)
                    End If

                    If AgrLoga > 0 Then
                        ' Unlike the other terms, Agroundday takes no absolute value, so it keeps
                        ' its sign and can be negative.
                        Agroundday = -LdbAroundDay + 10 * System.Math.Log10(AgrLoga) - GesamtLdB
                    End If

                    ' Each Cmet value compares its own period's energy with the matching
                    ' accumulator, so evening and night use LdbAroundEvening and LdbAroundNight.
                    If CmetDayLoga > 0 Then
                        CmetWert_D = Math.Abs(LdbAroundDay - 10 * System.Math.Log10(CmetDayLoga) + GesamtLdB)
                    End If

                    If CmetEveningLoga > 0 Then
                        CmetWert_E = Math.Abs(LdbAroundEvening - 10 * System.Math.Log10(CmetEveningLoga) + GesamtLdB)
                    End If

                    If CmetNightLoga > 0 Then
                        CmetWert_N = Math.Abs(LdbAroundNight - 10 * System.Math.Log10(CmetNightLoga) + GesamtLdB)
                    End If

                    ' When an accumulator is 0, its value keeps 0, and zero is what the row
                    ' receives.
                    If AdivLoga > 0 Then
                        AdivWert = Math.Abs(LdbAroundDay - 10 * System.Math.Log10(AdivLoga) + GesamtLdB)
                    End If


                    ' In this branch dp is 10^((AdivWert - 11)/BewSchw). An AdivWert of 11 gives
                    ' 1, and each further BewSchw dB multiplies it by 10.
                    If OutputFlag Then
                        Erg_Quelle.CmetDay = CmetWert_D
                        Erg_Quelle.CmetEvening = CmetWert_E
                        Erg_Quelle.CmetNight = CmetWert_N

                        ' Path length correction  acc to DIN ISO 9613-2
                        Erg_Quelle.dp = System.Math.Pow(10, ((AdivWert - 11) / BewSchw))

                        Erg_Quelle.Adiv = AdivWert
                        Erg_Quelle.DI = DIMw0

                        Erg_Quelle.Abar = AbarWert

                        Erg_Quelle.Aatm = aatmDay
                        Erg_Quelle.Agr = Agroundday


                    End If

                    ' These combined levels come from the arguments, not from the octave arrays,
                    ' so the totals and the row agree with what the caller computed.
                    LdrTrenn = LeqDayPlusEvening(Status1, RefTime_Indu_D, RefTime_Indu_E, TimePenalty_D, TimePenalty_E, LeqDay, LeqEvening, TE_D, TE_E, tmp_TEdB_E, tmp_TEdB_D)
                    Ldr_N = LeqDayPlusEveningPlusNight(RefTime_Indu_D, RefTime_Indu_E, RefTime_Indu_N, TimePenalty_D, TimePenalty_E, TimePenalty_N, LeqDay, LeqEvening, LeqNight)

                    If Status1 <> 1 Then
                        LogaInd_AlleQ_D = LogaInd_AlleQ_D + (10 ^ (0.1 * LdrTrenn))
                        LogaInd_AlleQ_E = LogaInd_AlleQ_E + (10 ^ (0.1 * LeqEvening))
                        LogaInd_AlleQ_DEN = LogaInd_AlleQ_DEN + (10 ^ (0.1 * Ldr_N))
                    End If

                    ' Delta1, Delta2 and N_Anteil receive the Norm values only inside these
                    ' OutputFlag blocks. Without output they stay 0 in the reflection levels
                    ' below.
                    If QuellArt = QArt_Enum.Linie Then

                        If OutputFlag Then

                            Erg_Quelle.Do_ = KoGl10 + LineObject(RI1).KO_W
                            Delta1 = LineObject(RI1).NormD
                            Delta2 = LineObject(RI1).NormE
                            N_Anteil = LineObject(RI1).NormN

                            Erg_Quelle.NameReceiver = ReceiverObject(IPNr).Komment
                            Erg_Quelle.NoSource = LineObject(RI1).Nr_Komment
                            Erg_Quelle.NameSource = LineObject(RI1).Komment
                            Erg_Quelle.NameLayer = LineObject(RI1).LayerName
                            Erg_Quelle.LwDay = LineObject(RI1).LwDay
                            Erg_Quelle.LwEvening = LineObject(RI1).LwEvening
                            Erg_Quelle.LwNight = LineObject(RI1).LwNight
                            Erg_Quelle.UID = LineObject(RI1).UID
                            Erg_Quelle.Group = LineObject(RI1).Group
                            Erg_Quelle.SR = LineObject(RI1).SR

                            Erg_Quelle.ET_D = tmp_TEdB_E
                            Erg_Quelle.ET_E = tmp_TEdB_D
                            Erg_Quelle.ET_N = -LineObject(RI1).TEdB_N
                            Erg_Quelle.KT_KI = LineObject(RI1).KI + LineObject(RI1).KT

                        End If
                    End If

                    ' Horizontal area sources fill the same columns from HAreaObject.
                    If QuellArt = QArt_Enum.waag_Fq Then
                        'USER FILE
                        If OutputFlag Then


                            Erg_Quelle.Do_ = KoGl10 + HAreaObject(RI1).KO_W
                            Delta1 = HAreaObject(RI1).NormD
                            Delta2 = HAreaObject(RI1).NormE
                            N_Anteil = HAreaObject(RI1).NormN

                            Erg_Quelle.NameReceiver = ReceiverObject(IPNr).Komment
                            Erg_Quelle.NameSource = HAreaObject(RI1).Komment
                            Erg_Quelle.NoSource = HAreaObject(RI1).Nr_Komment
                            Erg_Quelle.NameLayer = HAreaObject(RI1).LayerName
                            Erg_Quelle.LwDay = HAreaObject(RI1).LwDay
                            Erg_Quelle.LwEvening = HAreaObject(RI1).LwEvening
                            Erg_Quelle.LwNight = HAreaObject(RI1).LwNight
                            Erg_Quelle.UID = HAreaObject(RI1).UID
                            Erg_Quelle.Group = HAreaObject(RI1).Group
                            Erg_Quelle.SR = HAreaObject(RI1).SR

                            Erg_Quelle.ET_D = tmp_TEdB_E
                            Erg_Quelle.ET_E = tmp_TEdB_D
                            Erg_Quelle.ET_N = -HAreaObject(RI1).TEdB_N
                            Erg_Quelle.KT_KI = HAreaObject(RI1).KI + HAreaObject(RI1).KT

                        End If

                    End If

                    ' Vertical area sources fill the same columns from VAreaObject.
                    If QuellArt = QArt_Enum.senkr_Fq Then
                        'USER FILE
                        If OutputFlag Then

                            Erg_Quelle.Do_ = KoGl10 + VAreaObject(RI1).KO_W
                            Delta1 = VAreaObject(RI1).NormD
                            Delta2 = VAreaObject(RI1).NormE
                            N_Anteil = VAreaObject(RI1).NormN

                            Erg_Quelle.NameReceiver = ReceiverObject(IPNr).Komment
                            Erg_Quelle.NoSource = VAreaObject(RI1).Nr_Komment
                            Erg_Quelle.NameSource = VAreaObject(RI1).Komment
                            Erg_Quelle.NameLayer = VAreaObject(RI1).LayerName
                            Erg_Quelle.LwDay = VAreaObject(RI1).LwDay
                            Erg_Quelle.LwEvening = VAreaObject(RI1).LwEvening
                            Erg_Quelle.LwNight = VAreaObject(RI1).LwNight
                            Erg_Quelle.UID = VAreaObject(RI1).UID
                            Erg_Quelle.Group = VAreaObject(RI1).Group
                            Erg_Quelle.SR = VAreaObject(RI1).SR

                            Erg_Quelle.ET_D = tmp_TEdB_E
                            Erg_Quelle.ET_E = tmp_TEdB_D
                            Erg_Quelle.ET_N = -VAreaObject(RI1).TEdB_N
                            Erg_Quelle.KT_KI = VAreaObject(RI1).KI + VAreaObject(RI1).KT

                        End If

                    End If

                    ' Parking sources fill the same columns but do not set KT_KI.
                    If QuellArt = QArt_Enum.Parkplatz Then
                        'USER FILE
                        If OutputFlag Then

                            Erg_Quelle.Do_ = KoGl10 + ParkObject(RI1).KO_W
                            Delta1 = ParkObject(RI1).NormD
                            Delta2 = ParkObject(RI1).NormE
                            N_Anteil = ParkObject(RI1).NormN

                            Erg_Quelle.NameReceiver = ReceiverObject(IPNr).Komment
                            Erg_Quelle.NameSource = ParkObject(RI1).Komment
                            Erg_Quelle.NoSource = ParkObject(RI1).Nr_Komment
                            Erg_Quelle.NameLayer = ParkObject(RI1).LayerName
                            ' Park = 36,2 dB = Lw fiktiv
                            Erg_Quelle.LwDay = ParkObject(RI1).LwDay + 36.2
                            ' The 36.2 dB shift applies only to the reported Lw columns. The band
                            ' choice above used the unshifted ParkObject levels.
                            Erg_Quelle.LwEvening = ParkObject(RI1).LwEvening + 36.2
                            Erg_Quelle.LwNight = ParkObject(RI1).LwNight + 36.2
                            Erg_Quelle.UID = ParkObject(RI1).UID
                            Erg_Quelle.Group = ParkObject(RI1).Group
                            Erg_Quelle.SR = ParkObject(RI1).SR

                            Erg_Quelle.ET_D = tmp_TEdB_E
                            Erg_Quelle.ET_E = tmp_TEdB_D
                            Erg_Quelle.ET_N = -ParkObject(RI1).TEdB_N

                        End If

                    End If

                    ' The day reflection level here is relative to GesamtLdB and adds Delta1. As
                    ' before, -99 marks missing reflection energy.
                    IM2f = 0
                    For j = 1 To 8
                        IM2f = IM2f + LogaRInd_1Q_Okt_AlleAb_D(j)
                    Next
                    If (IM2f > 0) Then
                        LdRefl_D = 10 * System.Math.Log10(IM2f) + Delta1 - GesamtLdB
                    Else
                        LdRefl_D = -99
                    End If

                    IM2f = 0
                    For j = 1 To 8
                        IM2f = IM2f + LogaRInd_1Q_Okt_AlleAb_E(j)
                    Next
                    If (IM2f > 0) Then
                        LdRefl_E = 10 * System.Math.Log10(IM2f) + Delta2 - GesamtLdB
                    Else
                        LdRefl_E = -99
                    End If

                    ' The evening reflection is folded into the day value through the same
                    ' combination used for Lde.
                    Ldr_E = LeqDayPlusEvening(Status1, RefTime_Indu_D, RefTime_Indu_E, TimePenalty_D, TimePenalty_E, LdRefl_D, LdRefl_E, TE_D, TE_E, tmp_TEdB_E, tmp_TEdB_D)

                    ' The Refl columns are written outside the OutputFlag test, but they reach
                    ' ErgTab only when OutputFlag is set.
                    If Ldr_E > -50 Then  'day
                        Erg_Quelle.Refl_D = Ldr_E
                    Else
                        Erg_Quelle.Refl_D = Double.NaN
                    End If

                    IM2f = 0
                    For j = 1 To 8
                        IM2f = IM2f + LogaRInd_1Q_Okt_AlleAb_N(j)
                    Next
                    If (IM2f > 0) Then
                        ' Night reflection adds N_Anteil and is also relative to GesamtLdB.
                        LdRefl_N = 10 * System.Math.Log10(IM2f) + N_Anteil - GesamtLdB
                    Else
                        LdRefl_N = -99
                    End If

                    If LdRefl_N > -50 Then  'night
                        Erg_Quelle.Refl_N = LdRefl_N
                    Else
                        Erg_Quelle.Refl_N = Double.NaN
                    End If

                    If OutputFlag Then
                        ' The row's level columns follow the same VBUI rule and DemoDelta offset
                        ' as for point sources.
                        Erg_Quelle.Lde = LdrTrenn + DemoDelta
                        Erg_Quelle.Ln = LeqNight + DemoDelta

                        If Setup.RegIndu = Industry.VBUI Then
                            Erg_Quelle.Ld = LeqDay + DemoDelta
                            Erg_Quelle.Le = LeqEvening + DemoDelta
                            Erg_Quelle.Lden = Ldr_N + DemoDelta
                        Else
                            Erg_Quelle.Ld = Double.NaN + DemoDelta
                            Erg_Quelle.Le = Double.NaN + DemoDelta
                            Erg_Quelle.Lden = Double.NaN + DemoDelta
                        End If

                    End If
#End Region

                End If

                ' Night and Lde totals are added once for each industrial source. For a QuellArt
                ' that neither block handles, LdrTrenn is still 0 here, so 10^0 = 1 is added.
                If Status1 <> 1 Then
                    LogaInd_AlleQ_N = LogaInd_AlleQ_N + (10 ^ (0.1 * LeqNight))
                    LogaInd_AlleQ_DE = LogaInd_AlleQ_DE + (10 ^ (0.1 * LdrTrenn))
                End If

                'nullsetzen falls einzelne Lr Werte nicht berechnet werden muessen.

                If OutputFlag Then

                    ' A level below -90 marks a period without emission. That period's columns are
                    ' set to NaN rather than left at a very low number.
                    If LeqDay < -90 Then
                        Erg_Quelle.Ld = Double.NaN + DemoDelta
                        Erg_Quelle.CmetDay = Double.NaN
                        Erg_Quelle.Refl_D = Double.NaN
                        Erg_Quelle.LwDay = Double.NaN
                    End If

                    If LeqEvening < -90 Then
                        Erg_Quelle.Le = Double.NaN + DemoDelta
                        Erg_Quelle.ET_E = Double.NaN
                        Erg_Quelle.CmetEvening = Double.NaN
                        Erg_Quelle.LwEvening = Double.NaN
                    End If

                    If LeqNight < -90 Then
                        Erg_Quelle.Ln = Double.NaN + DemoDelta
                        Erg_Quelle.ET_N = Double.NaN
                        Erg_Quelle.CmetNight = Double.NaN
                        Erg_Quelle.Refl_N = Double.NaN
                        Erg_Quelle.LwNight = Double.NaN
                    End If

                    If LdrTrenn < -90 Then
                        Erg_Quelle.Lde = Double.NaN + DemoDelta
                    End If

                    If Ldr_N < -90 Then
                        Erg_Quelle.Lden = Double.NaN + DemoDelta
                    End If

                    ' Only when all three periods lack emission are the propagation, correction
                    ' and Lw columns blanked as well.
                    If ((LeqDay < -90) And (LeqEvening < -90) And (LeqNight < -90)) Then
                        Erg_Quelle.Aatm = Double.NaN
                        Erg_Quelle.Abar = Double.NaN
                        Erg_Quelle.Adiv = Double.NaN
                        Erg_Quelle.Agr = Double.NaN

                        Erg_Quelle.CmetDay = Double.NaN
                        Erg_Quelle.CmetEvening = Double.NaN
                        Erg_Quelle.CmetNight = Double.NaN
                        Erg_Quelle.Refl_D = Double.NaN
                        Erg_Quelle.Refl_N = Double.NaN

                        Erg_Quelle.DI = Double.NaN
                        Erg_Quelle.Do_ = Double.NaN
                        Erg_Quelle.dp = Double.NaN

                        Erg_Quelle.ET_D = Double.NaN
                        Erg_Quelle.ET_E = Double.NaN
                        Erg_Quelle.ET_N = Double.NaN

                        Erg_Quelle.KT_KI = Double.NaN
                        Erg_Quelle.LwDay = Double.NaN
                        Erg_Quelle.LwEvening = Double.NaN
                        Erg_Quelle.LwNight = Double.NaN
                    End If

                End If

            ' Road and rail rows do not compute propagation themselves. They average terms already
            ' summed per source in the ErgebnisPegel arrays.
            Case LArt_Enum.Straße   ' Straßen

                '.........................................................
                ' Beurteilungspegel für Tag bzw. Abend und bzw. Nacht werden für die
                ' Ausgabe der Rasterlärmkarten für die Straßen berechnet.
                If Setup.RegRoad = Road.RLS90 Then
                    ' Under RLS90 no Lde or Lden is formed. LdrTrenn falls back to LeqDay, and
                    ' Ldr_N keeps 0.
                    Calc_Lde = False
                Else
                    Calc_Lde = True
                End If

                If Calc_Lde Then
                    LdrTrenn = LeqDayPlusEvening(Status1, RefTime_Traffic_D, RefTime_Traffic_E, TimePenalty_D, TimePenalty_E, LeqDay, LeqEvening, TE_D, TE_E, tmp_TEdB_E, tmp_TEdB_D)
                    Ldr_N = LeqDayPlusEveningPlusNight(RefTime_Traffic_D, RefTime_Traffic_E, RefTime_Traffic_N, TimePenalty_D, TimePenalty_E, TimePenalty_N, LeqDay, LeqEvening, LeqNight)
                Else
                    LdrTrenn = LeqDay
                End If
                '.........................................................

                Erg_Quelle.I63 = -999

                ' Road totals add each period separately. The Lden total grows only when Lden was
                ' actually computed.
                If Status1 <> 1 Then
                    'Tagwert zu Mediumwert aufsummieren:
                    LogaRoad_AlleQ_D = LogaRoad_AlleQ_D + (10 ^ (0.1 * LeqDay))
                    LogaRoad_AlleQ_E = LogaRoad_AlleQ_E + (10 ^ (0.1 * LeqEvening))
                    LogaRoad_AlleQ_N = LogaRoad_AlleQ_N + (10 ^ (0.1 * LeqNight))
                    LogaRoad_AlleQ_DE = LogaRoad_AlleQ_DE + (10 ^ (0.1 * LdrTrenn))
                    ' Mischgebiet
                    If Calc_Lde Then LogaRoad_AlleQ_DEN = LogaRoad_AlleQ_DEN + (10 ^ (0.1 * Ldr_N))
                End If

                If OutputFlag Then

                    Erg_Quelle.NameReceiver = ReceiverObject(IPNr).Komment
                    Erg_Quelle.NoSource = RoadObject(RI1).Nr_Komment
                    Erg_Quelle.NameSource = RoadObject(RI1).Komment
                    Erg_Quelle.NameLayer = RoadObject(RI1).LayerName
                    Erg_Quelle.UID = RoadObject(RI1).UID
                    Erg_Quelle.Group = RoadObject(RI1).Group
                    Erg_Quelle.SR = RoadObject(RI1).SR

                    ' Pegelzuweisungen
                    Erg_Quelle.LwDay = RoadObject(RI1).LmEDay
                    ' The road's LmE emission levels stand in for the Lw columns.
                    Erg_Quelle.LwEvening = RoadObject(RI1).LmEEvening
                    Erg_Quelle.LwNight = RoadObject(RI1).LmENight


                    ' Road Lde and Ln are written without DemoDelta, unlike the Ld, Le and Lden
                    ' columns just below.
                    Erg_Quelle.Lde = LdrTrenn
                    Erg_Quelle.Ln = LeqNight

                    If Setup.RegRoad = Road.VBUS Then
                        Erg_Quelle.Ld = LeqDay + DemoDelta
                        Erg_Quelle.Le = Double.NaN + DemoDelta
                        ' Le is reported only when the road has a positive evening emission;
                        ' otherwise it stays NaN.
                        If RoadObject(RI1).LmEEvening > 0 Then
                            Erg_Quelle.Le = LeqEvening + DemoDelta
                        End If
                        Erg_Quelle.Lden = Ldr_N + DemoDelta
                    Else
                        Erg_Quelle.Ld = Double.NaN + DemoDelta
                        Erg_Quelle.Le = Double.NaN + DemoDelta
                        Erg_Quelle.Lden = Double.NaN + DemoDelta
                    End If


                    ' These per-source terms do not apply to roads. NaN keeps them empty unless
                    ' the averaged values below replace them.
                    Erg_Quelle.Adiv = Double.NaN
                    Erg_Quelle.CmetDay = Double.NaN
                    Erg_Quelle.CmetEvening = Double.NaN
                    Erg_Quelle.CmetNight = Double.NaN
                    Erg_Quelle.DI = Double.NaN
                    Erg_Quelle.Do_ = Double.NaN
                    Erg_Quelle.dp = Double.NaN
                    Erg_Quelle.ET_D = Double.NaN
                    Erg_Quelle.ET_E = Double.NaN
                    Erg_Quelle.ET_N = Double.NaN
                    Erg_Quelle.KT_KI = Double.NaN

                    Erg_Quelle.Refl_D = Double.NaN
                    Erg_Quelle.Refl_N = Double.NaN

                    Erg_Quelle.SR = Double.NaN
                    If RoadObject(RI1).LmEEvening <= 0 Then Erg_Quelle.LwEvening = Double.NaN

                    ' Anz counts the contributions summed into the day result, so dividing gives
                    ' their mean. Example: Anz 4 and an Abar sum of 20 give 5. With Anz 0, dp
                    ' stays NaN and Aatm, Agr and Abar stay unset.
                    Anz0 = ErgebnisPegelRLS_Day(RI1).Anz
                    If Anz0 > 0 Then
                        Erg_Quelle.dp = ErgebnisPegelRLS_Day(RI1).dp / Anz0
                        Erg_Quelle.Aatm = ErgebnisPegelRLS_Day(RI1).Aatm / Anz0
                        Erg_Quelle.Agr = ErgebnisPegelRLS_Day(RI1).Agr / Anz0
                        Erg_Quelle.Abar = ErgebnisPegelRLS_Day(RI1).Abar / Anz0

                    End If

                    ' Tag
                    If ErgebnisPegelRLS_Day(RI1).ILogaPegel_Ref > 0 Then
                        ' The summed reflection energy becomes a level. Without positive energy
                        ' the column is NaN.
                        LdRefl_D = 10 * System.Math.Log10(ErgebnisPegelRLS_Day(RI1).ILogaPegel_Ref)
                        Erg_Quelle.Refl_D = LdRefl_D
                    Else
                        Erg_Quelle.Refl_D = Double.NaN
                    End If

                    If ErgebnisPegelRLS_Night(RI1).ILogaPegel_Ref > 0 Then
                        LdRefl_N = 10 * System.Math.Log10(ErgebnisPegelRLS_Night(RI1).ILogaPegel_Ref)
                        Erg_Quelle.Refl_N = LdRefl_N
                    Else
                        Erg_Quelle.Refl_N = Double.NaN
                    End If

                End If

            ' Rail mirrors the road case, drawing on the S03 result arrays and the rail totals.
            Case LArt_Enum.Schiene    ' Schiene

                '.........................................................
                ' Beurteilungspegel für Tag bzw. Abend und bzw. Nacht werden für die
                ' Ausgabe der Rasterlärmkarten für die Eisenbahn berechnet.
                If Setup.RegRail = RailRoad.SCHALL03 Or Setup.RegRail = RailRoad.SCHALL03_14 Then
                    ' Under either SCHALL03 variant no Lde or Lden is formed, and LdrTrenn is
                    ' simply LeqDay.
                    Calc_Lde = False
                Else
                    Calc_Lde = True
                End If

                If Calc_Lde Then
                    LdrTrenn = LeqDayPlusEvening(Status1, RefTime_Traffic_D, RefTime_Traffic_E, TimePenalty_D, TimePenalty_E, LeqDay, LeqEvening, TE_D, TE_E, tmp_TEdB_E, tmp_TEdB_D)
                    Ldr_N = LeqDayPlusEveningPlusNight(RefTime_Traffic_D, RefTime_Traffic_E, RefTime_Traffic_N, TimePenalty_D, TimePenalty_E, TimePenalty_N, LeqDay, LeqEvening, LeqNight)
                Else
                    LdrTrenn = LeqDay
                End If
                '.........................................................

                Erg_Quelle.I63 = -999

                ' Rail totals accumulate exactly as the road totals do.
                If Status1 <> 1 Then
                    'Tagwert zu Mediumwert aufsummieren:
                    LogaRail_AlleQ_D = LogaRail_AlleQ_D + (10 ^ (0.1 * LeqDay))
                    LogaRail_AlleQ_E = LogaRail_AlleQ_E + (10 ^ (0.1 * LeqEvening))
                    LogaRail_AlleQ_N = LogaRail_AlleQ_N + (10 ^ (0.1 * LeqNight))
                    LogaRail_AlleQ_DE = LogaRail_AlleQ_DE + (10 ^ (0.1 * LdrTrenn))
                    ' Mischgebiet
                    If Calc_Lde Then LogaRail_AlleQ_DEN = LogaRail_AlleQ_DEN + (10 ^ (0.1 * Ldr_N))
                End If

                If OutputFlag Then

                    Erg_Quelle.NameReceiver = ReceiverObject(IPNr).Komment
                    Erg_Quelle.NoSource = RailObject(RI1).Nr_Komment
                    Erg_Quelle.NameSource = RailObject(RI1).Komment
                    Erg_Quelle.NameLayer = RailObject(RI1).LayerName
                    Erg_Quelle.UID = RailObject(RI1).UID
                    Erg_Quelle.Group = RailObject(RI1).Group
                    Erg_Quelle.SR = RailObject(RI1).SR

                    ' Pegelzuweisungen
                    Erg_Quelle.LwDay = RailObject(RI1).LmEDay
                    Erg_Quelle.LwEvening = RailObject(RI1).LmEEvening
                    Erg_Quelle.LwNight = RailObject(RI1).LmENight


                    Erg_Quelle.Lde = LdrTrenn
                    Erg_Quelle.Ln = LeqNight

                    'Gesamtpegel Ld, Le, Ln
                    If Setup.RegRail = RailRoad.VBUSCH Then
                        ' Under VBUSCH, Ld, Le and Lden are shown without DemoDelta. Le appears
                        ' only when there is a positive evening emission.
                        Erg_Quelle.Ld = LeqDay
                        Erg_Quelle.Le = Double.NaN
                        If RailObject(RI1).LmEEvening > 0 Then
                            Erg_Quelle.Le = LeqEvening
                        End If
                        Erg_Quelle.Lden = Ldr_N
                    Else
                        Erg_Quelle.Ld = Double.NaN
                        Erg_Quelle.Le = Double.NaN
                        Erg_Quelle.Lden = Double.NaN
                    End If

                    Erg_Quelle.DI = Double.NaN
                    Erg_Quelle.Do_ = Double.NaN
                    Erg_Quelle.dp = Double.NaN

                    Erg_Quelle.ET_D = Double.NaN
                    Erg_Quelle.ET_E = Double.NaN
                    Erg_Quelle.ET_N = Double.NaN

                    Erg_Quelle.KT_KI = Double.NaN
                    Erg_Quelle.Refl_D = Double.NaN
                    Erg_Quelle.Refl_N = Double.NaN
                    Erg_Quelle.SR = Double.NaN

                    Anz0 = ErgebnisPegelS03_Day(RI1).Anz
                    If Anz0 > 0 Then
                        ' The stored Cmet sums are negated before averaging. The evening value is
                        ' also divided by the day count Anz0.
                        Erg_Quelle.CmetDay = -(ErgebnisPegelS03_Day(RI1).CmetWert / Anz0)
                        Erg_Quelle.CmetEvening = -(ErgebnisPegelS03_Evening(RI1).CmetWert / Anz0)
                        Erg_Quelle.DI = ErgebnisPegelS03_Day(RI1).DI / Anz0
                        Erg_Quelle.Adiv = ErgebnisPegelS03_Day(RI1).Adiv / Anz0
                        Erg_Quelle.dp = ErgebnisPegelS03_Day(RI1).dp / Anz0
                        Erg_Quelle.Aatm = ErgebnisPegelS03_Day(RI1).Aatm / Anz0
                        Erg_Quelle.Agr = ErgebnisPegelS03_Day(RI1).Agr / Anz0
                        Erg_Quelle.Abar = ErgebnisPegelS03_Day(RI1).Abar / Anz0
                        Erg_Quelle.DI = ErgebnisPegelS03_Day(RI1).DI / Anz0
                        ' Do_ is the averaged DOmega. It replaces the NaN set above only when
                        ' contributions exist.
                        Erg_Quelle.Do_ = ErgebnisPegelS03_Day(RI1).DOmega / Anz0
                        Erg_Quelle.LwDay = RailObject(RI1).LmEDay
                        Erg_Quelle.LwNight = RailObject(RI1).LmENight
                    End If

                    ' Tag
                    If ErgebnisPegelS03_Day(RI1).ILogaPegel_Ref > 0 Then
                        ' Without positive day reflection energy, Refl_D keeps the NaN assigned
                        ' above.
                        LdRefl_D = 10 * System.Math.Log10(ErgebnisPegelS03_Day(RI1).ILogaPegel_Ref)
                        Erg_Quelle.Refl_D = LdRefl_D
                    End If


                    If ErgebnisPegelS03_Night(RI1).ILogaPegel_Ref > 0 Then
                        ' Night reflection follows the same rule, leaving NaN when there is no
                        ' energy.
                        LdRefl_N = 10 * System.Math.Log10(ErgebnisPegelS03_Night(RI1).ILogaPegel_Ref)
                        Erg_Quelle.Refl_N = LdRefl_N
                    End If

                End If


        End Select

        ' Common tail for every branch: the row is finished and stored only when output was
        ' requested.
        If OutputFlag Then

            ' Null settings
            If IsNothing(Erg_Quelle.NameLayer) Then
                ' NameLayer is Nothing whenever no branch set it, for example an unhandled LArt.
                ' Replacing it with an empty string hands ErgTab a non-null value.
                Erg_Quelle.NameLayer = ""
            End If

            ' Status1 is stored in the row, so a source excluded from the totals is still marked
            ' in the table.
            Erg_Quelle.Status = Status1
            ErgTab.AddSource(Erg_Quelle)

        End If


    End Sub ' Schreib ErgTable

#End Region

End Class
