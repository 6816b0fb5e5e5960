Imports System.IO
Imports TatukGIS.NDK

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Karte: Fokus und Maus"

    Private Sub GIS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles GIS.GotFocus
        GIS_Focus = True
    End Sub

    Private Sub GIS_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles GIS.LostFocus
        GIS_Focus = False
    End Sub

    ''' <summary>
    ''' Left button: starts or continues the tool the toolbar has set (point, line, polygon,
    ''' circle, rectangle, split line, ruler, calibration, reference/centre point, move layer), or
    ''' selects the object under the cursor in Select mode. Right button ends a line, polygon or
    ''' split line. Shift draws the next line or polygon segment at a right angle.
    ''' </summary>
    Private Sub GIS_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GIS.MouseDown
        Dim pnt As TGIS_Point = GetKoords(e.X, e.Y)
        Dim RechterWinkel As Boolean = (Control.ModifierKeys And Keys.Shift) = Keys.Shift

        If e.Button = Windows.Forms.MouseButtons.Right Then
            If DigAktiv Then
                If DigLine Then digitizeLine(DigStatus.Ende, pnt)
                If DigPolygon Then digitizePolygon(DigStatus.Ende, pnt)
                If DigSplitLine Then digitizeSplitLine(DigStatus.Ende, pnt)
            End If
            Exit Sub
        End If
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        ' While a shape's vertices are edited (btnEditShp), the press belongs to the map's editor.
        If btnEditShp.Checked And GIS.Mode = TGIS_ViewerMode.Edit Then Exit Sub

        If Ref_CenterPoint Then
            Ref_CenterPoint = False
            ProjSetup.Misc.Center_Point = New PointD(pnt.X, pnt.Y)
            GIS.Update()
        ElseIf Ref_Kali Then
            RefPoints.Add(New PointD(pnt.X, pnt.Y))
            GIS.Update()
        ElseIf Kalibrierung_Linie Or Kalibrierung Then
            KalPoints.Add(pnt)
            KalPointsPixel.Add(e.Location)
            GIS.Update()
            Kalibrieren()
        ElseIf Move_Layer Then
            MovePoints.Add(New PointD(pnt.X, pnt.Y))
            GIS.Update()
            ' The first click is the start and the second the target of the shift.
            If MovePoints.Count = 2 Then
                Funktionen.TatukTransformation.Verschieben(ALayerName, Move_Layer_only_selected_Shapes, MovePoints(1).X - MovePoints(0).X, MovePoints(1).Y - MovePoints(0).Y)
                MovePoints.Clear()
                Move_Layer = False
                GIS.Update()
            End If
        ElseIf GIS.Mode = TGIS_ViewerMode.Select Then
            ' The Dig flags stay set after a tool is left for Select mode, so selection goes first.
            Auswahl_an_Punkt(pnt)
        ElseIf DigSplitLine Then
            If Not DigAktiv Then digitizeSplitLine(DigStatus.Start, pnt)
            digitizeSplitLine(DigStatus.Punkte_hinzufügen, pnt)
        ElseIf DigRect Then
            ' Circle and rectangle end where a drag is released, or at a second click.
            If Not DigAktiv Then digitizeAuswahlRechteck(DigStatus.Start, pnt) Else digitizeAuswahlRechteck(DigStatus.MouseUP, pnt)
        ElseIf DigCircle Then
            If Not DigAktiv Then digitizeCircle(DigStatus.Start, pnt) Else digitizeCircle(DigStatus.MouseUP, pnt)
        ElseIf DigPolygon Then
            ' Select by polygon leaves the map in ZoomEx; digitizePolygon draws in Edit mode.
            If GIS.Mode = TGIS_ViewerMode.ZoomEx Then GIS.Mode = TGIS_ViewerMode.Edit
            If Not DigAktiv Then digitizePolygon(DigStatus.Start, pnt)
            digitizePolygon(DigStatus.Punkte_hinzufügen, pnt, RechterWinkel)
        ElseIf DigLine Then
            If Not DigAktiv Then digitizeLine(DigStatus.Start, pnt)
            digitizeLine(DigStatus.Punkte_hinzufügen, pnt, RechterWinkel)
        ElseIf LinealAnf Then
            ' The ruler runs from the press to the cursor; GIS_OnAfterPaint draws it.
            sPnt = e.Location : ePnt = e.Location
            sTPnt = pnt : eTPnt = pnt
            Lineal = True
        ElseIf DigPoint Then
            ' Checked last: the other tools clear their flag when their shape is done, the point
            ' tool stays on for the next point, so a flag set later belongs to the tool now chosen.
            digitizePoint(pnt)
        End If
    End Sub

    Private Sub GIS_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GIS.MouseMove
        Dim pnt As TGIS_Point = GetKoords(e.X, e.Y)
        Dim RechterWinkel As Boolean = (Control.ModifierKeys And Keys.Shift) = Keys.Shift

        If DigAktiv Then
            If DigSplitLine Then
                digitizeSplitLine(DigStatus.MouseMove, pnt)
            ElseIf DigRect Then
                digitizeAuswahlRechteck(DigStatus.MouseMove, pnt)
            ElseIf DigCircle Then
                digitizeCircle(DigStatus.MouseMove, pnt)
            ElseIf DigPolygon Then
                digitizePolygon(DigStatus.MouseMove, pnt, RechterWinkel)
            ElseIf DigLine Then
                digitizeLine(DigStatus.MouseMove, pnt, RechterWinkel)
            End If
        ElseIf Lineal Then
            ePnt = e.Location
            eTPnt = pnt
            GIS.Invalidate()
        End If
    End Sub

    Private Sub GIS_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GIS.MouseUp
        Dim pnt As TGIS_Point = GetKoords(e.X, e.Y)
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub

        ' A release at the start point is a click: the shape then waits for the second click.
        If DigAktiv AndAlso (DigCircle Or DigRect) AndAlso TGIS_Utils.GisLineLength(PointList(0), pnt) > 0 Then
            If DigRect Then
                digitizeAuswahlRechteck(DigStatus.MouseUP, pnt)
            ElseIf DigCircle Then
                digitizeCircle(DigStatus.MouseUP, pnt)
            End If
        ElseIf Lineal Then
            eTPnt = pnt
            StatusLabel2.Text = "L: " & Math.Round(TGIS_Utils.GisLineLength(sTPnt, eTPnt), 2)
            Lineal = False
            GIS.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Selects the object of the legend's layer nearest to pnt (within 5 pixels) and shows it in
    ''' the object table, as Show_Next_Prev_SelectedShape does for a found object.
    ''' </summary>
    Private Sub Auswahl_an_Punkt(ByVal pnt As TGIS_Point)
        Dim Lay As TGIS_LayerVector = TryCast(GIS_Legend.GIS_Layer, TGIS_LayerVector)
        If IsNothing(Lay) Then Exit Sub
        Dim Shp As TGIS_Shape = Lay.Locate(pnt, 5 / GIS.Zoom)

        Lay.DeselectAll()
        Call ClearShpTab()
        If Not IsNothing(Shp) Then
            Shp = Shp.MakeEditable
            Shp.IsSelected = True
            Lbl_Sel_Shp_LayerName.Text = Lay.Name
            cmbShpId.Items.Add(Shp.Uid)
            cmbShpId.SelectedIndex = 0
        End If
        GIS.Update()
    End Sub

    ''' <summary>
    ''' Georeferences the legend's image layer from the clicked points. Distance calibration
    ''' (Kalibrierung_Linie) takes two points and their true distance and scales the image about
    ''' its lower left corner. The 3-point calibration (Kalibrierung) asks the true coordinates of
    ''' the three points in RefKoordinaten and places the image by SaosKalibrierung, rotation included.
    ''' </summary>
    Private Sub Kalibrieren()
        Dim Bild As TGIS_LayerPixel = TryCast(GIS_Legend.GIS_Layer, TGIS_LayerPixel)
        If IsNothing(Bild) Then Exit Sub
        Dim Ext As TGIS_Extent = Bild.Extent

        If Kalibrierung_Linie Then
            If KalPoints.Count < 2 Then Exit Sub
            Dim Gemessen As Double = TGIS_Utils.GisLineLength(KalPoints(0), KalPoints(1))
            Dim Wahr As Double = Val(InputBox(If(Sprache = Sprachen.deutsch, "Abstand der Punkte in m:", "Distance of the points in m:"), "Kalibrierung", "").Replace(",", "."))
            If Gemessen > 0 And Wahr > 0 Then
                Dim f As Double = Wahr / Gemessen
                Set_Image_Extent(Bild.Name, Ext.XMin, Ext.YMin, (Ext.XMax - Ext.XMin) * f, (Ext.YMax - Ext.YMin) * f, True)
            End If
            Kalibrierung_Linie = False
            KalPoints.Clear()
            KalPointsPixel.Clear()
            GIS.Update()
            Exit Sub
        End If

        ' 3-point calibration: after the third point RefKoordinaten takes the true coordinates of all three.
        If KalPoints.Count < 3 Then Exit Sub
        Dim Eingabe As New RefKoordinaten
        Eingabe.InitKoordinates(New PointD(KalPoints(0).X, KalPoints(0).Y), New PointD(KalPoints(1).X, KalPoints(1).Y), New PointD(KalPoints(2).X, KalPoints(2).Y))
        If Eingabe.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim Soll As New List(Of PointD)
            For i As Integer = 0 To 2
                Soll.Add(New PointD(Val(CStr(Eingabe.DataGridView1.Item(1, i).Value).Replace(",", ".")), Val(CStr(Eingabe.DataGridView1.Item(2, i).Value).Replace(",", "."))))
            Next
            ' The clicked points as pixels of the image from its upper left corner, rows downward (Georef_Map takes pixel
            ' 0/0 as the upper left corner), fitted to their true coordinates.
            Dim Pixel As List(Of Point) = KalPoints.ConvertAll(Function(p) New Point(CInt((p.X - Ext.XMin) / (Ext.XMax - Ext.XMin) * Bild.BitWidth), CInt((Ext.YMax - p.Y) / (Ext.YMax - Ext.YMin) * Bild.BitHeight)))
            Dim Kal As New SaosKalibrierung(Pixel(0), Pixel(1), Pixel(2), Soll(0), Soll(1), Soll(2), Bild.BitHeight, Bild.BitWidth)
            Dim Plan As String = Kal.Georef_Map(Bild.Path)
            If Plan <> "" Then
                ' The placed plan (a turned copy "_gref" or the image itself, with its world file) replaces the unplaced one.
                LayerV.LayerListe.Remove(Bild.Name)
                GIS.Delete(Bild.Name)
                ImportImage(Plan, True, False)
            End If
        End If
        Kalibrierung = False
        KalPoints.Clear()
        KalPointsPixel.Clear()
        GIS.Update()
    End Sub

#End Region

#Region "Menü"

    Private Sub NewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewToolStripMenuItem.Click
        Me.SaveFileDialog1.Filter = ".MKS|*.MKS"
        Me.SaveFileDialog1.FileName = ""
        If Me.SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            CreateNewProject(Me.SaveFileDialog1.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Imports a vector file of any format the GIS reads. Shapefiles go through
    ''' ImportShapeLayer; other formats are copied into the project's shape folder and added as a
    ''' layer without object type, as the NRW building import does.
    ''' </summary>
    Private Sub VectorDataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VectorDataToolStripMenuItem.Click
        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub

        OpenFileDialog1.Filter = "Vector data (*.shp;*.dxf;*.mif;*.gml;*.kml;*.dgn;*.gpx;*.osm)|*.shp;*.dxf;*.mif;*.gml;*.kml;*.dgn;*.gpx;*.osm|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = False
        If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub

        Dim FileInfo As New FileInfo(OpenFileDialog1.FileName)
        If FileInfo.Extension.ToLower = ".shp" Then
            ImportShapeLayer(FileInfo.FullName)
            Exit Sub
        End If

        If Not Directory.Exists(ProjSetup.General.PathToShpFolder) Then Directory.CreateDirectory(ProjSetup.General.PathToShpFolder)
        If FileInfo.DirectoryName <> ProjSetup.General.PathToShpFolder Then
            Funktionen.CopyFilesAllExtentions(FileInfo.FullName, ProjSetup.General.PathToShpFolder)
        End If
        Dim pathToLayer As String = ProjSetup.General.PathToShpFolder & "\" & FileInfo.Name

        Try
            Dim Lay As TGIS_LayerVector = TryCast(TGIS_Utils.GisCreateLayer(Path.GetFileName(pathToLayer), pathToLayer), TGIS_LayerVector)
            If IsNothing(Lay) Then Exit Sub
            If LayerV.LayerListe.ContainsKey(Lay.Name) Then
                MsgBox("Layer exists, please remove layer from project!")
                Exit Sub
            End If
            Lay.Open()
            GIS.Add(Lay)

            Dim LayerType As TatukLayerTypes = TatukLayerTypes.Unknown
            [Enum].TryParse("Layer" & FileInfo.Extension.TrimStart("."c), True, LayerType)
            Dim newLayer As New Layer
            newLayer.LayerName = Lay.Name
            newLayer.LayerDateiname = Lay.Path
            newLayer.Objektart = Objektarten.Nicht_Zugewiesen
            newLayer.TatukLayerType = LayerType
            LayerV.LayerListe.Add(newLayer.LayerName, newLayer)

            GIS_Legend.GIS_Viewer = GIS
            GIS_Legend.GIS_Layer = Lay
            GIS_Legend.Update()
            GIS.VisibleExtent = Lay.Extent
            GIS.Update()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub WGSLuxToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WGSLuxToolStripMenuItem.Click
        Import_OSM_Lux()
    End Sub

#End Region

End Class
