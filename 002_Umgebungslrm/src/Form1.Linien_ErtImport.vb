' Menu and button handlers on the main form that build, mark and import TatukGIS layers and raster
' files. Several derive a new layer from the active layer named by ALayerName, such as start and
' end points, short end lines at each line end or a Delaunay triangulation. Others compare or flag
' shapes of fixed layers such as road2. FindeNichtZugeordneteStrecken fills Lbl_Sel_Shp_LayerName
' and cmbShpId, and Button5 and Button6 later read both to flag the chosen shape, so that handler
' must run first. GridAusErt reads a SAOS .ert text file into aligned day and night EsriGrid
' rasters, using BestRasterBreite for the cell size.
Imports System.Math
Imports TatukGIS.NDK


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Adds a point layer with two points per shape of the active vector layer, at its first and
    ''' last vertex, each copying the source NO value; a source layer with N shapes yields 2N
    ''' points. Nothing happens if the active layer is not a vector layer, and the map is not
    ''' refreshed here.
    ''' </summary>
    Private Sub ShowStartEndPointOfLineShapesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowStartEndPointOfLineShapesToolStripMenuItem.Click
        If TypeOf GIS.Get(ALayerName) Is TGIS_LayerVector = True Then
            Dim Neuelayer As New TGIS_LayerVector
            Dim sourcelayer = CType(GIS.Get(ALayerName), TGIS_LayerVector)

            Neuelayer.Name = "Start_Endpunkte"
            Neuelayer.AddField("NO", TGIS_FieldType.Float, 0, 10)
            GIS.Add(Neuelayer)

            For Each shp As TGIS_Shape In sourcelayer.Loop

                ' The layer is already added to the map, so the points are created directly in it.
                Dim nshp As TGIS_Shape = Neuelayer.CreateShape(TGIS_ShapeType.Point)
                nshp.AddPart()
                nshp.AddPoint(shp.GetFirstPoint)
                nshp.SetField("NO", shp.GetField("NO"))

                nshp = Neuelayer.CreateShape(TGIS_ShapeType.Point)
                nshp.AddPart()
                nshp.AddPoint(shp.GetLastPoint)
                nshp.SetField("NO", shp.GetField("NO"))
            Next

        End If
    End Sub
    ''' <summary>
    ''' Builds the T-Lines layer with two arcs per line of the active layer, one at each end, by
    ''' calling ThickLine with width 20 on the first and on the last segment. It then marks T-lines
    ''' that cross another T-line. Every line needs at least two vertices in part 0.
    ''' </summary>
    Private Sub draw_endline()

        Dim xkoord1, ykoord1, xkoord2, ykoord2, xstart, ystart, xende, yende, deltax, deltay As Double

        If TypeOf GIS.Get(ALayerName) Is TGIS_LayerVector = True Then
            Dim neuelayer As New TGIS_LayerVector
            Dim midlayer = CType(GIS.Get(ALayerName), TGIS_LayerVector)

            neuelayer.Name = "T-Lines"
            neuelayer.AddField("NO", TGIS_FieldType.Float, 0, 10)
            neuelayer.AddField("T", TGIS_FieldType.Float, 0, 10)
            GIS.Add(neuelayer)

            For Each shp As TGIS_Shape In midlayer.Loop
                ' Vertices 0 and 1 of part 0 form the first segment; of ThickLine's outputs only
                ' xkoord1, ykoord1, xende and yende are used for the arc.
                Dim p1 = shp.GetPoint(0, 0)
                Dim p2 = shp.GetPoint(0, 1)

                Rechenkern.Geometrie.ThickLine(p1.X, p1.Y, p2.X, p2.Y, 20, xkoord1, ykoord1, xkoord2, ykoord2, xstart, ystart, xende, yende)

                Dim nshp As TGIS_Shape

                nshp = neuelayer.CreateShape(TGIS_ShapeType.Arc)
                nshp.AddPart()
                nshp.AddPoint(TGIS_Utils.GisPoint(xkoord1, ykoord1))
                nshp.AddPoint(TGIS_Utils.GisPoint(xende, yende))
                nshp.SetField("NO", "1")

                ' The last segment is passed from the final vertex backwards, mirroring the start
                ' case; for a 5-vertex line these are indexes 4 and 3.
                p1 = shp.GetPoint(0, shp.GetNumPoints - 1)
                p2 = shp.GetPoint(0, shp.GetNumPoints - 2)

                Rechenkern.Geometrie.ThickLine(p1.X, p1.Y, p2.X, p2.Y, 20, xkoord1, ykoord1, xkoord2, ykoord2, xstart, ystart, xende, yende)


                nshp = neuelayer.CreateShape(TGIS_ShapeType.Arc)
                nshp.AddPart()
                nshp.AddPoint(TGIS_Utils.GisPoint(xkoord1, ykoord1))
                nshp.AddPoint(TGIS_Utils.GisPoint(xende, yende))
                nshp.SetField("NO", "2")
            Next

        End If

        ' The layer is looked up again by name, so this also works on a T-Lines layer left from an
        ' earlier run when the active layer is not a vector layer; with none at all the method
        ' ends here.
        Dim lyr_t_lines = CType(GIS.Get("T-Lines"), TGIS_LayerVector)
        If IsNothing(lyr_t_lines) Then Exit Sub

        For Each shp As TGIS_Shape In lyr_t_lines.Loop(lyr_t_lines.Extent)

            ' For each T-line, searches other unselected T-lines whose geometry intersects it. The
            ' check below skips the shape itself. The first other match is selected and gets T =
            ' 1, then the search stops. Example: A and B cross, A comes first with T = 0, so B is
            ' selected and marked; when B's turn comes its T is 1, so it marks nothing.
            For Each intersect As TGIS_Shape In lyr_t_lines.Loop(shp.Extent, "GIS_SELECTED='false'", shp, TGIS_Utils.GIS_RELATE_INTERSECT)

                If shp.Uid <> intersect.Uid AndAlso shp.GetField("T") = 0 Then
                    Dim lyr = intersect.MakeEditable
                    lyr.IsSelected = True
                    lyr.SetField("T", 1)
                    Exit For
                End If

            Next
        Next

        'Für FME:
        Dim lyr_svg As TGIS_LayerVector = CType(GIS.Get("road"), TGIS_LayerVector)

        ' Same marking as above but without the GIS_SELECTED filter, so shapes selected in the
        ' first pass can be matched again.
        For Each shp As TGIS_Shape In lyr_t_lines.Loop(lyr_t_lines.Extent)
            For Each intersect As TGIS_Shape In lyr_t_lines.Loop(shp.Extent, "", shp, TGIS_Utils.GIS_RELATE_INTERSECT)
                If shp.Uid <> intersect.Uid AndAlso shp.GetField("T") = 0 Then
                    Dim lyr = intersect.MakeEditable
                    lyr.IsSelected = True
                    lyr.SetField("T", 1)
                    Exit For
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Lists shapes of shape4200_gerichtet_link whose NO value has no counterpart in road2. Each
    ''' layer is indexed as NO to Uid, keeping only the first Uid for a repeated NO. Unmatched
    ''' shapes are selected after clearing the old selection, and their Uids are listed in cmbShpId
    ''' after an All entry.
    ''' </summary>
    Private Sub FindeNichtZugeordneteStreckenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindeNichtZugeordneteStreckenToolStripMenuItem.Click
        Dim svgl As TGIS_LayerVector = CType(GIS.Get("shape4200_gerichtet_link"), TGIS_LayerVector)
        Dim rdl As TGIS_LayerVector = CType(GIS.Get("road2"), TGIS_LayerVector)
        Dim svgl_col As New Dictionary(Of Integer, Integer)
        Dim rdl_col As New Dictionary(Of Integer, Integer)
        For Each shp As TGIS_Shape In svgl.Loop
            ' CInt rounds a fractional NO to the nearest integer, halves to even, so 12.5 and 11.5
            ' both index as 12.
            Dim id As Integer = CInt(shp.GetField("NO"))
            If svgl_col.ContainsKey(id) = False Then
                svgl_col.Add(id, shp.Uid)
            End If
        Next
        For Each shp As TGIS_Shape In rdl.Loop
            Dim id As Integer = CInt(shp.GetField("NO"))
            If rdl_col.ContainsKey(id) = False Then
                rdl_col.Add(id, shp.Uid)
            End If
        Next
        DeselectAllShapes()

        ' The layer name is kept in this label because Button5 and Button6 use it to find the
        ' layer again.
        Lbl_Sel_Shp_LayerName.Text = svgl.Name
        cmbShpId.Items.Clear()
        cmbShpId.Items.Add("All")

        For Each key In svgl_col
            If rdl_col.ContainsKey(key.Key) = False Then
                svgl.GetShape(key.Value).IsSelected = True
                cmbShpId.Items.Add(key.Value)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Sets STATUS to 1 on the shape whose Uid is chosen in cmbShpId, on the layer named in the
    ''' label. The All entry parses to Uid 0. If no shape is found the handler returns before
    ''' GIS.Update.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim selID As Integer = CInt(Val(cmbShpId.SelectedItem))

        Dim lname As String = Lbl_Sel_Shp_LayerName.Text
        Dim lyr As TGIS_LayerVector = CType(GIS.Get(lname), TGIS_LayerVector)
        If Not IsNothing(lyr) Then
            Dim shape = lyr.GetShape(selID)
            If IsNothing(shape) Then Exit Sub
            ' The field is written through the shape returned by MakeEditable, not through the
            ' original reference.
            shape = shape.MakeEditable
            shape.SetField("STATUS", 1.0)
        End If
        GIS.Update()
    End Sub

    ''' <summary>
    ''' Same lookup as Button5, but sets ID to 0 and STATUS to -1 on the chosen shape.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim selID As Integer = CInt(Val(cmbShpId.SelectedItem))

        Dim lname As String = Lbl_Sel_Shp_LayerName.Text
        Dim lyr As TGIS_LayerVector = CType(GIS.Get(lname), TGIS_LayerVector)
        If Not IsNothing(lyr) Then
            Dim shape = lyr.GetShape(selID)
            If IsNothing(shape) Then Exit Sub
            shape = shape.MakeEditable
            shape.SetField("ID", 0.0)
            shape.SetField("STATUS", -1.0)
        End If
        GIS.Update()
    End Sub
    ''' <summary>
    ''' For each road2 shape, counts other road2 shapes whose boundary meets its boundary and stores
    ''' the count in NODES_NO. Pattern ****T**** tests only the boundary-boundary cell of the DE-9IM
    ''' matrix, which for lines means shared end points.
    ''' </summary>
    Private Sub LineLineIntersectionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineLineIntersectionToolStripMenuItem.Click
        Dim counter As Integer = 0

        Dim temp As Integer
        Dim maxLineIntersect As Integer = 0

        Dim lyr_line As TGIS_LayerVector = CType(GIS.Get("road2"), TGIS_LayerVector)
        If lyr_line.FindField("COUNT") < 0 Then
            lyr_line.AddField("COUNT", TGIS_FieldType.Number, 10, 0)
        End If

        Dim objTopo As New TGIS_Topology
        objTopo.Tolerance = 0.2

        Dim ThisProgress As Integer = 0

        Try

            Dim TotalCnt As Integer = 0
            Dim shp As TGIS_Shape
            For Each shp In lyr_line.Loop(lyr_line.Extent, "", Nothing, "", True)
                ' First pass makes every shape editable before the counting pass writes fields.
                shp.MakeEditable()
                TotalCnt = TotalCnt + 1
            Next

            For Each shp In lyr_line.Loop(lyr_line.Extent, "", Nothing, "", True)
                ' Starting at -1 cancels the match of shp with itself, so a line whose two end
                ' points meet two other lines gets 3 matches and stores 2.
                temp = -1
                Dim ext2 As TGIS_Extent
                Dim ext1 = shp.Extent
                ' The search box is the shape's extent grown by 5 map units per side; it only
                ' narrows the candidates, while the relation pattern decides the match.
                ext2 = TGIS_Utils.GisExtent(ext1.XMin - 5, shp.Extent.YMin - 5, shp.Extent.XMax + 5, shp.Extent.YMax + 5)

                For Each shp2 In lyr_line.Loop(ext2, "", shp, "****T****", True)
                    temp = temp + 1
                Next
                ThisProgress = ThisProgress + 1
                shp.SetField("NODES_NO", temp)

                ' Keeps the highest count seen in this run.
                If temp > maxLineIntersect Then
                    maxLineIntersect = temp
                End If
            Next

        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Val turns the entered distance into a number, so non-numeric input becomes 0; default is 10.
    ''' </summary>
    Private Sub BufferUmMittelpunktBildenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BufferUmMittelpunktBildenToolStripMenuItem.Click
        Dim length As Double = Val(InputBox("Abstand:", , "10"))
        CreateBuffer_at_centroid(ALayerName, length)
    End Sub

    Private Sub OsmVMAXToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OsmVMAXToolStripMenuItem.Click
        Osm_VMAX()
    End Sub

    Private Sub RoadauscmterstellenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RoadauscmterstellenToolStripMenuItem.Click
        Verkehrsmodell_zuordnen()
    End Sub
    ''' <summary>
    ''' Needs a project path. Each chosen XML file is imported as a CityGML layer with
    ''' Objektarten.Nicht_Zugewiesen as its type.
    ''' </summary>
    Private Sub LandGMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LandGMLToolStripMenuItem.Click

        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub
        OpenFileDialog1.Filter = "LandGML (.xml)|*.xml"
        OpenFileDialog1.DefaultExt = "shp"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = True

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim FILE_NAME As String
            For Each FILE_NAME In OpenFileDialog1.FileNames

                ImportCityGMLLayer(FILE_NAME, Objektarten.Nicht_Zugewiesen)

            Next
        End If
    End Sub


    Private Sub CadToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CadToolStripMenuItem.Click
        import_Cadna_FV_csv()
    End Sub

    ''' <summary>
    ''' Triangulates the point shapes of the layer named test over the whole map extent into a
    ''' Delaunay layer named tri. It is coloured by the GIS_AREA expression over 45 to 80 in 10
    ''' zones starting at white, at 60 transparency, and takes the map's coordinate system.
    ''' </summary>
    Private Sub TttToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TttToolStripMenuItem.Click
        Dim ShpLayer As New TGIS_LayerDelaunay
        ShpLayer.Name = "tri"
        ShpLayer.ImportLayer(CType(GIS.Get("test"), TGIS_LayerVector), GIS.Extent, TGIS_ShapeType.Point, "", False)


        ShpLayer.Transparency = 60
        CType(ShpLayer, TGIS_LayerVector).Params.Render.Expression = "GIS_AREA"
        CType(ShpLayer, TGIS_LayerVector).Params.Render.MinVal = 45
        CType(ShpLayer, TGIS_LayerVector).Params.Render.MaxVal = 80
        CType(ShpLayer, TGIS_LayerVector).Params.Render.StartColor = Color.White
        CType(ShpLayer, TGIS_LayerVector).Params.Render.Zones = 10
        CType(ShpLayer, TGIS_LayerVector).Params.Area.Color = TGIS_Utils.GIS_RENDER_COLOR
        ShpLayer.CS = GIS.CS
        GIS.Add(ShpLayer)

        GIS.Update()
        GIS_Legend.Update()

    End Sub
    ''' <summary>
    ''' Multiselect is off, so the loop runs once and GridAusErt gets the single chosen file.
    ''' </summary>
    Private Sub LärmkarteSAOSToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LärmkarteSAOSToolStripMenuItem.Click
        'Import der EUREL-Daten von SAOS in ein Gitternetz 
        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub
        OpenFileDialog1.Filter = "SAOS Lärmkarte (.ert)|*.ert|*.*)|*.*"
        OpenFileDialog1.DefaultExt = "grd"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = False

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim FILE_NAME As String
            For Each FILE_NAME In OpenFileDialog1.FileNames

                GridAusErt(OpenFileDialog1.FileName)

            Next
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole file into memory. Index 1 is the extent header, index 2 holds the column
    ''' count vm (chars 21-27) and row count um (chars 28-34), and index 3 holds the version (chars
    ''' 40-45). From index 4 each line is one cell with the day value in chars 20-26 and the night
    ''' value in chars 27-33. The optional ByRef arguments return min and max of the written day and
    ''' night values.
    ''' </summary>
    Public Sub GridAusErt(ERTDateiOEXT As String, Optional ByRef zloT As Single = 0, Optional ByRef zhiT As Single = 0, Optional ByRef zloN As Single = 0, Optional ByRef zhiN As Single = 0) 'Erzeugung von 2 Gitternetzen mit Tag-Nacht-Lärmpegeln.
        Try
            Dim um, vm As Long                      ' Zähler
            Dim ge, gn, dx1 As Double
            Dim Ze10, ZE11 As Single
            Dim ZE3, namen, Zeile1, Zeile2, ZeileBez, ERTHeader As String
            Dim FeldE As Integer
            Dim zre, zra, zle, zla, dh, Maschenw, Srak, Srok, RastOGGL02 As Single
            Dim RastNYGL, RastNXGL, POLyGrenzA, IIXmax, IIYmax As Long
            Dim POLxGrenzA As Integer
            Dim Tgrid, Ngrid As Rechenkern.EsriGrid
            Dim Feld1() As String
            Dim ERTAll As ArrayList
            Dim VersioErt As Single
            Dim Einlesen1 As System.IO.StreamReader
            Dim ze_l As String

            ' Out-of-range start bounds make the first written value replace them; if no cell
            ' passes the filter they come back as 200 and -200.
            zloT = 200 : zhiT = -200
            zloN = 200 : zhiN = -200

            Einlesen1 = New System.IO.StreamReader(ERTDateiOEXT)
            ze_l = "" : ERTAll = New ArrayList

            Do
                ze_l = Einlesen1.ReadLine
                If ze_l IsNot Nothing Then
                    ERTAll.Add(ze_l)
                End If
            Loop Until ze_l Is Nothing
            Einlesen1.Close()


            ERTHeader = ERTAll.Item(1)
            Zeile1 = ERTHeader

            ' Mid is 1-based and Val reads the leading number; each 7-character field is scaled by
            ' 1000, so 4.5 becomes 4500.
            zla = Val(Mid(ERTHeader, 1, 7)) * 1000
            zra = Val(Mid(ERTHeader, 8, 7)) * 1000
            zle = Val(Mid(ERTHeader, 15, 7)) * 1000
            zre = Val(Mid(ERTHeader, 22, 7)) * 1000

            Zeile2 = ERTAll.Item(2)
            ZeileBez = ERTAll.Item(3)

            FeldE = 21
            namen = Mid(Zeile2, FeldE, 7)
            vm = Val(namen)

            namen = Mid(Zeile2, FeldE + 7, 7)
            um = Val(namen)
            dx1 = 1
            ' Fallback cell size from the span and column count, e.g. zra 1000, zre 2000, vm 11
            ' gives 100.
            Maschenw = Abs(zra - zre) / (vm - 1)
            VersioErt = Val(Mid(ZeileBez, 40, 6))

            ' Header line (index 1) and line index 2 are passed, in that order, as
            ' BestRasterBreite's Ze2 and Ze3.
            dx1 = BestRasterBreite(Zeile1, Zeile2, zra, zre, vm, VersioErt, Maschenw)

            ' Offsetting by half a cell places the first sample at a cell centre.
            ge = zla + Maschenw / 2 : gn = zra + Maschenw / 2

            Dim gridPath As String

            gridPath = ProjSetup.General.PathToGridFolder & "\" & "LK_Tag.grd" 'Pfad, wo das Gitter mit LK_Tag gespeichert wird.
            ' Both grids get the same size, origin and cell size, so day and night cells line up.
            Tgrid = New Rechenkern.EsriGrid(um, vm, ge, gn, dx1, -99.0F, gridPath)

            gridPath = ProjSetup.General.PathToGridFolder & "\" & "LK_Nacht.grd" 'Pfad, wo das Gitter mit LK_Nacht gespeichert wird.
            Ngrid = New Rechenkern.EsriGrid(um, vm, ge, gn, dx1, -99.0F, gridPath)

            POLxGrenzA = 4
            For IIYmax = 0 To um - 1
                For IIXmax = 0 To vm - 1
                    ' Lines are read in order from index 4, so the file needs at least 4 + um*vm
                    ' lines; a short file throws here and the error is shown by the Catch.
                    Zeile1 = ERTAll.Item(POLxGrenzA)

                    Ze10 = Val(Mid(Zeile1, 20, 7))
                    ZE11 = Val(Mid(Zeile1, 27, 7))

                    ' And binds tighter than Or, so a cell is written when either value is not 10
                    ' and above -90. Example: day 55.3, night -99 writes both, and -99 also
                    ' becomes zloN.
                    If ZE11 <> 10 And ZE11 > -90 Or Ze10 <> 10 And Ze10 > -90 Then 'Nur vorhandene Lärmwerte (größer -90) werden im Gitternetz eingetragen.
                        If Ze10 < zloT Then
                            zloT = Ze10
                        End If
                        If Ze10 > zhiT Then
                            zhiT = Ze10
                        End If
                        If ZE11 < zloN Then
                            zloN = ZE11
                        End If
                        If ZE11 > zhiN Then
                            zhiN = ZE11
                        End If

                        'Eintragung der Lärmwerte in das Gitternetz
                        Tgrid.GridValueXY(ge + IIYmax * dx1, gn + IIXmax * dx1) = Math.Round(Ze10, 2)
                        ' Both writes use one point: the outer counter (over um) offsets the first
                        ' coordinate from ge, the inner (over vm) the second from gn. With dx1 10,
                        ' IIYmax 2, IIXmax 3 that is (ge+20, gn+30); values are rounded to 2
                        ' decimals.
                        Ngrid.GridValueXY(ge + IIYmax * dx1, gn + IIXmax * dx1) = Math.Round(ZE11, 2)

                    End If

                    POLxGrenzA = POLxGrenzA + 1
                Next IIXmax
            Next IIYmax

            ' Saving is reached only after every cell line was read without error.
            Tgrid.Save()
            Ngrid.Save()

            If Sprache = Sprachen.deutsch Then
                MsgBox("Die Lärmkarten (LK_Tag.grd und LK_Nacht.grd) wurden im folgendem Ordner erstellt: " & ProjSetup.General.PathToGridFolder, vbOKOnly + vbInformation)
            Else
                MsgBox("The noise maps (LK_Tag.grd und LK_Nacht.grd) were created in the following folder:  " & ProjSetup.General.PathToGridFolder, vbOKOnly + vbInformation)
            End If

        Catch ex As Exception
            ' Any error, including malformed lines or a missing file, ends up here; the ByRef
            ' bounds keep whatever was reached.
            MsgBox(ex.Message, vbOKOnly + vbCritical)
        End Try
    End Sub
    ''' <summary>
    ''' For version 2004 or later the cell size comes from chars 43-49 of Ze3 (file line index 2).
    ''' Otherwise it comes from chars 93-99 of Ze2 (header, index 1), and if that reads 0 it is the
    ''' span divided by RastNYGL - 1. Example: YLU 1000, YRO 2000, RastNYGL 11 gives 100. Maschenw1
    ''' is ByVal, so changing it here does not affect the caller.
    ''' </summary>
    Public Function BestRasterBreite(Ze2 As String, Ze3 As String, YLU As Single, YRO As Single, RastNYGL As Long,
                                     VersErt As Single, Maschenw1 As Single) As Double 'Version als Eingabeparameter wurde hinzugefügt für den Test.
        If VersErt >= 2004 Then 'Änderung bei der Ausgabe der ert-Datei von SAOS zwischen 2004 und 2008
            Maschenw1 = Val(Mid(Ze3, 43, 7))
            Return Maschenw1
        End If

        Maschenw1 = Val(Mid(Ze2, 93, 7)) 'oder Maschenw und sonst bei SAOS errechnet
        If Maschenw1 = 0 Then Maschenw1 = Abs(YLU - YRO) / (RastNYGL - 1)
        Return Maschenw1
    End Function

    Private Sub OptionsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OptionsToolStripMenuItem.Click
        Options_GUI.ShowDialog()
    End Sub

    ''' <summary>
    ''' Expects four semicolon-separated parts x;y;source EPSG;target EPSG and shows the transformed
    ''' point. CDbl follows the current culture's decimal separator, unlike Val; an empty entry or
    ''' Cancel ends the handler.
    ''' </summary>
    Private Sub CoordTransformPointToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CoordTransformPointToolStripMenuItem.Click

        Dim userinput As String
        userinput = InputBox("Punktkoordinate x;y;EPSG_Base;EPSG_Target eingeben", "Koordinatentransformation", "x;y;EPSG_Base_EPSG_Target")

        If userinput = "" Then Exit Sub

        Dim Para() As String = userinput.Split(";"c)
        Dim Ellipsoid As TGIS_Point = Funktionen.TatukTransformation.Koordinaten_Transformation_Point(TGIS_Utils.GisPoint(CDbl(Para(0)), CDbl(Para(1))), CInt(Para(2)), CInt(Para(3)))
        MsgBox(Ellipsoid.X & "," & Ellipsoid.Y)
    End Sub
    Private Sub KoordTransfTfwDateienToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KoordTransfTfwDateienToolStripMenuItem.Click

        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub
        OpenFileDialog1.Filter = "*.tfw|*.tfw"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = True
        Dim EPSG_Base, EPSG_Target As Integer
        Dim userinput As String
        userinput = InputBox("EPSG_Base;EPSG_Target eingeben", "Koordinatentransformation", "EPSG_Base;EPSG_Target")

        If userinput = "" Then Exit Sub

        Dim Para() As String = userinput.Split(";"c)
        EPSG_Base = CInt(Para(0))
        EPSG_Target = CInt(Para(1))

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim FILE_NAME As String
            For Each FILE_NAME In OpenFileDialog1.FileNames

                Dim einlesen As System.IO.StreamReader
                Dim ze_l As String
                Dim ze_i As Integer
                Dim ZeilenArray As ArrayList
                einlesen = New System.IO.StreamReader(FILE_NAME)
                ze_l = ""
                ZeilenArray = New ArrayList
                Do
                    ze_l = einlesen.ReadLine
                    If ze_l IsNot Nothing Then
                        ZeilenArray.Add(ze_l)
                    End If
                Loop Until ze_l Is Nothing
                einlesen.Close()

                ' Files that do not have exactly six lines are left untouched.
                If ZeilenArray.Count = 6 Then
                    Dim ze1, ze2 As Double
                    ze1 = Val(ZeilenArray(4))
                    ze2 = Val(ZeilenArray(5))

                    Dim Pkt As TGIS_Point = Funktionen.TatukTransformation.Koordinaten_Transformation_Point(TGIS_Utils.GisPoint(ze1, ze2), EPSG_Base, EPSG_Target)

                    Dim Schreiben As System.IO.StreamWriter
                    ' The same file is overwritten, and the new coordinates are written with
                    ' invariant culture so Val reads them back on the next run.
                    Schreiben = New System.IO.StreamWriter(FILE_NAME)
                    Schreiben.WriteLine(ZeilenArray(0))
                    Schreiben.WriteLine(ZeilenArray(1))
                    Schreiben.WriteLine(ZeilenArray(2))
                    Schreiben.WriteLine(ZeilenArray(3))
                    Schreiben.WriteLine(Pkt.X.ToString(System.Globalization.CultureInfo.InvariantCulture))
                    Schreiben.WriteLine(Pkt.Y.ToString(System.Globalization.CultureInfo.InvariantCulture))
                    Schreiben.Close()
                End If

            Next
        End If

    End Sub


    Private Sub CombineShapesWithSameIDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CombineShapesWithSameIDToolStripMenuItem.Click
        CombineShapes_gleiche_ID()
    End Sub
    ''' <summary>
    ''' Switches the map to 3D and exports the field structure of the active layer, which the CType
    ''' cast requires to be a DGN layer.
    ''' </summary>
    Private Sub DgntestToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DgntestToolStripMenuItem.Click
        GIS.View3D = True
        GIS.Update()

        Dim x As TGIS_LayerDGN
        x = CType(GIS.Get(ALayerName), TGIS_LayerDGN)
        x.ExportStructureToFLD()

    End Sub

    Private Sub PixLayernurinPolygonToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PixLayernurinPolygonToolStripMenuItem.Click
        Pixel_Layer_Zeichne_in_Shape()
    End Sub

    Private Sub SetCoordinateSystemToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetCoordinateSystemToolStripMenuItem.Click
        Set_Coordinate_System.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens the view editor for the view named in the combo box; nothing happens when no view is
    ''' selected.
    ''' </summary>
    Private Sub Edit_View_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_View.Click
        If IsNothing(ToolStripComboBox1.SelectedItem) Then Exit Sub
        Set_View.Init_View(ProjSetup.ViewList(CStr(ToolStripComboBox1.SelectedItem)))
        Set_View.ShowDialog()
    End Sub

    ''' <summary>
    ''' Passes a fixed folder path to Funktionen.InfosSammeln.
    ''' </summary>
    Private Sub GPSFotosToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GPSFotosToolStripMenuItem.Click
        Funktionen.InfosSammeln("E:\Rechenmodelle\2016_Kieswerk_Gardadex\Nachtbetrieb\Kieswerk_Pictures")
    End Sub
    ''' <summary>
    ''' Shown modeless, unlike the options and coordinate-system dialogs.
    ''' </summary>
    Private Sub EmissionTableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmissionTableToolStripMenuItem.Click
        Emission_Alle_Quellen.Show()
    End Sub

End Class
