' Keeps a set of named noise-map colour palettes, each a numbered list of level bands with a
' colour pair and a legend text, and stores them in Pal.XML in the user's application data folder.
' The outer class holds the palettes in myDef by name, plus the name of the default palette.
' LoadXML rebuilds myDef from that file; when the file is missing, ResetPalette first writes the
' three built-in palettes there. ExportPalette and ImportPalette move a single palette through a
' FarbDef element laid out as in Pal.XML. FarbDefinition looks up the band for a level and draws a
' legend, and ColDef holds one band.
Imports System.Xml

Public Class FarbDefinitionLärmkarte
    ''' <summary>
    ''' Palette name to palette. Dictionary.Add throws on a duplicate name, so every path that fills
    ''' it depends on names being unique.
    ''' </summary>
    Public myDef As Dictionary(Of String, FarbDefinition)

    Public Sub New()
        myDef = New Dictionary(Of String, FarbDefinition)
    End Sub

#Region " Save & Load & Export & Import "
    ''' <summary>
    ''' Overwrites Pal.XML with every palette, in the layout FarbVerwaltung &gt; StandartPalette,
    ''' then one FarbDef per palette holding Name and its FarbZuordnung bands. The Single values
    ''' become strings through VB's culture-aware conversion, so they may hold a decimal comma,
    ''' which is why the readers replace "," before calling Val.
    ''' </summary>
    Public Sub SaveAsXML()
        Dim setings As New XmlWriterSettings
        Dim Path As String = ""
        Path = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Pal.XML"
        setings.Indent = True
        Dim WriterX As XmlWriter = XmlWriter.Create(Path, setings)
        WriterX.WriteStartDocument()
        WriterX.WriteStartElement("FarbVerwaltung")
        ' The getter gives "" unless the named palette is already in myDef, so the palettes must
        ' be added before saving for the name to be written.
        WriterX.WriteElementString("StandartPalette", StandartPalette)
        For Each myd_1 As KeyValuePair(Of String, FarbDefinition) In myDef
            WriterX.WriteStartElement("FarbDef")
            WriterX.WriteElementString("Name", myd_1.Key.ToString)
            Dim tmpDef As New FarbDefinition
            For Each myF_1 As KeyValuePair(Of Integer, FarbDefinition.ColDef) In myd_1.Value.ColorDef
                WriterX.WriteStartElement("FarbZuordnung")
                WriterX.WriteElementString("FeldKey", myF_1.Key)
                WriterX.WriteElementString("LowValue", myF_1.Value.LowValue)
                WriterX.WriteElementString("HighValue", myF_1.Value.HighValue)
                ' ToWin32 packs red into the low byte, then green and blue, and drops alpha;
                ' RGB(254, 254, 0) is written as 254 + 254 * 256 = 65278.
                WriterX.WriteElementString("LowColor", ColorTranslator.ToWin32(myF_1.Value.LowColor))
                WriterX.WriteElementString("HighColor", ColorTranslator.ToWin32(myF_1.Value.HighColor))
                ' Only written here: neither LoadXML nor ImportPalette has a case for RGB, so it
                ' has no effect on reading.
                WriterX.WriteElementString("RGB", myF_1.Value.LowColor.R & "," & myF_1.Value.LowColor.G & "," & myF_1.Value.LowColor.B)
                WriterX.WriteElementString("Text", myF_1.Value.Text)
                WriterX.WriteEndElement() 'myF_1.Key
            Next
            WriterX.WriteEndElement() 'myd_1.key
        Next
        WriterX.WriteEndElement()
        WriterX.WriteEndDocument()
        WriterX.Close()
    End Sub
    ''' <summary>
    ''' Replaces myDef with the palettes in Pal.XML, creating the file with the built-in palettes
    ''' first if it is absent. Any exception ends loading silently, leaving whatever palettes were
    ''' added before it.
    ''' </summary>
    Public Sub LoadXML()
        Dim Path As String = ""
        Path = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Pal.XML"
        Dim ReaderX As XmlReader = Nothing
        Try
            If IO.File.Exists(Path) = True Then
                ReaderX = XmlReader.Create(Path)
                If ReaderX Is Nothing Then Exit Sub
            Else
                ResetPalette()

                ReaderX = XmlReader.Create(Path)
                If ReaderX Is Nothing Then Exit Sub
            End If
            ' Cleared only after the reader opened, so a failure to open leaves the current
            ' palettes untouched.
            myDef.Clear()
            Dim Name As String = ""
            Dim FarbD As New FarbDefinition
            Dim FarbZ As New FarbDefinition.ColDef
            Dim tmpSpr As String = ""
            ' A start tag creates a fresh FarbD or FarbZ and child elements fill it; the matching
            ' end tag commits it, so Name must come before its FarbDef end tag.
            ' ReadElementContentAs... leaves the reader on the node after the element, and this
            ' Read moves one further; in the indented files written here that node is whitespace,
            ' so the end tags below are still seen.
            While (ReaderX.Read())
                Select Case ReaderX.NodeType
                    Case XmlNodeType.Element
                        Select Case ReaderX.Name
                            Case "FarbDef"
                                FarbD = New FarbDefinition
                            Case "StandartPalette"
                                ' Set before any palette is loaded; the getter only checks the
                                ' name against myDef when it is read.
                                StandartPalette = ReaderX.ReadElementContentAsString
                            Case "Name"
                                Name = ReaderX.ReadElementContentAsString()
                            Case "FarbZuordnung"
                                FarbZ = New FarbDefinition.ColDef
                            Case "FeldKey"
                                FarbZ.Key = ReaderX.ReadElementContentAsInt()
                            Case "LowValue"
                                ' Val only understands "." as a decimal point, so "47,5" becomes
                                ' "47.5" and reads as 47.5.
                                FarbZ.LowValue = Val(ReaderX.ReadElementContentAsString().Replace(",", "."))
                            Case "HighValue"
                                FarbZ.HighValue = ReaderX.ReadElementContentAsString()
                            Case "LowColor"
                                ' Val returns a Double, which VB narrows to the Integer FromWin32
                                ' expects; this reverses the packing done in SaveAsXML.
                                FarbZ.LowColor = ColorTranslator.FromWin32(Val(ReaderX.ReadElementContentAsString()))
                            Case "HighColor"
                                FarbZ.HighColor = ColorTranslator.FromWin32(Val(ReaderX.ReadElementContentAsString()))
                            Case "Text"
                                FarbZ.Text = ReaderX.ReadElementContentAsString
                        End Select
                    Case XmlNodeType.EndElement
                        If ReaderX.Name = "FarbDef" Then
                            ' A second palette with the same name makes Add throw, which the Catch
                            ' turns into an early end of loading.
                            myDef.Add(Name, FarbD)
                        End If
                        If ReaderX.Name = "FarbZuordnung" Then
                            FarbD.AddDefinition(FarbZ.Key, FarbZ)
                        End If
                End Select
            End While
            ReaderX.Close()
        Catch ex As Exception
            If ReaderX IsNot Nothing Then ReaderX.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Writes the named palette to a file the user picks, with FarbDef as the root element and no
    ''' RGB element; an unknown name or a cancelled dialog writes nothing.
    ''' </summary>
    Public Sub ExportPalette(ByVal Name As String)
        If myDef.ContainsKey(Name) = False Then Exit Sub
        Dim setings As New XmlWriterSettings
        Dim Path As String = ""
        Dim fD As New SaveFileDialog
        fD.DefaultExt = ".xml"
        fD.Filter = ".xml|*.xml"
        If fD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Path = fD.FileName
            setings.Indent = True
            Dim WriterX As XmlWriter = XmlWriter.Create(Path, setings)
            WriterX.WriteStartDocument()

            WriterX.WriteStartElement("FarbDef")
            WriterX.WriteElementString("Name", Name)
            Dim tmpDef As New FarbDefinition
            For Each myF_1 As KeyValuePair(Of Integer, FarbDefinition.ColDef) In myDef(Name).ColorDef
                WriterX.WriteStartElement("FarbZuordnung")
                WriterX.WriteElementString("FeldKey", myF_1.Key)
                WriterX.WriteElementString("LowValue", myF_1.Value.LowValue)
                WriterX.WriteElementString("HighValue", myF_1.Value.HighValue)
                WriterX.WriteElementString("LowColor", ColorTranslator.ToWin32(myF_1.Value.LowColor))
                WriterX.WriteElementString("HighColor", ColorTranslator.ToWin32(myF_1.Value.HighColor))
                WriterX.WriteElementString("Text", myF_1.Value.Text)
                WriterX.WriteEndElement() 'myF_1.Key
            Next
            WriterX.WriteEndElement() 'Name

            WriterX.WriteEndDocument()
            WriterX.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads one palette from Path, adds it to myDef and returns its name, or "" when the user
    ''' declines to rename or enters an empty name. _new_Name replaces the name stored in the file.
    ''' Because FarbD is replaced at every FarbDef start tag, a file with several FarbDef elements
    ''' yields only the last one.
    ''' </summary>
    Public Function ImportPalette(ByVal Path As String, Optional ByVal _new_Name As String = "") As String
        Dim tmpSpr As String = ""
        Dim FullPath As String = ""
        FullPath = Path
        Dim ReaderX As XmlReader
        If IO.File.Exists(FullPath) = True Then
            ReaderX = XmlReader.Create(FullPath)
            If ReaderX Is Nothing Then Return tmpSpr
        Else
            ReaderX = XmlReader.Create(FullPath)
            If ReaderX Is Nothing Then Return tmpSpr
        End If
        Dim Name As String = ""
        Dim FarbD As New FarbDefinition
        Dim FarbZ As New FarbDefinition.ColDef
        ' Unlike LoadXML, there is no Catch: parse errors reach the caller, and Finally only
        ' closes the reader.
        Try
        While (ReaderX.Read())
            Select Case ReaderX.NodeType
                Case XmlNodeType.Element
                    Select Case ReaderX.Name
                        Case "FarbDef"
                            FarbD = New FarbDefinition
                        Case "Name"
                            Name = ReaderX.ReadElementContentAsString()
                        Case "FarbZuordnung"
                            FarbZ = New FarbDefinition.ColDef
                        Case "FeldKey"
                            FarbZ.Key = ReaderX.ReadElementContentAsInt()
                        Case "LowValue"
                            FarbZ.LowValue = Val(ReaderX.ReadElementContentAsString().Replace(",", "."))
                        Case "HighValue"
                            FarbZ.HighValue = Val(ReaderX.ReadElementContentAsString().Replace(",", "."))
                        Case "LowColor"
                            FarbZ.LowColor = ColorTranslator.FromWin32(Val(ReaderX.ReadElementContentAsString()))
                        Case "HighColor"
                            FarbZ.HighColor = ColorTranslator.FromWin32(Val(ReaderX.ReadElementContentAsString()))
                        Case "Text"
                            FarbZ.Text = ReaderX.ReadElementContentAsString
                    End Select
                Case XmlNodeType.EndElement
                    ' Nothing is committed here; the palette is added once, after the whole file
                    ' has been read.
                    If ReaderX.Name = "FarbDef" Then
                    End If
                    If ReaderX.Name = "FarbZuordnung" Then
                        FarbD.AddDefinition(FarbZ.Key, FarbZ)
                    End If
            End Select
        End While
        Finally
            ReaderX.Close()
        End Try
        ' Applied after parsing, so on a recursive call the file is parsed again and only the name
        ' changes.
        If _new_Name <> "" Then Name = _new_Name
        ' For example, importing "DIN 18005" while it already exists: Yes and "DIN 18005 b" call
        ' the method again, which adds the palette and returns "DIN 18005 b". The prompt repeats
        ' while the new name is also taken.
        If myDef.ContainsKey(Name) = True Then
            'rename
            Dim myMsg As String = ""
            ' myMsg stays "" for any other value of Sprache.
            Select Case Sprache
                Case Umgebungslärm.Sprachen.deutsch
                    myMsg = Name & " ist bereits vorhanden! Wollen Sie einen neuen Namen eingeben?"
                Case Umgebungslärm.Sprachen.english
                    myMsg = Name & " already exist! Enter new Name?"
            End Select
            If MsgBox(myMsg, vbYesNo) = vbYes Then
                Dim newName = InputBox("Name: ", "Enter new Name")
                If newName <> "" Then
                    Return ImportPalette(Path, newName)
                End If
            Else
                Return ""
            End If
        Else
            myDef.Add(Name, FarbD)
            Return Name
        End If

        ' Reached when the user answers Yes but leaves the name empty, so the result is "" and
        ' nothing is added.
        Return tmpSpr
    End Function

    ''' <summary>
    ''' Builds the three built-in palettes on a new, separate instance and saves it to Pal.XML.
    ''' Instances already in memory are not changed; they see the palettes only after LoadXML.
    ''' </summary>
    Public Shared Sub ResetPalette()
        Dim _myDefin As New FarbDefinitionLärmkarte
        Dim DIN18005 As New FarbDefinition
        ' Integer literals and RGB results cannot become a Color, so these calls use the UInteger
        ' overload, which converts through FromWin32. The band keys are just dictionary keys,
        ' starting at 0 here and at 1 in DIN 4109.
        DIN18005.AddDefinition(0, -77.7, 35, 11206570I, 11206570I, "-77.7 - 35 dB(A)")
        DIN18005.AddDefinition(1, 35, 40, 720431I, 720431I, "35 - 40 dB(A)")
        DIN18005.AddDefinition(2, 40, 45, 3302400I, 3302400I, "40 - 45 dB(A)")
        DIN18005.AddDefinition(3, 45, 50, RGB(254, 254, 0), RGB(254, 254, 0), "45 - 50 dB(A)")
        DIN18005.AddDefinition(4, 50, 55, 24209I, 24209I, "50 - 55 dB(A)")
        DIN18005.AddDefinition(5, 55, 60, 104958I, 104958I, "55 - 60 dB(A)")
        DIN18005.AddDefinition(6, 60, 65, 2500351I, 2500351I, "60 - 65 dB(A)")
        DIN18005.AddDefinition(7, 65, 70, 115I, 115I, "65 - 70 dB(A)")
        DIN18005.AddDefinition(8, 70, 75, 14387904I, 14387904I, "70 - 75 dB(A)")
        DIN18005.AddDefinition(9, 75, 80, 16677684I, 16677684I, "75 - 80 dB(A)")
        DIN18005.AddDefinition(10, 80, 180, 6430208I, 6430208I, "80 - 180 dB(A)")
        _myDefin.addFarbDefToList("DIN 18005", DIN18005)


        Dim DIN4109 As New FarbDefinition
        DIN4109.AddDefinition(1, -77.7, 55, 24209I, 24209I, "I")
        DIN4109.AddDefinition(2, 55, 60, 104958I, 104958I, "II")
        DIN4109.AddDefinition(3, 60, 65, 2500351I, 2500351I, "III")
        DIN4109.AddDefinition(4, 65, 70, 115I, 115I, "IV")
        DIN4109.AddDefinition(5, 70, 75, 14387904I, 14387904I, "V")
        DIN4109.AddDefinition(6, 75, 80, 16677684I, 16677684I, "VI")
        DIN4109.AddDefinition(7, 80, 120, 6430208I, 6430208I, "VII")
        _myDefin.addFarbDefToList("DIN 4109", DIN4109)


        Dim RL2002_49_EG As New FarbDefinition
        RL2002_49_EG.AddDefinition(0, -77.7, 35, RGB(85, 190, 71), RGB(85, 190, 71), "<35 dB(A)")
        RL2002_49_EG.AddDefinition(1, 35, 40, RGB(0, 114, 41), RGB(0, 114, 41), "35 - 39 dB(A)")
        RL2002_49_EG.AddDefinition(2, 40, 45, RGB(15, 77, 42), RGB(15, 77, 42), "40 - 44 dB(A)")
        RL2002_49_EG.AddDefinition(3, 45, 50, RGB(228, 228, 0), RGB(228, 228, 0), "45 - 49 dB(A)")
        RL2002_49_EG.AddDefinition(4, 50, 55, RGB(171, 162, 0), RGB(171, 162, 0), "50 -  54 dB(A)")
        RL2002_49_EG.AddDefinition(5, 55, 60, RGB(255, 95, 0), RGB(255, 95, 0), "55 - 59 dB(A)")
        RL2002_49_EG.AddDefinition(6, 60, 65, RGB(219, 12, 65), RGB(219, 12, 65), "60 - 64 dB(A)")
        RL2002_49_EG.AddDefinition(7, 65, 70, RGB(174, 0, 95), RGB(174, 0, 95), "65 - 69 dB(A)")
        RL2002_49_EG.AddDefinition(8, 70, 75, RGB(146, 73, 158), RGB(146, 73, 158), "70 - 74 dB(A)")
        RL2002_49_EG.AddDefinition(9, 75, 80, RGB(79, 31, 145), RGB(79, 31, 145), "75 - 79 dB(A)")
        RL2002_49_EG.AddDefinition(10, 80, 200, RGB(33, 18, 101), RGB(33, 18, 101), ">= 80 dB(A)")
        _myDefin.addFarbDefToList("2002/49/EG", RL2002_49_EG)

        ' Set after the palettes are added so the getter finds the name when SaveAsXML writes it.
        _myDefin.StandartPalette = "DIN 18005"
        _myDefin.SaveAsXML()
    End Sub
#End Region

    ''' <summary>
    ''' Throws ArgumentException if the name is already present.
    ''' </summary>
    Public Sub addFarbDefToList(ByVal Name As String, ByVal FarbDef As FarbDefinition)
        myDef.Add(Name, FarbDef)
    End Sub

    ''' <summary>
    ''' One palette: band number to ColDef. Bands are matched by their level range, not by their
    ''' key.
    ''' </summary>
    Public Class FarbDefinition
        Public ColorDef As Dictionary(Of Integer, ColDef)

        Public Sub New()
            ColorDef = New Dictionary(Of Integer, ColDef)
        End Sub


        ''' <summary>
        ''' Nr becomes the dictionary key, and a duplicate Nr throws. The constructors used by the
        ''' first two overloads do not set ColDef.Key, so it stays 0; SaveAsXML writes the
        ''' dictionary key instead.
        ''' </summary>
        Public Sub AddDefinition(ByVal Nr As Integer, ByVal LowVal As Single, ByVal HighVal As Single, ByVal LowCol As UInteger, ByVal HighCol As UInteger, ByVal Txt As String)
            ColorDef.Add(Nr, New ColDef(LowVal, HighVal, LowCol, HighCol, Txt))
        End Sub
        Public Sub AddDefinition(ByVal Nr As Integer, ByVal LowVal As Single, ByVal HighVal As Single, ByVal LowCol As Color, ByVal HighCol As Color, ByVal Txt As String)
            ColorDef.Add(Nr, New ColDef(LowVal, HighVal, LowCol, HighCol, Txt))
        End Sub
        ''' <summary>
        ''' Used by the loaders, which pass the Key read from FeldKey, so the key and ColDef.Key
        ''' match.
        ''' </summary>
        Public Sub AddDefinition(ByVal Nr As Integer, ByVal ColorDefinition As ColDef)
            ColorDef.Add(Nr, ColorDefinition)
        End Sub

        ''' <summary>
        ''' Range is exclusive at the low end and inclusive at the high end: in DIN 18005 a level of
        ''' 40 falls in 35–40, and -77.7 falls in no band. Returns Nothing when no band matches;
        ''' when ranges overlap, the first match in enumeration order wins.
        ''' </summary>
        Public Function FindColor(ByVal Value As Single) As ColDef
            For Each myDef As KeyValuePair(Of Integer, ColDef) In ColorDef
                If Value > myDef.Value.LowValue And Value <= myDef.Value.HighValue Then
                    Return myDef.Value
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Same range rule, giving the band's LowColor, or NoValueColor when no band matches;
        ''' HighColor plays no part.
        ''' </summary>
        Public Function FindColor(ByVal Value As Single, ByVal NoValueColor As Color) As Color
            For Each myDef As KeyValuePair(Of Integer, ColDef) In ColorDef
                If Value > myDef.Value.LowValue And Value <= myDef.Value.HighValue Then
                    Return myDef.Value.LowColor
                End If
            Next
            Return NoValueColor
        End Function
        ''' <summary>
        ''' Range is inclusive at the low end and exclusive at the high end, the opposite of
        ''' FindColor: in DIN 18005 a level of 40 gives key 2 here, while FindColor gives the 35–40
        ''' band with key 1. Returns -1 when no band matches.
        ''' </summary>
        Public Function FindColorIndex(ByVal Value As Single) As Integer
            For Each myDef As KeyValuePair(Of Integer, ColDef) In ColorDef
                If Value >= myDef.Value.LowValue And Value < myDef.Value.HighValue Then
                    Return myDef.Key
                End If
            Next
            Return -1
        End Function


        ''' <summary>
        ''' Draws a legend 150 px wide: one row per band, with a 30×10 swatch in LowColor at x = 5
        ''' and the band text at x = 37. The caller owns the returned bitmap.
        ''' </summary>
        Public Function GetPaletteGraphik() As Bitmap
            Dim myFont As New System.Drawing.Font("Arial", 6, FontStyle.Bold)
            Dim MyBrush As New SolidBrush(Color.Black)
            Dim tmpBitmap As Bitmap
            Dim myGr As Graphics
            Dim tmpX As Integer
            Dim Yg As Integer
            Dim pHöhe As Integer
            Dim Pbreite As Integer
            Dim Distanz As Integer = 30
            Yg = 10
            ' 12 px per band, for example 11 bands give a height of 132. With no bands the height
            ' is 1.
            pHöhe = Math.Max(1, (ColorDef.Count * Yg) + (ColorDef.Count * 2))
            Pbreite = 150
            tmpBitmap = New Bitmap(Pbreite, pHöhe)
            myGr = Graphics.FromImage(tmpBitmap)
            tmpX = 0
            Dim Xg As Integer = 5
            Dim posy As Integer = 1
            For Each myd As KeyValuePair(Of Integer, ColDef) In ColorDef
                ' Rows are 12 px apart, so the third band (tmpX = 2) starts at y = 24.
                posy = tmpX * 10 + tmpX * 2
                Using BandBrush As New SolidBrush(myd.Value.LowColor)
                    myGr.FillRectangle(BandBrush, Xg, posy, Distanz, Yg)
                End Using
                myGr.DrawString(myd.Value.Text, myFont, MyBrush, Xg + Distanz + 2, posy)
                tmpX = tmpX + 1
            Next
            myFont.Dispose()
            MyBrush.Dispose()
            myGr.Dispose()
            Return tmpBitmap
        End Function

        ''' <summary>
        ''' Removes all bands; the palette itself stays in myDef under its name.
        ''' </summary>
        Public Sub Delete()
            ColorDef.Clear()
        End Sub

        ''' <summary>
        ''' One band: a level range, a low and a high colour, and a legend text. Both colours are
        ''' stored as Color, and each also has a parameterised property that reads and writes it as
        ''' a Win32 integer.
        ''' </summary>
        Public Class ColDef
            Public Key As Integer
            Public LowValue As Single
            Public HighValue As Single
            Private _lowColor As Color
            ''' <summary>
            ''' The argument is ignored; the parameter only lets this Win32-integer view share the
            ''' name of the Color property.
            ''' </summary>
            Property LowColor(ByVal Dummy As Integer) As UInteger
                Get
                    Return ColorTranslator.ToWin32(_lowColor)
                End Get
                Set(ByVal Color As UInteger)
                    _lowColor = ColorTranslator.FromWin32(Color)
                End Set
            End Property
            Public Property LowColor As Color
                Get
                    Return _lowColor
                End Get
                Set(ByVal value As Color)
                    _lowColor = value
                End Set
            End Property

            Private _highColor As Color
            Public Property HighColor As Color
                Get
                    Return _highColor
                End Get
                Set(ByVal value As Color)
                    _highColor = value
                End Set
            End Property
            ''' <summary>
            ''' As with LowColor(Integer), the argument is ignored and the value is packed and
            ''' unpacked through ColorTranslator.
            ''' </summary>
            Property HighColor(ByVal Color As UInteger) As UInteger
                Get
                    Return ColorTranslator.ToWin32(_highColor)
                End Get
                Set(ByVal value As UInteger)
                    _highColor = ColorTranslator.FromWin32(value)
                End Set
            End Property

            Public Text As String
            ''' <summary>
            ''' Left empty for the loaders, which fill the public fields and properties one element
            ''' at a time.
            ''' </summary>
            Public Sub New()

            End Sub
            Public Sub New(ByVal LowVal As Single, ByVal HighVal As Single, ByVal LowCol As Color, ByVal HighCol As Color, ByVal Txt As String)
                LowValue = LowVal
                HighValue = HighVal
                LowColor = LowCol
                HighColor = HighCol
                Text = Txt
            End Sub
            Public Sub New(ByVal LowVal As Single, ByVal HighVal As Single, ByVal LowCol As UInteger, ByVal HighCol As UInteger, ByVal Txt As String)
                LowValue = LowVal
                HighValue = HighVal
                LowColor = ColorTranslator.FromWin32(LowCol)
                HighColor = ColorTranslator.FromWin32(HighCol)
                Text = Txt
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' Holds whatever name was last set; the getter checks it against myDef.
    ''' </summary>
    Private _standartPalette As String
    Property StandartPalette As String
        Get
            ' Returns "" for a name that is not in myDef, which getStandartPalette treats as "no
            ' default".
            If myDef.ContainsKey(_standartPalette) Then
                Return _standartPalette
            Else
                Return ""
            End If
        End Get
        Set(ByVal value As String)
            _standartPalette = value
        End Set
    End Property
    ''' <summary>
    ''' Gives the default palette, or Nothing when StandartPalette is "" because the stored name is
    ''' not in myDef.
    ''' </summary>
    Public Function getStandartPalette() As Umgebungslärm.FarbDefinitionLärmkarte.FarbDefinition
        If Len(StandartPalette) > 0 Then
            Return myDef.Item(StandartPalette)
        End If
        Return Nothing
    End Function

End Class
