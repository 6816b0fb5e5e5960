Imports System.Reflection
Imports System.Windows.Forms

Public Class GuiStartTests

    ''' <summary>
    ''' Starts the main window as the program does (My.Application shows the default instance
    ''' My.Forms.Form1, whose Load runs the start-up) and reads its menu bar.
    ''' </summary>
    <Fact>
    Public Sub MainWindowOpensWithItsMenu()
        Dim MyProject As Type = GetType(Umgebungslärm.Form1).Assembly.GetType("Umgebungslärm.My.MyProject")
        Dim Formulare As Object = MyProject.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Dim Hauptfenster As Form = CType(Formulare.GetType.GetProperty("Form1").GetValue(Formulare), Form)
        Hauptfenster.Show()
        Application.DoEvents()
        Dim Menues As List(Of String) = Hauptfenster.MainMenuStrip.Items.Cast(Of ToolStripItem).Select(Function(m) m.Text).ToList
        Hauptfenster.Close()

        Assert.Equal({"File", "Layer", "Edit", "View", "Calculation"}, Menues.Take(5))
    End Sub

End Class
