' Holds a database of sound-insulation spectra: RSpektrenListe keeps the editable RSpektrum
' records in a sortable binding list and moves them to and from an XML file, while each RSpektrum
' carries a comment, eight octave-band values from 63 to 8000 Hz, a single-number value,
' measurement conditions and a UID. Editing is meant to be bracketed by Init_Undo, then
' Undo_Spektren or Del_Undo. Saving and loading both switch the thread culture to the invariant
' one and back, so numbers keep the same text form whatever the user's culture. Lookups go by UID,
' either by a linear search or through Hashlist after InitHashList.
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Datenbank der Schalldämm-Spektren (R-Spektren), Gegenstück zu SpekternClass.
''' </summary>
Public Class RSpekternClass

    Public Class RSpektrenListe
        Public RSpektrenBL As New SortableSearchableBindingList(Of RSpektrum)
        ''' <summary>
        ''' Snapshot taken by Init_Undo; Nothing means there is nothing to undo, so Undo_Spektren
        ''' then leaves the list untouched.
        ''' </summary>
        Private Undolist As List(Of RSpektrum)
        ''' <summary>
        ''' UID to index in RSpektrenBL, valid only right after InitHashList; adding, removing or
        ''' sorting entries makes the stored indices stale.
        ''' </summary>
        Public Hashlist As New Hashtable

        Public Sub AddSpektrum(ByVal _spektrum As RSpektrum)
            RSpektrenBL.Add(_spektrum)
        End Sub

        Public Sub Init_Undo()
            ' Each entry is copied field by field through the constructor that takes a UID, so the
            ' copies keep their identity, and later edits to the list objects do not reach the
            ' snapshot.
            Undolist = New List(Of RSpektrum)
            For Each Spek As RSpektrum In RSpektrenBL
                Undolist.Add(New RSpektrum(Spek.Kommentar, Spek.UID, Spek.S63, Spek.S125, Spek.S250, Spek.S500, Spek.S1000, Spek.S2000, Spek.S4000, Spek.S8000, Spek.Ges, Spek.Messbedingungen))
            Next
        End Sub

        Public Sub Undo_Spektren()
            If Not IsNothing(Undolist) Then
                ' Undo refills the list with the snapshot objects themselves rather than copies of
                ' them.
                RSpektrenBL.Clear()
                For Each Spek As RSpektrum In Undolist
                    RSpektrenBL.Add(Spek)
                Next
            End If
        End Sub

        Public Sub Del_Undo()
            Undolist = Nothing
        End Sub

        Public Sub SaveAsXML(ByVal Pfad As String)
            'Sichern der gewählten Kultur
            Dim aktCul As String = My.Application.Culture.Name
            ' ChangeCulture("") installs a new invariant culture, so ToString below writes 12.5
            ' with a point even when the user's culture would write 12,5; LoadXML relies on this
            ' same format.
            My.Application.ChangeCulture("")

            Dim writeSettings As New XmlWriterSettings
            writeSettings.Indent = True
            Dim write As XmlWriter = XmlWriter.Create(Pfad, writeSettings)
            write.WriteStartDocument()
            write.WriteStartElement("RSpektrenDB")
            For Each Spektrum As RSpektrum In RSpektrenBL
                write.WriteStartElement("RSpektrum")
                write.WriteElementString("Komment", Spektrum.Kommentar)
                ' Doubles are written with plain ToString, so the file holds the same text as the
                ' user sees under the invariant culture, without fixed rounding.
                write.WriteElementString("S63", Spektrum.S63.ToString)
                write.WriteElementString("S125", Spektrum.S125.ToString)
                write.WriteElementString("S250", Spektrum.S250.ToString)
                write.WriteElementString("S500", Spektrum.S500.ToString)
                write.WriteElementString("S1000", Spektrum.S1000.ToString)
                write.WriteElementString("S2000", Spektrum.S2000.ToString)
                write.WriteElementString("S4000", Spektrum.S4000.ToString)
                write.WriteElementString("S8000", Spektrum.S8000.ToString)
                write.WriteElementString("Sum", Spektrum.Ges.ToString)
                write.WriteElementString("Messbedingungen", Spektrum.Messbedingungen)
                write.WriteElementString("UID", Spektrum.UID)
                write.WriteEndElement()
            Next
            write.WriteEndElement()
            write.WriteEndDocument()
            write.Close()
            ' The user's culture is restored only when every write step above succeeded.
            My.Application.ChangeCulture(aktCul)
        End Sub

        ''' <summary>
        ''' Ersetzt die Liste durch den Inhalt der Datei; fehlt die Datei, bleibt die Liste.
        ''' </summary>
        Public Sub LoadXML(ByVal Pfad As String)
            If System.IO.File.Exists(Pfad) = False Then Exit Sub

            Dim aktCul As String = My.Application.Culture.Name
            ' Must happen before the implicit string-to-Double conversions below, otherwise "12.5"
            ' would be read under the user's culture.
            My.Application.ChangeCulture("")

            ' The old entries are dropped before the file is parsed, so a file that fails to parse
            ' leaves the list empty.
            RSpektrenBL.Clear()
            Dim readSettings As New XmlReaderSettings
            ' A file that contains a DTD makes XmlReader.Create or the read throw instead of being
            ' processed, and no external resources are resolved.
            readSettings.DtdProcessing = DtdProcessing.Prohibit
            readSettings.XmlResolver = Nothing
            Dim doc1 As XPathDocument
            Using reader As XmlReader = XmlReader.Create(Pfad, readSettings)
                doc1 = New XPathDocument(reader)
            End Using
            ' Only RSpektrum elements directly under a root element named RSpektrenDB are read; a
            ' file with another root yields an empty list.
            Dim nodes As XPathNodeIterator = doc1.CreateNavigator.Select("RSpektrenDB/RSpektrum")
            While nodes.MoveNext()
                ' The clone walks the children, so moving it never moves the iterator's current
                ' node.
                Dim nav2 As XPathNavigator = nodes.Current.Clone
                ' The parameterless constructor gives each record a fresh GUID, which stays unless
                ' a UID element follows; missing band elements leave 0 and Kommentar stays
                ' Nothing.
                Dim tempSpektrum As New RSpektrum
                If nav2.MoveToFirstChild() Then
                    Do
                        Select Case nav2.Name
                            Case "Komment"
                                tempSpektrum.Kommentar = nav2.Value
                            Case "S63"
                                ' Option Strict is off, so the element text is converted to Double
                                ' implicitly; a non-numeric text such as "abc" throws and aborts
                                ' the whole load.
                                tempSpektrum.S63 = nav2.Value
                            Case "S125"
                                tempSpektrum.S125 = nav2.Value
                            Case "S250"
                                tempSpektrum.S250 = nav2.Value
                            Case "S500"
                                tempSpektrum.S500 = nav2.Value
                            Case "S1000"
                                tempSpektrum.S1000 = nav2.Value
                            Case "S2000"
                                tempSpektrum.S2000 = nav2.Value
                            Case "S4000"
                                tempSpektrum.S4000 = nav2.Value
                            Case "S8000"
                                tempSpektrum.S8000 = nav2.Value
                            Case "Sum"
                                tempSpektrum.Ges = nav2.Value
                            Case "Messbedingungen"
                                tempSpektrum.Messbedingungen = nav2.Value
                            Case "UID"
                                tempSpektrum.UID = nav2.Value
                        End Select
                    Loop While nav2.MoveToNext()
                End If
                ' Elements with unknown names were skipped, so the order of children in the file
                ' does not matter, and a childless RSpektrum still adds an all-zero record.
                RSpektrenBL.Add(tempSpektrum)
            End While

            ' Reached only when the whole file was read without an exception.
            My.Application.ChangeCulture(aktCul)
        End Sub

        ''' <summary>
        ''' Erstes Spektrum mit der UID, oder Nothing.
        ''' </summary>
        Public Function FindSpektrumByID(ByVal SP_ID As String) As RSpektrum
            If SP_ID = "" Then Return Nothing
            ' Only the searched ID is trimmed; stored UIDs are compared as they are, so " ab "
            ' finds "ab" but not the other way round.
            SP_ID = SP_ID.Trim
            For i As Integer = 0 To RSpektrenBL.Count - 1
                If RSpektrenBL.Item(i).UID = SP_ID Then Return RSpektrenBL.Item(i)
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Ordnet jeder UID ihre Position in RSpektrenBL zu.
        ''' </summary>
        Public Sub InitHashList()
            ' Cleared first so repeated calls rebuild the table from scratch; a duplicate or
            ' Nothing UID makes Hashtable.Add throw, leaving the table partly filled.
            Me.Hashlist.Clear()
            For i As Integer = 0 To RSpektrenBL.Count - 1
                ' Example: three spectra give the keys of items 0, 1 and 2 with those indices as
                ' values.
                Me.Hashlist.Add(RSpektrenBL.Item(i).UID, i)
            Next
        End Sub
    End Class

    Public Class RSpektrum
        Private _Kommentar As String
        Private _s63 As Double
        Private _s125 As Double
        Private _s250 As Double
        Private _s500 As Double
        Private _s1000 As Double
        Private _s2000 As Double
        Private _s4000 As Double
        Private _s8000 As Double
        Private _ges As Double
        Private _messbedingungen As String
        Private _uID As String

        ''' <summary>
        ''' A new GUID string makes the UID unique even when two records share every other value.
        ''' </summary>
        Sub New()
            _uID = System.Guid.NewGuid().ToString()
        End Sub

        Sub New(ByVal _Komment As String, ByVal _63 As Double, ByVal _125 As Double, ByVal _250 As Double, ByVal _500 As Double,
                ByVal _1000 As Double, ByVal _2000 As Double, ByVal _4000 As Double, ByVal _8000 As Double, ByVal _Summe As Double,
                ByVal Messbedingungen As String)
            ' Delegates to the full constructor with a freshly generated UID, so every record
            ' built this way gets a new identity.
            Me.New(_Komment, System.Guid.NewGuid().ToString(), _63, _125, _250, _500, _1000, _2000, _4000, _8000, _Summe, Messbedingungen)
        End Sub

        ''' <summary>
        ''' Takes the UID explicitly, which lets copies (Init_Undo) keep the identity of the
        ''' original.
        ''' </summary>
        Sub New(ByVal _Komment As String, ByVal UID As String, ByVal _63 As Double, ByVal _125 As Double, ByVal _250 As Double, ByVal _500 As Double,
                ByVal _1000 As Double, ByVal _2000 As Double, ByVal _4000 As Double, ByVal _8000 As Double, ByVal _Summe As Double,
                ByVal Messbedingungen As String)
            _Kommentar = _Komment
            _uID = UID
            _s63 = _63
            _s125 = _125
            _s250 = _250
            _s500 = _500
            _s1000 = _1000
            _s2000 = _2000
            _s4000 = _4000
            _s8000 = _8000
            _ges = _Summe
            _messbedingungen = Messbedingungen
        End Sub

        Public Shared Function CreateNewSpektrum() As RSpektrum
            ' A blank record with all values 0, empty measurement conditions and a new GUID.
            Return New RSpektrum(" ", 0, 0, 0, 0, 0, 0, 0, 0, 0, "")
        End Function

        Public Property Kommentar() As String
            Get
                Return _Kommentar
            End Get
            Set(ByVal value As String)
                _Kommentar = value
            End Set
        End Property
        Public Property S63() As Double
            Get
                Return _s63
            End Get
            Set(ByVal value As Double)
                _s63 = value
            End Set
        End Property
        Public Property S125() As Double
            Get
                Return _s125
            End Get
            Set(ByVal value As Double)
                _s125 = value
            End Set
        End Property
        Public Property S250() As Double
            Get
                Return _s250
            End Get
            Set(ByVal value As Double)
                _s250 = value
            End Set
        End Property
        Public Property S500() As Double
            Get
                Return _s500
            End Get
            Set(ByVal value As Double)
                _s500 = value
            End Set
        End Property
        Public Property S1000() As Double
            Get
                Return _s1000
            End Get
            Set(ByVal value As Double)
                _s1000 = value
            End Set
        End Property
        Public Property S2000() As Double
            Get
                Return _s2000
            End Get
            Set(ByVal value As Double)
                _s2000 = value
            End Set
        End Property
        Public Property S4000() As Double
            Get
                Return _s4000
            End Get
            Set(ByVal value As Double)
                _s4000 = value
            End Set
        End Property
        Public Property S8000() As Double
            Get
                Return _s8000
            End Get
            Set(ByVal value As Double)
                _s8000 = value
            End Set
        End Property
        ''' <summary>
        ''' Einzahlwert (Spalte "Sum."), wie eingegeben oder importiert.
        ''' </summary>
        Public Property Ges() As Double
            Get
                Return _ges
            End Get
            Set(ByVal value As Double)
                _ges = value
            End Set
        End Property
        Public Property Messbedingungen() As String
            Get
                Return _messbedingungen
            End Get
            Set(ByVal value As String)
                _messbedingungen = value
            End Set
        End Property
        Public Property UID() As String
            Get
                Return _uID
            End Get
            Set(ByVal value As String)
                _uID = value
            End Set
        End Property
    End Class

End Class
