' Edits a table of sound-reduction spectra, each made of a comment, eight octave-band values from
' 63 Hz to 8 kHz, a sum, measurement conditions and a UID. The records live in
' RSpek_dB.RSpektrenBL and reach DataGridView1 through the BindingSource bs. PictureBox1 draws a
' bar chart of the current row again after every row repaint and mouse move, and uses the pointer
' position to pick which band's value it prints. Rows come in by clipboard paste, menu add or
' insert, or semicolon CSV import, and go out by CSV or HTML export, printing or clipboard copy.
' Button2 keeps the edits and Button5 restores the undo copy; the search fields actSearchRow and
' actSearchCol are shared by the three search handlers, so next and previous carry on from the
' last hit.
Imports Rechenkern.RKern
Imports TatukGIS.NDK
Imports Umgebungslärm.SpektenToolbox

Public Class RSpektrenForm
    ''' <summary>
    ''' Last pointer position over PictureBox1 in its client pixels; only _mx is read, by the paint
    ''' handler, to pick which band the readout shows.
    ''' </summary>
    Public _mx As Single
    Public _my As Single
    ''' <summary>
    ''' When a caller sets this, Button2 writes the chosen row's comment and UID into QuellenEditor
    ''' before closing; both close buttons reset it.
    ''' </summary>
    Public CopyRowFlag As Boolean
    ''' <summary>
    ''' Row index that bs jumps to whenever the form's binding context changes.
    ''' </summary>
    Public SelRow As Integer
    Private Flag_Paste_Tabelle As Boolean                                         'Routine Interupt-Flag
    ''' <summary>
    ''' Number of cell assignments that threw during one PasteData run; it is reset at the start and
    ''' reported when above zero.
    ''' </summary>
    Private Tabelle_Fehler As Integer = 0                                         'Errorcounter
    ''' <summary>
    ''' Search cursor: the row and column where the next or previous search resumes, set to the cell
    ''' just past or before the last hit.
    ''' </summary>
    Private actSearchRow As Integer
    Private actSearchCol As Integer
    Private WithEvents bs As New BindingSource                                    'Bindingsource for the data grid view

#Region "SteuerElemente"
    ''' <summary>
    ''' Makes the row given in SelRow current whenever the binding context changes.
    ''' </summary>
    Private Sub SpektrenForm_BindingContextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BindingContextChanged
        bs.Position = SelRow
    End Sub

    ''' <summary>
    ''' The same AddingNew event is also handled by customersBindingSource_AddingNew, which supplies
    ''' the new object itself.
    ''' </summary>
    Private Sub BindingSrcAddNew(sender As Object, e As AddingNewEventArgs) Handles bs.AddingNew
        'Check if Datasource has been changed and readd the last new row if dataSource changed.
        If DataGridView1.Rows.Count = bs.Count Then
            bs.RemoveAt(bs.Count - 1)
        End If
    End Sub
#End Region 'SteuerElemente
    ''' <summary>
    ''' A form shown without dialog (Export tables to Word / HTML) is gone once closed, but Mono's grid stays
    ''' on the data base list and fails at its next deleted row (Delete row in the data base opened later).
    ''' </summary>
    Private Sub RSpektrenForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If Not Modal Then DataGridView1.DataSource = Nothing
    End Sub


    ''' <summary>
    ''' Undo is initialised first, so the undo store starts from the records as they were when the
    ''' form opened.
    ''' </summary>
    Private Sub RSpektrenForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Das Undo zu Beginn löschen
        RSpek_dB.Init_Undo()
        Me.Text = "Sound Reduction dBase"

        'Wenn kein Spektrum vorhanden dann mindestens 1 ins Detaset einfügen 
        If RSpek_dB.RSpektrenBL.Count < 1 Then
            ' Ensures the grid opens with at least one record to edit and draw.
            RSpek_dB.RSpektrenBL.AddNew()                                         'Eine neue Zeile hinzufügen
        End If
        bs.DataSource = RSpek_dB.RSpektrenBL                                      'DS mit BS verbinden
        ' AllowNew lets the grid offer its new-row line; rows created there raise bs.AddingNew.
        bs.AllowNew = True
        DataGridView1.DataSource = bs
        ' Columns are looked up by the bound property names, so they exist only once DataSource is
        ' set above. DisplayIndex changes only the on-screen order: Cells("name") lookups and the
        ' column Index range used in CellValidating still follow the bound order.
        DataGridView1.Columns("Kommentar").DisplayIndex = 0

        DataGridView1.Columns("S63").DisplayIndex = 1
        DataGridView1.Columns("S63").HeaderText = "63 (Hz)"
        DataGridView1.Columns("S63").Width = 40

        DataGridView1.Columns("S125").DisplayIndex = 2
        DataGridView1.Columns("S125").HeaderText = "125 (Hz)"
        DataGridView1.Columns("S125").Width = 40

        DataGridView1.Columns("S250").DisplayIndex = 3
        DataGridView1.Columns("S250").HeaderText = "250 (Hz)"
        DataGridView1.Columns("S250").Width = 40

        DataGridView1.Columns("S500").DisplayIndex = 4
        DataGridView1.Columns("S500").HeaderText = "500 (Hz)"
        DataGridView1.Columns("S500").Width = 40

        DataGridView1.Columns("S1000").DisplayIndex = 5
        DataGridView1.Columns("S1000").HeaderText = "1 (kHz)"
        DataGridView1.Columns("S1000").Width = 40

        DataGridView1.Columns("S2000").DisplayIndex = 6
        DataGridView1.Columns("S2000").HeaderText = "2 (kHz)"
        DataGridView1.Columns("S2000").Width = 40

        DataGridView1.Columns("S4000").DisplayIndex = 7
        DataGridView1.Columns("S4000").HeaderText = "4 (kHz)"
        DataGridView1.Columns("S4000").Width = 40

        DataGridView1.Columns("S8000").DisplayIndex = 8
        DataGridView1.Columns("S8000").HeaderText = "8 (kHz)"
        DataGridView1.Columns("S8000").Width = 40

        DataGridView1.Columns("Ges").DisplayIndex = 9
        DataGridView1.Columns("Ges").HeaderText = "Sum."
        DataGridView1.Columns("Ges").Width = 40

        DataGridView1.Columns("Messbedingungen").DisplayIndex = 10
        DataGridView1.Columns("Messbedingungen").HeaderText = "Measurement Conditions"
        DataGridView1.Columns("Messbedingungen").Width = 100

        DataGridView1.Columns("UID").DisplayIndex = 11
        DataGridView1.Columns("UID").HeaderText = "UID"
        DataGridView1.Columns("UID").Width = 40
        ' ReadOnly blocks only typing; PasteData and CreateNewUIDs still set UID values from code.
        DataGridView1.Columns("UID").ReadOnly = True

        DataGridView1.AllowUserToResizeColumns = True
        DataGridView1.AllowUserToDeleteRows = True

        ' With sorting off, the grid's row order stays the same as bs order, which MS_InsertRow
        ' and MS_DelRow rely on when they pass a grid row index to bs.
        For Each column As DataGridViewColumn In DataGridView1.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next

        ' German captions overwrite the English title set at the start of Load.
        If Sprache = Sprachen.deutsch Then
            InitDeutsch()
        End If
    End Sub

    ''' <summary>
    ''' Changes only captions and tooltips; Load calls it when Sprache is German.
    ''' </summary>
    Sub InitDeutsch()
        Me.Text = "Schalldämmungen"
        ToolStripButton1.Text = "Drucken"
        ToolStripButton1.ToolTipText = "Drucken"
        ToolStripButton2.Text = "Copy"
        ToolStripButton2.ToolTipText = "Kopiere ausgewählte Spalten"
        SelectAllUsedItemsToolStripMenuItem.Text = "Verwendete Spektren Auswählen"
        MS_AddRow.Text = "Neue Zeile"
        MS_InsertRow.Text = "Zeile Einfügen"
        MS_DelRow.Text = "Zeile Löschen"
        MS_Paste.Text = "Einfügen"
        ToolStripTextBox1.Text = "Suchen"
        ToolStripButton4.Text = "Vorherige suchen"
        ToolStripButton4.ToolTipText = "Vorherige suchen"
        ToolStripButton5.Text = "Weitersuchen"
        ToolStripButton5.ToolTipText = "Weitersuchen"
    End Sub
    Private Sub customersBindingSource_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs) Handles bs.ListChanged

    End Sub

    ''' <summary>
    ''' Rows started from the grid's new-row line get their object from the CreateNewSpektrum
    ''' factory; the bs.Add calls elsewhere pass ready-made objects and do not come through here.
    ''' </summary>
    Private Sub customersBindingSource_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles bs.AddingNew
        e.NewObject = RSpekternClass.RSpektrum.CreateNewSpektrum
    End Sub

    ''' <summary>
    ''' Only stores the position and forces a repaint, so the value readout follows the pointer.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox1.MouseMove
        'Refresh Pic, Setze Akt. Mausposition auf mX/mY
        _mx = e.X
        _my = e.Y
        PictureBox1.Refresh()                                                                     'Aktuallisieren der Apn Anzeige
    End Sub

    ''' <summary>
    ''' Redrawing the chart after each row paint keeps it in step with edits and changes of current
    ''' row.
    ''' </summary>
    Private Sub DataGridView1_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Draws nine bars, 20 px wide, from x = 26 + i·20 with their base at y = 70; each bar is
    ''' value/2 high. Example: S500 = 60 gives i = 3, x = 86, height 30, top at y = 40. For values
    ''' above 140 the top is held at 0 while the height stays value/2.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        Dim G As Graphics = e.Graphics                                                                   '------- Grafics enablen
        Dim myPen As New Pen(Color.Black, 1)                                                             'Rechteck um Balken auf pictureBox1 in Form einsatzbereit machen
        Dim y_red As Single = 20.0                                                           '------- Breite der Bars auf PictureBox1 definieren
        Dim SelSpect As New DataGridViewRow
        SelSpect = DataGridView1.CurrentRow
        ' With no current row (empty grid) nothing is drawn.
        If IsNothing(SelSpect) Then Exit Sub
        Dim SpekLevel As Single

        'Balken der Schalldämmung zu den Hauptfrequenzen zeichnen
        Dim SperLevels() As String = {"S63", "S125", "S250", "S500", "S1000", "S2000", "S4000", "S8000", "Ges"}
        For i As Integer = 0 To 8
            Dim x_pos As Single = i * y_red + 26
            Dim y_pos As Single
            SpekLevel = SelSpect.Cells(SperLevels(i)).Value / 2
            y_pos = (70 - (SelSpect.Cells(SperLevels(i)).Value / 2))
            If y_pos < 0 Then y_pos = 0
            ' Indices 0 to 7 are the octave bands; index 8 is the sum "Ges", filled with a darker
            ' grey. Both use the same two outlines.
            If i < 8 Then
                Using BarBrush As New SolidBrush(Color.FromArgb(99, 10, 10, 10))
                    G.FillRectangle(BarBrush, x_pos, y_pos, y_red, SpekLevel)
                End Using
                G.DrawRectangle(System.Drawing.Pens.LightGray, x_pos, y_pos, y_red, SpekLevel)
                G.DrawRectangle(System.Drawing.Pens.Black, x_pos + 1, y_pos, y_red - 2, SpekLevel - 1)
            Else
                Using BarBrush As New SolidBrush(Color.FromArgb(99, 1, 1, 1))
                    G.FillRectangle(BarBrush, x_pos, y_pos, y_red, SpekLevel)
                End Using
                G.DrawRectangle(System.Drawing.Pens.LightGray, x_pos, y_pos, y_red, SpekLevel)
                G.DrawRectangle(System.Drawing.Pens.Black, x_pos + 1, y_pos, y_red - 2, SpekLevel - 1)
            End If
        Next

        'Anzeigetextfeld am Apn Meßgerä erstellen
        'Text und Formatierung generieren
        Dim dBALevel As String = ""
        Dim Frequenz As String = ""
        Dim DArstellung As New StringFormat()                                                            'Darstellung im Feld Apn
        DArstellung.LineAlignment = StringAlignment.Center
        DArstellung.Alignment = StringAlignment.Near

        ' Finds the band under the pointer: Truncate((_mx - 26) / 20), kept within 0..8. Example:
        ' _mx = 75 gives 49/20 = 2.45, so 2 (S250). Positions left of the bars give 0 and
        ' positions right of them give 8 (the sum).
        Dim i_act_Spek As Integer = CInt(Math.Truncate((_mx - 26) / y_red))
        If i_act_Spek < 0 Then i_act_Spek = 0
        If i_act_Spek > 8 Then i_act_Spek = 8

        dBALevel = SelSpect.Cells(SperLevels(i_act_Spek)).Value & "dB(A)"            'Anz_Etxt erzeugen
        ' Stripping "S" turns "S1000" into "1000 Hz"; the sum bar shows its column name "Ges"
        ' instead.
        Frequenz = SperLevels(i_act_Spek).Replace("S", "") + " Hz"
        If i_act_Spek = 8 Then Frequenz = SperLevels(i_act_Spek)
        'Textfeld einzeichnen
        G.FillRectangle(Brushes.White, 230, 0, 80, 70)
        Using TextFont As New Font("Arial", 9)
            G.DrawString(Frequenz, TextFont, Brushes.Black, 233, 20, DArstellung)
            G.DrawString(dBALevel, TextFont, Brushes.Black, 233, 35, DArstellung)
        End Using
        'Verfügbare Ressourcen wieder freigeben:
        myPen.Dispose()
    End Sub

    ''' <summary>
    ''' Del_Undo drops the saved undo copy so the edits stay. If any step throws, the flag is still
    ''' cleared and the form closes without copying.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Try
            RSpek_dB.Del_Undo()
            If CopyRowFlag Then
                Dim ZeileCP As New DataGridViewRow
                ' When only cells are selected there are no SelectedRows, so the current cell's
                ' row is used; with full rows selected the first one in SelectedRows is used.
                If DataGridView1.SelectedRows.Count = 0 Then
                    ZeileCP = DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex)
                Else
                    ZeileCP = DataGridView1.SelectedRows(0)
                End If
                If Not IsNothing(ZeileCP) Then
                    Umgebungslärm.QuellenEditor.Label14.Text = ZeileCP.Cells("Kommentar").Value
                    Umgebungslärm.QuellenEditor.LblRSpec_ID.Text = ZeileCP.Cells("UID").Value
                End If
                CopyRowFlag = False
            End If
            Me.Close()
        Catch ex As Exception
            CopyRowFlag = False
            Me.Close()
        End Try
    End Sub

    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        If e.KeyCode = Keys.Insert Then
            PasteData(DataGridView1)
        End If
        If e.Control And e.KeyCode = Keys.V Then                'Einfügen nach Strg + V
            PasteData(DataGridView1)
        End If
    End Sub


    ''' <summary>
    ''' Pastes a tab-separated block, as spreadsheets copy it, starting at the current cell: each
    ''' field moves one column right and each non-empty line moves one row down. Fields beyond the
    ''' last column are dropped. bs gets blank spectra appended when the block reaches past the last
    ''' row. Numbers are stored as numbers, and any other text is stored as entered except in the
    ''' UID column.
    ''' </summary>
    Sub PasteData(ByRef dgv As DataGridView)
        Dim newclip As String
        Dim newrow() As String
        Dim CRow As Integer
        Dim RowICount As Integer
        Dim spaltenzeiger As Integer
        Dim i As Integer
        Dim CClomun As Integer
        Dim Rows As Integer
        Dim OldRShape() As String
        Dim Undo_Var As New UndoItem
        Tabelle_Fehler = 0
        Flag_Paste_Tabelle = True
        ' Trim removes the line break that ends a copied block, so RowICount does not count an
        ' empty last line that would add a surplus row.
        newclip = Clipboard.GetText.Trim()                                            'Hole die TextDaten aus ClipBoard
        'Erstellen des Undo-Dataset
        'Define Row and Column to start import
        CRow = dgv.CurrentCellAddress.Y
        CClomun = dgv.CurrentCellAddress.X
        'Define Number of Rows to be pasted
        newrow = newclip.Split(Environment.NewLine)
        RowICount = newrow.Length
        'Determine how many new rows needs to be added to the DGV
        Rows = dgv.Rows.Count
        ' Example: 5 grid rows, current row 3, 4 lines pasted: 4 - (5 - 3) = 2 spectra are added.
        ' When the counts are equal the loop runs zero times.
        If RowICount >= Rows - CRow Then
            'Add rows if necessary
            For i = 0 To RowICount - (Rows - CRow) - 1
                bs.Add(New RSpekternClass.RSpektrum)
            Next
        End If
        'Now paste
        bs.EndEdit()
        For Rowcounter As Integer = 0 To RowICount - 1
            If newrow(Rowcounter) <> "" Then
                OldRShape = newrow(Rowcounter).Split(vbTab)
                spaltenzeiger = CClomun
                For i = 0 To OldRShape.Length - 1
                    If spaltenzeiger > dgv.ColumnCount - 1 Then Exit For
                    ' Leaving here also skips the error message and the flag reset at the end of
                    ' the method.
                    If CRow > dgv.Rows.Count - 1 Then Exit Sub
                    Dim CurrCell As DataGridViewCell = dgv.Item(spaltenzeiger, CRow)
                    Try
                        If OldRShape(i).TrimStart() <> "" Then
                            ' Example: "12,5" becomes "12.5" and Val returns 12.5; Val always
                            ' reads the dot as the decimal point, whatever the culture.
                            Dim ZahlString As String = OldRShape(i).TrimStart().Replace(",", ".")
                            If IsNumeric(ZahlString) Then
                                CurrCell.Value = Val(ZahlString)
                            Else
                                If dgv.Item(spaltenzeiger, CRow).OwningColumn.Name <> "UID" Then
                                    CurrCell.Value = OldRShape(i).TrimStart()
                                Else
                                    ' Text goes into UID only when the line has a single field, so
                                    ' pasting several columns across UID leaves the existing UIDs
                                    ' unchanged; numeric fields still land there through the
                                    ' branch above.
                                    If OldRShape.Length = 1 Then
                                        CurrCell.Value = OldRShape(i).TrimStart()
                                    End If
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ' A failed assignment, such as text into a numeric property, is counted
                        ' and the paste goes on with the next field.
                        Tabelle_Fehler += 1
                    End Try
                    CurrCell = Nothing
                    spaltenzeiger = spaltenzeiger + 1
                Next
                CRow = CRow + 1
            End If
        Next
        If Tabelle_Fehler > 0 Then
            MsgBox(CStr(Tabelle_Fehler) + " Paste-Error(s) occured.", MsgBoxStyle.Critical)
        End If
        Flag_Paste_Tabelle = False
        DataGridView1.Update()
    End Sub

#Region "RowsAddRemove"
    ''' <summary>
    ''' Appends one blank spectrum at the end of the list.
    ''' </summary>
    Private Sub MS_AddRow_Click(sender As Object, e As EventArgs) Handles MS_AddRow.Click
        bs.Add(New RSpekternClass.RSpektrum)
    End Sub

    ''' <summary>
    ''' Inserts blank spectra above the current row, one for each selected row when more than one is
    ''' selected and otherwise a single one. The grid index is valid in bs because sorting is
    ''' disabled.
    ''' </summary>
    Private Sub MS_InsertRow_Click(sender As Object, e As EventArgs) Handles MS_InsertRow.Click
        Dim ins_index As Integer = DataGridView1.CurrentRow.Index
        If DataGridView1.SelectedRows.Count > 1 Then
            Dim I_Max As Integer = DataGridView1.SelectedRows.Count
            For i As Integer = 1 To I_Max
                bs.Insert(ins_index, New RSpekternClass.RSpektrum)
            Next
            DataGridView1.ClearSelection()
        Else
            bs.Insert(ins_index, New RSpekternClass.RSpektrum)
        End If
    End Sub

    ''' <summary>
    ''' Removes only the current row, whatever else is selected.
    ''' </summary>
    Private Sub MS_DelRow_Click(sender As Object, e As EventArgs) Handles MS_DelRow.Click
        Dim delindex As Integer = DataGridView1.CurrentRow.Index
        bs.RemoveAt(delindex)
    End Sub

    Private Sub MS_Paste_Click(sender As Object, e As EventArgs) Handles MS_Paste.Click
        PasteData(DataGridView1)
    End Sub

    ''' <summary>
    ''' Right-clicking a cell clears the selection and makes that cell current, so the menu acts on
    ''' the clicked row. Right-clicking a row header (column -1) keeps the selection, so
    ''' MS_InsertRow can count the selected rows.
    ''' </summary>
    Private Sub DataGridView1_CellContextMenuStripNeeded(sender As Object, e As DataGridViewCellContextMenuStripNeededEventArgs) Handles DataGridView1.CellContextMenuStripNeeded
        If ((e.RowIndex > -1) And (e.ColumnIndex > -1)) Then
            DataGridView1.ClearSelection()
            DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
            e.ContextMenuStrip = ContextMenu_RSpek
        End If
        If ((e.ColumnIndex = -1)) Then
            e.ContextMenuStrip = ContextMenu_RSpek
        End If
    End Sub

    Private Sub ContextMenu_RSpek_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenu_RSpek.Opening
        ' Under Mono a right-click on the current cell begins its edit; it ends here, before a menu
        ' item moves the rows under it.
        DataGridView1.EndEdit()
    End Sub


#End Region 'RowsAddRemove

#Region "Export"
    Private Sub ToolStripButton1_Click(sender As Object, e As EventArgs) Handles ToolStripButton1.Click
        PrintDGV.Print_DataGridView(DataGridView1)
    End Sub

    Private Sub ToolStripButton2_Click(sender As Object, e As EventArgs) Handles ToolStripButton2.Click
        Funktionen.CopyDGVToClipboard(DataGridView1)
    End Sub

    ''' <summary>
    ''' Passes the chosen path and whether any full rows are selected to export_to_html.
    ''' </summary>
    Private Sub ExportToHtmlToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportToHtmlToolStripMenuItem.Click
        Dim ExportDlg As New SaveFileDialog
        ExportDlg.InitialDirectory = "."
        ExportDlg.Filter = "*.html|*.html"
        ExportDlg.FilterIndex = 1
        ExportDlg.RestoreDirectory = True
        If ExportDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim strFileName As String = ExportDlg.FileName
            Dim textDGV As Boolean = DataGridView1.SelectedRows.Count > 0
            Rechenkern.RKern.export_to_html(strFileName, "", DataGridView1, textDGV)
        End If
    End Sub

    Private Sub SelectAllUsedItemsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllUsedItemsToolStripMenuItem.Click
        SelectAllUsedRSpektrums()
    End Sub
#End Region 'Export

#Region "UsedRSpek"
    'Durchsuchen der Aktuellen Werteberiche und suchen nach verwendeten Schalldämmungen
    Sub SelectAllUsedRSpektrums()
        'Get all Rspek_UID from V-Layer with Noise Sources
        Dim R_ID As String
        Dim Rspek_UIDList As New Dictionary(Of String, String)                              'Eingabe_Liste der WerteBereichsnamen
        Dim colllist_l_all As New List(Of String)                                           'Layerliste für alle Layer
        Dim colllist_l_v As New List(Of String)                                             'Layerliste für alle Layer
        Dim GisLayer As TGIS_LayerVector
        Dim UID_Wert As String
        ' Gathers the distinct spectrum UIDs used by shapes on visible source layers, then selects
        ' the grid rows that carry them. A layer is read only when it exists in the GIS and its
        ' LayerListe entry names an R_ID field; the loop walks the shapes FindFirst and FindNext
        ' return until Nothing.
        colllist_l_v = LayerV.GetListofQuellenLayer(True)                                   'Nur Sichtbare Layer bearbeiten True / False  für alle Layer des Projektes
        colllist_l_all = colllist_l_v

        R_ID = ""

        For Each LName As String In colllist_l_all
            GisLayer = Form1.GIS.Get(LName)                                                 'Get Layer from V-GIS

            If Not IsNothing(GisLayer) Then
                R_ID = LayerV.LayerListe(LName)("R_ID")
                ' An empty R_ID means the layer has no field naming a spectrum, so none of its
                ' shapes are read.
                If R_ID = "" Then Continue For
                Dim resFIND As TGIS_Shape                                                   'Suche nach Noise Puntquellen im Display
                resFIND = GisLayer.FindFirst(GisLayer.Extent, "", Nothing, "", True)        'Name R_ID
                Do While Not IsNothing(resFIND)
                    UID_Wert = resFIND.GetField(R_ID)
                    If IsNothing(UID_Wert) = False Then                   'If RSpec_UID column contains more than 1 !!!
                        ' The dictionary serves as a set: key and value are the same UID, and
                        ' repeated UIDs are skipped.
                        If Rspek_UIDList.ContainsKey(UID_Wert) = False Then               'add Rspek_UID to List of used IDs
                            Rspek_UIDList.Add(UID_Wert, UID_Wert)
                        End If
                    End If
                    resFIND = GisLayer.FindNext
                Loop
            End If
        Next

        ' Selecting adds to whatever is already selected; earlier selections are not cleared.
        For Each Row As DataGridViewRow In DataGridView1.Rows
            If Not IsNothing(Row.Cells("UID").Value) AndAlso Rspek_UIDList.ContainsKey(Row.Cells("UID").Value) Then
                Row.Selected = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes the Ges and Messbedingungen columns from the grid and selects the rows whose UID is
    ''' a key of UID_List. Both columns must still exist, so this can run only once per form
    ''' instance. The UID_List overload of ExportDGVToCSV_only_SelectedRows takes the same
    ''' dictionary.
    ''' </summary>
    Public Sub SelectUsedSpektrum_ReplaceUUID(UID_List As Dictionary(Of String, Integer))
        DataGridView1.Columns.Remove("Ges")
        DataGridView1.Columns.Remove("Messbedingungen")
        For Each Row As DataGridViewRow In DataGridView1.Rows                               'Selektiere Zeilen
            If Not IsNothing(Row.Cells("UID").Value) AndAlso UID_List.ContainsKey(Row.Cells("UID").Value) Then
                Row.Selected = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the selected rows to a UTF-16 text file, using the columns in their bound order and
    ''' with headers taken from column Names rather than HeaderText. The delimiter is removed from
    ''' every value so no field can split, e.g. "a,b" with "," is written "ab". Any exception is
    ''' swallowed and leaves no message.
    ''' </summary>
    Sub ExportDGVToCSV_only_SelectedRows(ByVal strExportFileName As String, Optional ByVal blnWriteColumnHeaderNames As Boolean = False, Optional ByVal strDelimiterType As String = ",")
        Try
            Using TextFile As New System.IO.StreamWriter(strExportFileName, False, System.Text.Encoding.Unicode)       'Create File
            Dim strDelimiter As String = strDelimiterType                                                           'Set Delimiter type
            Dim intColumnCount As Integer = DataGridView1.Columns.Count - 1                                         'Get Column count
            Dim i As Integer                                                                                        'For loop to write columns
            Dim j As Integer
            Dim k As Integer
            Dim strRowValue As String = ""

            ' Switching to the invariant culture makes the implicit number-to-text conversion in
            ' Replace write 12.5 rather than 12,5; Finally restores the user's culture even when
            ' writing fails.
            Dim aktCul As String = My.Application.Culture.Name
            My.Application.ChangeCulture("")
            Try
            If blnWriteColumnHeaderNames = True Then
                For i = 0 To intColumnCount
                    'Check next column if need delimiter | Col    Next         Col Delim             OR   Delimiter
                    strRowValue = strRowValue & Replace(DataGridView1.Columns.Item(i).Name, strDelimiter, "") & IIf(i < intColumnCount, strDelimiter, "")
                Next i
                TextFile.WriteLine(strRowValue)
            End If
            For j = 0 To DataGridView1.Rows.Count - 1
                If DataGridView1.Rows(j).Selected Then
                    strRowValue = ""
                    For k = 0 To intColumnCount
                        'Check next column if need delimiter | Row Column  Next         Col Delim                       OR   Delimiter
                        strRowValue = strRowValue & Replace(DataGridView1.Rows(j).Cells(k).Value, strDelimiter, "") & IIf(k < intColumnCount, strDelimiter, "")
                    Next k
                    TextFile.WriteLine(strRowValue)
                End If
            Next j
            TextFile.Close()
            Finally
                My.Application.ChangeCulture(aktCul)
            End Try
            End Using
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Works like the overload above, but in the UID column it writes the integer that UID_List
    ''' maps that UID to. Every selected row's UID must be a key of UID_List: a missing one throws,
    ''' the outer Catch swallows it, and the file ends at that row.
    ''' </summary>
    Sub ExportDGVToCSV_only_SelectedRows(ByVal strExportFileName As String, UID_List As Dictionary(Of String, Integer), Optional ByVal blnWriteColumnHeaderNames As Boolean = False, Optional ByVal strDelimiterType As String = ",")
        Try
            Using TextFile As New System.IO.StreamWriter(strExportFileName, False, System.Text.Encoding.Unicode)       'Create File
            Dim strDelimiter As String = strDelimiterType                                                           'Set Delimiter type
            Dim intColumnCount As Integer = DataGridView1.Columns.Count - 1                                         'Get Column count
            Dim i As Integer                                                                                        'For loop to write columns
            Dim j As Integer
            Dim k As Integer
            Dim strRowValue As String = ""

            Dim aktCul As String = My.Application.Culture.Name
            My.Application.ChangeCulture("")
            Try
            If blnWriteColumnHeaderNames = True Then
                For i = 0 To intColumnCount
                    'Check next column if need delimiter | Col    Next         Col Delim             OR   Delimiter
                    strRowValue = strRowValue & Replace(DataGridView1.Columns.Item(i).Name, strDelimiter, "") & IIf(i < intColumnCount, strDelimiter, "")
                Next i
                TextFile.WriteLine(strRowValue)
            End If
            For j = 0 To DataGridView1.Rows.Count - 1
                If DataGridView1.Rows(j).Selected Then
                    strRowValue = ""
                    For k = 0 To intColumnCount
                        If DataGridView1.Columns(k).Name = "UID" Then
                            strRowValue = strRowValue & Replace(UID_List(DataGridView1.Rows(j).Cells(k).Value), strDelimiter, "") & IIf(k < intColumnCount, strDelimiter, "")
                        Else
                            strRowValue = strRowValue & Replace(DataGridView1.Rows(j).Cells(k).Value, strDelimiter, "") & IIf(k < intColumnCount, strDelimiter, "")
                        End If
                        'Check next column if need delimiter | Row Column  Next         Col Delim                       OR   Delimiter
                    Next k
                    TextFile.WriteLine(strRowValue)
                End If
            Next j
            TextFile.Close()
            Finally
                My.Application.ChangeCulture(aktCul)
            End Try
            End Using
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Adds to the selection the rows whose UID is a key of the given set, as the final loop of
    ''' SelectAllUsedRSpektrums does with its own set.
    ''' </summary>
    Public Sub SelectAllUsedSpektrums(speclist As Dictionary(Of String, String))
        For Each Row As DataGridViewRow In DataGridView1.Rows
            If Not IsNothing(Row.Cells("UID").Value) AndAlso speclist.ContainsKey(Row.Cells("UID").Value) Then
                Row.Selected = True
            End If
        Next
    End Sub
#End Region 'UsedRSpek

#Region "ExtraSpec UIDs_Function"
    Private Sub CheckUIDsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckUIDsToolStripMenuItem.Click
        CheckUID()
    End Sub

    ''' <summary>
    ''' Records the first row that carries each UID. Every later row with the same UID is selected
    ''' and counted: three rows with UID X give a count of 2, and the second and third are selected.
    ''' Rows with no UID are ignored.
    ''' </summary>
    Sub CheckUID()
        Dim UID_List As New Dictionary(Of String, Boolean)
        Dim NewUidCount As Integer = 0
        For Each Row As DataGridViewRow In DataGridView1.Rows
            If IsNothing(Row.Cells("UID").Value) Then Continue For
            If Not UID_List.ContainsKey(Row.Cells("UID").Value) Then
                UID_List.Add(Row.Cells("UID").Value, True)
            Else
                NewUidCount += 1
                Row.Selected = True
            End If
        Next
        If NewUidCount > 0 Then
            MsgBox(CStr(NewUidCount) + " Items wiht identical UID found!", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Gives each fully selected row a fresh GUID string, for example the duplicates that CheckUID
    ''' selected. Rows with only cells selected are not in SelectedRows.
    ''' </summary>
    Private Sub CreateNewUIDsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateNewUIDsToolStripMenuItem.Click
        For Each Row As DataGridViewRow In DataGridView1.SelectedRows
            Row.Cells("UID").Value = System.Guid.NewGuid.ToString()
        Next
    End Sub
#End Region 'ExtraSpec UIDs_Function

    ''' <summary>
    ''' Undo_Spektren restores the records saved by the undo store, and clearing the flag stops any
    ''' copy into QuellenEditor.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        RSpek_dB.Undo_Spektren()
        CopyRowFlag = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears the error marker that CellValidating sets once the cell passes.
    ''' </summary>
    Private Sub DataGridView1_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValidated
        DataGridView1.Rows.Item(e.RowIndex).ErrorText = ""
    End Sub

    ''' <summary>
    ''' Any column whose bound Index lies between S63 and S8000 is checked. Comma or dot are
    ''' accepted and parsed invariantly: "45,5" becomes 45.5 and is written back as a Double. Text
    ''' that is not a number, or anything above 200, cancels the edit, which keeps focus in the cell
    ''' and shows a row error.
    ''' </summary>
    Private Sub DataGridView1_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating
        'only validate changed rows, not newly added empty row
        If DataGridView1.Rows(e.RowIndex).IsNewRow Then Exit Sub
        'validate column value in required column range S63 to S8000
        If e.ColumnIndex >= DataGridView1.Columns("S63").Index And
        e.ColumnIndex <= DataGridView1.Columns("S8000").Index Then
            'get user input
            Dim Result As Double
            Dim Spektr_val As Boolean = False
            Dim input_string As String = e.FormattedValue.ToString().Replace(",", ".")
            Spektr_val = Double.TryParse(input_string, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Result)
            'Spektr_val is False if entered data is not a number:
            If Spektr_val = False OrElse Result > 200 Then
                ' don't allow; cancel input:
                e.Cancel = True
                If Module1.Sprache = Sprachen.deutsch Then
                    DataGridView1.Rows.Item(e.RowIndex).ErrorText = "Nur Zahlen < 200 erlaubt!"
                Else
                    DataGridView1.Rows.Item(e.RowIndex).ErrorText = "Only Numbers < 200 allowed!"
                End If

            Else
                'data is ok; update selected range:
                DataGridView1(e.ColumnIndex, e.RowIndex).Value = Result
            End If
        End If
    End Sub

    Private Sub ToolStripTextBox1_Click(sender As Object, e As EventArgs) Handles ToolStripTextBox1.Click
        ' Clears the placeholder prompt, in either language, when the box is clicked.
        If ToolStripTextBox1.Text = "Suchen" Or ToolStripTextBox1.Text = "Search" Then ToolStripTextBox1.Text = ""
    End Sub

    ''' <summary>
    ''' On Enter, scans row by row and left to right from the top-left cell with the VB Like
    ''' operator, so * ? # act as wildcards and plain text must match the whole cell value. The
    ''' first hit becomes current and the cursor moves just past it. With no match the cursor stays
    ''' at 0,0.
    ''' </summary>
    Private Sub ToolStripTextBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles ToolStripTextBox1.KeyUp

        If e.KeyData = Keys.Enter Then
            actSearchRow = 0
            actSearchCol = 0
            For i As Integer = 0 To DataGridView1.Rows.Count - 1
                For j As Integer = 0 To DataGridView1.ColumnCount - 1
                    If Not IsNothing(DataGridView1(j, i).Value) Then
                        Dim ActTextString As String = DataGridView1(j, i).Value.ToString
                        If ActTextString Like ToolStripTextBox1.Text Then
                            DataGridView1.CurrentCell = DataGridView1(j, i)
                            actSearchRow = i
                            actSearchCol = j + 1
                            Exit Sub
                        End If
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Searches backwards from the cursor. After a hit in column 2 the cursor becomes column 1, so
    ''' the next press starts left of it. Only visible cells can match.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As Object, e As EventArgs) Handles ToolStripButton4.Click
        For i As Integer = actSearchRow To 0 Step -1
            For j As Integer = Math.Min(actSearchCol, DataGridView1.ColumnCount - 1) To 0 Step -1
                If j > -1 Then
                    If Not IsNothing(DataGridView1(j, i).Value) Then
                        Dim ActTextString As String = DataGridView1(j, i).Value.ToString
                        If ActTextString Like ToolStripTextBox1.Text AndAlso DataGridView1(j, i).Visible Then
                            DataGridView1.CurrentCell = DataGridView1(j, i)
                            actSearchRow = i
                            actSearchCol = j - 1
                            Exit Sub
                        End If
                    End If
                End If
            Next
            ' Each earlier row is scanned from its last column.
            actSearchCol = DataGridView1.ColumnCount - 1
        Next
    End Sub

    ''' <summary>
    ''' Searches forward from the cursor, matching only visible cells. After a hit in the last
    ''' column the cursor equals ColumnCount, so nothing is scanned in that row and the next row
    ''' starts at column 0.
    ''' </summary>
    Private Sub ToolStripButton5_Click(sender As Object, e As EventArgs) Handles ToolStripButton5.Click
        For i As Integer = actSearchRow To DataGridView1.Rows.Count - 1
            For j As Integer = actSearchCol To DataGridView1.ColumnCount - 1
                If j > -1 Then
                    If Not IsNothing(DataGridView1(j, i).Value) Then
                        Dim ActTextString As String = DataGridView1(j, i).Value.ToString
                        If ActTextString Like ToolStripTextBox1.Text AndAlso DataGridView1(j, i).Visible Then
                            DataGridView1.CurrentCell = DataGridView1(j, i)
                            actSearchRow = i
                            actSearchCol = j + 1
                            Exit Sub
                        End If
                    End If
                End If
            Next
            ' Each following row starts at its first column.
            actSearchCol = 0
        Next
    End Sub

    ''' <summary>
    ''' Imports semicolon-separated spectra from the chosen file. The file is read as UTF-8, split
    ''' at CR with LF removed, and its first line is skipped as a header. A line with 12 fields
    ''' carries a UID and one with 11 does not; lines of any other length are ignored. A failing
    ''' file is reported and the loop goes on. Nothing happens while ProjectPath is Nothing.
    ''' </summary>
    Private Sub ImportCsvToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportCsvToolStripMenuItem.Click
        Dim OpenDBDialog As New OpenFileDialog
        Dim Specten As New SpektenToolbox
        Dim SpektencsvFile As String = ""
        Dim SpektenList As New Dictionary(Of String, SpektenToolbox.Spektrum)
        If IsNothing(ProjSetup.General.ProjectPath) = True Then Exit Sub

        'Öffnen des Datenbanksuchdialoges

        OpenDBDialog.Title = "Import: Spektren aus csv-Datei"
        OpenDBDialog.Filter = "(.csv)|*.csv"
        OpenDBDialog.DefaultExt = "csv"
        OpenDBDialog.FilterIndex = 1
        OpenDBDialog.Multiselect = False
        'aktualisieren der Liste mit Spektrenlisten aus csv-Datei
        Dim SpektrenDictionary As New Dictionary(Of String, BundK.BK2250)               'DictionaryList of csv-File Content

        Dim blnSelect As Boolean = False

        If OpenDBDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then        'Wenn Ok gedrückt dann Importieren der Daten

            SpektencsvFile = OpenDBDialog.FileNames(0)
            'Lade Spekten von Disk
            For Each csvname As String In OpenDBDialog.FileNames
                Try
                    Dim objReader As String = My.Computer.FileSystem.ReadAllText(csvname, System.Text.Encoding.UTF8)                 'Read CSV File
                    Dim subcsvdaten() As String = objReader.Split(vbCr)                                                                 'Split to getn each text line in array subcsvdaten()
                    Dim RSPek() As String
                    For i As Integer = 1 To subcsvdaten.Length - 1
                        RSPek = subcsvdaten(i).Replace(vbLf, "").Split(";")
                        If RSPek.Length = 12 Then
                            ' The fields follow the order of ExportCsv's header: comment, eight
                            ' bands, sum, measurement conditions, UID. Val stops at the first
                            ' character it cannot read, so "12,5" becomes 12.
                            bs.Add(New RSpekternClass.RSpektrum(RSPek(0), RSPek(11), Val(RSPek(1)), Val(RSPek(2)), Val(RSPek(3)), Val(RSPek(4)), Val(RSPek(5)),
                                                                Val(RSPek(6)), Val(RSPek(7)), Val(RSPek(8)), Val(RSPek(9)), RSPek(10)))
                            blnSelect = True
                        End If
                        If RSPek.Length = 11 Then
                            bs.Add(New RSpekternClass.RSpektrum(RSPek(0), Val(RSPek(1)), Val(RSPek(2)), Val(RSPek(3)), Val(RSPek(4)), Val(RSPek(5)),
                                                                Val(RSPek(6)), Val(RSPek(7)), Val(RSPek(8)), Val(RSPek(9)), RSPek(10)))
                        End If
                    Next
                Catch ex As Exception
                    MsgBox(csvname & ": " & ex.Message, MsgBoxStyle.Critical)
                End Try
            Next
            ' Only imports that brought in UIDs check them for duplicates, which are then
            ' selected.
            If blnSelect Then CheckUID()
        End If
    End Sub

    ''' <summary>
    ''' Writes every grid row in a fixed column order under a semicolon header, whatever the
    ''' selection. Values are joined with &amp;, so numbers are formatted in the current culture.
    ''' Errors are shown in a message box.
    ''' </summary>
    Private Sub ExportCsvToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportCsvToolStripMenuItem.Click
        Dim SaveDBDialog As New SaveFileDialog
        Dim Specten As New SpektenToolbox
        Dim SpektencsvFile As String = ""
        Dim SpektenList As New Dictionary(Of String, SpektenToolbox.Spektrum)
        If IsNothing(ProjSetup.General.ProjectPath) = True Then Exit Sub

        'Öffnen des Datenbanksuchdialoges

        SaveDBDialog.Title = "Import: Spektren aus csv-Datei"
        SaveDBDialog.Filter = "(.csv)|*.csv"
        SaveDBDialog.DefaultExt = "csv"
        SaveDBDialog.FilterIndex = 1
        'aktualisieren der Liste mit Spektrenlisten aus csv-Datei
        Dim SpektrenDictionary As New Dictionary(Of String, BundK.BK2250)               'DictionaryList of csv-File Content

        Dim blnSelect As Boolean = False

        If SaveDBDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then        'Wenn Ok gedrückt dann Importieren der Daten

            SpektencsvFile = SaveDBDialog.FileNames(0)
            'Lade Spekten von Disk
            Try
                ' Encoding.Unicode writes the file as UTF-16.
                Using TextFile As New System.IO.StreamWriter(SpektencsvFile, False, System.Text.Encoding.Unicode)       'Create File
                Dim strDelimiter As String = ";"                                                     'Set Delimiter type
                Dim strLine As String = ""

                TextFile.WriteLine("Kommentar;63 Hz;125 Hz;250 Hz;500 Hz;1 kHz;2 kHz;4 kHz;8 kHz;Sum.;Messbedingungen;UID")
                For Each Zeile As DataGridViewRow In DataGridView1.Rows
                    strLine = Zeile.Cells("Kommentar").Value & ";" & Zeile.Cells("S63").Value & ";" & Zeile.Cells("S125").Value & ";" & Zeile.Cells("S250").Value & ";" & Zeile.Cells("S500").Value & ";" & Zeile.Cells("S1000").Value &
                        ";" & Zeile.Cells("S2000").Value & ";" & Zeile.Cells("S4000").Value & ";" & Zeile.Cells("S8000").Value & ";" & Zeile.Cells("Ges").Value & ";" & Zeile.Cells("Messbedingungen").Value & ";" & Zeile.Cells("UID").Value
                    TextFile.WriteLine(strLine)
                Next
                TextFile.Close()
                End Using
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try
        End If
    End Sub
End Class
