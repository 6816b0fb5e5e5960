' Holds a dictionary of Layer objects keyed by layer name, fills it from an XML file and answers
' lookups over it. LoadXML walks the document with an XPathNavigator and builds one Layer per
' Layer element, including its field mappings, print field names and query strings. LoadXML_alt
' reads a similar layout with a forward-only XmlReader. Both loaders clear the dictionary before
' filling it, so they must run before the query methods return anything. The query methods filter
' LayerListe by Objektart and by the VerwendeInBerechnung flag.
Imports System.Xml
Imports System.Xml.XPath

Imports System.Xml.Serialization


Imports System.IO

Public Class LayerVerwaltung

    ''' <summary>
    ''' Keyed by LayerName; Dictionary.Add throws on a repeated name, so two layers with the same
    ''' name stop a load partway through.
    ''' </summary>
    Public LayerListe As New Dictionary(Of String, Layer)

    ''' <summary>
    ''' Shared, so every LayerVerwaltung instance uses the same field assignment object.
    ''' </summary>
    Public Shared dBFelder As New dBFelderZuordnung

    <Obsolete()>
    Public Sub LoadXML_alt(ByVal Path As String)
        Dim reader As XmlReader

        Dim xmlFile As String
        xmlFile = ""
        xmlFile = Path

        ' If the file does not exist, the current LayerListe is left untouched.
        If File.Exists(xmlFile) Then
            reader = XmlReader.Create(xmlFile)
            If reader Is Nothing Then
                Exit Sub
            Else
                LayerListe.Clear()
            End If

            Dim aktLayer As New Layer
            Dim aktdBFeldZuordnung As New dBFeld

            Dim aktKey As String
            aktKey = ""

            Try
            Do While (reader.Read())

                ' Leaf values are read with ReadElementContentAs..., which consumes the element's
                ' end tag. Only the container end tags Layer and FeldZuordnung reach the
                ' EndElement branch.
                Select Case reader.NodeType

                    Case XmlNodeType.Element
                        Select Case reader.Name
                            Case "Layer"
                                aktLayer = New Layer
                            Case "LayerName"
                                aktLayer.LayerName = reader.ReadElementContentAsString
                            Case "LayerDateiName"
                                aktLayer.LayerDateiname = reader.ReadElementContentAsString
                            Case "Objektart"
                                aktLayer.Objektart = reader.ReadElementContentAsInt

                            Case "ZeigeTabelle"
                                aktLayer.ZeigeTabelle = reader.ReadElementContentAsString
                            Case "VerwendeInBerechnung"
                                aktLayer.VerwendeInBerechnung = reader.ReadElementContentAsString
                            Case "AnzahlObjekte"
                                aktLayer.AnzahlObjekte = reader.ReadElementContentAsString
                            Case "AnzahlKoordinaten"
                                aktLayer.AnzahlKoordinaten = reader.ReadElementContentAsString
                            Case "Farbpalette"
                                ' An empty Farbpalette element keeps the layer's existing palette
                                ' value.
                                If Not reader.IsEmptyElement Then
                                    aktLayer.Farbpalette = reader.ReadElementContentAsString
                                End If

                            Case "FeldZuordnung"
                                aktdBFeldZuordnung = New dBFeld
                            Case "Feldname"
                                aktdBFeldZuordnung.Feldname = reader.ReadElementContentAsString
                            Case "FeldIndex"
                                aktdBFeldZuordnung.Index = reader.ReadElementContentAsString
                            Case "FeldKey"
                                aktKey = reader.ReadElementContentAsString
                        End Select
                    ' Objects are committed on closing tags: a mapping goes into the current layer
                    ' under the last FeldKey read, and the layer goes into LayerListe under its
                    ' name.
                    Case XmlNodeType.EndElement
                        If reader.Name = "Layer" Then
                            LayerListe.Add(aktLayer.LayerName, aktLayer)
                        End If
                        If reader.Name = "FeldZuordnung" Then
                            aktLayer.FeldZuordnung.Add(aktKey, aktdBFeldZuordnung)
                        End If
                End Select

            Loop

            Finally
                ' Runs even when parsing or Add throws, so the file handle is released.
                reader.Close()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds LayerListe from the file by stepping the navigator down into each Layer element and
    ''' back up again. Every branch must leave the navigator on the same sibling level it entered
    ''' on, or the following MoveToNext walks the wrong level.
    ''' </summary>
    Public Sub LoadXML(ByVal Path As String)

        ' The current culture name is saved so that the Finally block, and the early exit below,
        ' can restore it after the temporary switch.
        Dim CultureAktuell As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")
        Try

        ' A missing file leaves the previously loaded layers in place.
        If Not File.Exists(Path) Then
            My.Application.ChangeCulture(CultureAktuell)
            Exit Sub

        End If

        LayerListe.Clear()

        Dim aktLayer As New Layer

        Dim aktdBFeldZuordnung As New dBFeld

        Dim aktKey As String
        aktKey = ""


        Dim xmlPadDoc As XPathDocument = New XPathDocument(Path)

        Dim xmlPadDocNav As XPathNavigator = xmlPadDoc.CreateNavigator()
        Dim xmlPadDocNodesIter As XPathNodeIterator

        xmlPadDocNav.MoveToRoot()

        ' Only a document element named LayerVerwaltung is processed; any other root gives an
        ' empty LayerListe.
        xmlPadDocNodesIter = xmlPadDocNav.Select("LayerVerwaltung")

        Dim Node As XPathNavigator

        While xmlPadDocNodesIter.MoveNext()

            ' A clone is moved so that the iterator's own position is not disturbed.
            Node = xmlPadDocNodesIter.Current().Clone()
            Node.MoveToFirstChild()

            ' Visits each child of LayerVerwaltung; children other than Layer fall into Case Else
            ' and are skipped.
            Do
                Select Case Node.Name
                    Case "Layer"
                        aktLayer = New Layer
                        Node.MoveToFirstChild()
                        Do
                            Select Case Node.Name
                                Case "LayerName"
                                    aktLayer.LayerName = Node.Value
                                Case "LayerDateiName"
                                    aktLayer.LayerDateiname = Node.Value

                                Case "Objektart"
                                    ' ValueAsInt throws if the text is not an integer, which
                                    ' aborts the whole load.
                                    aktLayer.Objektart = Node.ValueAsInt
                                Case "ZeigeTabelle"
                                    aktLayer.ZeigeTabelle = Node.Value
                                Case "VerwendeInBerechnung"
                                    aktLayer.VerwendeInBerechnung = Node.Value
                                Case "AnzahlObjekte"
                                    aktLayer.AnzahlObjekte = Node.Value
                                Case "AnzahlKoordinaten"
                                    aktLayer.AnzahlKoordinaten = Node.Value
                                Case "Farbpalette"
                                    If Not Node.Value Is Nothing Then
                                        aktLayer.Farbpalette = Node.Value
                                    End If
                                Case "Kommentar"
                                    aktLayer.Kommentar = Node.Value

                                Case "WeissTransparent"
                                    aktLayer.WeissIstTransparent = Node.Value

                                Case "LayerTyp"
                                    ' The element text is converted into the TatukLayerTypes enum.
                                    aktLayer.TatukLayerType = CType(Node.Value, TatukLayerTypes)

                                Case "Print_Fields"
                                    ' An empty element keeps the layer's existing list. Otherwise
                                    ' the list is replaced, for example "Name;Hoehe" becomes two
                                    ' entries, and "A;B;" yields a third, empty entry.
                                    If Node.Value <> "" Then

                                        Dim _array() As String = Node.Value.Split(";")

                                        aktLayer.Print_Field_Names.Clear()

                                        aktLayer.Print_Field_Names.AddRange(_array)

                                    End If


                                ' aktKey is not reset between mappings, so a mapping without
                                ' FeldKey reuses the previous key. Add would then throw on the
                                ' duplicate key.
                                Case "FeldZuordnung"
                                    aktdBFeldZuordnung = New dBFeld
                                    Node.MoveToFirstChild()
                                    Do
                                        Select Case Node.Name
                                            Case "Feldname"
                                                aktdBFeldZuordnung.Feldname = Node.Value
                                            Case "FeldIndex"
                                                aktdBFeldZuordnung.Index = Node.Value
                                            Case "FeldKey"
                                                aktKey = Node.Value
                                        End Select
                                    Loop While Node.MoveToNext()

                                    aktLayer.FeldZuordnung.Add(aktKey, aktdBFeldZuordnung)

                                    ' Returns to the FeldZuordnung element so the outer loop
                                    ' continues among the layer's children.
                                    Node.MoveToParent()
                                Case "Query_List"

                                    ' If Query_List has no children, this move fails and Node
                                    ' stays on Query_List itself.
                                    Node.MoveToFirstChild()

                                    Do
                                        Select Case Node.Name
                                            Case "Query"
                                                aktLayer.QueryList.Add(Node.Value)
                                        End Select
                                    Loop While Node.MoveToNext()

                                    ' Moves up only when at least one query was read. With an
                                    ' empty Query_List the navigator never went down, so moving up
                                    ' would leave the layer level.
                                    If aktLayer.QueryList.Count > 0 Then
                                        Node.MoveToParent()
                                    End If


                            End Select
                        Loop While Node.MoveToNext()
                        Node.MoveToParent()
                        ' A duplicate layer name throws here. Layers added before that point stay
                        ' in LayerListe, and the culture is still restored by Finally.
                        LayerListe.Add(aktLayer.LayerName, aktLayer)
                    Case Else

                End Select
            Loop While Node.MoveToNext()
        End While

        Finally
            My.Application.ChangeCulture(CultureAktuell)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the Layer objects themselves, not their names, for every layer of kind Gelände, in
    ''' dictionary order.
    ''' </summary>
    Public Function GetGeländeDateien() As List(Of Layer)

        Dim l As New List(Of Layer)

        For Each dict As KeyValuePair(Of String, Layer) In LayerListe

            If dict.Value.Objektart = Objektarten.Gelände Then
                l.Add(dict.Value)
            End If

        Next


        Return l

    End Function

    ''' <summary>
    ''' With NurBerechnungsLayer set, a layer must match the kind and also be flagged
    ''' VerwendeInBerechnung. Without it, the kind alone decides.
    ''' </summary>
    Public Function GetListofLayer(ByVal ObjektArt As Objektarten, Optional ByVal NurBerechnungsLayer As Boolean = False) As List(Of String)
        Dim l As New List(Of String)

        For Each s As KeyValuePair(Of String, Layer) In LayerListe

            If NurBerechnungsLayer Then
                If s.Value.Objektart = ObjektArt And s.Value.VerwendeInBerechnung Then
                    l.Add(s.Value.LayerName)
                End If
            Else
                If s.Value.Objektart = ObjektArt Then
                    l.Add(s.Value.LayerName)
                End If
            End If

        Next

        Return l
    End Function

    ''' <summary>
    ''' As the default property, instance("name") returns that layer's Objektart. An unknown name
    ''' gives Nicht_Zugewiesen instead of throwing, but Nothing makes ContainsKey throw.
    ''' </summary>
    Default Public ReadOnly Property GetLayerType(ByVal LayerName As String) As Objektarten
        Get
            If LayerListe.ContainsKey(LayerName) Then
                Return LayerListe(LayerName).Objektart
            Else
                Return Objektarten.Nicht_Zugewiesen
            End If
        End Get
    End Property

    Public Function GetListofQuellenLayer(ByVal NurBerechnungsLayer As Boolean) As List(Of String)
        Dim l As New List(Of String)

        ' Used as a set of source kinds; only the keys matter. The keys are boxed enum values,
        ' which compare equal to the boxed Objektart in ContainsKey.
        Dim LayerDic As New Hashtable

        LayerDic.Add(Objektarten.Punktquelle, Objektarten.Punktquelle)
        LayerDic.Add(Objektarten.Linienquelle, Objektarten.Linienquelle)
        LayerDic.Add(Objektarten.Flächenquelle, Objektarten.Flächenquelle)

        LayerDic.Add(Objektarten.SenkrechteFlächenquelle, Objektarten.SenkrechteFlächenquelle)

        LayerDic.Add(Objektarten.Strasse, Objektarten.Strasse)
        LayerDic.Add(Objektarten.Schiene, Objektarten.Schiene)
        LayerDic.Add(Objektarten.Schall_03_2012, Objektarten.Schall_03_2012)


        LayerDic.Add(Objektarten.Parkplatz, Objektarten.Parkplatz)


        ' For example, a Strasse layer with VerwendeInBerechnung False is listed only when
        ' NurBerechnungsLayer is False.
        For Each s As KeyValuePair(Of String, Layer) In LayerListe
            If LayerDic.ContainsKey(s.Value.Objektart) Then
                If NurBerechnungsLayer Then
                    If s.Value.VerwendeInBerechnung Then
                        l.Add(s.Value.LayerName)
                    End If
                Else
                    l.Add(s.Value.LayerName)
                End If
            End If
        Next

        Return l
    End Function

    ''' <summary>
    ''' Lists all flagged layers, whatever their Objektart.
    ''' </summary>
    Public Function GetListOfCalculationLayer() As List(Of String)
        Dim l As New List(Of String)

        For Each s As KeyValuePair(Of String, Layer) In LayerListe

            If s.Value.VerwendeInBerechnung Then
                l.Add(s.Value.LayerName)
            End If

        Next

        Return l
    End Function

    Public ReadOnly Property Is_Valid_Quellen_Layer(ByVal LayerName As String) As Boolean
        Get
            ' Checked first because Dictionary.ContainsKey throws on Nothing.
            If IsNothing(LayerName) Then
                Return False
            End If

            If LayerListe.ContainsKey(LayerName) Then

                ' The decision is left to the layer's own Get_ist_QuellenLayer rather than the
                ' kind set built in GetListofQuellenLayer.
                If LayerListe(LayerName).Get_ist_QuellenLayer Then
                    Return True
                End If

            End If

            Return False

        End Get
    End Property

End Class
