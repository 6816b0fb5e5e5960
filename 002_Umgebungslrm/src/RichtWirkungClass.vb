' Keeps a list of directivity entries and stores it as XML; each entry has a comment, a UID and
' twelve sector corrections. RWirkungListe owns the bound list: LoadXML clears and refills it from
' a file, SaveAsXML writes it back, and FindRichtwirkungByID looks an entry up by UID. RWirkung
' keeps its twelve values in one array, reached by index through Sektor while parsing and through
' the named properties D30 to D360 for binding. Both file methods switch the application to the
' invariant culture while they run, then restore the previous culture.
Imports System.Xml
Imports System.Xml.XPath

''' <summary>
''' Datenbank der Richtwirkungen: je Eintrag zwölf Korrekturwerte in dB für die 30°-Sektoren
''' 0°-30° (D30) bis 330°-360° (D360).
''' </summary>
Public Class RichtWirkungClass

    Public Class RWirkungListe
        Public RWirkungBL As New SortableSearchableBindingList(Of RWirkung)

        ''' <summary>
        ''' Appends to the end of the bound list and does not reject a duplicate UID.
        ''' </summary>
        Public Sub AddSpektrum(ByVal _rwirkung As RWirkung)
            RWirkungBL.Add(_rwirkung)
        End Sub

        ''' <summary>
        ''' Erste Richtwirkung mit der UID, oder Nothing.
        ''' </summary>
        Public Function FindRichtwirkungByID(ByVal RW_ID As String) As RWirkung
            ' In VB string comparison Nothing equals "", so Nothing also returns Nothing here.
            ' Only the argument is trimmed; stored UIDs are compared exactly and case-sensitively.
            If RW_ID = "" Then Return Nothing
            RW_ID = RW_ID.Trim
            For i As Integer = 0 To RWirkungBL.Count - 1
                If RWirkungBL.Item(i).UID = RW_ID Then Return RWirkungBL.Item(i)
            Next
            Return Nothing
        End Function

        Public Sub SaveAsXML(ByVal Pfad As String)
            Dim aktCul As String = My.Application.Culture.Name
            ' ChangeCulture("") selects the invariant culture, so ToSeparatedString writes 1.5
            ' rather than 1,5, which matches what Val in LoadXML reads.
            My.Application.ChangeCulture("")

            Dim writeSettings As New XmlWriterSettings
            writeSettings.Indent = True
            ' XmlWriter.Create replaces any existing file at Pfad.
            Dim write As XmlWriter = XmlWriter.Create(Pfad, writeSettings)
            write.WriteStartDocument()
            write.WriteStartElement("RWirkungDB")
            For Each RW As RWirkung In RWirkungBL
                write.WriteStartElement("RWirkung")
                write.WriteElementString("Komment", RW.Kommentar)
                write.WriteElementString("D_30-360", RW.ToSeparatedString)
                write.WriteElementString("UID", RW.UID)
                write.WriteEndElement()
            Next
            write.WriteEndElement()
            write.WriteEndDocument()
            ' Close flushes the writer; until then the file on disk may be incomplete.
            write.Close()
            My.Application.ChangeCulture(aktCul)
        End Sub

        ''' <summary>
        ''' Ersetzt die Liste durch den Inhalt der Datei; fehlt die Datei, bleibt die Liste.
        ''' </summary>
        Public Sub LoadXML(ByVal Pfad As String)
            If System.IO.File.Exists(Pfad) = False Then Exit Sub

            Dim aktCul As String = My.Application.Culture.Name
            My.Application.ChangeCulture("")

            ' The list is cleared before the file is parsed, so a parse error leaves it empty.
            RWirkungBL.Clear()
            Dim readSettings As New XmlReaderSettings
            readSettings.DtdProcessing = DtdProcessing.Prohibit
            ' DTDs are refused and no external resources are resolved, so a file with a DOCTYPE
            ' throws instead of loading.
            readSettings.XmlResolver = Nothing
            Dim doc1 As XPathDocument
            Using reader As XmlReader = XmlReader.Create(Pfad, readSettings)
                doc1 = New XPathDocument(reader)
            End Using
            ' Only RWirkung elements directly under a root element named RWirkungDB are read; any
            ' other layout yields an empty list.
            Dim nodes As XPathNodeIterator = doc1.CreateNavigator.Select("RWirkungDB/RWirkung")
            While nodes.MoveNext()
                ' The clone is moved through the children, so the iterator's own position is not
                ' disturbed.
                Dim nav2 As XPathNavigator = nodes.Current.Clone
                ' The new entry starts with a fresh GUID, which stays if the element has no UID
                ' child; sectors missing from the file stay 0.
                Dim RW As New RWirkung
                If nav2.MoveToFirstChild() Then
                    Do
                        ' Unknown child elements are ignored, and a repeated child overwrites the
                        ' earlier value.
                        Select Case nav2.Name
                            Case "Komment"
                                RW.Kommentar = nav2.Value
                            Case "D_30-360"
                                Dim Werte() As String = nav2.Value.Split(";"c)
                                ' At most twelve fields are read. For example, "3;-2;0" fills
                                ' sectors 0 to 2 and leaves the rest 0, and fields beyond the
                                ' twelfth are dropped. Val reads the leading number, so "x" gives
                                ' 0 and "1.5dB" gives 1.5.
                                For i As Integer = 0 To Math.Min(Werte.Length, 12) - 1
                                    RW.Sektor(i) = Val(Werte(i))
                                Next
                            Case "UID"
                                RW.UID = nav2.Value
                        End Select
                    Loop While nav2.MoveToNext()
                End If
                ' Each RWirkung element becomes one list item, even one with no children.
                RWirkungBL.Add(RW)
            End While

            My.Application.ChangeCulture(aktCul)
        End Sub
    End Class

    Public Class RWirkung
        Private _Kommentar As String
        Private _uID As String
        ''' <summary>
        ''' The array has indices 0 to 11, where index i covers 30*i to 30*(i+1) degrees; for
        ''' example, index 3 is 90° to 120° (D120).
        ''' </summary>
        Private _d(11) As Double

        Sub New()
            _uID = System.Guid.NewGuid().ToString()
        End Sub

        Sub New(ByVal _Komment As String, ByVal UID As String, ByVal _30 As Double, ByVal _60 As Double, ByVal _90 As Double, ByVal _120 As Double,
                ByVal _150 As Double, ByVal _180 As Double, ByVal _210 As Double, ByVal _240 As Double, ByVal _270 As Double, ByVal _300 As Double,
                ByVal _330 As Double, ByVal _360 As Double)
            _Kommentar = _Komment
            _uID = UID
            ' The arguments go into the array in order, so _30 lands at index 0 and _360 at index
            ' 11.
            _d = New Double() {_30, _60, _90, _120, _150, _180, _210, _240, _270, _300, _330, _360}
        End Sub

        Public Shared Function CreateNewSpektrum() As RWirkung
            Dim RW As New RWirkung
            ' New() leaves Kommentar Nothing, while this factory sets it to a single space.
            RW.Kommentar = " "
            Return RW
        End Function

        ''' <summary>
        ''' Die zwölf Sektorwerte, getrennt durch ";", so wie der Rechenkern "D_30-360" liest.
        ''' </summary>
        Public Function ToSeparatedString() As String
            ' Each value is formatted with the current culture, which is why SaveAsXML switches to
            ' the invariant culture first. An all-zero entry gives twelve zeros joined by
            ' semicolons.
            Return String.Join(";", Array.ConvertAll(_d, Function(d) d.ToString))
        End Function

        ''' <summary>
        ''' Gives index access for parsing; an index outside 0 to 11 throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Friend Property Sektor(ByVal i As Integer) As Double
            Get
                Return _d(i)
            End Get
            Set(ByVal value As Double)
                _d(i) = value
            End Set
        End Property

        Public Property Kommentar() As String
            Get
                Return _Kommentar
            End Get
            Set(ByVal value As String)
                _Kommentar = value
            End Set
        End Property
        ''' <summary>
        ''' The named properties map to fixed indices, D30 to _d(0) through D360 to _d(11), and
        ''' share one array with Sektor.
        ''' </summary>
        Public Property D30() As Double
            Get
                Return _d(0)
            End Get
            Set(ByVal value As Double)
                _d(0) = value
            End Set
        End Property
        Public Property D60() As Double
            Get
                Return _d(1)
            End Get
            Set(ByVal value As Double)
                _d(1) = value
            End Set
        End Property
        Public Property D90() As Double
            Get
                Return _d(2)
            End Get
            Set(ByVal value As Double)
                _d(2) = value
            End Set
        End Property
        Public Property D120() As Double
            Get
                Return _d(3)
            End Get
            Set(ByVal value As Double)
                _d(3) = value
            End Set
        End Property
        Public Property D150() As Double
            Get
                Return _d(4)
            End Get
            Set(ByVal value As Double)
                _d(4) = value
            End Set
        End Property
        Public Property D180() As Double
            Get
                Return _d(5)
            End Get
            Set(ByVal value As Double)
                _d(5) = value
            End Set
        End Property
        Public Property D210() As Double
            Get
                Return _d(6)
            End Get
            Set(ByVal value As Double)
                _d(6) = value
            End Set
        End Property
        Public Property D240() As Double
            Get
                Return _d(7)
            End Get
            Set(ByVal value As Double)
                _d(7) = value
            End Set
        End Property
        Public Property D270() As Double
            Get
                Return _d(8)
            End Get
            Set(ByVal value As Double)
                _d(8) = value
            End Set
        End Property
        Public Property D300() As Double
            Get
                Return _d(9)
            End Get
            Set(ByVal value As Double)
                _d(9) = value
            End Set
        End Property
        Public Property D330() As Double
            Get
                Return _d(10)
            End Get
            Set(ByVal value As Double)
                _d(10) = value
            End Set
        End Property
        Public Property D360() As Double
            Get
                Return _d(11)
            End Get
            Set(ByVal value As Double)
                _d(11) = value
            End Set
        End Property
        ''' <summary>
        ''' The setter does not check uniqueness; with duplicates, FindRichtwirkungByID returns the
        ''' first in list order.
        ''' </summary>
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
