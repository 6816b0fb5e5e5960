''' <summary>
''' Holds helpers for defining database fields, plus an XML export for layer management.
''' Key_Def_Help pairs a field key of at most 11 characters with a dBErgenzung, which describes a
''' field's attribute name, TatukGIS field type, width and Stellen. LayerVerwaltung2 extends
''' LayerVerwaltung with two methods. SaveAsXML writes every LayerListe entry, with its field
''' mapping and queries, to an XML file. RemoveDeletedLayers drops the entries of LayerV.LayerListe
''' whose key the GIS viewer no longer resolves.
''' </summary>
Public Class Key_Def_Help
    Private _key As String
    Public dB_F_Def As New dBErgenzung

    Public Sub New()

    End Sub
    ' Fieldkey, dBFeldErgänzung: Helper
    Public Sub New(_key As String, field_def As dBErgenzung)
        If Len(_key) > 11 Then
            Throw New ArgumentOutOfRangeException("Feldschlüssel", "Es sind maximal 11 Zeichen erlaubt!")
        Else
            ' Assigning through the Key property repeats the length check. A Nothing key has Len
            ' 0, so it is accepted.
            Me.Key = _key
            dB_F_Def = field_def
        End If
    End Sub

    Property Key As String
        Get
            Return Me._key
        End Get
        Set(value As String)
            ' Len returns 0 for Nothing, so only strings of 12 or more characters are rejected.
            ' For example, a 12-character key throws and leaves the previous key unchanged.
            If Len(value) > 11 Then
                Throw New ArgumentOutOfRangeException("Feldschlüssel", "Es sind maximal 11 Zeichen erlaubt!")
            Else
                Me._key = value
            End If
        End Set
    End Property

End Class

Public Class dBErgenzung
    Private _attribut As String
    Private _feldTyp As TatukGIS.NDK.TGIS_FieldType
    Private _width As Integer
    Private _stellen As Integer
    Private _bemerkung As String

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Bemerkung is not set here and stays Nothing until it is assigned. The _decimal argument is
    ''' stored as Stellen.
    ''' </summary>
    Public Sub New(Attribut As String, FeldTyp As TatukGIS.NDK.TGIS_FieldType, Width As Integer, _decimal As Integer)
        _attribut = Attribut
        _feldTyp = FeldTyp
        _width = Width
        _stellen = _decimal
    End Sub

    Public Property Attribut As String
        Get
            Return Me._attribut
        End Get
        Set(value As String)
            Me._attribut = value
        End Set
    End Property

    Public Property FeldTyp As TatukGIS.NDK.TGIS_FieldType
        Get
            Return Me._feldTyp
        End Get
        Set(value As TatukGIS.NDK.TGIS_FieldType)
            Me._feldTyp = value
        End Set
    End Property

    Public Property Width As Integer
        Get
            Return Me._width
        End Get
        Set(value As Integer)
            Me._width = value
        End Set
    End Property

    Public Property Stellen As Integer
        Get
            Return Me._stellen
        End Get
        Set(value As Integer)
            Me._stellen = value
        End Set
    End Property

    Public Property Bemerkung As String
        Get
            Return Me._bemerkung
        End Get
        Set(value As String)
            Me._bemerkung = value
        End Set
    End Property
End Class

Public Class LayerVerwaltung2
    Inherits LayerVerwaltung

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Writes one Layer element per LayerListe entry under a LayerVerwaltung root, using indented
    ''' output, to the file at Path.
    ''' </summary>
    Sub SaveAsXML(Path As String)
        ' The current culture name is saved, then the culture is switched before any CStr
        ' conversion runs. The outer Finally restores it, so a failed write doesn't leave the
        ' application on the changed culture.
        Dim t_Culture As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")
        Try
        Dim settings As New System.Xml.XmlWriterSettings
        Dim xmlDS As String = ""
        xmlDS = Path

        settings.Indent = True

        Dim writer As System.Xml.XmlWriter
        writer = System.Xml.XmlWriter.Create(xmlDS, settings)
        Try
        writer.WriteStartDocument()
        writer.WriteStartElement("LayerVerwaltung")

        For Each kvp As KeyValuePair(Of String, Layer) In Me.LayerListe
            writer.WriteStartElement("Layer")
            writer.WriteElementString("LayerName", kvp.Value.LayerName)
            writer.WriteElementString("LayerDateiName", kvp.Value.LayerDateiname)
            ' Objektart is stored twice: once as its integer value and once as the enum member
            ' name.
            writer.WriteElementString("Objektart", CStr(CInt(kvp.Value.Objektart)))
            writer.WriteElementString("ObjektartName", kvp.Value.Objektart.ToString)
            writer.WriteElementString("ZeigeTabelle", CStr(kvp.Value.ZeigeTabelle))
            writer.WriteElementString("VerwendeInBerechnung", CStr(kvp.Value.VerwendeInBerechnung))
            writer.WriteElementString("AnzahlObjekte", CStr(kvp.Value.AnzahlObjekte))
            writer.WriteElementString("AnzahlKoordinaten", CStr(kvp.Value.AnzahlKoordinaten))
            writer.WriteElementString("Farbpalette", kvp.Value.Farbpalette)
            writer.WriteElementString("Kommentar", kvp.Value.Kommentar)
            writer.WriteElementString("WeissTransparent", CStr(kvp.Value.WeissIstTransparent))
            writer.WriteElementString("LayerTyp", CStr(CInt(kvp.Value.TatukLayerType)))
            writer.WriteElementString("Print_Fields", Funktionen.ListToString(kvp.Value.Print_Field_Names))
            ' Each field mapping becomes a FeldZuordnung element. FeldKey holds the dictionary
            ' key, which is separate from Feldname.
            For Each kvp_load As KeyValuePair(Of String, dBFeld) In kvp.Value.FeldZuordnung
                writer.WriteStartElement("FeldZuordnung")
                writer.WriteElementString("Feldname", kvp_load.Value.Feldname)
                writer.WriteElementString("FeldIndex", CStr(kvp_load.Value.Index))
                writer.WriteElementString("FeldKey", kvp_load.Key)
                writer.WriteEndElement()
            Next
            writer.WriteStartElement("Query_List")
            For Each _query As String In kvp.Value.QueryList
                writer.WriteElementString("Query", _query)
            Next
            ' Closes Query_List first and then the Layer element. The closes must mirror the
            ' opens, or the nesting breaks.
            writer.WriteEndElement()
            writer.WriteEndElement()
        Next
        writer.WriteEndElement()

        writer.WriteEndDocument()
        Finally
            ' Close runs even if a write throws, releasing the file before the outer Finally
            ' restores the culture.
            writer.Close()
        End Try
        Finally
            My.Application.ChangeCulture(t_Culture)
        End Try
    End Sub

    ''' <summary>
    ''' Works in two passes: keys are gathered first and removed afterwards, so LayerListe is not
    ''' changed while For Each enumerates it.
    ''' </summary>
    Sub RemoveDeletedLayers()
        Dim deleteList As New List(Of String)
        For Each kvp As KeyValuePair(Of String, Layer) In LayerV.LayerListe
            ' A layer counts as deleted when the viewer's Get returns Nothing for its key.
            If CType(Form1.GIS, TatukGIS.NDK.TGIS_Viewer).Get(kvp.Key) Is Nothing Then
                deleteList.Add(kvp.Key)
            End If
        Next
        For Each key As String In deleteList
            LayerV.LayerListe.Remove(key)
        Next
    End Sub
End Class
