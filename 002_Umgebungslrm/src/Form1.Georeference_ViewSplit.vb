' Routes menu, button, checkbox and key events of the main map form to map operations, calibration
' setup, calculations, view handling and shape clean-up. Most handlers act on the layer named by
' ALayerName or the layer picked in GIS_Legend, and the GIS viewer is refreshed with Update after
' changes. Calibration handlers only prepare state: they reset KalPoints and KalPointsPixel and
' set the Kalibrierung or Kalibrierung_Linie flag. Layer bookkeeping runs through
' LayerV.LayerListe, and saved views through ProjSetup.ViewList and ToolStripComboBox1, which must
' stay in step when a view is added.
Option Explicit On
Imports Eval3
Imports System.IO
Imports Microsoft.Win32
Imports TatukGIS.NDK
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Declarations"

#End Region

#Region "Allgemein/Windows"

    ''' <summary>
    ''' Starts calibration only for a pixel layer: TryCast yields Nothing for vector layers or when
    ''' no layer is picked, which leads to the prompt. Both lists are recreated empty so points from
    ''' an earlier run are not mixed in; KalPoints holds map coordinates and KalPointsPixel the
    ''' matching screen points.
    ''' </summary>
    Private Sub SimpleGeoreferenceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SimpleGeoreferenceToolStripMenuItem.Click
        Dim tmpString As String

        If Sprache = Sprachen.deutsch Then
            tmpString = "Bitte ein Bild-Layer auswählen."
        Else
            tmpString = "Please select a Image_Layer"
        End If

        ' If GIS_Legend itself is Nothing, the exception is caught and the same prompt is shown.
        Try

            Dim AktLayerBitMap As TatukGIS.NDK.TGIS_LayerPixel = TryCast(GIS_Legend.GIS_Layer, TatukGIS.NDK.TGIS_LayerPixel)

            If Not IsNothing(AktLayerBitMap) Then

                GIS.Mode = TatukGIS.NDK.TGIS_ViewerMode.[Select]
                KalPoints = New List(Of TGIS_Point)
                KalPointsPixel = New List(Of Point)

                Kalibrierung_Linie = True

            Else
                MsgBox(tmpString, MsgBoxStyle.Information)
            End If

        Catch ex As Exception

            MsgBox(tmpString, MsgBoxStyle.Information)

        End Try
    End Sub

    ''' <summary>
    ''' Four-point calibration of a plan. The type test compares the name of the layer's immediate
    ''' base class, so only classes that derive directly from TGIS_LayerPixel pass; a layer whose
    ''' own type is TGIS_LayerPixel does not.
    ''' </summary>
    Private Sub GeoreferenceImageLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GeoreferenceImageLayerToolStripMenuItem.Click

        'Kalibrieren eine Bildes oder eines Scanplans um ohne Georeferenz-Informationen
        '4 Punkte Kalibrieren

        If IsNothing(GIS_Legend) Then Exit Sub

        If GIS_Legend.GIS_Layer.GetType.BaseType.Name = "TGIS_LayerPixel" Then

            Dim tmpExtent As TGIS_Extent = GIS_Legend.GIS_Layer.Extent

            ' Calibration goes ahead when XMin or YMin of the layer extent is 0.0; otherwise the
            ' message asks to reload the plan and delete existing world files, and nothing
            ' changes.
            If tmpExtent.XMin = 0.0 Or GIS_Legend.GIS_Layer.Extent.YMin = 0.0 Then

                GIS.Mode = TGIS_ViewerMode.[Select]
                KalPoints = New List(Of TGIS_Point)
                KalPointsPixel = New List(Of Point)

                Kalibrierung = True

            Else
                MsgBox("Die XMin- und YMin-Koordinaten des Plans müssen beim Beginn der Kalibrierung 0 sein! Entfernen Sie den Plan und laden Sie den Plan neu ein. Bestehende Kalibrier-Dateien mit der Endung: .trn, .jgw, .pgw, bpw, .tfw müssen zuvor gelöscht werden.", MsgBoxStyle.Critical, "Kalibrierung")
                Exit Sub
            End If

        Else

            If Sprache = Sprachen.deutsch Then
                MsgBox("Bitte ein Bild-Layer auswählen.", MsgBoxStyle.Information)
            Else
                MsgBox("Please select a Image_Layer", MsgBoxStyle.Information)
            End If

            Exit Sub
        End If

    End Sub

    Private Sub SelectApepToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectApepToolStripMenuItem.Click
        Dim tmpCoord As TGIS_CSCoordinateSystem
        ' Assigns the coordinate system with EPSG code 31467 to the viewer; Update redraws with
        ' it.
        tmpCoord = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(31467)

        GIS.CS = tmpCoord

        GIS.Update()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' Applies the four numeric up-down values to the active layer as left X, left Y, width and
        ' height.
        Set_Image_Extent(ALayerName, Convert.ToDouble(Image_Left_X_NUD.Value), Convert.ToDouble(Image_Left_Y_NUD.Value), Convert.ToDouble(Image_W_NUD.Value), Convert.ToDouble(Image_H_NUD.Value), True)
    End Sub

    Private Sub AboutMAPANDGISToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutMAPANDGISToolStripMenuItem.Click
        AboutBox1.ShowDialog()
    End Sub

#End Region

#Region "Datenexport"

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        ' The preview starts from the extent currently visible in the viewer.
        PrintPreview.PrintExtent = GIS.VisibleExtent
        PrintPreview.ShowDialog()
    End Sub

    Private Sub ExportImageToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportImageToolStripMenuItem1.Click
        Dim SaveDlg As New SaveFileDialog

        SaveDlg.Filter = "*.bmp|*.bmp|*.jpg|*.jpg|*.png|*.png|*.tif|*.tif"
        SaveDlg.DefaultExt = ".png"
        ' FilterIndex is 1-based, so 3 preselects the PNG entry, matching DefaultExt.
        SaveDlg.FilterIndex = 3

        If SaveDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then

            ' Export is prepared with the chosen file name only after OK; on cancel the dialog is
            ' just disposed.
            ImageExport.InitExport(SaveDlg.FileName)
            ImageExport.ShowDialog()

        End If

        SaveDlg.Dispose()

    End Sub

#End Region

#Region "Layermanagement"

    Private Sub DeleteLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteLayerToolStripMenuItem.Click, Delete_Layer.Click
        DeleteLayer()
    End Sub

#End Region

#Region "Raster2Shape"

    Private Sub ExportZPointsToQSIToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportZPointsToQSIToolStripMenuItem.Click
        ' Whatever EnterLayerName returns is passed straight on as the target layer name.
        Dim tmpstring As String = EnterLayerName()
        ConvertToZPoints(tmpstring)
    End Sub

#End Region

#Region "Selektion"

    Private Sub SelectWithShapeToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectWithShapeToolStripMenuItem1.Click
        SelectShapesWithSelectedShape()
    End Sub

    Private Sub SelectAllShapesActiveLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectAllShapesActiveLayerToolStripMenuItem.Click
        AuswahlAlles()
    End Sub

    Private Sub DeselectAllShapesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeselectAllShapesToolStripMenuItem.Click
        ' The selection is cleared first, then the shape attribute table is emptied so it no
        ' longer shows the old shapes.
        DeselectAllShapes()
        ClearShpTab()
    End Sub

#End Region

#Region "Analyse"

    Private Sub CreateRasterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateRasterToolStripMenuItem.Click
        SetProjectExtent.ShowDialog()
    End Sub

    ''' <summary>
    ''' Merges shapes of the layer "SuperGrid" in two VAL bands and adds each merged shape back to
    ''' the same layer; the source shapes stay. Example: VAL 281 joins the first band, 282 and 285
    ''' the second, 280 and 286 neither.
    ''' </summary>
    Private Sub UnionOnListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UnionOnListToolStripMenuItem.Click

        Dim uName As TatukGIS.NDK.TGIS_Shape
        Dim aLayer As TatukGIS.NDK.TGIS_LayerVector = CType(GIS.Get("SuperGrid"), TatukGIS.NDK.TGIS_LayerVector)

        Dim sList As ArrayList = New ArrayList

        Dim t As TGIS_Topology = New TGIS_Topology

        ' FindFirst/FindNext walk every shape in the layer extent that matches the SQL filter,
        ' collecting them for the union.
        uName = aLayer.FindFirst(aLayer.Extent, "VAL >280 and val <282")
        While Not IsNothing(uName)
            sList.Add(uName)

            uName = aLayer.FindNext

        End While

        ' UnionOnList may return Nothing, for example when no shape matched; then nothing is
        ' added. Simplify(10) thins the merged outline with tolerance 10 in layer units.
        uName = t.UnionOnList(sList)
        If Not IsNothing(uName) Then
            uName = uName.Simplify(10)

            aLayer.AddShape(uName)
        End If

        ' The list is emptied so the second band is unioned without the first band's shapes; the
        ' topology object is reused.
        sList.Clear()

        uName = aLayer.FindFirst(aLayer.Extent, "VAL >=282 and val <=285")
        While Not IsNothing(uName)
            sList.Add(uName)

            uName = aLayer.FindNext

        End While

        uName = t.UnionOnList(sList)
        If Not IsNothing(uName) Then
            uName = uName.Simplify(10)

            aLayer.AddShape(uName)
        End If

    End Sub

    Private Sub RecalcEmissionToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecalcEmissionToolStripMenuItem.Click

        ' Runs only for layers accepted as source layers; then every shape of the layer is passed
        ' by Uid to Show_Edit_Window in turn, with the same two flags each time.
        If LayerV.Is_Valid_Quellen_Layer(ALayerName) Then

            Dim aLayer As TatukGIS.NDK.TGIS_LayerVector = CType(GIS.Get(ALayerName), TatukGIS.NDK.TGIS_LayerVector)

            Dim NewUName As TatukGIS.NDK.TGIS_Shape = aLayer.FindFirst(aLayer.Extent)

            While Not IsNothing(NewUName)
                Show_Edit_Window(ALayerName, NewUName.Uid, False, True)

                NewUName = aLayer.FindNext
            End While

        End If

    End Sub

#End Region

#Region "Projekte"

    ''' <summary>
    ''' These hover and leave handlers carry no Handles clause, so they run only once attached with
    ''' AddHandler. Each shows the preview for the recent file stored in its settings slot.
    ''' </summary>
    Private Sub MenuFile1_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowHoverProjektImage(My.Settings.OpendFile1)
    End Sub

    Private Sub MenuFile2_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowHoverProjektImage(My.Settings.OpendFile2)
    End Sub

    Private Sub MenuFile3_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowHoverProjektImage(My.Settings.OpendFile3)
    End Sub

    Private Sub MenuFile4_MouseHover(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ShowHoverProjektImage(My.Settings.OpendFile4)
    End Sub

    ''' <summary>
    ''' Closes the preview and clears hovPic; the Nothing check lets a leave without a preceding
    ''' hover pass harmlessly.
    ''' </summary>
    Private Sub MenuFile1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not IsNothing(hovPic) Then
            hovPic.Close()
            hovPic = Nothing
        End If
    End Sub

    Private Sub MenuFile2_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not IsNothing(hovPic) Then
            hovPic.Close()
            hovPic = Nothing
        End If
    End Sub

    Private Sub MenuFile3_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not IsNothing(hovPic) Then
            hovPic.Close()
            hovPic = Nothing
        End If
    End Sub

    Private Sub MenuFile4_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not IsNothing(hovPic) Then
            hovPic.Close()
            hovPic = Nothing
        End If
    End Sub

#End Region

#Region "Berechnungen"

    Private Sub VBEBBelastetenzahlenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VBEBBelastetenzahlenToolStripMenuItem.Click
        BerechnungsInfo.Show()
        ' The info window is shown before initCalculation is called with the calculation key.
        BerechnungsInfo.initCalculation("VBEB")
    End Sub

    Private Sub ConvertGridToAreaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ConvertGridToAreaToolStripMenuItem.Click
        ConvertGrid_to_Area.ShowDialog()
    End Sub

    Private Sub WMSServiceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WMSServiceToolStripMenuItem.Click
        WMS_Server_List.ShowDialog()
    End Sub

    ''' <summary>
    ''' Adds a web tile layer from a path typed by the user and registers it in LayerV.LayerListe
    ''' under the layer's name as an unassigned WMS-type entry. Any failure in opening, adding or
    ''' registering is shown as a message; the viewer is redrawn in either case.
    ''' </summary>
    Private Sub TileMapServiceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TileMapServiceToolStripMenuItem.Click

        Dim tmsLayer As New TGIS_LayerWebTiles
        Try
            ' InputBox returns an empty string on cancel, so opening then runs with an empty path.
            Dim tmpPath As String = InputBox("Path to Tile Map Service", "Tile Map Service")

            tmsLayer.Path = tmpPath
            tmsLayer.Open()

            Dim tmpCoord As TGIS_CSCoordinateSystem = TGIS_CSFactory.ByEPSG(31467)

            GIS.Add(tmsLayer)

            Dim n_Layer As New Layer
            n_Layer.LayerName = tmsLayer.Name
            n_Layer.LayerDateiname = tmsLayer.Path

            n_Layer.Objektart = Objektarten.Nicht_Zugewiesen
            n_Layer.TatukLayerType = TatukLayerTypes.LayerWMS
            LayerV.LayerListe.Add(n_Layer.LayerName, n_Layer)

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

        GIS.Update()

    End Sub

    ''' <summary>
    ''' Copies the project's two road noise grids into a temp folder under the user's application
    ''' data and then starts the "VBEB_LK" calculation. Example: results folder C:\R and project P
    ''' give C:\R\P_Road_DEN.grd and C:\R\P_Road_N.grd, copied as VBEB_DEN.grd and VBEB_N.grd.
    ''' </summary>
    Private Sub VBEBBelastetenzahlenfromNoiseMapToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VBEBBelastetenzahlenfromNoiseMapToolStripMenuItem.Click

        'ASCI GRID Files Day Evening Nacht: the project's road noise maps, as the grid calculation writes them
        Dim Source As String = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Road_DEN.grd"
        Dim Source2 As String = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Road_N.grd"

        Dim aUsersShellDir As String
        aUsersShellDir = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData

        Try
            ' The temp folder is created on first use; CreateDirectory also creates missing parent
            ' folders.
            If Not Directory.Exists(aUsersShellDir & "\temp") Then
                Dim ordner As DirectoryInfo
                ordner = Directory.CreateDirectory(aUsersShellDir & "\temp")
            End If

            Dim File As New IO.FileInfo(Source)
            ' The True argument overwrites copies left by a previous run, so the fixed target
            ' names always hold the latest grids.
            File.CopyTo(aUsersShellDir & "\temp\VBEB_DEN.grd", True)

            Dim File2 As New IO.FileInfo(Source2)
            File2.CopyTo(aUsersShellDir & "\temp\VBEB_N.grd", True)

        Catch ex As Exception
            ' If the folder or either copy fails, the calculation is not started and the error is
            ' shown.
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try


        BerechnungsInfo.Show()
        BerechnungsInfo.initCalculation("VBEB_LK")


    End Sub

    Private Sub CenterToPointToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CenterToPointToolStripMenuItem.Click

        ' The input is prefilled with the current centre as "X;Y".
        Dim tmpInputString As String = InputBox("Center to Point", "Center to Point", GIS.CenterPtg.X & ";" & GIS.CenterPtg.Y)
        ' On cancel InputBox returns an empty string, which splits into one element and ends at
        ' the length check below.
        If IsNothing(tmpInputString) Then Exit Sub

        Dim values() As String = tmpInputString.Split(";"c)

        ' Exactly one semicolon is required; "3500000;5400000" centres on (3500000, 5400000),
        ' while "1;2;3" is ignored.
        If values.Length <> 2 Then Exit Sub

        ' Val reads the leading numeric part with a dot as decimal separator and yields 0 for text
        ' that does not start with a number.
        Dim tmpX As Double = Val(values(0))
        Dim tmpY As Double = Val(values(1))

        GIS.Center = TGIS_Utils.GisPoint(tmpX, tmpY)

        GIS.Update()
    End Sub

#End Region

#Region "Cad"

#End Region


#Region "TGIS_Legend"
    ''' <summary>
    ''' Switches the legend between grouped display and a flat layer list.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        If CheckBox2.Checked Then
            GIS_Legend.Mode = TatukGIS.NDK.WinForms.TGIS_ControlLegendMode.Groups
        Else
            GIS_Legend.Mode = TatukGIS.NDK.WinForms.TGIS_ControlLegendMode.Layers
        End If
    End Sub
#End Region

#Region "Neu"

    ''' <summary>
    ''' Rebuilds the legend groups: all groups are removed, seven fixed groups are created, and each
    ''' registered layer is placed by its Objektart. Group names must match the strings used in the
    ''' Case branches, since groups are looked up by name.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        GIS.Hierarchy.ClearGroups()


        GIS.Hierarchy.CreateGroup("-Immissionsorte-")
        GIS.Hierarchy.CreateGroup("-Gebäude-")
        GIS.Hierarchy.CreateGroup("-Schirme-")
        GIS.Hierarchy.CreateGroup("-Punktquellen-")
        GIS.Hierarchy.CreateGroup("-Linienquellen-")
        GIS.Hierarchy.CreateGroup("-Lärmkarten-")
        GIS.Hierarchy.CreateGroup("-Pläne-")

        For Each entry As KeyValuePair(Of String, Layer) In LayerV.LayerListe

            Dim LayerName As String = entry.Key
            Dim AktLayer As TGIS_LayerAbstract = GIS.Get(LayerName)

            Select Case entry.Value.Objektart
                Case Objektarten.Immissionspunkte

                    GIS.Hierarchy.Groups("-Immissionsorte-").AddLayer(AktLayer)
                Case Objektarten.Gebäude

                    GIS.Hierarchy.Groups("-Gebäude-").AddLayer(AktLayer)
                Case Objektarten.Schallschirme

                    GIS.Hierarchy.Groups("-Schirme-").AddLayer(AktLayer)
                Case Objektarten.Punktquelle

                    GIS.Hierarchy.Groups("-Punktquellen-").AddLayer(AktLayer)
                Case Objektarten.Linienquelle

                    GIS.Hierarchy.Groups("-Linienquellen-").AddLayer(AktLayer)
                Case Objektarten.Lärmkarte

                    GIS.Hierarchy.Groups("-Lärmkarten-").AddLayer(AktLayer)
                ' Unassigned layers go to the plans group only when they are pixel layers;
                ' unassigned vector layers, and kinds not listed here, stay outside every group.
                Case Objektarten.Nicht_Zugewiesen
                    Dim AktLayerBitMap As TatukGIS.NDK.TGIS_LayerPixel = TryCast(AktLayer, TatukGIS.NDK.TGIS_LayerPixel)
                    If Not IsNothing(AktLayerBitMap) Then
                        GIS.Hierarchy.Groups("-Pläne-").AddLayer(AktLayer)
                    End If

            End Select
        Next

        ' Both the viewer and the legend are updated so the new grouping shows at once.
        GIS.Update()
        GIS_Legend.Update()

    End Sub

    Private Sub ImportMissingDBaseEntraysToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportMissingDBaseEntraysToolStripMenuItem.Click
        Funktionen.ImportMissing_dBase_Links(ALayerName)
    End Sub

    ''' <summary>
    ''' Repaints the shape attribute table whenever the panel holding it changes size.
    ''' </summary>
    Private Sub Panel2_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Panel2.Resize

        If TabShpInfo.ScrollBars = ScrollBars.Vertical Then
        End If

        TabShpInfo.Refresh()

    End Sub

#End Region


#Region "GPS"

#End Region

#Region "Viewsplit"

    Private Sub GPSToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GPSToolStripMenuItem1.Click
        GPS_Setup.Show()
    End Sub

    ''' <summary>
    ''' Splits the selected view into a 2 by 2 grid of new views named Name(n_4). Example: extent
    ''' XMin 0, YMin 0, lengths 100 by 60 gives Xdiff 50, Ydiff 30; i=1, j=1 is (0,0)-(50,30) as
    ''' (1_4), i=1, j=2 is (0,30)-(50,60) as (2_4), i=2, j=1 is (50,0)-(100,30) as (3_4).
    ''' </summary>
    Private Sub ViewAufteilenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewAufteilenToolStripMenuItem.Click

        Dim OrigViewName As String = ToolStripComboBox1.SelectedItem
        Dim Size As Extent_Struct = ProjSetup.ViewList(ToolStripComboBox1.SelectedItem).Extent
        Dim aoben_views As Integer = 2
        Dim abreit_views As Integer = 2
        Dim Xdiff As Double = Size.X_Lengt / aoben_views
        Dim Ydiff As Double = Size.Y_Lengt / abreit_views
        Dim Viewcounter As Integer = 1
        For i As Integer = 1 To aoben_views
            For j As Integer = 1 To abreit_views
                Dim tmpsize As Extent_Struct
                tmpsize.Prepare(Size.XMin + (i - 1) * Xdiff, Size.YMin + (j - 1) * Ydiff, Size.XMin + i * Xdiff, Size.YMin + j * Ydiff)
                ' A tile whose name already exists is skipped, so repeating the split adds no
                ' duplicates; the counter still advances so each name stays tied to its grid
                ' position.
                If Not ProjSetup.ViewList.ContainsKey(OrigViewName & "(" & Viewcounter & "_" & aoben_views * abreit_views & ")") Then
                    Dim tmpView As New ViewClass
                    tmpView.Extent = tmpsize
                    tmpView.Name = OrigViewName & "(" & Viewcounter & "_" & aoben_views * abreit_views & ")"
                    ' The name goes into the combo box only when AddView accepts the view, keeping
                    ' the list in step with ProjSetup.ViewList.
                    If ProjSetup.AddView(tmpView) Then
                        ToolStripComboBox1.Items.Add(tmpView.Name)
                        set_toolstripcombobaox_width()
                    End If
                End If
                Viewcounter += 1
            Next
        Next
    End Sub

    ''' <summary>
    ''' Sets the drop-down width to the widest measured item text so long view names are not cut
    ''' off. With no items the width becomes 0; any exception leaves the previous width in place.
    ''' </summary>
    Public Sub set_toolstripcombobaox_width()
        Try
            Dim maxwidth As Integer = 0
            Using bx As Graphics = Me.CreateGraphics
                For i = 0 To ToolStripComboBox1.Items.Count - 1
                    Dim cursize As SizeF = bx.MeasureString(ToolStripComboBox1.Items(i).ToString, ToolStripComboBox1.Font)
                    maxwidth = Math.Max(maxwidth, cursize.Width)
                Next
            End Using
            ToolStripComboBox1.DropDownWidth = maxwidth
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter in any of the three circle text boxes (radius, X, Y) draws the circle from their
    ''' contents; the handler marks every key as handled.
    ''' </summary>
    Private Sub TSTBx_Circle_Rad_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TSTBx_Circle_Rad.KeyDown
        e.Handled = True
        If e.KeyCode = Keys.Enter Then DigCirclebyTextInput()
    End Sub

    Private Sub TSTBx_CircleX_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TSTBx_CircleX.KeyDown
        e.Handled = True
        If e.KeyCode = Keys.Enter Then DigCirclebyTextInput()
    End Sub

    Private Sub TSTBx_CircleY_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TSTBx_CircleY.KeyDown
        e.Handled = True
        If e.KeyCode = Keys.Enter Then DigCirclebyTextInput()
    End Sub

    Private Sub ExportMetadataToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportMetadataToolStripMenuItem.Click
        Funktionen.ExportMetadata(ALayerName)
    End Sub

    Private Sub CalcXMLToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcXMLToolStripMenuItem.Click
        Dim OpenDlg As New OpenFileDialog

        ' "." starts the dialog in the current working directory; RestoreDirectory puts that
        ' directory back after the dialog closes.
        OpenDlg.InitialDirectory = "."
        OpenDlg.Filter = "*.XML|*.XML"
        OpenDlg.FilterIndex = 1
        OpenDlg.RestoreDirectory = True

        If OpenDlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ImportCalcXML(OpenDlg.FileName)
        End If
    End Sub

    ''' <summary>
    ''' For the current row of the shape table, reads the path from the second cell, shows the
    ''' player program's icon on the button and starts that program with the path as argument.
    ''' Nothing happens when no row is current; any failure is shown as a message.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Dim SchallproduId As String
        Dim mPath As String

        Try

            If Not IsNothing(TabShpInfo.CurrentRow) Then

                SchallproduId = Convert.ToString(TabShpInfo.CurrentRow.Cells(0).Value)
                mPath = Convert.ToString(TabShpInfo.CurrentRow.Cells(1).Value)

                Dim count As IntPtr = Funktionen.ExtractIcon(Me.Handle, "C:\Programme\VideoLAN\VLC\vlc.exe", 0)

                ' ExtractIcon returns 0 or 1 when no icon is obtained, so both are excluded before
                ' the handle is wrapped.
                If count <> IntPtr.Zero And count <> New IntPtr(1) Then
                    Dim ico As Icon = Icon.FromHandle(count)
                    Dim oldImage As Image = Button4.BackgroundImage
                    ' ToBitmap makes the button image independent of the icon handle, so the icon
                    ' and its handle can be released; the replaced image is disposed afterwards.
                    Button4.BackgroundImage = ico.ToBitmap
                    ico.Dispose()
                    DestroyIconHandle(count)
                    If Not IsNothing(oldImage) Then oldImage.Dispose()
                End If

                Dim startInfo As ProcessStartInfo = New ProcessStartInfo()
                Dim strCommandParameters As String = mPath
                If Not String.IsNullOrEmpty(strCommandParameters) Then
                    ' The path is wrapped in quotes with inner quotes removed, so a path with
                    ' spaces arrives as one argument, e.g. C:\Video Files\a.mp4 becomes "C:\Video
                    ' Files\a.mp4". An empty path passes no argument.
                    strCommandParameters = """" & strCommandParameters.Replace("""", "") & """"
                End If
                startInfo.Arguments = strCommandParameters
                startInfo.FileName = "C:\Programme\VideoLAN\VLC\vlc.exe"
                Process.Start(startInfo)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Finds shapes in the active SHP layer with any vertex Z below 0.0 or above 1000.0, selects
    ''' them and lists their Uids in cmbShpId after "All". Comparisons are strict: Z exactly 0 or
    ''' 1000 is not flagged, while a shape with vertices at Z 5 and 1200 is.
    ''' </summary>
    Private Sub HöhentestToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles HöhentestToolStripMenuItem.Click
        'wir öffnen einen shape-layer
        Dim aShape As TatukGIS.NDK.TGIS_Shape
        Dim aLayer As TatukGIS.NDK.TGIS_LayerSHP = New TatukGIS.NDK.TGIS_LayerSHP

        Dim PointList As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

        ' CType yields Nothing when no layer has that name, which ends the handler; a layer of
        ' another type raises an exception.
        aLayer = CType(GIS.Get(ALayerName), TatukGIS.NDK.TGIS_LayerSHP)

        If Not IsNothing(aLayer) Then

            Dim Hoehe As Double = 1000.0
            Dim tiefe As Double = 0.0

            Dim i As Integer
            Dim anumpoints As Integer

            cmbShpId.Items.Clear()
            cmbShpId.Items.Add("All")

            Lbl_Sel_Shp_LayerName.Text = ALayerName

            For Each aShape In aLayer.Loop()
                For p As Integer = 0 To aShape.GetNumParts - 1
                    ' A part with no points gives -1 here, so the vertex loop is skipped for it.
                    anumpoints = aShape.GetPartSize(p) - 1

                    For i = 0 To anumpoints

                        Dim point As TatukGIS.NDK.TGIS_Point3D = aShape.GetPoint3D(p, i)

                        If point.Z < tiefe Then

                            ' The dictionary keyed by Uid makes sure a shape with several
                            ' out-of-range vertices is listed only once.
                            If Not PointList.ContainsKey(aShape.Uid) Then
                                PointList.Add(aShape.Uid, aShape.Uid)
                            End If

                        End If
                        If point.Z > Hoehe Then

                            If Not PointList.ContainsKey(aShape.Uid) Then
                                PointList.Add(aShape.Uid, aShape.Uid)
                            End If

                        End If
                    Next
                Next


            Next


            For Each entry As KeyValuePair(Of Integer, Integer) In PointList
                aShape = aLayer.GetShape(entry.Value)

                If Not IsNothing(aShape) Then
                    ' Selection is set on the shape returned by MakeEditable, and that shape's Uid
                    ' is listed.
                    aShape = aShape.MakeEditable
                    aShape.IsSelected = True
                    cmbShpId.Items.Add(aShape.Uid)
                End If
            Next

        End If

    End Sub


    ''' <summary>
    ''' Reduces every shape of the active SHP layer that has more than one part to its first part
    ''' only, then selects it and lists its Uid in cmbShpId. Example: an outer ring of five points
    ''' plus a second ring of four becomes a single part with the five points.
    ''' </summary>
    Private Sub EntferneShpSubstrukturenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EntferneShpSubstrukturenToolStripMenuItem.Click
        Dim aShape As TatukGIS.NDK.TGIS_Shape

        Dim aLayer As TatukGIS.NDK.TGIS_LayerSHP = New TatukGIS.NDK.TGIS_LayerSHP

        Dim PointList As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)

        aLayer = CType(GIS.Get(ALayerName), TatukGIS.NDK.TGIS_LayerSHP)

        If Not IsNothing(aLayer) Then
            Dim i As Integer

            cmbShpId.Items.Clear()
            cmbShpId.Items.Add("All")

            Lbl_Sel_Shp_LayerName.Text = ALayerName

            For Each aShape In aLayer.Loop()

                If aShape.GetNumParts > 1 Then

                    If Not PointList.ContainsKey(aShape.Uid) Then
                        PointList.Add(aShape.Uid, aShape.Uid)
                    End If

                End If
            Next

            For Each entry As KeyValuePair(Of Integer, Integer) In PointList
                aShape = aLayer.GetShape(entry.Value)

                If Not IsNothing(aShape) Then
                    ' The first part's points are copied before the shape is reset, since Reset
                    ' clears its geometry and they could not be read afterwards.
                    Dim StandardPartPoints As List(Of TGIS_Point3D) = New List(Of TGIS_Point3D)

                    For i = 0 To aShape.GetPartSize(0) - 1
                        StandardPartPoints.Add(aShape.GetPoint3D(0, i))
                    Next i

                    aShape = aShape.MakeEditable
                    aShape.Reset()
                    ' Extent updates are locked while the geometry is rebuilt and released by
                    ' Unlock once all points are in.
                    aShape.Lock(TGIS_Lock.Extent)
                    aShape.AddPart()

                    For Each Pt As TGIS_Point3D In StandardPartPoints
                        aShape.AddPoint3D(TGIS_Utils.GisPoint3D(Pt.X, Pt.Y, Pt.Z))
                    Next

                    aShape.Unlock()
                    aShape.IsSelected = True
                    cmbShpId.Items.Add(aShape.Uid)
                End If
            Next
        End If
    End Sub
#End Region


End Class
