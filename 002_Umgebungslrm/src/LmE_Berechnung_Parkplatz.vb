' Holds one parking-lot emission source and computes its day, evening and night emission levels
' LME_D, LME_E and LME_N. The shape constructor copies each field the mapping names from a GIS
' shape. When a P_TYPE field is present, the constructor derives DP from that code through the
' Integer overload of set_DP_by_ParkplatzArt. That overload reads CALC_TYPE, so CALC_TYPE has to
' be read first. CalcLmE then combines DP, KStrO, N, f and the per-period values M_D, M_E and M_N
' using the formula chosen by CALC_TYPE. The two enum overloads set DP from the same tables
' without consulting CALC_TYPE.
Partial Public Class LmE_Berechnung
    Public Class Parkplatz_LmE
        Public EMI_Type As Integer '0: Linie; 1: Punkt; 2: Fläche
        ''' <summary>
        ''' Selects both the formula in CalcLmE and the DP table in the Integer
        ''' set_DP_by_ParkplatzArt. A CALC_TYPE left at its default 0 matches neither value, so both
        ''' methods then leave their results untouched.
        ''' </summary>
        Public Enum P_CALC_TYPE
            RLS90 = 1
            LfU_Study_2007 = 2
        End Enum

        Public CALC_TYPE As P_CALC_TYPE
        ''' <summary>
        ''' Codes 1 to 3 give DP = 0, 5 and 10 dB in the P_Typ_Rls overload of
        ''' set_DP_by_ParkplatzArt, the same values the Integer overload uses under RLS90.
        ''' </summary>
        Public Enum P_Typ_Rls ' ist gleich p_typ_lärmstudie nur mit weniger möglichkeit
            Pkw_PR_Tank_Rastanlagen = 1
            Motorrad = 2
            Lkw_Bus = 3
        End Enum

        ''' <summary>
        ''' [Maximalpegel Ekz]:
        ''' ADD_DB = 4 + 5 = 9 dB(A)
        ''' RMS = 3 m/s
        ''' [Maximalpegel PP]:
        ''' ADD_DB = 3  + 5 = 8 dB(A)
        ''' RMS = 2.5 m/s
        ''' </summary>
        Public Enum P_Typ_Lärmstudie
            ''' <summary>
            ''' Only the first member is numbered, so the rest count on from 2 to 12. These ordinals
            ''' line up with the Case 1 to 12 table in the Integer overload of
            ''' set_DP_by_ParkplatzArt, so inserting or reordering members changes which DP a stored
            ''' code receives.
            ''' </summary>
            PR_Parkplaetze = 1
            PP_an_Ekz_Einkaufswagen_auf_Asphalt
            PP_Ekz_Einkaufswagen_auf_Pflaster
            PP_PP_an_Disko
            zentrale_Bushaltestelle
            zentrale_Bushaltestelle_Erdgas
            Autohöfe_für_Lkw
            Motorradparkplätze
            Parkplatz_Einkaufszentrum_lärmarm_Asphalt
            Parkplatz_Einkaufszentrum_lärmarm_Pflaster  'dB08 Änderung
            Gaststätten
            Schnell_Gaststätten
        End Enum

        ''' <summary>
        ''' Integer code read from the P_TYPE field. Its meaning depends on CALC_TYPE: codes 1 to 3
        ''' are used under RLS90 and codes 1 to 12 under the LfU study.
        ''' </summary>
        Public P_Type As Integer
        Public D_E_N As Boolean
        Public LME_D As Double
        Public LME_E As Double
        Public LME_N As Double
        ''' <summary>
        ''' Declared as Integer, so the Double that the constructor reads into it is rounded on
        ''' assignment.
        ''' </summary>
        Public N As Integer
        Public N_Ges As Integer
        Public M_D As Double
        Public M_E As Double
        Public M_N As Double
        Public DP As Double
        Public KStrO As Double
        ''' <summary>
        ''' Only the LfU branch of CalcLmE reads this field, and it treats a value of 0 as 1.
        ''' </summary>
        Public f As Double

        Public Sub New()

        End Sub
        Public Sub New(ByVal Shape As TatukGIS.NDK.TGIS_Shape, ByVal FeldZuordnung As Dictionary(Of String, dBFeld))
            ' An empty mapping leaves every field at its default. After this check, each field is
            ' read only when its key is mapped, so unmapped fields also keep their defaults.
            If FeldZuordnung.Count = 0 Then Exit Sub
            If FeldZuordnung.ContainsKey("EMI_TYPE") Then
                Me.EMI_Type = Convert.ToInt32(Shape.GetField(FeldZuordnung.Item("EMI_TYPE").Feldname))
            End If
            ' CALC_TYPE must be read before P_TYPE, because set_DP_by_ParkplatzArt chooses its
            ' table from it.
            If FeldZuordnung.ContainsKey("CALC_TYPE") Then
                Me.CALC_TYPE = CType(Convert.ToInt32(Shape.GetField(FeldZuordnung.Item("CALC_TYPE").Feldname)), P_CALC_TYPE)
            End If
            If FeldZuordnung.ContainsKey("LME_D") Then
                Me.LME_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("LME_D").Feldname))
            End If
            If FeldZuordnung.ContainsKey("LME_E") Then
                Me.LME_E = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("LME_E").Feldname))
            End If
            If FeldZuordnung.ContainsKey("LME_N") Then
                Me.LME_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("LME_N").Feldname))
            End If
            If FeldZuordnung.ContainsKey("N") Then
                Me.N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("N").Feldname))
            End If
            ' Both the N and the B key write to N. When both are mapped, B is read later and wins.
            If FeldZuordnung.ContainsKey("B") Then
                Me.N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("B").Feldname))
            End If
            If FeldZuordnung.ContainsKey("M_D") Then
                Me.M_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("M_D").Feldname))
            End If
            If FeldZuordnung.ContainsKey("M_E") Then
                Me.M_E = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("M_E").Feldname))
            End If
            If FeldZuordnung.ContainsKey("M_N") Then
                Me.M_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("M_N").Feldname))
            End If
            If FeldZuordnung.ContainsKey("P_TYPE") Then
                Me.P_Type = Convert.ToInt32(Shape.GetField(FeldZuordnung.Item("P_TYPE").Feldname))
                ' The DP taken from the table is provisional: a mapped DP field, read just below,
                ' replaces it.
                Me.set_DP_by_ParkplatzArt(Me.P_Type)
            End If
            If FeldZuordnung.ContainsKey("DP") Then
                Me.DP = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("DP").Feldname))
            End If

            If FeldZuordnung.ContainsKey("KStrO") Then
                Me.KStrO = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("KStrO").Feldname))
            End If
        End Sub

        Public Sub CalcLmE()

            ' EMI_Type 0, 1 or any negative value skips the calculation, so the LME values keep
            ' what the constructor read from the shape. Only codes of 2 and above are computed.
            If Me.EMI_Type <= 1 Then Exit Sub

            ' RLS 90 computes LME = 37 + 10*log10(M*N) + DP + KStrO for each period. For example,
            ' M_D = 0.3, N = 100, DP = 0 and KStrO = 0 give 37 + 10*log10(30) ≈ 51.8. A period
            ' whose M or N is not positive keeps its previous LME.
            If Me.CALC_TYPE = P_CALC_TYPE.RLS90 Then
                'RLS 90
                If Me.M_D > 0.0 And Me.N > 0 Then Me.LME_D = 37.0 + 10.0 * Math.Log10(Me.M_D * Me.N) + Me.DP + Me.KStrO
                If Me.M_E > 0.0 And Me.N > 0 Then Me.LME_E = 37.0 + 10.0 * Math.Log10(Me.M_E * Me.N) + Me.DP + Me.KStrO
                If Me.M_N > 0.0 And Me.N > 0 Then Me.LME_N = 37.0 + 10.0 * Math.Log10(Me.M_N * Me.N) + Me.DP + Me.KStrO

                'LfU-Studie
            ElseIf Me.CALC_TYPE = P_CALC_TYPE.LfU_Study_2007 Then
                ' LfU study: Anteil adds 2.5*log10(f*N − 9) once f*N exceeds 10, so the term
                ' starts near 0 just above that threshold. For f = 1 and N = 50 it is
                ' 2.5*log10(41) ≈ 4.03.
                Dim Anzahl As Double = Me.N
                Dim F_temp As Double = f
                ' Treating f = 0 as 1 keeps an unset f from zeroing the f*N product.
                If f = 0 Then F_temp = 1
                Dim Anteil As Double
                If F_temp * Anzahl <= 10 Then
                    Anteil = 0
                Else : Anteil = (2.5 * Math.Log10((F_temp * Anzahl) - 9.0))
                End If

                ' Each period gets LME = DP + Anteil + KStrO + 10*log10(N*M) + 26.8, where 26.8 =
                ' 63 − 36.2. For P_Type 1 (DP = 4), N = 50, M_D = 0.3 and KStrO = 0 this is 4 +
                ' 4.03 + 11.76 + 26.8 ≈ 46.6 dB.
                If Me.M_D > 0.0 And Anzahl > 0 And Anzahl > 0 Then Me.LME_D = Me.DP + Anteil + Me.KStrO + 10 * Math.Log10(Anzahl * Me.M_D) + 63 - 36.2    'Hinzufügen eines individuellen Ausbreitungskorrekturterms
                If Me.M_E > 0.0 And Anzahl > 0 And Anzahl > 0 Then Me.LME_E = Me.DP + Anteil + Me.KStrO + 10 * Math.Log10(Anzahl * Me.M_E) + 63 - 36.2    'Hinzufügen eines individuellen Ausbreitungskorrekturterms
                If Me.M_N > 0.0 And Anzahl > 0 And Anzahl > 0 Then Me.LME_N = Me.DP + Anteil + Me.KStrO + 10 * Math.Log10(Anzahl * Me.M_N) + 63 - 36.2    'Hinzufügen eines individuellen Ausbreitungskorrekturterms 
            End If

        End Sub
        Public Sub set_DP_by_ParkplatzArt(ByVal P_Typ As Integer)
            ' The table used depends on CALC_TYPE. Under RLS90, codes outside 1 to 3 leave DP
            ' unchanged.
            Select Case Me.CALC_TYPE
                Case P_CALC_TYPE.RLS90

                    Select Case P_Typ
                        Case 1
                            Me.DP = 0.0
                        Case 2
                            Me.DP = 5.0
                        Case 3
                            Me.DP = 10.0
                    End Select
                Case P_CALC_TYPE.LfU_Study_2007

                    Dim n0 As Double
                    Dim factor As Double
                    Select Case P_Typ
                        Case 1
                            n0 = 0
                            factor = 4
                        Case 2
                            n0 = 3 'Hinweis: Bezugswert 3 m j
                            factor = 4
                        Case 3
                            n0 = 5
                            factor = 4
                        Case 4
                            n0 = 4
                            factor = 4
                        Case 5
                            n0 = 10
                            factor = 4
                        Case 6
                            n0 = 7
                            factor = 3
                        Case 7
                            n0 = 14
                            factor = 3
                        Case 8
                            n0 = 3
                            factor = 4
                        Case 9
                            n0 = 1
                            factor = 4
                        Case 10
                            n0 = 3
                            factor = 4
                        Case 11
                            n0 = 3 'Hinweis: Bezugswert 3 m j
                            factor = 4
                        Case 12
                            n0 = 4
                            factor = 4
                    End Select

                    ' Under LfU, any positive code sets DP = n0 + factor. A code above 12 matches
                    ' no Case, so n0 and factor stay 0 and DP becomes 0. Zero or negative codes
                    ' leave DP unchanged. For example, code 7 gives 14 + 3 = 17.
                    If P_Typ > 0 Then
                        DP = n0 + factor
                    End If
            End Select
        End Sub
        ''' <summary>
        ''' Sets DP from the RLS enum without checking CALC_TYPE. Values other than the three
        ''' members leave DP unchanged.
        ''' </summary>
        Public Sub set_DP_by_ParkplatzArt(ByVal P_Typ As P_Typ_Rls)
            Select Case P_Typ
                    'RLS 90
                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Rls.Pkw_PR_Tank_Rastanlagen
                    DP = 0
                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Rls.Motorrad
                    DP = 5.0
                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Rls.Lkw_Bus
                    DP = 10.0
            End Select
        End Sub
        ''' <summary>
        ''' Applies the same n0 + factor table as the LfU branch of the Integer overload, regardless
        ''' of CALC_TYPE. For example, zentrale_Bushaltestelle_Erdgas gives 7 + 3 = 10 dB.
        ''' </summary>
        Public Sub set_DP_by_ParkplatzArt(ByVal P_Typ As P_Typ_Lärmstudie)

            Dim n0 As Double
            Dim factor As Double

            Select Case P_Typ
                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.PR_Parkplaetze
                    n0 = 0
                    factor = 4

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.PP_an_Ekz_Einkaufswagen_auf_Asphalt
                    n0 = 3
                    factor = 4

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.PP_Ekz_Einkaufswagen_auf_Pflaster

                    n0 = 5
                    factor = 4

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.PP_PP_an_Disko
                    'Nachbarschaft
                    n0 = 4
                    factor = 4

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.zentrale_Bushaltestelle
                    n0 = 10
                    factor = 4

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.zentrale_Bushaltestelle_Erdgas
                    n0 = 7
                    factor = 3

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.Autohöfe_für_Lkw
                    'Gewerbe
                    n0 = 14
                    factor = 3

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.Motorradparkplätze
                    n0 = 3
                    factor = 4

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.Parkplatz_Einkaufszentrum_lärmarm_Asphalt
                    n0 = 1
                    factor = 4

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.Parkplatz_Einkaufszentrum_lärmarm_Pflaster
                    n0 = 3
                    factor = 4

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.Gaststätten
                    n0 = 3
                    factor = 4

                Case Umgebungslärm.LmE_Berechnung.Parkplatz_LmE.P_Typ_Lärmstudie.Schnell_Gaststätten
                    n0 = 4
                    factor = 4
            End Select

            ' A positive value outside 1 to 12 leaves n0 and factor at 0, so DP becomes 0.
            If P_Typ > 0 Then
                DP = n0 + factor
            End If
        End Sub


    End Class

End Class
