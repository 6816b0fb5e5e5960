Partial Public Class LmE_Berechnung
    ''' <summary>
    ''' Rail section whose LME_D and LME_N are the energy sum over all trains in ZugListe.
    ''' </summary>
    Public Class Schiene03_LmE
        'Teilstück einer Schienentrasse mit den Eigenschaften eines Linienelements
        Public EMI_Type As Integer '0: Linie; 1: Punkt; 2: Fläche
        Public EMIS_ID As String

        'Die zentralen Ausbreitungsparameter(Beurteilungspegel für die jeweilige Zeit) 
        Public LME_D As Double 'db(A)
        Public LME_E As Double 'db(A)
        Public LME_N As Double 'db(A)

        Public LMEAe_D As Double 'db(A) - Schätzwert für  den Dauerschalldruckpegel (längerfristiges Mittelpegel LmE) 
        Public LMEAe_E As Double 'db(A) - Schätzwert für  den Dauerschalldruckpegel (längerfristiges Mittelpegel LmE) 
        Public LMEAe_N As Double 'db(A) - Schätzwert für  den Dauerschalldruckpegel (längerfristiges Mittelpegel LmE) 

        'Die Emissionsparameter 
        Public CORR_BA As Double 'Brückenzuschlag dB(A)
        Public CORR_CR As Double 'Bogenzuschlag dB(A)
        Public CORR_BR As Double 'Bremszuschlag dB(A)
        Public CORR_CU As Double 'Zuschlag gekrümmter Höhenverlauf dB(A)
        Public DR2K As Double 'Reflexionsverlust am 2. Körper dB(A)
        Public Bonus As Double 'Sonstige Bonuskorrekturen

        Public ZugListe As List(Of Zug)

        Sub New()
            Me.ZugListe = New List(Of Zug)
        End Sub
        Sub New(ByVal Shape As TatukGIS.NDK.TGIS_Shape, ByVal _ZugListe As List(Of Zug), ByVal FeldZuordnung As Dictionary(Of String, dBFeld))
            Me.ZugListe = New List(Of Zug)
            ' Holds the caller's list by reference, so later changes to it show up in CalcLmE.
            Me.ZugListe = _ZugListe
            If FeldZuordnung.Count = 0 Then Exit Sub
            'Zuweisung 
            If FeldZuordnung.ContainsKey("EMI_TYPE") Then
                Me.EMI_Type = Convert.ToInt32(Shape.GetField(FeldZuordnung.Item("EMI_TYPE").Feldname))
            End If
            If FeldZuordnung.ContainsKey("CORR_CU") Then
                Me.CORR_CU = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("CORR_CU").Feldname))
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

            If FeldZuordnung.ContainsKey("CORR_BA") Then
                Me.CORR_BA = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("CORR_BA").Feldname))
            End If
            If FeldZuordnung.ContainsKey("CORR_CR") Then
                Me.CORR_CR = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("CORR_CR").Feldname))
            End If
            If FeldZuordnung.ContainsKey("CORR_BR") Then
                Me.CORR_BR = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("CORR_BR").Feldname))
            End If

            If FeldZuordnung.ContainsKey("DR2K") Then
                Me.DR2K = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("DR2K").Feldname))
            End If

            If FeldZuordnung.ContainsKey("BONUS") Then
                Me.Bonus = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("BONUS").Feldname))
            End If
        End Sub
        Public Sub CalcLmE()
            Dim n As Integer = Me.ZugListe.Count 'Anzahl der Elementarzüge
            ' Arrays hold n+1 slots. Slot 0 stays unused and trains fill 1 to n, matching the loop
            ' below. An empty list gives 0 for both levels.
            Dim TRC_P(n) As Double '? Zuglänge n m
            Dim TRC_ND(n) As Double '? Anzahl der Reisezugwagen
            Dim TRC_NN(n) As Double '? Anzahl der Personenwagen und Lkw 
            Dim TRC_L(n) As Double '? Anzahl der Triebwagen  m 
            Dim TRC_V(n) As Double 'NV,n km/h Geschwindigkeit 
            Dim TRC_CORR(n) As Double 'CORR_DEV,n DeveloperZugzuschlag dB(A) 
            Dim TRC_CU_ELEM As Double 'db Korrektur Anzahl der Zugelemente
            Dim Zaehler As Integer = 1

            'Beschreibung der Eigenschaften der einzelnen Züge
            For Each Zug As Zug In Me.ZugListe
                TRC_P(Zaehler) = Zug.TRC_P 'Zuglänge n m
                TRC_ND(Zaehler) = Zug.TRC_ND 'Anzahl der Reisezugwagen
                TRC_NN(Zaehler) = Zug.TRC_NN 'Anzahl der Personenwagen und Lkw 
                TRC_L(Zaehler) = Zug.TRC_L 'Länge der Triebwagen  m 
                TRC_V(Zaehler) = Zug.TRC_V 'km/h Geschwindigkeit 
                TRC_CORR(Zaehler) = Zug.TRC_CORR 'DeveloperZugzuschlag dB(A) 
                Zaehler = Zaehler + 1
            Next

            'Berechnung des Beurteilungspegels
            Dim S_D As Double = 0.0
            Dim S_N As Double = 0.0

            For e As Integer = 1 To n
                Dim SUM_LEVEL_AT_SPEED_DAY As Double = 0.0
                Dim SUM_LEVEL_AT_SPEED_NIGHT As Double = 0.0  ' Pegel für Geschwindigkeit V für Zug e
                Dim ERG As Integer = 1
                Dim ERG_N As Integer = 1
                ' Trains with TRC_L of 0 add nothing.
                If TRC_L(e) > 0 Then
                    'Kurzzeitpegel LAE für eine Vorbeifahrt in 25m Abstand
                    Dim Part1 As Double = 10 * Math.Log10(5 - 0.04 * TRC_P(e)) 'lAE,25m
                    Dim Part2_Tag As Double
                    If TRC_ND(e) > 0 And TRC_L(e) > 0 Then
                        ' Example: TRC_L = 100 and TRC_ND = 16 give 10*log10(1) = 0 dB. The night
                        ' term divides by 8 instead of 16.
                        Part2_Tag = 10 * Math.Log10(0.01 * TRC_L(e) * TRC_ND(e) / 16)
                    Else
                        Part2_Tag = 0
                        ERG = 0 ' keine Reisezugwagen
                    End If
                    Dim Part2_Nacht As Double
                    If TRC_NN(e) > 0 And TRC_L(e) > 0 Then
                        Part2_Nacht = 10 * Math.Log10(0.01 * TRC_L(e) * TRC_NN(e) / 8)
                    Else
                        Part2_Nacht = 0
                        ERG_N = 0 'keine Nacht Züge  
                    End If

                    Dim Part3 As Double
                    If TRC_V(e) > 0 Then
                        ' Example: 100 km/h gives 0 dB and 200 km/h gives 6.02 dB. Without a
                        ' speed, the train counts in neither period.
                        Part3 = 20 * Math.Log10(0.01 * TRC_V(e))
                    Else
                        Part3 = 0
                        ERG = 0
                        ERG_N = 0 'keine Geschwindigkeit
                    End If

                    If ERG <> 0 Then 'ungleich Null wenn es Reisezugwagen auf der Strecke gibt 
                        ' Levels are turned into energy so that trains add correctly. Two trains
                        ' of 60 dB each sum to 63.01 dB after 10*log10.
                        SUM_LEVEL_AT_SPEED_DAY = 10 ^ (0.1 * (51 + TRC_CORR(e) + Part1 + Part2_Tag + Part3))
                    Else
                        SUM_LEVEL_AT_SPEED_DAY = 0
                    End If
                    If ERG_N <> 0 Then 'ungleich Null wenn es Nacht Züge gibt  
                        SUM_LEVEL_AT_SPEED_NIGHT = 10 ^ (0.1 * (51 + TRC_CORR(e) + Part1 + Part2_Nacht + Part3))
                    Else
                        SUM_LEVEL_AT_SPEED_NIGHT = 0
                    End If
                    'die Zugangelemente 
                    TRC_CU_ELEM = Me.CORR_BA + Me.CORR_CR + Me.CORR_BR + Me.CORR_CU + Me.DR2K - Me.Bonus
                    'Summe der Pegelanteile für die Vorbeifahrt des Elementarzuges  
                    S_D = SUM_LEVEL_AT_SPEED_DAY + S_D
                    S_N = SUM_LEVEL_AT_SPEED_NIGHT + S_N
                    Dim TEMP_DAY As Double
                    Dim TEMP_NIGHT As Double
                    If SUM_LEVEL_AT_SPEED_DAY > 0 Then
                        TEMP_DAY = 10 * Math.Log10(SUM_LEVEL_AT_SPEED_DAY) + TRC_CU_ELEM 'LAE,n,i  Immissionskurzzeitpegel 
                    Else
                        TEMP_DAY = 0
                    End If
                    If SUM_LEVEL_AT_SPEED_NIGHT > 0 Then
                        TEMP_NIGHT = 10 * Math.Log10(SUM_LEVEL_AT_SPEED_NIGHT) + TRC_CU_ELEM 'LAE,n,i  Immissionskurzzeitpegel 
                    Else
                        TEMP_NIGHT = 0
                    End If
                End If
            Next
            ' Rounded to one decimal. LME_E is not computed here and keeps the value read from the
            ' shape.
            If S_D > 0 Then
                LME_D = Math.Round(10 * Math.Log10(S_D) + TRC_CU_ELEM, 1)
            Else : LME_D = 0
            End If
            If S_N > 0 Then
                LME_N = Math.Round(10 * Math.Log10(S_N) + TRC_CU_ELEM, 1)
            Else : LME_N = 0
            End If
        End Sub
    End Class
End Class
