' Menu handlers on the main form match road shapes between named vector layers. Each one buffers a
' shape from one layer, looks for shapes of another layer whose centroid lies inside that buffer,
' and copies attributes or sets flags on those matches. Other handlers mark lines that cross roads
' away from the road endpoints and pass them on to split "road". Some list shapes with duplicate
' or unmatched "NO" values in cmbShpId and select them, and others build centroid point layers or
' add fields to "road". Every handler fetches its layers by name from GIS, so those layers must
' already be loaded, and the AddFields handler supplies the "road" fields that the first copy
' handler writes. The remaining handlers manage the query drop-down, the query text box and the
' query help window.
Imports Rechenkern1
Imports TatukGIS.NDK
Imports TatukGIS.NDK.TGIS_Utils
Imports TatukGIS.NDK.WinForms
Imports System.Runtime.InteropServices
Imports Eval3

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' For each link shape, buffers it by 26 map units and searches "road" for shapes that are
    ''' still unassigned (NO=0) and relate to the buffer under relation code "T". A road whose
    ''' centroid lies in the buffer receives the link's traffic and node fields. Once a road holds a
    ''' nonzero NO it drops out of later searches, so the first link in loop order that covers its
    ''' centroid keeps it.
    ''' </summary>
    Private Sub RoadfindclosestShapeandcopyattrToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RoadfindclosestShapeandcopyattrToolStripMenuItem.Click
        Dim shp As TGIS_Shape
        Dim shp_r As TGIS_Shape
        Dim shp_l2 As TGIS_Shape
        Dim bufferfactor As Integer
        Dim cntr As Integer = 0
        Dim top As New TGIS_Topology
        Dim layer_bf As TGIS_LayerVector
        Dim Layer_kopierern As TGIS_LayerVector
        Dim used_ids As New List(Of Integer)
        Dim top_buffer As New TGIS_Topology
        Dim point As TGIS_Point
        layer_bf = CType(GIS.Get("road"), TGIS_LayerVector)
        bufferfactor = 26
        Layer_kopierern = CType(GIS.Get("Analyse_2016_TJM-JO_link"), TGIS_LayerVector)
        shp = Layer_kopierern.FindFirst(Layer_kopierern.Extent, "", Nothing, "", True)
        While Not shp Is Nothing
            ' The buffer is rebuilt for every link and serves both as the search extent and as the
            ' polygon for the centroid test.
            shp_l2 = top_buffer.MakeBuffer(shp, bufferfactor)
            shp_r = layer_bf.FindFirst(shp_l2.Extent, "NO=0", shp_l2, "T", True)
            While Not shp_r Is Nothing
                point = shp_r.Centroid()
                ' Testing the centroid rather than mere intersection stops a road that only grazes
                ' the buffer at one end from taking this link's data.
                If GisIsPointInsidePolygon(point, shp_l2) Then
                    ' SetField is applied to the shape returned by MakeEditable, so the result
                    ' replaces shp_r before the fields are written.
                    shp_r = shp_r.MakeEditable()
                    ' Field names must exist on both layers. The AddFields handler creates all of
                    ' these on "road" except KFZ_year.
                    shp_r.SetField("NO", shp.GetField("NO"))
                    shp_r.SetField("FROMNODENO", shp.GetField("FROMNODENO"))
                    shp_r.SetField("TONODENO", shp.GetField("TONODENO"))
                    shp_r.SetField("TMP_BUS", shp.GetField("TMP_BUS"))
                    shp_r.SetField("TMP_KFZ", shp.GetField("TMP_KFZ"))
                    shp_r.SetField("TMP_LKW", shp.GetField("TMP_LKW"))
                    shp_r.SetField("TMP_PKW", shp.GetField("TMP_PKW"))
                    shp_r.SetField("R_NO", shp.GetField("R_NO"))
                    shp_r.SetField("R_FROMNO~1", shp.GetField("R_FROMNO~1"))
                    shp_r.SetField("R_TONODENO", shp.GetField("R_TONODENO"))
                    shp_r.SetField("R_TMP_BUS", shp.GetField("R_TMP_BUS"))
                    shp_r.SetField("R_TMP_KFZ", shp.GetField("R_TMP_KFZ"))
                    shp_r.SetField("R_TMP_LKW", shp.GetField("R_TMP_LKW"))
                    shp_r.SetField("R_TMP_PKW", shp.GetField("R_TMP_PKW"))
                    shp_r.SetField("KFZ_year", shp.GetField("KFZ_year"))
                End If

                ' FindNext continues the search that FindFirst started on layer_bf, while the
                ' outer loop advances its own search on Layer_kopierern.
                shp_r = layer_bf.FindNext()
            End While

            shp = Layer_kopierern.FindNext()
        End While
    End Sub

    ''' <summary>
    ''' Builds a new "Center-Points" point layer holding one point at the centroid of each shape in
    ''' the active layer ALayerName. Each point's NO stores the source shape's Uid, which links it
    ''' back to that shape.
    ''' </summary>
    Private Sub CenterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CenterToolStripMenuItem.Click
        Dim out_layer As TGIS_LayerVector
        Dim in_layer As TGIS_LayerVector
        Dim shp_in As TGIS_Shape
        Dim shp_out As TGIS_Shape
        Dim point As TGIS_Point
        ' If the active layer is not a vector layer, nothing is created.
        If TypeOf (GIS.Get(ALayerName)) Is TGIS_LayerVector Then
            out_layer = New TGIS_LayerVector
            in_layer = CType(GIS.Get(ALayerName), TGIS_LayerVector)
            out_layer.Name = "Center-Points"
            out_layer.AddField("NO", TGIS_FieldType.Number, 0, 10)
            out_layer.AddField("T", TGIS_FieldType.Number, 0, 10)
            ' The layer is added to GIS before it is filled, and each click adds another layer
            ' with the same name.
            GIS.Add(out_layer)
            For Each shp_in In in_layer.Loop()
                point = shp_in.Centroid()
                shp_out = out_layer.CreateShape(TGIS_ShapeType.Point)
                shp_out.AddPart()
                shp_out.AddPoint(point)
                shp_out.SetField("NO", shp_in.Uid)
            Next
        End If
    End Sub

    ''' <summary>
    ''' For every line in troncon_route_any with gis_length below 250, checks each other shape
    ''' within the extent of the line's 5-unit buffer with IsInsidePolygon against that neighbour's
    ''' 1-unit buffer. Each neighbour that passes adds 1 to the short line's Test field.
    ''' </summary>
    Private Sub FindshortlinesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindshortlinesToolStripMenuItem.Click
        Dim top As New TGIS_Topology
        Dim layer_r As TGIS_LayerVector
        Dim search_layer As TGIS_LayerVector
        Dim buffer As TGIS_Shape
        Dim sh_l As TGIS_Shape
        Dim sh_f As TGIS_Shape
        Dim point_f As TGIS_Point
        Dim point_l As TGIS_Point
        Dim testaddre As Double
        layer_r = GIS.Get("troncon_route_any")
        search_layer = GIS.Get("troncon_route_any")
        For Each sh_l In search_layer.Loop(search_layer.Extent, "gis_length<250")
            point_f = sh_l.GetFirstPoint
            point_l = sh_l.GetLastPoint
            buffer = top.MakeBuffer(sh_l, 5)
            ' testaddre is reloaded from the field on each hit, so counts build on the stored
            ' value. For example, a stored Test of 0 and two passing neighbours give 2, and a
            ' second click would raise it to 4.
            testaddre = 0
            For Each sh_f In search_layer.Loop(buffer.Extent, "")
                ' Comparing Uid keeps a line from matching its own buffer.
                If Not sh_l.Uid = sh_f.Uid AndAlso buffer.IsInsidePolygon(top.MakeBuffer(sh_f, 1)) Then
                    testaddre = sh_l.GetField("Test")
                    testaddre += 1
                    sh_l = sh_l.MakeEditable
                    sh_l.SetField("Test", testaddre)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Flags lines in T_CMT that cross a "road" shape far from both road endpoints, then passes
    ''' each flagged line (T=1) with the layer name "road" to Funktionen.SplitLayerWithShape.
    ''' </summary>
    Private Sub CutlinesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutlinesToolStripMenuItem.Click
        Dim top As New TGIS_Topology
        Dim Schnittpunkte As TGIS_PointList
        Dim Layer_long_s2 As TGIS_LayerVector
        Dim Layer_long_read As TGIS_LayerVector
        Dim j As Double = 1
        Dim point_f As TGIS_Point
        Dim point_l As TGIS_Point
        Dim shp_p As TGIS_Shape
        Dim Shplo As TGIS_Shape
        Dim shp_psl As TGIS_Shape
        Dim ext_p As TGIS_Extent
        Layer_long_s2 = GIS.Get("road")
        Layer_long_read = CType(GIS.Get("T_CMT"), TGIS_LayerVector)
        Schnittpunkte = New TGIS_PointList

        For Each shp_p In Layer_long_read.Loop(Layer_long_read.Extent, "")
            point_f = shp_p.GetFirstPoint
            point_l = shp_p.GetLastPoint
            ' The search window is the line's extent widened by 400 on every side. For example, an
            ' X range of 1000–1200 is searched as 600–1600.
            ext_p = GisExtent(shp_p.Extent.XMin - 400, shp_p.Extent.YMin - 400, shp_p.Extent.XMax + 400, shp_p.Extent.YMax + 400)
            For Each Shplo In Layer_long_s2.Loop(ext_p, "")
                Schnittpunkte = shp_p.AsArc().GetCrossings(Shplo)
                ' Only the first crossing point is checked. A crossing 30 and 50 units from the
                ' road's two ends flags the line, while one 15 units from either end does not,
                ' which keeps roads that merely meet at a junction out of the split.
                If Not IsNothing(Schnittpunkte) AndAlso (GisPoint2Point(Schnittpunkte.Items(0), Shplo.GetFirstPoint) > 20 And GisPoint2Point(Schnittpunkte.Items(0), Shplo.GetLastPoint) > 20) Then
                    shp_p = shp_p.MakeEditable
                    shp_p.SetField("T", j)
                End If
            Next
        Next
        ' Flagging and splitting run as separate passes, so "road" is not changed while the first
        ' pass is still looping over it.
        For Each shp_psl In Layer_long_read.Loop(Layer_long_read.Extent, "T=1")

            Funktionen.SplitLayerWithShape(shp_psl, "road")
        Next
    End Sub

    ''' <summary>
    ''' Marks osm_roads shapes that follow a "road" shape: each road is buffered by 3 map units, and
    ''' every osm_roads shape whose centroid falls inside that buffer gets USE=1.
    ''' </summary>
    Private Sub SelosmToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelosmToolStripMenuItem.Click
        Dim layer_r As TGIS_LayerVector
        Dim bufferfactor As Integer
        Dim shp As TGIS_Shape
        Dim shp_r As TGIS_Shape
        Dim shp_l2 As TGIS_Shape
        Dim cntr As Integer = 0
        Dim top As New TGIS_Topology
        Dim h_List As New List(Of Integer)
        Dim layer_bf As TGIS_LayerVector
        Dim top_buffer As New TGIS_Topology
        layer_r = CType(GIS.Get("osm_roads"), TGIS_LayerVector)
        bufferfactor = 3
        layer_bf = CType(GIS.Get("road"), TGIS_LayerVector)
        shp = layer_bf.FindFirst(layer_bf.Extent, "", Nothing, "", True)
        While Not shp Is Nothing
            shp_l2 = top_buffer.MakeBuffer(shp, bufferfactor)
            ' No attribute filter is applied, so a shape matched by several roads is simply set to
            ' 1 again.
            shp_r = layer_r.FindFirst(shp_l2.Extent, "", shp_l2, "T", True)
            While Not shp_r Is Nothing
                Dim point = shp_r.Centroid()
                If GisIsPointInsidePolygon(point, shp_l2) Then
                    shp_r = shp_r.MakeEditable()
                    shp_r.SetField("USE", 1)
                End If
                shp_r = layer_r.FindNext()
            End While

            shp = layer_bf.FindNext()
        End While
    End Sub

    ''' <summary>
    ''' Same flagging and splitting steps as the T_CMT handler, applied to T_OSM with a tighter
    ''' window. The extent is widened by 200, and a crossing must lie more than 10 units from both
    ''' road endpoints.
    ''' </summary>
    Private Sub CutlinesosmToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutlinesosmToolStripMenuItem.Click
        Dim top As New TGIS_Topology
        Dim Schnittpunkte As TGIS_PointList
        Dim Layer_long_s2 As TGIS_LayerVector
        Dim Layer_long_read As TGIS_LayerVector
        Dim j As Double = 1
        Dim point_f As TGIS_Point
        Dim point_l As TGIS_Point
        Dim shp_p As TGIS_Shape
        Dim Shplo As TGIS_Shape
        Dim shp_psl As TGIS_Shape
        Dim ext_p As TGIS_Extent
        Layer_long_s2 = GIS.Get("road")
        Layer_long_read = CType(GIS.Get("T_OSM"), TGIS_LayerVector)
        Schnittpunkte = New TGIS_PointList

        For Each shp_p In Layer_long_read.Loop(Layer_long_read.Extent, "")
            point_f = shp_p.GetFirstPoint
            point_l = shp_p.GetLastPoint
            ext_p = GisExtent(shp_p.Extent.XMin - 200, shp_p.Extent.YMin - 200, shp_p.Extent.XMax + 200, shp_p.Extent.YMax + 200)
            For Each Shplo In Layer_long_s2.Loop(ext_p, "")
                Schnittpunkte = shp_p.AsArc().GetCrossings(Shplo)
                If Not IsNothing(Schnittpunkte) AndAlso (GisPoint2Point(Schnittpunkte.Items(0), Shplo.GetFirstPoint) > 10 And GisPoint2Point(Schnittpunkte.Items(0), Shplo.GetLastPoint) > 10) Then
                    shp_p = shp_p.MakeEditable
                    shp_p.SetField("T", j)
                End If
            Next
        Next
        For Each shp_psl In Layer_long_read.Loop(Layer_long_read.Extent, "T=1")

            Funktionen.SplitLayerWithShape(shp_psl, "road")
        Next

    End Sub

    ''' <summary>
    ''' For each osm_roads shape, buffers it by 4 map units and copies its OSM_ID and MAXSPEED into
    ''' every "road" shape with a blank OSM_ID whose centroid lies inside the buffer.
    ''' </summary>
    Private Sub RaoadfindclosestShpOSMcopyattrToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RaoadfindclosestShpOSMcopyattrToolStripMenuItem.Click
        Dim shp As TGIS_Shape
        Dim shp_r As TGIS_Shape
        Dim shp_l2 As TGIS_Shape
        Dim bufferfactor As Integer
        Dim cntr As Integer = 0
        Dim top As New TGIS_Topology
        Dim layer_bf As TGIS_LayerVector
        Dim layer_r As TGIS_LayerVector
        Dim used_ids As New List(Of Integer)
        Dim top_buffer As New TGIS_Topology
        Dim point As TGIS_Point
        layer_bf = CType(GIS.Get("road"), TGIS_LayerVector)
        bufferfactor = 4
        layer_r = CType(GIS.Get("osm_roads"), TGIS_LayerVector)
        shp = layer_r.FindFirst(layer_r.Extent, "", Nothing, "", True)
        While Not shp Is Nothing
            shp_l2 = top_buffer.MakeBuffer(shp, bufferfactor)
            ' The OSM_ID='' filter limits candidates to roads not yet filled, so a road matched by
            ' an earlier osm_roads shape is skipped later.
            shp_r = layer_bf.FindFirst(shp_l2.Extent, "OSM_ID=''", shp_l2, "T", True)
            While Not shp_r Is Nothing
                point = shp_r.Centroid()
                If GisIsPointInsidePolygon(point, shp_l2) Then
                    shp_r = shp_r.MakeEditable()
                    shp_r.SetField("OSM_ID", shp.GetField("OSM_ID"))
                    shp_r.SetField("MAXSPEED", shp.GetField("MAXSPEED"))
                End If

                shp_r = layer_bf.FindNext()
            End While

            shp = layer_r.FindNext()
        End While
    End Sub


    ''' <summary>
    ''' Copies the chosen stored query into the query box and focuses it so it can be edited or run
    ''' with Enter.
    ''' </summary>
    Private Sub ToolStripDropDownButton1_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Query_Layer_List.DropDownItemClicked
        Me.SelectionQuery.Text = e.ClickedItem.Text
        ' Starting the selection at the text length puts the caret after the last character.
        Me.SelectionQuery.Select(Me.SelectionQuery.Text.Length, 1)
        Me.SelectionQuery.Focus()
    End Sub

    ''' <summary>
    ''' Deletes the query currently in the text box from the active layer's stored QueryList and
    ''' rebuilds the drop-down from that list. An empty box only shows a message in the current
    ''' language.
    ''' </summary>
    Private Sub ToolStripButton11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton11.Click
        If String.IsNullOrEmpty(SelectionQuery.Text) Then
            If Sprache = Sprachen.deutsch Then
                MsgBox("Bitte eine Query auswählen", MsgBoxStyle.Information)
            Else
                MsgBox("Please select a query.", MsgBoxStyle.Information)
            End If
            Exit Sub
        End If
        Dim query As String = ""
        query = SelectionQuery.Text
        ' Any exception raised here ends the handler without a message.
        Try
            ProjSetup.DeleteView(Me.Name)
            ToolStripComboBox1.Items.Remove(Me.Name)
            Dim cnt1 As Integer
            Dim pos As Integer = -1
            ' The loop does not stop at the first match, so pos ends at the last item whose text
            ' equals the query.
            For cnt1 = 0 To Query_Layer_List.DropDownItems.Count - 1
                If Query_Layer_List.DropDownItems(cnt1).Text = query Then
                    pos = cnt1
                End If
            Next
            If pos > -1 Then
                Query_Layer_List.DropDownItems.RemoveAt(pos)
            End If
            LayerV.LayerListe.Item(ALayerName).QueryList.Remove(query)
            set_toolstripcombobaox_width()
            ' The drop-down is cleared and refilled from the layer's QueryList so it mirrors the
            ' stored list. If that list is Nothing, the drop-down stays empty.
            Query_Layer_List.DropDownItems.Clear()
            If Not IsNothing(LayerV.LayerListe.Item(ALayerName).QueryList) Then
                For Each strItem As String In LayerV.LayerListe.Item(ALayerName).QueryList
                    Query_Layer_List.DropDownItems.Add(strItem)
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Enter in the query box runs Scope_Select with the current text.
    ''' </summary>
    Private Sub SelectionQuery_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SelectionQuery.KeyUp
        If e.KeyCode = Keys.Enter Then
            Me.Scope_Select()
            Return
        End If
    End Sub

    ''' <summary>
    ''' Shows the query description from the RTF resource in the info window.
    ''' </summary>
    Private Sub ToolStripButton15_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton15.Click
        Info_unsuported_functions.RichTextBox1.Rtf = My.Resources.Beschreibung_Query
        Info_unsuported_functions.Show()

    End Sub

    ''' <summary>
    ''' Compares the link layers Trafic_Routier_2015_TJM-JO_link and Analyse_2016_TJM-JO_link by NO.
    ''' It selects and lists repeated NOs of the first layer, then Analyse shapes whose NO is absent
    ''' from the first layer. For example, first-layer NOs {5,5,7} and Analyse NOs {5,8} select the
    ''' second shape with NO 5 and the Analyse shape with NO 8.
    ''' </summary>
    Private Sub CMTAbgleichToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMTAbgleichToolStripMenuItem.Click

        Dim layer_v1 As TGIS_LayerVector
        Dim shp As TGIS_Shape

        layer_v1 = CType(GIS.Get("Trafic_Routier_2015_TJM-JO_link"), TGIS_LayerVector)
        Lbl_Sel_Shp_LayerName.Text = "Analyse_2016_TJM-JO_link"
        cmbShpId.Items.Clear()
        cmbShpId.Items.Add("All")
        Dim id As Integer
        ' dic_cmt maps each NO to the Uid of its first shape in the Trafic layer, and dic_acc does
        ' the same for the Analyse layer.
        Dim dic_cmt As New Dictionary(Of Integer, Integer)
        Dim dic_acc As New Dictionary(Of Integer, Integer)
        For Each s As TGIS_Shape In layer_v1.Loop(layer_v1.Extent)
            id = s.GetField("NO")
            If Not dic_cmt.ContainsKey(id) Then
                dic_cmt.Add(id, s.Uid)
            Else
                s = s.MakeEditable()
                s.IsSelected = True
                cmbShpId.Items.Add(s.Uid)
            End If
        Next
        layer_v1 = CType(GIS.Get("Analyse_2016_TJM-JO_link"), TGIS_LayerVector)
        Dim id3 As Integer
        For Each s3 As TGIS_Shape In layer_v1.Loop(layer_v1.Extent)
            id3 = s3.GetField("NO")
            ' Only the first Analyse shape per NO is kept, so repeats within the Analyse layer are
            ' neither selected nor listed.
            If Not dic_acc.ContainsKey(id3) Then
                dic_acc.Add(id3, s3.Uid)

            End If
        Next
        For Each id5 As KeyValuePair(Of Integer, Integer) In dic_acc
            If Not dic_cmt.ContainsKey(id5.Key) Then
                ' id5.Value is the Uid stored in the second pass, so GetShape returns the first
                ' Analyse shape carrying that NO.
                shp = layer_v1.GetShape(id5.Value)
                shp = shp.MakeEditable()
                shp.IsSelected = True
                cmbShpId.Items.Add(shp.Uid)
            End If
        Next
        GIS.Update()

    End Sub

    ''' <summary>
    ''' Selects every shape in the active layer whose NO was already seen and lists its Uid after
    ''' "All". The first occurrence stays unselected: with NO 3 on Uids 10, 11 and 12, only 11 and
    ''' 12 are listed.
    ''' </summary>
    Private Sub FindeDoppelteIDsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindeDoppelteIDsToolStripMenuItem.Click
        Dim layer_v1 As TGIS_LayerVector
        layer_v1 = CType(GIS.Get(ALayerName), TGIS_LayerVector)
        Lbl_Sel_Shp_LayerName.Text = ALayerName
        cmbShpId.Items.Clear()
        cmbShpId.Items.Add("All")
        Dim id As Integer
        Dim dic_cmt As New Dictionary(Of Integer, Integer)

        For Each s As TGIS_Shape In layer_v1.Loop(layer_v1.Extent)
            id = s.GetField("NO")
            If Not dic_cmt.ContainsKey(id) Then
                dic_cmt.Add(id, id)
            Else
                s = s.MakeEditable()
                s.IsSelected = True
                cmbShpId.Items.Add(s.Uid)
            End If
        Next
        ' The redraw makes the new selections visible.
        GIS.Update()

    End Sub

    Private Sub StreckenabschnitteSchall032012ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StreckenabschnitteSchall032012ToolStripMenuItem.Click
        Zug_Streckenabschnitte.Show()

    End Sub

    ''' <summary>
    ''' For each Analyse link with BUS_Exist=1, places its centroid in a temporary "tmp" point layer
    ''' and buffers that point by 30 map units. If any Data_RESAVL_VV shape relates to the buffer
    ''' under code "T", the link's BUS_Exist becomes 2.
    ''' </summary>
    Private Sub BusCMTToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BusCMTToolStripMenuItem.Click
        Dim out_layer As New TGIS_LayerVector
        Dim in_layer_cmt As TGIS_LayerVector
        Dim shp_out As TGIS_Shape
        Dim shp_search As TGIS_Shape
        Dim shp As TGIS_Shape
        Dim bufferfactor As Integer
        Dim ow_layer_cmt As TGIS_LayerVector
        Dim top_buffer As New TGIS_Topology

        in_layer_cmt = CType(GIS.Get("Data_RESAVL_VV"), TGIS_LayerVector)
        bufferfactor = 30

        ow_layer_cmt = CType(GIS.Get("Analyse_2016_TJM-JO_link"), TGIS_LayerVector)
        out_layer.Name = "tmp"

        out_layer.AddField("Z1", TGIS_FieldType.Number, 0, 10)
        ' Removing an existing tmp layer first means each run adds exactly one layer named tmp.
        If Not IsNothing(GIS.Get("tmp")) Then GIS.Delete("tmp")
        GIS.Add(out_layer)
        shp = ow_layer_cmt.FindFirst(ow_layer_cmt.Extent, "", Nothing, "", True)
        While Not shp Is Nothing
            ' Only value 1 is processed, so links already set to 2 are skipped on later runs.
            If shp.GetField("BUS_Exist") = 1 Then
                shp_out = out_layer.CreateShape(TGIS_ShapeType.Point)
                shp_out.AddPart()
                shp_out.AddPoint(shp.Centroid)

                shp_search = top_buffer.MakeBuffer(shp_out, bufferfactor)

                shp_out = in_layer_cmt.FindFirst(shp_search.Extent, "", shp_search, "T", True)
                ' Every hit writes the same value, so the number of matches does not change the
                ' result.
                While Not shp_out Is Nothing
                    shp = shp.MakeEditable()
                    shp.SetField("BUS_Exist", 2)
                    shp_out = in_layer_cmt.FindNext()

                End While
            End If
            shp = ow_layer_cmt.FindNext()
        End While
    End Sub

    ''' <summary>
    ''' Adds to "road" the numeric NO, node and TMP fields that RoadfindclosestShapeandcopyattr
    ''' copies from the link layer. It must run before that copy on a road layer that lacks them.
    ''' </summary>
    Private Sub AddFieldsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddFieldsToolStripMenuItem.Click
        Dim lay As TGIS_LayerVector
        lay = CType(GIS.Get("road"), TGIS_LayerVector)
        lay.AddField("NO", TGIS_FieldType.Number, 0, 1)
        lay.AddField("FROMNODENO", TGIS_FieldType.Number, 0, 1)
        lay.AddField("TONODENO", TGIS_FieldType.Number, 0, 1)
        lay.AddField("TMP_BUS", TGIS_FieldType.Number, 0, 1)
        lay.AddField("TMP_KFZ", TGIS_FieldType.Number, 0, 1)
        lay.AddField("TMP_LKW", TGIS_FieldType.Number, 0, 1)
        lay.AddField("TMP_PKW", TGIS_FieldType.Number, 0, 1)
        lay.AddField("R_NO", TGIS_FieldType.Number, 0, 1)
        lay.AddField("R_FROMNO~1", TGIS_FieldType.Number, 0, 1)
        lay.AddField("R_TONODENO", TGIS_FieldType.Number, 0, 1)
        lay.AddField("R_TMP_BUS", TGIS_FieldType.Number, 0, 1)
        lay.AddField("R_TMP_KFZ", TGIS_FieldType.Number, 0, 1)
        lay.AddField("R_TMP_LKW", TGIS_FieldType.Number, 0, 1)
        lay.AddField("R_TMP_PKW", TGIS_FieldType.Number, 0, 1)

    End Sub

End Class
