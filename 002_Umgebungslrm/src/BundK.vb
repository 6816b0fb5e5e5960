' Parses XML measurement exports into BK2250 records held in Speklist, keyed by project name.
' Check_XML_Language probes a few fixed element paths to pick one of four tag-name sets. It stores
' the choice in _sprache and rebuilds x2250 through initTags. LoadXML then walks the document and
' matches element names against x2250, so a file not in the default English layout needs
' Check_XML_Language called first. Each DataRecord becomes one BK2250 with a semicolon-separated
' summary in OrgMesswert.
Imports System.Xml.XPath
Imports Umgebungslärm.SpektenToolbox

Public Class BundK


    ''' <summary>
    ''' Element names that LoadXML compares against; initTags rewrites every field in place whenever
    ''' _sprache changes.
    ''' </summary>
    Public x2250 As XML_Tags
    Public BKVar As BK2250

    ''' <summary>
    ''' Keyed by Datei. SortedList.Add throws on a duplicate key, so two records with the same
    ''' ProjectName, or two without one (both ""), stop LoadXML with an exception.
    ''' </summary>
    Public Speklist As SortedList(Of String, BK2250) = New SortedList(Of String, BK2250)

    ''' <summary>
    ''' Defaults to englisch, so a new instance reads English exports until Check_XML_Language
    ''' detects another layout.
    ''' </summary>
    Private _sprache As XML_Sprache = XML_Sprache.englisch

    Public Sub New()
        ' Fills x2250 with the default English set so LoadXML works without a prior language
        ' check.
        initTags()
    End Sub

    ''' <summary>
    ''' The four sets share most names and differ only in Eingang, Frequenzbewertungen, Spektrum,
    ''' StartZeit, Tieffrequente_Erweiterung and Verstrichene_Zeit.
    ''' </summary>
    Public Sub initTags()

        Select Case _sprache
            ' The German start-time tag uses a hyphen ("Start-Zeit"), unlike the underscore in the
            ' English sets.
            Case XML_Sprache.deutsch
                With x2250
                    .Bandwidth = "Bandwidth"
                    .Data = "Data"
                    .DataRecord = "DataRecord"
                    .Eingang = "Eingang"
                    .ExportData = "ExportData"
                    .Frequenzbewertungen = "Frequenzbewertungen"
                    .LAeq = "LAeq"
                    .LAFmax = "LAFmax"
                    .LAN6 = "LAN6"
                    .LCeq = "LCeq"
                    .LZeq = "LZeq"
                    .ProjectName = "ProjectName"
                    .Spektrum = "Spektrum"
                    .StartZeit = "Start-Zeit"
                    .Tieffrequente_Erweiterung = "Tieffrequente_Erweiterung"
                    .Verstrichene_Zeit = "Verstrichene_Zeit"
                    .LAFTeq = "LAFTeq"
                    .Setup = "Setup"
                    .Total = "Total"
                End With
            Case XML_Sprache.englisch
                With x2250
                    .Bandwidth = "Bandwidth"
                    .Data = "Data"
                    .DataRecord = "DataRecord"
                    .Eingang = "Input"
                    .ExportData = "ExportData"
                    .Frequenzbewertungen = "Frequency_Weightings"
                    .LAeq = "LAeq"
                    .LAFmax = "LAFmax"
                    .LAN6 = "LAN6"
                    .LCeq = "LCeq"
                    .LZeq = "LZeq"
                    .ProjectName = "ProjectName"
                    .Spektrum = "Spectrum"
                    .StartZeit = "Start_Time"
                    .Tieffrequente_Erweiterung = "Extended_Low_Frequency"
                    .Verstrichene_Zeit = "Elapsed_Time"
                    .LAFTeq = "LAFTeq"
                    .Setup = "Setup"
                    .Total = "Total"
                End With
                ' Identical to invariantEnglish_Vers_4_3_2 except Frequenzbewertungen, which is
                ' "Frequency_Settings" instead of "Frequency_Weightings".
                Case XML_Sprache.English_BZ_Vers_4_3_2
                    With x2250
                        .Bandwidth = "Bandwidth"
                        .Data = "Data"
                        .DataRecord = "DataRecord"
                        .Eingang = "Input"
                        .ExportData = "ExportData"
                        .Frequenzbewertungen = "Frequency_Settings"
                        .LAeq = "LAeq"
                        .LAFmax = "LAFmax"
                        .LAN6 = "LAN6"
                        .LCeq = "LCeq"
                        .LZeq = "LZeq"
                        .ProjectName = "ProjectName"
                        .Spektrum = "Spectrum"
                        .StartZeit = "Start_Time"
                        .Tieffrequente_Erweiterung = "Low_Frequency"
                        .Verstrichene_Zeit = "Elapsed_Time"
                        .LAFTeq = "LAFTeq"
                        .Setup = "Setup"
                        .Total = "Total"
                    End With
                ' Differs from englisch only in the low-frequency tag "Low_Frequency", which
                ' LoadXML finds under the frequency block rather than under Input.
                Case XML_Sprache.invariantEnglish_Vers_4_3_2
                    With x2250
                        .Bandwidth = "Bandwidth"
                        .Data = "Data"
                        .DataRecord = "DataRecord"
                        .Eingang = "Input"
                        .ExportData = "ExportData"
                        .Frequenzbewertungen = "Frequency_Weightings"
                        .LAeq = "LAeq"
                        .LAFmax = "LAFmax"
                        .LAN6 = "LAN6"
                        .LCeq = "LCeq"
                        .LZeq = "LZeq"
                        .ProjectName = "ProjectName"
                        .Spektrum = "Spectrum"
                        .StartZeit = "Start_Time"
                        .Tieffrequente_Erweiterung = "Low_Frequency"
                        .Verstrichene_Zeit = "Elapsed_Time"
                        .LAFTeq = "LAFTeq"
                        .Setup = "Setup"
                        .Total = "Total"
                    End With
        End Select
    End Sub

    Public Enum XML_Sprache
        deutsch = 0
        englisch = 1
        invariantEnglish_Vers_4_3_2 = 2
        English_BZ_Vers_4_3_2 = 3
    End Enum

    ''' <summary>
    ''' Field names are fixed keys used by the code; their values are the element names of the
    ''' detected file layout.
    ''' </summary>
    Public Structure XML_Tags
        Public ExportData As String
        Public DataRecord As String
        Public Eingang As String
        Public Tieffrequente_Erweiterung As String
        Public Frequenzbewertungen As String
        Public LAeq As String
        Public Bandwidth As String
        Public Data As String
        Public LZeq As String
        Public LCeq As String
        Public LAFmax As String
        Public LAN6 As String
        Public Verstrichene_Zeit As String
        Public StartZeit As String
        Public ProjectName As String
        Public Spektrum As String
        Public LAFTeq As String
        Public Setup As String
        Public Total As String
    End Structure

    ''' <summary>
    ''' One parsed DataRecord: levels as Single, Spektrum as the raw band data text with commas
    ''' turned into dots, and OrgMesswert as the joined summary.
    ''' </summary>
    Public Structure BK2250
        Public Datei As String
        Public LAeq As Single
        Public LAFTmax As Single
        Public LAF95 As Single
        Public LAFTeq As Single
        Public FrqBew As FreqBewertung
        Public TiefFreqErw As Boolean
        Public BandBreite As SpekTyp
        Public Messdauer As String
        Public StartZeit As String
        Public Spektrum As String
        Public OrgMesswert As String
    End Structure

    ''' <summary>
    ''' Tests four absolute paths in order and the first hit wins. Extended_Low_Frequency is tested
    ''' before Frequency_Weightings, so a file containing both is treated as englisch. Returns True
    ''' on a hit. A missing file, no match or an exception returns False and leaves _sprache and
    ''' x2250 unchanged.
    ''' </summary>
    Public Function Check_XML_Language(path As String) As Boolean
        Try
        ' Exit Function here returns the Boolean default, False.
        If IO.File.Exists(path) = False Then Exit Function
        Dim reader As XPathDocument = New XPathDocument(path)
        Dim text_reader As XPathNavigator = reader.CreateNavigator()

        text_reader.MoveToRoot()

        Dim n As XPathNodeIterator = text_reader.Select("/ExportData")

        Dim node As XPathNavigator
        ' The queries are absolute paths, so they resolve from the document root whichever node
        ' n.Current is on.
        node = n.Current.SelectSingleNode("/ExportData/DataRecord/Setup/Input/Extended_Low_Frequency")

        If IsNothing(node) = False Then
            _sprache = XML_Sprache.englisch
            initTags()
            Return True
        End If

        node = n.Current.SelectSingleNode("/ExportData/DataRecord/Setup/Eingang/Tieffrequente_Erweiterung")
        If IsNothing(node) = False Then
            _sprache = XML_Sprache.deutsch
            initTags()
            Return True
        End If

        ' Version 4.3.2 layouts put the weighting block directly under Setup instead of under
        ' Input.
        node = n.Current.SelectSingleNode("/ExportData/DataRecord/Setup/Frequency_Weightings")
        If IsNothing(node) = False Then
            _sprache = XML_Sprache.invariantEnglish_Vers_4_3_2
            initTags()
            Return True
        End If

        node = n.Current.SelectSingleNode("/ExportData/DataRecord/Setup/Frequency_Settings")
        If IsNothing(node) = False Then
            _sprache = XML_Sprache.English_BZ_Vers_4_3_2
            initTags()
            Return True
        End If


        Catch ex As Exception
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Switches to the invariant culture while parsing and restores the saved culture on every exit
    ''' path. For each ExportData root it visits the children, and each DataRecord child starts a
    ''' fresh BK2250. The fields of that BK2250 are filled from ProjectName, Setup and Total, and
    ''' the record is then added to Speklist.
    ''' </summary>
    Public Sub LoadXML(path As String)

        Dim ki As String = My.Application.Culture.Name
        ' An empty name selects the invariant culture, so CSng and CBool read "." as the decimal
        ' point on any system. The Replace(",", ".") calls below turn "65,3" into "65.3", which
        ' parses to 65.3.
        My.Application.ChangeCulture("")

        ' A missing file leaves Speklist untouched.
        If IO.File.Exists(path) = False Then
            My.Application.ChangeCulture(ki)
            Exit Sub
        End If
        Try
        ' Type argument for the shared Enum.Parse call below; the text must match a FreqBewertung
        ' member name, or Parse throws.
        Dim t As Type = GetType(FreqBewertung)
        Dim myMsw As BK2250
        Dim myval As String
        Dim reader As XPathDocument = New XPathDocument(path)
        Dim text_reader As XPathNavigator = reader.CreateNavigator()
        myval = ""

        text_reader.MoveToRoot()

        ' A relative path from the root, so only a document element named ExportData is visited;
        ' any other root yields no records.
        Dim n As XPathNodeIterator = text_reader.Select("ExportData")

        While (n.MoveNext())
            ' Cloned so that moving node does not disturb the iterator.
            Dim node As XPathNavigator = n.Current.Clone()
            node.MoveToFirstChild()

            Do

                If node.Name = "DataRecord" Then
                    myMsw = New BK2250
                    ' Datei starts as "" so the Speklist key is never Nothing, which SortedList
                    ' would reject.
                    myMsw.Spektrum = ""
                    myMsw.Datei = ""
                    node.MoveToFirstChild()
                    myval = ""
                    Do
                        Select Case node.Name
                            Case x2250.ProjectName
                                myMsw.Datei = node.Value

                            Case x2250.Setup
                                ' Each successful MoveToChild is paired with MoveToParent, so node
                                ' is back on Setup before the next probe and before the loop's
                                ' MoveToNext.
                                If node.MoveToChild(x2250.Frequenzbewertungen, "") Then
                                    If node.MoveToChild(x2250.Spektrum, "") Then
                                        myMsw.FrqBew = CInt(FreqBewertung.Parse(t, node.Value))
                                        node.MoveToParent()
                                    End If
                                    node.MoveToParent()
                                End If
                                If node.MoveToChild(x2250.Eingang, "") Then
                                    If node.MoveToChild(x2250.Tieffrequente_Erweiterung, "") Then
                                        ' The text must be convertible by CBool, such as "True" or
                                        ' "False".
                                        myMsw.TiefFreqErw = CBool(node.Value)
                                        node.MoveToParent()
                                    End If
                                    node.MoveToParent()
                                End If
                                ' In 4.3.2 layouts the low-frequency element is text: "Extended"
                                ' gives True and any other value gives False. When both Setup
                                ' paths exist, this later one wins.
                                If node.MoveToChild(x2250.Frequenzbewertungen, "") Then
                                    If node.MoveToChild(x2250.Tieffrequente_Erweiterung, "") Then
                                        If node.Value = "Extended" Then
                                            myMsw.TiefFreqErw = True
                                        Else
                                            myMsw.TiefFreqErw = False
                                        End If
                                        node.MoveToParent()
                                    End If
                                    node.MoveToParent()
                                End If

                            Case x2250.Total

                                ' LAN6 and LAFmax below are matched by
                                ' literal names, not x2250 tags.
                                node.MoveToFirstChild()
                                Do
                                    Select Case node.Name
                                        Case x2250.StartZeit
                                            '<Start_Time>2016-06-07 10:40:27</Start_Time>
                                            myMsw.StartZeit = node.Value
                                        ' A Bandwidth child marks a spectrum: "1/3" sets
                                        ' Terzspektrum, "1/1" sets Oktavspektrum, and other values
                                        ' leave BandBreite unchanged. Without one, the element is
                                        ' a single level, so "65,3" becomes 65.3.
                                        Case x2250.LAeq
                                            If node.MoveToChild(x2250.Bandwidth, "") Then
                                                Select Case node.Value
                                                    Case "1/3"
                                                        myMsw.BandBreite = SpekTyp.Terzspektrum
                                                    Case "1/1"
                                                        myMsw.BandBreite = SpekTyp.Oktavspektrum
                                                End Select
                                                node.MoveToParent()
                                            Else
                                                myMsw.LAeq = CSng(node.Value.Replace(",", "."))
                                            End If
                                            If node.MoveToChild("FirstIndex", "") Then
                                                node.MoveToParent()
                                            End If
                                            ' Only the spectrum form has a Data child, so for a
                                            ' single-level LAeq this probe fails and Spektrum
                                            ' stays as it was.
                                            If node.MoveToChild(x2250.Data, "") Then
                                                myMsw.Spektrum = node.Value.Replace(",", ".")
                                                node.MoveToParent()
                                            End If
                                        ' LZeq has no single-level branch. Its Data overwrites any
                                        ' spectrum taken from LAeq, so whichever element comes
                                        ' later in Total wins.
                                        Case x2250.LZeq
                                            If node.MoveToChild(x2250.Bandwidth, "") Then
                                                Select Case node.Value
                                                    Case "1/3"
                                                        myMsw.BandBreite = SpekTyp.Terzspektrum
                                                    Case "1/1"
                                                        myMsw.BandBreite = SpekTyp.Oktavspektrum
                                                End Select

                                                node.MoveToParent()
                                            End If
                                            If node.MoveToChild("FirstIndex", "") Then
                                                node.MoveToParent()
                                            End If
                                            If node.MoveToChild(x2250.Data, "") Then
                                                myMsw.Spektrum = node.Value.Replace(",", ".")
                                                node.MoveToParent()
                                            End If
                                        ' The LAN6 value is stored in the LAF95 field.
                                        Case "LAN6"
                                            myMsw.LAF95 = CSng(node.Value.Replace(",", "."))
                                        Case x2250.Verstrichene_Zeit
                                            myMsw.Messdauer = node.Value
                                        Case "LAFmax"
                                            ' A spectral LAFmax (one with Bandwidth) is skipped;
                                            ' MoveToParent only undoes the successful probe.
                                            If node.MoveToChild(x2250.Bandwidth, "") = False Then
                                                myMsw.LAFTmax = CSng(node.Value.Replace(",", "."))
                                            Else
                                                node.MoveToParent()
                                            End If
                                    End Select

                                Loop While node.MoveToNext
                                node.MoveToParent()

                        End Select
                    Loop While node.MoveToNext


                    node.MoveToParent()
                    ' Fields are joined in a fixed order with empty slots between them. Enum
                    ' fields appear as their numeric values and Booleans as True or False. Under
                    ' the invariant culture, Singles use "." as the decimal point, so LAeq 65.3
                    ' appears as "65.3".
                    myMsw.OrgMesswert = myMsw.FrqBew & ";" & myMsw.BandBreite & ";" & myMsw.TiefFreqErw & ";" & myMsw.LAeq & ";" & myMsw.LAFTmax & ";" & myMsw.LAF95 & ";;" & myMsw.StartZeit & ";" & myMsw.Messdauer & ";" & myMsw.Datei & ";;;;;;" & myMsw.Spektrum
                    Speklist.Add(myMsw.Datei, myMsw)
                End If
            Loop While node.MoveToNext()
        End While
        Finally
        ' Runs even when an exception escapes. Nothing is caught, so the caller receives the
        ' exception, and records added before the failure remain in Speklist.
        My.Application.ChangeCulture(ki)
        End Try
    End Sub

End Class
