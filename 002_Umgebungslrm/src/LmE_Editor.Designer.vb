<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LmE_Editor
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
        Me.TxtB_LmE_D = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TxtB_LmE_E = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TxtB_LmE_N = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TxtB_Comment = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtB_DTV = New System.Windows.Forms.TextBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TxtB_p_N = New System.Windows.Forms.TextBox()
        Me.TxtB_p_E = New System.Windows.Forms.TextBox()
        Me.TxtB_p_D = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TxtB_M_N = New System.Windows.Forms.TextBox()
        Me.TxtB_M_E = New System.Windows.Forms.TextBox()
        Me.TxtB_M_D = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Nud_DSTRO = New System.Windows.Forms.NumericUpDown()
        Me.ComboBox2 = New System.Windows.Forms.ComboBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TxtB_V_Truck_N = New System.Windows.Forms.TextBox()
        Me.TxtB_V_Car_N = New System.Windows.Forms.TextBox()
        Me.TxtB_V_Truck = New System.Windows.Forms.TextBox()
        Me.TxtB_V_Car = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.TxtB_Slope = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.TxtB_Drefl = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.TxtB_SCS = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TxtB_Z1Rel = New System.Windows.Forms.TextBox()
        Me.TxtB_Z2Abs = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TxtB_Z2Rel = New System.Windows.Forms.TextBox()
        Me.TxtB_Z1Abs = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.SR = New System.Windows.Forms.NumericUpDown()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.TxtB_GROUP = New System.Windows.Forms.TextBox()
        Me.TxtB_NR = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.Nud_DSTRO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox9.SuspendLayout()
        CType(Me.SR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TxtB_LmE_D
        '
        Me.TxtB_LmE_D.Location = New System.Drawing.Point(41, 13)
        Me.TxtB_LmE_D.Name = "TxtB_LmE_D"
        Me.TxtB_LmE_D.Size = New System.Drawing.Size(42, 20)
        Me.TxtB_LmE_D.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Day:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(109, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(49, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Evening:"
        '
        'TxtB_LmE_E
        '
        Me.TxtB_LmE_E.Location = New System.Drawing.Point(164, 13)
        Me.TxtB_LmE_E.Name = "TxtB_LmE_E"
        Me.TxtB_LmE_E.Size = New System.Drawing.Size(42, 20)
        Me.TxtB_LmE_E.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(235, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Night:"
        '
        'TxtB_LmE_N
        '
        Me.TxtB_LmE_N.Location = New System.Drawing.Point(270, 13)
        Me.TxtB_LmE_N.Name = "TxtB_LmE_N"
        Me.TxtB_LmE_N.Size = New System.Drawing.Size(42, 20)
        Me.TxtB_LmE_N.TabIndex = 5
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(300, 536)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(55, 25)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(230, 536)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(55, 25)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TxtB_Comment
        '
        Me.TxtB_Comment.AcceptsReturn = True
        Me.TxtB_Comment.Location = New System.Drawing.Point(69, 38)
        Me.TxtB_Comment.Name = "TxtB_Comment"
        Me.TxtB_Comment.Size = New System.Drawing.Size(286, 20)
        Me.TxtB_Comment.TabIndex = 9
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "NAME:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TxtB_LmE_D)
        Me.GroupBox1.Controls.Add(Me.TxtB_LmE_E)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TxtB_LmE_N)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 104)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(346, 42)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(9, 94)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(75, 17)
        Me.RadioButton1.TabIndex = 12
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "LmE dB(A)"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ComboBox1)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.TxtB_DTV)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 163)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(346, 36)
        Me.GroupBox2.TabIndex = 13
        Me.GroupBox2.TabStop = False
        '
        'ComboBox1
        '
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(190, 11)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(124, 21)
        Me.ComboBox1.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(119, 14)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(63, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Road Type:"
        '
        'TxtB_DTV
        '
        Me.TxtB_DTV.Location = New System.Drawing.Point(9, 11)
        Me.TxtB_DTV.Name = "TxtB_DTV"
        Me.TxtB_DTV.Size = New System.Drawing.Size(54, 20)
        Me.TxtB_DTV.TabIndex = 0
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(9, 151)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(96, 17)
        Me.RadioButton2.TabIndex = 14
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Counts, MDTD"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(9, 214)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(109, 17)
        Me.RadioButton3.TabIndex = 15
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "Exact Count Data"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TxtB_p_N)
        Me.GroupBox3.Controls.Add(Me.TxtB_p_E)
        Me.GroupBox3.Controls.Add(Me.TxtB_p_D)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.TxtB_M_N)
        Me.GroupBox3.Controls.Add(Me.TxtB_M_E)
        Me.GroupBox3.Controls.Add(Me.TxtB_M_D)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 223)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(346, 86)
        Me.GroupBox3.TabIndex = 16
        Me.GroupBox3.TabStop = False
        '
        'TxtB_p_N
        '
        Me.TxtB_p_N.Location = New System.Drawing.Point(267, 58)
        Me.TxtB_p_N.Name = "TxtB_p_N"
        Me.TxtB_p_N.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_p_N.TabIndex = 10
        '
        'TxtB_p_E
        '
        Me.TxtB_p_E.Location = New System.Drawing.Point(209, 58)
        Me.TxtB_p_E.Name = "TxtB_p_E"
        Me.TxtB_p_E.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_p_E.TabIndex = 9
        '
        'TxtB_p_D
        '
        Me.TxtB_p_D.Location = New System.Drawing.Point(149, 58)
        Me.TxtB_p_D.Name = "TxtB_p_D"
        Me.TxtB_p_D.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_p_D.TabIndex = 8
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(6, 61)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(124, 13)
        Me.Label10.TabIndex = 7
        Me.Label10.Text = "Percentage Trucks p(%):"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 35)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(122, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "No of Vehicles/Hour: M "
        '
        'TxtB_M_N
        '
        Me.TxtB_M_N.Location = New System.Drawing.Point(267, 32)
        Me.TxtB_M_N.Name = "TxtB_M_N"
        Me.TxtB_M_N.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_M_N.TabIndex = 5
        '
        'TxtB_M_E
        '
        Me.TxtB_M_E.AcceptsReturn = True
        Me.TxtB_M_E.Location = New System.Drawing.Point(209, 32)
        Me.TxtB_M_E.Name = "TxtB_M_E"
        Me.TxtB_M_E.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_M_E.TabIndex = 4
        '
        'TxtB_M_D
        '
        Me.TxtB_M_D.Location = New System.Drawing.Point(149, 32)
        Me.TxtB_M_D.Name = "TxtB_M_D"
        Me.TxtB_M_D.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_M_D.TabIndex = 3
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(267, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Night"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(206, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Evening"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(146, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(26, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Day"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.Nud_DSTRO)
        Me.GroupBox4.Controls.Add(Me.ComboBox2)
        Me.GroupBox4.Location = New System.Drawing.Point(9, 315)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(158, 90)
        Me.GroupBox4.TabIndex = 17
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Road Surface"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(6, 66)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(48, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "DSTRO:"
        '
        'Nud_DSTRO
        '
        Me.Nud_DSTRO.DecimalPlaces = 1
        Me.Nud_DSTRO.Location = New System.Drawing.Point(96, 64)
        Me.Nud_DSTRO.Minimum = New Decimal(New Integer() {100, 0, 0, -2147483648})
        Me.Nud_DSTRO.Name = "Nud_DSTRO"
        Me.Nud_DSTRO.Size = New System.Drawing.Size(56, 20)
        Me.Nud_DSTRO.TabIndex = 1
        '
        'ComboBox2
        '
        Me.ComboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBox2.Location = New System.Drawing.Point(6, 15)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(146, 21)
        Me.ComboBox2.TabIndex = 0
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label21)
        Me.GroupBox5.Controls.Add(Me.Label20)
        Me.GroupBox5.Controls.Add(Me.TxtB_V_Truck_N)
        Me.GroupBox5.Controls.Add(Me.TxtB_V_Car_N)
        Me.GroupBox5.Controls.Add(Me.TxtB_V_Truck)
        Me.GroupBox5.Controls.Add(Me.TxtB_V_Car)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Location = New System.Drawing.Point(173, 315)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(182, 90)
        Me.GroupBox5.TabIndex = 18
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Speed Limit (km/h)"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(121, 23)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(32, 13)
        Me.Label21.TabIndex = 14
        Me.Label21.Text = "Night"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(70, 23)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(26, 13)
        Me.Label20.TabIndex = 13
        Me.Label20.Text = "Day"
        '
        'TxtB_V_Truck_N
        '
        Me.TxtB_V_Truck_N.AcceptsReturn = True
        Me.TxtB_V_Truck_N.Location = New System.Drawing.Point(121, 61)
        Me.TxtB_V_Truck_N.Name = "TxtB_V_Truck_N"
        Me.TxtB_V_Truck_N.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_V_Truck_N.TabIndex = 12
        '
        'TxtB_V_Car_N
        '
        Me.TxtB_V_Car_N.AcceptsReturn = True
        Me.TxtB_V_Car_N.Location = New System.Drawing.Point(121, 39)
        Me.TxtB_V_Car_N.Name = "TxtB_V_Car_N"
        Me.TxtB_V_Car_N.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_V_Car_N.TabIndex = 11
        '
        'TxtB_V_Truck
        '
        Me.TxtB_V_Truck.Location = New System.Drawing.Point(71, 61)
        Me.TxtB_V_Truck.Name = "TxtB_V_Truck"
        Me.TxtB_V_Truck.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_V_Truck.TabIndex = 10
        '
        'TxtB_V_Car
        '
        Me.TxtB_V_Car.AcceptsReturn = True
        Me.TxtB_V_Car.Location = New System.Drawing.Point(71, 39)
        Me.TxtB_V_Car.Name = "TxtB_V_Car"
        Me.TxtB_V_Car.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_V_Car.TabIndex = 9
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 64)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(38, 13)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Truck:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(6, 42)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(26, 13)
        Me.Label11.TabIndex = 0
        Me.Label11.Text = "Car:"
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.TxtB_Slope)
        Me.GroupBox6.Location = New System.Drawing.Point(9, 411)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(83, 50)
        Me.GroupBox6.TabIndex = 19
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Gradient (%)"
        '
        'TxtB_Slope
        '
        Me.TxtB_Slope.Location = New System.Drawing.Point(9, 19)
        Me.TxtB_Slope.Name = "TxtB_Slope"
        Me.TxtB_Slope.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_Slope.TabIndex = 10
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.Button3)
        Me.GroupBox7.Controls.Add(Me.TxtB_Drefl)
        Me.GroupBox7.Location = New System.Drawing.Point(97, 411)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(140, 50)
        Me.GroupBox7.TabIndex = 20
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Multiple Refl. Drefl  dB(A) "
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(57, 19)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(77, 22)
        Me.Button3.TabIndex = 12
        Me.Button3.Text = "Calc"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'TxtB_Drefl
        '
        Me.TxtB_Drefl.Location = New System.Drawing.Point(6, 21)
        Me.TxtB_Drefl.Name = "TxtB_Drefl"
        Me.TxtB_Drefl.Size = New System.Drawing.Size(45, 20)
        Me.TxtB_Drefl.TabIndex = 11
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Button4)
        Me.GroupBox8.Controls.Add(Me.TxtB_SCS)
        Me.GroupBox8.Controls.Add(Me.Label17)
        Me.GroupBox8.Controls.Add(Me.Label13)
        Me.GroupBox8.Controls.Add(Me.TxtB_Z1Rel)
        Me.GroupBox8.Controls.Add(Me.TxtB_Z2Abs)
        Me.GroupBox8.Controls.Add(Me.Label14)
        Me.GroupBox8.Controls.Add(Me.TxtB_Z2Rel)
        Me.GroupBox8.Controls.Add(Me.TxtB_Z1Abs)
        Me.GroupBox8.Controls.Add(Me.Label16)
        Me.GroupBox8.Controls.Add(Me.Label15)
        Me.GroupBox8.Location = New System.Drawing.Point(6, 467)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(349, 67)
        Me.GroupBox8.TabIndex = 21
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Geometry"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(227, 38)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(108, 21)
        Me.Button4.TabIndex = 58
        Me.Button4.Text = "Edit Geometry"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'TxtB_SCS
        '
        Me.TxtB_SCS.Location = New System.Drawing.Point(294, 12)
        Me.TxtB_SCS.Name = "TxtB_SCS"
        Me.TxtB_SCS.Size = New System.Drawing.Size(35, 20)
        Me.TxtB_SCS.TabIndex = 57
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(208, 17)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(48, 13)
        Me.Label17.TabIndex = 56
        Me.Label17.Text = "SCS (m):"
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
        'TxtB_Z1Rel
        '
        Me.TxtB_Z1Rel.Location = New System.Drawing.Point(65, 12)
        Me.TxtB_Z1Rel.Name = "TxtB_Z1Rel"
        Me.TxtB_Z1Rel.Size = New System.Drawing.Size(35, 20)
        Me.TxtB_Z1Rel.TabIndex = 49
        '
        'TxtB_Z2Abs
        '
        Me.TxtB_Z2Abs.Location = New System.Drawing.Point(167, 40)
        Me.TxtB_Z2Abs.Name = "TxtB_Z2Abs"
        Me.TxtB_Z2Abs.Size = New System.Drawing.Size(35, 20)
        Me.TxtB_Z2Abs.TabIndex = 55
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 41)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(58, 13)
        Me.Label14.TabIndex = 50
        Me.Label14.Text = "Z1Abs (m):"
        '
        'TxtB_Z2Rel
        '
        Me.TxtB_Z2Rel.Location = New System.Drawing.Point(167, 14)
        Me.TxtB_Z2Rel.Name = "TxtB_Z2Rel"
        Me.TxtB_Z2Rel.Size = New System.Drawing.Size(35, 20)
        Me.TxtB_Z2Rel.TabIndex = 54
        '
        'TxtB_Z1Abs
        '
        Me.TxtB_Z1Abs.Location = New System.Drawing.Point(66, 38)
        Me.TxtB_Z1Abs.Name = "TxtB_Z1Abs"
        Me.TxtB_Z1Abs.Size = New System.Drawing.Size(35, 20)
        Me.TxtB_Z1Abs.TabIndex = 51
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(105, 42)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(58, 13)
        Me.Label16.TabIndex = 53
        Me.Label16.Text = "Z2Abs (m):"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(105, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 13)
        Me.Label15.TabIndex = 52
        Me.Label15.Text = "Z2Rel (m):"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.SR)
        Me.GroupBox9.Controls.Add(Me.Label19)
        Me.GroupBox9.Location = New System.Drawing.Point(242, 411)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(113, 50)
        Me.GroupBox9.TabIndex = 27
        Me.GroupBox9.TabStop = False
        '
        'SR
        '
        Me.SR.DecimalPlaces = 1
        Me.SR.Location = New System.Drawing.Point(37, 19)
        Me.SR.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.SR.Minimum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.SR.Name = "SR"
        Me.SR.Size = New System.Drawing.Size(56, 20)
        Me.SR.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(6, 21)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(25, 13)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "SR:"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.Red
        Me.Label31.Location = New System.Drawing.Point(9, 545)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(65, 16)
        Me.Label31.TabIndex = 56
        Me.Label31.Text = "             -"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(6, 64)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(49, 13)
        Me.Label22.TabIndex = 57
        Me.Label22.Text = "GROUP:"
        '
        'TxtB_GROUP
        '
        Me.TxtB_GROUP.AcceptsReturn = True
        Me.TxtB_GROUP.Location = New System.Drawing.Point(69, 64)
        Me.TxtB_GROUP.Name = "TxtB_GROUP"
        Me.TxtB_GROUP.Size = New System.Drawing.Size(286, 20)
        Me.TxtB_GROUP.TabIndex = 58
        '
        'TxtB_NR
        '
        Me.TxtB_NR.AcceptsReturn = True
        Me.TxtB_NR.Location = New System.Drawing.Point(69, 12)
        Me.TxtB_NR.Name = "TxtB_NR"
        Me.TxtB_NR.Size = New System.Drawing.Size(286, 20)
        Me.TxtB_NR.TabIndex = 59
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(6, 15)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(26, 13)
        Me.Label23.TabIndex = 60
        Me.Label23.Text = "NR:"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.SystemColors.InactiveCaptionText
        Me.Label24.Location = New System.Drawing.Point(6, 42)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(0, 13)
        Me.Label24.TabIndex = 11
        '
        'LmE_Editor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(358, 568)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.TxtB_NR)
        Me.Controls.Add(Me.TxtB_GROUP)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.GroupBox9)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtB_Comment)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.KeyPreview = True
        Me.Name = "LmE_Editor"
        Me.Text = "Road Editor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        CType(Me.Nud_DSTRO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.SR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TxtB_LmE_D As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TxtB_LmE_E As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TxtB_LmE_N As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TxtB_Comment As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtB_DTV As System.Windows.Forms.TextBox
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TxtB_M_N As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_M_E As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_M_D As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TxtB_p_N As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_p_E As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_p_D As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ComboBox2 As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtB_V_Truck As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_V_Car As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents TxtB_Slope As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents TxtB_Drefl As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TxtB_Z1Rel As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_Z2Abs As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TxtB_Z2Rel As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_Z1Abs As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TxtB_SCS As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents TxtB_V_Truck_N As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_V_Car_N As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Nud_DSTRO As System.Windows.Forms.NumericUpDown
    Friend WithEvents GroupBox9 As System.Windows.Forms.GroupBox
    Friend WithEvents SR As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents TxtB_NR As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_GROUP As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
End Class
