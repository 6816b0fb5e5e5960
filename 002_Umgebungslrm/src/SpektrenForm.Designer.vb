<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SpektrenForm
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SpektrenForm))
        Me.Btn_Print = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSplitButton1 = New System.Windows.Forms.ToolStripSplitButton()
        Me.ImportBUndKXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectUsedSpectraToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToHtmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.CheckUIDsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CreateNewUIDsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportNorsonicToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportSinusCasellaCumulativeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportCsvToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportCsvToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripTextBox1 = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.ContextMenu_Spek = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MS_AddRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MS_InsertRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.MS_DelRow = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MS_Paste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.NormSpectrumToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToAweightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.ExportTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MeasTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ProgressTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ConnectTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SelectAllUnusedItemsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Btn_Print.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenu_Spek.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Btn_Print
        '
        Me.Btn_Print.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButton1, Me.ToolStripButton3, Me.ToolStripButton2, Me.ToolStripSplitButton1, Me.ToolStripTextBox1, Me.ToolStripButton4, Me.ToolStripButton5})
        Me.Btn_Print.Location = New System.Drawing.Point(0, 0)
        Me.Btn_Print.Name = "Btn_Print"
        Me.Btn_Print.Size = New System.Drawing.Size(864, 25)
        Me.Btn_Print.TabIndex = 3
        Me.Btn_Print.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "Print Preview"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = CType(resources.GetObject("ToolStripButton3.Image"), System.Drawing.Image)
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton3.Text = "Copy Selected Rows"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Image = CType(resources.GetObject("ToolStripButton2.Image"), System.Drawing.Image)
        Me.ToolStripButton2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Size = New System.Drawing.Size(90, 22)
        Me.ToolStripButton2.Text = "Disable Sorting"
        '
        'ToolStripSplitButton1
        '
        Me.ToolStripSplitButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripSplitButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportBUndKXMLToolStripMenuItem, Me.SelectUsedSpectraToolStripMenuItem, Me.SelectAllUnusedItemsToolStripMenuItem, Me.ExportToHtmlToolStripMenuItem, Me.ToolStripSeparator3, Me.CheckUIDsToolStripMenuItem, Me.CreateNewUIDsToolStripMenuItem, Me.ImportNorsonicToolStripMenuItem, Me.ImportSinusCasellaCumulativeToolStripMenuItem, Me.ImportCsvToolStripMenuItem, Me.ExportCsvToolStripMenuItem})
        Me.ToolStripSplitButton1.Image = CType(resources.GetObject("ToolStripSplitButton1.Image"), System.Drawing.Image)
        Me.ToolStripSplitButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripSplitButton1.Name = "ToolStripSplitButton1"
        Me.ToolStripSplitButton1.Size = New System.Drawing.Size(53, 22)
        Me.ToolStripSplitButton1.Text = "Extras"
        '
        'ImportBUndKXMLToolStripMenuItem
        '
        Me.ImportBUndKXMLToolStripMenuItem.Name = "ImportBUndKXMLToolStripMenuItem"
        Me.ImportBUndKXMLToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ImportBUndKXMLToolStripMenuItem.Text = "Import B && K (XML en)..."
        '
        'SelectUsedSpectraToolStripMenuItem
        '
        Me.SelectUsedSpectraToolStripMenuItem.Name = "SelectUsedSpectraToolStripMenuItem"
        Me.SelectUsedSpectraToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.SelectUsedSpectraToolStripMenuItem.Text = "Select all used Items"
        '
        'ExportToHtmlToolStripMenuItem
        '
        Me.ExportToHtmlToolStripMenuItem.Name = "ExportToHtmlToolStripMenuItem"
        Me.ExportToHtmlToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ExportToHtmlToolStripMenuItem.Text = "Export Html..."
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(262, 6)
        '
        'CheckUIDsToolStripMenuItem
        '
        Me.CheckUIDsToolStripMenuItem.Name = "CheckUIDsToolStripMenuItem"
        Me.CheckUIDsToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.CheckUIDsToolStripMenuItem.Text = "Check UIDs"
        '
        'CreateNewUIDsToolStripMenuItem
        '
        Me.CreateNewUIDsToolStripMenuItem.Name = "CreateNewUIDsToolStripMenuItem"
        Me.CreateNewUIDsToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.CreateNewUIDsToolStripMenuItem.Text = "Create New UID's"
        '
        'ImportNorsonicToolStripMenuItem
        '
        Me.ImportNorsonicToolStripMenuItem.Name = "ImportNorsonicToolStripMenuItem"
        Me.ImportNorsonicToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ImportNorsonicToolStripMenuItem.Text = "Import Norsonic"
        '
        'ImportSinusCasellaCumulativeToolStripMenuItem
        '
        Me.ImportSinusCasellaCumulativeToolStripMenuItem.Name = "ImportSinusCasellaCumulativeToolStripMenuItem"
        Me.ImportSinusCasellaCumulativeToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ImportSinusCasellaCumulativeToolStripMenuItem.Text = "Import Sinus (Casella, Cumulative)..."
        '
        'ImportCsvToolStripMenuItem
        '
        Me.ImportCsvToolStripMenuItem.Name = "ImportCsvToolStripMenuItem"
        Me.ImportCsvToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ImportCsvToolStripMenuItem.Text = "Import Csv..."
        '
        'ExportCsvToolStripMenuItem
        '
        Me.ExportCsvToolStripMenuItem.Name = "ExportCsvToolStripMenuItem"
        Me.ExportCsvToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.ExportCsvToolStripMenuItem.Text = "Export Csv..."
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Size = New System.Drawing.Size(100, 25)
        Me.ToolStripTextBox1.Text = "Search"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = CType(resources.GetObject("ToolStripButton4.Image"), System.Drawing.Image)
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton4.Text = "Previous"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton5.Image = CType(resources.GetObject("ToolStripButton5.Image"), System.Drawing.Image)
        Me.ToolStripButton5.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton5.Text = "Next"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(789, 505)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(63, 24)
        Me.Button2.TabIndex = 2
        Me.Button2.Text = "OK"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenu_Spek
        Me.DataGridView1.Location = New System.Drawing.Point(0, 28)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(864, 425)
        Me.DataGridView1.TabIndex = 0
        '
        'ContextMenu_Spek
        '
        Me.ContextMenu_Spek.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MS_AddRow, Me.MS_InsertRow, Me.MS_DelRow, Me.ToolStripSeparator1, Me.MS_Paste, Me.ToolStripSeparator2, Me.NormSpectrumToolStripMenuItem, Me.ToAweightToolStripMenuItem})
        Me.ContextMenu_Spek.Name = "ContextMenu"
        Me.ContextMenu_Spek.Size = New System.Drawing.Size(194, 148)
        '
        'MS_AddRow
        '
        Me.MS_AddRow.Name = "MS_AddRow"
        Me.MS_AddRow.Size = New System.Drawing.Size(193, 22)
        Me.MS_AddRow.Text = "Add New Row"
        '
        'MS_InsertRow
        '
        Me.MS_InsertRow.Name = "MS_InsertRow"
        Me.MS_InsertRow.Size = New System.Drawing.Size(193, 22)
        Me.MS_InsertRow.Text = "Insert New Row"
        '
        'MS_DelRow
        '
        Me.MS_DelRow.Name = "MS_DelRow"
        Me.MS_DelRow.Size = New System.Drawing.Size(193, 22)
        Me.MS_DelRow.Text = "Delete Row"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(190, 6)
        '
        'MS_Paste
        '
        Me.MS_Paste.Name = "MS_Paste"
        Me.MS_Paste.Size = New System.Drawing.Size(193, 22)
        Me.MS_Paste.Text = "Paste"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(190, 6)
        '
        'NormSpectrumToolStripMenuItem
        '
        Me.NormSpectrumToolStripMenuItem.Name = "NormSpectrumToolStripMenuItem"
        Me.NormSpectrumToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.NormSpectrumToolStripMenuItem.Text = "Correct to Sum Level..."
        '
        'ToAweightToolStripMenuItem
        '
        Me.ToAweightToolStripMenuItem.Name = "ToAweightToolStripMenuItem"
        Me.ToAweightToolStripMenuItem.Size = New System.Drawing.Size(193, 22)
        Me.ToAweightToolStripMenuItem.Text = "to A-weight"
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackgroundImage = CType(resources.GetObject("PictureBox1.BackgroundImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 459)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(300, 70)
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'ExportTimer
        '
        Me.ExportTimer.Enabled = True
        Me.ExportTimer.Interval = 1
        '
        'MeasTimer
        '
        Me.MeasTimer.Enabled = True
        Me.MeasTimer.Interval = 500
        '
        'ProgressTimer
        '
        Me.ProgressTimer.Enabled = True
        Me.ProgressTimer.Interval = 1000
        '
        'ConnectTimer
        '
        Me.ConnectTimer.Interval = 1000
        '
        'Button5
        '
        Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button5.Location = New System.Drawing.Point(789, 462)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(63, 24)
        Me.Button5.TabIndex = 11
        Me.Button5.Text = "Cancel"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Location = New System.Drawing.Point(327, 459)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(343, 70)
        Me.Panel1.TabIndex = 12
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(163, 52)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "Name:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(163, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(50, 13)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "Duration:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(163, 21)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(33, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Time:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 52)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "LAF95:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "LAFTmax:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "LAeq:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(3, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "-"
        '
        'SelectAllUnusedItemsToolStripMenuItem
        '
        Me.SelectAllUnusedItemsToolStripMenuItem.Name = "SelectAllUnusedItemsToolStripMenuItem"
        Me.SelectAllUnusedItemsToolStripMenuItem.Size = New System.Drawing.Size(265, 22)
        Me.SelectAllUnusedItemsToolStripMenuItem.Text = "Select all unused Items"
        '
        'SpektrenForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(864, 541)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Btn_Print)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.Button2)
        Me.Name = "SpektrenForm"
        Me.Text = "Sound Levels"
        Me.Btn_Print.ResumeLayout(False)
        Me.Btn_Print.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenu_Spek.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Btn_Print As System.Windows.Forms.ToolStrip
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ExportTimer As System.Windows.Forms.Timer
    Friend WithEvents MeasTimer As System.Windows.Forms.Timer
    Friend WithEvents ProgressTimer As System.Windows.Forms.Timer
    Friend WithEvents ConnectTimer As System.Windows.Forms.Timer
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenu_Spek As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MS_InsertRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MS_DelRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MS_AddRow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MS_Paste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ImportBUndKXMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectUsedSpectraToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToHtmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckUIDsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CreateNewUIDsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ToolStripTextBox1 As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NormSpectrumToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToAweightToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportNorsonicToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportSinusCasellaCumulativeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportCsvToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportCsvToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectAllUnusedItemsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
