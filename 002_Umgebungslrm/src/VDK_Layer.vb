''' <summary>
''' Ein Kandidat der Verkehrsdaten-Zuordnung: Nummer (NO) der Kante, Abstand zum Straßenobjekt und zwei Zusatzwerte.
''' </summary>
Public Structure VDK_Layer
    Public NO As Double
    Public dist As Double
    Public ADDVAL1 As Double
    Public ADDVAL2 As Double
End Structure
