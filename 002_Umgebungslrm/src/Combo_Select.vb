''' <summary>
''' Asks whether an import is limited to one of the project's saved views: ComboBox1 lists the
''' views, its empty first entry means no limit. After Init a caller shows the options it reads
''' (CheckBox1, CheckBox2, NumericUpDown1 with the grid / simplify choice of GroupBox1).
''' </summary>
Public Class Combo_Select

    Public Sub Init(ByVal Frage As String)
        Me.Text = "Auswahl"
        Label1.Text = Frage
        ComboBox1.Items.Clear()
        ComboBox1.Items.Add("")
        For Each ViewName As String In ProjSetup.ViewList.Keys
            ComboBox1.Items.Add(ViewName)
        Next
        ComboBox1.SelectedIndex = 0
        CheckBox1.Checked = False
        CheckBox1.Visible = False
        CheckBox2.Checked = False
        CheckBox2.Visible = False
        NumericUpDown1.Visible = False
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton3.Checked = False
        RadioButton4.Checked = False
    End Sub

    ''' <summary>
    ''' The grid / simplify choice belongs to the threshold, so it shows only when the caller shows
    ''' NumericUpDown1.
    ''' </summary>
    Private Sub Combo_Select_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        GroupBox1.Visible = NumericUpDown1.Visible
        Label2.Visible = NumericUpDown1.Visible
    End Sub

End Class
