' Edits the shared list Zug_dB_Schall_03_12.ZugBL of train rows for a Schall 03 2012 emission
' calculation, in a grid bound to that list through the BindingSource bs. Rows come in by a plain
' add or insert, by pasting tab-separated clipboard text at the current cell, or from template
' menus that append one row per vehicle type of a named train. The right-click menu writes a
' vehicle type and its axle count into the row under the mouse. Whenever bs changes position, the
' grid's current row goes through a one-row Schall03_12_Lw calculation and its day and night
' levels are written back into it; PasteData and DataGridView1_DataError share Flag_Paste_Tabelle
' and Tabelle_Fehler so paste errors are counted and reported once.
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO
Imports System.Globalization.CultureInfo
Imports Umgebungslärm.LmE_Berechnung
Imports Umgebungslärm.LmE_Berechnung.Schall03_12_Lw
Imports Umgebungslärm.ZUB

Public Class Zug_Kategorie_Tabelle_Schall03_12

    Public CopyRowFlag As Boolean
    ''' <summary>
    ''' Applied to bs.Position in the BindingContextChanged handler, so a caller sets it before that
    ''' event fires to open the form on a chosen row.
    ''' </summary>
    Public SelRow As Integer
    ''' <summary>
    ''' WithEvents so bs_PositionChanged can recalculate the emission levels; the grid, the row
    ''' menus, the paste and the templates all change ZugBL through this one BindingSource.
    ''' </summary>
    Private WithEvents bs As New BindingSource

#Region "Objekt Initialisierung"
    Private Sub Zug_Kategorie_Tabelle_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load

        ' Any other language value leaves the title set in the designer.
        Select Case Sprache
            Case Sprachen.deutsch
                Me.Text = "Zugklassen Schall 03 - 2012"
            Case Sprachen.english
                Me.Text = "Train Classes Schall 03 - 2012"
        End Select

        ' The grid shows ZugBL itself, not a copy, so rows added, removed or edited here change
        ' the list that the rest of the program reads.
        bs.DataSource = Zug_dB_Schall_03_12.ZugBL
        ' Lets bs.Add and the grid's new-row line create items; this relies on Zug_Schall_03_12
        ' having a parameterless constructor, the same one MS_AddRow_Click uses.
        bs.AllowNew = True
        DataGridView1.DataSource = bs
        ' The columns are generated from the item's properties, so each lookup here goes by
        ' property name; a renamed property makes the lookup return Nothing and the following
        ' member access throw during Load.
        DataGridView1.Columns("Name").DisplayIndex = 0
        DataGridView1.Columns("ID").DisplayIndex = 1
        DataGridView1.Columns("ID").HeaderText = "ID"
        DataGridView1.Columns("Fahrzeugarten").DisplayIndex = 2
        DataGridView1.Columns("Fahrzeugarten").HeaderText = "Fahrzeugarten"
        DataGridView1.Columns("Anz_Tag_h").DisplayIndex = 3
        DataGridView1.Columns("Anz_Tag_h").HeaderText = "Anz. Fahrzeuge" & vbNewLine & "Tag"
        DataGridView1.Columns("Anz_Nacht_h").DisplayIndex = 4
        DataGridView1.Columns("Anz_Nacht_h").HeaderText = "Anz. Fahrzeuge" & vbNewLine & "Nacht"
        DataGridView1.Columns("V").DisplayIndex = 5
        DataGridView1.Columns("V").HeaderText = "v" & vbNewLine & "km/h"
        DataGridView1.Columns("nAchs").DisplayIndex = 6
        DataGridView1.Columns("nAchs").HeaderText = "Anzahl" & vbNewLine & "Achsen"
        DataGridView1.Columns("Lw_D").DisplayIndex = 7
        DataGridView1.Columns("Lw_D").HeaderText = "Lw',i dB(A)" & vbNewLine & "Tag"
        DataGridView1.Columns("Lw_N").DisplayIndex = 8
        DataGridView1.Columns("Lw_N").HeaderText = "Lw',i dB(A)" & vbNewLine & "Nacht"
        ' UID stays bound so its value is kept in the list, but it gets no display position and is
        ' not shown.
        DataGridView1.Columns("UID").Visible = False
        ' Column widths follow only the rows currently on screen, so scrolling to longer values
        ' can widen them.
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.DisplayedCells
        DataGridView1.AllowUserToDeleteRows = True


        ' The keys used here for the tooltips are the same keys the click handlers below use for
        ' the axle counts, so a menu entry's tooltip and the value it writes come from the same
        ' Fahrzeugarten_Liste entry.
        HGVTriebkopfToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("HGV_TK").Bezeichnung
        HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("HGV_MS").Bezeichnung
        AHGVTZ1ToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("HGV_TZ_1").Bezeichnung
        BHGVTZ2ToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("HGV_TZ_2").Bezeichnung
        CHGVTZ3ToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("HGV_TZ_3").Bezeichnung
        AHGVNZToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("HGV_NZ").Bezeichnung
        BHGVNZToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("HGV_NZ_470").Bezeichnung
        AETZUGSBAHNWSToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("E_TZUG_SBAHN_WS").Bezeichnung
        BETZUGSBAHNRSToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("E_TZUG_SBAHN_RS").Bezeichnung
        VTriebzugVTToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("V_Triebzug").Bezeichnung
        AELOKKBToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("ELOK_KB").Bezeichnung
        BELOKSBToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("ELOK_SB").Bezeichnung
        DiesellokVLokToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("DLOK").Bezeichnung
        ARZWKBToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("RZW_KB").Bezeichnung
        BRZWSBToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("RZW_SB").Bezeichnung
        AGWGGKToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("GW_GGK").Bezeichnung
        BGWKSToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("GW_VK").Bezeichnung
        CGWWSToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("GW_WS").Bezeichnung
        DGWRSToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("GW_RS").Bezeichnung
        EKWToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("KW_GGK").Bezeichnung
        FKWKSToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("KW_KS").Bezeichnung
        GKWWSToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("KW_WS").Bezeichnung
        AStraßenbahnNFToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("Straßenbahn_NF").Bezeichnung
        BStraßenbahnNFKLIMAToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("Straßenbahn_NF_KLIMA").Bezeichnung
        StraßenbahnHFToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("Straßenbahn-HF").Bezeichnung
        UBahnToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("U-Bahn").Bezeichnung


    End Sub

    ''' <summary>
    ''' Sets German captions for the toolbar and the table menu; Load also sets Me.Text, so
    ''' whichever of the two runs last decides the title.
    ''' </summary>
    Public Sub InitDeutsch()
        Me.Text = "Zugklassen"

        ToolStripButton1.Text = "Drucken"
        ToolStripButton1.ToolTipText = "Drucken"

        ToolStripButton2.Text = "Copy"
        ToolStripButton2.ToolTipText = "Kopiere ausgewählte Spalten"

        MS_AddRow.Text = "Neue Zeile"
        MS_InsertRow.Text = "Zeile Einfügen"
        MS_DelRow.Text = "Zeile Löschen"
        MS_Paste.Text = "Einfügen"

    End Sub

    ''' <summary>
    ''' bs is no part of the form and would keep a closed form's grid on ZugBL; a row deleted there
    ''' later would fail in that grid.
    ''' </summary>
    Private Sub Zug_Kategorie_Tabelle_Disposed(sender As Object, e As System.EventArgs) Handles Me.Disposed
        bs.DataSource = Nothing
    End Sub
#End Region

#Region "Control"

    ''' <summary>
    ''' Moving bs here also moves the grid's current row and raises bs_PositionChanged when the
    ''' position actually changes, so the preselected row gets its levels recalculated.
    ''' </summary>
    Private Sub Zug_Kategorie_BindingContextChanged(sender As Object, e As System.EventArgs) Handles Me.BindingContextChanged
        bs.Position = SelRow
    End Sub

    Private Sub DataGridView1_CellContextMenuStripChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContextMenuStripChanged


    End Sub

    ''' <summary>
    ''' Shows a help text for the column being entered; the cases match the bound property names,
    ''' and any other column, UID included, clears the label.
    ''' </summary>
    Private Sub DataGridView1_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        Dim name As String = DataGridView1.Columns(e.ColumnIndex).Name

        Select Case name
            Case "Name"
                HelpLabel.Text = "Bezeichnung der Zugart"

            Case "ID"
                HelpLabel.Text = "Alle Datensätze mit der gleichen ID werden zu einer Emissionsberechnug zusammengefasst"

            Case "Fahrzeugarten"
                HelpLabel.Text = "Einfluss der Fahrzeugart nach Tabelle 3 / Eingabe über rechte Maustaste => Kontext-Menü"

            Case "Anz_Tag_h"
                HelpLabel.Text = "Anzahl der Fahrzeuge zur Tageszeit (16 h)"

            Case "Anz_Nacht_h"
                HelpLabel.Text = "Anzahl der Fahrzeuge zur Nachtzeit (8 h)"

            Case "V"
                HelpLabel.Text = "Geschwindigkeit des Zuges in km/h"

            Case "nAchs"
                HelpLabel.Text = "Anzahl der Achsen"

            Case "Lw_D"
                HelpLabel.Text = "Emission Lw',i dB(A) Tag"

            Case "Lw_N"
                HelpLabel.Text = "Emission Lw',i dB(A) Nacht"


            Case Else
                HelpLabel.Text = ""
        End Select

    End Sub


    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

    Private Sub ToolStripButton2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton2.Click

        Rechenkern.RKern.CopyDGVToClipboard(DataGridView1)

    End Sub

#Region "Tabellenverwaltung"

    Private Sub MS_AddRow_Click(sender As System.Object, e As System.EventArgs) Handles MS_AddRow.Click

        ' Appends at the end of ZugBL; the new item starts with the values its parameterless
        ' constructor gives it.
        bs.Add(New Zug_Schall_03_12)

    End Sub

    Private Sub MS_InsertRow_Click(sender As System.Object, e As System.EventArgs) Handles MS_InsertRow.Click


        ' Needs a current row; with none, CurrentRow is Nothing and reading Index throws. The grid
        ' row index is used directly as the list index, so the new item is inserted above the
        ' current row, which moves down one.
        Dim currentrow As Integer = DataGridView1.CurrentRow.Index
        bs.Insert(currentrow, New Zug_Schall_03_12)

    End Sub

    Private Sub MS_DelRow_Click(sender As System.Object, e As System.EventArgs) Handles MS_DelRow.Click

        ' Removes the list item at the current grid row, and with it the row from every view bound
        ' to ZugBL.
        Dim currentrow As Integer = DataGridView1.CurrentRow.Index
        bs.RemoveAt(currentrow)

    End Sub


    ''' <summary>
    ''' True only while PasteData writes cells; DataGridView1_DataError then counts an error instead
    ''' of showing a box for each bad cell.
    ''' </summary>
    Dim Flag_Paste_Tabelle As Boolean
    ''' <summary>
    ''' Error count for one paste run; PasteData resets it at the start and reads it at the end.
    ''' </summary>
    Dim Tabelle_Fehler As Integer = 0

    Private Sub MS_Paste_Click(sender As System.Object, e As System.EventArgs) Handles MS_Paste.Click
        PasteData(DataGridView1)
    End Sub

    ''' <summary>
    ''' Rows are added through this form's bs, so dgv has to be the grid bound to bs for the extra
    ''' rows to appear in it.
    ''' </summary>
    Public Sub PasteData(ByRef dgv As DataGridView)
        ' Einfügen von Datengrid mit Festbindung

        Tabelle_Fehler = 0
        ' Raised before any cell is written so that DataError events during the paste are counted,
        ' and lowered on both exits below.
        Flag_Paste_Tabelle = True

        Dim Zwischenablage = Clipboard.GetText
        ' Trimming drops the trailing line break that spreadsheet copies end with, so no empty
        ' last line is pasted; it also trims a leading blank from the first cell.
        Dim allesText = Zwischenablage.Trim
        ' Each piece may still start with a line feed or a blank; the TrimStart before each write
        ' removes it.
        Dim zeilenText() As String = allesText.Split(Environment.NewLine)
        Dim startRow As Integer
        Dim startCell As Integer
        Dim currentRow As Integer
        Dim currentCell As Integer
        Dim numberOfRows As Integer
        Dim zeilenTEST() As String
        ' The paste anchors at the current cell; CurrentCellAddress is (-1, -1) when the grid has
        ' none.
        startRow = dgv.CurrentCellAddress.Y
        startCell = dgv.CurrentCellAddress.X

        ' With no current cell nothing is pasted and the flag is cleared again.
        If startRow = -1 Or startCell = -1 Then
            Flag_Paste_Tabelle = False
            Exit Sub
        End If


        ' Rows.Count includes the grid's new-row line when it is shown, and numberOfRows also
        ' counts blank lines that the loop below skips. Example: 5 grid rows, start row 3, 4
        ' lines: 4 > 5 − 3, so the loop runs dd = 0 to 4 − 2 − 1 = 1 and adds 2 items.
        numberOfRows = zeilenText.Length
        If numberOfRows > dgv.Rows.Count - startRow Then
            For dd = 0 To numberOfRows - (dgv.Rows.Count - startRow) - 1

                bs.Add(New Zug_Schall_03_12)

            Next
        End If

        currentRow = startRow
        For i As Integer = 0 To numberOfRows - 1
            ' Blank lines write nothing and do not advance currentRow, so the next non-blank line
            ' fills the same grid row.
            If zeilenText(i) <> "" Then
                zeilenTEST = zeilenText(i).Split(vbTab)

                ' Cells are filled in the order of the Columns collection, not the display order
                ' set in Load, so pasted columns can land in other columns than the ones on
                ' screen, the hidden UID among them.
                currentCell = startCell
                For j As Integer = 0 To zeilenTEST.Length - 1

                    ' Values past the last column are dropped for this line.
                    If currentCell >= dgv.ColumnCount Then


                        Exit For
                    End If
                    ' Stops writing a line once the rows run out.
                    If currentRow >= dgv.Rows.Count Then

                        Exit For
                    End If


                    With dgv.Item(currentCell, currentRow)
                        Try
                            ' A blank or whitespace-only cell keeps the existing value instead of
                            ' clearing it.
                            If zeilenTEST(j).TrimStart <> "" Then
                                ' A value that cannot be stored is counted either here when the
                                ' assignment throws or in DataGridView1_DataError while the flag
                                ' is set; either way the paste goes on with the next cell.
                                .Value = zeilenTEST(j).TrimStart
                            End If
                        Catch ex As Exception
                            Tabelle_Fehler = Tabelle_Fehler + 1
                        End Try
                    End With

                    currentCell = currentCell + 1
                Next
                currentRow = currentRow + 1
            End If

        Next

        ' One summary message for the whole paste rather than one per cell.
        If Tabelle_Fehler > 0 Then
            MsgBox(Tabelle_Fehler & " Paste-Error(s) occured.", MsgBoxStyle.Critical)
        End If
        Flag_Paste_Tabelle = False
        ' Commits the pending edit on the current item to the list after all cells have been
        ' written.
        bs.EndEdit()

    End Sub

    ''' <summary>
    ''' Handles text typed into a cell whose current value is a Double, and accepts both comma and
    ''' point as decimal separator. The comma becomes a point and Val reads up to the first
    ''' character it cannot use: "12,5" gives 12.5, "1.234,5" becomes "1.234.5" and gives 1.234, and
    ''' "abc" gives 0, so such input raises no DataError.
    ''' </summary>
    Private Sub DataGridView1_CellParsing(sender As Object, e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles DataGridView1.CellParsing

        ' Column 0 is left to the default parser.
        If e.ColumnIndex = 0 Then

            Exit Sub
        End If
        ' The test looks at the value already in the cell, so a cell holding Nothing or a
        ' non-Double such as the integer axle count falls through to the grid's default parser.
        If Not IsNothing(DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value) AndAlso DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value.GetType = GetType(Double) Then

            Dim str As String = e.Value.ToString

            e.Value = Val(str.Replace(",", "."))
            e.ParsingApplied = True

        End If
    End Sub

    ''' <summary>
    ''' Handling this event replaces the grid's own error dialog: outside a paste the message is
    ''' shown at once, during a paste it only adds to Tabelle_Fehler.
    ''' </summary>
    Private Sub DataGridView1_DataError(sender As Object, e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        If Flag_Paste_Tabelle = False Then
            MsgBox(e.Exception.Message, MsgBoxStyle.Critical)

        Else
            Tabelle_Fehler = Tabelle_Fehler + 1
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Row that the vehicle-type menu items write to; set by the two mouse handlers below before
    ''' the context menu opens.
    ''' </summary>
    Dim ContextMenu_RowIndex As Integer
    ''' <summary>
    ''' The grid raises this event only because it has a data source and VirtualMode is on. The row
    ''' under the right-click is kept so the vehicle-type handlers write to that row, not to the
    ''' current row.
    ''' Mono does not raise this event; there CellMouseDown below keeps the row.
    ''' </summary>
    Private Sub DataGridView1_CellContextMenuStripNeeded(sender As Object, e As System.Windows.Forms.DataGridViewCellContextMenuStripNeededEventArgs) Handles DataGridView1.CellContextMenuStripNeeded
        ' A negative index comes from a header; the row of the current cell is used then, which is
        ' itself -1 when the grid has no current cell.
        If e.RowIndex >= 0 Then
            ContextMenu_RowIndex = e.RowIndex
        Else
            ContextMenu_RowIndex = DataGridView1.CurrentCellAddress.Y
        End If

    End Sub

    Private Sub DataGridView1_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        ' Runs for any mouse button on a cell, so the last cell clicked before the menu opens
        ' decides the target row.
        ContextMenu_RowIndex = e.RowIndex
    End Sub

    Private Sub ContextMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenu.Opening
        ' Under Mono a right-click on the current cell begins its edit; it ends here, before a menu
        ' item writes the vehicle into that cell.
        DataGridView1.EndEdit()
    End Sub

    Private Sub HGVTriebkopfToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles HGVTriebkopfToolStripMenuItem.Click

        ' Both cells are written while binding is suspended; ResumeBinding and Refresh then make
        ' bs and the grid show the item again with both new values.
        bs.CurrencyManager.SuspendBinding()
        ' The axle count and the type text come from the same key, so they stay consistent. The
        ' text, here "1. HGV_TK", is what bs_PositionChanged later passes to the calculation as
        ' the vehicle type.
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("HGV_TK").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "1. HGV_TK"
        bs.CurrencyManager.ResumeBinding()
        bs.CurrencyManager.Refresh()

    End Sub

    Private Sub HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem.Click

        bs.CurrencyManager.SuspendBinding()
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("HGV_MS").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "2. HGV_MS"
        bs.CurrencyManager.ResumeBinding()
        bs.CurrencyManager.Refresh()

    End Sub

    Private Sub AHGVTZ1ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AHGVTZ1ToolStripMenuItem.Click


        bs.CurrencyManager.SuspendBinding()
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("HGV_TZ_1").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "3a. HGV_TZ_1"
        bs.CurrencyManager.ResumeBinding()
        bs.CurrencyManager.Refresh()
    End Sub

    Private Sub BHGVTZ2ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BHGVTZ2ToolStripMenuItem.Click
        ' Same assignment as above but written straight into the cells, with binding left active.
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("HGV_TZ_2").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "3b. HGV_TZ_2"

    End Sub

    Private Sub CHGVTZ3ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CHGVTZ3ToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("HGV_TZ_3").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "3c. HGV_TZ_3"

    End Sub

    Private Sub AHGVNZToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AHGVNZToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("HGV_NZ").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "4a. HGV_NZ"

    End Sub

    Private Sub BHGVNZToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BHGVNZToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("HGV_NZ_470").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "4b. HGV_NZ_470"

    End Sub

    Private Sub AETZUGSBAHNWSToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AETZUGSBAHNWSToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("E_TZUG_SBAHN_WS").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "5a. E_TZUG_SBAHN_WS"

    End Sub

    Private Sub BETZUGSBAHNRSToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BETZUGSBAHNRSToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("E_TZUG_SBAHN_RS").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "5b. E_TZUG_SBAHN_RS"

    End Sub

    Private Sub VTriebzugVTToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles VTriebzugVTToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("V_Triebzug").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "6. V_Triebzug"
        ' Sets the same tooltip that Load already gave this item.
        VTriebzugVTToolStripMenuItem.ToolTipText = Fahrzeugarten_Liste("V_Triebzug").Bezeichnung

    End Sub

    Private Sub AELOKKBToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AELOKKBToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("ELOK_KB").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "7a. ELOK_KB"

    End Sub

    Private Sub BELOKSBToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BELOKSBToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("ELOK_SB").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "7b. ELOK_SB"

    End Sub

    Private Sub DiesellokVLokToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DiesellokVLokToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("DLOK").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "8. DLOK"

    End Sub

    Private Sub ARZWKBToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ARZWKBToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("RZW_KB").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "9a. RZW_KB"

    End Sub

    Private Sub BRZWSBToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BRZWSBToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("RZW_SB").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "9b. RZW_SB"

    End Sub

    Private Sub AGWGGKToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AGWGGKToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("GW_GGK").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "10a. GW_GGK"

    End Sub

    Private Sub BGWKSToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BGWKSToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("GW_VK").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "10b. GW_VK"

    End Sub

    Private Sub CGWWSToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CGWWSToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("GW_WS").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "10c. GW_WS"

    End Sub

    Private Sub DGWRSToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DGWRSToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("GW_RS").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "10d. GW_RS"

    End Sub

    Private Sub EKWToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles EKWToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("KW_GGK").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "10e. KW_GGK"

    End Sub

    Private Sub FKWKSToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FKWKSToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("KW_KS").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "10f. KW_KS"

    End Sub

    Private Sub GKWWSToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GKWWSToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("KW_WS").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "10g. KW_WS"


    End Sub


    ''' <summary>
    ''' Tram and underground entries follow the same pattern; their text carries the number 21a to
    ''' 23 in front of the key.
    ''' </summary>
    Private Sub AStraßenbahnNFToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AStraßenbahnNFToolStripMenuItem.Click
        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("Straßenbahn_NF").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "21a. Straßenbahn_NF"

    End Sub

    Private Sub BStraßenbahnNFKLIMAToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BStraßenbahnNFKLIMAToolStripMenuItem.Click

        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("Straßenbahn_NF_KLIMA").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "21b. Straßenbahn_NF_KLIMA"

    End Sub

    Private Sub StraßenbahnHFToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles StraßenbahnHFToolStripMenuItem.Click

        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("Straßenbahn-HF").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "22. Straßenbahn-HF"

    End Sub

    Private Sub UBahnToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UBahnToolStripMenuItem.Click

        DataGridView1("nAchs", ContextMenu_RowIndex).Value = Fahrzeugarten_Liste("U-Bahn").nAchs
        DataGridView1("Fahrzeugarten", ContextMenu_RowIndex).Value = "23. U-Bahn"

    End Sub

#End Region


    Private Sub bs_CurrentItemChanged(sender As Object, e As System.EventArgs) Handles bs.CurrentItemChanged
        If IsNothing(DataGridView1.CurrentRow) Then Exit Sub


    End Sub

    ''' <summary>
    ''' Recalculates the levels of the row the grid reports as current when bs moves, not after
    ''' every cell edit, so a value changed on a row shows up in Lw_D and Lw_N only after a later
    ''' position change recalculates that row.
    ''' </summary>
    Private Sub bs_PositionChanged(sender As Object, e As System.EventArgs) Handles bs.PositionChanged

        If IsNothing(DataGridView1.CurrentRow) Then Exit Sub

        ' Uses the grid's current row index rather than bs.Current, and reads every input through
        ' the grid cells by column name.
        Dim currentrow As Integer = DataGridView1.CurrentRow.Index

        ' Holds the vehicle-type text such as "3a. HGV_TZ_1" written by the context menu or a
        ' template; on a row without a type it stays Nothing.
        Dim zug_name As String = DataGridView1("Fahrzeugarten", currentrow).Value
        Dim Anz_Tag_h, Anz_Nacht_h, v As Double
        Dim nAchs As Integer

        ' A new calculator on each call, so ZugListe holds only this one row and the sums below
        ' belong to it alone.
        Dim Schall03_12_Lw As New Schall03_12_Lw


        ' Both corrections are given as text and set before CalcLw_D_N runs.
        Schall03_12_Lw.CORR_c1 = "0."
        Schall03_12_Lw.CORR_c2 = "0."

        ' The cell values are converted implicitly; Nothing becomes 0, so an empty count or speed
        ' enters the calculation as 0.
        Anz_Tag_h = DataGridView1("Anz_Tag_h", currentrow).Value
        Anz_Nacht_h = DataGridView1("Anz_Nacht_h", currentrow).Value
        v = DataGridView1("V", currentrow).Value
        nAchs = DataGridView1("nAchs", currentrow).Value

        ' Only the emission inputs are filled: the name and ID are empty and the two level fields
        ' start at 0.
        Schall03_12_Lw.ZugListe.Add(New Zug_Schall_03_12("", "", zug_name, Anz_Tag_h, Anz_Nacht_h, v, nAchs, 0, 0))

        Schall03_12_Lw.CalcLw_D_N()

        ' Writing through the grid updates the bound item in ZugBL as well.
        DataGridView1("Lw_D", currentrow).Value = Schall03_12_Lw.Lw_D_Sum
        DataGridView1("Lw_N", currentrow).Value = Schall03_12_Lw.Lw_N_Sum


    End Sub

    ''' <summary>
    ''' Writes every grid row, not just selected ones, in the order of the Columns collection, the
    ''' hidden UID column included, as UTF-16 text; an existing file is overwritten. Cells with no
    ''' value give empty fields.
    ''' </summary>
    Sub ExportDGVToCSV_only_SelectedRows(ByVal strExportFileName As String, Optional blnWriteColumnHeaderNames As Boolean = False, Optional strDelimiterType As String = ",")
        ' Any error ends the export with a message box.
        Try
            Using swOuputFile As New StreamWriter(strExportFileName, False, System.Text.Encoding.Unicode)
            Dim strDelimiter As String = strDelimiterType
            Dim intMaxColumns As Integer = DataGridView1.Columns.Count - 1

            Dim nextLine As String = ""

            Dim aktCul As String = My.Application.Culture.Name
            ' Switches to the invariant culture so numbers are written with a decimal point. Under
            ' a German culture 12.5 would be written "12,5", and with "," as delimiter the Replace
            ' below would turn it into "125".
            My.Application.ChangeCulture("")
            Try
            If blnWriteColumnHeaderNames Then
                For i As Integer = 0 To intMaxColumns
                    ' The header uses the column Name, which is the property name, not the header
                    ' text shown in the grid.
                    nextLine &= Replace(DataGridView1.Columns(i).Name, strDelimiter, "") & IIf(i < intMaxColumns, strDelimiter, "")
                Next
                swOuputFile.WriteLine(nextLine)
            End If

            For i As Integer = 0 To DataGridView1.Rows.Count - 1
                nextLine = ""
                For j As Integer = 0 To intMaxColumns
                    ' Delimiter characters are removed, not quoted. With "," as delimiter the
                    ' name "ICE 1, kurz" is written as "ICE 1 kurz".
                    nextLine &= Replace(DataGridView1.Rows(i).Cells(j).Value, strDelimiter, "") & IIf(j < intMaxColumns, strDelimiter, "")
                Next j
                swOuputFile.WriteLine(nextLine)
            Next i
            swOuputFile.Close()
            Finally
                ' Restores the user's culture even when writing fails, before the outer handler
                ' shows the error.
                My.Application.ChangeCulture(aktCul)
            End Try
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub


#Region "Vorlagezüge"
    ''' <summary>
    ''' Each template appends one row per vehicle type of the train, with the same vehicle count for
    ''' day and night, the train's speed, the axle count from Fahrzeugarten_Liste, an empty ID and
    ''' both levels at 0 until bs_PositionChanged recalculates the row. Example: ICE 1 gives 2
    ''' HGV_TK rows' worth and 12 HGV_MS at 250 km/h, both under the name "ICE-1-Zug".
    ''' </summary>
    Private Sub ICE1ZugToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ICE1ZugToolStripMenuItem.Click

        bs.Add(New Zug_Schall_03_12("ICE-1-Zug", "", "1. HGV_TK", 2.0, 2.0, 250.0, Fahrzeugarten_Liste("HGV_TK").nAchs, 0, 0))
        bs.Add(New Zug_Schall_03_12("ICE-1-Zug", "", "2. HGV_MS", 12.0, 12.0, 250.0, Fahrzeugarten_Liste("HGV_MS").nAchs, 0, 0))

    End Sub

    Private Sub Zeile2ICE2HalbzugToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile2ICE2HalbzugToolStripMenuItem.Click

        ' Here the two rows get different names, "Fz 1" and "Fz 2", unlike the ICE 1 template,
        ' which uses one name for both.
        bs.Add(New Zug_Schall_03_12("ICE-2-Halbzug, Fz 1", "", "1. HGV_TK", 1.0, 1.0, 250.0, Fahrzeugarten_Liste("HGV_TK").nAchs, 0, 0))
        bs.Add(New Zug_Schall_03_12("ICE-2-Halbzug, Fz 2", "", "2. HGV_MS", 7.0, 7.0, 250.0, Fahrzeugarten_Liste("HGV_MS").nAchs, 0, 0))

    End Sub

    Private Sub Zeile3ICE2VollzugToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile3ICE2VollzugToolStripMenuItem.Click

        bs.Add(New Zug_Schall_03_12("ICE-2-Vollzug, Fz 1", "", "1. HGV_TK", 2.0, 2.0, 250.0, Fahrzeugarten_Liste("HGV_TK").nAchs, 0, 0))
        bs.Add(New Zug_Schall_03_12("ICE-2-Vollzug, Fz 2", "", "2. HGV_MS", 14.0, 14.0, 250.0, Fahrzeugarten_Liste("HGV_MS").nAchs, 0, 0))

    End Sub

    Private Sub Zeile4ICE3HalbzugToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile4ICE3HalbzugToolStripMenuItem.Click

        ' Single-type templates such as this one add one row only.
        bs.Add(New Zug_Schall_03_12("ICE-3-Halbzug, Fz 3", "", "3a. HGV_TZ_1", 1.0, 1.0, 300.0, Fahrzeugarten_Liste("HGV_TZ_1").nAchs, 0, 0))

    End Sub

    Private Sub Zeile4ICE3VollzugToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile4ICE3VollzugToolStripMenuItem.Click

        bs.Add(New Zug_Schall_03_12("ICE-3-Vollzug, Fz 3", "", "3a. HGV_TZ_1", 2.0, 2.0, 300.0, Fahrzeugarten_Liste("HGV_TZ_1").nAchs, 0, 0))

    End Sub

    Private Sub Zeile6ICETToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile6ICETToolStripMenuItem.Click

        bs.Add(New Zug_Schall_03_12("ICE-T, Fz 4", "", "4a. HGV_NZ", 1.0, 1.0, 230.0, Fahrzeugarten_Liste("HGV_NZ").nAchs, 0, 0))

    End Sub

    Private Sub Zeile7ThalisPBKAHalbzugToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile7ThalisPBKAHalbzugToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("Thalis-PBKA-Halbzug, Fz 1", "", "1. HGV_TK", 2.0, 2.0, 300.0, Fahrzeugarten_Liste("HGV_TK").nAchs, 0, 0))
        bs.Add(New Zug_Schall_03_12("Thalis-PBKA-Halbzug, Fz 2", "", "2. HGV_MS", 5.0, 5.0, 300.0, Fahrzeugarten_Liste("HGV_MS").nAchs, 0, 0))
    End Sub

    Private Sub Zeile8ThalisPBKAVollzugToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile8ThalisPBKAVollzugToolStripMenuItem.Click

        bs.Add(New Zug_Schall_03_12("Thalis-PBKA-Vollzug, Fz 1", "", "1. HGV_TK", 4.0, 4.0, 300.0, Fahrzeugarten_Liste("HGV_TK").nAchs, 0, 0))
        bs.Add(New Zug_Schall_03_12("Thalis-PBKA-Vollzug, Fz 2", "", "2. HGV_MS", 10.0, 10.0, 300.0, Fahrzeugarten_Liste("HGV_MS").nAchs, 0, 0))

    End Sub

    Private Sub Zeile9ETR470CialpinoToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile9ETR470CialpinoToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("ETR 470 Cisalpino, Fz 4", "", "4a. HGV_NZ", 1.0, 1.0, 200.0, Fahrzeugarten_Liste("HGV_NZ").nAchs, 0, 0))

    End Sub

    Private Sub Zeile10ICZugbespanntMitELokZToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile10ICZugbespanntMitELokZToolStripMenuItem.Click


        ' Locomotive-hauled templates pair one locomotive row with a row of coaches or wagons at
        ' the same speed; here 1 ELOK_SB and 12 RZW_SB at 200 km/h.
        bs.Add(New Zug_Schall_03_12("IC-Zug (bespannt mit E-Lok), Fz 7", "", "7b. ELOK_SB", 1.0, 1.0, 200.0, Fahrzeugarten_Liste("ELOK_SB").nAchs, 0, 0))
        bs.Add(New Zug_Schall_03_12("IC-Zug (bespannt mit E-Lok), Fz 9", "", "9b. RZW_SB", 12.0, 12.0, 200.0, Fahrzeugarten_Liste("RZW_SB").nAchs, 0, 0))


    End Sub

    Private Sub Zeile11ICZugbespanntMitVLokToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile11ICZugbespanntMitVLokToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("IC-Zug (bespannt mit V-Lok), Fz 8", "", "8. DLOK", 1.0, 1.0, 160.0, Fahrzeugarten_Liste("DLOK").nAchs, 0, 0))
        bs.Add(New Zug_Schall_03_12("IC-Zug (bespannt mit V-Lok), Fz 9", "", "9b. RZW_SB", 12.0, 12.0, 160.0, Fahrzeugarten_Liste("RZW_SB").nAchs, 0, 0))


    End Sub

    Private Sub Zeile12NahverkehrszugbespanntMitELokToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile12NahverkehrszugbespanntMitELokToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("Nahverkehrszug (bespannt mit E-Lok), Fz 7", "", "7a. ELOK_KB", 1.0, 1.0, 160.0, Fahrzeugarten_Liste("ELOK_KB").nAchs, 0, 0))
        bs.Add(New Zug_Schall_03_12("Nahverkehrszug (bespannt mit E-Lok), Fz 9", "", "9a. RZW_KB", 5.0, 5.0, 160.0, Fahrzeugarten_Liste("RZW_KB").nAchs, 0, 0))


    End Sub

    Private Sub Zeile13NahverkehrszugbespanntMitVLokToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile13NahverkehrszugbespanntMitVLokToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("Nahverkehrszug (bespannt mit V-Lok), Fz 8", "", "8. DLOK", 1.0, 1.0, 140.0, Fahrzeugarten_Liste("DLOK").nAchs, 0, 0))
        bs.Add(New Zug_Schall_03_12("Nahverkehrszug (bespannt mit V-Lok), Fz 9", "", "9a. RZW_KB", 5.0, 5.0, 140.0, Fahrzeugarten_Liste("RZW_KB").nAchs, 0, 0))


    End Sub

    Private Sub Zeile14NahverkehrszugETToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile14NahverkehrszugETToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("Nahverkehrszug (ET), Fz 5", "", "5a. E_TZUG_SBAHN_WS", 1.0, 1.0, 140.0, Fahrzeugarten_Liste("E_TZUG_SBAHN_WS").nAchs, 0, 0))

    End Sub

    Private Sub Zeile15NahverkehrszugVTToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile15NahverkehrszugVTToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("Nahverkehrszug (VT), Fz 6", "", "6. V_Triebzug", 1.0, 1.0, 120.0, Fahrzeugarten_Liste("V_Triebzug").nAchs, 0, 0))

    End Sub

    Private Sub Zeile16IC3ToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile16IC3ToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("IC 3, Fz 6", "", "6. V_Triebzug", 1.0, 1.0, 180.0, Fahrzeugarten_Liste("V_Triebzug").nAchs, 0, 0))

    End Sub

    Private Sub Zeile17SBahnToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile17SBahnToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("S-Bahn, Fz 5", "", "5a. E_TZUG_SBAHN_WS", 1.0, 1.0, 120.0, Fahrzeugarten_Liste("E_TZUG_SBAHN_WS").nAchs, 0, 0))

    End Sub

    Private Sub Zeile18GüterzugbespanntMitELokToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile18GüterzugbespanntMitELokToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("Güterzug (bespannt mit E-Lok), Fz 7", "", "7a. ELOK_KB", 1.0, 1.0, 100.0, Fahrzeugarten_Liste("ELOK_KB").nAchs, 0, 0))
        ' Freight templates add 24 GW_GGK wagons behind one locomotive at 100 km/h.
        bs.Add(New Zug_Schall_03_12("Güterzug (bespannt mit E-Lok), Fz 10", "", "10a. GW_GGK", 24.0, 24.0, 100.0, Fahrzeugarten_Liste("GW_GGK").nAchs, 0, 0))

    End Sub

    Private Sub Zeile19GüterzugbespanntMitVLokToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles Zeile19GüterzugbespanntMitVLokToolStripMenuItem.Click


        bs.Add(New Zug_Schall_03_12("Güterzug (bespannt mit V-Lok), Fz 8", "", "8. DLOK", 1.0, 1.0, 100.0, Fahrzeugarten_Liste("DLOK").nAchs, 0, 0))
        bs.Add(New Zug_Schall_03_12("Güterzug (bespannt mit V-Lok), Fz 10", "", "10a. GW_GGK", 24.0, 24.0, 100.0, Fahrzeugarten_Liste("GW_GGK").nAchs, 0, 0))


    End Sub

#End Region


End Class
