' Turns XML result files into Eyeshot entities and adds them to the passed viewport layout:
' coloured spheres for facade values per building, coloured vertical strips for section grids,
' lines, points and triangles from a test file, and a terrain mesh. The three XML readers load
' their file into an XPathDocument and walk it with one cloned navigator, descending into child
' elements and climbing back at the end of each level. They shift X and Y by RKern.Setup.ModelMinX
' and ModelMinY and leave Z unchanged, so RKern must be set up before any of them runs. Colours
' come from palettes in Form1.FarbDefinitionLK chosen by names held in ProjSetup, and the value
' list to colour by comes from combo boxes on Option3D. machVGrid3d and Lade3DTestdaten switch the
' application culture to invariant while parsing and set it back afterwards.
Imports devDept.Geometry
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.LinearAlgebra
Imports devDept.Eyeshot.Translators
Imports System
Imports System.Drawing


Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports BTReaderLib
Imports System.Math

Partial Public Class Draw

    ''' <summary>
    ''' Reads &lt;ProjectName&gt;_BNM.xml from the results folder and adds one coloured sphere per
    ''' value position of each facade column, drawing nothing when the file is missing. Within a
    ''' Col, the selected value list gives the colour, the building's Heights list gives the height
    ''' above Terrain_Z at the same index, and XY gives the plan position. The i-th sphere pairs the
    ''' i-th entry of these lists, so they have to line up entry for entry.
    ''' </summary>
    Shared Sub MachBNM3D_2(ByRef control As devDept.Eyeshot.SingleViewportLayout)
        Dim XML_Datei_Path As String
        Dim GLin As Double
        Dim BU(1) As Double
        Dim BL(1) As Double
        Dim BR(1) As Double
        Dim BO(1) As Double
        Dim d As Double
        Dim col As Color
        Dim i As Integer
        Dim Farbe As FarbDefinitionLärmkarte.FarbDefinition
        Dim farbpaletteLK As String
        Dim ErgStr As String
        Dim VertexCount As Integer
        Dim INDI As Integer
        Dim rundenab As Single

        XML_Datei_Path = ""
        rundenab = ProjSetup.GebLK.RundenAb
        GLin = ProjSetup.GebLK.Addition
        farbpaletteLK = ProjSetup.GebLK.Farbpalette
        ' The path is built by plain concatenation, so the results folder is expected without a
        ' trailing backslash: folder R and project P give R\P_BNM.xml.
        XML_Datei_Path = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_BNM.xml"
        If File.Exists(XML_Datei_Path) = False Then Exit Sub
        ' The palette is looked up by the name configured in ProjSetup.GebLK.Farbpalette. Its
        ' FindColor result colours each sphere.
        Farbe = Form1.FarbDefinitionLK.myDef(farbpaletteLK)
        VertexCount = 0
        i = 0


        ErgStr = ""
        Dim opt3dIndexLK As Integer
        ' The value-list index is read once before parsing, so all spheres of one call use the
        ' same list: 0 LeqD_n, 1 LeqE_n, 2 LeqN_n, 3 LeqDE_n, 4 LeqDEN_n. Any other index leaves d
        ' at its previous value, which starts at 0.
        opt3dIndexLK = Option3D.ComboBox1.SelectedIndex
        ' With DTD processing prohibited, the reader throws an XmlException on a document
        ' containing a DOCTYPE. With no resolver, no external resources are fetched.
        Dim readerSettings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}
        Dim doc As XPathDocument
        ' The whole file is loaded into a read-only XPathDocument, and the reader is closed before
        ' navigation starts.
        Using reader As XmlReader = XmlReader.Create(XML_Datei_Path, readerSettings)
            doc = New XPathDocument(reader)
        End Using
        Dim Nav1 As XPathNavigator
        Dim Nodes1 As Xml.XPath.XPathNodeIterator
        Dim Node1 As XPathNavigator
        Dim Node2 As XPathNavigator
        Dim Node3 As XPathNavigator
        Dim Node4 As XPathNavigator
        Dim Node5 As XPathNavigator
        Nav1 = doc.CreateNavigator()
        Dim BName As String = ""
        Nav1.MoveToRoot()
        ' Relative to the root node, this selects the document element only when it is named
        ' BuildingNoiseMap. Any other root name gives no iterations, and nothing is drawn.
        Nodes1 = Nav1.Select("BuildingNoiseMap")

        Dim tempH As Double
        Dim xy As String()
        Dim x, y As Double
        Dim Heights() As String
        Dim zetaAG As Double
        While Nodes1.MoveNext
            ' Navigation works on a clone, descending with MoveToFirstChild and climbing back with
            ' MoveToParent at each level. Every descent below is paired with one MoveToParent, so
            ' the enclosing MoveToNext loop resumes among the right siblings.
            Node1 = Nodes1.Current.Clone
            Node1.MoveToFirstChild()
            Do
                If Node1.Name = "Building" Then
                    ' Heights is reset per building, so a Building without a Heights element does
                    ' not reuse the previous building's list. The reset array holds a single unset
                    ' entry.
                    ReDim Heights(0)
                    Node1.MoveToFirstChild()
                    Do
                        Select Case Node1.Name
                            Case "Name"
                                BName = Node1.Value
                            Case "Heights"
                                Dim Grenze As String = Node1.Value
                                Dim Trenner() As Char = {";"c}
                                ' Heights are semicolon-separated per-position values, e.g.
                                ' "3;6;9" becomes three entries indexed in step with the value
                                ' lists of each Col.
                                Heights = Grenze.Split(Trenner)
                            Case "Terrain_Z"
                                ' Val always reads a period as the decimal separator and returns 0
                                ' for text that does not start with a number, so parsing here does
                                ' not depend on the current culture.
                                zetaAG = Val(Node1.Value)
                            Case "Facade"
                                Node1.MoveToFirstChild()
                                Do
                                    Select Case Node1.Name
                                        Case "Direction"
                                        ' Each Col holds the value lists and the plan position of
                                        ' one facade point column. Direction is stepped over
                                        ' without effect.
                                        Case "Col"
                                            Dim BIP() As String
                                            Dim LeqDn As String()
                                            ' Each list starts as a one-element array, so an
                                            ' index-0 lookup exists even when the matching element
                                            ' is absent from the Col.
                                            ReDim LeqDn(0)
                                            Dim LeqEn As String()
                                            ReDim LeqEn(0)
                                            Dim LeqNn As String()
                                            ReDim LeqNn(0)
                                            Dim LeqDEn As String()
                                            ReDim LeqDEn(0)
                                            Dim LeqDENn As String()
                                            ReDim LeqDENn(0)
                                            Dim LNG As String()
                                            ReDim LNG(0)
                                            Dim LEC As String()
                                            ReDim LEC(0)
                                            Dim LND As String()
                                            ReDim LND(0)
                                            Dim textarray() As String 'Array
                                            ReDim textarray(0)
                                            Dim LeqDa As String()
                                            ReDim LeqDa(0)
                                            Dim LeqEa As String()
                                            ReDim LeqEa(0)
                                            Dim LeqNa As String()
                                            ReDim LeqNa(0)
                                            Dim LeqDEa As String()
                                            ReDim LeqDEa(0)
                                            Dim LeqDENa As String()
                                            ReDim LeqDENa(0)
                                            Dim Textl As String()
                                            ReDim Textl(0)

                                            Dim Heighta() As Double
                                            Dim HeightB() As Double
                                            ReDim HeightB(0)
                                            ReDim Heighta(0)
                                            Dim xya As String()
                                            Dim xa, ya As Double
                                            Node1.MoveToFirstChild()
                                            Do
                                                Select Case Node1.Name
                                                    Case "LeqD_n"
                                                        Dim Grenze As String = Node1.Value
                                                        Dim Trenner() As Char = {";"c}
                                                        LeqDn = Grenze.Split(Trenner)
                                                    Case "LeqE_n"
                                                        Dim Grenze As String = Node1.Value
                                                        Dim Trenner() As Char = {";"c}
                                                        LeqEn = Grenze.Split(Trenner)
                                                    Case "LeqN_n"
                                                        Dim Grenze As String = Node1.Value
                                                        Dim Trenner() As Char = {";"c}
                                                        LeqNn = Grenze.Split(Trenner)
                                                    Case "LeqDE_n"
                                                        Dim Grenze As String = Node1.Value
                                                        Dim Trenner() As Char = {";"c}
                                                        LeqDEn = Grenze.Split(Trenner)
                                                    Case "LeqDEN_n"
                                                        Dim Grenze As String = Node1.Value
                                                        Dim Trenner() As Char = {";"c}
                                                        LeqDENn = Grenze.Split(Trenner)
                                                    Case "XY"
                                                        Dim Grenze As String = Node1.Value
                                                        Dim Trenner() As Char = {" "c}
                                                        xya = Grenze.Split(Trenner)
                                                        ' XY holds two numbers separated by a single space,
                                                        ' and both are shifted by the model minimum, e.g.
                                                        ' 3500120.5 with ModelMinX 3500000 gives 120.5.
                                                        xa = Val(xya(0)) - RKern.Setup.ModelMinX
                                                        ya = Val(xya(1)) - RKern.Setup.ModelMinY
                                                End Select
                                            Loop Until Not Node1.MoveToNext()
                                            ' LeqD_n sets the number of spheres. With the same
                                            ' index i, the selected list and Heights are read, so
                                            ' each needs at least that many entries or an
                                            ' IndexOutOfRangeException is thrown.
                                            For i = 0 To LeqDn.Length - 1
                                                ' Only points strictly inside the positive quadrant
                                                ' of the shifted coordinates are drawn. A point at
                                                ' or below the model minimum in X or Y produces no
                                                ' spheres for the whole column.
                                                If xa > 0 And ya > 0 Then
                                                    Select Case opt3dIndexLK
                                                        Case 0
                                                            ' Values are rounded to two decimals before the
                                                            ' colour lookup, e.g. "57.456" becomes 57.46.
                                                            d = Math.Round(Val(LeqDn(i)), 2)
                                                        Case 1
                                                            d = Math.Round(Val(LeqEn(i)), 2)
                                                        Case 2
                                                            d = Math.Round(Val(LeqNn(i)), 2)
                                                        Case 3
                                                            d = Math.Round(Val(LeqDEn(i)), 2)
                                                        Case 4
                                                            d = Math.Round(Val(LeqDENn(i)), 2)
                                                    End Select
                                                    col = Farbe.FindColor(CSng(d), Color.Transparent)
                                                    Dim sphere As Entities.Mesh = New Entities.Mesh
                                                    ' CreateSphere builds a new mesh of radius 0.5,
                                                    ' which Translate then moves to the point. Each
                                                    ' value position gets its own entity.
                                                    sphere = Entities.Mesh.CreateSphere(0.5, 16, 10)
                                                    ' byEntity makes the renderer use the entity's own
                                                    ' Color for this sphere.
                                                    sphere.ColorMethod = colorMethodType.byEntity
                                                    sphere.Color = col
                                                    ' The sphere height is terrain plus the per-position
                                                    ' height, lowered by 0.2: Terrain_Z 100 and a
                                                    ' Heights entry of 6 put it at 105.8.
                                                    tempH = zetaAG + Val(Heights(i))
                                                    sphere.Translate(xa, ya, tempH - 0.2)
                                                    control.Entities.Add(sphere)
                                                End If
                                            Next i
                                            ' This climbs from the Col's children back to the Col,
                                            ' so the Facade loop continues with the next sibling.
                                            Node1.MoveToParent()
                                    End Select
                                Loop Until Not Node1.MoveToNext()
                                ' This returns from the Facade's children to the Facade, so the
                                ' Building loop moves on to the Facade's next sibling.
                                Node1.MoveToParent()
                        End Select
                    Loop Until Not Node1.MoveToNext()
                    ' This returns from the Building's children to the Building before the loop
                    ' looks for the next Building.
                    Node1.MoveToParent()
                End If
            Loop Until Not Node1.MoveToNext()
        End While

    End Sub
    Private Shared _vertexIndices As Point3D
    Private Shared _vertices As Point3D
    Private Shared _PQ As Entities.Joint
    Private Shared Property PQ() As Entities.Joint
        Get
            Return _PQ
        End Get
        Set(ByVal Value As Entities.Joint)
            _PQ = Value
        End Set
    End Property
    ''' <summary>
    ''' Draws a vertical section grid from &lt;ProjectName&gt;_VGrid.xml. Each Col of a Schnitt
    ''' becomes a vertical stack of coloured rectangles between its left point (xl, yl) and right
    ''' point (xr, yr), one rectangle per value. The stack starts at ZAbs and steps down by
    ''' VGrid_Width. Nothing is drawn when RKern is Nothing or the file is missing.
    ''' </summary>
    Shared Sub machVGrid3d(ByRef control As SingleViewportLayout)
        Dim xhL, yhL, zhL As Double
        Dim xrL, yrL, zrL As Double
        Dim xrH, yrH, zrH As Double
        Dim xhH, yhH, zhH As Double
        Dim pL As New Point3D
        Dim rL As New Point3D
        Dim gL As New Point3D
        Dim pH As New Point3D




        If (IsNothing(RKern) = True) Then
            Exit Sub
        End If

        Dim buc As String = My.Application.Culture.Name
        ' Switching to the invariant culture makes CDbl and CSng read "." as the decimal separator
        ' whatever the user's locale is. Every exit from this method has to restore buc, as the
        ' early exit below and the Finally block do.
        My.Application.ChangeCulture("")
        Try

        Dim XML_Datei_Path As String

        ' The path is formed like the BNM path: folder R and project P give R\P_VGrid.xml.
        XML_Datei_Path = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_VGrid.xml"

        If File.Exists(XML_Datei_Path) = False Then
            My.Application.ChangeCulture(buc)
            Exit Sub
        End If

        Dim r As Double

        Dim Farbe As FarbDefinitionLärmkarte.FarbDefinition
        Dim farbpaletteLK As String
        farbpaletteLK = ProjSetup.Raster.VGrid_Farbpalette

        ' This uses its own palette setting, ProjSetup.Raster.VGrid_Farbpalette, independent of
        ' the facade palette.
        Farbe = Form1.FarbDefinitionLK.myDef(farbpaletteLK)
        Dim readerSettings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}
        Dim doc As XPathDocument
        Using reader As XmlReader = XmlReader.Create(XML_Datei_Path, readerSettings)
            doc = New XPathDocument(reader)
        End Using
        Dim Nav1 As XPathNavigator
        Dim Nodes1 As Xml.XPath.XPathNodeIterator
        Dim Node1 As XPathNavigator
        Dim Node2 As XPathNavigator
        Dim Node3 As XPathNavigator
        Dim Node4 As XPathNavigator
        Dim Node5 As XPathNavigator

        Dim VGW As Double
        Nav1 = doc.CreateNavigator()

        Nav1.MoveToRoot()
        ' Only a document element named VGrid is processed.
        Nodes1 = Nav1.Select("VGrid")

        Dim Grenze As String
        Dim Trenner() As Char

        While Nodes1.MoveNext
            Node1 = Nodes1.Current.Clone
            Node1.MoveToFirstChild()
            Do
                ' VGrid_Width is both the height of each rectangle and the downward step between
                ' them. It has to come before the Schnitt elements, because VGW is still 0 for any
                ' Schnitt read earlier, and all of that Schnitt's rectangles would then collapse
                ' at ZAbs.
                If Node1.Name = "VGrid_Width" Then
                    VGW = CDbl(Node1.Value)
                    r = VGW / 2
                End If
                If Node1.Name = "Schnitt" Then
                    Dim Counter As Integer
                    Dim name(), zspAr() As String
                    Dim id, zahn As Integer
                    Dim txt As String
                    Dim zOffset As Double
                    Dim xl, yl, xr, yr As Double
                    Dim LeqD() As String 'Array
                    Dim LeqE() As String 'Array
                    Dim LeqN() As String 'Array
                    Dim LeqDEN() As String 'Array
                    Dim LeqDE() As String 'Array
                    Node1.MoveToFirstChild()
                    Do
                        Select Case Node1.Name
                            ' ZAbs is the top z of the stack. It must precede the Col elements of
                            ' its Schnitt, since it is copied into toc when each Col finishes.
                            Case "ZAbs"
                                zOffset = CDbl(Node1.Value)
                            Case "Col"
                                Node1.MoveToFirstChild()
                                Counter = 0
                                ' The lists are reset per Col, so a list missing from one column
                                ' does not carry over from the previous column.
                                ReDim LeqD(0)
                                ReDim LeqE(0)
                                ReDim LeqN(0)
                                ReDim LeqDE(0)
                                ReDim LeqDEN(0)
                                Do
                                    Select Case Node1.Name
                                        Case "xl"
                                            xl = CDbl(Node1.Value)
                                        Case "yl"
                                            yl = CDbl(Node1.Value)
                                        Case "xr"
                                            xr = CDbl(Node1.Value)
                                        Case "yr"
                                            yr = CDbl(Node1.Value)
                                        Case "z_anz"
                                        Case "LeqD"
                                            txt = Node1.Value
                                            ' Each list is expected to end with one trailing
                                            ' semicolon, which is cut off before splitting:
                                            ' "55.1;56.2;" becomes "55.1;56.2" and then two
                                            ' entries. An empty element makes Substring throw
                                            ' ArgumentOutOfRangeException.
                                            txt = txt.Substring(0, txt.Length - 1)
                                            ' Chr(59) is the semicolon.
                                            zspAr = txt.Split(Chr(59))
                                            LeqD = zspAr
                                        Case "LeqE"
                                            txt = Node1.Value
                                            txt = txt.Substring(0, txt.Length - 1)
                                            zspAr = txt.Split(Chr(59))
                                            LeqE = zspAr
                                        Case "LeqN"
                                            txt = Node1.Value
                                            txt = txt.Substring(0, txt.Length - 1)
                                            zspAr = txt.Split(Chr(59))
                                            LeqN = zspAr
                                        Case "LeqDE"
                                            txt = Node1.Value
                                            txt = txt.Substring(0, txt.Length - 1)
                                            zspAr = txt.Split(Chr(59))
                                            LeqDE = zspAr
                                        Case "LeqDEN"
                                            txt = Node1.Value
                                            txt = txt.Substring(0, txt.Length - 1)
                                            zspAr = txt.Split(Chr(59))
                                            LeqDEN = zspAr
                                    End Select
                                Loop Until Not Node1.MoveToNext()
                                ' toc starts at the top of the stack and is lowered by VGW after
                                ' each rectangle.
                                Dim toc = zOffset
                                Dim col As Color
                                ' LeqDE sets the count of rectangles, so the list chosen below
                                ' must have at least as many entries.
                                For j As Integer = 0 To LeqDE.Length - 1
                                    ' The list is chosen from Option3D.ComboBox2 on each pass: 0
                                    ' LeqD, 1 LeqE, 2 LeqN, 3 LeqDE, 4 LeqDEN.
                                    Select Case Option3D.ComboBox2.SelectedIndex
                                        Case 0
                                            ' CSng parses under the invariant culture set above,
                                            ' so an entry that is not a number throws
                                            ' InvalidCastException.
                                            col = Farbe.FindColor(CSng(LeqD(j)), Color.Transparent)
                                        Case 1
                                            col = Farbe.FindColor(CSng(LeqE(j)), Color.Transparent)
                                        Case 2
                                            col = Farbe.FindColor(CSng(LeqN(j)), Color.Transparent)
                                        Case 3
                                            col = Farbe.FindColor(CSng(LeqDE(j)), Color.Transparent)
                                        Case 4
                                            col = Farbe.FindColor(CSng(LeqDEN(j)), Color.Transparent)
                                    End Select


                                    Dim Lin1, Lin2 As Line

                                    ' These are the four corners in shifted plan coordinates: pL
                                    ' and rL on the top edge at toc, gL below rL and pH below pL
                                    ' at toc - VGW.
                                    pL.X = xl - RKern.Setup.ModelMinX
                                    pL.Y = yl - RKern.Setup.ModelMinY
                                    pL.Z = toc 'TOC

                                    rL.X = xr - RKern.Setup.ModelMinX
                                    rL.Y = yr - RKern.Setup.ModelMinY
                                    rL.Z = toc
                                    gL.X = xr - RKern.Setup.ModelMinX
                                    gL.Y = yr - RKern.Setup.ModelMinY
                                    gL.Z = toc - VGW

                                    pH.X = xl - RKern.Setup.ModelMinX
                                    pH.Y = yl - RKern.Setup.ModelMinY
                                    pH.Z = toc - VGW

                                    Dim tri As Triangle
                                    ' The rectangle is split along the diagonal pL–gL into the
                                    ' triangles pL, rL, gL and gL, pH, pL. Both follow the same
                                    ' cyclic order around the rectangle, so they face the same
                                    ' way. Coordinates are passed as numbers, so the reused point
                                    ' objects can be overwritten on the next pass.
                                    tri = New Triangle(pL.X, pL.Y, pL.Z, rL.X, rL.Y, rL.Z, gL.X, gL.Y, gL.Z)
                                    tri.Selectable = False
                                    tri.ColorMethod = colorMethodType.byEntity
                                    tri.VisibleEdgeFlag = 0
                                    tri.Color = col
                                    control.Entities.Add(tri)
                                    tri = New Triangle(gL.X, gL.Y, gL.Z, pH.X, pH.Y, pH.Z, pL.X, pL.Y, pL.Z)
                                    tri.Selectable = False
                                    tri.ColorMethod = colorMethodType.byEntity
                                    tri.VisibleEdgeFlag = 0
                                    tri.Color = col
                                    control.Entities.Add(tri)

                                    ' For example, ZAbs 20, VGrid_Width 2 and three values give
                                    ' the bands 20–18, 18–16 and 16–14, with the first value at
                                    ' the top.
                                    toc -= VGW
                                Next j

                                ' This climbs back from the Col's children, so the Schnitt loop
                                ' continues with the next sibling.
                                Node1.MoveToParent()
                        End Select
                    Loop Until Not Node1.MoveToNext()
                    Node1.MoveToParent()
                End If
            Loop Until Not Node1.MoveToNext()

        End While
        Finally
            My.Application.ChangeCulture(buc)
        End Try

    End Sub

    ''' <summary>
    ''' Loads lines, points and triangles from a fixed test file and adds them as coloured entities,
    ''' doing nothing when the file is absent. Each Line, Point or Triangle element lists its colour
    ''' components and coordinates as child elements in any order.
    ''' </summary>
    Public Shared Sub Lade3DTestdaten(ByRef control As SingleViewportLayout)
        Dim doc As XPathDocument
        Dim XML_Datei_Path As String
        Dim Nav1 As XPathNavigator
        Dim Nodes1 As Xml.XPath.XPathNodeIterator
        Dim Node1 As XPathNavigator
        Dim lR, lG, lB As Integer
        Dim col() As String
        Dim LX1, LY1, LZ1, LX2, LY2, LZ2, LX3, LY3, LZ3 As Double
        Dim StartPointL, EndPointL As Point3D
        Dim aktC As Color
        Dim lline As Line
        Dim buc As String = My.Application.Culture.Name
        XML_Datei_Path = "c:\Hilfe\TestDaten.xml"

        ' Parsing uses the invariant culture as in machVGrid3d. The saved culture is restored on
        ' the missing-file exit and after the loop.
        My.Application.ChangeCulture("")

        If File.Exists(XML_Datei_Path) = False Then
            My.Application.ChangeCulture(buc)
            Exit Sub
        End If
        Dim readerSettings As New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Prohibit, .XmlResolver = Nothing}
        Using reader As XmlReader = XmlReader.Create(XML_Datei_Path, readerSettings)
            doc = New XPathDocument(reader)
        End Using
        Nav1 = doc.CreateNavigator()

        Nav1.MoveToRoot()
        Nodes1 = Nav1.Select("Testdaten")
        While Nodes1.MoveNext
            Node1 = Nodes1.Current.Clone
            Node1.MoveToFirstChild()
            Do
                ' lR, lG and lB are declared for the whole method, so an element lacking a colour
                ' child reuses that component from the previous element, starting from 0.
                If Node1.Name = "Line" Then
                    Node1.MoveToFirstChild()
                    Do
                        Select Case Node1.Name
                            Case "ColorR"
                                lR = CInt(Node1.Value)
                            Case "ColorG"
                                lG = CInt(Node1.Value)
                            Case "ColorB"
                                lB = CInt(Node1.Value)
                            Case "X1"
                                LX1 = CDbl(Node1.Value)
                            Case "Y1"
                                LY1 = CDbl(Node1.Value)
                            Case "Z1"
                                LZ1 = CDbl(Node1.Value)
                            Case "X2"
                                LX2 = CDbl(Node1.Value)
                            Case "Y2"
                                LY2 = CDbl(Node1.Value)
                            Case "Z2"
                                LZ2 = CDbl(Node1.Value)
                        End Select
                    Loop Until Not Node1.MoveToNext()
                    Node1.MoveToParent()

                    ' Color.FromArgb throws ArgumentException if a component lies outside 0 to
                    ' 255.
                    aktC = Color.FromArgb(lR, lG, lB)
                    ' X and Y are shifted by the model minimum and passed as Single, while Z is
                    ' used unchanged. A Line reads only the first two coordinate sets.
                    lline = New Line(New Point3D(CSng(LX1 - RKern.Setup.ModelMinX), CSng(LY1 - RKern.Setup.ModelMinY), LZ1), New Point3D(CSng(LX2 - RKern.Setup.ModelMinX), CSng(LY2 - RKern.Setup.ModelMinY), LZ2))

                    lline.Selectable = True
                    lline.Color = aktC
                    lline.ColorMethod = colorMethodType.byEntity
                    control.Entities.Add(lline)
                End If
                If Node1.Name = "Point" Then
                    Dim pY1, pX1 As Double
                    Dim pZ1 As Double

                    Node1.MoveToFirstChild()
                    Do
                        Select Case Node1.Name
                            Case "ColorR"
                                lR = CInt(Node1.Value)
                            Case "ColorG"
                                lG = CInt(Node1.Value)
                            Case "ColorB"
                                lB = CInt(Node1.Value)
                            Case "X1"
                                pX1 = CDbl(Node1.Value)
                            Case "Y1"
                                pY1 = CDbl(Node1.Value)
                            Case "Z1"
                                pZ1 = CDbl(Node1.Value)
                        End Select
                    Loop Until Not Node1.MoveToNext()
                    Node1.MoveToParent()

                    aktC = Color.FromArgb(lR, lG, lB)
                    Dim pp As Entities.Joint
                    ' A point becomes a Joint of radius 0.3 at the shifted position. Unlike the
                    ' lines and triangles, it is not selectable.
                    pp = New Entities.Joint(pX1 - RKern.Setup.ModelMinX, pY1 - RKern.Setup.ModelMinY, pZ1, 0.3, 5)
                    pp.Selectable = False
                    pp.ColorMethod = colorMethodType.byEntity
                    pp.Color = aktC
                    control.Entities.Add(pp)

                End If
                If Node1.Name = "Triangle" Then
                    Dim tX1, tY1, tX2, tY2, tX3, tY3 As Double
                    Dim tZ1, tZ2, tZ3 As Double

                    Node1.MoveToFirstChild()
                    Do
                        Select Case Node1.Name
                            Case "ColorR"
                                lR = CInt(Node1.Value)
                            Case "ColorG"
                                lG = CInt(Node1.Value)
                            Case "ColorB"
                                lB = CInt(Node1.Value)
                            Case "X1"
                                tX1 = CDbl(Node1.Value)
                            Case "Y1"
                                tY1 = CDbl(Node1.Value)
                            Case "Z1"
                                tZ1 = CDbl(Node1.Value)
                            Case "X2"
                                tX2 = CDbl(Node1.Value)
                            Case "Y2"
                                tY2 = CDbl(Node1.Value)
                            Case "Z2"
                                tZ2 = CDbl(Node1.Value)
                            Case "X3"
                                tX3 = CDbl(Node1.Value)
                            Case "Y3"
                                tY3 = CDbl(Node1.Value)
                            Case "Z3"
                                tZ3 = CDbl(Node1.Value)

                        End Select
                    Loop Until Not Node1.MoveToNext()
                    Node1.MoveToParent()

                    aktC = Color.FromArgb(lR, lG, lB)
                    Dim tp1, tp2, tp3 As Point3D
                    tp1 = New Point3D
                    tp2 = New Point3D
                    tp3 = New Point3D
                    tp1.X = tX1 - RKern.Setup.ModelMinX
                    tp1.Y = tY1 - RKern.Setup.ModelMinY
                    tp1.Z = tZ1
                    tp2.X = tX2 - RKern.Setup.ModelMinX
                    tp2.Y = tY2 - RKern.Setup.ModelMinY
                    tp2.Z = tZ2
                    tp3.X = tX3 - RKern.Setup.ModelMinX
                    tp3.Y = tY3 - RKern.Setup.ModelMinY
                    tp3.Z = tZ3
                    Dim Ltri As Triangle
                    ' Triangle vertices are shifted by ModelMinX/Y, like the lines and points.
                    Ltri = New Triangle(tp1, tp2, tp3)
                    Ltri.Selectable = True
                    Ltri.Color = aktC
                    Ltri.ColorMethod = colorMethodType.byEntity
                    control.Entities.Add(Ltri)
                End If
            Loop Until Not Node1.MoveToNext()

        End While
        My.Application.ChangeCulture(buc)


    End Sub

    ''' <summary>
    ''' Builds a terrain mesh from grid heights, adds it to the control and records its position in
    ''' RKern.GelEntityNo. Grid points whose height equals RKern.GridNoData are raised to
    ''' RKern.Setup.GOK.
    ''' </summary>
    Shared Sub MachGelandeAusGrid3D(ByRef control As SingleViewportLayout)
        Dim Anzahl_Spalten, SpaltenZaehler As Integer
        Dim Anzahl_Zeilen, ZeilenZaehler As Integer
        Dim xTemp As Double
        Dim yTemp As Double
        Dim ZeilenIndex, SpaltenIndex As Integer
        Dim myindex As Integer
        Dim myMesh As New Entities.Mesh
        myMesh.Color = Color.Chocolate
        ' No normal averaging is applied across neighbouring faces of the mesh.
        myMesh.NormalAveragingMode = meshNormalAveragingType.None
        Dim z199 As Single
        Dim xCoord, yCoord, zCoord As Single
        ' VB array bounds are inclusive, so Rows*Columns as the upper bound gives Rows*Columns+1
        ' slots: 3 rows and 4 columns allocate 13, and the loop fills indices 0 to 11.
        Dim myPoints3D(Anzahl_Zeilen * Anzahl_Spalten) As Point3D
        ' The array is attached before filling, and the loop writes into it through
        ' myMesh.Vertices.
        myMesh.Vertices = myPoints3D

        For ZeilenIndex = 0 To Anzahl_Zeilen - 1
            ZeilenZaehler = Anzahl_Zeilen - ZeilenIndex - 1
            For SpaltenIndex = 0 To Anzahl_Spalten - 1
                ' A no-data height is replaced by the ground level RKern.Setup.GOK before the
                ' vertex is stored.
                If (zCoord = RKern.GridNoData) Then
                    zCoord = CSng(RKern.Setup.GOK)
                End If
                ' Vertices are stored row by row: row r, column c goes to c + r*Columns, e.g. row
                ' 1, column 2 of a 4-column grid lands at 6.
                myMesh.Vertices(SpaltenIndex + ZeilenIndex * Anzahl_Spalten) = New Point3D(xCoord, yCoord, zCoord)
            Next

        Next
        ' With hidden edges, no selection and Visible False, the mesh is added to the scene
        ' without being shown.
        myMesh.EdgeStyle = meshEdgeStyleType.Hidden
        myMesh.Selectable = False
        myMesh.Visible = False
        control.Entities.Add(myMesh)
        ' The count taken right after Add equals the mesh's zero-based index plus one. GelEntityNo
        ' therefore points at the mesh only while no entity before it is removed.
        RKern.GelEntityNo = control.Entities.Count

    End Sub


End Class
