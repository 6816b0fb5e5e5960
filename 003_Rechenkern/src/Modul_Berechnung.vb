''' <summary>
''' Holds one module's path, name, identifiers, centre coordinates, angle and x/y offsets.
''' </summary>
Public Class Modul_Berechnung

    Public Modul_Path As String
    Public Modul_Name As String
    Public Modul_ID As String
    Public Modul_UID As String
    Public Modul_Center_X As Double
    Public Modul_Center_Y As Double
    Public Modul_Angle As Double

    Public _dx, _dy As Double

End Class
