''' <summary>
''' Schritt beim Digitalisieren mit der Maus (digitizePoint/Line/Polygon/Circle/...).
''' </summary>
Public Enum DigStatus
    Start
    MouseMove
    MouseUP
    Punkte_hinzufügen
    Ende
End Enum
