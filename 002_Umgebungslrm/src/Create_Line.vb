''' <summary>
''' Dialog whose button passes five numeric inputs to Form1.AddLinePolygon, then closes itself.
''' </summary>
Public Class Create_Line
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' NumericUpDown5 is passed third, ahead of NumericUpDown3 and NumericUpDown4.
        Form1.AddLinePolygon(NumericUpDown1.Value, NumericUpDown2.Value, NumericUpDown5.Value, NumericUpDown3.Value, NumericUpDown4.Value)
        Me.Close()
    End Sub
End Class
