Imports System.Windows.Forms

Public Class GuiStartTests

    ''' <summary>
    ''' Starts the main window as the program does and reads its menu bar.
    ''' </summary>
    <Fact>
    Public Sub MainWindowOpensWithItsMenu()
        Dim Hauptfenster As Form = GuiTestHilfe.Hauptfenster()
        Dim Menues As List(Of String) = Hauptfenster.MainMenuStrip.Items.Cast(Of ToolStripItem).Select(Function(m) m.Text).ToList
        Hauptfenster.Close()

        Assert.Equal({"File", "Layer", "Edit", "View", "Calculation"}, Menues.Take(5))
    End Sub

End Class
