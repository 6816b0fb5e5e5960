' Keeps a set of named print layouts, each an ordered list of placed elements (box, frame,
' graphic, text, map, legend, scale, comment). It stores them as XML in the user's
' application-data folder and exports one layout as a line-based template file. ResetTemplates is
' the entry point: it loads the XML file if it exists; otherwise it builds five default layouts
' through AddTemplateElement and AddPrintTemplate and writes them with SaveAsXML. Every element
' that enters a TemplateList passes through AddTemplateElement, which assigns the per-type number
' that the element's GetString puts at the front of its output line. SaveAsXML and LoadXML switch
' the application culture while they run and restore it afterwards, so numbers written by one are
' parsed by the other under the same culture. Option Strict Off allows the implicit number, string
' and enum conversions used throughout.
Option Explicit On
Option Strict Off
Imports System.IO
Imports System.Xml
Imports System.ComponentModel

''' <summary>
''' Holds all layouts in memory, keyed by name. It offers loading, saving, default creation, export
''' to a template file, and lookup by name or by legend. The nested element classes carry the
''' PropertyGrid attributes (Browsable, Category, Description, ReadOnly), so an instance can be
''' shown in a property editor where these control what is listed and how it is grouped.
''' </summary>
Public Class PrintTempleteEditor

    ''' <summary>
    ''' Maps a layout name to its element list. ResetTemplates, LoadXML and AddPrintTemplate fill
    ''' it. SaveAsXML walks it in the dictionary's enumeration order, writing one TemplateList node
    ''' per entry.
    ''' </summary>
    Public _Templates As New Dictionary(Of String, TemplateList)
    Public Index_View, Index_Templ As Int32

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Element kind stored in TemplateElement.Typ. AddTemplateElement, SaveAsXML and LoadXML branch
    ''' on it and cast to the matching class, so Typ must agree with the runtime class; each element
    ''' constructor sets it for that reason. AddTemplateElement has no case for Comment, and
    ''' SaveAsXML's case for it writes nothing.
    ''' </summary>
    Public Enum TemplateTyp
        GRAPHIC
        TEXT
        BOX
        FRAME
        MAP
        LEGEND
        SCALE
        Comment
    End Enum

    ''' <summary>
    ''' Horizontal alignment of a text element. SaveAsXML stores it as its integer value, and
    ''' LoadXML converts it back from that integer. TemplTEXT.GetString writes the member name
    ''' instead, for example LEFTJUSTIFY.
    ''' </summary>
    Public Enum JustifyTyp
        LEFTJUSTIFY
        CENTER
        RIGHTJUSTIFY
    End Enum

    ''' <summary>
    ''' Ordered element list of one layout, plus one running counter per element kind. The counters
    ''' start at zero for each new list and are never decremented, so numbering restarts with every
    ''' TemplateList and counts every element ever offered to AddTemplateElement.
    ''' </summary>
    Public Class TemplateList
        ''' <summary>
        ''' Element order here is the line order CreateTamplateFile writes and the node order
        ''' SaveAsXML writes. LoadXML rebuilds it in the order the nodes appear in the file.
        ''' </summary>
        Public Zeilen As New List(Of TemplateElement)
        ''' <summary>
        ''' Running per-kind counts, incremented before each Nr assignment. The first element of a
        ''' kind gets Nr 1, the second gets 2, and so on.
        ''' </summary>
        Public AnzGraphic As Int32
        Public AnzBox As Int32
        Public AnzFrames As Int32
        Public AnzText As Int32
        Public AnzMap As Int32
        Public AnzLegend As Int32
        Public AnzScale As Int32

        ''' <summary>
        ''' Numbers the element within its kind and appends it to Zeilen. Any Nr the caller set is
        ''' overwritten. For the default layout "Printtemplate" the result is BOX1, GRAPHIC1 and
        ''' GRAPHIC2, TEXT1 to TEXT6, MAP1, SCALE1, LEGEND1 and FRAME1 to FRAME5, for 17 entries.
        ''' The comment elements offered in between match no case below and are not added to Zeilen.
        ''' </summary>
        Public Sub AddTemplateElement(ByVal _templateElement As TemplateElement)
            ' The CType casts in each case depend on Typ matching the concrete class. An element
            ' whose Typ disagrees with its class raises InvalidCastException here.
            Select Case _templateElement.Typ

                Case TemplateTyp.BOX
                    AnzBox = AnzBox + 1
                    ' Nr is assigned from the counter just incremented. LoadXML depends on this,
                    ' because it does not read the stored Nr and lets this method renumber in file
                    ' order.
                    CType(_templateElement, TemplBOX).Nr = AnzBox
                    Zeilen.Add(_templateElement)

                Case TemplateTyp.GRAPHIC
                    AnzGraphic = AnzGraphic + 1
                    CType(_templateElement, TemplGraphic).Nr = AnzGraphic
                    Zeilen.Add(_templateElement)

                Case TemplateTyp.FRAME
                    AnzFrames = AnzFrames + 1
                    CType(_templateElement, TemplFrame).Nr = AnzFrames
                    Zeilen.Add(_templateElement)

                Case TemplateTyp.TEXT
                    AnzText = AnzText + 1
                    CType(_templateElement, TemplTEXT).Nr = AnzText
                    Zeilen.Add(_templateElement)

                ' Map, legend and scale are kept once per list. The counter still rises for a
                ' second or later element of the kind, but only the element that brought it to 1
                ' is added; the others are dropped without notice.
                Case TemplateTyp.MAP
                    AnzMap = AnzMap + 1
                    If AnzMap = 1 Then
                        CType(_templateElement, TemplMAP).Nr = AnzMap
                        Zeilen.Add(_templateElement)
                    End If

                Case TemplateTyp.LEGEND
                    AnzLegend = AnzLegend + 1
                    If AnzLegend = 1 Then
                        CType(_templateElement, TemplLEGEND).Nr = AnzLegend
                        Zeilen.Add(_templateElement)
                    End If

                Case TemplateTyp.SCALE
                    AnzScale = AnzScale + 1
                    If AnzScale = 1 Then
                        CType(_templateElement, TemplSCALE).Nr = AnzScale
                        Zeilen.Add(_templateElement)
                    End If

            End Select

        End Sub


    End Class

    ''' <summary>
    ''' Chooses where TemplTEXT.Text takes its value from: the stored text, or the project name or
    ''' project date read from ProjSetup.General. SaveAsXML stores it as an integer.
    ''' </summary>
    Public Enum PlaceholderType
        Text
        ProjectName
        ProjectDate
    End Enum

    ''' <summary>
    ''' Common base for all layout elements. Typ drives the Select Case branches elsewhere.
    ''' GetString renders the element as one line of the template file, and Visible controls how
    ''' that line looks.
    ''' </summary>
    Public MustInherit Class TemplateElement
        Public Typ As TemplateTyp
        ''' <summary>
        ''' One template-file line for this element. CreateTamplateFile writes the results in list
        ''' order, one per line.
        ''' </summary>
        Public MustOverride ReadOnly Property GetString() As String
        Public MustOverride Property Visible() As Boolean
    End Class

    ''' <summary>
    ''' Rebuilds _Templates. If the XML file exists, the layouts come from it alone, and the
    ''' defaults below are neither created nor merged in. Otherwise five default layouts are built,
    ''' named Printtemplate and Printtemplate2 to Printtemplate5, and immediately saved, so the next
    ''' call takes the load path. The application-data folder is created first, because SaveAsXML
    ''' writes into it.
    ''' </summary>
    Public Sub ResetTemplates()
        Dim _path As String
        ' Same folder that CreateTamplateFile writes printtemplate.tpl into.
        _path = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Printtemplates\Template_List.xml"
        ' Cleared before either path. LoadXML also clears the dictionary itself.
        _Templates.Clear()

        If My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Printtemplates") = False Then
            My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Printtemplates")
        End If

        ' Exit Sub ends the method here, so an existing file always wins over the defaults, even
        ' if it contains fewer layouts.
        If My.Computer.FileSystem.FileExists(_path) Then
            LoadXML(_path)
            Exit Sub
        End If
        Dim list As TemplateList
        Dim _Element As TemplateElement

        ' First default layout: a full-page white box, two graphics, six text fields, one map,
        ' scale and legend, and five black frames. Coordinates are passed as written. Negative
        ' values are stored and exported unchanged; nothing in this class converts them.
        list = New TemplateList
        _Element = New TemplBOX(0.01, 0.01, -0.01, -0.01, Color.White)
        list.AddTemplateElement(_Element)
        ' Passed to AddTemplateElement, but since Comment has no case there, this comment does not
        ' end up in the list, in the XML or in the template file.
        _Element = New TemplComment("place graphic and text at the top")
        list.AddTemplateElement(_Element)
        _Element = New TemplGraphic(-6.3, -2.0, -1.0, -1.0, "logo.png", False)
        list.AddTemplateElement(_Element)
        _Element = New TemplGraphic(-9.5, -4.0, -7.5, -2.0, "north.wmf", True)
        list.AddTemplateElement(_Element)
        _Element = New TemplComment("place text at the top")
        list.AddTemplateElement(_Element)
        ' The leading 1 to 6 passed here are replaced by AddTemplateElement's TEXT counter. The
        ' last argument becomes the stored text, and because TextField defaults to Text it is also
        ' what the Text property returns.
        _Element = New TemplTEXT(1, -6.3, 1.15, -1.75, 3, JustifyTyp.LEFTJUSTIFY, Color.Navy, New Font("Arial", 14, FontStyle.Bold, GraphicsUnit.Point), "", "TEXT1")
        list.AddTemplateElement(_Element)
        _Element = New TemplTEXT(2, -6.3, 1.75, -0.95, -0.9, JustifyTyp.LEFTJUSTIFY, Color.Black, New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point), "", "TEXT2")
        list.AddTemplateElement(_Element)
        _Element = New TemplTEXT(3, -6.3, 2.2, -0.95, -0.9, JustifyTyp.LEFTJUSTIFY, Color.Black, New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point), "", "TEXT3")
        list.AddTemplateElement(_Element)
        _Element = New TemplTEXT(4, -6.3, 2.65, -0.95, -0.9, JustifyTyp.LEFTJUSTIFY, Color.Black, New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point), "", "TEXT4")
        list.AddTemplateElement(_Element)
        _Element = New TemplTEXT(5, -6.3, 3.1, -0.95, -0.9, JustifyTyp.LEFTJUSTIFY, Color.Black, New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point), "", "TEXT5")
        list.AddTemplateElement(_Element)
        _Element = New TemplTEXT(6, -6.3, 3.55, -0.95, -0.9, JustifyTyp.LEFTJUSTIFY, Color.Black, New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point), "", "TEXT6")
        list.AddTemplateElement(_Element)
        ' The only map in this list. A second TemplMAP added to the same list would be dropped by
        ' AddTemplateElement.
        _Element = New TemplMAP(0.85, 1.05, -6.51, -0.8)
        list.AddTemplateElement(_Element)
        _Element = New TemplSCALE(-10.0, -2.0, -7.0, -1.0)
        list.AddTemplateElement(_Element)
        _Element = New TemplLEGEND(-6.15, 4.1, -1.0, -1.0)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(0.01, 0.01, -0.01, -0.01, Color.Black, 0.01)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(0.75, 1.0, -6.45, -0.75, Color.Black, 0.02)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(-6.45, 1.0, -0.8, 4.0, Color.Black, 0.02)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(-6.45, 4.0, -0.8, -4.75, Color.Black, 0.02)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(-6.45, -4.75, -0.8, -0.75, Color.Black, 0.02)
        list.AddTemplateElement(_Element)
        ' AddPrintTemplate ignores a name that already exists. Because _Templates was cleared
        ' above, all five default names are added.
        Call AddPrintTemplate("Printtemplate", list)

        ' Second default: a page frame, a map with 0.5 margins and a scale, numbered FRAME1, MAP1
        ' and SCALE1.
        list = New TemplateList
        _Element = New TemplFrame(0.01, 0.01, -0.01, -0.01, Color.Black, 0.01)
        list.AddTemplateElement(_Element)
        _Element = New TemplMAP(0.5, 0.5, -0.5, -0.5)
        list.AddTemplateElement(_Element)
        _Element = New TemplSCALE(-5.0, -2.0, -2.0, -1.0)
        list.AddTemplateElement(_Element)
        Call AddPrintTemplate("Printtemplate2", list)

        ' Third default: adds a graphic and a legend to the second layout's frame, map and scale.
        list = New TemplateList
        _Element = New TemplGraphic(-4.5, -4.0, -2.5, -2.0, "north.wmf", True)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(0.01, 0.01, -0.01, -0.01, Color.Black, 0.01)
        list.AddTemplateElement(_Element)
        _Element = New TemplMAP(0.5, 0.5, -0.5, -0.5)
        list.AddTemplateElement(_Element)
        _Element = New TemplSCALE(-5.0, -2.0, -2.0, -1.0)
        list.AddTemplateElement(_Element)
        _Element = New TemplLEGEND(-4.15, 1.1, -1.0, -1.0)
        list.AddTemplateElement(_Element)
        Call AddPrintTemplate("Printtemplate3", list)

        ' Fourth default: a white box placed at the legend's rectangle, so the legend sits on a
        ' white background. Elements are exported in this list order.
        list = New TemplateList
        _Element = New TemplBOX(-4.15, 1.1, -1.0, -1.0, Color.White)
        list.AddTemplateElement(_Element)
        _Element = New TemplMAP(0.5, 0.5, -0.5, -0.5)
        list.AddTemplateElement(_Element)
        _Element = New TemplSCALE(-5.0, -2.0, -2.0, -1.0)
        list.AddTemplateElement(_Element)
        _Element = New TemplLEGEND(-4.15, 1.1, -1.0, -1.0)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(0.01, 0.01, -0.01, -0.01, Color.Black, 0.01)
        list.AddTemplateElement(_Element)
        Call AddPrintTemplate("Printtemplate4", list)

        ' Fifth default. The three text elements below all pass 1 as their number, yet
        ' AddTemplateElement renumbers them TEXT1, TEXT2 and TEXT3 in insertion order. The six
        ' frames become FRAME1 to FRAME6.
        list = New TemplateList
        _Element = New TemplBOX(0.01, 0.01, -0.01, -0.01, Color.White)
        list.AddTemplateElement(_Element)
        _Element = New TemplComment("place graphic and text at the top")
        list.AddTemplateElement(_Element)
        _Element = New TemplGraphic(-4.8, -4.2, -1.3, -1.3, "logo.png", False)
        list.AddTemplateElement(_Element)
        _Element = New TemplGraphic(6.5, -3.8, 8.0, -0.9, "north.wmf", True)
        list.AddTemplateElement(_Element)
        _Element = New TemplComment("place text at the top")
        list.AddTemplateElement(_Element)
        _Element = New TemplTEXT(1, 8.0, -3.6, -5.0, -1.3, JustifyTyp.LEFTJUSTIFY, Color.Navy, New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point), "", "TEXT1")
        list.AddTemplateElement(_Element)
        _Element = New TemplTEXT(1, 2.0, -3.7, -5.0, -1.3, JustifyTyp.LEFTJUSTIFY, Color.Navy, New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point), "", "TEXT2")
        list.AddTemplateElement(_Element)
        _Element = New TemplTEXT(1, 2.0, -3.0, -5.0, -1.3, JustifyTyp.LEFTJUSTIFY, Color.Navy, New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point), "", "TEXT3")
        list.AddTemplateElement(_Element)
        _Element = New TemplMAP(1.8, 1.0, -1.4, -3.9)
        list.AddTemplateElement(_Element)
        _Element = New TemplSCALE(1.5, -2.8, 4.2, -0.6)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(1.7, 0.9, -0.9, -3.8, Color.Black, 0.02)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(1.7, -3.8, -0.9, -0.9, Color.Black, 0.02)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(1.7, -3.8, 6.4, -2.4, Color.Black, 0.02)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(1.7, -2.4, 6.4, -0.9, Color.Black, 0.02)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(6.4, -3.8, 7.6, -0.9, Color.Black, 0.02)
        list.AddTemplateElement(_Element)
        _Element = New TemplFrame(-4.8, -3.8, -0.9, -0.9, Color.Black, 0.02)
        list.AddTemplateElement(_Element)
        Call AddPrintTemplate("Printtemplate5", list)

        ' Persists the defaults just built, so the next ResetTemplates loads them from the file
        ' instead of rebuilding them.
        Call SaveAsXML(_path)
    End Sub

    ''' <summary>
    ''' Exports one layout to printtemplate.tpl in the application-data folder: a header line, then
    ''' one GetString line per element in Zeilen order. The file is rewritten on every call. An
    ''' unknown Name makes the dictionary throw KeyNotFoundException before any file is touched.
    ''' Unlike SaveAsXML, this method does not change the culture, so decimal separators in
    ''' coordinates follow the current culture.
    ''' </summary>
    Public Sub CreateTamplateFile(ByVal Name As String)
        Dim Path As String
        Dim writer As StreamWriter
        ' The new list created here is replaced at once by the dictionary entry; only the entry is
        ' used.
        Dim _templateList As New TemplateList
        _templateList = _Templates.Item(Name)
        Path = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\Printtemplates"
        ' The folder must exist before StreamWriter can create the file in it.
        If System.IO.Directory.Exists(Path) = False Then System.IO.Directory.CreateDirectory(Path)

        Path = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\Printtemplates\printtemplate.tpl"
        ' Deleting first, combined with append=False below, means no content from an earlier
        ' export remains.
        If System.IO.File.Exists(Path) Then System.IO.File.Delete(Path)
        ' Encoding.Unicode writes UTF-16 little-endian with a byte-order mark, so text in any
        ' script keeps its characters.
        writer = New StreamWriter(Path, False, System.Text.Encoding.Unicode)
        ' A fixed section header written before the element lines.
        writer.WriteLine("[TatukGIS PrintTemplate]")
        Dim _Element As TemplateElement
        ' Elements whose GetString returns an empty string (a hidden box, map, legend or scale)
        ' still produce a line here, and that line is empty.
        For Each _Element In _templateList.Zeilen
            writer.WriteLine(_Element.GetString)
        Next

        ' Close flushes the buffered lines. Without it the file could remain incomplete.
        writer.Close()
    End Sub

    ''' <summary>
    ''' Writes every layout in _Templates to an indented XML file at path, replacing any existing
    ''' file. The root element Template holds one TemplateList per layout. Each TemplateList starts
    ''' with TName, followed by one child element per list entry, tagged with the kind name in upper
    ''' case and holding its property values as child elements. LoadXML reads this exact structure
    ''' back.
    ''' </summary>
    Public Sub SaveAsXML(ByVal path As String)
        ' The culture name is saved here and restored at the end, so the application's culture is
        ' changed only while the file is written.
        Dim _lng As String = My.Application.Culture.Name
        ' Every CStr below formats Singles under this culture, and LoadXML switches to the same
        ' culture before its CSng calls. That way a value like 0.01 reads back as the number that
        ' was written.
        My.Application.ChangeCulture("")
        Dim _path As String = ""

        _path = path
        ' The file is deleted before XmlWriter.Create writes it anew.
        If System.IO.File.Exists(_path) Then System.IO.File.Delete(_path)

        Dim xws As New Xml.XmlWriterSettings
        ' Indentation only affects the file's layout; LoadXML steps by element names, not by
        ' position in the text.
        xws.Indent = True

        Dim xtw As Xml.XmlWriter
        xtw = Xml.XmlWriter.Create(_path, xws)
        xtw.WriteStartDocument()

        ' The root element. LoadXML selects it by the name Template from the document root.
        xtw.WriteStartElement("Template")


        ' Each layout becomes one TemplateList element. Its name goes first as TName, and its
        ' elements follow in Zeilen order.
        For Each Liste As KeyValuePair(Of String, TemplateList) In _Templates
            xtw.WriteStartElement("TemplateList")
            xtw.WriteElementString("TName", Liste.Key)
            For Each Element As TemplateElement In Liste.Value.Zeilen

                Select Case Element.Typ
                    Case TemplateTyp.BOX
                        ' The new instance is replaced by the cast on the next line; only the cast
                        ' element is written. The same pattern recurs in every case below.
                        Dim xElement As New TemplBOX
                        xElement = CType(Element, TemplBOX)
                        xtw.WriteStartElement("BOX")
                        ' CStr formats the Single under the culture set above, which LoadXML
                        ' reproduces before parsing.
                        xtw.WriteElementString("Left", CStr(xElement.Left))
                        xtw.WriteElementString("Top", CStr(xElement.Top))
                        xtw.WriteElementString("Right", CStr(xElement.Right))
                        xtw.WriteElementString("Bottom", CStr(xElement.Bottom))
                        ' Nr is written for reference, but LoadXML does not read it back. Numbers
                        ' are reassigned by AddTemplateElement when a file is loaded.
                        xtw.WriteElementString("Nr", xElement.Nr.ToString)
                        ' ToWin32 packs red, green and blue into one Integer, which Option Strict
                        ' Off turns into the element text. White becomes 16777215 and Navy becomes
                        ' 8388608. The alpha channel is not kept.
                        xtw.WriteElementString("Color", ColorTranslator.ToWin32(xElement.Color))
                        ' Boolean.ToString gives True or False, which CBool in LoadXML reads back.
                        xtw.WriteElementString("Visible", xElement.Visible.ToString)
                        xtw.WriteEndElement()

                    ' Comment elements are deliberately written as nothing, so they never appear
                    ' in the XML.
                    Case TemplateTyp.Comment

                    Case TemplateTyp.FRAME
                        Dim xElement As New TemplFrame
                        xElement = CType(Element, TemplFrame)
                        xtw.WriteStartElement("FRAME")
                        xtw.WriteElementString("Left", CStr(xElement.Left))
                        xtw.WriteElementString("Top", CStr(xElement.Top))
                        xtw.WriteElementString("Right", CStr(xElement.Right))
                        xtw.WriteElementString("Bottom", CStr(xElement.Bottom))
                        xtw.WriteElementString("Nr", xElement.Nr.ToString)
                        xtw.WriteElementString("Color", ColorTranslator.ToWin32(xElement.Color))
                        ' Frame line width, in the same unit TemplFrame.GetString labels as mm.
                        xtw.WriteElementString("Width", CStr(xElement.Width))
                        xtw.WriteElementString("Visible", xElement.Visible.ToString)
                        xtw.WriteEndElement()

                    Case TemplateTyp.GRAPHIC
                        Dim xElement As New TemplGraphic
                        xElement = CType(Element, TemplGraphic)
                        xtw.WriteStartElement("GRAPHIC")
                        xtw.WriteElementString("Left", CStr(xElement.Left))
                        xtw.WriteElementString("Top", CStr(xElement.Top))
                        xtw.WriteElementString("Right", CStr(xElement.Right))
                        xtw.WriteElementString("Bottom", CStr(xElement.Bottom))
                        xtw.WriteElementString("Nr", xElement.Nr.ToString)
                        xtw.WriteElementString("Visible", xElement.Visible.ToString)
                        ' Only the file name is stored; no image data goes into the XML.
                        xtw.WriteElementString("GraphicName", xElement.GraphicName)
                        xtw.WriteEndElement()

                    Case TemplateTyp.LEGEND
                        Dim xElement As New TemplLEGEND
                        xElement = CType(Element, TemplLEGEND)
                        xtw.WriteStartElement("LEGEND")
                        xtw.WriteElementString("Left", CStr(xElement.Left))
                        xtw.WriteElementString("Top", CStr(xElement.Top))
                        xtw.WriteElementString("Right", CStr(xElement.Right))
                        xtw.WriteElementString("Bottom", CStr(xElement.Bottom))
                        xtw.WriteElementString("Nr", xElement.Nr.ToString)
                        xtw.WriteElementString("Visible", xElement.Visible.ToString)
                        xtw.WriteEndElement()

                    Case TemplateTyp.MAP
                        Dim xElement As New TemplMAP
                        xElement = CType(Element, TemplMAP)
                        xtw.WriteStartElement("MAP")
                        xtw.WriteElementString("Left", CStr(xElement.Left))
                        xtw.WriteElementString("Top", CStr(xElement.Top))
                        xtw.WriteElementString("Right", CStr(xElement.Right))
                        xtw.WriteElementString("Bottom", CStr(xElement.Bottom))
                        xtw.WriteElementString("Nr", xElement.Nr.ToString)
                        xtw.WriteElementString("Visible", xElement.Visible.ToString)
                        xtw.WriteEndElement()
                    Case TemplateTyp.SCALE
                        Dim xElement As New TemplSCALE
                        xElement = CType(Element, TemplSCALE)
                        xtw.WriteStartElement("SCALE")
                        xtw.WriteElementString("Left", CStr(xElement.Left))
                        xtw.WriteElementString("Top", CStr(xElement.Top))
                        xtw.WriteElementString("Right", CStr(xElement.Right))
                        xtw.WriteElementString("Bottom", CStr(xElement.Bottom))
                        xtw.WriteElementString("Nr", xElement.Nr.ToString)
                        xtw.WriteElementString("Visible", xElement.Visible.ToString)
                        xtw.WriteEndElement()

                    Case TemplateTyp.TEXT
                        Dim xElement As New TemplTEXT
                        Dim xConverter As New FontConverter
                        xElement = CType(Element, TemplTEXT)
                        xtw.WriteStartElement("TEXT")
                        xtw.WriteElementString("Left", CStr(xElement.Left))
                        xtw.WriteElementString("Top", CStr(xElement.Top))
                        xtw.WriteElementString("Right", CStr(xElement.Right))
                        xtw.WriteElementString("Bottom", CStr(xElement.Bottom))
                        xtw.WriteElementString("Nr", xElement.Nr.ToString)
                        xtw.WriteElementString("Color", ColorTranslator.ToWin32(xElement.Color))
                        xtw.WriteElementString("Visible", xElement.Visible.ToString)
                        ' FontConverter writes the font's name, size and style as a single
                        ' invariant-format string. LoadXML turns that string back into a Font with
                        ' ConvertFromInvariantString.
                        xtw.WriteElementString("Font", xConverter.ConvertToInvariantString(xElement.Font))
                        ' Enums are written as integers. LEFTJUSTIFY, the first member of
                        ' JustifyTyp, is written as 0.
                        xtw.WriteElementString("Justyfy", CInt(xElement.Justyfy).ToString)
                        xtw.WriteElementString("TextField", CInt(xElement.TextField).ToString)
                        xtw.WriteElementString("Charset", xElement.Charset)
                        ' Text is read through the property, so for a ProjectName or ProjectDate
                        ' placeholder the saved TextValue is the project value at save time, not
                        ' the stored text. On load it goes back into the stored text, while
                        ' TextField keeps the placeholder active.
                        xtw.WriteElementString("TextValue", xElement.Text)
                        xtw.WriteEndElement()
                End Select

            Next
            ' Closes the TemplateList element opened for this layout.
            xtw.WriteEndElement()
        Next

        xtw.WriteEndElement()
        xtw.WriteEndDocument()
        xtw.Close()
        ' The original culture is restored only when the method runs to this line.
        My.Application.ChangeCulture(_lng)
    End Sub

    ''' <summary>
    ''' Replaces _Templates with the layouts read from the XML file that SaveAsXML writes. It walks
    ''' the tree with an XPathNavigator: root Template, then each TemplateList, then each element
    ''' node, then each property node. Properties are matched by name, so their order inside an
    ''' element does not matter, and unknown names are skipped. Each built element goes through
    ''' AddTemplateElement, which renumbers it and applies the one-map, one-legend, one-scale rule.
    ''' </summary>
    Public Sub LoadXML(ByVal Path As String)
        Dim _lng As String = My.Application.Culture.Name
        ' Switches to the same culture SaveAsXML uses, so CSng parses the numbers as they were
        ' written.
        My.Application.ChangeCulture("")

        Dim dBF As dBFeld
        Dim Liste As TemplateList
        Dim Frame As TemplFrame
        Dim Graphic As TemplGraphic
        Dim Legend As TemplLEGEND
        Dim Map As TemplMAP
        Dim _TName As String
        Dim Scale As TemplSCALE
        Dim Text As TemplTEXT
        ' The whole file is parsed here into a read-only XPathDocument before any navigation
        ' starts.
        Dim document As XPath.XPathDocument = New XPath.XPathDocument(Path)
        Dim node As XPath.XPathNodeIterator

        Dim nav As XPath.XPathNavigator = document.CreateNavigator()

        If Not File.Exists(Path) Then
            Exit Sub
        End If

        ' Existing layouts are discarded only after the document has been parsed.
        _Templates.Clear()

        Liste = New TemplateList
        ' Holds the name of the current layout. It is not reset between TemplateList nodes, so a
        ' list without its own TName reuses the previous list's name.
        _TName = ""
        dBF = New dBFeld

        Dim _path As String = ""


        nav.MoveToRoot()
        ' Selects the root element named Template. A file whose root has another name yields no
        ' match, and the dictionary stays empty.
        node = nav.Select("Template")

        While node.MoveNext
            ' A cloned navigator lets node2 move freely without disturbing the iterator.
            Dim node2 As XPath.XPathNavigator = node.Current.Clone
            node2.MoveToFirstChild()

            ' Walks the root's children. Only TemplateList nodes are acted on; other siblings are
            ' skipped.
            Do
                Select Case node2.Name
                    Case "TemplateList"
                        Liste = New TemplateList
                        ' node2 now steps through the TName and element nodes of this layout. The
                        ' MoveToParent at the end of the inner loop brings it back to the
                        ' TemplateList node.
                        node2.MoveToFirstChild()
                        Do
                            Select Case node2.Name
                                Case "TName"
                                    ' Value of an element node is its text content, here the
                                    ' layout name.
                                    _TName = node2.Value
                                Case "BOX"
                                    Dim Box As New TemplBOX
                                    ' Descends into the property nodes of this BOX. After reading
                                    ' them, node2 is moved back to the BOX node so MoveToNext
                                    ' continues with the next element of the layout.
                                    node2.MoveToFirstChild()
                                    Do
                                        Select Case node2.Name
                                            Case "Left"
                                                ' CSng parses under the culture set above. Text that
                                                ' does not parse raises an exception, which leaves
                                                ' the culture switched and _Templates partly filled.
                                                Box.Left = CSng(node2.Value)
                                            Case "Top"
                                                Box.Top = CSng(node2.Value)
                                            Case "Right"
                                                Box.Right = CSng(node2.Value)
                                            Case "Bottom"
                                                Box.Bottom = CSng(node2.Value)
                                            Case "Visible"
                                                ' Accepts the True or False text that
                                                ' Boolean.ToString produced in SaveAsXML.
                                                Box.Visible = CBool(node2.Value)
                                            Case "Color"
                                                ' Reverses ColorTranslator.ToWin32, so 8388608 gives
                                                ' back red 0, green 0, blue 128 with full alpha.
                                                Box.Color = ColorTranslator.FromWin32(CInt(node2.Value))
                                        End Select
                                    Loop While node2.MoveToNext
                                    ' The BOX gets its Nr here, by position among the boxes of
                                    ' this list, not from the stored value.
                                    Liste.AddTemplateElement(Box)
                                    ' Returning to the BOX node is required. Without it the outer
                                    ' MoveToNext would run over the property nodes' siblings, and
                                    ' the loop would lose its place.
                                    node2.MoveToParent()

                                Case "GRAPHIC"
                                    Graphic = New TemplGraphic
                                    node2.MoveToFirstChild()
                                    Do
                                        Select Case node2.Name
                                            Case "Left"
                                                Graphic.Left = CSng(node2.Value)
                                            Case "Top"
                                                Graphic.Top = CSng(node2.Value)
                                            Case "Right"
                                                Graphic.Right = CSng(node2.Value)
                                            Case "Bottom"
                                                Graphic.Bottom = CSng(node2.Value)
                                            Case "Visible"
                                                Graphic.Visible = CBool(node2.Value)
                                            Case "GraphicName"
                                                Graphic.GraphicName = node2.Value
                                        End Select
                                    Loop While node2.MoveToNext
                                    ' GraphicName is left as Nothing when the node is missing.
                                    Liste.AddTemplateElement(Graphic)
                                    node2.MoveToParent()

                                Case "FRAME"
                                    Frame = New TemplFrame
                                    node2.MoveToFirstChild()
                                    Do
                                        Select Case node2.Name
                                            Case "Left"
                                                Frame.Left = CSng(node2.Value)
                                            Case "Top"
                                                Frame.Top = CSng(node2.Value)
                                            Case "Right"
                                                Frame.Right = CSng(node2.Value)
                                            Case "Bottom"
                                                Frame.Bottom = CSng(node2.Value)
                                            Case "Visible"
                                                Frame.Visible = CBool(node2.Value)
                                            Case "Color"
                                                Frame.Color = ColorTranslator.FromWin32(CInt(node2.Value))
                                            Case "Width"
                                                Frame.Width = CSng(node2.Value)
                                        End Select
                                    Loop While node2.MoveToNext
                                    ' Width stays 0 when absent, and Color keeps TemplFrame's
                                    ' default black.
                                    Liste.AddTemplateElement(Frame)
                                    node2.MoveToParent()

                                Case "TEXT"
                                    Text = New TemplTEXT
                                    node2.MoveToFirstChild()
                                    Do
                                        Select Case node2.Name
                                            Case "Left"
                                                Text.Left = CSng(node2.Value)
                                            Case "Top"
                                                Text.Top = CSng(node2.Value)
                                            Case "Right"
                                                Text.Right = CSng(node2.Value)
                                            Case "Bottom"
                                                Text.Bottom = CSng(node2.Value)
                                            Case "Visible"
                                                Text.Visible = CBool(node2.Value)
                                            Case "Color"
                                                Text.Color = ColorTranslator.FromWin32(CInt(node2.Value))
                                            Case "Font"
                                                Dim converter As New FontConverter
                                                ' Builds a new Font from the string FontConverter
                                                ' wrote. A malformed string makes the converter
                                                ' throw.
                                                Text.Font = CType(converter.ConvertFromInvariantString(node2.Value), System.Drawing.Font)
                                            Case "Justyfy"
                                                ' The integer is assigned to the enum-typed property
                                                ' through Option Strict Off's implicit conversion. A
                                                ' value outside JustifyTyp is stored as is.
                                                Text.Justyfy = CInt(node2.Value)
                                            Case "TextField"
                                                Text.TextField = CInt(node2.Value)
                                            Case "Charset"
                                                Text.Charset = node2.Value
                                            Case "TextValue"
                                                ' Text's setter writes the stored text regardless of
                                                ' TextField, so the placeholder kind read above
                                                ' stays in effect.
                                                Text.Text = node2.Value
                                        End Select
                                    Loop While node2.MoveToNext
                                    Liste.AddTemplateElement(Text)
                                    node2.MoveToParent()

                                Case "MAP"
                                    Map = New TemplMAP
                                    node2.MoveToFirstChild()
                                    Do
                                        Select Case node2.Name
                                            Case "Left"
                                                Map.Left = CSng(node2.Value)
                                            Case "Top"
                                                Map.Top = CSng(node2.Value)
                                            Case "Right"
                                                Map.Right = CSng(node2.Value)
                                            Case "Bottom"
                                                Map.Bottom = CSng(node2.Value)
                                            Case "Visible"
                                                Map.Visible = CBool(node2.Value)
                                        End Select
                                    Loop While node2.MoveToNext
                                    ' A second MAP node in the same layout is dropped by
                                    ' AddTemplateElement; only the first is kept.
                                    Liste.AddTemplateElement(Map)
                                    node2.MoveToParent()

                                Case "SCALE"
                                    Scale = New TemplSCALE
                                    node2.MoveToFirstChild()
                                    Do
                                        Select Case node2.Name
                                            Case "Left"
                                                Scale.Left = CSng(node2.Value)
                                            Case "Top"
                                                Scale.Top = CSng(node2.Value)
                                            Case "Right"
                                                Scale.Right = CSng(node2.Value)
                                            Case "Bottom"
                                                Scale.Bottom = CSng(node2.Value)
                                            Case "Visible"
                                                Scale.Visible = CBool(node2.Value)
                                        End Select
                                    Loop While node2.MoveToNext
                                    Liste.AddTemplateElement(Scale)
                                    node2.MoveToParent()

                                Case "LEGEND"
                                    Legend = New TemplLEGEND
                                    node2.MoveToFirstChild()
                                    Do
                                        Select Case node2.Name
                                            Case "Left"
                                                Legend.Left = CSng(node2.Value)
                                            Case "Top"
                                                Legend.Top = CSng(node2.Value)
                                            Case "Right"
                                                Legend.Right = CSng(node2.Value)
                                            Case "Bottom"
                                                Legend.Bottom = CSng(node2.Value)
                                            Case "Visible"
                                                Legend.Visible = CBool(node2.Value)
                                        End Select
                                    Loop While node2.MoveToNext
                                    Liste.AddTemplateElement(Legend)
                                    node2.MoveToParent()

                            End Select

                        Loop While node2.MoveToNext
                        ' Brings node2 back to the TemplateList node, so the outer loop's
                        ' MoveToNext finds the next layout.
                        node2.MoveToParent()
                        ' Dictionary.Add throws ArgumentException when the name already exists.
                        ' That happens for two layouts with the same TName, or for a layout
                        ' without TName following one that had a name.
                        _Templates.Add(_TName, Liste)
                End Select
            Loop While node2.MoveToNext
        End While

        ' Restores the culture saved at the start of the method.
        My.Application.ChangeCulture(_lng)
    End Sub

    ''' <summary>
    ''' Places an image file, named by GraphicName, in a rectangle given by Left, Top, Right and
    ''' Bottom. Left, Top, Right and Bottom are plain stored Singles with no checks, shared in shape
    ''' with the other rectangular element classes.
    ''' </summary>
    Public Class TemplGraphic
        Inherits TemplateElement
        Private _nr As Integer
        Private _left As Single
        Private _top As Single
        Private _right As Single
        Private _bottom As Single
        Private _graphicName As String
        ''' <summary>
        ''' New graphics start visible. The parameterless constructor used by LoadXML keeps this
        ''' value unless a Visible node says otherwise.
        ''' </summary>
        Private _visible As Boolean = True

        Public Sub New()
            Typ = TemplateTyp.GRAPHIC
        End Sub

        Public Sub New(ByVal left As Single, ByVal top As Single, ByVal right As Single, ByVal bottom As Single, ByVal GraphicName As String, ByVal visible As Boolean)
            _left = left
            _top = top
            _right = right
            _bottom = bottom
            _graphicName = GraphicName
            _visible = visible
            Typ = TemplateTyp.GRAPHIC
        End Sub

        ''' <summary>
        ''' Hidden from the property grid. Rendered as GRAPHICn= followed by the four coordinates
        ''' with two decimals and a cm suffix, then the quoted file name. Hidden graphics still
        ''' produce a line, but with an empty name.
        ''' </summary>
        <Category("Application"), _
        Bindable(False), _
        Browsable(False), _
        ReadOnlyAttribute(True), _
        DefaultValue(""), _
        DesignOnly(False), _
        Description("LANDALIO")> _
        Public Overrides ReadOnly Property GetString() As String
            Get
                Dim _string As String = ""
                Dim _name As String = ""
                If Visible = True Then
                    _name = GraphicName
                Else
                    _name = ""
                End If

                ' For the first default graphic, under a culture using a decimal point, this gives
                ' GRAPHIC1= *-6.30cm, *-2.00cm, *-1.00cm, *-1.00cm,"logo.png". The "0.00" format
                ' rounds each coordinate to two places.
                _string = "GRAPHIC" & Nr.ToString & "= *" & Left.ToString("0.00") & "cm, *" & Top.ToString("0.00") & "cm, *" & Right.ToString("0.00") & "cm, *" & Bottom.ToString("0.00") & "cm," & """" & _name & """"
                Return _string
            End Get
        End Property

        ''' <summary>
        ''' One of the four rectangle coordinates. The grid shows them under Location; setters store
        ''' the value without range checks.
        ''' </summary>
        <Browsable(True), _
        BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal Value As Single)
                _left = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal Value As Single)
                _top = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Right() As Single
            Get
                Return _right
            End Get
            Set(ByVal Value As Single)
                _right = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Bottom() As Single
            Get
                Return _bottom
            End Get
            Set(ByVal Value As Single)
                _bottom = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description("Filename"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property GraphicName() As String
            Get
                Return _graphicName
            End Get
            Set(ByVal Value As String)
                _graphicName = Value
            End Set
        End Property


        ''' <summary>
        ''' Not browsable and marked read-only for the grid, because AddTemplateElement assigns it
        ''' from the list's GRAPHIC counter.
        ''' </summary>
        <Browsable(False), _
                BindableAttribute(False), _
                Category("Application"), _
                Description("LANDALIO"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(True)> _
        Public Property Nr() As Integer
            Get
                Return _nr
            End Get
            Set(ByVal Value As Integer)
                _nr = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description(""), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Overrides Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' A coloured rectangle. Its export line ends with the colour as red:green:blue. A hidden box
    ''' exports as an empty string.
    ''' </summary>
    Public Class TemplBOX
        Inherits TemplateElement
        ''' <summary>
        ''' A public field, unlike the Nr property on TemplGraphic and TemplFrame.
        ''' AddTemplateElement sets it after a cast, so both forms work there.
        ''' </summary>
        Public Nr As Integer
        Private _left As Single
        Private _top As Single
        Private _right As Single
        Private _bottom As Single
        ''' <summary>
        ''' Default colour for boxes built by the parameterless constructor; the default layouts
        ''' pass white instead.
        ''' </summary>
        Private _ColorName As Color = Drawing.Color.Black
        Private _visible As Boolean = True

        Public Sub New()
            Typ = TemplateTyp.BOX
        End Sub

        Public Sub New(ByVal left As Single, ByVal top As Single, ByVal right As Single, ByVal bottom As Single, ByVal Color As Color)
            _left = left
            _top = top
            _right = right
            _bottom = bottom
            _ColorName = Color
            Typ = TemplateTyp.BOX
        End Sub

        <Category("Application"), _
       Browsable(False), _
       ReadOnlyAttribute(True), _
       DefaultValue(""), _
       DesignOnly(False), _
       Description("LANDALIO"), _
       Bindable(False)> _
        Public Overrides ReadOnly Property GetString() As String
            Get
                ' Produces BOXn= with the four coordinates and the colour, or an empty string when
                ' hidden. The first default box gives BOX1= *0.01cm, *0.01cm, *-0.01cm,
                ' *-0.01cm,255:255:255.
                Dim Color As String
                ' Colour channels are written as decimal bytes joined by colons. Alpha is not
                ' included.
                Color = CStr(_ColorName.R) & ":" & CStr(_ColorName.G) & ":" & CStr(_ColorName.B)
                If _visible = True Then
                    Return "BOX" & Nr.ToString & "= *" & Left.ToString("0.00") & "cm, *" & Top.ToString("0.00") & "cm, *" & Right.ToString("0.00") & "cm, *" & Bottom.ToString("0.00") & "cm," & Color
                Else
                    Return ""
                End If
            End Get
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal Value As Single)
                _left = Value
            End Set
        End Property
        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal Value As Single)
                _top = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Right() As Single
            Get
                Return _right
            End Get
            Set(ByVal Value As Single)
                _right = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Bottom() As Single
            Get
                Return _bottom
            End Get
            Set(ByVal Value As Single)
                _bottom = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description("Color of the box"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Color() As Color
            Get
                Return _ColorName
            End Get
            Set(ByVal Value As Color)
                _ColorName = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description(""), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Overrides Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A free-text line marked with a leading semicolon in GetString. AddTemplateElement never adds
    ''' it to Zeilen, and SaveAsXML never writes it, so it only reaches the template file if placed
    ''' into Zeilen by other means.
    ''' </summary>
    Public Class TemplComment
        Inherits TemplateElement
        Public Nr As Integer
        Private _Comment As String
        ''' <summary>
        ''' Defaults to False, unlike the other element kinds. GetString does not consult it.
        ''' </summary>
        Private _visible As Boolean

        Public Sub New()
            Typ = TemplateTyp.Comment
        End Sub

        Public Sub New(ByVal Comment As String)
            _Comment = Comment
            Typ = TemplateTyp.Comment
        End Sub

        ''' <summary>
        ''' Prefixes the comment with a semicolon, so "place text at the top" renders as ;place text
        ''' at the top.
        ''' </summary>
        Public Overrides ReadOnly Property GetString() As String
            Get
                Return ";" & Comment
            End Get
        End Property

        Public Property Comment() As String
            Get
                Return _Comment
            End Get
            Set(ByVal Value As String)
                _Comment = Value
            End Set
        End Property

        Public Overrides Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A text field with alignment, colour, font and charset. Its Text either holds fixed text or
    ''' resolves a project placeholder. DefaultProperty marks Text as the property a grid selects
    ''' first.
    ''' </summary>
    <System.ComponentModel.DefaultProperty("Text")> _
    Public Class TemplTEXT
        Inherits TemplateElement

        Public Nr As Integer
        Private _left As Single
        Private _top As Single
        Private _right As Single
        Private _bottom As Single
        Private _justyfy As JustifyTyp
        Private _color As Color
        Private _charset As String
        Private _text As String
        ''' <summary>
        ''' New text elements show their own stored text until TextField is changed.
        ''' </summary>
        Private _textField As PlaceholderType = PlaceholderType.Text
        Private _visible As Boolean = True
        ''' <summary>
        ''' Font used when neither the constructor nor LoadXML supplies one.
        ''' </summary>
        Private _font As New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point)

        Public Sub New()
            Typ = TemplateTyp.TEXT
        End Sub

        ''' <summary>
        ''' Every value is stored as given, but _nr is overwritten when the element passes through
        ''' AddTemplateElement. The font passed in is stored as a reference, not copied.
        ''' </summary>
        Public Sub New(ByVal _nr As Integer, ByVal left As Single, ByVal top As Single, ByVal right As Single, ByVal bottom As Single, ByVal justyfy As JustifyTyp, ByVal color As Color, ByVal _FontDef As Font, ByVal charset As String, ByVal text As String)
            Nr = _nr
            _left = left
            _top = top
            _right = right
            _bottom = bottom
            _justyfy = justyfy
            _color = color
            _font = _FontDef
            _charset = charset
            _text = text
            Typ = TemplateTyp.TEXT
        End Sub

        <Category("Application"), _
        Browsable(False), _
        ReadOnlyAttribute(True), _
        DefaultValue(""), _
        DesignOnly(False), _
        Description("LANDALIO"), _
        Bindable(False)> _
        Public Overrides ReadOnly Property GetString() As String
            Get
                ' Builds a comma-separated line: coordinates, alignment name, colour, font name,
                ' font size, style, charset and quoted text. A hidden text still produces its full
                ' line, with empty quotes instead of the text.
                Dim Sjustyfy As Type = GetType(JustifyTyp)
                Dim FontStyle As String = ""
                Dim Color As String
                Dim _displayText As String = ""
                ' Red, green and blue joined by colons. Navy gives 0:0:128.
                Color = CStr(_color.R) & ":" & CStr(_color.G) & ":" & CStr(_color.B)
                If _visible = True Then
                    ' Reads the Text property, so a placeholder resolves to the current project
                    ' name or date at export time.
                    _displayText = Text
                Else
                    _displayText = ""
                End If
                ' A combined style such as Bold, Italic becomes Bold:Italic, so the style cannot
                ' add an extra comma to the line.
                FontStyle = _font.Style.ToString.Replace(", ", ":")

                ' For the first default text under a culture using a decimal point this gives
                ' TEXT1= *-6.30cm, *1.15cm, *-1.75cm,
                ' *3.00cm,LEFTJUSTIFY,0:0:128,Arial,14,Bold,,"TEXT1". The font size is
                ' concatenated as a Single without fixed formatting.
                Return "TEXT" & Nr.ToString & "= *" & Left.ToString("0.00") & "cm, *" & Top.ToString("0.00") & "cm, *" & Right.ToString("0.00") & "cm, *" & Bottom.ToString("0.00") & "cm," & [Enum].GetName(Sjustyfy, Justyfy) & "," & Color & "," & Font.Name & "," & Font.Size & "," & FontStyle & "," & Charset & ",""" & _displayText & """"
            End Get
        End Property

        <Browsable(True), _
               BindableAttribute(False), _
               Category("Location"), _
               Description("Position in cm relative to printer margins"), _
               DefaultValueAttribute(""), _
               DesignOnlyAttribute(False), _
               ReadOnlyAttribute(False)> _
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal Value As Single)
                _left = Value
            End Set
        End Property

        ''' <summary>
        ''' Saved to XML as a FontConverter string. The export line uses only its name, size and
        ''' style.
        ''' </summary>
        <Browsable(True), _
            BindableAttribute(False), _
            Category("Font"), _
            Description("Font"), _
            DefaultValueAttribute(""), _
            DesignOnlyAttribute(False), _
            ReadOnlyAttribute(False)> _
        Public Property Font() As Font
            Get
                Return _font
            End Get
            Set(ByVal Value As Font)
                _font = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal Value As Single)
                _top = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Right() As Single
            Get
                Return _right
            End Get
            Set(ByVal Value As Single)
                _right = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Bottom() As Single
            Get
                Return _bottom
            End Get
            Set(ByVal Value As Single)
                _bottom = Value
            End Set
        End Property

        ''' <summary>
        ''' Stored in XML as its integer value and exported by member name.
        ''' </summary>
        <Browsable(True), _
                BindableAttribute(False), _
                Category("Font"), _
                Description("Text justification within placeholder"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Justyfy() As JustifyTyp
            Get
                Return _justyfy
            End Get
            Set(ByVal Value As JustifyTyp)
                _justyfy = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Font"), _
                Description("Color of the text"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal Value As Color)
                _color = Value
            End Set
        End Property

        ''' <summary>
        ''' Copied into the export line between the style and the text, and saved to XML as plain
        ''' text.
        ''' </summary>
        <Browsable(True), _
                BindableAttribute(False), _
                Category("Font"), _
                Description("font character set"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Charset() As String
            Get
                Return _charset
            End Get
            Set(ByVal Value As String)
                _charset = Value
            End Set
        End Property

        ''' <summary>
        ''' The getter depends on TextField: Text returns the stored value, while ProjectName and
        ''' ProjectDate read from ProjSetup.General each time. A TextField value outside the enum
        ''' returns an empty string.
        ''' </summary>
        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description("Text to be displayed"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Text() As String
            Get
                Dim _txt As String = ""
                Select Case TextField
                    Case PlaceholderType.Text
                        _txt = _text
                    Case PlaceholderType.ProjectName
                        _txt = ProjSetup.General.ProjectName
                    Case PlaceholderType.ProjectDate
                        _txt = ProjSetup.General.ProjDate
                End Select

                Return _txt
            End Get
            Set(ByVal Value As String)
                ' The setter always writes the stored text, even while a placeholder is selected.
                ' That text only reappears once TextField returns to Text.
                _text = Value
            End Set
        End Property
        ''' <summary>
        ''' Switching it changes what Text returns straight away, without touching the stored text.
        ''' </summary>
        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description("Placeholder for text"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property TextField() As PlaceholderType
            Get
                Return _textField
            End Get
            Set(ByVal Value As PlaceholderType)
                _textField = Value
            End Set
        End Property

        <Browsable(True), _
                        BindableAttribute(False), _
                        Category("Application"), _
                        Description(""), _
                        DefaultValueAttribute(""), _
                        DesignOnlyAttribute(False), _
                        ReadOnlyAttribute(False)> _
                Public Overrides Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A rectangle outline with colour and line width. Unlike the other kinds, it still exports a
    ''' line when hidden, drawn in white with width zero.
    ''' </summary>
    Public Class TemplFrame
        Inherits TemplateElement
        Private _nr As Integer
        Private _left As Single
        Private _top As Single
        Private _right As Single
        Private _bottom As Single
        ''' <summary>
        ''' Default outline colour for frames built by the parameterless constructor.
        ''' </summary>
        Private _color As Color = Color.Black
        ''' <summary>
        ''' Line width that GetString writes with an mm suffix. It stays 0 unless set.
        ''' </summary>
        Private _width As Single
        Private _visible As Boolean = True

        Public Sub New()
            Typ = TemplateTyp.FRAME
        End Sub

        ''' <summary>
        ''' width arrives as a String. The default layouts pass Doubles such as 0.02, which Option
        ''' Strict Off turns into text under the current culture, and CSng then parses that text
        ''' back under the same culture.
        ''' </summary>
        Public Sub New(ByVal left As Single, ByVal top As Single, ByVal right As Single, ByVal bottom As Single, ByVal color As Color, ByVal width As String)
            _left = left
            _top = top
            _right = right
            _bottom = bottom
            _color = color
            _width = CSng(width)
            Typ = TemplateTyp.FRAME
        End Sub

        <Category("Application"), _
               Browsable(False), _
               ReadOnlyAttribute(True), _
               DefaultValue(""), _
               DesignOnly(False), _
               Description("LANDALIO"), _
               Bindable(False)> _
        Public Overrides ReadOnly Property GetString() As String
            Get
                ' Builds FRAMEn= with the four coordinates, the colour and the width. The first
                ' default frame gives FRAME1= *0.01cm, *0.01cm, *-0.01cm, *-0.01cm,0:0:0,0.01mm
                ' under a culture using a decimal point.
                Dim _string As String = ""
                Dim Color As String
                Color = CStr(_color.R) & ":" & CStr(_color.G) & ":" & CStr(_color.B)
                If Visible = True Then
                    _string = "FRAME" & Nr.ToString & "= *" & Left.ToString("0.00") & "cm, *" & Top.ToString("0.00") & "cm, *" & Right.ToString("0.00") & "cm, *" & Bottom.ToString("0.00") & "cm," & Color & "," & Width.ToString("0.00") & "mm"
                Else
                    ' A hidden frame keeps its position in the file but is exported as white with
                    ' a 0.00mm width, replacing the stored colour and width in the output only.
                    Color = CStr(Drawing.Color.White.R) & ":" & CStr(Drawing.Color.White.G) & ":" & CStr(Drawing.Color.White.B)
                    _string = "FRAME" & Nr.ToString & "= *" & Left.ToString("0.00") & "cm, *" & Top.ToString("0.00") & "cm, *" & Right.ToString("0.00") & "cm, *" & Bottom.ToString("0.00") & "cm," & Color & ",0.00mm"
                End If
                Return _string
            End Get
        End Property


        <Browsable(True), _
               BindableAttribute(False), _
               Category("Location"), _
               Description("Position in cm relative to printer margins"), _
               DefaultValueAttribute(""), _
               DesignOnlyAttribute(False), _
               ReadOnlyAttribute(False)> _
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal Value As Single)
                _left = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal Value As Single)
                _top = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Right() As Single
            Get
                Return _right
            End Get
            Set(ByVal Value As Single)
                _right = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Bottom() As Single
            Get
                Return _bottom
            End Get
            Set(ByVal Value As Single)
                _bottom = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description("Color of the frame"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Color() As Color
            Get
                Return _color
            End Get
            Set(ByVal Value As Color)
                _color = Value
            End Set
        End Property

        ''' <summary>
        ''' Written with two decimals and an mm suffix, while the coordinates use cm.
        ''' </summary>
        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description("Width of the frame in milimeters (mm)"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Width() As Single
            Get
                Return _width
            End Get
            Set(ByVal Value As Single)
                _width = Value
            End Set
        End Property

        ''' <summary>
        ''' Hidden from the grid and marked read-only, because AddTemplateElement sets it from the
        ''' FRAME counter.
        ''' </summary>
        <Browsable(False), _
                BindableAttribute(False), _
                Category("Application"), _
                Description("LANDALIO"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(True)> _
        Public Property Nr() As Integer
            Get
                Return _nr
            End Get
            Set(ByVal Value As Integer)
                _nr = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description(""), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Overrides Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The map area of a layout. AddTemplateElement accepts one per list, and a hidden map exports
    ''' as an empty string.
    ''' </summary>
    Public Class TemplMAP
        Inherits TemplateElement
        Public Nr As Integer
        Private _left As Single
        Private _top As Single
        Private _right As Single
        Private _bottom As Single
        Private _visible As Boolean = True

        Public Sub New()
            Typ = TemplateTyp.MAP
        End Sub

        Public Sub New(ByVal left As Single, ByVal top As Single, ByVal right As Single, ByVal bottom As Single)
            _left = left
            _top = top
            _right = right
            _bottom = bottom
            Typ = TemplateTyp.MAP
        End Sub

        ''' <summary>
        ''' Produces MAPn= followed by four coordinates with a cm suffix. Since only one map is kept
        ''' per list, n is 1.
        ''' </summary>
        <Category("Application"), _
              Browsable(False), _
              ReadOnlyAttribute(True), _
              DefaultValue(""), _
              DesignOnly(False), _
              Description("LANDALIO"), _
              Bindable(False)> _
        Public Overrides ReadOnly Property GetString() As String
            Get
                If _visible = True Then
                    Return "MAP" & Nr.ToString & "= *" & Left.ToString("0.00") & "cm, *" & Top.ToString("0.00") & "cm, *" & Right.ToString("0.00") & "cm, *" & Bottom.ToString("0.00") & "cm"
                Else
                    Return ""
                End If

            End Get
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal Value As Single)
                _left = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal Value As Single)
                _top = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Right() As Single
            Get
                Return _right
            End Get
            Set(ByVal Value As Single)
                _right = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Bottom() As Single
            Get
                Return _bottom
            End Get
            Set(ByVal Value As Single)
                _bottom = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description(""), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Overrides Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The legend area of a layout, limited to one per list. The two legend fonts are kept only in
    ''' memory: neither GetString nor SaveAsXML writes them, so they return to their defaults after
    ''' a reload.
    ''' </summary>
    Public Class TemplLEGEND
        Inherits TemplateElement
        Public Nr As Integer
        Private _left As Single
        Private _top As Single
        Private _right As Single
        Private _bottom As Single
        Private _visible As Boolean = True
        ''' <summary>
        ''' Default title and subtitle fonts, 8 and 6 points of Arial.
        ''' </summary>
        Private _fontTitle As New Font("Arial", 8)
        Private _fontSubTitle As New Font("Arial", 6)

        Public Sub New()
            Typ = TemplateTyp.LEGEND
        End Sub

        Public Sub New(ByVal left As Single, ByVal top As Single, ByVal right As Single, ByVal bottom As Single)
            _left = left
            _top = top
            _right = right
            _bottom = bottom
            Typ = TemplateTyp.LEGEND
        End Sub

        ''' <summary>
        ''' Produces LEGENDn= followed by four coordinates, or an empty string when hidden.
        ''' </summary>
        <Category("Application"), _
             Browsable(False), _
             ReadOnlyAttribute(True), _
             DefaultValue(""), _
             DesignOnly(False), _
             Description("LANDALIO"), _
             Bindable(False)> _
        Public Overrides ReadOnly Property GetString() As String
            Get
                If _visible = True Then
                    Return "LEGEND" & Nr.ToString & "= *" & Left.ToString("0.00") & "cm, *" & Top.ToString("0.00") & "cm, *" & Right.ToString("0.00") & "cm, *" & Bottom.ToString("0.00") & "cm"
                Else
                    Return ""
                End If

            End Get
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal Value As Single)
                _left = Value
            End Set
        End Property

        <Browsable(True), _
            BindableAttribute(False), _
            Category("Font"), _
            Description("Font"), _
            DefaultValueAttribute(""), _
            DesignOnlyAttribute(False), _
            ReadOnlyAttribute(False)> _
        Public Property FontTitle() As Font
            Get
                Return _fontTitle
            End Get
            Set(ByVal Value As Font)
                _fontTitle = Value
            End Set
        End Property

        <Browsable(True), _
            BindableAttribute(False), _
            Category("Font"), _
            Description("Font"), _
            DefaultValueAttribute(""), _
            DesignOnlyAttribute(False), _
            ReadOnlyAttribute(False)> _
        Public Property FontSubTitle() As Font
            Get
                Return _fontSubTitle
            End Get
            Set(ByVal Value As Font)
                _fontSubTitle = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal Value As Single)
                _top = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Right() As Single
            Get
                Return _right
            End Get
            Set(ByVal Value As Single)
                _right = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Bottom() As Single
            Get
                Return _bottom
            End Get
            Set(ByVal Value As Single)
                _bottom = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description(""), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Overrides Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' The scale area of a layout, limited to one per list like the map and the legend.
    ''' </summary>
    Public Class TemplSCALE
        Inherits TemplateElement
        Public Nr As Integer
        Private _left As Single
        Private _top As Single
        Private _right As Single
        Private _bottom As Single
        Private _visible As Boolean = True

        Public Sub New()
            Typ = TemplateTyp.SCALE
        End Sub

        Public Sub New(ByVal left As Single, ByVal top As Single, ByVal right As Single, ByVal bottom As Single)
            _left = left
            _top = top
            _right = right
            _bottom = bottom
            Typ = TemplateTyp.SCALE
        End Sub

        <Category("Application"), _
             Browsable(False), _
             ReadOnlyAttribute(True), _
             DefaultValue(""), _
             DesignOnly(False), _
             Description("LANDALIO"), _
             Bindable(False)> _
        Public Overrides ReadOnly Property GetString() As String
            Get
                If _visible = True Then
                    ' The prefix here is Scale in mixed case, while the XML tag in SaveAsXML is
                    ' SCALE in upper case. A hidden scale exports as an empty string.
                    Return "Scale" & Nr.ToString & "= *" & Left.ToString("0.00") & "cm, *" & Top.ToString("0.00") & "cm, *" & Right.ToString("0.00") & "cm, *" & Bottom.ToString("0.00") & "cm"
                Else
                    Return ""
                End If

            End Get
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Left() As Single
            Get
                Return _left
            End Get
            Set(ByVal Value As Single)
                _left = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Top() As Single
            Get
                Return _top
            End Get
            Set(ByVal Value As Single)
                _top = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Right() As Single
            Get
                Return _right
            End Get
            Set(ByVal Value As Single)
                _right = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Location"), _
                Description("Position in cm relative to printer margins"), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Property Bottom() As Single
            Get
                Return _bottom
            End Get
            Set(ByVal Value As Single)
                _bottom = Value
            End Set
        End Property

        <Browsable(True), _
                BindableAttribute(False), _
                Category("Application"), _
                Description(""), _
                DefaultValueAttribute(""), _
                DesignOnlyAttribute(False), _
                ReadOnlyAttribute(False)> _
        Public Overrides Property Visible() As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal Value As Boolean)
                _visible = Value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' Adds a layout under Name only if the name is new. A duplicate name is silently ignored, and
    ''' the existing layout is kept.
    ''' </summary>
    Public Sub AddPrintTemplate(ByVal Name As String, ByVal PrintTemplate As TemplateList)
        If Not _Templates.ContainsKey(Name) Then _Templates.Add(Name, PrintTemplate)
    End Sub

    ''' <summary>
    ''' Default property, so an instance can be indexed by layout name. It returns the stored list
    ''' itself, so changes made through it affect _Templates; an unknown name returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property GetPrintTemplate(ByVal Name As String) As TemplateList
        Get
            If _Templates.ContainsKey(Name) Then
                Return _Templates.Item(Name)
            Else
                GetPrintTemplate = Nothing
                Exit Property
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the first LEGEND element of the named layout. It returns Nothing for a Nothing name,
    ''' an unknown name, or a layout without a legend.
    ''' </summary>
    Public Function GetLegend(ByVal TemplateName As String) As TemplLEGEND
        If IsNothing(TemplateName) Then Return Nothing
        Dim _Template As TemplateList
        Dim _Legend As TemplLEGEND = Nothing
        If _Templates.ContainsKey(TemplateName) = False Then Return Nothing
        _Template = _Templates.Item(TemplateName)
        ' Stops at the first match. AddTemplateElement keeps at most one legend per list, so a
        ' list built through it has no second legend to find.
        For Each _element As TemplateElement In _Template.Zeilen
            If _element.Typ = TemplateTyp.LEGEND Then
                _Legend = CType(_element, TemplLEGEND)
                Exit For
            End If
        Next
        Return _Legend

    End Function

End Class
