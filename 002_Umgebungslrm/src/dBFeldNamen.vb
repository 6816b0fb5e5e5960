''' <summary>
''' Ein beim Kopieren von Objekten übertragenes Feld: Spaltenname im Quell- und im Ziel-Layer.
''' </summary>
Public Structure dBFeldNamen
    Public SourceFeldName As String
    Public DestFeldName As String
End Structure
