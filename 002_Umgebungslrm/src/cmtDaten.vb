''' <summary>
''' Eine Kante des Verkehrsmodells mit ihren Knoten und Zusatzwerten (Verkehrsmodell_zuordnen).
''' </summary>
Public Class cmtDaten
    Public _NO As Integer
    Public _Fromnode As Integer
    Public _Tonode As Integer
    Public _FromnodeXY As String = ""
    Public _TonodeXY As String = ""
    Public _ADDVAL1 As Double
    Public _ADDVAL2 As Double
    Public _ADDVAL3 As Double
    Public _COUNBusse As Double
    Public _NUMLANES As Double
    Public _NAME As String
    Public _ShpUid As Integer
End Class
