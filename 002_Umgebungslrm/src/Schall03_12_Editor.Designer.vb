<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Schall03_12_Editor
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label_LwN = New System.Windows.Forms.Label()
        Me.Label_LwD = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtB_NAME = New System.Windows.Forms.TextBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TxtB_Z1Rel = New System.Windows.Forms.TextBox()
        Me.TxtB_Z2Abs = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TxtB_Z2Rel = New System.Windows.Forms.TextBox()
        Me.TxtB_Z1Abs = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TxtB_ID = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.N_CORR_KLM = New System.Windows.Forms.NumericUpDown()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.C_CORR_BR = New System.Windows.Forms.ComboBox()
        Me.C_CORR_C2 = New System.Windows.Forms.ComboBox()
        Me.C_CORR_c1 = New System.Windows.Forms.ComboBox()
        Me.N_CORR_KLA = New System.Windows.Forms.NumericUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.N_CORR_KL = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TxtB_GROUP = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.N_VMAX = New System.Windows.Forms.NumericUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label23 = New System.Windows.Forms.Label()
        Me.TxtB_NR = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.N_CORR_KLM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_CORR_KLA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_CORR_KL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_VMAX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label_LwN)
        Me.GroupBox1.Controls.Add(Me.Label_LwD)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.TextBox4)
        Me.GroupBox1.Controls.Add(Me.TextBox5)
        Me.GroupBox1.Controls.Add(Me.TextBox6)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.TextBox3)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Controls.Add(Me.TextBox1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 64)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(566, 126)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Lw' dB(A)"
        '
        'Label_LwN
        '
        Me.Label_LwN.AutoSize = True
        Me.Label_LwN.Location = New System.Drawing.Point(331, 16)
        Me.Label_LwN.Name = "Label_LwN"
        Me.Label_LwN.Size = New System.Drawing.Size(10, 13)
        Me.Label_LwN.TabIndex = 37
        Me.Label_LwN.Text = "-"
        '
        'Label_LwD
        '
        Me.Label_LwD.AutoSize = True
        Me.Label_LwD.Location = New System.Drawing.Point(37, 21)
        Me.Label_LwD.Name = "Label_LwD"
        Me.Label_LwD.Size = New System.Drawing.Size(10, 13)
        Me.Label_LwD.TabIndex = 35
        Me.Label_LwD.Text = "-"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(286, 100)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(27, 13)
        Me.Label17.TabIndex = 42
        Me.Label17.Text = "5 m:"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(286, 74)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(27, 13)
        Me.Label18.TabIndex = 41
        Me.Label18.Text = "4 m:"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(286, 48)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(27, 13)
        Me.Label19.TabIndex = 40
        Me.Label19.Text = "0 m:"
        '
        'TextBox4
        '
        Me.TextBox4.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox4.Location = New System.Drawing.Point(319, 45)
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New System.Drawing.Size(245, 20)
        Me.TextBox4.TabIndex = 22
        Me.TextBox4.TabStop = False
        '
        'TextBox5
        '
        Me.TextBox5.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox5.Location = New System.Drawing.Point(319, 71)
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New System.Drawing.Size(245, 20)
        Me.TextBox5.TabIndex = 23
        Me.TextBox5.TabStop = False
        '
        'TextBox6
        '
        Me.TextBox6.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox6.Location = New System.Drawing.Point(319, 97)
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New System.Drawing.Size(245, 20)
        Me.TextBox6.TabIndex = 24
        Me.TextBox6.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(2, 100)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(27, 13)
        Me.Label12.TabIndex = 39
        Me.Label12.Text = "5 m:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(2, 74)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(27, 13)
        Me.Label10.TabIndex = 38
        Me.Label10.Text = "4 m:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(2, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(27, 13)
        Me.Label9.TabIndex = 38
        Me.Label9.Text = "0 m:"
        '
        'TextBox3
        '
        Me.TextBox3.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox3.Location = New System.Drawing.Point(35, 97)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New System.Drawing.Size(245, 20)
        Me.TextBox3.TabIndex = 21
        Me.TextBox3.TabStop = False
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.Location = New System.Drawing.Point(35, 71)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(245, 20)
        Me.TextBox2.TabIndex = 20
        Me.TextBox2.TabStop = False
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(35, 45)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(245, 20)
        Me.TextBox1.TabIndex = 19
        Me.TextBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(2, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 13)
        Me.Label2.TabIndex = 34
        Me.Label2.Text = "Tag:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(286, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Nacht:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 13)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "NAME:"
        '
        'TxtB_NAME
        '
        Me.TxtB_NAME.AcceptsReturn = True
        Me.TxtB_NAME.Location = New System.Drawing.Point(68, 12)
        Me.TxtB_NAME.Name = "TxtB_NAME"
        Me.TxtB_NAME.Size = New System.Drawing.Size(224, 20)
        Me.TxtB_NAME.TabIndex = 0
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.Button4)
        Me.GroupBox8.Controls.Add(Me.Label13)
        Me.GroupBox8.Controls.Add(Me.TxtB_Z1Rel)
        Me.GroupBox8.Controls.Add(Me.TxtB_Z2Abs)
        Me.GroupBox8.Controls.Add(Me.Label14)
        Me.GroupBox8.Controls.Add(Me.TxtB_Z2Rel)
        Me.GroupBox8.Controls.Add(Me.TxtB_Z1Abs)
        Me.GroupBox8.Controls.Add(Me.Label16)
        Me.GroupBox8.Controls.Add(Me.Label15)
        Me.GroupBox8.Location = New System.Drawing.Point(11, 519)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(357, 63)
        Me.GroupBox8.TabIndex = 55
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Geometry"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(252, 36)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(90, 21)
        Me.Button4.TabIndex = 17
        Me.Button4.Text = "Edit Geometry"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(6, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 13)
        Me.Label13.TabIndex = 56
        Me.Label13.Text = "Z1Rel (m):"
        '
        'TxtB_Z1Rel
        '
        Me.TxtB_Z1Rel.Location = New System.Drawing.Point(65, 12)
        Me.TxtB_Z1Rel.Name = "TxtB_Z1Rel"
        Me.TxtB_Z1Rel.Size = New System.Drawing.Size(43, 20)
        Me.TxtB_Z1Rel.TabIndex = 13
        '
        'TxtB_Z2Abs
        '
        Me.TxtB_Z2Abs.Location = New System.Drawing.Point(188, 40)
        Me.TxtB_Z2Abs.Name = "TxtB_Z2Abs"
        Me.TxtB_Z2Abs.Size = New System.Drawing.Size(43, 20)
        Me.TxtB_Z2Abs.TabIndex = 16
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 41)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(58, 13)
        Me.Label14.TabIndex = 58
        Me.Label14.Text = "Z1Abs (m):"
        '
        'TxtB_Z2Rel
        '
        Me.TxtB_Z2Rel.Location = New System.Drawing.Point(188, 13)
        Me.TxtB_Z2Rel.Name = "TxtB_Z2Rel"
        Me.TxtB_Z2Rel.Size = New System.Drawing.Size(43, 20)
        Me.TxtB_Z2Rel.TabIndex = 14
        '
        'TxtB_Z1Abs
        '
        Me.TxtB_Z1Abs.Location = New System.Drawing.Point(66, 38)
        Me.TxtB_Z1Abs.Name = "TxtB_Z1Abs"
        Me.TxtB_Z1Abs.Size = New System.Drawing.Size(43, 20)
        Me.TxtB_Z1Abs.TabIndex = 15
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(126, 43)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(58, 13)
        Me.Label16.TabIndex = 59
        Me.Label16.Text = "Z2Abs (m):"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(126, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 13)
        Me.Label15.TabIndex = 57
        Me.Label15.Text = "Z2Rel (m):"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'TxtB_ID
        '
        Me.TxtB_ID.Location = New System.Drawing.Point(82, 221)
        Me.TxtB_ID.Name = "TxtB_ID"
        Me.TxtB_ID.Size = New System.Drawing.Size(89, 20)
        Me.TxtB_ID.TabIndex = 4
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.N_CORR_KLM)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.C_CORR_BR)
        Me.GroupBox2.Controls.Add(Me.C_CORR_C2)
        Me.GroupBox2.Controls.Add(Me.C_CORR_c1)
        Me.GroupBox2.Controls.Add(Me.N_CORR_KLA)
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.N_CORR_KL)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 251)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(567, 99)
        Me.GroupBox2.TabIndex = 7
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Zuschläge"
        '
        'N_CORR_KLM
        '
        Me.N_CORR_KLM.Location = New System.Drawing.Point(525, 32)
        Me.N_CORR_KLM.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.N_CORR_KLM.Minimum = New Decimal(New Integer() {6, 0, 0, -2147483648})
        Me.N_CORR_KLM.Name = "N_CORR_KLM"
        Me.N_CORR_KLM.Size = New System.Drawing.Size(35, 20)
        Me.N_CORR_KLM.TabIndex = 10
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(522, 16)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(32, 13)
        Me.Label22.TabIndex = 52
        Me.Label22.Text = "KLM:"
        '
        'C_CORR_BR
        '
        Me.C_CORR_BR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.C_CORR_BR.FormattingEnabled = True
        Me.C_CORR_BR.Items.AddRange(New Object() {"0. Keine Brücke", "1. Mit stählernem Überbau (Tab. 9, Z. 1)", "2. Mit stählernem Überbau, Schotter (Tab. 9, Z. 2)", "3. Mit massiver Platte, Schotter (Tab. 9, Z. 3)", "4. Feste Fahrbahn (Tab. 9, Z. 4)"})
        Me.C_CORR_BR.Location = New System.Drawing.Point(286, 31)
        Me.C_CORR_BR.Name = "C_CORR_BR"
        Me.C_CORR_BR.Size = New System.Drawing.Size(233, 21)
        Me.C_CORR_BR.TabIndex = 9
        '
        'C_CORR_C2
        '
        Me.C_CORR_C2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.C_CORR_C2.FormattingEnabled = True
        Me.C_CORR_C2.Items.AddRange(New Object() {"0. Keine ", "1. Besonders überwachtes Gleis (büG)", "2. Schienenstegdämpfer", "3. Schienenstegabschirmung", "4. Schienenstegdämpfer + (büG)", "5. Schienenstegabschirmung + (büG)"})
        Me.C_CORR_C2.Location = New System.Drawing.Point(9, 73)
        Me.C_CORR_C2.Name = "C_CORR_C2"
        Me.C_CORR_C2.Size = New System.Drawing.Size(271, 21)
        Me.C_CORR_C2.TabIndex = 8
        '
        'C_CORR_c1
        '
        Me.C_CORR_c1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.C_CORR_c1.FormattingEnabled = True
        Me.C_CORR_c1.Items.AddRange(New Object() {"0. Schwellengleis im Schotterbett", "1. Feste Fahrbahn", "2. Feste Fahrbahn mit Absorber", "3. Bahnübergang"})
        Me.C_CORR_c1.Location = New System.Drawing.Point(9, 31)
        Me.C_CORR_c1.Name = "C_CORR_c1"
        Me.C_CORR_c1.Size = New System.Drawing.Size(271, 21)
        Me.C_CORR_c1.TabIndex = 7
        '
        'N_CORR_KLA
        '
        Me.N_CORR_KLA.Location = New System.Drawing.Point(352, 74)
        Me.N_CORR_KLA.Maximum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.N_CORR_KLA.Minimum = New Decimal(New Integer() {3, 0, 0, -2147483648})
        Me.N_CORR_KLA.Name = "N_CORR_KLA"
        Me.N_CORR_KLA.Size = New System.Drawing.Size(54, 20)
        Me.N_CORR_KLA.TabIndex = 12
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(351, 56)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(30, 13)
        Me.Label20.TabIndex = 51
        Me.Label20.Text = "KLA:"
        '
        'N_CORR_KL
        '
        Me.N_CORR_KL.Location = New System.Drawing.Point(289, 74)
        Me.N_CORR_KL.Name = "N_CORR_KL"
        Me.N_CORR_KL.Size = New System.Drawing.Size(54, 20)
        Me.N_CORR_KL.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 57)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(195, 13)
        Me.Label8.TabIndex = 48
        Me.Label8.Text = "Korrektur c2, Schallminderung am Gleis:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(286, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(44, 13)
        Me.Label7.TabIndex = 49
        Me.Label7.Text = "Brücke:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(131, 13)
        Me.Label6.TabIndex = 47
        Me.Label6.Text = "Korrektur c1, Fahrbahnart:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(288, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(23, 13)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "KL:"
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(11, 357)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(567, 156)
        Me.DataGridView1.TabIndex = 54
        Me.DataGridView1.TabStop = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(530, 561)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(54, 21)
        Me.Button3.TabIndex = 18
        Me.Button3.Text = "OK"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(459, 561)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(57, 21)
        Me.Button5.TabIndex = 19
        Me.Button5.Text = "Cancel"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(197, 219)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(133, 23)
        Me.Button1.TabIndex = 5
        Me.Button1.Text = "Zugklassen..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 41)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(49, 13)
        Me.Label11.TabIndex = 32
        Me.Label11.Text = "GROUP:"
        '
        'TxtB_GROUP
        '
        Me.TxtB_GROUP.AcceptsReturn = True
        Me.TxtB_GROUP.Location = New System.Drawing.Point(68, 38)
        Me.TxtB_GROUP.Name = "TxtB_GROUP"
        Me.TxtB_GROUP.Size = New System.Drawing.Size(224, 20)
        Me.TxtB_GROUP.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(14, 224)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 13)
        Me.Label3.TabIndex = 43
        Me.Label3.Text = "Emission ID:"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(17, 196)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(87, 17)
        Me.CheckBox1.TabIndex = 3
        Me.CheckBox1.Text = "Straßenbahn"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'N_VMAX
        '
        Me.N_VMAX.Location = New System.Drawing.Point(522, 221)
        Me.N_VMAX.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.N_VMAX.Name = "N_VMAX"
        Me.N_VMAX.Size = New System.Drawing.Size(54, 20)
        Me.N_VMAX.TabIndex = 6
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(446, 224)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(70, 13)
        Me.Label21.TabIndex = 45
        Me.Label21.Text = "Vmax (km/h):"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(295, 15)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(26, 13)
        Me.Label23.TabIndex = 31
        Me.Label23.Text = "NR:"
        '
        'TxtB_NR
        '
        Me.TxtB_NR.AcceptsReturn = True
        Me.TxtB_NR.Location = New System.Drawing.Point(331, 12)
        Me.TxtB_NR.Name = "TxtB_NR"
        Me.TxtB_NR.Size = New System.Drawing.Size(224, 20)
        Me.TxtB_NR.TabIndex = 1
        '
        'Schall03_12_Editor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(591, 588)
        Me.Controls.Add(Me.TxtB_NR)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.N_VMAX)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.TxtB_GROUP)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TxtB_ID)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtB_NAME)
        Me.KeyPreview = True
        Me.Name = "Schall03_12_Editor"
        Me.Text = "Schall03_12_Editor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.N_CORR_KLM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_CORR_KLA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_CORR_KL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_VMAX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxtB_NAME As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TxtB_Z1Rel As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_Z2Abs As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TxtB_Z2Rel As System.Windows.Forms.TextBox
    Friend WithEvents TxtB_Z1Abs As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents TxtB_ID As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents N_CORR_KL As System.Windows.Forms.NumericUpDown
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TxtB_GROUP As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents N_CORR_KLA As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents C_CORR_C2 As System.Windows.Forms.ComboBox
    Friend WithEvents C_CORR_c1 As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents C_CORR_BR As System.Windows.Forms.ComboBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents N_VMAX As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_CORR_KLM As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Label_LwN As System.Windows.Forms.Label
    Friend WithEvents Label_LwD As System.Windows.Forms.Label
    Friend WithEvents TxtB_NR As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
End Class
