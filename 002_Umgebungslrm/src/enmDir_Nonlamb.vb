''' <summary>
''' Wert des Feldes SOURCE_TYP einer Punktquelle, die nach dem Kosinusgesetz abstrahlt (Kreissektor vor einer Fläche).
''' </summary>
Public Enum enmDir_Nonlamb
    Cosin = 1
End Enum
