Namespace Viewer
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
    Partial Class ExportForm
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
            Me.Label1 = New System.Windows.Forms.Label()
            Me.cmbLayersList = New System.Windows.Forms.ComboBox()
            Me.GroupBox1 = New System.Windows.Forms.GroupBox()
            Me.RadioButton1 = New System.Windows.Forms.RadioButton()
            Me.RadioButton2 = New System.Windows.Forms.RadioButton()
            Me.RadioButton3 = New System.Windows.Forms.RadioButton()
            Me.Label2 = New System.Windows.Forms.Label()
            Me.cmbShapeType = New System.Windows.Forms.ComboBox()
            Me.Label3 = New System.Windows.Forms.Label()
            Me.edtQuery = New System.Windows.Forms.TextBox()
            Me.Button1 = New System.Windows.Forms.Button()
            Me.Button2 = New System.Windows.Forms.Button()
            Me.SuspendLayout()
            '
            'Label1
            '
            Me.Label1.AutoSize = True
            Me.Label1.Location = New System.Drawing.Point(12, 15)
            Me.Label1.Text = "Layer:"
            Me.Label1.Name = "Label1"
            '
            'cmbLayersList
            '
            Me.cmbLayersList.Location = New System.Drawing.Point(110, 12)
            Me.cmbLayersList.Size = New System.Drawing.Size(250, 21)
            Me.cmbLayersList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbLayersList.Name = "cmbLayersList"
            '
            'GroupBox1
            '
            Me.GroupBox1.Location = New System.Drawing.Point(12, 45)
            Me.GroupBox1.Size = New System.Drawing.Size(348, 100)
            Me.GroupBox1.Text = "Ausschnitt"
            Me.GroupBox1.Name = "GroupBox1"
            '
            'RadioButton1
            '
            Me.RadioButton1.AutoSize = True
            Me.RadioButton1.Location = New System.Drawing.Point(10, 20)
            Me.RadioButton1.Text = "Alles"
            Me.RadioButton1.UseVisualStyleBackColor = True
            Me.RadioButton1.Checked = True
            Me.RadioButton1.Name = "RadioButton1"
            '
            'RadioButton2
            '
            Me.RadioButton2.AutoSize = True
            Me.RadioButton2.Location = New System.Drawing.Point(10, 45)
            Me.RadioButton2.Text = "Sichtbarer Ausschnitt"
            Me.RadioButton2.UseVisualStyleBackColor = True
            Me.RadioButton2.Name = "RadioButton2"
            '
            'RadioButton3
            '
            Me.RadioButton3.AutoSize = True
            Me.RadioButton3.Location = New System.Drawing.Point(10, 70)
            Me.RadioButton3.Text = "Sichtbarer Ausschnitt, Felder beibehalten"
            Me.RadioButton3.UseVisualStyleBackColor = True
            Me.RadioButton3.Name = "RadioButton3"
            '
            'Label2
            '
            Me.Label2.AutoSize = True
            Me.Label2.Location = New System.Drawing.Point(12, 158)
            Me.Label2.Text = "Objekttyp:"
            Me.Label2.Name = "Label2"
            '
            'cmbShapeType
            '
            Me.cmbShapeType.Location = New System.Drawing.Point(110, 155)
            Me.cmbShapeType.Size = New System.Drawing.Size(250, 21)
            Me.cmbShapeType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbShapeType.Name = "cmbShapeType"
            '
            'Label3
            '
            Me.Label3.AutoSize = True
            Me.Label3.Location = New System.Drawing.Point(12, 188)
            Me.Label3.Text = "Abfrage (SQL):"
            Me.Label3.Name = "Label3"
            '
            'edtQuery
            '
            Me.edtQuery.Location = New System.Drawing.Point(110, 185)
            Me.edtQuery.Size = New System.Drawing.Size(250, 20)
            Me.edtQuery.Name = "edtQuery"
            '
            'Button1
            '
            Me.Button1.Location = New System.Drawing.Point(180, 222)
            Me.Button1.Size = New System.Drawing.Size(90, 25)
            Me.Button1.Text = "OK"
            Me.Button1.UseVisualStyleBackColor = True
            Me.Button1.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Button1.Name = "Button1"
            '
            'Button2
            '
            Me.Button2.Location = New System.Drawing.Point(270, 222)
            Me.Button2.Size = New System.Drawing.Size(90, 25)
            Me.Button2.Text = "Abbrechen"
            Me.Button2.UseVisualStyleBackColor = True
            Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
            Me.Button2.Name = "Button2"
            '
            'ExportForm
            '
            Me.GroupBox1.Controls.Add(Me.RadioButton1)
            Me.GroupBox1.Controls.Add(Me.RadioButton2)
            Me.GroupBox1.Controls.Add(Me.RadioButton3)
            Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(372, 258)
            Me.Controls.Add(Me.Button2)
            Me.Controls.Add(Me.Button1)
            Me.Controls.Add(Me.edtQuery)
            Me.Controls.Add(Me.Label3)
            Me.Controls.Add(Me.cmbShapeType)
            Me.Controls.Add(Me.Label2)
            Me.Controls.Add(Me.GroupBox1)
            Me.Controls.Add(Me.cmbLayersList)
            Me.Controls.Add(Me.Label1)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.AcceptButton = Me.Button1
            Me.CancelButton = Me.Button2
            Me.Name = "ExportForm"
            Me.Text = "Layer exportieren"
            Me.ResumeLayout(False)
            Me.PerformLayout()

        End Sub
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents cmbLayersList As System.Windows.Forms.ComboBox
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
        Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
        Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Friend WithEvents cmbShapeType As System.Windows.Forms.ComboBox
        Friend WithEvents Label3 As System.Windows.Forms.Label
        Friend WithEvents edtQuery As System.Windows.Forms.TextBox
        Friend WithEvents Button1 As System.Windows.Forms.Button
        Friend WithEvents Button2 As System.Windows.Forms.Button
    End Class
End Namespace
