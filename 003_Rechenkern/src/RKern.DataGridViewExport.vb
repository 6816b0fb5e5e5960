' Turns the contents of a DataGridView into HTML (a file, a table written into a caller's stream,
' or the clipboard), tab-separated clipboard text, or CSV files, and adds polygon helpers for a
' buffer outline, arc chords and a point-in-building test. Each export first gathers the column
' indices to write, then walks the rows with an optional selected-rows filter and turns each cell
' into text. The HTML and clipboard paths write visible columns only, while the CSV paths write
' every column. The CSV writers switch the application culture to invariant for the whole write
' and restore it in a Finally block. The geometry routines share the class members P11, P22 and
' P33 as scratch points and build on ThickLine, MidLine, INSIDE and LINE_INTERSECTION.
Option Explicit On

Imports Microsoft.VisualBasic.Strings
Imports System.IO
Imports System.Text
Imports Rechenkern.Geometrie
Imports System.Runtime.CompilerServices

Partial Public Class RKern

#Region "Global Variables"

#End Region

#Region "DataGridView - Export"

    ''' <summary>
    '''   Export an HTML-File
    ''' </summary>
    Public Shared Sub export_to_html(ByVal Path As String,
                                     ByVal HeaderText As String,
                                     ByVal _DataGridView As DataGridView,
                                     Optional ByVal OnlySelected As Boolean = False)
        ' Every failure, an unwritable path included, is caught and shown in a critical message
        ' box, so the caller gets no exception and no sign of failure.
        Try
            ' The NaN symbol is changed on the application culture object itself, so it remains
            ' "-" after this method returns.
            My.Application.Culture.NumberFormat.NaNSymbol = "-"
            ' A StreamWriter given only a path overwrites an existing file and writes UTF-8, which
            ' matches the charset named in the meta tag.
            Using fs As New StreamWriter(Path)
            Dim ic As Integer
            Dim ix As New List(Of Integer)

            ' Columns are gathered in on-screen order: for each display position the inner loop
            ' finds the column with that DisplayIndex and keeps its Index if it is visible. With A
            ' (Index 0, DisplayIndex 2), B (1, 0) and C (2, 1), ix becomes {1, 2, 0}, so B, C, A
            ' are written. The other exports use Index order instead.
            For ic = 0 To _DataGridView.ColumnCount - 1
                For Each col As DataGridViewColumn In _DataGridView.Columns
                    If col.DisplayIndex = ic Then
                        If col.Visible Then
                            ix.Add(col.Index)
                        End If
                    End If
                Next
            Next

            fs.WriteLine("<html>")
            fs.WriteLine("<head>")
            fs.WriteLine("<meta http-equiv=""content-type""content=""text/html; charset=UTF-8"">")
            fs.WriteLine("</head>")
            fs.WriteLine("<table border=""1"" bordercolor=""#000000"" style=""background-color:#FFFFFF""" &
                            " cellpadding=""2"" cellspacing=""0"">")
            fs.WriteLine("<caption align=""left"">" & HeaderText & "</caption><hr>")

            fs.Write("<tr>")
            For Each i As Integer In ix
                fs.Write("<th>")
                fs.Write(_DataGridView.Columns(i).HeaderText)
                fs.Write("</th>")
            Next
            fs.Write("</tr>")

            Dim cValue As String = ""
            For row As Integer = 0 To _DataGridView.RowCount - 1
                ' When OnlySelected is False the right-hand side lets every row pass; when True
                ' only rows whose Selected is set pass. And does not short-circuit, but both
                ' operands are plain Booleans, so the result is the same.
                If (_DataGridView.Rows(row).Selected And OnlySelected) Or Not OnlySelected Then
                    fs.WriteLine("<tr>")
                    For Each i As Integer In ix
                        fs.Write("<td>")
                        ' CStr formats numbers with the current culture, so a double 52.3 appears
                        ' as "52,3" under a German culture.
                        cValue = CStr(_DataGridView.Item(i, row).Value)
                        ' Empty and Nothing cells are written as &nbsp; so no td is left empty.
                        If Not IsNothing(cValue) Then
                            If cValue = "" Then
                                fs.Write("&nbsp;")
                            Else
                                fs.Write(cValue)
                            End If
                        Else
                            fs.Write("&nbsp;")
                        End If
                        fs.Write("</td>")
                    Next
                    fs.WriteLine("</tr>")
                End If
            Next
            fs.WriteLine("</table>")
            fs.WriteLine("</html>")
            fs.Close()
            End Using

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    '''   Export an HTML-Table to a External File
    ''' </summary>
    Public Shared Sub WriteHtml_Table(ByRef StreamObject As StreamWriter,
                                      ByVal HeaderText As String,
                                      ByRef _DataGridView As DataGridView,
                                      Optional ByVal OnlySelected As Boolean = False)
        ' Writes only a table element into a stream that the caller opened and still owns. No html
        ' wrapper is written, so the caller can put several tables into one document and must
        ' close the stream itself. A failure is shown in a message box and leaves a partly written
        ' table in the stream.
        Try
            Dim ic As Integer
            Dim ix As New List(Of Integer)

            ' Visible columns are kept in Index order, which can differ from the order shown on
            ' screen.
            For ic = 0 To _DataGridView.ColumnCount - 1
                If _DataGridView.Columns(ic).Visible Then
                    ix.Add(ic)
                End If
            Next

            StreamObject.WriteLine("<table border=""1"">")

            StreamObject.Write("<tr>")
            For Each i As Integer In ix
                StreamObject.Write("<th>")
                StreamObject.Write(_DataGridView.Columns(i).HeaderText)
                StreamObject.Write("</th>")
            Next
            StreamObject.Write("</tr>")

            Dim cValue As String = ""
            For row As Integer = 0 To _DataGridView.RowCount - 1
                If (_DataGridView.Rows(row).Selected And OnlySelected) Or Not OnlySelected Then
                    StreamObject.WriteLine("<tr>")
                    For Each t As Integer In ix
                        StreamObject.Write("<td>")
                        cValue = ""
                        ' Double cells are rounded to one decimal with Math.Round's default
                        ' round-half-to-even and formatted with the installed UI culture, not the
                        ' application culture: 52.34 gives "52,3" on a German system and "52.3" on
                        ' an English one, and 2.25 gives "2.2".
                        If TypeOf (_DataGridView.Item(t, row).Value) Is Double Then
                            cValue = Math.Round(CDbl(_DataGridView.Item(t, row).Value), 1) _
                                        .ToString(My.Computer.Info.InstalledUICulture)
                        Else
                            cValue = CStr(_DataGridView.Item(t, row).Value)
                        End If
                        If Not IsNothing(cValue) Then
                            ' Cells are routed by column Name: a UID cell becomes a named anchor
                            ' "L<value>" and a SPECT_ID cell a link to "#L<value>". Clicking
                            ' SPECT_ID 17 therefore jumps to the row whose UID is 17 in the same
                            ' document. Empty values become &nbsp; in every branch.
                            Select Case _DataGridView.Columns(t).Name
                                Case "UID"
                                    If cValue = "" Then
                                        StreamObject.Write("&nbsp;")
                                    Else
                                        StreamObject.Write("<a name=""L" & cValue & """ >" & cValue & "</a>")
                                    End If
                                Case "SPECT_ID"
                                    If cValue = "" Then
                                        StreamObject.Write("&nbsp;")
                                    Else
                                        StreamObject.Write("<a href=""#L" & cValue & """ >" & cValue & "</a>")
                                    End If
                                Case Else
                                    If cValue = "" Then
                                        StreamObject.Write("&nbsp;")
                                    Else
                                        StreamObject.Write(cValue)
                                    End If
                            End Select
                        Else
                            StreamObject.Write("&nbsp;")
                        End If
                        StreamObject.Write("</td>")
                    Next
                    StreamObject.WriteLine("</tr>")
                End If
            Next
            StreamObject.WriteLine("</table>")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    '''   Export an HTML-File to the Clipboard
    ''' </summary>
    Public Shared Sub export_to_html(ByVal HeaderText As String,
                                     ByVal _DataGridView As DataGridView,
                                     Optional ByVal OnlySelected As Boolean = False)
        ' Builds the same page as the file overload, but in memory, with visible columns in Index
        ' order and unrounded doubles, and then puts it on the clipboard. Any exception, such as a
        ' busy clipboard, ends the method without a message.
        Try
            Dim vText As New StringBuilder
            Dim ic As Integer
            Dim ix As New List(Of Integer)

            For ic = 0 To _DataGridView.ColumnCount - 1
                If _DataGridView.Columns(ic).Visible Then
                    ix.Add(ic)
                End If
            Next

            vText.AppendLine("<html>")
            vText.AppendLine("<head>")
            vText.AppendLine("<meta http-equiv=""content-type""content=""text/html; charset=UTF-8"">")
            vText.AppendLine("</head>")
            vText.AppendLine("<table border=""1"" bordercolor=""#000000"" style=""background-color:#FFFFFF""" &
                             " cellpadding=""2"" cellspacing=""0"">")
            vText.AppendLine("<caption align=""left"">" & HeaderText & "</caption><hr>")

            vText.AppendLine("<tr>")
            For Each i As Integer In ix
                ' AppendLine puts a line break inside each th and td, and HTML treats it as
                ' whitespace.
                vText.AppendLine("<th>")
                vText.AppendLine(_DataGridView.Columns(i).HeaderText)
                vText.AppendLine("</th>")
            Next
            vText.AppendLine("</tr>")

            Dim cValue As String = ""
            For row As Integer = 0 To _DataGridView.RowCount - 1
                If (_DataGridView.Rows(row).Selected And OnlySelected) Or Not OnlySelected Then
                    vText.AppendLine("<tr>")
                    For Each i As Integer In ix
                        vText.AppendLine("<td>")
                        If TypeOf (_DataGridView.Item(i, row).Value) Is Double Then
                            ' Doubles keep full precision here and use the installed UI culture,
                            ' so 52.34 stays "52,34" on a German system.
                            cValue = CDbl(_DataGridView.Item(i, row).Value).ToString(My.Computer.Info.InstalledUICulture)
                        Else
                            cValue = CStr(_DataGridView.Item(i, row).Value)
                        End If
                        If Not IsNothing(cValue) Then
                            If cValue = "" Then
                                vText.Append("&nbsp;")
                            Else
                                vText.Append(cValue)
                            End If
                        Else
                            vText.Append("&nbsp;")
                        End If
                        vText.Append("</td>")
                    Next
                    vText.AppendLine("</tr>")
                End If
            Next
            vText.AppendLine("</table>")
            vText.AppendLine("</html>")

            '*** Copy Text To Clipboard

            Dim clippy As New DataObject
            ' The page is offered as HTML with autoConvert True and, through SetText, as plain
            ' text holding the same markup, so a target without HTML support receives the tags as
            ' text.
            clippy.SetData(DataFormats.Html, True, vText.ToString)
            clippy.SetText(vText.ToString)
            ' Clearing first drops whatever formats the clipboard held before the new data object
            ' is set.
            Clipboard.Clear()
            Clipboard.SetDataObject(clippy)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    '''   Export Text to the Clipbord
    ''' </summary>
    Public Shared Sub export_to_TabSeparatedText(ByVal HeaderText As String,
                                     ByVal _DataGridView As DataGridView,
                                     Optional ByVal OnlySelected As Boolean = False)
        ' Produces one header line and one line for each passing row, with every field followed by
        ' a tab, so each line ends in a tab before CRLF. Empty or Nothing cells become a single
        ' space. Any exception ends the method without a message.
        Try
            Dim vText As New StringBuilder
            Dim intColC, intRowC As Integer
            Dim ix As New List(Of Integer)
            Dim cValue As String = ""

            ' Visible columns only, in Index order.
            For intColC = 0 To _DataGridView.ColumnCount - 1
                If _DataGridView.Columns(intColC).Visible Then
                    ix.Add(intColC)
                End If
            Next

            ' Every "." in a numeric cell is turned into this separator; other text is kept as it
            ' is. "52.3" becomes "52,3" under a German UI culture.
            Dim decimalSeparator As String = My.Computer.Info.InstalledUICulture.NumberFormat.NumberDecimalSeparator

            For Each intColC In ix
                vText.Append(_DataGridView.Columns(intColC).HeaderText & vbTab)
            Next
            vText.Append(vbCrLf)

            For intRowC = 0 To _DataGridView.RowCount - 1
                If (_DataGridView.Rows(intRowC).Selected And OnlySelected) Or Not OnlySelected Then
                    For Each intColC In ix
                        ' CStr uses the application culture here, so the invariant-culture test
                        ' below matches only values already written with "." or with no decimal
                        ' part: "52,3" from a German culture fails it and is copied unchanged.
                        cValue = CStr(_DataGridView.Item(intColC, intRowC).Value)

                        If Not IsNothing(cValue) Then
                            If cValue = "" Then
                                vText.Append(" " & vbTab)
                            ElseIf Double.TryParse(cValue, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, Nothing) Then
                                vText.Append(cValue.Replace(".", decimalSeparator) & vbTab)
                            Else
                                vText.Append(cValue & vbTab)
                            End If
                        Else
                            vText.Append(" " & vbTab)
                        End If
                    Next
                    vText.Append(vbCrLf)
                End If
            Next
            '*** Copy Text To Clipboard
            Dim clippy As New DataObject
            clippy.SetData(DataFormats.StringFormat, True, vText.ToString)
            Clipboard.Clear()
            Clipboard.SetDataObject(clippy)

            ' SetText replaces the clipboard content set just above with the same text, stored as
            ' Unicode text.
            Clipboard.SetText(vText.ToString)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    '''   Copy the DataGridView to the Clipboard as UnicodeText
    ''' </summary>
    Public Shared Sub CopyDGVToClipboard(ByVal DGV As DataGridView, Optional ByVal _Selected As Boolean = False)
        ' Not wrapped in Try, so a clipboard failure or two columns sharing a Name (Dictionary.Add
        ' throws ArgumentException) reaches the caller. Values are appended through their
        ' ToString, so a Nothing cell gives an empty field and numbers follow the current culture.
        Dim strResult As New StringBuilder
        Dim dicColumns As New Dictionary(Of String, String)


        '** process column headers **
        For Each aColumn As DataGridViewColumn In DGV.Columns
            If aColumn.Visible Then
                ' The dictionary maps Name to HeaderText; only its keys are used below, to look up
                ' each row's cells by column Name.
                dicColumns.Add(aColumn.Name, aColumn.HeaderText)

                ' Only CRLF pairs are removed from header text; a lone LF remains.
                strResult.Append(aColumn.HeaderText.Replace(vbNewLine, ""))
                strResult.Append(vbTab)
            End If
        Next
        strResult.Append(Environment.NewLine)

        '** process the rows **

        If _Selected Then
            'only selected rows
            For Each aRow As DataGridViewRow In DGV.SelectedRows
                ' Rows come from the grid's SelectedRows collection rather than from testing each
                ' row's Selected flag as the other exports do.
                For Each aColumn As KeyValuePair(Of String, String) In dicColumns
                    strResult.Append(aRow.Cells(aColumn.Key).Value)
                    strResult.Append(vbTab)
                Next
                strResult.Append(Environment.NewLine)
            Next
        Else
            'all rows
            For Each aRow As DataGridViewRow In DGV.Rows
                For Each aColumn As KeyValuePair(Of String, String) In dicColumns
                    strResult.Append(aRow.Cells(aColumn.Key).Value)
                    strResult.Append(vbTab)
                Next
                strResult.Append(Environment.NewLine)
            Next
        End If

        ' The text is stored under DataFormats.Text only, replacing the previous clipboard
        ' content.
        Clipboard.SetData(DataFormats.Text, strResult.ToString)
    End Sub

    ''' <summary>
    '''     Export DataGridView Content to CSV
    ''' </summary>
    Public Shared Sub ExportDGVToCSV(ByVal strExportFileName As String, ByVal DataGridView As DataGridView, Optional ByVal blnWriteColumnHeaderNames As Boolean = False, Optional ByVal strDelimiterType As String = ",")
        ' Writes every column, hidden ones included, in Index order to a UTF-16 file
        ' (Encoding.Unicode, with byte order mark). An existing file is overwritten, not appended
        ' to. Errors are shown in a message box.
        Try
            Using strOutputFile As New StreamWriter(strExportFileName, False, System.Text.Encoding.Unicode)
            Dim intRowIdx As Integer
            Dim intColumnIdx As Integer
            Dim strDelimeter As String = strDelimiterType
            Dim intMaxColumnIdx As Integer = DataGridView.Columns.Count - 1
            Dim strLineOut As String = ""
            Dim tmpCultureName As String = My.Application.Culture.Name

            ' Under the invariant culture, CStr writes doubles with "." as the decimal separator
            ' whatever the user's settings, e.g. "52.3" rather than "52,3". The previous culture
            ' is set back when writing ends.
            My.Application.ChangeCulture("")
            Try

            ' The header line uses each column's Name, with any delimiter characters removed.
            If blnWriteColumnHeaderNames Then
                For intColumnIdx = 0 To intMaxColumnIdx
                    ' IIf puts the delimiter after every column but the last: columns A, B, C give
                    ' "A,B,C" with no trailing comma.
                    strLineOut = strLineOut & Replace(DataGridView.Columns(intColumnIdx).Name, strDelimeter, "") & IIf(intColumnIdx < intMaxColumnIdx, strDelimeter, "")
                Next intColumnIdx
                strOutputFile.WriteLine(strLineOut)

            End If

            For intRowIdx = 0 To DataGridView.Rows.Count - 1
                strLineOut = ""
                For intColumnIdx = 0 To intMaxColumnIdx
                    ' A DBNull cell adds only the delimiter and leaves an empty field: values 1,
                    ' DBNull, 3 give "1,,3".
                    If Not IsDBNull(DataGridView.Rows(intRowIdx).Cells(intColumnIdx).Value) Then
                        ' The delimiter is deleted from each value instead of being quoted: with
                        ' ",", the text "1,5" is written as "15". Under the invariant culture a
                        ' double 1.5 becomes "1.5", so a "," delimiter does not meet a decimal
                        ' comma.
                        strLineOut = strLineOut & Replace(CStr(DataGridView.Rows(intRowIdx).Cells(intColumnIdx).Value), strDelimeter, "") & IIf(intColumnIdx < intMaxColumnIdx, strDelimeter, "")
                    Else
                        strLineOut += IIf(intColumnIdx < intMaxColumnIdx, strDelimeter, "")
                    End If
                Next intColumnIdx
                ' The replacement runs over the whole line, so NaN doubles become "-", and text
                ' that contains "NaN" changes too: "NaNo" becomes "-o".
                strOutputFile.WriteLine(strLineOut.Replace("NaN", "-"))
            Next intRowIdx
            strOutputFile.Close()
            Finally
                ' Runs even when writing throws, so the caller's culture is back in place before
                ' the outer Catch shows the message.
                My.Application.ChangeCulture(tmpCultureName)
            End Try
            End Using

        Catch excError As Exception
            MsgBox(excError.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Works like ExportDGVToCSV, except that the header line uses each column's HeaderText instead
    ''' of its Name.
    ''' </summary>
    Public Shared Sub ExportDGVToCSV_with_HeaderText(ByVal strExportFileName As String, ByVal DataGridView As DataGridView, Optional ByVal blnWriteColumnHeaderNames As Boolean = False, Optional ByVal strDelimiterType As String = ",")
        Try
            Using strOutputFile As New StreamWriter(strExportFileName, False, System.Text.Encoding.Unicode)
            Dim intRowIdx As Integer
            Dim intColumnIdx As Integer
            Dim strDelimeter As String = strDelimiterType
            Dim intMaxColumnIdx As Integer = DataGridView.Columns.Count - 1
            Dim strLineOut As String = ""

            Dim tmpCultureName As String = My.Application.Culture.Name

            My.Application.ChangeCulture("")
            Try

            If blnWriteColumnHeaderNames Then
                For intColumnIdx = 0 To intMaxColumnIdx
                    ' Only the delimiter is stripped from HeaderText; other characters, line
                    ' breaks included, are written as they are.
                    strLineOut = strLineOut & Replace(DataGridView.Columns(intColumnIdx).HeaderText, strDelimeter, "") & IIf(intColumnIdx < intMaxColumnIdx, strDelimeter, "")
                Next intColumnIdx
                strOutputFile.WriteLine(strLineOut)

            End If

            For intRowIdx = 0 To DataGridView.Rows.Count - 1
                strLineOut = ""
                For intColumnIdx = 0 To intMaxColumnIdx
                    If Not IsDBNull(DataGridView.Rows(intRowIdx).Cells(intColumnIdx).Value) Then
                        strLineOut = strLineOut & Replace(CStr(DataGridView.Rows(intRowIdx).Cells(intColumnIdx).Value), strDelimeter, "") & IIf(intColumnIdx < intMaxColumnIdx, strDelimeter, "")
                    Else
                        strLineOut += IIf(intColumnIdx < intMaxColumnIdx, strDelimeter, "")
                    End If
                Next intColumnIdx
                strOutputFile.WriteLine(strLineOut.Replace("NaN", "-"))
            Next intRowIdx
            strOutputFile.Close()
            Finally
                My.Application.ChangeCulture(tmpCultureName)
            End Try
            End Using

        Catch excError As Exception
            MsgBox(excError.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Writes only selected rows. As in ExportDGVToCSV, numbers are written under the invariant
    ''' culture, e.g. "52.3".
    ''' </summary>
    Public Shared Sub ExportDGVToCSV_only_SelectedRows(ByVal strExportFileName As String, ByVal DataGridView As DataGridView, Optional ByVal blnWriteColumnHeaderNames As Boolean = False, Optional ByVal strDelimiterType As String = ",")
        ' The header is written when requested even if no row is selected, so an empty selection
        ' gives a file holding only the header, or an empty file.
        Try
            Using strOutputFile As New StreamWriter(strExportFileName, False, System.Text.Encoding.Unicode)
            Dim intRowIdx As Integer
            Dim intColumnIdx As Integer
            Dim strDelimeter As String = strDelimiterType
            Dim intMaxColumnIdx As Integer = DataGridView.Columns.Count - 1
            Dim strLineOut As String = ""
            Dim tmpCultureName As String = My.Application.Culture.Name

            My.Application.ChangeCulture("")
            Try

            If blnWriteColumnHeaderNames Then
                For intColumnIdx = 0 To intMaxColumnIdx
                    strLineOut = strLineOut & Replace(DataGridView.Columns(intColumnIdx).Name, strDelimeter, "") & IIf(intColumnIdx < intMaxColumnIdx, strDelimeter, "")
                Next intColumnIdx
                strOutputFile.WriteLine(strLineOut)

            End If

            For intRowIdx = 0 To DataGridView.Rows.Count - 1
                ' Rows are tested in grid order, so the output keeps the grid's row order whatever
                ' order they were selected in.
                If DataGridView.Rows(intRowIdx).Selected Then
                    strLineOut = ""
                    For intColumnIdx = 0 To intMaxColumnIdx
                        ' Each cell goes straight through CStr, without the DBNull branch of
                        ' ExportDGVToCSV.
                        strLineOut = strLineOut & Replace(CStr(DataGridView.Rows(intRowIdx).Cells(intColumnIdx).Value), strDelimeter, "") & IIf(intColumnIdx < intMaxColumnIdx, strDelimeter, "")
                    Next intColumnIdx
                    strOutputFile.WriteLine(strLineOut.Replace("NaN", "-"))
                End If
            Next intRowIdx
            strOutputFile.Close()
            Finally
                My.Application.ChangeCulture(tmpCultureName)
            End Try
            End Using

        Catch excError As Exception
            MsgBox(excError.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

#End Region

#Region "Untersuchungen auf Überschneidung, Längen und Flächenberechnung "

    ''' <summary>
    ''' Builds an offset outline around the polygon XAPE/YAPE of StpZahl points. For each edge it
    ''' keeps the ThickLine segment whose midpoint INSIDE rates 4, then intersects consecutive kept
    ''' segments to get corners. It returns the corners closed in FSPKoord, with spIndex as their
    ''' count including the repeated first point. If a corner is not rated 4, validflag turns False
    ''' and the routine stops early. With StpZahl 0 or less, only validflag is set (True).
    ''' </summary>
    Friend Sub GenBuffer(ByRef XAPE() As Double, ByRef YAPE() As Double, ByVal StpZahl As Integer,
                         ByVal Offset As Double, ByRef FSPKoord() As Coord, ByRef spIndex As Integer,
                         ByRef validflag As Boolean)

        Dim Index As Integer
        Dim Scheit As Coord()
        Dim I As Integer

        Dim Schnitt As Boolean
        Dim SKX As Double
        Dim SKY As Double

        Dim LocV As Integer

        Dim XA1 As Double
        Dim YA1 As Double

        Dim XE1 As Double
        Dim YE1 As Double

        Dim XA2 As Double
        Dim YA2 As Double

        Dim XE2 As Double
        Dim YE2 As Double

        validflag = True

        If StpZahl > 0 Then
            ' Each edge adds at most two points, so 2*StpZahl+1 slots are enough for the segments,
            ' and FSPKoord has room for the corners plus the closing copy.
            ReDim Scheit(2 * StpZahl)
            ReDim FSPKoord(2 * StpZahl)

            Index = 0
            ' Only consecutive points are joined, J-1 to J; the last point is not joined back to
            ' point 0 here.
            For J As Integer = 1 To StpZahl - 1
                Dim CurrOFF_XA As Double = XAPE(J - 1)
                Dim CurrOFF_YA As Double = YAPE(J - 1)
                Dim CurrOFF_XE As Double = XAPE(J)
                Dim CurrOFF_YE As Double = YAPE(J)
                ' ThickLine returns two segments built from the edge and Offset, one in
                ' XA1/YA1–XE1/YE1 and one in XA2/YA2–XE2/YE2.
                ThickLine(CurrOFF_XA, CurrOFF_YA, CurrOFF_XE, CurrOFF_YE, Offset, XA1, YA1, XE1, YE1, XA2, YA2, XE2, YE2)

                P11.X = XA1
                P11.Y = YA1
                P22.X = XE1
                P22.Y = YE1
                P33.X = MidLine(P11, P22).X
                P33.Y = MidLine(P11, P22).Y

                ' Only the midpoint of a candidate segment is tested; the first segment is kept in
                ' its own direction when INSIDE gives 4 for it.
                INSIDE(XAPE, YAPE, StpZahl - 1, P33.X, P33.Y, LocV)

                If LocV = 4 Then
                    P11.X = XA1
                    P11.Y = YA1
                    P22.X = XE1
                    P22.Y = YE1
                    Scheit(Index).X = P11.X
                    Scheit(Index).Y = P11.Y
                    Index += 1
                    Scheit(Index).X = P22.X
                    Scheit(Index).Y = P22.Y
                    Index += 1
                Else
                    ' The second segment is tried with its end point first and, if kept, stored in
                    ' that reversed order. An edge where neither midpoint gets 4 adds no points,
                    ' so Index is always twice the number of kept segments.
                    P11.X = XE2
                    P11.Y = YE2
                    P22.X = XA2
                    P22.Y = YA2
                    P33.X = MidLine(P11, P22).X
                    P33.Y = MidLine(P11, P22).Y

                    INSIDE(XAPE, YAPE, StpZahl - 1, P33.X, P33.Y, LocV)

                    If LocV = 4 Then
                        P11.X = XE2
                        P11.Y = YE2
                        P22.X = XA2
                        P22.Y = YA2
                        Scheit(Index).X = P11.X
                        Scheit(Index).Y = P11.Y
                        Index += 1
                        Scheit(Index).X = P22.X
                        Scheit(Index).Y = P22.Y
                        Index += 1
                    End If
                End If
            Next

            spIndex = 0
            ' Consecutive kept segments, points I–I+1 and I+2–I+3, are intersected pairwise. With
            ' three kept segments, Index is 6 and the loop runs for I = 0 and 2.
            For I = 0 To Index - 3 Step 2

                Schnitt = LINE_INTERSECTION(Scheit(I).X, Scheit(I).Y,
                              Scheit(I + 1).X, Scheit(I + 1).Y,
                              Scheit(I + 2).X, Scheit(I + 2).Y,
                              Scheit(I + 3).X, Scheit(I + 3).Y, SKX, SKY)

                ' A point is added only when LINE_INTERSECTION returns False and INSIDE reports
                ' the resulting point as 4. Any other INSIDE result stops the routine, leaving
                ' FSPKoord and spIndex as far as they got and validflag False.
                If Not Schnitt Then
                    INSIDE(XAPE, YAPE, StpZahl - 1, SKX, SKY, LocV)
                    If LocV = 4 Then
                        FSPKoord(spIndex).X = SKX
                        FSPKoord(spIndex).Y = SKY
                        spIndex += 1
                    Else
                        validflag = False
                        Exit Sub
                    End If
                End If
            Next

            Schnitt = LINE_INTERSECTION(Scheit(I).X, Scheit(I).Y,
                              Scheit(I + 1).X, Scheit(I + 1).Y,
                              Scheit(0).X, Scheit(0).Y,
                              Scheit(1).X, Scheit(1).Y, SKX, SKY)

            If Not Schnitt Then
                ' The closing corner is used only when both coordinates are positive; otherwise it
                ' is skipped without touching validflag.
                If SKX > 0 And SKY > 0 Then
                    INSIDE(XAPE, YAPE, StpZahl - 1, SKX, SKY, LocV)
                    If LocV = 4 Then
                        FSPKoord(spIndex).X = SKX
                        FSPKoord(spIndex).Y = SKY
                        spIndex += 1
                    Else
                        validflag = False
                        Exit Sub
                    End If
                End If
            End If

            ' The first corner is copied to the end to close the outline, and spIndex counts this
            ' copy too: three corners give spIndex 4.
            FSPKoord(spIndex).X = FSPKoord(0).X
            FSPKoord(spIndex).Y = FSPKoord(0).Y
            spIndex += 1

        End If

    End Sub

    ''' <summary>
    ''' Approximates an arc around (XMP, YMP) by chords of a regular AnzEcken-gon. The start vector
    ''' points Radius straight up from the centre and is rotated by WCurr degrees: at 0 the point is
    ''' (XMP, YMP+Radius), and at 90 it is (XMP-Radius, YMP). Each pass writes one chord from WCurr
    ''' to WCurr+DeltaWinkel, rounded to 2 decimals. The caller must size Seg for all chords.
    ''' </summary>
    Friend Sub Vieleck_Segment(ByVal AnzEcken As Integer, ByVal AnfWinkel As Double, ByVal EndWinkel As Double,
                               ByVal Radius As Double, ByVal XMP As Double, ByVal YMP As Double,
                               ByRef SegZahl As Integer, ByRef Seg() As Geometrie.Segment)

        Dim DeltaWinkel As Double
        Dim Rad As Double
        Dim X, Y, DX, DY As Double
        Dim X1, Y1 As Double
        Dim WCurr As Double

        ' With AnzEcken 4, DeltaWinkel is 90.
        DeltaWinkel = 360 / AnzEcken
        Rad = Math.PI / 180
        X = XMP
        Y = YMP
        X1 = X
        Y1 = Y + Radius
        SegZahl = 0

        WCurr = AnfWinkel
        Do
            DX = X1 - X
            DY = Y1 - Y
            ' This is the standard 2D rotation of (DX, DY) about the centre, with degrees turned
            ' into radians through Rad = π/180.
            Dim NX As Double = Math.Round(DX * Math.Cos(WCurr * Rad) - DY * Math.Sin(WCurr * Rad) + X, 2)
            Dim NY As Double = Math.Round(DX * Math.Sin(WCurr * Rad) + DY * Math.Cos(WCurr * Rad) + Y, 2)

            Seg(SegZahl).X1 = NX
            Seg(SegZahl).Y1 = NY

            WCurr = WCurr + DeltaWinkel
            NX = Math.Round(DX * Math.Cos(WCurr * Rad) - DY * Math.Sin(WCurr * Rad) + X, 2)
            NY = Math.Round(DX * Math.Sin(WCurr * Rad) + DY * Math.Cos(WCurr * Rad) + Y, 2)

            Seg(SegZahl).X2 = NX
            Seg(SegZahl).Y2 = NY

            SegZahl = SegZahl + 1

            ' The test comes after writing, so the last chord may run past EndWinkel. AnzEcken 4,
            ' AnfWinkel 0 and EndWinkel 180 write chords 0–90, 90–180 and 180–270, then stop at
            ' WCurr 270. At least one chord is always written.
            If WCurr > EndWinkel Then Exit Do

        Loop
        ' SegZahl ends as the index of the last chord written, one less than the count: 2 in the
        ' example above.
        SegZahl = SegZahl - 1

    End Sub

    ''' <summary>
    '''     Steht der Prüfpunkt innerhalb dieses Gebäudes
    ''' </summary>
    Friend Sub InsideDiesemGebaude(ByVal PrufX As Double, ByVal PrufY As Double, ByVal KGeb As Integer,
                                   ByRef Loc1 As Integer)

        ' The building's StpZahl vertices are copied into arrays with upper bound StpZahl, so one
        ' spare slot stays 0. They go to INSIDE with StpZahl-1, as in GenBuffer, and Loc1 receives
        ' INSIDE's result unchanged. KGeb must be a valid BuildingObject index.
        Dim x(BuildingObject(KGeb).StpZahl) As Double
        Dim y(BuildingObject(KGeb).StpZahl) As Double

        For j As Integer = 0 To BuildingObject(KGeb).StpZahl - 1
            x(j) = BuildingObject(KGeb).x1(j)
            y(j) = BuildingObject(KGeb).y1(j)
        Next

        INSIDE(x, y, BuildingObject(KGeb).StpZahl - 1, PrufX, PrufY, Loc1)

    End Sub

#End Region

End Class
