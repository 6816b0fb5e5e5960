' Collects numbered info and exception messages in a capped list, together with per-object-type
' counts and the layer names used, and writes all of it, with the public fields of the setup
' object, into one XML file. Callers assign SetupVariables, fill ElementCountList and
' LayerNameList, and feed messages through AddMessage. WriteXML must run last, and SetupVariables
' must be assigned before it, because its fields are read through setup.GetType(). Messages are
' serialised generically by reflecting over their public properties, so a new Message subclass
' needs no change to WriteXML.
Imports System.Xml
Imports System.Reflection

''' <summary>
''' Klasse zum sammeln von Meldungen und Fehlermeldungen
''' </summary>
''' <remarks></remarks>
Public Class RKern_Messages

    ''' <summary>
    ''' Kept in insertion order; since nothing removes entries, a message's Nr equals its position
    ''' plus one.
    ''' </summary>
    Friend Messages As List(Of Message) = New List(Of Message)
    ''' <summary>
    ''' The field starts False, but the constructor sets it True, so exception messages are accepted
    ''' unless a caller sets it False after construction.
    ''' </summary>
    Friend WriteExceptions As Boolean = False
    ''' <summary>
    ''' Upper bound on stored messages; anything added after this many is dropped silently.
    ''' </summary>
    Friend MaxMasseges As Integer = 10000
    Friend SetupVariables As RKern.RKern_Setup
    ''' <summary>
    ''' Counts per object type name; WriteXML only emits a fixed set of known keys, and only when
    ''' their count is above zero.
    ''' </summary>
    Friend ElementCountList As New Dictionary(Of String, Integer)
    'Zuordnung der UID von Objekten auf den Dateinamen
    Friend LayerNameList As New Dictionary(Of String, String)

    Public Sub New()
        Messages.Clear()
        WriteExceptions = True
    End Sub

    ''' <summary>
    ''' Meldung der Meldungsliste hinzufügen
    ''' </summary>
    ''' <param name="_message"></param>
    ''' <remarks></remarks>
    Public Sub AddMessage(ByVal _message As Message)

        ' Only Exception_Info is filtered here; Info messages always pass this check.
        If TypeOf (_message) Is Exception_Info And Not WriteExceptions Then Exit Sub

        ' Once the cap is reached, later messages are discarded without error, exceptions
        ' included.
        If Messages.Count >= MaxMasseges Then Exit Sub

        ' Gives 1-based, gap-free numbering: the third accepted message gets Nr 3. Adding the same
        ' object twice overwrites its Nr, and both list entries show the later number.
        _message.Nr = Messages.Count + 1
        Messages.Add(_message)

    End Sub

    ''' <summary>
    ''' Anzahl der Meldungen in der Meldungsliste
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MessageCount() As Integer
        Get
            Return Messages.Count
        End Get
    End Property

    ''' <summary>
    ''' Schreiben der Meldungen in XML-Datei
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <remarks></remarks>
    Public Sub WriteXML(ByVal Path As String)

        ' The current culture is saved so it can be restored in Finally after the ToString calls
        ' below format values under the culture set here.
        Dim cultureinfo_old_name As String = My.Application.Culture.Name

        My.Application.ChangeCulture("")
        Try

        Dim Doc As XmlDocument = New XmlDocument

        ' The old file is removed first, so an exception before Doc.Save leaves no output file at
        ' all rather than a stale one.
        If IO.File.Exists(Path) Then IO.File.Delete(Path)

        Dim wNode, tNode, mNode As Xml.XmlElement

        ' Root element; the sections below are appended in the order setup, object counts, layers,
        ' then messages.
        mNode = Doc.CreateElement("Messages")
        Doc.AppendChild(mNode)

        'SetupExtractor

        Dim setup As RKern.RKern_Setup = SetupVariables
        ' Only public fields are read; public properties of the setup object are not written.
        Dim setup_fields As FieldInfo() = setup.GetType().GetFields()

        wNode = Doc.CreateElement("Setup_Info")

        For Each _field As FieldInfo In setup_fields

            ' Fields holding Nothing are skipped, and generic collections are skipped because
            ' their ToString yields only the type name, not the contents.
            If IsNothing(_field.GetValue(setup)) Then Continue For
            If _field.FieldType.Namespace = "System.Collections.Generic" Then Continue For

            ' The element name is the field name, so renaming a setup field changes the XML tag.
            tNode = Doc.CreateElement(_field.Name)

            tNode.AppendChild(Doc.CreateTextNode(_field.GetValue(setup).ToString()))

            wNode.AppendChild(tNode)

        Next

        mNode.AppendChild(wNode)

        ' Only the listed keys are written, in this fixed order; missing keys and counts of zero
        ' or less are omitted, and unknown keys are ignored. Example: {"Road": 3, "Rail": 0,
        ' "Tree": 5} yields only <Road>3</Road>.
        wNode = Doc.CreateElement("ObjectCount")
        'ElementCount

        If ElementCountList.ContainsKey("Receiver") AndAlso ElementCountList("Receiver") > 0 Then
            tNode = Doc.CreateElement("Receiver")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Receiver").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("PointSource") AndAlso ElementCountList("PointSource") > 0 Then
            tNode = Doc.CreateElement("PointSource")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("PointSource").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("LineSource") AndAlso ElementCountList("LineSource") > 0 Then
            tNode = Doc.CreateElement("LineSource")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("LineSource").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("HorizontalAreaSource") AndAlso ElementCountList("HorizontalAreaSource") > 0 Then
            tNode = Doc.CreateElement("HorizontalAreaSource")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("HorizontalAreaSource").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("VerticalAreaSource") AndAlso ElementCountList("VerticalAreaSource") > 0 Then
            tNode = Doc.CreateElement("VerticalAreaSource")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("VerticalAreaSource").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("ParkAreaSource") AndAlso ElementCountList("ParkAreaSource") > 0 Then
            tNode = Doc.CreateElement("ParkAreaSource")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("ParkAreaSource").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("Road") AndAlso ElementCountList("Road") > 0 Then
            tNode = Doc.CreateElement("Road")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Road").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("Crossing") AndAlso ElementCountList("Crossing") > 0 Then
            tNode = Doc.CreateElement("Crossing")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Crossing").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("Rail") AndAlso ElementCountList("Rail") > 0 Then
            tNode = Doc.CreateElement("Rail")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Rail").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("Building") AndAlso ElementCountList("Building") > 0 Then
            tNode = Doc.CreateElement("Building")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Building").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("Screen") AndAlso ElementCountList("Screen") > 0 Then
            tNode = Doc.CreateElement("Screen")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Screen").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("Reflector3D") AndAlso ElementCountList("Reflector3D") > 0 Then
            tNode = Doc.CreateElement("Reflector3D")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Reflector3D").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("TerrainObjects") AndAlso ElementCountList("TerrainObjects") > 0 Then
            tNode = Doc.CreateElement("TerrainObjects")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("TerrainObjects").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("Bridge") AndAlso ElementCountList("Bridge") > 0 Then
            tNode = Doc.CreateElement("Bridge")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Bridge").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("Ground") AndAlso ElementCountList("Ground") > 0 Then
            tNode = Doc.CreateElement("Ground")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Ground").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("Landuse") AndAlso ElementCountList("Landuse") > 0 Then
            tNode = Doc.CreateElement("Landuse")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Landuse").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("CalcArea") AndAlso ElementCountList("CalcArea") > 0 Then
            tNode = Doc.CreateElement("CalcArea")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("CalcArea").ToString()))
            wNode.AppendChild(tNode)
        End If
        If ElementCountList.ContainsKey("Foliage") AndAlso ElementCountList("Foliage") > 0 Then
            tNode = Doc.CreateElement("Foliage")
            tNode.AppendChild(Doc.CreateTextNode(ElementCountList("Foliage").ToString()))
            wNode.AppendChild(tNode)
        End If

        mNode.AppendChild(wNode)

        ' The UID keys are not written; one Layer_Name element is written per non-Nothing value,
        ' in dictionary order.
        wNode = Doc.CreateElement("Used_LAYER")

        If LayerNameList.Count > 0 Then
            For Each de As KeyValuePair(Of String, String) In LayerNameList
                If IsNothing(de.Value) Then Continue For
                tNode = Doc.CreateElement("Layer_Name")
                tNode.AppendChild(Doc.CreateTextNode(de.Value.ToString()))
                wNode.AppendChild(tNode)
            Next
        End If

        mNode.AppendChild(wNode)

        Dim prop As PropertyInfo
        Dim tWert As Object

        ' Each message becomes one element with a child per public property, including Nr and Art
        ' (written as the enum name). A property that is Nothing still yields an empty child
        ' element. The order of GetProperties is not guaranteed by .NET.
        For Each m As Message In Messages

            wNode = Doc.CreateElement("Message")

            For Each prop In m.GetType.GetProperties()
                tWert = prop.GetValue(m, Nothing)
                tNode = Doc.CreateElement(prop.Name)
                If Not IsNothing(tWert) Then tNode.AppendChild(Doc.CreateTextNode(tWert.ToString()))
                wNode.AppendChild(tNode)
            Next

            mNode.AppendChild(wNode)

        Next

        ' Written while the culture set above is still active.
        Doc.Save(Path)

        Finally
        ' Runs even when building or saving fails, so the caller's culture is never left changed.
        My.Application.ChangeCulture(cultureinfo_old_name)
        End Try

    End Sub

    ''' <summary>
    ''' Written to XML by name via ToString, not by number.
    ''' </summary>
    Public Enum Message_Art As Integer
        Exception = 0
        Info = 1
    End Enum

    ''' <summary>
    ''' Basisklasse für Meldungsobjekte
    ''' </summary>
    ''' <remarks></remarks>
    Public MustInherit Class Message

        ''' <summary>
        ''' Set by AddMessage; a value assigned earlier is overwritten when the message is added.
        ''' </summary>
        Private _nr As Integer

        ''' <summary>
        ''' Lfd. Nr. der Meldung
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Nr() As Integer
            Get
                Return _nr
            End Get
            Set(ByVal value As Integer)
                _nr = value
            End Set
        End Property

        ''' <summary>
        ''' Each subclass returns a constant type tag, which also appears as an element in every
        ''' serialised message.
        ''' </summary>
        Public MustOverride ReadOnly Property Art() As Message_Art

    End Class

    ''' <summary>
    ''' Klasse für Informationsmeldung
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Info : Inherits Message

        ''' <summary>
        ''' These three fields back the three text properties serialised for info messages.
        ''' </summary>
        Private _beschreibung As String
        Private _layerName As String
        Private _objekt_UID As String

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Assigns through the properties; any argument may be Nothing, which yields an empty XML
        ''' element.
        ''' </summary>
        Public Sub New(ByVal _Beschreibung As String, ByVal _LayerName As String, ByVal _UID As String)
            Beschreibung = _Beschreibung
            LayerName = _LayerName
            Objekt_UID = _UID
        End Sub

        Public Overrides ReadOnly Property Art() As Message_Art
            Get
                Return Message_Art.Info
            End Get
        End Property

        Public Property Beschreibung() As String
            Get
                Return _beschreibung
            End Get
            Set(ByVal value As String)
                _beschreibung = value
            End Set
        End Property

        Public Property LayerName() As String
            Get
                Return _layerName
            End Get
            Set(ByVal value As String)
                _layerName = value
            End Set
        End Property
        Public Property Objekt_UID() As String
            Get
                Return _objekt_UID
            End Get
            Set(ByVal value As String)
                _objekt_UID = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Klasse für Ausnahmen als Meldungen
    ''' </summary>
    ''' <remarks></remarks>
    Public Class Exception_Info : Inherits Message

        ''' <summary>
        ''' Only these three strings are captured; the exception object, its type and any inner
        ''' exception are not kept.
        ''' </summary>
        Private _message As String
        Private _source As String
        Private _stacktrace As String

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Passing Nothing throws a NullReferenceException; an exception that was never thrown has
        ''' no StackTrace, which becomes an empty element.
        ''' </summary>
        Public Sub New(ByVal ex As Exception)
            _message = ex.Message
            _source = ex.Source
            _stacktrace = ex.StackTrace
        End Sub

        Public Overrides ReadOnly Property Art() As Message_Art
            Get
                Return Message_Art.Exception
            End Get
        End Property

        Public Property Message() As String
            Get
                Return _message
            End Get
            Set(ByVal value As String)
                _message = value
            End Set
        End Property

        Public Property Source() As String
            Get
                Return _source
            End Get
            Set(ByVal value As String)
                _source = value
            End Set
        End Property

        Public Property StackTrace() As String
            Get
                Return _stacktrace
            End Get
            Set(ByVal value As String)
                _stacktrace = value
            End Set
        End Property

    End Class

End Class
