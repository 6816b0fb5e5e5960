''' <summary>
''' Beurteilungszeitraum einer Einwirkzeit (Calc_Saos_Time).
''' </summary>
Public Enum Tageszeit
    Day
    Evening_RecreationTime
    Night
End Enum
