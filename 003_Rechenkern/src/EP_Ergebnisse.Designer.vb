<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EP_Ergebnisse
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle30 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle31 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle32 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle17 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ComponentResourceManager As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EP_Ergebnisse))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CmbGroup = New System.Windows.Forms.ComboBox()
        Me.RBtn_Filter2 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CmbSort = New System.Windows.Forms.ComboBox()
        Me.ascending = New System.Windows.Forms.CheckBox()
        Me.RBtn_Filter1 = New System.Windows.Forms.RadioButton()
        Me.CmbLayer = New System.Windows.Forms.ComboBox()
        Me.CmbIP = New System.Windows.Forms.ComboBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadResultsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LayerName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IPName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceNr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SourceName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Group = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ld = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Le = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ln = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Lde = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Lden = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.D0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ET_D = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ET_E = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ET_N = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SR = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.KT_KI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CmetDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CmetEvening = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CmetNight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Dp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DI = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Abar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Adiv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Aatm = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Agr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Refl_D = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Refl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LwDay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LwEvening = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LwNight = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ShpUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.UID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.STATUS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SetSoundReductionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ErgebnisseBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.DataSet2 = New Rechenkern.DataSet2()
        Me.RBtn_Filter3 = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.ErgebnisseBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataSet2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox4)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.GroupBox2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.MenuStrip1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Size = New System.Drawing.Size(1028, 550)
        Me.SplitContainer1.SplitterDistance = 166
        Me.SplitContainer1.TabIndex = 0
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(558, 116)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(124, 24)
        Me.Button2.TabIndex = 36
        Me.Button2.Text = "Show Spectra"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Button1)
        Me.GroupBox4.Controls.Add(Me.CheckBox3)
        Me.GroupBox4.Controls.Add(Me.CheckedListBox1)
        Me.GroupBox4.Controls.Add(Me.CheckBox2)
        Me.GroupBox4.Controls.Add(Me.ComboBox1)
        Me.GroupBox4.Controls.Add(Me.CheckBox1)
        Me.GroupBox4.Location = New System.Drawing.Point(689, 28)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(324, 123)
        Me.GroupBox4.TabIndex = 35
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Table Style"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(242, 87)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(76, 21)
        Me.Button1.TabIndex = 37
        Me.Button1.Text = "Save"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Checked = True
        Me.CheckBox3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox3.Location = New System.Drawing.Point(173, 92)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(51, 17)
        Me.CheckBox3.TabIndex = 33
        Me.CheckBox3.Text = "Night"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.FormattingEnabled = True
        Me.CheckedListBox1.Location = New System.Drawing.Point(6, 19)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(145, 94)
        Me.CheckedListBox1.TabIndex = 36
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Checked = True
        Me.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox2.Location = New System.Drawing.Point(173, 69)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(65, 17)
        Me.CheckBox2.TabIndex = 32
        Me.CheckBox2.Text = "Evening"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(173, 19)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(145, 21)
        Me.ComboBox1.TabIndex = 35
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(173, 46)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(45, 17)
        Me.CheckBox1.TabIndex = 31
        Me.CheckBox1.Text = "Day"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Location = New System.Drawing.Point(558, 28)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(125, 53)
        Me.GroupBox3.TabIndex = 30
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sum of selected cells:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(26, 22)
        Me.Label3.Margin = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(63, 20)
        Me.Label3.TabIndex = 29
        Me.Label3.Text = "Label3"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox4)
        Me.GroupBox2.Controls.Add(Me.NumericUpDown1)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.RBtn_Filter3)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.CmbGroup)
        Me.GroupBox2.Controls.Add(Me.RBtn_Filter2)
        Me.GroupBox2.Controls.Add(Me.GroupBox1)
        Me.GroupBox2.Controls.Add(Me.RBtn_Filter1)
        Me.GroupBox2.Controls.Add(Me.CmbLayer)
        Me.GroupBox2.Controls.Add(Me.CmbIP)
        Me.GroupBox2.Controls.Add(Me.TextBox1)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 28)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(540, 123)
        Me.GroupBox2.TabIndex = 27
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Show Results"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(280, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 13)
        Me.Label4.TabIndex = 28
        Me.Label4.Text = "Group"
        '
        'CmbGroup
        '
        Me.CmbGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbGroup.FormattingEnabled = True
        Me.CmbGroup.Location = New System.Drawing.Point(283, 32)
        Me.CmbGroup.Name = "CmbGroup"
        Me.CmbGroup.Size = New System.Drawing.Size(121, 21)
        Me.CmbGroup.TabIndex = 27
        '
        'RBtn_Filter2
        '
        Me.RBtn_Filter2.AutoSize = True
        Me.RBtn_Filter2.Location = New System.Drawing.Point(6, 62)
        Me.RBtn_Filter2.Name = "RBtn_Filter2"
        Me.RBtn_Filter2.Size = New System.Drawing.Size(14, 13)
        Me.RBtn_Filter2.TabIndex = 18
        Me.RBtn_Filter2.TabStop = True
        Me.RBtn_Filter2.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CmbSort)
        Me.GroupBox1.Controls.Add(Me.ascending)
        Me.GroupBox1.Location = New System.Drawing.Point(410, 17)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(124, 62)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sort by:"
        '
        'CmbSort
        '
        Me.CmbSort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbSort.FormattingEnabled = True
        Me.CmbSort.Location = New System.Drawing.Point(6, 14)
        Me.CmbSort.Name = "CmbSort"
        Me.CmbSort.Size = New System.Drawing.Size(112, 21)
        Me.CmbSort.TabIndex = 11
        '
        'ascending
        '
        Me.ascending.AutoSize = True
        Me.ascending.Location = New System.Drawing.Point(6, 39)
        Me.ascending.Name = "ascending"
        Me.ascending.Size = New System.Drawing.Size(76, 17)
        Me.ascending.TabIndex = 12
        Me.ascending.Text = "Ascending"
        Me.ascending.UseVisualStyleBackColor = True
        '
        'RBtn_Filter1
        '
        Me.RBtn_Filter1.AutoSize = True
        Me.RBtn_Filter1.Location = New System.Drawing.Point(7, 35)
        Me.RBtn_Filter1.Name = "RBtn_Filter1"
        Me.RBtn_Filter1.Size = New System.Drawing.Size(14, 13)
        Me.RBtn_Filter1.TabIndex = 17
        Me.RBtn_Filter1.TabStop = True
        Me.RBtn_Filter1.UseVisualStyleBackColor = True
        '
        'CmbLayer
        '
        Me.CmbLayer.FormattingEnabled = True
        Me.CmbLayer.Location = New System.Drawing.Point(27, 32)
        Me.CmbLayer.Name = "CmbLayer"
        Me.CmbLayer.Size = New System.Drawing.Size(122, 21)
        Me.CmbLayer.TabIndex = 6
        '
        'CmbIP
        '
        Me.CmbIP.FormattingEnabled = True
        Me.CmbIP.Location = New System.Drawing.Point(155, 32)
        Me.CmbIP.Name = "CmbIP"
        Me.CmbIP.Size = New System.Drawing.Size(122, 21)
        Me.CmbIP.TabIndex = 7
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(27, 59)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(378, 20)
        Me.TextBox1.TabIndex = 9
        Me.TextBox1.Text = "(LayerName = 'Layer1' OR LayerName = 'Layer2') AND IPName = 'IP2'"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(152, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Receiver"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(452, 88)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(82, 23)
        Me.Button6.TabIndex = 8
        Me.Button6.Text = "Show"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 13)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Source-Layer"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.PrintToolStripMenuItem, Me.ToolStripButton8, Me.ToolStripTextBox1, Me.ToolStripButton4, Me.ToolStripButton5})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1028, 27)
        Me.MenuStrip1.TabIndex = 28
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportToolStripMenuItem, Me.LoadResultsToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 23)
        Me.FileToolStripMenuItem.Text = "File"
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.ExportToolStripMenuItem.Text = "Export..."
        '
        'LoadResultsToolStripMenuItem
        '
        Me.LoadResultsToolStripMenuItem.Name = "LoadResultsToolStripMenuItem"
        Me.LoadResultsToolStripMenuItem.Size = New System.Drawing.Size(149, 22)
        Me.LoadResultsToolStripMenuItem.Text = "Load Results..."
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToClipboardToolStripMenuItem})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(39, 23)
        Me.EditToolStripMenuItem.Text = "Edit"
        '
        'CopyToClipboardToolStripMenuItem
        '
        Me.CopyToClipboardToolStripMenuItem.Name = "CopyToClipboardToolStripMenuItem"
        Me.CopyToClipboardToolStripMenuItem.Size = New System.Drawing.Size(171, 22)
        Me.CopyToClipboardToolStripMenuItem.Text = "Copy to Clipboard"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Image = CType(ComponentResourceManager.GetObject("PrintToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PrintToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Cyan
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(28, 23)
        Me.PrintToolStripMenuItem.ToolTipText = "Print"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.CheckOnClick = True
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton8.Image = CType(ComponentResourceManager.GetObject("ToolStripButton8.Image"), System.Drawing.Image)
        Me.ToolStripButton8.ImageTransparentColor = System.Drawing.Color.White
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButton8.Text = "Sync"
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(100, 23)
        Me.ToolStripTextBox1.Text = "Search"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(ComponentResourceManager.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButton4.Text = "Previous"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(ComponentResourceManager.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 20)
        Me.ToolStripButton5.Text = "Next"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToOrderColumns = True
        DataGridViewCellStyle14.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle14
        Me.DataGridView1.AutoGenerateColumns = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.LayerName, Me.IPName, Me.SourceNr, Me.SourceName, Me.Group, Me.Ld, Me.Le, Me.Ln, Me.Lde, Me.Lden, Me.D0, Me.ET_D, Me.ET_E, Me.ET_N, Me.SR, Me.KT_KI, Me.CmetDay, Me.CmetEvening, Me.CmetNight, Me.Dp, Me.DI, Me.Abar, Me.Adiv, Me.Aatm, Me.Agr, Me.Refl_D, Me.Refl, Me.LwDay, Me.LwEvening, Me.LwNight, Me.ShpUID, Me.UID, Me.STATUS})
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView1.DataSource = Me.ErgebnisseBindingSource
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(1028, 380)
        Me.DataGridView1.TabIndex = 0
        '
        'ID
        '
        Me.ID.DataPropertyName = "ID"
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        '
        'LayerName
        '
        Me.LayerName.DataPropertyName = "LayerName"
        Me.LayerName.HeaderText = "LayerName"
        Me.LayerName.Name = "LayerName"
        '
        'IPName
        '
        Me.IPName.DataPropertyName = "IPName"
        Me.IPName.HeaderText = "IPName"
        Me.IPName.Name = "IPName"
        '
        'SourceNr
        '
        Me.SourceNr.DataPropertyName = "ID"
        Me.SourceNr.HeaderText = "Nr"
        Me.SourceNr.Name = "SourceNr"
        '
        'SourceName
        '
        Me.SourceName.DataPropertyName = "SourceName"
        Me.SourceName.HeaderText = "SourceName"
        Me.SourceName.Name = "SourceName"
        '
        'Group
        '
        Me.Group.DataPropertyName = "Group"
        Me.Group.HeaderText = "Group"
        Me.Group.Name = "Group"
        '
        'Ld
        '
        Me.Ld.DataPropertyName = "Ld"
        DataGridViewCellStyle1.Format = "N1"
        DataGridViewCellStyle1.NullValue = Nothing
        Me.Ld.DefaultCellStyle = DataGridViewCellStyle1
        Me.Ld.HeaderText = "Ld"
        Me.Ld.Name = "Ld"
        '
        'Le
        '
        Me.Le.DataPropertyName = "Le"
        DataGridViewCellStyle30.Format = "N1"
        DataGridViewCellStyle30.NullValue = Nothing
        Me.Le.DefaultCellStyle = DataGridViewCellStyle30
        Me.Le.HeaderText = "Le"
        Me.Le.Name = "Le"
        '
        'Ln
        '
        Me.Ln.DataPropertyName = "Ln"
        DataGridViewCellStyle31.Format = "N1"
        DataGridViewCellStyle31.NullValue = Nothing
        Me.Ln.DefaultCellStyle = DataGridViewCellStyle31
        Me.Ln.HeaderText = "Ln"
        Me.Ln.Name = "Ln"
        '
        'Lde
        '
        Me.Lde.DataPropertyName = "Lde"
        DataGridViewCellStyle32.Format = "N1"
        DataGridViewCellStyle32.NullValue = Nothing
        Me.Lde.DefaultCellStyle = DataGridViewCellStyle32
        Me.Lde.HeaderText = "Lde"
        Me.Lde.Name = "Lde"
        '
        'Lden
        '
        Me.Lden.DataPropertyName = "Lden"
        DataGridViewCellStyle33.Format = "N1"
        DataGridViewCellStyle33.NullValue = Nothing
        Me.Lden.DefaultCellStyle = DataGridViewCellStyle33
        Me.Lden.HeaderText = "Lden"
        Me.Lden.Name = "Lden"
        '
        'D0
        '
        Me.D0.DataPropertyName = "D0"
        DataGridViewCellStyle34.Format = "N1"
        DataGridViewCellStyle34.NullValue = Nothing
        Me.D0.DefaultCellStyle = DataGridViewCellStyle34
        Me.D0.HeaderText = "D0"
        Me.D0.Name = "D0"
        '
        'ET_D
        '
        Me.ET_D.DataPropertyName = "ET_D"
        DataGridViewCellStyle35.Format = "N1"
        DataGridViewCellStyle35.NullValue = Nothing
        Me.ET_D.DefaultCellStyle = DataGridViewCellStyle35
        Me.ET_D.HeaderText = "ET_D"
        Me.ET_D.Name = "ET_D"
        '
        'ET_E
        '
        Me.ET_E.DataPropertyName = "ET_E"
        DataGridViewCellStyle36.Format = "N1"
        DataGridViewCellStyle36.NullValue = Nothing
        Me.ET_E.DefaultCellStyle = DataGridViewCellStyle36
        Me.ET_E.HeaderText = "ET_E"
        Me.ET_E.Name = "ET_E"
        '
        'ET_N
        '
        Me.ET_N.DataPropertyName = "ET_N"
        DataGridViewCellStyle2.Format = "N1"
        DataGridViewCellStyle2.NullValue = Nothing
        Me.ET_N.DefaultCellStyle = DataGridViewCellStyle2
        Me.ET_N.HeaderText = "ET_N"
        Me.ET_N.Name = "ET_N"
        '
        'SR
        '
        Me.SR.DataPropertyName = "SR"
        Me.SR.HeaderText = "SR"
        Me.SR.Name = "SR"
        '
        'KT_KI
        '
        Me.KT_KI.DataPropertyName = "KT_KI"
        Me.KT_KI.HeaderText = "KT_KI"
        Me.KT_KI.Name = "KT_KI"
        '
        'CmetDay
        '
        Me.CmetDay.DataPropertyName = "CmetDay"
        DataGridViewCellStyle3.Format = "N1"
        DataGridViewCellStyle3.NullValue = Nothing
        Me.CmetDay.DefaultCellStyle = DataGridViewCellStyle3
        Me.CmetDay.HeaderText = "CmetDay"
        Me.CmetDay.Name = "CmetDay"
        '
        'CmetEvening
        '
        Me.CmetEvening.DataPropertyName = "CmetEvening"
        DataGridViewCellStyle4.Format = "N1"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.CmetEvening.DefaultCellStyle = DataGridViewCellStyle4
        Me.CmetEvening.HeaderText = "CmetEvening"
        Me.CmetEvening.Name = "CmetEvening"
        '
        'CmetNight
        '
        Me.CmetNight.DataPropertyName = "CmetNight"
        DataGridViewCellStyle5.Format = "N1"
        DataGridViewCellStyle5.NullValue = Nothing
        Me.CmetNight.DefaultCellStyle = DataGridViewCellStyle5
        Me.CmetNight.HeaderText = "CmetNight"
        Me.CmetNight.Name = "CmetNight"
        '
        'Dp
        '
        Me.Dp.DataPropertyName = "dp"
        DataGridViewCellStyle6.Format = "N1"
        DataGridViewCellStyle6.NullValue = Nothing
        Me.Dp.DefaultCellStyle = DataGridViewCellStyle6
        Me.Dp.HeaderText = "dp"
        Me.Dp.Name = "Dp"
        '
        'DI
        '
        Me.DI.DataPropertyName = "DI"
        DataGridViewCellStyle7.Format = "N1"
        DataGridViewCellStyle7.NullValue = Nothing
        Me.DI.DefaultCellStyle = DataGridViewCellStyle7
        Me.DI.HeaderText = "DI"
        Me.DI.Name = "DI"
        '
        'Abar
        '
        Me.Abar.DataPropertyName = "Abar"
        DataGridViewCellStyle8.Format = "N1"
        DataGridViewCellStyle8.NullValue = Nothing
        Me.Abar.DefaultCellStyle = DataGridViewCellStyle8
        Me.Abar.HeaderText = "Abar"
        Me.Abar.Name = "Abar"
        '
        'Adiv
        '
        Me.Adiv.DataPropertyName = "Adiv"
        DataGridViewCellStyle9.Format = "N1"
        DataGridViewCellStyle9.NullValue = Nothing
        Me.Adiv.DefaultCellStyle = DataGridViewCellStyle9
        Me.Adiv.HeaderText = "Adiv"
        Me.Adiv.Name = "Adiv"
        '
        'Aatm
        '
        Me.Aatm.DataPropertyName = "Aatm"
        DataGridViewCellStyle10.Format = "N1"
        DataGridViewCellStyle10.NullValue = Nothing
        Me.Aatm.DefaultCellStyle = DataGridViewCellStyle10
        Me.Aatm.HeaderText = "Aatm"
        Me.Aatm.Name = "Aatm"
        '
        'Agr
        '
        Me.Agr.DataPropertyName = "Agr"
        DataGridViewCellStyle11.Format = "N1"
        DataGridViewCellStyle11.NullValue = Nothing
        Me.Agr.DefaultCellStyle = DataGridViewCellStyle11
        Me.Agr.HeaderText = "Agr"
        Me.Agr.Name = "Agr"
        '
        'Refl_D
        '
        Me.Refl_D.DataPropertyName = "Refl_D"
        DataGridViewCellStyle12.Format = "N1"
        DataGridViewCellStyle12.NullValue = " "
        Me.Refl_D.DefaultCellStyle = DataGridViewCellStyle12
        Me.Refl_D.HeaderText = "Refl_D"
        Me.Refl_D.Name = "Refl_D"
        '
        'Refl
        '
        Me.Refl.DataPropertyName = "Refl"
        DataGridViewCellStyle13.Format = "N1"
        DataGridViewCellStyle13.NullValue = "-"
        Me.Refl.DefaultCellStyle = DataGridViewCellStyle13
        Me.Refl.HeaderText = "Refl"
        Me.Refl.Name = "Refl"
        '
        'LwDay
        '
        Me.LwDay.DataPropertyName = "LwDay"
        DataGridViewCellStyle15.Format = "N1"
        DataGridViewCellStyle15.NullValue = Nothing
        Me.LwDay.DefaultCellStyle = DataGridViewCellStyle15
        Me.LwDay.HeaderText = "LwDay"
        Me.LwDay.Name = "LwDay"
        '
        'LwEvening
        '
        Me.LwEvening.DataPropertyName = "LwEvening"
        DataGridViewCellStyle16.Format = "N1"
        DataGridViewCellStyle16.NullValue = Nothing
        Me.LwEvening.DefaultCellStyle = DataGridViewCellStyle16
        Me.LwEvening.HeaderText = "LwEvening"
        Me.LwEvening.Name = "LwEvening"
        '
        'LwNight
        '
        Me.LwNight.DataPropertyName = "LwNight"
        DataGridViewCellStyle17.Format = "N1"
        DataGridViewCellStyle17.NullValue = Nothing
        Me.LwNight.DefaultCellStyle = DataGridViewCellStyle17
        Me.LwNight.HeaderText = "LwNight"
        Me.LwNight.Name = "LwNight"
        '
        'ShpUID
        '
        Me.ShpUID.DataPropertyName = "ShpUID"
        Me.ShpUID.HeaderText = "ShpUID"
        Me.ShpUID.Name = "ShpUID"
        '
        'UID
        '
        Me.UID.DataPropertyName = "UID"
        Me.UID.HeaderText = "UID"
        Me.UID.Name = "UID"
        '
        'STATUS
        '
        Me.STATUS.DataPropertyName = "STATUS"
        Me.STATUS.HeaderText = "STATUS"
        Me.STATUS.Name = "STATUS"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetSoundReductionToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(194, 26)
        '
        'SetSoundReductionToolStripMenuItem
        '
        Me.SetSoundReductionToolStripMenuItem.Name = "SetSoundReductionToolStripMenuItem"
        Me.SetSoundReductionToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.SetSoundReductionToolStripMenuItem.Text = "Set Sound Reduction..."
        '
        'ErgebnisseBindingSource
        '
        Me.ErgebnisseBindingSource.DataMember = "Ergebnisse"
        Me.ErgebnisseBindingSource.DataSource = Me.DataSet2
        '
        'DataSet2
        '
        Me.DataSet2.DataSetName = "DataSet2"
        Me.DataSet2.Locale = New System.Globalization.CultureInfo("de-DE")
        Me.DataSet2.SchemaSerializationMode = System.Data.SchemaSerializationMode.IncludeSchema
        '
        'RBtn_Filter3
        '
        Me.RBtn_Filter3.AutoSize = True
        Me.RBtn_Filter3.Location = New System.Drawing.Point(6, 91)
        Me.RBtn_Filter3.Name = "RBtn_Filter3"
        Me.RBtn_Filter3.Size = New System.Drawing.Size(14, 13)
        Me.RBtn_Filter3.TabIndex = 29
        Me.RBtn_Filter3.TabStop = True
        Me.RBtn_Filter3.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(89, 91)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(83, 13)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "laudest Sources"
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(26, 89)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(57, 20)
        Me.NumericUpDown1.TabIndex = 31
        Me.NumericUpDown1.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(181, 91)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(45, 17)
        Me.CheckBox4.TabIndex = 32
        Me.CheckBox4.Text = "Day"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'EP_Ergebnisse
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1028, 550)
        Me.Controls.Add(Me.SplitContainer1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "EP_Ergebnisse"
        Me.Text = "EP_Ergebnisse"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.ErgebnisseBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataSet2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents LayerNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IPNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceNameDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataSet2 As Rechenkern.DataSet2
    Friend WithEvents DoDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ErgebnisseBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents CmbIP As System.Windows.Forms.ComboBox
    Friend WithEvents CmbLayer As System.Windows.Forms.ComboBox
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CmbSort As System.Windows.Forms.ComboBox
    Friend WithEvents ascending As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AtmDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RBtn_Filter2 As System.Windows.Forms.RadioButton
    Friend WithEvents RBtn_Filter1 As System.Windows.Forms.RadioButton
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents CmbGroup As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents LoadResultsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SetSoundReductionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LayerName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IPName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceNr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SourceName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Group As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ld As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Le As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ln As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Lde As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Lden As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents D0 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ET_D As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ET_E As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ET_N As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SR As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents KT_KI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CmetDay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CmetEvening As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CmetNight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Dp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DI As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Abar As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Adiv As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Aatm As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Agr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Refl_D As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Refl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LwDay As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LwEvening As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LwNight As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ShpUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents UID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents STATUS As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBox4 As System.Windows.Forms.CheckBox
    Friend WithEvents NumericUpDown1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RBtn_Filter3 As System.Windows.Forms.RadioButton
End Class
