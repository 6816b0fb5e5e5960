' Writes an indented XML file through one shared XmlWriter; create must run before any other call,
' then WriteStartDoc, the element calls, WriteEndDocument and Close.
Imports System.IO
Imports System
Imports System.Xml

Public Class XML_Provider
    Private writer As XmlWriter

    Public Sub create(ByVal Path As String)
        Dim settings As XmlWriterSettings = New XmlWriterSettings()
        settings.Indent = True

        writer = XmlWriter.Create(Path, settings)
    End Sub
    Public Sub WriteStartDoc()
        writer.WriteStartDocument()
    End Sub

    Public Sub WriteStartElement(ByVal Name As String)
        writer.WriteStartElement(Name)
    End Sub
    ''' <summary>
    ''' Writes a whole element with its text, so it needs no WriteEndElement.
    ''' </summary>
    Public Sub WriteElementString(ByVal Name As String, ByVal Value As String)
        writer.WriteElementString(Name, Value)
    End Sub
    Public Sub WriteEndElement()
        writer.WriteEndElement()
    End Sub
    Public Sub WriteEndDocument()
        writer.WriteEndDocument()
    End Sub

    Public Sub Close()
        ' Close flushes buffered output to the file.
        writer.Close()
    End Sub
End Class
