Partial Public Class Ansicht3D_v6
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.statusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SingleViewportLayout2 = New devDept.Eyeshot.SingleViewportLayout()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ToolStrip2 = New System.Windows.Forms.ToolStrip()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Field = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStripButton15 = New System.Windows.Forms.ToolStripButton()
        Me.cmbView = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripLabel1 = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripButton11 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton12 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton13 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton14 = New System.Windows.Forms.ToolStripButton()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BuildToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PropertiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExportSTLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportObjToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.PageSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveBitmapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateFromCalcXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateSceneWithModulesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DrawEdToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnimationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RetriveViewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetCameraRotationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReceiverToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PointSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LineSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AreaSourceToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalAreaSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RoadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ParkingLotToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CrossingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RailwayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BuildingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ScreenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BridgeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DReflectorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.TerrainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TerainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GroundPropertyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DesignatedLandUseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FoliageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EmbankmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CalcAreaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mainStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.springToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripProgressBar1 = New System.Windows.Forms.ToolStripProgressBar()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.MenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.statusStrip1.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolStrip2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.BuildToolStripMenuItem, Me.PropertiesToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1100, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.SaveToolStripMenuItem, Me.ToolStripSeparator3, Me.ExportSTLToolStripMenuItem, Me.ExportObjToolStripMenuItem, Me.ToolStripSeparator4, Me.PageSetupToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.PrintToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Text = "File"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItem, Me.SaveBitmapToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'BuildToolStripMenuItem
        '
        Me.BuildToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.CreateFromCalcXMLToolStripMenuItem, Me.CreateSceneWithModulesToolStripMenuItem})
        Me.BuildToolStripMenuItem.Name = "BuildToolStripMenuItem"
        Me.BuildToolStripMenuItem.Text = "Scene"
        '
        'PropertiesToolStripMenuItem
        '
        Me.PropertiesToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DrawEdToolStripMenuItem, Me.ToolStripSeparator5, Me.AnimationToolStripMenuItem, Me.RetriveViewToolStripMenuItem, Me.SetCameraRotationToolStripMenuItem})
        Me.PropertiesToolStripMenuItem.Name = "PropertiesToolStripMenuItem"
        Me.PropertiesToolStripMenuItem.Text = "View"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Text = "Open..."
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'ExportSTLToolStripMenuItem
        '
        Me.ExportSTLToolStripMenuItem.Name = "ExportSTLToolStripMenuItem"
        Me.ExportSTLToolStripMenuItem.Text = "Export STL..."
        '
        'ExportObjToolStripMenuItem
        '
        Me.ExportObjToolStripMenuItem.Name = "ExportObjToolStripMenuItem"
        Me.ExportObjToolStripMenuItem.Text = "Export OBJ..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'PageSetupToolStripMenuItem
        '
        Me.PageSetupToolStripMenuItem.Name = "PageSetupToolStripMenuItem"
        Me.PageSetupToolStripMenuItem.Text = "Page Setup..."
        '
        'PrintPreviewToolStripMenuItem
        '
        Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
        Me.PrintPreviewToolStripMenuItem.Text = "Print Preview..."
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Text = "Print..."
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'SaveBitmapToolStripMenuItem
        '
        Me.SaveBitmapToolStripMenuItem.Name = "SaveBitmapToolStripMenuItem"
        Me.SaveBitmapToolStripMenuItem.Text = "Save Bitmap..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Text = "Create"
        '
        'CreateFromCalcXMLToolStripMenuItem
        '
        Me.CreateFromCalcXMLToolStripMenuItem.Name = "CreateFromCalcXMLToolStripMenuItem"
        Me.CreateFromCalcXMLToolStripMenuItem.Text = "Create from CalcXML"
        '
        'CreateSceneWithModulesToolStripMenuItem
        '
        Me.CreateSceneWithModulesToolStripMenuItem.Name = "CreateSceneWithModulesToolStripMenuItem"
        Me.CreateSceneWithModulesToolStripMenuItem.Text = "Create with Modules"
        '
        'DrawEdToolStripMenuItem
        '
        Me.DrawEdToolStripMenuItem.Name = "DrawEdToolStripMenuItem"
        Me.DrawEdToolStripMenuItem.Text = "Options"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'AnimationToolStripMenuItem
        '
        Me.AnimationToolStripMenuItem.Name = "AnimationToolStripMenuItem"
        Me.AnimationToolStripMenuItem.Text = "Animation"
        '
        'RetriveViewToolStripMenuItem
        '
        Me.RetriveViewToolStripMenuItem.Name = "RetriveViewToolStripMenuItem"
        Me.RetriveViewToolStripMenuItem.Text = "Last View"
        '
        'SetCameraRotationToolStripMenuItem
        '
        Me.SetCameraRotationToolStripMenuItem.Name = "SetCameraRotationToolStripMenuItem"
        Me.SetCameraRotationToolStripMenuItem.Text = "Set Camera Position"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton15, Me.cmbView, Me.ToolStripSeparator7, Me.ToolStripSplitButton1, Me.ToolStripSeparator1, Me.ToolStripButton1, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripButton5, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripButton8, Me.ToolStripButton9, Me.ToolStripButton10, Me.ToolStripLabel1})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1100, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton15
        '
        Me.ToolStripButton15.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton15.Name = "ToolStripButton15"
        Me.ToolStripButton15.Text = "Create 3D"
        Me.ToolStripButton15.ToolTipText = "Create 3D"
        '
        'cmbView
        '
        Me.cmbView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbView.Name = "cmbView"
        Me.cmbView.Size = New System.Drawing.Size(150, 25)
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ReceiverToolStripMenuItem, Me.PointSourceToolStripMenuItem, Me.LineSourceToolStripMenuItem, Me.AreaSourceToolStripMenuItem1, Me.VerticalAreaSourceToolStripMenuItem, Me.ToolStripSeparator2, Me.RoadToolStripMenuItem, Me.ParkingLotToolStripMenuItem, Me.CrossingToolStripMenuItem, Me.RailwayToolStripMenuItem, Me.BuildingToolStripMenuItem, Me.ScreenToolStripMenuItem, Me.BridgeToolStripMenuItem, Me.DReflectorToolStripMenuItem, Me.ToolStripSeparator6, Me.TerrainToolStripMenuItem, Me.TerainToolStripMenuItem, Me.GroundPropertyToolStripMenuItem, Me.DesignatedLandUseToolStripMenuItem, Me.FoliageToolStripMenuItem, Me.EmbankmentToolStripMenuItem, Me.CalcAreaToolStripMenuItem})
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Text = "Visibility"
        '
        'ReceiverToolStripMenuItem
        '
        Me.ReceiverToolStripMenuItem.Checked = True
        Me.ReceiverToolStripMenuItem.CheckOnClick = True
        Me.ReceiverToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ReceiverToolStripMenuItem.Name = "ReceiverToolStripMenuItem"
        Me.ReceiverToolStripMenuItem.Text = "Receiver"
        '
        'PointSourceToolStripMenuItem
        '
        Me.PointSourceToolStripMenuItem.Checked = True
        Me.PointSourceToolStripMenuItem.CheckOnClick = True
        Me.PointSourceToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.PointSourceToolStripMenuItem.Name = "PointSourceToolStripMenuItem"
        Me.PointSourceToolStripMenuItem.Text = "Point Source"
        '
        'LineSourceToolStripMenuItem
        '
        Me.LineSourceToolStripMenuItem.Checked = True
        Me.LineSourceToolStripMenuItem.CheckOnClick = True
        Me.LineSourceToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LineSourceToolStripMenuItem.Name = "LineSourceToolStripMenuItem"
        Me.LineSourceToolStripMenuItem.Text = "Line Source"
        '
        'AreaSourceToolStripMenuItem1
        '
        Me.AreaSourceToolStripMenuItem1.Checked = True
        Me.AreaSourceToolStripMenuItem1.CheckOnClick = True
        Me.AreaSourceToolStripMenuItem1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AreaSourceToolStripMenuItem1.Name = "AreaSourceToolStripMenuItem1"
        Me.AreaSourceToolStripMenuItem1.Text = "Horizontal Area Source"
        '
        'VerticalAreaSourceToolStripMenuItem
        '
        Me.VerticalAreaSourceToolStripMenuItem.Checked = True
        Me.VerticalAreaSourceToolStripMenuItem.CheckOnClick = True
        Me.VerticalAreaSourceToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VerticalAreaSourceToolStripMenuItem.Name = "VerticalAreaSourceToolStripMenuItem"
        Me.VerticalAreaSourceToolStripMenuItem.Text = "Vertical Area Source"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'RoadToolStripMenuItem
        '
        Me.RoadToolStripMenuItem.Checked = True
        Me.RoadToolStripMenuItem.CheckOnClick = True
        Me.RoadToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RoadToolStripMenuItem.Name = "RoadToolStripMenuItem"
        Me.RoadToolStripMenuItem.Text = "Road"
        '
        'ParkingLotToolStripMenuItem
        '
        Me.ParkingLotToolStripMenuItem.Checked = True
        Me.ParkingLotToolStripMenuItem.CheckOnClick = True
        Me.ParkingLotToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ParkingLotToolStripMenuItem.Name = "ParkingLotToolStripMenuItem"
        Me.ParkingLotToolStripMenuItem.Text = "Parking Lot"
        '
        'CrossingToolStripMenuItem
        '
        Me.CrossingToolStripMenuItem.Checked = True
        Me.CrossingToolStripMenuItem.CheckOnClick = True
        Me.CrossingToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CrossingToolStripMenuItem.Name = "CrossingToolStripMenuItem"
        Me.CrossingToolStripMenuItem.Text = "Traffic Light"
        '
        'RailwayToolStripMenuItem
        '
        Me.RailwayToolStripMenuItem.Checked = True
        Me.RailwayToolStripMenuItem.CheckOnClick = True
        Me.RailwayToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.RailwayToolStripMenuItem.Name = "RailwayToolStripMenuItem"
        Me.RailwayToolStripMenuItem.Text = "Railway"
        '
        'BuildingToolStripMenuItem
        '
        Me.BuildingToolStripMenuItem.Checked = True
        Me.BuildingToolStripMenuItem.CheckOnClick = True
        Me.BuildingToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BuildingToolStripMenuItem.Name = "BuildingToolStripMenuItem"
        Me.BuildingToolStripMenuItem.Text = "Building"
        '
        'ScreenToolStripMenuItem
        '
        Me.ScreenToolStripMenuItem.Checked = True
        Me.ScreenToolStripMenuItem.CheckOnClick = True
        Me.ScreenToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ScreenToolStripMenuItem.Name = "ScreenToolStripMenuItem"
        Me.ScreenToolStripMenuItem.Text = "Screen"
        '
        'BridgeToolStripMenuItem
        '
        Me.BridgeToolStripMenuItem.Checked = True
        Me.BridgeToolStripMenuItem.CheckOnClick = True
        Me.BridgeToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BridgeToolStripMenuItem.Name = "BridgeToolStripMenuItem"
        Me.BridgeToolStripMenuItem.Text = "Bridge"
        '
        'DReflectorToolStripMenuItem
        '
        Me.DReflectorToolStripMenuItem.Checked = True
        Me.DReflectorToolStripMenuItem.CheckOnClick = True
        Me.DReflectorToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DReflectorToolStripMenuItem.Name = "DReflectorToolStripMenuItem"
        Me.DReflectorToolStripMenuItem.Text = "3D Reflector"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        '
        'TerrainToolStripMenuItem
        '
        Me.TerrainToolStripMenuItem.Checked = True
        Me.TerrainToolStripMenuItem.CheckOnClick = True
        Me.TerrainToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TerrainToolStripMenuItem.Name = "TerrainToolStripMenuItem"
        Me.TerrainToolStripMenuItem.Text = "Terrain"
        '
        'TerainToolStripMenuItem
        '
        Me.TerainToolStripMenuItem.Checked = True
        Me.TerainToolStripMenuItem.CheckOnClick = True
        Me.TerainToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TerainToolStripMenuItem.Name = "TerainToolStripMenuItem"
        Me.TerainToolStripMenuItem.Text = "Contour Lines"
        '
        'GroundPropertyToolStripMenuItem
        '
        Me.GroundPropertyToolStripMenuItem.Checked = True
        Me.GroundPropertyToolStripMenuItem.CheckOnClick = True
        Me.GroundPropertyToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.GroundPropertyToolStripMenuItem.Name = "GroundPropertyToolStripMenuItem"
        Me.GroundPropertyToolStripMenuItem.Text = "Ground Property"
        '
        'DesignatedLandUseToolStripMenuItem
        '
        Me.DesignatedLandUseToolStripMenuItem.Checked = True
        Me.DesignatedLandUseToolStripMenuItem.CheckOnClick = True
        Me.DesignatedLandUseToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DesignatedLandUseToolStripMenuItem.Name = "DesignatedLandUseToolStripMenuItem"
        Me.DesignatedLandUseToolStripMenuItem.Text = "Designated Land Use"
        '
        'FoliageToolStripMenuItem
        '
        Me.FoliageToolStripMenuItem.Checked = True
        Me.FoliageToolStripMenuItem.CheckOnClick = True
        Me.FoliageToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FoliageToolStripMenuItem.Name = "FoliageToolStripMenuItem"
        Me.FoliageToolStripMenuItem.Text = "Foliage"
        '
        'EmbankmentToolStripMenuItem
        '
        Me.EmbankmentToolStripMenuItem.Checked = True
        Me.EmbankmentToolStripMenuItem.CheckOnClick = True
        Me.EmbankmentToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.EmbankmentToolStripMenuItem.Name = "EmbankmentToolStripMenuItem"
        Me.EmbankmentToolStripMenuItem.Text = "Embankment"
        '
        'CalcAreaToolStripMenuItem
        '
        Me.CalcAreaToolStripMenuItem.Checked = True
        Me.CalcAreaToolStripMenuItem.CheckOnClick = True
        Me.CalcAreaToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CalcAreaToolStripMenuItem.Name = "CalcAreaToolStripMenuItem"
        Me.CalcAreaToolStripMenuItem.Text = "Calculation Area"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Text = "Zoom"
        Me.ToolStripButton1.ToolTipText = "Zoom"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Text = "Fit"
        Me.ToolStripButton2.ToolTipText = "Zoom Fit"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Text = "Zoom Window"
        Me.ToolStripButton3.ToolTipText = "Zoom Window"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Text = "Pan"
        Me.ToolStripButton4.ToolTipText = "Pan"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Text = "Rotate"
        Me.ToolStripButton5.ToolTipText = "Rotate"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Text = "Select"
        Me.ToolStripButton6.ToolTipText = "Select"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Text = "Copy"
        Me.ToolStripButton7.ToolTipText = "Copy"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Text = "Top"
        Me.ToolStripButton8.ToolTipText = "Top View"
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Text = "Bottom"
        Me.ToolStripButton9.ToolTipText = "Bottom View"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Text = "Front"
        Me.ToolStripButton10.ToolTipText = "Front View"
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.ForeColor = System.Drawing.Color.Red
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        '
        'statusStrip1
        '
        Me.statusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mainStatusLabel, Me.springToolStripStatusLabel, Me.ToolStripProgressBar1})
        Me.statusStrip1.Location = New System.Drawing.Point(0, 678)
        Me.statusStrip1.Name = "statusStrip1"
        Me.statusStrip1.Size = New System.Drawing.Size(1100, 22)
        Me.statusStrip1.TabIndex = 3
        Me.statusStrip1.Text = "statusStrip1"
        '
        'mainStatusLabel
        '
        Me.mainStatusLabel.Name = "mainStatusLabel"
        '
        'springToolStripStatusLabel
        '
        Me.springToolStripStatusLabel.Name = "springToolStripStatusLabel"
        Me.springToolStripStatusLabel.Spring = True
        '
        'ToolStripProgressBar1
        '
        Me.ToolStripProgressBar1.Name = "ToolStripProgressBar1"
        Me.ToolStripProgressBar1.Size = New System.Drawing.Size(200, 16)
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 49)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SingleViewportLayout2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ToolStrip2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.GroupBox1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1100, 629)
        Me.SplitContainer1.SplitterDistance = 800
        Me.SplitContainer1.TabIndex = 2
        '
        'SingleViewportLayout2
        '
        Me.SingleViewportLayout2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SingleViewportLayout2.Location = New System.Drawing.Point(0, 0)
        Me.SingleViewportLayout2.Name = "SingleViewportLayout2"
        Me.SingleViewportLayout2.Size = New System.Drawing.Size(800, 629)
        Me.SingleViewportLayout2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PictureBox1)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.PictureBox2)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(296, 68)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(6, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(32, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 1
        '
        'PictureBox2
        '
        Me.PictureBox2.Location = New System.Drawing.Point(6, 42)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(20, 20)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(32, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 13)
        Me.Label2.TabIndex = 3
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton11, Me.ToolStripButton12, Me.ToolStripButton13, Me.ToolStripButton14})
        Me.ToolStrip2.Enabled = False
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 68)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(296, 25)
        Me.ToolStrip2.TabIndex = 1
        Me.ToolStrip2.Text = "ToolStrip2"
        '
        'ToolStripButton11
        '
        Me.ToolStripButton11.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton11.Name = "ToolStripButton11"
        Me.ToolStripButton11.Text = "Heights"
        Me.ToolStripButton11.ToolTipText = "Edit Heights"
        '
        'ToolStripButton12
        '
        Me.ToolStripButton12.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton12.Name = "ToolStripButton12"
        Me.ToolStripButton12.Text = "Picture"
        Me.ToolStripButton12.ToolTipText = "Show Picture"
        '
        'ToolStripButton13
        '
        Me.ToolStripButton13.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton13.Name = "ToolStripButton13"
        Me.ToolStripButton13.Text = "Delete"
        Me.ToolStripButton13.ToolTipText = "Delete Object"
        '
        'ToolStripButton14
        '
        Me.ToolStripButton14.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton14.Name = "ToolStripButton14"
        Me.ToolStripButton14.Text = "2D"
        Me.ToolStripButton14.ToolTipText = "Select in 2D"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Field, Me.Value})
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Enabled = False
        Me.DataGridView1.Location = New System.Drawing.Point(0, 93)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(296, 536)
        Me.DataGridView1.TabIndex = 2
        '
        'Field
        '
        Me.Field.HeaderText = "Field"
        Me.Field.Name = "Field"
        Me.Field.ReadOnly = True
        '
        'Value
        '
        Me.Value.HeaderText = "Value"
        Me.Value.Name = "Value"
        '
        'Timer1
        '
        '
        'PrintDocument1
        '
        '
        'Ansicht3D_v6
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1100, 700)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.statusStrip1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Ansicht3D_v6"
        Me.Text = "3D View"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.statusStrip1.ResumeLayout(False)
        Me.statusStrip1.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolStrip2.ResumeLayout(False)
        Me.ToolStrip2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
