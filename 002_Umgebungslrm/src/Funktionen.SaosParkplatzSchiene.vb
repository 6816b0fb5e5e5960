' Helpers for importing noise-source data into GIS layers and for working with those layers. Rows
' from a source list arrive as split text arrays. Element 0 gives the number, element 1 the name,
' and element 2 a key into the Park or Schiene1 lookup dictionaries, whose values fill the shape
' fields. UZeile is a key into Umrisse, whose element 2 holds the height text. Spectrum rows are
' converted into objects and added to the shared Spek_dB and RSpek_dB collections. Other helpers
' write a grid as an HTML table, parse coordinate text into offset GIS points, convert bitmaps to
' and from Base64, and split the active layer's shapes along a selection line while recording undo
' items.
Imports System.IO
Imports System.Math 
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Labels
Imports devDept.Graphics
Imports TatukGIS.NDK
Imports BibliothekSZS = SzsBibliothek.SzsBib 
Imports Parser.EvalClass
Imports Umgebungslärm.RSpekternClass
Imports System.Resources


Partial Public Class Funktionen

    ''' <summary>
    ''' Writes one HTML table: a header row, then one row per grid row. Both use the same
    ''' visible-column index list. If anything throws, the message is shown in a box and the stream
    ''' keeps whatever part of the table was already written.
    ''' </summary>
    Public Shared Sub WriteHtml_Table(ByRef StreamObject As StreamWriter, HeaderText As String, ByRef _DataGridView As DataGridView, Optional OnlySelected As Boolean = False)
        'html tablelle aus Datengridview erzeugen

        Try
            
            ' Visible column indices in grid order, so headers and cells map to the same columns.
            Dim Cols As New List(Of Integer)
            'nur sichtbare Spalten
            For i As Integer = 0 To _DataGridView.ColumnCount - 1
                If _DataGridView.Columns.Item(i).Visible = True Then Cols.Add(i)
            Next

            ' Double-quote character, used to build the quoted HTML attribute values below.
            Dim sign As String = ChrW(34)
            StreamObject.WriteLine("<font size=" & sign & "1" & sign & ">")
            StreamObject.WriteLine("<table style=" & sign & "font-size:8pt;&" & sign & "border=" & sign & "1" & sign & " frame=" & sign & "box" & sign & " rules=" & sign & "all" & sign & ">")
            StreamObject.WriteLine("<tr>")

            'Spaltenüberschriften
            For ii As Integer = 0 To Cols.Count - 1
                StreamObject.Write("<th>")
                ' "&" is escaped first; otherwise the "&lt;" and "&gt;" produced afterwards would
                ' be turned into "&amp;lt;" and "&amp;gt;".
                StreamObject.Write(_DataGridView.Columns.Item(Cols.Item(ii)).HeaderText.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;"))
                StreamObject.Write("</th>")
            Next
            StreamObject.WriteLine("</tr>")

            Dim txt As String
            Dim jj As Integer
            txt = ""

            'Daten
            For ii As Integer = 0 To _DataGridView.RowCount - 1
                ' A row is written when OnlySelected is False, or when OnlySelected is True and
                ' the row is selected.
                If (_DataGridView.Rows.Item(ii).Selected And OnlySelected) Or OnlySelected = False Then
                    StreamObject.WriteLine("<tr>")
                    For jj = 0 To Cols.Count - 1
                        StreamObject.Write("<td>")
                        txt = ""
                        ' DBNull cells write a non-breaking space here, and txt stays empty.
                        If IsDBNull(_DataGridView.Item(Cols.Item(jj), ii).Value) = False Then
                            If TypeOf (_DataGridView.Item(Cols.Item(jj), ii).Value) Is Double Then
                                ' Doubles are rounded to one decimal and formatted with the
                                ' installed UI culture, e.g. 12.345 becomes "12.3", or "12,3"
                                ' under a culture that uses a comma separator.
                                txt = Math.Round(CDbl(_DataGridView.Item(Cols.Item(jj), ii).Value), 1).ToString(My.Computer.Info.InstalledUICulture)
                            Else
                                txt = CStr(_DataGridView.Item(Cols.Item(jj), ii).Value)
                            End If
                        Else
                            StreamObject.Write("&nbsp;")
                        End If
                        ' Empty strings and Nothing (CStr gives "") become &nbsp;.
                        If txt = "" Then
                            StreamObject.Write("&nbsp;")
                        Else
                            StreamObject.Write(txt.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;"))
                        End If
                        StreamObject.Write("</td>")
                    Next
                    StreamObject.WriteLine("</tr>")
                End If
            Next
            StreamObject.WriteLine("</table>")
            StreamObject.WriteLine("</font>")
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the fields of aQuelle for a parking source and returns True. It returns False for
    ''' SAOS_Quellen_Art.Err or on any exception. Fields set before an exception stay set on the
    ''' shape.
    ''' </summary>
    Public Shared Function AddParkSource(ByVal QArt As SAOS_Quellen_Art, ByRef qlayer As TGIS_LayerSHP, ByRef aQuelle As TGIS_Shape, ByVal txt() As String, ByVal UZeile As Integer, ByRef Umrisse As Dictionary(Of Integer, String()), ByRef Park As Dictionary(Of Integer, String())) As Boolean
        'adds a SAOS Source to SHP-Layer for type Park
        
        If QArt = SAOS_Quellen_Art.Err Then Return False
        Dim wert As Double
        Dim valint As Integer

        ' The ReDim makes indices up to 30 readable, so short rows don't throw on txt(9) or
        ' txt(28). Added elements are Nothing, which VB compares equal to "", so they count as
        ' empty fields. Because txt is passed ByVal, the caller's array variable is not replaced.
        Try
            'falls Zeilen in quellen.lise fehlen z.B. Parkplätze
            ReDim Preserve txt(30)

            Select Case QArt
                Case SAOS_Quellen_Art.Flächenquelle
                    If Umrisse.ContainsKey(UZeile) Then
                        ' The height text in element 2 of the outline row decides between absolute
                        ' and relative Z1. Only area sources take a height here.
                        Dim Höhen As New SAOS_Höhen(Umrisse(UZeile)(2))
                        If Höhen.Absolut Then
                            aQuelle.SetField("Z1_Abs", Val(Höhen.Z1))
                        Else
                            aQuelle.SetField("Z1_Rel", Val(Höhen.Z1))
                        End If
                    End If
            End Select

            If txt(0) <> "" Then aQuelle.SetField("NR", txt(0))
            If txt(1) <> "" Then aQuelle.SetField("NAME", txt(1))
            aQuelle.SetField("EMI_TYPE", 1.0F) '1 für Parkplatz

            ' Val reads the leading number, e.g. "7 x" gives 7; text that doesn't start with a
            ' number gives 0, and all Park lookups are skipped. A nonzero key missing from Park
            ' throws KeyNotFoundException, which makes the function return False.
            valint = CType(Val(txt(2)), Integer)

            ' "AndAlso" checks valint first, so Park(valint) is not read when valint is 0. Comma is
            ' replaced because Val only accepts "." and stops at ",", so "12,5" would give 12.
            If valint <> 0 AndAlso Park(valint)(1) <> "" Then aQuelle.SetField("CALC_TYPE", Val(Park(valint)(1).Replace(",", ".")))
            If valint <> 0 AndAlso Park(valint)(2) <> "" Then
                ' Example: "72,5" becomes 72.5, and 72.5 - 36.2 gives 36.3 stored in LME_D. LME_N
                ' below uses the same offset.
                wert = Val(Park(valint)(2).Replace(",", ".")) - 36.2
                aQuelle.SetField("LME_D", wert)
            End If
            If valint <> 0 AndAlso Park(valint)(3) <> "" Then
                wert = Val(Park(valint)(3).Replace(",", ".")) - 36.2
                aQuelle.SetField("LME_N", wert)
            End If

            If valint <> 0 AndAlso Park(valint)(4) <> "" Then aQuelle.SetField("DP", Val(Park(valint)(4).Replace(",", ".")))
            'Ink 3om = 5col-26csv
            If valint <> 0 AndAlso Park(valint)(5) <> "" Then aQuelle.SetField("M_D", Val(Park(valint)(5).Replace(",", ".")))
            If valint <> 0 AndAlso Park(valint)(6) <> "" Then aQuelle.SetField("M_N", Val(Park(valint)(6).Replace(",", ".")))
            'nicht relevant für Schiene, Straße
            If valint <> 0 AndAlso Park(valint)(7) <> "" Then aQuelle.SetField("N", Val(Park(valint)(7).Replace(",", ".")))
            'A-ausbreitungsdämpfung nicht relevant für Parkplätze und Schiene f und Straße Ableitungsdämpfung
            If valint <> 0 AndAlso Park(valint)(8) <> "" Then aQuelle.SetField("F", Val(Park(valint)(8).Replace(",", ".")))

            'STrO-Zuschlag
            If valint <> 0 AndAlso Park(valint).Length > 10 Then
                ' The Length > 10 check guards index 10, so rows without that column skip KStrO. A
                ' row shorter than 9 entries still throws on the earlier indices and returns
                ' False.
                If Park(valint)(10) <> "" And valint <> 0 Then
                    aQuelle.SetField("KStrO", Val(Park(valint)(10).Replace(",", ".")))
                End If
            End If

            'zeitl. Intervall -time bei Quellen aufteilen
            'txt(12) bis txt(14) relevant für FQ  die anderen sind bei Park und FQ gleich
            If txt(9) <> "" Then aQuelle.SetField("SR", Val(txt(9).Replace(",", ".")))
            'variabel muss für FQ anders übergeben werden
            If txt(28) <> "" Then aQuelle.SetField("Picture", txt(28).Replace(vbNewLine, ""))

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Rail counterpart of AddParkSource, with the same padding, key lookup and failure handling.
    ''' It differs in three ways: line sources may also set Z2, values from Schiene1 are stored
    ''' without an offset, and EMIS_ID is stored as text.
    ''' </summary>
    Public Shared Function AddRailSource(ByVal QArt As SAOS_Quellen_Art, ByRef qlayer As TGIS_LayerSHP, ByRef aQuelle As TGIS_Shape, ByVal txt() As String, ByVal UZeile As Integer, ByRef Umrisse As Dictionary(Of Integer, String()), ByRef Schiene1 As Dictionary(Of Integer, String())) As Boolean
        'adds a SAOS Source to SHP-Layer for type straße and schiene

        If QArt = SAOS_Quellen_Art.Err Then Return False

        Dim nr As Integer
        Try
            'falls Zeilen in quellen.lise fehlen z.B. Parkplätze
            ReDim Preserve txt(30)
            Select Case QArt
                Case SAOS_Quellen_Art.Linienquelle
                    If Umrisse.ContainsKey(UZeile) Then
                        Dim Höhen As New SAOS_Höhen(Umrisse(UZeile)(2))
                        If Höhen.Absolut Then
                            aQuelle.SetField("Z1_Abs", Val(Höhen.Z1))
                            ' Z2 is written only when the height text supplies a second value.
                            If Höhen.Z2 <> "" Then aQuelle.SetField("Z2_Abs", Val(Höhen.Z2))
                        Else
                            aQuelle.SetField("Z1_Rel", Val(Höhen.Z1))
                            If Höhen.Z2 <> "" Then aQuelle.SetField("Z2_rel", Val(Höhen.Z2))
                        End If
                    End If
            End Select

            If txt(0) <> "" Then aQuelle.SetField("NR", txt(0))
            If txt(1) <> "" Then aQuelle.SetField("NAME", txt(1))
            aQuelle.SetField("EMI_TYPE", 1.0F)

            ' Val gives 0 for non-numeric keys, which skips every Schiene1 lookup; a nonzero key
            ' absent from the dictionary makes the function return False.
            nr = CType(Val(txt(2)), Integer)
            '2312|D|20-1
            If nr <> 0 AndAlso Schiene1(nr)(1) <> "" Then aQuelle.SetField("EMIS_ID", Schiene1(nr)(1))
            If nr <> 0 AndAlso Schiene1(nr)(2) <> "" Then aQuelle.SetField("LME_D", Val(Schiene1(nr)(2).Replace(",", ".")))
            If nr <> 0 AndAlso Schiene1(nr)(3) <> "" Then aQuelle.SetField("LME_N", Val(Schiene1(nr)(3).Replace(",", ".")))
            If nr <> 0 AndAlso Schiene1(nr)(4) <> "" Then aQuelle.SetField("CORR_BA", Val(Schiene1(nr)(4).Replace(",", ".")))
            If nr <> 0 AndAlso Schiene1(nr)(5) <> "" Then aQuelle.SetField("CORR_BR", Val(Schiene1(nr)(5).Replace(",", ".")))
            If nr <> 0 AndAlso Schiene1(nr)(6) <> "" Then aQuelle.SetField("CORR_CU", Val(Schiene1(nr)(6).Replace(",", ".")))

            'Schallleistung oder Schallleistung/m
            If txt(9) <> "" Then aQuelle.SetField("SR", Val(txt(9).Replace(",", ".")))
            'variabel muss für FQ anders übergeben werden
            If txt(28) <> "" Then aQuelle.SetField("Picture", txt(28).Replace(vbNewLine, ""))

            Return True

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts a time value by period. A negative value is read as its magnitude times 100; a
    ''' positive value is multiplied by 60. Night values are also scaled by Bez_Zeit_N. Any other
    ''' Tageszeit returns 0.
    ''' </summary>
    Public Shared Function Calc_Saos_Time(_time As Double, _D_E_N As Tageszeit, Bez_Zeit_N As Double) As Double
        'Zeitl Intervall _time is D_E_N Minuten
        'kWh auf Lm,e
        Dim result As Double
        Select Case _D_E_N
            Case Tageszeit.Day, Tageszeit.Evening_RecreationTime
                If _time < 0 Then
                    ' Example: -0.5 gives 50 / 60 ≈ 0.833, while 2 takes the other branch and
                    ' gives 120.
                    result = Abs(_time * 100) / 60 'D
                Else
                    result = _time * 60
                End If
            Case Tageszeit.Night
                If _time < 0 Then
                    ' Example: _time = -0.3 and Bez_Zeit_N = 1 give 30 / 3600 * 60 = 0.5; _time =
                    ' 0.5 with the same factor gives 30 in the branch below.
                    result = Abs(_time * 100) / 3600 * Bez_Zeit_N * 60
                Else
                    result = _time * Bez_Zeit_N * 60
                End If
        End Select
        Return result
    End Function

    ''' <summary>
    ''' Converts a text row into a spectrum and adds it to Spek_dB. Index 0 is the comment, indices
    ''' 1 to 8 are the band values, index 10 holds the conditions and index 11 the original text.
    ''' Index 9 is not read.
    ''' </summary>
    Public Shared Sub Add_Spektrum(ByVal Spektrum() As String, ByVal ID As String)
        'Spektren hinzufügen

        Dim _Spektrum As New SpekternClass.Spektrum
        ' The padding lets short rows leave missing bands at their defaults instead of throwing.
        ReDim Preserve Spektrum(11)
        If Spektrum(0) <> "" Then _Spektrum.Kommentar = Spektrum(0)
        _Spektrum.UID = ID
        ' Commas become dots because Val stops at a comma, e.g. "3,5" would otherwise give 3.
        If Spektrum(1) <> "" Then _Spektrum.S63 = Val(Spektrum(1).Replace(",", "."))
        If Spektrum(2) <> "" Then _Spektrum.S125 = Val(Spektrum(2).Replace(",", "."))
        If Spektrum(3) <> "" Then _Spektrum.S250 = Val(Spektrum(3).Replace(",", "."))
        If Spektrum(4) <> "" Then _Spektrum.S500 = Val(Spektrum(4).Replace(",", "."))
        If Spektrum(5) <> "" Then _Spektrum.S1000 = Val(Spektrum(5).Replace(",", "."))
        If Spektrum(6) <> "" Then _Spektrum.S2000 = Val(Spektrum(6).Replace(",", "."))
        If Spektrum(7) <> "" Then _Spektrum.S4000 = Val(Spektrum(7).Replace(",", "."))
        If Spektrum(8) <> "" Then _Spektrum.S8000 = Val(Spektrum(8).Replace(",", "."))
        If Spektrum(10) <> "" Then _Spektrum.Messbedingungen = Spektrum(10)
        ' Assigned without an emptiness check, so a short row stores Nothing here.
        _Spektrum.OrginalSpektrum = Spektrum(11)
        
        Spek_dB.AddSpektrum(_Spektrum)

    End Sub

    ''' <summary>
    ''' Same conversion as Add_Spektrum for reflection spectra: indices 0 to 8 only, added to
    ''' RSpek_dB.
    ''' </summary>
    Public Shared Sub Add_RSpektrum(ByVal Spektrum() As String, ByVal ID As String)
        'Reflexionsgrad hinzufügen
        Dim _Spektrum As New RSpekternClass.RSpektrum
        ReDim Preserve Spektrum(8)
        If Spektrum(0) <> "" Then _Spektrum.Kommentar = Spektrum(0)
        _Spektrum.UID = ID
        If Spektrum(1) <> "" Then _Spektrum.S63 = Val(Spektrum(1).Replace(",", "."))
        If Spektrum(2) <> "" Then _Spektrum.S125 = Val(Spektrum(2).Replace(",", "."))
        If Spektrum(3) <> "" Then _Spektrum.S250 = Val(Spektrum(3).Replace(",", "."))
        If Spektrum(4) <> "" Then _Spektrum.S500 = Val(Spektrum(4).Replace(",", "."))
        If Spektrum(5) <> "" Then _Spektrum.S1000 = Val(Spektrum(5).Replace(",", "."))
        If Spektrum(6) <> "" Then _Spektrum.S2000 = Val(Spektrum(6).Replace(",", "."))
        If Spektrum(7) <> "" Then _Spektrum.S4000 = Val(Spektrum(7).Replace(",", "."))
        If Spektrum(8) <> "" Then _Spektrum.S8000 = Val(Spektrum(8).Replace(",", "."))


        RSpek_dB.AddSpektrum(_Spektrum)

    End Sub

    ''' <summary>
    ''' Reads reflection spectra from XML. Each child element except "Zeilenzahl" becomes one
    ''' spectrum. Unlike Add_RSpektrum, commas are not replaced here, so "12,5" is read as 12.
    ''' </summary>
    Sub Load_RSpektren(ByVal xiter As XPathNodeIterator)
        Dim quellenNavigator As XPathNavigator
        Dim uid As Integer

        While xiter.MoveNext()
            quellenNavigator = xiter.Current.Clone()
            quellenNavigator.MoveToFirstChild()

            Do
                ' In a Do...Loop While, Continue Do jumps to the MoveToNext test, so the skipped
                ' node still advances the loop.
                If quellenNavigator.Name = "Zeilenzahl" Then Continue Do
                ' The UID is the element name without its first five characters, e.g. "abcde42"
                ' gives 42. A non-numeric remainder throws, and nothing here catches it.
                uid = CType(quellenNavigator.Name.Remove(0, 5), Integer)

                'daten
                Dim txt() As String = quellenNavigator.Value.Split(CChar(Chr(34)))
                Dim _Spektrum As New RSpekternClass.RSpektrum
                _Spektrum.Kommentar = txt(0)
                _Spektrum.UID = uid.ToString
                If txt(1) <> "" Then _Spektrum.S63 = Val(txt(1))
                If txt(2) <> "" Then _Spektrum.S125 = Val(txt(2))
                If txt(3) <> "" Then _Spektrum.S250 = Val(txt(3))
                If txt(4) <> "" Then _Spektrum.S500 = Val(txt(4))
                If txt(5) <> "" Then _Spektrum.S1000 = Val(txt(5))
                If txt(6) <> "" Then _Spektrum.S2000 = Val(txt(6))
                If txt(7) <> "" Then _Spektrum.S4000 = Val(txt(7))
                If txt(8) <> "" Then _Spektrum.S8000 = Val(txt(8))

                RSpek_dB.AddSpektrum(_Spektrum)


            Loop While quellenNavigator.MoveToNext()
        End While
    End Sub

    ''' <summary>
    ''' Parses coordinate text into points shifted by XGaus and YGaus. Any exception, or input too
    ''' short for the chosen branch, returns Nothing.
    ''' </summary>
    Public Shared Function SaosKoords(Koord As String, XGaus As Double, YGaus As Double, Optional PQuelle As Boolean = False) As List(Of TGIS_Point)
        'Koordinaten aus Schalltechn. Datei Übertragen
        'str = linie1.txt

        Try
            Dim m() As String = Koord.Trim.Split(CChar("/"))
            Dim v() As String
            Dim lstp As New List(Of TGIS_Point)


            If PQuelle = False Then
                ' Pairs are separated by "/" and the last part is ignored. Example: "1;2/3;4/"
                ' splits into three parts and gives two points, (1+XGaus, 2+YGaus) and (3+XGaus,
                ' 4+YGaus). "1;2/3;4" has only two parts and returns Nothing.
                If m.Length >= 3 Then
                    For i As Integer = 0 To m.Length - 2

                        v = m(i).Split(CChar(";"))
                        ' Parts that don't split into exactly two values are skipped. This branch
                        ' does not replace commas, so Val stops at them.
                        If v.Length = 2 Then
                            lstp.Add(TGIS_Utils.GisPoint(Val(v(0)) + XGaus, Val(v(1)) + YGaus))
                        End If
                    Next
                    Return lstp
                Else
                    Return Nothing
                End If
            Else
                Dim v1() As String
                ' Point sources hold a single "x;y" pair. Commas are replaced in this branch, and
                ' Koord is not trimmed.
                v1 = Koord.Split(CChar(";"))
                If v1.Length = 2 Then
                    lstp.Add(TGIS_Utils.GisPoint(Val(v1(0).Replace(",", ".")) + XGaus, Val(v1(1).Replace(",", ".")) + YGaus))
                Else
                    Return Nothing
                End If
                Return lstp
            End If


        Catch ex As Exception
            Return Nothing

        End Try
    End Function

    ''' <summary>
    ''' Encodes the image as BMP bytes in memory and returns them as a Base64 string.
    ''' </summary>
    Public Shared Function BitmapToBase64(image As Image) As String
        Dim str As String
        Dim ms As New MemoryStream()
        image.Save(ms, Imaging.ImageFormat.Bmp)
        str = Convert.ToBase64String(ms.ToArray())
        ms.Close()
        ms.Dispose()
        Return str
    End Function

    Private Function BitmapFromBase64(base64 As String) As Bitmap
        Dim img As Bitmap
        Dim ms As New MemoryStream(Convert.FromBase64String(base64))
        ' A Bitmap built from a stream needs that stream for its whole lifetime. Copying it into a
        ' new Bitmap lets the temporary bitmap and the stream be released.
        Using tmp As New Bitmap(ms)
            img = New Bitmap(tmp)
        End Using
        ms.Close()
        ms.Dispose()
        Return img
    End Function

    ''' <summary>
    ''' Splits every shape of the active vector layer that crosses the shape named 'SplitLine' in
    ''' the Selection layer. Originals are saved in a RestoreDeletedShps undo item and deleted. The
    ''' pieces are then added, and their UIDs are recorded in a clearShp undo item.
    ''' </summary>
    Public Shared Sub SplitLayerWithLine()
        ' The check compares only the direct base type name.
        If Form1.GIS.Get(Form1.ALayerName).GetType.BaseType.Name <> "TGIS_LayerVector" Then Exit Sub

        Dim SourceShp As TGIS_LayerVector = CType(Form1.GIS.Get(Form1.ALayerName), TGIS_LayerVector)

        Dim _ArrayList As New ArrayList
        Dim _Topologie As New TGIS_Topology
        Dim _A_SourceArc As TGIS_Shape
        Dim _Result As New List(Of ArrayList)
        Dim _Selectionlayer As TGIS_LayerVector
        Dim _Source As TGIS_Shape
        Dim _SplittedShape As TGIS_Shape
        Dim _Arc As TGIS_Shape
        Dim _UndoItem As New UndoItem
        Dim _UndoItem2 As New UndoItem
        Dim UID_FN As String = ""
        Dim calcuid As Boolean = False

        'für auto UID
        calcuid = LayerV.Is_Valid_Quellen_Layer(Form1.ALayerName)
        ' New GUIDs are written only when the layer passes the source-layer check and has a field
        ' mapped to "UID".
        If calcuid Then
            UID_FN = LayerV.LayerListe.Item(Form1.ALayerName).GetFeldName("UID")
            If UID_FN = "" Then
                calcuid = False
            End If
        End If

        _Selectionlayer = CType(Form1.GIS.Get("Selection"), TGIS_LayerVector)
        _Source = _Selectionlayer.FindFirst(_Selectionlayer.Extent, "Name='SplitLine'", Nothing, "", True)

        Dim lst As New List(Of Integer)
        _UndoItem.UndoArt = enmUndoArt.RestoreDeletedShps

        For Each _A_SourceArc In SourceShp.Loop(SourceShp.Extent, "", _Source, TGIS_Utils.GIS_RELATE_INTERSECT_INTERIOR_INTERIOR, True)
            _ArrayList = CType(_Topologie.SplitByArc(_A_SourceArc, CType(_Source, TGIS_ShapeArc), False), ArrayList)
            ' Shapes that the split doesn't divide are left untouched and get no undo entry.
            If _ArrayList.Count > 0 Then
                _Result.Add(_ArrayList)
            Else
                Continue For
            End If

            ' The copy keeps geometry and attributes, so the undo item can restore the shape
            ' exactly.
            _Arc = _A_SourceArc.CreateCopy
            _Arc.CopyFields(_A_SourceArc)
            _UndoItem.Shapes.Add(_Arc)
            lst.Add(_A_SourceArc.Uid)
        Next
        _UndoItem.LayerName = SourceShp.Name
        Form1.Undo.AddUndo = _UndoItem

        ' Deletion happens after the enumeration, so the layer is not changed while it is being
        ' looped over.
        For Each Id As Integer In lst
            SourceShp.Delete(Id)
        Next

        _UndoItem2.UndoArt = enmUndoArt.clearShp

        For Each _array As ArrayList In _Result
            For i As Integer = 0 To _array.Count - 1
                _SplittedShape = SourceShp.AddShape(CType(_array(i), TGIS_Shape), True)
                If calcuid = True Then
                    ' Each piece gets its own GUID, so pieces never share the original UID value.
                    _SplittedShape.SetField(UID_FN, Guid.NewGuid.ToString)
                End If
                _UndoItem2.shpUIDList.Add(_SplittedShape.Uid)
            Next

        Next
        _UndoItem2.LayerName = SourceShp.Name
        Form1.Undo.AddUndo = _UndoItem2


        ' The count is the number of source shapes that were split, not the number of resulting
        ' pieces.
        Form1.Notify(_Result.Count.ToString & " Item(s) splited.")
        Form1.GIS.Update()
    End Sub

End Class
