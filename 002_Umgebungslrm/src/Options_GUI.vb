''' <summary>
''' Options dialog that loads three user settings into its controls, writes them back and saves them
''' when OK is clicked, and leaves them unchanged on Cancel; only the scrollbar choice is applied
''' straight to the map control here.
''' </summary>
Public Class Options_GUI

    Private Sub Options_GUI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' German captions replace the designer texts only when Sprache is deutsch.
        If Sprache = Sprachen.deutsch Then
            Me.Text = "Optionen"
            chkB_Scrollbars.Text = "Scrollbalken Kartenfenster"
            chkB_FastDigitizing.Text = "Schnelle Digitalisierung"
        End If

        chkB_Scrollbars.Checked = My.Settings.Options_Map_Scrollbars
        chkB_FastDigitizing.Checked = My.Settings.Options_MAP_Fast_Digitizing
        TextBox1.Text = My.Settings.Tabellenformatvorlagen
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        My.Settings.Options_Map_Scrollbars = chkB_Scrollbars.Checked
        My.Settings.Options_MAP_Fast_Digitizing = chkB_FastDigitizing.Checked
        My.Settings.Tabellenformatvorlagen = TextBox1.Text
        ' Without Save the new values would last only for the current session.
        My.Settings.Save()

        If chkB_Scrollbars.Checked = True Then
            ' Both scrollbars are shown when checked, none otherwise.
            Form1.GIS.ScrollBars = ScrollBars.Both
        Else
            Form1.GIS.ScrollBars = ScrollBars.None
        End If

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Cancel writes nothing back.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
