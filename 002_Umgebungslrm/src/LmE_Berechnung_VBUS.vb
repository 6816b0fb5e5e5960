' Computes the day, evening and night emission levels LME_D, LME_E and LME_N of a road source in
' VBUS_LmE and writes them back to its GIS shape. CalcLmE first fills in missing car speeds. It
' then derives a surface correction per period from DSTRO_Type and the car speed. For EMI_Type 2
' it also derives the hourly volumes and P values from DTV and ROAD_TYPE. Finally it adds a base
' level, a speed-dependent correction and a slope correction. SaveLmE_to_Shape runs CalcLmE and
' stores the three results in the shape, and the shared property returns help texts for surface
' codes 1 to 9 in German or English.
Partial Public Class LmE_Berechnung
    ''' <summary>
    ''' Straßenoberfläche nach VBUS (DSTRO_Type): 0 = eingegebener DSTRO-Wert, 1-9 die Oberflächenarten der Tabelle.
    ''' </summary>
    Public Enum DSTRO_Value
        ''' <summary>
        ''' Members are numbered implicitly from 0 in this order, and CalcLmE compares DSTRO_Type
        ''' against them. The order therefore fixes which stored code means which surface.
        ''' </summary>
        DSTRO
        DSTRO_nach_Abschnitt_74_StO
        Betonplattenbahn_30Kmh_bis_40kmh
        Betonplattenbahn_ohne_Aufzeichnungsgerät_30Kmh_bis_40kmh
        Plattenbahn_30Kmh_bis_40kmh
        Stahlbesenstrich_ohne_Glattschleifen
        Stahlbesenstrich_mit_Glattschleifen
        Waschbetonplatten_ohne_Tuchtexturierung
        Waschbetonplatten_mit_Tuchtexturierung
        lambda_Sound
    End Enum
    Partial Public Class VBUS_LmE

        'Die zentralen Ausbreitungsparameter

        'Die Emissionsparameter

        Public Sub CalcLmE()
            ' Point sources (EMI_Type 1) are not computed and keep their current LME values. Every
            ' other EMI_Type continues.
            If Me.EMI_Type = 1 Then Exit Sub
            'Die Linienquelle 
            Dim TEMP_TagelangMesswert As Double = 0.0
            Dim TEMP_NachtelangMesswert As Double = 0.0

            ' A missing car speed falls back to the truck speed, so one given speed is enough.
            ' This must run before the surface blocks, which key only on V_PKW_D and V_PKW_N.
            If V_PKW_D = 0 Then V_PKW_D = V_LKW_D
            If V_PKW_N = 0 Then V_PKW_N = V_LKW_N

            'Dopp-Elementberechnung Tag
            If (V_PKW_D > 0) Or (V_LKW_D > 0) Then
                ' Surface correction for day and evening, chosen by DSTRO_Type and the day car
                ' speed. A DSTRO_Type that matches no Case keeps 0.
                TEMP_TagelangMesswert = 0

                Select Case (Me.DSTRO_Type)
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.DSTRO
                        TEMP_TagelangMesswert = Me.DSTRO
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.DSTRO_nach_Abschnitt_74_StO
                        TEMP_TagelangMesswert = 0
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Betonplattenbahn_30Kmh_bis_40kmh
                        ' The banded types give nothing below 30 km/h and step up at 40 and 50.
                        ' For example, V_PKW_D = 45 gives 1.5 dB on Betonplattenbahn and 4.5 dB on
                        ' Plattenbahn.
                        If ((V_PKW_D >= 30) And (V_PKW_D < 40)) Then TEMP_TagelangMesswert = 1
                        If ((V_PKW_D >= 40) And (V_PKW_D < 50)) Then TEMP_TagelangMesswert = 1.5
                        If ((V_PKW_D >= 50)) Then TEMP_TagelangMesswert = 2
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Betonplattenbahn_ohne_Aufzeichnungsgerät_30Kmh_bis_40kmh
                        If ((V_PKW_D >= 30) And (V_PKW_D < 40)) Then TEMP_TagelangMesswert = 2
                        If ((V_PKW_D >= 40) And (V_PKW_D < 50)) Then TEMP_TagelangMesswert = 2.5
                        If ((V_PKW_D >= 50)) Then TEMP_TagelangMesswert = 3
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Plattenbahn_30Kmh_bis_40kmh
                        If ((V_PKW_D >= 30) And (V_PKW_D < 40)) Then TEMP_TagelangMesswert = 3
                        If ((V_PKW_D >= 40) And (V_PKW_D < 50)) Then TEMP_TagelangMesswert = 4.5
                        If ((V_PKW_D >= 50)) Then TEMP_TagelangMesswert = 6
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Stahlbesenstrich_ohne_Glattschleifen
                        TEMP_TagelangMesswert = 0
                        ' These surface types apply only above 60 km/h; at exactly 60 the
                        ' correction stays 0.
                        If V_PKW_D > 60 Then TEMP_TagelangMesswert = 1
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Stahlbesenstrich_mit_Glattschleifen
                        TEMP_TagelangMesswert = 0
                        If V_PKW_D > 60 Then TEMP_TagelangMesswert = 1
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Waschbetonplatten_ohne_Tuchtexturierung
                        TEMP_TagelangMesswert = 0
                        If V_PKW_D > 60 Then TEMP_TagelangMesswert = -2
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Waschbetonplatten_mit_Tuchtexturierung
                        TEMP_TagelangMesswert = 0
                        If V_PKW_D > 60 Then TEMP_TagelangMesswert = -4
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.lambda_Sound
                        TEMP_TagelangMesswert = 0
                        If V_PKW_D > 60 Then TEMP_TagelangMesswert = -5
                End Select
            End If

            'Dopp-Elementberechnung Nacht
            If (V_PKW_N > 0) Or (V_LKW_N > 0) Then
                ' Night uses the same table keyed on V_PKW_N. This reset is what leaves 0 for the
                ' speed-dependent types when their condition fails.
                TEMP_NachtelangMesswert = 0

                Select Case (Me.DSTRO_Type)
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.DSTRO
                        TEMP_NachtelangMesswert = Me.DSTRO
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.DSTRO_nach_Abschnitt_74_StO
                        TEMP_NachtelangMesswert = 0
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Betonplattenbahn_30Kmh_bis_40kmh
                        If ((V_PKW_N >= 30) And (V_PKW_N < 40)) Then TEMP_NachtelangMesswert = 1
                        If ((V_PKW_N >= 40) And (V_PKW_N < 50)) Then TEMP_NachtelangMesswert = 1.5
                        If ((V_PKW_N >= 50)) Then TEMP_NachtelangMesswert = 2
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Betonplattenbahn_ohne_Aufzeichnungsgerät_30Kmh_bis_40kmh
                        If ((V_PKW_N >= 30) And (V_PKW_N < 40)) Then TEMP_NachtelangMesswert = 2
                        If ((V_PKW_N >= 40) And (V_PKW_N < 50)) Then TEMP_NachtelangMesswert = 2.5
                        If ((V_PKW_N >= 50)) Then TEMP_NachtelangMesswert = 3
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Plattenbahn_30Kmh_bis_40kmh
                        If ((V_PKW_N >= 30) And (V_PKW_N < 40)) Then TEMP_NachtelangMesswert = 3
                        If ((V_PKW_N >= 40) And (V_PKW_N < 50)) Then TEMP_NachtelangMesswert = 4.5
                        If ((V_PKW_N >= 50)) Then TEMP_NachtelangMesswert = 6
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Stahlbesenstrich_ohne_Glattschleifen
                        If V_PKW_N > 60 Then TEMP_NachtelangMesswert = 1
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Stahlbesenstrich_mit_Glattschleifen
                        If V_PKW_N > 60 Then TEMP_NachtelangMesswert = 1
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Waschbetonplatten_ohne_Tuchtexturierung
                        If V_PKW_N > 60 Then TEMP_NachtelangMesswert = -2
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.Waschbetonplatten_mit_Tuchtexturierung
                        If V_PKW_N > 60 Then TEMP_NachtelangMesswert = -4
                    Case Umgebungslärm.LmE_Berechnung.DSTRO_Value.lambda_Sound
                        If V_PKW_N > 60 Then TEMP_NachtelangMesswert = -5
                End Select
            End If


            ' Only EMI_Type 2 derives the volumes and P values from DTV. Other source types use
            ' M_D, M_E, M_N and P_D, P_E, P_N as already set, and a ROAD_TYPE outside 1 to 4
            ' leaves them untouched too. For example, DTV = 20000 on road type 1 gives M_D = 1240,
            ' M_E = 840 and M_N = 280, with P = 25, 35 and 45.
            If Me.EMI_Type = 2 Then
                Select Case (Me.ROAD_TYPE)
                    Case 1 'Autobahn
                        Me.M_D = 0.062 * Me.DTV
                        Me.M_E = 0.042 * Me.DTV
                        Me.M_N = 0.014 * Me.DTV
                        Me.P_D = 25
                        Me.P_E = 35
                        Me.P_N = 45

                    Case 2 'Nebenstrassen zu Autobahnen
                        Me.M_D = 0.062 * Me.DTV
                        Me.M_E = 0.042 * Me.DTV
                        Me.M_N = 0.011 * Me.DTV
                        Me.P_D = 20
                        Me.P_E = 20
                        Me.P_N = 20

                    Case 3 'Bundes- und Landstrassen
                        Me.M_D = 0.062 * Me.DTV
                        Me.M_E = 0.042 * Me.DTV
                        Me.M_N = 0.008 * Me.DTV
                        Me.P_D = 20
                        Me.P_E = 15
                        Me.P_N = 10

                    Case 4 'alle anderen
                        Me.M_D = 0.062 * Me.DTV
                        Me.M_E = 0.042 * Me.DTV
                        Me.M_N = 0.011 * Me.DTV
                        Me.P_D = 10
                        Me.P_E = 6.5
                        Me.P_N = 3
                End Select
            End If

            'Pegel für die landschaftsangepasste Tag- und Nachtzeit unter Einbeziehung der Emission 
            Dim L_Tag As Double = 0.0
            Dim L_Abend As Double = 0.0
            Dim L_Nacht As Double = 0.0
            ' Base level is 37.3 + 10*log10(M*(1 + 0.0823*P)). With M_D = 1240 and P_D = 25 this
            ' is 37.3 + 10*log10(3791) ≈ 73.1. A non-positive M keeps 0 here, and that period's
            ' LME is then set to 0 further down.
            If Me.M_D > 0 Then L_Tag = 37.3 + 10 * Math.Log10(Me.M_D * (1 + (0.0823 * Me.P_D)))
            If Me.M_E > 0 Then L_Abend = 37.3 + 10 * Math.Log10(Me.M_E * (1 + (0.0823 * Me.P_E)))
            If Me.M_N > 0 Then L_Nacht = 37.3 + 10 * Math.Log10(Me.M_N * (1 + (0.0823 * Me.P_N)))

            'Einzelpegel in der Entfernung do
            Dim LD_PKW As Double = 0.0
            Dim LD_LKW As Double = 0.0
            Dim Delta_D1 As Double = 0.0
            Dim Delta_D2_Tag As Double = 0.0
            'Anteil LKW 
            If V_PKW_D > 0 Then LD_PKW = 27.7 + 10 * Math.Log10(1 + ((0.02 * V_PKW_D) ^ 3))
            ' Car and truck single levels are derived from speed. At 100 km/h, LD_PKW = 27.7 +
            ' 10*log10(9) ≈ 37.24 and LD_LKW = 23.1 + 25 = 48.1, so Delta_D1 ≈ 10.86. A zero speed
            ' leaves its level at 0.
            If V_LKW_D > 0 Then LD_LKW = 23.1 + (12.5 * Math.Log10(V_LKW_D))
            Delta_D1 = LD_LKW - LD_PKW
            'Anteil Fahrbahnoberflächendämmung
            'Tag
            Delta_D2_Tag = LD_PKW - 37.3 + 10 * Math.Log10((100 + ((10 ^ (0.1 * Delta_D1) - 1) * Me.P_D)) / (100 + 8.23 * Me.P_D))

            'Anteil LKW
            If V_PKW_D > 0 Then LD_PKW = 27.7 + 10 * Math.Log10(1 + ((0.02 * V_PKW_D) ^ 3))
            If V_LKW_D > 0 Then LD_LKW = 23.1 + (12.5 * Math.Log10(V_LKW_D))
            Dim Delta_D1_Abend As Double = LD_LKW - LD_PKW
            'Anteil Fahrbahnoberflächendämmung
            'Abend
            Dim Delta_D2_Abend As Double = LD_PKW - 37.3 + 10 * Math.Log10((100 + ((10 ^ (0.1 * Delta_D1) - 1) * Me.P_E)) / (100 + 8.23 * Me.P_E))

            'Anteil LKW
            If V_LKW_N > 0 Then LD_LKW = 23.1 + (12.5 * Math.Log10(V_LKW_N))
            If V_PKW_N > 0 Then LD_PKW = 27.7 + 10 * Math.Log10(1 + ((0.02 * V_PKW_N) ^ 3))
            Dim Delta_d1_n As Double = LD_LKW - LD_PKW
            'Anteil Fahrbahnoberflächendämmung
            'Nacht
            Dim Delta_D2_Nacht As Double = LD_PKW - 37.3 + 10 * Math.Log10((100 + ((10 ^ (0.1 * Delta_d1_n) - 1) * Me.P_N)) / (100 + 8.23 * Me.P_N))

            'Auswirkung des Fahrbahnlängsgefälles
            Dim Delta_Slope_Auslastung As Double = 0.0
            ' Gradients up to 5 in magnitude add nothing; beyond that the correction is
            ' 0.6*|slope| − 3, so 8 gives 1.8 dB. The same correction is applied to all three
            ' periods.
            If Math.Abs(SLOPE_VALUE) > 5 Then
                Delta_Slope_Auslastung = (0.6 * Math.Abs(SLOPE_VALUE) - 3)
            End If

            ' Each period sums the base level, speed correction, surface correction and slope
            ' correction, rounded to two decimals. The evening reuses the day surface correction.
            If Me.M_D > 0 Then
                Me.LME_D = Math.Round(L_Tag + Delta_D2_Tag + TEMP_TagelangMesswert + Delta_Slope_Auslastung, 2)
            Else
                Me.LME_D = 0
            End If
            If Me.M_E > 0 Then
                Me.LME_E = Math.Round(L_Abend + Delta_D2_Abend + TEMP_TagelangMesswert + Delta_Slope_Auslastung, 2)
            Else
                Me.LME_E = 0
            End If

            If Me.M_N > 0 Then
                Me.LME_N = Math.Round(L_Nacht + Delta_D2_Nacht + TEMP_NachtelangMesswert + Delta_Slope_Auslastung, 2)
            Else
                Me.LME_N = 0
            End If
        End Sub
        ''' <summary>
        ''' Recalculates before writing, so the stored values reflect the fields at the time of the
        ''' call. Returns True even when shp is Nothing and nothing is written; any exception from
        ''' the calculation or the writes yields False.
        ''' </summary>
        Public Function SaveLmE_to_Shape() As Boolean
            Try
                CalcLmE()

                If Not IsNothing(shp) Then
                    ' The result of MakeEditable replaces shp, so the following SetField calls go
                    ' to the shape it returns.
                    shp = shp.MakeEditable
                    shp.SetField(shp_LME_D, Me.LME_D)
                    shp.SetField(shp_LME_E, Me.LME_E)
                    shp.SetField(shp_LME_N, Me.LME_N)
                End If
                Return True

            Catch ex As Exception
                Return False
            End Try
        End Function
        ''' <summary>
        ''' Returns the help text for surface codes 1 to 9 in German or English. Any other code or
        ''' language returns a single space rather than an empty string.
        ''' </summary>
        Public Shared ReadOnly Property Get_HilfText_Straßenoberfläche(ByVal Straßenoberfläche As Integer, ByVal Sprache As Umgebungslärm.Sprachen) As String
            Get
                Select Case Sprache
                    Case Umgebungslärm.Sprachen.deutsch
                        Select Case Straßenoberfläche
                            Case 1
                                Return "nicht geriffelte Gußasphalte, Asphaltbetone oder Splittmastixasphalte"
                            Case 2
                                Return "Betone oder geriffelte Gußasphalte"
                            Case 3
                                Return "Pflaster mit ebener Oberfläche"
                            Case 4
                                Return "Sonstige Pflaster"
                            Case 5
                                Return "Betone nach ZTV Beton 78  mit Stahlbesenstrich mit Längsglätter"
                            Case 6
                                Return "Betone nach ZTV Beton-StB 01 mit Waschbetonoberfläche sowie Jutetuch-Längstexturierung"
                            Case 7
                                Return "Asphaltbetone <= 0/11 und Splittmastixasphalte 0/8 und 0/11 ohne Absplittung"
                            Case 8
                                Return "Offenporige Asphaltdeckschichten, mit Kornaufbau 0/11, die im Neuzustand einen Hohlraumgehalt >= 15% aufweisen"
                            Case 9
                                Return "offenporige Asphaltdeckschichten, mit Kornaufbau 0/8, die im Neuzustand einen Hohlraumgehalt >= 15% aufweisen"
                            Case Else
                                Return " "
                        End Select
                    Case Umgebungslärm.Sprachen.english
                        Select Case Straßenoberfläche
                            Case 1
                                Return "Smooth mastix asphalt"
                            Case 2
                                Return "Concrete"
                            Case 3
                                Return "Smooth pavement"
                            Case 4
                                Return "Other pavement"
                            Case 5
                                Return "Concrete with steel broom line"
                            Case 6
                                Return "Concrete with jute cloth"
                            Case 7
                                Return "Asphalt concrete <= 0/11"
                            Case 8
                                Return "Porous asphalt 0/11"
                            Case 9
                                Return "Porous asphalt 0/8"
                            Case Else
                                Return " "
                        End Select
                    Case Else
                        Return " "
                End Select
            End Get
        End Property
    End Class

End Class
