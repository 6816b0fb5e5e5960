' Loads a project exported as XML into the open map: setup values go into ProjSetup, and bridges,
' immission points, buildings, screens and sources become shapes on layers made by CreateNewLayer
' and fetched back with GIS.Get. The file is loaded once into an XPathDocument, then each section
' under MAPANDGIS_Export is selected and walked with a cloned navigator. Element names choose the
' setup property or shape field to fill, and k elements carry coordinate lists that Koord_to_Array
' turns into vertices. Spectra go into Spek_dB under a new GUID stored in the shape's SPECT_ID.
' The culture switch made at the start is undone on every exit.
Imports System.IO
Imports System.Xml
Imports TatukGIS.NDK
Imports Umgebungslärm.Funktionen


Imports devDept.Eyeshot.Entities
Imports System.Xml.XPath

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns False without a message when the file is missing. Returns False after showing the
    ''' exception text when any read, conversion or shape call throws; layers and shapes created
    ''' before the throw stay as they are, since nothing here removes them. Returns True otherwise,
    ''' even when none of the expected sections is present. Sections are read in a fixed order:
    ''' setup, bridges, immission points, buildings, screens, sources.
    ''' </summary>
    Public Function Import_Project_from_Calc_XML(ByVal Path As String) As Boolean
        ' The culture name is saved first so every exit path below can hand it back to
        ' ChangeCulture.
        Dim currentCI As String = My.Application.Culture.Name
        ' CDbl and CInt below parse with the current culture, so the culture Write_Calc_XML writes
        ' the file in is switched on for the whole import: the invariant one, where "12.5" becomes
        ' 12.5, unless changeculture_calcXML asks for the German one, where "12,5" becomes 12.5.
        My.Application.ChangeCulture(If(ProjSetup.General.changeculture_calcXML, "de-DE", ""))

        ' A missing file is reported only through the False result; the culture has already been
        ' switched above, so it is put back before returning.
        If Not System.IO.File.Exists(Path) Then
            My.Application.ChangeCulture(currentCI)
            Return False
        End If

        'preset Variables
        Dim NumT(0) As Double
        ' NumT and NumR start with one element and are reused for every bridge outline; the vertex
        ' loop reads NumT.Length after Koord_to_Array, so the point count comes from what that
        ' call leaves in them, not from this size.
        Dim NumR(0) As Double

        Dim xmldoc As XPath.XPathDocument
        Dim xmlnav As XPath.XPathNavigator
        Try
            ' XPathDocument loads the whole file into a read-only tree; malformed XML or an
            ' unreadable file throws here and ends in the Catch with False.
            xmldoc = New XPath.XPathDocument(Path)
            xmlnav = xmldoc.CreateNavigator()


            Dim xmlnodes As XPath.XPathNodeIterator

            ' The path is selected from the document root, so each path must begin with the root
            ' element MAPANDGIS_Export.
            xmlnav.MoveToRoot()
            ' Select returns every Setup element under the root element, so several Setup blocks
            ' are read in document order and later values overwrite earlier ones.
            xmlnodes = xmlnav.Select("MAPANDGIS_Export/Setup")

            ' With no Setup element the loop body never runs and ProjSetup keeps whatever values
            ' it had before the import.
            While xmlnodes.MoveNext

                'Setup Data
                Dim xmlnode As XPath.XPathNavigator
                ' The clone is moved instead of Current, so the iterator's own position is left
                ' alone for its next MoveNext.
                xmlnode = xmlnodes.Current.Clone()
                ' With children present the navigator now sits on the first one; Do ... Loop While
                ' handles that child before MoveToNext steps through its following siblings, and
                ' stops on the last sibling when MoveToNext returns False.
                xmlnode.MoveToFirstChild()
                Do
                    ' Matching is by exact, case-sensitive element name. Names listed with an
                    ' empty Case, such as BasicH, Radius or the reference times, leave ProjSetup
                    ' unchanged, and names not listed at all are passed over the same way.
                    Select Case xmlnode.Name.ToString
                        Case "BasicH"

                        Case "CalcArt"
                            ' CalcArt and ProjDate are taken as text, so they never go through a
                            ' number conversion.
                            ProjSetup.General.CalcArt = xmlnode.Value

                        Case "DBTolerance"
                            ' CDbl reads with the culture chosen at the top; a value it cannot
                            ' parse, including an empty element, throws and aborts the whole
                            ' import through the Catch.
                            ProjSetup.General.DBTolerance = CDbl(xmlnode.Value)
                        Case "DefaultG"
                            ProjSetup.General.DefaultG = CDbl(xmlnode.Value)
                        Case "Humidity"
                            ProjSetup.General.Humidity = CDbl(xmlnode.Value)
                        Case "NoiseReduction"
                        Case "ProjDate"
                            ProjSetup.General.ProjDate = xmlnode.Value
                        Case "ProjPath"
                        Case "Radius"
                        Case "ReflRadius"
                            ProjSetup.General.ReflRadius = CDbl(xmlnode.Value)
                        Case "RefZahl"
                            ' CInt rounds a fractional text instead of rejecting it, so '3.7'
                            ' under the invariant culture gives 4.
                            ProjSetup.General.RefZahl = CInt(xmlnode.Value)
                        Case "RefZahl_S03_12"
                            ProjSetup.General.RefZahl_Schall03_12 = CInt(xmlnode.Value)
                        Case "ReferenceTime_D"
                        Case "ReferenceTime_E"
                        Case "ReferenceTime_N"
                        Case "TimePenalty_D"
                            ' The three time penalties go into ProjSetup.RefTime, while the
                            ' reference times themselves are read past.
                            ProjSetup.RefTime.TimePenalty_D = CDbl(xmlnode.Value)
                        Case "TimePenalty_E"
                            ProjSetup.RefTime.TimePenalty_E = CDbl(xmlnode.Value)
                        Case "TimePenalty_N"
                            ProjSetup.RefTime.TimePenalty_N = CDbl(xmlnode.Value)

                        Case "Regulation_Industry"
                        Case "Regulation_Railroad"
                        Case "Regulation_Road"
                        Case "Temperature"
                            ProjSetup.General.Temperature = CDbl(xmlnode.Value)
                        Case "C0_D"
                        Case "C0_E"
                        Case "C0_N"
                        Case "TerrainPath"
                        Case "GridH"
                            ' GridH and GridWidth use CDbl and so follow the culture, while the
                            ' raster extents and offsets below use Val and do not.
                            ProjSetup.Raster.GridH = CDbl(xmlnode.Value)
                        Case "GridWidth"
                            ProjSetup.Raster.GridWidth = CDbl(xmlnode.Value)
                        Case "XMaxRaster"
                            ' Val ignores the culture: it accepts only '.' as decimal separator
                            ' and stops at the first character it cannot use, so '3500.25' gives
                            ' 3500.25, '3500,25' gives 3500 and an empty value gives 0 without an
                            ' error.
                            ProjSetup.Raster.XMax = Val(xmlnode.Value)
                        Case "XMinRaster"
                            ProjSetup.Raster.XMin = Val(xmlnode.Value)
                        Case "YMaxRaster"
                            ProjSetup.Raster.YMax = Val(xmlnode.Value)
                        Case "YMinRaster"
                            ProjSetup.Raster.YMin = Val(xmlnode.Value)
                        Case "OffsetX"
                            ProjSetup.General.OffsetX = Val(xmlnode.Value)
                        Case "OffsetY"
                            ProjSetup.General.OffsetY = Val(xmlnode.Value)
                    End Select

                Loop While xmlnode.MoveToNext()
            End While


            ' Each section query restarts from the root and selects independently, so the sections
            ' may appear in any order in the file; only the reading order here is fixed.
            xmlnav.MoveToRoot()
            xmlnodes = xmlnav.Select("MAPANDGIS_Export/Bridge_Objects")

            ' With no Bridge_Objects element this loop never runs, so no bridge layer is created
            ' at all.
            While xmlnodes.MoveNext

                Dim bname As String = "Bridge_Objects"


                ' The layer has to exist before shapes are made: GIS.Get below looks it up under
                ' the same name and casts it to TGIS_LayerSHP, and a lookup that yields no layer
                ' makes the first CreateShape throw, which ends the import in the Catch.
                CreateNewLayer(bname, TGIS_ShapeType.Polygon, Objektarten.Brücke, LayerVerwaltung.dBFelder.Brücke, LayerVerwaltung.dBFelder.BrückeErg)


                'Setup Data
                Dim xmlnode As XPath.XPathNavigator
                xmlnode = xmlnodes.Current.Clone()
                xmlnode.MoveToFirstChild()


                Dim bridgelayer As TGIS_LayerSHP = CType(GIS.Get(bname), TGIS_LayerSHP)

                Do
                    ' Only children named Bridge become shapes; any other child of Bridge_Objects
                    ' is stepped over.
                    If xmlnode.Name.ToString = "Bridge" Then
                        ' The shape is created as soon as a Bridge element is seen, before its
                        ' fields are read, so a Bridge without a k element still leaves a shape
                        ' with no vertices.
                        Dim bshp As TGIS_Shape = bridgelayer.CreateShape(TGIS_ShapeType.Polygon)

                        xmlnode.MoveToFirstChild()
                        Do
                            Select Case xmlnode.Name.ToString
                                Case "NAME"
                                    ' Field values are passed as the raw element text; any
                                    ' conversion to the field's type is left to SetField.
                                    bshp.SetField("NAME", xmlnode.Value)
                                Case "Z1_Abs"
                                    bshp.SetField("Z1_Abs", xmlnode.Value)
                                Case "Z1_Rel"
                                    bshp.SetField("Z1_Rel", xmlnode.Value)
                                Case "USE_POINT_Z"
                                    bshp.SetField("USE_POINT_Z", xmlnode.Value)
                                ' Each k element starts a new part, so a Bridge with two k
                                ' elements becomes a two-part polygon. Only X and Y go into the
                                ' shape here, since AddPoint with GisPoint is 2D, unlike the
                                ' building and screen outlines.
                                Case "k"

                                    Koord_to_Array(xmlnode.Value, NumT, NumR)
                                    bshp.AddPart()

                                    For i As Integer = 0 To NumT.Length - 1

                                        ' NumR is indexed with the same i as NumT, so both arrays
                                        ' have to come back from Koord_to_Array with the same
                                        ' length or this line throws.
                                        bshp.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(NumT(i), NumR(i)))
                                    Next

                            End Select

                        Loop While xmlnode.MoveToNext()
                        ' After the inner loop the navigator sits on the last field element of
                        ' this Bridge; moving back up lets the outer MoveToNext reach the next
                        ' Bridge sibling. Without this step it would look for siblings of that
                        ' last field, find none and stop after the first bridge.
                        xmlnode.MoveToParent() 'Bridge
                    End If
                Loop While xmlnode.MoveToNext()

            End While


            xmlnav.MoveToRoot()
            xmlnodes = xmlnav.Select("MAPANDGIS_Export/IP_Objects")

            While xmlnodes.MoveNext


                Dim bname As String = "IP_Objects"


                ' Immission points go onto a point layer, which is fetched back under the same
                ' name just below.
                CreateNewLayer(bname, TGIS_ShapeType.Point, Objektarten.Immissionspunkte, LayerVerwaltung.dBFelder.Immissionspunkt, _
                               LayerVerwaltung.dBFelder.ImmissionspunktErg)

                Dim IPlayer As TGIS_LayerSHP = CType(GIS.Get(bname), TGIS_LayerSHP)

                'Setup Data
                Dim xmlnode As XPath.XPathNavigator
                xmlnode = xmlnodes.Current.Clone()
                xmlnode.MoveToFirstChild()


                Dim ipx, ipy, ipz As Double
                Dim ip_absz As Double
                Dim ip_relz As Double

                Dim strz As String


                Do
                    If xmlnode.Name.ToString = "IP" Then
                        ' Each IP element gets its own shape, created before its fields are read.
                        Dim ipshp As TGIS_Shape = IPlayer.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XY)

                        xmlnode.MoveToFirstChild()
                        Do
                            Select Case xmlnode.Name.ToString
                                Case "NAME"
                                    ipshp.SetField("NAME", xmlnode.Value)
                                Case "Layer"
                                ' Layer and UID from the file are not copied onto immission
                                ' points.
                                Case "UID"
                                Case "Z1_Abs"
                                    ' The height is also parsed here, so a non-numeric Z1_Abs
                                    ' aborts the import even though the field itself gets the raw
                                    ' text. An empty one (a layer without the field) is left out.
                                    If xmlnode.Value <> "" Then ip_absz = CDbl(xmlnode.Value)
                                    ipshp.SetField("Z1_Abs", xmlnode.Value)
                                Case "Z1_Rel"
                                    If xmlnode.Value <> "" Then ip_relz = CDbl(xmlnode.Value)
                                    ipshp.SetField("Z1_Rel", xmlnode.Value)
                                Case "k"

                                    Dim koord As String = xmlnode.Value
                                    Dim dz As Double = 0

                                    ' The single-point overload of Koord_to_Array fills ipx and
                                    ' ipy for this one point; AddPoint with GisPoint below places
                                    ' it by X and Y only.
                                    Koord_to_Array(koord, ipx, ipy, dz)
                                    ' AddPart opens a new part for each k element, so a second k
                                    ' on the same IP adds a second part rather than moving the
                                    ' point.
                                    ipshp.AddPart()

                                    ipshp.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(ipx, ipy))


                            End Select

                        Loop While xmlnode.MoveToNext()
                        ' Back to the IP element so the outer loop can step to the next IP
                        ' sibling.
                        xmlnode.MoveToParent() 'IP Object
                    End If

                Loop While xmlnode.MoveToNext()

            End While

            xmlnav.MoveToRoot()
            xmlnodes = xmlnav.Select("MAPANDGIS_Export/BuildingObjects")

            While xmlnodes.MoveNext


                Dim bname As String = "Buildings"


                CreateNewLayer(bname, TGIS_ShapeType.Polygon, Objektarten.Gebäude, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg)

                Dim bldglayer As TGIS_LayerSHP = CType(GIS.Get(bname), TGIS_LayerSHP)

                'Setup Data
                Dim xmlnode As XPath.XPathNavigator
                xmlnode = xmlnodes.Current.Clone()
                xmlnode.MoveToFirstChild()

                Dim bdx, bdy, bdz As Double
                Dim bd_absz As Double
                Dim bd_relz As Double

                Dim strz As String


                Do
                    ' As with bridges, one shape is made per Building element and everything else
                    ' under BuildingObjects is passed over.
                    If xmlnode.Name.ToString = "Building" Then
                        Dim bdshp As TGIS_Shape = bldglayer.CreateShape(TGIS_ShapeType.Polygon, TGIS_DimensionType.XY)

                        xmlnode.MoveToFirstChild()
                        Do
                            Select Case xmlnode.Name.ToString
                                Case "NAME"
                                    bdshp.SetField("NAME", xmlnode.Value) 'objectname
                                Case "Layer"

                                Case "UID"
                                Case "RL"
                                    bdshp.SetField("RL", xmlnode.Value)
                                Case "DELTA_Z"
                                    bdshp.SetField("DELTA_Z", xmlnode.Value)

                                Case "USE_POINT_Z"
                                    bdshp.SetField("USE_POINT_Z", xmlnode.Value)
                                Case "GLK"
                                    bdshp.SetField("GLK", xmlnode.Value)
                                Case "Street_No"
                                    bdshp.SetField("Street_No", xmlnode.Value)
                                Case "min_lO"
                                    ' The element min_lO is written to the field min_IO, so the
                                    ' two spellings differ between file and layer.
                                    bdshp.SetField("min_IO", xmlnode.Value)
                                Case "hEG"
                                    bdshp.SetField("hEG", xmlnode.Value)
                                Case "hOG"
                                    bdshp.SetField("hOG", xmlnode.Value)
                                Case "Z1_Abs"
                                    If xmlnode.Value <> "" Then bd_absz = CDbl(xmlnode.Value)
                                    bdshp.SetField("Z1_Abs", xmlnode.Value)
                                Case "Z1_Rel"
                                    If xmlnode.Value <> "" Then bd_relz = CDbl(xmlnode.Value)
                                    bdshp.SetField("Z1_Rel", xmlnode.Value)
                                Case "k"

                                    ' The three arrays are fresh for each k element, so one
                                    ' outline's vertices never carry into the next part; the loop
                                    ' length comes from bdxpoly after Koord_to_Array, and bdypoly
                                    ' and bdzpoly must match it.
                                    Dim bdxpoly(0) As Double
                                    Dim bdypoly(0) As Double
                                    Dim bdzpoly(0) As Double

                                    Koord_to_Array(xmlnode.Value, bdxpoly, bdypoly, bdzpoly)

                                    bdshp.AddPart()

                                    For p As Integer = 0 To bdxpoly.Length - 1
                                        ' Unlike bridges, building vertices keep the height from
                                        ' the file: GisPoint3D passes the third coordinate to
                                        ' AddPoint3D.
                                        bdshp.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(bdxpoly(p), bdypoly(p), bdzpoly(p)))
                                    Next
                                ' EZ comes after k in this Select, but the order of children
                                ' inside a Building does not matter, since each child is handled
                                ' by its own name.
                                Case "EZ"
                                    bdshp.SetField("EZ", xmlnode.Value)

                            End Select
                        Loop While xmlnode.MoveToNext()
                        ' Back to the Building element before stepping to the next one.
                        xmlnode.MoveToParent() 'BuildingObject
                    End If

                Loop While xmlnode.MoveToNext()

            End While


            xmlnav.MoveToRoot()
            xmlnodes = xmlnav.Select("MAPANDGIS_Export/ScreenObjects")

            While xmlnodes.MoveNext

                Dim bname As String = "Screen"

                ' Screens are line shapes (Arc), so each k element adds a polyline part rather
                ' than a closed ring.
                CreateNewLayer(bname, TGIS_ShapeType.Arc, Objektarten.Schallschirme, LayerVerwaltung.dBFelder.Schallschirm, _
                               LayerVerwaltung.dBFelder.SchallschirmErg)

                Dim screenlayer As TGIS_LayerSHP = CType(GIS.Get(bname), TGIS_LayerSHP)

                'Setup Data
                Dim xmlnode As XPath.XPathNavigator
                xmlnode = xmlnodes.Current.Clone()
                xmlnode.MoveToFirstChild()


                Do
                    ' Only Screen children make shapes; other elements under ScreenObjects are
                    ' passed over.
                    If xmlnode.Name.ToString = "Screen" Then
                        Dim sshp As TGIS_Shape = screenlayer.CreateShape(TGIS_ShapeType.Arc, TGIS_DimensionType.XY)

                        xmlnode.MoveToFirstChild()
                        Do
                            Select Case xmlnode.Name.ToString
                                Case "NAME"
                                    sshp.SetField("NAME", xmlnode.Value) 'objectname
                                Case "Layer"

                                Case "UID"
                                Case "RL_L"
                                    sshp.SetField("RL_L", xmlnode.Value)
                                Case "RL_R"
                                    sshp.SetField("RL_R", xmlnode.Value)
                                Case "DELTA_Z"
                                    sshp.SetField("DELTA_Z", xmlnode.Value)
                                Case "USE_POINT_Z"
                                    sshp.SetField("USE_POINT_Z", xmlnode.Value)
                                Case "GLK"
                                    sshp.SetField("GLK", xmlnode.Value)
                                Case "Crown_Type"
                                    sshp.SetField("Crown_Type", xmlnode.Value)
                                Case "Crown_Vert"
                                    sshp.SetField("Crown_Vert", xmlnode.Value)
                                Case "Crown_Hor"
                                    sshp.SetField("Crown_Hor", xmlnode.Value)
                                Case "min_lO"
                                    ' Same rename as for buildings: the element min_lO fills the
                                    ' field min_IO.
                                    sshp.SetField("min_IO", xmlnode.Value)
                                Case "hEG"
                                    sshp.SetField("hEG", xmlnode.Value)
                                Case "hOG"
                                    sshp.SetField("hOG", xmlnode.Value)
                                Case "Z1_Abs"
                                    ' Screen heights are stored exactly as in the file; unlike the
                                    ' source objects below, no '~' is removed here and CDbl is not
                                    ' applied.
                                    sshp.SetField("Z1_Abs", xmlnode.Value)
                                Case "Z1_Rel"
                                    sshp.SetField("Z1_Rel", xmlnode.Value)
                                Case "Z2_Abs"
                                    sshp.SetField("Z2_Abs", xmlnode.Value)
                                Case "Z2_Rel"
                                    sshp.SetField("Z2_Rel", xmlnode.Value)

                                Case "k"

                                    Dim sxs(0) As Double
                                    Dim sys(0) As Double
                                    Dim szs(0) As Double

                                    ' Fresh arrays for each k; the vertex count is taken from sxs
                                    ' after the call and sys and szs are indexed alongside it.
                                    Koord_to_Array(xmlnode.Value, sxs, sys, szs)

                                    sshp.AddPart()


                                    For x As Integer = 0 To sxs.Length - 1
                                        sshp.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(sxs(x), sys(x), szs(x)))
                                    Next

                            End Select

                        Loop While xmlnode.MoveToNext()
                        ' Back to the Screen element before the outer loop moves on.
                        xmlnode.MoveToParent()
                    End If

                Loop While xmlnode.MoveToNext()

            End While


            xmlnav.MoveToRoot()
            ' Source_Objects holds mixed children; each is dispatched by its element name to one
            ' of four layers.
            xmlnodes = xmlnav.Select("MAPANDGIS_Export/Source_Objects")


            While xmlnodes.MoveNext
                ' All four source layers are created for each Source_Objects element before any
                ' child is read, whether or not that kind of source occurs in it.
                CreateNewLayer("Pq_Indu", TGIS_ShapeType.Point, Objektarten.Punktquelle, LayerVerwaltung.dBFelder.Punktquelle, LayerVerwaltung.dBFelder.PunktquelleErg)
                Dim ql_p As TGIS_LayerSHP = CType(GIS.Get("Pq_Indu"), TGIS_LayerSHP)


                CreateNewLayer("Lq_Indu", TGIS_ShapeType.Arc, Objektarten.Linienquelle, LayerVerwaltung.dBFelder.Linienquelle, LayerVerwaltung.dBFelder.LinienquelleErg)
                Dim ql_l As TGIS_LayerSHP = CType(GIS.Get("Lq_Indu"), TGIS_LayerSHP)

                CreateNewLayer("sFq_Indu", TGIS_ShapeType.Arc, Objektarten.SenkrechteFlächenquelle, LayerVerwaltung.dBFelder.SenkrechteFlächenquelle, LayerVerwaltung.dBFelder.SenkrechteFlächenquelleErg)
                Dim ql_sf As TGIS_LayerSHP = CType(GIS.Get("SFq_Indu"), TGIS_LayerSHP)

                CreateNewLayer("Fq_Indu", TGIS_ShapeType.Polygon, Objektarten.Flächenquelle, LayerVerwaltung.dBFelder.Flächenquelle, LayerVerwaltung.dBFelder.FlächenquelleErg)
                Dim ql_f As TGIS_LayerSHP = CType(GIS.Get("Fq_Indu"), TGIS_LayerSHP)

                Dim xmlnode As XPath.XPathNavigator
                xmlnode = xmlnodes.Current.Clone()
                xmlnode.MoveToFirstChild()

                ' The four shape variables are reassigned at each matching child, so each PointS,
                ' LineS, VAreaS or AreaS element gets its own shape and the previous one is left
                ' as it was.
                Dim pshp As TGIS_Shape
                Dim lshp As TGIS_Shape
                Dim sfshp As TGIS_Shape
                Dim fshp As TGIS_Shape

                Dim sx, sy, sz As Double

                Dim Lw_D As String = ""
                Dim Lw_E As String = ""
                Dim Lw_N As String = ""

                Dim l_absz As Double
                Dim l_relz As Double

                Do
                    ' Children are handled in file order; RoadS, RailS and ParkS are matched at
                    ' the end of this Select but produce no shapes, and any other name is passed
                    ' over.
                    Select Case xmlnode.Name.ToString

                        Case "PointS"
                            pshp = ql_p.CreateShape(TGIS_ShapeType.Point, TGIS_DimensionType.XY)
                            xmlnode.MoveToFirstChild()
                            Do
                                'L_w_D
                                Select Case xmlnode.Name.ToString
                                    Case "Lw_D"

                                        pshp.SetField("Lw_D", xmlnode.Value)
                                    Case "Lw_E"

                                        pshp.SetField("Lw_E", xmlnode.Value)
                                    Case "Lw_N"

                                        pshp.SetField("Lw_N", xmlnode.Value)

                                    Case "USE_TE"
                                        ' CBool accepts the words True or False and numeric text,
                                        ' where '0' gives False and any other number gives True;
                                        ' an empty or other text throws and aborts the import.
                                        pshp.SetField("USE_TE", CBool(xmlnode.Value))
                                    Case "TE_D"
                                        pshp.SetField("TE_D", xmlnode.Value)
                                    Case "TE_E"
                                        pshp.SetField("TE_E", xmlnode.Value)
                                    Case "TE_N"
                                        pshp.SetField("TE_N", xmlnode.Value)


                                    Case "EMI_TYPE"
                                        pshp.SetField("EMI_TYPE", xmlnode.Value)

                                    Case "USE_POINT_Z"
                                        pshp.SetField("USE_POINT_Z", xmlnode.Value)
                                    Case "KO_W"
                                        pshp.SetField("KO_W", xmlnode.Value)
                                    Case "K_T"
                                        pshp.SetField("K_T", xmlnode.Value)
                                    Case "K_I"
                                        pshp.SetField("K_I", xmlnode.Value)
                                    Case "SR"
                                        pshp.SetField("SR", xmlnode.Value)

                                    Case "S_63Hz_8kHz"

                                        ' A new GUID is made for every spectrum, so two sources
                                        ' with identical band values still get separate Spek_dB
                                        ' entries, each linked to its shape only through SPECT_ID.
                                        Dim SPECT_ID As String = Guid.NewGuid.ToString

                                        ' The value is split at each ';' and converted band by
                                        ' band with StringArrayToDblArray. Indices 0 to 7 are then
                                        ' read, so the list must hold at least eight values, for
                                        ' example '80;82;85;88;90;87;83;78'. Fewer values throw
                                        ' IndexOutOfRangeException and abort the import; a ninth
                                        ' or later value is dropped.
                                        Dim Spektrum() = Array.ConvertAll(xmlnode.Value.Split({";"c}), New Converter(Of String, Double)(AddressOf StringArrayToDblArray))

                                        pshp.SetField("SPECT_ID", SPECT_ID)
                                        ' The shape holds only the GUID; the band values
                                        ' themselves live in this Spek_dB entry, in file order.
                                        Spek_dB.AddSpektrum(New SpekternClass.Spektrum("", Spektrum(0), Spektrum(1), Spektrum(2), Spektrum(3), Spektrum(4), Spektrum(5), Spektrum(6), Spektrum(7), "", SPECT_ID, ""))

                                    Case "D_30-360"

                                    Case "Comment"
                                        ' The file's Comment is stored as the shape's NAME; a NAME
                                        ' element is not matched for sources.
                                        pshp.SetField("NAME", xmlnode.Value)
                                    Case "GROUP"
                                        pshp.SetField("GROUP", xmlnode.Value)
                                    Case "Layer"

                                    Case "UID"
                                        ' Sources keep the UID from the file, unlike buildings,
                                        ' screens and immission points, where UID is read past.
                                        pshp.SetField("UID", xmlnode.Value)
                                    Case "shpUID"

                                    Case "Z1_Abs"

                                        pshp.SetField("Z1_Abs", xmlnode.Value)
                                    Case "Z1_Rel"

                                        pshp.SetField("Z1_Rel", xmlnode.Value)
                                    Case "SOURCE_TYP"
                                        pshp.SetField("SOURCE_TYP", xmlnode.Value)


                                    Case "k"

                                        Dim koord As String = xmlnode.Value
                                        Dim dz As Double = 0

                                        ' The single-point overload fills sx, sy and sz, which
                                        ' every point source in this section shares and
                                        ' overwrites; the point is added with its height through
                                        ' AddPoint3D.
                                        Koord_to_Array(koord, sx, sy, sz)
                                        pshp.AddPart()
                                        pshp.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(sx, sy, sz))

                                End Select
                            Loop While xmlnode.MoveToNext()
                            xmlnode.MoveToParent()


                        Case "LineS"
                            ' Line sources are arcs on the Lq_Indu layer; one k element can carry
                            ' several vertices.
                            lshp = ql_l.CreateShape(TGIS_ShapeType.Arc, TGIS_DimensionType.XY)
                            xmlnode.MoveToFirstChild()
                            Do
                                'L_w_D
                                Select Case xmlnode.Name.ToString
                                    Case "Lw_D"

                                        lshp.SetField("Lw_D", xmlnode.Value)
                                    Case "Lw_E"

                                        lshp.SetField("Lw_E", xmlnode.Value)
                                    Case "Lw_N"

                                        lshp.SetField("Lw_N", xmlnode.Value)


                                    Case "USE_TE"
                                        lshp.SetField("USE_TE", CBool(xmlnode.Value))
                                    Case "TE_D"
                                        lshp.SetField("TE_D", xmlnode.Value)
                                    Case "TE_E"
                                        lshp.SetField("TE_E", xmlnode.Value)
                                    Case "TE_N"
                                        lshp.SetField("TE_N", xmlnode.Value)
                                    Case "EMI_TYPE"
                                        lshp.SetField("EMI_TYPE", xmlnode.Value)

                                    Case "USE_POINT_Z"
                                        lshp.SetField("USE_POINT_Z", xmlnode.Value)
                                    Case "KO_W"
                                        lshp.SetField("KO_W", xmlnode.Value)
                                    Case "K_T"
                                        lshp.SetField("K_T", xmlnode.Value)
                                    Case "K_I"
                                        lshp.SetField("K_I", xmlnode.Value)
                                    Case "SR"
                                        lshp.SetField("SR", xmlnode.Value)

                                    Case "S_63Hz_8kHz"

                                        Dim SPECT_ID As String = Guid.NewGuid.ToString

                                        Dim Spektrum() = Array.ConvertAll(xmlnode.Value.Split({";"c}), New Converter(Of String, Double)(AddressOf StringArrayToDblArray))

                                        lshp.SetField("SPECT_ID", SPECT_ID)
                                        Spek_dB.AddSpektrum(New SpekternClass.Spektrum("", Spektrum(0), Spektrum(1), Spektrum(2), Spektrum(3), Spektrum(4), Spektrum(5), Spektrum(6), Spektrum(7), "", SPECT_ID, ""))

                                    Case "D_30-360"

                                    Case "Comment"
                                        lshp.SetField("NAME", xmlnode.Value)
                                    Case "GROUP"
                                        lshp.SetField("GROUP", xmlnode.Value)
                                    Case "Layer"

                                    Case "UID"
                                        lshp.SetField("UID", xmlnode.Value)
                                    Case "shpUID"

                                    Case "Z1_Abs"

                                        ' Every '~' is stripped before storing, so '~112.5' is
                                        ' stored as '112.5'; the relative heights are copied as
                                        ' given.
                                        lshp.SetField("Z1_Abs", xmlnode.Value.Replace("~", ""))
                                    Case "Z1_Rel"

                                        lshp.SetField("Z1_Rel", xmlnode.Value)
                                    Case "Z2_Abs"

                                        lshp.SetField("Z2_Abs", xmlnode.Value.Replace("~", ""))
                                    Case "Z2_Rel"

                                        lshp.SetField("Z2_Rel", xmlnode.Value)

                                    Case "k"
                                        Dim linex(0) As Double
                                        Dim liney(0) As Double
                                        Dim linez(0) As Double

                                        Koord_to_Array(xmlnode.Value, linex, liney, linez)
                                        lshp.AddPart()

                                        ' The loop length comes from linex after Koord_to_Array;
                                        ' liney and linez are indexed alongside it and must be at
                                        ' least as long.
                                        For i As Integer = 0 To linex.Length - 1
                                            lshp.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(linex(i), liney(i), linez(i)))
                                        Next
                                End Select
                            Loop While xmlnode.MoveToNext()
                            xmlnode.MoveToParent()


                        Case "VAreaS"
                            ' Vertical area sources are stored as arcs, like line sources, but on
                            ' their own layer with their own field sets.
                            sfshp = ql_sf.CreateShape(TGIS_ShapeType.Arc, TGIS_DimensionType.XY)
                            xmlnode.MoveToFirstChild()
                            Do
                                'L_w_D
                                Select Case xmlnode.Name.ToString
                                    Case "Lw_D"

                                        sfshp.SetField("Lw_D", xmlnode.Value)
                                    Case "Lw_E"

                                        sfshp.SetField("Lw_E", xmlnode.Value)
                                    Case "Lw_N"

                                        sfshp.SetField("Lw_N", xmlnode.Value)


                                    Case "USE_TE"
                                        sfshp.SetField("USE_TE", CBool(xmlnode.Value))
                                    Case "TE_D"
                                        sfshp.SetField("TE_D", xmlnode.Value)
                                    Case "TE_E"
                                        sfshp.SetField("TE_E", xmlnode.Value)
                                    Case "TE_N"
                                        sfshp.SetField("TE_N", xmlnode.Value)

                                    Case "EMI_TYPE"
                                        sfshp.SetField("EMI_TYPE", xmlnode.Value)

                                    Case "USE_POINT_Z"
                                        sfshp.SetField("USE_POINT_Z", xmlnode.Value)
                                    Case "KO_W"
                                        sfshp.SetField("KO_W", xmlnode.Value)
                                    Case "K_T"
                                        sfshp.SetField("K_T", xmlnode.Value)
                                    Case "K_I"
                                        sfshp.SetField("K_I", xmlnode.Value)
                                    Case "SR"
                                        sfshp.SetField("SR", xmlnode.Value)

                                    Case "S_63Hz_8kHz"

                                        Dim SPECT_ID As String = Guid.NewGuid.ToString

                                        Dim Spektrum() = Array.ConvertAll(xmlnode.Value.Split({";"c}), New Converter(Of String, Double)(AddressOf StringArrayToDblArray))

                                        sfshp.SetField("SPECT_ID", SPECT_ID)
                                        Spek_dB.AddSpektrum(New SpekternClass.Spektrum("", Spektrum(0), Spektrum(1), Spektrum(2), Spektrum(3), Spektrum(4), Spektrum(5), Spektrum(6), Spektrum(7), "", SPECT_ID, ""))

                                    Case "D_30-360"

                                    Case "Comment"
                                        sfshp.SetField("NAME", xmlnode.Value)
                                    Case "GROUP"
                                        sfshp.SetField("GROUP", xmlnode.Value)
                                    Case "Layer"

                                    Case "UID"
                                        sfshp.SetField("UID", xmlnode.Value)
                                    Case "shpUID"

                                    Case "Z1_Abs"

                                        ' Same '~' removal as for line sources, for both absolute
                                        ' heights.
                                        sfshp.SetField("Z1_Abs", xmlnode.Value.Replace("~", ""))
                                    Case "Z1_Rel"

                                        sfshp.SetField("Z1_Rel", xmlnode.Value)
                                    Case "Z2_Abs"

                                        sfshp.SetField("Z2_Abs", xmlnode.Value.Replace("~", ""))
                                    Case "Z2_Rel"

                                        sfshp.SetField("Z2_Rel", xmlnode.Value)

                                    Case "k"
                                        Dim sfx(0) As Double
                                        Dim sfy(0) As Double
                                        Dim sfz(0) As Double

                                        Koord_to_Array(xmlnode.Value, sfx, sfy, sfz)
                                        sfshp.AddPart()

                                        For i As Integer = 0 To sfx.Length - 1
                                            sfshp.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(sfx(i), sfy(i), sfz(i)))
                                        Next
                                End Select
                            Loop While xmlnode.MoveToNext()
                            xmlnode.MoveToParent()


                        Case "AreaS"
                            ' Area sources are polygons; each k element adds a new part, so an
                            ' area with several k elements becomes a multi-part polygon.
                            fshp = ql_f.CreateShape(TGIS_ShapeType.Polygon, TGIS_DimensionType.XY)
                            xmlnode.MoveToFirstChild()
                            Do
                                Select Case xmlnode.Name.ToString
                                    Case "Lw_D"

                                        fshp.SetField("Lw_D", xmlnode.Value)
                                    Case "Lw_E"

                                        fshp.SetField("Lw_E", xmlnode.Value)
                                    Case "Lw_N"

                                        fshp.SetField("Lw_N", xmlnode.Value)

                                    Case "USE_TE"
                                        fshp.SetField("USE_TE", CBool(xmlnode.Value))
                                    Case "TE_D"
                                        fshp.SetField("TE_D", xmlnode.Value)
                                    Case "TE_E"
                                        fshp.SetField("TE_E", xmlnode.Value)
                                    Case "TE_N"
                                        fshp.SetField("TE_N", xmlnode.Value)

                                    Case "EMI_TYPE"
                                        fshp.SetField("EMI_TYPE", xmlnode.Value)

                                    Case "USE_POINT_Z"
                                        fshp.SetField("USE_POINT_Z", xmlnode.Value)
                                    Case "KO_W"
                                        fshp.SetField("KO_W", xmlnode.Value)
                                    Case "K_T"
                                        fshp.SetField("K_T", xmlnode.Value)
                                    Case "K_I"
                                        fshp.SetField("K_I", xmlnode.Value)
                                    Case "SR"
                                        fshp.SetField("SR", xmlnode.Value)

                                    Case "S_63Hz_8kHz"

                                        Dim SPECT_ID As String = Guid.NewGuid.ToString

                                        Dim Spektrum() = Array.ConvertAll(xmlnode.Value.Split({";"c}), New Converter(Of String, Double)(AddressOf StringArrayToDblArray))

                                        fshp.SetField("SPECT_ID", SPECT_ID)
                                        Spek_dB.AddSpektrum(New SpekternClass.Spektrum("", Spektrum(0), Spektrum(1), Spektrum(2), Spektrum(3), Spektrum(4), Spektrum(5), Spektrum(6), Spektrum(7), "", SPECT_ID, ""))


                                    Case "D_30-360"

                                    Case "Comment"
                                        fshp.SetField("NAME", xmlnode.Value)
                                    Case "GROUP"
                                        fshp.SetField("GROUP", xmlnode.Value)
                                    Case "Layer"

                                    Case "UID"
                                        fshp.SetField("UID", xmlnode.Value)
                                    Case "shpUID"

                                    Case "Z1_Abs"

                                        fshp.SetField("Z1_Abs", xmlnode.Value.Replace("~", "")) 'Z Wert wurd mit Tilde Zeichen in Calgeo versehen
                                    Case "Z1_Rel"

                                        fshp.SetField("Z1_Rel", xmlnode.Value)

                                    Case "k"

                                        Dim xpoly(0) As Double
                                        Dim ypoly(0) As Double
                                        Dim zpoly(0) As Double

                                        Koord_to_Array(xmlnode.Value, xpoly, ypoly, zpoly)
                                        fshp.AddPart()
                                        For i As Integer = 0 To xpoly.Length - 1
                                            fshp.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(xpoly(i), ypoly(i), zpoly(i)))
                                        Next
                                End Select
                            Loop While xmlnode.MoveToNext()


                            ' Return to the AreaS element so the dispatch loop can step to the
                            ' next source element.
                            xmlnode.MoveToParent() 'Area

                        ' These three kinds are matched with no action: no shape is made and their
                        ' children are not visited.
                        Case "RoadS"
                        Case "RailS"
                        Case "ParkS"


                    End Select
                Loop While xmlnode.MoveToNext()

            End While


            ' The success path restores the culture here, inside the Try, so the Catch has to
            ' restore it separately for failures.
            My.Application.ChangeCulture(currentCI)

        Catch err As Exception
            ' Any exception from loading, parsing, CBool, the spectrum indices or the GIS calls
            ' lands here: its message is shown in an error box, the culture is restored and the
            ' import reports False.
            MessageBox.Show(err.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, MessageBoxOptions.RightAlign, False)
            My.Application.ChangeCulture(currentCI)
            Return False
        End Try

        ' Reached only when the Try finished without an exception.
        Return True


    End Function


End Class
