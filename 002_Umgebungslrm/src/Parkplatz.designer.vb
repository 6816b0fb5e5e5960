<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Parkplatz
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
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.N_UD_LmE_N = New System.Windows.Forms.NumericUpDown()
        Me.N_UD_LmE_E = New System.Windows.Forms.NumericUpDown()
        Me.N_UD_LmE_D = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtB_Comment = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.NumUP_D_Z1Abs = New System.Windows.Forms.NumericUpDown()
        Me.NumUP_D_Z1Rel = New System.Windows.Forms.NumericUpDown()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.N_UpD_DP = New System.Windows.Forms.NumericUpDown()
        Me.N_UpD_f = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.N_UpD_N = New System.Windows.Forms.NumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.N_UpD_B_Bh_E = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.N_UpD_KStrO = New System.Windows.Forms.NumericUpDown()
        Me.N_UpD_B_Bh_N = New System.Windows.Forms.NumericUpDown()
        Me.N_UpD_B_Bh_D = New System.Windows.Forms.NumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Cmb_PType = New System.Windows.Forms.ComboBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.Cmb_Regulation = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.NumSTATUS = New System.Windows.Forms.NumericUpDown()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.SR = New System.Windows.Forms.NumericUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Cmb_Type = New System.Windows.Forms.ComboBox()
        Me.GroupBox_OpTime = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TBx_Min_D = New System.Windows.Forms.TextBox()
        Me.TBx_Min_N = New System.Windows.Forms.TextBox()
        Me.TBx_Min_E = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.DtpTime_N = New System.Windows.Forms.DateTimePicker()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.DtpTime_D = New System.Windows.Forms.DateTimePicker()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.DtpTime_E = New System.Windows.Forms.DateTimePicker()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.ChkB_USE_TE = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        CType(Me.N_UD_LmE_N, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_UD_LmE_E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_UD_LmE_D, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.NumUP_D_Z1Abs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumUP_D_Z1Rel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.N_UpD_DP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_UpD_f, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_UpD_N, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_UpD_B_Bh_E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_UpD_KStrO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_UpD_B_Bh_N, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_UpD_B_Bh_D, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.NumSTATUS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_OpTime.SuspendLayout()
        Me.SuspendLayout()
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(12, 161)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(109, 17)
        Me.RadioButton1.TabIndex = 16
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "LmE dB(A) Direct:"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.N_UD_LmE_N)
        Me.GroupBox1.Controls.Add(Me.N_UD_LmE_E)
        Me.GroupBox1.Controls.Add(Me.N_UD_LmE_D)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 170)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(371, 52)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'N_UD_LmE_N
        '
        Me.N_UD_LmE_N.DecimalPlaces = 1
        Me.N_UD_LmE_N.Location = New System.Drawing.Point(283, 19)
        Me.N_UD_LmE_N.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.N_UD_LmE_N.Name = "N_UD_LmE_N"
        Me.N_UD_LmE_N.Size = New System.Drawing.Size(54, 20)
        Me.N_UD_LmE_N.TabIndex = 8
        '
        'N_UD_LmE_E
        '
        Me.N_UD_LmE_E.DecimalPlaces = 1
        Me.N_UD_LmE_E.Location = New System.Drawing.Point(171, 20)
        Me.N_UD_LmE_E.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.N_UD_LmE_E.Name = "N_UD_LmE_E"
        Me.N_UD_LmE_E.Size = New System.Drawing.Size(54, 20)
        Me.N_UD_LmE_E.TabIndex = 7
        '
        'N_UD_LmE_D
        '
        Me.N_UD_LmE_D.DecimalPlaces = 1
        Me.N_UD_LmE_D.Location = New System.Drawing.Point(48, 20)
        Me.N_UD_LmE_D.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.N_UD_LmE_D.Name = "N_UD_LmE_D"
        Me.N_UD_LmE_D.Size = New System.Drawing.Size(54, 20)
        Me.N_UD_LmE_D.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Day:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(116, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Evening:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(242, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Night:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 13)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Comment:"
        '
        'TxtB_Comment
        '
        Me.TxtB_Comment.AcceptsReturn = True
        Me.TxtB_Comment.Location = New System.Drawing.Point(78, 34)
        Me.TxtB_Comment.Name = "TxtB_Comment"
        Me.TxtB_Comment.Size = New System.Drawing.Size(306, 20)
        Me.TxtB_Comment.TabIndex = 13
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(328, 661)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(55, 25)
        Me.Button1.TabIndex = 17
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.NumUP_D_Z1Abs)
        Me.GroupBox8.Controls.Add(Me.NumUP_D_Z1Rel)
        Me.GroupBox8.Controls.Add(Me.Button4)
        Me.GroupBox8.Controls.Add(Me.Label13)
        Me.GroupBox8.Controls.Add(Me.Label14)
        Me.GroupBox8.Location = New System.Drawing.Point(10, 369)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(258, 67)
        Me.GroupBox8.TabIndex = 22
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Geometry"
        '
        'NumUP_D_Z1Abs
        '
        Me.NumUP_D_Z1Abs.DecimalPlaces = 2
        Me.NumUP_D_Z1Abs.Location = New System.Drawing.Point(196, 14)
        Me.NumUP_D_Z1Abs.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumUP_D_Z1Abs.Name = "NumUP_D_Z1Abs"
        Me.NumUP_D_Z1Abs.Size = New System.Drawing.Size(59, 20)
        Me.NumUP_D_Z1Abs.TabIndex = 60
        '
        'NumUP_D_Z1Rel
        '
        Me.NumUP_D_Z1Rel.DecimalPlaces = 2
        Me.NumUP_D_Z1Rel.Location = New System.Drawing.Point(66, 14)
        Me.NumUP_D_Z1Rel.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.NumUP_D_Z1Rel.Name = "NumUP_D_Z1Rel"
        Me.NumUP_D_Z1Rel.Size = New System.Drawing.Size(59, 20)
        Me.NumUP_D_Z1Rel.TabIndex = 59
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(9, 40)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(90, 21)
        Me.Button4.TabIndex = 58
        Me.Button4.Text = "Edit Geometry"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 13)
        Me.Label13.TabIndex = 48
        Me.Label13.Text = "Z1Rel (m):"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(134, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(58, 13)
        Me.Label14.TabIndex = 50
        Me.Label14.Text = "Z1Abs (m):"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label15)
        Me.GroupBox2.Controls.Add(Me.N_UpD_DP)
        Me.GroupBox2.Controls.Add(Me.N_UpD_f)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.N_UpD_N)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.N_UpD_B_Bh_E)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.N_UpD_KStrO)
        Me.GroupBox2.Controls.Add(Me.N_UpD_B_Bh_N)
        Me.GroupBox2.Controls.Add(Me.N_UpD_B_Bh_D)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Cmb_PType)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 237)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(372, 126)
        Me.GroupBox2.TabIndex = 23
        Me.GroupBox2.TabStop = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(174, 76)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(16, 13)
        Me.Label15.TabIndex = 17
        Me.Label15.Text = "F:"
        '
        'N_UpD_DP
        '
        Me.N_UpD_DP.DecimalPlaces = 1
        Me.N_UpD_DP.Location = New System.Drawing.Point(312, 19)
        Me.N_UpD_DP.Name = "N_UpD_DP"
        Me.N_UpD_DP.Size = New System.Drawing.Size(52, 20)
        Me.N_UpD_DP.TabIndex = 16
        '
        'N_UpD_f
        '
        Me.N_UpD_f.DecimalPlaces = 2
        Me.N_UpD_f.Location = New System.Drawing.Point(196, 74)
        Me.N_UpD_f.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.N_UpD_f.Name = "N_UpD_f"
        Me.N_UpD_f.Size = New System.Drawing.Size(61, 20)
        Me.N_UpD_f.TabIndex = 15
        Me.N_UpD_f.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(83, 74)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(18, 13)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "N:"
        '
        'N_UpD_N
        '
        Me.N_UpD_N.DecimalPlaces = 1
        Me.N_UpD_N.Location = New System.Drawing.Point(106, 72)
        Me.N_UpD_N.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.N_UpD_N.Name = "N_UpD_N"
        Me.N_UpD_N.Size = New System.Drawing.Size(61, 20)
        Me.N_UpD_N.TabIndex = 13
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(263, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(18, 13)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "N:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(173, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(17, 13)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "E:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(85, 48)
        Me.Label9.Margin = New System.Windows.Forms.Padding(0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(18, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "D:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(8, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 13)
        Me.Label8.TabIndex = 9
        Me.Label8.Text = "Bew./(B*h):"
        '
        'N_UpD_B_Bh_E
        '
        Me.N_UpD_B_Bh_E.DecimalPlaces = 3
        Me.N_UpD_B_Bh_E.Location = New System.Drawing.Point(196, 46)
        Me.N_UpD_B_Bh_E.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.N_UpD_B_Bh_E.Name = "N_UpD_B_Bh_E"
        Me.N_UpD_B_Bh_E.Size = New System.Drawing.Size(61, 20)
        Me.N_UpD_B_Bh_E.TabIndex = 8
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 100)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 13)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "KStrO (dB):"
        '
        'N_UpD_KStrO
        '
        Me.N_UpD_KStrO.DecimalPlaces = 2
        Me.N_UpD_KStrO.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.N_UpD_KStrO.Location = New System.Drawing.Point(106, 98)
        Me.N_UpD_KStrO.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.N_UpD_KStrO.Name = "N_UpD_KStrO"
        Me.N_UpD_KStrO.Size = New System.Drawing.Size(61, 20)
        Me.N_UpD_KStrO.TabIndex = 6
        '
        'N_UpD_B_Bh_N
        '
        Me.N_UpD_B_Bh_N.DecimalPlaces = 3
        Me.N_UpD_B_Bh_N.Location = New System.Drawing.Point(287, 46)
        Me.N_UpD_B_Bh_N.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.N_UpD_B_Bh_N.Name = "N_UpD_B_Bh_N"
        Me.N_UpD_B_Bh_N.Size = New System.Drawing.Size(61, 20)
        Me.N_UpD_B_Bh_N.TabIndex = 5
        '
        'N_UpD_B_Bh_D
        '
        Me.N_UpD_B_Bh_D.DecimalPlaces = 3
        Me.N_UpD_B_Bh_D.Location = New System.Drawing.Point(106, 46)
        Me.N_UpD_B_Bh_D.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.N_UpD_B_Bh_D.Name = "N_UpD_B_Bh_D"
        Me.N_UpD_B_Bh_D.Size = New System.Drawing.Size(61, 20)
        Me.N_UpD_B_Bh_D.TabIndex = 4
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(44, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "P-Type:"
        '
        'Cmb_PType
        '
        Me.Cmb_PType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_PType.FormattingEnabled = True
        Me.Cmb_PType.Location = New System.Drawing.Point(88, 19)
        Me.Cmb_PType.Name = "Cmb_PType"
        Me.Cmb_PType.Size = New System.Drawing.Size(214, 21)
        Me.Cmb_PType.TabIndex = 1
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(11, 228)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(104, 17)
        Me.RadioButton2.TabIndex = 0
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "LmE Calculation:"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'Cmb_Regulation
        '
        Me.Cmb_Regulation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Regulation.FormattingEnabled = True
        Me.Cmb_Regulation.Location = New System.Drawing.Point(77, 96)
        Me.Cmb_Regulation.Name = "Cmb_Regulation"
        Me.Cmb_Regulation.Size = New System.Drawing.Size(306, 21)
        Me.Cmb_Regulation.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 102)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Calc Type:"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Info
        Me.TextBox1.Enabled = False
        Me.TextBox1.Location = New System.Drawing.Point(9, 574)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(374, 50)
        Me.TextBox1.TabIndex = 24
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(327, 630)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(55, 25)
        Me.Button2.TabIndex = 25
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.NumSTATUS)
        Me.GroupBox3.Controls.Add(Me.Label39)
        Me.GroupBox3.Controls.Add(Me.SR)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Location = New System.Drawing.Point(271, 369)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(111, 67)
        Me.GroupBox3.TabIndex = 26
        Me.GroupBox3.TabStop = False
        '
        'NumSTATUS
        '
        Me.NumSTATUS.Location = New System.Drawing.Point(58, 38)
        Me.NumSTATUS.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.NumSTATUS.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.NumSTATUS.Name = "NumSTATUS"
        Me.NumSTATUS.Size = New System.Drawing.Size(45, 20)
        Me.NumSTATUS.TabIndex = 57
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(6, 40)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(53, 13)
        Me.Label39.TabIndex = 56
        Me.Label39.Text = "STATUS:"
        '
        'SR
        '
        Me.SR.DecimalPlaces = 1
        Me.SR.Location = New System.Drawing.Point(47, 12)
        Me.SR.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.SR.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.SR.Name = "SR"
        Me.SR.Size = New System.Drawing.Size(56, 20)
        Me.SR.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(6, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(25, 13)
        Me.Label16.TabIndex = 0
        Me.Label16.Text = "SR:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Red
        Me.Label31.Location = New System.Drawing.Point(12, 689)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(60, 16)
        Me.Label31.TabIndex = 55
        Me.Label31.Text = "             "
        '
        'Cmb_Type
        '
        Me.Cmb_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_Type.FormattingEnabled = True
        Me.Cmb_Type.Location = New System.Drawing.Point(77, 123)
        Me.Cmb_Type.Name = "Cmb_Type"
        Me.Cmb_Type.Size = New System.Drawing.Size(306, 21)
        Me.Cmb_Type.TabIndex = 56
        Me.Cmb_Type.Visible = False
        '
        'GroupBox_OpTime
        '
        Me.GroupBox_OpTime.Controls.Add(Me.Label18)
        Me.GroupBox_OpTime.Controls.Add(Me.TBx_Min_D)
        Me.GroupBox_OpTime.Controls.Add(Me.TBx_Min_N)
        Me.GroupBox_OpTime.Controls.Add(Me.TBx_Min_E)
        Me.GroupBox_OpTime.Controls.Add(Me.Label19)
        Me.GroupBox_OpTime.Controls.Add(Me.DtpTime_N)
        Me.GroupBox_OpTime.Controls.Add(Me.Label20)
        Me.GroupBox_OpTime.Controls.Add(Me.DtpTime_D)
        Me.GroupBox_OpTime.Controls.Add(Me.Label21)
        Me.GroupBox_OpTime.Controls.Add(Me.Label23)
        Me.GroupBox_OpTime.Controls.Add(Me.Label24)
        Me.GroupBox_OpTime.Controls.Add(Me.Label25)
        Me.GroupBox_OpTime.Controls.Add(Me.DtpTime_E)
        Me.GroupBox_OpTime.Controls.Add(Me.Label26)
        Me.GroupBox_OpTime.Location = New System.Drawing.Point(10, 457)
        Me.GroupBox_OpTime.Name = "GroupBox_OpTime"
        Me.GroupBox_OpTime.Size = New System.Drawing.Size(242, 111)
        Me.GroupBox_OpTime.TabIndex = 57
        Me.GroupBox_OpTime.TabStop = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(79, 15)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(67, 13)
        Me.Label18.TabIndex = 40
        Me.Label18.Text = "Min          "
        '
        'TBx_Min_D
        '
        Me.TBx_Min_D.Location = New System.Drawing.Point(76, 31)
        Me.TBx_Min_D.Name = "TBx_Min_D"
        Me.TBx_Min_D.Size = New System.Drawing.Size(53, 20)
        Me.TBx_Min_D.TabIndex = 28
        '
        'TBx_Min_N
        '
        Me.TBx_Min_N.Location = New System.Drawing.Point(76, 83)
        Me.TBx_Min_N.Name = "TBx_Min_N"
        Me.TBx_Min_N.Size = New System.Drawing.Size(53, 20)
        Me.TBx_Min_N.TabIndex = 29
        '
        'TBx_Min_E
        '
        Me.TBx_Min_E.Location = New System.Drawing.Point(76, 57)
        Me.TBx_Min_E.Name = "TBx_Min_E"
        Me.TBx_Min_E.Size = New System.Drawing.Size(53, 20)
        Me.TBx_Min_E.TabIndex = 27
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(162, 14)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(63, 13)
        Me.Label19.TabIndex = 44
        Me.Label19.Text = " hh:mm:ss"
        '
        'DtpTime_N
        '
        Me.DtpTime_N.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.DtpTime_N.Location = New System.Drawing.Point(165, 82)
        Me.DtpTime_N.Name = "DtpTime_N"
        Me.DtpTime_N.ShowUpDown = True
        Me.DtpTime_N.Size = New System.Drawing.Size(71, 20)
        Me.DtpTime_N.TabIndex = 9
        Me.DtpTime_N.Value = New Date(2008, 1, 24, 0, 0, 0, 0)
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(134, 85)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(25, 13)
        Me.Label20.TabIndex = 43
        Me.Label20.Text = "<=>"
        '
        'DtpTime_D
        '
        Me.DtpTime_D.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.DtpTime_D.Location = New System.Drawing.Point(165, 30)
        Me.DtpTime_D.Name = "DtpTime_D"
        Me.DtpTime_D.ShowUpDown = True
        Me.DtpTime_D.Size = New System.Drawing.Size(71, 20)
        Me.DtpTime_D.TabIndex = 7
        Me.DtpTime_D.Value = New Date(2008, 1, 24, 0, 0, 0, 0)
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(134, 59)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(25, 13)
        Me.Label21.TabIndex = 42
        Me.Label21.Text = "<=>"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(8, 86)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(35, 13)
        Me.Label23.TabIndex = 6
        Me.Label23.Text = "Night:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(134, 33)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(25, 13)
        Me.Label24.TabIndex = 41
        Me.Label24.Text = "<=>"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(8, 60)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(62, 13)
        Me.Label25.TabIndex = 5
        Me.Label25.Text = "Recreation:"
        '
        'DtpTime_E
        '
        Me.DtpTime_E.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.DtpTime_E.Location = New System.Drawing.Point(165, 55)
        Me.DtpTime_E.Name = "DtpTime_E"
        Me.DtpTime_E.ShowUpDown = True
        Me.DtpTime_E.Size = New System.Drawing.Size(71, 20)
        Me.DtpTime_E.TabIndex = 8
        Me.DtpTime_E.Value = New Date(2008, 1, 24, 0, 0, 0, 0)
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(8, 34)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(29, 13)
        Me.Label26.TabIndex = 4
        Me.Label26.Text = "Day:"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(7, 126)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(34, 13)
        Me.Label17.TabIndex = 58
        Me.Label17.Text = "Type:"
        Me.Label17.Visible = False
        '
        'ChkB_USE_TE
        '
        Me.ChkB_USE_TE.AutoSize = True
        Me.ChkB_USE_TE.Location = New System.Drawing.Point(11, 448)
        Me.ChkB_USE_TE.Name = "ChkB_USE_TE"
        Me.ChkB_USE_TE.Size = New System.Drawing.Size(120, 17)
        Me.ChkB_USE_TE.TabIndex = 48
        Me.ChkB_USE_TE.Text = "Use Operating Time"
        Me.ChkB_USE_TE.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(7, 11)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(21, 13)
        Me.Label22.TabIndex = 60
        Me.Label22.Text = "Nr:"
        '
        'TextBox2
        '
        Me.TextBox2.AcceptsReturn = True
        Me.TextBox2.Location = New System.Drawing.Point(78, 8)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(306, 20)
        Me.TextBox2.TabIndex = 59
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(8, 63)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(39, 13)
        Me.Label27.TabIndex = 62
        Me.Label27.Text = "Group:"
        '
        'TextBox3
        '
        Me.TextBox3.AcceptsReturn = True
        Me.TextBox3.Location = New System.Drawing.Point(77, 60)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(306, 20)
        Me.TextBox3.TabIndex = 61
        '
        'TextBox4
        '
        Me.TextBox4.Location = New System.Drawing.Point(10, 630)
        Me.TextBox4.MaxLength = 255
        Me.TextBox4.Multiline = True
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(313, 56)
        Me.TextBox4.TabIndex = 63
        '
        'Parkplatz
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(390, 714)
        Me.Controls.Add(Me.TextBox4)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.ChkB_USE_TE)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.GroupBox_OpTime)
        Me.Controls.Add(Me.Cmb_Type)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TxtB_Comment)
        Me.Controls.Add(Me.Cmb_Regulation)
        Me.Name = "Parkplatz"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Parking lot"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.N_UD_LmE_N, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_UD_LmE_E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_UD_LmE_D, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.NumUP_D_Z1Abs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumUP_D_Z1Rel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.N_UpD_DP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_UpD_f, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_UpD_N, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_UpD_B_Bh_E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_UpD_KStrO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_UpD_B_Bh_N, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_UpD_B_Bh_D, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.NumSTATUS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_OpTime.ResumeLayout(False)
        Me.GroupBox_OpTime.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtB_Comment As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Cmb_Regulation As System.Windows.Forms.ComboBox
    Friend WithEvents Cmb_PType As System.Windows.Forms.ComboBox
    Friend WithEvents N_UD_LmE_D As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents N_UpD_B_Bh_N As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_UpD_B_Bh_D As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents N_UpD_KStrO As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_UpD_B_Bh_E As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents N_UpD_f As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents N_UpD_N As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_UD_LmE_N As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_UD_LmE_E As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_UpD_DP As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents NumUP_D_Z1Abs As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumUP_D_Z1Rel As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents SR As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Cmb_Type As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox_OpTime As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents TBx_Min_D As System.Windows.Forms.TextBox
    Friend WithEvents TBx_Min_N As System.Windows.Forms.TextBox
    Friend WithEvents TBx_Min_E As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents DtpTime_N As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents DtpTime_D As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents DtpTime_E As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ChkB_USE_TE As System.Windows.Forms.CheckBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents NumSTATUS As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
End Class
