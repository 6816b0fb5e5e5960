' Reads a calculation-core log from an XML file whose root element is Messages and presents it
' three ways: a plain-text report in the printable rich text box, a grouped list of Info and
' Exception entries, and a name/value dictionary that can be written out as a delimited text file.
' ShowMessages fills the form. The Shared function and the CSV export work without a form
' instance. Each reader switches the application to the invariant culture before parsing and
' restores the previous culture in a Finally block, so number conversion does not depend on
' regional settings. Printing pages through the rich text box by character offset, and selecting a
' list entry shows its details and highlights the matching shape on the map in Form1.
Imports Rechenkern

Public Class RKern_Protokoll
    ''' <summary>
    ''' Character offset in RichTextBoxPrintCtrl1 where the next printed page starts; BeginPrint
    ''' resets it to 0 and each PrintPage call advances it.
    ''' </summary>
    Dim checkPrint As Integer
    ''' <summary>
    ''' Only German replaces the window, menu and tab captions; for any other language the designer
    ''' texts stay.
    ''' </summary>
    Private Sub RKern_Protokoll_Load(sender As Object, e As EventArgs) Handles MyClass.Load
        If Sprache = Sprachen.deutsch Then
            Me.Text = "Rechenkern Protokoll"
            Me.PrintToolStripMenuItem.Text = "Drucken"
            Me.ShowDialogToolStripMenuItem.Text = "Druckoptionen..."
            Me.PrintPreviewToolStripMenuItem.Text = "Druckvorschau..."
            Me.PrintToolStripMenuItem1.Text = "Drucken"
            Me.TabPage2.Text = "Nachrichten"
        End If

    End Sub
    ''' <summary>
    ''' Rebuilds the list view from scratch but only appends to the rich text box, so text from an
    ''' earlier call stays above the new report. The XML is walked four times from the root:
    ''' Setup_Info, ObjectCount and Used_LAYER go into the text box in that order, then every
    ''' Message element becomes a list item. A missing file leaves an empty list with its two groups
    ''' and columns.
    ''' </summary>
    Public Sub ShowMessages(Path As String)

        ' BeginUpdate pairs with EndUpdate in the Finally block, so the control redraws once and
        ' is released even when parsing throws.
        Me.ListView1.BeginUpdate()
        ' Groups and columns are recreated on each call, so the group keys "Info" and "Exception"
        ' used further down always exist.
        Me.ListView1.Groups.Clear()
        Me.ListView1.Columns.Clear()
        Me.ListView1.Items.Clear()
        Me.ListView1.Groups.Add("Info", "Info")
        Me.ListView1.Groups.Add("Exception", "Exception")
        ' Only two columns are defined, so in Details view just the number and the first subitem
        ' are visible; the remaining subitems are stored for the selection handler.
        Me.ListView1.Columns.Add("Nr", 100, HorizontalAlignment.Left)
        Me.ListView1.Columns.Add("Description", 500, HorizontalAlignment.Left)


        ' The current culture name is saved before switching to the invariant culture (empty
        ' name), so the Finally block can put it back.
        Dim strCurrentCultureName As String = My.Application.Culture.Name

        My.Application.ChangeCulture("")
        Try
        If IO.File.Exists(Path) Then
            Dim xPathDoc As New Xml.XPath.XPathDocument(Path)
            Dim MessagesIterator As Xml.XPath.XPathNodeIterator
            Dim xpathNavi As Xml.XPath.XPathNavigator = xPathDoc.CreateNavigator()
            xpathNavi.MoveToRoot()
            ' Selecting from the root yields the top-level Messages element; each pass clones its
            ' navigator so moving through the children does not disturb the iterator.
            MessagesIterator = xpathNavi.Select("Messages")
            Dim Message As RKern_Messages.Message

            While (MessagesIterator.MoveNext())
                ''' Info
                Dim MessageIterator As Xml.XPath.XPathNavigator
                MessageIterator = MessagesIterator.Current.Clone
                MessageIterator.MoveToFirstChild()
                Do
                    ' Each child of Setup_Info is written as "name: value"; MoveToParent then
                    ' returns to the Setup_Info element so the outer MoveToNext continues with its
                    ' siblings.
                    If MessageIterator.Name = "Setup_Info" Then
                        MessageIterator.MoveToFirstChild()

                        Message = New RKern_Messages.Info
                        Do
                            Me.RichTextBoxPrintCtrl1.Text &= MessageIterator.Name & ": " & MessageIterator.Value & vbNewLine

                        Loop While MessageIterator.MoveToNext()
                        MessageIterator.MoveToParent()

                    End If

                Loop While MessageIterator.MoveToNext()
                ''' End Info

            End While
            ' Section banner written once, whether or not any ObjectCount element follows.
            Me.RichTextBoxPrintCtrl1.Text &= "-------------------------------------------------" & vbNewLine
            Me.RichTextBoxPrintCtrl1.Text &= "-OBJECT COUNT                   -" & vbNewLine
            Me.RichTextBoxPrintCtrl1.Text &= "-------------------------------------------------" & vbNewLine
            xpathNavi.MoveToRoot()
            MessagesIterator = xpathNavi.Select("Messages")
            While (MessagesIterator.MoveNext())
                ''' Info
                Dim MessageIterator As Xml.XPath.XPathNavigator
                MessageIterator = MessagesIterator.Current.Clone
                MessageIterator.MoveToFirstChild()
                Do
                    If MessageIterator.Name = "ObjectCount" Then
                        MessageIterator.MoveToFirstChild()

                        Message = New RKern_Messages.Info
                        Do
                            Me.RichTextBoxPrintCtrl1.Text &= MessageIterator.Name & ": " & MessageIterator.Value & vbNewLine

                        Loop While MessageIterator.MoveToNext()
                        MessageIterator.MoveToParent()

                    End If

                Loop While MessageIterator.MoveToNext()
                ''' End Info

            End While
            Me.RichTextBoxPrintCtrl1.Text &= "-------------------------------------------------" & vbNewLine
            Me.RichTextBoxPrintCtrl1.Text &= "-USED LAYER                        -" & vbNewLine
            Me.RichTextBoxPrintCtrl1.Text &= "-------------------------------------------------" & vbNewLine
            xpathNavi.MoveToRoot()
            MessagesIterator = xpathNavi.Select("Messages")
            While (MessagesIterator.MoveNext())
                ''' Info
                Dim MessageIterator As Xml.XPath.XPathNavigator
                MessageIterator = MessagesIterator.Current.Clone
                MessageIterator.MoveToFirstChild()
                Do
                    If MessageIterator.Name = "Used_LAYER" Then
                        MessageIterator.MoveToFirstChild()

                        Message = New RKern_Messages.Info
                        Do
                            ' Used_LAYER entries are written by value only, one per line, without
                            ' the element name.
                            Me.RichTextBoxPrintCtrl1.Text &= MessageIterator.Value & vbNewLine
                        Loop While MessageIterator.MoveToNext()
                        MessageIterator.MoveToParent()

                    End If

                Loop While MessageIterator.MoveToNext()
                ''' End Info

            End While


            xpathNavi.MoveToRoot()
            MessagesIterator = xpathNavi.Select("Messages")
            Dim i As Integer
            While (MessagesIterator.MoveNext())
                ''' Info
                Dim MessageIterator As Xml.XPath.XPathNavigator
                MessageIterator = MessagesIterator.Current.Clone
                MessageIterator.MoveToFirstChild()
                Do
                    ' For a Message element, the Art child picks the concrete class, and every
                    ' other child is copied by reflection into the property of the same name. Art
                    ' must come before the data children, or their values land on an object that
                    ' Art then replaces.
                    If MessageIterator.Name = "Message" Then
                        MessageIterator.MoveToFirstChild()

                        Dim typ As RKern_Messages.Message_Art
                        Message = New RKern_Messages.Info
                        Do
                            If MessageIterator.Name = "Art" Then
                                Select Case MessageIterator.Value
                                    Case "Info"
                                        Message = New RKern_Messages.Info()
                                        typ = RKern_Messages.Message_Art.Info
                                    Case "Exception"
                                        Message = New RKern_Messages.Exception_Info()
                                        typ = RKern_Messages.Message_Art.Exception
                                    ' An unknown Art value is treated as Info.
                                    Case Else
                                        Message = New RKern_Messages.Info
                                        typ = RKern_Messages.Message_Art.Info
                                End Select
                            Else
                                ' Only Integer and String properties are filled; a child whose
                                ' property has another type is ignored. CInt runs under the
                                ' invariant culture set above, e.g. Nr "7" becomes 7.
                                If Message.GetType().GetProperty(MessageIterator.Name).PropertyType Is GetType(Integer) Then
                                    Message.GetType().GetProperty(MessageIterator.Name).SetValue(Message, CInt(MessageIterator.Value), Nothing)
                                End If

                                If Message.GetType().GetProperty(MessageIterator.Name).PropertyType Is GetType(String) Then
                                    Message.GetType().GetProperty(MessageIterator.Name).SetValue(Message, MessageIterator.Value, Nothing)
                                End If

                            End If

                        Loop While MessageIterator.MoveToNext()
                        MessageIterator.MoveToParent()

                        Dim lvi As ListViewItem
                        ' Info items carry description, layer name and UID; exception items carry
                        ' message, source and stack trace. The subitems are named so the selection
                        ' handler can fetch them by key, and the enum's numeric value doubles as
                        ' the image index.
                        Select Case typ
                            Case RKern_Messages.Message_Art.Info
                                lvi = Me.ListView1.Items.Add(Message.Nr)
                                lvi.Group = Me.ListView1.Groups("Info")
                                Dim subItem As ListViewItem.ListViewSubItem
                                subItem = lvi.SubItems.Add(CType(Message, RKern_Messages.Info).Beschreibung)
                                subItem.Name = "Beschreibung"
                                subItem = lvi.SubItems.Add(CType(Message, RKern_Messages.Info).LayerName)
                                subItem.Name = "LayerName"
                                subItem = lvi.SubItems.Add(CType(Message, RKern_Messages.Info).Objekt_UID)
                                subItem.Name = "UID"
                                lvi.ImageIndex = typ
                            Case RKern_Messages.Message_Art.Exception
                                lvi = Me.ListView1.Items.Add(Message.Nr)
                                lvi.Group = Me.ListView1.Groups("Exception")
                                Dim subItem As ListViewItem.ListViewSubItem
                                subItem = lvi.SubItems.Add(CType(Message, RKern_Messages.Exception_Info).Message)
                                subItem.Name = "Message"
                                subItem = lvi.SubItems.Add(CType(Message, RKern_Messages.Exception_Info).Source)
                                subItem.Name = "Source"
                                subItem = lvi.SubItems.Add(CType(Message, RKern_Messages.Exception_Info).StackTrace)
                                subItem.Name = "StackTrace"
                                lvi.ImageIndex = typ
                            Case Else
                        End Select
                    End If
                    i += 1
                Loop While MessageIterator.MoveToNext()
            End While
        End If

        Finally
        ' Details view is set in Finally so the columns show even when reading failed.
        Me.ListView1.View = View.Details
        Me.ListView1.EndUpdate()

        ' Restores the culture saved before parsing, also after an exception.
        My.Application.ChangeCulture(strCurrentCultureName)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a flat name/value summary of the same file: Setup_Info children first, then a
    ''' "Used_Layer:" heading with numbered layer entries, then an "Object_Count:" heading followed
    ''' by the ObjectCount children. Returns an empty dictionary when the file is missing. A
    ''' duplicate name in Setup_Info or ObjectCount makes Add throw; the culture is still restored
    ''' and the exception reaches the caller.
    ''' </summary>
    Public Shared Function Get_Protokoll_Info_Messages(Path As String) As Dictionary(Of String, String)
        Dim tmp_Dictionary As New Dictionary(Of String, String)
        Dim strCurrentCultureName As String = My.Application.Culture.Name

        My.Application.ChangeCulture("")
        Try
        If IO.File.Exists(Path) Then
            Dim xPathDoc As New Xml.XPath.XPathDocument(Path)
            Dim MessagesIterator As Xml.XPath.XPathNodeIterator
            Dim xpathNavi As Xml.XPath.XPathNavigator = xPathDoc.CreateNavigator()

            ' Numbers Used_LAYER entries across all Used_LAYER elements; while it is zero, the
            ' heading has not been added yet.
            Dim i As Integer = 0
            xpathNavi.MoveToRoot()
            MessagesIterator = xpathNavi.Select("Messages")
            Dim Message As RKern_Messages.Message

            While (MessagesIterator.MoveNext())
                ''' Info
                Dim MessageIterator As Xml.XPath.XPathNavigator
                MessageIterator = MessagesIterator.Current.Clone
                MessageIterator.MoveToFirstChild()
                Do
                    If MessageIterator.Name = "Setup_Info" Then
                        MessageIterator.MoveToFirstChild()

                        Message = New RKern_Messages.Info
                        Do
                            tmp_Dictionary.Add(MessageIterator.Name, MessageIterator.Value)

                        Loop While MessageIterator.MoveToNext()
                        MessageIterator.MoveToParent()

                    End If

                    ' Checked in the same pass as Setup_Info; after MoveToParent the navigator is
                    ' back on the Setup_Info element, so this test fails for it.
                    If MessageIterator.Name = "Used_LAYER" Then
                        MessageIterator.MoveToFirstChild()

                        Message = New RKern_Messages.Info
                        Do
                            Try
                                If i = 0 Then

                                    tmp_Dictionary.Add("Used_Layer:", "")
                                End If
                                i += 1
                                ' Each value is expected as "name;value", e.g. a third entry
                                ' "Roads;15" becomes key "3Roads" with value "15". An entry
                                ' without a semicolon or with a duplicate key throws and is
                                ' skipped by the empty Catch, but i was already incremented, so
                                ' its number is not reused.
                                Dim tmp_array As String() = MessageIterator.Value.Split(";")
                                tmp_Dictionary.Add(i.ToString & tmp_array(0), tmp_array(1))
                            Catch ex As Exception

                            End Try


                        Loop While MessageIterator.MoveToNext()
                        MessageIterator.MoveToParent()

                    End If

                Loop While MessageIterator.MoveToNext()
                ''' End Info
            End While

            ' Heading key with an empty value, added whenever the file exists, even if no
            ' ObjectCount element follows.
            tmp_Dictionary.Add("Object_Count:", "")
            xpathNavi.MoveToRoot()
            MessagesIterator = xpathNavi.Select("Messages")
            While (MessagesIterator.MoveNext())
                ''' Info
                Dim MessageIterator As Xml.XPath.XPathNavigator
                MessageIterator = MessagesIterator.Current.Clone
                MessageIterator.MoveToFirstChild()
                Do
                    If MessageIterator.Name = "ObjectCount" Then
                        MessageIterator.MoveToFirstChild()

                        Message = New RKern_Messages.Info
                        Do
                            tmp_Dictionary.Add(MessageIterator.Name, MessageIterator.Value)

                        Loop While MessageIterator.MoveToNext()
                        MessageIterator.MoveToParent()

                    End If

                Loop While MessageIterator.MoveToNext()
                ''' End Info

            End While

        End If

        Finally
        My.Application.ChangeCulture(strCurrentCultureName)
        End Try
        Return tmp_Dictionary

    End Function

    ''' <summary>
    ''' Writes the dictionary as UTF-16 text, overwriting any existing file. Errors, including
    ''' failure to create the file, are shown in a message box instead of being thrown.
    ''' </summary>
    Public Shared Sub ExportDictionaryToCSV(strExportFileName As String, _Dictionary_list As Dictionary(Of String, String), Optional strDelimiterType As String = ",")
        Try
            Dim writer As IO.StreamWriter

            writer = New IO.StreamWriter(strExportFileName, False, System.Text.Encoding.Unicode)

            Dim delimiter As String = strDelimiterType, _
                defaultFieldValue As String = ""

            ''' Punkt als Dezimalsymbol
            Dim strCurrentCultureName As String = My.Application.Culture.Name
            My.Application.ChangeCulture("")
            Try

            ' The header row always uses a comma, whatever delimiter was passed.
            writer.WriteLine("Parameter Name" & "," & "Wert")
            For Each dct_Item In _Dictionary_list
                ' The delimiter is stripped from keys and values rather than quoted, so each row
                ' splits into two fields: with "," the pair ("a,b", "1,5") becomes "ab,15".
                writer.WriteLine(dct_Item.Key.Replace(strDelimiterType, "") & strDelimiterType & dct_Item.Value.Replace(strDelimiterType, ""))

            Next
            Finally
            ' Closing in Finally flushes what was written even when a row fails; the culture is
            ' restored in the same block.
            writer.Close()
            My.Application.ChangeCulture(strCurrentCultureName)
            End Try
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub
    Private Sub PrintDocument1_BeginPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        'Start at the beginning of the text
        checkPrint = 0
    End Sub

    ''' <summary>
    ''' Print returns the index of the first character that did not fit, which becomes the start of
    ''' the next page. The job ends once that index reaches the text length, so empty text ends it
    ''' after the first call.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage

        ' make the RichTextBoxEx calculate and render as much text as will
        ' fit on the page and remember the last character printed for the
        ' beginning of the next page
        checkPrint = RichTextBoxPrintCtrl1.Print(checkPrint, RichTextBoxPrintCtrl1.TextLength, e)

        ' check for more pages
        If checkPrint < RichTextBoxPrintCtrl1.TextLength Then
            e.HasMorePages = True
        Else
            e.HasMorePages = False
        End If
    End Sub

    Private Sub ShowDialogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowDialogToolStripMenuItem.Click
        PageSetupDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Printing starts only when the user confirms the print dialog.
    ''' </summary>
    Private Sub PrintToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles PrintToolStripMenuItem1.Click
        If PrintDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            PrintDocument1.Print()
        End If
    End Sub

    Private Sub PrintPreviewToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PrintPreviewToolStripMenuItem.Click
        PrintPreviewDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Shows the first selected item's subitems in TextBox1, looked up by the names set in
    ''' ShowMessages. Selecting an Info item also tries to select its shape on the map in Form1.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        Me.TextBox1.Text = ""
        If Me.ListView1.SelectedItems.Count > 0 Then
            Dim lvi As ListViewItem = Me.ListView1.SelectedItems.Item(0)

            Select Case lvi.Group.Name
                Case "Info"
                    Dim shp_UID As String
                    Dim layername As String = ""
                    Me.TextBox1.Text &= "Info:" & Chr(13) & Chr(10)
                    If lvi.SubItems.ContainsKey("Beschreibung") Then
                        Me.TextBox1.Text &= lvi.SubItems.Item("Beschreibung").Text & Chr(13) & Chr(10)
                    End If
                    Me.TextBox1.Text &= "Layer: "
                    If lvi.SubItems.ContainsKey("LayerName") Then
                        layername = lvi.SubItems.Item("LayerName").Text
                        Me.TextBox1.Text &= layername & Chr(13) & Chr(10)
                    End If
                    Me.TextBox1.Text &= "UID: "
                    If lvi.SubItems.ContainsKey("UID") Then
                        shp_UID = lvi.SubItems.Item("UID").Text
                        Me.TextBox1.Text &= shp_UID & Chr(13) & Chr(10)
                    End If

                    ' The layer is looked up by the LayerName subitem; when no layer comes back, a
                    ' notice is shown instead of selecting anything.
                    Dim layer As TatukGIS.NDK.TGIS_LayerVector = CType(Form1.GIS.Get(layername), TatukGIS.NDK.TGIS_LayerVector)
                    If Not IsNothing(layer) Then
                        ' Info items always get a UID subitem in ShowMessages, so it is read here
                        ' without ContainsKey; an empty UID skips the selection silently.
                        shp_UID = lvi.SubItems.Item("UID").Text

                        If shp_UID <> "" Then
                            Dim shp_toselect As TatukGIS.NDK.TGIS_Shape
                            ' A numeric UID is used directly as the shape's Uid; any other value
                            ' is searched in the layer's UID attribute field, whose name comes
                            ' from LayerV. Single quotes are doubled for the filter, e.g. O'Neil
                            ' becomes 'O''Neil'.
                            If Not IsNumeric(shp_UID) Then
                                shp_toselect = layer.FindFirst(layer.Extent, LayerV.LayerListe(layer.Name).GetFeldName("UID") & " ='" & shp_UID.Replace("'", "''") & "'", Nothing, "", True)
                            Else
                                shp_toselect = layer.GetShape(CInt(shp_UID))
                            End If

                            If Not IsNothing(shp_toselect) Then
                                ' The previous selection on that layer is cleared and an editable
                                ' copy of the shape is selected. Form1's shape tab is then reset
                                ' to list only this Uid, and the map is redrawn.
                                shp_toselect.Layer.DeselectAll()
                                shp_toselect = shp_toselect.MakeEditable
                                shp_toselect.IsSelected = True
                                Form1.ClearShpTab()
                                Form1.Lbl_Sel_Shp_LayerName.Text = layername
                                Form1.cmbShpId.Items.Add(shp_toselect.Uid)
                                Form1.cmbShpId.SelectedIndex = 0
                                Form1.SetInfo(layername, shp_toselect.Uid)
                                Form1.GIS.Update()
                            Else
                                Form1.Notify("Shape " & shp_UID & " not found!")
                            End If
                        End If
                    Else
                        Form1.Notify("Layer " & layername & " not found!")
                    End If
                ' Exception items show message, source and stack trace under fixed headings; a
                ' missing subitem leaves just its heading.
                Case "Exception"
                    Me.TextBox1.Text &= "Exception:" & Chr(13) & Chr(10)
                    If lvi.SubItems.ContainsKey("Message") Then
                        Me.TextBox1.Text &= lvi.SubItems.Item("Message").Text & Chr(13) & Chr(10)
                    End If
                    Me.TextBox1.Text &= "Source:" & Chr(13) & Chr(10)
                    If lvi.SubItems.ContainsKey("Source") Then
                        Me.TextBox1.Text &= lvi.SubItems.Item("Source").Text & Chr(13) & Chr(10)
                    End If
                    Me.TextBox1.Text &= "StackTrace:" & Chr(13) & Chr(10)
                    If lvi.SubItems.ContainsKey("StackTrace") Then
                        Me.TextBox1.Text &= lvi.SubItems.Item("StackTrace").Text & Chr(13) & Chr(10)
                    End If
            End Select
        End If

    End Sub

End Class
