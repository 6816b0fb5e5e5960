''' <summary>
''' Keeps RKProzess entries in a public list that starts empty with each instance.
''' </summary>
Public Class RKVerwaltung
    Public RKProzesse As New List(Of RKProzess)
    Public Sub New()

    End Sub
    Public Sub DeleteProcess()

    End Sub
End Class
