Partial Class Form1
    Inherits System.Windows.Forms.Form

    Friend WithEvents KantonGebzuordnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GebAttrübertragenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BerechnungHABITANTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrüfenobGebäudevonStrberührtToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrüfenobAdrpunktimGebToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GebattrübertragenbestchoiseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GebHöhezuordnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BulidingNoiseMapCalculationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyTYPEbatsanyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GebäudeNRWToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator53 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImportLayerStructureToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OsmkoordtransToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RoadnebenstreckenfilternToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DrawendlineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RoadfindclosestShapeandcopyattrToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CenterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindshortlinesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutlinesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelosmToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutlinesosmToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RaoadfindclosestShpOSMcopyattrToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Query_Layer_List As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator55 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator54 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents CMTAbgleichToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindeDoppelteIDsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StreckenabschnitteSchall032012ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BusCMTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddFieldsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DoubleroadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VvomNachbarnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BusstopscsvToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportMODIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WGSLuxToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CsvExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BusausstoptimesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BustrackszuordnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LinzählenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
