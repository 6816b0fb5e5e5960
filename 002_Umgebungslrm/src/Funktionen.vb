Imports TatukGIS.NDK
Imports System.Runtime.InteropServices
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics.Elements
Imports System.Reflection
Imports devDept.Serialization
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Text
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.Serialization.Formatters.Binary
Imports Eval3

Partial Public Class Funktionen
    ''' <summary>
    ''' Numeric identifiers of the Windows clipboard formats for a metafile picture (3) and an
    ''' enhanced metafile (14), as used by the Win32 clipboard API.
    ''' </summary>
    Public Const CF_METAFILEPICT As UInteger = 3
    Public Const CF_ENHMETAFILE As UInteger = 14


#Region "Deklaration von Funktionen aus DLLs"

    ''' <summary>
    ''' Win32 ExtractIconA from shell32: returns a handle to the icon at index nIconIndex inside the
    ''' given executable, DLL or icon file; the path is marshalled as an ANSI string.
    ''' </summary>
    <DllImport("shell32.dll", EntryPoint:="ExtractIconA", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Public Shared Function ExtractIcon(ByVal hInst As IntPtr, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszExeFileName As String, ByVal nIconIndex As Integer) As IntPtr
    End Function


#End Region

    ''' <summary>
    ''' Create a new window for showing RTF - formatted Text in a separate form.
    ''' </summary>
    Public Shared Function Show_RTF_Help_Window(rtf_resource As String) As Boolean
        ' Builds a plain resizable form that hosts a RichTextBox filling the whole client area,
        ' and loads the RTF text into it.
        Dim _form = New Form

        Dim rich_textbox As New RichTextBox
        rich_textbox.Dock = DockStyle.Fill

        Using memo As New IO.MemoryStream
            ' The RTF string is turned into UTF-8 bytes and put into a memory stream, because
            ' LoadFile reads from a stream rather than from a string.
            Dim bytes() As Byte = System.Text.Encoding.UTF8.GetBytes(rtf_resource)
            memo.Write(bytes, 0, bytes.Length)
            ' Rewinding is needed because Write leaves the position at the end; without it
            ' LoadFile would start reading past the data.
            memo.Seek(0, IO.SeekOrigin.Begin)

            rich_textbox.LoadFile(memo, RichTextBoxStreamType.RichText)
        End Using

        _form.Text = "MAPANDGIS - Hilfe"

        _form.Controls.Add(rich_textbox)
        _form.Width = 800
        _form.Height = 800
        ' Show is non-modal, so the call returns at once and the help window stays open next to
        ' the main form.
        _form.Show()
    End Function

    ''' <summary>
    ''' Splits expression at each delimiter that lies outside a qualifier pair; e.g. a,"b,c",d with
    ''' delimiter , and qualifier " gives a, "b,c", d, and the qualifiers are kept in the pieces. A
    ''' Nothing qualifier disables quoting, and ignoreCase applies to both matches.
    ''' </summary>
    Public Shared Function Split(ByVal expression As String, ByVal delimiter As String, ByVal qualifier As String, ByVal ignoreCase As Boolean) As String()
        Dim _returnValue As String()
        Dim inQualifier As Boolean = False
        Dim startPosition As Integer = 0
        Dim nextPosition As Integer = 0
        Dim resultStrings As New ArrayList

        For nextPosition = 0 To expression.Length - 1
            ' Each qualifier match flips the inside/outside state, so delimiters are only honoured
            ' while an even number of qualifiers has been seen.
            If (Not qualifier Is Nothing) AndAlso (nextPosition + qualifier.Length <= expression.Length) AndAlso (String.Compare(expression.Substring(nextPosition, qualifier.Length), qualifier, ignoreCase) = 0) Then
                inQualifier = Not inQualifier
            ElseIf (Not inQualifier) AndAlso (Not delimiter Is Nothing) AndAlso (nextPosition + delimiter.Length <= expression.Length) AndAlso (String.Compare(expression.Substring(nextPosition, delimiter.Length), delimiter, ignoreCase) = 0) Then
                ' The piece between the last cut and this delimiter is stored; a leading delimiter
                ' therefore produces an empty first element.
                resultStrings.Add(expression.Substring(startPosition, nextPosition - startPosition))
                ' The next scan starts right after the delimiter; Math.Max makes sure the position
                ' moves on by at least one character.
                startPosition = nextPosition + Math.Max(delimiter.Length, 1)
                ' Set one lower than startPosition because the For loop adds 1 before the next
                ' pass.
                nextPosition = startPosition - 1
            End If
        Next

        ' Text after the last delimiter is added only if it is non-empty, so "a," yields just "a"
        ' and an empty expression yields an empty array.
        If (startPosition < expression.Length) Then

            resultStrings.Add(expression.Substring(startPosition, expression.Length - startPosition))
        End If

        ' The ArrayList is copied into a String array sized to its count.
        _returnValue = New String(resultStrings.Count - 1) {}

        resultStrings.CopyTo(_returnValue)

        Return _returnValue
    End Function

    Public Shared Sub ExportDGVToCSV(ByVal strExportFileName As String, ByVal DataGridView As System.Windows.Forms.DataGridView, Optional ByVal blnWriteColumnHeaderNames As Boolean = False, Optional ByVal strDelimiterType As String = ",")
        ' The file is written in UTF-16 (Encoding.Unicode) and any existing file is overwritten.
        Dim sw As New StreamWriter(strExportFileName, False, System.Text.Encoding.Unicode)
        Try
        Dim strDelimiter As String = strDelimiterType
        Dim intLastColumnIdx As Integer = DataGridView.Columns.Count - 1
        Dim strTmp As String = ""
        Dim intRow As Integer
        Dim intCol As Integer
        If blnWriteColumnHeaderNames Then
            For intCol = 0 To intLastColumnIdx
                ' The header uses the column Name, not its HeaderText; the delimiter is removed
                ' from each name instead of being quoted, and no delimiter follows the last
                ' column.
                strTmp += Replace(DataGridView.Columns(intCol).Name, strDelimiter, "") & IIf(intCol < intLastColumnIdx, strDelimiter, "")
            Next
            sw.WriteLine(strTmp)
        End If
        For intRow = 0 To DataGridView.Rows.Count - 1
            strTmp = ""
            For intCol = 0 To intLastColumnIdx


                ' Cell values get the same treatment: each occurrence of the delimiter is deleted,
                ' so "1,5" with a comma delimiter is written as 15.
                strTmp += Replace(DataGridView.Rows(intRow).Cells(intCol).Value, strDelimiter, "") & IIf(intCol < intLastColumnIdx, strDelimiter, "")
            Next
            sw.WriteLine(strTmp)
        Next
        Finally
            ' Closing in Finally flushes and releases the file even when a cell access throws.
            sw.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes a line shapefile named LayerName into the project temp folder, with one arc per line
    ''' of the text file tmpgrid.asc. A private viewer instance holds the layer so that SaveData can
    ''' write it to disk. Field definitions come from the Höhenlinie list in LayerVerwaltung.
    ''' </summary>
    Public Shared Sub CrateHLShapefile(ByVal LayerName As String, Optional ByVal Simplify As Boolean = True)
        Dim _GIS As New TatukGIS.NDK.WinForms.TGIS_ViewerWnd
        Dim _LayerSHP As TGIS_LayerSHP
        Dim ZeilenString As String
        Dim Line As Integer
        ' Input file read below; it has to exist under the user's application data temp folder
        ' before this call.
        Dim TmpGridPath As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\tmpgrid.asc"
        Dim sr As StreamReader
        _LayerSHP = New TGIS_LayerSHP

        Dim ShpPfad As String = Module1.ProjSetup.General.PathToTempFolder & "\" & LayerName & ".shp"

        ' Any earlier shapefile of the same name is removed together with its companion files, so
        ' Build starts from scratch.
        If IO.File.Exists(ShpPfad) Then
            DeleteShapeFile(ShpPfad)
        End If

        _LayerSHP.DefaultShapeType = TGIS_ShapeType.Arc
        ' The new layer takes the extent of the main map window.
        _LayerSHP.Build(ShpPfad, Form1.GIS.Extent, TGIS_ShapeType.Arc)
        _LayerSHP.Path = ShpPfad
        _LayerSHP.Name = LayerName

        Dim _Layer = New Layer
        _Layer.LayerName = _LayerSHP.Name
        _Layer.LayerDateiname = _LayerSHP.Path
        _Layer.Objektart = Objektarten.Höhenlinien
        _Layer.VerwendeInBerechnung = True

        _GIS.Add(_LayerSHP)

        ' A field named _DUMMY is removed when the freshly built layer contains it.
        If _LayerSHP.FindField("_DUMMY") <> -1 Then
            _LayerSHP.DeleteField("_DUMMY")
        End If

        ' Entries equal to "<-" are skipped; every other name becomes a field whose type, width
        ' and decimals come from the matching attribute definition of the Layer object.
        For Each FieldName In LayerVerwaltung.dBFelder.Höhenlinie
            If FieldName = "<-" Then
                Continue For
            End If
            _LayerSHP.AddField(FieldName, _Layer.GetAttribute(FieldName).FeldTyp, _Layer.GetAttribute(FieldName).Width, _Layer.GetAttribute(FieldName).Stellen)
        Next

        For Each FieldName In LayerVerwaltung.dBFelder.Höhenlinie
            If FieldName = "<-" Then
                Continue For
            End If
            ' Each field name is mapped in upper case to the field index the shapefile actually
            ' assigned.
            Dim _dBFeld = New dBFeld(UCase(FieldName), _LayerSHP.FindField(FieldName))
            _Layer.FeldZuordnung.Add(FieldName, _dBFeld)
        Next

        ' Reads the grid file line by line until ReadLine returns Nothing at the end.
        sr = New StreamReader(TmpGridPath)
        ZeilenString = ""
        Line = 0

        Dim _Point = New TGIS_Point
        While True
            Dim Koordinaten_HS() As String
            ZeilenString = sr.ReadLine()
            Line += 1
            If IsNothing(ZeilenString) Then
                Exit While
            End If
            ' A line is a ;-separated list of space-separated pairs. For "0 125.5;100 200;110 210"
            ' the first pair sets Z1_Abs to 125.5 and the rest add the vertices (100,200) and
            ' (110,210).
            Koordinaten_HS = ZeilenString.Split(";")

            Dim FirstRound As Boolean = True
            Dim _Shape As TGIS_Shape
            _Shape = _LayerSHP.CreateShape(TGIS_ShapeType.Arc)
            _Shape.Lock(TGIS_Lock.Extent)
            _Shape.AddPart()

            For Each Punkt_To_Parse As String In Koordinaten_HS
                Dim _coord() As String
                _coord = Punkt_To_Parse.Split(" ")
                ' Entries without a space, such as an empty one after a trailing ";", are ignored.
                If _coord.Length > 1 Then
                    If FirstRound Then
                        ' Only the second value of the first pair is used, as the height; its
                        ' first value is discarded.
                        Dim Höhe As Double = Val(_coord(1))
                        _Shape.SetField("Z1_Abs", Höhe)
                        FirstRound = False
                    Else
                        _Point.X = Val(_coord(0))
                        _Point.Y = Val(_coord(1))
                        _Shape.AddPoint(_Point)
                    End If
                End If
            Next
            _Shape.Unlock()
            ' Arcs shorter than 10 map units are deleted.
            If _Shape.Length < 10 Then ' felder, die kleiner 10 meter sind, löschen
                _Shape.Delete()
            End If

            ' The Simplify flag is also passed on as the first argument of the shape's Simplify
            ' call.
            If Simplify Then
                _Shape = _Shape.Simplify(Simplify, False)
            End If

        End While
        sr.Close()
        sr.Dispose()
        ' The layer extent is recalculated from the shapes actually written before the viewer
        ' saves and closes.
        _LayerSHP.RecalcExtent()
        _GIS.SaveData()
        _GIS.Close()
    End Sub

    ''' <summary>
    ''' Joins the items with ";" and no trailing separator, e.g. {"a","b"} gives "a;b"; an empty
    ''' list gives "".
    ''' </summary>
    Public Shared Function ListToString(_String_List As List(Of String)) As String
        Dim _SB As StringBuilder = New StringBuilder
        If _String_List.Count > 0 Then
            For Each item In _String_List
                _SB.Append(item)
                _SB.Append(";")
            Next
            ' Drops the separator appended after the last item.
            _SB.Remove(_SB.Length - 1, 1)
            Return _SB.ToString
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Joins the doubles with the given delimiter, e.g. {1, 2.5} with ';' gives "1;2.5" under an
    ''' invariant culture.
    ''' </summary>
    Public Shared Function ArrayToString(_array() As Double, _delemiter As Char) As String
        Dim _SB As StringBuilder = New StringBuilder
        If _array.Length > 0 Then
            For Each item In _array
                ' ToString uses the current culture, so under a German culture 2.5 becomes "2,5",
                ' which clashes with a ',' delimiter.
                _SB.Append(item.ToString)
                _SB.Append(_delemiter)
            Next
            _SB.Remove(_SB.Length - 1, 1)
            Return _SB.ToString
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns the .NET class name of the named layer in the main map, or of its base class when
    ''' BaseType is set; it returns "" when the map has no such layer.
    ''' </summary>
    Public Shared Function GetTatukType(ByVal LayerName As String, Optional ByVal BaseType As Boolean = False) As String
        Dim _layer As TGIS_LayerAbstract = Form1.GIS.Get(LayerName)
        If IsNothing(_layer) = False Then
            If BaseType Then
                Return _layer.GetType.BaseType.Name
            Else
                Return _layer.GetType.Name
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' RCFour_EnDecode decryption function for text encryption in projectfiles
    ''' </summary>
    ''' <remarks>Implemented from Version 1.1.0.0</remarks>
    Public Shared Function RCFour_EnDecode(ByVal InText As String, ByVal Key As String) As String
        ' Any runtime error jumps to Error1, shows the message and leaves the function with a
        ' Nothing result.
        On Error GoTo Error1
        Dim RcFKey(255) As Integer
        Dim I As Integer
        Dim Keylen As Integer
        Dim Pos As Integer
        Dim LongI As Long
        Dim J As Integer
        Dim K As Integer
        Dim A As Integer
        Dim b As Integer
        Dim TempInt As Integer
        Keylen = Len(Key)
        Pos = 0
        ' Fills the 256-entry table with the character codes of Key. Pos is reset to 1 once it
        ' reaches Keylen, so for key "abc" the table reads a, b, a, b, and the last key character
        ' is never used. The output depends on exactly this sequence.
        For I = 0 To 255    'RC4 key generieren
            Pos = Pos + 1
            If Pos >= Keylen Then Pos = 1
            RcFKey(I) = Asc(Mid$(Key, Pos, 1))
        Next I
        Key = ""            'Key löschen
        J = 0
        ' Permutes that key table in place, moving J by twice the current entry modulo 256.
        For I = 0 To 255   'Vorgabe des verwendeten Keys
            J = (J + RcFKey(I) + RcFKey(I)) Mod 256
            TempInt = RcFKey(I)
            RcFKey(I) = RcFKey(J) : RcFKey(J) = TempInt
        Next I
        '  jetzt kommt die Verschlüsselung
        A = 0
        B = 0
        K = 0

        ' Per character, the two indices advance, their entries are swapped, and the entry at
        ' their summed value becomes the keystream value J.
        For LongI = 1 To Len(InText)
            A = (A + 1) Mod 256              'A+1 modulo 256
            B = (B + RcFKey(A)) Mod 256      'B+byte(A) modulo 256
            K = RcFKey(A)
            RcFKey(A) = RcFKey(B)  'Swap Bytes
            RcFKey(B) = K
            K = (RcFKey(A) + RcFKey(B)) Mod 256
            J = RcFKey(K)
            ' Each character code is XORed with the keystream value, so calling the function again
            ' with the same key on the output restores the input.
            Mid$(InText, LongI, 1) = Chr(Asc(Mid$(InText, LongI, 1)) Xor J)
            'bitweises Exklusiv Oder ausführen
        Next LongI
        RCFour_EnDecode = InText
Ende:
        Exit Function
' Error handler: the message box interrupts the caller, and Resume Ende returns without a result.
Error1:
        MsgBox(Err.Description)
        Resume Ende
    End Function

    ''' <summary>
    ''' Asks for an XML file name and writes metadata for the named vector layer: file info, extent,
    ''' coordinate system WKT, last uid and the name and type of each field. Nothing is written when
    ''' the dialog is cancelled or the layer is not found.
    ''' </summary>
    Public Shared Sub ExportMetadata(ByVal LayerName As String)
        Dim _Dateiname As String
        Dim _saveDialog As SaveFileDialog
        _saveDialog = New SaveFileDialog()
        _saveDialog.InitialDirectory = Module1.ProjSetup.General.ProjectPath

        _saveDialog.Filter = "*.xml|*.xml"
        _saveDialog.FilterIndex = 1
        _saveDialog.RestoreDirectory = True

        If _saveDialog.ShowDialog() = DialogResult.OK Then
            _Dateiname = _saveDialog.FileName()
            Dim _layer As TGIS_LayerVector = Form1.GIS.Get(LayerName)
            If Not IsNothing(_layer) Then
                Dim DateiName As String = _saveDialog.FileName
                ' Länder Settings sichern
                Dim current_culture As String = My.Application.Culture.Name
                ' neutrale Kultur setzen
                My.Application.ChangeCulture("")
                ' The neutral culture set above is in effect here, so the extent numbers joined
                ' with & get '.' as decimal separator whatever the user's settings are.
                Dim xmlSettings As XmlWriterSettings = New XmlWriterSettings
                xmlSettings.Indent = True
                Dim writer As XmlWriter = XmlWriter.Create(DateiName, xmlSettings)

                writer.WriteStartDocument()
                writer.WriteStartElement("metadata")

                ' Infodatei
                writer.WriteElementString("fileinfo", _layer.FileInfo)
                ' <extent>0, 0, 0, 0</extent>
                writer.WriteElementString("extent", _layer.Extent.XMin & ", " & _layer.Extent.YMin & ", " & _layer.Extent.XMax & ", " & _layer.Extent.YMax)
                ' kordinatensystem
                writer.WriteElementString("cs", _layer.CS.WKT)

                ' items
                writer.WriteElementString("items", _layer.GetLastUid)

                ' Felder durchlaufen und ausgeben
                For i = 0 To _layer.Fields.Count - 1
                    ' One field element per attribute column, holding its name and the enum name
                    ' of its type.
                    writer.WriteStartElement("field")
                    writer.WriteElementString("name", _layer.FieldInfo(i).Name)
                    writer.WriteElementString("type", _layer.FieldInfo(i).FieldType.ToString)
                    writer.WriteEndElement()
                Next

                ' Closes the metadata root and the document before the writer flushes the file.
                writer.WriteEndElement()
                writer.WriteEndDocument()

                writer.Close()
                ' Ländereinstellungen wieder herstellen
                My.Application.ChangeCulture(current_culture)

            End If
        End If
    End Sub


    ''' <summary>
    ''' Löscht shape Datei inkl dbf ..
    ''' </summary>
    Public Shared Sub DeleteShapeFile(ByVal Path As String)
        ' Deletes the file at Path and its companions that share its base name: .dbf, .shx and the
        ' .~shp, .~dbf, .~shx variants. Missing files are skipped.
        Dim dfile As System.IO.FileInfo
        dfile = New System.IO.FileInfo(Path)
        If IO.File.Exists(dfile.FullName) Then
            IO.File.Delete(dfile.FullName)
        End If
        ' Companion names are made by replacing every occurrence of the file's extension in the
        ' full path.
        If IO.File.Exists(Replace(dfile.FullName, dfile.Extension, ".dbf")) Then
            IO.File.Delete(Replace(dfile.FullName, dfile.Extension, ".dbf"))
        End If
        If IO.File.Exists(Replace(dfile.FullName, dfile.Extension, ".shx")) Then
            IO.File.Delete(Replace(dfile.FullName, dfile.Extension, ".shx"))
        End If
        If IO.File.Exists(Replace(dfile.FullName, dfile.Extension, ".~shp")) Then
            IO.File.Delete(Replace(dfile.FullName, dfile.Extension, ".~shp"))
        End If
        If IO.File.Exists(Replace(dfile.FullName, dfile.Extension, ".~dbf")) Then
            IO.File.Delete(Replace(dfile.FullName, dfile.Extension, ".~dbf"))
        End If
        If IO.File.Exists(Replace(dfile.FullName, dfile.Extension, ".~shx")) Then
            IO.File.Delete(Replace(dfile.FullName, dfile.Extension, ".~shx"))
        End If
    End Sub

    ''' <summary>
    ''' Kopiert alle Dateien mit dem Filenamen der Übergebenen Datei in das eingegebene Verzeichnis
    ''' </summary>
    ''' <param name="Path">Pfad der Datei</param>
    ''' <param name="DestFolder">Zielverzeichnis</param>
    ''' <remarks>Implemented from Version 1.1.0.0</remarks>
    Public Shared Sub CopyFilesAllExtentions(ByVal Path As String, ByVal DestFolder As String)
        'Check if the Strings contain Data
        If Len(Path) = 0 Or Len(DestFolder) = 0 Then
            ' Nothing is copied when either argument is empty.
            Exit Sub
        End If


        Dim _fileinfo = New FileInfo(Path)
        ' Base name plus ".*": for C:\data\roads.shp the mask is roads.*, which matches roads.shp,
        ' roads.dbf, roads.prj and so on in the top folder only.
        Dim _Maske As String = _fileinfo.Name.Replace(_fileinfo.Extension, "") & ".*"

        For Each FileName In My.Computer.FileSystem.GetFiles(_fileinfo.DirectoryName, FileIO.SearchOption.SearchTopLevelOnly, _Maske)

            ' Datei in Arbeitsverzeichnis kopieren
            Dim _File = New FileInfo(FileName)
            Try
                ' A file whose path string already equals its target is left alone, so copying
                ' into the source folder does nothing.
                If Not FileName = DestFolder & "\" & _File.Name Then

                    ' Wenn Datei bereis im Zielverzeichnis vorhanden, nachfragen ob überschrieben werden soll

                    If My.Computer.FileSystem.FileExists(DestFolder & "\" & _File.Name) = True Then
                        ' Existing target files are overwritten only after a Yes, asked once per
                        ' file.
                        If MsgBox("Overwrite the existing file?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                            My.Computer.FileSystem.CopyFile(FileName, DestFolder & "\" & _File.Name, True)
                        End If

                    Else
                        My.Computer.FileSystem.CopyFile(FileName, DestFolder & "\" & _File.Name)
                    End If
                End If

            Catch ex As Exception
                ' An error is shown and the loop goes on with the next matching file.
                MsgBox(ex.Message)
            End Try
        Next
    End Sub


    ''' <summary>
    ''' Copies one image and its world file, found via SaosKalibrierung.GetWorldFileName, into
    ''' DestFolder, asking before overwriting either one. Nothing happens for empty arguments, a
    ''' missing image or a destination equal to the image's folder.
    ''' </summary>
    Public Shared Sub CopyImageFile_with_Georef_Files(ByVal Path As String, ByVal DestFolder As String)
        'Check if the Strings contain Data
        If Len(Path) = 0 Or Len(DestFolder) = 0 Then
            Exit Sub
        End If

        If My.Computer.FileSystem.FileExists(Path) Then

            ' Datei in Arbeitsverzeichnis kopieren
            Dim _File = New FileInfo(Path)

            ' Wenn quellverzeichnis = Zielverzeichnis, abbrechen
            If _File.DirectoryName = DestFolder Then
                ' The comparison is on the directory strings as given, so a trailing backslash in
                ' DestFolder counts as a different folder.
                Exit Sub
            End If

            ' Wenn Datei bereis im Zielverzeichnis vorhanden, nachfragen ob überschrieben werden soll
            If My.Computer.FileSystem.FileExists(DestFolder & "\" & _File.Name) = True Then
                If MsgBox("Overwrite the existing file?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                    My.Computer.FileSystem.CopyFile(Path, DestFolder & "\" & _File.Name, True)
                End If

            Else
                My.Computer.FileSystem.CopyFile(Path, DestFolder & "\" & _File.Name)
            End If


            ' Georeferenzierung kopieren
            Dim _Wdfile As String = SaosKalibrierung.GetWorldFileName(Path)
            ' The world file is handled on its own: it is copied even when the user declined to
            ' overwrite the image.
            _File = New FileInfo(_Wdfile)

            If My.Computer.FileSystem.FileExists(_Wdfile) = True Then

                If My.Computer.FileSystem.FileExists(DestFolder & "\" & _File.Name) = True Then
                    If MsgBox("Overwrite the existing file?", MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes Then
                        My.Computer.FileSystem.CopyFile(_Wdfile, DestFolder & "\" & _File.Name, True)
                    End If

                Else
                    My.Computer.FileSystem.CopyFile(_Wdfile, DestFolder & "\" & _File.Name)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Reads EXIF data of every *.jpg directly in the folder into a table with time, date, file
    ''' name and GPS fields, and saves it as points.xml in the same folder.
    ''' </summary>
    Public Shared Sub InfosSammeln(ByVal Ordnerpfad As String)

        Dim DirectoryInf As New DirectoryInfo(Ordnerpfad)
        Dim FileInf As FileInfo()
        Dim d As DataTable = New DataTable("points")
        Dim v As DataView = New DataView(d)
        Dim x As DataRow
        Dim BildGröße As Long
        Dim BildName As String

        ' Only the top folder is searched.
        FileInf = DirectoryInf.GetFiles("*.jpg")
        ' Columns added without a type are String columns, so all values, including the altitude,
        ' are stored as text.
        d.Columns.Add("Zeit")
        d.Columns.Add("Datum")
        d.Columns.Add("Bildname")
        d.Columns.Add("GPSLATITUDE")
        d.Columns.Add("GPSLONGITUDE")
        d.Columns.Add("GPSALTITUDE")

        For Each file As FileInfo In FileInf

            ' Image.FromFile keeps the file locked until Dispose is called below.
            Dim BildMerkmale As System.Drawing.Image = System.Drawing.Image.FromFile(file.FullName)

            'Eines der Elemente   in das Image-Objekt auflisten
            Dim prItems As PropertyItem

            Dim enc As System.Text.Encoding = System.Text.Encoding.Default
            Dim ZeitString As String = String.Empty
            Dim DatumString As String = String.Empty
            Dim GPSlatitude As String = String.Empty
            Dim GPSlongitude As String = String.Empty
            Dim GPSalt As Double = 0
            Dim PointX As Double
            Dim PointY As Double

            BildGröße = file.Length
            BildName = file.Name

            For Each prItems In BildMerkmale.PropertyItems

                ' Tag ids are compared as upper-case hex without leading zeros, e.g. id 0x9003
                ' gives "9003" and 0x0002 gives "2".
                Select Case prItems.Id.ToString("X")

                    Case "110"
                        ' EXIF ASCII values end in a NUL byte, which Len - 1 leaves out.
                        ZeitString = enc.GetString(prItems.Value, 0, prItems.Len - 1)

                    Case "9003"
                        DatumString = enc.GetString(prItems.Value, 0, prItems.Len - 1)


                    Case "2"
                        ' The GPS tag holds three unsigned rationals (numerator, denominator) for
                        ' degrees, minutes and seconds; 48/1, 30/1, 1500/100 yields 48, 30 and 15.
                        Dim GPSA01 As Integer = BitConverter.ToUInt32(prItems.Value, 0)
                        Dim GPSA02 As Integer = BitConverter.ToUInt32(prItems.Value, 4)
                        Dim GPSA03 As Integer = BitConverter.ToUInt32(prItems.Value, 8)
                        Dim GPSA04 As Integer = BitConverter.ToUInt32(prItems.Value, 12)
                        Dim GPSA05 As Integer = BitConverter.ToUInt32(prItems.Value, 16)
                        Dim GPSA06 As Integer = BitConverter.ToUInt32(prItems.Value, 20)
                        ' Umrechnung in Latitude
                        PointX = TGIS_Utils.GisEncodeLatitude(GPSA01 / GPSA02, GPSA03 / GPSA04, GPSA05 / GPSA06)
                        GPSlatitude = GPSA01.ToString & "," & GPSA02.ToString & " min: " & GPSA03.ToString & "," & GPSA04.ToString & " sec: " & GPSA05.ToString & "," & GPSA06.ToString
                    Case "4"
                        Dim GPSO01 As Integer = BitConverter.ToUInt32(prItems.Value, 0)
                        Dim GPSO02 As Integer = BitConverter.ToUInt32(prItems.Value, 4)
                        Dim GPSO03 As Integer = BitConverter.ToUInt32(prItems.Value, 8)
                        Dim GPSO04 As Integer = BitConverter.ToUInt32(prItems.Value, 12)
                        Dim GPSO05 As Integer = BitConverter.ToUInt32(prItems.Value, 16)
                        Dim GPSO06 As Integer = BitConverter.ToUInt32(prItems.Value, 20)
                        ' Umrechnung in Longitude
                        GPSlongitude = GPSO01.ToString & "," & GPSO02.ToString & " min: " & GPSO03.ToString & "," & GPSO04.ToString & " sec: " & GPSO05.ToString & "," & GPSO06.ToString
                        PointY = TGIS_Utils.GisEncodeLongitude(GPSO01 / GPSO02, GPSO03 / GPSO04, GPSO05 / GPSO06)
                    ' GPSAltitude
                    Case "6"
                        ' Altitude is a single rational, numerator divided by denominator.
                        GPSalt = BitConverter.ToUInt32(prItems.Value, 0) / BitConverter.ToUInt32(prItems.Value, 4)

                End Select
            Next

            ' Releases the image and its file lock before the next file is opened.
            BildMerkmale.Dispose()

            x = d.NewRow()

            ' The date tag stores date and time separated by a space, so [0] is the date and [1]
            ' the time.
            Dim _date As String() = DatumString.Split(" ")
            Try
                ' If a file has no date tag, _date has one element, _date(1) throws, and the Catch
                ' skips that image's row.
                x.ItemArray = New String(5) {_date(1), _date(0), BildName, GPSlatitude, GPSlongitude, GPSalt}
                d.Rows.Add(x)
                Dim Point = KoordTransform(TGIS_Utils.GisPoint(PointX, PointY))
            Catch ex As Exception

            End Try
            ' Lets the UI handle pending messages between images on large folders.
            Application.DoEvents()
        Next

        ' Writes the table with all rows collected so far, overwriting any existing points.xml.
        d.WriteXml(IO.Path.Combine(Ordnerpfad, "points.xml"))

    End Sub

    ''' <summary>
    ''' Converts a point from EPSG 4326 (WGS 84) into EPSG 25832 using TatukGIS coordinate systems
    ''' built by EPSG code.
    ''' </summary>
    Public Shared Function KoordTransform(ByVal _wgs84_point As TGIS_Point) As TGIS_Point
        Dim _wgs84 As TGIS_CSCoordinateSystem
        _wgs84 = TGIS_CSFactory.ByEPSG(4326)
        Return _wgs84.ToCS(TGIS_CSFactory.ByEPSG(25832), _wgs84_point)

    End Function

End Class
