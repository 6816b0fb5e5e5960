' Drives a print preview window for the main map form: it fills the printer, view and layout
' lists, then after most changes it writes the chosen layout to a template file and renders it
' through a TatukGIS print template. ShowTamplate is the hub. It binds the main form's legend,
' scale bar and a view extent to slot 1 of a TGIS_TemplatePrint, then either previews or prints.
' The window changes shared state on the main form: legend fonts, map rotation, visible extent and
' zoom. It saves the legend fonts on load, and on closing it restores them and resets the
' rotation. load_flag keeps selection events raised during Load from rendering, so the preview at
' the end of Load runs once with the final selections.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports System.Drawing.Printing

Public Class PrintPreview
    ''' <summary>
    ''' Extent used for slot 1 when no list view applies. ShowTamplate overwrites it with the main
    ''' map's visible extent whenever "Actual View" is previewed, and Button3 and Button4 read it as
    ''' last set.
    ''' </summary>
    Public PrintExtent As TGIS_Extent = New TGIS_Extent 'ursprüngliche Vorschauauschnitt
    Public Form1_GIS_Extent As TGIS_Extent = Form1.GIS.VisibleExtent
    ''' <summary>
    ''' Legend fonts captured in Load before any layout overrides them, so FormClosing can put them
    ''' back on the main form's legend.
    ''' </summary>
    Dim GIS_Legend_Font As Font
    Dim GIS_Legend_FontSubtitle As Font
    Dim GIS_Legend_FontTitle As Font
    ''' <summary>
    ''' Shared, so every instance of this form assigns the same Font object to the main form's scale
    ''' bar.
    ''' </summary>
    Private Shared ReadOnly ScaleFont As New Font("Arial", 8)

    ''' <summary>
    ''' Undoes the preview's changes to the main map. The pivot goes back to the centre of the
    ''' visible extent (XMin 100, XMax 300 gives X 200), the angle to 0, and the legend fonts to the
    ''' saved ones.
    ''' </summary>
    Private Sub PrintPreview_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim Point1 As New TGIS_Point
        Point1.X = Form1.GIS.VisibleExtent.XMin + ((Form1.GIS.VisibleExtent.XMax - Form1.GIS.VisibleExtent.XMin) / 2)    'X-Koordinate für Mittelpunkt festlegen 
        Point1.Y = Form1.GIS.VisibleExtent.YMin + ((Form1.GIS.VisibleExtent.YMax - Form1.GIS.VisibleExtent.YMin) / 2)    'Y-Koordinate für Mittelpunkt festlegen 
        ' If the value was not already 0, this fires NumericUpDown1_ValueChanged, which rotates to
        ' 0 and renders one more preview before the angle is set directly below.
        Me.NumericUpDown1.Value = 0
        Form1.GIS.RotationPoint = Point1
        Form1.GIS.RotationAngle = 0
        Form1.GIS_Legend.Font = GIS_Legend_Font
        Form1.GIS_Legend.FontSubtitle = GIS_Legend_FontSubtitle
        Form1.GIS_Legend.FontTitle = GIS_Legend_FontTitle
    End Sub

    ''' <summary>
    ''' True only while Load runs; handlers that check it skip ShowTamplate, so setting
    ''' SelectedIndex on each list during Load does not render a preview each time.
    ''' </summary>
    Dim load_flag As Boolean = False
    Private Sub PrintPreview_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        load_flag = True
        ' Mono gives a list group read from the .resx an element list of the list view's kind, so
        ' an element put into the group breaks the layout; the groups are built anew by name and header,
        ' without the elements of an earlier opening (they are listed anew with the template below).
        ListView1.Items.Clear()
        ' Select keeps the groups' order, which matters because cmbPrintT_SelectedValueChanged
        ' picks a group by the integer value of an element's type.
        Dim Gruppen() As ListViewGroup = ListView1.Groups.Cast(Of ListViewGroup).Select(Function(Gruppe) New ListViewGroup(Gruppe.Name, Gruppe.Header)).ToArray
        ListView1.Groups.Clear()
        ListView1.Groups.AddRange(Gruppen)
        Module1.InitPrintPreviewDeutsch()
        GIS_Legend_Font = Form1.GIS_Legend.Font
        GIS_Legend_FontSubtitle = Form1.GIS_Legend.FontSubtitle
        GIS_Legend_FontTitle = Form1.GIS_Legend.FontTitle
        ' Printer selection, preview and printing all dereference PrintDialog1.Document, so a
        ' default document is created if none is assigned.
        If IsNothing(PrintDialog1.Document) Then
            PrintDialog1.Document = New System.Drawing.Printing.PrintDocument
        End If
        '-------------------------------------
        'Druckereinstellungen ausfüllen
        '-------------------------------------
        ComboBox2.Items.Clear()
        For Each printer As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            ComboBox2.Items.Add(printer)
        Next
        ' Selecting the current printer name fires ComboBox2_SelectedIndexChanged, which writes
        ' the same name back to the settings.
        Me.ComboBox2.SelectedItem = PrintDialog1.Document.PrinterSettings.PrinterName
        '-------------------------------------
        'Vorschau Elemente füllen
        '-------------------------------------
        ComboBox1.Items.Clear()
        ' Index 0 is the live map view, and later indices follow the keys of ProjSetup.ViewList.
        ' ShowTamplate and NumericUpDown1_ValueChanged treat index 0 and its text specially.
        ComboBox1.Items.Add("Actual View")
        For Each kvp As KeyValuePair(Of String, ViewClass) In ProjSetup.ViewList
            ComboBox1.Items.Add(kvp.Key)
        Next
        ' Widens the drop-down to the longest entry; the measured Single width is stored in an
        ' Integer, so 87.6 becomes 88. Any failure while measuring leaves the default width.
        Try 'ComboBox1 breite an den breitesten eintrag anpassen
            Dim maxWidth As Integer = 0
            Dim g As System.Drawing.Graphics = Me.CreateGraphics
            For i As Integer = 0 To Me.ComboBox1.Items.Count - 1
                Dim siz As SizeF = g.MeasureString(ComboBox1.Items(i).ToString, ComboBox1.Font)
                maxWidth = Math.Max(maxWidth, siz.Width)
            Next
            g.Dispose()
            Me.ComboBox1.DropDownWidth = maxWidth
        Catch ex As Exception
        End Try
        ' Index_View keeps the last chosen view across openings, with -1 meaning none yet. Setting
        ' SelectedIndex fires ComboBox1_SelectedIndexChanged, which stores the index back and
        ' skips the preview because load_flag is set.
        If PrintTemplates.Index_View = -1 Then
            Me.ComboBox1.SelectedIndex = 0
        Else
            Me.ComboBox1.SelectedIndex = PrintTemplates.Index_View
        End If
        '-------------------------------------
        'Templates Liste füllen
        '-------------------------------------
        ' Before any project (which brings its own layouts) the default layouts are shown.
        If PrintTemplates._Templates.Count = 0 Then PrintTemplates.ResetTemplates()
        cmbPrintT.Items.Clear()
        ' Layout names are listed in dictionary order; Index_Templ refers to positions in this
        ' list.
        For Each kvp As KeyValuePair(Of String, PrintTempleteEditor.TemplateList) In PrintTemplates._Templates
            cmbPrintT.Items.Add(kvp.Key)
        Next
        ' Setting SelectedIndex fires cmbPrintT_SelectedValueChanged, which fills the element list
        ' and writes the template file but skips the preview during Load.
        If PrintTemplates.Index_Templ = -1 Then
            If Me.cmbPrintT.Items.Count > 0 Then
                cmbPrintT.SelectedIndex = 0
            End If
        Else
            cmbPrintT.SelectedIndex = PrintTemplates.Index_Templ  'Standardmäßig wird die oberste Liste angezeigt
        End If

        ' The flag is cleared first, so the following refresh actually renders.
        load_flag = False 'Schleife unterbrechen
        Refresh_Vorschau()
    End Sub

    ''' <summary>
    ''' Renders from the file under CurrentUserApplicationData, so callers that changed a layout
    ''' call PrintTemplates.CreateTamplateFile first, as Refresh_Vorschau does. Print False renders
    ''' into the preview control; True prints through the main map using the same PrintDocument
    ''' settings.
    ''' </summary>
    Private Sub ShowTamplate(ByVal Print As Boolean)
        TgiS_ControlPrintPreview1.Refresh()
        TgiS_ControlPrintPreview1.GIS_Viewer = Form1.GIS
        Dim tmpl As TGIS_TemplatePrint
        tmpl = New TGIS_TemplatePrint(Form1.GIS)
        Try
            ' Fonts from the selected layout's legend element are put on the main form's legend
            ' and stay there until FormClosing restores them.
            Dim TempLeg As PrintTempleteEditor.TemplLEGEND = PrintTemplates.GetLegend(CStr(cmbPrintT.SelectedItem))
            If Not IsNothing(TempLeg) Then
                Form1.GIS_Legend.FontTitle = TempLeg.FontTitle
                Form1.GIS_Legend.FontSubtitle = TempLeg.FontSubTitle
                Form1.GIS_Legend.Refresh()
            End If
            ' The same fixed template path is used by all three rendering routines in this form.
            tmpl.TemplatePath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Printtemplates\printtemplate.tpl"
            Form1.TgiS_ControlScale1.Font = ScaleFont
            tmpl.GIS_Scale(1) = Form1.TgiS_ControlScale1
            tmpl.GIS_Legend(1) = Form1.GIS_Legend
            ' Draws the wind rose with the current degree value of NumericUpDown1, the same value
            ' that sets the map rotation.
            DrawWindrose.Draw(Me.NumericUpDown1.Value)
            ' Default extent for slot 1, replaced below when a view is selected.
            tmpl.GIS_ViewerExtent(1) = Me.PrintExtent
            If Not IsNothing(ComboBox1.SelectedItem) Then
                If ComboBox1.SelectedIndex = 0 Then
                    ' Refreshing PrintExtent here also changes what Button3 and Button4 use later.
                    PrintExtent = Form1.GIS.VisibleExtent
                    tmpl.GIS_ViewerExtent(1) = Me.PrintExtent
                    If CheckBox2.Checked Then
                        ' TextBox1 holds the scale denominator, so "2500" sets a fixed scale of
                        ' 1/2500 = 0.0004.
                        tmpl.GIS_ViewerScale(1) = 1 / Val(TextBox1.Text)
                    End If
                Else
                    ' A named view takes its stored extent from the project's view list, looked up
                    ' by the selected key.
                    Dim viewext As Extent_Struct = ProjSetup.ViewList.Item(CStr(ComboBox1.SelectedItem)).Extent
                    tmpl.GIS_ViewerExtent(1) = TGIS_Utils.GisExtent(viewext.XMin, viewext.YMin, viewext.XMax, viewext.YMax)
                    If CheckBox2.Checked Then
                        tmpl.GIS_ViewerScale(1) = 1 / Val(TextBox1.Text)
                    End If
                End If
            End If
            If Print = False Then
                TgiS_ControlPrintPreview1.Preview(Me.PrintDialog1.Document)
            Else
                Form1.GIS.Print(Me.PrintDialog1.Document)
            End If
            If CheckBox2.Checked Then
            End If

        Catch ex As Exception
            ' Errors are shown in a message box, and the template object is disposed in Finally
            ' either way.
            MsgBox(ex.Message)
        Finally
            tmpl.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Stored so the next opening of the window restores this view.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox1.SelectedIndexChanged
        PrintTemplates.Index_View = Me.ComboBox1.SelectedIndex
        If load_flag = False Then ShowTamplate(False)
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        If Me.ListView1.SelectedItems.Count > 0 Then
            Dim i As Integer
            ' The item's Name is the element's position in the layout's Zeilen list, set in
            ' cmbPrintT_SelectedValueChanged. The grid therefore edits that element object in
            ' place.
            i = Convert.ToInt32(Me.ListView1.SelectedItems(0).Name)
            Me.PropertyGrid1.SelectedObject = PrintTemplates.GetPrintTemplate(CStr(cmbPrintT.SelectedItem)).Zeilen(i)
        End If
        Return
    End Sub
    Private Sub PropertyGrid1_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PropertyGrid1.PropertyValueChanged
        ' Writes the edited layout to the template file at once, so the preview that follows reads
        ' the new values.
        PrintTemplates.CreateTamplateFile(CStr(cmbPrintT.SelectedItem))
        If load_flag = False Then ShowTamplate(False)
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        ShowTamplate(True)
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        Refresh_Vorschau()
    End Sub

    ''' <summary>
    ''' Standard redraw: writes the selected layout to the template file, then previews it. The map
    ''' and scale handlers below call it after changing the main map.
    ''' </summary>
    Public Sub Refresh_Vorschau()
        PrintTemplates.CreateTamplateFile(CStr(cmbPrintT.SelectedItem))
        ShowTamplate(False)
    End Sub

    ''' <summary>
    ''' Rebuilds the element list for the chosen layout. Each item's key and image index are the
    ''' element's position, and it goes into the group whose index equals the integer value of the
    ''' element's type, so the groups must stay in type order.
    ''' </summary>
    Private Sub cmbPrintT_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPrintT.SelectedValueChanged
        If Me.cmbPrintT.SelectedIndex >= 0 Then
            Dim lvi As ListViewItem
            Dim count As Integer
            PrintTemplates.Index_Templ = Me.cmbPrintT.SelectedIndex
            With ListView1
                .Columns.Clear()
                .Columns.Add("Elemente", 120, HorizontalAlignment.Left)
                .Items.Clear()
            End With
            Dim _Templ As PrintTempleteEditor.TemplateList = PrintTemplates.GetPrintTemplate(CStr(cmbPrintT.SelectedItem))
            For Each Zeile As PrintTempleteEditor.TemplateElement In _Templ.Zeilen
                ' count starts at 0, matching the position used as key in
                ' ListView1_SelectedIndexChanged.
                lvi = Me.ListView1.Items.Add(count.ToString, Zeile.Typ.ToString, count)
                lvi.Group = Me.ListView1.Groups(CInt(Zeile.Typ))
                count += 1
            Next
            Me.ListView1.Update()
            PrintTemplates.CreateTamplateFile(CStr(cmbPrintT.SelectedItem))
            ' Selecting the first item fires ListView1_SelectedIndexChanged, so the property grid
            ' shows element 0.
            Me.ListView1.Items(0).Selected = True
            Me.PropertyGrid1.Update()
            If load_flag = False Then ShowTamplate(False)
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Restores the default layouts through PrintTemplates.ResetTemplates, the same call Load
        ' makes when no layouts exist.
        PrintTemplates.ResetTemplates()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Copies the preview to the clipboard. It renders into a new PrintDocument with default
        ' settings, then draws the control into a 2000 x 1000 bitmap created with the control's
        ' Graphics.
        Dim myGraphics As Graphics = Graphics.FromHwnd(Me.TgiS_ControlPrintPreview1.Handle)
        Dim pd As New PrintDocument
        Me.TgiS_ControlPrintPreview1.Preview(pd)
        Dim memoryImage As New Bitmap(2000, 1000, myGraphics)
        Me.TgiS_ControlPrintPreview1.DrawToBitmap(memoryImage, New Rectangle(0, 0, memoryImage.Width, memoryImage.Height))
        Clipboard.SetImage(memoryImage)
        memoryImage.Dispose()
        myGraphics.Dispose()
    End Sub

    ''' <summary>
    ''' Rotates the main map about the centre of the selected view's extent, or of the live extent
    ''' for "Actual View", then refreshes the preview. Errors are shown in a message box.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumericUpDown1.ValueChanged
        Try
            Dim Point1 As New TGIS_Point
            If ComboBox1.SelectedItem = "Actual View" Then
                Point1.X = Form1.GIS.VisibleExtent.XMin + ((Form1.GIS.VisibleExtent.XMax - Form1.GIS.VisibleExtent.XMin) / 2)    'X-Koordinate für Mittelpunkt festlegen
                Point1.Y = Form1.GIS.VisibleExtent.YMin + ((Form1.GIS.VisibleExtent.YMax - Form1.GIS.VisibleExtent.YMin) / 2)    'Y-Koordinate für Mittelpunkt festlegen
            Else
                Dim VW As ViewClass = ProjSetup.ViewList.Item(CStr(ComboBox1.SelectedItem))
                Point1.X = VW.Extent.XMin + ((VW.Extent.XMax - VW.Extent.XMin) / 2)    'X-Koordinate für Mittelpunkt festlegen
                Point1.Y = VW.Extent.YMin + ((VW.Extent.YMax - VW.Extent.YMin) / 2)    'Y-Koordinate für Mittelpunkt festlegen
            End If

            Form1.GIS.RotationPoint = Point1
            ' Degrees become radians: 90 gives 2 * pi * 0.25, about 1.5708.
            Form1.GIS.RotationAngle = 2 * Math.PI * (System.Convert.ToDouble(Me.NumericUpDown1.Value / 360))
            Form1.GIS.Update()
            Refresh_Vorschau()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If CheckBox1.Checked Then
            ' Sets the main map's bitmap printer mode without re-rendering; the next preview or
            ' print picks it up.
            Form1.GIS.PrinterModeForceBitmap = True
        Else
            Form1.GIS.PrinterModeForceBitmap = False
        End If
    End Sub

    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
            DrawWindrose.Draw(0)
    End Sub

    ''' <summary>
    ''' Opens a separate simple TatukGIS preview of the main map. It uses PrintExtent as last set
    ''' and ignores the view list and the fixed scale.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim tmpl As TGIS_TemplatePrint
        tmpl = New TGIS_TemplatePrint(Form1.GIS)
        Try
            If Not IsNothing(PrintTemplates.GetLegend(CStr(cmbPrintT.SelectedItem))) Then
                Form1.GIS_Legend.FontTitle = PrintTemplates.GetLegend(CStr(cmbPrintT.SelectedItem)).FontTitle
                Form1.GIS_Legend.FontSubtitle = PrintTemplates.GetLegend(CStr(cmbPrintT.SelectedItem)).FontSubTitle
                Form1.GIS_Legend.Refresh()
            End If

            tmpl.TemplatePath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Printtemplates\printtemplate.tpl"
            tmpl.GIS_Scale(1) = Form1.TgiS_ControlScale1
            tmpl.GIS_Legend(1) = Form1.GIS_Legend

            DrawWindrose.Draw(Me.NumericUpDown1.Value)
            tmpl.GIS_ViewerExtent(1) = Me.PrintExtent

            Dim sprev As TGIS_ControlPrintPreviewSimple = New TGIS_ControlPrintPreviewSimple
            sprev.GIS_Viewer = Form1.GIS

            sprev.Preview()
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            tmpl.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Previews through the main form's simple preview control and shows a wait cursor on the main
    ''' map meanwhile.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim tmpl As TGIS_TemplatePrint
        tmpl = New TGIS_TemplatePrint(Form1.GIS)
        Dim Cur As System.Windows.Forms.Cursor = Form1.GIS.Cursor
        Try
            Form1.GIS.Cursor = Cursors.WaitCursor
            tmpl.TemplatePath = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Printtemplates\printtemplate.tpl"
            Dim TempLeg As PrintTempleteEditor.TemplLEGEND = PrintTemplates.GetLegend(CStr(cmbPrintT.SelectedItem))
            If Not IsNothing(TempLeg) Then
                Form1.GIS_Legend.FontTitle = TempLeg.FontTitle
                Form1.GIS_Legend.FontSubtitle = TempLeg.FontSubTitle
                Form1.GIS_Legend.Refresh()
            End If
            tmpl.GIS_Legend(1) = Form1.GIS_Legend
            tmpl.GIS_Scale(1) = Form1.TgiS_ControlScale1
            tmpl.GIS_ViewerExtent(1) = Me.PrintExtent
            Form1.TgiS_ControlPrintPreviewSimple1.GIS_Viewer = Form1.GIS
            Form1.TgiS_ControlPrintPreviewSimple1.Preview()
            Form1.GIS.Cursor = Cursors.Default
        Finally
            ' Restores the cursor the main map had before, even when an error occurs.
            Form1.GIS.Cursor = Cur
            tmpl.Dispose()
        End Try

    End Sub

    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Copies the chosen printer name into the document's settings; exceptions are ignored, so a
    ''' failed assignment leaves the previous printer.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        Try
            Me.PrintDialog1.Document.PrinterSettings.PrinterName = CStr(Me.ComboBox2.SelectedItem)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' After the dialog, the list is synced to the printer chosen there, and the preview is
    ''' rendered again for the new settings.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        PrintDialog1.ShowDialog()
        Me.ComboBox2.SelectedItem = PrintDialog1.Document.PrinterSettings.PrinterName
        Me.Refresh_Vorschau()
    End Sub

    ''' <summary>
    ''' On checking, TextBox1 is filled with the main map's current scale minus its "1:" prefix, so
    ''' "1:5000" becomes "5000". Unchecking only refreshes, and ShowTamplate then sets no fixed
    ''' scale.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If Me.CheckBox2.Checked Then
            Me.Label2.Text = "M. 1:"
            If CheckBox2.Checked Then
                TextBox1.Text = Form1.GIS.ScaleAsText.Replace("1:", "")
            End If
        End If
        Me.Refresh_Vorschau()
    End Sub

    ''' <summary>
    ''' Enter applies the typed denominator to the main map's scale ("1000" gives 0.001) and
    ''' refreshes; errors are ignored.
    ''' </summary>
    Private Sub TextBox1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyUp
        If e.KeyCode = Keys.Enter Then
            Try
                Form1.GIS.ScaleAsFloat = 1 / Val(Me.TextBox1.Text)
                Refresh_Vorschau()
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ShowTamplate(True)
    End Sub

    ''' <summary>
    ''' Pans the main map north by 10% of the extent width: XMin 0, XMax 1000, YMin 0, YMax 500
    ''' becomes Y 100 to 600, with X unchanged.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim ext As TGIS_Extent = New TGIS_Extent
        Dim verschiebung As Double = 0
        verschiebung = ((Form1.GIS.VisibleExtent.XMax - Form1.GIS.VisibleExtent.XMin) * 0.1)
        ext.XMax = Form1.GIS.VisibleExtent.XMax
        ext.XMin = Form1.GIS.VisibleExtent.XMin
        ext.YMax = Form1.GIS.VisibleExtent.YMax + verschiebung
        ext.YMin = Form1.GIS.VisibleExtent.YMin + verschiebung
        Form1.GIS.VisibleExtent = ext
        Form1.GIS.InvalidateExtent(ext)
        Refresh_Vorschau()
    End Sub
    ''' <summary>
    ''' Pans west by 10% of the extent width, with Y unchanged.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim ext As TGIS_Extent = New TGIS_Extent
        Dim verschiebung As Double = 0
        verschiebung = ((Form1.GIS.VisibleExtent.XMax - Form1.GIS.VisibleExtent.XMin) * 0.1)
        ext.XMax = Form1.GIS.VisibleExtent.XMax - verschiebung
        ext.XMin = Form1.GIS.VisibleExtent.XMin - verschiebung
        ext.YMax = Form1.GIS.VisibleExtent.YMax
        ext.YMin = Form1.GIS.VisibleExtent.YMin
        Form1.GIS.VisibleExtent = ext
        Form1.GIS.InvalidateExtent(ext)
        Refresh_Vorschau()
    End Sub
    ''' <summary>
    ''' Pans east by 10% of the extent width, with Y unchanged.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim ext As TGIS_Extent = New TGIS_Extent
        Dim verschiebung As Double = 0
        verschiebung = ((Form1.GIS.VisibleExtent.XMax - Form1.GIS.VisibleExtent.XMin) * 0.1)
        ext.XMax = Form1.GIS.VisibleExtent.XMax + verschiebung
        ext.XMin = Form1.GIS.VisibleExtent.XMin + verschiebung
        ext.YMax = Form1.GIS.VisibleExtent.YMax
        ext.YMin = Form1.GIS.VisibleExtent.YMin
        Form1.GIS.VisibleExtent = ext
        Form1.GIS.InvalidateExtent(ext)
        Refresh_Vorschau()
    End Sub
    ''' <summary>
    ''' Pans south by 10% of the extent width, with X unchanged.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim ext As TGIS_Extent = New TGIS_Extent
        Dim verschiebung As Double = 0
        verschiebung = ((Form1.GIS.VisibleExtent.XMax - Form1.GIS.VisibleExtent.XMin) * 0.1)
        ext.XMax = Form1.GIS.VisibleExtent.XMax
        ext.XMin = Form1.GIS.VisibleExtent.XMin
        ext.YMax = Form1.GIS.VisibleExtent.YMax - verschiebung
        ext.YMin = Form1.GIS.VisibleExtent.YMin - verschiebung
        Form1.GIS.VisibleExtent = ext
        Form1.GIS.InvalidateExtent(ext)
        Refresh_Vorschau()
    End Sub


    ''' <summary>
    ''' Multiplies the main map's zoom by 1.1 (2 becomes 2.2), then refreshes the preview.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        Form1.GIS.Zoom = Form1.GIS.Zoom * 1.1
        Refresh_Vorschau()
    End Sub
    ''' <summary>
    ''' Divides the main map's zoom by 1.1, the inverse of Button11, then refreshes the preview.
    ''' </summary>
    Private Sub Button12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button12.Click
        Form1.GIS.Zoom = Form1.GIS.Zoom / 1.1
        Refresh_Vorschau()
    End Sub
End Class
