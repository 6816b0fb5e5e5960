' Public fields only, no logic: an emission identifier, day and night sums, and per-height and
' total arrays.
Option Strict Off
Option Explicit On

Partial Public Class LmE_Berechnung
    Partial Public Class Schall03_12_Lw
        Public EMIS_ID As String


        'Ergebnisvriablen   
        Public Lw_D_Sum As Double
        Public Lw_N_Sum As Double


        ''' <summary>
        ''' These arrays start as Nothing, so callers must size them before writing elements.
        ''' </summary>
        Public Lw_T_Fz_0m() As Double
        Public Lw_T_Fz_4m() As Double
        Public Lw_T_Fz_5m() As Double

        Public Lw_T_Fz_ges() As Double
        Public Lw_N_Fz_ges() As Double

        'Kbü für Überplanung der Eisen-bahnbrücke


    End Class

End Class
