''' <summary>
''' Reads a tab-separated grid file, made of header lines for origin, cell size, GAKRX/GAKRY and
''' dimensions followed by rows of values, and writes the same data out as an ESRI ASCII grid. The
''' nested dmna_Grid class keeps the header values and the parsed rows in private fields, so
''' Load_dmna must run before ConvertToASCII_Grid. If the converter runs first, it writes zero
''' dimensions and no rows. The nested QuellenParameter class declares no members.
''' </summary>
Public Class Austal2000

    Public Class QuellenParameter


    End Class

    Class dmna_Grid

        Private _XMIN As Double
        Private _YMIN As Double
        Private _DELTA As Single
        Private _GAKRX As Double
        Private _GAKRY As Double
        ''' <summary>
        ''' Column and row counts come from the second and third tab-separated fields of the hghb
        ''' line. They stay zero if that line is missing or has too few fields.
        ''' </summary>
        Private anzX As Integer
        Private anzY As Integer
        ''' <summary>
        ''' False while header lines are parsed. It becomes true at the first line that is exactly
        ''' "*", and from then on every line is handled as data.
        ''' </summary>
        Private KopfEnde As Boolean
        ''' <summary>
        ''' Parsed data rows in file order, each sized to anzX. They are written out in the same
        ''' order.
        ''' </summary>
        Private _Array As New List(Of Single())

        Sub Load_dmna(ByVal Path As String)
            Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(Path)
                KopfEnde = False
                MyReader.Delimiters = New String() {vbTab}
                MyReader.TrimWhiteSpace = True
                While Not MyReader.EndOfData

                    Dim dummyRow As String
                    Dim dummyStr() As String
                    Dim dummyStr2() As String
                    Dim strSplit As Char()
                    Dim Wertezeile As Single()
                    Dim WertezeilenZähler As Integer

                    dummyRow = ""
                    dummyRow = MyReader.ReadLine()


                    'AUE Format, wo div. Angaben zu Beginn stehen
                    If Not KopfEnde Then
                        ' Substring skips the key plus one separator character (4+1 for XMIN and
                        ' YMIN, 5+1 for the five-letter keys). Val reads the leading number and
                        ' ignores the rest, giving 0 when nothing numeric follows.
                        If dummyRow.Contains("XMIN") Then _XMIN = Val(dummyRow.Substring(5))
                        If dummyRow.Contains("YMIN") Then _YMIN = Val(dummyRow.Substring(5))
                        If dummyRow.Contains("DELTA") Then _DELTA = Val(dummyRow.Substring(6))
                        If dummyRow.Contains("GAKRX") Then _GAKRX = Val(dummyRow.Substring(6))
                        If dummyRow.Contains("GAKRY") Then _GAKRY = Val(dummyRow.Substring(6))
                        If dummyRow.Contains("hghb") Then
                            dummyStr = dummyRow.Split(vbTab)
                            If dummyStr.Length >= 2 Then
                                anzX = dummyStr(1)
                                If dummyStr.Length >= 3 Then anzY = dummyStr(2)
                            End If
                        End If

                        If dummyRow = "*" Then KopfEnde = True
                    Else


                        ' Within the data section, any line containing "***" is skipped.
                        If dummyRow.Contains("***") Then
                            Continue While
                        End If
                        'Trim() entfernt Tabs und sonstige Steuerzeichen von Anfang und Ende
                        dummyRow = dummyRow.Trim()

                        strSplit = {vbTab, " "c, " "c, " "c, ";"c}
                        dummyStr2 = dummyRow.Split(strSplit)
                        ' A row is kept only when the raw split yields at least anzX fields, and
                        ' empty fields from repeated separators count toward that length. Only
                        ' non-empty fields are stored. For example, with anzX = 3, "1.5  2 3"
                        ' splits into four fields, one of them empty, and stores {1.5, 2, 3}.
                        If dummyStr2.Length >= anzX Then
                            ReDim Wertezeile(0 To anzX - 1)

                            WertezeilenZähler = 0
                            For Each a In dummyStr2
                                If Not a = "" Then
                                    Wertezeile(WertezeilenZähler) = Val(a)
                                    WertezeilenZähler += 1
                                End If
                            Next
                            _Array.Add(Wertezeile)
                        End If
                    End If
                End While
            End Using
        End Sub

        Sub ConvertToASCII_Grid()

            ' Output goes to this fixed path, and any existing file there is overwritten.
            Dim Path = "C:\Test_DMNA_Grd.grd"
            Dim sw As New System.IO.StreamWriter(Path)
            sw.WriteLine("ncols" & vbTab & anzX)
            sw.WriteLine("nrows" & vbTab & anzY)
            ' The lower-left corner is the sum of the offset and the minimum. For example, GAKRX
            ' 1000 and XMIN 200 give an xllcorner of 1200.
            sw.WriteLine("xllcorner" & vbTab & _GAKRX + _XMIN)
            sw.WriteLine("yllcorner" & vbTab & _GAKRY + _YMIN)
            sw.WriteLine("cellsize" & vbTab & _DELTA)
            sw.WriteLine("NODATA_value" & "  " & "-9999")

            Dim j As Integer
            j = 0
            ' Each stored row becomes one output line of space-separated values. LTrim removes
            ' only leading blanks, so each line keeps its trailing space.
            For Each a As Single() In _Array
                Dim ld As New Text.StringBuilder
                For Each b As Single In a
                    ld.Append(b & " ")
                Next
                sw.WriteLine(LTrim(ld.ToString))
                j += 1
            Next

            sw.Close()
        End Sub

    End Class

End Class
