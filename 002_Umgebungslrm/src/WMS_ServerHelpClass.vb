' Keeps a per-user list of WMS server entries keyed by UID and mirrors it to an XML file in the
' user's application data folder. The constructor loads the file and swallows any error.
' ADD_WMS_Server and Delete_WMS_Server change only the in-memory dictionary, and nothing reaches
' disk until SaveAsXML is called. SaveAsXML writes the same WMS_LIST/WMS_Server/Name/Path/UID
' layout that LoadXML reads, so a save followed by a load returns the same entries.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

Public Class WMS_ServerHelpClass

    Public WMS_List As New Dictionary(Of String, WMS_Data)

    ''' <summary>
    ''' SaveAsXML always writes to this path, even when LoadXML was called with another one.
    ''' </summary>
    Dim Path As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\WMS_Server_List.xml"

    Public Sub New()
        Try
            WMS_List.Clear()
            Call LoadXML(Path)

        Catch ex As Exception

        End Try
    End Sub

    Public Sub LoadXML(ByVal Path As String)
        Dim w As WMS_Data

        Dim aktCulture As String = My.Application.Culture.Name
        ' Reading runs under the invariant culture, and Finally restores the previous culture on
        ' every exit.
        My.Application.ChangeCulture("")
        Try

        If Not File.Exists(Path) Then
            My.Application.ChangeCulture(aktCulture)
            Exit Sub
        End If

        Dim Doc As XPathDocument
        Using Reader As XmlReader = XmlReader.Create(Path, New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore, .XmlResolver = Nothing})
            Doc = New XPathDocument(Reader)
        End Using
        Dim Navi As XPathNavigator
        Dim IterProfil As XPathNodeIterator

        Navi = Doc.CreateNavigator()
        Navi.MoveToRoot()
        IterProfil = Navi.Select("WMS_LIST")

        While IterProfil.MoveNext
            Dim NaviChild As XPathNavigator = IterProfil.Current.Clone
            NaviChild.MoveToFirstChild()
            Do
                If NaviChild.Name = "WMS_Server" Then

                    w = New WMS_Data
                    NaviChild.MoveToFirstChild()

                    Do
                        Select Case NaviChild.Name

                            ' Name is stored as Kommentar and Path as Pfad, and SaveAsXML maps
                            ' them back the same way.
                            Case "Name"
                                w.Kommentar = NaviChild.Value
                            Case "Path"
                                w.Pfad = NaviChild.Value
                            Case "UID"
                                w.UID = NaviChild.Value

                        End Select
                    Loop While NaviChild.MoveToNext

                    ' Going back to WMS_Server lets the outer loop move to the next sibling entry.
                    NaviChild.MoveToParent()
                    ' The first entry per UID wins. An entry without UID is skipped.
                    If w.UID IsNot Nothing AndAlso Not WMS_List.ContainsKey(w.UID) Then
                        WMS_List.Add(w.UID, w)
                    End If
                End If
            Loop While NaviChild.MoveToNext
        End While

        Finally
            My.Application.ChangeCulture(aktCulture)
        End Try

    End Sub

    Public Sub SaveAsXML()
        Dim aktCulture As String = My.Application.Culture.Name


        My.Application.ChangeCulture("")
        Try
            Dim dname As String = ""
            dname = Path
            Dim tmpName As String = dname & ".tmp"

            ' The list is written to a temporary file first and replaces the old file only after a complete write.

            Dim Settings As New System.Xml.XmlWriterSettings
            Settings.Indent = True

            Dim aWrite As System.Xml.XmlWriter
            ' The writer is closed in Finally, so the temporary file is released even when writing
            ' throws; the old file is then left untouched.
            aWrite = XmlWriter.Create(tmpName, Settings)
            Try
                aWrite.WriteStartDocument()
                aWrite.WriteStartElement("WMS_LIST")

                For Each w As KeyValuePair(Of String, WMS_Data) In WMS_List

                    aWrite.WriteStartElement("WMS_Server")
                    aWrite.WriteElementString("Name", w.Value.Kommentar)
                    aWrite.WriteElementString("Path", w.Value.Pfad)
                    aWrite.WriteElementString("UID", w.Value.UID)
                    aWrite.WriteEndElement()
                Next

                aWrite.WriteEndElement()
                aWrite.WriteEndDocument()
            Finally
                aWrite.Close()
            End Try

            If File.Exists(dname) Then
                ' File.Replace with no backup name swaps the new content in over the existing
                ' file, while a first save simply renames the temporary file.
                File.Replace(tmpName, dname, Nothing)
            Else
                File.Move(tmpName, dname)
            End If
        Finally
            My.Application.ChangeCulture(aktCulture)
        End Try
    End Sub

    Public Function ADD_WMS_Server(_Kommentar As String, _Pfad As String) As String


        Dim w As New WMS_Data
        w.Kommentar = _Kommentar
        w.Pfad = _Pfad
        ' A fresh GUID string keys the entry and is returned, so the caller can later pass it to
        ' Delete_WMS_Server.
        w.UID = System.Guid.NewGuid.ToString
        WMS_List.Add(w.UID, w)

        Return w.UID
    End Function

    Public Sub Delete_WMS_Server(_uid As String)
        ' An unknown UID is ignored.
        If WMS_List.ContainsKey(_uid) Then
            WMS_List.Remove(_uid)
        End If

    End Sub

End Class


''' <summary>
''' Holds one server entry. LoadXML keeps an entry only when UID is set, and that UID is its key in
''' WMS_List.
''' </summary>
Public Class WMS_Data

    Public Kommentar As String
    Public Pfad As String

    Public UID As String

End Class
