''' <summary>
''' Ein Knoten des Verkehrsmodells: Nummer und Koordinatentext "X=..;Y=..".
''' </summary>
Public Structure Node_Data
    Public NO As Integer
    Public XY As String
End Structure
