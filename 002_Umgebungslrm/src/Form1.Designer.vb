Imports System.Data.OleDb



Partial Class Form1
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Dim TgiS_CSUnknownCoordinateSystem1 As TatukGIS.NDK.TGIS_CSUnknownCoordinateSystem = New TatukGIS.NDK.TGIS_CSUnknownCoordinateSystem()
        Dim TgiS_CSUnits1 As TatukGIS.NDK.TGIS_CSUnits = New TatukGIS.NDK.TGIS_CSUnits()
        Dim TgiS_ControlLegendDialogOptions1 As TatukGIS.NDK.WinForms.TGIS_ControlLegendDialogOptions = New TatukGIS.NDK.WinForms.TGIS_ControlLegendDialogOptions()
        Me.ToolStripContainer1 = New System.Windows.Forms.ToolStripContainer()
        Me.ToolStrip4 = New System.Windows.Forms.ToolStrip()
        Me.TransformationFunctionsBtn = New System.Windows.Forms.ToolStripSplitButton()
        Me.TransformSimplify = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransformSmooth = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransformTransformationMatrix = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransformScale = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransformRotate = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransformMove = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.AllShapes = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectedShapes = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.TransformTBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripLabel2 = New System.Windows.Forms.ToolStripLabel()
        Me.TransformTBox2 = New System.Windows.Forms.ToolStripTextBox()
        Me.BtnTransformOK = New System.Windows.Forms.ToolStripButton()
        Me.BtnSelect = New System.Windows.Forms.ToolStrip()
        Me.ToolStripSeparator55 = New System.Windows.Forms.ToolStripSeparator()
        Me.Query_Layer_List = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator54 = New System.Windows.Forms.ToolStripSeparator()
        Me.Selection_dB_List = New System.Windows.Forms.ToolStripDropDownButton()
        Me.SelectionQuery = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripSplitButton2 = New System.Windows.Forms.ToolStripSplitButton()
        Me.ScopeToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BtnSelectOK = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.NotifyLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GIS = New TatukGIS.NDK.WinForms.TGIS_ViewerWnd()
        Me.TgiS_ControlNorthArrow1 = New TatukGIS.NDK.WinForms.TGIS_ControlNorthArrow()
        Me.TgiS_ControlScale1 = New TatukGIS.NDK.WinForms.TGIS_ControlScale()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton17 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.BtnRectangle = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton28 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnPoint = New System.Windows.Forms.ToolStripButton()
        Me.BtnLine = New System.Windows.Forms.ToolStripButton()
        Me.BtnPolygon = New System.Windows.Forms.ToolStripButton()
        Me.BtnCircle = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnEditShp = New System.Windows.Forms.ToolStripButton()
        Me.BtnEditUndo = New System.Windows.Forms.ToolStripButton()
        Me.BtnEditRedo = New System.Windows.Forms.ToolStripButton()
        Me.BtnEditUndoAll = New System.Windows.Forms.ToolStripButton()
        Me.BtnEditOK = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TBtnRaster = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton26 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator44 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSTBx_CircleX = New System.Windows.Forms.ToolStripTextBox()
        Me.TSTBx_CircleY = New System.Windows.Forms.ToolStripTextBox()
        Me.TSTBx_Circle_Rad = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripButton30 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton29 = New System.Windows.Forms.ToolStripButton()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Image_H_NUD = New System.Windows.Forms.NumericUpDown()
        Me.Image_W_NUD = New System.Windows.Forms.NumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Image_Left_Y_NUD = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Image_Left_X_NUD = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.LayerKomment = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.UseInCalculation = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LblLayerName = New System.Windows.Forms.Label()
        Me.CmbObjektarten = New System.Windows.Forms.ComboBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.ListView2 = New System.Windows.Forms.ListView()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.GIS_Legend = New TatukGIS.NDK.WinForms.TGIS_ControlLegend()
        Me.ContextMenuStrip1_GisLegend = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Zoom_to_Layer = New System.Windows.Forms.ToolStripMenuItem()
        Me.Copy_Layer = New System.Windows.Forms.ToolStripMenuItem()
        Me.Open_in_Explorer = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator51 = New System.Windows.Forms.ToolStripSeparator()
        Me.Delete_Layer = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PictureBox8 = New System.Windows.Forms.PictureBox()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.ToolStrip3 = New System.Windows.Forms.ToolStrip()
        Me.cmbShpId = New System.Windows.Forms.ToolStripComboBox()
        Me.TBtnFlash = New System.Windows.Forms.ToolStripButton()
        Me.TBtnCenter = New System.Windows.Forms.ToolStripButton()
        Me.TBtnZoom = New System.Windows.Forms.ToolStripButton()
        Me.btn_ShowAssociated_dB = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton()
        Me.btn_Invert_Selection = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton19 = New System.Windows.Forms.ToolStripButton()
        Me.btn_show_Edit_Window = New System.Windows.Forms.ToolStripButton()
        Me.btn_delete_shape = New System.Windows.Forms.ToolStripButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Lbl_Sel_Shp_LayerName = New System.Windows.Forms.Label()
        Me.TabShpInfo = New System.Windows.Forms.DataGridView()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VectorDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShapeFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator32 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator33 = New System.Windows.Forms.ToolStripSeparator()
        Me.NoiseMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator34 = New System.Windows.Forms.ToolStripSeparator()
        Me.SAOSNPToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QSIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator35 = New System.Windows.Forms.ToolStripSeparator()
        Me.DGMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XYZToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GebäudeNRWToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator53 = New System.Windows.Forms.ToolStripSeparator()
        Me.ADFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WMSServiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TileMapServiceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalcXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OSMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LandGMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LärmkarteSAOSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BNAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BandanlagenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QSIExportToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateProjectCopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator38 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RecentlyUsedDocumentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReceiverToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.PointSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AreaSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalAreaSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.RoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParkingLotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CrossingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Schall032012ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RailwayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.BuildingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Reflector3DToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BridgeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FoliageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.TerrainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TerrainPointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmbankmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroundPropertyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DesignatedLandUseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.CalculaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModuleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator46 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.DBTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RenameColumnToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteColumnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator36 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToPdfToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CsvExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectedShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeleteScopeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DuplicateLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportStyleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportStyleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.RecalcExtentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalculationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator43 = New System.Windows.Forms.ToolStripSeparator()
        Me.RecalcEmissionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportMissingDBaseEntraysToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportMetadataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator48 = New System.Windows.Forms.ToolStripSeparator()
        Me.MoveLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveLayeronlySelectedShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PastecopyAllFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteAsPolygonToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator41 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectWithShapeToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAllShapesActiveLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeselectAllShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolbarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StandardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransformToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.BuildingNoiseMapToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.PalFormToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.SpectrumDBaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RWDBaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DirectivityDBaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZugkategorieDBaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TrainClassesSchall032012ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StreckenabschnitteSchall032012ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalculationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PreparationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.SinglePointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RasterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BuildingNoiseMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowBuildingNoiseMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BulidingNoiseMapCalculationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VBEBBelastetenzahlenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VBEBBelastetenzahlenfromNoiseMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.EmissionTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResultTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResultTablesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PartialToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroupLevelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SumLevelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BuildingToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateTerrainGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AvaibleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridOperationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.VariantsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VariantsWindowModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator45 = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateModuleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowModulesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModuleCalculationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator47 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator52 = New System.Windows.Forms.ToolStripSeparator()
        Me.MInderungToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScaleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScaleToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MeterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OffToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator40 = New System.Windows.Forms.ToolStripSeparator()
        Me.Scale_10000 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale_5000 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale_2000 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale_1000 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale_500 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Scale_250 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBox2 = New System.Windows.Forms.ToolStripTextBox()
        Me.AUSTALToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PointSourceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineSourceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AreaSourceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ControlPointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalcToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadDmnaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridInterpolationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConvertGridToAreaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowSupergridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowTriangulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowHindKToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectTrianglesFromSelectedGridcellToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportTerrainToGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateContoursToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CleanContoursToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportCalcTabelsToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportCalcTabelsToWordToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportCalTablesToHtmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.XportCalcTablesToCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportGeometrieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator37 = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateRasterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator42 = New System.Windows.Forms.ToolStripSeparator()
        Me.SimpleGeoreferenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GeoreferenceImageLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReferencePointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DelReferencePointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator39 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportImageToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CenterToPointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CenterPointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetCenterPointToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteCenterPointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowCenterPointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator49 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator50 = New System.Windows.Forms.ToolStripSeparator()
        Me.UnsupportedFunctionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetCoordinateSystemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectWithAllShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateBufferToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.InterfaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransponderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GPSToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayerShapeToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FixShapeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CombineShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShpPartsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectShpsPartsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectSameShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetPointZfromdBaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CoordTransformToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExifGPSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateContoursTatukToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowStartEndPointOfLineShapesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindeNichtZugeordneteStreckenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineLineIntersectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BufferUmMittelpunktBildenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CoordTransformPointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KoordTransfTfwDateienToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CombineShapesWithSameIDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DgntestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PixLayernurinPolygonToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateGridfromUseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportXYZShipfinderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.S03PolygonmitTeilstückenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WriteGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridBerchnungsGToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportLayerStructureToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrawendlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindshortlinesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportLayertocsvToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LinzählenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BusroadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GebzehToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TransformateLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LuxToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OsmVMAXToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RoadauscmterstellenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GebattrübertragenbestchoiseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridRoundToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportGridToSAOSERTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FingerprintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.KantonGebzuordnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GebAttrübertragenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BerechnungHABITANTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrüfenobGebäudevonStrberührtToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrüfenobAdrpunktimGebToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GebHöhezuordnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyTYPEbatsanyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OsmkoordtransToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RoadnebenstreckenfilternToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RoadfindclosestShapeandcopyattrToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CenterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CutlinesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelosmToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CutlinesosmToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RaoadfindclosestShpOSMcopyattrToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMTAbgleichToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindeDoppelteIDsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BusCMTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DoubleroadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VvomNachbarnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BusstopscsvToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportMODIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WGSLuxToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BusausstoptimesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BustrackszuordnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TranspToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SmoothToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadToolstripSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyParameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindReplaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BewohnerRasterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BilToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GKGitterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportDbfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TriangulationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindDuplicatesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DelFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportCalkXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateBufferToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToPlyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerkDatenZuordnungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitWithSelectedShapeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectApepToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportZPointsToQSIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnionOnListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewAufteilenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HöhentestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntferneShpSubstrukturenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImpLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetMapCoordSystemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParallelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GPSFotosToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HandbookToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutMAPANDGISToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LanguageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LizenzToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CheckUpdateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.CalculationInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.ApplicationFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TttToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton18 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.BtnUndo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton16 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip6 = New System.Windows.Forms.ToolStrip()
        Me.TStripCmb_Floor = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSplitButton3 = New System.Windows.Forms.ToolStripSplitButton()
        Me.LeqDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeqEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeqNToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeqDEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LeqDENToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowMaxFacadeValues = New System.Windows.Forms.ToolStripButton()
        Me.ShowLabelsBNM = New System.Windows.Forms.ToolStripButton()
        Me.ToolStrip5 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripButton23 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton27 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton24 = New System.Windows.Forms.ToolStripButton()
        Me.Edit_View = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton25 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton31 = New System.Windows.Forms.ToolStripButton()
        Me.AppListMenue = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.AuswahlMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.NotifyTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TgiS_DataSet1 = New TatukGIS.NDK.TGIS_DataSet()
        Me.TgiS_ControlPrintPreviewSimple1 = New TatukGIS.NDK.WinForms.TGIS_ControlPrintPreviewSimple()
        Me.ToolStripContainer1.BottomToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.ContentPanel.SuspendLayout()
        Me.ToolStripContainer1.TopToolStripPanel.SuspendLayout()
        Me.ToolStripContainer1.SuspendLayout()
        Me.ToolStrip4.SuspendLayout()
        Me.BtnSelect.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GIS.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Image_H_NUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image_W_NUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image_Left_Y_NUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image_Left_X_NUD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1_GisLegend.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip3.SuspendLayout()
        CType(Me.TabShpInfo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip2.SuspendLayout()
        Me.ToolStrip6.SuspendLayout()
        Me.ToolStrip5.SuspendLayout()
        Me.AppListMenue.SuspendLayout()
        CType(Me.TgiS_DataSet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStripContainer1
        '
        Me.ToolStripContainer1.BottomToolStripPanel.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.ToolStrip4)
        Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.BtnSelect)
        Me.ToolStripContainer1.BottomToolStripPanel.Controls.Add(Me.StatusStrip1)
        Me.ToolStripContainer1.BottomToolStripPanel.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        resources.ApplyResources(Me.ToolStripContainer1.ContentPanel, "ToolStripContainer1.ContentPanel")
        Me.ToolStripContainer1.ContentPanel.Controls.Add(Me.SplitContainer1)
        resources.ApplyResources(Me.ToolStripContainer1, "ToolStripContainer1")
        Me.ToolStripContainer1.LeftToolStripPanelVisible = False
        Me.ToolStripContainer1.Name = "ToolStripContainer1"
        Me.ToolStripContainer1.RightToolStripPanelVisible = False
        Me.ToolStripContainer1.TopToolStripPanel.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.MenuStrip1)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip2)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip6)
        Me.ToolStripContainer1.TopToolStripPanel.Controls.Add(Me.ToolStrip5)
        resources.ApplyResources(Me.ToolStripContainer1.TopToolStripPanel, "ToolStripContainer1.TopToolStripPanel")
        Me.ToolStripContainer1.TopToolStripPanel.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'ToolStrip4
        '
        resources.ApplyResources(Me.ToolStrip4, "ToolStrip4")
        Me.ToolStrip4.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TransformationFunctionsBtn, Me.ToolStripSplitButton1, Me.ToolStripLabel1, Me.TransformTBox1, Me.ToolStripLabel2, Me.TransformTBox2, Me.BtnTransformOK})
        Me.ToolStrip4.Name = "ToolStrip4"
        Me.ToolStrip4.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'TransformationFunctionsBtn
        '
        Me.TransformationFunctionsBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.TransformationFunctionsBtn.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TransformSimplify, Me.TransformSmooth, Me.TransformTransformationMatrix, Me.TransformScale, Me.TransformRotate, Me.TransformMove})
        resources.ApplyResources(Me.TransformationFunctionsBtn, "TransformationFunctionsBtn")
        Me.TransformationFunctionsBtn.Name = "TransformationFunctionsBtn"
        '
        'TransformSimplify
        '
        Me.TransformSimplify.CheckOnClick = True
        Me.TransformSimplify.Name = "TransformSimplify"
        resources.ApplyResources(Me.TransformSimplify, "TransformSimplify")
        '
        'TransformSmooth
        '
        Me.TransformSmooth.CheckOnClick = True
        Me.TransformSmooth.Name = "TransformSmooth"
        resources.ApplyResources(Me.TransformSmooth, "TransformSmooth")
        '
        'TransformTransformationMatrix
        '
        Me.TransformTransformationMatrix.CheckOnClick = True
        Me.TransformTransformationMatrix.Name = "TransformTransformationMatrix"
        resources.ApplyResources(Me.TransformTransformationMatrix, "TransformTransformationMatrix")
        '
        'TransformScale
        '
        Me.TransformScale.CheckOnClick = True
        Me.TransformScale.Name = "TransformScale"
        resources.ApplyResources(Me.TransformScale, "TransformScale")
        '
        'TransformRotate
        '
        Me.TransformRotate.CheckOnClick = True
        Me.TransformRotate.Name = "TransformRotate"
        resources.ApplyResources(Me.TransformRotate, "TransformRotate")
        '
        'TransformMove
        '
        Me.TransformMove.Checked = True
        Me.TransformMove.CheckOnClick = True
        Me.TransformMove.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TransformMove.Name = "TransformMove"
        resources.ApplyResources(Me.TransformMove, "TransformMove")
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllShapes, Me.SelectedShapes})
        resources.ApplyResources(Me.ToolStripSplitButton1, "ToolStripSplitButton1")
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        '
        'AllShapes
        '
        Me.AllShapes.Name = "AllShapes"
        resources.ApplyResources(Me.AllShapes, "AllShapes")
        '
        'SelectedShapes
        '
        Me.SelectedShapes.Checked = True
        Me.SelectedShapes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SelectedShapes.Name = "SelectedShapes"
        resources.ApplyResources(Me.SelectedShapes, "SelectedShapes")
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        resources.ApplyResources(Me.ToolStripLabel1, "ToolStripLabel1")
        '
        'TransformTBox1
        '
        resources.ApplyResources(Me.TransformTBox1, "TransformTBox1")
        Me.TransformTBox1.Name = "TransformTBox1"
        '
        'ToolStripLabel2
        '
        Me.ToolStripLabel2.Name = "ToolStripLabel2"
        resources.ApplyResources(Me.ToolStripLabel2, "ToolStripLabel2")
        '
        'TransformTBox2
        '
        Me.TransformTBox2.Name = "TransformTBox2"
        resources.ApplyResources(Me.TransformTBox2, "TransformTBox2")
        '
        'BtnTransformOK
        '
        Me.BtnTransformOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.BtnTransformOK, "BtnTransformOK")
        Me.BtnTransformOK.Name = "BtnTransformOK"
        '
        'BtnSelect
        '
        resources.ApplyResources(Me.BtnSelect, "BtnSelect")
        Me.BtnSelect.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator55, Me.Query_Layer_List, Me.ToolStripButton11, Me.ToolStripSeparator54, Me.Selection_dB_List, Me.SelectionQuery, Me.ToolStripSplitButton2, Me.BtnSelectOK, Me.ToolStripButton15})
        Me.BtnSelect.Name = "BtnSelect"
        Me.BtnSelect.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'ToolStripSeparator55
        '
        Me.ToolStripSeparator55.Name = "ToolStripSeparator55"
        resources.ApplyResources(Me.ToolStripSeparator55, "ToolStripSeparator55")
        '
        'Query_Layer_List
        '
        Me.Query_Layer_List.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.Query_Layer_List, "Query_Layer_List")
        Me.Query_Layer_List.Name = "Query_Layer_List"
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton11, "ToolStripButton11")
        Me.ToolStripButton11.Name = "ToolStripButton11"
        '
        'ToolStripSeparator54
        '
        Me.ToolStripSeparator54.Name = "ToolStripSeparator54"
        resources.ApplyResources(Me.ToolStripSeparator54, "ToolStripSeparator54")
        '
        'Selection_dB_List
        '
        Me.Selection_dB_List.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.Selection_dB_List, "Selection_dB_List")
        Me.Selection_dB_List.Name = "Selection_dB_List"
        '
        'SelectionQuery
        '
        Me.SelectionQuery.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.SelectionQuery.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.SelectionQuery.Name = "SelectionQuery"
        resources.ApplyResources(Me.SelectionQuery, "SelectionQuery")
        '
        'ToolStripSplitButton2
        '
        Me.ToolStripSplitButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ScopeToolStripMenuItem1, Me.SelectToolStripMenuItem})
        resources.ApplyResources(Me.ToolStripSplitButton2, "ToolStripSplitButton2")
        Me.ToolStripSplitButton2.Name = "ToolStripSplitButton2"
        '
        'ScopeToolStripMenuItem1
        '
        Me.ScopeToolStripMenuItem1.BackColor = System.Drawing.Color.Turquoise
        Me.ScopeToolStripMenuItem1.Name = "ScopeToolStripMenuItem1"
        resources.ApplyResources(Me.ScopeToolStripMenuItem1, "ScopeToolStripMenuItem1")
        '
        'SelectToolStripMenuItem
        '
        Me.SelectToolStripMenuItem.Checked = True
        Me.SelectToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SelectToolStripMenuItem.Name = "SelectToolStripMenuItem"
        resources.ApplyResources(Me.SelectToolStripMenuItem, "SelectToolStripMenuItem")
        '
        'BtnSelectOK
        '
        Me.BtnSelectOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.BtnSelectOK, "BtnSelectOK")
        Me.BtnSelectOK.Name = "BtnSelectOK"
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.ToolStripButton15, "ToolStripButton15")
        Me.ToolStripButton15.Name = "ToolStripButton15"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.DataBindings.Add(New System.Windows.Forms.Binding("Location", My.MySettings.Default, "StatusStrip1", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        resources.ApplyResources(Me.StatusStrip1, "StatusStrip1")
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel1, Me.StatusLabel2, Me.StatusLabel3, Me.ToolStripProgressBar1, Me.NotifyLabel})
        Me.StatusStrip1.Location = My.MySettings.Default.StatusStrip1
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        Me.StatusStrip1.SizingGrip = False
        '
        'StatusLabel1
        '
        resources.ApplyResources(Me.StatusLabel1, "StatusLabel1")
        Me.StatusLabel1.Name = "StatusLabel1"
        '
        'StatusLabel2
        '
        resources.ApplyResources(Me.StatusLabel2, "StatusLabel2")
        Me.StatusLabel2.Name = "StatusLabel2"
        '
        'StatusLabel3
        '
        resources.ApplyResources(Me.StatusLabel3, "StatusLabel3")
        Me.StatusLabel3.Name = "StatusLabel3"
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        resources.ApplyResources(Me.ToolStripProgressBar1, "ToolStripProgressBar1")
        '
        'NotifyLabel
        '
        resources.ApplyResources(Me.NotifyLabel, "NotifyLabel")
        Me.NotifyLabel.AutoToolTip = True
        Me.NotifyLabel.Name = "NotifyLabel"
        Me.NotifyLabel.Padding = New System.Windows.Forms.Padding(100, 0, 0, 0)
        Me.NotifyLabel.Spring = True
        '
        'SplitContainer1
        '
        resources.ApplyResources(Me.SplitContainer1, "SplitContainer1")
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.TabStop = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.ImageList = Me.ImageList2
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GIS)
        Me.TabPage1.Controls.Add(Me.ToolStrip1)
        resources.ApplyResources(Me.TabPage1, "TabPage1")
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GIS
        '
        Me.GIS.BackColor = System.Drawing.SystemColors.Window
        Me.GIS.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GIS.Controls.Add(Me.TgiS_ControlNorthArrow1)
        Me.GIS.Controls.Add(Me.TgiS_ControlScale1)
        Me.GIS.Copyright = "TatukGIS Developer Kernel. 10.51.16.15975  (c)2000-2017 TatukGIS. ALL RIGHTS RESERVED."
        TgiS_CSUnknownCoordinateSystem1.DescriptionEx = Nothing
        TgiS_CSUnknownCoordinateSystem1.ReversedCoordinates = False
        Me.GIS.CS = TgiS_CSUnknownCoordinateSystem1
        Me.GIS.Cursor = System.Windows.Forms.Cursors.Default
        Me.GIS.CursorForDrag = System.Windows.Forms.Cursors.Default
        Me.GIS.CursorForEdit = System.Windows.Forms.Cursors.Default
        Me.GIS.CursorForSelect = System.Windows.Forms.Cursors.Default
        Me.GIS.CursorForUserDefined = System.Windows.Forms.Cursors.Default
        Me.GIS.CursorForZoom = System.Windows.Forms.Cursors.Default
        Me.GIS.CursorForZoomEx = System.Windows.Forms.Cursors.Default
        Me.GIS.Device = CType(1, TatukGIS.NDK.TGIS_Device)
        resources.ApplyResources(Me.GIS, "GIS")
        Me.GIS.FullPaint = True
        Me.GIS.MultiUserMode = CType(0, TatukGIS.NDK.TGIS_MultiUser)
        Me.GIS.Name = "GIS"
        Me.GIS.PrinterModeForceBitmap = False
        Me.GIS.PrinterTileSize = 2700
        Me.GIS.PrintFooter = ""
        Me.GIS.PrintFooterFont = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GIS.PrintFooterFontColor = System.Drawing.SystemColors.WindowText
        Me.GIS.PrintSubtitle = ""
        Me.GIS.PrintSubtitleFont = New System.Drawing.Font("Arial", 14.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GIS.PrintSubtitleFontColor = System.Drawing.SystemColors.WindowText
        Me.GIS.PrintTitle = ""
        Me.GIS.PrintTitleFont = New System.Drawing.Font("Arial", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GIS.PrintTitleFontColor = System.Drawing.SystemColors.WindowText
        Me.GIS.RotationAngle = 0.0R
        Me.GIS.ScaleAsFloat = 1.0R
        Me.GIS.ScaleAsText = "1:1"
        Me.GIS.SelectionColor = System.Drawing.Color.White
        Me.GIS.SelectionPattern = CType(resources.GetObject("GIS.SelectionPattern"), System.Drawing.Bitmap)
        Me.GIS.TemporaryScaleInternal = 0.0R
        Me.GIS.View3D = False
        Me.GIS.ViewportOffset = New System.Drawing.Point(0, 0)
        Me.GIS.Zoom = 0.0R
        Me.GIS.ZoomEx = 0.0R
        '
        'TgiS_ControlNorthArrow1
        '
        resources.ApplyResources(Me.TgiS_ControlNorthArrow1, "TgiS_ControlNorthArrow1")
        Me.TgiS_ControlNorthArrow1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TgiS_ControlNorthArrow1.Color1 = System.Drawing.Color.Black
        Me.TgiS_ControlNorthArrow1.Color2 = System.Drawing.Color.Black
        Me.TgiS_ControlNorthArrow1.FreeThread = False
        Me.TgiS_ControlNorthArrow1.GIS_Viewer = Me.GIS
        Me.TgiS_ControlNorthArrow1.Name = "TgiS_ControlNorthArrow1"
        Me.TgiS_ControlNorthArrow1.Path = Nothing
        Me.TgiS_ControlNorthArrow1.Symbol = 0
        Me.TgiS_ControlNorthArrow1.Transparent = True
        '
        'TgiS_ControlScale1
        '
        resources.ApplyResources(Me.TgiS_ControlScale1, "TgiS_ControlScale1")
        Me.TgiS_ControlScale1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TgiS_ControlScale1.DividerColor1 = System.Drawing.Color.Black
        Me.TgiS_ControlScale1.DividerColor2 = System.Drawing.Color.White
        Me.TgiS_ControlScale1.FreeThread = False
        Me.TgiS_ControlScale1.GIS_Viewer = Me.GIS
        Me.TgiS_ControlScale1.Name = "TgiS_ControlScale1"
        Me.TgiS_ControlScale1.TextColor = System.Drawing.Color.Black
        Me.TgiS_ControlScale1.Transparent = False
        TgiS_CSUnits1.DescriptionEx = Nothing
        Me.TgiS_ControlScale1.Units = TgiS_CSUnits1
        Me.TgiS_ControlScale1.UnitsEPSG = 904201
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton4, Me.ToolStripSeparator26, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton5, Me.ToolStripButton17, Me.ToolStripSeparator25, Me.ToolStripButton3, Me.BtnRectangle, Me.ToolStripButton28, Me.ToolStripSeparator2, Me.BtnPoint, Me.BtnLine, Me.BtnPolygon, Me.BtnCircle, Me.ToolStripSeparator3, Me.btnEditShp, Me.BtnEditUndo, Me.BtnEditRedo, Me.BtnEditUndoAll, Me.BtnEditOK, Me.ToolStripSeparator6, Me.TBtnRaster, Me.ToolStripButton14, Me.ToolStripButton26, Me.ToolStripSeparator44, Me.TSTBx_CircleX, Me.TSTBx_CircleY, Me.TSTBx_Circle_Rad, Me.ToolStripTextBox1, Me.ToolStripButton30, Me.ToolStripButton29})
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Name = "ToolStrip1"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton4, "ToolStripButton4")
        Me.ToolStripButton4.Name = "ToolStripButton4"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        resources.ApplyResources(Me.ToolStripSeparator26, "ToolStripSeparator26")
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton2, "ToolStripButton2")
        Me.ToolStripButton2.Name = "ToolStripButton2"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton5, "ToolStripButton5")
        Me.ToolStripButton5.Name = "ToolStripButton5"
        '
        'ToolStripButton17
        '
        Me.ToolStripButton17.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton17, "ToolStripButton17")
        Me.ToolStripButton17.Name = "ToolStripButton17"
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        resources.ApplyResources(Me.ToolStripSeparator25, "ToolStripSeparator25")
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton3, "ToolStripButton3")
        Me.ToolStripButton3.Name = "ToolStripButton3"
        '
        'BtnRectangle
        '
        Me.BtnRectangle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtnRectangle, "BtnRectangle")
        Me.BtnRectangle.Name = "BtnRectangle"
        '
        'ToolStripButton28
        '
        Me.ToolStripButton28.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton28, "ToolStripButton28")
        Me.ToolStripButton28.Name = "ToolStripButton28"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'BtnPoint
        '
        Me.BtnPoint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtnPoint, "BtnPoint")
        Me.BtnPoint.Name = "BtnPoint"
        '
        'BtnLine
        '
        Me.BtnLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtnLine, "BtnLine")
        Me.BtnLine.Name = "BtnLine"
        '
        'BtnPolygon
        '
        Me.BtnPolygon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtnPolygon, "BtnPolygon")
        Me.BtnPolygon.Name = "BtnPolygon"
        '
        'BtnCircle
        '
        Me.BtnCircle.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtnCircle, "BtnCircle")
        Me.BtnCircle.Name = "BtnCircle"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'btnEditShp
        '
        Me.btnEditShp.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btnEditShp, "btnEditShp")
        Me.btnEditShp.Name = "btnEditShp"
        '
        'BtnEditUndo
        '
        Me.BtnEditUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtnEditUndo, "BtnEditUndo")
        Me.BtnEditUndo.Name = "BtnEditUndo"
        '
        'BtnEditRedo
        '
        Me.BtnEditRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtnEditRedo, "BtnEditRedo")
        Me.BtnEditRedo.Name = "BtnEditRedo"
        '
        'BtnEditUndoAll
        '
        Me.BtnEditUndoAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtnEditUndoAll, "BtnEditUndoAll")
        Me.BtnEditUndoAll.Name = "BtnEditUndoAll"
        '
        'BtnEditOK
        '
        Me.BtnEditOK.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtnEditOK, "BtnEditOK")
        Me.BtnEditOK.Name = "BtnEditOK"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'TBtnRaster
        '
        Me.TBtnRaster.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.TBtnRaster, "TBtnRaster")
        Me.TBtnRaster.Name = "TBtnRaster"
        '
        'ToolStripButton14
        '
        Me.ToolStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton14, "ToolStripButton14")
        Me.ToolStripButton14.Name = "ToolStripButton14"
        '
        'ToolStripButton26
        '
        Me.ToolStripButton26.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton26, "ToolStripButton26")
        Me.ToolStripButton26.Name = "ToolStripButton26"
        '
        'ToolStripSeparator44
        '
        Me.ToolStripSeparator44.Name = "ToolStripSeparator44"
        resources.ApplyResources(Me.ToolStripSeparator44, "ToolStripSeparator44")
        '
        'TSTBx_CircleX
        '
        Me.TSTBx_CircleX.Name = "TSTBx_CircleX"
        resources.ApplyResources(Me.TSTBx_CircleX, "TSTBx_CircleX")
        '
        'TSTBx_CircleY
        '
        Me.TSTBx_CircleY.Name = "TSTBx_CircleY"
        resources.ApplyResources(Me.TSTBx_CircleY, "TSTBx_CircleY")
        '
        'TSTBx_Circle_Rad
        '
        Me.TSTBx_Circle_Rad.Name = "TSTBx_Circle_Rad"
        resources.ApplyResources(Me.TSTBx_Circle_Rad, "TSTBx_Circle_Rad")
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        resources.ApplyResources(Me.ToolStripTextBox1, "ToolStripTextBox1")
        '
        'ToolStripButton30
        '
        Me.ToolStripButton30.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton30, "ToolStripButton30")
        Me.ToolStripButton30.Name = "ToolStripButton30"
        '
        'ToolStripButton29
        '
        Me.ToolStripButton29.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton29, "ToolStripButton29")
        Me.ToolStripButton29.Name = "ToolStripButton29"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Button3)
        Me.TabPage2.Controls.Add(Me.TextBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.CheckBox1)
        Me.TabPage2.Controls.Add(Me.LayerKomment)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label4)
        Me.TabPage2.Controls.Add(Me.ComboBox2)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Controls.Add(Me.PictureBox1)
        Me.TabPage2.Controls.Add(Me.ListView1)
        Me.TabPage2.Controls.Add(Me.DataGridView1)
        Me.TabPage2.Controls.Add(Me.Panel1)
        resources.ApplyResources(Me.TabPage2, "TabPage2")
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Name = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        resources.ApplyResources(Me.TextBox2, "TextBox2")
        Me.TextBox2.Name = "TextBox2"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.Image_H_NUD)
        Me.GroupBox1.Controls.Add(Me.Image_W_NUD)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Image_Left_Y_NUD)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Image_Left_X_NUD)
        Me.GroupBox1.Controls.Add(Me.Label6)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Image_H_NUD
        '
        Me.Image_H_NUD.DecimalPlaces = 2
        resources.ApplyResources(Me.Image_H_NUD, "Image_H_NUD")
        Me.Image_H_NUD.Maximum = New Decimal(New Integer() {9000000, 0, 0, 0})
        Me.Image_H_NUD.Name = "Image_H_NUD"
        '
        'Image_W_NUD
        '
        Me.Image_W_NUD.DecimalPlaces = 2
        resources.ApplyResources(Me.Image_W_NUD, "Image_W_NUD")
        Me.Image_W_NUD.Maximum = New Decimal(New Integer() {9000000, 0, 0, 0})
        Me.Image_W_NUD.Name = "Image_W_NUD"
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'Image_Left_Y_NUD
        '
        Me.Image_Left_Y_NUD.DecimalPlaces = 2
        resources.ApplyResources(Me.Image_Left_Y_NUD, "Image_Left_Y_NUD")
        Me.Image_Left_Y_NUD.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.Image_Left_Y_NUD.Minimum = New Decimal(New Integer() {99999999, 0, 0, -2147483648})
        Me.Image_Left_Y_NUD.Name = "Image_Left_Y_NUD"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'Image_Left_X_NUD
        '
        Me.Image_Left_X_NUD.DecimalPlaces = 2
        resources.ApplyResources(Me.Image_Left_X_NUD, "Image_Left_X_NUD")
        Me.Image_Left_X_NUD.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.Image_Left_X_NUD.Minimum = New Decimal(New Integer() {99999999, 0, 0, -2147483648})
        Me.Image_Left_X_NUD.Name = "Image_Left_X_NUD"
        '
        'Label6
        '
        resources.ApplyResources(Me.Label6, "Label6")
        Me.Label6.Name = "Label6"
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'LayerKomment
        '
        resources.ApplyResources(Me.LayerKomment, "LayerKomment")
        Me.LayerKomment.Name = "LayerKomment"
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.FormattingEnabled = True
        resources.ApplyResources(Me.ComboBox2, "ComboBox2")
        Me.ComboBox2.Name = "ComboBox2"
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'ListView1
        '
        resources.ApplyResources(Me.ListView1, "ListView1")
        Me.ListView1.AllowDrop = True
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListView1.GridLines = True
        Me.ListView1.MultiSelect = False
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowItemToolTips = True
        Me.ListView1.SmallImageList = Me.ImageList1
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        resources.ApplyResources(Me.ColumnHeader1, "ColumnHeader1")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "rot.jpg")
        Me.ImageList1.Images.SetKeyName(1, "OK.gif")
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowDrop = True
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        resources.ApplyResources(Me.DataGridView1, "DataGridView1")
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.UseInCalculation)
        Me.Panel1.Controls.Add(Me.TextBox1)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.LblLayerName)
        Me.Panel1.Controls.Add(Me.CmbObjektarten)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'UseInCalculation
        '
        resources.ApplyResources(Me.UseInCalculation, "UseInCalculation")
        Me.UseInCalculation.Name = "UseInCalculation"
        Me.UseInCalculation.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        resources.ApplyResources(Me.TextBox1, "TextBox1")
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'LblLayerName
        '
        resources.ApplyResources(Me.LblLayerName, "LblLayerName")
        Me.LblLayerName.Name = "LblLayerName"
        '
        'CmbObjektarten
        '
        Me.CmbObjektarten.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.CmbObjektarten.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbObjektarten.FormattingEnabled = True
        resources.ApplyResources(Me.CmbObjektarten, "CmbObjektarten")
        Me.CmbObjektarten.Name = "CmbObjektarten"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.ListView2)
        resources.ApplyResources(Me.TabPage3, "TabPage3")
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'ListView2
        '
        resources.ApplyResources(Me.ListView2, "ListView2")
        Me.ListView2.Name = "ListView2"
        Me.ListView2.SmallImageList = Me.ImageList2
        Me.ListView2.UseCompatibleStateImageBehavior = False
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Cyan
        Me.ImageList2.Images.SetKeyName(0, "kreuz.gif")
        Me.ImageList2.Images.SetKeyName(1, "IP.gif")
        Me.ImageList2.Images.SetKeyName(2, "PQuelle.gif")
        Me.ImageList2.Images.SetKeyName(3, "Linienquelle.gif")
        Me.ImageList2.Images.SetKeyName(4, "FQuelle.gif")
        Me.ImageList2.Images.SetKeyName(5, "wFQuelle.gif")
        Me.ImageList2.Images.SetKeyName(6, "Strasse_kl_schw.gif")
        Me.ImageList2.Images.SetKeyName(7, "Parkplatz_kl.gif")
        Me.ImageList2.Images.SetKeyName(8, "Lock.gif")
        Me.ImageList2.Images.SetKeyName(9, "Gebäude.gif")
        Me.ImageList2.Images.SetKeyName(10, "Schallschirm.gif")
        Me.ImageList2.Images.SetKeyName(11, "Höhenlinien.gif")
        Me.ImageList2.Images.SetKeyName(12, "Bodeneigenschaften.gif")
        Me.ImageList2.Images.SetKeyName(13, "Nutzung.gif")
        Me.ImageList2.Images.SetKeyName(14, "Berechnungsgebiet.gif")
        Me.ImageList2.Images.SetKeyName(15, "Baum.gif")
        Me.ImageList2.Images.SetKeyName(16, "Brücke.gif")
        Me.ImageList2.Images.SetKeyName(17, "Böschung.gif")
        Me.ImageList2.Images.SetKeyName(18, "TerrainGrid.png")
        Me.ImageList2.Images.SetKeyName(19, "Ampel.gif")
        Me.ImageList2.Images.SetKeyName(20, "LKarte.png")
        Me.ImageList2.Images.SetKeyName(21, "GeländeEinschnitt.gif")
        Me.ImageList2.Images.SetKeyName(22, "Isolinien.gif")
        Me.ImageList2.Images.SetKeyName(23, "PointZ.png")
        Me.ImageList2.Images.SetKeyName(24, "VLKArte.png")
        Me.ImageList2.Images.SetKeyName(25, "3DReflektor.png")
        Me.ImageList2.Images.SetKeyName(26, "Module.png")
        Me.ImageList2.Images.SetKeyName(27, "PQuelleüDach.gif")
        Me.ImageList2.Images.SetKeyName(28, "Lock3.png")
        Me.ImageList2.Images.SetKeyName(29, "PQuellevGeb.gif")
        Me.ImageList2.Images.SetKeyName(30, "rot.jpg")
        Me.ImageList2.Images.SetKeyName(31, "IP05m.gif")
        '
        'SplitContainer2
        '
        resources.ApplyResources(Me.SplitContainer2, "SplitContainer2")
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.PictureBox2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.CheckBox2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PictureBox3)
        Me.SplitContainer2.Panel1.Controls.Add(Me.GIS_Legend)
        Me.SplitContainer2.Panel1.Controls.Add(Me.PictureBox4)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer2.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Collapse
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'CheckBox2
        '
        resources.ApplyResources(Me.CheckBox2, "CheckBox2")
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = My.Resources.Resources.Active_on
        resources.ApplyResources(Me.PictureBox3, "PictureBox3")
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.TabStop = False
        '
        'GIS_Legend
        '
        resources.ApplyResources(Me.GIS_Legend, "GIS_Legend")
        Me.GIS_Legend.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.GIS_Legend.ColorSelected = System.Drawing.Color.FromArgb(189, 207, 239)
        Me.GIS_Legend.ColorSelectedFrame = System.Drawing.Color.FromArgb(49, 105, 198)
        Me.GIS_Legend.ContextMenuStrip = Me.ContextMenuStrip1_GisLegend
        TgiS_ControlLegendDialogOptions1.VectorWizardUniqueLimit = 256
        TgiS_ControlLegendDialogOptions1.VectorWizardUniqueSearchLimit = 16384
        Me.GIS_Legend.DialogOptions = TgiS_ControlLegendDialogOptions1
        Me.GIS_Legend.FontSubtitle = New System.Drawing.Font("Arial", 7.0!)
        Me.GIS_Legend.FontSubtitleColor = System.Drawing.SystemColors.WindowText
        Me.GIS_Legend.FontTitle = New System.Drawing.Font("Arial", 8.0!)
        Me.GIS_Legend.FontTitleColor = System.Drawing.SystemColors.WindowText
        Me.GIS_Legend.FreeThread = False
        Me.GIS_Legend.GIS_Group = Nothing
        Me.GIS_Legend.GIS_Layer = Nothing
        Me.GIS_Legend.GIS_Viewer = Me.GIS
        Me.GIS_Legend.Mode = CType(0, TatukGIS.NDK.WinForms.TGIS_ControlLegendMode)
        Me.GIS_Legend.Name = "GIS_Legend"
        Me.GIS_Legend.Options = CType(287, TatukGIS.NDK.WinForms.TGIS_ControlLegendOptions)
        Me.GIS_Legend.ReverseOrder = False
        Me.GIS_Legend.Spacing = 3
        Me.GIS_Legend.TabStop = True
        '
        'ContextMenuStrip1_GisLegend
        '
        Me.ContextMenuStrip1_GisLegend.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Zoom_to_Layer, Me.Copy_Layer, Me.Open_in_Explorer, Me.ToolStripSeparator51, Me.Delete_Layer})
        Me.ContextMenuStrip1_GisLegend.Name = "ContextMenuStrip1_GisLegend"
        resources.ApplyResources(Me.ContextMenuStrip1_GisLegend, "ContextMenuStrip1_GisLegend")
        '
        'Zoom_to_Layer
        '
        Me.Zoom_to_Layer.Name = "Zoom_to_Layer"
        resources.ApplyResources(Me.Zoom_to_Layer, "Zoom_to_Layer")
        '
        'Copy_Layer
        '
        Me.Copy_Layer.Name = "Copy_Layer"
        resources.ApplyResources(Me.Copy_Layer, "Copy_Layer")
        '
        'Open_in_Explorer
        '
        Me.Open_in_Explorer.Name = "Open_in_Explorer"
        resources.ApplyResources(Me.Open_in_Explorer, "Open_in_Explorer")
        '
        'ToolStripSeparator51
        '
        Me.ToolStripSeparator51.Name = "ToolStripSeparator51"
        resources.ApplyResources(Me.ToolStripSeparator51, "ToolStripSeparator51")
        '
        'Delete_Layer
        '
        Me.Delete_Layer.Name = "Delete_Layer"
        resources.ApplyResources(Me.Delete_Layer, "Delete_Layer")
        '
        'PictureBox4
        '
        resources.ApplyResources(Me.PictureBox4, "PictureBox4")
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.Label11)
        Me.Panel2.Controls.Add(Me.PictureBox8)
        Me.Panel2.Controls.Add(Me.PictureBox7)
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.PictureBox6)
        Me.Panel2.Controls.Add(Me.Button6)
        Me.Panel2.Controls.Add(Me.Button5)
        Me.Panel2.Controls.Add(Me.Button4)
        Me.Panel2.Controls.Add(Me.PictureBox5)
        Me.Panel2.Controls.Add(Me.ToolStrip3)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Lbl_Sel_Shp_LayerName)
        Me.Panel2.Controls.Add(Me.TabShpInfo)
        resources.ApplyResources(Me.Panel2, "Panel2")
        Me.Panel2.Name = "Panel2"
        '
        'Label11
        '
        resources.ApplyResources(Me.Label11, "Label11")
        Me.Label11.Name = "Label11"
        '
        'PictureBox8
        '
        resources.ApplyResources(Me.PictureBox8, "PictureBox8")
        Me.PictureBox8.Name = "PictureBox8"
        Me.PictureBox8.TabStop = False
        '
        'PictureBox7
        '
        resources.ApplyResources(Me.PictureBox7, "PictureBox7")
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.TabStop = False
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'PictureBox6
        '
        resources.ApplyResources(Me.PictureBox6, "PictureBox6")
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.TabStop = False
        '
        'Button6
        '
        resources.ApplyResources(Me.Button6, "Button6")
        Me.Button6.Name = "Button6"
        Me.Button6.Tag = "54107298"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        resources.ApplyResources(Me.Button5, "Button5")
        Me.Button5.Name = "Button5"
        Me.Button5.Tag = "54107298"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        resources.ApplyResources(Me.Button4, "Button4")
        Me.Button4.Name = "Button4"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'PictureBox5
        '
        resources.ApplyResources(Me.PictureBox5, "PictureBox5")
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.TabStop = False
        '
        'ToolStrip3
        '
        Me.ToolStrip3.AllowItemReorder = True
        Me.ToolStrip3.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmbShpId, Me.TBtnFlash, Me.TBtnCenter, Me.TBtnZoom, Me.btn_ShowAssociated_dB, Me.ToolStripButton12, Me.btn_Invert_Selection, Me.ToolStripButton19, Me.btn_show_Edit_Window, Me.btn_delete_shape})
        resources.ApplyResources(Me.ToolStrip3, "ToolStrip3")
        Me.ToolStrip3.Name = "ToolStrip3"
        '
        'cmbShpId
        '
        Me.cmbShpId.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbShpId.Name = "cmbShpId"
        resources.ApplyResources(Me.cmbShpId, "cmbShpId")
        '
        'TBtnFlash
        '
        Me.TBtnFlash.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.TBtnFlash, "TBtnFlash")
        Me.TBtnFlash.Name = "TBtnFlash"
        '
        'TBtnCenter
        '
        Me.TBtnCenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.TBtnCenter, "TBtnCenter")
        Me.TBtnCenter.Name = "TBtnCenter"
        '
        'TBtnZoom
        '
        Me.TBtnZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.TBtnZoom, "TBtnZoom")
        Me.TBtnZoom.Name = "TBtnZoom"
        '
        'btn_ShowAssociated_dB
        '
        Me.btn_ShowAssociated_dB.CheckOnClick = True
        Me.btn_ShowAssociated_dB.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btn_ShowAssociated_dB, "btn_ShowAssociated_dB")
        Me.btn_ShowAssociated_dB.Name = "btn_ShowAssociated_dB"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton12, "ToolStripButton12")
        Me.ToolStripButton12.Name = "ToolStripButton12"
        '
        'btn_Invert_Selection
        '
        Me.btn_Invert_Selection.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btn_Invert_Selection, "btn_Invert_Selection")
        Me.btn_Invert_Selection.Name = "btn_Invert_Selection"
        '
        'ToolStripButton19
        '
        Me.ToolStripButton19.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton19, "ToolStripButton19")
        Me.ToolStripButton19.Name = "ToolStripButton19"
        '
        'btn_show_Edit_Window
        '
        Me.btn_show_Edit_Window.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btn_show_Edit_Window, "btn_show_Edit_Window")
        Me.btn_show_Edit_Window.Name = "btn_show_Edit_Window"
        '
        'btn_delete_shape
        '
        Me.btn_delete_shape.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.btn_delete_shape, "btn_delete_shape")
        Me.btn_delete_shape.Name = "btn_delete_shape"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'Lbl_Sel_Shp_LayerName
        '
        resources.ApplyResources(Me.Lbl_Sel_Shp_LayerName, "Lbl_Sel_Shp_LayerName")
        Me.Lbl_Sel_Shp_LayerName.Name = "Lbl_Sel_Shp_LayerName"
        '
        'TabShpInfo
        '
        Me.TabShpInfo.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.TabShpInfo.AllowUserToAddRows = False
        Me.TabShpInfo.AllowUserToResizeRows = False
        resources.ApplyResources(Me.TabShpInfo, "TabShpInfo")
        Me.TabShpInfo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.TabShpInfo.MultiSelect = False
        Me.TabShpInfo.Name = "TabShpInfo"
        Me.TabShpInfo.RowHeadersVisible = False
        '
        'MenuStrip1
        '
        resources.ApplyResources(Me.MenuStrip1, "MenuStrip1")
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.LayerToolStripMenuItem, Me.EditToolStripMenuItem, Me.ViewToolStripMenuItem, Me.CalculationToolStripMenuItem, Me.ScaleToolStripMenuItem, Me.AUSTALToolStripMenuItem, Me.DToolStripMenuItem1, Me.ToolsToolStripMenuItem, Me.InterfaceToolStripMenuItem, Me.TestToolStripMenuItem1, Me.HelpToolStripMenuItem, Me.InfoToolStripMenuItem})
        Me.MenuStrip1.Name = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.ImportToolStripMenuItem, Me.ExportToolStripMenuItem, Me.ToolStripSeparator38, Me.PrintToolStripMenuItem, Me.ToolStripSeparator1, Me.RecentlyUsedDocumentsToolStripMenuItem, Me.ToolStripSeparator9, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        resources.ApplyResources(Me.FileToolStripMenuItem, "FileToolStripMenuItem")
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        resources.ApplyResources(Me.NewToolStripMenuItem, "NewToolStripMenuItem")
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        resources.ApplyResources(Me.OpenToolStripMenuItem, "OpenToolStripMenuItem")
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        resources.ApplyResources(Me.SaveToolStripMenuItem, "SaveToolStripMenuItem")
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VectorDataToolStripMenuItem, Me.ShapeFileToolStripMenuItem, Me.ToolStripSeparator32, Me.ImageToolStripMenuItem, Me.ToolStripSeparator33, Me.NoiseMapToolStripMenuItem, Me.GridFileToolStripMenuItem, Me.ToolStripSeparator34, Me.SAOSNPToolStripMenuItem, Me.QSIToolStripMenuItem, Me.ToolStripSeparator35, Me.DGMToolStripMenuItem, Me.XYZToolStripMenuItem, Me.GebäudeNRWToolStripMenuItem, Me.ToolStripSeparator53, Me.ADFToolStripMenuItem, Me.WMSServiceToolStripMenuItem, Me.TileMapServiceToolStripMenuItem, Me.CalcXMLToolStripMenuItem, Me.OSMToolStripMenuItem, Me.ToolStripMenuItem5, Me.LandGMLToolStripMenuItem, Me.LärmkarteSAOSToolStripMenuItem, Me.BNAToolStripMenuItem, Me.BandanlagenToolStripMenuItem})
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        resources.ApplyResources(Me.ImportToolStripMenuItem, "ImportToolStripMenuItem")
        '
        'VectorDataToolStripMenuItem
        '
        Me.VectorDataToolStripMenuItem.Name = "VectorDataToolStripMenuItem"
        resources.ApplyResources(Me.VectorDataToolStripMenuItem, "VectorDataToolStripMenuItem")
        '
        'ShapeFileToolStripMenuItem
        '
        Me.ShapeFileToolStripMenuItem.Name = "ShapeFileToolStripMenuItem"
        resources.ApplyResources(Me.ShapeFileToolStripMenuItem, "ShapeFileToolStripMenuItem")
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        resources.ApplyResources(Me.ToolStripSeparator32, "ToolStripSeparator32")
        '
        'ImageToolStripMenuItem
        '
        Me.ImageToolStripMenuItem.Name = "ImageToolStripMenuItem"
        resources.ApplyResources(Me.ImageToolStripMenuItem, "ImageToolStripMenuItem")
        '
        'ToolStripSeparator33
        '
        Me.ToolStripSeparator33.Name = "ToolStripSeparator33"
        resources.ApplyResources(Me.ToolStripSeparator33, "ToolStripSeparator33")
        '
        'NoiseMapToolStripMenuItem
        '
        Me.NoiseMapToolStripMenuItem.Name = "NoiseMapToolStripMenuItem"
        resources.ApplyResources(Me.NoiseMapToolStripMenuItem, "NoiseMapToolStripMenuItem")
        '
        'GridFileToolStripMenuItem
        '
        Me.GridFileToolStripMenuItem.Name = "GridFileToolStripMenuItem"
        resources.ApplyResources(Me.GridFileToolStripMenuItem, "GridFileToolStripMenuItem")
        '
        'ToolStripSeparator34
        '
        Me.ToolStripSeparator34.Name = "ToolStripSeparator34"
        resources.ApplyResources(Me.ToolStripSeparator34, "ToolStripSeparator34")
        '
        'SAOSNPToolStripMenuItem
        '
        Me.SAOSNPToolStripMenuItem.Name = "SAOSNPToolStripMenuItem"
        resources.ApplyResources(Me.SAOSNPToolStripMenuItem, "SAOSNPToolStripMenuItem")
        '
        'QSIToolStripMenuItem
        '
        Me.QSIToolStripMenuItem.Name = "QSIToolStripMenuItem"
        resources.ApplyResources(Me.QSIToolStripMenuItem, "QSIToolStripMenuItem")
        '
        'ToolStripSeparator35
        '
        Me.ToolStripSeparator35.Name = "ToolStripSeparator35"
        resources.ApplyResources(Me.ToolStripSeparator35, "ToolStripSeparator35")
        '
        'DGMToolStripMenuItem
        '
        Me.DGMToolStripMenuItem.Name = "DGMToolStripMenuItem"
        resources.ApplyResources(Me.DGMToolStripMenuItem, "DGMToolStripMenuItem")
        '
        'XYZToolStripMenuItem
        '
        Me.XYZToolStripMenuItem.Name = "XYZToolStripMenuItem"
        resources.ApplyResources(Me.XYZToolStripMenuItem, "XYZToolStripMenuItem")
        '
        'GebäudeNRWToolStripMenuItem
        '
        Me.GebäudeNRWToolStripMenuItem.Name = "GebäudeNRWToolStripMenuItem"
        resources.ApplyResources(Me.GebäudeNRWToolStripMenuItem, "GebäudeNRWToolStripMenuItem")
        '
        'ToolStripSeparator53
        '
        Me.ToolStripSeparator53.Name = "ToolStripSeparator53"
        resources.ApplyResources(Me.ToolStripSeparator53, "ToolStripSeparator53")
        '
        'ADFToolStripMenuItem
        '
        Me.ADFToolStripMenuItem.Name = "ADFToolStripMenuItem"
        resources.ApplyResources(Me.ADFToolStripMenuItem, "ADFToolStripMenuItem")
        '
        'WMSServiceToolStripMenuItem
        '
        Me.WMSServiceToolStripMenuItem.Name = "WMSServiceToolStripMenuItem"
        resources.ApplyResources(Me.WMSServiceToolStripMenuItem, "WMSServiceToolStripMenuItem")
        '
        'TileMapServiceToolStripMenuItem
        '
        Me.TileMapServiceToolStripMenuItem.Name = "TileMapServiceToolStripMenuItem"
        resources.ApplyResources(Me.TileMapServiceToolStripMenuItem, "TileMapServiceToolStripMenuItem")
        '
        'CalcXMLToolStripMenuItem
        '
        Me.CalcXMLToolStripMenuItem.Name = "CalcXMLToolStripMenuItem"
        resources.ApplyResources(Me.CalcXMLToolStripMenuItem, "CalcXMLToolStripMenuItem")
        '
        'OSMToolStripMenuItem
        '
        Me.OSMToolStripMenuItem.Name = "OSMToolStripMenuItem"
        resources.ApplyResources(Me.OSMToolStripMenuItem, "OSMToolStripMenuItem")
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        resources.ApplyResources(Me.ToolStripMenuItem5, "ToolStripMenuItem5")
        '
        'LandGMLToolStripMenuItem
        '
        Me.LandGMLToolStripMenuItem.Name = "LandGMLToolStripMenuItem"
        resources.ApplyResources(Me.LandGMLToolStripMenuItem, "LandGMLToolStripMenuItem")
        '
        'LärmkarteSAOSToolStripMenuItem
        '
        Me.LärmkarteSAOSToolStripMenuItem.Name = "LärmkarteSAOSToolStripMenuItem"
        resources.ApplyResources(Me.LärmkarteSAOSToolStripMenuItem, "LärmkarteSAOSToolStripMenuItem")
        '
        'BNAToolStripMenuItem
        '
        Me.BNAToolStripMenuItem.Name = "BNAToolStripMenuItem"
        resources.ApplyResources(Me.BNAToolStripMenuItem, "BNAToolStripMenuItem")
        '
        'BandanlagenToolStripMenuItem
        '
        Me.BandanlagenToolStripMenuItem.Name = "BandanlagenToolStripMenuItem"
        resources.ApplyResources(Me.BandanlagenToolStripMenuItem, "BandanlagenToolStripMenuItem")
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.QSIExportToolStripMenuItem1, Me.CreateProjectCopyToolStripMenuItem})
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        resources.ApplyResources(Me.ExportToolStripMenuItem, "ExportToolStripMenuItem")
        '
        'QSIExportToolStripMenuItem1
        '
        Me.QSIExportToolStripMenuItem1.Name = "QSIExportToolStripMenuItem1"
        resources.ApplyResources(Me.QSIExportToolStripMenuItem1, "QSIExportToolStripMenuItem1")
        '
        'CreateProjectCopyToolStripMenuItem
        '
        Me.CreateProjectCopyToolStripMenuItem.Name = "CreateProjectCopyToolStripMenuItem"
        resources.ApplyResources(Me.CreateProjectCopyToolStripMenuItem, "CreateProjectCopyToolStripMenuItem")
        '
        'ToolStripSeparator38
        '
        Me.ToolStripSeparator38.Name = "ToolStripSeparator38"
        resources.ApplyResources(Me.ToolStripSeparator38, "ToolStripSeparator38")
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        resources.ApplyResources(Me.PrintToolStripMenuItem, "PrintToolStripMenuItem")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'RecentlyUsedDocumentsToolStripMenuItem
        '
        Me.RecentlyUsedDocumentsToolStripMenuItem.Name = "RecentlyUsedDocumentsToolStripMenuItem"
        resources.ApplyResources(Me.RecentlyUsedDocumentsToolStripMenuItem, "RecentlyUsedDocumentsToolStripMenuItem")
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        resources.ApplyResources(Me.ExitToolStripMenuItem, "ExitToolStripMenuItem")
        '
        'LayerToolStripMenuItem
        '
        Me.LayerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem1, Me.ToolStripSeparator20, Me.DBTableToolStripMenuItem, Me.ShowTableToolStripMenuItem, Me.ToolStripSeparator21, Me.DeleteScopeToolStripMenuItem, Me.DuplicateLayerToolStripMenuItem, Me.DeleteLayerToolStripMenuItem, Me.ToolStripSeparator22, Me.ExportStyleToolStripMenuItem, Me.ImportStyleToolStripMenuItem, Me.ToolStripSeparator23, Me.RecalcExtentToolStripMenuItem, Me.CalculationsToolStripMenuItem, Me.ToolStripSeparator43, Me.RecalcEmissionToolStripMenuItem, Me.ImportMissingDBaseEntraysToolStripMenuItem, Me.ExportMetadataToolStripMenuItem, Me.ToolStripSeparator48, Me.MoveLayerToolStripMenuItem, Me.MoveLayeronlySelectedShapesToolStripMenuItem, Me.ToolStripMenuItem6})
        Me.LayerToolStripMenuItem.Name = "LayerToolStripMenuItem"
        resources.ApplyResources(Me.LayerToolStripMenuItem, "LayerToolStripMenuItem")
        '
        'NewToolStripMenuItem1
        '
        Me.NewToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReceiverToolStripMenuItem, Me.ToolStripSeparator7, Me.PointSourceToolStripMenuItem, Me.LineSourceToolStripMenuItem, Me.AreaSourceToolStripMenuItem, Me.VerticalAreaSourceToolStripMenuItem, Me.ToolStripSeparator8, Me.RoadToolStripMenuItem, Me.ParkingLotToolStripMenuItem, Me.CrossingToolStripMenuItem, Me.Schall032012ToolStripMenuItem, Me.RailwayToolStripMenuItem, Me.ToolStripSeparator11, Me.BuildingToolStripMenuItem, Me.ScreenToolStripMenuItem, Me.Reflector3DToolStripMenuItem, Me.BridgeToolStripMenuItem, Me.FoliageToolStripMenuItem, Me.ToolStripSeparator12, Me.TerrainToolStripMenuItem, Me.TerrainPointsToolStripMenuItem, Me.EmbankmentToolStripMenuItem, Me.GroundPropertyToolStripMenuItem, Me.DesignatedLandUseToolStripMenuItem, Me.ToolStripSeparator13, Me.CalculaToolStripMenuItem, Me.VGridToolStripMenuItem, Me.ModuleToolStripMenuItem, Me.ToolStripSeparator46, Me.ToolStripMenuItem3})
        Me.NewToolStripMenuItem1.Name = "NewToolStripMenuItem1"
        resources.ApplyResources(Me.NewToolStripMenuItem1, "NewToolStripMenuItem1")
        '
        'ReceiverToolStripMenuItem
        '
        resources.ApplyResources(Me.ReceiverToolStripMenuItem, "ReceiverToolStripMenuItem")
        Me.ReceiverToolStripMenuItem.Name = "ReceiverToolStripMenuItem"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'PointSourceToolStripMenuItem
        '
        Me.PointSourceToolStripMenuItem.Name = "PointSourceToolStripMenuItem"
        resources.ApplyResources(Me.PointSourceToolStripMenuItem, "PointSourceToolStripMenuItem")
        '
        'LineSourceToolStripMenuItem
        '
        Me.LineSourceToolStripMenuItem.Name = "LineSourceToolStripMenuItem"
        resources.ApplyResources(Me.LineSourceToolStripMenuItem, "LineSourceToolStripMenuItem")
        '
        'AreaSourceToolStripMenuItem
        '
        Me.AreaSourceToolStripMenuItem.Name = "AreaSourceToolStripMenuItem"
        resources.ApplyResources(Me.AreaSourceToolStripMenuItem, "AreaSourceToolStripMenuItem")
        '
        'VerticalAreaSourceToolStripMenuItem
        '
        Me.VerticalAreaSourceToolStripMenuItem.Name = "VerticalAreaSourceToolStripMenuItem"
        resources.ApplyResources(Me.VerticalAreaSourceToolStripMenuItem, "VerticalAreaSourceToolStripMenuItem")
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        '
        'RoadToolStripMenuItem
        '
        Me.RoadToolStripMenuItem.Name = "RoadToolStripMenuItem"
        resources.ApplyResources(Me.RoadToolStripMenuItem, "RoadToolStripMenuItem")
        '
        'ParkingLotToolStripMenuItem
        '
        Me.ParkingLotToolStripMenuItem.Name = "ParkingLotToolStripMenuItem"
        resources.ApplyResources(Me.ParkingLotToolStripMenuItem, "ParkingLotToolStripMenuItem")
        '
        'CrossingToolStripMenuItem
        '
        Me.CrossingToolStripMenuItem.Name = "CrossingToolStripMenuItem"
        resources.ApplyResources(Me.CrossingToolStripMenuItem, "CrossingToolStripMenuItem")
        '
        'Schall032012ToolStripMenuItem
        '
        Me.Schall032012ToolStripMenuItem.Name = "Schall032012ToolStripMenuItem"
        resources.ApplyResources(Me.Schall032012ToolStripMenuItem, "Schall032012ToolStripMenuItem")
        '
        'RailwayToolStripMenuItem
        '
        Me.RailwayToolStripMenuItem.Name = "RailwayToolStripMenuItem"
        resources.ApplyResources(Me.RailwayToolStripMenuItem, "RailwayToolStripMenuItem")
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        resources.ApplyResources(Me.ToolStripSeparator11, "ToolStripSeparator11")
        '
        'BuildingToolStripMenuItem
        '
        Me.BuildingToolStripMenuItem.Name = "BuildingToolStripMenuItem"
        resources.ApplyResources(Me.BuildingToolStripMenuItem, "BuildingToolStripMenuItem")
        '
        'ScreenToolStripMenuItem
        '
        Me.ScreenToolStripMenuItem.Name = "ScreenToolStripMenuItem"
        resources.ApplyResources(Me.ScreenToolStripMenuItem, "ScreenToolStripMenuItem")
        '
        'Reflector3DToolStripMenuItem
        '
        Me.Reflector3DToolStripMenuItem.Name = "Reflector3DToolStripMenuItem"
        resources.ApplyResources(Me.Reflector3DToolStripMenuItem, "Reflector3DToolStripMenuItem")
        '
        'BridgeToolStripMenuItem
        '
        Me.BridgeToolStripMenuItem.Name = "BridgeToolStripMenuItem"
        resources.ApplyResources(Me.BridgeToolStripMenuItem, "BridgeToolStripMenuItem")
        '
        'FoliageToolStripMenuItem
        '
        Me.FoliageToolStripMenuItem.Name = "FoliageToolStripMenuItem"
        resources.ApplyResources(Me.FoliageToolStripMenuItem, "FoliageToolStripMenuItem")
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        resources.ApplyResources(Me.ToolStripSeparator12, "ToolStripSeparator12")
        '
        'TerrainToolStripMenuItem
        '
        Me.TerrainToolStripMenuItem.Name = "TerrainToolStripMenuItem"
        resources.ApplyResources(Me.TerrainToolStripMenuItem, "TerrainToolStripMenuItem")
        '
        'TerrainPointsToolStripMenuItem
        '
        Me.TerrainPointsToolStripMenuItem.Name = "TerrainPointsToolStripMenuItem"
        resources.ApplyResources(Me.TerrainPointsToolStripMenuItem, "TerrainPointsToolStripMenuItem")
        '
        'EmbankmentToolStripMenuItem
        '
        Me.EmbankmentToolStripMenuItem.Name = "EmbankmentToolStripMenuItem"
        resources.ApplyResources(Me.EmbankmentToolStripMenuItem, "EmbankmentToolStripMenuItem")
        '
        'GroundPropertyToolStripMenuItem
        '
        Me.GroundPropertyToolStripMenuItem.Name = "GroundPropertyToolStripMenuItem"
        resources.ApplyResources(Me.GroundPropertyToolStripMenuItem, "GroundPropertyToolStripMenuItem")
        '
        'DesignatedLandUseToolStripMenuItem
        '
        Me.DesignatedLandUseToolStripMenuItem.Name = "DesignatedLandUseToolStripMenuItem"
        resources.ApplyResources(Me.DesignatedLandUseToolStripMenuItem, "DesignatedLandUseToolStripMenuItem")
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        resources.ApplyResources(Me.ToolStripSeparator13, "ToolStripSeparator13")
        '
        'CalculaToolStripMenuItem
        '
        Me.CalculaToolStripMenuItem.Name = "CalculaToolStripMenuItem"
        resources.ApplyResources(Me.CalculaToolStripMenuItem, "CalculaToolStripMenuItem")
        '
        'VGridToolStripMenuItem
        '
        Me.VGridToolStripMenuItem.Name = "VGridToolStripMenuItem"
        resources.ApplyResources(Me.VGridToolStripMenuItem, "VGridToolStripMenuItem")
        '
        'ModuleToolStripMenuItem
        '
        Me.ModuleToolStripMenuItem.Name = "ModuleToolStripMenuItem"
        resources.ApplyResources(Me.ModuleToolStripMenuItem, "ModuleToolStripMenuItem")
        '
        'ToolStripSeparator46
        '
        Me.ToolStripSeparator46.Name = "ToolStripSeparator46"
        resources.ApplyResources(Me.ToolStripSeparator46, "ToolStripSeparator46")
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        resources.ApplyResources(Me.ToolStripMenuItem3, "ToolStripMenuItem3")
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        resources.ApplyResources(Me.ToolStripSeparator20, "ToolStripSeparator20")
        '
        'DBTableToolStripMenuItem
        '
        Me.DBTableToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddColumnToolStripMenuItem, Me.RenameColumnToolStripMenuItem1, Me.DeleteColumnToolStripMenuItem, Me.ToolStripSeparator36, Me.PrintTableToolStripMenuItem, Me.ExportToPdfToolStripMenuItem1, Me.CsvExportToolStripMenuItem})
        Me.DBTableToolStripMenuItem.Name = "DBTableToolStripMenuItem"
        resources.ApplyResources(Me.DBTableToolStripMenuItem, "DBTableToolStripMenuItem")
        '
        'AddColumnToolStripMenuItem
        '
        Me.AddColumnToolStripMenuItem.Name = "AddColumnToolStripMenuItem"
        resources.ApplyResources(Me.AddColumnToolStripMenuItem, "AddColumnToolStripMenuItem")
        '
        'RenameColumnToolStripMenuItem1
        '
        Me.RenameColumnToolStripMenuItem1.Name = "RenameColumnToolStripMenuItem1"
        resources.ApplyResources(Me.RenameColumnToolStripMenuItem1, "RenameColumnToolStripMenuItem1")
        '
        'DeleteColumnToolStripMenuItem
        '
        Me.DeleteColumnToolStripMenuItem.Name = "DeleteColumnToolStripMenuItem"
        resources.ApplyResources(Me.DeleteColumnToolStripMenuItem, "DeleteColumnToolStripMenuItem")
        '
        'ToolStripSeparator36
        '
        Me.ToolStripSeparator36.Name = "ToolStripSeparator36"
        resources.ApplyResources(Me.ToolStripSeparator36, "ToolStripSeparator36")
        '
        'PrintTableToolStripMenuItem
        '
        Me.PrintTableToolStripMenuItem.Name = "PrintTableToolStripMenuItem"
        resources.ApplyResources(Me.PrintTableToolStripMenuItem, "PrintTableToolStripMenuItem")
        '
        'ExportToPdfToolStripMenuItem1
        '
        Me.ExportToPdfToolStripMenuItem1.Name = "ExportToPdfToolStripMenuItem1"
        resources.ApplyResources(Me.ExportToPdfToolStripMenuItem1, "ExportToPdfToolStripMenuItem1")
        '
        'CsvExportToolStripMenuItem
        '
        Me.CsvExportToolStripMenuItem.Name = "CsvExportToolStripMenuItem"
        resources.ApplyResources(Me.CsvExportToolStripMenuItem, "CsvExportToolStripMenuItem")
        '
        'ShowTableToolStripMenuItem
        '
        Me.ShowTableToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllShapesToolStripMenuItem, Me.SelectedShapesToolStripMenuItem})
        Me.ShowTableToolStripMenuItem.Name = "ShowTableToolStripMenuItem"
        resources.ApplyResources(Me.ShowTableToolStripMenuItem, "ShowTableToolStripMenuItem")
        '
        'AllShapesToolStripMenuItem
        '
        Me.AllShapesToolStripMenuItem.Name = "AllShapesToolStripMenuItem"
        resources.ApplyResources(Me.AllShapesToolStripMenuItem, "AllShapesToolStripMenuItem")
        '
        'SelectedShapesToolStripMenuItem
        '
        Me.SelectedShapesToolStripMenuItem.Name = "SelectedShapesToolStripMenuItem"
        resources.ApplyResources(Me.SelectedShapesToolStripMenuItem, "SelectedShapesToolStripMenuItem")
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        resources.ApplyResources(Me.ToolStripSeparator21, "ToolStripSeparator21")
        '
        'DeleteScopeToolStripMenuItem
        '
        Me.DeleteScopeToolStripMenuItem.Name = "DeleteScopeToolStripMenuItem"
        resources.ApplyResources(Me.DeleteScopeToolStripMenuItem, "DeleteScopeToolStripMenuItem")
        '
        'DuplicateLayerToolStripMenuItem
        '
        Me.DuplicateLayerToolStripMenuItem.Name = "DuplicateLayerToolStripMenuItem"
        resources.ApplyResources(Me.DuplicateLayerToolStripMenuItem, "DuplicateLayerToolStripMenuItem")
        '
        'DeleteLayerToolStripMenuItem
        '
        Me.DeleteLayerToolStripMenuItem.Name = "DeleteLayerToolStripMenuItem"
        resources.ApplyResources(Me.DeleteLayerToolStripMenuItem, "DeleteLayerToolStripMenuItem")
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        resources.ApplyResources(Me.ToolStripSeparator22, "ToolStripSeparator22")
        '
        'ExportStyleToolStripMenuItem
        '
        Me.ExportStyleToolStripMenuItem.Name = "ExportStyleToolStripMenuItem"
        resources.ApplyResources(Me.ExportStyleToolStripMenuItem, "ExportStyleToolStripMenuItem")
        '
        'ImportStyleToolStripMenuItem
        '
        Me.ImportStyleToolStripMenuItem.Name = "ImportStyleToolStripMenuItem"
        resources.ApplyResources(Me.ImportStyleToolStripMenuItem, "ImportStyleToolStripMenuItem")
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        resources.ApplyResources(Me.ToolStripSeparator23, "ToolStripSeparator23")
        '
        'RecalcExtentToolStripMenuItem
        '
        Me.RecalcExtentToolStripMenuItem.Name = "RecalcExtentToolStripMenuItem"
        resources.ApplyResources(Me.RecalcExtentToolStripMenuItem, "RecalcExtentToolStripMenuItem")
        '
        'CalculationsToolStripMenuItem
        '
        Me.CalculationsToolStripMenuItem.Name = "CalculationsToolStripMenuItem"
        resources.ApplyResources(Me.CalculationsToolStripMenuItem, "CalculationsToolStripMenuItem")
        '
        'ToolStripSeparator43
        '
        Me.ToolStripSeparator43.Name = "ToolStripSeparator43"
        resources.ApplyResources(Me.ToolStripSeparator43, "ToolStripSeparator43")
        '
        'RecalcEmissionToolStripMenuItem
        '
        Me.RecalcEmissionToolStripMenuItem.Name = "RecalcEmissionToolStripMenuItem"
        resources.ApplyResources(Me.RecalcEmissionToolStripMenuItem, "RecalcEmissionToolStripMenuItem")
        '
        'ImportMissingDBaseEntraysToolStripMenuItem
        '
        Me.ImportMissingDBaseEntraysToolStripMenuItem.Name = "ImportMissingDBaseEntraysToolStripMenuItem"
        resources.ApplyResources(Me.ImportMissingDBaseEntraysToolStripMenuItem, "ImportMissingDBaseEntraysToolStripMenuItem")
        '
        'ExportMetadataToolStripMenuItem
        '
        Me.ExportMetadataToolStripMenuItem.Name = "ExportMetadataToolStripMenuItem"
        resources.ApplyResources(Me.ExportMetadataToolStripMenuItem, "ExportMetadataToolStripMenuItem")
        '
        'ToolStripSeparator48
        '
        Me.ToolStripSeparator48.Name = "ToolStripSeparator48"
        resources.ApplyResources(Me.ToolStripSeparator48, "ToolStripSeparator48")
        '
        'MoveLayerToolStripMenuItem
        '
        Me.MoveLayerToolStripMenuItem.Name = "MoveLayerToolStripMenuItem"
        resources.ApplyResources(Me.MoveLayerToolStripMenuItem, "MoveLayerToolStripMenuItem")
        '
        'MoveLayeronlySelectedShapesToolStripMenuItem
        '
        Me.MoveLayeronlySelectedShapesToolStripMenuItem.Name = "MoveLayeronlySelectedShapesToolStripMenuItem"
        resources.ApplyResources(Me.MoveLayeronlySelectedShapesToolStripMenuItem, "MoveLayeronlySelectedShapesToolStripMenuItem")
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        resources.ApplyResources(Me.ToolStripMenuItem6, "ToolStripMenuItem6")
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.PastecopyAllFieldsToolStripMenuItem, Me.PasteAsPolygonToolStripMenuItem, Me.ToolStripSeparator41, Me.SelectWithShapeToolStripMenuItem1, Me.SelectAllShapesActiveLayerToolStripMenuItem, Me.DeselectAllShapesToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        resources.ApplyResources(Me.EditToolStripMenuItem, "EditToolStripMenuItem")
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        resources.ApplyResources(Me.CopyToolStripMenuItem, "CopyToolStripMenuItem")
        '
        'PasteToolStripMenuItem
        '
        resources.ApplyResources(Me.PasteToolStripMenuItem, "PasteToolStripMenuItem")
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        '
        'PastecopyAllFieldsToolStripMenuItem
        '
        resources.ApplyResources(Me.PastecopyAllFieldsToolStripMenuItem, "PastecopyAllFieldsToolStripMenuItem")
        Me.PastecopyAllFieldsToolStripMenuItem.Name = "PastecopyAllFieldsToolStripMenuItem"
        '
        'PasteAsPolygonToolStripMenuItem
        '
        resources.ApplyResources(Me.PasteAsPolygonToolStripMenuItem, "PasteAsPolygonToolStripMenuItem")
        Me.PasteAsPolygonToolStripMenuItem.Name = "PasteAsPolygonToolStripMenuItem"
        '
        'ToolStripSeparator41
        '
        Me.ToolStripSeparator41.Name = "ToolStripSeparator41"
        resources.ApplyResources(Me.ToolStripSeparator41, "ToolStripSeparator41")
        '
        'SelectWithShapeToolStripMenuItem1
        '
        Me.SelectWithShapeToolStripMenuItem1.Name = "SelectWithShapeToolStripMenuItem1"
        resources.ApplyResources(Me.SelectWithShapeToolStripMenuItem1, "SelectWithShapeToolStripMenuItem1")
        '
        'SelectAllShapesActiveLayerToolStripMenuItem
        '
        Me.SelectAllShapesActiveLayerToolStripMenuItem.Name = "SelectAllShapesActiveLayerToolStripMenuItem"
        resources.ApplyResources(Me.SelectAllShapesActiveLayerToolStripMenuItem, "SelectAllShapesActiveLayerToolStripMenuItem")
        '
        'DeselectAllShapesToolStripMenuItem
        '
        Me.DeselectAllShapesToolStripMenuItem.Name = "DeselectAllShapesToolStripMenuItem"
        resources.ApplyResources(Me.DeselectAllShapesToolStripMenuItem, "DeselectAllShapesToolStripMenuItem")
        '
        'ViewToolStripMenuItem
        '
        Me.ViewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolbarToolStripMenuItem, Me.ToolStripSeparator19, Me.PalFormToolStripMenuItem, Me.ToolStripSeparator18, Me.SpectrumDBaseToolStripMenuItem, Me.RWDBaseToolStripMenuItem, Me.DirectivityDBaseToolStripMenuItem, Me.ZugkategorieDBaseToolStripMenuItem, Me.TrainClassesSchall032012ToolStripMenuItem, Me.StreckenabschnitteSchall032012ToolStripMenuItem})
        Me.ViewToolStripMenuItem.Name = "ViewToolStripMenuItem"
        resources.ApplyResources(Me.ViewToolStripMenuItem, "ViewToolStripMenuItem")
        '
        'ToolbarToolStripMenuItem
        '
        Me.ToolbarToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StandardToolStripMenuItem, Me.ViewToolStripMenuItem1, Me.TransformToolStripMenuItem1, Me.SelectToolStripMenuItem1, Me.BuildingNoiseMapToolStripMenuItem1})
        Me.ToolbarToolStripMenuItem.Name = "ToolbarToolStripMenuItem"
        resources.ApplyResources(Me.ToolbarToolStripMenuItem, "ToolbarToolStripMenuItem")
        '
        'StandardToolStripMenuItem
        '
        Me.StandardToolStripMenuItem.Checked = My.MySettings.Default.ToolStandard
        Me.StandardToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.StandardToolStripMenuItem.Name = "StandardToolStripMenuItem"
        resources.ApplyResources(Me.StandardToolStripMenuItem, "StandardToolStripMenuItem")
        '
        'ViewToolStripMenuItem1
        '
        Me.ViewToolStripMenuItem1.Checked = My.MySettings.Default.ToolView
        Me.ViewToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ViewToolStripMenuItem1.Name = "ViewToolStripMenuItem1"
        resources.ApplyResources(Me.ViewToolStripMenuItem1, "ViewToolStripMenuItem1")
        '
        'TransformToolStripMenuItem1
        '
        Me.TransformToolStripMenuItem1.Checked = True
        Me.TransformToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TransformToolStripMenuItem1.Name = "TransformToolStripMenuItem1"
        resources.ApplyResources(Me.TransformToolStripMenuItem1, "TransformToolStripMenuItem1")
        '
        'SelectToolStripMenuItem1
        '
        Me.SelectToolStripMenuItem1.Checked = True
        Me.SelectToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SelectToolStripMenuItem1.Name = "SelectToolStripMenuItem1"
        resources.ApplyResources(Me.SelectToolStripMenuItem1, "SelectToolStripMenuItem1")
        '
        'BuildingNoiseMapToolStripMenuItem1
        '
        Me.BuildingNoiseMapToolStripMenuItem1.Name = "BuildingNoiseMapToolStripMenuItem1"
        resources.ApplyResources(Me.BuildingNoiseMapToolStripMenuItem1, "BuildingNoiseMapToolStripMenuItem1")
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        resources.ApplyResources(Me.ToolStripSeparator19, "ToolStripSeparator19")
        '
        'PalFormToolStripMenuItem
        '
        Me.PalFormToolStripMenuItem.Name = "PalFormToolStripMenuItem"
        resources.ApplyResources(Me.PalFormToolStripMenuItem, "PalFormToolStripMenuItem")
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        resources.ApplyResources(Me.ToolStripSeparator18, "ToolStripSeparator18")
        '
        'SpectrumDBaseToolStripMenuItem
        '
        Me.SpectrumDBaseToolStripMenuItem.Name = "SpectrumDBaseToolStripMenuItem"
        resources.ApplyResources(Me.SpectrumDBaseToolStripMenuItem, "SpectrumDBaseToolStripMenuItem")
        '
        'RWDBaseToolStripMenuItem
        '
        Me.RWDBaseToolStripMenuItem.Name = "RWDBaseToolStripMenuItem"
        resources.ApplyResources(Me.RWDBaseToolStripMenuItem, "RWDBaseToolStripMenuItem")
        '
        'DirectivityDBaseToolStripMenuItem
        '
        Me.DirectivityDBaseToolStripMenuItem.Name = "DirectivityDBaseToolStripMenuItem"
        resources.ApplyResources(Me.DirectivityDBaseToolStripMenuItem, "DirectivityDBaseToolStripMenuItem")
        '
        'ZugkategorieDBaseToolStripMenuItem
        '
        Me.ZugkategorieDBaseToolStripMenuItem.Name = "ZugkategorieDBaseToolStripMenuItem"
        resources.ApplyResources(Me.ZugkategorieDBaseToolStripMenuItem, "ZugkategorieDBaseToolStripMenuItem")
        '
        'TrainClassesSchall032012ToolStripMenuItem
        '
        Me.TrainClassesSchall032012ToolStripMenuItem.Name = "TrainClassesSchall032012ToolStripMenuItem"
        resources.ApplyResources(Me.TrainClassesSchall032012ToolStripMenuItem, "TrainClassesSchall032012ToolStripMenuItem")
        '
        'StreckenabschnitteSchall032012ToolStripMenuItem
        '
        Me.StreckenabschnitteSchall032012ToolStripMenuItem.Name = "StreckenabschnitteSchall032012ToolStripMenuItem"
        resources.ApplyResources(Me.StreckenabschnitteSchall032012ToolStripMenuItem, "StreckenabschnitteSchall032012ToolStripMenuItem")
        '
        'CalculationToolStripMenuItem
        '
        Me.CalculationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PreparationToolStripMenuItem, Me.ToolStripSeparator15, Me.SinglePointToolStripMenuItem, Me.RasterToolStripMenuItem, Me.VerticalGridToolStripMenuItem, Me.BuildingNoiseMapToolStripMenuItem, Me.ShowBuildingNoiseMapToolStripMenuItem, Me.BulidingNoiseMapCalculationsToolStripMenuItem, Me.VBEBBelastetenzahlenToolStripMenuItem, Me.VBEBBelastetenzahlenfromNoiseMapToolStripMenuItem, Me.CreateToolStripMenuItem, Me.ToolStripSeparator16, Me.EmissionTableToolStripMenuItem, Me.ResultTableToolStripMenuItem, Me.ResultTablesToolStripMenuItem, Me.ToolStripSeparator17, Me.CreateTerrainGridToolStripMenuItem, Me.AvaibleToolStripMenuItem, Me.GridOperationsToolStripMenuItem, Me.ToolStripSeparator27, Me.VariantsToolStripMenuItem, Me.VariantsWindowModeToolStripMenuItem, Me.ToolStripSeparator45, Me.CreateModuleToolStripMenuItem, Me.ShowModulesToolStripMenuItem, Me.ModuleCalculationToolStripMenuItem, Me.ToolStripSeparator47, Me.ToolStripMenuItem4, Me.ToolStripSeparator52, Me.MInderungToolStripMenuItem1})
        Me.CalculationToolStripMenuItem.Name = "CalculationToolStripMenuItem"
        resources.ApplyResources(Me.CalculationToolStripMenuItem, "CalculationToolStripMenuItem")
        '
        'PreparationToolStripMenuItem
        '
        Me.PreparationToolStripMenuItem.Name = "PreparationToolStripMenuItem"
        resources.ApplyResources(Me.PreparationToolStripMenuItem, "PreparationToolStripMenuItem")
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        resources.ApplyResources(Me.ToolStripSeparator15, "ToolStripSeparator15")
        '
        'SinglePointToolStripMenuItem
        '
        Me.SinglePointToolStripMenuItem.Name = "SinglePointToolStripMenuItem"
        resources.ApplyResources(Me.SinglePointToolStripMenuItem, "SinglePointToolStripMenuItem")
        '
        'RasterToolStripMenuItem
        '
        Me.RasterToolStripMenuItem.Name = "RasterToolStripMenuItem"
        resources.ApplyResources(Me.RasterToolStripMenuItem, "RasterToolStripMenuItem")
        '
        'VerticalGridToolStripMenuItem
        '
        Me.VerticalGridToolStripMenuItem.Name = "VerticalGridToolStripMenuItem"
        resources.ApplyResources(Me.VerticalGridToolStripMenuItem, "VerticalGridToolStripMenuItem")
        '
        'BuildingNoiseMapToolStripMenuItem
        '
        Me.BuildingNoiseMapToolStripMenuItem.Name = "BuildingNoiseMapToolStripMenuItem"
        resources.ApplyResources(Me.BuildingNoiseMapToolStripMenuItem, "BuildingNoiseMapToolStripMenuItem")
        '
        'ShowBuildingNoiseMapToolStripMenuItem
        '
        Me.ShowBuildingNoiseMapToolStripMenuItem.Name = "ShowBuildingNoiseMapToolStripMenuItem"
        resources.ApplyResources(Me.ShowBuildingNoiseMapToolStripMenuItem, "ShowBuildingNoiseMapToolStripMenuItem")
        '
        'BulidingNoiseMapCalculationsToolStripMenuItem
        '
        Me.BulidingNoiseMapCalculationsToolStripMenuItem.Name = "BulidingNoiseMapCalculationsToolStripMenuItem"
        resources.ApplyResources(Me.BulidingNoiseMapCalculationsToolStripMenuItem, "BulidingNoiseMapCalculationsToolStripMenuItem")
        '
        'VBEBBelastetenzahlenToolStripMenuItem
        '
        Me.VBEBBelastetenzahlenToolStripMenuItem.Name = "VBEBBelastetenzahlenToolStripMenuItem"
        resources.ApplyResources(Me.VBEBBelastetenzahlenToolStripMenuItem, "VBEBBelastetenzahlenToolStripMenuItem")
        '
        'VBEBBelastetenzahlenfromNoiseMapToolStripMenuItem
        '
        Me.VBEBBelastetenzahlenfromNoiseMapToolStripMenuItem.Name = "VBEBBelastetenzahlenfromNoiseMapToolStripMenuItem"
        resources.ApplyResources(Me.VBEBBelastetenzahlenfromNoiseMapToolStripMenuItem, "VBEBBelastetenzahlenfromNoiseMapToolStripMenuItem")
        '
        'CreateToolStripMenuItem
        '
        Me.CreateToolStripMenuItem.Name = "CreateToolStripMenuItem"
        resources.ApplyResources(Me.CreateToolStripMenuItem, "CreateToolStripMenuItem")
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        resources.ApplyResources(Me.ToolStripSeparator16, "ToolStripSeparator16")
        '
        'EmissionTableToolStripMenuItem
        '
        Me.EmissionTableToolStripMenuItem.Name = "EmissionTableToolStripMenuItem"
        resources.ApplyResources(Me.EmissionTableToolStripMenuItem, "EmissionTableToolStripMenuItem")
        '
        'ResultTableToolStripMenuItem
        '
        Me.ResultTableToolStripMenuItem.Name = "ResultTableToolStripMenuItem"
        resources.ApplyResources(Me.ResultTableToolStripMenuItem, "ResultTableToolStripMenuItem")
        '
        'ResultTablesToolStripMenuItem
        '
        Me.ResultTablesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PartialToolStripMenuItem, Me.GroupLevelToolStripMenuItem, Me.SumLevelToolStripMenuItem, Me.BuildingToolStripMenuItem1})
        Me.ResultTablesToolStripMenuItem.Name = "ResultTablesToolStripMenuItem"
        resources.ApplyResources(Me.ResultTablesToolStripMenuItem, "ResultTablesToolStripMenuItem")
        '
        'PartialToolStripMenuItem
        '
        Me.PartialToolStripMenuItem.Name = "PartialToolStripMenuItem"
        resources.ApplyResources(Me.PartialToolStripMenuItem, "PartialToolStripMenuItem")
        '
        'GroupLevelToolStripMenuItem
        '
        Me.GroupLevelToolStripMenuItem.Name = "GroupLevelToolStripMenuItem"
        resources.ApplyResources(Me.GroupLevelToolStripMenuItem, "GroupLevelToolStripMenuItem")
        '
        'SumLevelToolStripMenuItem
        '
        Me.SumLevelToolStripMenuItem.Name = "SumLevelToolStripMenuItem"
        resources.ApplyResources(Me.SumLevelToolStripMenuItem, "SumLevelToolStripMenuItem")
        '
        'BuildingToolStripMenuItem1
        '
        Me.BuildingToolStripMenuItem1.Name = "BuildingToolStripMenuItem1"
        resources.ApplyResources(Me.BuildingToolStripMenuItem1, "BuildingToolStripMenuItem1")
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        resources.ApplyResources(Me.ToolStripSeparator17, "ToolStripSeparator17")
        '
        'CreateTerrainGridToolStripMenuItem
        '
        Me.CreateTerrainGridToolStripMenuItem.Name = "CreateTerrainGridToolStripMenuItem"
        resources.ApplyResources(Me.CreateTerrainGridToolStripMenuItem, "CreateTerrainGridToolStripMenuItem")
        '
        'AvaibleToolStripMenuItem
        '
        Me.AvaibleToolStripMenuItem.Name = "AvaibleToolStripMenuItem"
        resources.ApplyResources(Me.AvaibleToolStripMenuItem, "AvaibleToolStripMenuItem")
        '
        'GridOperationsToolStripMenuItem
        '
        Me.GridOperationsToolStripMenuItem.Name = "GridOperationsToolStripMenuItem"
        resources.ApplyResources(Me.GridOperationsToolStripMenuItem, "GridOperationsToolStripMenuItem")
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        resources.ApplyResources(Me.ToolStripSeparator27, "ToolStripSeparator27")
        '
        'VariantsToolStripMenuItem
        '
        Me.VariantsToolStripMenuItem.Name = "VariantsToolStripMenuItem"
        resources.ApplyResources(Me.VariantsToolStripMenuItem, "VariantsToolStripMenuItem")
        '
        'VariantsWindowModeToolStripMenuItem
        '
        Me.VariantsWindowModeToolStripMenuItem.Name = "VariantsWindowModeToolStripMenuItem"
        resources.ApplyResources(Me.VariantsWindowModeToolStripMenuItem, "VariantsWindowModeToolStripMenuItem")
        '
        'ToolStripSeparator45
        '
        Me.ToolStripSeparator45.Name = "ToolStripSeparator45"
        resources.ApplyResources(Me.ToolStripSeparator45, "ToolStripSeparator45")
        '
        'CreateModuleToolStripMenuItem
        '
        Me.CreateModuleToolStripMenuItem.Name = "CreateModuleToolStripMenuItem"
        resources.ApplyResources(Me.CreateModuleToolStripMenuItem, "CreateModuleToolStripMenuItem")
        '
        'ShowModulesToolStripMenuItem
        '
        Me.ShowModulesToolStripMenuItem.Name = "ShowModulesToolStripMenuItem"
        resources.ApplyResources(Me.ShowModulesToolStripMenuItem, "ShowModulesToolStripMenuItem")
        '
        'ModuleCalculationToolStripMenuItem
        '
        Me.ModuleCalculationToolStripMenuItem.Name = "ModuleCalculationToolStripMenuItem"
        resources.ApplyResources(Me.ModuleCalculationToolStripMenuItem, "ModuleCalculationToolStripMenuItem")
        '
        'ToolStripSeparator47
        '
        Me.ToolStripSeparator47.Name = "ToolStripSeparator47"
        resources.ApplyResources(Me.ToolStripSeparator47, "ToolStripSeparator47")
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        resources.ApplyResources(Me.ToolStripMenuItem4, "ToolStripMenuItem4")
        '
        'ToolStripSeparator52
        '
        Me.ToolStripSeparator52.Name = "ToolStripSeparator52"
        resources.ApplyResources(Me.ToolStripSeparator52, "ToolStripSeparator52")
        '
        'MInderungToolStripMenuItem1
        '
        Me.MInderungToolStripMenuItem1.Name = "MInderungToolStripMenuItem1"
        resources.ApplyResources(Me.MInderungToolStripMenuItem1, "MInderungToolStripMenuItem1")
        '
        'ScaleToolStripMenuItem
        '
        Me.ScaleToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ScaleToolStripMenuItem1, Me.ToolStripSeparator40, Me.Scale_10000, Me.Scale_5000, Me.Scale_2000, Me.Scale_1000, Me.Scale_500, Me.Scale_250, Me.ToolStripMenuItem8, Me.ToolStripTextBox2})
        Me.ScaleToolStripMenuItem.Name = "ScaleToolStripMenuItem"
        resources.ApplyResources(Me.ScaleToolStripMenuItem, "ScaleToolStripMenuItem")
        '
        'ScaleToolStripMenuItem1
        '
        Me.ScaleToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MeterToolStripMenuItem, Me.OffToolStripMenuItem})
        Me.ScaleToolStripMenuItem1.Name = "ScaleToolStripMenuItem1"
        resources.ApplyResources(Me.ScaleToolStripMenuItem1, "ScaleToolStripMenuItem1")
        '
        'MeterToolStripMenuItem
        '
        Me.MeterToolStripMenuItem.Name = "MeterToolStripMenuItem"
        resources.ApplyResources(Me.MeterToolStripMenuItem, "MeterToolStripMenuItem")
        '
        'OffToolStripMenuItem
        '
        Me.OffToolStripMenuItem.Name = "OffToolStripMenuItem"
        resources.ApplyResources(Me.OffToolStripMenuItem, "OffToolStripMenuItem")
        '
        'ToolStripSeparator40
        '
        Me.ToolStripSeparator40.Name = "ToolStripSeparator40"
        resources.ApplyResources(Me.ToolStripSeparator40, "ToolStripSeparator40")
        '
        'Scale_10000
        '
        Me.Scale_10000.Name = "Scale_10000"
        resources.ApplyResources(Me.Scale_10000, "Scale_10000")
        '
        'Scale_5000
        '
        Me.Scale_5000.Name = "Scale_5000"
        resources.ApplyResources(Me.Scale_5000, "Scale_5000")
        '
        'Scale_2000
        '
        Me.Scale_2000.Name = "Scale_2000"
        resources.ApplyResources(Me.Scale_2000, "Scale_2000")
        '
        'Scale_1000
        '
        Me.Scale_1000.Name = "Scale_1000"
        resources.ApplyResources(Me.Scale_1000, "Scale_1000")
        '
        'Scale_500
        '
        Me.Scale_500.Name = "Scale_500"
        resources.ApplyResources(Me.Scale_500, "Scale_500")
        '
        'Scale_250
        '
        Me.Scale_250.Name = "Scale_250"
        resources.ApplyResources(Me.Scale_250, "Scale_250")
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        resources.ApplyResources(Me.ToolStripMenuItem8, "ToolStripMenuItem8")
        '
        'ToolStripTextBox2
        '
        Me.ToolStripTextBox2.Name = "ToolStripTextBox2"
        resources.ApplyResources(Me.ToolStripTextBox2, "ToolStripTextBox2")
        '
        'AUSTALToolStripMenuItem
        '
        Me.AUSTALToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewLayerToolStripMenuItem, Me.CalcToolStripMenuItem, Me.LoadDmnaToolStripMenuItem})
        Me.AUSTALToolStripMenuItem.Name = "AUSTALToolStripMenuItem"
        resources.ApplyResources(Me.AUSTALToolStripMenuItem, "AUSTALToolStripMenuItem")
        '
        'NewLayerToolStripMenuItem
        '
        Me.NewLayerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PointSourceToolStripMenuItem1, Me.LineSourceToolStripMenuItem1, Me.AreaSourceToolStripMenuItem1, Me.ControlPointsToolStripMenuItem})
        Me.NewLayerToolStripMenuItem.Name = "NewLayerToolStripMenuItem"
        resources.ApplyResources(Me.NewLayerToolStripMenuItem, "NewLayerToolStripMenuItem")
        '
        'PointSourceToolStripMenuItem1
        '
        Me.PointSourceToolStripMenuItem1.Name = "PointSourceToolStripMenuItem1"
        resources.ApplyResources(Me.PointSourceToolStripMenuItem1, "PointSourceToolStripMenuItem1")
        '
        'LineSourceToolStripMenuItem1
        '
        Me.LineSourceToolStripMenuItem1.Name = "LineSourceToolStripMenuItem1"
        resources.ApplyResources(Me.LineSourceToolStripMenuItem1, "LineSourceToolStripMenuItem1")
        '
        'AreaSourceToolStripMenuItem1
        '
        Me.AreaSourceToolStripMenuItem1.Name = "AreaSourceToolStripMenuItem1"
        resources.ApplyResources(Me.AreaSourceToolStripMenuItem1, "AreaSourceToolStripMenuItem1")
        '
        'ControlPointsToolStripMenuItem
        '
        Me.ControlPointsToolStripMenuItem.Name = "ControlPointsToolStripMenuItem"
        resources.ApplyResources(Me.ControlPointsToolStripMenuItem, "ControlPointsToolStripMenuItem")
        '
        'CalcToolStripMenuItem
        '
        Me.CalcToolStripMenuItem.Name = "CalcToolStripMenuItem"
        resources.ApplyResources(Me.CalcToolStripMenuItem, "CalcToolStripMenuItem")
        '
        'LoadDmnaToolStripMenuItem
        '
        Me.LoadDmnaToolStripMenuItem.Name = "LoadDmnaToolStripMenuItem"
        resources.ApplyResources(Me.LoadDmnaToolStripMenuItem, "LoadDmnaToolStripMenuItem")
        '
        'DToolStripMenuItem1
        '
        Me.DToolStripMenuItem1.Name = "DToolStripMenuItem1"
        resources.ApplyResources(Me.DToolStripMenuItem1, "DToolStripMenuItem1")
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GridInterpolationToolStripMenuItem, Me.ConvertGridToAreaToolStripMenuItem, Me.ToolStripSeparator29, Me.ShowSupergridToolStripMenuItem, Me.ShowTriangulationToolStripMenuItem, Me.ShowHindKToolStripMenuItem, Me.SelectTrianglesFromSelectedGridcellToolStripMenuItem, Me.ExportTerrainToGridToolStripMenuItem, Me.ToolStripSeparator30, Me.CreateContoursToolStripMenuItem1, Me.CleanContoursToolStripMenuItem, Me.ToolStripSeparator31, Me.ExportCalcTabelsToClipboardToolStripMenuItem, Me.ExportCalcTabelsToWordToolStripMenuItem, Me.ExportCalTablesToHtmlToolStripMenuItem, Me.XportCalcTablesToCSVToolStripMenuItem, Me.ToolStripMenuItem10, Me.ExportGeometrieToolStripMenuItem, Me.ToolStripSeparator37, Me.CreateRasterToolStripMenuItem, Me.ToolStripSeparator42, Me.SimpleGeoreferenceToolStripMenuItem, Me.GeoreferenceImageLayerToolStripMenuItem, Me.ReferencePointsToolStripMenuItem, Me.DelReferencePointsToolStripMenuItem, Me.ToolStripSeparator39, Me.ExportImageToolStripMenuItem1, Me.CenterToPointToolStripMenuItem, Me.CenterPointToolStripMenuItem, Me.ToolStripSeparator49, Me.OptionsToolStripMenuItem, Me.ToolStripSeparator50, Me.UnsupportedFunctionsToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        resources.ApplyResources(Me.ToolsToolStripMenuItem, "ToolsToolStripMenuItem")
        '
        'GridInterpolationToolStripMenuItem
        '
        Me.GridInterpolationToolStripMenuItem.Name = "GridInterpolationToolStripMenuItem"
        resources.ApplyResources(Me.GridInterpolationToolStripMenuItem, "GridInterpolationToolStripMenuItem")
        '
        'ConvertGridToAreaToolStripMenuItem
        '
        Me.ConvertGridToAreaToolStripMenuItem.Name = "ConvertGridToAreaToolStripMenuItem"
        resources.ApplyResources(Me.ConvertGridToAreaToolStripMenuItem, "ConvertGridToAreaToolStripMenuItem")
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        resources.ApplyResources(Me.ToolStripSeparator29, "ToolStripSeparator29")
        '
        'ShowSupergridToolStripMenuItem
        '
        Me.ShowSupergridToolStripMenuItem.Name = "ShowSupergridToolStripMenuItem"
        resources.ApplyResources(Me.ShowSupergridToolStripMenuItem, "ShowSupergridToolStripMenuItem")
        '
        'ShowTriangulationToolStripMenuItem
        '
        Me.ShowTriangulationToolStripMenuItem.Name = "ShowTriangulationToolStripMenuItem"
        resources.ApplyResources(Me.ShowTriangulationToolStripMenuItem, "ShowTriangulationToolStripMenuItem")
        '
        'ShowHindKToolStripMenuItem
        '
        Me.ShowHindKToolStripMenuItem.Name = "ShowHindKToolStripMenuItem"
        resources.ApplyResources(Me.ShowHindKToolStripMenuItem, "ShowHindKToolStripMenuItem")
        '
        'SelectTrianglesFromSelectedGridcellToolStripMenuItem
        '
        Me.SelectTrianglesFromSelectedGridcellToolStripMenuItem.Name = "SelectTrianglesFromSelectedGridcellToolStripMenuItem"
        resources.ApplyResources(Me.SelectTrianglesFromSelectedGridcellToolStripMenuItem, "SelectTrianglesFromSelectedGridcellToolStripMenuItem")
        '
        'ExportTerrainToGridToolStripMenuItem
        '
        Me.ExportTerrainToGridToolStripMenuItem.Name = "ExportTerrainToGridToolStripMenuItem"
        resources.ApplyResources(Me.ExportTerrainToGridToolStripMenuItem, "ExportTerrainToGridToolStripMenuItem")
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        resources.ApplyResources(Me.ToolStripSeparator30, "ToolStripSeparator30")
        '
        'CreateContoursToolStripMenuItem1
        '
        Me.CreateContoursToolStripMenuItem1.Name = "CreateContoursToolStripMenuItem1"
        resources.ApplyResources(Me.CreateContoursToolStripMenuItem1, "CreateContoursToolStripMenuItem1")
        '
        'CleanContoursToolStripMenuItem
        '
        Me.CleanContoursToolStripMenuItem.Name = "CleanContoursToolStripMenuItem"
        resources.ApplyResources(Me.CleanContoursToolStripMenuItem, "CleanContoursToolStripMenuItem")
        '
        'ToolStripSeparator31
        '
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        resources.ApplyResources(Me.ToolStripSeparator31, "ToolStripSeparator31")
        '
        'ExportCalcTabelsToClipboardToolStripMenuItem
        '
        Me.ExportCalcTabelsToClipboardToolStripMenuItem.Name = "ExportCalcTabelsToClipboardToolStripMenuItem"
        resources.ApplyResources(Me.ExportCalcTabelsToClipboardToolStripMenuItem, "ExportCalcTabelsToClipboardToolStripMenuItem")
        '
        'ExportCalcTabelsToWordToolStripMenuItem
        '
        Me.ExportCalcTabelsToWordToolStripMenuItem.Name = "ExportCalcTabelsToWordToolStripMenuItem"
        resources.ApplyResources(Me.ExportCalcTabelsToWordToolStripMenuItem, "ExportCalcTabelsToWordToolStripMenuItem")
        '
        'ExportCalTablesToHtmlToolStripMenuItem
        '
        Me.ExportCalTablesToHtmlToolStripMenuItem.Name = "ExportCalTablesToHtmlToolStripMenuItem"
        resources.ApplyResources(Me.ExportCalTablesToHtmlToolStripMenuItem, "ExportCalTablesToHtmlToolStripMenuItem")
        '
        'XportCalcTablesToCSVToolStripMenuItem
        '
        Me.XportCalcTablesToCSVToolStripMenuItem.Name = "XportCalcTablesToCSVToolStripMenuItem"
        resources.ApplyResources(Me.XportCalcTablesToCSVToolStripMenuItem, "XportCalcTablesToCSVToolStripMenuItem")
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        resources.ApplyResources(Me.ToolStripMenuItem10, "ToolStripMenuItem10")
        '
        'ExportGeometrieToolStripMenuItem
        '
        Me.ExportGeometrieToolStripMenuItem.Name = "ExportGeometrieToolStripMenuItem"
        resources.ApplyResources(Me.ExportGeometrieToolStripMenuItem, "ExportGeometrieToolStripMenuItem")
        '
        'ToolStripSeparator37
        '
        Me.ToolStripSeparator37.Name = "ToolStripSeparator37"
        resources.ApplyResources(Me.ToolStripSeparator37, "ToolStripSeparator37")
        '
        'CreateRasterToolStripMenuItem
        '
        Me.CreateRasterToolStripMenuItem.Name = "CreateRasterToolStripMenuItem"
        resources.ApplyResources(Me.CreateRasterToolStripMenuItem, "CreateRasterToolStripMenuItem")
        '
        'ToolStripSeparator42
        '
        Me.ToolStripSeparator42.Name = "ToolStripSeparator42"
        resources.ApplyResources(Me.ToolStripSeparator42, "ToolStripSeparator42")
        '
        'SimpleGeoreferenceToolStripMenuItem
        '
        Me.SimpleGeoreferenceToolStripMenuItem.Name = "SimpleGeoreferenceToolStripMenuItem"
        resources.ApplyResources(Me.SimpleGeoreferenceToolStripMenuItem, "SimpleGeoreferenceToolStripMenuItem")
        '
        'GeoreferenceImageLayerToolStripMenuItem
        '
        Me.GeoreferenceImageLayerToolStripMenuItem.Name = "GeoreferenceImageLayerToolStripMenuItem"
        resources.ApplyResources(Me.GeoreferenceImageLayerToolStripMenuItem, "GeoreferenceImageLayerToolStripMenuItem")
        '
        'ReferencePointsToolStripMenuItem
        '
        Me.ReferencePointsToolStripMenuItem.Name = "ReferencePointsToolStripMenuItem"
        resources.ApplyResources(Me.ReferencePointsToolStripMenuItem, "ReferencePointsToolStripMenuItem")
        '
        'DelReferencePointsToolStripMenuItem
        '
        Me.DelReferencePointsToolStripMenuItem.Name = "DelReferencePointsToolStripMenuItem"
        resources.ApplyResources(Me.DelReferencePointsToolStripMenuItem, "DelReferencePointsToolStripMenuItem")
        '
        'ToolStripSeparator39
        '
        Me.ToolStripSeparator39.Name = "ToolStripSeparator39"
        resources.ApplyResources(Me.ToolStripSeparator39, "ToolStripSeparator39")
        '
        'ExportImageToolStripMenuItem1
        '
        Me.ExportImageToolStripMenuItem1.Name = "ExportImageToolStripMenuItem1"
        resources.ApplyResources(Me.ExportImageToolStripMenuItem1, "ExportImageToolStripMenuItem1")
        '
        'CenterToPointToolStripMenuItem
        '
        Me.CenterToPointToolStripMenuItem.Name = "CenterToPointToolStripMenuItem"
        resources.ApplyResources(Me.CenterToPointToolStripMenuItem, "CenterToPointToolStripMenuItem")
        '
        'CenterPointToolStripMenuItem
        '
        Me.CenterPointToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetCenterPointToolStripMenuItem1, Me.DeleteCenterPointToolStripMenuItem, Me.ShowCenterPointToolStripMenuItem})
        Me.CenterPointToolStripMenuItem.Name = "CenterPointToolStripMenuItem"
        resources.ApplyResources(Me.CenterPointToolStripMenuItem, "CenterPointToolStripMenuItem")
        '
        'SetCenterPointToolStripMenuItem1
        '
        Me.SetCenterPointToolStripMenuItem1.Name = "SetCenterPointToolStripMenuItem1"
        resources.ApplyResources(Me.SetCenterPointToolStripMenuItem1, "SetCenterPointToolStripMenuItem1")
        '
        'DeleteCenterPointToolStripMenuItem
        '
        Me.DeleteCenterPointToolStripMenuItem.Name = "DeleteCenterPointToolStripMenuItem"
        resources.ApplyResources(Me.DeleteCenterPointToolStripMenuItem, "DeleteCenterPointToolStripMenuItem")
        '
        'ShowCenterPointToolStripMenuItem
        '
        Me.ShowCenterPointToolStripMenuItem.CheckOnClick = True
        Me.ShowCenterPointToolStripMenuItem.Name = "ShowCenterPointToolStripMenuItem"
        resources.ApplyResources(Me.ShowCenterPointToolStripMenuItem, "ShowCenterPointToolStripMenuItem")
        '
        'ToolStripSeparator49
        '
        Me.ToolStripSeparator49.Name = "ToolStripSeparator49"
        resources.ApplyResources(Me.ToolStripSeparator49, "ToolStripSeparator49")
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        resources.ApplyResources(Me.OptionsToolStripMenuItem, "OptionsToolStripMenuItem")
        '
        'ToolStripSeparator50
        '
        Me.ToolStripSeparator50.Name = "ToolStripSeparator50"
        resources.ApplyResources(Me.ToolStripSeparator50, "ToolStripSeparator50")
        '
        'UnsupportedFunctionsToolStripMenuItem
        '
        Me.UnsupportedFunctionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InfoToolStripMenuItem1, Me.SetCoordinateSystemToolStripMenuItem, Me.SelectWithAllShapesToolStripMenuItem, Me.CreateBufferToolStripMenuItem1})
        Me.UnsupportedFunctionsToolStripMenuItem.Name = "UnsupportedFunctionsToolStripMenuItem"
        resources.ApplyResources(Me.UnsupportedFunctionsToolStripMenuItem, "UnsupportedFunctionsToolStripMenuItem")
        '
        'InfoToolStripMenuItem1
        '
        Me.InfoToolStripMenuItem1.Name = "InfoToolStripMenuItem1"
        resources.ApplyResources(Me.InfoToolStripMenuItem1, "InfoToolStripMenuItem1")
        '
        'SetCoordinateSystemToolStripMenuItem
        '
        Me.SetCoordinateSystemToolStripMenuItem.Name = "SetCoordinateSystemToolStripMenuItem"
        resources.ApplyResources(Me.SetCoordinateSystemToolStripMenuItem, "SetCoordinateSystemToolStripMenuItem")
        '
        'SelectWithAllShapesToolStripMenuItem
        '
        Me.SelectWithAllShapesToolStripMenuItem.Name = "SelectWithAllShapesToolStripMenuItem"
        resources.ApplyResources(Me.SelectWithAllShapesToolStripMenuItem, "SelectWithAllShapesToolStripMenuItem")
        '
        'CreateBufferToolStripMenuItem1
        '
        Me.CreateBufferToolStripMenuItem1.Name = "CreateBufferToolStripMenuItem1"
        resources.ApplyResources(Me.CreateBufferToolStripMenuItem1, "CreateBufferToolStripMenuItem1")
        '
        'InterfaceToolStripMenuItem
        '
        Me.InterfaceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TransponderToolStripMenuItem, Me.GPSToolStripMenuItem1})
        Me.InterfaceToolStripMenuItem.Name = "InterfaceToolStripMenuItem"
        resources.ApplyResources(Me.InterfaceToolStripMenuItem, "InterfaceToolStripMenuItem")
        '
        'TransponderToolStripMenuItem
        '
        Me.TransponderToolStripMenuItem.Name = "TransponderToolStripMenuItem"
        resources.ApplyResources(Me.TransponderToolStripMenuItem, "TransponderToolStripMenuItem")
        '
        'GPSToolStripMenuItem1
        '
        Me.GPSToolStripMenuItem1.Name = "GPSToolStripMenuItem1"
        resources.ApplyResources(Me.GPSToolStripMenuItem1, "GPSToolStripMenuItem1")
        '
        'TestToolStripMenuItem1
        '
        Me.TestToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LayerShapeToolsToolStripMenuItem, Me.ToolStripMenuItem9, Me.TransformateLayerToolStripMenuItem, Me.LuxToolStripMenuItem, Me.TranspToolStripMenuItem, Me.SmoothToolStripMenuItem, Me.StopToolStripMenuItem, Me.ExportLayerToolStripMenuItem, Me.SaveToolStripMenuItem1, Me.LoadToolstripSettingsToolStripMenuItem, Me.CopyParameterToolStripMenuItem, Me.FindReplaceToolStripMenuItem, Me.BewohnerRasterToolStripMenuItem, Me.BilToolStripMenuItem, Me.GKGitterToolStripMenuItem, Me.ImportDbfToolStripMenuItem, Me.TriangulationToolStripMenuItem, Me.FindDuplicatesToolStripMenuItem, Me.DelFieldsToolStripMenuItem, Me.SplitGridToolStripMenuItem, Me.ImportCalkXMLToolStripMenuItem, Me.CreateBufferToolStripMenuItem, Me.ExportToPlyToolStripMenuItem, Me.VerkDatenZuordnungToolStripMenuItem, Me.SplitWithSelectedShapeToolStripMenuItem, Me.SelectApepToolStripMenuItem, Me.ExportZPointsToQSIToolStripMenuItem, Me.UnionOnListToolStripMenuItem, Me.ViewAufteilenToolStripMenuItem, Me.HöhentestToolStripMenuItem, Me.EntferneShpSubstrukturenToolStripMenuItem, Me.ImpLayerToolStripMenuItem, Me.SetMapCoordSystemToolStripMenuItem, Me.ParallelToolStripMenuItem, Me.GPSFotosToolStripMenuItem})
        Me.TestToolStripMenuItem1.Name = "TestToolStripMenuItem1"
        resources.ApplyResources(Me.TestToolStripMenuItem1, "TestToolStripMenuItem1")
        '
        'LayerShapeToolsToolStripMenuItem
        '
        Me.LayerShapeToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FixShapeToolStripMenuItem, Me.CombineShapesToolStripMenuItem, Me.ShpPartsToolStripMenuItem, Me.SelectShpsPartsToolStripMenuItem, Me.SelectSameShapesToolStripMenuItem, Me.SetPointZfromdBaseToolStripMenuItem, Me.CoordTransformToolStripMenuItem, Me.ExifGPSToolStripMenuItem, Me.CreateContoursTatukToolStripMenuItem, Me.ShowStartEndPointOfLineShapesToolStripMenuItem, Me.FindeNichtZugeordneteStreckenToolStripMenuItem, Me.LineLineIntersectionToolStripMenuItem, Me.BufferUmMittelpunktBildenToolStripMenuItem, Me.CoordTransformPointToolStripMenuItem, Me.KoordTransfTfwDateienToolStripMenuItem, Me.CombineShapesWithSameIDToolStripMenuItem, Me.DgntestToolStripMenuItem, Me.PixLayernurinPolygonToolStripMenuItem, Me.CreateGridfromUseToolStripMenuItem, Me.ImportXYZShipfinderToolStripMenuItem, Me.S03PolygonmitTeilstückenToolStripMenuItem, Me.WriteGridToolStripMenuItem, Me.ImportCSVToolStripMenuItem, Me.GridBerchnungsGToolStripMenuItem, Me.ImportLayerStructureToolStripMenuItem, Me.DrawendlineToolStripMenuItem, Me.FindshortlinesToolStripMenuItem, Me.ExportLayertocsvToolStripMenuItem})
        Me.LayerShapeToolsToolStripMenuItem.Name = "LayerShapeToolsToolStripMenuItem"
        resources.ApplyResources(Me.LayerShapeToolsToolStripMenuItem, "LayerShapeToolsToolStripMenuItem")
        '
        'FixShapeToolStripMenuItem
        '
        Me.FixShapeToolStripMenuItem.Name = "FixShapeToolStripMenuItem"
        resources.ApplyResources(Me.FixShapeToolStripMenuItem, "FixShapeToolStripMenuItem")
        '
        'CombineShapesToolStripMenuItem
        '
        Me.CombineShapesToolStripMenuItem.Name = "CombineShapesToolStripMenuItem"
        resources.ApplyResources(Me.CombineShapesToolStripMenuItem, "CombineShapesToolStripMenuItem")
        '
        'ShpPartsToolStripMenuItem
        '
        Me.ShpPartsToolStripMenuItem.Name = "ShpPartsToolStripMenuItem"
        resources.ApplyResources(Me.ShpPartsToolStripMenuItem, "ShpPartsToolStripMenuItem")
        '
        'SelectShpsPartsToolStripMenuItem
        '
        Me.SelectShpsPartsToolStripMenuItem.Name = "SelectShpsPartsToolStripMenuItem"
        resources.ApplyResources(Me.SelectShpsPartsToolStripMenuItem, "SelectShpsPartsToolStripMenuItem")
        '
        'SelectSameShapesToolStripMenuItem
        '
        Me.SelectSameShapesToolStripMenuItem.Name = "SelectSameShapesToolStripMenuItem"
        resources.ApplyResources(Me.SelectSameShapesToolStripMenuItem, "SelectSameShapesToolStripMenuItem")
        '
        'SetPointZfromdBaseToolStripMenuItem
        '
        Me.SetPointZfromdBaseToolStripMenuItem.Name = "SetPointZfromdBaseToolStripMenuItem"
        resources.ApplyResources(Me.SetPointZfromdBaseToolStripMenuItem, "SetPointZfromdBaseToolStripMenuItem")
        '
        'CoordTransformToolStripMenuItem
        '
        Me.CoordTransformToolStripMenuItem.Name = "CoordTransformToolStripMenuItem"
        resources.ApplyResources(Me.CoordTransformToolStripMenuItem, "CoordTransformToolStripMenuItem")
        '
        'ExifGPSToolStripMenuItem
        '
        Me.ExifGPSToolStripMenuItem.Name = "ExifGPSToolStripMenuItem"
        resources.ApplyResources(Me.ExifGPSToolStripMenuItem, "ExifGPSToolStripMenuItem")
        '
        'CreateContoursTatukToolStripMenuItem
        '
        Me.CreateContoursTatukToolStripMenuItem.Name = "CreateContoursTatukToolStripMenuItem"
        resources.ApplyResources(Me.CreateContoursTatukToolStripMenuItem, "CreateContoursTatukToolStripMenuItem")
        '
        'ShowStartEndPointOfLineShapesToolStripMenuItem
        '
        Me.ShowStartEndPointOfLineShapesToolStripMenuItem.Name = "ShowStartEndPointOfLineShapesToolStripMenuItem"
        resources.ApplyResources(Me.ShowStartEndPointOfLineShapesToolStripMenuItem, "ShowStartEndPointOfLineShapesToolStripMenuItem")
        '
        'FindeNichtZugeordneteStreckenToolStripMenuItem
        '
        Me.FindeNichtZugeordneteStreckenToolStripMenuItem.Name = "FindeNichtZugeordneteStreckenToolStripMenuItem"
        resources.ApplyResources(Me.FindeNichtZugeordneteStreckenToolStripMenuItem, "FindeNichtZugeordneteStreckenToolStripMenuItem")
        '
        'LineLineIntersectionToolStripMenuItem
        '
        Me.LineLineIntersectionToolStripMenuItem.Name = "LineLineIntersectionToolStripMenuItem"
        resources.ApplyResources(Me.LineLineIntersectionToolStripMenuItem, "LineLineIntersectionToolStripMenuItem")
        '
        'BufferUmMittelpunktBildenToolStripMenuItem
        '
        Me.BufferUmMittelpunktBildenToolStripMenuItem.Name = "BufferUmMittelpunktBildenToolStripMenuItem"
        resources.ApplyResources(Me.BufferUmMittelpunktBildenToolStripMenuItem, "BufferUmMittelpunktBildenToolStripMenuItem")
        '
        'CoordTransformPointToolStripMenuItem
        '
        Me.CoordTransformPointToolStripMenuItem.Name = "CoordTransformPointToolStripMenuItem"
        resources.ApplyResources(Me.CoordTransformPointToolStripMenuItem, "CoordTransformPointToolStripMenuItem")
        '
        'KoordTransfTfwDateienToolStripMenuItem
        '
        Me.KoordTransfTfwDateienToolStripMenuItem.Name = "KoordTransfTfwDateienToolStripMenuItem"
        resources.ApplyResources(Me.KoordTransfTfwDateienToolStripMenuItem, "KoordTransfTfwDateienToolStripMenuItem")
        '
        'CombineShapesWithSameIDToolStripMenuItem
        '
        Me.CombineShapesWithSameIDToolStripMenuItem.Name = "CombineShapesWithSameIDToolStripMenuItem"
        resources.ApplyResources(Me.CombineShapesWithSameIDToolStripMenuItem, "CombineShapesWithSameIDToolStripMenuItem")
        '
        'DgntestToolStripMenuItem
        '
        Me.DgntestToolStripMenuItem.Name = "DgntestToolStripMenuItem"
        resources.ApplyResources(Me.DgntestToolStripMenuItem, "DgntestToolStripMenuItem")
        '
        'PixLayernurinPolygonToolStripMenuItem
        '
        Me.PixLayernurinPolygonToolStripMenuItem.Name = "PixLayernurinPolygonToolStripMenuItem"
        resources.ApplyResources(Me.PixLayernurinPolygonToolStripMenuItem, "PixLayernurinPolygonToolStripMenuItem")
        '
        'CreateGridfromUseToolStripMenuItem
        '
        Me.CreateGridfromUseToolStripMenuItem.Name = "CreateGridfromUseToolStripMenuItem"
        resources.ApplyResources(Me.CreateGridfromUseToolStripMenuItem, "CreateGridfromUseToolStripMenuItem")
        '
        'ImportXYZShipfinderToolStripMenuItem
        '
        Me.ImportXYZShipfinderToolStripMenuItem.Name = "ImportXYZShipfinderToolStripMenuItem"
        resources.ApplyResources(Me.ImportXYZShipfinderToolStripMenuItem, "ImportXYZShipfinderToolStripMenuItem")
        '
        'S03PolygonmitTeilstückenToolStripMenuItem
        '
        Me.S03PolygonmitTeilstückenToolStripMenuItem.Name = "S03PolygonmitTeilstückenToolStripMenuItem"
        resources.ApplyResources(Me.S03PolygonmitTeilstückenToolStripMenuItem, "S03PolygonmitTeilstückenToolStripMenuItem")
        '
        'WriteGridToolStripMenuItem
        '
        Me.WriteGridToolStripMenuItem.Name = "WriteGridToolStripMenuItem"
        resources.ApplyResources(Me.WriteGridToolStripMenuItem, "WriteGridToolStripMenuItem")
        '
        'ImportCSVToolStripMenuItem
        '
        Me.ImportCSVToolStripMenuItem.Name = "ImportCSVToolStripMenuItem"
        resources.ApplyResources(Me.ImportCSVToolStripMenuItem, "ImportCSVToolStripMenuItem")
        '
        'GridBerchnungsGToolStripMenuItem
        '
        Me.GridBerchnungsGToolStripMenuItem.Name = "GridBerchnungsGToolStripMenuItem"
        resources.ApplyResources(Me.GridBerchnungsGToolStripMenuItem, "GridBerchnungsGToolStripMenuItem")
        '
        'ImportLayerStructureToolStripMenuItem
        '
        Me.ImportLayerStructureToolStripMenuItem.Name = "ImportLayerStructureToolStripMenuItem"
        resources.ApplyResources(Me.ImportLayerStructureToolStripMenuItem, "ImportLayerStructureToolStripMenuItem")
        '
        'DrawendlineToolStripMenuItem
        '
        Me.DrawendlineToolStripMenuItem.Name = "DrawendlineToolStripMenuItem"
        resources.ApplyResources(Me.DrawendlineToolStripMenuItem, "DrawendlineToolStripMenuItem")
        '
        'FindshortlinesToolStripMenuItem
        '
        Me.FindshortlinesToolStripMenuItem.Name = "FindshortlinesToolStripMenuItem"
        resources.ApplyResources(Me.FindshortlinesToolStripMenuItem, "FindshortlinesToolStripMenuItem")
        '
        'ExportLayertocsvToolStripMenuItem
        '
        Me.ExportLayertocsvToolStripMenuItem.Name = "ExportLayertocsvToolStripMenuItem"
        resources.ApplyResources(Me.ExportLayertocsvToolStripMenuItem, "ExportLayertocsvToolStripMenuItem")
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LinzählenToolStripMenuItem, Me.BusroadToolStripMenuItem, Me.GebzehToolStripMenuItem})
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        resources.ApplyResources(Me.ToolStripMenuItem9, "ToolStripMenuItem9")
        '
        'LinzählenToolStripMenuItem
        '
        Me.LinzählenToolStripMenuItem.Name = "LinzählenToolStripMenuItem"
        resources.ApplyResources(Me.LinzählenToolStripMenuItem, "LinzählenToolStripMenuItem")
        '
        'BusroadToolStripMenuItem
        '
        Me.BusroadToolStripMenuItem.Name = "BusroadToolStripMenuItem"
        resources.ApplyResources(Me.BusroadToolStripMenuItem, "BusroadToolStripMenuItem")
        '
        'GebzehToolStripMenuItem
        '
        Me.GebzehToolStripMenuItem.Name = "GebzehToolStripMenuItem"
        resources.ApplyResources(Me.GebzehToolStripMenuItem, "GebzehToolStripMenuItem")
        '
        'TransformateLayerToolStripMenuItem
        '
        Me.TransformateLayerToolStripMenuItem.Name = "TransformateLayerToolStripMenuItem"
        resources.ApplyResources(Me.TransformateLayerToolStripMenuItem, "TransformateLayerToolStripMenuItem")
        '
        'LuxToolStripMenuItem
        '
        Me.LuxToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem7, Me.OsmVMAXToolStripMenuItem, Me.RoadauscmterstellenToolStripMenuItem, Me.GebattrübertragenbestchoiseToolStripMenuItem, Me.GridRoundToolStripMenuItem, Me.ExportGridToSAOSERTToolStripMenuItem, Me.FingerprintToolStripMenuItem, Me.KantonGebzuordnenToolStripMenuItem, Me.GebAttrübertragenToolStripMenuItem, Me.BerechnungHABITANTToolStripMenuItem, Me.PrüfenobGebäudevonStrberührtToolStripMenuItem, Me.PrüfenobAdrpunktimGebToolStripMenuItem, Me.GebHöhezuordnenToolStripMenuItem, Me.CopyTYPEbatsanyToolStripMenuItem, Me.OsmkoordtransToolStripMenuItem, Me.RoadnebenstreckenfilternToolStripMenuItem, Me.RoadfindclosestShapeandcopyattrToolStripMenuItem, Me.CenterToolStripMenuItem, Me.CutlinesToolStripMenuItem, Me.SelosmToolStripMenuItem, Me.CutlinesosmToolStripMenuItem, Me.RaoadfindclosestShpOSMcopyattrToolStripMenuItem, Me.CMTAbgleichToolStripMenuItem, Me.FindeDoppelteIDsToolStripMenuItem, Me.AddFieldsToolStripMenuItem, Me.BusCMTToolStripMenuItem, Me.DoubleroadToolStripMenuItem, Me.VvomNachbarnToolStripMenuItem, Me.BusstopscsvToolStripMenuItem, Me.ImportMODIToolStripMenuItem, Me.WGSLuxToolStripMenuItem, Me.BusausstoptimesToolStripMenuItem, Me.BustrackszuordnenToolStripMenuItem})
        Me.LuxToolStripMenuItem.Name = "LuxToolStripMenuItem"
        resources.ApplyResources(Me.LuxToolStripMenuItem, "LuxToolStripMenuItem")
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        resources.ApplyResources(Me.ToolStripMenuItem7, "ToolStripMenuItem7")
        '
        'OsmVMAXToolStripMenuItem
        '
        Me.OsmVMAXToolStripMenuItem.Name = "OsmVMAXToolStripMenuItem"
        resources.ApplyResources(Me.OsmVMAXToolStripMenuItem, "OsmVMAXToolStripMenuItem")
        '
        'RoadauscmterstellenToolStripMenuItem
        '
        Me.RoadauscmterstellenToolStripMenuItem.Name = "RoadauscmterstellenToolStripMenuItem"
        resources.ApplyResources(Me.RoadauscmterstellenToolStripMenuItem, "RoadauscmterstellenToolStripMenuItem")
        '
        'GebattrübertragenbestchoiseToolStripMenuItem
        '
        Me.GebattrübertragenbestchoiseToolStripMenuItem.Name = "GebattrübertragenbestchoiseToolStripMenuItem"
        resources.ApplyResources(Me.GebattrübertragenbestchoiseToolStripMenuItem, "GebattrübertragenbestchoiseToolStripMenuItem")
        '
        'GridRoundToolStripMenuItem
        '
        Me.GridRoundToolStripMenuItem.Name = "GridRoundToolStripMenuItem"
        resources.ApplyResources(Me.GridRoundToolStripMenuItem, "GridRoundToolStripMenuItem")
        '
        'ExportGridToSAOSERTToolStripMenuItem
        '
        Me.ExportGridToSAOSERTToolStripMenuItem.Name = "ExportGridToSAOSERTToolStripMenuItem"
        resources.ApplyResources(Me.ExportGridToSAOSERTToolStripMenuItem, "ExportGridToSAOSERTToolStripMenuItem")
        '
        'FingerprintToolStripMenuItem
        '
        Me.FingerprintToolStripMenuItem.Name = "FingerprintToolStripMenuItem"
        resources.ApplyResources(Me.FingerprintToolStripMenuItem, "FingerprintToolStripMenuItem")
        '
        'KantonGebzuordnenToolStripMenuItem
        '
        Me.KantonGebzuordnenToolStripMenuItem.Name = "KantonGebzuordnenToolStripMenuItem"
        resources.ApplyResources(Me.KantonGebzuordnenToolStripMenuItem, "KantonGebzuordnenToolStripMenuItem")
        '
        'GebAttrübertragenToolStripMenuItem
        '
        Me.GebAttrübertragenToolStripMenuItem.Name = "GebAttrübertragenToolStripMenuItem"
        resources.ApplyResources(Me.GebAttrübertragenToolStripMenuItem, "GebAttrübertragenToolStripMenuItem")
        '
        'BerechnungHABITANTToolStripMenuItem
        '
        Me.BerechnungHABITANTToolStripMenuItem.Name = "BerechnungHABITANTToolStripMenuItem"
        resources.ApplyResources(Me.BerechnungHABITANTToolStripMenuItem, "BerechnungHABITANTToolStripMenuItem")
        '
        'PrüfenobGebäudevonStrberührtToolStripMenuItem
        '
        Me.PrüfenobGebäudevonStrberührtToolStripMenuItem.Name = "PrüfenobGebäudevonStrberührtToolStripMenuItem"
        resources.ApplyResources(Me.PrüfenobGebäudevonStrberührtToolStripMenuItem, "PrüfenobGebäudevonStrberührtToolStripMenuItem")
        '
        'PrüfenobAdrpunktimGebToolStripMenuItem
        '
        Me.PrüfenobAdrpunktimGebToolStripMenuItem.Name = "PrüfenobAdrpunktimGebToolStripMenuItem"
        resources.ApplyResources(Me.PrüfenobAdrpunktimGebToolStripMenuItem, "PrüfenobAdrpunktimGebToolStripMenuItem")
        '
        'GebHöhezuordnenToolStripMenuItem
        '
        Me.GebHöhezuordnenToolStripMenuItem.Name = "GebHöhezuordnenToolStripMenuItem"
        resources.ApplyResources(Me.GebHöhezuordnenToolStripMenuItem, "GebHöhezuordnenToolStripMenuItem")
        '
        'CopyTYPEbatsanyToolStripMenuItem
        '
        Me.CopyTYPEbatsanyToolStripMenuItem.Name = "CopyTYPEbatsanyToolStripMenuItem"
        resources.ApplyResources(Me.CopyTYPEbatsanyToolStripMenuItem, "CopyTYPEbatsanyToolStripMenuItem")
        '
        'OsmkoordtransToolStripMenuItem
        '
        Me.OsmkoordtransToolStripMenuItem.Name = "OsmkoordtransToolStripMenuItem"
        resources.ApplyResources(Me.OsmkoordtransToolStripMenuItem, "OsmkoordtransToolStripMenuItem")
        '
        'RoadnebenstreckenfilternToolStripMenuItem
        '
        Me.RoadnebenstreckenfilternToolStripMenuItem.Name = "RoadnebenstreckenfilternToolStripMenuItem"
        resources.ApplyResources(Me.RoadnebenstreckenfilternToolStripMenuItem, "RoadnebenstreckenfilternToolStripMenuItem")
        '
        'RoadfindclosestShapeandcopyattrToolStripMenuItem
        '
        Me.RoadfindclosestShapeandcopyattrToolStripMenuItem.Name = "RoadfindclosestShapeandcopyattrToolStripMenuItem"
        resources.ApplyResources(Me.RoadfindclosestShapeandcopyattrToolStripMenuItem, "RoadfindclosestShapeandcopyattrToolStripMenuItem")
        '
        'CenterToolStripMenuItem
        '
        Me.CenterToolStripMenuItem.Name = "CenterToolStripMenuItem"
        resources.ApplyResources(Me.CenterToolStripMenuItem, "CenterToolStripMenuItem")
        '
        'CutlinesToolStripMenuItem
        '
        Me.CutlinesToolStripMenuItem.Name = "CutlinesToolStripMenuItem"
        resources.ApplyResources(Me.CutlinesToolStripMenuItem, "CutlinesToolStripMenuItem")
        '
        'SelosmToolStripMenuItem
        '
        Me.SelosmToolStripMenuItem.Name = "SelosmToolStripMenuItem"
        resources.ApplyResources(Me.SelosmToolStripMenuItem, "SelosmToolStripMenuItem")
        '
        'CutlinesosmToolStripMenuItem
        '
        Me.CutlinesosmToolStripMenuItem.Name = "CutlinesosmToolStripMenuItem"
        resources.ApplyResources(Me.CutlinesosmToolStripMenuItem, "CutlinesosmToolStripMenuItem")
        '
        'RaoadfindclosestShpOSMcopyattrToolStripMenuItem
        '
        Me.RaoadfindclosestShpOSMcopyattrToolStripMenuItem.Name = "RaoadfindclosestShpOSMcopyattrToolStripMenuItem"
        resources.ApplyResources(Me.RaoadfindclosestShpOSMcopyattrToolStripMenuItem, "RaoadfindclosestShpOSMcopyattrToolStripMenuItem")
        '
        'CMTAbgleichToolStripMenuItem
        '
        Me.CMTAbgleichToolStripMenuItem.Name = "CMTAbgleichToolStripMenuItem"
        resources.ApplyResources(Me.CMTAbgleichToolStripMenuItem, "CMTAbgleichToolStripMenuItem")
        '
        'FindeDoppelteIDsToolStripMenuItem
        '
        Me.FindeDoppelteIDsToolStripMenuItem.Name = "FindeDoppelteIDsToolStripMenuItem"
        resources.ApplyResources(Me.FindeDoppelteIDsToolStripMenuItem, "FindeDoppelteIDsToolStripMenuItem")
        '
        'AddFieldsToolStripMenuItem
        '
        Me.AddFieldsToolStripMenuItem.Name = "AddFieldsToolStripMenuItem"
        resources.ApplyResources(Me.AddFieldsToolStripMenuItem, "AddFieldsToolStripMenuItem")
        '
        'BusCMTToolStripMenuItem
        '
        Me.BusCMTToolStripMenuItem.Name = "BusCMTToolStripMenuItem"
        resources.ApplyResources(Me.BusCMTToolStripMenuItem, "BusCMTToolStripMenuItem")
        '
        'DoubleroadToolStripMenuItem
        '
        Me.DoubleroadToolStripMenuItem.Name = "DoubleroadToolStripMenuItem"
        resources.ApplyResources(Me.DoubleroadToolStripMenuItem, "DoubleroadToolStripMenuItem")
        '
        'VvomNachbarnToolStripMenuItem
        '
        Me.VvomNachbarnToolStripMenuItem.Name = "VvomNachbarnToolStripMenuItem"
        resources.ApplyResources(Me.VvomNachbarnToolStripMenuItem, "VvomNachbarnToolStripMenuItem")
        '
        'BusstopscsvToolStripMenuItem
        '
        Me.BusstopscsvToolStripMenuItem.Name = "BusstopscsvToolStripMenuItem"
        resources.ApplyResources(Me.BusstopscsvToolStripMenuItem, "BusstopscsvToolStripMenuItem")
        '
        'ImportMODIToolStripMenuItem
        '
        Me.ImportMODIToolStripMenuItem.Name = "ImportMODIToolStripMenuItem"
        resources.ApplyResources(Me.ImportMODIToolStripMenuItem, "ImportMODIToolStripMenuItem")
        '
        'WGSLuxToolStripMenuItem
        '
        Me.WGSLuxToolStripMenuItem.Name = "WGSLuxToolStripMenuItem"
        resources.ApplyResources(Me.WGSLuxToolStripMenuItem, "WGSLuxToolStripMenuItem")
        '
        'BusausstoptimesToolStripMenuItem
        '
        Me.BusausstoptimesToolStripMenuItem.Name = "BusausstoptimesToolStripMenuItem"
        resources.ApplyResources(Me.BusausstoptimesToolStripMenuItem, "BusausstoptimesToolStripMenuItem")
        '
        'BustrackszuordnenToolStripMenuItem
        '
        Me.BustrackszuordnenToolStripMenuItem.Name = "BustrackszuordnenToolStripMenuItem"
        resources.ApplyResources(Me.BustrackszuordnenToolStripMenuItem, "BustrackszuordnenToolStripMenuItem")
        '
        'TranspToolStripMenuItem
        '
        Me.TranspToolStripMenuItem.Name = "TranspToolStripMenuItem"
        resources.ApplyResources(Me.TranspToolStripMenuItem, "TranspToolStripMenuItem")
        '
        'SmoothToolStripMenuItem
        '
        Me.SmoothToolStripMenuItem.Name = "SmoothToolStripMenuItem"
        resources.ApplyResources(Me.SmoothToolStripMenuItem, "SmoothToolStripMenuItem")
        '
        'StopToolStripMenuItem
        '
        Me.StopToolStripMenuItem.Name = "StopToolStripMenuItem"
        resources.ApplyResources(Me.StopToolStripMenuItem, "StopToolStripMenuItem")
        '
        'ExportLayerToolStripMenuItem
        '
        Me.ExportLayerToolStripMenuItem.Name = "ExportLayerToolStripMenuItem"
        resources.ApplyResources(Me.ExportLayerToolStripMenuItem, "ExportLayerToolStripMenuItem")
        '
        'SaveToolStripMenuItem1
        '
        Me.SaveToolStripMenuItem1.Name = "SaveToolStripMenuItem1"
        resources.ApplyResources(Me.SaveToolStripMenuItem1, "SaveToolStripMenuItem1")
        '
        'LoadToolstripSettingsToolStripMenuItem
        '
        Me.LoadToolstripSettingsToolStripMenuItem.Name = "LoadToolstripSettingsToolStripMenuItem"
        resources.ApplyResources(Me.LoadToolstripSettingsToolStripMenuItem, "LoadToolstripSettingsToolStripMenuItem")
        '
        'CopyParameterToolStripMenuItem
        '
        Me.CopyParameterToolStripMenuItem.Name = "CopyParameterToolStripMenuItem"
        resources.ApplyResources(Me.CopyParameterToolStripMenuItem, "CopyParameterToolStripMenuItem")
        '
        'FindReplaceToolStripMenuItem
        '
        Me.FindReplaceToolStripMenuItem.Name = "FindReplaceToolStripMenuItem"
        resources.ApplyResources(Me.FindReplaceToolStripMenuItem, "FindReplaceToolStripMenuItem")
        '
        'BewohnerRasterToolStripMenuItem
        '
        Me.BewohnerRasterToolStripMenuItem.Name = "BewohnerRasterToolStripMenuItem"
        resources.ApplyResources(Me.BewohnerRasterToolStripMenuItem, "BewohnerRasterToolStripMenuItem")
        '
        'BilToolStripMenuItem
        '
        Me.BilToolStripMenuItem.Name = "BilToolStripMenuItem"
        resources.ApplyResources(Me.BilToolStripMenuItem, "BilToolStripMenuItem")
        '
        'GKGitterToolStripMenuItem
        '
        Me.GKGitterToolStripMenuItem.Name = "GKGitterToolStripMenuItem"
        resources.ApplyResources(Me.GKGitterToolStripMenuItem, "GKGitterToolStripMenuItem")
        '
        'ImportDbfToolStripMenuItem
        '
        Me.ImportDbfToolStripMenuItem.Name = "ImportDbfToolStripMenuItem"
        resources.ApplyResources(Me.ImportDbfToolStripMenuItem, "ImportDbfToolStripMenuItem")
        '
        'TriangulationToolStripMenuItem
        '
        Me.TriangulationToolStripMenuItem.Name = "TriangulationToolStripMenuItem"
        resources.ApplyResources(Me.TriangulationToolStripMenuItem, "TriangulationToolStripMenuItem")
        '
        'FindDuplicatesToolStripMenuItem
        '
        Me.FindDuplicatesToolStripMenuItem.Name = "FindDuplicatesToolStripMenuItem"
        resources.ApplyResources(Me.FindDuplicatesToolStripMenuItem, "FindDuplicatesToolStripMenuItem")
        '
        'DelFieldsToolStripMenuItem
        '
        Me.DelFieldsToolStripMenuItem.Name = "DelFieldsToolStripMenuItem"
        resources.ApplyResources(Me.DelFieldsToolStripMenuItem, "DelFieldsToolStripMenuItem")
        '
        'SplitGridToolStripMenuItem
        '
        Me.SplitGridToolStripMenuItem.Name = "SplitGridToolStripMenuItem"
        resources.ApplyResources(Me.SplitGridToolStripMenuItem, "SplitGridToolStripMenuItem")
        '
        'ImportCalkXMLToolStripMenuItem
        '
        Me.ImportCalkXMLToolStripMenuItem.Name = "ImportCalkXMLToolStripMenuItem"
        resources.ApplyResources(Me.ImportCalkXMLToolStripMenuItem, "ImportCalkXMLToolStripMenuItem")
        '
        'CreateBufferToolStripMenuItem
        '
        Me.CreateBufferToolStripMenuItem.Name = "CreateBufferToolStripMenuItem"
        resources.ApplyResources(Me.CreateBufferToolStripMenuItem, "CreateBufferToolStripMenuItem")
        '
        'ExportToPlyToolStripMenuItem
        '
        Me.ExportToPlyToolStripMenuItem.Name = "ExportToPlyToolStripMenuItem"
        resources.ApplyResources(Me.ExportToPlyToolStripMenuItem, "ExportToPlyToolStripMenuItem")
        '
        'VerkDatenZuordnungToolStripMenuItem
        '
        Me.VerkDatenZuordnungToolStripMenuItem.Name = "VerkDatenZuordnungToolStripMenuItem"
        resources.ApplyResources(Me.VerkDatenZuordnungToolStripMenuItem, "VerkDatenZuordnungToolStripMenuItem")
        '
        'SplitWithSelectedShapeToolStripMenuItem
        '
        Me.SplitWithSelectedShapeToolStripMenuItem.Name = "SplitWithSelectedShapeToolStripMenuItem"
        resources.ApplyResources(Me.SplitWithSelectedShapeToolStripMenuItem, "SplitWithSelectedShapeToolStripMenuItem")
        '
        'SelectApepToolStripMenuItem
        '
        Me.SelectApepToolStripMenuItem.Name = "SelectApepToolStripMenuItem"
        resources.ApplyResources(Me.SelectApepToolStripMenuItem, "SelectApepToolStripMenuItem")
        '
        'ExportZPointsToQSIToolStripMenuItem
        '
        Me.ExportZPointsToQSIToolStripMenuItem.Name = "ExportZPointsToQSIToolStripMenuItem"
        resources.ApplyResources(Me.ExportZPointsToQSIToolStripMenuItem, "ExportZPointsToQSIToolStripMenuItem")
        '
        'UnionOnListToolStripMenuItem
        '
        Me.UnionOnListToolStripMenuItem.Name = "UnionOnListToolStripMenuItem"
        resources.ApplyResources(Me.UnionOnListToolStripMenuItem, "UnionOnListToolStripMenuItem")
        '
        'ViewAufteilenToolStripMenuItem
        '
        Me.ViewAufteilenToolStripMenuItem.Name = "ViewAufteilenToolStripMenuItem"
        resources.ApplyResources(Me.ViewAufteilenToolStripMenuItem, "ViewAufteilenToolStripMenuItem")
        '
        'HöhentestToolStripMenuItem
        '
        Me.HöhentestToolStripMenuItem.Name = "HöhentestToolStripMenuItem"
        resources.ApplyResources(Me.HöhentestToolStripMenuItem, "HöhentestToolStripMenuItem")
        '
        'EntferneShpSubstrukturenToolStripMenuItem
        '
        Me.EntferneShpSubstrukturenToolStripMenuItem.Name = "EntferneShpSubstrukturenToolStripMenuItem"
        resources.ApplyResources(Me.EntferneShpSubstrukturenToolStripMenuItem, "EntferneShpSubstrukturenToolStripMenuItem")
        '
        'ImpLayerToolStripMenuItem
        '
        Me.ImpLayerToolStripMenuItem.Name = "ImpLayerToolStripMenuItem"
        resources.ApplyResources(Me.ImpLayerToolStripMenuItem, "ImpLayerToolStripMenuItem")
        '
        'SetMapCoordSystemToolStripMenuItem
        '
        Me.SetMapCoordSystemToolStripMenuItem.Name = "SetMapCoordSystemToolStripMenuItem"
        resources.ApplyResources(Me.SetMapCoordSystemToolStripMenuItem, "SetMapCoordSystemToolStripMenuItem")
        '
        'ParallelToolStripMenuItem
        '
        Me.ParallelToolStripMenuItem.Name = "ParallelToolStripMenuItem"
        resources.ApplyResources(Me.ParallelToolStripMenuItem, "ParallelToolStripMenuItem")
        '
        'GPSFotosToolStripMenuItem
        '
        Me.GPSFotosToolStripMenuItem.Name = "GPSFotosToolStripMenuItem"
        resources.ApplyResources(Me.GPSFotosToolStripMenuItem, "GPSFotosToolStripMenuItem")
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HandbookToolStripMenuItem, Me.ToolStripSeparator14, Me.AboutMAPANDGISToolStripMenuItem, Me.LanguageToolStripMenuItem, Me.LizenzToolStripMenuItem, Me.CheckUpdateToolStripMenuItem, Me.ToolStripSeparator24, Me.CalculationInfoToolStripMenuItem, Me.ToolStripSeparator28, Me.ApplicationFolderToolStripMenuItem, Me.ProjectFolderToolStripMenuItem, Me.CadToolStripMenuItem, Me.TttToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        resources.ApplyResources(Me.HelpToolStripMenuItem, "HelpToolStripMenuItem")
        '
        'HandbookToolStripMenuItem
        '
        Me.HandbookToolStripMenuItem.Name = "HandbookToolStripMenuItem"
        resources.ApplyResources(Me.HandbookToolStripMenuItem, "HandbookToolStripMenuItem")
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        resources.ApplyResources(Me.ToolStripSeparator14, "ToolStripSeparator14")
        '
        'AboutMAPANDGISToolStripMenuItem
        '
        Me.AboutMAPANDGISToolStripMenuItem.Name = "AboutMAPANDGISToolStripMenuItem"
        resources.ApplyResources(Me.AboutMAPANDGISToolStripMenuItem, "AboutMAPANDGISToolStripMenuItem")
        '
        'LanguageToolStripMenuItem
        '
        Me.LanguageToolStripMenuItem.Name = "LanguageToolStripMenuItem"
        resources.ApplyResources(Me.LanguageToolStripMenuItem, "LanguageToolStripMenuItem")
        '
        'LizenzToolStripMenuItem
        '
        Me.LizenzToolStripMenuItem.Name = "LizenzToolStripMenuItem"
        resources.ApplyResources(Me.LizenzToolStripMenuItem, "LizenzToolStripMenuItem")
        '
        'CheckUpdateToolStripMenuItem
        '
        Me.CheckUpdateToolStripMenuItem.Name = "CheckUpdateToolStripMenuItem"
        resources.ApplyResources(Me.CheckUpdateToolStripMenuItem, "CheckUpdateToolStripMenuItem")
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        resources.ApplyResources(Me.ToolStripSeparator24, "ToolStripSeparator24")
        '
        'CalculationInfoToolStripMenuItem
        '
        Me.CalculationInfoToolStripMenuItem.Name = "CalculationInfoToolStripMenuItem"
        resources.ApplyResources(Me.CalculationInfoToolStripMenuItem, "CalculationInfoToolStripMenuItem")
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        resources.ApplyResources(Me.ToolStripSeparator28, "ToolStripSeparator28")
        '
        'ApplicationFolderToolStripMenuItem
        '
        Me.ApplicationFolderToolStripMenuItem.Name = "ApplicationFolderToolStripMenuItem"
        resources.ApplyResources(Me.ApplicationFolderToolStripMenuItem, "ApplicationFolderToolStripMenuItem")
        '
        'ProjectFolderToolStripMenuItem
        '
        Me.ProjectFolderToolStripMenuItem.Name = "ProjectFolderToolStripMenuItem"
        resources.ApplyResources(Me.ProjectFolderToolStripMenuItem, "ProjectFolderToolStripMenuItem")
        '
        'CadToolStripMenuItem
        '
        Me.CadToolStripMenuItem.Name = "CadToolStripMenuItem"
        resources.ApplyResources(Me.CadToolStripMenuItem, "CadToolStripMenuItem")
        '
        'TttToolStripMenuItem
        '
        Me.TttToolStripMenuItem.Name = "TttToolStripMenuItem"
        resources.ApplyResources(Me.TttToolStripMenuItem, "TttToolStripMenuItem")
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.BackColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.InfoToolStripMenuItem, "InfoToolStripMenuItem")
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        '
        'ToolStrip2
        '
        resources.ApplyResources(Me.ToolStrip2, "ToolStrip2")
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton7, Me.ToolStripSeparator4, Me.ToolStripButton9, Me.ToolStripButton8, Me.ToolStripButton10, Me.ToolStripSeparator5, Me.ToolStripButton18, Me.ToolStripSeparator10, Me.BtnUndo, Me.ToolStripButton16, Me.ToolStripButton13, Me.ToolStripButton6})
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton7, "ToolStripButton7")
        Me.ToolStripButton7.Name = "ToolStripButton7"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton9, "ToolStripButton9")
        Me.ToolStripButton9.Name = "ToolStripButton9"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton8, "ToolStripButton8")
        Me.ToolStripButton8.Name = "ToolStripButton8"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton10, "ToolStripButton10")
        Me.ToolStripButton10.Name = "ToolStripButton10"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'ToolStripButton18
        '
        Me.ToolStripButton18.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton18, "ToolStripButton18")
        Me.ToolStripButton18.Name = "ToolStripButton18"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
        '
        'BtnUndo
        '
        Me.BtnUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.BtnUndo, "BtnUndo")
        Me.BtnUndo.Name = "BtnUndo"
        '
        'ToolStripButton16
        '
        Me.ToolStripButton16.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton16, "ToolStripButton16")
        Me.ToolStripButton16.Name = "ToolStripButton16"
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton13, "ToolStripButton13")
        Me.ToolStripButton13.Name = "ToolStripButton13"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton6, "ToolStripButton6")
        Me.ToolStripButton6.Name = "ToolStripButton6"
        '
        'ToolStrip6
        '
        resources.ApplyResources(Me.ToolStrip6, "ToolStrip6")
        Me.ToolStrip6.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TStripCmb_Floor, Me.ToolStripSplitButton3, Me.ShowMaxFacadeValues, Me.ShowLabelsBNM})
        Me.ToolStrip6.Name = "ToolStrip6"
        '
        'TStripCmb_Floor
        '
        Me.TStripCmb_Floor.Name = "TStripCmb_Floor"
        resources.ApplyResources(Me.TStripCmb_Floor, "TStripCmb_Floor")
        '
        'ToolStripSplitButton3
        '
        Me.ToolStripSplitButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton3.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LeqDToolStripMenuItem, Me.LeqEToolStripMenuItem, Me.LeqNToolStripMenuItem, Me.LeqDEToolStripMenuItem, Me.LeqDENToolStripMenuItem})
        resources.ApplyResources(Me.ToolStripSplitButton3, "ToolStripSplitButton3")
        Me.ToolStripSplitButton3.Name = "ToolStripSplitButton3"
        '
        'LeqDToolStripMenuItem
        '
        Me.LeqDToolStripMenuItem.Name = "LeqDToolStripMenuItem"
        resources.ApplyResources(Me.LeqDToolStripMenuItem, "LeqDToolStripMenuItem")
        '
        'LeqEToolStripMenuItem
        '
        Me.LeqEToolStripMenuItem.Name = "LeqEToolStripMenuItem"
        resources.ApplyResources(Me.LeqEToolStripMenuItem, "LeqEToolStripMenuItem")
        '
        'LeqNToolStripMenuItem
        '
        Me.LeqNToolStripMenuItem.Name = "LeqNToolStripMenuItem"
        resources.ApplyResources(Me.LeqNToolStripMenuItem, "LeqNToolStripMenuItem")
        '
        'LeqDEToolStripMenuItem
        '
        Me.LeqDEToolStripMenuItem.Checked = True
        Me.LeqDEToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LeqDEToolStripMenuItem.Name = "LeqDEToolStripMenuItem"
        resources.ApplyResources(Me.LeqDEToolStripMenuItem, "LeqDEToolStripMenuItem")
        '
        'LeqDENToolStripMenuItem
        '
        Me.LeqDENToolStripMenuItem.Name = "LeqDENToolStripMenuItem"
        resources.ApplyResources(Me.LeqDENToolStripMenuItem, "LeqDENToolStripMenuItem")
        '
        'ShowMaxFacadeValues
        '
        Me.ShowMaxFacadeValues.CheckOnClick = True
        Me.ShowMaxFacadeValues.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.ShowMaxFacadeValues, "ShowMaxFacadeValues")
        Me.ShowMaxFacadeValues.Name = "ShowMaxFacadeValues"
        '
        'ShowLabelsBNM
        '
        Me.ShowLabelsBNM.Checked = True
        Me.ShowLabelsBNM.CheckOnClick = True
        Me.ShowLabelsBNM.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowLabelsBNM.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        resources.ApplyResources(Me.ShowLabelsBNM, "ShowLabelsBNM")
        Me.ShowLabelsBNM.Name = "ShowLabelsBNM"
        '
        'ToolStrip5
        '
        resources.ApplyResources(Me.ToolStrip5, "ToolStrip5")
        Me.ToolStrip5.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox1, Me.ToolStripButton23, Me.ToolStripButton27, Me.ToolStripButton24, Me.Edit_View, Me.ToolStripButton25, Me.ToolStripButton31})
        Me.ToolStrip5.Name = "ToolStrip5"
        '
        'ToolStripComboBox1
        '
        Me.ToolStripComboBox1.AutoToolTip = True
        Me.ToolStripComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        resources.ApplyResources(Me.ToolStripComboBox1, "ToolStripComboBox1")
        Me.ToolStripComboBox1.Sorted = True
        '
        'ToolStripButton23
        '
        Me.ToolStripButton23.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton23, "ToolStripButton23")
        Me.ToolStripButton23.Name = "ToolStripButton23"
        '
        'ToolStripButton27
        '
        Me.ToolStripButton27.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton27, "ToolStripButton27")
        Me.ToolStripButton27.Name = "ToolStripButton27"
        '
        'ToolStripButton24
        '
        Me.ToolStripButton24.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton24, "ToolStripButton24")
        Me.ToolStripButton24.Name = "ToolStripButton24"
        '
        'Edit_View
        '
        Me.Edit_View.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.Edit_View, "Edit_View")
        Me.Edit_View.Name = "Edit_View"
        '
        'ToolStripButton25
        '
        Me.ToolStripButton25.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton25, "ToolStripButton25")
        Me.ToolStripButton25.Name = "ToolStripButton25"
        '
        'ToolStripButton31
        '
        Me.ToolStripButton31.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton31, "ToolStripButton31")
        Me.ToolStripButton31.Name = "ToolStripButton31"
        '
        'AppListMenue
        '
        Me.AppListMenue.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.ToolStripMenuItem2})
        Me.AppListMenue.Name = "AppListMenue"
        resources.ApplyResources(Me.AppListMenue, "AppListMenue")
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        resources.ApplyResources(Me.ToolStripMenuItem1, "ToolStripMenuItem1")
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        resources.ApplyResources(Me.ToolStripMenuItem2, "ToolStripMenuItem2")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'AuswahlMenu
        '
        Me.AuswahlMenu.Name = "AuswahlMenu"
        resources.ApplyResources(Me.AuswahlMenu, "AuswahlMenu")
        '
        'NotifyTimer
        '
        Me.NotifyTimer.Interval = 200
        '
        'TgiS_DataSet1
        '
        Me.TgiS_DataSet1.DataSetName = "NewDataSet"
        '
        'TgiS_ControlPrintPreviewSimple1
        '
        Me.TgiS_ControlPrintPreviewSimple1.GIS_Viewer = Nothing
        Me.TgiS_ControlPrintPreviewSimple1.Text = "Print Preview"
        Me.TgiS_ControlPrintPreviewSimple1.WindowHeight = 480
        Me.TgiS_ControlPrintPreviewSimple1.WindowLeft = 0
        Me.TgiS_ControlPrintPreviewSimple1.WindowPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TgiS_ControlPrintPreviewSimple1.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.TgiS_ControlPrintPreviewSimple1.WindowTop = 0
        Me.TgiS_ControlPrintPreviewSimple1.WindowWidth = 640
        '
        'Form1
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.EnableAllowFocusChange
        Me.Controls.Add(Me.ToolStripContainer1)
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.ToolStripContainer1.BottomToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.BottomToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ContentPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.ResumeLayout(False)
        Me.ToolStripContainer1.TopToolStripPanel.PerformLayout()
        Me.ToolStripContainer1.ResumeLayout(False)
        Me.ToolStripContainer1.PerformLayout()
        Me.ToolStrip4.ResumeLayout(False)
        Me.ToolStrip4.PerformLayout()
        Me.BtnSelect.ResumeLayout(False)
        Me.BtnSelect.PerformLayout()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GIS.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.Image_H_NUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image_W_NUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image_Left_Y_NUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image_Left_X_NUD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1_GisLegend.ResumeLayout(False)
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBox8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip3.ResumeLayout(False)
        Me.ToolStrip3.PerformLayout()
        CType(Me.TabShpInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        Me.ToolStrip6.ResumeLayout(False)
        Me.ToolStrip6.PerformLayout()
        Me.ToolStrip5.ResumeLayout(False)
        Me.ToolStrip5.PerformLayout()
        Me.AppListMenue.ResumeLayout(False)
        CType(Me.TgiS_DataSet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
