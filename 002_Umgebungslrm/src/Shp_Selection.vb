''' <summary>
''' Ein gefundenes Objekt der Mehrfach-Layer-Auswahl: Layername und Shape-UID.
''' </summary>
Public Class Shp_Selection
    Public LayerName As String
    Public UID As Integer

    Public Sub New(ByVal _LayerName As String, ByVal _UID As Integer)
        LayerName = _LayerName
        UID = _UID
    End Sub
End Class
