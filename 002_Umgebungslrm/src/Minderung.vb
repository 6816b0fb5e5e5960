' A Windows Forms dialog for editing per-row SR values and replacement spectrum IDs over a table
' loaded from the project's `_Res.xml` results file, and for writing those edits back to shapes on
' TatukGIS layers. The `Minderungsoptimierung` instance holds the table, the per-IP sums, the
' targets and the `Einhaltung` flags. The form binds that table to `DataGridView1` and keeps a
' two-row summary of targets and sums in `DataGridView2`. `Button1` must run first: it opens and
' binds the table, so the row handlers, `Button3`, `Button4`, `Button5` and `Button6` depend on
' it. The `initTable` flag mutes the grid event handlers while the grids are being rebuilt.
Imports System
Imports TatukGIS.NDK
Imports TatukGIS.Utils
Imports System.Data.DataTable
Imports System.Xml.XPath

Public Class Minderung

    ''' <summary>
    ''' Set in `Minderung_Load`. `DataGridView2_CellValidated` checks it for `Nothing` because that
    ''' grid can validate cells before the object is usable.
    ''' </summary>
    Dim MinderOpt As Minderungsoptimierung

    ''' <summary>
    ''' Builds the results path as `&lt;results folder&gt;\&lt;project&gt;_Res.xml`, so folder `Res`
    ''' and project `P` give `Res\P_Res.xml`; `Button1_Click` rebuilds the same path for
    ''' `OpenTable`.
    ''' </summary>
    Private Sub Minderung_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim pfad As String
        pfad = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Res.xml"
        MinderOpt = New Minderungsoptimierung(pfad)

    End Sub

    ''' <summary>
    ''' Formats the bound table's columns, so it must run after `DataSource` is set. A column name
    ''' missing from the table makes `Columns(...)` return `Nothing` and the property access throw.
    ''' The five IP columns become read-only numbers with one decimal, right aligned.
    ''' </summary>
    Public Sub InitDGV(ByVal _AnzIPs As Integer)
        DataGridView1.SuspendLayout()
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.AllowUserToDeleteRows = False
        DataGridView1.Columns("uid").Visible = False
        DataGridView1.Columns("LAYER").Visible = False

        DataGridView1.Columns("NR").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView1.Columns("NAME").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

        ' The original spectrum stays fixed, and a replacement is entered through `SPECT_SR`
        ' instead.
        DataGridView1.Columns("SPECT_ID").ReadOnly = True

        DataGridView1.Columns("IP1").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView1.Columns("IP1").DefaultCellStyle.Format = "N1"
        DataGridView1.Columns("IP1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns("IP1").ReadOnly = True
        DataGridView1.Columns("IP2").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView1.Columns("IP2").DefaultCellStyle.Format = "N1"
        DataGridView1.Columns("IP2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns("IP2").ReadOnly = True
        DataGridView1.Columns("IP3").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView1.Columns("IP3").DefaultCellStyle.Format = "N1"
        DataGridView1.Columns("IP3").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns("IP3").ReadOnly = True
        DataGridView1.Columns("IP4").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView1.Columns("IP4").DefaultCellStyle.Format = "N1"
        DataGridView1.Columns("IP4").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns("IP4").ReadOnly = True
        DataGridView1.Columns("IP5").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView1.Columns("IP5").DefaultCellStyle.Format = "N1"
        DataGridView1.Columns("IP5").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView1.Columns("IP5").ReadOnly = True

        DataGridView1.ResumeLayout()
        DataGridView1.Update()
    End Sub

    ''' <summary>
    ''' Rebuilds the summary grid from scratch on every call: a comment column plus five IP columns,
    ''' with headers from `IP_List` and sums from a fresh `CalcSum`. Other handlers depend on its
    ''' row layout. Row 0 holds the user's targets and row 1 the computed totals.
    ''' </summary>
    Public Sub init_SumTabele()
        'Get colomn headers from IPs 
        DataGridView1.SuspendLayout()
        DataGridView2.Rows.Clear()
        DataGridView2.Columns.Clear()

        DataGridView2.Columns.Add("Kommentar", "")
        DataGridView2.Columns.Add("IP1", "")
        DataGridView2.Columns.Add("IP2", "")
        DataGridView2.Columns.Add("IP3", "")
        DataGridView2.Columns.Add("IP4", "")
        DataGridView2.Columns.Add("IP5", "")

        MinderOpt.CalcSum()

        'Set IP Name as column header
        If MinderOpt.IP_List.Count > 0 Then
            If MinderOpt.IP_List.Count >= 1 Then
                DataGridView2.Columns("IP1").HeaderText = MinderOpt.IP_List(0)
            End If
            If MinderOpt.IP_List.Count >= 2 Then
                DataGridView2.Columns("IP2").HeaderText = MinderOpt.IP_List(1)
            End If
            If MinderOpt.IP_List.Count >= 3 Then
                DataGridView2.Columns("IP3").HeaderText = MinderOpt.IP_List(2)
            End If
            If MinderOpt.IP_List.Count >= 4 Then
                DataGridView2.Columns("IP4").HeaderText = MinderOpt.IP_List(3)
            End If
            If MinderOpt.IP_List.Count >= 5 Then
                DataGridView2.Columns("IP5").HeaderText = MinderOpt.IP_List(4)
            End If

        End If
        DataGridView2.BackgroundColor = Me.BackColor

        ' Row order is fixed here: index 0 is the target row read by `Button5_Click` and
        ' `DataGridView2_CellValidated`, and index 1 is the total row rewritten by
        ' `DataGridView1_CellValidated`.
        DataGridView2.Rows.Add("Minderungsziel", "", "", "", "", "")
        DataGridView2.Rows.Add("Gesamtpegel", MinderOpt.IP1_sum, MinderOpt.IP2_sum, MinderOpt.IP3_sum, MinderOpt.IP4_sum, MinderOpt.IP5_sum)

        DataGridView2.AllowUserToAddRows = False
        DataGridView2.AllowUserToDeleteRows = False
        DataGridView2.RowHeadersVisible = False

        DataGridView2.Columns("Kommentar").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells

        DataGridView2.Columns("IP1").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView2.Columns("IP1").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns("IP1").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView2.Columns("IP2").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView2.Columns("IP2").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns("IP2").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView2.Columns("IP3").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView2.Columns("IP3").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns("IP3").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView2.Columns("IP4").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView2.Columns("IP4").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns("IP4").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        DataGridView2.Columns("IP5").AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
        DataGridView2.Columns("IP5").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns("IP5").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        DataGridView1.ResumeLayout()
    End Sub

    ''' <summary>
    ''' The order of steps matters. `UseDay` is set before `OpenTable` reads the file. The table is
    ''' bound before `InitDGV` formats its columns. Layer values are fetched before `init_SumTabele`
    ''' sums them. `initTable` stays `True` throughout, so `RowEnter` and `CellValidated` events
    ''' raised by the binding are ignored.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        initTable = True

        If CheckBox1.Checked Then
            MinderOpt.UseDay = 1
        Else
            MinderOpt.UseDay = 0
        End If
        MinderOpt.OpenTable(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Res.xml")
        DataGridView1.SuspendLayout()

        DataGridView1.DataSource = MinderOpt.table

        InitDGV(5)

        MinderOpt.Get_Values_from_Layer()

        init_SumTabele()


        DataGridView1.ResumeLayout()
        initTable = False
    End Sub

    ''' <summary>
    ''' `True` only while `Button1_Click` rebuilds the grids, and both `DataGridView1` handlers skip
    ''' their work while it is set.
    ''' </summary>
    Dim initTable As Boolean
    ''' <summary>
    ''' Index of the row last entered in `DataGridView1`. `Button3` and `Button4` act on this row,
    ''' and it is 0 until a row is entered.
    ''' </summary>
    Dim aktuelle_zeile As Integer

    ''' <summary>
    ''' Copies the entered row's `NAME`, `SR` and `SPECT_SR` into the editor controls. A negative
    ''' row index (header) is skipped. An `SR` outside the `NumericUpDown` range makes the `Value`
    ''' assignment throw `ArgumentOutOfRangeException`.
    ''' </summary>
    Private Sub DataGridView1_RowEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowEnter

        If Not initTable And e.RowIndex >= 0 Then
            aktuelle_zeile = e.RowIndex

            Label2.Text = CStr(DataGridView1.Item("NAME", e.RowIndex).Value)
            ' NumericUpDown1 only accepts 0 to 200, with one decimal place. An empty SR shows the
            ' lowest value.
            If Not IsDBNull(DataGridView1.Item("SR", e.RowIndex).Value) Then
                NumericUpDown1.Value = CDec(DataGridView1.Item("SR", e.RowIndex).Value)
            Else
                NumericUpDown1.Value = NumericUpDown1.Minimum
            End If
            If Not IsDBNull(DataGridView1.Item("SPECT_SR", e.RowIndex).Value) Then
                TextBox1.Text = CStr(DataGridView1.Item("SPECT_SR", e.RowIndex).Value)
            Else
                TextBox1.Text = ""
            End If

        End If
    End Sub


    ''' <summary>
    ''' Column index 7 is a fixed position, so reordering the table's columns changes which edit
    ''' triggers the spectrum lookup.
    ''' </summary>
    Private Sub DataGridView1_CellValidated(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValidated
        If Not initTable Then

            If e.ColumnIndex = 7 Then
                Dim sum_orig As Double = CDbl(DataGridView1.Item("SPECT_Sum", e.RowIndex).Value)

                Dim sum As Double
                Dim id As String
                ' When a replacement ID is present, its summed level is fetched from `Spek_dB` and
                ' stored in `SPECT_SR_Sum`. A null ID leaves the previous sum in place.
                If Not IsDBNull(DataGridView1.Item("SPECT_SR", e.RowIndex).Value) Then
                    id = CStr(DataGridView1.Item("SPECT_SR", e.RowIndex).Value)

                    sum = Spek_dB.GetSumFromHashlist(id)
                    DataGridView1.Item("SPECT_SR_Sum", e.RowIndex).Value = sum
                End If
            End If

            ' Runs after every validated cell in any column, not only column 7, so the totals in
            ' row 1 always reflect the current table.
            MinderOpt.CalcSum()

            DataGridView2.Item("IP1", 1).Value = MinderOpt.IP1_sum
            DataGridView2.Item("IP2", 1).Value = MinderOpt.IP2_sum
            DataGridView2.Item("IP3", 1).Value = MinderOpt.IP3_sum
            DataGridView2.Item("IP4", 1).Value = MinderOpt.IP4_sum
            DataGridView2.Item("IP5", 1).Value = MinderOpt.IP5_sum

            ' The colour goes on the column's default style, so the target cell and the total cell
            ' are both tinted: light green when the flag is set, light salmon otherwise.
            If MinderOpt.Einhaltung_IP1 Then
                DataGridView2.Columns("IP1").DefaultCellStyle.BackColor = Color.LightGreen
            Else
                DataGridView2.Columns("IP1").DefaultCellStyle.BackColor = Color.LightSalmon
            End If
            If MinderOpt.Einhaltung_IP2 Then
                DataGridView2.Columns("IP2").DefaultCellStyle.BackColor = Color.LightGreen
            Else
                DataGridView2.Columns("IP2").DefaultCellStyle.BackColor = Color.LightSalmon
            End If
            If MinderOpt.Einhaltung_IP3 Then
                DataGridView2.Columns("IP3").DefaultCellStyle.BackColor = Color.LightGreen
            Else
                DataGridView2.Columns("IP3").DefaultCellStyle.BackColor = Color.LightSalmon
            End If
            If MinderOpt.Einhaltung_IP4 Then
                DataGridView2.Columns("IP4").DefaultCellStyle.BackColor = Color.LightGreen
            Else
                DataGridView2.Columns("IP4").DefaultCellStyle.BackColor = Color.LightSalmon
            End If
            If MinderOpt.Einhaltung_IP5 Then
                DataGridView2.Columns("IP5").DefaultCellStyle.BackColor = Color.LightGreen
            Else
                DataGridView2.Columns("IP5").DefaultCellStyle.BackColor = Color.LightSalmon
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies the five targets from row 0 into `IPZielwert` slots 1 to 5, then calls `Wertigkeit`.
    ''' `CDbl` uses the current culture and throws on the empty string that row 0 starts with, so
    ''' all five targets must be filled first.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        MinderOpt.IPZielwert(1) = CDbl(DataGridView2.Item("IP1", 0).Value)
        MinderOpt.IPZielwert(2) = CDbl(DataGridView2.Item("IP2", 0).Value)
        MinderOpt.IPZielwert(3) = CDbl(DataGridView2.Item("IP3", 0).Value)
        MinderOpt.IPZielwert(4) = CDbl(DataGridView2.Item("IP4", 0).Value)
        MinderOpt.IPZielwert(5) = CDbl(DataGridView2.Item("IP5", 0).Value)

        MinderOpt.Wertigkeit()

    End Sub

    ''' <summary>
    ''' The spectrum dialog is preselected with the row's `SPECT_ID`, and a non-null `SPECT_SR`
    ''' overrides that choice. The ID picked in the dialog only reaches the grid when `Button4` is
    ''' pressed.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Suche SPECT_ID in Hashliste
        SpektrenForm.SelRow = Spek_dB.FindSpektrumByID(CStr(DataGridView1.Item("SPECT_ID", aktuelle_zeile).Value), "")
        If Not IsDBNull(DataGridView1.Item("SPECT_SR", aktuelle_zeile).Value) Then
            SpektrenForm.SelRow = Spek_dB.FindSpektrumByID(CStr(DataGridView1.Item("SPECT_SR", aktuelle_zeile).Value), "")
        End If
        SpektrenForm.ShowDialog()
        TextBox1.Text = SpektrenForm.Akt_Spekt_ID
    End Sub

    ''' <summary>
    ''' Writes the editor values into the current row. `SR` is always written here, and an empty
    ''' text box stores `""` rather than `DBNull`. `Button6` therefore counts that row as edited but
    ''' skips its spectrum field.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        DataGridView1.Item("SPECT_SR", aktuelle_zeile).Value = TextBox1.Text
        DataGridView1.Item("SR", aktuelle_zeile).Value = NumericUpDown1.Value

    End Sub


    ''' <summary>
    ''' Transfers every row whose `SR` or `SPECT_SR` is non-null to its shape. The layer is looked
    ''' up by the row's `LAYER` name and the shape by `ShpUID`. Each transferred or missing row adds
    ''' one line to `Minderung.log`, and one message after the loop reports any missing shapes.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim i As Integer
        Dim popUpMessage As String = ""

        Dim Pfad_log As String = ProjSetup.General.PathToResultsFolder & "\Minderung.log"
        ' The file is deleted first because every write below appends; each run therefore leaves a
        ' log of that run only.
        If My.Computer.FileSystem.FileExists(Pfad_log) Then
            My.Computer.FileSystem.DeleteFile(Pfad_log)
        End If
        My.Computer.FileSystem.WriteAllText(Pfad_log, "UID,Layer,Nr,Name,SR,from_SPECT_ID,to_SPECT_ID" & vbNewLine, True)

        Dim akt_LayerName As String
        Dim SR As Double

        For i = 0 To MinderOpt.table.Rows.Count - 1
            If Not IsDBNull(MinderOpt.table.Rows(i).Item("SR")) Or Not IsDBNull(MinderOpt.table.Rows(i).Item("SPECT_SR")) Then
                akt_LayerName = CStr(MinderOpt.table.Rows(i).Item("LAYER"))
                Dim uniqueID As String = CStr(MinderOpt.table.Rows(i).Item("uid"))
                Dim ShapeID As Integer = CInt(MinderOpt.table.Rows(i).Item("ShpUID"))

                Dim hasSR As Boolean = Not IsDBNull(MinderOpt.table.Rows(i).Item("SR"))
                ' `GetTableValue` turns `DBNull` into `Nothing`, and `CDbl(Nothing)` is 0. A row
                ' with only a new spectrum therefore logs `SR` as 0, but `hasSR` keeps that 0 out
                ' of the shape.
                SR = CDbl(GetTableValue(MinderOpt.table.Rows(i).Item("SR")))

                Dim nr As String = CStr(GetTableValue(MinderOpt.table.Rows(i).Item("NR")))
                Dim name As String = CStr(GetTableValue(MinderOpt.table.Rows(i).Item("Name")))
                Dim spect_id_old As String = CStr(GetTableValue(MinderOpt.table.Rows(i).Item("SPECT_ID")))

                Dim spect_id_new As String
                If Not IsDBNull(MinderOpt.table.Rows(i).Item("SPECT_SR")) Then
                    spect_id_new = CStr(MinderOpt.table.Rows(i).Item("SPECT_SR"))
                Else
                    spect_id_new = ""
                End If

                Dim L_Twee As New TatukGIS.NDK.TGIS_LayerSHP
                ' `Form1.GIS.Get` finds the layer by name. `CType` then throws if that layer is
                ' not a SHP layer.
                L_Twee = CType(Form1.GIS.Get(akt_LayerName), TatukGIS.NDK.TGIS_LayerSHP)


                Dim Shp_Twee As TatukGIS.NDK.TGIS_Shape
                Shp_Twee = (L_Twee.GetShape(ShapeID))
                If Not IsNothing(Shp_Twee) Then
                    ' `MakeEditable` returns the shape to modify, and the reference is replaced so
                    ' that `SetField` acts on that returned shape.
                    Shp_Twee = Shp_Twee.MakeEditable
                    If hasSR Then
                        ' `LayerV.LayerListe` maps the logical name `SR` to this layer's own
                        ' attribute name, so layers with different field names receive the same
                        ' value.
                        Dim attri_sr As String = LayerV.LayerListe(akt_LayerName)("SR")
                        Shp_Twee.SetField(attri_sr, SR)
                    End If

                    ' SR is written when the row holds one. The spectrum field is only overwritten
                    ' when a new ID is given.
                    If spect_id_new <> "" Then
                        Dim attri_spect_id As String = LayerV.LayerListe(akt_LayerName)("SPECT_ID")
                        Shp_Twee.SetField(attri_spect_id, spect_id_new)
                    End If

                    My.Computer.FileSystem.WriteAllText(Pfad_log, uniqueID & "," & akt_LayerName & "," & nr & "," & name & "," & SR.ToString & "," & spect_id_old & "," & spect_id_new & vbNewLine, True)

                Else
                    popUpMessage = "Nicht alle Minderungen konnten übertragen werden!"
                    ' A row whose shape is not found still gets a placeholder line, keeping one
                    ' log line per transferred row.
                    My.Computer.FileSystem.WriteAllText(Pfad_log, "-,,,,,," & vbNewLine, True)

                End If

            End If
        Next

        If popUpMessage <> "" Then
            MessageBox.Show(popUpMessage)
        End If

    End Sub

    ''' <summary>
    ''' Returns the value unchanged, or `Nothing` for `DBNull`. `CStr` then gives `Nothing`, which
    ''' concatenates as empty text in the log line, and `CDbl` gives 0.
    ''' </summary>
    Public Function GetTableValue(ByVal _dbVal As Object) As Object
        'Rückgabe eines numer. sowie string DB Wertes 
        If Not IsDBNull(_dbVal) Then
            Return _dbVal
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' `Val` reads the leading number with the invariant point as separator and does not depend on
    ''' culture. An unreadable or empty value such as `"abc"` or `""` gives 0 instead of throwing.
    ''' </summary>
    Private Function ZielWert(ByVal _val As Object) As Double
        Return Val(Replace(CStr(_val), ",", "."))
    End Function

    ''' <summary>
    ''' Only the five IP columns (indexes 1 to 5) update targets. The value is always read from row
    ''' 0 of the validated column, even when the validated cell is in the totals row. Leaving a
    ''' numeric total therefore re-reads that column's target, and an empty target sets it to 0.
    ''' </summary>
    Private Sub DataGridView2_CellValidated(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView2.CellValidated
        If Not IsNothing(MinderOpt) Then
            If IsNumeric(DataGridView2.Item(e.ColumnIndex, e.RowIndex).Value) Then
                Select Case e.ColumnIndex
                    Case 1
                        ' A decimal comma counts as a point, so "55,5" and "55.5" both give 55.5.
                        MinderOpt.ZWertIP1 = ZielWert(DataGridView2.Item(e.ColumnIndex, 0).Value)
                    Case 2
                        MinderOpt.ZWertIP2 = ZielWert(DataGridView2.Item(e.ColumnIndex, 0).Value)
                    Case 3
                        MinderOpt.ZWertIP3 = ZielWert(DataGridView2.Item(e.ColumnIndex, 0).Value)
                    Case 4
                        MinderOpt.ZWertIP4 = ZielWert(DataGridView2.Item(e.ColumnIndex, 0).Value)
                    Case 5
                        MinderOpt.ZWertIP5 = ZielWert(DataGridView2.Item(e.ColumnIndex, 0).Value)
                End Select
            End If

        End If
    End Sub

End Class
