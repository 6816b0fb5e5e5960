''' <summary>
''' Table of the total levels per receiver of a single point calculation, read from the
''' _Results.xml file at PathTOResults (Gesammt_Erg_Class). A click on a row shows the receiver on
''' the map, a double click its single point table.
''' </summary>
Public Class Gesammt_Erg
    Inherits Form

    Public Event Sync_Sum_Table_with_2D(ByVal obj As Object, ByVal data As Shape_Data)
    Public Event Show_EPTable_Event(ByVal obj As Object, ByVal IPName As String)

    Public Enum Sprachen
        English = 0
        German = 1
    End Enum

    Public Structure Shape_Data
        Public UID As String
        Public LayerName As String
    End Structure

    Public PathTOResults As String
    Public Anzeigesprache As Sprachen
    ''' <summary>
    ''' The EU regulations know no Lde, so its column is hidden.
    ''' </summary>
    Public EU_Regulation As Boolean

    Private WithEvents DataGridView1 As New DataGridView
    Private _geladen As Boolean

    Public Sub New()
        Me.Text = "Results"
        Me.Size = New Size(800, 400)
        DataGridView1.Dock = DockStyle.Fill
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.ReadOnly = True
        DataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        Me.Controls.Add(DataGridView1)
    End Sub

    Private Sub Gesammt_Erg_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim deutsch As Boolean = (Anzeigesprache = Sprachen.German)
        Me.Text = If(deutsch, "Summenpegel", "Total levels")
        DataGridView1.Columns.Clear()
        DataGridView1.Columns.Add("IPName", If(deutsch, "Immissionsort", "Receiver"))
        For Each name As String In {"Ld", "Le", "Ln", "Lde", "Lden", "Z", "x", "y"}
            DataGridView1.Columns.Add(name, name)
        Next
        DataGridView1.Columns.Add("LayerName", "Layer")
        DataGridView1.Columns.Add("UID", "UID")
        DataGridView1.Columns("LayerName").Visible = False
        DataGridView1.Columns("UID").Visible = False
        If EU_Regulation Then DataGridView1.Columns("Lde").Visible = False
        _geladen = False
        If Not IO.File.Exists(PathTOResults) Then Return
        Dim summen As New Gesammt_Erg_Class
        summen.LoadXML(PathTOResults)
        For Each ip As IP_Gesammt_Erg In summen.IP_Liste
            DataGridView1.Rows.Add(ip.IP_Name, ip.Ld, ip.Le, ip.Ln, ip.Lde, ip.Lden, ip.Z, ip.x, ip.y, ip.LayerName, ip.UID)
        Next
        _geladen = True
    End Sub

    ''' <summary>
    ''' The table as shown, or Nothing when no result file was loaded.
    ''' </summary>
    Public Function GetSumTab() As DataGridView
        If _geladen Then Return DataGridView1
        Return Nothing
    End Function

    Private Sub DataGridView1_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If e.RowIndex < 0 Then Return
        Dim dat As New Shape_Data
        dat.LayerName = DataGridView1.Rows(e.RowIndex).Cells("LayerName").Value
        dat.UID = DataGridView1.Rows(e.RowIndex).Cells("UID").Value
        RaiseEvent Sync_Sum_Table_with_2D(Me, dat)
    End Sub

    Private Sub DataGridView1_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        If e.RowIndex < 0 Then Return
        RaiseEvent Show_EPTable_Event(Me, DataGridView1.Rows(e.RowIndex).Cells("IPName").Value)
    End Sub
End Class
