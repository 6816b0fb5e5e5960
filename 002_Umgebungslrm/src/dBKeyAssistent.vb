' Keeps, for each Objektarten value except 0, a table from its keys to the database field names
' assigned to them, and writes that table out as XML. The key set per type is fixed at
' construction from Key.GetKeysByObjektart, skipping "<-" entries. Add and the delete methods only
' touch existing keys, and FindKey looks up a field name to find its key.
Imports System.Collections.Generic

Public Class dBKeyAssistent

    Public Class Zuordnung
        ''' <summary>
        ''' Each key maps to its field names; a list may hold duplicates because Add does not check.
        ''' </summary>
        Friend Keys As Dictionary(Of String, List(Of String))

        Public Sub New(ByVal ObjArt As Objektarten)
            ' Key here is the outer class's shared dBFelderZuordnung; a key repeated in the
            ' returned array makes Dictionary.Add throw.
            Dim _KeyProp As String() = Key.GetKeysByObjektart(ObjArt)
            Keys = New Dictionary(Of String, List(Of String))
            For Each Item As String In _KeyProp
                If Item = "<-" Then
                    Continue For
                Else
                    Keys.Add(Item, New List(Of String))
                End If
            Next
        End Sub


    End Class

    Private _objektartenListe As Dictionary(Of Objektarten, Zuordnung)
    ''' <summary>
    ''' Shared by all instances and also used by the nested Zuordnung constructor.
    ''' </summary>
    Private Shared Key As New dBFelderZuordnung

    Public Sub New()
        _objektartenListe = New Dictionary(Of Objektarten, Zuordnung)
        For Each Art As String In System.Enum.GetNames(GetType(Objektarten))
            Dim i As Integer = CType(System.Enum.Parse(GetType(Objektarten), Art), Integer)
            If i = 0 Then
            Else
                ' The enum member with value 0 gets no entry, so passing it to Add, the delete
                ' methods or FindKey throws KeyNotFoundException.
                _objektartenListe.Add(CType(i, Objektarten), New Zuordnung(CType(i, Objektarten)))

            End If
        Next

    End Sub

    Public Property ObjektartenListe As Dictionary(Of Objektarten, Zuordnung)
        Get
            Return _objektartenListe
        End Get
        Set(ByVal value As Dictionary(Of Objektarten, Zuordnung))
            _objektartenListe = value
        End Set
    End Property

    ''' <summary>
    ''' A key that is not already present is silently ignored rather than created.
    ''' </summary>
    Public Sub Add(ByVal ObjArt As Objektarten, ByVal Key As String, ByVal dBFeldName As String)
        If ObjektartenListe(ObjArt).Keys.ContainsKey(Key) Then
            ObjektartenListe(ObjArt).Keys(Key).Add(dBFeldName)

        End If
    End Sub

    Public Sub Delete_AlldB_FeldNames(ByVal ObjArt As Objektarten, ByVal Key As String)
        If ObjektartenListe(ObjArt).Keys.ContainsKey(Key) Then
            ObjektartenListe(ObjArt).Keys(Key).Clear()

        End If
    End Sub

    Public Sub Delete_dBFeldname(ByVal ObjArt As Objektarten, ByVal Key As String, ByVal dBFeldName As String)
        If ObjektartenListe(ObjArt).Keys.ContainsKey(Key) Then
            ' List.Remove drops only the first matching occurrence.
            ObjektartenListe(ObjArt).Keys(Key).Remove(dBFeldName)

        End If
    End Sub

    ''' <summary>
    ''' Returns the first key, in GetKeysByObjektart order, whose list contains the field name, or
    ''' "" if none does.
    ''' </summary>
    Public Function FindKey(ByVal Objart As Objektarten, ByVal dBFeldName As String) As String
        FindKey = ""
        For Each _key As String In Key.GetKeysByObjektart(Objart)
            If _key = "<-" Then Continue For
            Dim _dbfelder As List(Of String) = _objektartenListe(Objart).Keys(_key)
            For Each dbfeld As String In _dbfelder
                If dBFeldName = dbfeld Then
                    Return _key
                End If
            Next
        Next

    End Function

    Public Sub LoadXML(ByVal Path As String)

    End Sub

    Public Sub SaveXML(ByVal Path As String)

        Dim settings As New Xml.XmlWriterSettings

        Dim FileName As String = ""


        FileName = Path
        settings.Indent = True
        Dim writer As Xml.XmlWriter = Xml.XmlWriter.Create(FileName, settings)

        writer.WriteStartDocument()
        writer.WriteStartElement("KeyVerwaltung")

        For Each Art As String In System.Enum.GetNames(GetType(Objektarten))
            Dim i As Integer = CType(System.Enum.Parse(GetType(Objektarten), Art), Integer)
            If i = 0 Then Continue For

            writer.WriteStartElement(Art)

            For Each Item As KeyValuePair(Of String, List(Of String)) In _objektartenListe(CType(i, Objektarten)).Keys

                ' An empty key is skipped because it could not serve as an XML element name.
                If Item.Key = "" Then Continue For


                Dim s As String = ""
                ' Every value is followed by a semicolon, so ["A","B"] becomes "A;B;" and an empty
                ' list writes an empty element.
                For Each SpecItem As String In Item.Value
                    s = s + SpecItem + ";"
                Next

                writer.WriteElementString(Item.Key, s)
            Next

            writer.WriteEndElement()
        Next

        writer.WriteEndDocument()
        writer.Close()

    End Sub
End Class
