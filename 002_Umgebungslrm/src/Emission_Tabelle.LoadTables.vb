' Keeps the emission-table form in step with the stored emission tables and their calculation
' results. Choosing a table in ToolStripComboBox1 first writes ETable back under the old name and
' then switches activTabName. LoadDataTable then rebuilds ETable by matching each stored source ID
' to a shape on the source layers. LoadResults and LoadSumResults read the matching per-receiver
' and summed result files. ShowErgTab joins the per-receiver result rows to the table's sources by
' UID to fill DataGridView2, whose columns come from init_ErgTab. ETable, activTabName and ErgTab
' are the state these steps share.
Imports System.Text
Imports TatukGIS.NDK

Partial Public Class Emission_Tabelle
    Inherits System.Windows.Forms.Form

#Region "Members"

    ''' <summary>
    ''' Backing table of the emission grid: LoadDataTable clears and refills it, and
    ''' Save_Actual_DataTable_to_Tables writes it back under activTabName.
    ''' </summary>
    Private ETable As DataTable
    ''' <summary>
    ''' Name of the table currently held in ETable; an empty string means none, which makes
    ''' Save_Actual_DataTable_to_Tables do nothing.
    ''' </summary>
    Private activTabName As String = ""
    Private Ignore_Event_Flag As Boolean
    Private Select_Shape_on_Form1 As Boolean
    ''' <summary>
    ''' Cleared on every LoadDataTable; nothing in this part adds to it.
    ''' </summary>
    Private UID_Hash_List As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Per-receiver results from LoadResults; it is Nothing when no file is loaded or loading
    ''' failed, and ShowErgTab then does nothing.
    ''' </summary>
    Private ErgTab As Rechenkern.EinzelPunktErg

    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents Cmb_IPs As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView

#End Region

#Region "Events"

    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        ' The combo's current item is already the active table, or none is selected (Mono raises
        ' this event when the selected item is removed), so there is nothing to save or reload.
        If IsNothing(ToolStripComboBox1.SelectedItem) OrElse activTabName = ToolStripComboBox1.SelectedItem.ToString Then Exit Sub
        ' Save_Actual_DataTable_to_Tables both stores ETable under the old name and switches
        ' activTabName to the newly selected item, so it must run before LoadDataTable, which then
        ' loads the new name.
        Save_Actual_DataTable_to_Tables()
        ' Held True only while the rows are rebuilt in bulk, and reset right after.
        Ignore_Event_Flag = True
        LoadDataTable(activTabName)
        Ignore_Event_Flag = False

        ' Result file names follow the table name: a table "Day" uses "Day.xml" and "Day_Sum.xml",
        ' and the paths below become results folder \ Project_Day.xml and Project_Day_Sum.xml.
        ProjSetup.General.ResultsTableName = activTabName & ".xml"
        ProjSetup.General.SumResultsTableName = activTabName & "_Sum.xml"

        Dim ResultPath As String
        ResultPath = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_" & ProjSetup.General.ResultsTableName
        LoadResults(ResultPath)
        ResultPath = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_" & ProjSetup.General.SumResultsTableName
        LoadSumResults(ResultPath)

    End Sub

    ''' <summary>
    ''' Rebuilds ETable for one stored table in two passes: first it maps each source shape's UID
    ''' field value to its GIS shape Uid, then it turns every stored entry into a grid row. A name
    ''' missing from the table list leaves ETable unchanged, and the grid is only refreshed.
    ''' </summary>
    Public Sub LoadDataTable(ByVal TabName As String)
        Dim GT_HighSpeed As New HighSpeedTimeGauge
        GT_HighSpeed.Start()
        If EmissionsTabellenListe.Tabellen.ContainsKey(TabName) Then

            ETable.Rows.Clear()
            Me.UID_Hash_List.Clear()
            Dim Tab_Line_Number As Integer = 0
            Dim Shape_UID As Integer = 0
            Dim List_Of_Layers As New List(Of String)
            Dim UID_Hash As New Dictionary(Of String, Integer)

            ' Only the layers this call returns are searched, so sources on any other layer count
            ' as not found.
            List_Of_Layers = LayerV.GetListofQuellenLayer(False)
            For Each Layer_Name As String In List_Of_Layers
                Dim UID_FieldName As String = LayerV.LayerListe(Layer_Name)("UID")
                ' A layer with no UID field configured cannot be matched and is skipped.
                If UID_FieldName = "" Then Continue For
                Dim Layer As TGIS_LayerVector = Form1.GIS.Get(Layer_Name)
                If IsNothing(Layer) Then Continue For
                ' A search over the layer's full extent with no filter visits every shape;
                ' FindNext returns Nothing after the last one, which ends the loop.
                Dim shp As TGIS_Shape = Layer.FindFirst(Layer.Extent, "", Nothing, "", True)
                Do Until IsNothing(shp)
                    Dim Key_in_Hash As String = shp.GetField(UID_FieldName)
                    ' The first shape with a given UID value wins; each later duplicate triggers
                    ' one message box and is not mapped, even if it lies on another layer.
                    If Not UID_Hash.ContainsKey(Key_in_Hash) Then
                        UID_Hash.Add(Key_in_Hash, shp.Uid)
                    Else
                        If Sprache = Sprachen.deutsch Then
                            MsgBox("Eine Quelle mit der gleichen UID ist bereits eingefügt worden! UID=" & Key_in_Hash, vbCritical)
                        Else
                            MsgBox("A source with the same UID has already been inserted! UID=" & Key_in_Hash, vbCritical)
                        End If
                    End If
                    shp = Layer.FindNext
                Loop
            Next

            For Each QID As EmissionsTabellen.QuellenID In EmissionsTabellenListe.Tabellen.Item(TabName)
                ' The lookup ignores QID.LayerName, since UID_Hash spans all source layers. For
                ' example, a stored "Q7" that was found as shape Uid 12 gives
                ' InsertShapeData(layer, 12, …), and an unknown "Q9" gives -1.
                If UID_Hash.ContainsKey(QID.Shp_UID) Then
                    Shape_UID = UID_Hash.Item(QID.Shp_UID)
                Else
                    Shape_UID = -1
                End If

                If Shape_UID > -1 Then
                    If Not InsertShapeData(QID.LayerName, Shape_UID, Tab_Line_Number, False, "") Then
                        Form1.Notify("Error insert Source!")
                    End If
                Else
                    Dim datarow As DataRow = ETable.NewRow
                    datarow.Item("Layer") = QID.LayerName
                    datarow.Item("UID") = QID.Shp_UID
                    datarow.Item("NR") = QID.Nr
                    datarow.Item("Kommentar") = QID.Kommentar
                    ETable.Rows.Add(datarow)
                End If

                ' Counts every stored entry, placeholders included, so it follows the row position
                ' in stored order.
                Tab_Line_Number += 1
            Next
        End If
        refresh_Table()
        GT_HighSpeed.Stop()
        DataGridView1.Focus()
    End Sub

    ''' <summary>
    ''' Stores ETable under the current name, then makes the combo's selected item the active table
    ''' and puts it in the window title. It needs a selected item in the combo. With no active table
    ''' it returns early and does not switch either.
    ''' </summary>
    Public Sub Save_Actual_DataTable_to_Tables()
        If activTabName = "" Then Exit Sub

        EmissionsTabellenListe.Init_Tabelle(activTabName, ETable)
        activTabName = ToolStripComboBox1.SelectedItem.ToString
        Me.Text = "Emission  - " & activTabName

    End Sub

    ''' <summary>
    ''' Deletes the selected table. Setting SelectedIndex to 0 fires the selection handler while
    ''' activTabName still holds the deleted name, so the now empty ETable is stored under that name
    ''' again. The Remove at the end therefore has to come after the reselection.
    ''' </summary>
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        If IsNothing(ToolStripComboBox1.SelectedItem) Then Exit Sub
        Dim delname As String = ToolStripComboBox1.SelectedItem.ToString
        Ignore_Event_Flag = True
        ETable.Rows.Clear()
        Ignore_Event_Flag = False
        ToolStripComboBox1.Items.Remove(ToolStripComboBox1.SelectedItem)
        ' When the last table is removed, no selection event switches the name, so activTabName is
        ' cleared by hand and later saves are skipped.
        If ToolStripComboBox1.Items.Count > 0 Then
            ToolStripComboBox1.SelectedIndex = 0
        Else
            activTabName = ""
        End If

        EmissionsTabellenListe.Tabellen.Remove(delname)

    End Sub

    ''' <summary>
    ''' Clears any column sort on the grid's data source, then redraws through the refresh button's
    ''' handler.
    ''' </summary>
    Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
        Dim D_View As DataTable
        D_View = DataGridView1.DataSource
        D_View.DefaultView.Sort = ""
        D_View.Dispose()
        ToolStripButton7.PerformClick()
    End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        refresh_Table()
    End Sub

    ''' <summary>
    ''' Copies the button's checked state into Select_Shape_on_Form1.
    ''' </summary>
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        If ToolStripButton8.Checked Then
            Select_Shape_on_Form1 = True
        Else
            Select_Shape_on_Form1 = False
        End If
    End Sub

    ''' <summary>
    ''' Returns True only if the file exists, loads and lists at least one receiver. It returns
    ''' False without changes when the project name or results folder is unset or the file is
    ''' missing.
    ''' </summary>
    Public Function LoadResults(ByVal Path As String) As Boolean
        Try

            If IsNothing(ProjSetup.General.ProjectName) Then Return False
            If IsNothing(ProjSetup.General.PathToResultsFolder) Then Return False
            If IO.File.Exists(Path) Then
                ' Makes NaN values format as "-" in the result grids.
                My.Application.Culture.NumberFormat.NaNSymbol = "-"
                ' A new object is created for each load, so results of the previous table never
                ' mix with the new file.
                ErgTab = New Rechenkern.EinzelPunktErg
                ErgTab.LoadResults(Path)
                Cmb_IPs.Items.Clear()
                For Each str As String In ErgTab.List_Off_IP_Names
                    Cmb_IPs.Items.Add(str)
                Next
                ' An empty receiver list makes this throw, and the Catch then drops the loaded
                ' results and returns False.
                Cmb_IPs.SelectedIndex = 0
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' On any failure, both the loaded results and the receiver grid are reset, so
            ' ShowErgTab sees no results.
            ErgTab = Nothing
            Cmb_IPs.Items.Clear()
            DataGridView2.Rows.Clear()
            Form1.Notify("Error loading results!")
            Return False
        End Try
    End Function

    Public Function LoadSumResults(ByVal Path As String) As Boolean
        Try
            ' Cleared before the file check, so a table with no sum file shows an empty sum grid
            ' and not the previous table's sums.
            DataGridView3.Rows.Clear()
            If My.Computer.FileSystem.FileExists(Path) Then
                Dim SummenTab As New Rechenkern.Gesammt_Erg_Class
                SummenTab.LoadXML(Path)

                DataGridView3.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
                For Each Imp_Pkt As Rechenkern.IP_Gesammt_Erg In SummenTab.IP_Liste
                    ' Values are added by position, so this order must match the columns defined
                    ' for DataGridView3: name, the five levels, Z, then x and y.
                    DataGridView3.Rows.Add(Imp_Pkt.IP_Name, Imp_Pkt.Ld, Imp_Pkt.Le, Imp_Pkt.Ln, Imp_Pkt.Lde, Imp_Pkt.Lden, Imp_Pkt.Z, Imp_Pkt.x, Imp_Pkt.y)
                Next


                '' Nun das Gridsetup laden
                ' Save Grid layout if not existant
                If Not IO.File.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Sum.xml") Then
                    ' On first use the current layout is written as the settings file. From then
                    ' on the load below restores whatever layout is stored there.
                    DataGridViewHelper.SaveConfiguration(DataGridView3, My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Sum.xml")
                End If
                DataGridViewHelper.LoadConfiguration(DataGridView3, My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Sum.xml")
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' Any error returns False and may leave the grid partly filled.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Defines the 28 columns of the per-receiver result grid. Their order must match the 28 slots
    ''' that ShowErgTab fills by index, from Nr at 0 to STATUS at 27.
    ''' </summary>
    Public Sub init_ErgTab()

        ' Cells can only change from code, so results shown here cannot be edited.
        DataGridView2.EditMode = DataGridViewEditMode.EditProgrammatically
        DataGridView2.Columns.Clear()
        DataGridView2.EnableHeadersVisualStyles = False
        DataGridView2.ColumnHeadersDefaultCellStyle.BackColor = Color.DarkGreen
        DataGridView2.ColumnHeadersDefaultCellStyle.ForeColor = Color.LightGray
        DataGridView2.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
        ' Header height is copied from the emission grid so the headers of both grids line up.
        DataGridView2.ColumnHeadersHeight = DataGridView1.ColumnHeadersHeight

        DataGridView2.Columns.Add("Nr", "Nr")
        DataGridView2.Columns("Nr").Width = 40
        ' Nr and Name are frozen so each row stays identifiable while scrolling through the many
        ' level columns.
        DataGridView2.Columns("Nr").Frozen = True
        DataGridView2.Columns.Add("Name", "Name")
        DataGridView2.Columns("Name").Width = 80
        DataGridView2.Columns("Name").Frozen = True
        DataGridView2.Columns.Add("Ld", "Ld")
        DataGridView2.Columns("Ld").Width = 35
        DataGridView2.Columns("Ld").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Le", "Le")
        DataGridView2.Columns("Le").Width = 35
        DataGridView2.Columns("Le").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Ln", "Ln")
        DataGridView2.Columns("Ln").Width = 35
        DataGridView2.Columns("Ln").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Lde", "Lde")
        DataGridView2.Columns("Lde").Width = 35
        DataGridView2.Columns("Lde").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Lden", "Lden")
        DataGridView2.Columns("Lden").Width = 35
        DataGridView2.Columns("Lden").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("D0", "D0")
        DataGridView2.Columns("D0").Width = 35
        DataGridView2.Columns.Add("ET_D", "Td")
        DataGridView2.Columns("ET_D").Width = 35
        DataGridView2.Columns("ET_D").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("ET_E", "Te")
        DataGridView2.Columns("ET_E").Width = 35
        DataGridView2.Columns("ET_E").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("ET_N", "Tn")
        DataGridView2.Columns("ET_N").Width = 35
        DataGridView2.Columns("ET_N").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("SR", "SR")
        DataGridView2.Columns("SR").Width = 35
        DataGridView2.Columns.Add("KT_KI", "KT+KI")
        DataGridView2.Columns("KT_KI").Width = 40
        DataGridView2.Columns.Add("Cmet_d", "Cmet-d")
        DataGridView2.Columns("Cmet_d").Width = 43
        DataGridView2.Columns("Cmet_d").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Cmet_e", "Cmet-e")
        DataGridView2.Columns("Cmet_e").Width = 43
        DataGridView2.Columns("Cmet_e").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Cmet_n", "Cmet-n")
        DataGridView2.Columns("Cmet_n").Width = 43
        DataGridView2.Columns("Cmet_n").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("dp", "dp")
        DataGridView2.Columns("dp").Width = 45
        DataGridView2.Columns("dp").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("DI", "DI")
        DataGridView2.Columns("DI").Width = 35
        DataGridView2.Columns("DI").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Abar", "Abar")
        DataGridView2.Columns("Abar").Width = 35
        DataGridView2.Columns("Abar").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Adiv", "Adiv")
        DataGridView2.Columns("Adiv").Width = 35
        DataGridView2.Columns("Adiv").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Aatm", "Aatm")
        DataGridView2.Columns("Aatm").Width = 35
        DataGridView2.Columns("Aatm").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Agr", "Agr")
        DataGridView2.Columns("Agr").Width = 35
        DataGridView2.Columns("Agr").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Ref_d", "Ref-d")
        DataGridView2.Columns("Ref_d").Width = 35
        DataGridView2.Columns("Ref_d").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Ref_n", "Ref-n")
        DataGridView2.Columns("Ref_n").Width = 35
        DataGridView2.Columns("Ref_n").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Lw_LmE_D", "Lw-d")
        DataGridView2.Columns("Lw_LmE_D").Width = 35
        DataGridView2.Columns("Lw_LmE_D").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Lw_LmE_E", "Lw-e")
        DataGridView2.Columns("Lw_LmE_E").Width = 35
        DataGridView2.Columns("Lw_LmE_E").DefaultCellStyle.Format = "N1"
        DataGridView2.Columns.Add("Lw_LmE_N", "Lw-n")
        DataGridView2.Columns("Lw_LmE_N").Width = 35
        DataGridView2.Columns("Lw_LmE_N").DefaultCellStyle.Format = "N1"

        DataGridView2.Columns.Add("STATUS", "Status")
        DataGridView2.Columns("STATUS").Width = 38

        Dim col As DataGridViewColumn
        ' Sorting is switched off so rows keep the stored table order in which ShowErgTab adds
        ' them.
        For Each col In DataGridView2.Columns
            col.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

    End Sub

    ''' <summary>
    ''' Fills DataGridView2 for the receiver chosen in Cmb_IPs: it selects that receiver's result
    ''' rows, indexes them by UID, then adds one grid row for each source of the selected table, in
    ''' stored order.
    ''' </summary>
    Public Sub ShowErgTab()
        If Not IsNothing(ErgTab) Then
            If IsNothing(ToolStripComboBox1.SelectedItem) Then Exit Sub
            'Remove The NaN flag, because of readtime calculation of the table
            My.Application.Culture.NumberFormat.NaNSymbol = "-"
            DataGridView2.Rows.Clear()
            Dim Filter As String
            Filter = ""
            ' Single quotes are doubled for the DataTable filter syntax, so a receiver named
            ' O'Neil becomes IPName = 'O''Neil'.
            Filter = "IPName = '" & Cmb_IPs.SelectedItem.ToString.Replace("'", "''") & "'"
            Me.TabPage2.Text = "IO: " & Cmb_IPs.SelectedItem.ToString
            Dim RowList() As DataRow = ErgTab.ds.Ergebnisse.Select(Filter, "")
            Dim max As Integer = RowList.Length - 1
            Dim str As String
            Dim Field_UID_ListeA As New Collections.Hashtable
            For i As Integer = 0 To max
                ' Rows with an empty UID are not indexed; a UID that appears twice for one
                ' receiver makes Hashtable.Add throw.
                If RowList(i).Item("UID") <> "" Then Field_UID_ListeA.Add(RowList(i).Item("UID"), i)
            Next
            str = ToolStripComboBox1.SelectedItem.ToString
            If EmissionsTabellenListe.Tabellen.ContainsKey(str) Then
                For Each QID As EmissionsTabellen.QuellenID In EmissionsTabellenListe.Tabellen.Item(str)
                    Dim row(27) As Object
                    ' A missing key yields Nothing, which converts to 0 here; the index is used
                    ' only after the ContainsKey check below.
                    Dim Tab_Line_Nr As Integer = Field_UID_ListeA.Item(QID.Shp_UID)
                    row(0) = QID.Nr
                    row(1) = QID.Kommentar
                    ' A source with no result for this receiver still gets a row, with only number
                    ' and comment filled and the other 26 cells left empty.
                    If Field_UID_ListeA.ContainsKey(QID.Shp_UID) Then
                        row(2) = RowList(Tab_Line_Nr).Item("Ld")
                        row(3) = RowList(Tab_Line_Nr).Item("Le")
                        row(4) = RowList(Tab_Line_Nr).Item("Ln")
                        row(5) = RowList(Tab_Line_Nr).Item("Lde")
                        row(6) = RowList(Tab_Line_Nr).Item("Lden")
                        row(7) = RowList(Tab_Line_Nr).Item("D0")
                        row(8) = RowList(Tab_Line_Nr).Item("ET_D")
                        row(9) = RowList(Tab_Line_Nr).Item("ET_E")
                        row(10) = RowList(Tab_Line_Nr).Item("ET_N")
                        row(11) = RowList(Tab_Line_Nr).Item("SR")
                        row(12) = RowList(Tab_Line_Nr).Item("KT_KI")
                        row(13) = RowList(Tab_Line_Nr).Item("CmetDay")
                        row(14) = RowList(Tab_Line_Nr).Item("CmetEvening")
                        row(15) = RowList(Tab_Line_Nr).Item("CmetNight")
                        row(16) = RowList(Tab_Line_Nr).Item("dp")
                        row(17) = RowList(Tab_Line_Nr).Item("DI")
                        row(18) = RowList(Tab_Line_Nr).Item("Abar")
                        row(19) = RowList(Tab_Line_Nr).Item("Adiv")
                        row(20) = RowList(Tab_Line_Nr).Item("Aatm")
                        row(21) = RowList(Tab_Line_Nr).Item("Agr")
                        row(22) = RowList(Tab_Line_Nr).Item("Refl_d")
                        row(23) = RowList(Tab_Line_Nr).Item("Refl")
                        row(24) = RowList(Tab_Line_Nr).Item("LwDay")
                        row(25) = RowList(Tab_Line_Nr).Item("LwEvening")
                        row(26) = RowList(Tab_Line_Nr).Item("LwNight")
                        row(27) = RowList(Tab_Line_Nr).Item("STATUS")
                    End If
                    DataGridView2.Rows.Add(row)
                Next
                Calc_ZS_GS_ErgTab2()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Joins the values with ";" using each number's current-culture text, e.g. {1.5, 2} gives
    ''' "1.5;2" where the decimal separator is a point. The final Remove drops the trailing
    ''' separator, so an empty array makes it throw.
    ''' </summary>
    Public Function ArrayToString(ByVal _array() As Double) As String
        Dim StrBuilder As New StringBuilder
        For Each number As Double In _array
            StrBuilder.Append(number.ToString)
            StrBuilder.Append(";")
        Next
        StrBuilder.Remove(StrBuilder.Length - 1, 1)
        Return StrBuilder.ToString
    End Function

    ''' <summary>
    ''' Same as above with a caller-chosen one-character delimiter.
    ''' </summary>
    Public Function ArrayToString(ByVal _array() As Double, ByVal _delemiter As Char) As String
        Dim StrBuilder As New StringBuilder
        For Each number As Double In _array
            StrBuilder.Append(number.ToString)
            StrBuilder.Append(_delemiter)
        Next
        StrBuilder.Remove(StrBuilder.Length - 1, 1)
        Return StrBuilder.ToString
    End Function

    ''' <summary>
    ''' Returns the field's text, or an empty string when the field value is Nothing.
    ''' </summary>
    Public Function GetShapeValue(ByVal FieldName As String, ByVal _shp As TGIS_Shape) As String
        If Not IsNothing(_shp.GetField(FieldName)) Then
            Return _shp.GetField(FieldName).ToString
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns "X Y" for point layers. For every other shape type it lists the vertices of part 0
    ''' only, as "X Y" pairs separated by commas, e.g. (1,2),(3,4) gives "1 2,3 4". All non-point
    ''' branches are identical.
    ''' </summary>
    Public Function CoordinatesToString(ByVal _shp As TGIS_Shape) As String
        Dim StrBuilder As New StringBuilder
        Select Case _shp.Layer.SupportedShapes

            Case TGIS_ShapeType.Point
                Return _shp.GetPoint(0, 0).X & " " & _shp.GetPoint(0, 0).Y

            Case TGIS_ShapeType.Arc
                For i As Integer = 0 To _shp.GetPartSize(0) - 1
                    StrBuilder.Append(_shp.GetPoint(0, i).X)
                    StrBuilder.Append(" ")
                    StrBuilder.Append(_shp.GetPoint(0, i).Y)
                    StrBuilder.Append(",")
                Next
            Case TGIS_ShapeType.Polygon
                For i As Integer = 0 To _shp.GetPartSize(0) - 1
                    StrBuilder.Append(_shp.GetPoint(0, i).X)
                    StrBuilder.Append(" ")
                    StrBuilder.Append(_shp.GetPoint(0, i).Y)
                    StrBuilder.Append(",")
                Next
            Case Else
                For i As Integer = 0 To _shp.GetPartSize(0) - 1
                    StrBuilder.Append(_shp.GetPoint(0, i).X)
                    StrBuilder.Append(" ")
                    StrBuilder.Append(_shp.GetPoint(0, i).Y)
                    StrBuilder.Append(",")
                Next
        End Select

        ' Drops the trailing comma; a non-point shape with no vertices in part 0 makes this throw.
        StrBuilder.Remove(StrBuilder.Length - 1, 1)
        Return StrBuilder.ToString

    End Function

    ''' <summary>
    ''' Re-checks one emission-grid row after its layer changes. For a valid source layer it reloads
    ''' the shape data by the UID typed in the row and marks the comment yellow when none is found.
    ''' For any other layer name it resets the row.
    ''' </summary>
    Public Sub check_row(ByVal _row As Integer)

        Dim Layer_Name As String = DataGridView1.Rows(_row).Cells("Layer").Value.ToString
        Dim Layer As TGIS_LayerVector
        Layer_Name = Layer_Name.Trim

        ' A blank or all-space layer name leaves the row as it is.
        If Layer_Name = "" Then Exit Sub
        Dim Shape_UID As String = ""

        If LayerV.Is_Valid_Quellen_Layer(Layer_Name) Then
            Layer = Form1.GIS.Get(Layer_Name)
            ' A valid source layer that is not loaded in the map also leaves the row unchanged.
            If IsNothing(Layer) Then Exit Sub
            Shape_UID = DataGridView1.Rows(_row).Cells("UID").Value.ToString
            If Not InsertShapeData(Layer_Name, -1, _row, True, Shape_UID) Then
                ETable.Rows(_row).Item("Kommentar") = "Source not found!"
                DataGridView1.Rows(_row).Cells("Kommentar").Style.BackColor = Color.Yellow
            End If

        Else
            ' Copies a fresh row's default values over the whole row. Shape_UID is still empty on
            ' this branch, so only the layer name survives and the UID cell is cleared.
            ETable.Rows.Item(_row).ItemArray = ETable.NewRow.ItemArray
            DataGridView1.Rows(_row).Cells("Layer").Value = Layer_Name
            DataGridView1.Rows(_row).Cells("UID").Value = Shape_UID
            set_Quellen_Style(_row, Objektarten.Nicht_Zugewiesen, StyleType.Quelle_nich_gueltig)
        End If

    End Sub


#End Region

End Class
