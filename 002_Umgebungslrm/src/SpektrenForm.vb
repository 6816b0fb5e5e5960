' Edits the shared spectrum list Spek_dB.SpektrenBL in a grid of octave-band levels from 63 Hz to
' 8 kHz, and draws a bar chart of the current row in PictureBox1. Every row change goes through
' the BindingSource bs, which wraps that list, so adds, inserts, deletes, pastes and imports
' change the shared list at once. Load takes an undo snapshot first. Cancel (Button5) rolls the
' list back to it, while OK (Button2) drops it, clears any sort and calls Spek_dB.InitHashList.
' Editing a band cell recomputes the summed level (Emission) and the derived level Lw. Imports
' from XML, tab-separated text and CSV measurement files go through SpektenToolbox before rows are
' added, and exports go to CSV, HTML, the clipboard or the printer; selection helpers mark rows by
' whether a SPECT_ID field on the GIS source layers refers to their UID.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports TatukGIS.NDK

''' <summary>
''' Other code talks to this form through its public fields. FindID and SelRow preselect a row,
''' CopyRowFlag asks for the chosen row to be handed to QuellenEditor on OK, and Akt_Spekt_ID holds
''' the UID of the current row after OK.
''' </summary>
Public Class SpektrenForm
    ''' <summary>
    ''' When True at OK, Button2 copies the selected row, or else the current row, into a new
    ''' Spektrum and passes it to QuellenEditor. It is reset to False after that copy, on Cancel and
    ''' when OK fails.
    ''' </summary>
    Public CopyRowFlag As Boolean
    Public Akt_Spekt_ID As String
    Public SelectedRow As SpekternClass.Spektrum
    ''' <summary>
    ''' Row index that BindingContextChanged applies to bs.Position. FindID sets it to the position
    ''' that the UID search reached.
    ''' </summary>
    Public SelRow As Integer

    ''' <summary>
    ''' Last mouse position inside PictureBox1, in pixels. Paint uses only _mx, to choose which bar
    ''' to highlight and label.
    ''' </summary>
    Public _mx As Single
    Public _my As Single


    Private Sub SpektrenForm_BindingContextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.BindingContextChanged
        ' The grid attaches to bs only once the form gets its binding context, so the row chosen
        ' earlier through FindID/SelRow is applied again at this point.
        bs.Position = SelRow
    End Sub
    ''' <summary>
    ''' A form shown without dialog (Export tables to Word / HTML) is gone once closed, but Mono's grid stays
    ''' on the data base list and fails at its next deleted row (Delete row in the data base opened later).
    ''' </summary>
    Private Sub SpektrenForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        If Not Modal Then DataGridView1.DataSource = Nothing
    End Sub


    Private Sub Spektren_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            If Sprache = Sprachen.deutsch Then
                InitDeutsch()
            End If

            ' Das Undo-Array wird hier nochmals neu dimensioniert. Erste Sicherung
            Spek_dB.Init_Undo()

            ' Quelle: http://msdn.microsoft.com/en-us/library/ms171624(v=vs.80).aspx
            ' The BindingSource to use for propagation of changes.

            bs.DataSource = Spek_dB.SpektrenBL
            ' With AllowNew, the grid's new row is backed by the object that the AddingNew handler
            ' below returns.
            bs.AllowNew = True

            ' The columns are generated from the Spektrum properties at this point. Every later
            ' step looks them up by property name.
            DataGridView1.DataSource = bs

            ' DisplayIndex sets the visible order regardless of the order in which the bound
            ' properties produced the columns. If a name is missing, the lookup throws and the
            ' empty Catch skips all remaining column setup.
            DataGridView1.Columns("Kommentar").DisplayIndex = 0
            DataGridView1.Columns("Kommentar").Width = 180

            DataGridView1.Columns("S63").DisplayIndex = 1
            DataGridView1.Columns("S63").HeaderText = "63 Hz"
            DataGridView1.Columns("S63").Width = 40

            DataGridView1.Columns("S125").DisplayIndex = 2
            DataGridView1.Columns("S125").HeaderText = "125 Hz"
            DataGridView1.Columns("S125").Width = 40

            DataGridView1.Columns("S250").DisplayIndex = 3
            DataGridView1.Columns("S250").HeaderText = "250 Hz"
            DataGridView1.Columns("S250").Width = 40

            DataGridView1.Columns("S500").DisplayIndex = 4
            DataGridView1.Columns("S500").HeaderText = "500 Hz"
            DataGridView1.Columns("S500").Width = 40

            DataGridView1.Columns("S1000").DisplayIndex = 5
            DataGridView1.Columns("S1000").HeaderText = "1 kHz"
            DataGridView1.Columns("S1000").Width = 40

            DataGridView1.Columns("S2000").DisplayIndex = 6
            DataGridView1.Columns("S2000").HeaderText = "2 kHz"
            DataGridView1.Columns("S2000").Width = 40

            DataGridView1.Columns("S4000").DisplayIndex = 7
            DataGridView1.Columns("S4000").HeaderText = "4 kHz"
            DataGridView1.Columns("S4000").Width = 40

            DataGridView1.Columns("S8000").DisplayIndex = 8
            DataGridView1.Columns("S8000").HeaderText = "8 kHz"
            DataGridView1.Columns("S8000").Width = 40

            DataGridView1.Columns("Emission").DisplayIndex = 9
            DataGridView1.Columns("Emission").HeaderText = "Sum."

            DataGridView1.Columns("Messbedingungen").DisplayIndex = 10

            ' Hidden from view but still read by the Paint handler, which splits it on ";" to fill
            ' the measurement info panel.
            DataGridView1.Columns("OrginalSpektrum").DisplayIndex = 11
            DataGridView1.Columns("OrginalSpektrum").Visible = False


            ' Read-only in the grid, so users cannot edit a UID directly. CreateNewUIDs and
            ' PasteData still write it from code.
            DataGridView1.Columns("UID").DisplayIndex = 12
            DataGridView1.Columns("UID").ReadOnly = True
            DataGridView1.Columns("UID").HeaderText = "SPECT_ID"

            ' These columns stay bound though hidden. CellEndEdit reads BezAbstand, NumAdd and
            ' Anz_Area from them and writes Lw back.
            DataGridView1.Columns("Ges").Visible = False
            DataGridView1.Columns("BezAbstand").Visible = False
            DataGridView1.Columns("NumAdd").Visible = False
            DataGridView1.Columns("Anz_Area").Visible = False
            DataGridView1.Columns("Lw").Visible = False
            DataGridView1.Columns("Number").Visible = False

            DataGridView1.AllowUserToResizeColumns = True
            DataGridView1.AllowUserToDeleteRows = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Replaces the visible captions of the form, toolbar and menus with German text. Load calls it
    ''' only when Sprache is German; otherwise the designer texts stay.
    ''' </summary>
    Public Sub InitDeutsch()
        Me.Text = "Spektren"
        ToolStripButton1.Text = "Drucken"
        ToolStripButton1.ToolTipText = "Drucken"
        ToolStripButton2.Text = "Sortierung Aufheben"

        ToolStripButton3.Text = "Copy"
        ToolStripButton3.ToolTipText = "Kopiere ausgewählte Spalten"
        SelectUsedSpectraToolStripMenuItem.Text = "Verwendete Spektren auswählen"
        SelectAllUnusedItemsToolStripMenuItem.Text = "Nicht verwendete Spektren auswählen"

        MS_AddRow.Text = "Neue Zeile"
        MS_InsertRow.Text = "Zeile Einfügen"
        MS_DelRow.Text = "Zeile Löschen"
        MS_Paste.Text = "Einfügen"

        NormSpectrumToolStripMenuItem.Text = "Normierung auf Gesamtwert..."
        ToAweightToolStripMenuItem.Text = "Spektrum A-Bewerten"


        ToolStripTextBox1.Text = "Suchen"
        ToolStripButton4.Text = "Vorherige suchen"
        ToolStripButton4.ToolTipText = "Vorherige suchen"
        ToolStripButton5.Text = "Weitersuchen"
        ToolStripButton5.ToolTipText = "Weitersuchen"
    End Sub

    ''' <summary>
    ''' Single binding source between the grid and Spek_dB.SpektrenBL. Add, Insert, RemoveAt and
    ''' Find on it act on the shared list.
    ''' </summary>
    Private WithEvents bs As New BindingSource

    ''' <summary>
    ''' True only while PasteData runs. It makes DataError count failures in Tabelle_Fehler instead
    ''' of showing a message box for each bad cell.
    ''' </summary>
    Private Flag_Paste_Tabelle As Boolean
    ''' <summary>
    ''' Count of failed cells during one paste, made up of exceptions in PasteData and DataError
    ''' events. It is reset at the start of each paste and reported once at the end.
    ''' </summary>
    Private Tabelle_Fehler As Integer = 0

    Public Actual_S_UID As String

    Private Sub customersBindingSource_ListChanged(ByVal sender As Object, ByVal e As _
     System.ComponentModel.ListChangedEventArgs) Handles bs.ListChanged

    End Sub

    ''' <summary>
    ''' Moves the current row to the spectrum whose UID equals SP_ID, and records the reached
    ''' position in SelRow so that BindingContextChanged can apply it again. The search only runs
    ''' when the underlying list supports searching; otherwise SelRow takes whatever position bs
    ''' already has.
    ''' </summary>
    Sub FindID(ByVal SP_ID As String)

        Try
            If bs.SupportsSearching Then
                bs.Position = bs.Find("UID", SP_ID)
            End If
            SelRow = bs.Position
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ' Add a new item to the BindingSource. Will
    ' populate the item in the grid if AllowNew is enabled
    Private Sub customersBindingSource_AddingNew(ByVal sender As Object, ByVal e As System.ComponentModel.AddingNewEventArgs) Handles bs.AddingNew
        ' Supplies the object for the grid's new row and for bs.AddNew, so that new rows start
        ' from CreateNewSpektrum rather than a default constructor.
        e.NewObject = SpekternClass.Spektrum.CreateNewSpektrum
    End Sub

    Private Sub TabChange(ByVal sender As Object, ByVal e As EventArgs) Handles bs.CurrentChanged

    End Sub

    ''' <summary>
    ''' Recomputes the row's summed level Emission and the level Lw from the eight band cells after
    ''' any cell in the row is edited. ToAweight also calls it directly, because writes from code do
    ''' not raise this event.
    ''' </summary>
    Private Sub DataGridView1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellEndEdit

        Dim st63, st125, st250, st500, st1000, st2000, st4000, st8000 As Double
        Dim sum As Double = 0
        Dim Level_Sum As Double

        Dim strDist, strAreas, strNumAdd As String

        Dim Level_No_Distance As Double
        Dim SpekWerte() As Double

        ReDim SpekWerte(7)

        ' Cells are read by name and converted to Double. Validation has already stored a Double
        ' in band cells the user edited.
        SpekWerte(0) = DataGridView1("S63", e.RowIndex).Value
        SpekWerte(1) = DataGridView1("S125", e.RowIndex).Value
        SpekWerte(2) = DataGridView1("S250", e.RowIndex).Value
        SpekWerte(3) = DataGridView1("S500", e.RowIndex).Value

        SpekWerte(4) = DataGridView1("S1000", e.RowIndex).Value
        SpekWerte(5) = DataGridView1("S2000", e.RowIndex).Value
        SpekWerte(6) = DataGridView1("S4000", e.RowIndex).Value
        SpekWerte(7) = DataGridView1("S8000", e.RowIndex).Value


        For i As Integer = 0 To 7 Step 1

            ' Levels in dB are added energetically: each band becomes 10^(L/10) before summing.
            ' Eight bands at 70 dB give sum = 8 × 10^7.
            sum = sum + 10 ^ (0.1 * SpekWerte(i))

        Next

        ' Continuing the example: 10·log10(8 × 10^7) = 70 + 9.03 = 79.03 dB. That value goes to
        ' Emission.
        Level_Sum = 10 * Math.Log10(sum)

        strDist = CType(DataGridView1("BezAbstand", e.RowIndex).Value, String)
        strNumAdd = CType(DataGridView1("NumAdd", e.RowIndex).Value, String)
        strAreas = CType(DataGridView1("Anz_Area", e.RowIndex).Value, String)

        Level_No_Distance = Level_Sum

        ' The distance correction applies only when BezAbstand holds a non-empty, non-zero number.
        ' Without it, Lw starts equal to Emission.
        If strDist <> "" Then

            If Val(strDist) <> 0 Then
                ' Adds 10·log10(2πr²), the area of a hemisphere of radius r. For r = 10 m this is
                ' 10·log10(628.3) = 27.98 dB, so 79.03 becomes 107.01.
                Level_No_Distance = Level_No_Distance + 10 * Math.Log10(2 * Math.PI * Math.Pow(Val(strDist), 2))
            End If
        End If


        ' Anz_Area adds 10·log10(n). For example, 4 gives +6.02 dB. NumAdd is then added as a
        ' plain dB offset.
        If strAreas <> "" Then Level_No_Distance = Level_No_Distance + 10 * Math.Log10(Val(strAreas))
        If strNumAdd <> "" Then Level_No_Distance = Level_No_Distance + Val(strNumAdd)
        Level_No_Distance = Math.Round(Level_No_Distance, 2)

        ' Both results are rounded to two decimals. The band values themselves stay as entered.
        DataGridView1("Emission", e.RowIndex).Value = Math.Round(Level_Sum, 2)
        DataGridView1("Lw", e.RowIndex).Value = Math.Round(Level_No_Distance, 2)

        ' Redraws the bar chart so the bars match the new values of the current row.
        PictureBox1.Refresh()

    End Sub

    Private Sub DataGridView1_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellValidated
        ' Clears the row error set by CellValidating once the cell has passed validation.
        Me.DataGridView1.Rows(e.RowIndex).ErrorText = ""
    End Sub


    Private Sub DataGridView1_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating

        ' Validation is skipped for the grid's placeholder row, so that moving through it does not
        ' trap the user.
        If DataGridView1.Rows(e.RowIndex).IsNewRow Then Exit Sub

        ' Only columns whose collection index lies between those of S63 and S8000 are checked.
        ' This range follows the bound property order, not the DisplayIndex set in Load.
        If e.ColumnIndex >= DataGridView1.Columns("S63").Index And e.ColumnIndex <= DataGridView1.Columns("S8000").Index Then

            Dim strWert As String
            Dim dblWert As Double
            Dim blnOk As Boolean

            ' Both "," and "." are accepted as decimal separators, because the text is normalised
            ' to "." and parsed with the invariant culture. For example, "65,5" becomes 65.5.
            strWert = e.FormattedValue.ToString.Replace(",", ".")
            blnOk = Double.TryParse(strWert, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dblWert)

            ' Text that does not parse, or a value above 200.0, cancels the edit and keeps the
            ' user in the cell. Negative numbers and exactly 200 pass.
            If Not blnOk OrElse dblWert > 200.0 Then
                e.Cancel = True
                If Sprache = Sprachen.deutsch Then
                    DataGridView1.Rows(e.RowIndex).ErrorText = "Nur Zahlen < 200 erlaubt!"
                Else
                    DataGridView1.Rows(e.RowIndex).ErrorText = "Only Numbers < 200 allowed!"
                End If
            Else
                ' Writes the parsed Double back so that the cell holds a number rather than the
                ' typed text, whatever the current culture's separator is.
                DataGridView1(e.ColumnIndex, e.RowIndex).Value = dblWert
            End If
        End If

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
        Spek_dB.SaveAsXML(ProjSetup.General.ProjectPath & "\" & ProjSetup.General.ProjectName & "_Spektren_dB.XML")
    End Sub

    ''' <summary>
    ''' OK button. It drops the undo snapshot, optionally hands the chosen row to QuellenEditor,
    ''' records the current UID, warns about duplicate UIDs, clears the sort and closes. Any
    ''' exception skips the remaining steps and closes the form anyway.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Try
            ' Once OK is pressed, the edits are kept. Deleting the snapshot means Undo_Spektren
            ' has nothing from this session to restore.
            Spek_dB.Del_Undo()
            If CopyRowFlag = True Then

                Dim wRow As New DataGridViewRow

                ' Uses the first selected row when there is a selection, and otherwise the row of
                ' the current cell. Without a current cell, this throws and the Catch closes the
                ' form.
                If DataGridView1.SelectedRows.Count = 0 Then
                    wRow = DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex)
                Else
                    wRow = DataGridView1.SelectedRows(0)
                End If

                If IsNothing(wRow) = False Then
                    Dim aSpek As New SpekternClass.Spektrum


                    ' Only the comment, the eight band levels and the UID are copied. Emission, Lw
                    ' and the hidden columns are not passed on.
                    aSpek.Kommentar = wRow.Cells("Kommentar").Value
                    aSpek.S63 = wRow.Cells("S63").Value
                    aSpek.S125 = wRow.Cells("S125").Value
                    aSpek.S250 = wRow.Cells("S250").Value
                    aSpek.S500 = wRow.Cells("S500").Value
                    aSpek.S1000 = wRow.Cells("S1000").Value
                    aSpek.S2000 = wRow.Cells("S2000").Value
                    aSpek.S4000 = wRow.Cells("S4000").Value
                    aSpek.S8000 = wRow.Cells("S8000").Value
                    aSpek.UID = wRow.Cells("UID").Value


                    ' QuellenEditor receives a fresh Spektrum object, not the bound row, so later
                    ' edits in this grid do not reach it.
                    QuellenEditor.GetNewSpektrum_from_Spekten_dB(aSpek)

                End If
                CopyRowFlag = False

            End If

            Dim Row As New DataGridViewRow
            Row = DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex)
            ' Records the UID of the current row for callers that read Akt_Spekt_ID after the form
            ' has closed.
            Akt_Spekt_ID = Row.Cells("UID").Value

            'Verify if there are any items with identical UIDs.
            Dim UID_Check_List As New Dictionary(Of String, Boolean)
            Dim Int_Err_Count As Int32 = 0
            Dim rowProperty As DataGridViewRow
            ' A duplicate is counted each time a UID reappears. Three rows with the same UID
            ' therefore count as 2.
            For Each rowProperty In DataGridView1.Rows
                If UID_Check_List.ContainsKey(rowProperty.Cells("UID").Value) = False Then
                    UID_Check_List.Add(rowProperty.Cells("UID").Value, True)
                Else
                    Int_Err_Count += 1
                End If
            Next rowProperty


            If Int_Err_Count > 0 Then
                MsgBox(CStr(Int_Err_Count) & " items with identical UID found!", MsgBoxStyle.Exclamation)
            End If


            ' The sort is removed before InitHashList runs, so the list is back in its unsorted
            ' order when it is rebuilt.
            Spek_dB.SpektrenBL.RemoveSort()
            Spek_dB.InitHashList()
            Me.Close()

        Catch ex As Exception

            ' Resets the copy request so that a failed OK does not leave it pending for the next
            ' time the form opens.
            CopyRowFlag = False
            Me.Close()

        End Try

    End Sub


    Private Sub SpektrenForm_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd

    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, _
ByVal e As System.Windows.Forms.MouseEventArgs) _
 Handles PictureBox1.MouseMove
        ' Stores the position and forces a repaint, so the highlighted bar follows the mouse.
        _mx = e.X
        _my = e.Y
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Draws nine bars for the current row (eight bands plus Emission), highlights the bar under
    ''' the mouse, writes its frequency and level in a white box at the right, and fills Panel1 from
    ''' the row's stored measurement fields when there are any.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint

        Dim grfx As Graphics = e.Graphics
        Dim curpen As New Pen(Color.Black, 2)
        Dim barwidth As Single = 20
        Dim centX As Integer
        Dim centY As Single
        Dim row As New DataGridViewRow


        Try


            ' Bars are 20 px wide and start at x = 26. A mouse at x = 75 gives trunc(49 / 20) = 2,
            ' which is the 250 Hz bar. Positions outside the chart are clamped to bars 0 and 8.
            centX = Math.Truncate((_mx - 26) / barwidth)

            If centX < 0 Then
                centX = 0
            End If


            If centX > 8 Then
                centX = 8
            End If


            ' With no current row, nothing is drawn.
            row = DataGridView1.CurrentRow
            If IsNothing(row) Then Exit Sub

            Dim AL_ColNames() As String = {"S63", "S125", "S250", "S500", "S1000", "S2000", "S4000", _
                                          "S8000", "Emission"}

            For i As Integer = 0 To 8 Step 1

                ' In spite of its name, centY is the bar's left x coordinate: 26, 46, 66 … 186 for
                ' bars 0 to 8.
                centY = i * barwidth + 26

                ' Bars are drawn at half scale from a baseline at y = 70. A 60 dB value gives a 30
                ' px high bar with its top at y = 40.
                Dim Level As Single = CType(row.Cells(AL_ColNames(i)).Value / 2, Single)

                Dim SpalteY As Single = CType(70 - (row.Cells(AL_ColNames(i)).Value / 2), Single)

                'Now clip with value of 0
                If Level < 0 Or SpalteY < 0 Then
                    ' Negative values and values above 140 (top above y = 0) are both drawn as a 1
                    ' px stub at the top edge instead of a bar.
                    Level = 1
                    SpalteY = 1
                End If


                If SpalteY < 0 Then SpalteY = 0

                ' The bar under the mouse gets a darker fill and a thicker 2 px outline inset by 2
                ' px. The others get a lighter fill and a 1 px outline.
                If i = centX Then
                    grfx.FillRectangle(New SolidBrush(System.Drawing.Color.FromArgb(99, 10, 10, 10)), centY, SpalteY, barwidth, Level)
                    grfx.DrawRectangle(curpen, centY + 2, SpalteY + 2, barwidth - 4, Level - 2)
                Else
                    grfx.FillRectangle(New SolidBrush(System.Drawing.Color.FromArgb(60, 10, 10, 10)), centY, SpalteY, barwidth, Level)
                    grfx.DrawRectangle(System.Drawing.Pens.Black, centY + 1, SpalteY, barwidth - 2, Level - 1)
                End If
            Next


            Dim Str1 As String = ""
            Dim Str2 As String = ""
            Dim format As New StringFormat()
            format.LineAlignment = StringAlignment.Center
            format.Alignment = StringAlignment.Near

            ' The level label always reads dB(A), whatever weighting the values actually carry.
            Str1 = CStr(row.Cells(AL_ColNames(centX)).Value & "dB(A)")
            Str2 = AL_ColNames(centX).Replace("S", "") & " Hz"


            ' Bar 8 is the Emission column. Removing "S" would leave "Emission Hz", so its caption
            ' becomes "Sum" instead.
            If centX = 8 Then Str2 = AL_ColNames(centX).Replace("Emission", "Sum")
            ' The white box at x = 230 covers the previous label before the new text is drawn, so
            ' old text does not show through.
            grfx.FillRectangle(Brushes.White, 230, 0, 80, 70)
            grfx.DrawString(Str2, New Font("Arial", 9), Brushes.Black, 233, 20, format)
            grfx.DrawString(Str1, New Font("Arial", 9), Brushes.Black, 233, 35, format)

            ' The stored measurement string is split on ";". Fields 3, 4, 5, 7, 8 and 9 fill the
            ' labels, matching the order the importers write in OrgMesswert. A missing field
            ' leaves its label with the text from the previous row.
            If row.Cells("OrginalSpektrum").Value <> "" Then

                Panel1.Visible = True

                Dim ArrStr As String
                ArrStr = row.Cells("OrginalSpektrum").Value.ToString

                Dim FirstSplit() As String = ArrStr.Split(";")

                If FirstSplit.Length > 3 Then Label2.Text = "LAeq: " & FirstSplit(3)

                If FirstSplit.Length > 4 Then Label3.Text = "LAFTmax: " & FirstSplit(4)

                If FirstSplit.Length > 5 Then Label4.Text = "LAF95: " & FirstSplit(5)

                If FirstSplit.Length > 7 Then Label5.Text = "Time: " & FirstSplit(7)

                If FirstSplit.Length > 8 Then Label6.Text = "Duration: " & FirstSplit(8)

                If FirstSplit.Length > 9 Then Label7.Text = "Name: " & FirstSplit(9)

            Else
                Panel1.Visible = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message)

        Finally
            ' The pen is created for each repaint and disposed here on every path, including an
            ' early Exit Sub or an exception.
            curpen.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' During a paste, a value the grid cannot store is only counted, so that one bad clipboard
    ''' cell does not open a message box per cell. At any other time the error is shown at once.
    ''' </summary>
    Private Sub DataGridView1_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError

        If Not Flag_Paste_Tabelle Then
            MsgBox(e.Exception.Message, MsgBoxStyle.Critical)
        Else
            Tabelle_Fehler = Tabelle_Fehler + 1
        End If
    End Sub

    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        ' Insert and Ctrl+V both paste at the current cell. F2 opens the same normalisation prompt
        ' as the menu item.
        If e.KeyCode = Keys.Insert Then
            PasteData(DataGridView1)
        End If

        If e.Control And e.KeyCode = Keys.V Then
            PasteData(DataGridView1)

        End If

        If e.KeyCode = Keys.F2 Then

            Normalize_Spectrum()


        End If

    End Sub

    Private Sub DataGridView1_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint
        ' Any row repaint, such as after a change of current row or a scroll, also refreshes the
        ' chart so that it shows the current row.
        PictureBox1.Refresh()
    End Sub

    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        Call Print_DataGridView(Me.DataGridView1)
    End Sub


    ''' <summary>
    ''' Pastes tab-separated clipboard text into the grid, starting at the current cell. It adds
    ''' rows to bs when the block reaches past the end, converts numeric text with "," as decimal
    ''' point, and reports how many cells failed.
    ''' </summary>
    Public Sub PasteData(ByRef dgv As DataGridView)

        Tabelle_Fehler = 0
        Flag_Paste_Tabelle = True

        ' The text is trimmed first, so trailing line breaks copied from a spreadsheet do not
        ' produce empty rows at the end.
        Dim Paste_Text As String = Clipboard.GetText().Trim
        Dim myLines() As String = Paste_Text.Split(Environment.NewLine)
        Dim myRows, iStart, jStart, values_per_Line As Integer
        Dim myValues() As String
        Dim i, j, k As Integer
        Dim Paste_String As String

        iStart = dgv.CurrentCellAddress.Y
        jStart = dgv.CurrentCellAddress.X

        ' Without a current cell, nothing is pasted. Because this exit comes after
        ' Flag_Paste_Tabelle was set, the flag stays True until the next completed paste.
        If iStart = -1 Or jStart = -1 Then Exit Sub

        myRows = myLines.Length

        ' The rows needed are added before any cell is written. For example, with 10 rows, current
        ' row 8 and 5 lines, 5 − (10 − 8) = 3 new Spektrum objects are appended through bs.
        If myRows > dgv.Rows.Count - iStart Then

            Dim Add_Rows As Integer
            Add_Rows = myRows - (dgv.Rows.Count - iStart)

            For i = 0 To Add_Rows - 1

                bs.Add(New SpekternClass.Spektrum)

            Next
        End If

        For i = 0 To myRows - 1

            ' An empty line writes nothing and does not advance the target row, so blank lines
            ' inside the block close up.
            If myLines(i) <> "" Then

                myValues = myLines(i).Split(vbTab)
                values_per_Line = myValues.Length
                j = jStart

                For k = 0 To values_per_Line - 1

                    ' Values beyond the last grid column are dropped for that line.
                    If j > dgv.ColumnCount - 1 Then
                        Exit For
                    End If



                    If iStart > dgv.Rows.Count - 1 Then Exit Sub


                    Dim cell As DataGridViewCell = dgv.Item(j, iStart)
                    Try
                        If myValues(k).TrimStart <> "" Then
                            Paste_String = myValues(k).TrimStart.Replace(",", ".")
                            ' After "," is replaced by ".", numeric text is stored as the number
                            ' from Val. So "63,5" is stored as 63.5, not as text.
                            If IsNumeric(Paste_String) Then

                                cell.Value = Val(Paste_String)

                            Else
                                ' Non-numeric text goes into any column except UID. A UID is
                                ' pasted only when the line holds a single value, so a
                                ' multi-column row cannot overwrite UIDs along with the band
                                ' values.
                                If dgv.Item(j, iStart).OwningColumn.Name <> "UID" Then
                                    cell.Value = myValues(k).TrimStart
                                Else
                                    If myValues.Length = 1 Then cell.Value = myValues(k).TrimStart
                                End If

                            End If

                        End If

                    Catch ex As Exception
                        ' An exception from a single cell is counted, and the paste moves on to
                        ' the next cell.
                        Tabelle_Fehler = Tabelle_Fehler + 1
                    End Try
                    cell = Nothing
                    j = j + 1
                Next

                iStart = iStart + 1
            End If

        Next


        If Tabelle_Fehler > 0 Then
            MsgBox(CStr(Tabelle_Fehler) & " Paste-Error(s) occured.", MsgBoxStyle.Critical)
        End If

        ' Ends paste mode and commits the edits to the list. From here on, DataError shows
        ' messages again.
        Flag_Paste_Tabelle = False
        bs.EndEdit()

    End Sub

    ''' <summary>
    ''' Write-only entry point that lets other code add a spectrum of SpektenToolbox type. It passes
    ''' through SpektenToolbox, and the result of GetSpektrum is what goes into bs.
    ''' </summary>
    Public WriteOnly Property AddSpektrum() As SpektenToolbox.Spektrum
        Set(ByVal value As SpektenToolbox.Spektrum)
            Dim wSpek As New SpektenToolbox

            wSpek.SetSpektrum1 = value

            bs.Add(wSpek.GetSpektrum)
        End Set
    End Property

    Private Sub MS_AddRow_Click(sender As Object, e As EventArgs) Handles MS_AddRow.Click
        bs.Add(New SpekternClass.Spektrum)
    End Sub

    Private Sub MS_InsertRow_Click(sender As Object, e As EventArgs) Handles MS_InsertRow.Click
        ' The new empty Spektrum is inserted at the current row's index, so it appears above the
        ' current row. This throws if there is no current row.
        Dim wInt As Integer = DataGridView1.CurrentRow.Index

        bs.Insert(wInt, New SpekternClass.Spektrum)

    End Sub

    Private Sub MS_DelRow_Click(sender As Object, e As EventArgs) Handles MS_DelRow.Click
        Dim wInt As Integer = DataGridView1.CurrentRow.Index
        ' Removes the current row from the shared list through bs. Only the undo snapshot taken at
        ' Load can bring it back, through Cancel.
        bs.RemoveAt(wInt)

    End Sub

    Private Sub MS_Paste_Click(sender As Object, e As EventArgs) Handles MS_Paste.Click
        PasteData(DataGridView1)
    End Sub

    Private Sub DataGridView1_CellContextMenuStripNeeded(sender As Object, e As DataGridViewCellContextMenuStripNeededEventArgs) Handles DataGridView1.CellContextMenuStripNeeded
        ' Right-clicking a cell first makes that cell current and clears the selection, so the
        ' menu's insert, delete and paste act on the clicked row. Headers (index −1) get no menu.
        If e.RowIndex > -1 And e.ColumnIndex > -1 Then
            DataGridView1.ClearSelection()
            DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
            e.ContextMenuStrip = Me.ContextMenu_Spek
        End If
    End Sub

    Private Sub ContextMenu_Spek_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenu_Spek.Opening
        ' Under Mono a right-click on the current cell begins its edit; it ends here, before a menu
        ' item moves the rows under it.
        DataGridView1.EndEdit()
    End Sub


    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        ' Cancel. The list is restored from the undo snapshot taken when the form loaded, which
        ' discards every edit, import and paste from this session.
        Spek_dB.Undo_Spektren()
        CopyRowFlag = False

        Me.Close()
    End Sub

    Private Sub ToolStripButton2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton2.Click
        ' Clears the sort on the underlying list, so the rows return to their stored order.
        Spek_dB.SpektrenBL.RemoveSort()

    End Sub

    ''' <summary>
    ''' Imports every measurement from an XML export file. It is gated by Check_XML_Language, and
    ''' each entry of BundKFiles.Speklist becomes one spectrum row via SpektenToolbox.
    ''' </summary>
    Private Sub ImportBUndKXMLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportBUndKXMLToolStripMenuItem.Click
        Dim dlgOpen As New OpenFileDialog

        With dlgOpen

            .Title = "B&K XML-Export"
            .Filter = "XML|*xml"
            If .ShowDialog() <> DialogResult.OK Then Exit Sub

        End With


        Dim BSpek As New SpektenToolbox
        Dim BundKFiles As New BundK
        Dim Mess As SpektenToolbox.Spektrum


        ' Files that fail the language check are not loaded at all. Only the message box explains
        ' why.
        If BundKFiles.Check_XML_Language(dlgOpen.FileName) = True Then

            BundKFiles.LoadXML(dlgOpen.FileName)

            For Each Messdaten_KVP As KeyValuePair(Of String, BundK.BK2250) In BundKFiles.Speklist


                Mess = New SpektenToolbox.Spektrum(Messdaten_KVP.Value.BandBreite, Messdaten_KVP.Value.FrqBew)
                Mess.Kommentar = Messdaten_KVP.Value.Datei

                Select Case Messdaten_KVP.Value.BandBreite

                    Case SpektenToolbox.SpekTyp.Oktavspektrum

                        If Messdaten_KVP.Value.Spektrum <> "" Then


                            ' With TiefFreqErw set, the stored values are passed on as they are.
                            ' Without it, the list is padded at the low end so that the first
                            ' value falls on the right band.
                            If Messdaten_KVP.Value.TiefFreqErw Then

                                Mess.AddValues = Split(Messdaten_KVP.Value.Spektrum, ";")

                            Else


                                Dim Temp_Split() As String = Split(Messdaten_KVP.Value.Spektrum, ";")

                                ' 15 slots pre-filled with −200. The measured values are copied
                                ' from slot 1 on, so slot 0 keeps −200. A 10-value octave list
                                ' fills slots 1 to 10 and leaves 11 to 14 at −200.
                                Dim Tempschar() As String = {"-200", "-200", "-200", "-200", "-200", "-200", "-200", _
                                "-200", "-200", "-200", "-200", "-200", "-200", "-200", "-200"}

                                ' ConstrainedCopy copies all or nothing. A source longer than the
                                ' 14 slots after slot 0 throws instead of being cut short.
                                Array.ConstrainedCopy(Temp_Split, 0, Tempschar, 1, Temp_Split.Length)

                                Mess.AddValues = Tempschar


                            End If


                        End If

                    Case SpektenToolbox.SpekTyp.Terzspektrum

                        If Messdaten_KVP.Value.Spektrum <> "" Then


                            If Messdaten_KVP.Value.TiefFreqErw Then

                                Mess.AddValues = Split(Messdaten_KVP.Value.Spektrum, ";")
                            Else

                                Dim Temp_Split() As String = Split(Messdaten_KVP.Value.Spektrum, ";")

                                ' 45 slots of −200 for third-octave data. The copy starts at slot
                                ' 3, so the three lowest bands keep −200 and at most 42 values
                                ' fit.
                                Dim Tempschar() As String = {"-200", "-200", "-200", "-200", "-200", "-200", "-200", _
                                                             "-200", "-200", "-200", "-200", "-200", "-200", "-200", "-200", _
                                                             "-200", "-200", "-200", "-200", "-200", "-200", "-200", "-200", _
                                                             "-200", "-200", "-200", "-200", "-200", "-200", "-200", "-200", _
                                                             "-200", "-200", "-200", "-200", "-200", "-200", "-200", "-200", _
                                                             "-200", "-200", "-200", "-200", "-200", "-200"}

                                Array.ConstrainedCopy(Temp_Split, 0, Tempschar, 3, Temp_Split.Length)

                                Mess.AddValues = Tempschar




                            End If

                        End If


                End Select

                ' Keeps the raw measurement record with the spectrum. Its ";" fields are what the
                ' Paint handler shows in Panel1.
                Mess.OrgMesswert = Messdaten_KVP.Value.OrgMesswert
                BSpek.SetSpektrum1 = Mess

                ' One BSpek instance is reused for all entries. Each SetSpektrum1/GetSpektrum pair
                ' produces the object added for that entry.
                bs.Add(BSpek.GetSpektrum)
            Next
        Else
            MsgBox("Please set the export language to invariant english (BZ5503).", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub SelectUsedSpectraToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectUsedSpectraToolStripMenuItem.Click
        SelectAllUsedSpektrums()

    End Sub

    ''' <summary>
    ''' Selects every row whose UID appears as a SPECT_ID field value on any shape of the GIS source
    ''' layers. Rows already selected stay selected, so the result adds to the current selection.
    ''' </summary>
    Sub SelectAllUsedSpektrums()

        Dim my_SPECT_ID As String
        Dim list_L As New List(Of String)
        Dim SpectList As New Dictionary(Of String, String)
        Dim LayerVec As TGIS_LayerVector
        Dim shpenm As TGIS_LayerVectorEnumerator
        Dim Shp As TGIS_Shape
        Dim val As String


        ' Only the layers that GetListofQuellenLayer(True) returns are scanned. A name that the
        ' GIS does not resolve to a vector layer is skipped.
        list_L = LayerV.GetListofQuellenLayer(True)

        my_SPECT_ID = ""

        For Each Layer As String In list_L


            LayerVec = CType(Form1.GIS.Get(Layer), TGIS_LayerVector)


            If IsNothing(LayerVec) = False Then

                ' Each layer maps "SPECT_ID" to its own field name. Layers without such a mapping
                ' (empty name) contribute nothing.
                my_SPECT_ID = LayerV.LayerListe(Layer).GetFeldName("SPECT_ID")


                If my_SPECT_ID = "" Then Continue For

                ' Enumerates every shape within the layer's full extent, so that all features are
                ' checked, not only the visible ones.
                shpenm = CType(LayerVec.Loop(LayerVec.Extent, , , , True), TatukGIS.NDK.TGIS_LayerVectorEnumerator)

                While shpenm.MoveNext
                    Shp = CType(shpenm.GetCurrent, TGIS_Shape)

                    val = Shp.GetField(my_SPECT_ID)


                    ' Each referenced UID is kept once, however many shapes share it. The
                    ' dictionary is used only as a set.
                    If IsNothing(val) = False Then
                        If SpectList.ContainsKey(val) = False Then
                            SpectList.Add(val, val)
                        End If
                    End If
                End While

            End If
        Next


        For Each row As DataGridViewRow In DataGridView1.Rows
            If SpectList.ContainsKey(row.Cells("UID").Value) Then
                row.Selected = True
            End If
        Next
    End Sub

    Private Sub SelectAllUnusedItemsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectAllUnusedItemsToolStripMenuItem.Click
        SelectAllUnusedSpektrums()
    End Sub

    ''' <summary>
    ''' Inverse of SelectAllUsedSpektrums. It selects the rows whose UID no source-layer shape
    ''' refers to, after building the same set of referenced UIDs in the same way.
    ''' </summary>
    Sub SelectAllUnusedSpektrums()

        Dim my_SPECT_ID As String
        Dim list_L As New List(Of String)
        Dim SpectList As New Dictionary(Of String, String)
        Dim LayerVec As TGIS_LayerVector
        Dim shpenm As TGIS_LayerVectorEnumerator
        Dim Shp As TGIS_Shape
        Dim val As String


        list_L = LayerV.GetListofQuellenLayer(True)

        my_SPECT_ID = ""

        For Each Layer As String In list_L


            LayerVec = CType(Form1.GIS.Get(Layer), TGIS_LayerVector)


            If IsNothing(LayerVec) = False Then

                my_SPECT_ID = LayerV.LayerListe(Layer).GetFeldName("SPECT_ID")


                If my_SPECT_ID = "" Then Continue For

                shpenm = CType(LayerVec.Loop(LayerVec.Extent, , , , True), TatukGIS.NDK.TGIS_LayerVectorEnumerator)

                While shpenm.MoveNext
                    Shp = CType(shpenm.GetCurrent, TGIS_Shape)

                    val = Shp.GetField(my_SPECT_ID)


                    If IsNothing(val) = False Then
                        If SpectList.ContainsKey(val) = False Then
                            SpectList.Add(val, val)
                        End If
                    End If
                End While

            End If
        Next


        For Each row As DataGridViewRow In DataGridView1.Rows
            ' The selection again adds to existing selections. Clear the selection first if only
            ' unused rows should remain marked.
            If SpectList.ContainsKey(row.Cells("UID").Value) = False Then
                row.Selected = True
            End If
        Next
    End Sub


    ''' <summary>
    ''' Variant for callers that already hold the set of referenced UIDs. It does only the selection
    ''' step, without scanning the GIS.
    ''' </summary>
    Public Sub SelectAllUsedSpektrums(ByVal speclist As Dictionary(Of String, String))
        For Each row As DataGridViewRow In DataGridView1.Rows
            If speclist.ContainsKey(row.Cells("UID").Value) Then
                row.Selected = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Prepares the grid for ExportDGVToCSV_only_SelectedRows with a UID map. It removes the listed
    ''' columns from this grid instance for good, then selects the rows whose UID is a key of
    ''' UID_List. The removed columns do not come back while the form exists.
    ''' </summary>
    Public Sub SelectUsedSpektrum_ReplaceUUID(ByVal UID_List As Dictionary(Of String, Int32))

        DataGridView1.Columns.Remove("OrginalSpektrum")
        DataGridView1.Columns.Remove("Ges")
        DataGridView1.Columns.Remove("Lw")
        DataGridView1.Columns.Remove("BezAbstand")
        DataGridView1.Columns.Remove("NumAdd")
        DataGridView1.Columns.Remove("Anz_Area")
        DataGridView1.Columns.Remove("Messbedingungen")
        DataGridView1.Columns.Remove("Number")

        For Each row As DataGridViewRow In DataGridView1.Rows
            If UID_List.ContainsKey(row.Cells("UID").Value) Then
                row.Selected = True
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the selected rows, column by column in collection order, to a UTF-16 file, with each
    ''' UID replaced by its number from UID_List. The delimiter is stripped out of each value, and a
    ''' row's last column gets no trailing delimiter.
    ''' </summary>
    Public Sub ExportDGVToCSV_only_SelectedRows(ByVal strExportFileName As String, ByVal UID_List As Dictionary(Of String, Int32), Optional ByVal blnWriteColumnHeaderNames As Boolean = False, Optional ByVal strDelimiterType As String = ",")

        Try

            Using objStreamWriter As New IO.StreamWriter(strExportFileName, False, System.Text.Encoding.Unicode)

            Dim strDelimiter As String = strDelimiterType
            Dim intNumberOfColumns As Integer = DataGridView1.Columns.Count - 1
            Dim strOutput As String = ""

            Dim intCounter As Integer
            Dim intRowCounter As Integer

            Dim aktCul As String = My.Application.Culture.Name
            ' The application culture is switched to invariant while writing, so numbers come out
            ' with "." as decimal point. The Finally block puts the previous culture back even
            ' when writing fails.
            My.Application.ChangeCulture("")
            Try

            If blnWriteColumnHeaderNames Then
                For intCounter = 0 To intNumberOfColumns
                    ' Header names with any delimiter characters removed. For example, with "," as
                    ' delimiter, "a,b" is written as "ab".
                    strOutput += Replace(DataGridView1.Columns(intCounter).Name, strDelimiter, "") & CStr(IIf(intCounter < intNumberOfColumns, strDelimiter, ""))
                Next intCounter
                objStreamWriter.WriteLine(strOutput)
            End If

            For intRowCounter = 0 To DataGridView1.Rows.Count - 1
                If DataGridView1.Rows(intRowCounter).Selected = True Then
                    strOutput = ""
                    For intCounter = 0 To intNumberOfColumns
                        If DataGridView1.Columns(intCounter).Name = "UID" Then
                            ' A UID that is not a key in UID_List raises an exception here. The
                            ' export then stops in the outer empty Catch, after the culture has
                            ' been restored.
                            strOutput += Replace(UID_List(DataGridView1.Rows(intRowCounter).Cells(intCounter).Value), strDelimiter, "") & CStr(IIf(intCounter < intNumberOfColumns, strDelimiter, ""))
                        ElseIf DataGridView1.Columns(intCounter).Name = "OrginalSpektrum" Then
                            ' For a non-empty stored measurement string, only field 7 is written,
                            ' the same field that Paint labels "Time".
                            If DataGridView1.Rows(intRowCounter).Cells(intCounter).Value <> "" Then
                                Dim myStr() As String = DataGridView1.Rows(intRowCounter).Cells(intCounter).Value.ToString.Split(";")
                                If myStr.Length > 7 Then strOutput += Replace(myStr(7), strDelimiter, "") & CStr(IIf(intCounter < intNumberOfColumns, strDelimiter, ""))
                            Else
                                strOutput += Replace(DataGridView1.Rows(intRowCounter).Cells(intCounter).Value, strDelimiter, "") & CStr(IIf(intCounter < intNumberOfColumns, strDelimiter, ""))
                            End If
                        Else
                            strOutput += Replace(DataGridView1.Rows(intRowCounter).Cells(intCounter).Value, strDelimiter, "") & CStr(IIf(intCounter < intNumberOfColumns, strDelimiter, ""))
                        End If
                    Next intCounter
                    objStreamWriter.WriteLine(strOutput)
                End If
            Next intRowCounter

            objStreamWriter.Close()
            Finally
                ' Runs on every path out of the writing block, including exceptions, so the
                ' application never stays in the invariant culture.
                My.Application.ChangeCulture(aktCul)
            End Try
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same export without the UID map. Every column value of each selected row is written as it
    ''' is, under the invariant culture.
    ''' </summary>
    Public Sub ExportDGVToCSV_only_SelectedRows(ByVal strExportFileName As String, Optional ByVal blnWriteColumnHeaderNames As Boolean = False, Optional ByVal strDelimiterType As String = ",")

        Try

            Dim objStreamWriter As New IO.StreamWriter(strExportFileName, False, System.Text.Encoding.Unicode)

            Dim strDelimiter As String = strDelimiterType
            Dim intNumberOfColumns As Integer = DataGridView1.Columns.Count - 1
            Dim strOutput As String = ""

            Dim intCounter As Integer
            Dim intRowCounter As Integer

            Dim aktCul As String = My.Application.Culture.Name
            My.Application.ChangeCulture("")
            Try

            If blnWriteColumnHeaderNames Then
                For intCounter = 0 To intNumberOfColumns
                    strOutput += Replace(DataGridView1.Columns(intCounter).Name, strDelimiter, "") & CStr(IIf(intCounter < intNumberOfColumns, strDelimiter, ""))
                Next intCounter
                objStreamWriter.WriteLine(strOutput)
            End If

            For intRowCounter = 0 To DataGridView1.Rows.Count - 1
                If DataGridView1.Rows(intRowCounter).Selected = True Then
                    strOutput = ""
                    For intCounter = 0 To intNumberOfColumns
                        strOutput += Replace(DataGridView1.Rows(intRowCounter).Cells(intCounter).Value, strDelimiter, "") & CStr(IIf(intCounter < intNumberOfColumns, strDelimiter, ""))
                    Next intCounter
                    objStreamWriter.WriteLine(strOutput)
                End If
            Next intRowCounter

            objStreamWriter.Close()
            Finally
                My.Application.ChangeCulture(aktCul)
            End Try
        Catch ex As Exception
        End Try
    End Sub


    Private Sub ExportToHtmlToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportToHtmlToolStripMenuItem.Click

        Dim SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog()

        SaveFileDialog1.InitialDirectory = "."
        SaveFileDialog1.Filter = "*.html|*.html"
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True


        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim FilePathName As String = SaveFileDialog1.FileName

            Dim blnSel, blnSelectAll As Boolean

            ' Passes whether any row is selected, so export_to_html knows whether to limit the
            ' output to the selection.
            If DataGridView1.SelectedRows.Count > 0 Then
                blnSel = True
            Else
                blnSel = False
            End If

            Rechenkern.RKern.export_to_html(FilePathName, "", Me.DataGridView1, blnSel)

        End If


    End Sub

    Private Sub CheckUIDsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckUIDsToolStripMenuItem.Click
        CheckUID()
    End Sub

    ''' <summary>
    ''' Counts repeated UIDs and selects every occurrence after the first, so that the duplicates
    ''' can be found and given new UIDs with CreateNewUIDs. Existing selections are kept.
    ''' </summary>
    Sub CheckUID()

        'Verify if there are any items with identical UIDs.
        Dim UID_Check_List As New Dictionary(Of String, Boolean)
        Dim Int_Err_Count As Int32 = 0
        For Each rowProperty As DataGridViewRow In DataGridView1.Rows
            If UID_Check_List.ContainsKey(rowProperty.Cells("UID").Value) = False Then
                UID_Check_List.Add(rowProperty.Cells("UID").Value, True)
            Else
                Int_Err_Count += 1
                ' Only the second and later rows with a given UID are selected. The first
                ' occurrence stays unmarked, so renewing the selected rows leaves one original.
                rowProperty.Selected = True
            End If
        Next rowProperty
        If Int_Err_Count > 0 Then

            If Sprache = Sprachen.deutsch Then
                MsgBox(CStr(Int_Err_Count) & " Einträger mit gleicher UID gefunden!", MsgBoxStyle.Critical)
            Else
                MsgBox(CStr(Int_Err_Count) & " items with identical UID found!", MsgBoxStyle.Critical)
            End If


        End If

    End Sub


    Private Sub ToolStripButton3_Click(sender As Object, e As EventArgs) Handles ToolStripButton3.Click
        ' Copies the grid to the clipboard, in the format that RKern.CopyDGVToClipboard uses.
        Rechenkern.RKern.CopyDGVToClipboard(Me.DataGridView1)
    End Sub

    Private Sub CreateNewUIDsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateNewUIDsToolStripMenuItem.Click

        ' Each selected row gets a fresh GUID string. This is the only way in this form to change
        ' UIDs, since the UID column is read-only.
        For Each rowProperty As DataGridViewRow In DataGridView1.SelectedRows
            rowProperty.Cells("UID").Value = System.Guid.NewGuid.ToString
        Next rowProperty

    End Sub

    Private Sub ToolStripTextBox1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripTextBox1.Click
        ' Clears the placeholder caption on the first click, so that it is not used as a search
        ' pattern.
        If ToolStripTextBox1.Text = "Suchen" Or ToolStripTextBox1.Text = "Search" Then
            ToolStripTextBox1.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Search cursor shared by the Enter search and the forward and backward buttons. It holds the
    ''' row and the column at which the next search continues.
    ''' </summary>
    Dim actSearchRow, actSearchCol As Integer

    ''' <summary>
    ''' On Enter, searches from the top left, row by row, for the first cell whose text matches the
    ''' box text under the VB Like operator. So "*kHz*" finds any cell containing kHz, and plain
    ''' text must match the whole cell. Unlike the buttons, this search also lands on hidden cells.
    ''' </summary>
    Private Sub ToolStripTextBox1_KeyUp(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox1.KeyUp
        'Search implementation
        If e.KeyData = Keys.Enter Then
            'Actual cell
            actSearchRow = 0
            actSearchCol = 0

            For i As Integer = 0 To Me.DataGridView1.Rows.Count - 1 Step 1
                For j As Integer = 0 To Me.DataGridView1.ColumnCount - 1 Step 1
                    Dim v As String
                    If Not IsNothing(DataGridView1.Item(j, i).Value) Then
                        v = DataGridView1.Item(j, i).Value.ToString
                        If v Like ToolStripTextBox1.Text Then
                            Me.DataGridView1.CurrentCell = DataGridView1.Item(j, i)
                            actSearchRow = i
                            ' The cursor is placed one column past the hit, so that the next
                            ' forward search does not find the same cell again.
                            actSearchCol = j + 1
                            Exit Sub
                        End If
                    End If
                Next
            Next

        End If

    End Sub

    ''' <summary>
    ''' Searches backward from the cursor, right to left within a row and then upward. Only visible
    ''' cells count, and the cursor ends one column before the hit. For example, a hit at row 4,
    ''' column 0 leaves column −1, so the next backward search starts at the end of row 3.
    ''' </summary>
    Private Sub ToolStripButton4_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton4.Click
        'Search backwards

        For i As Integer = actSearchRow To 0 Step -1
            For j As Integer = Math.Min(actSearchCol, Me.DataGridView1.ColumnCount - 1) To 0 Step -1
                If j > -1 Then
                    If Not IsNothing(DataGridView1.Item(j, i).Value) Then
                        Dim v As String = DataGridView1.Item(j, i).Value.ToString
                        If v Like ToolStripTextBox1.Text Then
                            If DataGridView1.Item(j, i).Visible = True Then
                                Me.DataGridView1.CurrentCell = DataGridView1.Item(j, i)
                                actSearchRow = i
                                actSearchCol = j - 1
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            Next
            ' Each row above starts again from its last column.
            actSearchCol = Me.DataGridView1.ColumnCount - 1
        Next
    End Sub

    ''' <summary>
    ''' Forward counterpart of the backward search. It scans from the cursor, rightward and then
    ''' down through the rows, visible cells only, and leaves the cursor one column past the hit.
    ''' </summary>
    Private Sub ToolStripButton5_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton5.Click
        'Search forward

        For i As Integer = actSearchRow To Me.DataGridView1.Rows.Count - 1 Step 1
            For j As Integer = actSearchCol To Me.DataGridView1.ColumnCount - 1 Step 1
                If j > -1 Then
                    If Not IsNothing(DataGridView1.Item(j, i).Value) Then
                        Dim v As String = DataGridView1.Item(j, i).Value.ToString
                        If v Like ToolStripTextBox1.Text Then
                            If Me.DataGridView1.Item(j, i).Visible = True Then
                                Me.DataGridView1.CurrentCell = DataGridView1.Item(j, i)
                                actSearchRow = i
                                actSearchCol = j + 1
                                Exit Sub
                            End If
                        End If
                    End If
                End If
            Next
            ' Each row below starts again from column 0.
            actSearchCol = 0
        Next
    End Sub

    Private Sub NormalizeSpectrumToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NormSpectrumToolStripMenuItem.Click

        Normalize_Spectrum()

    End Sub

    ''' <summary>
    ''' Shifts every band of the current row by the same dB amount so that the summed level equals
    ''' the entered value. Adding d dB to each band raises the energetic sum by exactly d dB.
    ''' </summary>
    Sub Normalize_Spectrum()

        Dim Eingabe As String
        Dim strPrompt, strTitle As String

        If Sprache = Sprachen.deutsch Then

            strPrompt = "Bitte geben Sie die neue Summe ein"
            strTitle = "Spektren dBase"

        Else

            strPrompt = "Enter new Sound-Level"
            strTitle = "Spectren dBase"

        End If

        ' An InputBox that is cancelled or left empty returns "", which ends the method without a
        ' change. "," is accepted as decimal point.
        Eingabe = InputBox(strPrompt, strTitle).Replace(",", ".")

        If Eingabe = "" Then Exit Sub

        Dim Summe As Double

        Try


            ' Only values strictly between −200 and 200 are applied. Text that Val cannot read
            ' yields 0, which is accepted.
            If (Val(Eingabe) > -200.0) And (Val(Eingabe) < 200.0) Then

                Summe = Val(Eingabe)

                Dim myRow As Integer = DataGridView1.CurrentRow.Index
                ' Example: Emission 79.03 and input 85 give difNew = 5.97. A 70 dB band becomes
                ' 75.97.
                Dim difNew As Double = Summe - DataGridView1("Emission", myRow).Value

                DataGridView1("S63", myRow).Value = Math.Round(DataGridView1("S63", myRow).Value + difNew, 2)
                DataGridView1("S125", myRow).Value = Math.Round(DataGridView1("S125", myRow).Value + difNew, 2)
                DataGridView1("S250", myRow).Value = Math.Round(DataGridView1("S250", myRow).Value + difNew, 2)
                DataGridView1("S500", myRow).Value = Math.Round(DataGridView1("S500", myRow).Value + difNew, 2)

                DataGridView1("S1000", myRow).Value = Math.Round(DataGridView1("S1000", myRow).Value + difNew, 2)
                DataGridView1("S2000", myRow).Value = Math.Round(DataGridView1("S2000", myRow).Value + difNew, 2)
                DataGridView1("S4000", myRow).Value = Math.Round(DataGridView1("S4000", myRow).Value + difNew, 2)
                DataGridView1("S8000", myRow).Value = Math.Round(DataGridView1("S8000", myRow).Value + difNew, 2)


                ' Emission is set to the target directly rather than summed again. Lw is not
                ' touched here, because writes from code do not raise CellEndEdit.
                DataGridView1("Emission", myRow).Value = Summe

            Else

                MsgBox("Wrong Input Value!", MsgBoxStyle.Critical)

            End If

        Catch ex As Exception

        End Try

    End Sub

    Private Sub ToAweightToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ToAweightToolStripMenuItem.Click


        Try

            Dim AkRow As Integer = DataGridView1.CurrentRow.Index
            Dim Dev As New SpektenToolbox

            ' Each run adds the A-weighting corrections again, because nothing records that a row
            ' is already weighted. Writes from code do not raise CellEndEdit, so the handler is
            ' called afterwards to recompute Emission and Lw.
            DataGridView1("S63", AkRow).Value = DataGridView1("S63", AkRow).Value + Dev.ABewertung(SpektenToolbox.Frequenz.N18F63)
            DataGridView1("S125", AkRow).Value = DataGridView1("S125", AkRow).Value + Dev.ABewertung(SpektenToolbox.Frequenz.N21F125)
            DataGridView1("S250", AkRow).Value = DataGridView1("S250", AkRow).Value + Dev.ABewertung(SpektenToolbox.Frequenz.N24F250)
            DataGridView1("S500", AkRow).Value = DataGridView1("S500", AkRow).Value + Dev.ABewertung(SpektenToolbox.Frequenz.N27F500)

            DataGridView1("S1000", AkRow).Value = DataGridView1("S1000", AkRow).Value + Dev.ABewertung(SpektenToolbox.Frequenz.N30F1000)
            DataGridView1("S2000", AkRow).Value = DataGridView1("S2000", AkRow).Value + Dev.ABewertung(SpektenToolbox.Frequenz.N33F2000)
            DataGridView1("S4000", AkRow).Value = DataGridView1("S4000", AkRow).Value + Dev.ABewertung(SpektenToolbox.Frequenz.N36F4000)
            DataGridView1("S8000", AkRow).Value = DataGridView1("S8000", AkRow).Value + Dev.ABewertung(SpektenToolbox.Frequenz.N39F8000)
            DataGridView1_CellEndEdit(DataGridView1, New DataGridViewCellEventArgs(DataGridView1.Columns("S8000").Index, AkRow))

        Catch ex As Exception
        End Try


    End Sub

    ''' <summary>
    ''' Imports one third-octave spectrum for each data line of the chosen tab-separated text files.
    ''' Band columns start at the "Lfeq" header column, and the LAeq, LAF(max) and LAF,95.0%_7
    ''' columns are kept in OrgMesswert. A failure in one file skips the rest of that file only.
    ''' </summary>
    Private Sub ImportNorsonicToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportNorsonicToolStripMenuItem.Click

        Dim dlgOpen As New OpenFileDialog
        Dim BSpek As New SpektenToolbox



        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub


        With dlgOpen


            .Title = "Norsonic Import"
            .Filter = "(.txt)|*.txt"
            .DefaultExt = "txt"
            .FilterIndex = 1
            .Multiselect = True


        End With


        Dim file As String
        Dim Lines() As String
        Dim myLine As String
        Dim TextLine() As String


        If dlgOpen.ShowDialog = DialogResult.OK Then



            Dim paths() As String = dlgOpen.FileNames

            For Each file In paths
                Try

                    myLine = My.Computer.FileSystem.ReadAllText(file)

                    ' Splitting on CR alone leaves the LF at the start of each following line.
                    ' That is why data lines are recognised by a first field of LF followed by
                    ' "0".
                    Lines = myLine.Split(vbCr)

                    Dim i, iLAeq, iLAeqA, LAF95, LAFTmax, LAFTM5 As Integer


                    i = 0
                    ' Column 5 is used for the first band when the header has no "Lfeq" column.
                    iLAeq = 5

                    Dim loaded As Boolean = False
                    Dim j As Integer

                    For j = 0 To Lines.Length - 1

                        ' The header line sets the column indices and switches on the reading of
                        ' data lines. Lines before it are ignored.
                        If Lines(j).Contains("Period:" & vbTab & "Time:") Then

                            loaded = True

                            TextLine = Lines(j).Split(vbTab)

                            For n = 0 To TextLine.Length - 1

                                If TextLine(n) = "Lfeq" Then iLAeq = n

                                If TextLine(n) = "LAeq" Then iLAeqA = n

                                If TextLine(n) = "LAF(max)" Then LAFTmax = n

                                If TextLine(n) = "LAF(TM5)" Then LAFTM5 = n

                                If TextLine(n) = "LAF,95.0%_7" Then LAF95 = n

                            Next

                        End If

                        If loaded = True Then

                            TextLine = Lines(j).Split(vbTab)
                            ' Only lines whose first tab field is exactly LF plus "0" become
                            ' spectra. Field 1 serves as both the comment and the name shown as
                            ' Time and Name.
                            If TextLine(0) = vbLf & "0" Then

                                Dim Mess As New SpektenToolbox.Spektrum(SpektenToolbox.SpekTyp.Terzspektrum, SpektenToolbox.FreqBewertung.Z)
                                Dim OrgMess As BundK.BK2250

                                Mess.Kommentar = TextLine(1)

                                ' 36 consecutive columns from iLAeq are mapped to the third-octave
                                ' bands named 6.3 Hz to 20 kHz. A line with fewer columns throws,
                                ' which ends the import of this file.
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N08F6_3, Val(TextLine(iLAeq).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N09F8, Val(TextLine(iLAeq + 1).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N10F10, Val(TextLine(iLAeq + 2).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N11F12_5, Val(TextLine(iLAeq + 3).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N12F16, Val(TextLine(iLAeq + 4).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N13F20, Val(TextLine(iLAeq + 5).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N14F25, Val(TextLine(iLAeq + 6).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N15F31_5, Val(TextLine(iLAeq + 7).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N16F40, Val(TextLine(iLAeq + 8).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N17F50, Val(TextLine(iLAeq + 9).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N18F63, Val(TextLine(iLAeq + 10).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N19F80, Val(TextLine(iLAeq + 11).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N20F100, Val(TextLine(iLAeq + 12).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N21F125, Val(TextLine(iLAeq + 13).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N22F160, Val(TextLine(iLAeq + 14).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N23F200, Val(TextLine(iLAeq + 15).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N24F250, Val(TextLine(iLAeq + 16).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N25F315, Val(TextLine(iLAeq + 17).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N26F400, Val(TextLine(iLAeq + 18).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N27F500, Val(TextLine(iLAeq + 19).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N28F630, Val(TextLine(iLAeq + 20).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N29F800, Val(TextLine(iLAeq + 21).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N30F1000, Val(TextLine(iLAeq + 22).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N31F1250, Val(TextLine(iLAeq + 23).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N32F1600, Val(TextLine(iLAeq + 24).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N33F2000, Val(TextLine(iLAeq + 25).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N34F2500, Val(TextLine(iLAeq + 26).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N35F3150, Val(TextLine(iLAeq + 27).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N36F4000, Val(TextLine(iLAeq + 28).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N37F5000, Val(TextLine(iLAeq + 29).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N38F6300, Val(TextLine(iLAeq + 30).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N39F8000, Val(TextLine(iLAeq + 31).Replace(",", ".")))

                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N40F10000, Val(TextLine(iLAeq + 32).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N41F12500, Val(TextLine(iLAeq + 33).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N42F16000, Val(TextLine(iLAeq + 34).Replace(",", ".")))
                                Mess.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N43F20000, Val(TextLine(iLAeq + 35).Replace(",", ".")))

                                OrgMess.FrqBew = SpektenToolbox.FreqBewertung.Z
                                OrgMess.BandBreite = SpektenToolbox.SpekTyp.Terzspektrum
                                OrgMess.TiefFreqErw = True
                                ' The level columns default to index 0 when their header is
                                ' missing, so the first field is read in their place.
                                OrgMess.LAeq = Val(TextLine(iLAeqA).Replace(",", "."))
                                OrgMess.LAFTmax = Val(TextLine(LAFTmax).Replace(",", "."))
                                OrgMess.LAF95 = Val(TextLine(LAF95).Replace(",", "."))
                                OrgMess.StartZeit = TextLine(1)
                                OrgMess.Messdauer = "-"

                                OrgMess.Datei = TextLine(1)
                                OrgMess.Spektrum = ""

                                ' Builds the ";"-separated record in the field order the Paint
                                ' handler reads: 3 LAeq, 4 LAFTmax, 5 LAF95, 7 start time, 8
                                ' duration, 9 name.
                                Mess.OrgMesswert = CStr(OrgMess.FrqBew) & ";" & CStr(OrgMess.BandBreite) & ";" & _
                                    CStr(OrgMess.TiefFreqErw) & ";" & CStr(OrgMess.LAeq) & ";" & CStr(OrgMess.LAFTmax) & ";" & _
                                    CStr(OrgMess.LAF95) & ";;" & OrgMess.StartZeit & ";" & OrgMess.Messdauer & ";" & _
                                        OrgMess.Datei & ";;;;;;" & OrgMess.Spektrum


                                BSpek.SetSpektrum1 = Mess

                                ' Each data line becomes its own row. BSpek is reused for all of
                                ' them.
                                bs.Add(BSpek.GetSpektrum)


                            End If

                        End If

                    Next


                Catch ex As Exception

                End Try
            Next
        End If

    End Sub

    ''' <summary>
    ''' Imports third-octave spectra in two steps. It reads level data from the chosen cumulative
    ''' CSV, then the band data from a sibling file, and adds a row for each measurement name found
    ''' in both.
    ''' </summary>
    Private Sub ImportSinusCasellaCumulativeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportSinusCasellaCumulativeToolStripMenuItem.Click
        Dim dlgOpen As New OpenFileDialog
        Dim BSpek As New SpektenToolbox
        Dim Pfad_Cumulative As String = "" ' new string
        Dim SpekDic1_3rdOct_Cas As New Dictionary(Of String, SpektenToolbox.Spektrum)

        'Check if the Project Folder is already selected.
        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub

        With dlgOpen

            .Title = "Import: Sinus Casella Output (Cumulative)"
            .Filter = "(.csv)|*.csv"
            .DefaultExt = "csv"
            .FilterIndex = 1
            .Multiselect = False

        End With

        Dim file As String
        Dim Lines() As String
        Dim myLine As String
        Dim TextLine() As String

        Dim myBkMeas As BundK.BK2250
        Dim SpekDic1_3rdOct_SIN As New Dictionary(Of String, BundK.BK2250)


        If dlgOpen.ShowDialog = DialogResult.OK Then


            ' The band file is expected next to the chosen one, with "Cumulative" in its path
            ' replaced by "OctaveOneThird". For example, "x_Cumulative.csv" becomes
            ' "x_OctaveOneThird.csv".
            Pfad_Cumulative = dlgOpen.FileNames(0).Replace("Cumulative", "OctaveOneThird")

            Dim paths() As String = dlgOpen.FileNames

            For Each file In paths
                Try

                    myLine = My.Computer.FileSystem.ReadAllText(file)

                    Lines = myLine.Split(vbCr)

                    Dim i, iLAeq, LAF95, LAFTmax, LAFTM5 As Integer
                    i = 0
                    iLAeq = 5

                    ' Schleife öffnen...
                    For j As Integer = 1 To Lines.Length - 2 'Die letzte Zeile hat keine Zeichen, daher -2, Sonst Fehlermeldung.

                        ' Fields are split on "," with their quotes stripped later, so a quoted
                        ' value that itself contains a comma would shift the following columns.
                        TextLine = Lines(j).Split(",")

                        myBkMeas = Nothing

                        myBkMeas.FrqBew = SpektenToolbox.FreqBewertung.Z
                        myBkMeas.BandBreite = SpektenToolbox.SpekTyp.Terzspektrum
                        myBkMeas.TiefFreqErw = True
                        ' LAeq, LAFTmax and LAF95 are read from the fixed columns 58, 34 and 87 of
                        ' each line.
                        myBkMeas.LAeq = Val(TextLine(58).Replace(",", ".").Replace("""", ""))
                        myBkMeas.LAFTmax = Val(TextLine(34).Replace(",", ".").Replace("""", ""))
                        myBkMeas.LAF95 = Val(TextLine(87).Replace(",", ".").Replace("""", ""))
                        myBkMeas.StartZeit = TextLine(6)
                        ' Column 7 is divided by 1000 and given " Sek.". For example, "90000"
                        ' becomes "90 Sek.".
                        myBkMeas.Messdauer = CStr(Val(TextLine(7).Replace("""", "")) / 1000.0) & " Sek."
                        myBkMeas.Datei = TextLine(0)
                        myBkMeas.Spektrum = ""

                        Dim myKey As String = TextLine(0).Replace("""", "")
                        ' Keyed by the trimmed first column. A repeated key throws, and the empty
                        ' Catch then drops the rest of the file.
                        SpekDic1_3rdOct_SIN.Add(myKey.Trim, myBkMeas)

                    Next

                Catch ex As Exception

                End Try
            Next

        End If

        'Include the 1/3rd octave data.
        Try

            ' If the derived band file does not exist, nothing is imported, even though the level
            ' data was read.
            If System.IO.File.Exists(Pfad_Cumulative) = True Then

                Dim myLine_Cas As String
                Dim Lines_Cas() As String
                Dim TextLine_Cas() As String


                myLine_Cas = My.Computer.FileSystem.ReadAllText(Pfad_Cumulative)

                Lines_Cas = myLine_Cas.Split(vbCr)

                ' Schleife öffnen...
                For j As Integer = 1 To Lines_Cas.Length - 2 'Die letzte Zeile hat keine Zeichen, daher -2, Sonst Fehlermeldung.

                    TextLine_Cas = Lines_Cas(j).Split(",")

                    ' Only lines whose column 4 equals "7" are taken from the band file.
                    If TextLine_Cas(4).Replace("""", "") = "7" Then


                        Dim Mess_Cas As New SpektenToolbox.Spektrum(SpektenToolbox.SpekTyp.Terzspektrum, SpektenToolbox.FreqBewertung.Z)

                        ' Columns 5 to 37 map to the 33 third-octave bands from 12.5 Hz to 20 kHz.
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N11F12_5, Val(TextLine_Cas(5).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N12F16, Val(TextLine_Cas(6).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N13F20, Val(TextLine_Cas(7).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N14F25, Val(TextLine_Cas(8).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N15F31_5, Val(TextLine_Cas(9).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N16F40, Val(TextLine_Cas(10).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N17F50, Val(TextLine_Cas(11).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N18F63, Val(TextLine_Cas(12).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N19F80, Val(TextLine_Cas(13).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N20F100, Val(TextLine_Cas(14).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N21F125, Val(TextLine_Cas(15).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N22F160, Val(TextLine_Cas(16).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N23F200, Val(TextLine_Cas(17).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N24F250, Val(TextLine_Cas(18).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N25F315, Val(TextLine_Cas(19).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N26F400, Val(TextLine_Cas(20).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N27F500, Val(TextLine_Cas(21).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N28F630, Val(TextLine_Cas(22).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N29F800, Val(TextLine_Cas(23).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N30F1000, Val(TextLine_Cas(24).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N31F1250, Val(TextLine_Cas(25).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N32F1600, Val(TextLine_Cas(26).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N33F2000, Val(TextLine_Cas(27).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N34F2500, Val(TextLine_Cas(28).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N35F3150, Val(TextLine_Cas(29).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N36F4000, Val(TextLine_Cas(30).Replace(",", ".").Replace("""", "")))

                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N37F5000, Val(TextLine_Cas(31).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N38F6300, Val(TextLine_Cas(32).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N39F8000, Val(TextLine_Cas(33).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N40F10000, Val(TextLine_Cas(34).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N41F12500, Val(TextLine_Cas(35).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N42F16000, Val(TextLine_Cas(36).Replace(",", ".").Replace("""", "")))
                        Mess_Cas.AddValue = New SpektenToolbox.SpekValue(SpektenToolbox.Frequenz.N43F20000, Val(TextLine_Cas(37).Replace(",", ".").Replace("""", "")))
                        ' Column 1 is the key for the join with the level data, and it is also
                        ' used as the spectrum's comment.
                        Dim Dict_Key As String = TextLine_Cas(1).Replace("""", "")
                        Mess_Cas.Kommentar = Dict_Key.Trim

                        SpekDic1_3rdOct_Cas.Add(Dict_Key.Trim, Mess_Cas)
                    End If
                Next



                ' Only measurements present in both files are imported. Each gets the level data
                ' attached as OrgMesswert, in the same field order as the text import.
                For Each Messdaten_KVP_Sin As KeyValuePair(Of String, BundK.BK2250) In SpekDic1_3rdOct_SIN

                    If SpekDic1_3rdOct_Cas.ContainsKey(Messdaten_KVP_Sin.Key) = True Then

                        Dim Mess_Spekt As SpektenToolbox.Spektrum = SpekDic1_3rdOct_Cas.Item(Messdaten_KVP_Sin.Key)

                        Mess_Spekt.OrgMesswert = CStr(Messdaten_KVP_Sin.Value.FrqBew) & ";" & CStr(Messdaten_KVP_Sin.Value.BandBreite) & ";" & _
                        CStr(Messdaten_KVP_Sin.Value.TiefFreqErw) & ";" & CStr(Messdaten_KVP_Sin.Value.LAeq) & ";" & CStr(Messdaten_KVP_Sin.Value.LAFTmax) & ";" & _
                        CStr(Messdaten_KVP_Sin.Value.LAF95) & ";;" & Messdaten_KVP_Sin.Value.StartZeit & ";" & Messdaten_KVP_Sin.Value.Messdauer & ";" & _
                            Messdaten_KVP_Sin.Value.Datei & ";;;;;;" & Messdaten_KVP_Sin.Value.Spektrum


                        BSpek.SetSpektrum1 = Mess_Spekt

                        bs.Add(BSpek.GetSpektrum)

                    End If
                Next

            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Reads semicolon-separated spectra, skipping the first line as header, and adds one row per
    ''' line with 12 or 11 fields. Lines with any other count are ignored.
    ''' </summary>
    Private Sub ImportCsvToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportCsvToolStripMenuItem.Click
        Dim dlgOpen As New OpenFileDialog
        Dim BSpek As New SpektenToolbox
        Dim Pfad_Cumulative As String = "" ' new string
        Dim SpekDic1_3rdOct_Cas As New Dictionary(Of String, SpektenToolbox.Spektrum)

        'Check if the Project Folder is already selected.
        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub

        With dlgOpen

            .Title = "Import: Spektren aus csv-Datei"
            .Filter = "(.csv)|*.csv"
            .DefaultExt = "csv"
            .FilterIndex = 1
            .Multiselect = False

        End With

        Dim SpekDic1_3rdOct_SIN As New Dictionary(Of String, BundK.BK2250)


        Dim reloadDGV As Boolean = False

        If dlgOpen.ShowDialog = DialogResult.OK Then

            Pfad_Cumulative = dlgOpen.FileNames(0)

            For Each file In dlgOpen.FileNames
                Try

                    ' Read with the system's default ANSI encoding. The export below, however,
                    ' writes UTF-16.
                    Dim myLine As String = My.Computer.FileSystem.ReadAllText(file, System.Text.Encoding.Default)

                    Dim Lines() As String = myLine.Split(vbCr)

                    For i = 1 To Lines.Length - 1

                        ' Splitting on CR leaves an LF at the start of each line. It is trimmed
                        ' before the fields are split.
                        Dim Values() As String = Lines(i).TrimStart(ControlChars.Lf).Split(";")

                        ' 12 fields match the layout ExportCsv writes: comment, eight bands, sum,
                        ' Messbedingungen, UID.
                        If Values.Length = 12 Then

                            ' Values(9), the Sum column, is not passed on. Val reads only "." as
                            ' the decimal point, so commas are turned into dots first.
                            bs.Add(New SpekternClass.Spektrum(Values(0), Val(Values(1).Replace(",", ".")), Val(Values(2).Replace(",", ".")), Val(Values(3).Replace(",", ".")), Val(Values(4).Replace(",", ".")), Val(Values(5).Replace(",", ".")), Val(Values(6).Replace(",", ".")), _
                                               Val(Values(7).Replace(",", ".")), Val(Values(8).Replace(",", ".")), "", Values(11), Values(10)))
                            reloadDGV = True
                        End If

                        ' 11-field lines pass the bands through Val without converting ",". A
                        ' German decimal such as "65,5" is therefore read as 65.
                        If Values.Length = 11 Then

                            bs.Add(New SpekternClass.Spektrum(Values(0), Val(Values(1)), Val(Values(2)), Val(Values(3)), Val(Values(4)), Val(Values(5)), Val(Values(6)), _
                                               Val(Values(7)), Val(Values(8)), "", "", Values(10)))

                        End If

                    Next


                Catch ex As Exception

                End Try
            Next

            ' The UID check runs only when at least one 12-field line, which carries a UID, was
            ' imported, since those UIDs may repeat ones already in the list.
            If reloadDGV = True Then

                Call CheckUID()

            End If

        End If
    End Sub

    ''' <summary>
    ''' Writes every grid row as a ";"-separated line under a fixed header, in the 12-field layout
    ''' that ImportCsv reads back.
    ''' </summary>
    Private Sub ExportCsvToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportCsvToolStripMenuItem.Click
        Dim dlgSaveFile As New SaveFileDialog
        Dim BSpek As New SpektenToolbox
        Dim Pfad_Cumulative As String = "" ' new string
        Dim SpekDic1_3rdOct_Cas As New Dictionary(Of String, SpektenToolbox.Spektrum)

        'Check if the Project Folder is already selected.
        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub

        With dlgSaveFile

            .Title = "Import: Spektren aus csv-Datei"
            .Filter = "(.csv)|*.csv"
            .DefaultExt = "csv"
            .FilterIndex = 1

        End With

        Dim SpekDic1_3rdOct_SIN As New Dictionary(Of String, BundK.BK2250)


        Dim reloadDGV As Boolean = False

        If dlgSaveFile.ShowDialog = DialogResult.OK Then

            Pfad_Cumulative = dlgSaveFile.FileNames(0)

            Try

                ' Create a StreamWriter and open the file.
                Dim objStreamWriter As New IO.StreamWriter(Pfad_Cumulative, False, System.Text.Encoding.Unicode)

                Dim strDelimiter As String = ";"
                Dim intNumberOfColumns As String = ""

                Dim strOutput As String

                ' The header names match the column captions set in Load, not the property names.
                objStreamWriter.WriteLine("Kommentar;63 Hz;125 Hz;250 Hz;500 Hz;1 kHz;2 kHz;4 kHz;8 kHz;Sum.;Messbedingungen;UID")

                For Each row As DataGridViewRow In DataGridView1.Rows

                    ' Values are joined with & and formatted in the current culture, so decimals
                    ' may be written with ",". The 12-field import converts these back. A ";"
                    ' inside the comment would shift the fields on re-import.
                    strOutput = row.Cells("Kommentar").Value & ";" & row.Cells("S63").Value & ";" & _
                    row.Cells("S125").Value & ";" & row.Cells("S250").Value & ";" & row.Cells("S500").Value & ";" & row.Cells("S1000").Value & ";" & _
                    row.Cells("S2000").Value & ";" & row.Cells("S4000").Value & ";" & row.Cells("S8000").Value & ";" & row.Cells("Emission").Value & ";" & row.Cells("Messbedingungen").Value & ";" & _
                    row.Cells("UID").Value

                    objStreamWriter.WriteLine(strOutput)

                Next

                objStreamWriter.Close()


            Catch ex As Exception

            End Try



        End If
    End Sub

    Private Sub DataGridView1_Sorted(sender As Object, e As EventArgs) Handles DataGridView1.Sorted

    End Sub
End Class
