Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents ShowModulesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CenterPointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetCenterPointToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteCenterPointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowCenterPointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModuleCalculationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PastecopyAllFieldsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetMapCoordSystemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExifGPSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator46 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator47 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateContoursTatukToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SimpleGeoreferenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator48 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MoveLayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TgiS_ControlPrintPreviewSimple1 As TatukGIS.NDK.WinForms.TGIS_ControlPrintPreviewSimple
    Friend WithEvents GIS As TatukGIS.NDK.WinForms.TGIS_ViewerWnd
    Friend WithEvents TgiS_ControlNorthArrow1 As TatukGIS.NDK.WinForms.TGIS_ControlNorthArrow
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripButton29 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton30 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ParallelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowStartEndPointOfLineShapesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindeNichtZugeordneteStreckenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents LineLineIntersectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BufferUmMittelpunktBildenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LuxToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OsmVMAXToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RoadauscmterstellenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TileMapServiceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LandGMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TttToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VariantsWindowModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LärmkarteSAOSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator49 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
