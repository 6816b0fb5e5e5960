' Keeps a bindable list of sound spectra, each with eight band levels from 63 to 8000 Hz, and
' provides decibel summation, a derived level Lw, XML persistence, a one-step undo snapshot and
' lookups by UID text. SpektrenListe owns the list in SpektrenBL, and Spektrum holds the band
' levels, text fields and geometry factors from which it computes Emission and Lw. Saving and
' loading switch the application culture to the invariant culture so numbers are written and
' parsed in one fixed format, then restore the user's culture. Hashlist maps each UID to its list
' position and must be rebuilt with InitHashList after the list changes and before the
' Get...FromHashlist methods are used. A level of -200 serves as the empty-band value throughout.
Imports System.Xml
Imports System.Xml.XPath

Public Class SpekternClass

    ''' <summary>
    ''' Owns the bound spectrum collection plus two optional side structures: an undo snapshot and a
    ''' UID-to-index table. Each side structure is filled only on request, and neither is updated by
    ''' the methods that change SpektrenBL.
    ''' </summary>
    Public Class SpektrenListe
        Public SpektrenBL As New SortableSearchableBindingList(Of Spektrum)
        ''' <summary>
        ''' Snapshot taken by Init_Undo; Nothing means no undo step is available.
        ''' </summary>
        Private Undolist As List(Of Spektrum)
        ''' <summary>
        ''' Keys are UID strings and values are Integer positions in SpektrenBL as they were at the
        ''' last InitHashList call.
        ''' </summary>
        Public Hashlist As New Hashtable

        Sub New()
            ' A new list starts with one placeholder entry whose eight bands are -200 and whose
            ' comment, source text and geometry values are empty or zero, so a fresh list is never
            ' empty. The 13-argument constructor used here gives it a new GUID.
            Dim Temp As New Spektrum("", -200, -200, -200, -200, -200, -200, -200, -200, "", 0, 0, 0)
            SpektrenBL.Add(Temp)

        End Sub
        ''' <summary>
        ''' The appended entry is not in Hashlist until InitHashList runs again.
        ''' </summary>
        Public Sub AddSpektrum(ByVal _spektrum As Spektrum)
            SpektrenBL.Add(_spektrum)
        End Sub
        ''' <summary>
        ''' Inserts a default spectrum (all bands -200, new GUID) at position NR, which must lie
        ''' between 0 and Count. Every later entry moves up one place, so positions held in Hashlist
        ''' are off by one until the table is rebuilt.
        ''' </summary>
        Public Sub InsertSpek(ByVal NR As Integer)
            SpektrenBL.Insert(NR, New Spektrum())
        End Sub
        ''' <summary>
        ''' Takes a snapshot for one undo step by passing each spectrum through Copy_Spektrum's
        ''' string array into the 15-argument constructor. This keeps the comment, UID, eight bands,
        ''' source text and measuring conditions. The three geometry arguments are passed as 0, so
        ''' distance, area and the additive term are not carried over, and neither are Number or
        ''' cd_R. Lw is therefore recomputed from the bands alone. Band values are converted to text
        ''' and back under the current culture.
        ''' </summary>
        Public Sub Init_Undo()
            Undolist = New List(Of Spektrum)
            For Each Spek As Spektrum In SpektrenBL
                Dim copy_list() As String = Umgebungslärm.SpekternClass.Spektrum.Copy_Spektrum(Spek)
                Undolist.Add(New SpekternClass.Spektrum(copy_list(0), copy_list(12), copy_list(1), copy_list(2), copy_list(3), copy_list(4), copy_list(5), copy_list(6), copy_list(7), copy_list(8), copy_list(11), 0, 0, 0, copy_list(10)))
            Next
        End Sub
        ''' <summary>
        ''' Refills SpektrenBL with the snapshot objects themselves and then drops the snapshot, so
        ''' a second call without a new Init_Undo leaves the list as it is. When no snapshot exists,
        ''' the list is not touched.
        ''' </summary>
        Public Sub Undo_Spektren()
            If Not IsNothing(Undolist) Then
                SpektrenBL.Clear()
                For Each Spek As Spektrum In Undolist
                    SpektrenBL.Add(Spek)
                Next
            End If
            Undolist = Nothing
        End Sub
        Public Sub Del_Undo()
            ' After this call, Undo_Spektren does nothing until Init_Undo runs again.
            Undolist = Nothing
        End Sub
        ''' <summary>
        ''' Writes every list entry, including any placeholder, as one Spektrum element under a
        ''' SpektrenDB root and overwrites the file at Pfad. The culture switch makes the implicit
        ''' Double-to-String conversions and the ToString calls produce culture-neutral numbers, for
        ''' example 63.5 rather than 63,5. LoadXML relies on this when it parses the values back.
        ''' </summary>
        Public Sub SaveAsXML(ByVal Pfad As String)

            'Sichern der gewählten Kultur
            Dim aktCul As String = My.Application.Culture.Name

            'Arbeitskultur auf Standardkultur zwingen
            My.Application.ChangeCulture("")


            Dim writeSettings As New System.Xml.XmlWriterSettings
            Dim Filename As String = ""
            Filename = Pfad

            writeSettings.Indent = True

            Dim write As XmlWriter = Nothing
            ' The Finally closes the writer, which flushes the document, and restores the saved
            ' culture even if writing throws; the exception still reaches the caller.
            Try
            write = XmlWriter.Create(Filename, writeSettings)
            write.WriteStartDocument()
            write.WriteStartElement("SpektrenDB")


            For Each Spektrum As Spektrum In SpektrenBL

                write.WriteStartElement("Spektrum")

                ' Area, BezA, Emiss, Sum, Lw and NumAdd are written out, but LoadXML does not read
                ' them back.
                write.WriteElementString("Area", Spektrum.Anz_Area)
                write.WriteElementString("BezA", Spektrum.BezAbstand)
                ' The Emission getter recomputes the value from the bands at this point, whereas
                ' Lw and Sum are written as stored.
                write.WriteElementString("Emiss", Spektrum.Emission)
                write.WriteElementString("Sum", Spektrum.Ges)
                write.WriteElementString("Komment", Spektrum.Kommentar)
                write.WriteElementString("Lw", Spektrum.Lw)
                write.WriteElementString("NumAdd", Spektrum.NumAdd)
                write.WriteElementString("OrgS", Spektrum.OrginalSpektrum)
                write.WriteElementString("S63", Spektrum.S63.ToString)
                write.WriteElementString("S125", Spektrum.S125.ToString)
                write.WriteElementString("S250", Spektrum.S250.ToString)
                write.WriteElementString("S500", Spektrum.S500.ToString)
                write.WriteElementString("S1000", Spektrum.S1000.ToString)
                write.WriteElementString("S2000", Spektrum.S2000.ToString)
                write.WriteElementString("S4000", Spektrum.S4000.ToString)
                write.WriteElementString("S8000", Spektrum.S8000.ToString)
                write.WriteElementString("Messbedingungen", Spektrum.Messbedingungen)
                write.WriteElementString("UID", Spektrum.UID)
                write.WriteEndElement()

            Next

            write.WriteEndElement()
            write.WriteEndDocument()
            Finally
                If write IsNot Nothing Then write.Close()
                My.Application.ChangeCulture(aktCul)
            End Try
        End Sub
        ''' <summary>
        ''' Replaces the list with spectra read from a file in the SaveAsXML layout; if the file is
        ''' missing, the method returns at once and the list is unchanged. Entries are parsed under
        ''' the invariant culture into a separate list, and SpektrenBL is cleared only after the
        ''' whole file has been read. If reading or a number conversion throws, the exception
        ''' propagates and the old list stays intact. Hashlist and the undo snapshot are not
        ''' touched.
        ''' </summary>
        Public Sub LoadXML(ByVal Pfad As String)

            'Sichern der gewählten Kultur
            Dim aktCul As String = My.Application.Culture.Name

            'Arbeitskultur auf Standardkultur zwingen
            My.Application.ChangeCulture("")
            If System.IO.File.Exists(Pfad) = False Then
                My.Application.ChangeCulture(aktCul)
                Exit Sub
            End If

            Dim neueSpektren As New List(Of Spektrum)
            Try

            'Hilfsvariable
            Dim tempSpektrum As New Umgebungslärm.SpekternClass.Spektrum
            Dim Filename As String = ""
            Dim readSettings As New XmlReaderSettings
            ' DTD processing is refused and no resolver is set, so the reader fetches no external
            ' entities or documents.
            readSettings.DtdProcessing = DtdProcessing.Prohibit
            readSettings.XmlResolver = Nothing
            Dim doc1 As XPath.XPathDocument
            Using reader As XmlReader = XmlReader.Create(Pfad, readSettings)
                doc1 = New XPath.XPathDocument(reader)
            End Using
            Dim nodes As XPathNodeIterator
            Dim nav As XPathNavigator = doc1.CreateNavigator

            'Start im Rootverzeichnis
            nav.MoveToRoot()

            'SpektrenDB
            nodes = nav.Select("SpektrenDB")
            'Steigt mit der iterierten Node in die nächste Tiefe
            While nodes.MoveNext()
                ' Each SpektrenDB element under the document root is walked with a cloned
                ' navigator, so moving nav2 does not disturb the iterator.
                Dim nav2 As XPathNavigator = nodes.Current.Clone

                'Geht eine Tiefe abwärts
                nav2.MoveToFirstChild()
                Do
                    ' Only Spektrum children are read; the outer Do loop skips any other sibling
                    ' element.
                    If nav2.Name = "Spektrum" Then
                        ' Each entry starts from the parameterless constructor. A band element
                        ' absent from the file therefore stays at -200, a missing UID keeps a
                        ' freshly generated GUID, and distance, area, additive and number factors
                        ' stay at zero.
                        tempSpektrum = New Umgebungslärm.SpekternClass.Spektrum()
                        nav2.MoveToFirstChild()
                        Do
                            ' Names not listed here, such as Area, BezA, Emiss, Sum, Lw and
                            ' NumAdd, are ignored. The band assignments convert the element text
                            ' to Double under the invariant culture, so "63.5" becomes 63.5 and
                            ' non-numeric text throws.
                            Select Case nav2.Name
                                Case "Komment"
                                    tempSpektrum.Kommentar = nav2.Value
                                Case "OrgS"
                                    tempSpektrum.OrginalSpektrum = nav2.Value
                                Case "S63"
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
                                Case "Messbedingungen"
                                    tempSpektrum.Messbedingungen = nav2.Value
                                Case "UID"
                                    tempSpektrum.UID = nav2.Value
                            End Select
                        Loop While nav2.MoveToNext()
                        ' Returning to the Spektrum element lets the outer loop's MoveToNext step
                        ' to the next entry.
                        nav2.MoveToParent()
                        ' With the geometry factors at zero and cd_R at 0, the Lw rebuilt here
                        ' equals the rounded emission.
                        tempSpektrum.calcEmission()
                        tempSpektrum.calcLw()
                        neueSpektren.Add(tempSpektrum)
                    End If


                Loop While nav2.MoveToNext()

            End While

            'Spektrenliste löschen
            SpektrenBL.Clear()
            For Each Spek As Spektrum In neueSpektren
                SpektrenBL.Add(Spek)
            Next
            Finally
                My.Application.ChangeCulture(aktCul)
            End Try
        End Sub
        ''' <summary>
        ''' Returns the first entry whose UID equals SP_ID after trimming spaces from the argument,
        ''' or Nothing when no entry matches. Stored UIDs are compared as they are. An empty
        ''' argument returns Nothing at once, and so does Nothing, because VB's string = treats
        ''' Nothing as empty.
        ''' </summary>
        Public Function FindSpektrumByID(ByVal SP_ID As String) As Spektrum


            If SP_ID = "" Then Return Nothing
            SP_ID = SP_ID.Trim
            For i As Integer = 0 To SpektrenBL.Count - 1
                If SpektrenBL.Item(i).UID = SP_ID Then
                    Return SpektrenBL.Item(i)
                End If
            Next
            Return Nothing

        End Function
        ''' <summary>
        ''' Overload that returns an index. The Dummy argument is never read and only distinguishes
        ''' this signature. It gives the position of the first UID matching the trimmed SP_ID, or
        ''' -1, using the same linear scan.
        ''' </summary>
        Public Function FindSpektrumByID(ByVal SP_ID As String, ByVal Dummy As String) As Integer


            'Liefert die Position als Integer

            SP_ID = SP_ID.Trim
            For i As Integer = 0 To SpektrenBL.Count - 1
                If SpektrenBL.Item(i).UID = SP_ID Then
                    Return i
                End If
            Next
            Return -1

        End Function
        ''' <summary>
        ''' Searches linearly for an exact UID, without trimming, and returns the eight band levels
        ''' in 63 to 8000 Hz order. If no entry matches, element 0 is NaN and the other seven are 0,
        ''' so callers must test Double.IsNaN on the first value.
        ''' </summary>
        Public Function GetSpectrum(ByVal SP_ID As String) As Double()
            'Suche Spektrum nach ID und gebe die Werte als form. Array aus

            Dim arr(7) As Double

            For i As Integer = 0 To SpektrenBL.Count - 1
                If SpektrenBL.Item(i).UID = SP_ID Then
                    arr(0) = SpektrenBL.Item(i).S63
                    arr(1) = SpektrenBL.Item(i).S125
                    arr(2) = SpektrenBL.Item(i).S250
                    arr(3) = SpektrenBL.Item(i).S500
                    arr(4) = SpektrenBL.Item(i).S1000
                    arr(5) = SpektrenBL.Item(i).S2000
                    arr(6) = SpektrenBL.Item(i).S4000
                    arr(7) = SpektrenBL.Item(i).S8000
                    Return arr

                End If
            Next
            arr(0) = Double.NaN
            Return arr
        End Function
        ''' <summary>
        ''' Rebuilds the UID-to-position table from the current list order. Hashtable.Add throws on
        ''' a duplicate or Nothing key, so two entries with the same UID stop the rebuild partway,
        ''' and the table then holds only the entries before the second one. Any later insert,
        ''' clear, load, undo or reorder of SpektrenBL makes the stored positions wrong until this
        ''' runs again.
        ''' </summary>
        Public Sub InitHashList()


            Me.Hashlist.Clear()
            For i As Integer = 0 To SpektrenBL.Count - 1
                Me.Hashlist.Add(SpektrenBL.Item(i).UID, i)
            Next

        End Sub
        Public Sub ClearHashlist()
            Me.Hashlist.Clear()
        End Sub
        ''' <summary>
        ''' Uses the same result layout as GetSpectrum, including NaN in element 0 for an unknown
        ''' UID, but reads the stored Hashlist position instead of scanning. It returns whatever
        ''' entry now sits at that index. SP_ID is matched exactly and must not be Nothing, because
        ''' ContainsKey rejects a Nothing key.
        ''' </summary>
        Public Function GetSpectrumFromHashlist(ByVal SP_ID As String) As Double()

            'Such Spektrum nach ID und gebe die Werte als form. Array aus
            Dim pos As Integer
            Dim arr(7) As Double
            If Hashlist.ContainsKey(SP_ID) Then
                pos = Hashlist(SP_ID)
                arr(0) = SpektrenBL.Item(pos).S63
                arr(1) = SpektrenBL.Item(pos).S125
                arr(2) = SpektrenBL.Item(pos).S250
                arr(3) = SpektrenBL.Item(pos).S500
                arr(4) = SpektrenBL.Item(pos).S1000
                arr(5) = SpektrenBL.Item(pos).S2000
                arr(6) = SpektrenBL.Item(pos).S4000
                arr(7) = SpektrenBL.Item(pos).S8000
                Return arr
            End If
            arr(0) = Double.NaN
            Return arr
        End Function
        ''' <summary>
        ''' Returns the comment at the indexed position, or an empty string for Nothing or an
        ''' unknown UID.
        ''' </summary>
        Public Function GetKommentFromHashlist(ByVal SP_ID As String) As String
            Dim pos As Integer
            If IsNothing(SP_ID) Then Return ""
            If Hashlist.ContainsKey(SP_ID) Then
                pos = Hashlist(SP_ID)

                Return SpektrenBL.Item(pos).Kommentar
            End If
            Return ""
        End Function
        ''' <summary>
        ''' Works like GetKommentFromHashlist for the measuring conditions, but SP_ID goes straight
        ''' to ContainsKey, so it must not be Nothing.
        ''' </summary>
        Public Function GetMessbedingungFromHashlist(ByVal SP_ID As String) As String
            Dim pos As Integer
            If Hashlist.ContainsKey(SP_ID) Then
                pos = Hashlist(SP_ID)

                Return SpektrenBL.Item(pos).Messbedingungen
            End If
            Return ""
        End Function
        ''' <summary>
        ''' Returns the summed level of all eight bands through the Emission getter, recomputed on
        ''' each call; -99 marks Nothing or an unknown UID. With all eight bands at 60, the result
        ''' is 60 + 10*log10(8) = 69.03.
        ''' </summary>
        Public Function GetSumFromHashlist(ByVal SP_ID As String) As Double
            Dim pos As Integer
            If IsNothing(SP_ID) Then Return -99
            If Hashlist.ContainsKey(SP_ID) Then
                pos = Hashlist(SP_ID)

                Return SpektrenBL.Item(pos).Emission
            End If
            Return -99
        End Function

    End Class
    ''' <summary>
    ''' Holds eight band levels plus text fields and geometry factors, from which the summed level
    ''' Emission and the derived level Lw are computed in decibels. A band at -200 is effectively
    ''' silent, since 10^(0.1*-200) is 1e-20.
    ''' </summary>
    Public Class Spektrum


        Private _Kommentar As String
        Private _bezAbstand As Double
        Private _numAdd As Double
        Private _anz_Area As Double
        Private _emission As Double
        Private _lw As Double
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
        Private _OrginalSpektrum As String
        ''' <summary>
        ''' Subtracted from Lw after rounding in calcLw. No constructor here sets it, so it stays 0
        ''' unless a caller assigns it before calcLw.
        ''' </summary>
        Public cd_R As Double
        ''' <summary>
        ''' Count factor for calcLw: a value above 0 adds 10*log10(Number) to Lw, so 4 adds 6.02.
        ''' </summary>
        Private _number As Double

        ''' <summary>
        ''' Creates an empty spectrum with every band at -200, a new GUID, text fields Nothing and
        ''' all factors 0. Emission and Lw are not computed here, so Lw reads 0 until calcLw runs.
        ''' </summary>
        Sub New()
            _uID = System.Guid.NewGuid().ToString()
            _s63 = -200
            _s125 = -200
            _s250 = -200
            _s500 = -200
            _s1000 = -200
            _s2000 = -200
            _s4000 = -200
            _s8000 = -200

        End Sub
        ''' <summary>
        ''' Takes the bands, source text and measuring conditions, and keeps _UUID as the UID unless
        ''' it is empty, in which case a new GUID is generated. The geometry factors stay 0, so the
        ''' closing calcLw makes Lw equal the rounded emission.
        ''' </summary>
        Sub New(ByVal _Komment As String, ByVal _63 As Double, ByVal _125 As Double, ByVal _250 As Double, ByVal _500 As Double, _
                ByVal _1000 As Double, ByVal _2000 As Double, ByVal _4000 As Double, ByVal _8000 As Double, ByVal _OS As String, _
                ByVal _UUID As String, ByVal Messbedingungen As String)
            _OrginalSpektrum = _OS
            _Kommentar = _Komment
            _s63 = _63
            _s125 = _125
            _s250 = _250
            _s500 = _500
            _s1000 = _1000
            _s2000 = _2000
            _s4000 = _4000
            _s8000 = _8000
            _ges = 0
            _messbedingungen = Messbedingungen
            If _UUID = "" Then
                _uID = System.Guid.NewGuid().ToString()
            Else
                _uID = _UUID
            End If
            calcLw()
        End Sub
        'Alter Konstruktor - nicht verwenden
        Sub New(ByVal _Komment As String, ByVal _63 As Double, ByVal _125 As Double, ByVal _250 As Double, ByVal _500 As Double, _
                ByVal _1000 As Double, ByVal _2000 As Double, ByVal _4000 As Double, ByVal _8000 As Double, ByVal _OS As String, _
                ByVal _BezAbs As Double, ByVal _NumAdd As Double, ByVal _AnzArea As Double)
            ' Always assigns a new GUID. It also takes the distance, additive term and area, which
            ' the final calcLw includes in Lw.
            _OrginalSpektrum = _OS
            _Kommentar = _Komment
            BezAbstand = _BezAbs
            NumAdd = _NumAdd
            _anz_Area = _AnzArea
            _s63 = _63
            _s125 = _125
            _s250 = _250
            _s500 = _500
            _s1000 = _1000
            _s2000 = _2000
            _s4000 = _4000
            _s8000 = _8000
            _ges = 0
            _uID = System.Guid.NewGuid().ToString()
            calcLw()
        End Sub
        ''' <summary>
        ''' Used by Init_Undo: the UID is taken as given, even when empty, and all three geometry
        ''' factors and the measuring conditions are set before calcLw.
        ''' </summary>
        Sub New(ByVal _Komment As String, ByVal UID As String, ByVal _63 As Double, ByVal _125 As Double, ByVal _250 As Double, ByVal _500 As Double, _
                ByVal _1000 As Double, ByVal _2000 As Double, ByVal _4000 As Double, ByVal _8000 As Double, ByVal _OS As String, _
                ByVal _BezAbs As Double, ByVal _NumAdd As Double, ByVal _AnzArea As Double, ByVal _MessBedingung As String)
            _OrginalSpektrum = _OS
            _Kommentar = _Komment
            BezAbstand = _BezAbs
            NumAdd = _NumAdd
            _anz_Area = _AnzArea
            _s63 = _63
            _s125 = _125
            _s250 = _250
            _s500 = _500
            _s1000 = _1000
            _s2000 = _2000
            _s4000 = _4000
            _s8000 = _8000
            _ges = 0
            _uID = UID
            _messbedingungen = _MessBedingung
            calcLw()
        End Sub
        Public Shared Function CreateNewSpektrum() As SpekternClass.Spektrum
            ' Builds a blank row through the 13-argument constructor: a single-space comment, all
            ' bands -200, a new GUID and zero geometry.
            Return New Umgebungslärm.SpekternClass.Spektrum(" ", -200, -200, -200, -200, -200, -200, -200, -200, "", 0, 0, 0)
        End Function
        ''' <summary>
        ''' Sums two spectra band by band in energy terms, 10*log10(10^(L1/10) + 10^(L2/10)). Two 60
        ''' values give 63.01, and a -200 band adds practically nothing, so 60 plus -200 stays 60.
        ''' The result has a new GUID and no comment; its Lw stays 0 until calcLw is called.
        ''' </summary>
        Public Shared Operator +(ByVal _Spek1 As Spektrum, ByVal _Spek2 As Spektrum) As Spektrum
            Dim Spek_sum As New Spektrum
            Spek_sum.S63 = 10 * Math.Log10(10 ^ (0.1 * _Spek1.S63) + 10 ^ (0.1 * _Spek2.S63))
            Spek_sum.S125 = 10 * Math.Log10(10 ^ (0.1 * _Spek1.S125) + 10 ^ (0.1 * _Spek2.S125))
            Spek_sum.S250 = 10 * Math.Log10(10 ^ (0.1 * _Spek1.S250) + 10 ^ (0.1 * _Spek2.S250))
            Spek_sum.S500 = 10 * Math.Log10(10 ^ (0.1 * _Spek1.S500) + 10 ^ (0.1 * _Spek2.S500))
            Spek_sum.S1000 = 10 * Math.Log10(10 ^ (0.1 * _Spek1.S1000) + 10 ^ (0.1 * _Spek2.S1000))
            Spek_sum.S2000 = 10 * Math.Log10(10 ^ (0.1 * _Spek1.S2000) + 10 ^ (0.1 * _Spek2.S2000))
            Spek_sum.S4000 = 10 * Math.Log10(10 ^ (0.1 * _Spek1.S4000) + 10 ^ (0.1 * _Spek2.S4000))
            Spek_sum.S8000 = 10 * Math.Log10(10 ^ (0.1 * _Spek1.S8000) + 10 ^ (0.1 * _Spek2.S8000))
            Return Spek_sum

        End Operator
        ''' <summary>
        ''' Subtracts the levels band by band as plain numbers, not in energy terms: 70 minus 60
        ''' gives 10. The result has a new GUID, as with the + operator.
        ''' </summary>
        Public Shared Operator -(ByVal _Spek1 As Spektrum, ByVal _Spek2 As Spektrum) As Spektrum
            Dim Spek_sum As New Spektrum

            Spek_sum.S63 = _Spek1.S63 - _Spek2.S63
            Spek_sum.S125 = _Spek1.S125 - _Spek2.S125
            Spek_sum.S250 = _Spek1.S250 - _Spek2.S250
            Spek_sum.S500 = _Spek1.S500 - _Spek2.S500
            Spek_sum.S1000 = _Spek1.S1000 - _Spek2.S1000
            Spek_sum.S2000 = _Spek1.S2000 - _Spek2.S2000
            Spek_sum.S4000 = _Spek1.S4000 - _Spek2.S4000
            Spek_sum.S8000 = _Spek1.S8000 - _Spek2.S8000
            Return Spek_sum

        End Operator
        ''' <summary>
        ''' Sums all eight bands as 10*log10 of the added 10^(L/10) terms and rounds to two
        ''' decimals. With every band at -200, the result is 10*log10(8e-20) = -190.97.
        ''' </summary>
        Public Sub calcEmission()
            _emission = 10 * Math.Log10(10 ^ (0.1 * _s63) + 10 ^ (0.1 * _s125) + 10 ^ (0.1 * _s250) + 10 ^ (0.1 * _s500) + 10 ^ (0.1 * _s1000) + 10 ^ (0.1 * _s2000) + 10 ^ (0.1 * _s4000) + 10 ^ (0.1 * _s8000))
            _emission = Math.Round(_emission, 2)
        End Sub
        ''' <summary>
        ''' Starts from a freshly computed emission and adds each geometry term that is present. A
        ''' reference distance r above 0 adds 10*log10(2*pi*r^2), so r = 10 adds 27.98; an area
        ''' above 0 adds 10*log10(area); Number above 0 adds 10*log10(Number). The additive term is
        ''' always added. The total is rounded to two decimals before cd_R is subtracted.
        ''' </summary>
        Public Sub calcLw()
            calcEmission()

            _lw = _emission
            ' wenn BQ mit Bezugsabstand vorliegt Lw berechnen
            If _bezAbstand > 0 Then
                _lw += 10 * Math.Log10(2 * Math.PI * (Val(_bezAbstand)) ^ 2)
            End If
            ' wenn Bezugsfläche vorliegt Lw berechnen
            If Val(_anz_Area) > 0 Then
                _lw += 10 * Math.Log10(Val(_anz_Area))
            End If
            If Val(_number) > 0 Then
                _lw += 10 * Math.Log10(Val(_number))
            End If
            _lw += _numAdd
            _lw = Math.Round(_lw, 2) - cd_R

        End Sub
        ''' <summary>
        ''' Returns ten slots: the eight bands in 63 to 8000 Hz order, the stored emission field in
        ''' slot 8 (not recomputed here) and 0 in slot 9.
        ''' </summary>
        Public Function GetSpektrumArray() As Double()
            Dim arr(9) As Double
            arr(0) = _s63
            arr(1) = _s125
            arr(2) = _s250
            arr(3) = _s500
            arr(4) = _s1000
            arr(5) = _s2000
            arr(6) = _s4000
            arr(7) = _s8000
            arr(8) = _emission
            Return arr
        End Function
        Public Function ToSeparatedString() As String

            ' Band levels in 63 to 8000 Hz order, joined by semicolons and formatted with the
            ' current culture, so the decimal separator follows the active culture.
            Return _s63 & ";" & _s125 & ";" & _s250 & ";" & _s500 & ";" & _s1000 & ";" & _s2000 & ";" & _s4000 & ";" & _s8000
        End Function
        ''' <summary>
        ''' Flattens a spectrum into 13 strings in a fixed layout that Init_Undo relies on: 0
        ''' comment, 1 to 8 bands from 63 to 8000 Hz, 9 Ges, 10 measuring conditions, 11 source
        ''' text, 12 UID. Numbers are converted with the current culture. For a Nothing argument,
        ''' all 13 elements stay Nothing.
        ''' </summary>
        Public Shared Function Copy_Spektrum(ByVal _Spektrum As Spektrum) As String()
            Dim Spektrum_copy(12) As String
            If Not IsNothing(_Spektrum) Then
                Spektrum_copy(0) = _Spektrum.Kommentar
                Spektrum_copy(1) = _Spektrum.S63
                Spektrum_copy(2) = _Spektrum.S125
                Spektrum_copy(3) = _Spektrum.S250
                Spektrum_copy(4) = _Spektrum.S500
                Spektrum_copy(5) = _Spektrum.S1000
                Spektrum_copy(6) = _Spektrum.S2000
                Spektrum_copy(7) = _Spektrum.S4000
                Spektrum_copy(8) = _Spektrum.S8000
                Spektrum_copy(9) = _Spektrum.Ges
                Spektrum_copy(10) = _Spektrum.Messbedingungen
                Spektrum_copy(11) = _Spektrum.OrginalSpektrum
                Spektrum_copy(12) = _Spektrum._uID
            End If
            Return Spektrum_copy
        End Function

#Region "Properties"
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property Kommentar() As String
            Get
                Return _Kommentar
            End Get
            Set(ByVal value As String)
                _Kommentar = value
            End Set
        End Property
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property S63() As Double
            Get
                Return _s63
            End Get
            Set(ByVal value As Double)
                _s63 = value

            End Set
        End Property
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property S125() As Double
            Get
                Return _s125
            End Get
            Set(ByVal value As Double)
                _s125 = value
            End Set
        End Property
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property S250() As Double
            Get
                Return _s250
            End Get
            Set(ByVal value As Double)
                _s250 = value

            End Set
        End Property
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property S500() As Double
            Get
                Return _s500
            End Get
            Set(ByVal value As Double)
                _s500 = value
            End Set
        End Property
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property S1000() As Double
            Get
                Return _s1000
            End Get
            Set(ByVal value As Double)
                _s1000 = value
            End Set
        End Property
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property S2000() As Double
            Get
                Return _s2000
            End Get
            Set(ByVal value As Double)
                _s2000 = value
            End Set
        End Property
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property S4000() As Double
            Get
                Return _s4000
            End Get
            Set(ByVal value As Double)
                _s4000 = value

            End Set
        End Property
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property S8000() As Double
            Get
                Return _s8000
            End Get
            Set(ByVal value As Double)
                _s8000 = value

            End Set
        End Property
        ''' <summary>
        ''' The getter recomputes the value from the bands on every read, so a value passed to the
        ''' setter is replaced at the next read.
        ''' </summary>
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property Emission() As Double
            Get
                calcEmission()
                Return _emission
            End Get
            Set(ByVal value As Double)
                _emission = value
            End Set
        End Property

        <System.ComponentModel.BindableAttribute(True)> _
        Public Property Messbedingungen() As String
            Get
                Return _messbedingungen
            End Get
            Set(ByVal value As String)
                _messbedingungen = value
            End Set
        End Property
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property OrginalSpektrum() As String
            Get
                Return _OrginalSpektrum
            End Get
            Set(ByVal value As String)
                _OrginalSpektrum = value
            End Set
        End Property

        ''' <summary>
        ''' This is the lookup key. FindSpektrumByID trims its argument, while GetSpectrum and the
        ''' hashlist methods compare exactly.
        ''' </summary>
        <System.ComponentModel.BindableAttribute(True)> _
        Public Property UID() As String
            Get
                Return _uID
            End Get
            Set(ByVal value As String)
                _uID = value
            End Set
        End Property
        ''' <summary>
        ''' Only stored: constructors set it to 0, SaveAsXML writes it as Sum and Copy_Spektrum
        ''' copies it, but neither LoadXML nor Init_Undo restores it.
        ''' </summary>
        <System.ComponentModel.BindableAttribute(False)> _
        Public Property Ges() As Double
            Get
                Return _ges
            End Get
            Set(ByVal value As Double)
                _ges = value

            End Set
        End Property
        ''' <summary>
        ''' A value assigned here lasts only until the next calcLw, which every parameterised
        ''' constructor and LoadXML call.
        ''' </summary>
        <System.ComponentModel.BindableAttribute(False)> _
        Public Property Lw() As Double
            Get
                Return _lw
            End Get
            Set(ByVal value As Double)
                _lw = value

            End Set
        End Property
        ''' <summary>
        ''' Reference distance for calcLw; only values above 0 contribute.
        ''' </summary>
        <System.ComponentModel.BindableAttribute(False)> _
        Public Property BezAbstand() As Double
            Get
                Return _bezAbstand
            End Get
            Set(ByVal value As Double)
                _bezAbstand = value
            End Set
        End Property
        ''' <summary>
        ''' Added unchanged to Lw in calcLw, whatever its sign.
        ''' </summary>
        <System.ComponentModel.BindableAttribute(False)> _
        Public Property NumAdd() As Double
            Get
                Return _numAdd
            End Get
            Set(ByVal value As Double)
                _numAdd = value
            End Set
        End Property
        ''' <summary>
        ''' Area for calcLw; only values above 0 contribute.
        ''' </summary>
        <System.ComponentModel.BindableAttribute(False)> _
        Public Property Anz_Area() As Double
            Get
                Return _anz_Area
            End Get
            Set(ByVal value As Double)
                _anz_Area = value
            End Set
        End Property
        <System.ComponentModel.BindableAttribute(False)> _
        Public Property Number() As Double
            Get
                Return _number
            End Get
            Set(ByVal value As Double)
                _number = value
            End Set
        End Property
#End Region

    End Class
End Class
