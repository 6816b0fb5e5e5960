' Menu handlers for road and bus-network data: flagging road segments that lie next to other
' roads, filling missing speed limits from adjoining roads, importing bus stops and per-trip stop
' sequences from comma-separated files, importing MODI values, exporting the table view to CSV,
' and counting bus trips per base track. Most handlers first collect shape Uids or file records
' and then edit. Each edit calls MakeEditable before SetField, and the handler ends with
' GIS.Update or a zoom to the layer. The layers are fetched by fixed names ("road", "Selection",
' "stops", "Bus_Trip_Lines", "Bus_Trip_Lines3", "Bus_base_tracks2"), and their results are used
' without a null check, so those layers must be loaded first.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports TatukGIS.NDK
Imports Umgebungslärm.Delaunay_Triangulation
Imports Umgebungslärm.Funktionen
Imports TatukGIS.RTL
Imports System.Data.OleDb
Imports System.IO
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html
Imports System.Data
Imports System.Linq
Imports ICSharpCode

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


#Region "gipl"
    Private Sub DoubleroadToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DoubleroadToolStripMenuItem.Click
        'Doppelte Strassenabschnitte löschen

        Dim Tempshp As TatukGIS.NDK.TGIS_Shape
        Dim shp As TatukGIS.NDK.TGIS_Shape
        Dim Denoise As Integer = 0
        Dim Topo1 As New TatukGIS.NDK.TGIS_Topology

        Dim idlist As New List(Of Integer)

        Dim Topo2 As New TatukGIS.NDK.TGIS_Topology

        Dim Degreelayer As TatukGIS.NDK.TGIS_LayerVector = GIS.Get("road")
        Dim degree_treshold As Integer = 25

        ' Degreelayer and TopoLayer both come from "road", so the roads searched against each
        ' probe are the same roads being iterated.
        Dim TopoLayer As TatukGIS.NDK.TGIS_LayerVector = GIS.Get("road")
        ' Uids are collected before any editing, so the later loop walks a fixed list while shapes
        ' are changed through MakeEditable.
        Dim topolist As New List(Of Integer)
        Dim s As TatukGIS.NDK.TGIS_Shape = TopoLayer.FindFirst(TopoLayer.Extent)
        Do While Not s Is Nothing
            topolist.Add(s.Uid)
            s = TopoLayer.FindNext
        Loop

        Dim selL As TatukGIS.NDK.TGIS_LayerVector = GIS.Get("Selection")

        For Each Tempshp_id As Integer In topolist

            Tempshp = TopoLayer.GetShape(Tempshp_id)

            Dim lat, lng, angle, x3, y3, x4, y4, x5 As Double

            Dim p1 As TatukGIS.NDK.TGIS_Point
            Dim p2 As TatukGIS.NDK.TGIS_Point

            ' Longer lines use the segment after the middle vertex. With 7 points, 7/2 = 3.5 and
            ' CInt rounds to even, giving 4, so points 4 and 5 are used. With 4 points it gives 2,
            ' so points 2 and 3 are used. Lines with three or fewer points use their first
            ' segment.
            If Tempshp.GetNumPoints > 3 Then
                Dim zpt1 = CInt(Tempshp.GetNumPoints / 2)
                p1 = Tempshp.GetPoint(0, zpt1)
                p2 = Tempshp.GetPoint(0, zpt1 + 1)
            Else
                p1 = Tempshp.GetPoint(0, 0)
                p2 = Tempshp.GetPoint(0, 1)
            End If

            ' Of the values ThickLine leaves in its output arguments, only the pairs (lat, y3) and
            ' (x3, x4) are read, as the two ends of the probe arc built next. The width passed is
            ' 25.
            Call Rechenkern.Geometrie.ThickLine(p1.X, p1.Y, p2.X, p2.Y, 25, lat, y3, angle, y4, lng, x5, x3, x4)

            ' Each road adds one probe arc to the Selection layer, where it stays visible after
            ' the run.
            shp = selL.CreateShape(TatukGIS.NDK.TGIS_ShapeType.[Arc])
            shp.AddPart()
            shp.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(lat, y3))
            shp.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(x3, x4))

            ' The search extent is the road's own extent widened by 100 on every side.
            Dim ext = TatukGIS.NDK.TGIS_Utils.GisExtent(Tempshp.Extent.XMin - 100, Tempshp.Extent.YMin - 100, Tempshp.Extent.XMax + 100, Tempshp.Extent.YMax + 100)
            ' The probe shape and the relation "T" restrict the hits to road shapes that stand in
            ' that relation to the probe.
            Dim temp As TatukGIS.NDK.TGIS_Shape = Degreelayer.FindFirst(ext, , shp, "T")
            Do While Not temp Is Nothing
                ' The road that produced the probe is excluded. It can still be flagged through
                ' another road's probe.
                If temp.Uid <> Tempshp_id Then
                    temp = temp.MakeEditable()
                    temp.SetField("Multiline", 1)
                End If
                temp = Degreelayer.FindNext
            Loop
        Next

        GIS.Update()


    End Sub
    Private Sub VvomNachbarnToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles VvomNachbarnToolStripMenuItem.Click
        'Für Geschwindigkeitslimits ohne Limit Grenzwert von Nachbarn übernehmen
        Dim shp As TatukGIS.NDK.TGIS_Shape
        Dim Tempshp_zu As TatukGIS.NDK.TGIS_Shape
        Dim Tempr As TatukGIS.NDK.TGIS_Shape

        Dim idlist As New List(Of Integer)
        Dim Topo2 As New TatukGIS.NDK.TGIS_Topology

        Dim degree_treshold As Integer = 20

        Dim TopoLayer As TatukGIS.NDK.TGIS_LayerVector = GIS.Get("road")

        Dim topolist As New List(Of Integer)
        ' Only roads with MAXSPEED = 0 become targets for filling.
        Dim s As TatukGIS.NDK.TGIS_Shape = TopoLayer.FindFirst(TopoLayer.Extent, "MAXSPEED=0")
        Do While Not s Is Nothing
            topolist.Add(s.Uid)
            s = TopoLayer.FindNext
        Loop

        Dim dict As New Dictionary(Of Integer, Double)

        Dim selL As TatukGIS.NDK.TGIS_LayerVector = GIS.Get("Selection")

        For Each Tempshp_id As Integer In topolist

            Tempshp_zu = TopoLayer.GetShape(Tempshp_id)

            Dim p2 As TatukGIS.NDK.TGIS_Point
            p2 = Tempshp_zu.GetLastPoint

            ' A point at the target's last vertex is buffered by degree_treshold (20), giving a
            ' polygon around the road's end.
            Tempr = selL.CreateShape(TatukGIS.NDK.TGIS_ShapeType.[Point], TatukGIS.NDK.TGIS_DimensionType.XY)
            Tempr.AddPart()
            Tempr.AddPoint(p2)

            shp = Topo2.MakeBuffer(Tempr, degree_treshold)

            ' The buffer polygon is left in the Selection layer so that the searched areas can be
            ' seen.
            selL.AddShape(shp)

            Dim ext As TatukGIS.NDK.TGIS_Extent = TatukGIS.NDK.TGIS_Utils.GisExtent(Tempshp_zu.Extent.XMin - 400, Tempshp_zu.Extent.YMin - 400, Tempshp_zu.Extent.XMax + 400, Tempshp_zu.Extent.XMax + 400)
            ' Every road that already has a limit is a candidate, and the whole layer is scanned
            ' for each target.
            Dim temp As TatukGIS.NDK.TGIS_Shape = TopoLayer.FindFirst(TopoLayer.Extent, "maxspeed>0")
            Do While Not temp Is Nothing
                If temp.Uid <> Tempshp_id Then
                    ' A candidate counts as adjoining when its first or last point falls inside
                    ' the buffer. For example, if a target ends at (100,100) and a road with
                    ' MAXSPEED 50 starts at (110,100), the target gets 50.
                    If TatukGIS.NDK.TGIS_Utils.GisIsPointInsidePolygon(temp.GetFirstPoint, shp) Then

                        Dim anderer_wert As Double = temp.GetField("MAXSPEED")

                        ' The first adjoining road found supplies the value, and Exit Do ends the
                        ' scan for this target.
                        If Not dict.ContainsKey(Tempshp_id) Then
                            dict.Add(Tempshp_id, anderer_wert)
                            Exit Do
                        End If
                    ElseIf TatukGIS.NDK.TGIS_Utils.GisIsPointInsidePolygon(temp.GetLastPoint, shp) Then

                        Tempshp_zu = Tempshp_zu.MakeEditable

                        Dim anderer_wert As Double = temp.GetField("MAXSPEED")

                        If Not dict.ContainsKey(Tempshp_id) Then
                            dict.Add(Tempshp_id, anderer_wert)
                            Exit Do
                        End If
                    End If
                End If
                temp = TopoLayer.FindNext
            Loop
        Next

        ' Values are written only after all searches are done. Because of this, a road filled in
        ' this run never serves as a source for another zero-limit road.
        For Each etry In dict
            shp = TopoLayer.GetShape(etry.Key)
            shp = shp.MakeEditable
            shp.SetField("MAXSPEED", etry.Value)
        Next

        GIS.Update()


    End Sub
    Private Sub BusstopscsvToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BusstopscsvToolStripMenuItem.Click

        Dim Layer As TatukGIS.NDK.TGIS_LayerSHP
        Dim reader As System.IO.StreamReader = Nothing

        Try

            Dim Separator() As Char = {CChar(",")}

            Dim importfile As FileInfo2
            Dim xyz As Double
            Dim source, target As TatukGIS.NDK.TGIS_CSCoordinateSystem
            Dim Conversion As TatukGIS.NDK.TGIS_Point
            Dim OpenFiledialog As OpenFileDialog
            Dim header As Boolean
            Dim line As String
            Dim values() As String
            Dim shp As TatukGIS.NDK.TGIS_Shape
            Dim imp_completeview As Boolean

            OpenFiledialog = New OpenFileDialog()
            OpenFiledialog.InitialDirectory = "."
            OpenFiledialog.Filter = "*.xyz|*.xyz|*.txt|*.txt|All files (*.*)|*.*"
            OpenFiledialog.FilterIndex = 1
            OpenFiledialog.RestoreDirectory = True

            ' Input coordinates are read as EPSG 4326 geographic values and converted to the
            ' projected EPSG 2169 system.
            source = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(4326)
            target = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(2169)

            If (OpenFiledialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                importfile = New FileInfo2(OpenFiledialog.FileName)
            Else
                Exit Sub
            End If

            reader = New System.IO.StreamReader(importfile.FullName)

            ' The question is shown in the active language.
            If Sprache = Sprachen.english Then
                Combo_Select.Init("Limit import to view-extent?")
            Else
                Combo_Select.Init("Import auf View begrenzen?")
            End If
            Combo_Select.CheckBox1.Visible = True
            Combo_Select.ShowDialog()
            imp_completeview = Combo_Select.CheckBox1.Checked

            Dim Name = importfile.NameOExtention
            ' A new point layer is named after the file without its extension and uses the
            ' height-point field set. It is then fetched by that name.
            Call CreateNewLayer(Name, TatukGIS.NDK.TGIS_ShapeType.[Point], Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg)
            Layer = GIS.Get(Name)

            Dim shapename As String = ""

            ToolStripProgressBar1.Value = 0
            ' The header flag skips only the first line of the file.
            header = True

            Do
                line = reader.ReadLine()

                If IsNothing(line) Then
                    Exit Do
                End If

                ' Each line adds its share of the file size as a percentage. A 50-character line
                ' in a 10,000-byte file adds 0.5. Line breaks are not counted, so the bar is set
                ' to 100 at the end.
                xyz += (line.Length / reader.BaseStream.Length) * 100.0
                If ToolStripProgressBar1.Value <= 100 Then
                    ToolStripProgressBar1.Value = xyz ' wert aktuallisieren
                End If

                If Not header Then
                    'felder auswerten
                    line = line.Trim
                    ' Fields are split on commas, with the double quote passed as the quote
                    ' character.
                    values = Funktionen.Split(line, ",", """", True)

                    shp = Layer.CreateShape(TatukGIS.NDK.TGIS_ShapeType.[Point], TatukGIS.NDK.TGIS_DimensionType.XY)
                    ' The extent is locked while points are added and released by Unlock after the
                    ' fields are set.
                    shp.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                    shp.AddPart()
                    ' Column 5 is passed as X and column 4 as Y. Both are parsed with the
                    ' invariant culture, so a dot is the decimal separator whatever the system
                    ' locale.
                    Conversion = source.ToCS(target, TatukGIS.NDK.TGIS_Utils.GisPoint(Double.Parse(values(5), System.Globalization.CultureInfo.InvariantCulture), Double.Parse(values(4), System.Globalization.CultureInfo.InvariantCulture)))
                    shp.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(Conversion.X, Conversion.Y, 0, 0))
                    shp.SetField("ID", values(0))
                    ' VALUES_3D keeps the original unconverted coordinates as text in the form
                    ' "col5 - col4".
                    shp.SetField("VALUES_3D", values(5) + " - " + values(4))

                    shp.Unlock()
                End If

                header = False

            Loop

            ' The extent is recalculated so that the zoom covers all the imported points.
            Layer.RecalcExtent()
            Call ZoomToLayer(Layer.Name)

            ToolStripProgressBar1.Value = 100
            reader.Close()
            reader.Dispose()

        Catch ex As Exception
            ' A bad line, such as a missing column or unparsable number, ends the import with a
            ' message box. Points created before that line remain in the layer.
            MsgBox(ex.Message)

        Finally
            ' The reader is disposed here as well, so the file is released on the error path. A
            ' second Dispose on a StreamReader has no effect.
            If reader IsNot Nothing Then reader.Dispose()
        End Try

    End Sub
    Private Sub ImportMODIToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ImportMODIToolStripMenuItem.Click

        ' Nothing happens until a project path is set.
        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub


        Dim Separator() As Char = {CChar(";")}

        OpenFileDialog1.Filter = "CSV (.CSV)|*.CSV"
        OpenFileDialog1.DefaultExt = "csv"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = True

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            Dim pts As TatukGIS.NDK.TGIS_LayerVector =
            GIS.Get(ALayerName)

            ' Each selected file is processed in turn against the same layer.
            For Each etrag In OpenFileDialog1.FileNames

                Dim reader As New System.IO.StreamReader(etrag)
                Try

                Dim line As String
                Dim values() As String

                Dim count As Integer = 0

                ToolStripProgressBar1.Value = 0

                Do
                    line = reader.ReadLine()

                    If IsNothing(line) Then
                        Exit Do
                    End If
                    ' count > 1 skips the first two lines of each file.
                    If count > 1 Then

                        line = line.Trim
                        ' RemoveEmptyEntries drops empty columns, so values(2) is the third
                        ' non-empty field, not necessarily the third column.
                        values = line.Split(Separator, StringSplitOptions.RemoveEmptyEntries)

                        ' Single quotes in the ID are doubled so that the value stays one string
                        ' literal in the filter.
                        Dim filter As String = "OBJECTID='" & values(0).Trim.Replace("'", "''") & "'"

                        Dim shp As TatukGIS.NDK.TGIS_Shape
                        shp = pts.FindFirst(pts.Extent, filter)

                        ' IDs without a matching shape are skipped silently. When several shapes
                        ' match, only the first one found is updated.
                        If Not IsNothing(shp) Then
                            shp = shp.MakeEditable()
                            shp.SetField("MODI", values(2).Trim)
                        End If
                    End If

                    count += 1
                Loop

                Finally
                ' The Finally block closes each file even when a line throws. The exception itself
                ' is not caught here.
                reader.Close()
                reader.Dispose()
                End Try

            Next

        End If

    End Sub
    Private Sub ToolStripSplitButton3_ButtonClick(sender As System.Object, e As System.EventArgs) Handles ToolStripSplitButton3.ButtonClick

    End Sub

    Private Sub CsvExportToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CsvExportToolStripMenuItem.Click

        ' There is nothing to export until the table view exists.
        If IsNothing(TabView) Then
            Exit Sub
        End If

        Dim SaveFileDialog1 As New SaveFileDialog()
        If Not IsNothing(ProjSetup.General.ProjectPath) Then
            SaveFileDialog1.InitialDirectory = ProjSetup.General.ProjectPath
        End If

        SaveFileDialog1.Filter = "*.csv|*.csv"
        SaveFileDialog1.FilterIndex = 1
        SaveFileDialog1.RestoreDirectory = True

        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then

            'Export Datagridview to CSV
            Rechenkern.RKern.ExportDGVToCSV(SaveFileDialog1.FileName, TabView, True, ",")

        End If

    End Sub

    Private Sub BusausstoptimesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BusausstoptimesToolStripMenuItem.Click

        Dim reader As System.IO.StreamReader = Nothing
        Try

            ' Stop IDs are mapped to the first point of the matching shape in "stops". When an ID
            ' appears twice, the first shape found wins.
            Dim busstoplist As New Dictionary(Of String, TatukGIS.NDK.TGIS_Point)
            Dim stopid As String = ""
            Dim busstoplayer As TatukGIS.NDK.TGIS_LayerVector = GIS.Get("stops")
            Dim bussshp As TatukGIS.NDK.TGIS_Shape
            bussshp = busstoplayer.FindFirst(busstoplayer.Extent)
            Do While Not bussshp Is Nothing
                stopid = bussshp.GetField("ID")
                If Not busstoplist.ContainsKey(stopid) Then
                    busstoplist.Add(stopid, bussshp.GetFirstPoint)
                End If
                bussshp = busstoplayer.FindNext
            Loop

            Dim Layer As TatukGIS.NDK.TGIS_LayerSHP

            Dim busline As TatukGIS.NDK.TGIS_Shape


            Dim Separator() As Char = {CChar(",")}

            Dim importfile As FileInfo2
            Dim xyz As Double
            Dim OpenFiledialog As OpenFileDialog
            Dim line As String
            Dim values() As String

            OpenFiledialog = New OpenFileDialog()
            OpenFiledialog.InitialDirectory = "."
            OpenFiledialog.Filter = "*.xyz|*.xyz|*.txt|*.txt|All files (*.*)|*.*"
            OpenFiledialog.FilterIndex = 1
            OpenFiledialog.RestoreDirectory = True

            If (OpenFiledialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                importfile = New FileInfo2(OpenFiledialog.FileName)
            Else
                Exit Sub
            End If

            reader = New System.IO.StreamReader(importfile.FullName)

            Dim Name = importfile.NameOExtention
            ' Trips are written to a fixed "Bus_Trip_Lines" layer that uses the street field set.
            Call CreateNewLayer("Bus_Trip_Lines", TatukGIS.NDK.TGIS_ShapeType.[Arc], Objektarten.Strasse, LayerVerwaltung.dBFelder.Strasse, LayerVerwaltung.dBFelder.StrasseErg)
            Layer = GIS.Get("Bus_Trip_Lines")


            ToolStripProgressBar1.Value = 0

            Dim bus As String = ""
            Dim dstop As String = ""
            Dim prev_bus As String = ""

            Dim count As Integer = 0

            Do

                line = reader.ReadLine()

                ' The first line is treated as a header. count is set to 1 the first time through
                ' and only marks that this has happened.
                If count > 0 Then
                    If IsNothing(line) Then
                        Exit Do
                    End If

                    xyz += (line.Length / reader.BaseStream.Length) * 100.0
                    If ToolStripProgressBar1.Value <= 100 Then
                        ToolStripProgressBar1.Value = xyz ' wert aktuallisieren
                    End If

                    line = line.Trim

                    ' StringSplitOptions.None keeps empty columns, so column positions stay fixed:
                    ' column 0 is the trip and column 3 is the stop ID.
                    values = line.Split(Separator, StringSplitOptions.None)

                    bus = values(0)
                    dstop = values(3).Trim

                    ' Rows must be grouped by trip and ordered along the route. A new arc starts
                    ' whenever the trip value changes. Rows "T1,…,S1", "T1,…,S2", "T2,…,S5" give
                    ' an arc S1→S2 named T1 and a new arc starting at S5 named T2. A trip whose
                    ' rows are split apart produces several arcs with the same NAME.
                    If bus <> prev_bus Then

                        busline = Layer.CreateShape(TatukGIS.NDK.TGIS_ShapeType.[Arc], TatukGIS.NDK.TGIS_DimensionType.XY)
                        busline.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                        busline.AddPart()
                        ' A stop ID missing from the dictionary raises an exception. The Catch
                        ' block then reports it and the import stops at that row.
                        busline.AddPoint(busstoplist(dstop))
                        busline.SetField("NAME", bus)

                        prev_bus = bus

                    Else

                        busline.AddPoint(busstoplist(dstop))
                        prev_bus = bus

                    End If


                Else
                    count = 1

                End If


            Loop

            Layer.RecalcExtent()
            Call ZoomToLayer(Layer.Name)

            ToolStripProgressBar1.Value = 100
            reader.Close()
            reader.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)

        Finally
            If reader IsNot Nothing Then reader.Dispose()
        End Try
    End Sub

    Private Sub BustrackszuordnenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BustrackszuordnenToolStripMenuItem.Click

        'NUR AD HOC SCRIPT, SONST UNBRAUCHBAR

        Dim logfile As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Bus_tracks_found2.log"
        Dim not_found_file As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Bus_tracks_not_found2.log"
        ' Both logs are deleted only when the found log exists. They are then appended to on every
        ' pass.
        If My.Computer.FileSystem.FileExists(logfile) Then
            My.Computer.FileSystem.DeleteFile(logfile)
            My.Computer.FileSystem.DeleteFile(not_found_file)
        End If

        Dim shp As TatukGIS.NDK.TGIS_Shape
        Dim busline As TatukGIS.NDK.TGIS_Shape
        Dim st_busline As TatukGIS.NDK.TGIS_Shape
        Dim buslist As New Dictionary(Of Integer, bus)
        Dim layer As TatukGIS.NDK.TGIS_LayerSHP = GIS.Get("Bus_Trip_Lines3")
        Dim strLayer As TatukGIS.NDK.TGIS_LayerSHP = GIS.Get("Bus_base_tracks2")
        Dim orgroadname As String
        ' The radius grows from 5 to 60 in steps of 1. Trips already marked NR = "1" are skipped,
        ' so each trip is assigned at the smallest radius where some base track comes close
        ' enough.
        For i = 5 To 60


            My.Computer.FileSystem.WriteAllText(logfile, "Radius: " & i & "---------------------------------" & vbNewLine, True)
            My.Computer.FileSystem.WriteAllText(not_found_file, "Radius: " & i & "---------------------------------" & vbNewLine, True)

            'InputDatei laden
            shp = layer.FindFirst(layer.Extent)
            Do While Not shp Is Nothing

                If shp.GetField("NR") <> "1" Then
                    Dim anz_line_points = shp.GetNumPoints
                    orgroadname = shp.GetField("Name")
                    ' Each vertex of the trip is tested against the base tracks inside the trip's
                    ' extent. Every track closer than the current radius gets one hit per vertex,
                    ' counted by Uid.
                    For j = 0 To anz_line_points - 1
                        Dim lineshppt As TatukGIS.NDK.TGIS_Point = shp.GetPoint(0, j)
                        Dim shpext As TatukGIS.NDK.TGIS_Extent = shp.Extent
                        For Each strshp As TatukGIS.NDK.TGIS_Shape In (strLayer.Loop(shpext))
                            st_busline = strshp
                            Dim distance As Double = st_busline.Distance(lineshppt)
                            If distance < i Then
                                Dim act_bus As bus
                                If buslist.ContainsKey(st_busline.Uid) Then
                                    act_bus = buslist(st_busline.Uid)
                                    act_bus.anz_Str_im_radius = act_bus.anz_Str_im_radius + 1
                                    ' The updated entry is stored back, so the count changes in
                                    ' the dictionary even if bus is a value type.
                                    buslist(st_busline.Uid) = act_bus
                                Else
                                    buslist.Add(st_busline.Uid, New bus(st_busline.Uid, 1))
                                End If
                            End If

                        Next strshp
                    Next j

                    Dim max_bus_streets As Integer = 0
                    Dim max_bus_line_num As Integer = -99
                    ' The track with the most hits wins, and on a tie the first one enumerated is
                    ' kept. max_bus_line_num starts at -99, so any entry beats it. For example, a
                    ' track with 8 hits beats one with 3.
                    For Each endy As KeyValuePair(Of Integer, bus) In buslist
                        Dim act_bus As bus = endy.Value
                        If act_bus.anz_Str_im_radius > max_bus_line_num Then
                            max_bus_line_num = endy.Value.anz_Str_im_radius
                            max_bus_streets = endy.Value.shp_id
                        End If
                    Next

                    If buslist.Count > 0 Then
                        ' Bus_Anz of the winning track is raised by one, so each assigned trip
                        ' adds exactly one to a single track.
                        Dim orgindex = CInt(strLayer.GetField(max_bus_streets, "Bus_Anz"))
                        orgindex = orgindex + 1
                        st_busline = strLayer.GetShape(max_bus_streets)
                        st_busline = st_busline.MakeEditable
                        st_busline.SetField("Bus_Anz", orgindex)
                        My.Computer.FileSystem.WriteAllText(logfile, orgroadname & " -> " & st_busline.GetField("NEW_ID") & vbNewLine, True)
                        shp = shp.MakeEditable
                        ' NR = "1" marks the trip as done, so larger radii do not count it again.
                        shp.SetField("NR", "1")

                    Else
                        ' An unmatched trip is logged with its name and Uid under the current
                        ' radius heading. It is retried at the next radius, so it can appear under
                        ' several headings.
                        My.Computer.FileSystem.WriteAllText(not_found_file, orgroadname & ";" & CStr(shp.Uid) & vbNewLine, True)
                    End If


                    ' Hit counts are reset so that each trip is scored on its own.
                    buslist.Clear()

                End If
                shp = layer.FindNext
            Loop

        Next i
    End Sub

    Private Sub ToolStripMenuItem7_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripMenuItem7.Click
        Dim layer As TatukGIS.NDK.TGIS_LayerSHP


        Dim Separator() As Char = {CChar(";")}

        Dim OpenFiledialog As OpenFileDialog


        Dim reader As System.IO.StreamReader

        OpenFiledialog = New OpenFileDialog()
        OpenFiledialog.InitialDirectory = "."
        OpenFiledialog.Filter = "*.log|*.log|*.txt|*.txt|All files (*.*)|*.*"
        OpenFiledialog.FilterIndex = 1
        OpenFiledialog.RestoreDirectory = True


        If (OpenFiledialog.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            Dim importfile As New FileInfo2(OpenFiledialog.FileName)

            reader = New System.IO.StreamReader(importfile.FullName)

            layer = GIS.Get("Bus_base_tracks2")
            Dim xyz As Double

            ToolStripProgressBar1.Value = 0

            Dim line As String
            Dim bus As String = ""
            Dim dstop As String = ""
            Dim prev_bus As String = ""

            Dim ID As String
            Dim shp As TatukGIS.NDK.TGIS_Shape
            Dim values() As String
            Dim IDlist As New Dictionary(Of String, Integer)

            Do
                line = reader.ReadLine()

                If IsNothing(line) Then
                    Exit Do
                End If

                xyz += (line.Length / reader.BaseStream.Length) * 100.0
                If ToolStripProgressBar1.Value <= 100 Then
                    ToolStripProgressBar1.Value = xyz ' wert aktuallisieren
                End If

                line = line.Trim

                ' Lines are split on semicolons. A line with fewer than two non-empty fields is
                ' skipped.
                values = line.Split(Separator, StringSplitOptions.RemoveEmptyEntries)
                If values.Length < 2 Then Continue Do

                ID = values(1).Trim

                ' Occurrences of each second-field value are counted. An ID on three lines gets a
                ' count of 3.
                If IDlist.ContainsKey(ID) Then
                    IDlist(ID) += 1
                Else
                    IDlist.Add(ID, 1)
                End If

            Loop

            ToolStripProgressBar1.Value = 100
            reader.Close()
            reader.Dispose()

            'eintragen

            For Each etry As KeyValuePair(Of String, Integer) In IDlist


                ' The count replaces Bus_Anz rather than adding to it, and it goes only to the
                ' first shape whose NEW_ID matches. Quotes are doubled to keep the filter literal
                ' intact, and IDs without a match are ignored.
                shp = layer.FindFirst(layer.Extent, "NEW_ID='" & etry.Key.Replace("'", "''") & "'")
                If Not IsNothing(shp) Then
                    shp = shp.MakeEditable
                    shp.SetField("Bus_Anz", etry.Value)
                End If

            Next

        End If

    End Sub


#End Region

End Class
