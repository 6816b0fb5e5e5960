Partial Class Setup
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.NumericUpDown3 = New System.Windows.Forms.NumericUpDown()
        Me.CmbRailroad = New System.Windows.Forms.ComboBox()
        Me.CmbIndustry = New System.Windows.Forms.ComboBox()
        Me.CmbRoad = New System.Windows.Forms.ComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Minderung = New System.Windows.Forms.CheckBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.NumericUpDown4 = New System.Windows.Forms.NumericUpDown()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Agr_Aatm_Cmet_0 = New System.Windows.Forms.CheckBox()
        Me.OffsetY = New System.Windows.Forms.NumericUpDown()
        Me.OffsetX = New System.Windows.Forms.NumericUpDown()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Chk_GL10Flag = New System.Windows.Forms.CheckBox()
        Me.Interpolation_to = New System.Windows.Forms.NumericUpDown()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Interpolation_from = New System.Windows.Forms.NumericUpDown()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Radius = New System.Windows.Forms.NumericUpDown()
        Me.DefaultG = New System.Windows.Forms.NumericUpDown()
        Me.DbTolerance = New System.Windows.Forms.NumericUpDown()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.LminP = New System.Windows.Forms.NumericUpDown()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.RefRadius = New System.Windows.Forms.NumericUpDown()
        Me.Temperatur = New System.Windows.Forms.NumericUpDown()
        Me.Humidity = New System.Windows.Forms.NumericUpDown()
        Me.NumericUpDown1 = New System.Windows.Forms.NumericUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Comments = New System.Windows.Forms.TextBox()
        Me.ProjDate = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ProjektName = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.cmbView = New System.Windows.Forms.ComboBox()
        Me.GridWidth = New System.Windows.Forms.NumericUpDown()
        Me.GridH = New System.Windows.Forms.NumericUpDown()
        Me.YMax = New System.Windows.Forms.TextBox()
        Me.YMin = New System.Windows.Forms.TextBox()
        Me.XMin = New System.Windows.Forms.TextBox()
        Me.XMax = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.VGrid_Palette = New System.Windows.Forms.ComboBox()
        Me.NumericUpDown2 = New System.Windows.Forms.NumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.UseTiles = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TBoxInfo = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.AnzKachelnV = New System.Windows.Forms.NumericUpDown()
        Me.AnzKachelnH = New System.Windows.Forms.NumericUpDown()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.WindStatistic = New System.Windows.Forms.DataGridView()
        Me.UseDayFactors = New System.Windows.Forms.CheckBox()
        Me.C0_Konst_Val_N = New System.Windows.Forms.NumericUpDown()
        Me.C0_Konst_Val_E = New System.Windows.Forms.NumericUpDown()
        Me.C0_Konst_Val = New System.Windows.Forms.NumericUpDown()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.BtnCalcC0 = New System.Windows.Forms.Button()
        Me.RBtnDirekt = New System.Windows.Forms.RadioButton()
        Me.RBtnWindStatistik = New System.Windows.Forms.RadioButton()
        Me.RBtnKonstant = New System.Windows.Forms.RadioButton()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.C0Grid = New System.Windows.Forms.DataGridView()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.UseCustomReferenceTimes = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.TimePenalty_N = New System.Windows.Forms.NumericUpDown()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TimePenalty_E = New System.Windows.Forms.NumericUpDown()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TimePenalty_D = New System.Windows.Forms.NumericUpDown()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Time_TALaerm_N = New System.Windows.Forms.NumericUpDown()
        Me.Time_TALaerm_RZ = New System.Windows.Forms.NumericUpDown()
        Me.Time_TALaerm_D = New System.Windows.Forms.NumericUpDown()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.Runden_Aktiv = New System.Windows.Forms.CheckBox()
        Me.BalkenBreite = New System.Windows.Forms.NumericUpDown()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.AdditionGebLK = New System.Windows.Forms.NumericUpDown()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.RundenAb = New System.Windows.Forms.NumericUpDown()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.GebLK_Palette = New System.Windows.Forms.ComboBox()
        Me.Stockwerke = New System.Windows.Forms.CheckBox()
        Me.Ein_IP_Fassade = New System.Windows.Forms.CheckBox()
        Me.Distance = New System.Windows.Forms.NumericUpDown()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Delta_l = New System.Windows.Forms.NumericUpDown()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.minL = New System.Windows.Forms.NumericUpDown()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.hOG = New System.Windows.Forms.NumericUpDown()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.hEG = New System.Windows.Forms.NumericUpDown()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.UseTerrain = New System.Windows.Forms.CheckBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.BasicH = New System.Windows.Forms.NumericUpDown()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TabPage8 = New System.Windows.Forms.TabPage()
        Me.AlternativPicturePath = New System.Windows.Forms.TextBox()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Interpolation_to, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Interpolation_from, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Radius, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DefaultG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DbTolerance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LminP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RefRadius, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Temperatur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Humidity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.GridWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.AnzKachelnV, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AnzKachelnH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.WindStatistic, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C0_Konst_Val_N, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C0_Konst_Val_E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C0_Konst_Val, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.C0Grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimePenalty_N, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimePenalty_E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TimePenalty_D, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Time_TALaerm_N, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Time_TALaerm_RZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Time_TALaerm_D, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.BalkenBreite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.AdditionGebLK, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RundenAb, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Distance, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Delta_l, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.minL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hOG, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.hEG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage7.SuspendLayout()
        CType(Me.BasicH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage8.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage8)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(631, 484)
        Me.TabControl1.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.Transparent
        Me.TabPage1.Controls.Add(Me.GroupBox5)
        Me.TabPage1.Controls.Add(Me.Minderung)
        Me.TabPage1.Controls.Add(Me.Panel4)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.Comments)
        Me.TabPage1.Controls.Add(Me.ProjDate)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.ProjektName)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(623, 458)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General Setup"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label51)
        Me.GroupBox5.Controls.Add(Me.NumericUpDown3)
        Me.GroupBox5.Controls.Add(Me.CmbRailroad)
        Me.GroupBox5.Controls.Add(Me.CmbIndustry)
        Me.GroupBox5.Controls.Add(Me.CmbRoad)
        Me.GroupBox5.Controls.Add(Me.Label20)
        Me.GroupBox5.Controls.Add(Me.Label21)
        Me.GroupBox5.Controls.Add(Me.Label22)
        Me.GroupBox5.Location = New System.Drawing.Point(13, 169)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(602, 110)
        Me.GroupBox5.TabIndex = 9
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Guidlines"
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Location = New System.Drawing.Point(212, 77)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(125, 13)
        Me.Label51.TabIndex = 34
        Me.Label51.Text = "Max. Order of Reflection:"
        '
        'NumericUpDown3
        '
        Me.NumericUpDown3.Location = New System.Drawing.Point(343, 74)
        Me.NumericUpDown3.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.NumericUpDown3.Name = "NumericUpDown3"
        Me.NumericUpDown3.Size = New System.Drawing.Size(54, 20)
        Me.NumericUpDown3.TabIndex = 8
        Me.NumericUpDown3.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'CmbRailroad
        '
        Me.CmbRailroad.FormattingEnabled = True
        Me.CmbRailroad.Location = New System.Drawing.Point(62, 74)
        Me.CmbRailroad.Name = "CmbRailroad"
        Me.CmbRailroad.Size = New System.Drawing.Size(144, 21)
        Me.CmbRailroad.TabIndex = 7
        '
        'CmbIndustry
        '
        Me.CmbIndustry.FormattingEnabled = True
        Me.CmbIndustry.Location = New System.Drawing.Point(62, 19)
        Me.CmbIndustry.Name = "CmbIndustry"
        Me.CmbIndustry.Size = New System.Drawing.Size(144, 21)
        Me.CmbIndustry.TabIndex = 5
        '
        'CmbRoad
        '
        Me.CmbRoad.FormattingEnabled = True
        Me.CmbRoad.Location = New System.Drawing.Point(62, 47)
        Me.CmbRoad.Name = "CmbRoad"
        Me.CmbRoad.Size = New System.Drawing.Size(144, 21)
        Me.CmbRoad.TabIndex = 6
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(9, 22)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(47, 13)
        Me.Label20.TabIndex = 1
        Me.Label20.Text = "Industry:"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(9, 50)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(36, 13)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "Road:"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(9, 77)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(49, 13)
        Me.Label22.TabIndex = 3
        Me.Label22.Text = "Railroad:"
        '
        'Minderung
        '
        Me.Minderung.AutoSize = True
        Me.Minderung.Location = New System.Drawing.Point(27, 151)
        Me.Minderung.Name = "Minderung"
        Me.Minderung.Size = New System.Drawing.Size(174, 17)
        Me.Minderung.TabIndex = 4
        Me.Minderung.Text = "Calculate with Noise Reduction"
        Me.Minderung.UseVisualStyleBackColor = True
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.NumericUpDown4)
        Me.Panel4.Controls.Add(Me.Label52)
        Me.Panel4.Controls.Add(Me.Agr_Aatm_Cmet_0)
        Me.Panel4.Controls.Add(Me.OffsetY)
        Me.Panel4.Controls.Add(Me.OffsetX)
        Me.Panel4.Controls.Add(Me.Label38)
        Me.Panel4.Controls.Add(Me.Label19)
        Me.Panel4.Controls.Add(Me.Chk_GL10Flag)
        Me.Panel4.Controls.Add(Me.Interpolation_to)
        Me.Panel4.Controls.Add(Me.Label45)
        Me.Panel4.Controls.Add(Me.Interpolation_from)
        Me.Panel4.Controls.Add(Me.Label44)
        Me.Panel4.Controls.Add(Me.Radius)
        Me.Panel4.Controls.Add(Me.DefaultG)
        Me.Panel4.Controls.Add(Me.DbTolerance)
        Me.Panel4.Controls.Add(Me.Label43)
        Me.Panel4.Controls.Add(Me.Label42)
        Me.Panel4.Controls.Add(Me.LminP)
        Me.Panel4.Controls.Add(Me.Label41)
        Me.Panel4.Controls.Add(Me.RefRadius)
        Me.Panel4.Controls.Add(Me.Temperatur)
        Me.Panel4.Controls.Add(Me.Humidity)
        Me.Panel4.Controls.Add(Me.NumericUpDown1)
        Me.Panel4.Controls.Add(Me.Label24)
        Me.Panel4.Controls.Add(Me.Label23)
        Me.Panel4.Controls.Add(Me.Label17)
        Me.Panel4.Controls.Add(Me.Label16)
        Me.Panel4.Controls.Add(Me.Label10)
        Me.Panel4.Location = New System.Drawing.Point(13, 285)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(604, 167)
        Me.Panel4.TabIndex = 7
        '
        'NumericUpDown4
        '
        Me.NumericUpDown4.Location = New System.Drawing.Point(178, 84)
        Me.NumericUpDown4.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumericUpDown4.Name = "NumericUpDown4"
        Me.NumericUpDown4.Size = New System.Drawing.Size(53, 20)
        Me.NumericUpDown4.TabIndex = 12
        Me.NumericUpDown4.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'Label52
        '
        Me.Label52.AutoSize = True
        Me.Label52.Location = New System.Drawing.Point(11, 86)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(138, 13)
        Me.Label52.TabIndex = 34
        Me.Label52.Text = "Latteral diffraction up to (m):"
        '
        'Agr_Aatm_Cmet_0
        '
        Me.Agr_Aatm_Cmet_0.AutoSize = True
        Me.Agr_Aatm_Cmet_0.BackColor = System.Drawing.Color.Red
        Me.Agr_Aatm_Cmet_0.ForeColor = System.Drawing.Color.White
        Me.Agr_Aatm_Cmet_0.Location = New System.Drawing.Point(386, 108)
        Me.Agr_Aatm_Cmet_0.Name = "Agr_Aatm_Cmet_0"
        Me.Agr_Aatm_Cmet_0.Size = New System.Drawing.Size(138, 17)
        Me.Agr_Aatm_Cmet_0.TabIndex = 21
        Me.Agr_Aatm_Cmet_0.Text = "Agr=0, Aatm=0, Cmet=0"
        Me.Agr_Aatm_Cmet_0.UseVisualStyleBackColor = False
        '
        'OffsetY
        '
        Me.OffsetY.DecimalPlaces = 2
        Me.OffsetY.Location = New System.Drawing.Point(442, 139)
        Me.OffsetY.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.OffsetY.Minimum = New Decimal(New Integer() {99999999, 0, 0, -2147483648})
        Me.OffsetY.Name = "OffsetY"
        Me.OffsetY.Size = New System.Drawing.Size(74, 20)
        Me.OffsetY.TabIndex = 23
        '
        'OffsetX
        '
        Me.OffsetX.DecimalPlaces = 2
        Me.OffsetX.Location = New System.Drawing.Point(308, 139)
        Me.OffsetX.Maximum = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.OffsetX.Minimum = New Decimal(New Integer() {99999999, 0, 0, -2147483648})
        Me.OffsetX.Name = "OffsetX"
        Me.OffsetX.Size = New System.Drawing.Size(74, 20)
        Me.OffsetX.TabIndex = 22
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(388, 141)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(48, 13)
        Me.Label38.TabIndex = 30
        Me.Label38.Text = "Offset Y:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(259, 141)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(48, 13)
        Me.Label19.TabIndex = 29
        Me.Label19.Text = "Offset X:"
        '
        'Chk_GL10Flag
        '
        Me.Chk_GL10Flag.AutoSize = True
        Me.Chk_GL10Flag.BackColor = System.Drawing.Color.Red
        Me.Chk_GL10Flag.ForeColor = System.Drawing.Color.White
        Me.Chk_GL10Flag.Location = New System.Drawing.Point(262, 108)
        Me.Chk_GL10Flag.Name = "Chk_GL10Flag"
        Me.Chk_GL10Flag.Size = New System.Drawing.Size(120, 17)
        Me.Chk_GL10Flag.TabIndex = 20
        Me.Chk_GL10Flag.Text = "Agr ISO 9613-2 (10)"
        Me.Chk_GL10Flag.UseVisualStyleBackColor = False
        '
        'Interpolation_to
        '
        Me.Interpolation_to.DecimalPlaces = 1
        Me.Interpolation_to.Location = New System.Drawing.Point(468, 84)
        Me.Interpolation_to.Name = "Interpolation_to"
        Me.Interpolation_to.Size = New System.Drawing.Size(54, 20)
        Me.Interpolation_to.TabIndex = 19
        Me.Interpolation_to.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(446, 86)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(16, 13)
        Me.Label45.TabIndex = 26
        Me.Label45.Text = "to"
        '
        'Interpolation_from
        '
        Me.Interpolation_from.DecimalPlaces = 1
        Me.Interpolation_from.Location = New System.Drawing.Point(386, 84)
        Me.Interpolation_from.Name = "Interpolation_from"
        Me.Interpolation_from.Size = New System.Drawing.Size(54, 20)
        Me.Interpolation_from.TabIndex = 18
        Me.Interpolation_from.Value = New Decimal(New Integer() {5, 0, 0, 65536})
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(259, 86)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(108, 13)
        Me.Label44.TabIndex = 24
        Me.Label44.Text = "Interpolation (m) from:"
        '
        'Radius
        '
        Me.Radius.Location = New System.Drawing.Point(178, 7)
        Me.Radius.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Radius.Name = "Radius"
        Me.Radius.Size = New System.Drawing.Size(53, 20)
        Me.Radius.TabIndex = 9
        Me.Radius.Value = New Decimal(New Integer() {600, 0, 0, 0})
        '
        'DefaultG
        '
        Me.DefaultG.DecimalPlaces = 1
        Me.DefaultG.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.DefaultG.Location = New System.Drawing.Point(386, 7)
        Me.DefaultG.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.DefaultG.Name = "DefaultG"
        Me.DefaultG.Size = New System.Drawing.Size(54, 20)
        Me.DefaultG.TabIndex = 15
        '
        'DbTolerance
        '
        Me.DbTolerance.DecimalPlaces = 1
        Me.DbTolerance.Location = New System.Drawing.Point(177, 136)
        Me.DbTolerance.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.DbTolerance.Name = "DbTolerance"
        Me.DbTolerance.Size = New System.Drawing.Size(54, 20)
        Me.DbTolerance.TabIndex = 14
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(259, 9)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(121, 13)
        Me.Label43.TabIndex = 20
        Me.Label43.Text = "Def. Ground Absorption:"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(11, 138)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(77, 13)
        Me.Label42.TabIndex = 19
        Me.Label42.Text = "Max Error (dB):"
        '
        'LminP
        '
        Me.LminP.DecimalPlaces = 1
        Me.LminP.Location = New System.Drawing.Point(177, 110)
        Me.LminP.Name = "LminP"
        Me.LminP.Size = New System.Drawing.Size(54, 20)
        Me.LminP.TabIndex = 13
        Me.LminP.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(11, 112)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(131, 13)
        Me.Label41.TabIndex = 17
        Me.Label41.Text = "Min Length of Section (%):"
        '
        'RefRadius
        '
        Me.RefRadius.Location = New System.Drawing.Point(177, 58)
        Me.RefRadius.Maximum = New Decimal(New Integer() {5000, 0, 0, 0})
        Me.RefRadius.Name = "RefRadius"
        Me.RefRadius.Size = New System.Drawing.Size(54, 20)
        Me.RefRadius.TabIndex = 11
        Me.RefRadius.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'Temperatur
        '
        Me.Temperatur.Location = New System.Drawing.Point(386, 32)
        Me.Temperatur.Name = "Temperatur"
        Me.Temperatur.Size = New System.Drawing.Size(54, 20)
        Me.Temperatur.TabIndex = 16
        '
        'Humidity
        '
        Me.Humidity.Location = New System.Drawing.Point(386, 58)
        Me.Humidity.Name = "Humidity"
        Me.Humidity.Size = New System.Drawing.Size(54, 20)
        Me.Humidity.TabIndex = 17
        '
        'NumericUpDown1
        '
        Me.NumericUpDown1.Location = New System.Drawing.Point(177, 32)
        Me.NumericUpDown1.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.NumericUpDown1.Name = "NumericUpDown1"
        Me.NumericUpDown1.Size = New System.Drawing.Size(54, 20)
        Me.NumericUpDown1.TabIndex = 10
        Me.NumericUpDown1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(11, 60)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(160, 13)
        Me.Label24.TabIndex = 10
        Me.Label24.Text = "Search Radius of Reflection (m):"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(11, 34)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(125, 13)
        Me.Label23.TabIndex = 8
        Me.Label23.Text = "Max. Order of Reflection:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(259, 60)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(67, 13)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "Humidity (%):"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(259, 34)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(90, 13)
        Me.Label16.TabIndex = 4
        Me.Label16.Text = "Temperature (°C):"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(11, 9)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(57, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Radius (m)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 56)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(59, 13)
        Me.Label9.TabIndex = 5
        Me.Label9.Text = "Comments:"
        '
        'Comments
        '
        Me.Comments.Location = New System.Drawing.Point(88, 53)
        Me.Comments.Multiline = True
        Me.Comments.Name = "Comments"
        Me.Comments.Size = New System.Drawing.Size(527, 92)
        Me.Comments.TabIndex = 3
        '
        'ProjDate
        '
        Me.ProjDate.Location = New System.Drawing.Point(88, 27)
        Me.ProjDate.Name = "ProjDate"
        Me.ProjDate.Size = New System.Drawing.Size(87, 20)
        Me.ProjDate.TabIndex = 2
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 30)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(33, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Date:"
        '
        'ProjektName
        '
        Me.ProjektName.Enabled = False
        Me.ProjektName.Location = New System.Drawing.Point(88, 3)
        Me.ProjektName.Name = "ProjektName"
        Me.ProjektName.Size = New System.Drawing.Size(527, 20)
        Me.ProjektName.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 6)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(74, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Project-Name:"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.Transparent
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(623, 458)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Grid Calculation"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label49)
        Me.GroupBox4.Controls.Add(Me.cmbView)
        Me.GroupBox4.Controls.Add(Me.GridWidth)
        Me.GroupBox4.Controls.Add(Me.GridH)
        Me.GroupBox4.Controls.Add(Me.YMax)
        Me.GroupBox4.Controls.Add(Me.YMin)
        Me.GroupBox4.Controls.Add(Me.XMin)
        Me.GroupBox4.Controls.Add(Me.XMax)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.Label2)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(607, 109)
        Me.GroupBox4.TabIndex = 16
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Grid Settings"
        '
        'Label49
        '
        Me.Label49.AutoSize = True
        Me.Label49.Location = New System.Drawing.Point(292, 61)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(122, 13)
        Me.Label49.TabIndex = 30
        Me.Label49.Text = "Select Extent from View:"
        '
        'cmbView
        '
        Me.cmbView.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbView.FormattingEnabled = True
        Me.cmbView.Location = New System.Drawing.Point(295, 77)
        Me.cmbView.Name = "cmbView"
        Me.cmbView.Size = New System.Drawing.Size(261, 21)
        Me.cmbView.TabIndex = 36
        '
        'GridWidth
        '
        Me.GridWidth.DecimalPlaces = 2
        Me.GridWidth.Location = New System.Drawing.Point(9, 78)
        Me.GridWidth.Name = "GridWidth"
        Me.GridWidth.Size = New System.Drawing.Size(64, 20)
        Me.GridWidth.TabIndex = 31
        '
        'GridH
        '
        Me.GridH.DecimalPlaces = 2
        Me.GridH.Location = New System.Drawing.Point(9, 33)
        Me.GridH.Maximum = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.GridH.Name = "GridH"
        Me.GridH.Size = New System.Drawing.Size(64, 20)
        Me.GridH.TabIndex = 30
        '
        'YMax
        '
        Me.YMax.Location = New System.Drawing.Point(190, 78)
        Me.YMax.Name = "YMax"
        Me.YMax.Size = New System.Drawing.Size(80, 20)
        Me.YMax.TabIndex = 35
        '
        'YMin
        '
        Me.YMin.Location = New System.Drawing.Point(190, 32)
        Me.YMin.Name = "YMin"
        Me.YMin.Size = New System.Drawing.Size(80, 20)
        Me.YMin.TabIndex = 33
        '
        'XMin
        '
        Me.XMin.Location = New System.Drawing.Point(86, 32)
        Me.XMin.Name = "XMin"
        Me.XMin.Size = New System.Drawing.Size(80, 20)
        Me.XMin.TabIndex = 32
        '
        'XMax
        '
        Me.XMax.Location = New System.Drawing.Point(86, 78)
        Me.XMax.Name = "XMax"
        Me.XMax.Size = New System.Drawing.Size(80, 20)
        Me.XMax.TabIndex = 34
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(187, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(42, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Y-Max"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(187, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(39, 13)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Y-Min"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(83, 62)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(42, 13)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "X-Max"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(83, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(39, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "X-Min"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(50, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Cellsize"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "Grid-h"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.PictureBox4)
        Me.GroupBox3.Controls.Add(Me.VGrid_Palette)
        Me.GroupBox3.Controls.Add(Me.NumericUpDown2)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 145)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(607, 307)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Vertical Grid Settings"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(112, 34)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(83, 13)
        Me.Label18.TabIndex = 15
        Me.Label18.Text = "Color Pallete "
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(201, 58)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(150, 243)
        Me.PictureBox4.TabIndex = 15
        Me.PictureBox4.TabStop = False
        '
        'VGrid_Palette
        '
        Me.VGrid_Palette.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.VGrid_Palette.FormattingEnabled = True
        Me.VGrid_Palette.Location = New System.Drawing.Point(201, 31)
        Me.VGrid_Palette.Name = "VGrid_Palette"
        Me.VGrid_Palette.Size = New System.Drawing.Size(134, 21)
        Me.VGrid_Palette.TabIndex = 38
        '
        'NumericUpDown2
        '
        Me.NumericUpDown2.Location = New System.Drawing.Point(9, 32)
        Me.NumericUpDown2.Name = "NumericUpDown2"
        Me.NumericUpDown2.Size = New System.Drawing.Size(64, 20)
        Me.NumericUpDown2.TabIndex = 37
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(6, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(50, 13)
        Me.Label14.TabIndex = 0
        Me.Label14.Text = "Cellsize"
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.Color.Transparent
        Me.TabPage5.Controls.Add(Me.UseTiles)
        Me.TabPage5.Controls.Add(Me.GroupBox1)
        Me.TabPage5.Controls.Add(Me.Label12)
        Me.TabPage5.Controls.Add(Me.Label11)
        Me.TabPage5.Controls.Add(Me.AnzKachelnV)
        Me.TabPage5.Controls.Add(Me.AnzKachelnH)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(623, 458)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Tiling"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'UseTiles
        '
        Me.UseTiles.AutoSize = True
        Me.UseTiles.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UseTiles.Location = New System.Drawing.Point(11, 14)
        Me.UseTiles.Name = "UseTiles"
        Me.UseTiles.Size = New System.Drawing.Size(79, 17)
        Me.UseTiles.TabIndex = 40
        Me.UseTiles.Text = "Use Tiles"
        Me.UseTiles.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TBoxInfo)
        Me.GroupBox1.Location = New System.Drawing.Point(190, 38)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(398, 70)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Info"
        '
        'TBoxInfo
        '
        Me.TBoxInfo.Location = New System.Drawing.Point(6, 19)
        Me.TBoxInfo.Multiline = True
        Me.TBoxInfo.Name = "TBoxInfo"
        Me.TBoxInfo.Size = New System.Drawing.Size(386, 45)
        Me.TBoxInfo.TabIndex = 0
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 75)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(82, 13)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "Number Vertical"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 49)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(94, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Number Horizontal"
        '
        'AnzKachelnV
        '
        Me.AnzKachelnV.Location = New System.Drawing.Point(108, 73)
        Me.AnzKachelnV.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.AnzKachelnV.Name = "AnzKachelnV"
        Me.AnzKachelnV.Size = New System.Drawing.Size(35, 20)
        Me.AnzKachelnV.TabIndex = 42
        Me.AnzKachelnV.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'AnzKachelnH
        '
        Me.AnzKachelnH.Location = New System.Drawing.Point(108, 47)
        Me.AnzKachelnH.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.AnzKachelnH.Name = "AnzKachelnH"
        Me.AnzKachelnH.Size = New System.Drawing.Size(35, 20)
        Me.AnzKachelnH.TabIndex = 41
        Me.AnzKachelnH.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.Transparent
        Me.TabPage3.Controls.Add(Me.WindStatistic)
        Me.TabPage3.Controls.Add(Me.UseDayFactors)
        Me.TabPage3.Controls.Add(Me.C0_Konst_Val_N)
        Me.TabPage3.Controls.Add(Me.C0_Konst_Val_E)
        Me.TabPage3.Controls.Add(Me.C0_Konst_Val)
        Me.TabPage3.Controls.Add(Me.PictureBox1)
        Me.TabPage3.Controls.Add(Me.BtnCalcC0)
        Me.TabPage3.Controls.Add(Me.RBtnDirekt)
        Me.TabPage3.Controls.Add(Me.RBtnWindStatistik)
        Me.TabPage3.Controls.Add(Me.RBtnKonstant)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.C0Grid)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(623, 458)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Meteorology"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'WindStatistic
        '
        Me.WindStatistic.AllowUserToAddRows = False
        Me.WindStatistic.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WindStatistic.Location = New System.Drawing.Point(0, 236)
        Me.WindStatistic.Name = "WindStatistic"
        Me.WindStatistic.ShowRowErrors = False
        Me.WindStatistic.Size = New System.Drawing.Size(441, 92)
        Me.WindStatistic.TabIndex = 9
        '
        'UseDayFactors
        '
        Me.UseDayFactors.AutoSize = True
        Me.UseDayFactors.Checked = True
        Me.UseDayFactors.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseDayFactors.Location = New System.Drawing.Point(166, 85)
        Me.UseDayFactors.Name = "UseDayFactors"
        Me.UseDayFactors.Size = New System.Drawing.Size(102, 17)
        Me.UseDayFactors.TabIndex = 55
        Me.UseDayFactors.Text = "Use Day Values"
        Me.UseDayFactors.UseVisualStyleBackColor = True
        '
        'C0_Konst_Val_N
        '
        Me.C0_Konst_Val_N.DecimalPlaces = 2
        Me.C0_Konst_Val_N.Location = New System.Drawing.Point(239, 21)
        Me.C0_Konst_Val_N.Name = "C0_Konst_Val_N"
        Me.C0_Konst_Val_N.Size = New System.Drawing.Size(47, 20)
        Me.C0_Konst_Val_N.TabIndex = 53
        '
        'C0_Konst_Val_E
        '
        Me.C0_Konst_Val_E.DecimalPlaces = 2
        Me.C0_Konst_Val_E.Location = New System.Drawing.Point(186, 21)
        Me.C0_Konst_Val_E.Name = "C0_Konst_Val_E"
        Me.C0_Konst_Val_E.Size = New System.Drawing.Size(47, 20)
        Me.C0_Konst_Val_E.TabIndex = 52
        '
        'C0_Konst_Val
        '
        Me.C0_Konst_Val.DecimalPlaces = 2
        Me.C0_Konst_Val.Location = New System.Drawing.Point(133, 21)
        Me.C0_Konst_Val.Name = "C0_Konst_Val"
        Me.C0_Konst_Val.Size = New System.Drawing.Size(47, 20)
        Me.C0_Konst_Val.TabIndex = 51
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(375, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(245, 245)
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'BtnCalcC0
        '
        Me.BtnCalcC0.Location = New System.Drawing.Point(274, 79)
        Me.BtnCalcC0.Name = "BtnCalcC0"
        Me.BtnCalcC0.Size = New System.Drawing.Size(63, 23)
        Me.BtnCalcC0.TabIndex = 10
        Me.BtnCalcC0.Text = "Calc C0"
        Me.BtnCalcC0.UseVisualStyleBackColor = True
        '
        'RBtnDirekt
        '
        Me.RBtnDirekt.AutoSize = True
        Me.RBtnDirekt.Location = New System.Drawing.Point(7, 83)
        Me.RBtnDirekt.Name = "RBtnDirekt"
        Me.RBtnDirekt.Size = New System.Drawing.Size(74, 17)
        Me.RBtnDirekt.TabIndex = 54
        Me.RBtnDirekt.Text = "C0 directly"
        Me.RBtnDirekt.UseVisualStyleBackColor = True
        '
        'RBtnWindStatistik
        '
        Me.RBtnWindStatistik.AutoSize = True
        Me.RBtnWindStatistik.Location = New System.Drawing.Point(7, 106)
        Me.RBtnWindStatistik.Name = "RBtnWindStatistik"
        Me.RBtnWindStatistik.Size = New System.Drawing.Size(129, 17)
        Me.RBtnWindStatistik.TabIndex = 56
        Me.RBtnWindStatistik.Text = "C0 from wind statistics"
        Me.RBtnWindStatistik.UseVisualStyleBackColor = True
        '
        'RBtnKonstant
        '
        Me.RBtnKonstant.AutoSize = True
        Me.RBtnKonstant.Location = New System.Drawing.Point(6, 24)
        Me.RBtnKonstant.Name = "RBtnKonstant"
        Me.RBtnKonstant.Size = New System.Drawing.Size(121, 17)
        Me.RBtnKonstant.TabIndex = 50
        Me.RBtnKonstant.Text = "C0 constant D/E/N:"
        Me.RBtnKonstant.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(8, 331)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(94, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "C0-factors D/E/N:"
        '
        'C0Grid
        '
        Me.C0Grid.AllowUserToAddRows = False
        Me.C0Grid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCellsExceptHeader
        Me.C0Grid.BackgroundColor = System.Drawing.SystemColors.Control
        Me.C0Grid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        Me.C0Grid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.C0Grid.Location = New System.Drawing.Point(3, 347)
        Me.C0Grid.Name = "C0Grid"
        Me.C0Grid.Size = New System.Drawing.Size(617, 108)
        Me.C0Grid.TabIndex = 1
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.Transparent
        Me.TabPage4.Controls.Add(Me.UseCustomReferenceTimes)
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Controls.Add(Me.GroupBox2)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(623, 458)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Ref. Time"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'UseCustomReferenceTimes
        '
        Me.UseCustomReferenceTimes.AutoSize = True
        Me.UseCustomReferenceTimes.Location = New System.Drawing.Point(14, 175)
        Me.UseCustomReferenceTimes.Name = "UseCustomReferenceTimes"
        Me.UseCustomReferenceTimes.Size = New System.Drawing.Size(102, 17)
        Me.UseCustomReferenceTimes.TabIndex = 63
        Me.UseCustomReferenceTimes.Text = "Reference Time"
        Me.UseCustomReferenceTimes.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.PictureBox2)
        Me.GroupBox6.Controls.Add(Me.Label25)
        Me.GroupBox6.Controls.Add(Me.TimePenalty_N)
        Me.GroupBox6.Controls.Add(Me.Label26)
        Me.GroupBox6.Controls.Add(Me.TimePenalty_E)
        Me.GroupBox6.Controls.Add(Me.Label27)
        Me.GroupBox6.Controls.Add(Me.TimePenalty_D)
        Me.GroupBox6.Controls.Add(Me.Label28)
        Me.GroupBox6.Controls.Add(Me.Label31)
        Me.GroupBox6.Controls.Add(Me.Label29)
        Me.GroupBox6.Controls.Add(Me.Label30)
        Me.GroupBox6.Location = New System.Drawing.Point(8, 179)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(487, 276)
        Me.GroupBox6.TabIndex = 16
        Me.GroupBox6.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Location = New System.Drawing.Point(6, 19)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(240, 240)
        Me.PictureBox2.TabIndex = 0
        Me.PictureBox2.TabStop = False
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(252, 19)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(108, 13)
        Me.Label25.TabIndex = 1
        Me.Label25.Text = "Daytime Penalty (dB):"
        '
        'TimePenalty_N
        '
        Me.TimePenalty_N.DecimalPlaces = 1
        Me.TimePenalty_N.Location = New System.Drawing.Point(422, 69)
        Me.TimePenalty_N.Name = "TimePenalty_N"
        Me.TimePenalty_N.Size = New System.Drawing.Size(55, 20)
        Me.TimePenalty_N.TabIndex = 66
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(252, 45)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(71, 13)
        Me.Label26.TabIndex = 2
        Me.Label26.Text = "Evening (dB):"
        '
        'TimePenalty_E
        '
        Me.TimePenalty_E.DecimalPlaces = 1
        Me.TimePenalty_E.Location = New System.Drawing.Point(422, 43)
        Me.TimePenalty_E.Name = "TimePenalty_E"
        Me.TimePenalty_E.Size = New System.Drawing.Size(55, 20)
        Me.TimePenalty_E.TabIndex = 65
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(252, 71)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(114, 13)
        Me.Label27.TabIndex = 3
        Me.Label27.Text = "Nighttime Penalty (dB):"
        '
        'TimePenalty_D
        '
        Me.TimePenalty_D.DecimalPlaces = 1
        Me.TimePenalty_D.Location = New System.Drawing.Point(422, 17)
        Me.TimePenalty_D.Name = "TimePenalty_D"
        Me.TimePenalty_D.Size = New System.Drawing.Size(55, 20)
        Me.TimePenalty_D.TabIndex = 64
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(252, 109)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(91, 13)
        Me.Label28.TabIndex = 7
        Me.Label28.Text = "Reference Times:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(252, 177)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(35, 13)
        Me.Label31.TabIndex = 10
        Me.Label31.Text = "Night:"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(252, 131)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(29, 13)
        Me.Label29.TabIndex = 8
        Me.Label29.Text = "Day:"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(252, 155)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(52, 13)
        Me.Label30.TabIndex = 9
        Me.Label30.Text = "Evening: "
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Time_TALaerm_N)
        Me.GroupBox2.Controls.Add(Me.Time_TALaerm_RZ)
        Me.GroupBox2.Controls.Add(Me.Time_TALaerm_D)
        Me.GroupBox2.Controls.Add(Me.Label48)
        Me.GroupBox2.Controls.Add(Me.Label47)
        Me.GroupBox2.Controls.Add(Me.Label46)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(195, 133)
        Me.GroupBox2.TabIndex = 15
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Reference Time Industry (TA-Lärm)"
        '
        'Time_TALaerm_N
        '
        Me.Time_TALaerm_N.Location = New System.Drawing.Point(100, 90)
        Me.Time_TALaerm_N.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.Time_TALaerm_N.Name = "Time_TALaerm_N"
        Me.Time_TALaerm_N.Size = New System.Drawing.Size(49, 20)
        Me.Time_TALaerm_N.TabIndex = 62
        Me.Time_TALaerm_N.Value = New Decimal(New Integer() {8, 0, 0, 0})
        '
        'Time_TALaerm_RZ
        '
        Me.Time_TALaerm_RZ.Location = New System.Drawing.Point(100, 64)
        Me.Time_TALaerm_RZ.Maximum = New Decimal(New Integer() {7, 0, 0, 0})
        Me.Time_TALaerm_RZ.Name = "Time_TALaerm_RZ"
        Me.Time_TALaerm_RZ.Size = New System.Drawing.Size(49, 20)
        Me.Time_TALaerm_RZ.TabIndex = 61
        Me.Time_TALaerm_RZ.Value = New Decimal(New Integer() {3, 0, 0, 0})
        '
        'Time_TALaerm_D
        '
        Me.Time_TALaerm_D.Enabled = False
        Me.Time_TALaerm_D.Location = New System.Drawing.Point(100, 38)
        Me.Time_TALaerm_D.Maximum = New Decimal(New Integer() {16, 0, 0, 0})
        Me.Time_TALaerm_D.Name = "Time_TALaerm_D"
        Me.Time_TALaerm_D.Size = New System.Drawing.Size(49, 20)
        Me.Time_TALaerm_D.TabIndex = 60
        Me.Time_TALaerm_D.Value = New Decimal(New Integer() {13, 0, 0, 0})
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Location = New System.Drawing.Point(17, 92)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(50, 13)
        Me.Label48.TabIndex = 2
        Me.Label48.Text = "Night (h):"
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(17, 66)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(77, 13)
        Me.Label47.TabIndex = 1
        Me.Label47.Text = "Recr. Time (h):"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(17, 40)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(44, 13)
        Me.Label46.TabIndex = 0
        Me.Label46.Text = "Day (h):"
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.Color.Transparent
        Me.TabPage6.Controls.Add(Me.Runden_Aktiv)
        Me.TabPage6.Controls.Add(Me.BalkenBreite)
        Me.TabPage6.Controls.Add(Me.Label40)
        Me.TabPage6.Controls.Add(Me.AdditionGebLK)
        Me.TabPage6.Controls.Add(Me.Label39)
        Me.TabPage6.Controls.Add(Me.RundenAb)
        Me.TabPage6.Controls.Add(Me.PictureBox3)
        Me.TabPage6.Controls.Add(Me.Label37)
        Me.TabPage6.Controls.Add(Me.GebLK_Palette)
        Me.TabPage6.Controls.Add(Me.Stockwerke)
        Me.TabPage6.Controls.Add(Me.Ein_IP_Fassade)
        Me.TabPage6.Controls.Add(Me.Distance)
        Me.TabPage6.Controls.Add(Me.Label36)
        Me.TabPage6.Controls.Add(Me.Delta_l)
        Me.TabPage6.Controls.Add(Me.Label35)
        Me.TabPage6.Controls.Add(Me.minL)
        Me.TabPage6.Controls.Add(Me.Label34)
        Me.TabPage6.Controls.Add(Me.hOG)
        Me.TabPage6.Controls.Add(Me.Label33)
        Me.TabPage6.Controls.Add(Me.hEG)
        Me.TabPage6.Controls.Add(Me.Label32)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(623, 458)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Building Noise Map"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Runden_Aktiv
        '
        Me.Runden_Aktiv.AutoSize = True
        Me.Runden_Aktiv.Location = New System.Drawing.Point(11, 236)
        Me.Runden_Aktiv.Name = "Runden_Aktiv"
        Me.Runden_Aktiv.Size = New System.Drawing.Size(104, 17)
        Me.Runden_Aktiv.TabIndex = 77
        Me.Runden_Aktiv.Text = "Round Up From:"
        Me.Runden_Aktiv.UseVisualStyleBackColor = True
        '
        'BalkenBreite
        '
        Me.BalkenBreite.Location = New System.Drawing.Point(121, 287)
        Me.BalkenBreite.Name = "BalkenBreite"
        Me.BalkenBreite.Size = New System.Drawing.Size(50, 20)
        Me.BalkenBreite.TabIndex = 80
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(8, 289)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(87, 13)
        Me.Label40.TabIndex = 19
        Me.Label40.Text = "Color Bar Width: "
        '
        'AdditionGebLK
        '
        Me.AdditionGebLK.DecimalPlaces = 2
        Me.AdditionGebLK.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.AdditionGebLK.Location = New System.Drawing.Point(121, 261)
        Me.AdditionGebLK.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.AdditionGebLK.Name = "AdditionGebLK"
        Me.AdditionGebLK.Size = New System.Drawing.Size(50, 20)
        Me.AdditionGebLK.TabIndex = 79
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(8, 263)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(62, 13)
        Me.Label39.TabIndex = 17
        Me.Label39.Text = "Add Value: "
        '
        'RundenAb
        '
        Me.RundenAb.DecimalPlaces = 1
        Me.RundenAb.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.RundenAb.Location = New System.Drawing.Point(121, 235)
        Me.RundenAb.Maximum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.RundenAb.Name = "RundenAb"
        Me.RundenAb.Size = New System.Drawing.Size(50, 20)
        Me.RundenAb.TabIndex = 78
        '
        'PictureBox3
        '
        Me.PictureBox3.Location = New System.Drawing.Point(276, 72)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(150, 300)
        Me.PictureBox3.TabIndex = 14
        Me.PictureBox3.TabStop = False
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(200, 39)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(69, 13)
        Me.Label37.TabIndex = 13
        Me.Label37.Text = "Color Pallete "
        '
        'GebLK_Palette
        '
        Me.GebLK_Palette.FormattingEnabled = True
        Me.GebLK_Palette.Location = New System.Drawing.Point(275, 36)
        Me.GebLK_Palette.Name = "GebLK_Palette"
        Me.GebLK_Palette.Size = New System.Drawing.Size(134, 21)
        Me.GebLK_Palette.TabIndex = 81
        '
        'Stockwerke
        '
        Me.Stockwerke.AutoSize = True
        Me.Stockwerke.Location = New System.Drawing.Point(11, 199)
        Me.Stockwerke.Name = "Stockwerke"
        Me.Stockwerke.Size = New System.Drawing.Size(54, 17)
        Me.Stockwerke.TabIndex = 76
        Me.Stockwerke.Text = "Floors"
        Me.Stockwerke.UseVisualStyleBackColor = True
        '
        'Ein_IP_Fassade
        '
        Me.Ein_IP_Fassade.AutoSize = True
        Me.Ein_IP_Fassade.Location = New System.Drawing.Point(11, 176)
        Me.Ein_IP_Fassade.Name = "Ein_IP_Fassade"
        Me.Ein_IP_Fassade.Size = New System.Drawing.Size(130, 17)
        Me.Ein_IP_Fassade.TabIndex = 75
        Me.Ein_IP_Fassade.Text = "One Point per Facade"
        Me.Ein_IP_Fassade.UseVisualStyleBackColor = True
        '
        'Distance
        '
        Me.Distance.DecimalPlaces = 2
        Me.Distance.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Distance.Location = New System.Drawing.Point(109, 138)
        Me.Distance.Name = "Distance"
        Me.Distance.Size = New System.Drawing.Size(50, 20)
        Me.Distance.TabIndex = 74
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(8, 140)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(72, 13)
        Me.Label36.TabIndex = 8
        Me.Label36.Text = "Distance (m): "
        '
        'Delta_l
        '
        Me.Delta_l.DecimalPlaces = 2
        Me.Delta_l.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.Delta_l.Location = New System.Drawing.Point(109, 112)
        Me.Delta_l.Name = "Delta_l"
        Me.Delta_l.Size = New System.Drawing.Size(50, 20)
        Me.Delta_l.TabIndex = 73
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(8, 114)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(60, 13)
        Me.Label35.TabIndex = 6
        Me.Label35.Text = "Delta l (m): "
        '
        'minL
        '
        Me.minL.DecimalPlaces = 2
        Me.minL.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.minL.Location = New System.Drawing.Point(109, 86)
        Me.minL.Name = "minL"
        Me.minL.Size = New System.Drawing.Size(50, 20)
        Me.minL.TabIndex = 72
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(8, 88)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(55, 13)
        Me.Label34.TabIndex = 4
        Me.Label34.Text = "Min. l (m): "
        '
        'hOG
        '
        Me.hOG.DecimalPlaces = 2
        Me.hOG.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.hOG.Location = New System.Drawing.Point(109, 60)
        Me.hOG.Name = "hOG"
        Me.hOG.Size = New System.Drawing.Size(50, 20)
        Me.hOG.TabIndex = 71
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(8, 62)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(95, 13)
        Me.Label33.TabIndex = 2
        Me.Label33.Text = "Upper Floor Z (m): "
        '
        'hEG
        '
        Me.hEG.DecimalPlaces = 2
        Me.hEG.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.hEG.Location = New System.Drawing.Point(109, 34)
        Me.hEG.Name = "hEG"
        Me.hEG.Size = New System.Drawing.Size(50, 20)
        Me.hEG.TabIndex = 70
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(8, 36)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(85, 13)
        Me.Label32.TabIndex = 0
        Me.Label32.Text = "First Floor Z (m): "
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.Color.Transparent
        Me.TabPage7.Controls.Add(Me.UseTerrain)
        Me.TabPage7.Controls.Add(Me.TextBox1)
        Me.TabPage7.Controls.Add(Me.BasicH)
        Me.TabPage7.Controls.Add(Me.Label15)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(623, 458)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "Terrain"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'UseTerrain
        '
        Me.UseTerrain.AutoSize = True
        Me.UseTerrain.Location = New System.Drawing.Point(11, 62)
        Me.UseTerrain.Name = "UseTerrain"
        Me.UseTerrain.Size = New System.Drawing.Size(147, 17)
        Me.UseTerrain.TabIndex = 23
        Me.UseTerrain.Text = "Use Terrain in Calculation"
        Me.UseTerrain.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Window
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Location = New System.Drawing.Point(11, 85)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(599, 259)
        Me.TextBox1.TabIndex = 22
        '
        'BasicH
        '
        Me.BasicH.DecimalPlaces = 2
        Me.BasicH.Location = New System.Drawing.Point(11, 30)
        Me.BasicH.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.BasicH.Name = "BasicH"
        Me.BasicH.Size = New System.Drawing.Size(61, 20)
        Me.BasicH.TabIndex = 18
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(8, 14)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(59, 13)
        Me.Label15.TabIndex = 17
        Me.Label15.Text = "Basic h (m)"
        '
        'TabPage8
        '
        Me.TabPage8.Controls.Add(Me.AlternativPicturePath)
        Me.TabPage8.Controls.Add(Me.Label50)
        Me.TabPage8.Location = New System.Drawing.Point(4, 22)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Size = New System.Drawing.Size(623, 458)
        Me.TabPage8.TabIndex = 7
        Me.TabPage8.Text = "Misc."
        Me.TabPage8.UseVisualStyleBackColor = True
        '
        'AlternativPicturePath
        '
        Me.AlternativPicturePath.Location = New System.Drawing.Point(95, 20)
        Me.AlternativPicturePath.Name = "AlternativPicturePath"
        Me.AlternativPicturePath.Size = New System.Drawing.Size(342, 20)
        Me.AlternativPicturePath.TabIndex = 1
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Location = New System.Drawing.Point(8, 23)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(85, 13)
        Me.Label50.TabIndex = 0
        Me.Label50.Text = "Path to Pictures:"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 484)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(631, 32)
        Me.Panel1.TabIndex = 2
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(489, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(61, 26)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "OK"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(556, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(63, 25)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Cancel"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Setup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(631, 516)
        Me.ControlBox = False
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Setup"
        Me.ShowInTaskbar = False
        Me.Text = "Project Setup"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        CType(Me.NumericUpDown3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.NumericUpDown4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Interpolation_to, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Interpolation_from, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Radius, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DefaultG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DbTolerance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LminP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RefRadius, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Temperatur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Humidity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.GridWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDown2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.AnzKachelnV, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AnzKachelnH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.WindStatistic, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C0_Konst_Val_N, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C0_Konst_Val_E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C0_Konst_Val, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.C0Grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimePenalty_N, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimePenalty_E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TimePenalty_D, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.Time_TALaerm_N, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Time_TALaerm_RZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Time_TALaerm_D, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        CType(Me.BalkenBreite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.AdditionGebLK, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RundenAb, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Distance, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Delta_l, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.minL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hOG, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.hEG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage7.ResumeLayout(False)
        Me.TabPage7.PerformLayout()
        CType(Me.BasicH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage8.ResumeLayout(False)
        Me.TabPage8.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
