<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Zug_Kategorie_Tabelle_Schall03_12
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Zug_Kategorie_Tabelle_Schall03_12))
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MS_AddRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MS_InsertRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MS_DelRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MS_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.HGVTriebkopfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HGVTriebzugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AHGVTZ1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BHGVTZ2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CHGVTZ3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HGVNeigzugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AHGVNZToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BHGVNZToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ETriebzugUndSBahnETToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AETZUGSBAHNWSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BETZUGSBAHNRSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VTriebzugVTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ElektrolokELokToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AELOKKBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BELOKSBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DiesellokVLokToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReisezugwagenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ARZWKBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BRZWSBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GüterwagenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AGWGGKToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BGWKSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CGWWSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DGWRSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EKWToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FKWKSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GKWWSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StraßenbahnNiederflurfahrzeugeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AStraßenbahnNFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BStraßenbahnNFKLIMAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StraßenbahnHFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UBahnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerkehrsdatenTabelle4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ICE1ZugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile2ICE2HalbzugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile3ICE2VollzugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile4ICE3HalbzugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile4ICE3VollzugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile6ICETToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile7ThalisPBKAHalbzugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile8ThalisPBKAVollzugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile9ETR470CialpinoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile10ICZugbespanntMitELokZToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile11ICZugbespanntMitVLokToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile12NahverkehrszugbespanntMitELokToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile13NahverkehrszugbespanntMitVLokToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile14NahverkehrszugETToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile15NahverkehrszugVTToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile16IC3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile17SBahnToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile18GüterzugbespanntMitELokToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Zeile19GüterzugbespanntMitVLokToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.HelpLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenu.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton2})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(778, 25)
        Me.ToolStrip1.TabIndex = 0
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "ToolStripButton1"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton2.Text = "ToolStripButton2"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenu
        Me.DataGridView1.Location = New System.Drawing.Point(0, 25)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(778, 490)
        Me.DataGridView1.TabIndex = 1
        Me.DataGridView1.VirtualMode = True
        '
        'ContextMenu
        '
        Me.ContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MS_AddRow, Me.MS_InsertRow, Me.MS_DelRow, Me.ToolStripSeparator1, Me.MS_Paste, Me.ToolStripSeparator2, Me.HGVTriebkopfToolStripMenuItem, Me.HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem, Me.HGVTriebzugToolStripMenuItem, Me.HGVNeigzugToolStripMenuItem, Me.ETriebzugUndSBahnETToolStripMenuItem, Me.VTriebzugVTToolStripMenuItem, Me.ElektrolokELokToolStripMenuItem, Me.DiesellokVLokToolStripMenuItem, Me.ReisezugwagenToolStripMenuItem, Me.GüterwagenToolStripMenuItem, Me.StraßenbahnNiederflurfahrzeugeToolStripMenuItem, Me.StraßenbahnHFToolStripMenuItem, Me.UBahnToolStripMenuItem, Me.VerkehrsdatenTabelle4ToolStripMenuItem})
        Me.ContextMenu.Name = "ContextMenu"
        Me.ContextMenu.Size = New System.Drawing.Size(324, 412)
        '
        'MS_AddRow
        '
        Me.MS_AddRow.Name = "MS_AddRow"
        Me.MS_AddRow.Size = New System.Drawing.Size(323, 22)
        Me.MS_AddRow.Text = "Add New Row"
        '
        'MS_InsertRow
        '
        Me.MS_InsertRow.Name = "MS_InsertRow"
        Me.MS_InsertRow.Size = New System.Drawing.Size(323, 22)
        Me.MS_InsertRow.Text = "Insert New Row"
        '
        'MS_DelRow
        '
        Me.MS_DelRow.Name = "MS_DelRow"
        Me.MS_DelRow.Size = New System.Drawing.Size(323, 22)
        Me.MS_DelRow.Text = "Delete Row"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(320, 6)
        '
        'MS_Paste
        '
        Me.MS_Paste.Name = "MS_Paste"
        Me.MS_Paste.Size = New System.Drawing.Size(323, 22)
        Me.MS_Paste.Text = "Paste"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(320, 6)
        '
        'HGVTriebkopfToolStripMenuItem
        '
        Me.HGVTriebkopfToolStripMenuItem.Name = "HGVTriebkopfToolStripMenuItem"
        Me.HGVTriebkopfToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.HGVTriebkopfToolStripMenuItem.Text = "1. HGV-Triebkopf"
        '
        'HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem
        '
        Me.HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem.Name = "HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem"
        Me.HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem.Text = "2. HGV-Mittel-/Steuerwagen, nicht angetrieben"
        '
        'HGVTriebzugToolStripMenuItem
        '
        Me.HGVTriebzugToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AHGVTZ1ToolStripMenuItem, Me.BHGVTZ2ToolStripMenuItem, Me.CHGVTZ3ToolStripMenuItem})
        Me.HGVTriebzugToolStripMenuItem.Name = "HGVTriebzugToolStripMenuItem"
        Me.HGVTriebzugToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.HGVTriebzugToolStripMenuItem.Text = "3. HGV-Triebzug"
        '
        'AHGVTZ1ToolStripMenuItem
        '
        Me.AHGVTZ1ToolStripMenuItem.Name = "AHGVTZ1ToolStripMenuItem"
        Me.AHGVTZ1ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.AHGVTZ1ToolStripMenuItem.Text = "3a. HGV_TZ_1"
        '
        'BHGVTZ2ToolStripMenuItem
        '
        Me.BHGVTZ2ToolStripMenuItem.Name = "BHGVTZ2ToolStripMenuItem"
        Me.BHGVTZ2ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.BHGVTZ2ToolStripMenuItem.Text = "3b. HGV_TZ_2"
        '
        'CHGVTZ3ToolStripMenuItem
        '
        Me.CHGVTZ3ToolStripMenuItem.Name = "CHGVTZ3ToolStripMenuItem"
        Me.CHGVTZ3ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.CHGVTZ3ToolStripMenuItem.Text = "3c. HGV_TZ_3"
        '
        'HGVNeigzugToolStripMenuItem
        '
        Me.HGVNeigzugToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AHGVNZToolStripMenuItem, Me.BHGVNZToolStripMenuItem})
        Me.HGVNeigzugToolStripMenuItem.Name = "HGVNeigzugToolStripMenuItem"
        Me.HGVNeigzugToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.HGVNeigzugToolStripMenuItem.Text = "4. HGV-Neigzug"
        '
        'AHGVNZToolStripMenuItem
        '
        Me.AHGVNZToolStripMenuItem.Name = "AHGVNZToolStripMenuItem"
        Me.AHGVNZToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.AHGVNZToolStripMenuItem.Text = "4a. HGV_NZ"
        '
        'BHGVNZToolStripMenuItem
        '
        Me.BHGVNZToolStripMenuItem.Name = "BHGVNZToolStripMenuItem"
        Me.BHGVNZToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.BHGVNZToolStripMenuItem.Text = "4b. HGV_NZ_470"
        '
        'ETriebzugUndSBahnETToolStripMenuItem
        '
        Me.ETriebzugUndSBahnETToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AETZUGSBAHNWSToolStripMenuItem, Me.BETZUGSBAHNRSToolStripMenuItem})
        Me.ETriebzugUndSBahnETToolStripMenuItem.Name = "ETriebzugUndSBahnETToolStripMenuItem"
        Me.ETriebzugUndSBahnETToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.ETriebzugUndSBahnETToolStripMenuItem.Text = "5. E-Triebzug und S-Bahn (ET)"
        '
        'AETZUGSBAHNWSToolStripMenuItem
        '
        Me.AETZUGSBAHNWSToolStripMenuItem.Name = "AETZUGSBAHNWSToolStripMenuItem"
        Me.AETZUGSBAHNWSToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.AETZUGSBAHNWSToolStripMenuItem.Text = "5a. E_TZUG_SBAHN_WS"
        '
        'BETZUGSBAHNRSToolStripMenuItem
        '
        Me.BETZUGSBAHNRSToolStripMenuItem.Name = "BETZUGSBAHNRSToolStripMenuItem"
        Me.BETZUGSBAHNRSToolStripMenuItem.Size = New System.Drawing.Size(199, 22)
        Me.BETZUGSBAHNRSToolStripMenuItem.Text = "5b. E_TZUG_SBAHN_RS"
        '
        'VTriebzugVTToolStripMenuItem
        '
        Me.VTriebzugVTToolStripMenuItem.Name = "VTriebzugVTToolStripMenuItem"
        Me.VTriebzugVTToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.VTriebzugVTToolStripMenuItem.Text = "6. V-Triebzug (VT)"
        '
        'ElektrolokELokToolStripMenuItem
        '
        Me.ElektrolokELokToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AELOKKBToolStripMenuItem, Me.BELOKSBToolStripMenuItem})
        Me.ElektrolokELokToolStripMenuItem.Name = "ElektrolokELokToolStripMenuItem"
        Me.ElektrolokELokToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.ElektrolokELokToolStripMenuItem.Text = "7. Elektrolok (E-Lok)"
        '
        'AELOKKBToolStripMenuItem
        '
        Me.AELOKKBToolStripMenuItem.Name = "AELOKKBToolStripMenuItem"
        Me.AELOKKBToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.AELOKKBToolStripMenuItem.Text = "7a. ELOK_KB"
        '
        'BELOKSBToolStripMenuItem
        '
        Me.BELOKSBToolStripMenuItem.Name = "BELOKSBToolStripMenuItem"
        Me.BELOKSBToolStripMenuItem.Size = New System.Drawing.Size(139, 22)
        Me.BELOKSBToolStripMenuItem.Text = "7b. ELOK_SB"
        '
        'DiesellokVLokToolStripMenuItem
        '
        Me.DiesellokVLokToolStripMenuItem.Name = "DiesellokVLokToolStripMenuItem"
        Me.DiesellokVLokToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.DiesellokVLokToolStripMenuItem.Text = "8. Diesellok (V-Lok)"
        '
        'ReisezugwagenToolStripMenuItem
        '
        Me.ReisezugwagenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ARZWKBToolStripMenuItem, Me.BRZWSBToolStripMenuItem})
        Me.ReisezugwagenToolStripMenuItem.Name = "ReisezugwagenToolStripMenuItem"
        Me.ReisezugwagenToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.ReisezugwagenToolStripMenuItem.Text = "9. Reisezugwagen"
        '
        'ARZWKBToolStripMenuItem
        '
        Me.ARZWKBToolStripMenuItem.Name = "ARZWKBToolStripMenuItem"
        Me.ARZWKBToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.ARZWKBToolStripMenuItem.Text = "9a. RZW_KB"
        '
        'BRZWSBToolStripMenuItem
        '
        Me.BRZWSBToolStripMenuItem.Name = "BRZWSBToolStripMenuItem"
        Me.BRZWSBToolStripMenuItem.Size = New System.Drawing.Size(136, 22)
        Me.BRZWSBToolStripMenuItem.Text = "9b.RZW_SB"
        '
        'GüterwagenToolStripMenuItem
        '
        Me.GüterwagenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AGWGGKToolStripMenuItem, Me.BGWKSToolStripMenuItem, Me.CGWWSToolStripMenuItem, Me.DGWRSToolStripMenuItem, Me.EKWToolStripMenuItem, Me.FKWKSToolStripMenuItem, Me.GKWWSToolStripMenuItem})
        Me.GüterwagenToolStripMenuItem.Name = "GüterwagenToolStripMenuItem"
        Me.GüterwagenToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.GüterwagenToolStripMenuItem.Text = "10. Güterwagen"
        '
        'AGWGGKToolStripMenuItem
        '
        Me.AGWGGKToolStripMenuItem.Name = "AGWGGKToolStripMenuItem"
        Me.AGWGGKToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.AGWGGKToolStripMenuItem.Text = "10a. GW_GGK"
        '
        'BGWKSToolStripMenuItem
        '
        Me.BGWKSToolStripMenuItem.Name = "BGWKSToolStripMenuItem"
        Me.BGWKSToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.BGWKSToolStripMenuItem.Text = "10b. GW_KS"
        '
        'CGWWSToolStripMenuItem
        '
        Me.CGWWSToolStripMenuItem.Name = "CGWWSToolStripMenuItem"
        Me.CGWWSToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.CGWWSToolStripMenuItem.Text = "10c. GW_WS"
        '
        'DGWRSToolStripMenuItem
        '
        Me.DGWRSToolStripMenuItem.Name = "DGWRSToolStripMenuItem"
        Me.DGWRSToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.DGWRSToolStripMenuItem.Text = "10d. GW_RS"
        '
        'EKWToolStripMenuItem
        '
        Me.EKWToolStripMenuItem.Name = "EKWToolStripMenuItem"
        Me.EKWToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.EKWToolStripMenuItem.Text = "10e. KW_GGK"
        '
        'FKWKSToolStripMenuItem
        '
        Me.FKWKSToolStripMenuItem.Name = "FKWKSToolStripMenuItem"
        Me.FKWKSToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.FKWKSToolStripMenuItem.Text = "10f. KW_KS"
        '
        'GKWWSToolStripMenuItem
        '
        Me.GKWWSToolStripMenuItem.Name = "GKWWSToolStripMenuItem"
        Me.GKWWSToolStripMenuItem.Size = New System.Drawing.Size(145, 22)
        Me.GKWWSToolStripMenuItem.Text = "10g. KW_WS"
        '
        'StraßenbahnNiederflurfahrzeugeToolStripMenuItem
        '
        Me.StraßenbahnNiederflurfahrzeugeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AStraßenbahnNFToolStripMenuItem, Me.BStraßenbahnNFKLIMAToolStripMenuItem})
        Me.StraßenbahnNiederflurfahrzeugeToolStripMenuItem.Name = "StraßenbahnNiederflurfahrzeugeToolStripMenuItem"
        Me.StraßenbahnNiederflurfahrzeugeToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.StraßenbahnNiederflurfahrzeugeToolStripMenuItem.Text = "21. Straßenbahn-Niederflurfahrzeuge"
        '
        'AStraßenbahnNFToolStripMenuItem
        '
        Me.AStraßenbahnNFToolStripMenuItem.Name = "AStraßenbahnNFToolStripMenuItem"
        Me.AStraßenbahnNFToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.AStraßenbahnNFToolStripMenuItem.Text = "21a. Straßenbahn_NF"
        '
        'BStraßenbahnNFKLIMAToolStripMenuItem
        '
        Me.BStraßenbahnNFKLIMAToolStripMenuItem.Name = "BStraßenbahnNFKLIMAToolStripMenuItem"
        Me.BStraßenbahnNFKLIMAToolStripMenuItem.Size = New System.Drawing.Size(226, 22)
        Me.BStraßenbahnNFKLIMAToolStripMenuItem.Text = "21b. Straßenbahn_NF_KLIMA"
        '
        'StraßenbahnHFToolStripMenuItem
        '
        Me.StraßenbahnHFToolStripMenuItem.Name = "StraßenbahnHFToolStripMenuItem"
        Me.StraßenbahnHFToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.StraßenbahnHFToolStripMenuItem.Text = "22. Straßenbahn-HF"
        '
        'UBahnToolStripMenuItem
        '
        Me.UBahnToolStripMenuItem.Name = "UBahnToolStripMenuItem"
        Me.UBahnToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.UBahnToolStripMenuItem.Text = "23. U-Bahn"
        '
        'VerkehrsdatenTabelle4ToolStripMenuItem
        '
        Me.VerkehrsdatenTabelle4ToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ICE1ZugToolStripMenuItem, Me.Zeile2ICE2HalbzugToolStripMenuItem, Me.Zeile3ICE2VollzugToolStripMenuItem, Me.Zeile4ICE3HalbzugToolStripMenuItem, Me.Zeile4ICE3VollzugToolStripMenuItem, Me.Zeile6ICETToolStripMenuItem, Me.Zeile7ThalisPBKAHalbzugToolStripMenuItem, Me.Zeile8ThalisPBKAVollzugToolStripMenuItem, Me.Zeile9ETR470CialpinoToolStripMenuItem, Me.Zeile10ICZugbespanntMitELokZToolStripMenuItem, Me.Zeile11ICZugbespanntMitVLokToolStripMenuItem, Me.Zeile12NahverkehrszugbespanntMitELokToolStripMenuItem, Me.Zeile13NahverkehrszugbespanntMitVLokToolStripMenuItem, Me.Zeile14NahverkehrszugETToolStripMenuItem, Me.Zeile15NahverkehrszugVTToolStripMenuItem, Me.Zeile16IC3ToolStripMenuItem, Me.Zeile17SBahnToolStripMenuItem, Me.Zeile18GüterzugbespanntMitELokToolStripMenuItem, Me.Zeile19GüterzugbespanntMitVLokToolStripMenuItem})
        Me.VerkehrsdatenTabelle4ToolStripMenuItem.Name = "VerkehrsdatenTabelle4ToolStripMenuItem"
        Me.VerkehrsdatenTabelle4ToolStripMenuItem.Size = New System.Drawing.Size(323, 22)
        Me.VerkehrsdatenTabelle4ToolStripMenuItem.Text = "Verkehrsdaten, Tabelle 4"
        '
        'ICE1ZugToolStripMenuItem
        '
        Me.ICE1ZugToolStripMenuItem.Name = "ICE1ZugToolStripMenuItem"
        Me.ICE1ZugToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.ICE1ZugToolStripMenuItem.Text = "Zeile 1: ICE-1-Zug"
        '
        'Zeile2ICE2HalbzugToolStripMenuItem
        '
        Me.Zeile2ICE2HalbzugToolStripMenuItem.Name = "Zeile2ICE2HalbzugToolStripMenuItem"
        Me.Zeile2ICE2HalbzugToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile2ICE2HalbzugToolStripMenuItem.Text = "Zeile 2: ICE-2-Halbzug"
        '
        'Zeile3ICE2VollzugToolStripMenuItem
        '
        Me.Zeile3ICE2VollzugToolStripMenuItem.Name = "Zeile3ICE2VollzugToolStripMenuItem"
        Me.Zeile3ICE2VollzugToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile3ICE2VollzugToolStripMenuItem.Text = "Zeile 3: ICE-2-Vollzug"
        '
        'Zeile4ICE3HalbzugToolStripMenuItem
        '
        Me.Zeile4ICE3HalbzugToolStripMenuItem.Name = "Zeile4ICE3HalbzugToolStripMenuItem"
        Me.Zeile4ICE3HalbzugToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile4ICE3HalbzugToolStripMenuItem.Text = "Zeile 4: ICE-3-Halbzug"
        '
        'Zeile4ICE3VollzugToolStripMenuItem
        '
        Me.Zeile4ICE3VollzugToolStripMenuItem.Name = "Zeile4ICE3VollzugToolStripMenuItem"
        Me.Zeile4ICE3VollzugToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile4ICE3VollzugToolStripMenuItem.Text = "Zeile 5: ICE-3-Vollzug"
        '
        'Zeile6ICETToolStripMenuItem
        '
        Me.Zeile6ICETToolStripMenuItem.Name = "Zeile6ICETToolStripMenuItem"
        Me.Zeile6ICETToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile6ICETToolStripMenuItem.Text = "Zeile 6: ICE-T"
        '
        'Zeile7ThalisPBKAHalbzugToolStripMenuItem
        '
        Me.Zeile7ThalisPBKAHalbzugToolStripMenuItem.Name = "Zeile7ThalisPBKAHalbzugToolStripMenuItem"
        Me.Zeile7ThalisPBKAHalbzugToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile7ThalisPBKAHalbzugToolStripMenuItem.Text = "Zeile 7: Thalis-PBKA-Halbzug"
        '
        'Zeile8ThalisPBKAVollzugToolStripMenuItem
        '
        Me.Zeile8ThalisPBKAVollzugToolStripMenuItem.Name = "Zeile8ThalisPBKAVollzugToolStripMenuItem"
        Me.Zeile8ThalisPBKAVollzugToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile8ThalisPBKAVollzugToolStripMenuItem.Text = "Zeile 8: Thalis-PBKA-Vollzug"
        '
        'Zeile9ETR470CialpinoToolStripMenuItem
        '
        Me.Zeile9ETR470CialpinoToolStripMenuItem.Name = "Zeile9ETR470CialpinoToolStripMenuItem"
        Me.Zeile9ETR470CialpinoToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile9ETR470CialpinoToolStripMenuItem.Text = "Zeile 9: ETR 470 Cialpino"
        '
        'Zeile10ICZugbespanntMitELokZToolStripMenuItem
        '
        Me.Zeile10ICZugbespanntMitELokZToolStripMenuItem.Name = "Zeile10ICZugbespanntMitELokZToolStripMenuItem"
        Me.Zeile10ICZugbespanntMitELokZToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile10ICZugbespanntMitELokZToolStripMenuItem.Text = "Zeile 10: IC-Zug (bespannt mit E-Lok)"
        '
        'Zeile11ICZugbespanntMitVLokToolStripMenuItem
        '
        Me.Zeile11ICZugbespanntMitVLokToolStripMenuItem.Name = "Zeile11ICZugbespanntMitVLokToolStripMenuItem"
        Me.Zeile11ICZugbespanntMitVLokToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile11ICZugbespanntMitVLokToolStripMenuItem.Text = "Zeile 11: IC-Zug (bespannt mit V-Lok)"
        '
        'Zeile12NahverkehrszugbespanntMitELokToolStripMenuItem
        '
        Me.Zeile12NahverkehrszugbespanntMitELokToolStripMenuItem.Name = "Zeile12NahverkehrszugbespanntMitELokToolStripMenuItem"
        Me.Zeile12NahverkehrszugbespanntMitELokToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile12NahverkehrszugbespanntMitELokToolStripMenuItem.Text = "Zeile 12: Nahverkehrszug (bespannt mit E-Lok)"
        '
        'Zeile13NahverkehrszugbespanntMitVLokToolStripMenuItem
        '
        Me.Zeile13NahverkehrszugbespanntMitVLokToolStripMenuItem.Name = "Zeile13NahverkehrszugbespanntMitVLokToolStripMenuItem"
        Me.Zeile13NahverkehrszugbespanntMitVLokToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile13NahverkehrszugbespanntMitVLokToolStripMenuItem.Text = "Zeile 13: Nahverkehrszug (bespannt mit V-Lok)"
        '
        'Zeile14NahverkehrszugETToolStripMenuItem
        '
        Me.Zeile14NahverkehrszugETToolStripMenuItem.Name = "Zeile14NahverkehrszugETToolStripMenuItem"
        Me.Zeile14NahverkehrszugETToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile14NahverkehrszugETToolStripMenuItem.Text = "Zeile 14: Nahverkehrszug (ET)"
        '
        'Zeile15NahverkehrszugVTToolStripMenuItem
        '
        Me.Zeile15NahverkehrszugVTToolStripMenuItem.Name = "Zeile15NahverkehrszugVTToolStripMenuItem"
        Me.Zeile15NahverkehrszugVTToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile15NahverkehrszugVTToolStripMenuItem.Text = "Zeile 15: Nahverkehrszug (VT)"
        '
        'Zeile16IC3ToolStripMenuItem
        '
        Me.Zeile16IC3ToolStripMenuItem.Name = "Zeile16IC3ToolStripMenuItem"
        Me.Zeile16IC3ToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile16IC3ToolStripMenuItem.Text = "Zeile 16: IC3"
        '
        'Zeile17SBahnToolStripMenuItem
        '
        Me.Zeile17SBahnToolStripMenuItem.Name = "Zeile17SBahnToolStripMenuItem"
        Me.Zeile17SBahnToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile17SBahnToolStripMenuItem.Text = "Zeile 17: S-Bahn"
        '
        'Zeile18GüterzugbespanntMitELokToolStripMenuItem
        '
        Me.Zeile18GüterzugbespanntMitELokToolStripMenuItem.Name = "Zeile18GüterzugbespanntMitELokToolStripMenuItem"
        Me.Zeile18GüterzugbespanntMitELokToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile18GüterzugbespanntMitELokToolStripMenuItem.Text = "Zeile 18: Güterzug (bespannt mit E-Lok)"
        '
        'Zeile19GüterzugbespanntMitVLokToolStripMenuItem
        '
        Me.Zeile19GüterzugbespanntMitVLokToolStripMenuItem.Name = "Zeile19GüterzugbespanntMitVLokToolStripMenuItem"
        Me.Zeile19GüterzugbespanntMitVLokToolStripMenuItem.Size = New System.Drawing.Size(320, 22)
        Me.Zeile19GüterzugbespanntMitVLokToolStripMenuItem.Text = "Zeile 19: Güterzug (bespannt mit V-Lok)"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 558)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(778, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'HelpLabel
        '
        Me.HelpLabel.Name = "HelpLabel"
        Me.HelpLabel.Size = New System.Drawing.Size(35, 17)
        Me.HelpLabel.Text = "Help:"
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(700, 521)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(66, 34)
        Me.Button1.TabIndex = 3
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Zug_Kategorie_Tabelle_Schall03_12
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(778, 580)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "Zug_Kategorie_Tabelle_Schall03_12"
        Me.Text = "Train Classes Schall 03 2012"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenu.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents HelpLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MS_AddRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MS_InsertRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MS_DelRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MS_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HGVTriebkopfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HGVMittelSteuerwagenNichtAngetriebenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HGVTriebzugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HGVNeigzugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ETriebzugUndSBahnETToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VTriebzugVTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ElektrolokELokToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DiesellokVLokToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GüterwagenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReisezugwagenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AHGVTZ1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BHGVTZ2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CHGVTZ3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AHGVNZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BHGVNZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AETZUGSBAHNWSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BETZUGSBAHNRSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AELOKKBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BELOKSBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ARZWKBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BRZWSBToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AGWGGKToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BGWKSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CGWWSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DGWRSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EKWToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FKWKSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GKWWSToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StraßenbahnNiederflurfahrzeugeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AStraßenbahnNFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BStraßenbahnNFKLIMAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StraßenbahnHFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UBahnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerkehrsdatenTabelle4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ICE1ZugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile2ICE2HalbzugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile3ICE2VollzugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile4ICE3HalbzugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile4ICE3VollzugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile6ICETToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile7ThalisPBKAHalbzugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile8ThalisPBKAVollzugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile9ETR470CialpinoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile10ICZugbespanntMitELokZToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile11ICZugbespanntMitVLokToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile12NahverkehrszugbespanntMitELokToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile13NahverkehrszugbespanntMitVLokToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile14NahverkehrszugETToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile15NahverkehrszugVTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile16IC3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile17SBahnToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile18GüterzugbespanntMitELokToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Zeile19GüterzugbespanntMitVLokToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
