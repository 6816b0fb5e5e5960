<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Schall03_Editor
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
        Me.N_LmE_N = New System.Windows.Forms.NumericUpDown()
        Me.N_Lme_E = New System.Windows.Forms.NumericUpDown()
        Me.N_Lme_D = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxtB_Comment = New System.Windows.Forms.TextBox()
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
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.TxtB_ID = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.N_Bonus = New System.Windows.Forms.NumericUpDown()
        Me.N_MehrfachRefl = New System.Windows.Forms.NumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.N_CORR_BR = New System.Windows.Forms.NumericUpDown()
        Me.N_CORR_CR = New System.Windows.Forms.NumericUpDown()
        Me.N_CORR_BA = New System.Windows.Forms.NumericUpDown()
        Me.N_CORR_CU = New System.Windows.Forms.NumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.N_LmE_N, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_Lme_E, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_Lme_D, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.N_Bonus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_MehrfachRefl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_CORR_BR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_CORR_CR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_CORR_BA, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.N_CORR_CU, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Location = New System.Drawing.Point(8, 42)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(75, 17)
        Me.RadioButton1.TabIndex = 16
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "LmE dB(A)"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.N_LmE_N)
        Me.GroupBox1.Controls.Add(Me.N_Lme_E)
        Me.GroupBox1.Controls.Add(Me.N_Lme_D)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 52)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(337, 42)
        Me.GroupBox1.TabIndex = 15
        Me.GroupBox1.TabStop = False
        '
        'N_LmE_N
        '
        Me.N_LmE_N.DecimalPlaces = 1
        Me.N_LmE_N.Location = New System.Drawing.Point(274, 14)
        Me.N_LmE_N.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.N_LmE_N.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.N_LmE_N.Name = "N_LmE_N"
        Me.N_LmE_N.Size = New System.Drawing.Size(56, 20)
        Me.N_LmE_N.TabIndex = 9
        '
        'N_Lme_E
        '
        Me.N_Lme_E.DecimalPlaces = 1
        Me.N_Lme_E.Location = New System.Drawing.Point(163, 14)
        Me.N_Lme_E.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.N_Lme_E.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.N_Lme_E.Name = "N_Lme_E"
        Me.N_Lme_E.Size = New System.Drawing.Size(56, 20)
        Me.N_Lme_E.TabIndex = 8
        '
        'N_Lme_D
        '
        Me.N_Lme_D.DecimalPlaces = 1
        Me.N_Lme_D.Location = New System.Drawing.Point(41, 14)
        Me.N_Lme_D.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.N_Lme_D.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.N_Lme_D.Name = "N_Lme_D"
        Me.N_Lme_D.Size = New System.Drawing.Size(56, 20)
        Me.N_Lme_D.TabIndex = 7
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
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(235, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(35, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Night:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(8, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 13)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Comment:"
        '
        'TxtB_Comment
        '
        Me.TxtB_Comment.AcceptsReturn = True
        Me.TxtB_Comment.Location = New System.Drawing.Point(68, 12)
        Me.TxtB_Comment.Name = "TxtB_Comment"
        Me.TxtB_Comment.Size = New System.Drawing.Size(277, 20)
        Me.TxtB_Comment.TabIndex = 13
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
        Me.GroupBox8.Location = New System.Drawing.Point(8, 239)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(337, 63)
        Me.GroupBox8.TabIndex = 22
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Geometry"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(240, 38)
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
        'TxtB_Z1Rel
        '
        Me.TxtB_Z1Rel.Location = New System.Drawing.Point(65, 12)
        Me.TxtB_Z1Rel.Name = "TxtB_Z1Rel"
        Me.TxtB_Z1Rel.Size = New System.Drawing.Size(43, 20)
        Me.TxtB_Z1Rel.TabIndex = 49
        '
        'TxtB_Z2Abs
        '
        Me.TxtB_Z2Abs.Location = New System.Drawing.Point(188, 40)
        Me.TxtB_Z2Abs.Name = "TxtB_Z2Abs"
        Me.TxtB_Z2Abs.Size = New System.Drawing.Size(43, 20)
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
        Me.TxtB_Z2Rel.Location = New System.Drawing.Point(188, 14)
        Me.TxtB_Z2Rel.Name = "TxtB_Z2Rel"
        Me.TxtB_Z2Rel.Size = New System.Drawing.Size(43, 20)
        Me.TxtB_Z2Rel.TabIndex = 54
        '
        'TxtB_Z1Abs
        '
        Me.TxtB_Z1Abs.Location = New System.Drawing.Point(66, 38)
        Me.TxtB_Z1Abs.Name = "TxtB_Z1Abs"
        Me.TxtB_Z1Abs.Size = New System.Drawing.Size(43, 20)
        Me.TxtB_Z1Abs.TabIndex = 51
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(126, 43)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(58, 13)
        Me.Label16.TabIndex = 53
        Me.Label16.Text = "Z2Abs (m):"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(126, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(56, 13)
        Me.Label15.TabIndex = 52
        Me.Label15.Text = "Z2Rel (m):"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(8, 109)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(83, 17)
        Me.RadioButton2.TabIndex = 23
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Emission ID:"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'TxtB_ID
        '
        Me.TxtB_ID.Location = New System.Drawing.Point(97, 108)
        Me.TxtB_ID.Name = "TxtB_ID"
        Me.TxtB_ID.Size = New System.Drawing.Size(89, 20)
        Me.TxtB_ID.TabIndex = 24
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.N_Bonus)
        Me.GroupBox2.Controls.Add(Me.N_MehrfachRefl)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.N_CORR_BR)
        Me.GroupBox2.Controls.Add(Me.N_CORR_CR)
        Me.GroupBox2.Controls.Add(Me.N_CORR_BA)
        Me.GroupBox2.Controls.Add(Me.N_CORR_CU)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 134)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(337, 99)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Zuschläge"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(196, 71)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(40, 13)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "Bonus:"
        '
        'N_Bonus
        '
        Me.N_Bonus.Increment = New Decimal(New Integer() {5, 0, 0, 0})
        Me.N_Bonus.Location = New System.Drawing.Point(262, 69)
        Me.N_Bonus.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.N_Bonus.Name = "N_Bonus"
        Me.N_Bonus.Size = New System.Drawing.Size(69, 20)
        Me.N_Bonus.TabIndex = 10
        '
        'N_MehrfachRefl
        '
        Me.N_MehrfachRefl.Location = New System.Drawing.Point(104, 67)
        Me.N_MehrfachRefl.Name = "N_MehrfachRefl"
        Me.N_MehrfachRefl.Size = New System.Drawing.Size(69, 20)
        Me.N_MehrfachRefl.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(4, 69)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(94, 13)
        Me.Label9.TabIndex = 8
        Me.Label9.Text = "Mehrfachreflexion:"
        '
        'N_CORR_BR
        '
        Me.N_CORR_BR.Increment = New Decimal(New Integer() {3, 0, 0, 0})
        Me.N_CORR_BR.Location = New System.Drawing.Point(261, 41)
        Me.N_CORR_BR.Maximum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.N_CORR_BR.Name = "N_CORR_BR"
        Me.N_CORR_BR.Size = New System.Drawing.Size(69, 20)
        Me.N_CORR_BR.TabIndex = 7
        '
        'N_CORR_CR
        '
        Me.N_CORR_CR.Location = New System.Drawing.Point(104, 40)
        Me.N_CORR_CR.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.N_CORR_CR.Name = "N_CORR_CR"
        Me.N_CORR_CR.Size = New System.Drawing.Size(69, 20)
        Me.N_CORR_CR.TabIndex = 6
        '
        'N_CORR_BA
        '
        Me.N_CORR_BA.Location = New System.Drawing.Point(261, 14)
        Me.N_CORR_BA.Maximum = New Decimal(New Integer() {5, 0, 0, 0})
        Me.N_CORR_BA.Minimum = New Decimal(New Integer() {2, 0, 0, -2147483648})
        Me.N_CORR_BA.Name = "N_CORR_BA"
        Me.N_CORR_BA.Size = New System.Drawing.Size(69, 20)
        Me.N_CORR_BA.TabIndex = 5
        '
        'N_CORR_CU
        '
        Me.N_CORR_CU.Location = New System.Drawing.Point(104, 14)
        Me.N_CORR_CU.Maximum = New Decimal(New Integer() {8, 0, 0, 0})
        Me.N_CORR_CU.Name = "N_CORR_CU"
        Me.N_CORR_CU.Size = New System.Drawing.Size(69, 20)
        Me.N_CORR_CU.TabIndex = 4
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(196, 43)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(44, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Brücke:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Bahnübergang:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(196, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 13)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Fahrbahn:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(43, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Radius:"
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(8, 308)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(338, 156)
        Me.DataGridView1.TabIndex = 27
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(292, 470)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(54, 21)
        Me.Button3.TabIndex = 29
        Me.Button3.Text = "OK"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(221, 470)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(57, 21)
        Me.Button5.TabIndex = 30
        Me.Button5.Text = "Cancel"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(212, 106)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(133, 23)
        Me.Button1.TabIndex = 31
        Me.Button1.Text = "Train Classes..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Schall03_Editor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(361, 510)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.TxtB_ID)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.GroupBox8)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxtB_Comment)
        Me.Name = "Schall03_Editor"
        Me.Text = "Schall03_Editor"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.N_LmE_N, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_Lme_E, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_Lme_D, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.N_Bonus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_MehrfachRefl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_CORR_BR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_CORR_CR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_CORR_BA, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.N_CORR_CU, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents N_CORR_BR As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_CORR_CR As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_CORR_BA As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_CORR_CU As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_Lme_D As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_LmE_N As System.Windows.Forms.NumericUpDown
    Friend WithEvents N_Lme_E As System.Windows.Forms.NumericUpDown
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents N_MehrfachRefl As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents N_Bonus As System.Windows.Forms.NumericUpDown
End Class
