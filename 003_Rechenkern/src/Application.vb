''' <summary>
''' The kernel as an application object; the GUI makes one when it opens a project.
''' </summary>
Public Class Application
End Class
