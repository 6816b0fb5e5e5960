''' <summary>
''' Loads per-source level results from an XML file into a DataTable keyed by uid, with one Double
''' column per IP for up to five IPs, and totals them per IP. The constructor reads the IP names
''' from the file at its path and builds the table. OpenTable, which takes its own path, fills the
''' rows and mirrors the IP columns into the LsStern array. Get_Values_from_Layer adds spectrum sums
''' from the GIS layers, and CalcSum energy-sums each IP column into IP_sum and the IPn_sum fields
''' and sets the Einhaltung flags against ZWertIP1 to ZWertIP5. Wertigkeit and MindSumme work on
''' LsStern, IP_sum and IPZielwert rather than on the table.
''' </summary>
Public Class Minderungsoptimierung
    ''' <summary>
    ''' Holds the identifying strings, an MM value and its own LsStern grid for one entry.
    ''' </summary>
    Public Structure MinderungZ
        Public Nr As String
        Public Name As String
        Public Group As String
        Public UID As String
        Public Layer As String
        Public Spek_Orig As String
        Public Spek_MM As String
        Public MM As Double
        Public LsStern(,) As Double
    End Structure
    ''' <summary>
    ''' Number of table rows, set by OpenTable; the loops over LsStern run sources 1 to AnzQuellen.
    ''' </summary>
    Dim AnzQuellen As Integer
    ''' <summary>
    ''' Number of IP slots; the loops in MindSumme and Wertigkeit run 1 to AnzIP, matching the five
    ''' IP columns of the table.
    ''' </summary>
    Dim AnzIP As Integer = 5
    ''' <summary>
    ''' TAL_Abzug and Zuschlag both stay 0 here; MindSumme subtracts TAL_Abzug from each summed
    ''' level in dB and adds Zuschlag to it.
    ''' </summary>
    Dim TAL_Abzug As Double = 0
    Dim Zuschlag As Double = 0
    ''' <summary>
    ''' Declared while AnzQuellen is still 0, so it starts as a 1 by 6 array; OpenTable redimensions
    ''' it to (AnzQuellen, 5) and copies table row r into index r + 1.
    ''' </summary>
    Dim LsStern(AnzQuellen, AnzIP) As Double
    ''' <summary>
    ''' IPName, IP_sum and IPZielwert are used at indices 1 to 5; index 0 is never set.
    ''' </summary>
    Dim IPName(5) As String
    Dim IP_sum(5) As Double
    ''' <summary>
    ''' Per-IP target for Wertigkeit and MindSumme; CalcSum compares against ZWertIP1 to ZWertIP5
    ''' instead.
    ''' </summary>
    Public IPZielwert(5) As Double
    Dim MindBerechErfFlag As Integer
    Dim ds As Rechenkern.EinzelPunktErg
    ''' <summary>
    ''' Offset added to 8 when OpenTable picks the value child of each R element, so 0 reads child 8
    ''' and 1 reads child 9.
    ''' </summary>
    Public UseDay As Integer = 0
    Private dataSet As System.Data.DataSet
    ''' <summary>
    ''' Result table with one row per uid; the values for different IPs are spread into columns IP1
    ''' to IP5 of that row.
    ''' </summary>
    Public table As New DataTable("ErgebnisseTable")
    Private path As String
    ''' <summary>
    ''' IP names in file order; only the first five entries map to IP1 to IP5 through Get_IPNR.
    ''' </summary>
    Public IP_List As New List(Of String)
    ''' <summary>
    ''' GetIPs must run before any OpenTable call, because OpenTable maps each R element to an IP
    ''' column through IP_List. MakePrimaryTable runs exactly once here, since a DataTable can
    ''' belong to only one DataSet.
    ''' </summary>
    Sub New(ByVal _path As String)
        path = _path
        GetIPs()
        MakePrimaryTable()
    End Sub
    ''' <summary>
    ''' Per-IP totals in dB, rounded to one decimal and written by CalcSum.
    ''' </summary>
    Public IP1_sum As Double
    Public IP2_sum As Double
    Public IP3_sum As Double
    Public IP4_sum As Double
    Public IP5_sum As Double

    ''' <summary>
    ''' Targets used by CalcSum; a target of 0 or less always yields False in the matching
    ''' Einhaltung flag.
    ''' </summary>
    Public ZWertIP1 As Double
    Public ZWertIP2 As Double
    Public ZWertIP3 As Double
    Public ZWertIP4 As Double
    Public ZWertIP5 As Double

    ''' <summary>
    ''' Set by CalcSum: True only when the IP total does not exceed its ZWertIP and that target is
    ''' positive.
    ''' </summary>
    Public Einhaltung_IP1 As Boolean
    Public Einhaltung_IP2 As Boolean
    Public Einhaltung_IP3 As Boolean
    Public Einhaltung_IP4 As Boolean
    Public Einhaltung_IP5 As Boolean

    ''' <summary>
    ''' Energy-sums each IP column over all rows after subtracting the row's SR and spectrum
    ''' correction, converts the result back to dB and sets the Einhaltung flags. Example: two rows
    ''' with IP1 values 50 and 53, SR 0 and no spectrum data give 10^5 + 10^5.3 ≈ 299526, and
    ''' 10·log10 of that rounds to 54.8. Every row needs a non-null SR, because CDbl of DBNull
    ''' throws.
    ''' </summary>
    Public Sub CalcSum()
        Dim IP1_Sum_dB As Double = 0
        Dim IP2_Sum_dB As Double = 0
        Dim IP3_Sum_dB As Double = 0
        Dim IP4_Sum_dB As Double = 0
        Dim IP5_Sum_dB As Double = 0
        Dim val As Double = 0
        ' Δ_SR holds the spectrum correction for the current row; it is reset to 0 for each row,
        ' so a row without spectrum sums gets no correction.
        Dim Δ_SR As Double = 0
        Dim Spect_SR_Sum As Double = 0
        Dim Spect_Sum As Double = 0
        Dim Spect_SR_Diff As Double = 0
        IP1_sum = -200
        For i = 0 To table.Rows.Count - 1
            val = CDbl(table.Rows(i).Item("SR"))
            Δ_SR = 0
            ' Uses the SPECT_Sum and SPECT_SR_Sum values written by Get_Values_from_Layer, and
            ' counts their difference only when both exceed -99. Example: SPECT_Sum 90 and
            ' SPECT_SR_Sum 85 give a Δ_SR of 5, so an IP value of 60 with SR 3 enters the sum as
            ' 52.
            If Not IsDBNull(table.Rows(i).Item("SPECT_SR_Sum")) Then
                Spect_Sum = table.Rows(i).Item("SPECT_Sum")
                Spect_SR_Sum = table.Rows(i).Item("SPECT_SR_Sum")
                If Spect_Sum > -99 And Spect_SR_Sum > -99 Then
                    Δ_SR = Spect_Sum - Spect_SR_Sum
                End If
            End If
            ' An empty IP cell is DBNull and fails IsNumeric, and values at or below -300 are
            ' skipped, so neither adds energy.
            If (IsNumeric(table.Rows(i).Item("IP1"))) Then
                Dim v As Double = CDbl(table.Rows(i).Item("IP1"))
                If v > -300 Then
                    v = v - val - Δ_SR
                    IP1_Sum_dB += 10 ^ (0.1 * v)
                End If
            End If
            If (IsNumeric(table.Rows(i).Item("IP2"))) Then
                Dim v As Double = CDbl(table.Rows(i).Item("IP2"))
                If v > -300 Then
                    v = v - val - Δ_SR
                    IP2_Sum_dB += 10 ^ (0.1 * v)
                End If
            End If
            If (IsNumeric(table.Rows(i).Item("IP3"))) Then
                Dim v As Double = CDbl(table.Rows(i).Item("IP3"))
                If v > -300 Then
                    v = v - val - Δ_SR
                    IP3_Sum_dB += 10 ^ (0.1 * v)
                End If
            End If
            If (IsNumeric(table.Rows(i).Item("IP4"))) Then
                Dim v As Double = CDbl(table.Rows(i).Item("IP4"))
                If v > -300 Then
                    v = v - val - Δ_SR
                    IP4_Sum_dB += 10 ^ (0.1 * v)
                End If
            End If
            If (IsNumeric(table.Rows(i).Item("IP5"))) Then
                Dim v As Double = CDbl(table.Rows(i).Item("IP5"))
                If v > -300 Then
                    v = v - val - Δ_SR
                    IP5_Sum_dB += 10 ^ (0.1 * v)
                End If
            End If
        Next
        ' Each total is also copied into IP_sum so that Wertigkeit can compare it with IPZielwert.
        ' With no contributing row the linear sum stays 0, Log10 returns negative infinity, and
        ' that total then passes any positive target in the checks below.
        If IP1_Sum_dB > -200 Then
            IP1_sum = Math.Round(10 * Math.Log10(IP1_Sum_dB), 1)
            IP_sum(1) = IP1_sum
        End If
        If IP2_Sum_dB > -200 Then
            IP2_sum = Math.Round(10 * Math.Log10(IP2_Sum_dB), 1)
            IP_sum(2) = IP2_sum
        End If
        If IP3_Sum_dB > -200 Then
            IP3_sum = Math.Round(10 * Math.Log10(IP3_Sum_dB), 1)
            IP_sum(3) = IP3_sum
        End If
        If IP4_Sum_dB > -200 Then
            IP4_sum = Math.Round(10 * Math.Log10(IP4_Sum_dB), 1)
            IP_sum(4) = IP4_sum
        End If
        If IP5_Sum_dB > -200 Then
            IP5_sum = Math.Round(10 * Math.Log10(IP5_Sum_dB), 1)
            IP_sum(5) = IP5_sum
        End If
        ' The comparison uses the rounded totals, so a raw 55.04 becomes 55.0 and passes a target
        ' of 55.
        If IP1_sum <= ZWertIP1 And ZWertIP1 > 0 Then
            Einhaltung_IP1 = True
        Else
            Einhaltung_IP1 = False
        End If
        If IP2_sum <= ZWertIP2 And ZWertIP2 > 0 Then
            Einhaltung_IP2 = True
        Else
            Einhaltung_IP2 = False
        End If
        If IP3_sum <= ZWertIP3 And ZWertIP3 > 0 Then
            Einhaltung_IP3 = True
        Else
            Einhaltung_IP3 = False
        End If
        If IP4_sum <= ZWertIP4 And ZWertIP4 > 0 Then
            Einhaltung_IP4 = True
        Else
            Einhaltung_IP4 = False
        End If
        If IP5_sum <= ZWertIP5 And ZWertIP5 > 0 Then
            Einhaltung_IP5 = True
        Else
            Einhaltung_IP5 = False
        End If
    End Sub

    ''' <summary>
    ''' Reads the receiver point names from the N elements under EP_Results/IP, in file order. Any
    ''' exception is shown in a message box, and IP_List can then be partly filled.
    ''' </summary>
    Sub GetIPs()
        ' Culture is captured before the Try so that the Catch can restore it if reading fails.
        Dim Culture As String = My.Application.Culture.Name
        Try
            If (System.IO.File.Exists(path)) Then
                Dim s As String
                Dim error_message As String
                error_message = ""
                Culture = My.Application.Culture.Name
                ' Switches to the invariant culture while reading, so number handling does not
                ' depend on the user's locale; the previous culture is restored after the loop and
                ' in the Catch.
                My.Application.ChangeCulture("")
                My.Application.Culture.NumberFormat.NaNSymbol = "-"
                If Not System.IO.File.Exists(path) Then Exit Sub
                s = ""
                Dim xpathdoc = New XPath.XPathDocument(path)
                Dim xpathnav As XPath.XPathNavigator
                Dim xpathIterator As XPath.XPathNodeIterator
                xpathnav = xpathdoc.CreateNavigator
                ' Cleared first so that a repeated call does not append duplicate names.
                IP_List.Clear()
                xpathnav.MoveToRoot()
                xpathIterator = xpathnav.Select("EP_Results/IP")
                Do While xpathIterator.MoveNext
                    Dim xpathsubnav As XPath.XPathNavigator
                    ' Clone gives a separate navigator, so moving through the children does not
                    ' disturb the iterator's position.
                    xpathsubnav = xpathIterator.Current.Clone
                    xpathsubnav.MoveToFirstChild()
                    Do
                        If xpathsubnav.Name = "N" Then
                            ' Every child node of N, including a lone text node, adds its value.
                            ' MoveToParent then returns to N, so the outer loop continues with N's
                            ' siblings.
                            xpathsubnav.MoveToFirstChild()
                            Do
                                IP_List.Add(xpathsubnav.Value)
                            Loop While xpathsubnav.MoveToNext
                            xpathsubnav.MoveToParent()
                        End If
                    Loop While xpathsubnav.MoveToNext
                Loop
                My.Application.ChangeCulture(Culture)
            End If
            ' Copies the first five names into IPName(1) to IPName(5); further names stay only in
            ' IP_List, and slots above the count keep their earlier values.
            If IP_List.Count > 0 Then
                If IP_List.Count >= 1 Then IPName(1) = IP_List.Item(0)
                If IP_List.Count >= 2 Then IPName(2) = IP_List.Item(1)
                If IP_List.Count >= 3 Then IPName(3) = IP_List.Item(2)
                If IP_List.Count >= 4 Then IPName(4) = IP_List.Item(3)
                If IP_List.Count >= 5 Then IPName(5) = IP_List.Item(4)
            End If
        Catch ex As Exception
            My.Application.ChangeCulture(Culture)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub WertigAbrufen()

    End Sub

    ''' <summary>
    ''' Runs MindSumme with every source lowered, marks which IPs exceed their IPZielwert, and then,
    ''' for each source i, re-sums every marked IP with source i lowered by tmp dB and every source
    ''' referenced to its SR value. On Error Resume Next makes a failing statement be skipped
    ''' instead of raising.
    ''' </summary>
    Sub Wertigkeit()
        On Error Resume Next
        Dim tmp As Double
        MindSumme(1, 0)
        Dim i, j, k, n As Integer
        Dim TeilImMin(5) As Integer
        Dim x0(5) As Integer

        For j = 1 To 5
            ' TeilImMin(j) is 1 only where IP_sum(j) is strictly above IPZielwert(j); when both
            ' are still at their default of 0, the IP is left out.
            If IP_sum(j) > IPZielwert(j) Then
                TeilImMin(j) = 1
            Else
                TeilImMin(j) = 0
            End If
        Next

        Dim ZielPegel() As Double
        Dim Quellpeg As Double
        Dim Lm_peg_o As Double
        Dim Lm() As Double
        Dim Mindx As Double
        Dim pegdB As Double
        Dim Lsumok() As Double
        Dim Anz As Integer

        Anz = AnzQuellen

        ReDim ZielPegel(Anz)
        ReDim ZielPegel(Anz)

        'Schleife: Alle Quellen
        For i = 1 To AnzQuellen
            ' ZielPegel is 1-based to match LsStern, so source i reads table row i - 1.
            Quellpeg = table.Rows(i - 1).Item("SR")
            ZielPegel(i) = Quellpeg
        Next
        tmp = 10    'Zur ermittlung der Wertigkeit
        ReDim Lm(5)

        For i = 1 To AnzQuellen
            ReDim Lm(5)

            For j = 1 To 5
                For n = 1 To AnzQuellen
                    Lm_peg_o = 0
                    ' Contributes only for IPs that have a non-empty name and are marked above
                    ' target: Len(...) And True keeps the length, while And False gives 0.
                    If Len(IPName(j)) And (TeilImMin(j) = 1) Then

                        ' Values at or below -80 add nothing. Example: LsStern 60 with ZielPegel 5
                        ' adds 10^5.5 ≈ 316228 for another source, but only 10^4.5 ≈ 31623 for
                        ' source i, because tmp lowers it by 10 dB.
                        If LsStern(n, j) > -80 Then
                            If n = i Then
                                Lm_peg_o = 10 ^ (0.1 * (LsStern(n, j) - tmp - ZielPegel(n)))
                            Else
                                Lm_peg_o = 10 ^ (0.1 * (LsStern(n, j) - ZielPegel(n)))
                            End If
                        Else
                            Lm_peg_o = 0
                        End If

                        Lm(j) = Lm(j) + Lm_peg_o

                    End If
                Next n
            Next j

            pegdB = 0
            Mindx = 0
            ' Lsumok is freshly redimensioned, so each entry is 0 and Mindx becomes minus the dB
            ' value of Lm(k); for example, Lm(k) = 1000 gives a Mindx of -30. pegdB accumulates
            ' these values over the marked IPs.
            ReDim Lsumok(AnzIP)

            'IP-Schleife
            For k = 1 To AnzIP
                If TeilImMin(k) = 1 Then
                    If Lm(k) > 0 Then
                        Mindx = Lsumok(k) - 10 * Math.Log10(Lm(k))
                        pegdB = pegdB + Mindx
                    End If
                End If
            Next k

            If Mindx > 0 And LsStern(i, 1) > -80 Then
            End If
        Next i

    End Sub
    ''' <summary>
    ''' For each IP, energy-sums LsStern over sources 0 to AnzQuellen, lowering each source by 11 dB
    ''' when MitMinderung is nonzero, except the source whose index equals a positive OhneVar. The
    ''' dB total is then corrected by TAL_Abzug and Zuschlag into PegOhneMin(k), which stays 0 when
    ''' nothing contributes.
    ''' </summary>
    Private Sub MindSumme(ByVal MitMinderung As Integer, ByVal OhneVar As Integer)

        Dim k, c As Integer
        Dim Lm_peg_o As Double
        Dim LmSumIP_Min As Double
        Dim LmSumIP_plus As Double
        Dim Aufschlaghierneu As Double
        Dim PegOhneMin() As Double
        Dim ResultTmp As String

        On Error Resume Next

        ReDim PegOhneMin(AnzIP)

        For k = 1 To AnzIP
            LmSumIP_Min = 0
            LmSumIP_plus = 0
            For c = 0 To AnzQuellen
                If MitMinderung = 0 Then
                    Aufschlaghierneu = 0
                Else
                    Aufschlaghierneu = 11
                End If
                If OhneVar > 0 Then
                    ' Exempts one source from the reduction; an OhneVar of 0 exempts none because
                    ' of the surrounding check.
                    If c = OhneVar Then Aufschlaghierneu = 0
                End If
                'Jetzt erfolgt jedesmal ein Teilpegel
                If LsStern(c, k) > -80 Then
                    ' Example with MitMinderung 1: an LsStern value of 60 enters as 10^4.9 ≈ 79433
                    ' instead of 10^6.
                    Lm_peg_o = 10 ^ (0.1 * (LsStern(c, k) - Aufschlaghierneu))
                Else
                    Lm_peg_o = 0
                End If
                LmSumIP_Min = LmSumIP_Min + Lm_peg_o
            Next c

            If LmSumIP_Min > 0 Then
                PegOhneMin(k) = 10 * Math.Log10(LmSumIP_Min) - Val(TAL_Abzug) + Zuschlag
            End If

            If MitMinderung > 0 And OhneVar = 0 Then
                ' Int(x + 0.5) rounds halves up for positive levels, so 54.5 becomes 55 and 54.4
                ' becomes 54 before the comparison with IPZielwert(k); only IPs that have a name
                ' are checked.
                If Int(PegOhneMin(k) + 0.5) <= IPZielwert(k) And Len(IPName(k)) > 0 Then
                    If MindBerechErfFlag = 0 Then
                        'nicht erfüllt
                    Else
                    End If
                ElseIf Int(PegOhneMin(k) + 0.5) > Val(ResultTmp) And Len(IPName(k)) > 0 Then

                    'nicht erfüllt
                Else

                End If
            End If

        Next k

    End Sub

    ''' <summary>
    ''' Reads every R element under EP_Results/Results, keeps only those with exactly 41 children,
    ''' and merges them into the table by uid, so several R elements for the same source fill
    ''' different IP columns of one row. Afterwards it sizes LsStern to the row count and copies the
    ''' IP columns into it. A missing file shows a message box and leaves the table unchanged.
    ''' </summary>
    Sub OpenTable(ByVal path As String)
        Dim Culture As String = My.Application.Culture.Name
        Try
            If (System.IO.File.Exists(path)) Then
                Dim s As String
                Dim error_message As String
                error_message = ""
                Culture = My.Application.Culture.Name
                My.Application.ChangeCulture("")
                My.Application.Culture.NumberFormat.NaNSymbol = "-"
                If Not System.IO.File.Exists(path) Then Exit Sub
                s = ""
                Dim xpathdoc = New XPath.XPathDocument(path)
                Dim xpathnav As XPath.XPathNavigator
                Dim xpathIterator As XPath.XPathNodeIterator
                xpathnav = xpathdoc.CreateNavigator
                xpathnav.MoveToRoot()
                xpathIterator = xpathnav.Select("EP_Results/Results")
                Do While xpathIterator.MoveNext
                    Dim xpathsubnav As XPath.XPathNavigator
                    xpathsubnav = xpathIterator.Current.Clone
                    xpathsubnav.MoveToFirstChild()
                    Do
                        If xpathsubnav.Name = "R" Then
                            ' data(1) to data(41) hold the children in order; data(0) stays empty,
                            ' so child n lands at index n.
                            Dim data(41) As Object
                            Dim i As Integer
                            data(0) = Nothing
                            xpathsubnav.MoveToFirstChild()
                            i = 1
                            Do
                                If i < data.Length Then
                                    ' The literal NaN becomes Double.NaN, numeric text is
                                    ' converted with Val, which always reads a period as the
                                    ' decimal point, and any other text is kept as a string.
                                    If xpathsubnav.Value = "NaN" Then
                                        data(i) = Double.NaN
                                    ElseIf IsNumeric(xpathsubnav.Value) Then
                                        data(i) = Val(xpathsubnav.Value)
                                    Else
                                        data(i) = xpathsubnav.Value
                                    End If
                                End If
                                i += 1
                            Loop While xpathsubnav.MoveToNext
                            xpathsubnav.MoveToParent()
                            ' i ends at one past the child count, so 42 means exactly 41 children;
                            ' shorter or longer elements are skipped.
                            If i = 42 Then
                                Dim uid As String
                                Dim ip_nr As Integer
                                uid = data(32)
                                ' Child 2 names the IP and child 32 holds the uid; Get_IPNR
                                ' returns -1 for names outside the first five.
                                ip_nr = Get_IPNR(data(2))
                                Dim row As DataRow
                                ' Find relies on the uid primary key set up by MakePrimaryTable.
                                If table.Rows.Count > 0 Then
                                    row = table.Rows.Find(uid)
                                Else
                                    row = Nothing
                                End If
                                If IsNothing(row) Then
                                    ' A first occurrence with an unknown IP is dropped, so a later
                                    ' occurrence of that uid with a known IP creates the row
                                    ' instead.
                                    If ip_nr > 0 Then
                                        row = table.NewRow
                                        row.Item("uid") = data(32)
                                        row.Item("LAYER") = data(1)
                                        row.Item("NR") = data(3)
                                        row.Item("NAME") = data(4)
                                        row.Item("GROUP") = data(5)
                                        ' Child 15 fills both SR and SPECT_ID;
                                        ' Get_Values_from_Layer later replaces SPECT_ID when the
                                        ' shape is found.
                                        row.Item("SR") = data(15)
                                        row.Item("SPECT_ID") = data(15)
                                        Select Case ip_nr
                                            Case 1
                                                row.Item("IP1") = data(8 + UseDay)
                                            Case 2
                                                row.Item("IP2") = data(8 + UseDay)
                                            Case 3
                                                row.Item("IP3") = data(8 + UseDay)
                                            Case 4
                                                row.Item("IP4") = data(8 + UseDay)
                                            Case 5
                                                row.Item("IP5") = data(8 + UseDay)
                                        End Select
                                        table.Rows.Add(row)
                                    End If
                                Else
                                    ' An existing row only gets its IP column set, so LAYER, NR,
                                    ' NAME, GROUP and SR keep their first values, and a repeated
                                    ' IP overwrites the earlier value.
                                    Select Case ip_nr
                                        Case 1
                                            row.Item("IP1") = data(8 + UseDay)
                                        Case 2
                                            row.Item("IP2") = data(8 + UseDay)
                                        Case 3
                                            row.Item("IP3") = data(8 + UseDay)
                                        Case 4
                                            row.Item("IP4") = data(8 + UseDay)
                                        Case 5
                                            row.Item("IP5") = data(8 + UseDay)
                                    End Select
                                End If

                                error_message = ""
                            End If
                        End If
                    Loop While xpathsubnav.MoveToNext
                Loop

                ' Rebuilding LsStern here keeps it in step with the table: row r becomes source r
                ' + 1, DBNull cells stay 0, and row 0 stays all zero.
                AnzQuellen = table.Rows.Count
                ReDim LsStern(AnzQuellen, 5)


                For i = 1 To AnzQuellen
                    If Not IsDBNull(table.Rows(i - 1).Item("IP1")) Then LsStern(i, 1) = table.Rows(i - 1).Item("IP1")
                    If Not IsDBNull(table.Rows(i - 1).Item("IP2")) Then LsStern(i, 2) = table.Rows(i - 1).Item("IP2")
                    If Not IsDBNull(table.Rows(i - 1).Item("IP3")) Then LsStern(i, 3) = table.Rows(i - 1).Item("IP3")
                    If Not IsDBNull(table.Rows(i - 1).Item("IP4")) Then LsStern(i, 4) = table.Rows(i - 1).Item("IP4")
                    If Not IsDBNull(table.Rows(i - 1).Item("IP5")) Then LsStern(i, 5) = table.Rows(i - 1).Item("IP5")
                Next

                My.Application.ChangeCulture(Culture)
            Else
                MsgBox("File not found!", MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            My.Application.ChangeCulture(Culture)
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' For each row, finds the GIS shape by uid and layer through Funktionen.FindQuelle. A miss
    ''' writes a notice into GROUP; a hit stores the shape's spectrum ID, its sum from Spek_dB and
    ''' the shape's Uid. The hash list is initialised first because every sum lookup goes through
    ''' it. CalcSum relies on the SPECT_Sum and SPECT_SR_Sum values written here.
    ''' </summary>
    Sub Get_Values_from_Layer()
        'Hashtable initialisieren
        Spek_dB.InitHashList()

        Dim uid, layername As String
        For i = 0 To table.Rows.Count - 1
            'Spektum_ID aus dem Layer ablesen
            Dim base_X As Double = 0
            Dim rec_X As Double = 0
            ' LAYER and uid are converted implicitly to String, so a DBNull in either of them
            ' throws.
            layername = table.Rows(i).Item("LAYER")
            uid = table.Rows(i).Item("uid")
            Dim shp_base_puffer_spektrum As String = ""
            Dim shp_rec_puffer_spektrum As String = ""
            Dim shp As TatukGIS.NDK.TGIS_Shape = Funktionen.FindQuelle(uid, layername)
            If IsNothing(shp) Then
                table.Rows(i).Item("GROUP") = "Quelle nicht gefunden!"
            Else
                shp_base_puffer_spektrum = Funktionen.FindQuelle_SpektrenID(shp)
                table.Rows(i).Item("SPECT_ID") = shp_base_puffer_spektrum
                base_X = Spek_dB.GetSumFromHashlist(shp_base_puffer_spektrum)
                table.Rows(i).Item("SPECT_SUM") = base_X
                table.Rows(i).Item("ShpUID") = shp.Uid
            End If
            ' When SPECT_SR is set, both sums are rewritten, and the base lookup reuses the ID
            ' obtained above.
            If Not IsDBNull(table.Rows(i).Item("SPECT_SR")) Then
                shp_rec_puffer_spektrum = table.Rows(i).Item("SPECT_SR")
                base_X = Spek_dB.GetSumFromHashlist(shp_base_puffer_spektrum)
                rec_X = Spek_dB.GetSumFromHashlist(shp_rec_puffer_spektrum)
                table.Rows(i).Item("SPECT_Sum") = base_X
                table.Rows(i).Item("SPECT_SR_Sum") = rec_X
            End If
        Next


    End Sub

    ''' <summary>
    ''' Returns the 1-based position of IP_Name among the first five IP_List entries, or -1.
    ''' Example: with IP_List holding A and B, name B gives 2 and C gives -1; with an empty list the
    ''' loop's upper bound is -1, so nothing runs.
    ''' </summary>
    Public Function Get_IPNR(ByVal IP_Name As String) As Integer
        For i = 0 To Math.Min(4, IP_List.Count - 1)
            If IP_Name = IP_List(i) Then Return i + 1
        Next
        Return -1
    End Function
    ''' <summary>
    ''' Builds the table schema: text columns for identity and spectrum IDs, Double columns for SR,
    ''' the five IP values, WERTUNG and the spectrum sums, and an Int32 ShpUID. uid is unique and
    ''' becomes the primary key that OpenTable's Rows.Find uses.
    ''' </summary>
    Private Sub MakePrimaryTable()
        ' Create new DataColumn, set DataType, ColumnName 
        'and add to DataTable.    
        Dim column As DataColumn = New DataColumn()
        column.DataType = Type.GetType("System.String")
        column.ColumnName = "uid"
        ' ReadOnly blocks changes once a row is in the table, so OpenTable sets uid and LAYER
        ' before it adds the row.
        column.ReadOnly = True
        column.Unique = True
        ' Add the Column to the DataColumnCollection.
        table.Columns.Add(column)

        ' Create second column.
        column = New DataColumn()
        column.DataType = Type.GetType("System.String")
        column.ColumnName = "LAYER"
        column.AutoIncrement = False
        column.Caption = "Layer"
        column.ReadOnly = True
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        'Create third column.
        column = New DataColumn()
        column.DataType = Type.GetType("System.String")
        column.ColumnName = "NR"
        column.AutoIncrement = False
        column.Caption = "Nr."
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.String")
        column.ColumnName = "NAME"
        column.AutoIncrement = False
        column.Caption = "Name"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.String")
        column.ColumnName = "GROUP"
        column.AutoIncrement = False
        column.Caption = "Group"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.String")
        column.ColumnName = "SPECT_ID"
        column.AutoIncrement = False
        column.Caption = "SPECT_ID"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.Double")
        column.ColumnName = "SR"
        column.AutoIncrement = False
        column.Caption = "SR"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.String")
        column.ColumnName = "SPECT_SR"
        column.AutoIncrement = False
        column.Caption = "SPECT_SR"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.Double")
        column.ColumnName = "IP1"
        column.AutoIncrement = False
        column.Caption = "IP 1"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.Double")
        column.ColumnName = "IP2"
        column.AutoIncrement = False
        column.Caption = "IP 2"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.Double")
        column.ColumnName = "IP3"
        column.AutoIncrement = False
        column.Caption = "IP 3"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.Double")
        column.ColumnName = "IP4"
        column.AutoIncrement = False
        column.Caption = "IP 4"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.Double")
        column.ColumnName = "IP5"
        column.AutoIncrement = False
        column.Caption = "IP 5"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.Double")
        column.ColumnName = "WERTUNG"
        column.AutoIncrement = False
        column.Caption = "Wertung"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.Double")
        column.ColumnName = "SPECT_Sum"
        column.AutoIncrement = False
        column.Caption = "SPECT_Sum"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.Double")
        column.ColumnName = "SPECT_SR_Sum"
        column.AutoIncrement = False
        column.Caption = "SPECT_SR_Sum"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        column = New DataColumn()
        column.DataType = Type.GetType("System.Int32")
        column.ColumnName = "ShpUID"
        column.AutoIncrement = False
        column.Caption = "ShpUID"
        column.ReadOnly = False
        column.Unique = False
        ' Add the column to the table.
        table.Columns.Add(column)

        ' Make the ID column the primary key column.

        Dim PrimaryKeyColumns(0) As DataColumn
        PrimaryKeyColumns(0) = table.Columns("uid")

        ' Setting the primary key is what allows Rows.Find(uid) to work; without it, Find throws.
        table.PrimaryKey = PrimaryKeyColumns

        ' Instantiate the DataSet variable.
        dataSet = New DataSet()
        ' Add the new DataTable to the DataSet.
        dataSet.Tables.Add(table)
    End Sub
End Class
