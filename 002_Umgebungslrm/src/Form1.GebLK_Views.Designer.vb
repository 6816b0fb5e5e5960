Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents BtnSelectOK As System.Windows.Forms.ToolStripButton
    Friend WithEvents Selection_dB_List As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStrip5 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripButton23 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton25 As System.Windows.Forms.ToolStripButton
    Friend WithEvents DuplicateLayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LayerKomment As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyParameterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents SmoothToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ViewToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateTerrainGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TerrainPointsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HandbookToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AboutMAPANDGISToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuildingNoiseMapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip6 As System.Windows.Forms.ToolStrip
    Friend WithEvents TStripCmb_Floor As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSplitButton3 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents LeqDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeqEToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LeqNToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResultTablesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PartialToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SumLevelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuildingToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents GridOperationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton26 As System.Windows.Forms.ToolStripButton
    Friend WithEvents DeleteScopeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowTableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LanguageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindReplaceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BewohnerRasterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BilToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents QSIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents XYZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpectrumDBaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RWDBaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GKGitterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportStyleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
