''' <summary>
''' Lists the clients that can run calculations. The kernel runs inside this program
''' (BerechnungsInfo), so the one client is this computer with its processors.
''' </summary>
Public Class Calculation

    Private Sub Calculation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Sprache = Sprachen.english Then Me.Text = "Available clients"
        DataGridView1.Columns.Clear()
        DataGridView1.Columns.Add("Client", "Client")
        DataGridView1.Columns.Add("Prozessoren", "Prozessoren")
        DataGridView1.Columns.Add("Status", "Status")
        DataGridView1.Rows.Add(Environment.MachineName, Environment.ProcessorCount, "bereit")
    End Sub

End Class
