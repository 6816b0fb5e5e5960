' Edits a temporary copy of the project setup and either commits it or discards it when the form
' closes. Button2 runs ÜbernehmeC0 and _TempSetup.GetChangesInSetup before assigning the copy to
' Module1.ProjSetup, while Button1 closes without that assignment. The four raster bound boxes are
' normalized as focus leaves them.
Partial Public Class Setup
    Inherits System.Windows.Forms.Form

    Private Sub Button2_Click(sender As Object, e As System.EventArgs) Handles Button2.Click
        ÜbernehmeC0()
        _TempSetup.GetChangesInSetup()
        Module1.ProjSetup = _TempSetup ' set changes

        Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As System.EventArgs) Handles Button1.Click
        ' Module1.ProjSetup is left untouched, so edits made on the form are not committed.
        Close()
    End Sub
#Region "Validating" 

    Private Sub XMin_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles XMin.Validating
        ' A number is rounded to a whole value, so "12.7" becomes 13, and "2.5" becomes 2 because
        ' Math.Round rounds halves to even. Text that is not a number reverts to the committed
        ' ProjSetup value, not to _TempSetup. e.Cancel is never set, so focus always moves on.
        If IsNumeric(XMin.Text) Then
            XMin.Text = Math.Round(CDbl(XMin.Text), 0)
        Else
            XMin.Text = Module1.ProjSetup.Raster.XMin
        End If

        ' This runs after rounding or reverting, so "-3" ends up as 0.
        If Val(XMin.Text) < 0 Then XMin.Text = 0
    End Sub

    Private Sub XMax_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles XMax.Validating
        ' The same rules as XMin apply to XMax, YMin and YMax.
        If IsNumeric(XMax.Text) Then
            XMax.Text = Math.Round(CDbl(XMax.Text), 0)
        Else
            XMax.Text = Module1.ProjSetup.Raster.XMax
        End If

        If Val(XMax.Text) < 0 Then XMax.Text = 0
    End Sub

    Private Sub YMin_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles YMin.Validating
        If IsNumeric(YMin.Text) Then
            YMin.Text = Math.Round(CDbl(YMin.Text), 0)
        Else
            YMin.Text = Module1.ProjSetup.Raster.YMin
        End If

        If Val(YMin.Text) < 0 Then YMin.Text = 0
    End Sub

    Private Sub YMax_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles YMax.Validating
        If IsNumeric(YMax.Text) Then
            YMax.Text = Math.Round(CDbl(YMax.Text), 0)
        Else
            YMax.Text = Module1.ProjSetup.Raster.YMax
        End If

        If Val(YMax.Text) < 0 Then YMax.Text = 0
    End Sub

#End Region

End Class
