''' <summary>
''' Wofür das Auswahlrechteck gerade aufgezogen wird (Form1.Auswahl).
''' </summary>
Public Structure AuswahlArt
    Public AuswahlR As Boolean
    Public RasterAuswahl As Boolean
    Public ViewAuswahl As Boolean
End Structure
