''' <summary>
''' Sonstige Projekteinstellungen (SetupClass.Misc).
''' </summary>
Public Class Misc_Setup
    Public Alternativ_Path_to_Pictures As String = ""
    Public Center_Point As PointD
End Class
