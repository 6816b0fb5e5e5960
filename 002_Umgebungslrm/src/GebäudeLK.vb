''' <summary>
''' Einstellungen der Gebäudelärmkarte (SetupClass.GebLK).
''' </summary>
Public Class GebäudeLK
    Public Abstand As Double
    Public Delta_l As Double
    Public Ein_IP_pro_Fassade As Boolean
    Public hEG As Double
    Public hOG As Double
    Public MinL As Double
    Public Stockwerke As Boolean
    ''' <summary>
    ''' Farbpalette and SavePath start as "" rather than Nothing, so a new instance already holds
    ''' usable empty strings.
    ''' </summary>
    Public Farbpalette As String = ""
    Public RundenAb As Single
    Public Runden As Boolean
    Public Addition As Double
    Public BalkenBreite As Single
    Public SavePath As String = ""
End Class
