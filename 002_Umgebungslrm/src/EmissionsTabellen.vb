''' <summary>
''' Keeps named emission tables, each a list of source references made of a layer name, a shape UID,
''' a number and a comment, keyed by the table name. Init_Tabelle builds or replaces one list from a
''' DataTable. GetList is the default indexer and returns Nothing for an unknown name. SaveAsXML and
''' LoadXML write and read the same Emission_Tables/Table/Name/Val structure, with the short element
''' names k, l, n and u. Both switch the application culture while they work and restore the
''' previous culture afterwards.
''' </summary>
<Serializable()>
Public Class EmissionsTabellen

    Public Tabellen As Dictionary(Of String, List(Of QuellenID))

    Public Sub New()
        Me.Tabellen = New Dictionary(Of String, List(Of QuellenID))
    End Sub

    Public Sub Init_Tabelle(Tabellen_Name As String, _datatable As DataTable)
        Dim Quellen As New List(Of QuellenID)
        For Each row As DataRow In _datatable.Rows
            ' Each source reads the Layer, UID, NR and Kommentar columns, so the DataTable must
            ' contain all four.
            Quellen.Add(New QuellenID(row.Item("Layer").ToString, row.Item("UID").ToString, row.Item("NR").ToString, row.Item("Kommentar").ToString))
        Next
        ' Re-initialising an existing name replaces its whole list, so only one list per name is
        ' kept.
        If Tabellen.ContainsKey(Tabellen_Name) Then
            Tabellen.Item(Tabellen_Name) = Quellen
        Else
            Tabellen.Add(Tabellen_Name, Quellen)
        End If
    End Sub

    Default Public ReadOnly Property GetList(TabellenName As String) As List(Of QuellenID)
        Get
            If Tabellen.ContainsKey(TabellenName) Then
                Return Tabellen.Item(TabellenName)
            Else
                Return Nothing
            End If
        End Get
    End Property

    Public Sub LoadXML(Path As String)
        ' The tables are cleared before the file check, so a missing file leaves the collection
        ' empty rather than keeping the old tables.
        Tabellen.Clear()
        Dim Name_ As String = ""
        ' The current culture name is saved before any change, and the Finally block restores it
        ' even when reading fails.
        Dim Culture_Str As String = My.Application.Culture.Name
        If System.IO.File.Exists(Path) = False Then
            Exit Sub
        End If
        Try
            '---------------------'
            ' Set Number format 
            '---------------------'
            My.Application.ChangeCulture("")
            Dim Element As String = ""

            Dim readerSettings As New Xml.XmlReaderSettings
            ' Documents with a DTD are rejected, and with no resolver no external resources are
            ' loaded.
            readerSettings.DtdProcessing = Xml.DtdProcessing.Prohibit
            readerSettings.XmlResolver = Nothing
            Dim doc As Xml.XPath.XPathDocument
            Using reader As Xml.XmlReader = Xml.XmlReader.Create(Path, readerSettings)
                doc = New Xml.XPath.XPathDocument(reader)
            End Using
            Dim nav As Xml.XPath.XPathNavigator
            Dim iter As Xml.XPath.XPathNodeIterator

            nav = doc.CreateNavigator()
            nav.MoveToRoot()
            iter = nav.Select("Emission_Tables")

            Dim Tab As List(Of QuellenID)
            Dim Q As QuellenID
            While iter.MoveNext()
                ' The clone is walked instead of the iterator's own node, so moving through
                ' children does not disturb the iterator.
                Dim item As Xml.XPath.XPathNavigator = iter.Current.Clone()
                item.MoveToFirstChild()
                Do
                    ' Only Table children are read; other elements under Emission_Tables are
                    ' skipped.
                    If item.Name = "Table" Then
                        Tab = New List(Of QuellenID)
                        item.MoveToFirstChild()
                        Do
                            Select Case item.Name
                                Case "Name"
                                    Name_ = item.Value
                                Case "Val"
                                    Q = New QuellenID
                                    item.MoveToFirstChild()
                                    ' Fields are matched by element name, so their order inside
                                    ' Val does not matter; a missing element leaves its field
                                    ' Nothing.
                                    Do
                                        Select Case item.Name
                                            Case "k"
                                                Q.Kommentar = item.Value
                                            Case "l"
                                                Q.LayerName = item.Value
                                            Case "n"
                                                Q.Nr = item.Value
                                            Case "u"
                                                Q.Shp_UID = item.Value
                                        End Select
                                    Loop Until item.MoveToNext = False
                                    Tab.Add(Q)
                                    ' Moving back to Val lets the next MoveToNext reach the
                                    ' following sibling of the same table.
                                    item.MoveToParent()
                            End Select
                        Loop Until item.MoveToNext = False
                        item.MoveToParent()
                        ' The table is added only after all its children are read, so Name may
                        ' come before or after the Val elements. A repeated name makes Add throw;
                        ' the message box then shows the error, and the tables read so far stay
                        ' loaded.
                        Tabellen.Add(Name_, Tab)
                        Name_ = ""
                    End If
                Loop Until item.MoveToNext = False
            End While
        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            ' Reset Number format
            My.Application.ChangeCulture(Culture_Str)
        End Try

    End Sub
    Public Sub SaveAsXML(Path As String)
        Dim Culture_Str As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")

        Dim Element As String = ""

        Element = Path

        ' An existing file is deleted first, so the output never mixes with old content.
        If System.IO.File.Exists(Element) Then
            System.IO.File.Delete(Element)
        End If

        Dim XMlsettings As New Xml.XmlWriterSettings
        XMlsettings.Indent = True
        ' The writer is created before Try, so the Finally block closes it and restores the
        ' culture once writing has started.
        Dim writer As Xml.XmlWriter = Xml.XmlWriter.Create(Element, XMlsettings)
        Try
            writer.WriteStartDocument()

            writer.WriteStartElement("Emission_Tables")

            For Each Tabelle As KeyValuePair(Of String, List(Of QuellenID)) In Tabellen
                writer.WriteStartElement("Table")
                writer.WriteElementString("Name", Tabelle.Key)
                For Each _QuellID As QuellenID In Tabelle.Value
                    writer.WriteStartElement("Val")
                    ' The element order k, l, n, u does not have to match anything, because
                    ' LoadXML reads the fields by name.
                    writer.WriteElementString("k", _QuellID.Kommentar)
                    writer.WriteElementString("l", _QuellID.LayerName)
                    writer.WriteElementString("n", _QuellID.Nr)
                    writer.WriteElementString("u", _QuellID.Shp_UID)
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
            Next

            writer.WriteEndDocument()
        Finally
            writer.Close()
            My.Application.ChangeCulture(Culture_Str)
        End Try
    End Sub


    <Serializable()>
    Public Class QuellenID
        Public LayerName As String
        Public Shp_UID As String
        Public Nr As String
        Public Kommentar As String

        ''' <summary>
        ''' LoadXML uses this parameterless constructor and then sets the fields one by one.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(_LayerName As String, _Shp_UID As String, _Nr As String, _Kommentar As String)
            Me.LayerName = _LayerName
            Me.Shp_UID = _Shp_UID
            Me.Nr = _Nr
            Me.Kommentar = _Kommentar
        End Sub
    End Class
End Class
