''' <summary>
''' Art einer aus SAOS importierten Quelle; Err, solange keine Geometrie erkannt ist.
''' </summary>
Public Enum SAOS_Quellen_Art
    Err
    Punktquelle
    Linienquelle
    Flächenquelle
    SenkrechteFlächenquelle
End Enum
