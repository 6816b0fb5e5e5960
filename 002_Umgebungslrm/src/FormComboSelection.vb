''' <summary>
''' Up to three lists to choose from (sorting, group) and two sort directions. initCom1 starts a
''' new choice and hides the second and third list until initCom2 / initCom3 fill them.
''' </summary>
Public Class FormComboSelection

    Public Sub initCom1(Of T)(ByVal Liste As List(Of T), ByVal Beschriftung As String)
        FillCombo(ComboBox1, Label1, Liste, Beschriftung)
        ComboBox2.Visible = False
        Label2.Visible = False
        ComboBox2.Items.Clear()
        ComboBox3.Visible = False
        Label3.Visible = False
        ComboBox3.Items.Clear()
    End Sub

    Public Sub initCom2(Of T)(ByVal Liste As List(Of T), ByVal Beschriftung As String)
        FillCombo(ComboBox2, Label2, Liste, Beschriftung)
    End Sub

    Public Sub initCom3(Of T)(ByVal Liste As List(Of T), ByVal Beschriftung As String)
        FillCombo(ComboBox3, Label3, Liste, Beschriftung)
    End Sub

    Private Sub FillCombo(Of T)(ByVal Combo As ComboBox, ByVal Beschriftung_Label As Label, ByVal Liste As List(Of T), ByVal Beschriftung As String)
        Beschriftung_Label.Text = Beschriftung
        Beschriftung_Label.Visible = True
        Combo.Visible = True
        Combo.Items.Clear()
        If Not IsNothing(Liste) Then
            For Each Eintrag As T In Liste
                Combo.Items.Add(Eintrag)
            Next
        End If
        If Combo.Items.Count > 0 Then Combo.SelectedIndex = 0
    End Sub

End Class
