''' <summary>
''' Eine benannte Ansicht des Projekts (SetupClass.ViewList).
''' </summary>
Public Class ViewClass
    Public Name As String = ""
    Public Extent As Extent_Struct
End Class
