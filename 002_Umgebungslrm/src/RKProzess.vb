''' <summary>
''' Groups a process's number, id, main window handle and progress as public integer fields for
''' direct access.
''' </summary>
Public Class RKProzess
    Public Nr As Int32
    Public ProcessId As Int32
    Public MainWindowHandle As Int32
    Public Fortschritt As Int32
    Public Sub New()
    End Sub
    Public Sub Abbrechen()
    End Sub
    Public Sub SendMessageToRK(ByVal Message As String)
    End Sub
End Class
