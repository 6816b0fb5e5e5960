''' <summary>
''' Editor for the train classes of Schall 03 (1990) in Zug_dB.ZugBL: one row per train with its
''' ID (rail sections take all trains of one ID), correction DFz, disc-brake share p, length,
''' speed and counts for day, evening and night.
''' </summary>
Public Class Zug_Kategorie_Tabelle

    Public SelRow As Integer
    Private WithEvents bs As New BindingSource

    Private Sub Zug_Kategorie_Tabelle_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        If Sprache = Sprachen.english Then
            Me.Text = "Train Classes Schall 03"
            ToolStripButton1.Text = "Print"
            ToolStripButton2.Text = "Copy"
            ToolStripButton3.Text = "Add New Row"
        End If

        ' The grid edits Zug_dB.ZugBL directly through bs; new entries come from ToolStripButton3
        ' (Mono's grid fails on the new-entry row of a bound list).
        bs.DataSource = Zug_dB.ZugBL
        bs.AllowNew = True
        DataGridView1.DataSource = bs
        DataGridView1.Columns("Name").DisplayIndex = 0
        DataGridView1.Columns("ID").DisplayIndex = 1
        DataGridView1.Columns("TRC_CORR").DisplayIndex = 2
        DataGridView1.Columns("TRC_CORR").HeaderText = "DFz" & vbCrLf & "dB"
        DataGridView1.Columns("TRC_P").DisplayIndex = 3
        DataGridView1.Columns("TRC_P").HeaderText = "p" & vbCrLf & "%"
        DataGridView1.Columns("TRC_L").DisplayIndex = 4
        DataGridView1.Columns("TRC_L").HeaderText = "l/Zug" & vbCrLf & "m"
        DataGridView1.Columns("TRC_V").DisplayIndex = 5
        DataGridView1.Columns("TRC_V").HeaderText = "v" & vbCrLf & "km/h"
        DataGridView1.Columns("TRC_ND").DisplayIndex = 6
        DataGridView1.Columns("TRC_ND").HeaderText = "Zahl" & vbCrLf & "Tag"
        DataGridView1.Columns("TRC_NE").DisplayIndex = 7
        DataGridView1.Columns("TRC_NE").HeaderText = "Zahl" & vbCrLf & "Abend"
        DataGridView1.Columns("TRC_NN").DisplayIndex = 8
        DataGridView1.Columns("TRC_NN").HeaderText = "Zahl" & vbCrLf & "Nacht"
        DataGridView1.Columns("UID").Visible = False
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        DataGridView1.AllowUserToDeleteRows = True
    End Sub

    ''' <summary>
    ''' bs is no part of the form and would keep a closed form's grid on ZugBL; a row deleted there
    ''' later would fail in that grid.
    ''' </summary>
    Private Sub Zug_Kategorie_Tabelle_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        bs.DataSource = Nothing
    End Sub

    ''' <summary>
    ''' SelRow is applied when the binding context is set, so callers assign it before showing the
    ''' form to open on that row.
    ''' </summary>
    Private Sub Zug_Kategorie_BindingContextChanged(sender As Object, e As System.EventArgs) Handles Me.BindingContextChanged
        If SelRow >= 0 And SelRow < bs.Count Then bs.Position = SelRow
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        bs.EndEdit()
        Me.Close()
    End Sub

    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        PrintDGV.Print_DataGridView(DataGridView1)
    End Sub

    Private Sub ToolStripButton2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton2.Click
        Rechenkern.RKern.CopyDGVToClipboard(DataGridView1)
    End Sub

    Private Sub ToolStripButton3_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton3.Click
        bs.Add(New Zug)
    End Sub

    Private Sub DataGridView1_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        MsgBox(e.Exception.Message, MsgBoxStyle.Critical)
    End Sub

    Sub ExportDGVToCSV_only_SelectedRows(ByVal strExportFileName As String, Optional blnWriteColumnHeaderNames As Boolean = False, Optional strDelimiterType As String = ",")
        Rechenkern.RKern.ExportDGVToCSV_only_SelectedRows(strExportFileName, DataGridView1, blnWriteColumnHeaderNames, strDelimiterType)
    End Sub

End Class
