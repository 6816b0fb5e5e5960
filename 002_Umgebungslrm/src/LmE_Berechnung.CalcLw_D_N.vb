' Computes day and night sound power levels in eight bands for every train in ZugListe, at three
' source heights (0 m, 4 m, 5 m), and derives the overall day and night totals. First it builds
' band-wise correction arrays from the class codes CORR_BR, CORR_c1 and CORR_c2, choosing
' different tables when STB_Flag is set. Then, for each train, a Select Case on the vehicle-type
' code sums the table entries energetically into Lw_Fz_0m, Lw_Fz_4m and Lw_Fz_5m. These are
' weighted by the train's day and night counts and added into Lw_D and Lw_N. Finally the linear
' sums are converted to decibels and Lw_D_Sum and Lw_N_Sum are rounded to one decimal.
Imports Schall03.Rechenkern1.Rechenkern
Imports Schall_03_2014.BTReaderInterface

Partial Public Class LmE_Berechnung

    ' *************************************
    ' ***            PROZEDUREN         ***
    ' *************************************

    '                          Klassen  			          	      '

    Partial Public Class Schall03_12_Lw
        ''' <summary>
        ''' Reads the shared fields CORR_BR, CORR_c1, CORR_c2, CORR_KLM, CORR_KL, CORR_KLA,
        ''' STB_Flag, V_MAX and ZugListe, plus the TabFz*, TabPegelkorr* and TabGeschwF* tables. It
        ''' writes Lw_Fz_0m/4m/5m, Lw_D, Lw_N, Lw_D_Sum and Lw_N_Sum. Lw_D and Lw_N are only added
        ''' to, never cleared here, so a second call without resetting them first adds onto the
        ''' previous results.
        ''' </summary>
        Public Sub CalcLw_D_N()
            ' Holds the integer part of CORR_c1, which selects the row pair of the c1
            ' level-correction table.
            Dim corr_kl As String
            ' Holds the integer part of CORR_BR. A value of 0 enables the c1 corrections below,
            ' and the value also picks corr_reflexionTop.
            Dim a As String
            'Fixed 13.05.2013 .Net framework Fehler behoben
            If Not (IsNothing(CORR_BR)) Then
                ' Keeps only the text before the first dot, so "2.5" becomes "2" and a value
                ' without a dot is kept whole.
                a = CORR_BR.Split(CChar("."))(0)
            Else
                ' The Integer 0 is converted implicitly to the string "0". Val("0") is 0, so the
                ' c1 branch runs, while "0" matches no Case in the reflection Select, so
                ' corr_reflexionTop stays 0.
                a = 0
            End If
            'END
            Dim i As Integer
            ' Band index, always run from 1 to 8.
            Dim j As Integer
            ' Number of trains, used only to size the two arrays declared below.
            Dim Anz_Zug As Integer
            ' Remains 0 whenever the code in a matches none of the Cases of the reflection Select.
            Dim corr_reflexionTop As Double
            ' Holds the integer part of CORR_c2, which selects the c2 correction rows.
            Dim t As String

            ' Deklaration der Arrays für die Tabelle Pegelkorrektur
            Dim LwP_Pegel_c1(8) As Double

            ' Declared with upper bound 8, so the indices are 0 to 8. Only 1 to 8 are written or
            ' read, so index 0 stays 0 in every correction array.
            Dim LwP_Pegel_c2(8) As Double
            ' Second-row part of the c1 correction. It is applied to the third 0 m term, which
            ' carries no axle or reflection correction.
            Dim LwP_Pegel_c2_1(8) As Double

            ' Applied to the fourth 0 m term of the vehicle types that have one.
            Dim LwP_Pegel_c3(8) As Double

            'neu Pegelkorr. hr, later fr pegel berechnung
            Dim LwP_Pegel_hr(8) As Double
            ' hr feeds the first 0 m term. fr and hl feed only the two 4 m terms of types 10e, 10f
            ' and 10g.
            Dim LwP_Pegel_fr(8) As Double
            ' Applied to the fifth 0 m term. It is filled from the same row as c2_1 and c3.
            Dim LwP_Pegel_fl(8) As Double
            ' Stays zero unless CORR_c2 is 2 or 4.
            Dim LwP_Pegel_hl(8) As Double

            ' The arrays below get upper bound Anz_Zug, that is Count + 1 elements.
            Anz_Zug = ZugListe.Count
            Dim lw_T_60km_h_BV(Anz_Zug) As Double
            Dim lw_T_ges_emission_aktuell(Anz_Zug) As Double

            ' Effective train speed after the zero default and the V_MAX cap.
            Dim Zug_V As Double
            ' Vehicle-type code taken from the text before the first dot of Fahrzeugarten.
            Dim zugart As String
            ' Combined decibel offset added to the first two 0 m terms of every vehicle type.
            Dim corr_kl_A As Double
            ' Speed factor log10(V/100). It is multiplied by the band's coefficient from a
            ' TabGeschwF table row.
            Dim GeschwF As Double
            ' Night count term log10(Anz_Nacht_h / 8). It stays 0 when the night count is not
            ' positive.
            Dim lw_n_einzelwert As Double
            Dim lw_t_einzelwert As Double

            ' The c1 corrections are filled only when CORR_BR has integer part 0. Any other bridge
            ' code leaves c1, c2_1, c3 and fl at zero for all bands.
            If Val(a) = 0 Then
                corr_kl = CORR_c1.Split(CChar("."))(0)
                ' Without STB, each c1 class uses two table rows. With STB, it uses a single row
                ' of TabPegelkorr_STB_c1 and fills only LwP_Pegel_c1.
                If Not STB_Flag Then
                    ' Class n reads rows 2n-1 and 2n. The first row is used only inside
                    ' LwP_Pegel_c1, and the second row is shared by all four arrays. A class other
                    ' than 1, 2 or 3 leaves them all zero.
                    Select Case corr_kl
                        Case "1"
                            For j = 1 To 8
                                ' Example: band entries of -2 in row 1 and 1 in row 2 give c1 =
                                ' -1, while c2_1, c3 and fl get 1.
                                LwP_Pegel_c1(j) = TabPegelkorr_c1(1)(j) + TabPegelkorr_c1(2)(j)
                                LwP_Pegel_c2_1(j) = TabPegelkorr_c1(2)(j)
                                LwP_Pegel_c3(j) = TabPegelkorr_c1(2)(j)
                                LwP_Pegel_fl(j) = TabPegelkorr_c1(2)(j)
                            Next
                        ' Same pattern as class 1, using rows 3 and 4.
                        Case "2"
                            For j = 1 To 8
                                LwP_Pegel_c1(j) = TabPegelkorr_c1(3)(j) + TabPegelkorr_c1(4)(j)
                                LwP_Pegel_c2_1(j) = TabPegelkorr_c1(4)(j)
                                LwP_Pegel_c3(j) = TabPegelkorr_c1(4)(j)
                                LwP_Pegel_fl(j) = TabPegelkorr_c1(4)(j)
                            Next
                        ' Same pattern as class 1, using rows 5 and 6.
                        Case "3"
                            For j = 1 To 8
                                LwP_Pegel_c1(j) = TabPegelkorr_c1(5)(j) + TabPegelkorr_c1(6)(j)
                                LwP_Pegel_c2_1(j) = TabPegelkorr_c1(6)(j)
                                LwP_Pegel_c3(j) = TabPegelkorr_c1(6)(j)
                                LwP_Pegel_fl(j) = TabPegelkorr_c1(6)(j)
                            Next
                    End Select
                Else
                    ' In STB mode only LwP_Pegel_c1 is set, so c2_1, c3 and fl stay zero.
                    Select Case corr_kl
                        Case "1"
                            For j = 1 To 8
                                ' STB class n maps directly to row n.
                                LwP_Pegel_c1(j) = TabPegelkorr_STB_c1(1)(j)
                            Next
                        Case "2"
                            For j = 1 To 8
                                LwP_Pegel_c1(j) = TabPegelkorr_STB_c1(2)(j)
                            Next
                        Case "3"
                            For j = 1 To 8
                                LwP_Pegel_c1(j) = TabPegelkorr_STB_c1(3)(j)
                            Next
                    End Select
                End If
            End If

            ' The c2 corrections apply only without STB. In STB mode hr, fr, c2 and hl all stay
            ' zero.
            If Not STB_Flag Then
                t = CORR_c2.Split(CChar("."))(0)
                ' Codes 4 and 5 repeat codes 2 and 3 with row 1 added on top of hr and fr. Any
                ' code other than 1 to 5 leaves all four arrays zero.
                Select Case t
                    Case "1"
                        For j = 1 To 8
                            ' Code 1 puts row 1 into hr and fr, and sets the c2 and hl terms to
                            ' zero.
                            LwP_Pegel_hr(j) = TabPegelkorr_c2(1)(j)
                            LwP_Pegel_fr(j) = TabPegelkorr_c2(1)(j)
                            LwP_Pegel_c2(j) = 0
                            LwP_Pegel_hl(j) = 0
                        Next
                    Case "2"
                        For j = 1 To 8
                            ' Code 2 puts row 2 into hr and fr, and row 3 into c2 and hl.
                            LwP_Pegel_hr(j) = TabPegelkorr_c2(2)(j)
                            LwP_Pegel_c2(j) = TabPegelkorr_c2(3)(j)
                            LwP_Pegel_fr(j) = TabPegelkorr_c2(2)(j)
                            LwP_Pegel_hl(j) = TabPegelkorr_c2(3)(j)
                        Next
                    Case "3"
                        For j = 1 To 8
                            ' Code 3 applies row 4 to hr only. The second 0 m term and the 4 m
                            ' terms of 10e to 10g get no correction.
                            LwP_Pegel_hr(j) = TabPegelkorr_c2(4)(j)
                            LwP_Pegel_c2(j) = 0
                            LwP_Pegel_fr(j) = 0
                            LwP_Pegel_hl(j) = 0
                        Next
                    Case "4"
                        For j = 1 To 8
                            ' Example: band entries of 1 in row 1 and 2 in row 2 give hr = fr = 3.
                            LwP_Pegel_hr(j) = TabPegelkorr_c2(2)(j) + TabPegelkorr_c2(1)(j)
                            LwP_Pegel_c2(j) = TabPegelkorr_c2(3)(j)
                            LwP_Pegel_fr(j) = TabPegelkorr_c2(2)(j) + TabPegelkorr_c2(1)(j)
                            LwP_Pegel_hl(j) = TabPegelkorr_c2(3)(j)
                        Next
                    Case "5"
                        For j = 1 To 8
                            ' Unlike code 3, code 5 also applies the row 4 + row 1 sum to fr.
                            LwP_Pegel_hr(j) = TabPegelkorr_c2(4)(j) + TabPegelkorr_c2(1)(j)
                            LwP_Pegel_c2(j) = 0
                            LwP_Pegel_fr(j) = TabPegelkorr_c2(4)(j) + TabPegelkorr_c2(1)(j)
                            LwP_Pegel_hl(j) = 0
                        Next
                End Select
            End If

            ' With no trains at all, the per-train arrays are not resized and Lw_D, Lw_N and the
            ' two sums keep their previous values.
            If Not IsNothing(ZugListe) AndAlso ZugListe.Count > 0 Then
                ' ReDim without Preserve creates zero-filled arrays. The first train therefore
                ' starts from zeros, and every later Case resets the bands it uses.
                ReDim Lw_Fz_0m(8)
                ReDim Lw_Fz_4m(8)
                ReDim Lw_Fz_5m(8)
                ' Sized to one element per train (0 to Count-1). These arrays are only resized
                ' here and are not filled in this method.
                ReDim Lw_T_Fz_ges(ZugListe.Count - 1)
                ReDim Lw_N_Fz_ges(ZugListe.Count - 1)

                ' The two mappings differ: without STB code 3 gives 3 and code 4 gives 4, while
                ' with STB code 3 gives 4, code 4 gives 3 and code 5 also gives 4. Code 5 without
                ' STB gives 0.
                If Not STB_Flag Then
                    Select Case a
                        Case "1"
                            corr_reflexionTop = 12
                        Case "2"
                            corr_reflexionTop = 6
                        Case "3"
                            corr_reflexionTop = 3
                        Case "4"
                            corr_reflexionTop = 4
                    End Select
                Else
                    Select Case a
                        Case "1"
                            corr_reflexionTop = 12
                        Case "2"
                            corr_reflexionTop = 6
                        Case "3"
                            corr_reflexionTop = 4
                        Case "4"
                            corr_reflexionTop = 3
                        Case "5"
                            corr_reflexionTop = 4
                    End Select
                End If

                ' Example: a = "2" without STB gives 6. With CORR_KLM 0, CORR_KL -2 and CORR_KLA 1
                ' the offset is 5 dB. It enters only the first two 0 m terms of each type.
                corr_kl_A = corr_reflexionTop + CORR_KLM + CORR_KL + CORR_KLA 'absenkung durch Quellhöhe bei Pegelkorrektur! andere in reflexion!

                ' Counts the trains that have a vehicle-type code. It is only incremented in this
                ' method.
                Dim loops As Integer = 0

                ' Each train adds its weighted band levels into Lw_D and Lw_N, so the order of the
                ' trains does not change the result.
                For Each Z_i In ZugListe

                    Zug_V = Z_i.V
                    ' A speed of 0 is treated as 100, which makes GeschwF = log10(1) = 0.
                    If Zug_V = 0 Then Zug_V = 100
                    ' The cap applies only when V_MAX is positive. Example: V 160 with V_MAX 120
                    ' gives 120.
                    If (V_MAX > 0) Then
                        If (Zug_V > V_MAX) Then Zug_V = V_MAX
                    End If

                    If (Zug_V > 0) Then
                        ' Example: 200 gives log10(2) ≈ 0.301, so a band coefficient of 20 adds
                        ' about 6.0 dB. A speed of 80 gives about -0.097.
                        GeschwF = Math.Log10(Zug_V / 100)
                    End If

                    ' A train without a vehicle-type code contributes nothing and is not counted
                    ' in loops.
                    If Not IsNothing(Z_i.Fahrzeugarten) Then
                        ' Example: "2b.3" gives "2b".
                        zugart = Z_i.Fahrzeugarten.Split(CChar("."))(0) ' Fahrzeugart aktuell 1,2,2a,2b,3a,3b,3c, usw.
                        Select Case zugart
                            Case "1"    'reisezug, s-Bahn
                                ' Each Case declares its own AchsKorrektur, which is 0 when nAchs
                                ' is not positive.
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    ' 10·log10(nAchs/4). Example: 8 axles give +3.01 dB and 2
                                    ' axles give -3.01 dB.
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If

                                ' Each Case resets the three height arrays for band j before
                                ' filling it. A height that the type has no terms for stays 0, and
                                ' that 0 excludes it from the accumulation below.
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    ' An energetic sum of five terms of the form 10^(0.1·level),
                                    ' using rows 2, 3, 8, 12 and 15. Element 9 of each row is
                                    ' added to every band. The result stays linear. Example: a
                                    ' single term of 90 dB contributes 1e9.
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz1(2)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz1(2)(9))) _
                                                             + 10 ^ (0.1 * (TabFz1(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz1(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz1(8)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz1(8)(9))) _
                                                             + 10 ^ (0.1 * (TabFz1(12)(j) + LwP_Pegel_c3(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz1(12)(9))) _
                                                             + 10 ^ (0.1 * (TabFz1(15)(j) + LwP_Pegel_fl(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz1(15)(9)))
                                    'pegel 4m und 5m, initial value is zero, because of STB usefull
                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz1(7)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz1(7)(9))) _
                                                             + 10 ^ (0.1 * (TabFz1(11)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz1(11)(9)))

                                    ' A single term from row 6 with speed row 3.
                                    Lw_Fz_5m(j) = 10 ^ (0.1 * (TabFz1(6)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz1(6)(9)))

                                Next

                            ' Types 2 and 2a share the same rows. Type 2b adds 5 dB to the first
                            ' two 0 m terms only.
                            Case "2", "2a", "2b"    'Güterzug, 2b einzelwagenverkher
                                Dim AchsKorrektur As Double = 0.0
                                Dim Rad_Pegel As Double
                                If zugart = "2b" Then Rad_Pegel = 5 Else Rad_Pegel = 0

                                If Z_i.nAchs > 0 Then
                                    ' The reference is 4 axles, as for type 1.
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0

                                    ' Only three 0 m terms, so the c3 and fl corrections are not
                                    ' used for this type.
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz2(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz2(3)(9) + Rad_Pegel)) _
                                                             + 10 ^ (0.1 * (TabFz2(4)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz2(4)(9) + Rad_Pegel)) _
                                                             + 10 ^ (0.1 * (TabFz2(8)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz2(8)(9)))

                                    ' The 5 m array was reset above and is not filled, so these
                                    ' types add nothing at 5 m.
                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz2(7)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz2(7)(9))) _
                                                             + 10 ^ (0.1 * (TabFz2(11)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz2(11)(9)))

                                Next
                            ' All three types share the 0 m and 5 m terms. Only the first 4 m row
                            ' differs, and it is set in the three If blocks after the loop.
                            Case "3a", "3b", "3c"
                                Dim AchsKorrektur As Double = 0.0
                                '3a completed with j=4 und Pegelkorr c1 ()von R134

                                If Z_i.nAchs > 0 Then
                                    ' The reference is 32 axles. Example: 16 axles give -3.01 dB.
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 32)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    ' Lw_Fz_4m is not reset in this loop. Each of 3a, 3b and 3c
                                    ' matches exactly one of the If blocks below, which reset and
                                    ' fill it.
                                    Lw_Fz_5m(j) = 0.0
                                    ' Five terms from rows 3, 4, 12, 16 and 19.
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz3(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz3(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz3(4)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz3(4)(9))) _
                                                             + 10 ^ (0.1 * (TabFz3(12)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz3(12)(9))) _
                                                            + 10 ^ (0.1 * (TabFz3(16)(j) + LwP_Pegel_c3(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz3(16)(9))) _
                                                            + 10 ^ (0.1 * (TabFz3(19)(j) + LwP_Pegel_fl(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz3(19)(9)))
                                    ' A single 5 m term from row 7.
                                    Lw_Fz_5m(j) = 10 ^ (0.1 * (TabFz3(7)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz3(7)(9)))
                                Next

                                '3a, 3b or 3c
                                ' - addition part
                                If zugart = "3a" Then
                                    ' 3a uses row 9. All three types share the second term, row 15
                                    ' with speed row 4.
                                    For j = 1 To 8
                                        Lw_Fz_4m(j) = 0.0
                                        Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz3(9)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz3(9)(9))) _
                                                            + 10 ^ (0.1 * (TabFz3(15)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz3(15)(9)))
                                    Next
                                End If
                                If zugart = "3b" Then
                                    ' 3b uses row 10.
                                    For j = 1 To 8
                                        Lw_Fz_4m(j) = 0.0
                                        Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz3(10)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz3(10)(9))) _
                                                            + 10 ^ (0.1 * (TabFz3(15)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz3(15)(9)))
                                    Next
                                End If
                                If zugart = "3c" Then
                                    ' 3c uses row 11.
                                    For j = 1 To 8
                                        Lw_Fz_4m(j) = 0.0
                                        Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz3(11)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz3(11)(9))) _
                                                            + 10 ^ (0.1 * (TabFz3(15)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz3(15)(9)))
                                    Next
                                End If

                            ' 4b adds 5 dB to the first two 0 m terms and 2 dB to every other
                            ' term, including the 4 m and 5 m terms. 4a adds nothing.
                            Case "4a", "4b"
                                Dim Rad_Pegel As Double
                                Dim ab_Pegel As Double

                                If zugart = "4b" Then
                                    Rad_Pegel = 5
                                    ab_Pegel = 2
                                Else
                                    Rad_Pegel = 0
                                    ab_Pegel = 0
                                End If

                                Dim AchsKorrektur As Double = 0.0
                                If Z_i.nAchs > 0 Then
                                    ' The reference is 28 axles. Example: 56 axles give +3.01 dB.
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 28)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0

                                    ' Five terms from rows 3, 4, 9, 13 and 16.
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz4(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz4(3)(9) + Rad_Pegel)) _
                                                             + 10 ^ (0.1 * (TabFz4(4)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz4(4)(9) + Rad_Pegel)) _
                                                             + 10 ^ (0.1 * (TabFz4(9)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz4(9)(9) + ab_Pegel)) _
                                                             + 10 ^ (0.1 * (TabFz4(13)(j) + LwP_Pegel_c3(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz4(13)(9) + ab_Pegel)) _
                                                             + 10 ^ (0.1 * (TabFz4(16)(j) + LwP_Pegel_fl(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz4(16)(9) + ab_Pegel))

                                    ' Two 4 m terms from rows 8 and 12, each with ab_Pegel.
                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz4(8)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz4(8)(9) + ab_Pegel)) _
                                    + 10 ^ (0.1 * (TabFz4(12)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz4(12)(9) + ab_Pegel))

                                    ' The 5 m term from row 7 also carries ab_Pegel.
                                    Lw_Fz_5m(j) = 10 ^ (0.1 * (TabFz4(7)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz4(7)(9) + ab_Pegel))

                                Next

                            ' The reference is 10 axles. 5a and 5b differ only in the first two
                            ' rows (3 and 4 for 5a, 6 and 7 for 5b) and share all other rows of
                            ' TabFz5.
                            Case "5a"
                                Dim AchsKorrektur As Double = 0.0
                                If Z_i.nAchs > 0 Then
                                    ' Example: 20 axles give +3.01 dB.
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 10)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0

                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz5(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz5(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz5(4)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz5(4)(9))) _
                                                             + 10 ^ (0.1 * (TabFz5(12)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz5(12)(9))) _
                                                             + 10 ^ (0.1 * (TabFz5(16)(j) + LwP_Pegel_c3(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz5(16)(9))) _
                                                             + 10 ^ (0.1 * (TabFz5(19)(j) + LwP_Pegel_fl(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz5(19)(9)))

                                    ' The 4 m terms come from rows 11 and 15, and the 5 m term
                                    ' from row 10.
                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz5(11)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz5(11)(9))) _
                                    + 10 ^ (0.1 * (TabFz5(15)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz5(15)(9)))

                                    Lw_Fz_5m(j) = 10 ^ (0.1 * (TabFz5(10)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz5(10)(9)))

                                Next
                            ' Same as 5a, except that the first two 0 m terms use rows 6 and 7.
                            Case "5b"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 10)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0

                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz5(6)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz5(6)(9))) _
                                                             + 10 ^ (0.1 * (TabFz5(7)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz5(7)(9))) _
                                                             + 10 ^ (0.1 * (TabFz5(12)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz5(12)(9))) _
                                                             + 10 ^ (0.1 * (TabFz5(16)(j) + LwP_Pegel_c3(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz5(16)(9))) _
                                                             + 10 ^ (0.1 * (TabFz5(19)(j) + LwP_Pegel_fl(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz5(19)(9)))

                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz5(11)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz5(11)(9))) _
                                    + 10 ^ (0.1 * (TabFz5(15)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz5(15)(9)))

                                    Lw_Fz_5m(j) = 10 ^ (0.1 * (TabFz5(10)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz5(10)(9)))

                                Next
                            ' The reference is 6 axles. The 4 m level has three terms, the third
                            ' using speed row 5. The 5 m level stays 0.
                            Case "6"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 6)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz6(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz6(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz6(4)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz6(4)(9))) _
                                                             + 10 ^ (0.1 * (TabFz6(8)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz6(8)(9))) _
                                                             + 10 ^ (0.1 * (TabFz6(12)(j) + LwP_Pegel_c3(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz6(12)(9))) _
                                                             + 10 ^ (0.1 * (TabFz6(16)(j) + LwP_Pegel_fl(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz6(16)(9)))

                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz6(7)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz6(7)(9))) _
                                    + 10 ^ (0.1 * (TabFz6(11)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz6(11)(9))) _
                                    + 10 ^ (0.1 * (TabFz6(15)(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz6(15)(9)))

                                Next
                            ' The rows match the layout used for 5a: 3, 4, 12, 16 and 19 at 0 m,
                            ' 11 and 15 at 4 m, and 10 at 5 m.
                            Case "7a"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz7(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz7(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz7(4)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz7(4)(9))) _
                                                             + 10 ^ (0.1 * (TabFz7(12)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz7(12)(9))) _
                                                             + 10 ^ (0.1 * (TabFz7(16)(j) + LwP_Pegel_c3(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz7(16)(9))) _
                                                             + 10 ^ (0.1 * (TabFz7(19)(j) + LwP_Pegel_fl(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz7(19)(9)))

                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz7(11)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz7(11)(9))) _
                                    + 10 ^ (0.1 * (TabFz7(15)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz7(15)(9)))

                                    Lw_Fz_5m(j) = 10 ^ (0.1 * (TabFz7(10)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz7(10)(9)))
                                Next

                            ' Same as 7a, except that the first two 0 m terms use rows 6 and 7.
                            Case "7b"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz7(6)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz7(6)(9))) _
                                                             + 10 ^ (0.1 * (TabFz7(7)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz7(7)(9))) _
                                                             + 10 ^ (0.1 * (TabFz7(12)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz7(12)(9))) _
                                                             + 10 ^ (0.1 * (TabFz7(16)(j) + LwP_Pegel_c3(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz7(16)(9))) _
                                                             + 10 ^ (0.1 * (TabFz7(19)(j) + LwP_Pegel_fl(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz7(19)(9)))

                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz7(11)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz7(11)(9))) _
                                    + 10 ^ (0.1 * (TabFz7(15)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz7(15)(9)))

                                    Lw_Fz_5m(j) = 10 ^ (0.1 * (TabFz7(10)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz7(10)(9)))
                                Next

                            ' The 0 m sum has four terms and leaves out the c3 term. The 4 m sum
                            ' has three terms, and the 5 m level stays 0.
                            Case "8"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz8(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz8(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz8(4)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz8(4)(9))) _
                                                             + 10 ^ (0.1 * (TabFz8(8)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz8(8)(9))) _
                                                             + 10 ^ (0.1 * (TabFz8(15)(j) + LwP_Pegel_fl(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz8(15)(9)))

                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz8(7)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz8(7)(9))) _
                                    + 10 ^ (0.1 * (TabFz8(11)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz8(11)(9))) _
                                    + 10 ^ (0.1 * (TabFz8(14)(j) + (GeschwF * TabGeschwF_b(5)(j)) + TabFz8(14)(9)))

                                Next
                            ' Three 0 m terms from rows 3, 4 and 11, and 4 m terms from rows 10
                            ' and 14. The 5 m level stays 0.
                            Case "9a"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz9(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz9(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz9(4)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz9(4)(9))) _
                                                             + 10 ^ (0.1 * (TabFz9(11)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz9(11)(9)))

                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz9(10)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz9(10)(9))) _
                                    + 10 ^ (0.1 * (TabFz9(14)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz9(14)(9)))

                                Next
                            ' Same as 9a, except that the first two 0 m terms use rows 6 and 7.
                            Case "9b"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz9(6)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz9(6)(9))) _
                                                             + 10 ^ (0.1 * (TabFz9(7)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz9(7)(9))) _
                                                             + 10 ^ (0.1 * (TabFz9(11)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz9(11)(9)))

                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz9(10)(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz9(10)(9))) _
                                    + 10 ^ (0.1 * (TabFz9(14)(j) + (GeschwF * TabGeschwF_b(4)(j)) + TabFz9(14)(9)))

                                Next
                            ' 10a to 10d have only a 0 m level, and all share row 26 as the third
                            ' term. The first two rows are 3/4, 6/7, 9/10 and 12/13.
                            Case "10a"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz10(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(4)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(4)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(26)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz10(26)(9)))
                                Next
                            ' Same as 10a with rows 6 and 7.
                            Case "10b"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz10(6)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(6)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(7)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(7)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(26)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz10(26)(9)))
                                Next
                            ' Same as 10a with rows 9 and 10.
                            Case "10c"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz10(9)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(9)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(10)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(10)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(26)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz10(26)(9)))
                                Next
                            ' Same as 10a with rows 12 and 13.
                            Case "10d"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz10(12)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(12)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(13)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(13)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(26)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz10(26)(9)))
                                Next
                            ' The 0 m terms match 10a and a 4 m level is added.
                            Case "10e"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz10(3)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(4)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(4)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(26)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz10(26)(9)))

                                    ' These 4 m terms use the fr and hl corrections with speed row
                                    ' 2. They carry neither the axle correction nor corr_kl_A.
                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz10(16)(j) + LwP_Pegel_fr(j) + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(16)(9))) _
                                    + 10 ^ (0.1 * (TabFz10(17)(j) + LwP_Pegel_hl(j) + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(17)(9)))
                                Next
                            ' The 0 m terms match 10b. The 4 m terms use rows 19 and 20.
                            Case "10f"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz10(6)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(6)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(7)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(7)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(26)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz10(26)(9)))

                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz10(19)(j) + LwP_Pegel_fr(j) + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(19)(9))) _
                                    + 10 ^ (0.1 * (TabFz10(20)(j) + LwP_Pegel_hl(j) + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(20)(9)))
                                Next
                            ' The 0 m terms match 10c. The 4 m terms use rows 22 and 23.
                            Case "10g"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 4)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz10(9)(j) + LwP_Pegel_c1(j) + LwP_Pegel_hr(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(9)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(10)(j) + LwP_Pegel_c1(j) + LwP_Pegel_c2(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(10)(9))) _
                                                             + 10 ^ (0.1 * (TabFz10(26)(j) + LwP_Pegel_c2_1(j) + (GeschwF * TabGeschwF_b(3)(j)) + TabFz10(26)(9)))

                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz10(22)(j) + LwP_Pegel_fr(j) + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(22)(9))) _
                                    + 10 ^ (0.1 * (TabFz10(23)(j) + LwP_Pegel_hl(j) + (GeschwF * TabGeschwF_b(2)(j)) + TabFz10(23)(9)))
                                Next
                            ' Types 21a to 23 take their speed coefficients from TabGeschwF_STB_b
                            ' and use no hr or c2 correction. The reference is 8 axles.
                            Case "21a"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 8)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0

                                    ' Both 0 m terms use STB speed row 1.
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz21(3)(j) + LwP_Pegel_c1(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_STB_b(1)(j)) + TabFz21(3)(9))) _
                                                    + 10 ^ (0.1 * (TabFz21(4)(j) + LwP_Pegel_c1(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_STB_b(1)(j)) + TabFz21(4)(9)))

                                    ' A single 4 m term from row 7. The 5 m level stays 0.
                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz21(7)(j) + (GeschwF * TabGeschwF_STB_b(3)(j)) + TabFz21(7)(9)))

                                Next
                            Case "21b"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 8)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz21(3)(j) + LwP_Pegel_c1(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_STB_b(1)(j)) + TabFz21(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz21(4)(j) + LwP_Pegel_c1(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_STB_b(1)(j)) + TabFz21(4)(9)))

                                    ' Differs from 21a only by the fixed +8 dB on the 4 m term.
                                    Lw_Fz_4m(j) = 10 ^ (0.1 * (TabFz21(7)(j) + 8 + (GeschwF * TabGeschwF_STB_b(3)(j)) + TabFz21(7)(9)))

                                Next
                            ' Row 7 is added into the 0 m sum instead of a 4 m level, so this type
                            ' has output only at 0 m.
                            Case "22"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 8)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz22(3)(j) + LwP_Pegel_c1(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_STB_b(1)(j)) + TabFz22(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz22(4)(j) + LwP_Pegel_c1(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_STB_b(1)(j)) + TabFz22(4)(9))) _
                                                             + 10 ^ (0.1 * (TabFz22(7)(j) + (GeschwF * TabGeschwF_STB_b(3)(j)) + TabFz22(7)(9)))

                                Next
                            ' Like 22, but the first two terms use STB speed row 2.
                            Case "23"
                                Dim AchsKorrektur As Double = 0.0

                                If Z_i.nAchs > 0 Then
                                    AchsKorrektur = 10 * Math.Log10((Z_i.nAchs) / 8)
                                End If
                                For j = 1 To 8
                                    'pegel berechnug with new NLefz R134
                                    Lw_Fz_0m(j) = 0.0
                                    Lw_Fz_4m(j) = 0.0
                                    Lw_Fz_5m(j) = 0.0
                                    Lw_Fz_0m(j) = 10 ^ (0.1 * (TabFz23(3)(j) + LwP_Pegel_c1(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_STB_b(2)(j)) + TabFz23(3)(9))) _
                                                             + 10 ^ (0.1 * (TabFz23(4)(j) + LwP_Pegel_c1(j) + AchsKorrektur + corr_kl_A + (GeschwF * TabGeschwF_STB_b(2)(j)) + TabFz23(4)(9))) _
                                                             + 10 ^ (0.1 * (TabFz23(7)(j) + (GeschwF * TabGeschwF_STB_b(3)(j)) + TabFz23(7)(9)))

                                Next
                        End Select

                        'einzelzug pegel berechnen

                        lw_t_einzelwert = 0.0
                        ' Each count is related to its period length, 16 for day and 8 for night.
                        lw_n_einzelwert = 0.0

                        ' Example: 32 trains in the day give log10(2) ≈ 0.301. A count that is not
                        ' positive leaves the term at 0, and that train's day contribution is
                        ' skipped below.
                        If Z_i.Anz_Tag_h > 0 Then lw_t_einzelwert = Math.Log10(Z_i.Anz_Tag_h / 16)
                        If Z_i.Anz_Nacht_h > 0 Then lw_n_einzelwert = Math.Log10(Z_i.Anz_Nacht_h / 8)

                        ' Adds the train's weighted linear levels into Lw_D and Lw_N. The first
                        ' index is the height (0 = 0 m, 1 = 4 m, 2 = 5 m) and the second is the
                        ' band.
                        For j = 1 To 8
                            'tagpegel 0m
                            If Lw_Fz_0m(j) > 0 And Z_i.Anz_Tag_h > 0 Then
                                ' 10^(log10(x) + log10(n/16)) equals x·n/16. Example: x = 1e9 and
                                ' 4 day trains add 2.5e8.
                                Lw_D(0, j) += 10 ^ (Math.Log10(Lw_Fz_0m(j)) + lw_t_einzelwert)
                            End If

                            'nachtpegel 0m
                            If Lw_Fz_0m(j) > 0 And Z_i.Anz_Nacht_h > 0 Then

                                ' Same weighting with the night divisor 8. Example: x = 1e9 and 2
                                ' night trains add 2.5e8.
                                Lw_N(0, j) += 10 ^ (Math.Log10(Lw_Fz_0m(j)) + lw_n_einzelwert)
                            End If

                            'tagpegel 4m
                            If Lw_Fz_4m(j) > 0 And Z_i.Anz_Tag_h > 0 Then
                                ' A zero 4 m value means the type has no 4 m terms, so nothing is
                                ' added.
                                Lw_D(1, j) += 10 ^ (Math.Log10(Lw_Fz_4m(j)) + lw_t_einzelwert)
                            End If

                            'nachtpegel 4m
                            If Lw_Fz_4m(j) > 0 And Z_i.Anz_Nacht_h > 0 Then

                                ' Night share of the 4 m level.
                                Lw_N(1, j) += 10 ^ (Math.Log10(Lw_Fz_4m(j)) + lw_n_einzelwert)
                            End If

                            'tagpegel 5m
                            If Lw_Fz_5m(j) > 0 And Z_i.Anz_Tag_h > 0 Then
                                ' Most types leave Lw_Fz_5m at 0, so only types with 5 m terms
                                ' reach this line.
                                Lw_D(2, j) += 10 ^ (Math.Log10(Lw_Fz_5m(j)) + lw_t_einzelwert)
                            End If

                            'nachtpegel 5m
                            If Lw_Fz_5m(j) > 0 And Z_i.Anz_Nacht_h > 0 Then

                                ' Night share of the 5 m level.
                                Lw_N(2, j) += 10 ^ (Math.Log10(Lw_Fz_5m(j)) + lw_n_einzelwert)

                            End If

                        Next
                        ' Counted after a train's contribution has been added.
                        loops += 1
                    End If

                Next ' NextZug_i

                '  Logarihtmisch addieren
                'Langeurpegel Lw_leq_D/Lw_leq_N

                Dim Lw_D_tot As Double = 0.0
                ' The totals sum all three heights and all eight bands.
                Dim Lw_N_tot As Double = 0.0

                ' Each cell is added to the total while still linear, and only then converted to
                ' dB in place. Doing it the other way round would add decibel values. Cells that
                ' are 0 stay 0 rather than being converted.
                For i = 1 To 8
                    If Lw_D(0, i) > 0 Then
                        Lw_D_tot += Lw_D(0, i)
                        ' Example: 2.5e8 becomes 10·log10(2.5e8) ≈ 84.0 dB.
                        Lw_D(0, i) = 10 * Math.Log10(Lw_D(0, i))
                    End If

                    If Lw_D(1, i) > 0 Then
                        Lw_D_tot += Lw_D(1, i)
                        ' The 4 m cell is converted the same way, after it has been added to the
                        ' day total.
                        Lw_D(1, i) = 10 * Math.Log10(Lw_D(1, i))
                    End If

                    If Lw_D(2, i) > 0 Then
                        Lw_D_tot += Lw_D(2, i)
                        ' The 5 m cell is handled like the 0 m and 4 m cells.
                        Lw_D(2, i) = 10 * Math.Log10(Lw_D(2, i))
                    End If

                    If Lw_N(0, i) > 0 Then
                        Lw_N_tot += Lw_N(0, i)
                        ' The night cells follow the same add-then-convert order into Lw_N_tot.
                        Lw_N(0, i) = 10 * Math.Log10(Lw_N(0, i))
                    End If

                    If Lw_N(1, i) > 0 Then
                        Lw_N_tot += Lw_N(1, i)
                        Lw_N(1, i) = 10 * Math.Log10(Lw_N(1, i))
                    End If

                    If Lw_N(2, i) > 0 Then
                        Lw_N_tot += Lw_N(2, i)
                        Lw_N(2, i) = 10 * Math.Log10(Lw_N(2, i))
                    End If
                Next

                ' Example: a day total of 2e9 gives 10·log10(2e9) ≈ 93.0 dB. A zero total leaves
                ' Lw_D_Sum at its previous value.
                If Lw_D_tot > 0 Then Lw_D_Sum = Math.Round((10 * Math.Log10(Lw_D_tot)), 1)
                ' Night counterpart, with the same rounding to one decimal. A zero total leaves
                ' Lw_N_Sum unchanged.
                If Lw_N_tot > 0 Then Lw_N_Sum = Math.Round((10 * Math.Log10(Lw_N_tot)), 1)
            End If

        End Sub


    End Class 'Schall_03_12_Lw

End Class   'LmE_Berechnung-Klasse
