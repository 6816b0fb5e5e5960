''' <summary>
''' Ein beim SAOS-Import gelesenes Spektrum: neue UID und die Felder der Zeile.
''' </summary>
Public Class Spek_Help
    Public UID As String
    Public Values() As String

    Public Sub New(ByVal _UID As String, ByVal _Values() As String)
        UID = _UID
        Values = _Values
    End Sub
End Class
