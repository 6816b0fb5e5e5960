Imports org.mariuszgromada.math.mxparser
Imports Rechenkern.Mathematics.Calculus
Imports Rechenkern.Mathematics.Interpolation
Imports TatukGIS.NDK

Partial Public Class LmE_Berechnung


#Region "Enumerations"

    ''' <summary>
    ''' The 4 different kinds of roads
    ''' </summary>
    Public Enum RoadType
        ''' <summary>
        ''' Highway, Motorway
        ''' </summary>
        Motorway = 1
        ''' <summary>
        ''' National road
        ''' </summary>
        FederalRoad = 2
        ''' <summary>
        ''' Provincial road
        ''' </summary>
        OrdinaryRoad = 3
        Local = 4
    End Enum
    ''' <summary>
    ''' The members have no explicit values, so they are numbered from 0 in declaration order, and
    ''' reordering them changes their numeric values.
    ''' </summary>
    Public Enum TrafficFlow_NMPB
        ''' <summary>
        ''' The traffic is a continuous flow
        ''' </summary>
        Continuos_fluid
        ''' <summary>
        ''' The traffic is pulsed
        ''' </summary>
        Nondifferentiated_pulsed
        ''' <summary>
        ''' Speed limits 50 km/h (LW=LW1), 70 km/h, 90 km/h : 
        ''' separate evaluation of the two phases of acceleration and deceleration
        ''' </summary>
        Pulsed_Accelerated
        ''' <summary>
        ''' Speed limits 50 km/h (LW=LW1), 70 km/h, 90 km/h  : 
        ''' separate evaluation of the two phases of acceleration and deceleration
        ''' </summary>
        Pulsed_Decelerated
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so 0, the default of an unset variable, is not a member.
    ''' </summary>
    Public Enum EMI_Type_NMPB
        ''' <summary>
        ''' Direct input
        ''' </summary>
        Direkt = 1
        ''' <summary>
        ''' Directly countet data or MDTD values
        ''' </summary>
        Counts_MDTD = 2
        ''' <summary>
        ''' Exact counted data for flow regime is provided
        ''' </summary>
        ExactCountData = 3
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so 0, the default of an unset variable, is not a member.
    ''' </summary>
    Public Enum RoadGradient_NMPB
        ''' <summary>
        ''' Input in %
        ''' </summary>
        Input_percent = 1
        ''' <summary>
        ''' Slope of the road section increases along the direction of travel flow from point B to point A (in%)
        ''' </summary>
        autoVA = 2
        ''' <summary>
        ''' Slope of the road section decreases along the direction of travel flow from point B to point A (in%)
        ''' </summary>
        autoAV = 3
        ''' <summary>
        ''' Slope of the road section decreases along the direction of travel flow from point B to point A and back again (in%)
        ''' </summary>
        autoAA = 4
        ''' <summary>
        ''' Slope of the road section increases along the direction of travel flow from point B to point A and back again (in%)
        ''' </summary>
        autoVV = 5
    End Enum

    Public Enum DSTRO_NMPB

        ''' <summary>
        ''' Traffic lane (1997): 97% Highway
        ''' </summary>
        EnrobeBitume = 1
        ''' <summary>
        ''' Traffic lane (1997): 96% Highway
        ''' </summary>
        EnrobeDrainant = 2
        ''' <summary>
        ''' Traffic lane for HV (1997)
        ''' </summary>
        Chaussee_Cloutee = 3
        ''' <summary>
        ''' Concrete lane (1997)
        ''' </summary>
        Beton_lisse = 4
        ''' <summary>
        ''' Concrete lane with parallel ruts brushed or streaked (1997)
        ''' </summary>
        Beton_strie = 5
        ''' <summary>
        ''' Paved flow (1997)
        ''' </summary>
        Paves_en_ville = 6
        ''' <summary>
        ''' Porous Asphalt
        ''' </summary>
        EC_Porous_Surface = 7
        ''' <summary>
        ''' Dense Asphalt
        ''' </summary>
        EC_Smooth_Asphalt = 8
        ''' <summary>
        ''' Cemented concrete
        ''' </summary>
        EC_Cement_Concrete = 9
        ''' <summary>
        ''' Smooth Paving (10 mm/41 dB(A))
        ''' </summary>
        EC_Smooth_Text_Paving = 10
        ''' <summary>
        ''' Block paving (26 mm/59 dB(A))
        ''' </summary>
        EC_Rought_Paving = 11

    End Enum


#End Region


#Region "Interim (NMPB)"

    Partial Class NMPB_Interim
#End Region
        ''' <summary>
        ''' The members are numbered from 0 in declaration order: Down = 0, Up = 1, Flat = 2.
        ''' </summary>
        Public Enum Slope_2
            Down
            Up
            Flat
        End Enum


        ''' <summary>
        ''' Returns correction value (LW) depending on Pulsed traffic
        ''' </summary>
        Public Function Get_a_hv(ByVal T_Flow As TrafficFlow_NMPB, ByVal _Slope As NMPB_Interim.Slope_2, ByVal _V As Double) As Double

            ' Any speed no branch catches, such as NaN, and any flow value outside the enum reach
            ' End Function and return 0, the Double default.
            Select Case T_Flow

                ' Continuos_fluid, Nondifferentiated_pulsed and Pulsed_Accelerated share one
                ' identical table, so a change to one of them must be copied to the other two.
                Case TrafficFlow_NMPB.Continuos_fluid

                    ' Flat and Down share these bands, and each band includes its lower bound:
                    ' 50.9 km/h gives -10.3, 51 gives 0 and 70 gives 19.4.
                    If _Slope = NMPB_Interim.Slope_2.Flat Or _Slope = NMPB_Interim.Slope_2.Down Then
                        If _V < 51 Then
                            Return -10.3
                        ElseIf _V >= 51 And _V < 70 Then
                            Return 0
                        ElseIf _V >= 70 Then
                            Return 19.4
                        End If
                    End If
                    ' Uphill, the lowest band reaches up to 63 km/h, so 60 km/h gives -10.4 here
                    ' but 0 on a flat or falling road.
                    If _Slope = NMPB_Interim.Slope_2.Up Then
                        If _V < 63 Then
                            Return -10.4
                        ElseIf _V >= 63 And _V < 70 Then
                            Return 0
                        ElseIf _V >= 70 Then
                            Return 19.4
                        End If
                    End If


                Case TrafficFlow_NMPB.Nondifferentiated_pulsed
                    If _Slope = NMPB_Interim.Slope_2.Flat Or _Slope = NMPB_Interim.Slope_2.Down Then
                        If _V < 51 Then
                            Return -10.3
                        ElseIf _V >= 51 And _V < 70 Then
                            Return 0
                        ElseIf _V >= 70 Then
                            Return 19.4
                        End If
                    End If
                    If _Slope = NMPB_Interim.Slope_2.Up Then
                        If _V < 63 Then
                            Return -10.4
                        ElseIf _V >= 63 And _V < 70 Then
                            Return 0
                        ElseIf _V >= 70 Then
                            Return 19.4
                        End If
                    End If


                Case TrafficFlow_NMPB.Pulsed_Accelerated
                    If _Slope = NMPB_Interim.Slope_2.Flat Or _Slope = NMPB_Interim.Slope_2.Down Then
                        If _V < 51 Then
                            Return -10.3
                        ElseIf _V >= 51 And _V < 70 Then
                            Return 0
                        ElseIf _V >= 70 Then
                            Return 19.4
                        End If
                    End If
                    If _Slope = NMPB_Interim.Slope_2.Up Then
                        If _V < 63 Then
                            Return -10.4
                        ElseIf _V >= 63 And _V < 70 Then
                            Return 0
                        ElseIf _V >= 70 Then
                            Return 19.4
                        End If
                    End If


                ' Only this regime has a separate table for each slope, and only Down keeps the
                ' shared bands.
                Case TrafficFlow_NMPB.Pulsed_Decelerated
                    ' Two bands split at 65 km/h: 64.9 gives 3.9 and 65 gives 41.7.
                    If _Slope = NMPB_Interim.Slope_2.Flat Then
                        If _V < 65 Then
                            Return 3.9
                        ElseIf _V >= 65 Then
                            Return 41.7
                        End If
                    End If
                    ' Uphill below 65 km/h, the result is 0 rather than a negative value.
                    If _Slope = NMPB_Interim.Slope_2.Up Then
                        If _V < 65 Then
                            Return 0
                        ElseIf _V >= 65 Then
                            Return 25.7
                        End If
                    End If
                    If _Slope = NMPB_Interim.Slope_2.Down Then
                        If _V < 51 Then
                            Return -10.3
                        ElseIf _V >= 51 And _V < 70 Then
                            Return 0
                        ElseIf _V >= 70 Then
                            Return 19.4
                        End If
                    End If

            End Select

        End Function

    End Class


End Class
