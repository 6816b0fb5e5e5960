Partial Class QuellenEditor
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QuellenEditor))
        Me.Label1 = New System.Windows.Forms.Label
        Me.TbxKommentar = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Lbl_Day = New System.Windows.Forms.Label
        Me.Lbl_Evening = New System.Windows.Forms.Label
        Me.Lbl_Night = New System.Windows.Forms.Label
        Me.DtpTime_D = New System.Windows.Forms.DateTimePicker
        Me.DtpTime_E = New System.Windows.Forms.DateTimePicker
        Me.DtpTime_N = New System.Windows.Forms.DateTimePicker
        Me.Button2 = New System.Windows.Forms.Button
        Me.BtnSpek_DB = New System.Windows.Forms.Button
        Me.LblSpec_ID = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.BtnRSpek_dB = New System.Windows.Forms.Button
        Me.TBx_Min_E = New System.Windows.Forms.TextBox
        Me.TBx_Min_D = New System.Windows.Forms.TextBox
        Me.TBx_Min_N = New System.Windows.Forms.TextBox
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SR = New System.Windows.Forms.NumericUpDown
        Me.Label26 = New System.Windows.Forms.Label
        Me.Anz_Fleache = New System.Windows.Forms.NumericUpDown
        Me.Bez_Abst = New System.Windows.Forms.NumericUpDown
        Me.NumAdd_N = New System.Windows.Forms.NumericUpDown
        Me.NumAdd_E = New System.Windows.Forms.NumericUpDown
        Me.NumAdd_D = New System.Windows.Forms.NumericUpDown
        Me.Label31 = New System.Windows.Forms.Label
        Me.Number_D = New System.Windows.Forms.NumericUpDown
        Me.Number_E = New System.Windows.Forms.NumericUpDown
        Me.Number_N = New System.Windows.Forms.NumericUpDown
        Me.Label39 = New System.Windows.Forms.Label
        Me.NumSTATUS = New System.Windows.Forms.NumericUpDown
        Me.CheckBox2 = New System.Windows.Forms.CheckBox
        Me.LblRSpec_ID = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button3 = New System.Windows.Forms.Button
        Me.LblRwSpec_ID = New System.Windows.Forms.Label
        Me.CheckBox3 = New System.Windows.Forms.CheckBox
        Me.lblRw = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Num_KO_W = New System.Windows.Forms.NumericUpDown
        Me.Label30 = New System.Windows.Forms.Label
        Me.Num_K_T = New System.Windows.Forms.NumericUpDown
        Me.Label29 = New System.Windows.Forms.Label
        Me.Num_K_I = New System.Windows.Forms.NumericUpDown
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Cmb_MEANFREQ = New System.Windows.Forms.ComboBox
        Me.Cmb_EMI_TYPE = New System.Windows.Forms.ComboBox
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.ChkB_USE_TE = New System.Windows.Forms.CheckBox
        Me.GroupBox_OpTime = New System.Windows.Forms.GroupBox
        Me.Button9 = New System.Windows.Forms.Button
        Me.Geschwindigkeit = New System.Windows.Forms.NumericUpDown
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Cmb_Cd = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.TabPage5 = New System.Windows.Forms.TabPage
        Me.Offset_Axis = New System.Windows.Forms.NumericUpDown
        Me.Label3 = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.TabPage6 = New System.Windows.Forms.TabPage
        Me.Label40 = New System.Windows.Forms.Label
        Me.NumZ2Abs = New System.Windows.Forms.NumericUpDown
        Me.NumZ2Rel = New System.Windows.Forms.NumericUpDown
        Me.NumZ1Abs = New System.Windows.Forms.NumericUpDown
        Me.NudZ1Rel = New System.Windows.Forms.NumericUpDown
        Me.USE_POINT_Z = New System.Windows.Forms.CheckBox
        Me.Button4 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.RBtnAboveRoof = New System.Windows.Forms.RadioButton
        Me.RBtnFree = New System.Windows.Forms.RadioButton
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Button7 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button6 = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.TbxNR = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TxbGROUP = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.TextBox1 = New System.Windows.Forms.TextBox
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Anz_Fleache, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Bez_Abst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumAdd_N, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumAdd_E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumAdd_D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Number_D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Number_E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Number_N, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumSTATUS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Num_KO_W, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Num_K_T, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Num_K_I, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox_OpTime.SuspendLayout()
        CType(Me.Geschwindigkeit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        CType(Me.Offset_Axis, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage6.SuspendLayout()
        CType(Me.NumZ2Abs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumZ2Rel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumZ1Abs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NudZ1Rel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "NAME:"
        '
        'TbxKommentar
        '
        Me.TbxKommentar.Location = New System.Drawing.Point(72, 32)
        Me.TbxKommentar.Name = "TbxKommentar"
        Me.TbxKommentar.Size = New System.Drawing.Size(311, 20)
        Me.TbxKommentar.TabIndex = 2
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(325, 499)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(62, 25)
        Me.Button1.TabIndex = 35
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Lbl_Day
        '
        Me.Lbl_Day.AutoSize = True
        Me.Lbl_Day.Location = New System.Drawing.Point(14, 34)
        Me.Lbl_Day.Name = "Lbl_Day"
        Me.Lbl_Day.Size = New System.Drawing.Size(29, 13)
        Me.Lbl_Day.TabIndex = 4
        Me.Lbl_Day.Text = "Day:"
        '
        'Lbl_Evening
        '
        Me.Lbl_Evening.AutoSize = True
        Me.Lbl_Evening.Location = New System.Drawing.Point(14, 60)
        Me.Lbl_Evening.Name = "Lbl_Evening"
        Me.Lbl_Evening.Size = New System.Drawing.Size(62, 13)
        Me.Lbl_Evening.TabIndex = 5
        Me.Lbl_Evening.Text = "Recreation:"
        '
        'Lbl_Night
        '
        Me.Lbl_Night.AutoSize = True
        Me.Lbl_Night.Location = New System.Drawing.Point(14, 86)
        Me.Lbl_Night.Name = "Lbl_Night"
        Me.Lbl_Night.Size = New System.Drawing.Size(35, 13)
        Me.Lbl_Night.TabIndex = 6
        Me.Lbl_Night.Text = "Night:"
        '
        'DtpTime_D
        '
        Me.DtpTime_D.CustomFormat = "HH:mm:ss"
        Me.DtpTime_D.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpTime_D.Location = New System.Drawing.Point(172, 31)
        Me.DtpTime_D.Name = "DtpTime_D"
        Me.DtpTime_D.ShowUpDown = True
        Me.DtpTime_D.Size = New System.Drawing.Size(71, 20)
        Me.DtpTime_D.TabIndex = 14
        Me.ToolTip1.SetToolTip(Me.DtpTime_D, "hh:mm:ss")
        Me.DtpTime_D.Value = New Date(2008, 1, 24, 0, 0, 0, 0)
        '
        'DtpTime_E
        '
        Me.DtpTime_E.CustomFormat = "HH:mm:ss"
        Me.DtpTime_E.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpTime_E.Location = New System.Drawing.Point(172, 56)
        Me.DtpTime_E.Name = "DtpTime_E"
        Me.DtpTime_E.ShowUpDown = True
        Me.DtpTime_E.Size = New System.Drawing.Size(71, 20)
        Me.DtpTime_E.TabIndex = 16
        Me.ToolTip1.SetToolTip(Me.DtpTime_E, "hh:mm:ss")
        Me.DtpTime_E.Value = New Date(2008, 1, 24, 0, 0, 0, 0)
        '
        'DtpTime_N
        '
        Me.DtpTime_N.CustomFormat = "HH:mm:ss"
        Me.DtpTime_N.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DtpTime_N.Location = New System.Drawing.Point(172, 83)
        Me.DtpTime_N.Name = "DtpTime_N"
        Me.DtpTime_N.ShowUpDown = True
        Me.DtpTime_N.Size = New System.Drawing.Size(71, 20)
        Me.DtpTime_N.TabIndex = 18
        Me.ToolTip1.SetToolTip(Me.DtpTime_N, "hh:mm:ss")
        Me.DtpTime_N.Value = New Date(2008, 1, 24, 0, 0, 0, 0)
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(326, 468)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(61, 25)
        Me.Button2.TabIndex = 34
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'BtnSpek_DB
        '
        Me.BtnSpek_DB.Location = New System.Drawing.Point(3, 210)
        Me.BtnSpek_DB.Name = "BtnSpek_DB"
        Me.BtnSpek_DB.Size = New System.Drawing.Size(97, 24)
        Me.BtnSpek_DB.TabIndex = 9
        Me.BtnSpek_DB.Text = "Spectrum-dBase"
        Me.BtnSpek_DB.UseVisualStyleBackColor = True
        '
        'LblSpec_ID
        '
        Me.LblSpec_ID.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.LblSpec_ID.Location = New System.Drawing.Point(106, 216)
        Me.LblSpec_ID.Name = "LblSpec_ID"
        Me.LblSpec_ID.Size = New System.Drawing.Size(245, 17)
        Me.LblSpec_ID.TabIndex = 12
        Me.LblSpec_ID.Text = "Spec. ID"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(12, 88)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(86, 13)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "Lw_D: 123.45"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(104, 88)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(89, 13)
        Me.Label10.TabIndex = 21
        Me.Label10.Text = "Lw_E: 123.45 "
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(199, 88)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(86, 13)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "Lw_N: 123.45"
        '
        'BtnRSpek_dB
        '
        Me.BtnRSpek_dB.Location = New System.Drawing.Point(3, 46)
        Me.BtnRSpek_dB.Name = "BtnRSpek_dB"
        Me.BtnRSpek_dB.Size = New System.Drawing.Size(100, 24)
        Me.BtnRSpek_dB.TabIndex = 21
        Me.BtnRSpek_dB.Text = "R-Spec.-dBase"
        Me.BtnRSpek_dB.UseVisualStyleBackColor = True
        '
        'TBx_Min_E
        '
        Me.TBx_Min_E.Location = New System.Drawing.Point(82, 57)
        Me.TBx_Min_E.Name = "TBx_Min_E"
        Me.TBx_Min_E.Size = New System.Drawing.Size(53, 20)
        Me.TBx_Min_E.TabIndex = 15
        '
        'TBx_Min_D
        '
        Me.TBx_Min_D.Location = New System.Drawing.Point(82, 31)
        Me.TBx_Min_D.Name = "TBx_Min_D"
        Me.TBx_Min_D.Size = New System.Drawing.Size(53, 20)
        Me.TBx_Min_D.TabIndex = 13
        '
        'TBx_Min_N
        '
        Me.TBx_Min_N.Location = New System.Drawing.Point(82, 83)
        Me.TBx_Min_N.Name = "TBx_Min_N"
        Me.TBx_Min_N.Size = New System.Drawing.Size(53, 20)
        Me.TBx_Min_N.TabIndex = 17
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'SR
        '
        Me.SR.DecimalPlaces = 1
        Me.SR.Location = New System.Drawing.Point(171, 34)
        Me.SR.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.SR.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.SR.Name = "SR"
        Me.SR.Size = New System.Drawing.Size(45, 20)
        Me.SR.TabIndex = 13
        Me.ToolTip1.SetToolTip(Me.SR, "Sound Reduction (To disable set Value to -1) ")
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(173, 18)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(25, 13)
        Me.Label26.TabIndex = 43
        Me.Label26.Text = "SR:"
        Me.ToolTip1.SetToolTip(Me.Label26, "Sound Reduction")
        '
        'Anz_Fleache
        '
        Me.Anz_Fleache.DecimalPlaces = 2
        Me.Anz_Fleache.Location = New System.Drawing.Point(8, 72)
        Me.Anz_Fleache.Maximum = New Decimal(New Integer() {90000000, 0, 0, 0})
        Me.Anz_Fleache.Name = "Anz_Fleache"
        Me.Anz_Fleache.Size = New System.Drawing.Size(80, 20)
        Me.Anz_Fleache.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.Anz_Fleache, "Count / Area")
        '
        'Bez_Abst
        '
        Me.Bez_Abst.DecimalPlaces = 1
        Me.Bez_Abst.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.Bez_Abst.Location = New System.Drawing.Point(6, 33)
        Me.Bez_Abst.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Bez_Abst.Name = "Bez_Abst"
        Me.Bez_Abst.Size = New System.Drawing.Size(80, 20)
        Me.Bez_Abst.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.Bez_Abst, "Reference Distance")
        '
        'NumAdd_N
        '
        Me.NumAdd_N.DecimalPlaces = 1
        Me.NumAdd_N.Location = New System.Drawing.Point(279, 33)
        Me.NumAdd_N.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NumAdd_N.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.NumAdd_N.Name = "NumAdd_N"
        Me.NumAdd_N.Size = New System.Drawing.Size(50, 20)
        Me.NumAdd_N.TabIndex = 8
        Me.ToolTip1.SetToolTip(Me.NumAdd_N, "Num. Addition Night")
        '
        'NumAdd_E
        '
        Me.NumAdd_E.DecimalPlaces = 1
        Me.NumAdd_E.Location = New System.Drawing.Point(201, 33)
        Me.NumAdd_E.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NumAdd_E.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.NumAdd_E.Name = "NumAdd_E"
        Me.NumAdd_E.Size = New System.Drawing.Size(50, 20)
        Me.NumAdd_E.TabIndex = 7
        Me.ToolTip1.SetToolTip(Me.NumAdd_E, "Num. Addition Evening")
        '
        'NumAdd_D
        '
        Me.NumAdd_D.DecimalPlaces = 1
        Me.NumAdd_D.Location = New System.Drawing.Point(125, 33)
        Me.NumAdd_D.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NumAdd_D.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.NumAdd_D.Name = "NumAdd_D"
        Me.NumAdd_D.Size = New System.Drawing.Size(50, 20)
        Me.NumAdd_D.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.NumAdd_D, "Num. Addition Day")
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Red
        Me.Label31.Location = New System.Drawing.Point(9, 527)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(60, 16)
        Me.Label31.TabIndex = 54
        Me.Label31.Text = "             "
        Me.ToolTip1.SetToolTip(Me.Label31, "Source On: SR > -1")
        '
        'Number_D
        '
        Me.Number_D.DecimalPlaces = 1
        Me.Number_D.Location = New System.Drawing.Point(124, 72)
        Me.Number_D.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.Number_D.Name = "Number_D"
        Me.Number_D.Size = New System.Drawing.Size(50, 20)
        Me.Number_D.TabIndex = 40
        Me.ToolTip1.SetToolTip(Me.Number_D, "Num. Addition Day")
        '
        'Number_E
        '
        Me.Number_E.DecimalPlaces = 1
        Me.Number_E.Location = New System.Drawing.Point(200, 72)
        Me.Number_E.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.Number_E.Name = "Number_E"
        Me.Number_E.Size = New System.Drawing.Size(50, 20)
        Me.Number_E.TabIndex = 41
        Me.ToolTip1.SetToolTip(Me.Number_E, "Num. Addition Evening")
        '
        'Number_N
        '
        Me.Number_N.DecimalPlaces = 1
        Me.Number_N.Location = New System.Drawing.Point(278, 72)
        Me.Number_N.Maximum = New Decimal(New Integer() {99999, 0, 0, 0})
        Me.Number_N.Name = "Number_N"
        Me.Number_N.Size = New System.Drawing.Size(50, 20)
        Me.Number_N.TabIndex = 42
        Me.ToolTip1.SetToolTip(Me.Number_N, "Num. Addition Night")
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(219, 18)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(53, 13)
        Me.Label39.TabIndex = 54
        Me.Label39.Text = "STATUS:"
        Me.ToolTip1.SetToolTip(Me.Label39, "Sound Reduction")
        '
        'NumSTATUS
        '
        Me.NumSTATUS.Location = New System.Drawing.Point(222, 34)
        Me.NumSTATUS.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NumSTATUS.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumSTATUS.Name = "NumSTATUS"
        Me.NumSTATUS.Size = New System.Drawing.Size(45, 20)
        Me.NumSTATUS.TabIndex = 55
        Me.ToolTip1.SetToolTip(Me.NumSTATUS, "Status (-1 = disabled, 1= peak value) ")
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(3, 23)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(107, 17)
        Me.CheckBox2.TabIndex = 20
        Me.CheckBox2.Text = "Use R-Spectrum:"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'LblRSpec_ID
        '
        Me.LblRSpec_ID.AutoSize = True
        Me.LblRSpec_ID.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.LblRSpec_ID.Location = New System.Drawing.Point(116, 24)
        Me.LblRSpec_ID.Name = "LblRSpec_ID"
        Me.LblRSpec_ID.Size = New System.Drawing.Size(60, 13)
        Me.LblRSpec_ID.TabIndex = 32
        Me.LblRSpec_ID.Text = "R-Spec. ID"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.LightGray
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label13.Location = New System.Drawing.Point(3, 237)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(358, 16)
        Me.Label13.TabIndex = 33
        Me.Label13.Text = "Label13"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.LightGray
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label14.Location = New System.Drawing.Point(0, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(358, 20)
        Me.Label14.TabIndex = 34
        Me.Label14.Text = "Label14"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(79, 15)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 40
        Me.Label6.Text = "Min          "
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(3, 46)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 24)
        Me.Button3.TabIndex = 24
        Me.Button3.Text = "Rw-dBase"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'LblRwSpec_ID
        '
        Me.LblRwSpec_ID.AutoSize = True
        Me.LblRwSpec_ID.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.LblRwSpec_ID.Location = New System.Drawing.Point(84, 52)
        Me.LblRwSpec_ID.Name = "LblRwSpec_ID"
        Me.LblRwSpec_ID.Size = New System.Drawing.Size(37, 13)
        Me.LblRwSpec_ID.TabIndex = 42
        Me.LblRwSpec_ID.Text = "Rw-ID"
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(3, 23)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(67, 17)
        Me.CheckBox3.TabIndex = 23
        Me.CheckBox3.Text = "Use Rw:"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'lblRw
        '
        Me.lblRw.BackColor = System.Drawing.Color.LightGray
        Me.lblRw.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRw.Location = New System.Drawing.Point(0, 0)
        Me.lblRw.Name = "lblRw"
        Me.lblRw.Size = New System.Drawing.Size(358, 20)
        Me.lblRw.TabIndex = 44
        Me.lblRw.Text = "-"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Controls.Add(Me.TabPage6)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(12, 104)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(375, 358)
        Me.TabControl1.TabIndex = 46
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.Transparent
        Me.TabPage3.Controls.Add(Me.Button8)
        Me.TabPage3.Controls.Add(Me.Button5)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Controls.Add(Me.Label27)
        Me.TabPage3.Controls.Add(Me.Cmb_MEANFREQ)
        Me.TabPage3.Controls.Add(Me.Cmb_EMI_TYPE)
        Me.TabPage3.Controls.Add(Me.PictureBox1)
        Me.TabPage3.Controls.Add(Me.BtnSpek_DB)
        Me.TabPage3.Controls.Add(Me.LblSpec_ID)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(367, 332)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Emission"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.Location = New System.Drawing.Point(333, 6)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(24, 24)
        Me.Button8.TabIndex = 55
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(333, 210)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(27, 22)
        Me.Button5.TabIndex = 56
        Me.Button5.Text = "?"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.NumSTATUS)
        Me.GroupBox2.Controls.Add(Me.Label39)
        Me.GroupBox2.Controls.Add(Me.Label28)
        Me.GroupBox2.Controls.Add(Me.Num_KO_W)
        Me.GroupBox2.Controls.Add(Me.Label30)
        Me.GroupBox2.Controls.Add(Me.Num_K_T)
        Me.GroupBox2.Controls.Add(Me.Label29)
        Me.GroupBox2.Controls.Add(Me.SR)
        Me.GroupBox2.Controls.Add(Me.Num_K_I)
        Me.GroupBox2.Controls.Add(Me.Label26)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 144)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(357, 63)
        Me.GroupBox2.TabIndex = 55
        Me.GroupBox2.TabStop = False
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(7, 18)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(42, 13)
        Me.Label28.TabIndex = 49
        Me.Label28.Text = "KO_W:"
        '
        'Num_KO_W
        '
        Me.Num_KO_W.DecimalPlaces = 1
        Me.Num_KO_W.Location = New System.Drawing.Point(10, 34)
        Me.Num_KO_W.Name = "Num_KO_W"
        Me.Num_KO_W.Size = New System.Drawing.Size(47, 20)
        Me.Num_KO_W.TabIndex = 10
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(115, 18)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(26, 13)
        Me.Label30.TabIndex = 53
        Me.Label30.Text = "K_I:"
        '
        'Num_K_T
        '
        Me.Num_K_T.DecimalPlaces = 1
        Me.Num_K_T.Location = New System.Drawing.Point(63, 34)
        Me.Num_K_T.Name = "Num_K_T"
        Me.Num_K_T.Size = New System.Drawing.Size(47, 20)
        Me.Num_K_T.TabIndex = 11
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(62, 18)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(30, 13)
        Me.Label29.TabIndex = 52
        Me.Label29.Text = "K_T:"
        '
        'Num_K_I
        '
        Me.Num_K_I.DecimalPlaces = 1
        Me.Num_K_I.Location = New System.Drawing.Point(118, 34)
        Me.Num_K_I.Name = "Num_K_I"
        Me.Num_K_I.Size = New System.Drawing.Size(47, 20)
        Me.Num_K_I.TabIndex = 12
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label35)
        Me.GroupBox1.Controls.Add(Me.Label36)
        Me.GroupBox1.Controls.Add(Me.Label37)
        Me.GroupBox1.Controls.Add(Me.Label38)
        Me.GroupBox1.Controls.Add(Me.Number_D)
        Me.GroupBox1.Controls.Add(Me.Number_E)
        Me.GroupBox1.Controls.Add(Me.Number_N)
        Me.GroupBox1.Controls.Add(Me.Label34)
        Me.GroupBox1.Controls.Add(Me.Label33)
        Me.GroupBox1.Controls.Add(Me.Label32)
        Me.GroupBox1.Controls.Add(Me.Bez_Abst)
        Me.GroupBox1.Controls.Add(Me.Label24)
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.Anz_Fleache)
        Me.GroupBox1.Controls.Add(Me.Label23)
        Me.GroupBox1.Controls.Add(Me.NumAdd_D)
        Me.GroupBox1.Controls.Add(Me.NumAdd_E)
        Me.GroupBox1.Controls.Add(Me.NumAdd_N)
        Me.GroupBox1.Location = New System.Drawing.Point(4, 33)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(357, 105)
        Me.GroupBox1.TabIndex = 54
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Lw Calc:"
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(259, 74)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(18, 13)
        Me.Label35.TabIndex = 46
        Me.Label35.Text = "N:"
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(183, 74)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(17, 13)
        Me.Label36.TabIndex = 45
        Me.Label36.Text = "E:"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(106, 74)
        Me.Label37.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(18, 13)
        Me.Label37.TabIndex = 44
        Me.Label37.Text = "D:"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(123, 56)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(44, 13)
        Me.Label38.TabIndex = 43
        Me.Label38.Text = "Number"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(260, 35)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(18, 13)
        Me.Label34.TabIndex = 39
        Me.Label34.Text = "N:"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(184, 35)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(17, 13)
        Me.Label33.TabIndex = 38
        Me.Label33.Text = "E:"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(107, 35)
        Me.Label32.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(18, 13)
        Me.Label32.TabIndex = 37
        Me.Label32.Text = "D:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(3, 17)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(51, 13)
        Me.Label24.TabIndex = 35
        Me.Label24.Text = "Ref_Dist:"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(5, 56)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(80, 13)
        Me.Label25.TabIndex = 36
        Me.Label25.Text = "Number / Area:"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(124, 17)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(60, 13)
        Me.Label23.TabIndex = 34
        Me.Label23.Text = "Num. Add. "
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(167, 9)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(20, 13)
        Me.Label27.TabIndex = 47
        Me.Label27.Text = "Hz"
        '
        'Cmb_MEANFREQ
        '
        Me.Cmb_MEANFREQ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_MEANFREQ.FormattingEnabled = True
        Me.Cmb_MEANFREQ.Items.AddRange(New Object() {"63", "125", "250", "500", "1000", "2000", "4000", "8000"})
        Me.Cmb_MEANFREQ.Location = New System.Drawing.Point(114, 6)
        Me.Cmb_MEANFREQ.Name = "Cmb_MEANFREQ"
        Me.Cmb_MEANFREQ.Size = New System.Drawing.Size(53, 21)
        Me.Cmb_MEANFREQ.TabIndex = 46
        '
        'Cmb_EMI_TYPE
        '
        Me.Cmb_EMI_TYPE.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_EMI_TYPE.FormattingEnabled = True
        Me.Cmb_EMI_TYPE.Items.AddRange(New Object() {"Single Band", "Spectrum"})
        Me.Cmb_EMI_TYPE.Location = New System.Drawing.Point(3, 6)
        Me.Cmb_EMI_TYPE.Name = "Cmb_EMI_TYPE"
        Me.Cmb_EMI_TYPE.Size = New System.Drawing.Size(100, 21)
        Me.Cmb_EMI_TYPE.TabIndex = 45
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 259)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(303, 70)
        Me.PictureBox1.TabIndex = 39
        Me.PictureBox1.TabStop = False
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ChkB_USE_TE)
        Me.TabPage2.Controls.Add(Me.GroupBox_OpTime)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(367, 332)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Operating Time"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ChkB_USE_TE
        '
        Me.ChkB_USE_TE.AutoSize = True
        Me.ChkB_USE_TE.Location = New System.Drawing.Point(9, 31)
        Me.ChkB_USE_TE.Name = "ChkB_USE_TE"
        Me.ChkB_USE_TE.Size = New System.Drawing.Size(120, 17)
        Me.ChkB_USE_TE.TabIndex = 12
        Me.ChkB_USE_TE.Text = "Use Operating Time"
        Me.ChkB_USE_TE.UseVisualStyleBackColor = True
        '
        'GroupBox_OpTime
        '
        Me.GroupBox_OpTime.Controls.Add(Me.Button9)
        Me.GroupBox_OpTime.Controls.Add(Me.Label6)
        Me.GroupBox_OpTime.Controls.Add(Me.TBx_Min_D)
        Me.GroupBox_OpTime.Controls.Add(Me.Geschwindigkeit)
        Me.GroupBox_OpTime.Controls.Add(Me.TBx_Min_N)
        Me.GroupBox_OpTime.Controls.Add(Me.TBx_Min_E)
        Me.GroupBox_OpTime.Controls.Add(Me.Label18)
        Me.GroupBox_OpTime.Controls.Add(Me.DtpTime_N)
        Me.GroupBox_OpTime.Controls.Add(Me.Label17)
        Me.GroupBox_OpTime.Controls.Add(Me.DtpTime_D)
        Me.GroupBox_OpTime.Controls.Add(Me.Label12)
        Me.GroupBox_OpTime.Controls.Add(Me.Lbl_Night)
        Me.GroupBox_OpTime.Controls.Add(Me.Label2)
        Me.GroupBox_OpTime.Controls.Add(Me.Lbl_Evening)
        Me.GroupBox_OpTime.Controls.Add(Me.DtpTime_E)
        Me.GroupBox_OpTime.Controls.Add(Me.Lbl_Day)
        Me.GroupBox_OpTime.Location = New System.Drawing.Point(9, 36)
        Me.GroupBox_OpTime.Name = "GroupBox_OpTime"
        Me.GroupBox_OpTime.Size = New System.Drawing.Size(296, 155)
        Me.GroupBox_OpTime.TabIndex = 48
        Me.GroupBox_OpTime.TabStop = False
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(17, 118)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(147, 20)
        Me.Button9.TabIndex = 46
        Me.Button9.Text = "Calculate from V (km/h):"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Geschwindigkeit
        '
        Me.Geschwindigkeit.DecimalPlaces = 1
        Me.Geschwindigkeit.Location = New System.Drawing.Point(170, 118)
        Me.Geschwindigkeit.Maximum = New Decimal(New Integer() {130, 0, 0, 0})
        Me.Geschwindigkeit.Name = "Geschwindigkeit"
        Me.Geschwindigkeit.Size = New System.Drawing.Size(73, 20)
        Me.Geschwindigkeit.TabIndex = 19
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(169, 15)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(63, 13)
        Me.Label18.TabIndex = 44
        Me.Label18.Text = " hh:mm:ss"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(141, 86)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(25, 13)
        Me.Label17.TabIndex = 43
        Me.Label17.Text = "<=>"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(141, 60)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(25, 13)
        Me.Label12.TabIndex = 42
        Me.Label12.Text = "<=>"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(141, 34)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(25, 13)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "<=>"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label21)
        Me.TabPage4.Controls.Add(Me.Label20)
        Me.TabPage4.Controls.Add(Me.Cmb_Cd)
        Me.TabPage4.Controls.Add(Me.Label19)
        Me.TabPage4.Controls.Add(Me.Label14)
        Me.TabPage4.Controls.Add(Me.BtnRSpek_dB)
        Me.TabPage4.Controls.Add(Me.CheckBox2)
        Me.TabPage4.Controls.Add(Me.LblRSpec_ID)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(367, 332)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "R-Spectrum"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(127, 86)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(10, 13)
        Me.Label21.TabIndex = 38
        Me.Label21.Text = "-"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(84, 86)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(37, 13)
        Me.Label20.TabIndex = 37
        Me.Label20.Text = "R+Cd:"
        '
        'Cmb_Cd
        '
        Me.Cmb_Cd.FormattingEnabled = True
        Me.Cmb_Cd.Items.AddRange(New Object() {"0", "3", "5", "6"})
        Me.Cmb_Cd.Location = New System.Drawing.Point(32, 83)
        Me.Cmb_Cd.Name = "Cmb_Cd"
        Me.Cmb_Cd.Size = New System.Drawing.Size(46, 21)
        Me.Cmb_Cd.TabIndex = 22
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(3, 86)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(23, 13)
        Me.Label19.TabIndex = 35
        Me.Label19.Text = "Cd:"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Offset_Axis)
        Me.TabPage5.Controls.Add(Me.Label3)
        Me.TabPage5.Controls.Add(Me.PictureBox2)
        Me.TabPage5.Controls.Add(Me.CheckBox3)
        Me.TabPage5.Controls.Add(Me.LblRwSpec_ID)
        Me.TabPage5.Controls.Add(Me.lblRw)
        Me.TabPage5.Controls.Add(Me.Button3)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(367, 332)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "Directivity"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Offset_Axis
        '
        Me.Offset_Axis.DecimalPlaces = 1
        Me.Offset_Axis.Location = New System.Drawing.Point(11, 100)
        Me.Offset_Axis.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.Offset_Axis.Name = "Offset_Axis"
        Me.Offset_Axis.Size = New System.Drawing.Size(53, 20)
        Me.Offset_Axis.TabIndex = 25
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(143, 13)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "Offset-Winkel zur Nordachse"
        '
        'PictureBox2
        '
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Location = New System.Drawing.Point(187, 84)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(140, 140)
        Me.PictureBox2.TabIndex = 45
        Me.PictureBox2.TabStop = False
        '
        'TabPage6
        '
        Me.TabPage6.Controls.Add(Me.Label40)
        Me.TabPage6.Controls.Add(Me.NumZ2Abs)
        Me.TabPage6.Controls.Add(Me.NumZ2Rel)
        Me.TabPage6.Controls.Add(Me.NumZ1Abs)
        Me.TabPage6.Controls.Add(Me.NudZ1Rel)
        Me.TabPage6.Controls.Add(Me.USE_POINT_Z)
        Me.TabPage6.Controls.Add(Me.Button4)
        Me.TabPage6.Controls.Add(Me.Label7)
        Me.TabPage6.Controls.Add(Me.Panel1)
        Me.TabPage6.Controls.Add(Me.Label8)
        Me.TabPage6.Controls.Add(Me.Label16)
        Me.TabPage6.Controls.Add(Me.Label15)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage6.Size = New System.Drawing.Size(367, 332)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "Geometry"
        Me.TabPage6.UseVisualStyleBackColor = True
        '
        'Label40
        '
        Me.Label40.AutoEllipsis = True
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.ForeColor = System.Drawing.Color.Red
        Me.Label40.Location = New System.Drawing.Point(12, 182)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(349, 66)
        Me.Label40.TabIndex = 49
        '
        'NumZ2Abs
        '
        Me.NumZ2Abs.DecimalPlaces = 2
        Me.NumZ2Abs.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NumZ2Abs.Location = New System.Drawing.Point(187, 63)
        Me.NumZ2Abs.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumZ2Abs.Name = "NumZ2Abs"
        Me.NumZ2Abs.Size = New System.Drawing.Size(54, 20)
        Me.NumZ2Abs.TabIndex = 30
        '
        'NumZ2Rel
        '
        Me.NumZ2Rel.DecimalPlaces = 2
        Me.NumZ2Rel.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NumZ2Rel.Location = New System.Drawing.Point(187, 35)
        Me.NumZ2Rel.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumZ2Rel.Name = "NumZ2Rel"
        Me.NumZ2Rel.Size = New System.Drawing.Size(54, 20)
        Me.NumZ2Rel.TabIndex = 28
        '
        'NumZ1Abs
        '
        Me.NumZ1Abs.DecimalPlaces = 2
        Me.NumZ1Abs.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NumZ1Abs.Location = New System.Drawing.Point(65, 64)
        Me.NumZ1Abs.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumZ1Abs.Name = "NumZ1Abs"
        Me.NumZ1Abs.Size = New System.Drawing.Size(54, 20)
        Me.NumZ1Abs.TabIndex = 29
        '
        'NudZ1Rel
        '
        Me.NudZ1Rel.DecimalPlaces = 2
        Me.NudZ1Rel.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.NudZ1Rel.Location = New System.Drawing.Point(65, 35)
        Me.NudZ1Rel.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NudZ1Rel.Name = "NudZ1Rel"
        Me.NudZ1Rel.Size = New System.Drawing.Size(54, 20)
        Me.NudZ1Rel.TabIndex = 27
        '
        'USE_POINT_Z
        '
        Me.USE_POINT_Z.AutoSize = True
        Me.USE_POINT_Z.Location = New System.Drawing.Point(6, 6)
        Me.USE_POINT_Z.Name = "USE_POINT_Z"
        Me.USE_POINT_Z.Size = New System.Drawing.Size(79, 17)
        Me.USE_POINT_Z.TabIndex = 26
        Me.USE_POINT_Z.Text = "Use PointZ"
        Me.USE_POINT_Z.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(12, 140)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(96, 28)
        Me.Button4.TabIndex = 33
        Me.Button4.Text = "Edit Geometrie"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 37)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 13)
        Me.Label7.TabIndex = 40
        Me.Label7.Text = "Z1Rel (m):"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.RBtnAboveRoof)
        Me.Panel1.Controls.Add(Me.RBtnFree)
        Me.Panel1.Location = New System.Drawing.Point(9, 89)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(352, 28)
        Me.Panel1.TabIndex = 48
        '
        'RBtnAboveRoof
        '
        Me.RBtnAboveRoof.AutoSize = True
        Me.RBtnAboveRoof.Location = New System.Drawing.Point(55, 3)
        Me.RBtnAboveRoof.Name = "RBtnAboveRoof"
        Me.RBtnAboveRoof.Size = New System.Drawing.Size(82, 17)
        Me.RBtnAboveRoof.TabIndex = 32
        Me.RBtnAboveRoof.TabStop = True
        Me.RBtnAboveRoof.Text = "Above Roof"
        Me.RBtnAboveRoof.UseVisualStyleBackColor = True
        '
        'RBtnFree
        '
        Me.RBtnFree.AutoSize = True
        Me.RBtnFree.Location = New System.Drawing.Point(3, 3)
        Me.RBtnFree.Name = "RBtnFree"
        Me.RBtnFree.Size = New System.Drawing.Size(46, 17)
        Me.RBtnFree.TabIndex = 31
        Me.RBtnFree.TabStop = True
        Me.RBtnFree.Text = "Free"
        Me.RBtnFree.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 66)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(58, 13)
        Me.Label8.TabIndex = 42
        Me.Label8.Text = "Z1Abs (m):"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(129, 66)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(58, 13)
        Me.Label16.TabIndex = 45
        Me.Label16.Text = "Z2Abs (m):"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(129, 37)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 13)
        Me.Label15.TabIndex = 44
        Me.Label15.Text = "Z2Rel (m):"
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Button7)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Button6)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(367, 332)
        Me.TabPage1.TabIndex = 6
        Me.TabPage1.Text = "Picture"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(63, 237)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(57, 21)
        Me.Button7.TabIndex = 3
        Me.Button7.Text = "Delete"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(8, 10)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(10, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "-"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(0, 237)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(57, 21)
        Me.Button6.TabIndex = 0
        Me.Button6.Text = "Add"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'TbxNR
        '
        Me.TbxNR.Location = New System.Drawing.Point(72, 6)
        Me.TbxNR.Name = "TbxNR"
        Me.TbxNR.Size = New System.Drawing.Size(311, 20)
        Me.TbxNR.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(9, 9)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(26, 13)
        Me.Label5.TabIndex = 56
        Me.Label5.Text = "NR:"
        '
        'TxbGROUP
        '
        Me.TxbGROUP.Location = New System.Drawing.Point(72, 58)
        Me.TxbGROUP.Name = "TxbGROUP"
        Me.TxbGROUP.Size = New System.Drawing.Size(311, 20)
        Me.TxbGROUP.TabIndex = 3
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(9, 61)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(49, 13)
        Me.Label22.TabIndex = 58
        Me.Label22.Text = "GROUP:"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(12, 468)
        Me.TextBox1.MaxLength = 255
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(307, 56)
        Me.TextBox1.TabIndex = 59
        '
        'QuellenEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(395, 554)
        Me.ControlBox = False
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.TxbGROUP)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TbxNR)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TbxKommentar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.KeyPreview = True
        Me.Name = "QuellenEditor"
        Me.ShowInTaskbar = False
        Me.Text = "Source-Editor"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Anz_Fleache, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Bez_Abst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumAdd_N, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumAdd_E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumAdd_D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Number_D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Number_E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Number_N, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumSTATUS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.Num_KO_W, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Num_K_T, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Num_K_I, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox_OpTime.ResumeLayout(False)
        Me.GroupBox_OpTime.PerformLayout()
        CType(Me.Geschwindigkeit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        CType(Me.Offset_Axis, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage6.ResumeLayout(False)
        Me.TabPage6.PerformLayout()
        CType(Me.NumZ2Abs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumZ2Rel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumZ1Abs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NudZ1Rel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
