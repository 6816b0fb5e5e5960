' Computes road traffic noise emission levels in dB for day and night from the attribute values of
' a TatukGIS shape. The RLS90_LmE constructor reads each value through a dictionary that maps
' logical keys such as "DTV" or "V_PKW" to column names. CalcLmE turns those inputs into LME_D and
' LME_N, and SaveLmE_to_Shape runs CalcLmE before writing the levels back to the mapped columns of
' the same shape. Get_DSTRO_Value and the help text property are shared and need no instance.
' VBUS_LmE has the same fields and constructors, and its shape constructor fills them the same
' way.
Imports TatukGIS.NDK
Imports Umgebungslärm.clsPUNGEO

Partial Public Class LmE_Berechnung

    ''' <summary>
    ''' Klasse für Straßen mit RLS90
    ''' </summary>
    ''' <remarks></remarks>
    Public Class RLS90_LmE
        '1 = Emissionspegel vorhanden ; 2= DTV eingeben; 3 = Stundenpege eingeben
        Public EMI_Type As Integer
        Public SCS As Double
        Public SLOPE As Boolean
        Public SLOPE_VALUE As Double

        ''' <summary>
        ''' Emission levels for day, evening and night. CalcLmE sets LME_D and LME_N, rounded to one
        ''' decimal, or 0 when the matching hourly volume is not positive. LME_E is only filled from
        ''' the shape in mode 1.
        ''' </summary>
        Public LME_D As Double
        Public LME_E As Double
        Public LME_N As Double

        ''' <summary>
        ''' Codes 1 to 4 choose the DTV-to-hour factors and truck percentages in CalcLmE. Code 4
        ''' also turns off the high-speed surface overrides for speeds above 60.
        ''' </summary>
        Public ROAD_TYPE As Integer
        Public DTV As Double

        ''' <summary>
        ''' Hourly traffic volumes. They are either read from the shape in mode 3 or computed as a
        ''' fraction of DTV in mode 2.
        ''' </summary>
        Public M_D As Double
        Public M_E As Double
        Public M_N As Double

        ''' <summary>
        ''' Truck percentages. The formulas use them on a 0–100 scale, for example as the 100 +
        ''' 8.23·P denominator.
        ''' </summary>
        Public P_D As Double
        Public P_E As Double
        Public P_N As Double
        ''' <summary>
        ''' Car and truck speeds for day and night. CalcLmE replaces a car speed of 0 with the
        ''' matching truck speed before any other step uses it.
        ''' </summary>
        Public V_PKW_D As Double
        Public V_LKW_D As Double
        Public V_PKW_N As Double
        Public V_LKW_N As Double

        ''' <summary>
        ''' DSTRO is the surface correction in dB taken as given when DSTRO_Type is 0. Types 1 to 9
        ''' ignore DSTRO and choose the correction from the speed tables in CalcLmE.
        ''' </summary>
        Public DSTRO As Double
        Public DSTRO_Type As Integer
        Public DREFL As Double

        ''' <summary>
        ''' Shape from which the values were read, and the names of the columns the levels are
        ''' written to. All four stay Nothing unless the shape constructor was used.
        ''' </summary>
        Private shp As TGIS_Shape
        Private shp_LME_D As String
        Private shp_LME_E As String
        Private shp_LME_N As String

        Sub New()

        End Sub

        ''' <summary>
        ''' Sets traffic inputs directly without a shape. EMI_Type stays 0 here, so CalcLmE derives
        ''' nothing from DTV unless the caller sets EMI_Type to 2 first. The Double road type is
        ''' narrowed into the Integer field.
        ''' </summary>
        Sub New(ByVal _DTV As Double, ByVal _SCS As Double, ByVal _ROAD_TYPE As Double,
                ByVal _V_PKW_D As Double, ByVal _V_LKW_D As Double, ByVal _V_PKW_N As Double, ByVal _V_LKW_N As Double)
            Me.DTV = _DTV
            Me.SCS = _SCS
            Me.ROAD_TYPE = _ROAD_TYPE
            Me.V_PKW_D = _V_PKW_D
            Me.V_LKW_D = _V_LKW_D
            Me.V_PKW_N = _V_PKW_N
            Me.V_LKW_N = _V_LKW_N
        End Sub

        Sub New(ByVal Shape As TGIS_Shape, ByVal FeldZuordnung As Dictionary(Of String, dBFeld))
            Me.shp = Shape

            ' The names of the output columns are kept even in modes where the levels are
            ' computed, so SaveLmE_to_Shape knows where to write.
            If FeldZuordnung.ContainsKey("LME_D") Then Me.shp_LME_D = FeldZuordnung.Item("LME_D").Feldname
            If FeldZuordnung.ContainsKey("LME_E") Then Me.shp_LME_E = FeldZuordnung.Item("LME_E").Feldname
            If FeldZuordnung.ContainsKey("LME_N") Then Me.shp_LME_N = FeldZuordnung.Item("LME_N").Feldname

            If FeldZuordnung.ContainsKey("EMI_TYPE") Then Me.EMI_Type = Convert.ToInt32(Shape.GetField(FeldZuordnung.Item("EMI_TYPE").Feldname))

            ' In mode 1 the physical inputs are not needed, so they keep their defaults.
            If Me.EMI_Type <> 1 Then
                If FeldZuordnung.ContainsKey("SCS") Then Me.SCS = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("SCS").Feldname))
                If FeldZuordnung.ContainsKey("SLOPE_VALUE") Then Me.SLOPE_VALUE = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("SLOPE_VALUE").Feldname))
                ' The value is read as Double and then narrowed into the Integer DSTRO_Type field.
                If FeldZuordnung.ContainsKey("DSTRO_TYPE") Then Me.DSTRO_Type = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("DSTRO_TYPE").Feldname))
                If FeldZuordnung.ContainsKey("ROAD_TYPE") Then Me.ROAD_TYPE = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("ROAD_TYPE").Feldname))
                If FeldZuordnung.ContainsKey("V_PKW") Then Me.V_PKW_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("V_PKW").Feldname))
                If FeldZuordnung.ContainsKey("V_LKW") Then Me.V_LKW_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("V_LKW").Feldname))
                If FeldZuordnung.ContainsKey("V_PKW_N") Then Me.V_PKW_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("V_PKW_N").Feldname))
                If FeldZuordnung.ContainsKey("V_LKW_N") Then Me.V_LKW_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("V_LKW_N").Feldname))
                If FeldZuordnung.ContainsKey("DSTRO") Then Me.DSTRO = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("DSTRO").Feldname))
                If FeldZuordnung.ContainsKey("DREFL") Then Me.DREFL = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("DREFL").Feldname))
            End If
            ' Only the inputs used by the chosen mode are read. Mode 1 takes the finished levels,
            ' mode 2 only DTV, and mode 3 the hourly volumes and percentages.
            Select Case Me.EMI_Type
                Case 1
                    If FeldZuordnung.ContainsKey("LME_D") Then Me.LME_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("LME_D").Feldname))
                    If FeldZuordnung.ContainsKey("LME_E") Then Me.LME_E = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("LME_E").Feldname))
                    If FeldZuordnung.ContainsKey("LME_N") Then Me.LME_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("LME_N").Feldname))
                Case 2
                    If FeldZuordnung.ContainsKey("DTV") Then Me.DTV = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("DTV").Feldname))
                Case 3
                    If FeldZuordnung.ContainsKey("M_D") Then Me.M_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("M_D").Feldname))
                    If FeldZuordnung.ContainsKey("M_E") Then Me.M_E = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("M_E").Feldname))
                    If FeldZuordnung.ContainsKey("M_N") Then Me.M_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("M_N").Feldname))
                    If FeldZuordnung.ContainsKey("P_D") Then Me.P_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("P_D").Feldname))
                    If FeldZuordnung.ContainsKey("P_E") Then Me.P_E = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("P_E").Feldname))
                    If FeldZuordnung.ContainsKey("P_N") Then Me.P_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("P_N").Feldname))

            End Select

        End Sub

        ''' <summary>
        ''' Computes the levels and writes LME_D, LME_E and LME_N into the mapped columns. Any
        ''' exception, from the computation or from a field write, gives False instead of reaching
        ''' the caller. Without a shape the levels are only computed and the result is True.
        ''' </summary>
        Function SaveLmE_to_Shape() As Boolean
            Try
                CalcLmE()
                If Not IsNothing(Me.shp) Then
                    ' The editable shape returned by MakeEditable replaces the stored reference,
                    ' so the SetField calls below act on that returned shape.
                    Me.shp = Me.shp.MakeEditable()

                    Me.shp.SetField(Me.shp_LME_D, Me.LME_D)
                    Me.shp.SetField(Me.shp_LME_E, Me.LME_E)
                    Me.shp.SetField(Me.shp_LME_N, Me.LME_N)

                End If
                Return True

            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Order of the steps: default the car speeds, get the day and night surface corrections,
        ''' derive volumes for mode 2, then add the volume level, the speed correction, the surface
        ''' correction and the gradient term. Example with DTV 10000, ROAD_TYPE 1 and day speeds of
        ''' 100 for cars and 80 for trucks: M_D is 600 and P_D is 25. The volume level is 37.3 +
        ''' 10·log10(600·3.05) = 69.92, the speed correction is about −0.06, and LME_D rounds to
        ''' 69.9 when no surface or gradient term applies.
        ''' </summary>
        Sub CalcLmE()
            ' Mode 1 levels came from the shape and are kept unchanged.
            If Me.EMI_Type = 1 Then Return

            Dim dstro_value As Double = 0, dstro_value_N As Double = 0

            ' With only a truck speed known, that speed is also used for cars. This choice also
            ' drives the surface tables below, which look at the car speed only.
            If Me.V_PKW_D = 0 Then Me.V_PKW_D = Me.V_LKW_D
            If Me.V_PKW_N = 0 Then Me.V_PKW_N = Me.V_LKW_N


            ' Day surface correction, chosen only when a day speed is positive. Otherwise it stays
            ' 0.
            If Me.V_PKW_D > 0 Or Me.V_LKW_D > 0 Then
                dstro_value = 0
                Select Case Me.DSTRO_Type
                    ' Type 0 uses the fixed DSTRO value for both day and night.
                    Case 0
                        dstro_value = Me.DSTRO
                        dstro_value_N = Me.DSTRO
                    Case 1
                        dstro_value = 0
                    Case 2
                        ' The speed bands are at least 30 up to 35, above 35 up to 45, and above
                        ' 45. Below 30 the correction stays 0. Example: type 4 at 40 km/h gives
                        ' 4.5 dB.
                        If Me.V_PKW_D >= 30 And Me.V_PKW_D <= 35 Then
                            dstro_value = 1
                        End If
                        If Me.V_PKW_D > 35 And Me.V_PKW_D <= 45 Then
                            dstro_value = 1.5
                        End If

                        If Me.V_PKW_D > 45 Then
                            dstro_value = 2
                        End If
                    Case 3
                        If Me.V_PKW_D >= 30 And Me.V_PKW_D <= 35 Then
                            dstro_value = 2
                        End If
                        If Me.V_PKW_D > 35 And Me.V_PKW_D <= 45 Then
                            dstro_value = 2.5
                        End If

                        If Me.V_PKW_D > 45 Then
                            dstro_value = 3
                        End If
                    Case 4
                        If Me.V_PKW_D >= 30 And Me.V_PKW_D <= 35 Then
                            dstro_value = 3
                        End If
                        If Me.V_PKW_D > 35 And Me.V_PKW_D <= 45 Then
                            dstro_value = 4.5
                        End If

                        If Me.V_PKW_D > 45 Then
                            dstro_value = 6
                        End If
                    Case 5
                        If Me.V_PKW_D >= 30 And Me.V_PKW_D <= 35 Then
                            dstro_value = 1
                        End If
                        If Me.V_PKW_D > 35 And Me.V_PKW_D <= 45 Then
                            dstro_value = 1.5
                        End If

                        If Me.V_PKW_D > 45 Then
                            dstro_value = 2
                        End If

                        ' For speeds above 60 on road types other than 4, this test runs last and
                        ' replaces the band value. Example: type 5 at 80 km/h on road type 2 gives
                        ' 1 instead of 2, while on road type 4 it stays 2.
                        If Me.ROAD_TYPE <> 4 And Me.V_PKW_D > 60 Then
                            dstro_value = 1
                        End If

                    Case 6
                        If Me.V_PKW_D >= 30 And Me.V_PKW_D <= 35 Then
                            dstro_value = 1
                        End If
                        If Me.V_PKW_D > 35 And Me.V_PKW_D <= 45 Then
                            dstro_value = 1.5
                        End If

                        If Me.V_PKW_D > 45 Then
                            dstro_value = 2
                        End If

                        If Me.ROAD_TYPE <> 4 And Me.V_PKW_D > 60 Then
                            ' Example: type 6 at 80 km/h on road type 1 gives −2, and on road type
                            ' 4 it keeps the band value 2.
                            dstro_value = -2
                        End If
                    Case 7
                        ' Types 7 to 9 add nothing up to 60 km/h. Above 60 they subtract 2, 4 or 5
                        ' dB unless the road type is 4, in which case they stay at 0.
                        If Me.V_PKW_D <= 60 Then
                            dstro_value = 0
                        End If

                        If Me.ROAD_TYPE <> 4 And Me.V_PKW_D > 60 Then
                            dstro_value = -2
                        End If
                    Case 8
                        If Me.V_PKW_D <= 60 Then
                            dstro_value = 0
                        End If

                        If Me.ROAD_TYPE <> 4 And Me.V_PKW_D > 60 Then
                            dstro_value = -4
                        End If
                    Case 9
                        If Me.V_PKW_D <= 60 Then
                            dstro_value = 0
                        End If
                        If Me.ROAD_TYPE <> 4 And Me.V_PKW_D > 60 Then ''FGSV  140 Zeile 6 nach 5 
                            dstro_value = -5
                        End If


                End Select
            End If

            ' Night surface correction, chosen by the same tables driven by the night car speed.
            If Me.V_PKW_N > 0 Or Me.V_LKW_N > 0 Then
                dstro_value_N = 0
                Select Case Me.DSTRO_Type
                    Case 0
                        dstro_value = Me.DSTRO
                        dstro_value_N = Me.DSTRO
                    Case 1
                        dstro_value_N = 0
                    Case 2
                        If Me.V_PKW_N >= 30 And Me.V_PKW_N <= 35 Then
                            dstro_value_N = 1
                        End If
                        If Me.V_PKW_N > 35 And Me.V_PKW_N <= 45 Then
                            dstro_value_N = 1.5
                        End If

                        If Me.V_PKW_N > 45 Then
                            dstro_value_N = 2
                        End If
                    Case 3
                        If Me.V_PKW_N >= 30 And Me.V_PKW_N <= 35 Then
                            dstro_value_N = 2
                        End If
                        If Me.V_PKW_N > 35 And Me.V_PKW_N <= 45 Then
                            dstro_value_N = 2.5
                        End If

                        If Me.V_PKW_N > 45 Then
                            dstro_value_N = 3
                        End If
                    Case 4
                        If Me.V_PKW_N >= 30 And Me.V_PKW_N <= 35 Then
                            dstro_value_N = 3
                        End If
                        If Me.V_PKW_N > 35 And Me.V_PKW_N <= 45 Then
                            dstro_value_N = 4.5
                        End If

                        If Me.V_PKW_N > 45 Then
                            dstro_value_N = 6
                        End If
                    Case 5
                        If Me.V_PKW_N >= 30 And Me.V_PKW_N <= 35 Then
                            dstro_value_N = 1
                        End If
                        If Me.V_PKW_N > 35 And Me.V_PKW_N <= 45 Then
                            dstro_value_N = 1.5
                        End If

                        If Me.V_PKW_N > 45 Then
                            dstro_value_N = 2
                        End If

                        If Me.ROAD_TYPE <> 4 And Me.V_PKW_N > 60 Then
                            dstro_value_N = 1
                        End If

                    Case 6
                        If Me.V_PKW_N >= 30 And Me.V_PKW_N <= 35 Then
                            dstro_value_N = 1
                        End If
                        If Me.V_PKW_N > 35 And Me.V_PKW_N <= 45 Then
                            dstro_value_N = 1.5
                        End If

                        If Me.V_PKW_N > 45 Then
                            dstro_value_N = 2
                        End If

                        If Me.ROAD_TYPE <> 4 And Me.V_PKW_N > 60 Then
                            dstro_value_N = -2
                        End If
                    Case 7
                        If Me.V_PKW_N <= 60 Then
                            dstro_value_N = 0
                        End If

                        If Me.ROAD_TYPE <> 4 And Me.V_PKW_N > 60 Then
                            dstro_value_N = -2
                        End If
                    Case 8
                        If Me.V_PKW_N <= 60 Then
                            dstro_value_N = 0
                        End If

                        If Me.ROAD_TYPE <> 4 And Me.V_PKW_N > 60 Then
                            dstro_value_N = -4
                        End If
                    Case 9
                        If Me.V_PKW_N <= 60 Then
                            dstro_value_N = 0
                        End If
                        If Me.ROAD_TYPE <> 4 And Me.V_PKW_N > 60 Then ''FGSV  140 Zeile 6 nach 5 
                            dstro_value_N = -5
                        End If


                End Select
            End If


            ' Mode 2 turns DTV into hourly volumes using fixed factors for each road type.
            ' Example: road type 3 with DTV 20000 gives M_D 1200 and M_N 160, with P_D 20 and P_N
            ' 10. A road type outside 1 to 4 leaves M and P unchanged.
            If Me.EMI_Type = 2 Then
                Select Case Me.ROAD_TYPE
                    Case 1
                        Me.M_D = 0.06 * Me.DTV
                        Me.M_N = 0.014 * Me.DTV
                        If Me.EMI_Type <> 0 Then
                            Me.P_D = 25
                            Me.P_N = 45
                        End If
                    Case 2
                        Me.M_D = 0.06 * Me.DTV
                        Me.M_N = 0.011 * Me.DTV
                        If Me.EMI_Type <> 0 Then
                            Me.P_D = 20
                            Me.P_N = 20
                        End If
                    Case 3
                        Me.M_D = 0.06 * Me.DTV
                        Me.M_N = 0.008 * Me.DTV
                        If Me.EMI_Type <> 0 Then
                            Me.P_D = 20
                            Me.P_N = 10
                        End If
                    Case 4
                        Me.M_D = 0.06 * Me.DTV
                        Me.M_N = 0.011 * Me.DTV
                        If Me.EMI_Type <> 0 Then
                            Me.P_D = 10
                            Me.P_N = 3
                        End If
                End Select
            End If

            Dim L_80_E_D_M As Double = 0

            ' The volume level is 37.3 + 10·log10(M·(1 + 0.082·P)). It is computed only for
            ' positive M, because Log10 of 0 is negative infinity.
            If Me.M_D > 0 Then
                L_80_E_D_M = 37.3 + 10 * Math.Log10(Me.M_D * (1 + 0.082 * Me.P_D))
            End If

            Dim L_80_E_N_M As Double = 0

            If Me.M_N > 0 Then
                L_80_E_N_M = 37.3 + 10 * Math.Log10(Me.M_N * (1 + 0.082 * Me.P_N))
            End If

            Dim L_80_E_abs_LKW_D As Double

            ' Truck speed level, 23.1 + 12.5·log10(v). It stays 0 when the speed is not positive.
            If Me.V_LKW_D > 0 Then
                L_80_E_abs_LKW_D = 23.1 + 12.5 * Math.Log10(Me.V_LKW_D)
            End If

            Dim L_80_E_abs_PKW_D As Double

            If Me.V_PKW_D > 0 Then
                ' Car speed level, 27.7 + 10·log10(1 + (0.02·v)³). Example: 100 km/h gives 27.7 +
                ' 10·log10(9) = 37.24.
                L_80_E_abs_PKW_D = 27.7 + 10 * Math.Log10((1 + (0.02 * Me.V_PKW_D) ^ 3))
            End If

            ' Gap between the truck and car levels. It feeds the weighting of the speed correction
            ' by truck percentage.
            Dim D_L_80_E_D As Double = L_80_E_abs_LKW_D - L_80_E_abs_PKW_D
            Dim L_80_E_D_P As Double

            ' Speed correction for day. It is the car level relative to 37.3, plus a term that
            ' weights the truck–car gap by P_D against the 100 + 8.23·P_D used in the volume
            ' level. With P_D 0 the log term is log10(1) = 0, so only the car level minus 37.3
            ' remains.
            L_80_E_D_P = L_80_E_abs_PKW_D - 37.3 + 10 * Math.Log10((100 + (10 ^ (0.1 * D_L_80_E_D) - 1) * Me.P_D) / (100 + 8.23 * Me.P_D))


            ' The day speed-level variables are overwritten with night speeds where those are
            ' positive. Otherwise they keep the day values.
            If Me.V_LKW_N > 0 Then
                L_80_E_abs_LKW_D = 23.1 + 12.5 * Math.Log10(Me.V_LKW_N)
            End If

            If Me.V_PKW_N > 0 Then
                L_80_E_abs_PKW_D = 27.7 + 10 * Math.Log10((1 + (0.02 * Me.V_PKW_N) ^ 3))
            End If

            Dim D_L_80_E_N As Double = L_80_E_abs_LKW_D - L_80_E_abs_PKW_D
            ' Night speed correction, the same formula with the night gap and P_N.
            Dim L_80_E_D_P_N As Double = L_80_E_abs_PKW_D - 37.3 + 10 * Math.Log10((100 + (10 ^ (0.1 * D_L_80_E_N) - 1) * Me.P_N) / (100 + 8.23 * Me.P_N))


            Dim DL_SCS As Double = 0
            ' Gradient surcharge only for magnitudes above 5. Example: 8 or -8 gives 0.6·8 − 3 = 1.8 dB.
            ' Magnitudes of 5 or less add nothing.
            If Math.Abs(Me.SLOPE_VALUE) > 5 Then
                DL_SCS = 0.6 * Math.Abs(Me.SLOPE_VALUE) - 3
            End If

            ' Math.Round with one decimal uses .NET's default round-half-to-even. When M_D is 0
            ' the level is forced to 0, so surface and gradient terms alone never give a day
            ' level.
            If Me.M_D > 0 Then
                Me.LME_D = Math.Round(L_80_E_D_M + L_80_E_D_P + dstro_value + DL_SCS, 1)
            Else
                Me.LME_D = 0
            End If
            ' Night level, the same as day with the night terms. The gradient surcharge is shared
            ' by day and night.
            If Me.M_N > 0 Then
                Me.LME_N = Math.Round(L_80_E_N_M + L_80_E_D_P_N + dstro_value_N + DL_SCS, 1)
            Else
                Me.LME_N = 0
            End If

        End Sub

        ''' <summary>
        ''' Shared lookup of the surface correction for one speed, using the same speed bands and
        ''' overrides as CalcLmE. Unlike CalcLmE, types 0 and 1 both give 0 because no fixed DSTRO
        ''' value is passed in. A V of 0 or below skips the Select, and the function then returns
        ''' Double's default, 0. Example: type 8, road type 2 and 90 km/h gives −4.
        ''' </summary>
        Shared Function Get_DSTRO_Value(ByVal DSTRO_Type As Integer, ByVal Road_Type As Integer, ByVal V As Double) As Double
            If V > 0 Then
                Dim dstro_value As Double = 0
                Select Case DSTRO_Type
                    Case 0
                        dstro_value = 0
                    Case 1
                        dstro_value = 0
                    Case 2
                        If V >= 30 And V <= 35 Then
                            dstro_value = 1
                        End If
                        If V > 35 And V <= 45 Then
                            dstro_value = 1.5
                        End If

                        If V > 45 Then
                            dstro_value = 2
                        End If
                    Case 3
                        If V >= 30 And V <= 35 Then
                            dstro_value = 2
                        End If
                        If V > 35 And V <= 45 Then
                            dstro_value = 2.5
                        End If

                        If V > 45 Then
                            dstro_value = 3
                        End If
                    Case 4
                        If V >= 30 And V <= 35 Then
                            dstro_value = 3
                        End If
                        If V > 35 And V <= 45 Then
                            dstro_value = 4.5
                        End If

                        If V > 45 Then
                            dstro_value = 6
                        End If
                    Case 5
                        If V >= 30 And V <= 35 Then
                            dstro_value = 1
                        End If
                        If V > 35 And V <= 45 Then
                            dstro_value = 1.5
                        End If

                        If V > 45 Then
                            dstro_value = 2
                        End If

                        ' This is the last test for type 5, so above 60 km/h on road types other
                        ' than 4 it replaces the band value of 2 with 1.
                        If Road_Type <> 4 And V > 60 Then
                            dstro_value = 1
                        End If

                    Case 6
                        If V >= 30 And V <= 35 Then
                            dstro_value = 1
                        End If
                        If V > 35 And V <= 45 Then
                            dstro_value = 1.5
                        End If

                        If V > 45 Then
                            dstro_value = 2
                        End If

                        If Road_Type <> 4 And V > 60 Then
                            dstro_value = -2
                        End If
                    Case 7
                        If V <= 60 Then
                            dstro_value = 0
                        End If

                        If Road_Type <> 4 And V > 60 Then
                            dstro_value = -2
                        End If
                    Case 8
                        If V <= 60 Then
                            dstro_value = 0
                        End If

                        If Road_Type <> 4 And V > 60 Then
                            dstro_value = -4
                        End If
                    Case 9
                        If V <= 60 Then
                            dstro_value = 0
                        End If
                        If Road_Type <> 4 And V > 60 Then ''FGSV  140 Zeile 6 nach 5 
                            dstro_value = -5
                        End If
                End Select
                Return dstro_value
            End If

        End Function


        ''' <summary>
        ''' Gives a readable name for surface codes 1 to 9, the same codes used as DSTRO_Type.
        ''' German gives the long description and English a short one. An unknown code or language
        ''' gives a single space rather than an empty string.
        ''' </summary>
        Public Shared ReadOnly Property Get_HilfText_Straßenoberfläche(ByVal Straßenoberfläche As Integer, ByVal Sprache As Sprachen) As String
            Get
                Select Case Sprache
                    Case Sprachen.deutsch
                        Select Case Straßenoberfläche
                            Case 1
                                Return "nicht geriffelter Gußasphalt, Asphaltbetone oder Splittmastixasphalte"
                            Case 2
                                Return "Betone oder geriffelte Gußasphalte"
                            Case 3
                                Return "Pflaster mit ebener Oberfläche"
                            Case 4
                                Return "sonstige Pflaster"
                            Case 5
                                Return "Betone nach ZTV Beton 78  mit Stahlbesenstrich mit Längsglätter"
                            Case 6
                                Return "Betone nach ZTV Beton 78  ohne Stahlbesenstrich mit Längsglätter und Längstexturierung mit einem Jutetuch"
                            Case 7
                                Return "Asphaltbetone <= 0/11 und Splittmastixasphalte 0/8 und 0/11 ohne Absplittung"
                            Case 8
                                Return "offenporige Asphaltdeckschichten, mit Kornaufbau 0/11, die im Neuzustand einen Hohlraumgehalt >= 15% aufweisen"
                            Case 9
                                Return "offenporige Asphaltdeckschichten, mit Kornaufbau 0/8, die im Neuzustand einen Hohlraumgehalt >= 15% aufweisen"
                            Case Else
                                Return " "
                        End Select
                    Case Sprachen.english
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
        Partial Public Class VBUS_LmE

        ''' <summary>
        ''' Same input and output fields as RLS90_LmE, with the same meaning of EMI_Type modes and
        ''' speed fields.
        ''' </summary>
        Public EMI_Type As Integer
        Public SCS As Double
        Public SLOPE As Boolean
        Public SLOPE_VALUE As Double

        Public LME_D As Double
        Public LME_E As Double
        Public LME_N As Double

        Public ROAD_TYPE As Integer
        Public DTV As Double

        Public M_D As Double
        Public M_E As Double
        Public M_N As Double

        Public P_D As Double
        Public P_E As Double
        Public P_N As Double
        Public V_PKW_D As Double
        Public V_LKW_D As Double
        Public V_PKW_N As Double
        Public V_LKW_N As Double

        Public DSTRO As Double
        Public DSTRO_Type As Integer
        Public DREFL As Double

        ''' <summary>
        ''' Shape and output column names, kept only when the shape constructor is used.
        ''' </summary>
        Private shp As TGIS_Shape
        Private shp_LME_D As String
        Private shp_LME_E As String
        Private shp_LME_N As String


        Sub New()

        End Sub

        ''' <summary>
        ''' Sets traffic inputs directly. EMI_Type stays 0, and the Double road type is narrowed
        ''' into the Integer field.
        ''' </summary>
        Sub New(ByVal _DTV As Double, ByVal _SCS As Double, ByVal _ROAD_TYPE As Double,
                ByVal _V_PKW_D As Double, ByVal _V_LKW_D As Double, ByVal _V_PKW_N As Double, ByVal _V_LKW_N As Double)
            Me.DTV = _DTV
            Me.SCS = _SCS
            Me.ROAD_TYPE = _ROAD_TYPE
            Me.V_PKW_D = _V_PKW_D
            Me.V_LKW_D = _V_LKW_D
            Me.V_PKW_N = _V_PKW_N
            Me.V_LKW_N = _V_LKW_N
        End Sub

        ''' <summary>
        ''' Reads the same keys as the RLS90_LmE shape constructor, with two differences.
        ''' SLOPE_VALUE is not read, so it stays 0 unless it is assigned directly. DSTRO_TYPE is
        ''' converted with ToInt32. Conversion failures are not caught here.
        ''' </summary>
        Sub New(ByVal Shape As TGIS_Shape, ByVal FeldZuordnung As Dictionary(Of String, dBFeld))
            Me.shp = Shape

            If FeldZuordnung.ContainsKey("LME_D") Then Me.shp_LME_D = FeldZuordnung.Item("LME_D").Feldname
            If FeldZuordnung.ContainsKey("LME_E") Then Me.shp_LME_E = FeldZuordnung.Item("LME_E").Feldname
            If FeldZuordnung.ContainsKey("LME_N") Then Me.shp_LME_N = FeldZuordnung.Item("LME_N").Feldname

            If FeldZuordnung.ContainsKey("EMI_TYPE") Then Me.EMI_Type = Convert.ToInt32(Shape.GetField(FeldZuordnung.Item("EMI_TYPE").Feldname))

            ' Mode 1 skips the physical inputs and reads only the finished levels below.
            If Me.EMI_Type <> 1 Then
                If FeldZuordnung.ContainsKey("SCS") Then Me.SCS = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("SCS").Feldname))
                If FeldZuordnung.ContainsKey("ROAD_TYPE") Then Me.ROAD_TYPE = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("ROAD_TYPE").Feldname))
                If FeldZuordnung.ContainsKey("V_PKW") Then Me.V_PKW_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("V_PKW").Feldname))
                If FeldZuordnung.ContainsKey("V_LKW") Then Me.V_LKW_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("V_LKW").Feldname))
                If FeldZuordnung.ContainsKey("V_PKW_N") Then Me.V_PKW_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("V_PKW_N").Feldname))
                If FeldZuordnung.ContainsKey("V_LKW_N") Then Me.V_LKW_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("V_LKW_N").Feldname))
                If FeldZuordnung.ContainsKey("DSTRO_TYPE") Then Me.DSTRO_Type = Convert.ToInt32(Shape.GetField(FeldZuordnung.Item("DSTRO_TYPE").Feldname))
                If FeldZuordnung.ContainsKey("DSTRO") Then Me.DSTRO = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("DSTRO").Feldname))
                If FeldZuordnung.ContainsKey("DREFL") Then Me.DREFL = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("DREFL").Feldname))
            End If
            ' Only the inputs of the chosen mode are read: levels for 1, DTV for 2, and hourly
            ' volumes and percentages for 3.
            Select Case Me.EMI_Type
                Case 1
                    If FeldZuordnung.ContainsKey("LME_D") Then Me.LME_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("LME_D").Feldname))
                    If FeldZuordnung.ContainsKey("LME_E") Then Me.LME_E = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("LME_E").Feldname))
                    If FeldZuordnung.ContainsKey("LME_N") Then Me.LME_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("LME_N").Feldname))
                Case 2
                    If FeldZuordnung.ContainsKey("DTV") Then Me.DTV = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("DTV").Feldname))
                Case 3
                    If FeldZuordnung.ContainsKey("M_D") Then Me.M_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("M_D").Feldname))
                    If FeldZuordnung.ContainsKey("M_E") Then Me.M_E = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("M_E").Feldname))
                    If FeldZuordnung.ContainsKey("M_N") Then Me.M_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("M_N").Feldname))
                    If FeldZuordnung.ContainsKey("P_D") Then Me.P_D = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("P_D").Feldname))
                    If FeldZuordnung.ContainsKey("P_E") Then Me.P_E = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("P_E").Feldname))
                    If FeldZuordnung.ContainsKey("P_N") Then Me.P_N = Convert.ToDouble(Shape.GetField(FeldZuordnung.Item("P_N").Feldname))

            End Select

        End Sub


    End Class

End Class
