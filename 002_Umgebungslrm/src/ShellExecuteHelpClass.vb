' Reads a per-user XML list of external application definitions into Apps, keyed by a lowercased
' field name. The constructor builds the file path in the user's application data folder and calls
' LoadXML, swallowing any exception, which leaves Apps empty or partly filled. LoadXML walks the
' Definition elements under Applications and copies four known child elements into one AppDef
' each.
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath

Public Class ShellExecuteHelpClass

    ''' <summary>
    ''' Keys are lowercased FieldName values, and the default comparer is case-sensitive, so lookups
    ''' must use lowercase text.
    ''' </summary>
    Public Apps As New Dictionary(Of String, AppDef)

    Public SelectedField As String
    Public SelectedFielValue As String

    Public Sub New()

        Try
            Apps.Clear()


            Dim f As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\ExternAppsList.xml"

            Call LoadXML(f)

        Catch ex As Exception

        End Try


    End Sub
    Public Sub LoadXML(ByVal Path As String)
        Dim Appdef As AppDef

        Dim aktCulture As String = My.Application.Culture.Name
        ' Uses the invariant culture while reading and restores the previous culture on every
        ' exit.
        My.Application.ChangeCulture("")
        Try

        ' A missing file is not an error, and Apps keeps whatever it held.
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
            IterProfil = Navi.Select("Applications")

            While IterProfil.MoveNext
                Dim NaviChild As XPathNavigator = IterProfil.Current.Clone
                NaviChild.MoveToFirstChild()
                Do
                    If NaviChild.Name = "Definition" Then

                        Appdef = New AppDef()
                        ' Unknown child names are ignored, and a missing child leaves that AppDef
                        ' field Nothing.
                        NaviChild.MoveToFirstChild()

                        Do
                            Select Case NaviChild.Name

                                Case "Komment"
                                    Appdef.Komment = NaviChild.Value
                                Case "FieldName"
                                    Appdef.FieldName = NaviChild.Value.ToLower

                                Case "ApplicationPath"
                                    Appdef.ApplicationPath = NaviChild.Value
                                Case "OptionalParameter"
                                    Appdef.OptionalParameter = NaviChild.Value
                            End Select
                        Loop While NaviChild.MoveToNext

                        ' Going back to the Definition node lets the outer loop step to its next
                        ' sibling.
                        NaviChild.MoveToParent()
                        ' The first Definition for a field name wins, and later duplicates are
                        ' dropped.
                        If Not Apps.ContainsKey(Appdef.FieldName) Then
                            Apps.Add(Appdef.FieldName, Appdef)
                        End If
                    End If
                Loop While NaviChild.MoveToNext
            End While


        Finally
            My.Application.ChangeCulture(aktCulture)
        End Try
    End Sub

End Class


''' <summary>
''' Holds one Definition element; each field stays Nothing unless LoadXML found the matching child.
''' </summary>
Public Class AppDef

    Public Komment As String
    Public FieldName As String
    Public ApplicationPath As String
    Public OptionalParameter As String


End Class
