<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Geometrie_Editor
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Geometrie_Editor))
        Me.DGV_Geometrie = New System.Windows.Forms.DataGridView()
        Me.ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.X = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Y = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Z = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddRowBeforeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.Flash = New System.Windows.Forms.ToolStripButton()
        Me.Zenter = New System.Windows.Forms.ToolStripButton()
        Me.Zoom = New System.Windows.Forms.ToolStripButton()
        Me.Button3 = New System.Windows.Forms.Button()
        CType(Me.DGV_Geometrie, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DGV_Geometrie
        '
        Me.DGV_Geometrie.AllowUserToAddRows = False
        Me.DGV_Geometrie.AllowUserToDeleteRows = False
        Me.DGV_Geometrie.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Geometrie.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ID, Me.X, Me.Y, Me.Z})
        Me.DGV_Geometrie.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DGV_Geometrie.Location = New System.Drawing.Point(12, 107)
        Me.DGV_Geometrie.Name = "DGV_Geometrie"
        Me.DGV_Geometrie.Size = New System.Drawing.Size(317, 200)
        Me.DGV_Geometrie.TabIndex = 50
        '
        'ID
        '
        Me.ID.HeaderText = "ID"
        Me.ID.Name = "ID"
        Me.ID.ReadOnly = True
        Me.ID.Width = 60
        '
        'X
        '
        DataGridViewCellStyle1.NullValue = "-"
        Me.X.DefaultCellStyle = DataGridViewCellStyle1
        Me.X.HeaderText = "X"
        Me.X.Name = "X"
        Me.X.Width = 80
        '
        'Y
        '
        Me.Y.HeaderText = "Y"
        Me.Y.Name = "Y"
        Me.Y.Width = 80
        '
        'Z
        '
        Me.Z.HeaderText = "Z"
        Me.Z.Name = "Z"
        Me.Z.Width = 40
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddRowBeforeToolStripMenuItem, Me.AddAfterToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(134, 70)
        '
        'AddRowBeforeToolStripMenuItem
        '
        Me.AddRowBeforeToolStripMenuItem.Name = "AddRowBeforeToolStripMenuItem"
        Me.AddRowBeforeToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.AddRowBeforeToolStripMenuItem.Text = "Add before"
        '
        'AddAfterToolStripMenuItem
        '
        Me.AddAfterToolStripMenuItem.Name = "AddAfterToolStripMenuItem"
        Me.AddAfterToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.AddAfterToolStripMenuItem.Text = "Add after"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(133, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'TextBox1
        '
        Me.TextBox1.Enabled = False
        Me.TextBox1.Location = New System.Drawing.Point(10, 28)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(319, 73)
        Me.TextBox1.TabIndex = 51
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(272, 313)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(57, 21)
        Me.Button1.TabIndex = 52
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(209, 313)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(57, 21)
        Me.Button2.TabIndex = 53
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Flash, Me.Zenter, Me.Zoom})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(341, 25)
        Me.ToolStrip1.TabIndex = 55
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'Flash
        '
        Me.Flash.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Flash.Image = CType(resources.GetObject("Flash.Image"), System.Drawing.Image)
        Me.Flash.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Flash.Name = "Flash"
        Me.Flash.Size = New System.Drawing.Size(23, 22)
        Me.Flash.Text = "Flash"
        '
        'Zenter
        '
        Me.Zenter.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Zenter.Image = CType(resources.GetObject("Zenter.Image"), System.Drawing.Image)
        Me.Zenter.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Zenter.Name = "Zenter"
        Me.Zenter.Size = New System.Drawing.Size(23, 22)
        Me.Zenter.Text = "Center"
        '
        'Zoom
        '
        Me.Zoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.Zoom.Image = CType(resources.GetObject("Zoom.Image"), System.Drawing.Image)
        Me.Zoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.Zoom.Name = "Zoom"
        Me.Zoom.Size = New System.Drawing.Size(23, 22)
        Me.Zoom.Text = "Zoom to Shape"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(12, 313)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(118, 21)
        Me.Button3.TabIndex = 56
        Me.Button3.Text = "Import from Clipboard"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Geometrie_Editor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(341, 337)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.DGV_Geometrie)
        Me.Controls.Add(Me.Button1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.KeyPreview = True
        Me.Name = "Geometrie_Editor"
        Me.Text = "Geometrie_Editor"
        CType(Me.DGV_Geometrie, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DGV_Geometrie As System.Windows.Forms.DataGridView
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddRowBeforeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddAfterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents Flash As System.Windows.Forms.ToolStripButton
    Friend WithEvents Zenter As System.Windows.Forms.ToolStripButton
    Friend WithEvents Zoom As System.Windows.Forms.ToolStripButton
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents X As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Y As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Z As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
