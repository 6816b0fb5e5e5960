' Edits the table of directivity entries through a BindingSource over RWirk_dB.RWirkungBL, shown
' in DataGridView1. Each entry holds a comment, a UID and twelve values for 30° sectors running
' clockwise from north. Entering any cell repaints PictureBox1 with a polar sector chart of the
' current row and marks the sector of the entered column. A caller sets SelRow and CopyRowFlag
' before showing the form: SelRow picks the starting row once the binding context arrives, and
' with CopyRowFlag set, Button1 writes the chosen row's comment and UID into QuellenEditor's
' labels before closing. Clipboard pasting, UID checks and selection of entries that GIS layers
' refer to all work on the same grid.
Imports System
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Linq
Imports System.Windows.Forms
Imports Umgebungslärm.Funktionen
Imports TatukGIS.NDK
Imports TatukGIS.Developer

Public Class RichtWirkungForm
    Public _mx As Single
    Public _my As Single
    ''' <summary>
    ''' When True, Button1 copies the chosen row's Kommentar and UID to QuellenEditor; the flag is
    ''' cleared after the attempt, even when the attempt fails.
    ''' </summary>
    Public CopyRowFlag As Boolean
    ''' <summary>
    ''' Row index that the BindingSource moves to when the form's binding context changes.
    ''' </summary>
    Public SelRow As Integer


    ''' <summary>
    ''' The grid's only binding source; adding, inserting, deleting and pasting rows all go through
    ''' it, so the bound list changes with the grid.
    ''' </summary>
    Private WithEvents bs As New BindingSource()
    Private Sub SpektrenForm_BindingContextChanged(sender As Object, e As System.EventArgs) Handles Me.BindingContextChanged
        ' Applies the caller's SelRow once binding is set up, so the form opens on that entry.
        bs.Position = SelRow
    End Sub

    Private Sub RichtWirkungForm_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Redraws the source editor's picture so that it is drawn again after edits made here.
        QuellenEditor.PictureBox2.Refresh()
    End Sub
    Private Sub RichtWirkungForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The title follows the program-wide language setting Sprache.
        Select Case Sprache
            Case Sprachen.deutsch
                Me.Text = "Richtwirkung"
            Case Sprachen.english
                Me.Text = "Directivity"
        End Select
        ' AllowNew lets the grid show its new-entry row; the AddingNew handler below supplies
        ' entries started there.
        bs.DataSource = RWirk_dB.RWirkungBL
        bs.AllowNew = True
        Me.DataGridView1.DataSource = bs
        ' Sets display order and headers: each D column is one 30° sector named by its upper
        ' bound, so D30 covers 0°-30°.
        DataGridView1.Columns("Kommentar").DisplayIndex = 0
        DataGridView1.Columns("D30").DisplayIndex = 1
        DataGridView1.Columns("D30").HeaderText = "0°-30°"
        DataGridView1.Columns("D60").DisplayIndex = 2
        DataGridView1.Columns("D60").HeaderText = "30°-60°"
        DataGridView1.Columns("D90").DisplayIndex = 3
        DataGridView1.Columns("D90").HeaderText = "60°-90°"
        DataGridView1.Columns("D120").DisplayIndex = 4
        DataGridView1.Columns("D120").HeaderText = "90°-120°"
        DataGridView1.Columns("D150").DisplayIndex = 5
        DataGridView1.Columns("D150").HeaderText = "120°-150°"
        DataGridView1.Columns("D180").DisplayIndex = 6
        DataGridView1.Columns("D180").HeaderText = "150°-180°"
        DataGridView1.Columns("D210").DisplayIndex = 7
        DataGridView1.Columns("D210").HeaderText = "180°-210°"
        DataGridView1.Columns("D240").DisplayIndex = 8
        DataGridView1.Columns("D240").HeaderText = "210°-240°"
        DataGridView1.Columns("D270").DisplayIndex = 9
        DataGridView1.Columns("D270").HeaderText = "240°-270°"
        DataGridView1.Columns("D300").DisplayIndex = 10
        DataGridView1.Columns("D300").HeaderText = "270°-300°"
        DataGridView1.Columns("D330").DisplayIndex = 11
        DataGridView1.Columns("D330").HeaderText = "300°-330°"
        DataGridView1.Columns("D360").DisplayIndex = 12
        DataGridView1.Columns("D360").HeaderText = "330°-360°"
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        DataGridView1.AllowUserToDeleteRows = True 'Achtung!!!

        ' Toolbar and menu captions are switched only for German.
        If Sprache = Sprachen.deutsch Then InitDeutsch()
    End Sub
    Public Sub InitDeutsch()
        Me.Text = "Richtwirkung"
        Me.ToolStripButton1.Text = "Drucken"
        Me.ToolStripButton1.ToolTipText = "Drucken"
        Me.ToolStripButton2.Text = "Copy"
        Me.ToolStripButton2.ToolTipText = "Kopiere ausgewählte Spalten"
        Me.SelectAllUsedItemsToolStripMenuItem.Text = "Verwendete Elemente Auswählen"
        Me.MS_AddRow.Text = "Neue Zeile"
        Me.MS_InsertRow.Text = "Zeile Einfügen"
        Me.MS_DelRow.Text = "Zeile Löschen"
        Me.MS_Paste.Text = "Einfügen"
    End Sub
    Private Sub customersBindingSource_ListChanged(sender As Object, e As System.ComponentModel.ListChangedEventArgs) Handles bs.ListChanged

    End Sub

    Private Sub customersBindingSource_AddingNew(sender As Object, e As AddingNewEventArgs) Handles bs.AddingNew
        ' An entry made by bs.AddNew gets its values from CreateNewSpektrum.
        e.NewObject = RichtWirkungClass.RWirkung.CreateNewSpektrum()
    End Sub

    'Datagrid
    Private Sub DataGridView1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        ' Repaints so that the sector of the newly entered column gets the yellow highlight.
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Draws the directivity chart of the grid's current row onto g, centred on the middle of
    ''' PictureBox1. Each of the twelve values becomes a 30° pie slice whose radius shows its sign
    ''' and its size relative to the row's extremes: 35 for zero, 35 to 55 for positive values, 15
    ''' to 35 for negative ones.
    ''' </summary>
    Public Sub Draw_RW_Image(g As System.Drawing.Graphics)
        Dim aktUeb, yAchse As Single
        Dim OutPen As Pen = New Pen(Color.Black, 1)
        Dim FillBrush As System.Drawing.Brush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.SmallGrid, Color.LightGray, Color.White)
        Dim xDGX, xDGY As Integer
        Dim UebText As String
        Dim akt_xDG As Double
        Dim font As Font
        yAchse = 20 '(nur temp)
        Dim _Row As New DataGridViewRow
        Dim z As String
        Dim _aktuebDouble As Double
        Dim skal As Double
        Dim skal2 As Double
        Dim Wantik As Single = 70
        Dim LwAr() As Single
        Dim LwAxP As Single
        Dim x1, y1 As Single

        Dim i, x As Integer
        Dim arrOut() As String
        Dim rotWinkel_, rotMin_, rotMax_ As Double
        Dim rotWinkel As Single

        'spielwiese---------------------------
        Dim xPos, yPos, xPosRand, yPosRand As Single
        Dim rotRad As Double

        ' Factor from degrees to radians (π/180).
        rotRad = 0.0174532925199433
        rotMin_ = Nothing
        rotMax_ = Nothing
        ' Name of the current cell's column, compared below to pick the sector to highlight; a
        ' blank name matches no sector.
        If Not IsNothing(DataGridView1.CurrentCell) Then
            z = DataGridView1.CurrentCell.OwningColumn.Name
        Else
            z = " "
        End If

        'Datagrid
        _Row = DataGridView1.CurrentRow
        ' With no current row, for example in an empty list, nothing is drawn.
        If IsNothing(_Row) Then Return

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        '(nur temp)

        Dim _Wantik As Single = PictureBox1.Width / 2
        Dim _Hantik As Single = PictureBox1.Height / 2
        xPos = _Wantik - Wantik
        yPos = _Hantik - Wantik '(nur temp)
        Dim myStrArr() As String = {"D30", "D60", "D90", "D120", "D150", "D180", "D210", "D240", "D270", "D300", "D330", "D360"}
        ' Both start at 0, so rotMin_ ends as the largest value (0 if none is positive) and
        ' rotMax_ as the smallest (0 if none is negative).
        For i = 0 To 11
            If _Row.Cells(myStrArr(i)).Value > rotMin_ Then rotMin_ = _Row.Cells(myStrArr(i)).Value
            If _Row.Cells(myStrArr(i)).Value < rotMax_ Then rotMax_ = _Row.Cells(myStrArr(i)).Value
        Next


        ' skal maps the most negative value to 20 px inside the 35 ring, and skal2 maps the
        ' largest value to 20 px outside it; each factor is used only for values of its own sign,
        ' so a zero extreme never reaches its factor.
        skal = 20 / Math.Abs(rotMax_)
        If rotMin_ <> 0 Then
            skal2 = 20 / rotMin_
        End If
        ' Example: a row with values -3, 0 and 6 gives skal 20/3 and skal2 20/6, so the radii are
        ' 15, 35 and 55; a value of 3 would get 45.
        For x = 0 To 11 '(nur temp)
            rotWinkel_ = _Row.Cells(myStrArr(x)).Value
            ' GDI+ angles run clockwise from east, so -90 starts sector 0 at north and each
            ' following sector lies 30° further clockwise, matching the headers set in Load.
            rotWinkel = x * 30 - 90
            If rotWinkel_ > 0 Then
                LwAxP = 35 + rotWinkel_ * skal2
            End If
            If rotWinkel_ = 0 Then
                LwAxP = 35
            End If
            If rotWinkel_ < 0 Then
                LwAxP = 35 - Math.Abs(rotWinkel_) * skal
            End If

            ' Corner of the bounding square of a circle with radius LwAxP around the centre.
            x1 = (_Wantik - LwAxP)
            y1 = _Hantik - LwAxP

            ' Green for negative, light gray for zero, red for positive values.
            Select Case rotWinkel_
                Case Is < 0
                    g.FillPie(Brushes.Green, x1, y1, LwAxP * 2, LwAxP * 2, rotWinkel, 30)
                Case 0
                    g.FillPie(Brushes.LightGray, x1, y1, LwAxP * 2, LwAxP * 2, rotWinkel, 30)
                Case Is > 0
                    g.FillPie(Brushes.Red, x1, y1, LwAxP * 2, LwAxP * 2, rotWinkel, 30)

            End Select

            ' The sector of the current cell's column is painted over in yellow; all other sectors
            ' get a gray outline.
            If z = myStrArr(x) Then
                g.FillPie(Brushes.Yellow, x1, y1, LwAxP * 2, LwAxP * 2, rotWinkel, 30)
            Else
                g.DrawPie(Pens.DarkGray, x1, y1, LwAxP * 2, LwAxP * 2, rotWinkel, 30) 'Wie vorher
            End If
        Next

        Dim sformat As New StringFormat()
        sformat.LineAlignment = StringAlignment.Center
        sformat.Alignment = StringAlignment.Center

        ' The axis lines use fixed coordinates from 10 to 130, while the compass letters sit 70 px
        ' from the centre.
        g.DrawLine(Pens.Black, _Wantik, 10, _Wantik, 130)
        g.DrawLine(Pens.Black, 10, _Hantik, 130, _Hantik)
        g.DrawString("N", New System.Drawing.Font("Arial", 8), Brushes.Black, _Wantik, 5, sformat)
        If Sprache = Sprachen.deutsch Then
            ' East is labelled O in German.
            g.DrawString("O", New System.Drawing.Font("Arial", 8), Brushes.Black, _Wantik + Wantik - 5, _Hantik, sformat)
        Else
            g.DrawString("E", New System.Drawing.Font("Arial", 8), Brushes.Black, _Wantik + Wantik - 5, _Hantik, sformat)
        End If
        g.DrawString("S", New System.Drawing.Font("Arial", 8), Brushes.Black, _Wantik, _Hantik + Wantik - 5, sformat)
        g.DrawString("W", New System.Drawing.Font("Arial", 8), Brushes.Black, _Wantik - Wantik + 6, _Hantik, sformat)


        ' Rings at radius 35 (the zero level) and 55 (the largest positive value); the red line
        ' runs from the centre to the zero ring toward east.
        g.DrawEllipse(Pens.Black, _Wantik - 35, _Hantik - 35, 70, 70)
        g.DrawEllipse(Pens.Black, _Wantik - 55, _Hantik - 55, 110, 110)
        g.DrawLine(Pens.Red, _Wantik, _Hantik, (_Wantik + 35), _Hantik)


        OutPen.Dispose()
        FillBrush.Dispose()
    End Sub


    ''' <summary>
    ''' Clears the row error set by CellValidating once the cell passes.
    ''' </summary>
    Private Sub DataGridView1_CellValidated(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValidated
        ' Wenn Gültig dann Fehlermeldung löschen
        DataGridView1.Rows(e.RowIndex).ErrorText = ""

    End Sub

    ''' <summary>
    ''' Checks edits in the sector columns and accepts comma or dot decimals. Text that does not
    ''' parse and values above 200 are refused, and e.Cancel keeps the user in the cell. Valid input
    ''' is written back as a number. Example: "-3,5" is stored as -3.5, while "250" or "abc" get a
    ''' row error.
    ''' </summary>
    Private Sub DataGridView1_CellValidating(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) _
        Handles DataGridView1.CellValidating

        ' The grid's new-entry row is not checked.
        If DataGridView1.Rows(e.RowIndex).IsNewRow Then Exit Sub
        Dim myFloat As Double
        ' The range uses column indexes, not display order, so it matches the D columns only while
        ' they lie next to each other from D30 to D360 in the bound data.
        If e.ColumnIndex >= DataGridView1.Columns("D30").Index And _
            e.ColumnIndex <= DataGridView1.Columns("D360").Index Then
            Dim Formvalue As String = e.FormattedValue.ToString.Replace(",", ".")
            Dim validType As Boolean = _
                Double.TryParse(Formvalue, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, myFloat)

            ' Only an upper bound applies; negative values of any size pass.
            If Not validType OrElse _
                myFloat > 200 Then

                e.Cancel = True
                If Sprache = Sprachen.deutsch Then
                    DataGridView1.Rows(e.RowIndex).ErrorText = "Nur Zahlen < 200 erlaubt!"
                Else
                    DataGridView1.Rows(e.RowIndex).ErrorText = "Only Numbers < 200 allowed!"
                End If

            Else
                ' Stores the number parsed with the invariant culture, so a comma entry is kept as
                ' its numeric value.
                DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value = myFloat
            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws the same sector chart for twelve caller-given values without a highlight, turned
    ''' clockwise by _Winkel degrees. _values must hold at least twelve entries. The centre still
    ''' comes from the size of PictureBox1, whatever surface g draws on. Only a positive _Winkel
    ''' adds a direction arrow; zero or a negative angle still turns the sectors but draws no arrow.
    ''' </summary>
    Public Sub Draw_RW_Image(g As System.Drawing.Graphics, ByVal _values() As Double, Optional ByVal _Winkel As Double = 0)
        Dim aktUeb, yAchse As Single
        Dim OutPen As Pen = New Pen(Color.Black, 1)
        Dim FillBrush As System.Drawing.Brush = New Drawing2D.HatchBrush(Drawing2D.HatchStyle.SmallGrid, Color.LightGray, Color.White)
        Dim xDGX, xDGY As Integer

        Dim akt_xDG As Double
        Dim font As Font
        yAchse = 20 '(nur temp)

        Dim skal As Double
        Dim skal2 As Double
        Dim Wantik As Single = 70
        Dim LwAr() As Single
        Dim LwAxP As Single
        Dim x1, y1 As Single

        Dim i As Integer
        Dim arrOut() As String
        Dim rotMin_, rotMax_ As Double
        Dim rotWinkel As Single

        'spielwiese---------------------------
        Dim xPos, yPos, xPosRand, yPosRand As Single
        Dim rotRad As Double

        Dim _wert As Double

        rotRad = 0.0174532925199433
        rotMin_ = Nothing
        rotMax_ = Nothing

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        '(nur temp)

        Dim _Wantik As Single = PictureBox1.Width / 2
        Dim _Hantik As Single = PictureBox1.Height / 2
        xPos = _Wantik - Wantik
        yPos = _Hantik - Wantik '(nur temp)
        Dim myStrArr() As String = {"D30", "D60", "D90", "D120", "D150", "D180", "D210", "D240", "D270", "D300", "D330", "D360"}
        ' Same search for the extremes as in the first overload, here over _values.
        For i = 0 To 11
            If _values(i) > rotMin_ Then rotMin_ = _values(i)
            If _values(i) < rotMax_ Then rotMax_ = _values(i)
        Next


        skal = 20 / Math.Abs(rotMax_)
        If rotMin_ <> 0 Then
            skal2 = 20 / rotMin_
        End If

        For i = 0 To 11 '(nur temp)
            _wert = _values(i)
            ' _Winkel is added to every start angle, which turns the whole chart; for example, 45
            ' makes sector 0 start 45° east of north.
            rotWinkel = i * 30 - 90 + _Winkel
            If _wert > 0 Then
                LwAxP = 35 + _wert * skal2
            End If
            If _wert = 0 Then
                LwAxP = 35
            End If
            If _wert < 0 Then
                LwAxP = 35 - Math.Abs(_wert) * skal
            End If

            x1 = (_Wantik - LwAxP)
            y1 = _Hantik - LwAxP

            Select Case _wert
                Case Is < 0
                    g.FillPie(Brushes.Green, x1, y1, LwAxP * 2, LwAxP * 2, rotWinkel, 30)
                Case 0
                    g.FillPie(Brushes.LightGray, x1, y1, LwAxP * 2, LwAxP * 2, rotWinkel, 30)
                Case Is > 0
                    g.FillPie(Brushes.Red, x1, y1, LwAxP * 2, LwAxP * 2, rotWinkel, 30)
            End Select

            g.DrawPie(Pens.DarkGray, x1, y1, LwAxP * 2, LwAxP * 2, rotWinkel, 30) 'Wie vorher
        Next

        Dim sformat As New StringFormat()
        sformat.LineAlignment = StringAlignment.Center
        sformat.Alignment = StringAlignment.Center

        g.DrawLine(Pens.Black, _Wantik, 10, _Wantik, 130)
        g.DrawLine(Pens.Black, 10, _Hantik, 130, _Hantik)
        g.DrawString("N", New System.Drawing.Font("Arial", 8), Brushes.Black, _Wantik, 5, sformat)
        If Sprache = Sprachen.deutsch Then
            g.DrawString("O", New System.Drawing.Font("Arial", 8), Brushes.Black, _Wantik + Wantik - 5, _Hantik, sformat)
        Else
            g.DrawString("E", New System.Drawing.Font("Arial", 8), Brushes.Black, _Wantik + Wantik - 5, _Hantik, sformat)
        End If
        g.DrawString("S", New System.Drawing.Font("Arial", 8), Brushes.Black, _Wantik, _Hantik + Wantik - 5, sformat)
        g.DrawString("W", New System.Drawing.Font("Arial", 8), Brushes.Black, _Wantik - Wantik + 6, _Hantik, sformat)


        g.DrawEllipse(Pens.Black, _Wantik - 35, _Hantik - 35, 70, 70)
        g.DrawEllipse(Pens.Black, _Wantik - 55, _Hantik - 55, 110, 110)
        g.DrawLine(Pens.Red, _Wantik, _Hantik, (_Wantik + 35), _Hantik)
        ' The arrow is 60 px long; subtracting 90 makes 0° point north like the sectors, so a
        ' _Winkel of 90 points east.
        If _Winkel > 0 Then
            Dim rad As Double = (_Winkel - 90) * rotRad

            ' Point takes integers, so both ends are rounded to whole pixels.
            Dim p1 As New Point(_Wantik, _Hantik)
            Dim p2 As New Point(_Wantik + 60 * Math.Cos(rad), _Hantik + 60 * Math.Sin(rad))

            Dim arrow As New Arrows.Arrow(p1, p2, 1, 5, 20, 10, 5)
            g.DrawPath(Pens.Black, arrow.Path)
        End If

        OutPen.Dispose()
        FillBrush.Dispose()
    End Sub

    ''' <summary>
    ''' Each repaint draws the current row's chart; CellEnter triggers it.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Draw_RW_Image(e.Graphics)
    End Sub
    ''' <summary>
    ''' Closes the form. When CopyRowFlag is set, it first copies Kommentar and UID of the first
    ''' selected row, or otherwise of the current cell's row, into QuellenEditor's labels. Any
    ''' exception, such as no current cell, skips the copy, but the flag is still cleared and the
    ''' form still closes.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Try
            If CopyRowFlag Then
                Dim _Row As New DataGridViewRow
                If DataGridView1.SelectedRows.Count = 0 Then
                    _Row = DataGridView1.Rows(DataGridView1.CurrentCell.RowIndex)
                Else
                    _Row = DataGridView1.SelectedRows(0)
                End If

                If Not IsNothing(_Row) Then
                    QuellenEditor.lblRw.Text = _Row.Cells("Kommentar").Value
                    QuellenEditor.LblRwSpec_ID.Text = _Row.Cells("UID").Value

                End If
                CopyRowFlag = False
            End If
            Me.Close()
        Catch ex As Exception
            CopyRowFlag = False
            Me.Close()
        End Try

    End Sub

    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        Print_DataGridView(DataGridView1)
    End Sub

    'Extras
    Private Sub ExportToHtmlToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExportToHtmlToolStripMenuItem.Click
        Dim saveFileDialog2 As New System.Windows.Forms.SaveFileDialog()

        saveFileDialog2.InitialDirectory = "."
        saveFileDialog2.Filter = "*.html|*.html"
        saveFileDialog2.FilterIndex = 1
        saveFileDialog2.RestoreDirectory = True

        If saveFileDialog2.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim file = saveFileDialog2.FileName
            Dim selected_rows_only As Boolean
            ' With rows selected only those rows are exported, otherwise all rows.
            If DataGridView1.SelectedRows.Count > 0 Then
                selected_rows_only = True
            Else
                selected_rows_only = False
            End If
            Rechenkern.RKern.export_to_html(file, "", DataGridView1, selected_rows_only)
        End If

    End Sub

    ''' <summary>
    ''' Finds repeated UIDs: the first row with each UID stays unselected, and each later row with
    ''' the same UID is counted and selected. A message reports the count; rows that were already
    ''' selected stay selected.
    ''' </summary>
    Private Sub CheckUIDsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CheckUIDsToolStripMenuItem.Click
        Dim diC As New Dictionary(Of String, Boolean)
        Dim counter As Integer = 0
        For Each _Row As DataGridViewRow In DataGridView1.Rows
            If Not diC.ContainsKey(CStr(_Row.Cells("UID").Value)) Then
                diC.Add(CStr(_Row.Cells("UID").Value), True)
            Else
                counter += 1
                _Row.Selected = True
            End If
        Next
        If counter > 0 Then
            MsgBox(CStr(counter) & " items with identical UID found!", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub SelectAllUsedItemsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SelectAllUsedItemsToolStripMenuItem.Click
        SelectAllUsed()
    End Sub

    ''' <summary>
    ''' Selects every grid row whose UID is used by a shape in the GIS source layers. For each
    ''' listed layer found in Form1.GIS, its LayerV.LayerListe entry names, under key R_ID, the
    ''' field that holds the reference; layers with an empty field name are skipped. Values from all
    ''' shapes are collected in diC and then matched against the UID column, without clearing the
    ''' existing selection.
    ''' </summary>
    Public Sub SelectAllUsed()
        Dim zsuche As String
        Dim layer As TGIS_LayerVector
        Dim diC As New Dictionary(Of String, String)
        Dim liste As New List(Of String)
        liste = LayerV.GetListofQuellenLayer(True)
        zsuche = ""
        For Each key In liste
            layer = Form1.GIS.Get(key)
            If Not IsNothing(layer) Then
                zsuche = LayerV.LayerListe(key)("R_ID")
                If zsuche = "" Then
                    Continue For
                End If

                ' Visits the shapes within the whole layer extent; a field value of Nothing is
                ' skipped.
                For Each shape As TGIS_Shape In layer.Loop(layer.Extent(), "", Nothing, "", True)
                    Dim r_id As String = shape.GetField(zsuche)
                    If Not IsNothing(r_id) Then
                        If Not diC.ContainsKey(r_id) Then
                            diC.Add(r_id, r_id)
                        End If
                    End If
                Next

            End If
        Next
        For Each _Row As DataGridViewRow In DataGridView1.Rows
            If diC.ContainsKey(CStr(_Row.Cells("UID").Value)) Then
                _Row.Selected = True
            End If
        Next

    End Sub

    Private Sub ToolStripButton2_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton2.Click
        CopyDGVToClipboard(DataGridView1)
    End Sub

    Private Sub MS_AddRow_Click(sender As System.Object, e As System.EventArgs) Handles MS_AddRow.Click
        ' Add and Insert do not raise AddingNew, so these entries are plain new RWirkung objects,
        ' not ones made by CreateNewSpektrum.
        bs.Add(New RichtWirkungClass.RWirkung)
    End Sub

    Private Sub MS_InsertRow_Click(sender As System.Object, e As System.EventArgs) Handles MS_InsertRow.Click
        Dim ind As Int32
        ' With no current row (an empty list) the entry goes to the top.
        If Not IsNothing(DataGridView1.CurrentRow) Then ind = DataGridView1.CurrentRow.Index
        ' Inserts at the current row's index, which pushes that row down by one.
        bs.Insert(ind, New RichtWirkungClass.RWirkung)
    End Sub

    Private Sub MS_DelRow_Click(sender As System.Object, e As System.EventArgs) Handles MS_DelRow.Click
        Dim ind As Int32
        ' Without a current row, or with an index the list lacks, the exception is swallowed and
        ' nothing is removed.
        Try
            ind = DataGridView1.CurrentRow.Index
            bs.RemoveAt(ind)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub MS_Paste_Click(sender As System.Object, e As System.EventArgs) Handles MS_Paste.Click
        PasteData(DataGridView1)
    End Sub

    'Paste-Errors
    Private Tabelle_Fehler As Int32 = 0
    ''' <summary>
    ''' While True, DataGridView1_DataError counts errors into Tabelle_Fehler instead of showing a
    ''' message box for each; PasteData sets and resets it.
    ''' </summary>
    Private Flag_Paste_Tabelle As Boolean 'to avoid a DataErrorform

    ''' <summary>
    ''' Pastes tab-separated clipboard lines into the grid starting at the current cell, one line
    ''' per row and one field per column to the right. Missing rows are appended through bs first.
    ''' Failed assignments and grid data errors are counted and reported once at the end; EndEdit
    ''' then commits the pending edit.
    ''' </summary>
    Public Sub PasteData(ByRef dgv As DataGridView)
        'Transfer of Datarows from Clipboard To BindingSource
        Tabelle_Fehler = 0
        Flag_Paste_Tabelle = True

        ' Trim drops a trailing line break so that it does not count as an extra line.
        Dim clpbrdText As String = Clipboard.GetText.Trim
        Dim columns() As String
        Dim colCount, rowCount, rowCounter, rowcountBis, updateLines As Int32
        Dim _row() As String = clpbrdText.Split(Environment.NewLine)
        updateLines = dgv.CurrentCellAddress.Y
        colCount = dgv.CurrentCellAddress.X


        ' CurrentCellAddress is -1 when there is no current cell; then nothing is pasted.
        If updateLines = -1 Or colCount = -1 Then Exit Sub

        rowCount = _row.Length

        ' Example: with 5 grid rows, current row 3 and 4 lines, 5-3 = 2 rows are left, so 4-2 = 2
        ' entries are added.
        If rowCount > dgv.Rows.Count - updateLines Then 'add new Rows
            rowcountBis = rowCount - (dgv.Rows.Count - updateLines)
            For rowCounter = 0 To rowcountBis - 1
                bs.Add(New RichtWirkungClass.RWirkung)
            Next
        End If
        For rowCounter = 0 To rowCount - 1
            ' Empty lines are skipped and do not use up a target row.
            If _row(rowCounter) <> "" Then
                columns = _row(rowCounter).Split(CChar(vbTab))
                ' Each line starts again at the current cell's column; fields past the last column
                ' are dropped.
                Dim _c As Int32 = colCount
                For colCounter = 0 To columns.Length - 1
                    If _c > dgv.ColumnCount - 1 Then Exit For
                    ' Stops the paste once the target row passes the last grid row.
                    If updateLines > dgv.Rows.Count - 1 Then Exit Sub

                    ' Cells are addressed by column index, so pasted fields follow the bound
                    ' column order, not the display order set in Load.
                    Dim c As DataGridViewCell = dgv(_c, updateLines)
                    Try
                        ' An empty field leaves the existing cell value unchanged.
                        If columns(colCounter).TrimStart <> "" Then
                            c.Value = columns(colCounter).TrimStart
                        End If
                    Catch ex As Exception
                        Tabelle_Fehler += 1
                    End Try

                    c = Nothing
                    _c += 1


                Next colCounter
                updateLines += 1
            End If
        Next rowCounter
        If Tabelle_Fehler > 0 Then
            MsgBox(CStr(Tabelle_Fehler) & " Paste-Error(s) occured.", MsgBoxStyle.Critical)
        End If
        Flag_Paste_Tabelle = False
        ' Commits the edit of the current entry to the bound list.
        bs.EndEdit()

    End Sub

    Private Sub CreateNewUIDsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateNewUIDsToolStripMenuItem.Click
        For Each _Row As DataGridViewRow In DataGridView1.SelectedRows
            ' Gives each selected row a new GUID string as its UID.
            _Row.Cells("UID").Value = System.Guid.NewGuid.ToString
        Next
    End Sub

    Private Sub DataGridView1_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridView1.DataError
        ' Outside a paste each data error shows its message; during PasteData the error is only
        ' counted.
        If Not Flag_Paste_Tabelle Then
            MsgBox(e.Exception.Message, MsgBoxStyle.Critical)
        Else
            Tabelle_Fehler += 1
        End If
    End Sub


End Class
