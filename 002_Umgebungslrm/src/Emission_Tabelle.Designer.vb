<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Emission_Tabelle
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripComboBox1 = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.btn_duplicate = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton5 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton7 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton6 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton8 = New System.Windows.Forms.ToolStripButton()
        Me.Btn_Print = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton10 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton9 = New System.Windows.Forms.ToolStripSplitButton()
        Me.SinglePointToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerticalGridToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BuildingNoiseMapToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToHtmlToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CsvExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertSelectedSourcesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertAllSourcesFromActiveLayerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertAllSourcesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddRowBeforeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.Cmb_IPs = New System.Windows.Forms.ToolStripComboBox()
        Me.ToolStripLabel3 = New System.Windows.Forms.ToolStripLabel()
        Me.num_up_down = New ToolStripNumericUpDown()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.DataGridView3 = New System.Windows.Forms.DataGridView()
        Me.GES_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GES_Pegel_D = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GES_Pegel_E = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GES_Pegel_N = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Lde = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Lden = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GES_Z = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Y = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.ToolStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripComboBox1, Me.ToolStripButton1, Me.btn_duplicate, Me.ToolStripButton5, Me.ToolStripSeparator1, Me.ToolStripButton7, Me.ToolStripButton6, Me.ToolStripButton8, Me.ToolStripSeparator2, Me.ToolStripButton9, Me.Cmb_IPs, Me.Btn_Print, Me.ToolStripButton10, Me.ToolStripDropDownButton1, Me.ToolStripSeparator3, Me.ToolStripButton2, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripLabel3})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStripComboBox1.Name = "ToolStripComboBox1"
        Me.ToolStripComboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ToolStripComboBox1.ToolTipText = "Variant"
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton1.Text = "New variant"
        Me.ToolStripButton1.ToolTipText = "New variant"
        Me.btn_duplicate.Name = "btn_duplicate"
        Me.btn_duplicate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btn_duplicate.Text = "Duplicate variant"
        Me.btn_duplicate.ToolTipText = "Duplicate variant"
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton5.Text = "Delete variant"
        Me.ToolStripButton5.ToolTipText = "Delete variant"
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton7.Text = "Refresh table"
        Me.ToolStripButton7.ToolTipText = "Refresh table"
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton6.Text = "Sorting off"
        Me.ToolStripButton6.ToolTipText = "Sorting off"
        Me.ToolStripButton8.Name = "ToolStripButton8"
        Me.ToolStripButton8.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton8.Text = "Select on map"
        Me.ToolStripButton8.ToolTipText = "Select on map"
        Me.Btn_Print.Name = "Btn_Print"
        Me.Btn_Print.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Btn_Print.Text = "Print"
        Me.Btn_Print.ToolTipText = "Print"
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton10.Text = "Copy"
        Me.ToolStripButton10.ToolTipText = "Copy"
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton2.Text = "Min"
        Me.ToolStripButton2.ToolTipText = "Min"
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton3.Text = "Half"
        Me.ToolStripButton3.ToolTipText = "Half"
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton4.Text = "Max"
        Me.ToolStripButton4.ToolTipText = "Max"
        Me.ToolStripButton8.CheckOnClick = True
        Me.ToolStripButton3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripButton9.Text = "Calculation"
        Me.ToolStripButton9.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SinglePointToolStripMenuItem, Me.GridToolStripMenuItem, Me.VerticalGridToolStripMenuItem, Me.BuildingNoiseMapToolStripMenuItem})
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton1.Text = "Export"
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportToHtmlToolStripMenuItem, Me.CsvExportToolStripMenuItem})
        Me.SinglePointToolStripMenuItem.Name = "SinglePointToolStripMenuItem"
        Me.SinglePointToolStripMenuItem.Text = "Single point"
        Me.GridToolStripMenuItem.Name = "GridToolStripMenuItem"
        Me.GridToolStripMenuItem.Text = "Noise map"
        Me.VerticalGridToolStripMenuItem.Name = "VerticalGridToolStripMenuItem"
        Me.VerticalGridToolStripMenuItem.Text = "Vertical noise map"
        Me.BuildingNoiseMapToolStripMenuItem.Name = "BuildingNoiseMapToolStripMenuItem"
        Me.BuildingNoiseMapToolStripMenuItem.Text = "Building noise map"
        Me.ExportToHtmlToolStripMenuItem.Name = "ExportToHtmlToolStripMenuItem"
        Me.ExportToHtmlToolStripMenuItem.Text = "Export Html..."
        Me.CsvExportToolStripMenuItem.Name = "CsvExportToolStripMenuItem"
        Me.CsvExportToolStripMenuItem.Text = "Export CSV..."
        Me.InsertSelectedSourcesToolStripMenuItem.Name = "InsertSelectedSourcesToolStripMenuItem"
        Me.InsertSelectedSourcesToolStripMenuItem.Text = "Insert selected sources."
        Me.InsertAllSourcesFromActiveLayerToolStripMenuItem.Name = "InsertAllSourcesFromActiveLayerToolStripMenuItem"
        Me.InsertAllSourcesFromActiveLayerToolStripMenuItem.Text = "Insert all sources from active layer."
        Me.InsertAllSourcesToolStripMenuItem.Name = "InsertAllSourcesToolStripMenuItem"
        Me.InsertAllSourcesToolStripMenuItem.Text = "Insert all sources."
        Me.AddRowBeforeToolStripMenuItem.Name = "AddRowBeforeToolStripMenuItem"
        Me.AddRowBeforeToolStripMenuItem.Text = "Add row before."
        Me.AddAfterToolStripMenuItem.Name = "AddAfterToolStripMenuItem"
        Me.AddAfterToolStripMenuItem.Text = "Add row after."
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Text = "Delete row"
        Me.Cmb_IPs.Name = "Cmb_IPs"
        Me.Cmb_IPs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Cmb_IPs.ToolTipText = "Receiver"
        Me.ToolStripLabel3.Name = "ToolStripLabel3"
        Me.ToolStripLabel3.Text = "Opacity"
        Me.num_up_down.Name = "num_up_down"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertSelectedSourcesToolStripMenuItem, Me.InsertAllSourcesFromActiveLayerToolStripMenuItem, Me.InsertAllSourcesToolStripMenuItem, Me.AddRowBeforeToolStripMenuItem, Me.AddAfterToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DataGridView1)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Text = "Emission"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.DataGridView2)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Text = "Immission"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.DataGridView3)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Text = "Results"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label1)
        Me.TabPage4.Controls.Add(Me.Button4)
        Me.TabPage4.Controls.Add(Me.Button2)
        Me.TabPage4.Controls.Add(Me.Button3)
        Me.TabPage4.Controls.Add(Me.Label2)
        Me.TabPage4.Controls.Add(Me.Button5)
        Me.TabPage4.Controls.Add(Me.Button6)
        Me.TabPage4.Controls.Add(Me.Button7)
        Me.TabPage4.Controls.Add(Me.Label3)
        Me.TabPage4.Controls.Add(Me.Button1)
        Me.TabPage4.Controls.Add(Me.Button8)
        Me.TabPage4.Controls.Add(Me.Button9)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Text = "Table settings"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'DataGridView2
        '
        Me.DataGridView2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'DataGridView3
        '
        Me.DataGridView3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.AllowUserToAddRows = False
        Me.DataGridView3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.AllowDrop = True
        Me.DataGridView1.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridView3.ReadOnly = True
        Me.DataGridView3.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.GES_Name, Me.GES_Pegel_D, Me.GES_Pegel_E, Me.GES_Pegel_N, Me.Lde, Me.Lden, Me.GES_Z, Me.X, Me.Y})
        Me.GES_Name.Name = "GES_Name"
        Me.GES_Name.HeaderText = "Name"
        Me.GES_Pegel_D.Name = "GES_Pegel_D"
        Me.GES_Pegel_D.HeaderText = "Ld"
        Me.GES_Pegel_E.Name = "GES_Pegel_E"
        Me.GES_Pegel_E.HeaderText = "Le"
        Me.GES_Pegel_N.Name = "GES_Pegel_N"
        Me.GES_Pegel_N.HeaderText = "Ln"
        Me.Lde.Name = "Lde"
        Me.Lde.HeaderText = "Lde"
        Me.Lden.Name = "Lden"
        Me.Lden.HeaderText = "Lden"
        Me.GES_Z.Name = "GES_Z"
        Me.GES_Z.HeaderText = "Z"
        Me.X.Name = "X"
        Me.X.HeaderText = "x"
        Me.Y.Name = "Y"
        Me.Y.HeaderText = "y"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Emission"
        Me.Button4.Location = New System.Drawing.Point(110, 15)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(90, 25)
        Me.Button4.Text = "Columns..."
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button2.Location = New System.Drawing.Point(210, 15)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(90, 25)
        Me.Button2.Text = "Load..."
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button3.Location = New System.Drawing.Point(310, 15)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(90, 25)
        Me.Button3.Text = "Save..."
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Immission"
        Me.Button5.Location = New System.Drawing.Point(110, 55)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(90, 25)
        Me.Button5.Text = "Columns..."
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button6.Location = New System.Drawing.Point(210, 55)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(90, 25)
        Me.Button6.Text = "Load..."
        Me.Button6.UseVisualStyleBackColor = True
        Me.Button7.Location = New System.Drawing.Point(310, 55)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(90, 25)
        Me.Button7.Text = "Save..."
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(15, 100)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Sum"
        Me.Button1.Location = New System.Drawing.Point(110, 95)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(90, 25)
        Me.Button1.Text = "Columns..."
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button8.Location = New System.Drawing.Point(210, 95)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(90, 25)
        Me.Button8.Text = "Load..."
        Me.Button8.UseVisualStyleBackColor = True
        Me.Button9.Location = New System.Drawing.Point(310, 95)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(90, 25)
        Me.Button9.Text = "Save..."
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Emission_Tabelle
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 450)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "Emission_Tabelle"
        Me.Text = "Variants"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents btn_duplicate As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripLabel3 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents Btn_Print As System.Windows.Forms.ToolStripButton
    Friend WithEvents SinglePointToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalGridToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuildingNoiseMapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertSelectedSourcesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertAllSourcesFromActiveLayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertAllSourcesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddRowBeforeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddAfterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportToHtmlToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button

    ''' <summary>
    ''' Size of the window (toolbar only, lower half or whole map area). Form1 reapplies it through
    ''' SetView when its own size changes.
    ''' </summary>
    Public Actual_View_Mode As ViewMode = ViewMode.Half
    Private UID_vor_CellEdit As String = ""
    Private mouseLocation As DataGridViewCellEventArgs
    Private dragBoxFromMouseDown As Rectangle = Rectangle.Empty
    Private rowIndexFromMouseDown As Integer = -1
    ''' <summary>
    ''' Symbol of the object type of the current row's layer, drawn in the grid's top left corner.
    ''' </summary>
    Private LayerImage As Image

    ''' <summary>
    ''' Keeps the row under the pointer and a small box around it: MouseMove starts moving that
    ''' row by drag and drop once the pointer leaves the box with the button held.
    ''' </summary>
    Private Sub DataGridView1_MouseDown(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseDown
        rowIndexFromMouseDown = DataGridView1.HitTest(e.X, e.Y).RowIndex
        SourceRowIndex = rowIndexFromMouseDown
        If rowIndexFromMouseDown <> -1 AndAlso e.Button = MouseButtons.Left Then
            Dim dragSize As Size = SystemInformation.DragSize
            dragBoxFromMouseDown = New Rectangle(New Point(e.X - (dragSize.Width \ 2), e.Y - (dragSize.Height \ 2)), dragSize)
        Else
            dragBoxFromMouseDown = Rectangle.Empty
        End If
    End Sub
End Class
