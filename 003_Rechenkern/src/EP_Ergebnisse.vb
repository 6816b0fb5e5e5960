' Shows the result rows of a results file in a read-only grid and lets the user filter, sort,
' total, search, export and edit them. OpenTable loads the file into ds and fills the layer,
' receiver, sort and group lists. Button6_Click then copies the matching rows into the grid and
' inserts a Sum row whose level totals are added on a decibel basis. After Load, each list change
' calls Button6_Click again through PerformClick. SetColumnsNames and Button1_Click read and write
' the per-user column visibility, column order and day/evening/night settings in an XML file under
' the invariant culture. Row clicks, double clicks and the SR entry raise events that carry a
' Shape_Data, so the host can select, edit or update the matching shape.
Imports System.Xml.XPath
Imports System.IO
Imports Rechenkern.RKern

Public Class EP_Ergebnisse
    ''' <summary>
    ''' Raised with the row's LayerName and UID on a single click while the ToolStripButton8 toggle
    ''' is on, and on every double click.
    ''' </summary>
    Public Event Sync_Table_with_2D(ByVal obj As Object, ByVal data As Shape_Data)
    ''' <summary>
    ''' Raised only on a double click, right after Sync_Table_with_2D and with the same data.
    ''' </summary>
    Public Event Edit_Shape_form_EPErg(ByVal obj As Object, ByVal data As Shape_Data)
    ''' <summary>
    ''' Carries the current row index when the form closes, and -1 once a requested InitRow_Index
    ''' has been applied, so a listener can hand the row back through InitRow_Index on the next
    ''' opening.
    ''' </summary>
    Public Event LastCurrentRow(ByVal obj As Object, ByVal data As Integer)
    ''' <summary>
    ''' Raised once for each selected row after an SR value is entered. FeldNAme is "SR" and Value
    ''' holds the number.
    ''' </summary>
    Public Event SetValueOnQuellenShape(ByVal obj As Object, ByVal data As Shape_Data)

    ''' <summary>
    ''' Display language. english is 0, so the form stays English until Init_deutsch sets
    ''' Anzeigesprache.
    ''' </summary>
    Public Enum Sprachen
        english = 0
        deutsch = 1
    End Enum

    ''' <summary>
    ''' Event payload. UID and LayerName identify the row's shape. FeldNAme and Value are filled
    ''' only when a field value is sent, as in the SR entry.
    ''' </summary>
    Public Structure Shape_Data
        Public UID As String
        Public LayerName As String
        Public FeldNAme As String
        Public Value As Object
    End Structure

    ''' <summary>
    ''' Shared by every instance of the form. It holds the UID of the last double-clicked row and is
    ''' read back through GetUID, even when that UID was Nothing.
    ''' </summary>
    Public Shared UIDstr As String
    Public ReadOnly Property GetUID() As String
        Get
            Return UIDstr
        End Get

    End Property

    ''' <summary>
    ''' Result container. Its ds.Ergebnisse table is the source for every filter, for the sort list
    ''' and for the grid rows. OpenTable and LoadLocalTab each replace the whole object.
    ''' </summary>
    Dim ds As New EinzelPunktErg
    ''' <summary>
    ''' Path of the results file. Load opens it, the load menu replaces it, the dialogs start in its
    ''' folder, and it is passed on to the spectra form.
    ''' </summary>
    Public TabPath As String

    ''' <summary>
    ''' Follows the ToolStripButton8 toggle and gates the single-click sync event only. Double
    ''' clicks ignore it.
    ''' </summary>
    Dim Select_Shape_on_Form1 As Boolean = False
    ''' <summary>
    ''' Set to the invariant culture in Load and used to turn selected cell values into numbers for
    ''' the selection sum.
    ''' </summary>
    Dim _IFormat_pr As System.IFormatProvider

    ''' <summary>
    ''' Row to scroll to and make current after the next grid refresh. -1 means none, and
    ''' Button6_Click resets it to -1 once it has been used.
    ''' </summary>
    Public InitRow_Index As Integer = -1

    Public Anzeigesprache As EP_Ergebnisse.Sprachen

    ''' <summary>
    ''' Selects a receiver by name and refreshes the grid by clicking the show button. Any exception
    ''' from either step is swallowed.
    ''' </summary>
    Public Sub Set_IP_Comobox(ByVal IP_Name As String)
        Try
            Me.CmbIP.SelectedItem = IP_Name
            Me.Button6.PerformClick()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Passes the current row out so it can be restored through InitRow_Index when the form is
    ''' shown again.
    ''' </summary>
    Private Sub EP_Ergebnisse_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not IsNothing(Me.DataGridView1.CurrentRow) Then
            RaiseEvent LastCurrentRow(Me, Me.DataGridView1.CurrentRow.Index)
        End If
    End Sub

    ''' <summary>
    ''' Stays False until Load has finished. The combo handlers check it, so the first OpenTable can
    ''' fill and preselect the combos without refreshing the grid on each change.
    ''' </summary>
    Dim EP_ready As Boolean = False

    ''' <summary>
    ''' Has an effect only when called before the form loads, because Load reads Anzeigesprache once
    ''' to swap captions and OpenTable reads it for the title.
    ''' </summary>
    Public Sub Init_deutsch()
        Anzeigesprache = Sprachen.deutsch
    End Sub


    ''' <summary>
    ''' The order here matters: captions first, then the autosize list, then the saved column
    ''' settings, then the file. EP_ready is set last, so the grid stays empty after Load until a
    ''' list change, Button6 or a caller such as GetErgebnissTab triggers a refresh.
    ''' </summary>
    Private Sub EP_Ergebnisse_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Application.EnableVisualStyles()

        ' Captions are replaced only for German. Otherwise the designer texts stay.
        If Anzeigesprache = Sprachen.deutsch Then
            Me.FileToolStripMenuItem.Text = "Datei"
            Me.LoadResultsToolStripMenuItem.Text = "Lade Ergebnisse..."
            Me.ExportToolStripMenuItem.Text = "Exportiere Tabelle als html-Datei"
            Me.EditToolStripMenuItem.Text = "Bearbeiten"
            Me.CopyToClipboardToolStripMenuItem.Text = "Kopieren"
            Me.PrintToolStripMenuItem.ToolTipText = "Drucken"
            Me.Label1.Text = "Quellen-Layer"
            Me.Label2.Text = "Immissionsort"
            Me.Label4.Text = "Gruppe"
            Me.GroupBox1.Text = "Sortieren nach:"
            Me.ascending.Text = "Ansteigend"
            Me.GroupBox2.Text = "Ergebnisse Anzeigen"
            Me.GroupBox3.Text = "Sum. selekt. Zellen"
            Me.GroupBox4.Text = "Tabellen Einstellungen"
            Me.Button1.Text = "Speichern"
            Me.Button6.Text = "Anzeigen"
            Me.ToolStripTextBox1.Text = "Suchen"
            Me.ToolStripButton4.Text = "Vorherige suchen"
            Me.ToolStripButton4.ToolTipText = "Vorherige suchen"
            Me.ToolStripButton5.Text = "Weitersuchen"
            Me.ToolStripButton5.ToolTipText = "Weitersuchen"
            Me.SetSoundReductionToolStripMenuItem.Text = "Minderung (SR) Eingeben..."
            Me.Button2.Text = "Zeige Spektren"

        End If

        ' Removes tables left from an earlier use and unbinds the grid. From here on, rows are
        ' added to the grid by hand instead of through binding.
        Me.ds.ds.Tables.Clear()
        ErgebnisseBindingSource.DataSource = Nothing
        Me.DataGridView1.Update()

        Me._IFormat_pr = System.Globalization.CultureInfo.InvariantCulture

        Me.Label3.Text = "-"

        Me.ComboBox1.Items.Clear()
        Me.ComboBox1.Items.Add(System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells.ToString)
        Me.ComboBox1.Items.Add(System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader.ToString)
        Me.ComboBox1.Items.Add(System.Windows.Forms.DataGridViewAutoSizeColumnsMode.ColumnHeader.ToString)
        Me.ComboBox1.Items.Add(System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells.ToString)
        Me.ComboBox1.Items.Add(System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCellsExceptHeader.ToString)
        Me.ComboBox1.Items.Add(System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill.ToString)
        Me.ComboBox1.Items.Add(System.Windows.Forms.DataGridViewAutoSizeColumnsMode.None.ToString)
        ' Index 2 is the ColumnHeader entry added above. Setting it fires
        ' ComboBox1_SelectedIndexChanged, which applies the mode. A Style stored in the settings
        ' file can override it in SetColumnsNames next.
        Me.ComboBox1.SelectedIndex = 2

        ' Runs before the file is opened. It needs only the designer columns, not data.
        SetColumnsNames()

        ' Starts in the combo-driven filter mode.
        Me.RBtn_Filter1.Checked = True

        ' Fills the lists while EP_ready is still False, so none of its SelectedIndex assignments
        ' refreshes the grid here.
        OpenTable(Me.TabPath)


        ' NaN values are displayed as "-" in cells formatted with the current culture.
        My.Application.Culture.NumberFormat.NaNSymbol = "-"


        Me.DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        ' From here on, each change of the layer, receiver, sort or group list refreshes the grid.
        Me.EP_ready = True

    End Sub

    ''' <summary>
    ''' Replaces ds with a fresh load of the file and rebuilds the four lists. The layer list starts
    ''' with "All" and the sort and group lists start with an empty entry, which Button6_Click reads
    ''' as no constraint. The receiver list has no such entry. When called after Load, each
    ''' SelectedIndex assignment below refreshes the grid through the combo handlers. A missing file
    ''' shows a message and keeps the previous ds. A load error is shown in a message box.
    ''' </summary>
    Public Sub OpenTable(ByVal path As Object)
        Try

            If System.IO.File.Exists(path) Then
                If Me.Anzeigesprache = Sprachen.deutsch Then
                    Me.Text = "Ergebnisse: " & path
                Else
                    Me.Text = "Results: " & path
                End If
                ds = New EinzelPunktErg
                ds.LoadResults(path)

                Dim lay As String
                Dim ipEntry As String


                Me.CmbLayer.Items.Clear()
                Me.CmbIP.Items.Clear()

                CmbLayer.Items.Add("All")

                For Each lay In ds.List_Off_QLayerNames
                    Me.CmbLayer.Items.Add(lay)
                Next

                For Each ipEntry In ds.List_Off_IP_Names
                    Me.CmbIP.Items.Add(ipEntry)
                Next
                Me.CmbLayer.SelectedIndex = 0
                ' Setting SelectedIndex 0 on an empty list would throw, so the receiver is
                ' preselected only when the file names at least one.
                If ds.List_Off_IP_Names.Count > 0 Then
                    Me.CmbIP.SelectedIndex = 0
                End If

                Dim dc As DataColumn
                Dim grpName As String

                Me.CmbSort.Items.Clear()
                CmbSort.Items.Add("")

                ' The sort choices are the table's own column names, so the selected text can go
                ' straight into a Select sort expression.
                For Each dc In ds.ds.Ergebnisse.Columns
                    Me.CmbSort.Items.Add(dc.ColumnName)
                Next

                Me.CmbSort.SelectedIndex = 0

                Me.CmbGroup.Items.Clear()
                CmbGroup.Items.Add("")

                For Each grpName In ds.List_Off_Group_Names
                    Me.CmbGroup.Items.Add(grpName)
                Next
                Me.CmbGroup.SelectedIndex = 0
            Else
                MsgBox("File not found!", MsgBoxStyle.Critical, Nothing)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from ds. RBtn_Filter1 filters by the combos, RBtn_Filter2 by a typed
    ''' expression, and RBtn_Filter3 shows the top N rows for one receiver. A first pass over the
    ''' selected rows adds up the level columns, a second pass copies the rows into the grid, and a
    ''' Sum row is then inserted. Finally a pending InitRow_Index is scrolled to.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        Dim daten_filter As String = ""
        Dim sort_filter As String = ""

        Dim selected_lay As String = Me.CmbLayer.SelectedItem
        Dim selected_IP As String = Me.CmbIP.SelectedItem
        Dim selected_Gr As String = Me.CmbGroup.SelectedItem

        My.Application.Culture.NumberFormat.NaNSymbol = "-"

        ' Builds a DataTable filter from the combos. Single quotes inside values are doubled, so a
        ' layer named it's becomes LayerName = 'it''s'.
        If Me.RBtn_Filter1.Checked = True Then

            ' With all three lists at their no-constraint entries the filter is empty, and Select
            ' returns every row.
            If selected_lay = "All" And selected_IP = "" And selected_Gr = "" Then

                daten_filter = ""

            Else


                If selected_lay <> "All" Then
                    daten_filter = "LayerName = '" & Replace(selected_lay, "'", "''") & "'"
                End If

                If selected_IP <> "" Then
                    If daten_filter = "" Then
                        daten_filter = daten_filter & "IPName ='" & Replace(selected_IP, "'", "''") & "'"
                    Else
                        daten_filter = daten_filter & "AND IPName ='" & Replace(selected_IP, "'", "''") & "'"
                    End If
                End If

                If selected_Gr <> "" Then
                    If daten_filter = "" Then
                        daten_filter = daten_filter & "GROUP ='" & Replace(selected_Gr, "'", "''") & "'"
                    Else
                        daten_filter = daten_filter & "AND GROUP ='" & Replace(selected_Gr, "'", "''") & "'"
                    End If
                End If
            End If

            If CmbSort.SelectedItem = "" Then
                sort_filter = ""
            Else
                If ascending.Checked = True Then
                    sort_filter = CmbSort.SelectedItem
                Else
                    sort_filter = CmbSort.SelectedItem & " DESC"
                End If

            End If
        End If

        ' Uses the text of TextBox1 unchanged as a DataColumn filter expression. A syntax error
        ' throws in Select below and ends in the message box of the Catch.
        If RBtn_Filter2.Checked = True Then
            daten_filter = TextBox1.Text
            If CmbSort.SelectedItem = "" Then
                sort_filter = ""
            Else
                If ascending.Checked = True Then
                    sort_filter = CmbSort.SelectedItem
                Else
                    sort_filter = CmbSort.SelectedItem & " DESC"
                End If
            End If
        End If

        Try
            ' Top-N mode filters by receiver only and sorts by Lde or Ln descending, chosen by
            ' CheckBox4. The layer, group and sort choices are ignored.
            If Me.RBtn_Filter3.Checked Then
                daten_filter = daten_filter & "IPName ='" & Replace(selected_IP, "'", "''") & "'"
                If Me.CheckBox4.Checked = True Then
                    sort_filter = "Lde DESC"
                Else
                    sort_filter = "Ln DESC"
                End If
            Else
                ' The other modes always sort by STATUS ascending first. For example, CmbSort "Ld"
                ' with ascending unticked gives "STATUS ASC, Ld DESC".
                If sort_filter = "" Then
                    sort_filter = "STATUS ASC"
                Else
                    sort_filter = "STATUS ASC, " + sort_filter
                End If
            End If


            Dim rows() As DataRow = ds.ds.Ergebnisse.Select(daten_filter, sort_filter)
            Dim row As DataRow
            DataGridView1.DataSource = Nothing
            DataGridView1.Rows.Clear()
            ' anz_err counts STATUS 1 rows. Each *_sum variable only shows whether values were
            ' added, while the matching *_energ_sum_sole holds the sum of 10^(L/10) that becomes
            ' the total.
            Dim anz_err As Integer = 0
            Dim wert As Double
            Dim ld_sum As Double = 0
            Dim ld_energ_sum_sole As Double = 0

            Dim le_sum As Double = 0
            Dim le_energ_sum_sole As Double = 0

            Dim ln_sum As Double = 0
            Dim ln_energ_sum_sole As Double = 0

            Dim lde_sum As Double = 0
            Dim lde_energ_sum_sole As Double = 0

            Dim lden_sum As Double = 0
            Dim lden_energ_sum_sole As Double = 0


            ' This pass totals every selected row, including rows that the top-N limit below
            ' leaves out of the grid.
            For Each row In rows
                If Not IsNothing(row) Then
                    ' Val reads only the leading numeric part of the cell's text. STATUS 1 rows
                    ' are counted and left out of every total.
                    wert = Val(row.Item("STATUS"))
                    If wert = 1 Then
                        anz_err += 1
                    End If
                    If Not (wert = 1) Then
                        wert = Val(row.Item("Ld"))
                        ' Values at or below -300 are left out of the total.
                        If wert > -300 Then
                            ld_sum += wert
                            ' Decibel addition: two rows with Ld 50 give 10^5 + 10^5 = 200000,
                            ' which the Sum row turns into 10·log10(200000) ≈ 53.0.
                            ld_energ_sum_sole += 10 ^ (0.1 * wert)
                        End If

                        wert = Val(row.Item("Le"))
                        If wert > -300 Then
                            le_sum += wert
                            le_energ_sum_sole += 10 ^ (0.1 * wert)
                        End If

                        wert = Val(row.Item("Ln"))
                        If wert > -300 Then
                            ln_sum += wert
                            ln_energ_sum_sole += 10 ^ (0.1 * wert)
                        End If

                        wert = Val(row.Item("Lde"))
                        If wert > -300 Then
                            lde_sum += wert
                            lde_energ_sum_sole += 10 ^ (0.1 * wert)
                        End If

                        wert = Val(row.Item("Lden"))
                        If wert > -300 Then
                            lden_sum += wert
                            lden_energ_sum_sole += 10 ^ (0.1 * wert)
                        End If

                    End If
                End If
            Next

            ' anz 0 means no limit. With anz = 3, the first three rows of the sorted selection are
            ' added, and the loop exits when count reaches 3.
            Dim anz As Integer = 0
            If Me.RBtn_Filter3.Checked Then
                anz = Convert.ToInt32(Me.NumericUpDown1.Value)
            End If
            Dim count As Integer = 1
            For Each row In rows
                If Not IsNothing(row) Then

                    ' Cells are filled by position from ItemArray, not by DataPropertyName. The
                    ' designer column order must therefore match the column order of the
                    ' Ergebnisse table. SourceNr, for instance, shows whatever value sits at its
                    ' position. The octave levels after the last grid column stay out (Mono refuses
                    ' more values than cells).
                    Me.DataGridView1.Rows.Add(row.ItemArray.Take(Me.DataGridView1.Columns.Count).ToArray)
                    If anz > 0 Then
                        If count = anz Then
                            Exit For
                        End If
                        count += 1
                    End If
                End If
            Next
            ' Outside the top-N mode the Sum row goes above the last anz_err rows; in the top-N
            ' mode it goes at the end. It lands just above the STATUS = 1
            ' rows only when those rows come last. The leading "STATUS ASC" key gives that as long
            ' as every other STATUS value is below 1.
            Dim i As Integer = If(Me.RBtn_Filter3.Checked, Me.DataGridView1.Rows.Count, Me.DataGridView1.Rows.Count - anz_err)

            ' For example, with 10 rows shown of which 2 have STATUS 1, i is 8, and the blank row
            ' inserted at index 8 ends up above those two. In top-N mode, 3 rows give i = 3 and
            ' the row is appended.
            Me.DataGridView1.Rows.Insert(i, 1)
            Me.DataGridView1.Rows(i).Cells("Group").Value = "Sum"
            ' A total is written only when the plain sum of the included values is nonzero. If no
            ' row contributed, the cell stays empty.
            If ld_sum <> 0 Then Me.DataGridView1.Rows(i).Cells("Ld").Value = 10 * Math.Log10(ld_energ_sum_sole)
            If le_sum <> 0 Then Me.DataGridView1.Rows(i).Cells("Le").Value = 10 * Math.Log10(le_energ_sum_sole)
            If ln_sum <> 0 Then Me.DataGridView1.Rows(i).Cells("Ln").Value = 10 * Math.Log10(ln_energ_sum_sole)
            If lde_sum <> 0 Then Me.DataGridView1.Rows(i).Cells("Lde").Value = 10 * Math.Log10(lde_energ_sum_sole)
            If lden_sum <> 0 Then Me.DataGridView1.Rows(i).Cells("Lden").Value = 10 * Math.Log10(lden_energ_sum_sole)

            ' Rows.Count here includes the Sum row. The current cell is set on the first visible
            ' column, because a cell in a hidden column cannot become the current cell.
            If Me.InitRow_Index > -1 Then

                If Me.DataGridView1.Rows.Count > Me.InitRow_Index Then


                    Me.DataGridView1.FirstDisplayedScrollingRowIndex = Me.InitRow_Index
                    Dim firstIndex As Integer = -1


                    For Each col As DataGridViewColumn In Me.DataGridView1.Columns
                        If col.Visible Then
                            firstIndex = col.Index
                            Exit For
                        End If
                    Next

                    If firstIndex > -1 Then
                        Me.DataGridView1.CurrentCell = Me.DataGridView1(firstIndex, Me.InitRow_Index)
                    End If
                    ' Clears the request so the next refresh does not jump again, and tells
                    ' listeners with -1 that it has been used.
                    Me.InitRow_Index = -1
                    RaiseEvent LastCurrentRow(Me, -1)
                End If
            End If
        Catch ex As Exception
            ' Reports any failure in filtering, sorting or filling. Rows added before the failure
            ' stay in the grid.
            MsgBox(ex.Message)
        End Try
        Me.DataGridView1.Update()

    End Sub

    Public Sub ShowTable(ByVal IP_Name As String, ByVal Sort_Name As String, ByVal SortAscending As Boolean)

    End Sub

    ''' <summary>
    ''' Deserializes a whole EinzelPunktErg with XmlSerializer from the path in
    ''' RKern_Global.ErgTabPfad and replaces ds with it. Returns False and leaves ds as it was when
    ''' that file does not exist. The lists and the grid keep their old contents until they are
    ''' refilled.
    ''' </summary>
    Public Function LoadLocalTab() As Boolean

        Dim reader As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(ds.GetType)


        Dim fname As String = RKern_Global.ErgTabPfad

        If System.IO.File.Exists(fname) Then

            Using file As New FileStream(fname, FileMode.Open)
                Me.ds = reader.Deserialize(file)
            End Using

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Lists every grid column in CheckedListBox1 as checked, applies the saved settings written by
    ''' Button1_Click, then sets header texts, right alignment and read-only. Columns are looked up
    ''' by fixed names without a check, so each named column has to exist in the designer grid.
    ''' </summary>
    Private Sub SetColumnsNames()

        Me.CheckedListBox1.Items.Clear()
        Dim start As Integer = 0

        For i As Integer = start To Me.DataGridView1.ColumnCount - 1
            Me.CheckedListBox1.Items.Add(Me.DataGridView1.Columns(i).Name, True)
        Next


        ' Switches to the invariant culture so that CBool and CInt read values the same way
        ' Button1_Click wrote them. The user's culture is restored further down.
        Dim cu As String = My.Application.Culture.Name

        My.Application.ChangeCulture("")

        Dim tabsetting As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\EP_Table_Settings.xml"

        If System.IO.File.Exists(tabsetting) Then
            Dim tabsetXPDoc As XPathDocument = New XPathDocument(tabsetting)

            Dim doc As XPathNavigator = tabsetXPDoc.CreateNavigator
            Dim naviIterator As XPathNodeIterator
            Dim searchnode As String = ""
            Dim searchnode2 As String = ""
            Dim Name As String = ""
            Dim DIndex As Integer = -1
            Dim Vis As Boolean = False

            doc.MoveToRoot()

            ' Expects a root EP_Table_Settings element holding one Setup element and any number of
            ' Item elements, handled in document order.
            naviIterator = doc.Select("EP_Table_Settings")
            Do While naviIterator.MoveNext()
                Dim nav As XPathNavigator = naviIterator.Current.Clone
                nav.MoveToFirstChild()
                Do
                    searchnode = nav.Name


                    ' For each Item, the check state is set, then SetSelected raises
                    ' CheckedListBox1_SelectedValueChanged, and that handler sets the column's
                    ' Visible from the check state. A name that is not in the list gives IndexOf
                    ' -1, the call throws, and the empty Catch skips that item.
                    If searchnode = "Item" Then

                        nav.MoveToFirstChild()
                        Do
                            searchnode2 = nav.Name
                            If searchnode2 = "ColName" Then
                                Name = nav.Value
                            ElseIf searchnode2 = "Visible" Then
                                ' Visible holds the CheckState number written by Button1_Click.
                                ' CBool turns "0" into False and any other number into True.
                                Vis = CBool(nav.Value)
                            ElseIf searchnode2 = "DisplayIndex" Then
                                DIndex = CInt(nav.Value)
                            End If
                        Loop While nav.MoveToNext()
                        nav.MoveToParent()
                        Try
                            Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf(Name), Vis)
                            Me.CheckedListBox1.SetSelected(CheckedListBox1.Items.IndexOf(Name), True)
                            If DIndex > -1 Then
                                Me.DataGridView1.Columns(Name).DisplayIndex = DIndex
                            End If
                        Catch ex As Exception

                        End Try

                        ' Reset so that an Item lacking ColName or Visible does not reuse the
                        ' previous values. DIndex is not reset and carries over to the next Item.
                        Name = ""
                        Vis = False
                    ElseIf searchnode = "Setup" Then
                        nav.MoveToFirstChild()
                        Dim searchnode3 As String
                        Do
                            searchnode3 = nav.Name
                            If searchnode3 = "Day" Then
                                Me.CheckBox1.Checked = CBool(nav.Value)
                            ElseIf searchnode3 = "Evening" Then
                                Me.CheckBox2.Checked = CBool(nav.Value)
                            ElseIf searchnode3 = "Night" Then
                                Me.CheckBox3.Checked = CBool(nav.Value)
                            ElseIf searchnode3 = "Style" Then
                                ' Selecting the stored Style fires ComboBox1_SelectedIndexChanged,
                                ' which applies the autosize mode.
                                Me.ComboBox1.SelectedItem = nav.Value
                            End If
                        Loop While nav.MoveToNext()
                        nav.MoveToParent()
                    End If


                Loop While nav.MoveToNext()
            Loop
        End If

        My.Application.ChangeCulture(cu)
        ' Restoring the culture installs a new culture object, so the NaN symbol has to be set
        ' again.
        My.Application.Culture.NumberFormat.NaNSymbol = "-"

        Me.DataGridView1.Columns("ID").HeaderText = "ID"
        Me.DataGridView1.Columns("LayerName").HeaderText = "Layer Name"
        Me.DataGridView1.Columns("IPName").HeaderText = "Receiver Name"
        Me.DataGridView1.Columns("SourceName").HeaderText = "Source Name"
        Me.DataGridView1.Columns("SourceNr").HeaderText = "Nr."
        Me.DataGridView1.Columns("Group").HeaderText = "Group"

        Me.DataGridView1.Columns("Ld").HeaderText = "Ld"
        Me.DataGridView1.Columns("Ld").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns("Le").HeaderText = "Le"
        Me.DataGridView1.Columns("Le").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns("Ln").HeaderText = "Ln"
        Me.DataGridView1.Columns("Ln").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGridView1.Columns("Lde").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGridView1.Columns("D0").HeaderText = "D0"
        Me.DataGridView1.Columns("D0").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Me.DataGridView1.Columns("ET_D").HeaderText = "Tde"
        Me.DataGridView1.Columns("ET_D").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Me.DataGridView1.Columns("ET_E").HeaderText = "+RT"
        Me.DataGridView1.Columns("ET_E").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Me.DataGridView1.Columns("ET_N").HeaderText = "Tn"
        Me.DataGridView1.Columns("ET_N").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGridView1.Columns("SR").HeaderText = "SR"
        Me.DataGridView1.Columns("SR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGridView1.Columns("KT_KI").HeaderText = "KT+KI"
        Me.DataGridView1.Columns("KT_KI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGridView1.Columns("CmetDay").HeaderText = "Cmet-d"
        Me.DataGridView1.Columns("CmetDay").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns("CmetEvening").HeaderText = "Cmet-e"
        Me.DataGridView1.Columns("CmetEvening").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns("CmetNight").HeaderText = "Cmet-n"
        Me.DataGridView1.Columns("CmetNight").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns("Dp").HeaderText = "dp"
        Me.DataGridView1.Columns("Dp").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGridView1.Columns("DI").HeaderText = "DI"
        Me.DataGridView1.Columns("DI").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGridView1.Columns("Abar").HeaderText = "Abar"
        Me.DataGridView1.Columns("Abar").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGridView1.Columns("Adiv").HeaderText = "Adiv"
        Me.DataGridView1.Columns("Adiv").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns("Aatm").HeaderText = "Aatm"
        Me.DataGridView1.Columns("Aatm").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGridView1.Columns("Agr").HeaderText = "Agr"
        Me.DataGridView1.Columns("Agr").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns("Refl").HeaderText = "Refl.-n"
        Me.DataGridView1.Columns("Refl").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns("Refl_D").HeaderText = "Refl.-de"
        Me.DataGridView1.Columns("Refl_D").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight


        Me.DataGridView1.Columns("LwDay").HeaderText = "Lw-d"
        Me.DataGridView1.Columns("LwDay").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns("LwEvening").HeaderText = "Lw-e"
        Me.DataGridView1.Columns("LwEvening").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Me.DataGridView1.Columns("LwNight").HeaderText = "Lw-n"
        Me.DataGridView1.Columns("LwNight").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        ' Runs after the settings were applied, so ShpUID is hidden whatever the file says.
        Me.DataGridView1.Columns("ShpUID").HeaderText = "ShpUID"
        Me.DataGridView1.Columns("ShpUID").Visible = False

        Me.DataGridView1.Columns("UID").HeaderText = "UID"

        ' The whole grid is read-only. SR cells change only through the menu item, which writes
        ' them in code.
        For Each col As DataGridViewColumn In Me.DataGridView1.Columns
            col.ReadOnly = True
        Next

    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        Call Print_DataGridView(Me.DataGridView1, TabellenArt.TeilErgebnissTabelle, Nothing)
    End Sub

    ''' <summary>
    ''' A header click has RowIndex -1 and throws inside the Try, and the exception is swallowed. On
    ''' the Sum row, LayerName and UID are Nothing, so no event is raised.
    ''' </summary>
    Private Sub DataGridView1_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseClick
        If Select_Shape_on_Form1 = True Then
            Try
                Dim dat As New Shape_Data
                dat.LayerName = Me.DataGridView1.Rows(e.RowIndex).Cells("LayerName").Value
                dat.UID = Me.DataGridView1.Rows(e.RowIndex).Cells("UID").Value
                If Not IsNothing(dat.LayerName) And Not IsNothing(dat.UID) Then
                    RaiseEvent Sync_Table_with_2D(Me, dat)
                End If


            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Works whatever the toggle state. UIDstr is overwritten even when no event follows, for
    ''' instance with Nothing from the Sum row.
    ''' </summary>
    Private Sub DataGridView1_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDoubleClick
        Try
            Dim dat As New Shape_Data
            dat.LayerName = Me.DataGridView1.Rows(e.RowIndex).Cells("LayerName").Value
            dat.UID = Me.DataGridView1.Rows(e.RowIndex).Cells("UID").Value
            UIDstr = dat.UID
            If Not IsNothing(dat.LayerName) And Not IsNothing(dat.UID) Then
                RaiseEvent Sync_Table_with_2D(Me, dat)
                RaiseEvent Edit_Shape_form_EPErg(Me, dat)

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Adds up the selected cells on a decibel basis and shows the result with one decimal. For
    ''' example, 60 and 57 give 10^6 + 10^5.7 ≈ 1501187, and 10·log10 of that is 61.8. Non-numeric
    ''' cells and values at or below -300 are skipped, so a selection of only those clears the
    ''' label. Any numeric column counts. A single-cell selection leaves the label as it was.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridView1.SelectionChanged
        If DataGridView1.SelectedCells.Count > 1 Then
            Dim wert As Double
            Dim ld_energ_sum_sole As Double = 0

            Dim result As Double = 0
            For Each cell In DataGridView1.SelectedCells
                If IsNumeric(cell.value) Then
                    wert = Convert.ToDouble(cell.value, Me._IFormat_pr)
                    If wert > -300 Then
                        ld_energ_sum_sole += 10 ^ (0.1 * wert)
                    End If
                End If
            Next

            If ld_energ_sum_sole = 0 Then
                Me.Label3.Text = ""
            Else
                result = Math.Round((10 * Math.Log10(ld_energ_sum_sole)), 1)
                Me.Label3.Text = result
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shows or hides the day group of columns and keeps the matching CheckedListBox1 ticks in
    ''' step. Every name used here has to be in the list, since IndexOf -1 makes SetItemChecked
    ''' throw. The Columns.Count guard keeps it from running on an empty grid.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If Me.DataGridView1.Columns.Count > 0 Then
            If Me.CheckBox1.Checked = True Then
                Me.DataGridView1.Columns("Ld").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Ld"), True)
                Me.DataGridView1.Columns("ET_D").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("ET_D"), True)
                Me.DataGridView1.Columns("LwDay").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("LwDay"), True)
                Me.DataGridView1.Columns("CmetDay").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("CmetDay"), True)
                Me.DataGridView1.Columns("Lde").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Lde"), True)
                Me.DataGridView1.Columns("Lden").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Lden"), True)
                Me.DataGridView1.Columns("Refl_D").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Refl_D"), True)
            Else
                Me.DataGridView1.Columns("Ld").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Ld"), False)
                Me.DataGridView1.Columns("ET_D").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("ET_D"), False)
                Me.DataGridView1.Columns("LwDay").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("LwDay"), False)
                Me.DataGridView1.Columns("CmetDay").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("CmetDay"), False)
                Me.DataGridView1.Columns("Lde").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Lde"), False)
                Me.DataGridView1.Columns("Lden").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Lden"), False)
                Me.DataGridView1.Columns("Refl_D").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Refl_D"), False)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Same pattern for the evening group of columns.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If Me.DataGridView1.Columns.Count > 0 Then
            If Me.CheckBox2.Checked = True Then
                Me.DataGridView1.Columns("Le").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Le"), True)
                Me.DataGridView1.Columns("ET_E").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("ET_E"), True)
                Me.DataGridView1.Columns("LwEvening").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("LwEvening"), True)
                Me.DataGridView1.Columns("CmetEvening").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("CmetEvening"), True)
            Else
                Me.DataGridView1.Columns("Le").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Le"), False)
                Me.DataGridView1.Columns("ET_E").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("ET_E"), False)
                Me.DataGridView1.Columns("LwEvening").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("LwEvening"), False)
                Me.DataGridView1.Columns("CmetEvening").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("CmetEvening"), False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pattern for the night group of columns.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        If Me.DataGridView1.Columns.Count > 0 Then
            If Me.CheckBox3.Checked = True Then
                Me.DataGridView1.Columns("Ln").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Ln"), True)
                Me.DataGridView1.Columns("ET_N").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("ET_N"), True)
                Me.DataGridView1.Columns("LwNight").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("LwNight"), True)
                Me.DataGridView1.Columns("CmetNight").Visible = True
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("CmetNight"), True)
            Else
                Me.DataGridView1.Columns("Ln").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("Ln"), False)
                Me.DataGridView1.Columns("ET_N").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("ET_N"), False)
                Me.DataGridView1.Columns("LwNight").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("LwNight"), False)
                Me.DataGridView1.Columns("CmetNight").Visible = False
                Me.CheckedListBox1.SetItemChecked(CheckedListBox1.Items.IndexOf("CmetNight"), False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The list items were created from the enum's own names in Load, so Enum.Parse turns the
    ''' selected text back into the matching DataGridViewAutoSizeColumnsMode value.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        Me.DataGridView1.AutoSizeColumnsMode = CInt(System.Enum.Parse(GetType(System.Windows.Forms.DataGridViewAutoSizeColumnsMode), Me.ComboBox1.SelectedItem))

        Me.DataGridView1.Update()
    End Sub

    ''' <summary>
    ''' The save dialog starts in the folder of TabPath when that file exists, otherwise in the
    ''' current directory. export_to_html writes the grid as shown.
    ''' </summary>
    Private Sub ExportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportToolStripMenuItem.Click
        Dim ofd As New SaveFileDialog()
        Dim filename As String


        If My.Computer.FileSystem.FileExists(Me.TabPath) Then
            Dim fi As New System.IO.FileInfo(Me.TabPath)
            ofd.InitialDirectory = fi.DirectoryName
        Else
            ofd.InitialDirectory = "."
        End If
        ofd.Filter = "*.html|*.html"

        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True


        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            filename = ofd.FileName


            Call export_to_html(filename, "", Me.DataGridView1, False)

        End If
    End Sub

    ''' <summary>
    ''' Writes the visible columns as an HTML table, header texts first, then one row per grid row
    ''' including the Sum row. Columns go in index order, not display order, so columns the user
    ''' dragged keep their designer position. Cell text is written as it is, and empty cells get
    ''' &amp;nbsp; so that they still render.
    ''' </summary>
    Sub export_to_html_alt(ByVal Path As String, ByVal HeaderText As String)
        'Funktion exportiert DataGridView in html-Datei

        Dim writer As New IO.StreamWriter(Path)
        Dim visColIndexList As New List(Of Integer)
        Dim colIndex As Integer
        Dim rowindex As Integer
        Dim inhalt As String = ""

        For i As Integer = 0 To Me.DataGridView1.ColumnCount - 1
            If Me.DataGridView1.Columns(i).Visible = True Then
                visColIndexList.Add(i)
            End If
        Next

        writer.WriteLine("<html>")
        writer.WriteLine("<table border=""1"">")
        writer.WriteLine("<caption align=""left"">" & HeaderText & "</caption><hr>")
        writer.Write("<tr>")
        For Each colIndex In visColIndexList
            writer.Write("<th>")
            writer.Write(Me.DataGridView1.Columns.Item(colIndex).HeaderText)
            writer.Write("</th>")
        Next
        writer.Write("</tr>")
        For rowindex = 0 To Me.DataGridView1.RowCount - 1
            writer.WriteLine("<tr>")
            For Each colIndex In visColIndexList
                writer.Write("<td>")
                inhalt = Convert.ToString(Me.DataGridView1.Item(colIndex, rowindex).Value)
                If Not IsNothing(inhalt) Then

                    If inhalt = "" Then
                        writer.Write("&nbsp;")
                    Else
                        writer.Write(inhalt)
                    End If
                Else
                    writer.Write("&nbsp;")
                End If
                writer.Write("</td>")
            Next
            writer.WriteLine("</tr>")
        Next
        writer.WriteLine("</table>")
        writer.WriteLine("</html>")
        writer.Close()

    End Sub

    ''' <summary>
    ''' Builds the same table into a string and puts it on the clipboard twice: in HTML format and
    ''' as plain text holding the same markup.
    ''' </summary>
    Sub export_to_html_alt(ByVal HeaderText As String)

        Dim sb As New Text.StringBuilder
        Dim visColIndexList As New List(Of Integer)
        Dim colIndex As Integer
        Dim rowindex As Integer
        Dim inhalt As String = ""

        For i As Integer = 0 To Me.DataGridView1.ColumnCount - 1
            If Me.DataGridView1.Columns(i).Visible = True Then
                visColIndexList.Add(i)
            End If
        Next


        sb.AppendLine("<html>")
        sb.AppendLine("<table border=""1"">")
        sb.AppendLine("<caption align=""left"">" & HeaderText & "</caption><hr>")
        sb.AppendLine("<tr>")
        For Each colIndex In visColIndexList
            sb.AppendLine("<th>")
            sb.AppendLine(Me.DataGridView1.Columns.Item(colIndex).HeaderText)
            sb.AppendLine("</th>")
        Next
        sb.AppendLine("</tr>")
        For rowindex = 0 To Me.DataGridView1.RowCount - 1
            sb.AppendLine("<tr>")
            For Each colIndex In visColIndexList
                sb.AppendLine("<td>")
                inhalt = Convert.ToString(Me.DataGridView1.Item(colIndex, rowindex).Value)
                If Not IsNothing(inhalt) Then

                    If inhalt = "" Then
                        sb.Append("&nbsp;")
                    Else
                        sb.Append(inhalt)
                    End If
                Else
                    sb.Append("&nbsp;")
                End If
                sb.Append("</td>")
            Next
            sb.AppendLine("</tr>")
        Next
        sb.AppendLine("</table>")
        sb.AppendLine("</html>")

        Dim dataObject As New DataObject
        dataObject.SetData(DataFormats.Html, True, sb.ToString)

        Clipboard.Clear()
        dataObject.SetText(sb.ToString)
        Clipboard.SetDataObject(dataObject)
    End Sub

    ''' <summary>
    ''' Copies the grid as tab-separated text.
    ''' </summary>
    Private Sub CopyToClipboardToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyToClipboardToolStripMenuItem.Click

        Call export_to_TabSeparatedText("", Me.DataGridView1, True)
    End Sub

    ''' <summary>
    ''' Overwrites the per-user settings file under the invariant culture. Setup comes first, then
    ''' one Item per CheckedListBox1 entry holding the column name, the CheckState as a number (0
    ''' unchecked, 1 checked) and the column's current DisplayIndex. The check boxes are written as
    ''' "True" or "False", which CBool in SetColumnsNames reads back.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim cu As String = My.Application.Culture.Name
        Dim path As String

        My.Application.ChangeCulture("")

        Dim xmlsettings As New System.Xml.XmlWriterSettings

        path = ""

        path = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\EP_Table_Settings.xml"

        xmlsettings.Indent = True
        Dim xmlw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(path, xmlsettings)

        xmlw.WriteStartDocument()
        xmlw.WriteStartElement("EP_Table_Settings")
        xmlw.WriteStartElement("Setup")
        xmlw.WriteElementString("Day", CheckBox1.Checked)
        xmlw.WriteElementString("Evening", CheckBox2.Checked)
        xmlw.WriteElementString("Night", CheckBox3.Checked)
        xmlw.WriteElementString("Style", Me.ComboBox1.SelectedItem)
        xmlw.WriteEndElement()
        Dim i As Integer
        ' DisplayIndex is looked up by the list entry's name, so every entry has to be a grid
        ' column. SetColumnsNames fills the list from the grid, which keeps that true.
        For i = 0 To Me.CheckedListBox1.Items.Count - 1
            xmlw.WriteStartElement("Item")
            xmlw.WriteElementString("ColName", Me.CheckedListBox1.Items(i))
            Dim state As Integer = CInt(Me.CheckedListBox1.GetItemCheckState(i))
            xmlw.WriteElementString("Visible", state)
            xmlw.WriteElementString("DisplayIndex", Me.DataGridView1.Columns(Me.CheckedListBox1.Items(i).ToString).DisplayIndex)
            xmlw.WriteEndElement()
        Next


        xmlw.WriteEndElement()
        xmlw.WriteEndDocument()
        xmlw.Close()

        My.Application.ChangeCulture(cu)
    End Sub

    ''' <summary>
    ''' The dialog starts in the folder of the current TabPath. TabPath is replaced only after
    ''' OpenTable, so later exports and the spectra form use the newly chosen file.
    ''' </summary>
    Private Sub LoadResultsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadResultsToolStripMenuItem.Click
        Dim ofd As New OpenFileDialog()
        Dim filename As String


        Dim fi As New System.IO.FileInfo(Me.TabPath)
        ofd.InitialDirectory = fi.DirectoryName
        ofd.Filter = "*.xml|*.xml"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True

        If ofd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            filename = ofd.FileName

            OpenTable(filename)
            Me.TabPath = filename

        End If
    End Sub

    Private Sub CheckedListBox1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CheckedListBox1.ItemCheck

    End Sub


    ''' <summary>
    ''' Applies the selected entry's check state to its column's visibility. SetColumnsNames relies
    ''' on this handler, reached through SetSelected, to apply the saved visibility.
    ''' </summary>
    Private Sub CheckedListBox1_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedValueChanged

        Dim idx As Integer = Me.CheckedListBox1.SelectedIndex
        Dim colName As String = Me.CheckedListBox1.Items(idx)
        If Me.CheckedListBox1.GetItemCheckState(idx) = CheckState.Checked Then
            Me.DataGridView1.Columns(colName).Visible = True
        Else
            Me.DataGridView1.Columns(colName).Visible = False
        End If

        Me.DataGridView1.Update()
    End Sub

    Private Sub CheckedListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckedListBox1.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Drives the form the way a user would and returns the grid control itself, so the caller sees
    ''' later refreshes as well. After Load, each combo assignment may already refresh through its
    ''' handler, and the final PerformClick refreshes once with all settings in place. With
    ''' _quick_overview False, the current filter mode is left as it is. A count that NumericUpDown1
    ''' rejects falls back to 0.
    ''' </summary>
    Public Function GetErgebnissTab(ByVal IP_Name As String, ByVal _sort As String, ByVal _group As String, Optional ByVal _ascending As Boolean = False, Optional ByVal _quick_overview As Boolean = False, Optional ByVal _anz_erg As Integer = 0) As DataGridView

        CmbIP.SelectedItem = IP_Name
        CmbSort.SelectedItem = _sort
        CmbGroup.SelectedItem = _group
        ascending.Checked = _ascending


        If _quick_overview Then
            RBtn_Filter3.Checked = True
            Try
                NumericUpDown1.Value = _anz_erg
            Catch ex As Exception
                Me.NumericUpDown1.Value = 0
            End Try
        End If

        Me.Button6.PerformClick()


        Return Me.DataGridView1
    End Function

    ''' <summary>
    ''' Returns the receiver list texts in list order.
    ''' </summary>
    Public Function GetIP_Names() As List(Of String)
        Dim L As New List(Of String)
        Dim o As Object

        For Each o In CmbIP.Items
            L.Add(o.ToString)
        Next
        Return L
    End Function

    ''' <summary>
    ''' The first entry is the empty text that means no group.
    ''' </summary>
    Public Function GetGroup_Names() As List(Of String)
        Dim L As New List(Of String)
        Dim o As Object

        For Each o In CmbGroup.Items
            L.Add(o.ToString)
        Next
        Return L
    End Function

    ''' <summary>
    ''' Starts with the empty entry for unsorted, followed by the Ergebnisse column names.
    ''' </summary>
    Public Function GetSortList() As List(Of String)
        Dim L As New List(Of String)
        Dim o As Object

        For Each o In CmbSort.Items
            L.Add(o.ToString)
        Next
        Return L
    End Function

    ''' <summary>
    ''' Turns single-click syncing with the shape view on or off.
    ''' </summary>
    Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
        If Me.ToolStripButton8.Checked Then
            Select_Shape_on_Form1 = True
        Else
            Select_Shape_on_Form1 = False
        End If
    End Sub

    ''' <summary>
    ''' Clears the prompt text in either language on the first click.
    ''' </summary>
    Private Sub ToolStripTextBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBox1.Click
        If Me.ToolStripTextBox1.Text = "Suchen" Or Me.ToolStripTextBox1.Text = "Search" Then
            Me.ToolStripTextBox1.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Enter searches from the first cell, row by row, using Like after lowercasing both sides, so
    ''' the text is a pattern for the whole cell. "road" matches only a cell equal to it, while
    ''' "*road*" matches any cell containing it. This search does not check visibility, while the
    ''' two buttons do. After a hit, the cursor is left on the cell after it.
    ''' </summary>
    Private Sub ToolStripTextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBox1.KeyUp
        If e.KeyData = Keys.Enter Then
            Me.actSearchRow = 0
            Me.actSearchCol = 0


            For i As Integer = 0 To Me.DataGridView1.Rows.Count - 1
                For e2 As Integer = 0 To Me.DataGridView1.ColumnCount - 1
                    If Not IsNothing(Me.DataGridView1.Item(e2, i).Value) Then
                        Dim s As String
                        s = Me.DataGridView1.Item(e2, i).Value.ToString
                        If s.ToLower Like Me.ToolStripTextBox1.Text.ToLower Then
                            Me.DataGridView1.CurrentCell = Me.DataGridView1.Item(e2, i)
                            Me.actSearchRow = i
                            Me.actSearchCol = e2 + 1
                            Exit Sub
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Search cursor. actSearchRow is the row where the next search starts. actSearchCol is the
    ''' first column to test, moving right for next and left for previous.
    ''' </summary>
    Dim actSearchRow As Integer
    Dim actSearchCol As Integer

    ''' <summary>
    ''' Searches backward from the cursor, skipping hidden cells, and stops at the top without
    ''' wrapping. Math.Min clamps a cursor left past the last column by a forward hit. After a hit
    ''' in column 0, actSearchCol is -1, so the inner loop for that row makes no step, the column
    ''' resets to the last one, and the search moves to the row above.
    ''' </summary>
    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click

        For i As Integer = actSearchRow To 0 Step -1
            For e2 As Integer = Math.Min(actSearchCol, Me.DataGridView1.ColumnCount - 1) To 0 Step -1

                If e2 > -1 Then
                    If Not IsNothing(Me.DataGridView1.Item(e2, i).Value) Then
                        Dim s As String
                        s = Me.DataGridView1.Item(e2, i).Value.ToString
                        If s.ToLower Like Me.ToolStripTextBox1.Text.ToLower Then
                            If Me.DataGridView1.Item(e2, i).Visible Then
                                Me.DataGridView1.CurrentCell = Me.DataGridView1.Item(e2, i)
                                Me.actSearchRow = i
                                Me.actSearchCol = e2 - 1
                                Exit Sub
                            End If
                        End If
                    End If

                End If

            Next
            actSearchCol = Me.DataGridView1.ColumnCount - 1
        Next

    End Sub

    ''' <summary>
    ''' Searches forward from the cursor, skipping hidden cells, and stops at the end without
    ''' wrapping. After a hit in the last column, actSearchCol equals ColumnCount, so the inner loop
    ''' makes no step and the search goes on at column 0 of the next row.
    ''' </summary>
    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click

        For i As Integer = actSearchRow To Me.DataGridView1.Rows.Count - 1
            For e2 As Integer = actSearchCol To Me.DataGridView1.ColumnCount - 1

                If e2 > -1 Then
                    If Not IsNothing(Me.DataGridView1.Item(e2, i).Value) Then
                        Dim s As String
                        s = Me.DataGridView1.Item(e2, i).Value.ToString
                        If s.ToLower Like Me.ToolStripTextBox1.Text.ToLower Then
                            If Me.DataGridView1.Item(e2, i).Visible Then
                                Me.DataGridView1.CurrentCell = Me.DataGridView1.Item(e2, i)
                                Me.actSearchRow = i
                                Me.actSearchCol = e2 + 1
                                Exit Sub
                            End If
                        End If
                    End If

                End If

            Next
            actSearchCol = 0
        Next

    End Sub

    ''' <summary>
    ''' Works only on whole selected rows. Val reads the number with a dot as the decimal mark, so
    ''' "3.5" gives 3.5 and "3,5" gives 3. Empty input, which is also what Cancel returns, does
    ''' nothing. Only the grid cell and the event receivers get the value. ds is not changed here,
    ''' so the next refresh shows the value held in ds.
    ''' </summary>
    Private Sub SetSoundReductionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetSoundReductionToolStripMenuItem.Click
        If Me.DataGridView1.SelectedRows.Count > 0 Then
            Dim input As String = InputBox("Please enter the amount of the reduction.", "LANDALIO")
            If input = "" Then
            Else
                Dim v As Double = Val(input)


                For Each row As DataGridViewRow In Me.DataGridView1.SelectedRows
                    Dim dat As New Shape_Data
                    dat.LayerName = row.Cells("LayerName").Value
                    dat.FeldNAme = "SR"
                    dat.UID = row.Cells("UID").Value
                    dat.Value = v

                    row.Cells("SR").Value = v
                    RaiseEvent SetValueOnQuellenShape(Me, dat)
                Next

            End If
        Else
            If Me.Anzeigesprache = Sprachen.deutsch Then
                MsgBox("Bitte markieren Sie mindestens eine Zeile!", MsgBoxStyle.Information, "LANDALIO")
            Else
                MsgBox("Please select at least one row!", MsgBoxStyle.Information, "LANDALIO")
            End If

            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' The four list handlers refresh the grid, but only once Load has finished.
    ''' </summary>
    Private Sub CmbIP_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbIP.SelectedIndexChanged
        If Me.EP_ready Then Me.Button6.PerformClick()
    End Sub

    Private Sub CmbSort_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbSort.SelectedIndexChanged
        If Me.EP_ready Then Me.Button6.PerformClick()
    End Sub

    Private Sub CmbGroup_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbGroup.SelectedIndexChanged
        If Me.EP_ready Then Me.Button6.PerformClick()
    End Sub

    Private Sub CmbLayer_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbLayer.SelectedIndexChanged
        If Me.EP_ready Then Me.Button6.PerformClick()
    End Sub

    ''' <summary>
    ''' Kept so that the next click can close the spectra window before opening a new one.
    ''' </summary>
    Public WithEvents Spek_Form As Spectral_Results

    ''' <summary>
    ''' Always closes an open spectra window and creates a new one for TabPath and the selected
    ''' receiver. When no receiver is selected, SelectedItem is Nothing, which equals "" here, so
    ''' the new form is kept in Spek_Form without being shown and is closed by the next click.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not IsNothing(Me.Spek_Form) Then
            Me.Spek_Form.Close()
            Me.Spek_Form = Nothing
        End If


        If IsNothing(Me.Spek_Form) Then

            Spek_Form = New Spectral_Results

            If Me.Anzeigesprache <> Sprachen.english Then

            End If
            Me.Spek_Form.PathTOResults = Me.TabPath
            Me.Spek_Form.IP_Name = Me.CmbIP.SelectedItem
            If Me.Spek_Form.IP_Name = "" Then
                Exit Sub
            End If
            Spek_Form.Show()
            Spek_Form.Activate()
        End If

    End Sub

End Class
