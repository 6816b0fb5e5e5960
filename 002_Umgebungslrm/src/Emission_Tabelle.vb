' Manages emission-table variants for a noise model: the active variant's source rows live in
' ETable, shown in DataGridView1, and a combo box lists every variant held in
' EmissionsTabellenListe.Tabellen. On load the form localizes its texts, enables one button by a
' module license check and adds an opacity spinner. If any variant exists, it also loads the
' result files, the first table and the per-user grid layouts. Grid edits keep UID_Hash_List,
' keyed by the hash of "layer;UID", in step with the rows, and entering a row can select the
' matching shape on Form1's map. Ignore_Event_Flag silences row validation and row-enter handling
' during deletes and drag-and-drop moves, and closing calls Save_Actual_DataTable_to_Tables.
Imports TatukGIS.NDK
Partial Public Class Emission_Tabelle
    Inherits System.Windows.Forms.Form

    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CsvExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GES_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GES_Pegel_D As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GES_Pegel_E As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GES_Pegel_N As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Lde As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Lden As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GES_Z As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Y As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' Opacity spinner hosted in ToolStrip1; its value is a percentage that the TextChanged handler
    ''' turns into Me.Opacity.
    ''' </summary>
    Private WithEvents num_up_down As ToolStripNumericUpDown

    Private Sub Emission_Tabelle_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs before the form closes so the grid's current table is handed back to the table
        ' collection; the close itself is never cancelled here.
        Save_Actual_DataTable_to_Tables()
    End Sub

    Private Sub Emission_Tabelle_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        If Sprache = Sprachen.deutsch Then
            Me.Text = "Varianten"
            TabPage3.Text = "Ergebnisse"
            TabPage4.Text = "Tab. Einstellungen"

            btn_duplicate.ToolTipText = "Dupliziere Variante"
            ToolStripButton1.ToolTipText = "Neue Variante"
            ToolStripButton5.ToolTipText = "Lösche Variante"

            SinglePointToolStripMenuItem.Text = "Einzelpunkt"
            GridToolStripMenuItem.Text = "Lärmkarte"
            VerticalGridToolStripMenuItem.Text = "Vertikale-Lärmkarte"
            BuildingNoiseMapToolStripMenuItem.Text = "Gebäude-Lärmkarte "

            ToolStripButton7.ToolTipText = "Tabelle Auffrischen"
            Btn_Print.ToolTipText = "Drucken"

            ExportToHtmlToolStripMenuItem.Text = "Export Html..."

            ToolStripLabel3.Text = "Deckkraft"

            ToolStripButton6.Text = "Sortierung ausschalten"
            ToolStripButton6.ToolTipText = "Sortierung ausschalten"

            InsertSelectedSourcesToolStripMenuItem.Text = "Ausgewählte Quellen einfügen."
            InsertAllSourcesFromActiveLayerToolStripMenuItem.Text = "Alle Quellen aus aktivem Layer einfügen."
            AddRowBeforeToolStripMenuItem.Text = "Zeile oberhalb einfügen."
            AddAfterToolStripMenuItem.Text = "Zeile unterhalb einfügen."
            DeleteToolStripMenuItem.Text = "Zeile löschen"

        End If

        Dim check_mod As Rechenkern.Modul_Validation = New Rechenkern.Modul_Validation("/MAPANDGIS")
        ' ToolStripButton9 is enabled only when the "Hauptlizenz" module reports Voll_Version.
        If check_mod.get_Modul_Status("Hauptlizenz") = Rechenkern.Modul.Status.Voll_Version Then
            ToolStripButton9.Enabled = True
        Else
            ToolStripButton9.Enabled = False
        End If

        'TextBox for Opacity
        num_up_down.NumericUpDown.Minimum = 30
        ' A range of 30 to 100 in steps of 5 matches the handler's 0.3 floor; starting at 100
        ' keeps the form fully opaque.
        num_up_down.NumericUpDown.Increment = 5
        num_up_down.NumericUpDown.Value = 100
        num_up_down.MergeIndex = 11
        ToolStrip1.Items.Add(num_up_down)

        ' Restores the view mode last chosen with ToolStripButton2 to 4, which store it in
        ' Actual_View_Mode.
        SetView(Actual_View_Mode)

        'Lade Emissionstabelle und setze Combobox
        If EmissionsTabellenListe.Tabellen.Count > 0 Then
            ' With an empty collection nothing in this block runs, so no results load and both
            ' grids keep their designer layout. Otherwise the combo is refilled with every table
            ' name in the dictionary's enumeration order, and the first becomes active.
            ToolStripComboBox1.Items.Clear()
            For Each Elem As KeyValuePair(Of String, List(Of EmissionsTabellen.QuellenID)) In EmissionsTabellenListe.Tabellen
                ToolStripComboBox1.Items.Add(Elem.Key)
            Next

            activTabName = ToolStripComboBox1.Items(0)
            ' Result file names come from the active table name: for a table "Var1" they are
            ' "Var1.xml" and "Var1_Sum.xml", read from the results folder prefixed with the
            ' project name and "_".
            ProjSetup.General.ResultsTableName = activTabName & ".xml"
            ProjSetup.General.SumResultsTableName = activTabName & "_Sum.xml"

            Dim filename As String = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_" & ProjSetup.General.ResultsTableName
            LoadResults(filename)

            filename = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_" & ProjSetup.General.SumResultsTableName
            LoadSumResults(filename)
            ' initTabelle runs before LoadDataTable fills the table, and init_ErgTab runs before
            ' ShowErgTab displays results.
            initTabelle()
            LoadDataTable(ToolStripComboBox1.Items(0))
            ToolStripComboBox1.SelectedIndex = 0
            init_ErgTab()
            ShowErgTab()

            'Load Table Setting
            If System.IO.File.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Emission.xml") = False Then DataGridViewHelper.SaveConfiguration(DataGridView1, My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Emission.xml")
            ' A missing settings file is first written from the current layout, so
            ' LoadConfiguration always finds a file; on first use the designer layout is kept.
            ' Each grid has its own file.
            DataGridViewHelper.LoadConfiguration(DataGridView1, My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Emission.xml")

            If System.IO.File.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Immission.xml") = False Then DataGridViewHelper.SaveConfiguration(DataGridView2, My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Immission.xml")
            DataGridViewHelper.LoadConfiguration(DataGridView2, My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Immission.xml")

        End If

    End Sub

    Private Sub num_up_down_ValueChanged(sender As Object, e As EventArgs) Handles num_up_down.TextChanged
        ' Divides the percentage by 100: a value of 75 gives 0.75. Anything at or below 0.3 is
        ' clamped to 0.3.
        Dim val As Double = Convert.ToDouble(num_up_down.NumericUpDown.Value / 100)
        If val > 0.3 Then
            Me.Opacity = val
        Else
            Me.Opacity = 0.3

        End If
    End Sub

    'Handles right-click on specific cell
    Private Sub DataGridView1_CellContextMenuStripNeeded(sender As Object, e As DataGridViewCellContextMenuStripNeededEventArgs) Handles DataGridView1.CellContextMenuStripNeeded
        ' Records the row that was right-clicked; a header cell gives -1.
        ContextMenu_RowIndex = e.RowIndex

    End Sub

    ''' <summary>
    ''' Captures the UID before an edit of column index 1 so CellEndEdit can tell whether it
    ''' changed; DBNull is stored as "".
    ''' </summary>
    Private Sub DataGridView1_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridView1.CellBeginEdit
        'Speichere UID
        If e.ColumnIndex = 1 Then

            If Not IsDBNull(DataGridView1("UID", e.RowIndex).Value) Then
                UID_vor_CellEdit = DataGridView1("UID", e.RowIndex).Value
            Else
                UID_vor_CellEdit = ""
            End If
        End If
    End Sub

    Private Sub DataGridView1_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit

        Select Case e.ColumnIndex

            ' UID_Hash_List is keyed by the Integer hash of "layer;UID", so a changed UID must
            ' move its key.
            Case DataGridView1.Columns("UID").Index
                'Wurde in UID-Spalte eine Zelle verändert muss der Schlüssel der UID_Hash_List angepasst werden.

                Dim currLayer As String = DataGridView1("Layer", e.RowIndex).Value
                Dim currUID As String = ""

                If Not IsDBNull(DataGridView1("UID", e.RowIndex).Value) Then
                    currUID = DataGridView1("UID", e.RowIndex).Value
                End If

                ' Nothing changed, so the existing key stays valid.
                If currUID = UID_vor_CellEdit Then Exit Sub

                ' The old key is dropped only if the new key is not already taken. For a duplicate
                ' UID the old key therefore remains.
                If UID_Hash_List.ContainsKey((currLayer & ";" & UID_vor_CellEdit).GetHashCode) And Not UID_Hash_List.ContainsKey((currLayer & ";" & currUID).GetHashCode) Then
                    UID_Hash_List.Remove((currLayer & ";" & UID_vor_CellEdit).GetHashCode)
                End If

                If Not IsDBNull(DataGridView1("UID", e.RowIndex).Value) Then
                    currUID = DataGridView1("UID", e.RowIndex).Value
                    ' Testen ob UID bereits im Hash_Table enthalten ist.
                    Dim CalcKey As String = currLayer & ";" & currUID
                    Dim Key As Integer = CalcKey.GetHashCode
                    ' A free key lets InsertShapeData take the row with the new UID. A taken key
                    ' clears the cell and notifies the user instead of creating a second entry for
                    ' the same layer and UID.
                    If Not UID_Hash_List.ContainsKey(Key) Then
                        InsertShapeData(currLayer, -1, e.RowIndex, False, currUID)
                    Else
                        DataGridView1("UID", e.RowIndex).Value = ""
                        Form1.Notify("Source already exists!")
                    End If
                End If
            Case DataGridView1.Columns("NR").Index
                ' Entering "ZS" or "GS" in any letter case switches the row's source style; any
                ' other value leaves the style unchanged.
                If Not IsDBNull(DataGridView1("NR", e.RowIndex).Value) Then
                    Dim CurrNR As String = ""
                    CurrNR = CStr(DataGridView1.Rows(e.RowIndex).Cells("NR").Value)

                    Select Case CurrNR.ToUpper
                        Case "ZS"
                            set_Quellen_Style(e.RowIndex, Objektarten.Nicht_Zugewiesen, StyleType.ZS)
                        Case "GS"
                            set_Quellen_Style(e.RowIndex, Objektarten.Nicht_Zugewiesen, StyleType.GS)
                    End Select

                End If

        End Select
    End Sub


    Private Sub AddRowBeforeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddRowBeforeToolStripMenuItem.Click
        ' mouseLocation is the last cell the pointer entered; -1 for a header means no insert. The
        ' new row is placed at that index, so it ends up above the row under the pointer.
        Dim rowIndex As Integer = mouseLocation.RowIndex
        If rowIndex > -1 Then
            Dim Rw As DataRow = ETable.NewRow
            For Each column In Rw.ItemArray
                column = " "
            Next
            ETable.Rows.InsertAt(Rw, rowIndex)
        End If
    End Sub

    Private Sub AddAfterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddAfterToolStripMenuItem.Click
        Dim rowIndex As Integer = mouseLocation.RowIndex
        If rowIndex > -1 Then
            Dim Rw As DataRow = ETable.NewRow
            For Each column In Rw.ItemArray
                column = " "
            Next
            ' Inserting at the next index puts the row below the pointer: pointer on row 3 gives a
            ' new row at 4.
            ETable.Rows.InsertAt(Rw, rowIndex + 1)
        End If
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim rowIndex As Integer = mouseLocation.RowIndex
        ' A grid selection takes precedence over the pointer row. Each deleted row first has its
        ' "layer;UID" key removed from UID_Hash_List so the UID can be reused. Ignore_Event_Flag
        ' keeps row validation and row-enter handling quiet during the bulk change.
        If DataGridView1.SelectedRows.Count > 0 Then
            Ignore_Event_Flag = True
            DataGridView1.SuspendLayout()
            For Each drv As DataGridViewRow In DataGridView1.SelectedRows
                ' Lösche Verweis auf Quelle aus UID_Hash_List
                Dim UID As String = drv.Cells("Layer").Value & ";" & drv.Cells("UID").Value

                UID_Hash_List.Remove(UID.GetHashCode())

                'Lösche Zeile aus Datatable
                ETable.Rows.RemoveAt(drv.Index)
            Next
            DataGridView1.ResumeLayout()
            Ignore_Event_Flag = False
        ElseIf rowIndex > -1 Then
            Dim UID As String = DataGridView1.Rows(rowIndex).Cells("Layer").Value & ";" & DataGridView1.Rows(rowIndex).Cells("UID").Value
            ' Lösche Verweis auf Quelle aus UID_Hash_List
            UID_Hash_List.Remove(UID.GetHashCode())
            'Lösche Zeile aus Datatable
            ETable.Rows.RemoveAt(rowIndex)
        End If

    End Sub

    Private Sub DataGridView1_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDoubleClick
        ' Opens the editor for the row's shape. Rows lacking a layer or UID in ETable are ignored,
        ' as is a layer that Form1.GIS does not know.
        If e.RowIndex > -1 Then
            If ETable.Rows(e.RowIndex).IsNull("Layer") Then Exit Sub
            If ETable.Rows(e.RowIndex).IsNull("UID") Then Exit Sub

            Dim QuellID As String
            Dim currLayer As String = DataGridView1.Rows(e.RowIndex).Cells("Layer").Value

            Dim aShape As TGIS_Shape
            Dim EmLayer As TGIS_LayerVector = Form1.GIS.Get(currLayer)
            If IsNothing(EmLayer) Then Exit Sub
            Dim currUID As String = DataGridView1.Rows(e.RowIndex).Cells("UID").Value
            ' The attribute field holding the UID is looked up per layer, so layers may name it
            ' differently.
            QuellID = LayerV.LayerListe(currLayer).GetFeldName("UID")

            ' Searches the layer's whole extent with a filter of the form "<field>='<uid>'",
            ' quoting the UID as text.
            aShape = EmLayer.FindFirst(EmLayer.Extent, QuellID & "='" & currUID & "'", Nothing, "", True)

            If IsNothing(aShape) Then
                MsgBox("Item not found!")
                Exit Sub
            End If

            Form1.ClearShpTab()
            Form1.Lbl_Sel_Shp_LayerName.Text = aShape.Layer.Name
            Form1.cmbShpId.Items.Add(aShape.Uid)
            Form1.cmbShpId.SelectedIndex = 0
            Form1.Show_Edit_Window(aShape.Layer.Name, aShape.Uid, True, True)

        End If

    End Sub

    Private Sub DataGridView1_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridView1.CellMouseEnter
        ' Tracks the cell under the pointer; the insert and delete menu items read their row from
        ' here.
        mouseLocation = e
    End Sub

    'Drag And Drop


    Private Sub DataGridView1_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles DataGridView1.DragEnter
        ' Drops are accepted only where the hit test finds no column, such as the row-header
        ' strip. Over a data cell the effect is left unset.
        Dim p As Point = DataGridView1.PointToClient(New Point(e.X, e.Y))
        Dim hti As DataGridView.HitTestInfo = DataGridView1.HitTest(p.X, p.Y)

        If hti.ColumnIndex >= 0 Then
            Return
        End If


        ' Only allow drop of correct format
        If e.Data.GetDataPresent(e.Data.GetFormats(True)(0)) Then
            e.Effect = e.AllowedEffect
        End If
    End Sub

    Private Sub DataGridView1_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles DataGridView1.DragOver
        ' Offers a move only while SourceRowIndex holds a valid source row.
        If SourceRowIndex >= 0 Then
            e.Effect = DragDropEffects.Move
        End If
    End Sub

    Private Sub DataGridView1_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles DataGridView1.DragDrop
        ' The target is the row under the drop point; drops outside any row or with no source row
        ' do nothing.
        Dim rowIndex As Integer = DataGridView1.HitTest(DataGridView1.PointToClient(New Point(e.X, e.Y)).X, DataGridView1.PointToClient(New Point(e.X, e.Y)).Y).RowIndex
        If SourceRowIndex = -1 Then Exit Sub
        If rowIndex < 0 Then Exit Sub


        ' Removing the source row shifts later rows up by one, so a downward move targets one
        ' index lower. Source 2 dropped on 5 is reinserted at 4, just above the original row 5. An
        ' upward move from 5 onto 2 inserts at 2. Either way the row lands above the target row.
        If rowIndex > SourceRowIndex Then
            rowIndex -= 1
        End If

        Ignore_Event_Flag = True

        ' The values are copied into a fresh row before the source row is removed, then the copy
        ' is inserted at the target.
        Dim newRow As DataRow = ETable.NewRow()
        newRow.ItemArray = ETable.Rows(SourceRowIndex).ItemArray

        ETable.Rows.RemoveAt(SourceRowIndex)
        ETable.Rows.InsertAt(newRow, rowIndex)
        Ignore_Event_Flag = False

        ' Validation is suppressed during the move, so the moved row is checked explicitly at its
        ' new position.
        check_row(rowIndex)

        DataGridView1.ClearSelection()

    End Sub

    Private Sub DataGridView1_RowValidating(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridView1.RowValidating
        ' Every row the user leaves is checked unless a bulk operation has set Ignore_Event_Flag.
        If Ignore_Event_Flag = False Then check_row(e.RowIndex)
    End Sub

    Private Sub DataGridView1_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles DataGridView1.MouseMove
        ' A drag is armed when dragBoxFromMouseDown is not Rectangle.Empty. It starts only once
        ' the pointer leaves that box, and it drags the row at rowIndexFromMouseDown as a move.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' A drag starts only while the left button is held and the pointer has left
            ' dragBoxFromMouseDown.
            If dragBoxFromMouseDown <> Rectangle.Empty And Not dragBoxFromMouseDown.Contains(e.X, e.Y) Then

                ' Start the drag-and-drop operation with the row.
                Dim dropEffect As DragDropEffects = DataGridView1.DoDragDrop(DataGridView1.Rows(rowIndexFromMouseDown), DragDropEffects.Move)

            End If
        End If
    End Sub

    Private Sub DataGridView1_RowPostPaint(sender As Object, e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint
        Using b As SolidBrush = New SolidBrush(DataGridView1.RowHeadersDefaultCellStyle.ForeColor)

            ' Draws one-based row numbers in the header, so row index 0 shows "1", offset 15 px
            ' right and 4 px down from the row's corner.
            e.Graphics.DrawString((e.RowIndex + 1).ToString(), DataGridView1.DefaultCellStyle.Font, b, e.RowBounds.Location.X + 15, e.RowBounds.Location.Y + 4)

        End Using

        ' The current layer icon is painted at the grid's top-left corner; RowEnter invalidates
        ' that area so the icon refreshes.
        If Not IsNothing(LayerImage) Then e.Graphics.DrawImage(LayerImage, 10, 10)

    End Sub

    Private Sub DataGridView1_RowEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowEnter
        ' Skipped while a bulk delete or move is in progress.
        If Ignore_Event_Flag Then Exit Sub
        ' When cursor enters a row, get the currLayer and set image
        If Not IsDBNull(DataGridView1.Rows(e.RowIndex).Cells("Layer").Value) Then
            Dim currLay As String = DataGridView1.Rows(e.RowIndex).Cells("Layer").Value

            If LayerV.Is_Valid_Quellen_Layer(currLay) Then

                ' The icon is picked from Form1.ImageList2 by the layer's Objektart value used as
                ' an index.
                LayerImage = Form1.ImageList2.Images(CInt(LayerV.LayerListe(currLay).Objektart))

                If Select_Shape_on_Form1 Then
                    Dim aLay As TGIS_LayerVector = Form1.GIS.Get(currLay)
                    ' ToString turns a DBNull UID into "", so rows without a UID skip the map
                    ' lookup.
                    Dim currUID As String = DataGridView1.Rows(e.RowIndex).Cells("UID").Value.ToString

                    If currUID <> "" Then
                        Dim QuellID As String = LayerV.LayerListe(currLay).GetFeldName("UID")
                        Dim aShape As TGIS_Shape = aLay.FindFirst(aLay.Extent, QuellID & " ='" & currUID & "'", Nothing, "", True)

                        If Not IsNothing(aShape) Then
                            ' Clears the layer's selection first so only this shape ends up
                            ' selected. The editable shape returned by MakeEditable is the one
                            ' marked selected.
                            aShape.Layer.DeselectAll()
                            aShape = aShape.MakeEditable()
                            aShape.IsSelected = True
                            Form1.ClearShpTab()
                            Form1.Lbl_Sel_Shp_LayerName.Text = currLay
                            Form1.cmbShpId.Items.Add(aShape.Uid)
                            Form1.cmbShpId.SelectedIndex = 0
                            Form1.SetInfo(currLay, aShape.Uid)
                            Form1.GIS.Update()
                        End If
                    End If
                End If
            Else
                LayerImage = Nothing
                ' Rows whose layer is not a valid source layer lose the icon and are made
                ' editable.
                DataGridView1.Rows(e.RowIndex).ReadOnly = False
            End If

        Else
            LayerImage = Nothing
        End If

        ' Repaints the top-left corner where RowPostPaint draws the icon.
        DataGridView1.Invalidate(New Rectangle(0, 0, DataGridView1.RowHeadersWidth, DataGridView1.ColumnHeadersHeight))

    End Sub

    ''' <summary>
    ''' Handling DataError with an empty body suppresses the grid's default error dialog; bad values
    ''' are silently rejected.
    ''' </summary>
    Private Sub DataGridView1_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError


    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        ' The three view buttons act as one radio group, and the chosen mode is stored so Load can
        ' restore it.
        Actual_View_Mode = ViewMode.Min
        SetView(ViewMode.Min)
        ToolStripButton2.CheckState = CheckState.Checked
        ToolStripButton3.CheckState = CheckState.Unchecked
        ToolStripButton4.CheckState = CheckState.Unchecked
    End Sub

    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        Actual_View_Mode = ViewMode.Half
        SetView(ViewMode.Half)
        ToolStripButton2.CheckState = CheckState.Unchecked
        ToolStripButton3.CheckState = CheckState.Checked
        ToolStripButton4.CheckState = CheckState.Unchecked
    End Sub

    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        Actual_View_Mode = ViewMode.Max
        SetView(ViewMode.Max)
        ToolStripButton2.CheckState = CheckState.Unchecked
        ToolStripButton3.CheckState = CheckState.Unchecked
        ToolStripButton4.CheckState = CheckState.Checked
    End Sub

    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click

        ' InputBox returns "" on cancel as well, so cancelling also shows the missing-name
        ' message. Existing names are refused so the collection's keys stay unique.
        Dim n_text As String = InputBox("Geben Sie den Namen der Tabelle ein:")
        If n_text = "" Then
            If Sprache = Sprachen.deutsch Then
                MsgBox("Bitte geben Sie eninen Namen ein.", MsgBoxStyle.Critical)
            Else
                MsgBox("Please enter new name.", MsgBoxStyle.Critical)
            End If

        Else

            If EmissionsTabellenListe.Tabellen.ContainsKey(n_text) Then
                MsgBox("Eine Tabelle mit diesem Namen existiert bereits!", MsgBoxStyle.Critical)
                Exit Sub
            End If
            InitNewTab(n_text)

        End If
    End Sub

    ''' <summary>
    ''' Adds and selects the name in the combo and sets it as active before initTabelle prepares
    ''' ETable. The name and table are then registered with EmissionsTabellenListe, and init_ErgTab
    ''' prepares the results view.
    ''' </summary>
    Public Sub InitNewTab(ByVal Name As String)
        ToolStripComboBox1.Items.Add(Name)
        ToolStripComboBox1.SelectedItem = Name
        activTabName = Name
        initTabelle()
        EmissionsTabellenListe.Init_Tabelle(Name, ETable)
        init_ErgTab()
    End Sub

End Class
