''' <summary>
''' Writes the visible map extent into an image file of the chosen size and resolution.
''' </summary>
Public Class ImageExport

    Private Dateiname As String

    Public Sub InitExport(ByVal Pfad As String)
        Dateiname = Pfad
        Label4.Text = System.IO.Path.GetFileName(Pfad)
        NumericUpDown1.Value = Math.Max(1, Math.Min(Form1.GIS.Width, CInt(NumericUpDown1.Maximum)))
        NumericUpDown2.Value = 0
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            Form1.GIS.ExportToImage(Dateiname, Form1.GIS.VisibleExtent, CInt(NumericUpDown1.Value), CInt(NumericUpDown2.Value), 100, 0, CInt(NumericUpDown3.Value))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
