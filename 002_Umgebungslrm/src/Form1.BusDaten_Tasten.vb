' Handlers for the main form's menu items and keys. One handler tallies records in LIN timetable
' text files into CSV files, and another adds bus counts from a track layer onto nearby road
' shapes. A third sums inhabitants per name over a layer. The key handlers delete points or
' shapes, zoom, and cancel every digitizing, calibration and editing mode. They share form-level
' state with the digitizing code: flags such as DigAktiv, the PointList, and ALayerName, which
' Escape refreshes from the legend.
Imports System
Imports System.IO
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports System.Math
Imports TatukGIS.NDK
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports System.Reflection

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads every .LIN file under the folder tree line by line. For each file, it appends one row
    ''' to the _hs.csv file with counts per trip key. After all files are read, it appends one line
    ''' per line-plus-time key, with totals across all files. Both writes append, so running it
    ''' again adds duplicate rows.
    ''' </summary>
    Private Sub LinzählenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LinzählenToolStripMenuItem.Click
        Dim DictAnz As New Dictionary(Of String, Integer)
        Dim DictAnz_rund As New Dictionary(Of String, Integer)

        For Each File As String In My.Computer.FileSystem.GetFiles _
    ("C:\lux\Busfahrten\OpenData_20170517", FileIO.SearchOption.SearchAllSubDirectories, "*.LIN")
            Dim LineArray(), sep() As Char
            Dim file_info As FileInfo2
            Dim path As String = File
            Dim myOutstring As String = ""
            sep = vbTab.ToCharArray
            file_info = New FileInfo2(path)

            Dim reader As New IO.StreamReader(file_info.FullName)
            Dim line As String
            Dim LinBez As String
            Dim Zeitart As String
            Dim FahrtKey As String

            Do
                line = reader.ReadLine
                If IsNothing(line) Then Exit Do
                If line.StartsWith("*Z") Then
                    ' A "*Z" line sets the time type from columns 10–15. The value is kept until
                    ' the next "*L" line uses it.
                    Zeitart = line.Substring(10, 6)
                End If
                If line.StartsWith("*L") Then
                    ' Joins columns 12–21 and 22–31 into the trip key. For example, "0000001234"
                    ' and "0000005678" give "0000001234_0000005678".
                    FahrtKey = line.Substring(12, 10) & "_" & line.Substring(22, 10)
                    LinBez = line.Substring(1, 11).TrimEnd
                    ' The key is the trimmed columns 1–11 plus the latest time type. If no "*Z"
                    ' line came since the previous "*L", the suffix is empty and the key ends in
                    ' "_".
                    LinBez = LinBez & "_" & Zeitart
                    If Not DictAnz_rund.ContainsKey(FahrtKey) Then
                        DictAnz_rund.Add(FahrtKey, 1)
                    Else
                        DictAnz_rund(FahrtKey) += 1
                    End If
                    ' Clearing the time type here stops one "*Z" value from being reused for later
                    ' "*L" lines.
                    Zeitart = ""
                    If Not DictAnz.ContainsKey(LinBez) Then
                        DictAnz.Add(LinBez, 1)
                    Else
                        DictAnz(LinBez) += 1
                    End If
                End If
            Loop

            reader.Close()
            reader.Dispose()

            ' Each row holds the file name followed by key;count pairs, in the order the keys were
            ' first seen.
            myOutstring = file_info.NameOExtention & ";"
            For Each MyDictItem As KeyValuePair(Of String, Integer) In DictAnz_rund
                myOutstring = myOutstring & MyDictItem.Key & ";" & MyDictItem.Value & ";"
            Next
            ' Umrundungen!
            My.Computer.FileSystem.WriteAllText( _
                "C:\lux\Busfahrten\OpenData_20170517\Bus_Anz_aus_LIN_Files_hs.csv", _
                myOutstring & vbNewLine, _
                True)

            ' Only the trip counts are reset per file. DictAnz keeps growing, so its counts are
            ' totals over all files.
            DictAnz_rund.Clear()

        Next


        For Each Linie As KeyValuePair(Of String, Integer) In DictAnz

            My.Computer.FileSystem.WriteAllText( _
        "C:\lux\Busfahrten\OpenData_20170517\Bus_Anz_aus_LIN_Files.csv", _
        Linie.Key & "," & Linie.Value & vbNewLine, _
        True)

        Next

    End Sub

    ''' <summary>
    ''' For each road shape, this builds a buffer of 4 map units around the road's centroid. It then
    ''' finds the shapes in Bus_base_tracks2 that match the buffer under the relation "T", and adds
    ''' each match's Bus_N_Naeg to the road's bus field. For example, a road with 10 and two matches
    ''' of 3 and 5 ends at 18. Each click adds another "tmp" layer that holds the centroid shapes.
    ''' </summary>
    Private Sub BusroadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusroadToolStripMenuItem.Click
        Dim Layer_tmp As New TGIS_LayerVector
        Dim Layer_Road As TGIS_LayerVector = GIS.Get("road")
        Dim buffer As Integer = 4
        Dim LayTop As New TGIS_Topology
        Dim Buffershp, road_Shp, Bus_tmp_shp As TGIS_Shape
        Dim ShpLayName As TGIS_LayerVector = GIS.Get("Bus_base_tracks2")

        Layer_tmp.Name = "tmp"
        Layer_tmp.AddField("Z1", TGIS_FieldType.Float, 0, 10)
        GIS.Add(Layer_tmp)
        road_Shp = Layer_Road.FindFirst()

        Do While Not IsNothing(road_Shp)
            'Buffer bauen
            Dim Centroidshp As TGIS_Shape = Layer_tmp.CreateShape(TGIS_ShapeType.Polygon)
            Centroidshp.AddPart()
            Centroidshp.AddPoint(road_Shp.Centroid)
            Buffershp = LayTop.MakeBuffer(Centroidshp, buffer)
            ' Buffer bauen
            Bus_tmp_shp = ShpLayName.FindFirst(Buffershp.Extent, , Buffershp, "T")
            Do While Not IsNothing(Bus_tmp_shp)
                Dim Z As Double = Bus_tmp_shp.GetField("Bus_N_Naeg")
                Dim N, Nneu As Double
                road_Shp = road_Shp.MakeEditable
                N = road_Shp.GetField("BUS_byHAND")
                Nneu = N + Z
                road_Shp.SetField("BUS_byHand", Nneu)
                Bus_tmp_shp = ShpLayName.FindNext()
            Loop
            road_Shp = Layer_Road.FindNext()
        Loop

    End Sub

    Private Sub ExportLayertocsvToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportLayertocsvToolStripMenuItem.Click
        ' Exports the layer named in ALayerName, which Escape sets from the legend selection.
        Funktionen.TatukTransformation.ExportLayer_to_csv(ALayerName)
    End Sub


    Private Sub ToolStripMenuItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem10.Click
        Export_Sources_to_csv.ShowDialog()
    End Sub

    ''' <summary>
    ''' Sums EW per NAME over the shapes of the current layer whose INHAB is '1' or '1.'. Names are
    ''' upper-cased first, so "Nord" with 12 and "NORD" with 8 give "NORD" with 20. Fertig then
    ''' holds the total over all names.
    ''' </summary>
    Private Sub GebzehToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GebzehToolStripMenuItem.Click
        Dim Arrr As New Dictionary(Of String, Double)
        Dim Namee As String
        Dim EW, EWSum As Double
        Dim key As String
        Dim Fertig As Double
        Dim Distinct As List(Of Double)
        Dim ZensListe As List(Of Double)
        Dim Layer As TGIS_LayerSHP
        Dim MySHP As TGIS_Shape

        Layer = GIS.Get(ALayerName)
        If Not IsNothing(Layer) Then

            For Each shp As TGIS_Shape In Layer.Loop(Layer.Extent, "INHAB='1' or INHAB='1.'")

                MySHP = shp.MakeEditable
                EW = MySHP.GetField("EW")
                Namee = MySHP.GetField("NAME")
                Namee = Namee.ToUpper

                If Arrr.ContainsKey(Namee) Then
                    EWSum = Arrr.Item(Namee)
                    EWSum += EW
                    Arrr.Item(Namee) = EWSum
                Else
                    Arrr.Add(Namee, EW)
                End If
            Next
        End If

        For Each thing As KeyValuePair(Of String, Double) In Arrr
            Fertig += thing.Value
        Next

    End Sub

    Public Sub Taste_Entf()
        ' While digitizing, this removes the newest point but always keeps the first one. When not
        ' digitizing, it starts shape deletion, unless a table cell is being edited, so that the
        ' key can still delete text there.
        If DigAktiv = True AndAlso PointList.Count > 1 Then
            PointList.RemoveAt(PointList.Count - 1)
            RedrawCurrentShp()
        End If
        If DigAktiv = False And TabShpInfo.IsCurrentCellInEditMode = False Then Prepare_Shape_Deleting()
    End Sub


    Public Sub Taste_Plus()
        ' Plus multiplies the zoom by 1.5 and Minus divides it by 1.5. One press of each returns
        ' to the starting zoom.
        GIS.Zoom = GIS.Zoom * 1.5
    End Sub

    Public Sub Taste_Minus()
        GIS.Zoom = GIS.Zoom / 1.5
    End Sub

    ''' <summary>
    ''' Turns off all drawing, split, ruler, calibration and layer-move modes, together with their
    ''' toolbar toggles, and clears the point lists they collect.
    ''' </summary>
    Public Sub Escape()
        DigPoint = False
        BtnPoint.Checked = False
        DigLine = False
        BtnLine.Checked = False
        DigPolygon = False
        BtnPolygon.Checked = False
        DigCircle = False
        BtnCircle.Checked = False
        TSTBx_CircleX.Visible = False
        TSTBx_CircleY.Visible = False
        TSTBx_Circle_Rad.Visible = False

        DigSplitLine = False
        ToolStripButton26.Checked = False

        LinealAnf = False
        ToolStripButton14.Checked = False

        GIS_Legend.Enabled = True

        If DigAktiv Then
            DigAktiv = False
            PointList.Clear()
            ' Removes the unfinished shape the editor was building, so a cancelled drawing leaves
            ' nothing on the layer.
            If Not IsNothing(GIS.Editor.CurrentShape) Then DirectCast(GIS.Editor.CurrentShape, TGIS_Shape).Delete()
            GIS.Editor.ShowTracking = False
            GIS.Update()
            GIS_Legend.Enabled = True
        End If


        If Ref_Kali Then
            Ref_Kali = False
            RefPoints.Clear()
            GIS.Update()
        End If
        If Kalibrierung Then
            Kalibrierung = False
        End If
        Kalibrierung_Linie = False
        Move_Layer = False
        KalPoints.Clear()
        KalPointsPixel.Clear()
        MovePoints.Clear()

        If GIS.Mode = TGIS_ViewerMode.Edit Or EditingShape Then
            ' Undoes every pending edit before EndEdit, so Escape throws away shape edits instead
            ' of saving them. Do…Loop Until always calls Undo at least once.
            Do
                GIS.Editor.Undo()
            Loop Until GIS.Editor.CanUndo = False

            GIS.Editor.EndEdit()
            EditingShape = False
            GIS.Mode = TGIS_ViewerMode.Select
            btnEditShp.Checked = False
            BtnEditUndo.Visible = False
            BtnEditRedo.Visible = False
            BtnEditUndoAll.Visible = False
            BtnEditOK.Visible = False
        End If

        ' Switches to Select mode even if no edit was active.
        GIS.Mode = TGIS_ViewerMode.Select
        DeselectAllShapes()
        ClearShpTab()

        ' This takes the name of the layer selected in the legend, if one is selected.
        If Not IsNothing(GIS_Legend.GIS_Layer) Then ALayerName = GIS_Legend.GIS_Layer.Name
        ' Rebuilds the Selection layer over the current view extent, which clears its contents.
        If Not IsNothing(GIS.Get("Selection")) Then
            GIS.Delete("Selection")
            AddSelectionLayer(GIS.Extent)
            GIS.Update()
        End If

    End Sub


    ''' <summary>
    ''' Deselects shapes in every vector layer. TryCast skips layers that are not vector layers, and
    ''' the map is redrawn once at the end.
    ''' </summary>
    Public Sub DeselectAllShapes()
        Dim MyLayer As New TGIS_LayerVector

        For i As Integer = 0 To GIS.Items.Count - 1
            MyLayer = TryCast(GIS.Get(GIS.Items.Items(i).Name), TGIS_LayerVector)
            If Not IsNothing(MyLayer) Then MyLayer.DeselectAll()
        Next
        GIS.Update()
    End Sub

End Class
