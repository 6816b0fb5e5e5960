' Two nested classes inside LmE_Berechnung are extended here. Schall03_12_Lw gains properties that
' turn rows of its Lw_D and Lw_N arrays into "; "-separated text. NMPB_Interim reads road
' attributes from a TatukGIS shape through a field-name mapping and turns traffic counts, speeds,
' slope, flow type and surface into day, evening and night line sound power levels. The usual
' order is: construct it with a shape and mapping, set SLOPE_VALUE and TrafficFlow if needed, then
' call SaveLmE_to_Shape, which runs Calc and writes LAw_D/E/N back to the same shape. Calc
' overwrites the speed, count and share fields in place, so these act as both inputs and working
' state.
Imports TatukGIS.NDK
Imports MapAndGis.Global_Tools
Imports MapAndGis.MapAndGis_Umgebungslärm
Imports MapAndGis.MapAndGis_Legende_Umgebungslärm
Imports MapAndGis.MapWinGIS_Utils

Partial Public Class LmE_Berechnung


#Region "Schall 03 12"

    Partial Public Class Schall03_12_Lw

        ''' <summary>
        ''' Rounds row 0 of Lw_D at columns 1 through 8 to two decimals and joins them with "; ",
        ''' and Remove then strips the trailing separator. Values 1.234 and 5 in the first two
        ''' columns give text starting "1.23; 5; ". Column 0 is never included. VB's &amp; converts
        ''' each number with the current culture, so a German culture prints "1,23".
        ''' </summary>
        Public ReadOnly Property Lw_D_Fz_0m_as_String() As String
            Get
                Dim txt As String = ""
                For i = 1 To 8
                    txt &= Math.Round(Lw_D(0, i), 2) & "; "
                Next
                txt = txt.Remove(txt.Length - 2, 2)
                Return txt
            End Get
        End Property
        Public ReadOnly Property Lw_D_Fz_4m_as_String() As String
            Get
                Dim txt As String = ""
                For i = 1 To 8
                    txt &= Math.Round(Lw_D(1, i), 2) & "; "
                Next
                txt = txt.Remove(txt.Length - 2, 2)
                ' Rows 1 and 2 are blanked when column 4 of that row is exactly zero, even if
                ' other columns hold values. Row 0 has no such check and always returns its eight
                ' numbers.
                If Lw_D(1, 4) = 0 Then txt = ""
                Return txt
            End Get
        End Property
        Public ReadOnly Property Lw_D_Fz_5m_as_String() As String
            Get
                Dim txt As String = ""
                For i = 1 To 8
                    txt &= Math.Round(Lw_D(2, i), 2) & "; "
                Next
                txt = txt.Remove(txt.Length - 2, 2)
                If Lw_D(2, 4) = 0 Then txt = ""
                Return txt
            End Get
        End Property

        ''' <summary>
        ''' Same formatting as the first day property, applied to row 0 of Lw_N. It is likewise
        ''' never blanked.
        ''' </summary>
        Public ReadOnly Property Lw_N_Fz_0m_as_String() As String
            Get
                Dim txt As String = ""
                For i = 1 To 8
                    txt &= Math.Round(Lw_N(0, i), 2) & "; "
                Next
                txt = txt.Remove(txt.Length - 2, 2)

                Return txt
            End Get
        End Property
        ''' <summary>
        ''' Mirrors the 4 m day property for Lw_N, including the empty result when column 4 is zero.
        ''' </summary>
        Public ReadOnly Property Lw_N_Fz_4m_as_String() As String
            Get
                Dim txt As String = ""
                For i = 1 To 8
                    txt &= Math.Round(Lw_N(1, i), 2) & "; "
                Next
                txt = txt.Remove(txt.Length - 2, 2)
                If Lw_N(1, 4) = 0 Then txt = ""
                Return txt
            End Get
        End Property
        ''' <summary>
        ''' Mirrors the 5 m day property for Lw_N, with the same blanking rule on column 4.
        ''' </summary>
        Public ReadOnly Property Lw_N_Fz_5m_as_String() As String
            Get
                Dim txt As String = ""
                For i = 1 To 8
                    txt &= Math.Round(Lw_N(2, i), 2) & "; "
                Next
                txt = txt.Remove(txt.Length - 2, 2)
                If Lw_N(2, 4) = 0 Then txt = ""
                Return txt
            End Get
        End Property

        ''' <summary>
        ''' Beinhaltet Bezeichnung der Fahrzeugkategorie, Gattung, die Fahrzeugkategorie (z.B. K 1 = 1), und die Anzahl der Achsen
        ''' </summary>
        Public Class Fahrzeugart
            Public Bezeichnung, Gattung As String
            Public Fz, nAchs As Integer

            ''' <summary>
            ''' Copies the four arguments as given, without validation.
            ''' </summary>
            Public Sub New(ByVal _Bezeichnung As String, ByVal _Gattung As String, ByVal _Fz As Integer, ByVal _nAchs As Integer)
                Bezeichnung = _Bezeichnung
                Gattung = _Gattung
                Fz = _Fz
                nAchs = _nAchs
            End Sub
        End Class

    End Class

#End Region

    Partial Public Class NMPB_Interim
        Public EMI_Type As EMI_Type_NMPB
        Public SCS As Double '=1
        Public SLOPE As RoadGradient_NMPB  ' =0,1 vereinfacht angenommen
        ''' <summary>
        ''' Percent gradient. Calc maps it to Up above 2, Down below 0, and Flat from 0 to 2
        ''' inclusive. The shape constructor never reads it, so it stays 0 (Flat) unless a caller
        ''' sets it.
        ''' </summary>
        Public SLOPE_VALUE As Double
        ''' <summary>
        ''' For the Direkt type these hold the values loaded from the shape. Otherwise Calc replaces
        ''' them with results rounded to one decimal, or with 0 when a period has no traffic.
        ''' </summary>
        Public LAw_D, LAw_E, LAw_N As Double 'Linienschallleistung pro Meter pro Tag/Abend/Nacht
        Public ROAD_TYPE As RoadType
        ''' <summary>
        ''' M_D/E/N are vehicle counts per period. P_D/E/N are the heavy-vehicle share in percent (0
        ''' to 100), used by Calc as M * P / 100. For Counts_MDTD all six are derived from DTV.
        ''' </summary>
        Public DTV, M_D, M_E, M_N, P_D, P_E, P_N As Double 'Anzahl an Fahrzeugen; Anteil der Fahrzeuge in Prozent
        ''' <summary>
        ''' Calc replaces any speed below 20 with a day value, so 0 or a missing value acts as "same
        ''' as day".
        ''' </summary>
        Public V_PKW_D, V_LKW_D, V_PKW_E, V_LKW_E, V_PKW_N, V_LKW_N As Double 'Geschwindigkeiten für PKw und LKW
        Public DSTRO As Double
        Public DSTRO_Type As DSTRO_NMPB
        Public DREFL As Double
        ''' <summary>
        ''' Chooses the row set in all lookup functions. No constructor here sets it.
        ''' </summary>
        Public TrafficFlow As TrafficFlow_NMPB
        ''' <summary>
        ''' Shape, von dem Fahrbahn Eigenschaften und die ZielLmE Werte ausgelesen bzw. reingeschrieben werden
        ''' </summary>
        Private shp As TGIS_Shape
        ''' <summary>
        ''' Zielfelder 
        ''' </summary>
        Private shp_LME_D, shp_LME_E, shp_LME_N As String
        ''' <summary>
        ''' Leaves every field at its default. Calc then works on whatever the caller assigns.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Sets only the emission type. Counts, speeds and surface must still be assigned before
        ''' Calc.
        ''' </summary>
        Public Sub New(ByVal _E_Type As EMI_Type_NMPB)
            EMI_Type = _E_Type
        End Sub
        ''' <summary>
        ''' Keys in FeldZuordnung are fixed logical names, and each maps to a dBFeld whose Feldname
        ''' is the real shape column. Any key that is missing leaves its field at its default,
        ''' usually 0.
        ''' </summary>
        Public Sub New(ByVal Shape As TGIS_Shape, ByVal FeldZuordnung As Dictionary(Of String, dBFeld))
            shp = Shape

            ' The three target column names are stored for SaveLmE_to_Shape. For Direkt they also
            ' serve as the input columns below, so the loaded values are written back to where
            ' they came from.
            If FeldZuordnung.ContainsKey("LME_D") Then shp_LME_D = FeldZuordnung("LME_D").Feldname
            If FeldZuordnung.ContainsKey("LME_E") Then shp_LME_E = FeldZuordnung("LME_E").Feldname
            If FeldZuordnung.ContainsKey("LME_N") Then shp_LME_N = FeldZuordnung("LME_N").Feldname

            'load Properties from Shape
            If FeldZuordnung.ContainsKey("EMI_TYPE") Then EMI_Type = Convert.ToInt32(Shape.GetField(FeldZuordnung("EMI_TYPE").Feldname))

            ' Road and speed attributes only matter when levels are calculated, so Direkt skips
            ' them.
            If EMI_Type <> EMI_Type_NMPB.Direkt Then
                If FeldZuordnung.ContainsKey("SCS") Then SCS = Convert.ToDouble(Shape.GetField(FeldZuordnung("SCS").Feldname))
                ' The numeric column value is converted implicitly into the enum. A number
                ' matching no RoadType member falls through every case in Calc.
                If FeldZuordnung.ContainsKey("ROAD_TYPE") Then ROAD_TYPE = Convert.ToDouble(Shape.GetField(FeldZuordnung("ROAD_TYPE").Feldname))
                ' The "V_PKW" and "V_LKW" columns fill the day speeds. Evening speeds are not
                ' read, so Calc always derives them from day values on this path.
                If FeldZuordnung.ContainsKey("V_PKW") Then V_PKW_D = Convert.ToDouble(Shape.GetField(FeldZuordnung("V_PKW").Feldname))
                If FeldZuordnung.ContainsKey("V_LKW") Then V_LKW_D = Convert.ToDouble(Shape.GetField(FeldZuordnung("V_LKW").Feldname))
                If FeldZuordnung.ContainsKey("V_PKW_N") Then V_PKW_N = Convert.ToDouble(Shape.GetField(FeldZuordnung("V_PKW_N").Feldname))
                If FeldZuordnung.ContainsKey("V_LKW_N") Then V_LKW_N = Convert.ToDouble(Shape.GetField(FeldZuordnung("V_LKW_N").Feldname))
                If FeldZuordnung.ContainsKey("DSTRO_TYPE") Then DSTRO_Type = Convert.ToDouble(Shape.GetField(FeldZuordnung("DSTRO_TYPE").Feldname))
                If FeldZuordnung.ContainsKey("DSTRO") Then DSTRO = Convert.ToInt32(Shape.GetField(FeldZuordnung("DSTRO").Feldname))
                If FeldZuordnung.ContainsKey("DREFL") Then DREFL = Convert.ToDouble(Shape.GetField(FeldZuordnung("DREFL").Feldname))
            End If

            ' Each emission type loads only the inputs its branch of Calc uses: finished levels, a
            ' daily total, or per-period counts with shares.
            Select Case EMI_Type
                Case EMI_Type_NMPB.Direkt
                    If FeldZuordnung.ContainsKey("LME_D") Then LAw_D = Convert.ToDouble(Shape.GetField(FeldZuordnung("LME_D").Feldname))
                    If FeldZuordnung.ContainsKey("LME_E") Then LAw_E = Convert.ToDouble(Shape.GetField(FeldZuordnung("LME_E").Feldname))
                    If FeldZuordnung.ContainsKey("LME_N") Then LAw_N = Convert.ToDouble(Shape.GetField(FeldZuordnung("LME_N").Feldname))
                Case EMI_Type_NMPB.Counts_MDTD
                    If FeldZuordnung.ContainsKey("DTV") Then DTV = Convert.ToDouble(Shape.GetField(FeldZuordnung("DTV").Feldname))
                Case EMI_Type_NMPB.ExactCountData
                    If FeldZuordnung.ContainsKey("M_D") Then M_D = Convert.ToDouble(Shape.GetField(FeldZuordnung("M_D").Feldname))
                    If FeldZuordnung.ContainsKey("M_E") Then M_E = Convert.ToDouble(Shape.GetField(FeldZuordnung("M_E").Feldname))
                    If FeldZuordnung.ContainsKey("M_N") Then M_N = Convert.ToDouble(Shape.GetField(FeldZuordnung("M_N").Feldname))

                    If FeldZuordnung.ContainsKey("P_D") Then P_D = Convert.ToDouble(Shape.GetField(FeldZuordnung("P_D").Feldname))
                    If FeldZuordnung.ContainsKey("P_E") Then P_E = Convert.ToDouble(Shape.GetField(FeldZuordnung("P_E").Feldname))
                    If FeldZuordnung.ContainsKey("P_N") Then P_N = Convert.ToDouble(Shape.GetField(FeldZuordnung("P_N").Feldname))
                Case Else

            End Select

        End Sub
      

        ''' <summary>
        ''' Calculation of the equivalent line sound power level of an infinite line source
        ''' </summary>
        Public Sub Calc()
            ' Calc follows these steps: classify the slope, fill in missing speeds, set surface
            ' corrections per period and vehicle class, derive counts and shares when needed, then
            ' compute each period from a light and a heavy partial level summed energetically.
            Dim E_0_lv, E_0_hv, T_lv, T_hv, T_E_0_lv, T_E_0_hv, K_tij, K_jne, K_bri, K_def, S_lv, S_hv, L_EQ As Double
            Dim DSTRO_Wert, DSTRO_lv_D, DSTRO_hv_D, DSTRO_lv_E, DSTRO_hv_E, DSTRO_lv_N, DSTRO_hv_N As Double
            Dim Slope_NMPB As Slope_2 'Für NMPB (nur flach, Gefälle, hoch)
            Dim M_flach, M_hoch, M_gekuerzt, V_0 As Double
            '--------------------------------- Slope ---------------------------------------
            '"Die Steigung der Straße beschreibt das Verhältnis aus H (Höhe) durch B (Breite)"
            '<2% = flat; < 0% = down; > 2% = up

            If EMI_Type = EMI_Type_NMPB.Direkt Then 'Falls Rohdaten eingegeben wurden
                ' Values loaded from the shape stay untouched, so SaveLmE_to_Shape writes them
                ' back unchanged.
                Exit Sub 'Dann abweichen vom Vorgang und Sub verlassen...
            End If


            ' Any exception is swallowed here. Periods already computed keep their new values, and
            ' later periods keep what they held before.
            Try
                ' Case order matters. "Is <= 2" is reached only for values from 0 to 2, because
                ' greater and negative values are caught first.
                Select Case SLOPE_VALUE
                    Case Is > 2 : Slope_NMPB = Slope_2.Up
                    Case Is < 0 : Slope_NMPB = Slope_2.Down
                    Case Is <= 2 : Slope_NMPB = Slope_2.Flat
                End Select

                '----------------------- Eingabe der Geschwindigkeiten; Gleichsetzung mit Pkw, falls diese fehlt -----------------
                If V_LKW_D < 20 Then : V_LKW_D = V_PKW_D : End If
                ' The truck day speed is filled first on the line above, so evening and night
                ' truck fallbacks inherit it. For example, V_PKW_D = 50 with all other speeds 0
                ' makes every speed 50.
                If V_PKW_E < 20 Then : V_PKW_E = V_PKW_D : End If
                If V_LKW_E < 20 Then : V_LKW_E = V_LKW_D : End If
                If V_PKW_N < 20 Then : V_PKW_N = V_PKW_D : End If
                If V_LKW_N < 20 Then : V_LKW_N = V_LKW_D : End If

                '-------------------------------- Eintragen des Einflusses der Oberfläche -------------------------------------------
                Select Case DSTRO_Type
                    ' Porous surfaces get a speed-dependent bonus for each period and class: up to
                    ' 60 gives -1, above 60 up to 80 gives -2, above 80 gives -3. For example,
                    ' V_PKW_D = 70 gives DSTRO_lv_D = -2.
                    Case DSTRO_NMPB.EC_Porous_Surface
                        If V_PKW_D <= 60 Then DSTRO_lv_D = -1
                        If V_PKW_D > 60 And V_PKW_D <= 80 Then DSTRO_lv_D = -2
                        If V_PKW_D > 80 Then DSTRO_lv_D = -3
                        If V_LKW_D <= 60 Then DSTRO_hv_D = -1
                        If V_LKW_D > 60 And V_LKW_D <= 80 Then DSTRO_hv_D = -2
                        If V_LKW_D > 80 Then DSTRO_hv_D = -3

                        If V_PKW_E <= 60 Then DSTRO_lv_E = -1
                        If V_PKW_E > 60 And V_PKW_E <= 80 Then DSTRO_lv_E = -2
                        If V_PKW_E > 80 Then DSTRO_lv_E = -3
                        If V_LKW_E <= 60 Then DSTRO_hv_E = -1
                        If V_LKW_E > 60 And V_LKW_E <= 80 Then DSTRO_hv_E = -2
                        If V_LKW_E > 80 Then DSTRO_hv_E = -3

                        If V_PKW_N <= 60 Then DSTRO_lv_N = -1
                        If V_PKW_N > 60 And V_PKW_N <= 80 Then DSTRO_lv_N = -2
                        If V_PKW_N > 80 Then DSTRO_lv_N = -3
                        If V_LKW_N <= 60 Then DSTRO_hv_N = -1
                        If V_LKW_N > 60 And V_LKW_N <= 80 Then DSTRO_hv_N = -2
                        If V_LKW_N > 80 Then DSTRO_hv_N = -3
                    ' Every other listed surface uses one fixed correction for all periods and
                    ' classes. An unlisted type leaves DSTRO_Wert at 0.
                    Case DSTRO_NMPB.EC_Smooth_Asphalt
                        DSTRO_Wert = 0
                    Case DSTRO_NMPB.EC_Cement_Concrete
                        DSTRO_Wert = 2
                    Case DSTRO_NMPB.EC_Smooth_Text_Paving
                        DSTRO_Wert = 3
                    Case DSTRO_NMPB.EC_Rought_Paving
                        DSTRO_Wert = 6
                    Case DSTRO_NMPB.Paves_en_ville
                        DSTRO_Wert = 3
                    Case DSTRO_NMPB.Beton_strie
                        DSTRO_Wert = 3
                    Case DSTRO_NMPB.Beton_lisse
                        DSTRO_Wert = 0
                    Case DSTRO_NMPB.Chaussee_Cloutee
                        DSTRO_Wert = 2

                    Case DSTRO_NMPB.EnrobeDrainant
                        DSTRO_Wert = -3.2

                    Case DSTRO_NMPB.EnrobeBitume
                        DSTRO_Wert = 0

                End Select

                ' Copies the single value into all six corrections. The porous branch has already
                ' filled them individually.
                If DSTRO_Type <> DSTRO_NMPB.EC_Porous_Surface Then
                    DSTRO_lv_D = DSTRO_Wert
                    DSTRO_lv_E = DSTRO_Wert
                    DSTRO_lv_N = DSTRO_Wert
                    DSTRO_hv_D = DSTRO_Wert
                    DSTRO_hv_E = DSTRO_Wert
                    DSTRO_hv_N = DSTRO_Wert
                End If

                '--------------------------- Anteil schwerer Fahrzeuge D, E, N ----------------------------------
                Select Case EMI_Type
                    Case EMI_Type_NMPB.Counts_MDTD
                        ' Fixed fractions of the daily total. DTV = 10000 gives M_D = 620 and M_E
                        ' = 420.
                        M_D = (0.062) * DTV
                        M_E = (0.042) * DTV
                        ' A ROAD_TYPE outside these four cases leaves M_N and all P values as they
                        ' were, which is zero unless they were set before. The night level then
                        ' comes out as 0, and every period with P = 0 counts light vehicles only.
                        Select Case ROAD_TYPE
                            ' For DTV = 10000 on a motorway, M_N = 140 and the heavy shares are
                            ' 25, 35 and 45 percent for day, evening and night.
                            Case RoadType.Motorway
                                P_D = 25
                                P_E = 35
                                P_N = 45
                                M_N = (0.014) * DTV
                            Case RoadType.FederalRoad
                                P_D = 20
                                P_E = 20
                                P_N = 20
                                M_N = (0.011) * DTV
                            Case RoadType.OrdinaryRoad
                                P_D = 20
                                P_E = 15
                                P_N = 10
                                M_N = (0.008) * DTV
                            Case RoadType.Local
                                P_D = 10
                                P_E = 6
                                P_N = 3
                                M_N = (0.011) * DTV
                        End Select

                    ' Uses the counts and shares loaded by the constructor or set by the caller,
                    ' unchanged.
                    Case EMI_Type_NMPB.ExactCountData
                        'Dann sind M_D, M_E, M_N, P_D... P_N eingetragen

                End Select

                '-------------------- Geschwindigkeit -------------------------------------------------

                '--------------------------------------- Tag -----------------------------------------
                M_flach = M_D * (1 - P_D / 100)
                ' Splits the count into light and heavy vehicles. M_D = 620 with P_D = 25 gives
                ' M_flach = 465 and M_hoch = 155.
                M_hoch = M_D * (P_D / 100)
                ' Each class gets an E0 and a slope factor from the tables for the current flow,
                ' slope and speed. Light and heavy use their own speeds.
                T_lv = Get_a_lv(TrafficFlow, Slope_NMPB, V_PKW_D)
                T_E_0_lv = Get_E0_lv(TrafficFlow, Slope_NMPB, V_PKW_D)
                T_hv = Get_a_hv(TrafficFlow, Slope_NMPB, V_LKW_D)
                T_E_0_hv = Get_E0_hv(TrafficFlow, Slope_NMPB, V_LKW_D)

                'E_0_... laut ENTW Abs.115 
                Dim L_lv, L_hv As Double
                ' At 20 the log term is zero and the level equals E0. For Continuos_fluid, Flat
                ' and V_PKW_D = 50, the result is 22 + 21.6 * log10(2.5) ≈ 30.60.
                L_lv = T_E_0_lv + T_lv * Math.Log10(V_PKW_D / 20)
                L_hv = T_E_0_hv + T_hv * Math.Log10(V_LKW_D / 20)
                Dim L_rlv_D, L_rhv_D As Double
                ' A zero count or a zero share makes Log10 return negative infinity here. That
                ' class then adds nothing to the energetic sum below, and the period is written
                ' as 0 only when neither vehicle class has traffic. A share of 100 % does the
                ' same through the light-vehicle term.
                L_rlv_D = L_lv + 10 * Math.Log10(M_flach) + DSTRO_lv_D
                ' Adds 10·log10 of the vehicle count and the surface correction. Continuing the
                ' example with M_flach = 620 and smooth asphalt gives 30.60 + 27.92 + 0 ≈ 58.52.
                L_rhv_D = L_hv + 10 * Math.Log10(M_hoch) + DSTRO_hv_D
                If L_rlv_D < 0 And L_rhv_D < 0 Then
                    LAw_D = 0
                Else
                    ' Power-sums both partial levels, adds 20 and rounds to one decimal. With the
                    ' light level 58.52 and no heavy traffic, LAw_D = 78.5. Two equal partial
                    ' levels add about 3.0 before the 20.
                    LAw_D = Math.Round((10 * Math.Log10(10 ^ (L_rlv_D * 0.1) + 10 ^ (L_rhv_D * 0.1))) + 20, 1)
                End If
                '--------------------------------------------- Abend --------------------------------------------------------
                'Evening
                M_flach = M_E * (1 - P_E / 100)
                ' The evening repeats the day steps using M_E, P_E, the evening speeds and the
                ' evening corrections.
                M_hoch = M_E * (P_E / 100)
                T_lv = Get_a_lv(TrafficFlow, Slope_NMPB, V_PKW_E)
                T_E_0_lv = Get_E0_lv(TrafficFlow, Slope_NMPB, V_PKW_E)
                T_hv = Get_a_hv(TrafficFlow, Slope_NMPB, V_LKW_E)
                T_E_0_hv = Get_E0_hv(TrafficFlow, Slope_NMPB, V_LKW_E)

                L_lv = T_E_0_lv + T_lv * Math.Log10(V_PKW_E / 20)
                L_hv = T_E_0_hv + T_hv * Math.Log10(V_LKW_E / 20)
                Dim L_rlv_E, L_rhv_E As Double
                L_rlv_E = L_lv + 10 * Math.Log10(M_flach) + DSTRO_lv_E
                L_rhv_E = L_hv + 10 * Math.Log10(M_hoch) + DSTRO_hv_E
                If L_rlv_E < 0 And L_rhv_E < 0 Then
                    LAw_E = 0
                Else
                    ' Same energetic sum, offset and rounding as the day value.
                    LAw_E = Math.Round((10 * Math.Log10(10 ^ (L_rlv_E * 0.1) + 10 ^ (L_rhv_E * 0.1))) + 20, 1)
                End If
                '--------------------------------------------- Nacht --------------------------------------------------------
                'Night
                M_flach = M_N * (1 - P_N / 100)
                ' The night repeats the same steps using M_N, P_N, the night speeds and the night
                ' corrections.
                M_hoch = M_N * (P_N / 100)
                T_lv = Get_a_lv(TrafficFlow, Slope_NMPB, V_PKW_N)
                T_E_0_lv = Get_E0_lv(TrafficFlow, Slope_NMPB, V_PKW_N)
                T_hv = Get_a_hv(TrafficFlow, Slope_NMPB, V_LKW_N)
                T_E_0_hv = Get_E0_hv(TrafficFlow, Slope_NMPB, V_LKW_N)

                L_lv = T_E_0_lv + T_lv * Math.Log10(V_PKW_N / 20)
                L_hv = T_E_0_hv + T_hv * Math.Log10(V_LKW_N / 20)
                Dim L_rlv_N, L_rhv_N As Double
                L_rlv_N = L_lv + 10 * Math.Log10(M_flach) + DSTRO_lv_N
                L_rhv_N = L_hv + 10 * Math.Log10(M_hoch) + DSTRO_hv_N
                If L_rlv_N < 0 And L_rhv_N < 0 Then
                    LAw_N = 0
                    ' Without this exit, the line after the If would overwrite the 0 with a sum of
                    ' two negative or infinite levels.
                    Exit Sub
                End If

                LAw_N = Math.Round((10 * Math.Log10(10 ^ (L_rlv_N * 0.1) + 10 ^ (L_rhv_N * 0.1))) + 20, 1)

            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Calc catches its own exceptions, so False can only come from making the shape editable
        ''' or writing its fields. Without a shape, the levels are still computed and True is
        ''' returned.
        ''' </summary>
        Public Function SaveLmE_to_Shape() As Boolean
            Try
                Calc()
                If IsNothing(shp) = False Then
                    ' The returned shape replaces the stored reference, so the three writes go to
                    ' the editable instance.
                    shp = shp.MakeEditable
                    shp.SetField(shp_LME_D, LAw_D)
                    shp.SetField(shp_LME_E, LAw_E)
                    shp.SetField(shp_LME_N, LAw_N)
                End If
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Returns the base emission E0 for light vehicles by flow type, slope and speed. Each band
        ''' includes its lower bound: for Continuos_fluid on Flat, 43.9 gives 29.4 and 44 gives 22.
        ''' A flow type or slope matching no branch falls through and returns 0, as every VB Double
        ''' function does.
        ''' </summary>
        Public Function Get_E0_lv(T_Flow As TrafficFlow_NMPB, _Slope As Slope_2, _V As Double) As Double

            Select Case T_Flow
                Case TrafficFlow_NMPB.Continuos_fluid
                    If _Slope = Slope_2.Flat Or _Slope = Slope_2.Down Then
                        If _V < 44 Then Return 29.4
                        If _V >= 44 Then Return 22
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 43 Then Return 37
                        If _V >= 43 And _V < 80 Then Return 32.1
                        If _V >= 80 Then Return 22
                    End If
                Case TrafficFlow_NMPB.Nondifferentiated_pulsed
                    If _Slope = Slope_2.Flat Or _Slope = Slope_2.Down Then
                        If _V < 40 Then Return 34
                        If _V >= 40 And _V < 53 Then Return 31.2
                        If _V >= 53 Then Return 22
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 43 Then Return 37
                        If _V >= 43 And _V < 80 Then Return 32.1
                        If _V >= 80 Then Return 22
                    End If
                ' Accelerated and decelerated pulsed flow treat Down separately from Flat, unlike
                ' the first two flow types.
                Case TrafficFlow_NMPB.Pulsed_Accelerated
                    If _Slope = Slope_2.Flat Then
                        If _V < 50 Then Return 37
                        If _V >= 50 And _V < 64 Then Return 33
                        If _V >= 64 Then Return 22
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 32 Then Return 37
                        If _V >= 32 Then Return 34
                    End If
                    If _Slope = Slope_2.Down Then
                        If _V < 40 Then Return 34
                        If _V >= 40 And _V < 53 Then Return 31.2
                        If _V >= 53 Then Return 22
                    End If
                Case TrafficFlow_NMPB.Pulsed_Decelerated
                    If _Slope = Slope_2.Flat Then
                        If _V < 60 Then Return 29.4
                        If _V >= 60 And _V < 100 Then Return 13
                        If _V >= 100 Then Return 22
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 40 Then Return 34
                        If _V >= 40 And _V < 53 Then Return 31.2
                        If _V >= 53 Then Return 22
                    End If
                    If _Slope = Slope_2.Down Then
                        If _V < 60 Then Return 27.4
                        If _V >= 60 Then Return 11.3
                    End If
            End Select
        End Function
        ''' <summary>
        ''' Returns the speed factor for light vehicles. Its speed breakpoints match those of
        ''' Get_E0_lv for the same flow and slope, so each band yields a matching pair. A factor of
        ''' 0 makes the level constant at E0 across that band.
        ''' </summary>
        Public Function Get_a_lv(T_Flow As TrafficFlow_NMPB, _Slope As Slope_2, _V As Double) As Double
            Select Case T_Flow
                Case TrafficFlow_NMPB.Continuos_fluid
                    If _Slope = Slope_2.Flat Or _Slope = Slope_2.Down Then
                        ' With factor 0 below 44, the light level for Continuos_fluid on Flat is
                        ' 29.4 at any speed from 20 to 43.9.
                        If _V < 44 Then Return 0
                        If _V >= 44 Then Return 21.6
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 43 Then Return -10
                        If _V >= 43 And _V < 80 Then Return 4.8
                        If _V >= 80 Then Return 21.6
                    End If
                Case TrafficFlow_NMPB.Nondifferentiated_pulsed
                    If _Slope = Slope_2.Flat Or _Slope = Slope_2.Down Then
                        If _V < 40 Then Return -9.3
                        If _V >= 40 And _V < 53 Then Return 0
                        If _V >= 53 Then Return 21.6
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 43 Then Return -10
                        If _V >= 43 And _V < 80 Then Return 4.8
                        If _V >= 80 Then Return 21.6
                    End If
                Case TrafficFlow_NMPB.Pulsed_Accelerated
                    If _Slope = Slope_2.Flat Then
                        If _V < 50 Then Return -10
                        If _V >= 50 And _V < 64 Then Return 0
                        If _V >= 64 Then Return 21.6
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 32 Then Return -10
                        If _V >= 32 Then Return 5.2
                    End If
                    If _Slope = Slope_2.Down Then
                        If _V < 40 Then Return -9.3
                        If _V >= 40 And _V < 53 Then Return 0
                        If _V >= 53 Then Return 21.6
                    End If
                Case TrafficFlow_NMPB.Pulsed_Decelerated
                    If _Slope = Slope_2.Flat Then
                        If _V < 60 Then Return 0
                        If _V >= 60 And _V < 100 Then Return 34.3
                        If _V >= 100 Then Return 21.6
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 40 Then Return -9.3
                        If _V >= 40 And _V < 53 Then Return 0
                        If _V >= 53 Then Return 21.6
                    End If
                    If _Slope = Slope_2.Down Then
                        If _V < 60 Then Return 0
                        If _V >= 60 Then Return 33.8
                    End If
            End Select
        End Function
        ''' <summary>
        ''' Returns E0 for heavy vehicles. The Continuos_fluid, Nondifferentiated_pulsed and
        ''' Pulsed_Accelerated branches hold identical tables, with breakpoints at 51 and 70 on Flat
        ''' or Down, and at 63 and 70 on Up. Unmatched inputs return 0.
        ''' </summary>
        Public Function Get_E0_hv(T_Flow As TrafficFlow_NMPB, _Slope As Slope_2, _V As Double) As Double

            Select Case T_Flow
                Case TrafficFlow_NMPB.Continuos_fluid
                    If _Slope = Slope_2.Flat Or _Slope = Slope_2.Down Then
                        If _V < 51 Then Return 47
                        If _V >= 51 And _V < 70 Then Return 42.8
                        If _V >= 70 Then Return 32.3
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 63 Then Return 48
                        If _V >= 63 And _V < 70 Then Return 42.8
                        If _V >= 70 Then Return 32.3
                    End If
                Case TrafficFlow_NMPB.Nondifferentiated_pulsed
                    If _Slope = Slope_2.Flat Or _Slope = Slope_2.Down Then
                        If _V < 51 Then Return 47
                        If _V >= 51 And _V < 70 Then Return 42.8
                        If _V >= 70 Then Return 32.3
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 63 Then Return 48
                        If _V >= 63 And _V < 70 Then Return 42.8
                        If _V >= 70 Then Return 32.3
                    End If
                Case TrafficFlow_NMPB.Pulsed_Accelerated
                    If _Slope = Slope_2.Flat Or _Slope = Slope_2.Down Then
                        If _V < 51 Then Return 47
                        If _V >= 51 And _V < 70 Then Return 42.8
                        If _V >= 70 Then Return 32.3
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 63 Then Return 48
                        If _V >= 63 And _V < 70 Then Return 42.8
                        If _V >= 70 Then Return 32.3
                    End If
                ' Decelerated flow is the only heavy case that splits at 65 and gives Flat, Up and
                ' Down different values.
                Case TrafficFlow_NMPB.Pulsed_Decelerated
                    If _Slope = Slope_2.Flat Then
                        If _V < 65 Then Return 36
                        If _V >= 65 Then Return 16.7
                    End If
                    If _Slope = Slope_2.Up Then
                        If _V < 65 Then Return 41
                        If _V >= 65 Then Return 27.9
                    End If
                    If _Slope = Slope_2.Down Then
                        If _V < 51 Then Return 47
                        If _V >= 51 And _V < 70 Then Return 42.8
                        If _V >= 70 Then Return 32.3
                    End If
            End Select
        End Function

    End Class


End Class
