''' <summary>
''' Dialog that shows the stored quick-export setting; on Button1 it saves the value, runs Form1's
''' quick CSV export with it and closes.
''' </summary>
Public Class Export_Sources_to_csv

    Private Sub Export_Sources_to_csv_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.NumericUpDown1.Value = My.Settings.QuickExport_Settings
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        My.Settings.QuickExport_Settings = CInt(Int(NumericUpDown1.Value))
        My.Settings.Save()
        Form1.Export_CalTablesTo_CSV_quick(CType(NumericUpDown1.Value, Integer))
        Me.Close()
    End Sub

End Class
