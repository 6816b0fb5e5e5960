''' <summary>
''' Holds one licensable module: its name, on/off flag, number and licence status. The status enum
''' uses -1 for not unlockable, 0 for demo and 1 for full version, which matches the numeric
''' "Status" values in the licence XML.
''' </summary>
Public Class Modul
    Enum Status
        nicht_freischalten = -1
        Demo = 0
        Voll_Version = 1
    End Enum
    Public Name As String
    Public An As Boolean
    Public ModNr As Integer
    Public Modul_Status As Status
    Sub New()

    End Sub

    Sub New(ByVal _Name As String, ByVal _An As Boolean)
        Name = _Name
        An = _An
    End Sub

    Sub New(ByVal _Name As String, ByVal _An As Boolean, ByVal _ModNr As Integer, ByVal _ModStatus As Status)
        Name = _Name
        An = _An
        ModNr = _ModNr
        Modul_Status = _ModStatus
    End Sub


End Class
