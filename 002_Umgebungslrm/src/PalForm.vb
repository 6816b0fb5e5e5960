''' <summary>
''' Lets the user edit named color palettes, each a set of value ranges with a color and a label, on
''' a working copy held in _Pal. On load, InitPaletten rebuilds every definition from
''' Form1.FarbDefinitionLK into _Pal and fills the combo box, and RefreshColorTab draws the selected
''' palette into the grid, one row per ColDef. The grid event handlers then write edits back into
''' _Pal.myDef(selected).ColorDef, addressing entries by row index, so the grid relies on ColDef
''' keys running 0, 1, 2… in enumeration order, as every builder in this form creates them.
''' GridDefName names the palette currently drawn and is Nothing while the grid is rebuilt, which
''' keeps RowsRemoved from resyncing mid-rebuild. Nothing reaches Form1 until Button4 copies _Pal
''' back and saves it as XML; Button5 closes and drops the working edits.
''' </summary>
Public Class PalForm
    ''' <summary>
    ''' Set when a color is picked in the dialog; while it is True, the next combo selection change
    ''' first rebuilds the still-displayed palette from the grid through AddNewDef.
    ''' </summary>
    Public DefChanged As Boolean = False
    Private CellChanged As Boolean = False
    ''' <summary>
    ''' Name of the palette the grid currently shows; it stays Nothing from the start of
    ''' RefreshColorTab until the rows are filled.
    ''' </summary>
    Private GridDefName As String = Nothing

    ''' <summary>
    ''' Working copy that all edits go to; Form1.FarbDefinitionLK changes only in Button4_Click.
    ''' </summary>
    Private _Pal As New FarbDefinitionLärmkarte

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Languages other than the two handled here keep the designer caption; palettes load in every
    ''' case.
    ''' </summary>
    Private Sub PalForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Select Case Sprache
            Case Umgebungslärm.Sprachen.deutsch
                Me.Text = "Farb-Palette"
                InitPalFormDeutsch()
            Case Umgebungslärm.Sprachen.english
                Me.Text = "Color Palette"
        End Select
        Call InitPaletten()
    End Sub

    ''' <summary>
    ''' Each definition is rebuilt entry by entry through AddDefinition into a new FarbDefinition
    ''' instead of adding Form1's FarbDefinition objects to _Pal.
    ''' </summary>
    Public Sub InitPaletten()
        Me.ComboBox1.Items.Clear()
        ' Clearing first means a reload, such as after Reset, discards all unsaved working edits.
        _Pal.myDef.Clear()

        Dim aDef As FarbDefinitionLärmkarte.FarbDefinition

        For Each DEF As KeyValuePair(Of String, FarbDefinitionLärmkarte.FarbDefinition) In Form1.FarbDefinitionLK.myDef
            aDef = New FarbDefinitionLärmkarte.FarbDefinition
            For Each CD As KeyValuePair(Of Integer, FarbDefinitionLärmkarte.FarbDefinition.ColDef) In DEF.Value.ColorDef
                aDef.AddDefinition(CD.Key, CD.Value.LowValue, CD.Value.HighValue, CD.Value.LowColor, CD.Value.HighColor, CD.Value.Text)
            Next
            _Pal.myDef.Add(DEF.Key, aDef)
            Me.ComboBox1.Items.Add(DEF.Key)
        Next
        ' Moving the selection from -1 to 0 raises SelectedIndexChanged, which already redraws;
        ' the explicit RefreshColorTab below still builds the grid columns when the list is empty.
        If Me.ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0

        Call RefreshColorTab()
    End Sub

    ''' <summary>
    ''' Columns are recreated on every call; with no selection the method stops after the column
    ''' setup, leaving an empty grid and GridDefName still Nothing.
    ''' </summary>
    Public Sub RefreshColorTab()

        ' Cleared before Rows.Clear so the RowsRemoved events it raises do not call refreshFarbDef
        ' against a half-built grid.
        GridDefName = Nothing
        DGV_FarbTabelle.Columns.Clear()
        DGV_FarbTabelle.Rows.Clear()

        DGV_FarbTabelle.ColumnCount = 4

        DGV_FarbTabelle.Columns(0).ValueType = GetType(System.Double)
        DGV_FarbTabelle.Columns(0).HeaderText = "Min"
        DGV_FarbTabelle.Columns(0).Width = 40
        DGV_FarbTabelle.Columns(1).HeaderText = "Max"
        DGV_FarbTabelle.Columns(1).Width = 40
        DGV_FarbTabelle.Columns(2).HeaderText = "Text"
        DGV_FarbTabelle.Columns(2).Width = 60
        DGV_FarbTabelle.Columns(3).HeaderText = "Color"
        DGV_FarbTabelle.Columns(3).Width = 40

        If Me.ComboBox1.SelectedIndex < 0 Then Exit Sub
        Dim aDefName As String = ComboBox1.SelectedItem.ToString

        ' Adds that many blank rows at once, e.g. a palette with 5 entries gets rows 0 to 4 before
        ' any cell is filled.
        DGV_FarbTabelle.Rows.Add(_Pal.myDef(aDefName).ColorDef.Count)

        ' Sorting by any column would reorder rows away from their ColorDef keys.
        DGV_FarbTabelle.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV_FarbTabelle.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV_FarbTabelle.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
        DGV_FarbTabelle.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable

        Dim myi As Integer = 0

        ' myi counts rows in enumeration order and does not read CD.Key; later edits treat the row
        ' index as the key.
        For Each CD As KeyValuePair(Of Integer, FarbDefinitionLärmkarte.FarbDefinition.ColDef) In _Pal.myDef(aDefName).ColorDef
            ' The color column carries only a blank value; the swatch is the cell BackColor, and
            ' only LowColor is shown.
            DGV_FarbTabelle.Item(3, myi).Value = " "
            DGV_FarbTabelle.Item(3, myi).Style.BackColor = CD.Value.LowColor
            Dim acol As Color = DGV_FarbTabelle.Item(0, myi).Style.BackColor
            DGV_FarbTabelle.Item(0, myi).Value = CD.Value.LowValue
            DGV_FarbTabelle.Item(1, myi).Value = CD.Value.HighValue
            DGV_FarbTabelle.Item(2, myi).Value = CD.Value.Text
            myi += 1
        Next
        ' Set only after filling, so that RowsRemoved resyncs for user deletions only.
        GridDefName = aDefName

        ' Clears the selection the grid holds after being filled.
        For Each c As DataGridViewCell In DGV_FarbTabelle.SelectedCells
            c.Selected = False
        Next

        DGV_FarbTabelle.Refresh()
    End Sub


    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        ' AddNewDef reads the grid, which still shows the previous palette named by GridDefName,
        ' so it must run before RefreshColorTab replaces the rows.
        If DefChanged Then
            ' add current definition to _Pal
            Call AddNewDef()
            DefChanged = False
        End If
        Call RefreshColorTab()
    End Sub

    ''' <summary>
    ''' Only double clicks on the color column of a real row open the dialog; the chosen color goes
    ''' both into the grid cell and into _Pal under the row index, as LowColor and HighColor alike.
    ''' </summary>
    Private Sub DGV_FarbTabelle_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_FarbTabelle.CellDoubleClick
        Dim ColorDlg As New System.Windows.Forms.ColorDialog

        If e.ColumnIndex <> 3 OrElse e.RowIndex < 0 Then Exit Sub
        If DGV_FarbTabelle.Rows(e.RowIndex).IsNewRow Then Exit Sub

        Dim myDefName As String = ComboBox1.SelectedItem
        Dim rowi As Integer = e.RowIndex
        Dim aCol As Color = DGV_FarbTabelle.Item(3, rowi).Style.BackColor
        ColorDlg.Color = aCol
        If ColorDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            DGV_FarbTabelle.Item(3, rowi).Style.BackColor = ColorDlg.Color
            DGV_FarbTabelle.Item(3, rowi).Value = " "
            _Pal.myDef(myDefName).ColorDef(rowi).LowColor = ColorDlg.Color
            _Pal.myDef(myDefName).ColorDef(rowi).HighColor = ColorDlg.Color
            If ColorDlg.Color = Color.Yellow Then
                _Pal.myDef(myDefName).ColorDef(rowi).LowColor(1) = RGB(&HFE, &HFE, 0)
            End If
            DefChanged = True
        End If
        DGV_FarbTabelle.UpdateCellValue(e.ColumnIndex, e.RowIndex)
        ' Moves the current cell to the Min column of the same row.
        DGV_FarbTabelle.CurrentCell = DGV_FarbTabelle.Item(0, e.RowIndex)
    End Sub

    ' begin add palette
    Public Sub AddPalette()
        Dim newName As String = ""
        Do
            newName = InputBox("New Name: ", "Create new color palette", "")
            If newName = "" Then Exit Sub
        Loop While _Pal.myDef.ContainsKey(newName) = True

        Dim aDef As New FarbDefinitionLärmkarte.FarbDefinition
        Dim aColDef As New FarbDefinitionLärmkarte.FarbDefinition.ColDef
        aColDef.Key = 0
        aColDef.LowColor = Color.Green
        aColDef.HighColor = Color.Green
        aColDef.LowValue = 0
        aColDef.HighValue = 0
        aColDef.Text = ""
        aDef.AddDefinition(0, aColDef)
        _Pal.myDef.Add(newName, aDef)

        ComboBox1.Items.Clear()
        For Each DEF As KeyValuePair(Of String, FarbDefinitionLärmkarte.FarbDefinition) In _Pal.myDef
            ComboBox1.Items.Add(DEF.Key)
        Next
        ' Selecting the new name raises SelectedIndexChanged and redraws; the explicit call below
        ' covers a selection index that does not change.
        ComboBox1.SelectedIndex = ComboBox1.FindStringExact(newName)

        Call RefreshColorTab()
    End Sub
    ''' <summary>
    ''' Builds an evenly stepped white palette from the three numeric controls. Example: von 40, bis
    ''' 60, step 5 gives i = 40, 45, 50, 55, 60, so five rows with keys 0 to 4 and ranges 40–45 up
    ''' to 60–65; the last range ends past bis. If von is greater than bis, the loop adds nothing
    ''' and the palette is empty.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim von, bis As Integer
        Dim newName As String = ""

        von = pal_von.Value
        bis = pal_bis.Value
        Dim step1 As Integer = pal_step.Value
        ' A step of zero or less is rejected before the name prompt.
        If step1 <= 0 Then Exit Sub

        ' ask for name
        ' already exists? discard

        Do
            newName = InputBox("New Name: ", "Create new color palette", "")
            If newName = "" Then Exit Sub
        Loop While _Pal.myDef.ContainsKey(newName) = True

        ' add new definition
        Dim aDef As New FarbDefinitionLärmkarte.FarbDefinition
        ' add all colors
        Dim cnt As Integer = 0
        For i As Integer = von To bis Step step1
            Dim aColDef As New FarbDefinitionLärmkarte.FarbDefinition.ColDef
            aColDef.Key = cnt
            aColDef.LowColor = Color.White
            aColDef.HighColor = Color.White
            aColDef.LowValue = i
            aColDef.HighValue = i + step1
            ' The "###" format prints no digit for zero, so a range starting at 0 is labeled " -
            ' 5".
            aColDef.Text = i.ToString("###") & " - " & aColDef.HighValue.ToString("###")
            aDef.AddDefinition(cnt, aColDef)
            cnt += 1
        Next
        _Pal.myDef.Add(newName, aDef)

        ComboBox1.Items.Clear()
        For Each DEF As KeyValuePair(Of String, FarbDefinitionLärmkarte.FarbDefinition) In _Pal.myDef
            ComboBox1.Items.Add(DEF.Key)
        Next
        ComboBox1.SelectedIndex = ComboBox1.FindStringExact(newName)

        Call RefreshColorTab()
    End Sub

    ''' <summary>
    ''' Rebuilds the palette named GridDefName from the grid rows, with keys equal to row indices.
    ''' Both branches build the same definition; the first also removes the old entry so Add does
    ''' not hit a duplicate key. Clears DefChanged when done.
    ''' </summary>
    Public Sub AddNewDef()
        Dim newDefName As String = GridDefName
        If _Pal.myDef.ContainsKey(newDefName) Then
            _Pal.myDef.Remove(newDefName)
            Dim aDef As New FarbDefinitionLärmkarte.FarbDefinition
            ' Stops at RowCount - 2, leaving out the last grid row, just as refreshFarbDef skips
            ' IsNewRow; a grid of 6 rows yields keys 0 to 4.
            For i As Integer = 0 To DGV_FarbTabelle.RowCount - 2
                Dim aColDef As New FarbDefinitionLärmkarte.FarbDefinition.ColDef
                aColDef.Key = i
                aColDef.LowColor = DGV_FarbTabelle.Item(3, i).Style.BackColor
                aColDef.HighColor = DGV_FarbTabelle.Item(3, i).Style.BackColor
                aColDef.LowValue = DGV_FarbTabelle.Item(0, i).Value
                aColDef.HighValue = DGV_FarbTabelle.Item(1, i).Value
                aColDef.Text = DGV_FarbTabelle.Item(2, i).Value
                aDef.AddDefinition(i, aColDef)
            Next
            _Pal.myDef.Add(newDefName, aDef)
        Else
            Dim aDef As New FarbDefinitionLärmkarte.FarbDefinition
            For i As Integer = 0 To DGV_FarbTabelle.RowCount - 2
                Dim aColDef As New FarbDefinitionLärmkarte.FarbDefinition.ColDef
                aColDef.Key = i
                aColDef.LowColor = DGV_FarbTabelle.Item(3, i).Style.BackColor
                aColDef.HighColor = DGV_FarbTabelle.Item(3, i).Style.BackColor
                aColDef.LowValue = DGV_FarbTabelle.Item(0, i).Value
                aColDef.HighValue = DGV_FarbTabelle.Item(1, i).Value
                aColDef.Text = DGV_FarbTabelle.Item(2, i).Value
                aDef.AddDefinition(i, aColDef)
            Next
            _Pal.myDef.Add(newDefName, aDef)
        End If

        DefChanged = False
    End Sub

    ''' <summary>
    ''' Empties and refills the selected palette's ColorDef from the grid, renumbering keys by row
    ''' index. After deleting row 1 of rows 0, 1, 2, the old row 2 is stored under key 1, so keys
    ''' stay contiguous and match the rows again.
    ''' </summary>
    Public Sub refreshFarbDef()
        Dim myDefName As String = ComboBox1.SelectedItem
        If _Pal.myDef.ContainsKey(myDefName) Then
            _Pal.myDef(myDefName).ColorDef.Clear()
            Dim Key As Integer
            For Each DGV_Row As DataGridViewRow In Me.DGV_FarbTabelle.Rows
                If DGV_Row.IsNewRow = False Then
                    Dim aColDef As New FarbDefinitionLärmkarte.FarbDefinition.ColDef
                    Key = DGV_Row.Index
                    aColDef.Key = Key
                    aColDef.LowColor = DGV_FarbTabelle.Item(3, Key).Style.BackColor
                    aColDef.HighColor = DGV_FarbTabelle.Item(3, Key).Style.BackColor
                    aColDef.LowValue = DGV_FarbTabelle.Item(0, Key).Value
                    aColDef.HighValue = DGV_FarbTabelle.Item(1, Key).Value
                    aColDef.Text = DGV_FarbTabelle.Item(2, Key).Value
                    _Pal.myDef(myDefName).ColorDef.Add(Key, aColDef)
                End If
            Next
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' DefChanged is cleared so that a pending color edit does not make AddNewDef re-add the
        ' palette being deleted when the selection moves.
        If MsgBox("Delete color palette?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            If ComboBox1.SelectedItem Is Nothing Then Exit Sub
            DefChanged = False
            Dim myPaletteName As String = ComboBox1.SelectedItem.ToString
            If _Pal.myDef.ContainsKey(myPaletteName) Then
                _Pal.myDef.Remove(myPaletteName)
            End If
            ComboBox1.Items.Remove(myPaletteName)
            ComboBox1.Refresh()
            ' Selecting index 0 raises SelectedIndexChanged, which draws the first remaining
            ' palette.
            If ComboBox1.Items.Count > 0 Then
                ComboBox1.SelectedIndex = 0
            Else
                ComboBox1.SelectedIndex = -1
            End If
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Closes without copying _Pal back, so working edits are dropped.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Replaces Form1's whole palette set with rebuilt copies of every working palette, writes it
    ''' out with SaveAsXML, then closes.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Form1.FarbDefinitionLK.myDef.Clear()

        Dim aDef As FarbDefinitionLärmkarte.FarbDefinition
        For Each DEF As KeyValuePair(Of String, FarbDefinitionLärmkarte.FarbDefinition) In _Pal.myDef

            aDef = New FarbDefinitionLärmkarte.FarbDefinition

            For Each CD As KeyValuePair(Of Integer, FarbDefinitionLärmkarte.FarbDefinition.ColDef) In DEF.Value.ColorDef
                aDef.AddDefinition(CD.Key, CD.Value.LowValue, CD.Value.HighValue, CD.Value.LowColor, CD.Value.HighColor, CD.Value.Text)
            Next

            Form1.FarbDefinitionLK.myDef.Add(DEF.Key, aDef)
        Next

        Form1.FarbDefinitionLK.SaveAsXML()

        Me.Close()
    End Sub

    ''' <summary>
    ''' Commits a finished cell edit into _Pal under the row index; nothing happens if the selected
    ''' palette is not in _Pal. A row without an entry, such as one typed into the new row, gets a
    ''' new ColDef holding only the edited field, with the other fields at their defaults.
    ''' </summary>
    Private Sub DGV_FarbTabelle_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_FarbTabelle.CellEndEdit
        Dim myDefName As String = ComboBox1.SelectedItem

        If _Pal.myDef.ContainsKey(myDefName) Then
            ' definition exists already
            If _Pal.myDef(myDefName).ColorDef.ContainsKey(e.RowIndex) = True Then
                ' color der palette vorhanden
                Select Case e.ColumnIndex
                    Case 0
                        ' A non-numeric Min is reverted to the stored value, e.g. typing "abc"
                        ' brings back the previous LowValue.
                        If IsNumeric(DGV_FarbTabelle.Item(0, e.RowIndex).Value) Then _Pal.myDef(myDefName).ColorDef(e.RowIndex).LowValue = DGV_FarbTabelle.Item(0, e.RowIndex).Value Else DGV_FarbTabelle.Item(0, e.RowIndex).Value = _Pal.myDef(myDefName).ColorDef(e.RowIndex).LowValue
                    Case 1
                        If IsNumeric(DGV_FarbTabelle.Item(1, e.RowIndex).Value) Then _Pal.myDef(myDefName).ColorDef(e.RowIndex).HighValue = DGV_FarbTabelle.Item(1, e.RowIndex).Value Else DGV_FarbTabelle.Item(1, e.RowIndex).Value = _Pal.myDef(myDefName).ColorDef(e.RowIndex).HighValue
                    Case 2
                        _Pal.myDef(myDefName).ColorDef(e.RowIndex).Text = DGV_FarbTabelle.Item(2, e.RowIndex).Value
                    Case 3
                        _Pal.myDef(myDefName).ColorDef(e.RowIndex).LowColor = DGV_FarbTabelle.Item(3, e.RowIndex).Style.BackColor
                        _Pal.myDef(myDefName).ColorDef(e.RowIndex).HighColor = DGV_FarbTabelle.Item(3, e.RowIndex).Style.BackColor
                End Select
            Else
                ' new color definition
                Dim aColDef As New FarbDefinitionLärmkarte.FarbDefinition.ColDef
                Select Case e.ColumnIndex
                    Case 0
                        If IsNumeric(DGV_FarbTabelle.Item(0, e.RowIndex).Value) Then aColDef.LowValue = DGV_FarbTabelle.Item(0, e.RowIndex).Value Else DGV_FarbTabelle.Item(0, e.RowIndex).Value = aColDef.LowValue
                    Case 1
                        If IsNumeric(DGV_FarbTabelle.Item(1, e.RowIndex).Value) Then aColDef.HighValue = DGV_FarbTabelle.Item(1, e.RowIndex).Value Else DGV_FarbTabelle.Item(1, e.RowIndex).Value = aColDef.HighValue
                    Case 2
                        aColDef.Text = DGV_FarbTabelle.Item(2, e.RowIndex).Value
                    Case 3
                        aColDef.LowColor = DGV_FarbTabelle.Item(3, e.RowIndex).Style.BackColor
                        aColDef.HighColor = DGV_FarbTabelle.Item(3, e.RowIndex).Style.BackColor
                End Select
                ' Stored under the row index, e.g. typing into row 3 of a palette with keys 0 to 2
                ' adds key 3.
                _Pal.myDef(myDefName).ColorDef.Add(e.RowIndex, aColDef)
            End If
            CellChanged = False
            DGV_FarbTabelle.Refresh()
        End If

    End Sub


    ''' <summary>
    ''' Updates existing entries only. Colors are kept in BackColor rather than the value, so column
    ''' 3 has nothing to copy, and non-numeric Min and Max input is simply ignored here, with
    ''' CellEndEdit doing the revert. During RefreshColorTab's fill this writes the same values
    ''' back.
    ''' </summary>
    Private Sub DGV_FarbTabelle_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_FarbTabelle.CellValueChanged
        Dim myDefName As String = ComboBox1.SelectedItem
        ' SelectedItem is Nothing when the combo list is empty.
        If IsNothing(myDefName) Then Exit Sub
        ' This checks _Pal, the working copy that the lines below write to.
        If _Pal.myDef.ContainsKey(myDefName) Then
            If _Pal.myDef(myDefName).ColorDef.ContainsKey(e.RowIndex) = True Then
                Select Case e.ColumnIndex
                    Case 3

                    Case 0
                        If IsNumeric(DGV_FarbTabelle.Item(0, e.RowIndex).Value) Then _Pal.myDef(myDefName).ColorDef(e.RowIndex).LowValue = DGV_FarbTabelle.Item(0, e.RowIndex).Value
                    Case 1
                        If IsNumeric(DGV_FarbTabelle.Item(1, e.RowIndex).Value) Then _Pal.myDef(myDefName).ColorDef(e.RowIndex).HighValue = DGV_FarbTabelle.Item(1, e.RowIndex).Value
                    Case 2
                        _Pal.myDef(myDefName).ColorDef(e.RowIndex).Text = DGV_FarbTabelle.Item(2, e.RowIndex).Value
                End Select
            End If
        End If

    End Sub


    ''' <summary>
    ''' A user row deletion resyncs the palette through refreshFarbDef, so keys are renumbered to
    ''' match the remaining rows.
    ''' </summary>
    Private Sub DGV_FarbTabelle_RowsRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsRemovedEventArgs) Handles DGV_FarbTabelle.RowsRemoved
        If e.RowIndex < 0 OrElse GridDefName Is Nothing Then Exit Sub   ' um fehlermeldung beim Erzeugen der Tablle zu vermeiden
        Call refreshFarbDef()
    End Sub

    Private Sub ImportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportToolStripMenuItem.Click
        Dim fh As New OpenFileDialog
        fh.DefaultExt = ".xml"
        fh.Filter = ".xml|*.xml"
        If fh.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' ImportPalette returns the name of the imported palette or an empty string; selecting
            ' a new name triggers a redraw.
            Dim aName As String = _Pal.ImportPalette(fh.FileName, "")
            If aName <> "" Then
                ComboBox1.Items.Add(aName)
                ComboBox1.SelectedItem = aName
            End If
        End If
    End Sub

    Private Sub ExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem.Click
        ' Exports from _Pal, so unsaved working edits of the selected palette are included.
        _Pal.ExportPalette(ComboBox1.SelectedItem)
    End Sub

    Private Sub ResetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResetToolStripMenuItem.Click
        ' After ResetPalette, Form1 reloads its XML and InitPaletten rebuilds the working copy,
        ' discarding any unsaved edits in this form.
        If MsgBox("Delete all user-added palettes?", MsgBoxStyle.YesNo, "Reset") = MsgBoxResult.Yes Then
            FarbDefinitionLärmkarte.ResetPalette()
            Form1.FarbDefinitionLK.LoadXML()
            InitPaletten()
        End If
    End Sub
End Class
