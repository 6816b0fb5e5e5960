' Manages a list of WMS server links in a dialog and keeps train records in a list that is saved
' to and loaded from XML. On load, the dialog fills a ListView from WMS_ServerHelpClass.WMS_List
' and keeps each entry's UID in a hidden column that links the row to its dictionary key. The add,
' delete and open buttons keep the list and the dictionary in step. Opening a link adds a WMS
' layer to Form1.GIS and registers it in Module1.LayerV.LayerListe, then saves the server list and
' closes. Zug_Class holds Zug objects in a bindable list, writes and reads them as a Zugkategorie
' XML file under the invariant culture, finds them by ID or by the GUID-based UID each Zug gets
' when built, and exports them to DataTables by reflection.
Option Explicit On
Imports System.IO
Imports System.Xml.XPath

Public Class WMS_Server_List
    ''' <summary>
    ''' Created in the Load handler, so every other handler here relies on Load having run first.
    ''' </summary>
    Public ServerList As WMS_ServerHelpClass
    ''' <summary>
    ''' UID of the row last selected; set on selection and cleared after a delete.
    ''' </summary>
    Dim sel_UID As String

    Private Sub WMS_Server_List_Load(
 ByVal sender As System.Object,
 ByVal e As System.EventArgs) Handles MyBase.Load

        ' A new helper is built on every load, and the rows below come from whatever its WMS_List
        ' holds at this point.
        ServerList = New WMS_ServerHelpClass()
        ListView1.Items.Clear()
        ListView1.Columns.Clear()
        ListView1.View = View.Details
        ListView1.Columns.Add("Name", 150)
        ListView1.Columns.Add("Link", 500)
        ListView1.Columns.Add("UID")
        ' ListView sorting uses the item text, so rows are ordered by the Name column.
        ListView1.Sorting = SortOrder.Ascending
        ' Zero width hides the UID column, but its value stays in SubItems(2), where the selection
        ' and delete handlers read it.
        ListView1.Columns(2).Width = 0

        For Each kvp As KeyValuePair(Of String, WMS_Data) In ServerList.WMS_List
            Dim lvi As ListViewItem = New ListViewItem(kvp.Value.Kommentar)
            lvi.SubItems.Add(kvp.Value.Pfad)
            lvi.SubItems.Add(kvp.Value.UID)
            ListView1.Items.Add(lvi)
        Next
    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Only the link is required; an empty name is accepted and becomes the row text.
        If TextBox2.Text = "" Then
            MsgBox("Please enter a Link.", MsgBoxStyle.Critical)
            Exit Sub
        End If
        ' The UID returned by the helper goes into the hidden column so that Button4 can find the
        ' dictionary entry again.
        Dim Uid As String = ServerList.ADD_WMS_Server(TextBox1.Text, TextBox2.Text)
        Dim lvi As ListViewItem = New ListViewItem(TextBox1.Text)
        lvi.SubItems.Add(TextBox2.Text)
        lvi.SubItems.Add(Uid)
        ListView1.Items.Add(lvi)

    End Sub

    Private Sub ListView1_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        ' Copies the row into the edit boxes; Button1 then opens whatever link is in TextBox2.
        TextBox1.Text = e.Item.Text
        TextBox2.Text = e.Item.SubItems(1).Text
        sel_UID = e.Item.SubItems(2).Text
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If ListView1.SelectedItems.Count > 0 Then
            ' The hidden UID column is the dictionary key; the row is removed only when that key
            ' exists in WMS_List.
            If ServerList.WMS_List.ContainsKey(ListView1.SelectedItems(0).SubItems(2).Text) Then
                ServerList.WMS_List.Remove(ListView1.SelectedItems(0).SubItems(2).Text)
                ListView1.SelectedItems(0).Remove()

            End If

            ' Runs whenever a row is selected, even if the key was not found.
            TextBox1.Text = ""
            TextBox2.Text = ""
            sel_UID = ""

        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Try
            ' Opens the link in TextBox2 as a WMS layer; an empty link skips straight to the
            ' Finally block.
            Dim l As New TatukGIS.NDK.TGIS_LayerWMS()
            Dim Path As String = TextBox2.Text
            If Path <> "" Then
                l.Path = Path
                ' Open can throw on an unreachable or invalid service; the Catch shows the
                ' message, and the layer is then never added.
                l.Open()

                Dim crs As TatukGIS.NDK.TGIS_CSCoordinateSystem = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(31467)

                Form1.GIS.Add(l)

                Dim Layerlist_Entry As New Layer
                Layerlist_Entry.LayerName = l.Name
                Layerlist_Entry.LayerDateiname = l.Path
                Layerlist_Entry.Objektart = Objektarten.Nicht_Zugewiesen
                Layerlist_Entry.TatukLayerType = TatukLayerTypes.LayerWMS

                ' Registers the layer in the shared layer list under the layer's name, with no
                ' object kind assigned yet.
                Module1.LayerV.LayerListe.Add(Layerlist_Entry.LayerName, Layerlist_Entry)

                Form1.GIS.Update()

            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
            ' Finally runs on success, on an exception and on an empty link, so the server list is
            ' saved and the dialog closes in every case.
            ServerList.SaveAsXML()
            Me.Close()
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Closes without saving; only Button1 calls SaveAsXML.
        Me.Close()
    End Sub
End Class




Public Class Zug_Class

    Public ZugBL As SortableSearchableBindingList(Of Zug)

    ''' <summary>
    ''' Seeds one blank Zug (empty name and ID, all values 0), so the list is not empty right after
    ''' construction; a successful LoadXML replaces it.
    ''' </summary>
    Public Sub New()
        ZugBL = New SortableSearchableBindingList(Of Zug)

        Dim _Zug As New Zug("", "", 0, 0, 0, 0, 0, 0, 0)
        Me.ZugBL.Add(_Zug)
    End Sub

    Public Sub AddZug(ByVal _zug As Zug)
        ZugBL.Add(_zug)
    End Sub

    ''' <summary>
    ''' Switches to the invariant culture so numbers are written with a dot. For example, 1.5 is
    ''' written as "1.5" rather than "1,5" under a German culture. LoadXML's CDbl reads under the
    ''' same culture, and the old culture is restored in Finally.
    ''' </summary>
    Public Sub SaveAsXML(ByVal Pfad As String)
        Dim Aktsrache As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")
        Dim settings As New System.Xml.XmlWriterSettings
        Dim xmlfile As String = ""

        xmlfile = Pfad
        settings.Indent = True
        Dim writer As System.Xml.XmlWriter = Nothing
        Try
        ' XmlWriter.Create overwrites an existing file at this path.
        writer = System.Xml.XmlWriter.Create(xmlfile, settings)
        writer.WriteStartDocument()
        writer.WriteStartElement("Zugkategorie")

        ' Each Zug becomes a Zug element with nine child elements. UID is not written, so trains
        ' read back by LoadXML get new UIDs.
        For Each zg As Zug In ZugBL
            writer.WriteStartElement("Zug")
            writer.WriteElementString("Name", zg.Name)
            writer.WriteElementString("ID", zg.ID)
            writer.WriteElementString("TRC_CORR", zg.TRC_CORR.ToString)
            writer.WriteElementString("TRC_P", zg.TRC_P.ToString)
            writer.WriteElementString("TRC_L", zg.TRC_L.ToString)
            writer.WriteElementString("TRC_V", zg.TRC_V.ToString)
            writer.WriteElementString("TRC_ND", zg.TRC_ND.ToString)
            writer.WriteElementString("TRC_NE", zg.TRC_NE.ToString)
            writer.WriteElementString("TRC_NN", zg.TRC_NN.ToString)
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()
        writer.WriteEndDocument()
        Finally
        ' Close flushes whatever was written, even when the loop failed part way.
        If writer IsNot Nothing Then writer.Close()
        My.Application.ChangeCulture(Aktsrache)
        End Try

    End Sub

    Public Sub LoadXML(ByVal Pfad As String)
        Dim Aktsrache As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")

        ' If the file is missing, the culture is restored and ZugBL is left unchanged.
        If System.IO.File.Exists(Pfad) Then '  Test ob die Datei vorhanden ist
        Else
            My.Application.ChangeCulture(Aktsrache)
            Exit Sub
        End If


        ' Parsed trains are collected here first, and ZugBL is replaced only after the whole file
        ' is read, so a conversion error leaves the current list intact.
        Dim Geladen As New List(Of Zug)
        Try

        Dim Zug_1 As Zug = New Zug()
        Dim key As String = ""
        Dim doc As XPathDocument = New XPathDocument(Pfad)
        Dim nodeIterator As XPathNodeIterator
        Dim navigator As XPathNavigator = doc.CreateNavigator()
        navigator.MoveToRoot()
        ' From the root, this selects the document element named Zugkategorie.
        nodeIterator = navigator.Select("Zugkategorie")
        While nodeIterator.MoveNext()
            Dim nav = nodeIterator.Current.Clone()
            nav.MoveToFirstChild()
            ' Walks the children of Zugkategorie; siblings not named Zug are skipped.
            Do
                If nav.Name = "Zug" Then
                    Zug_1 = New Zug()
                    nav.MoveToFirstChild()
                    Do
                        ' Unknown child elements are ignored, and missing ones keep the defaults
                        ' of the parameterless constructor (Nothing for strings, 0 for numbers).
                        Select Case nav.Name
                            Case "Name"
                                Zug_1.Name = nav.Value
                            Case "ID"
                                Zug_1.ID = nav.Value
                            Case "TRC_CORR"
                                Zug_1.TRC_CORR = CDbl(nav.Value)
                            Case "TRC_P"
                                Zug_1.TRC_P = CDbl(nav.Value)
                            Case "TRC_L"
                                Zug_1.TRC_L = CDbl(nav.Value)
                            Case "TRC_V"
                                Zug_1.TRC_V = CDbl(nav.Value)
                            Case "TRC_ND"
                                ' CInt rounds a text with a fraction to the nearest even number on
                                ' a tie, for example "2.5" becomes 2.
                                Zug_1.TRC_ND = CInt(nav.Value)
                            Case "TRC_NE"
                                Zug_1.TRC_NE = CInt(nav.Value)
                            Case "TRC_NN"
                                Zug_1.TRC_NN = CInt(nav.Value)
                        End Select
                    Loop While nav.MoveToNext()
                    ' Returns to the Zug element so that the outer MoveToNext continues with its
                    ' next sibling.
                    nav.MoveToParent()

                    Geladen.Add(Zug_1)

                End If
            Loop While nav.MoveToNext()

        End While
        ZugBL.Clear()
        For Each z As Zug In Geladen
            ZugBL.Add(z)
        Next
        Finally
        My.Application.ChangeCulture(Aktsrache)
        End Try
    End Sub

    ''' <summary>
    ''' Matches ID exactly and case-sensitively, and returns every match in list order; the result
    ''' is empty when none match.
    ''' </summary>
    Public Function Find_all_Trains_with_ID(ByVal Zug_ID As String) As List(Of Zug)
        ' Last index; with an empty list it is -1 and the loop body never runs.
        Dim Anzahl_Zuege As Integer = ZugBL.Count - 1
        Dim _List As New List(Of Zug)
        For i As Integer = 0 To Anzahl_Zuege
            If Me.ZugBL(i).ID = Zug_ID Then
                _List.Add(Me.ZugBL(i))
            End If
        Next
        Return _List
    End Function

    ''' <summary>
    ''' Returns the index of the first Zug with this UID, or -1.
    ''' </summary>
    Public Function Find_Tarain_By_UID(ByVal ZUG_UID As String) As Integer
        Dim Anzahl_Zuege As Integer = ZugBL.Count - 1
        For i As Integer = 0 To Anzahl_Zuege
            If Me.ZugBL(i).UID = ZUG_UID Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns Nothing when no Zug has the UID.
    ''' </summary>
    Public Function GetZug(ByVal _uid As String) As Zug
        Dim Su As Integer = Find_Tarain_By_UID(_uid)
        If Su > -1 Then
            Return ZugBL(Su)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds one DataRow per Zug; the columns come from the property descriptors of the first Zug,
    ''' so an empty list yields a table with no columns.
    ''' </summary>
    Public Function ConvertToDataTable() As DataTable
        Dim tbl As New DataTable
        tbl.TableName = "Export"

        For i As Integer = 0 To ZugBL.Count - 1
            Dim ZUG_DescriptorCollection As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(ZugBL(i))
            If i.Equals(0) Then
                For _i As Integer = 0 To ZUG_DescriptorCollection.Count - 1
                    ' New DataColumns default to String, so each property value is stored as text.
                    Dim col As New System.Data.DataColumn
                    col.ColumnName = ZUG_DescriptorCollection.Item(_i).Name
                    tbl.Columns.Add(col)
                Next
            End If

            Dim Dataro As DataRow = tbl.NewRow()
            For _i As Integer = 0 To ZUG_DescriptorCollection.Count - 1
                Dim ttype As System.Type = ZugBL(i).GetType
                Dim name As String
                name = ZUG_DescriptorCollection.Item(_i).Name.ToString()
                ' Reads the value by reflection using the descriptor's name; column index _i
                ' matches descriptor index _i because both loops use the same order.
                Dim pro As Reflection.PropertyInfo = ttype.GetProperty(name)
                Dataro(_i) = pro.GetValue(ZugBL(i), Nothing)
            Next
            tbl.Rows.Add(Dataro)

        Next
        Return tbl
    End Function

    ''' <summary>
    ''' Same conversion as the overload above, but a row is only added when its ID text equals _id;
    ''' rows are built for every Zug and then discarded if they don't match.
    ''' </summary>
    Public Function ConvertToDataTable(ByVal _id As String) As DataTable
        Dim tbl As New DataTable
        tbl.TableName = "Export"

        For i As Integer = 0 To ZugBL.Count - 1
            Dim ZUG_DescriptorCollection As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(ZugBL(i))
            If i.Equals(0) Then
                For _i As Integer = 0 To ZUG_DescriptorCollection.Count - 1
                    Dim col As New System.Data.DataColumn
                    col.ColumnName = ZUG_DescriptorCollection.Item(_i).Name
                    tbl.Columns.Add(col)
                Next
            End If

            Dim Dataro As DataRow = tbl.NewRow()
            For _i As Integer = 0 To ZUG_DescriptorCollection.Count - 1
                Dim ttype As System.Type = ZugBL(i).GetType
                Dim name As String
                name = ZUG_DescriptorCollection.Item(_i).Name.ToString()
                Dim pro As Reflection.PropertyInfo = ttype.GetProperty(name)
                Dataro(_i) = pro.GetValue(ZugBL(i), Nothing)
            Next
            ' The ID column holds text, so this comparison is an exact string match.
            If Dataro("ID").ToString = _id Then
                tbl.Rows.Add(Dataro)
            End If

        Next
        Return tbl
    End Function

End Class


''' <summary>
''' One train record; the numeric values are stored as given, and UID identifies the instance inside
''' Zug_Class.
''' </summary>
Public Class Zug
    Private _name As String
    Private _iD As String
    Private _tRC_P As Double
    Private _tRC_ND As Integer
    Private _tRC_NE As Integer
    Private _tRC_NN As Integer
    Private _tRC_L As Double
    Private _tRC_V As Double

    Private _tRC_CORR As Double


    Private _uID As String

    ''' <summary>
    ''' Used by LoadXML; Name and ID stay Nothing and all numbers stay 0 until assigned.
    ''' </summary>
    Public Sub New()
        _uID = System.Guid.NewGuid().ToString()
    End Sub

    Public Sub New(ByVal _name As String, ByVal _id As String, ByVal _trc_corr As Double, ByVal _trc_p As Double, ByVal _trc_l As Double, ByVal _trc_v As Double, ByVal _trc_nd As Integer, ByVal _trc_ne As Integer, ByVal _trc_nn As Integer)
        Me.Name = _name
        Me.ID = _id

        Me.TRC_CORR = _trc_corr
        Me.TRC_P = _trc_p
        Me.TRC_L = _trc_l
        Me.TRC_V = _trc_v
        Me.TRC_ND = _trc_nd
        Me.TRC_NE = _trc_ne
        Me.TRC_NN = _trc_nn


        ' Each construction draws a fresh GUID, so a UID is not stable across save and load.
        _uID = System.Guid.NewGuid().ToString()
    End Sub
    Public Property Name As String
        Get
            Return Me._name
        End Get
        Set(value As String)
            Me._name = value
        End Set
    End Property

    Public Property ID As String
        Get
            Return Me._iD
        End Get
        Set(value As String)
            Me._iD = value
        End Set
    End Property

    Public Property TRC_P As Double
        Get
            Return Me._tRC_P
        End Get
        Set(value As Double)
            Me._tRC_P = value
        End Set
    End Property

    Public Property TRC_ND As Integer
        Get
            Return Me._tRC_ND
        End Get
        Set(value As Integer)
            Me._tRC_ND = value
        End Set
    End Property

    Public Property TRC_NE As Integer
        Get
            Return Me._tRC_NE
        End Get
        Set(value As Integer)
            Me._tRC_NE = value
        End Set
    End Property

    Public Property TRC_NN As Integer
        Get
            Return Me._tRC_NN
        End Get
        Set(value As Integer)
            Me._tRC_NN = value
        End Set
    End Property

    Public Property TRC_L As Double
        Get
            Return Me._tRC_L
        End Get
        Set(value As Double)
            Me._tRC_L = value
        End Set
    End Property

    Public Property TRC_V As Double
        Get
            Return Me._tRC_V
        End Get
        Set(value As Double)
            Me._tRC_V = value
        End Set
    End Property

    Public Property TRC_CORR As Double
        Get
            Return Me._tRC_CORR
        End Get
        Set(value As Double)
            Me._tRC_CORR = value
        End Set
    End Property


    ''' <summary>
    ''' Settable, so uniqueness depends on callers; Find_Tarain_By_UID returns the first match.
    ''' </summary>
    Public Property UID As String
        Get
            Return Me._uID
        End Get
        Set(value As String)
            Me._uID = value
        End Set
    End Property

End Class
