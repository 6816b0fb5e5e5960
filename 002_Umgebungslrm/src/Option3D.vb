''' <summary>
''' Optionen der 3D-Ansicht (Fenster unter Ansicht3D_v6): was angezeigt und erstellt wird, die
''' Flughöhe der Kamera und welche Lärmgröße die Karten zeigen.
''' </summary>
Public Class Option3D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The controls sit in three columns at x = 8, 168 and 328 under these labels; every position
    ''' is absolute, because no layout container is used.
    ''' </summary>
    Friend WithEvents Label1 As New Label With {.Text = "View", .Location = New Point(8, 8), .AutoSize = True}
    Friend WithEvents Label2 As New Label With {.Text = "Create", .Location = New Point(168, 8), .AutoSize = True}
    Friend WithEvents Label3 As New Label With {.Text = "Flight height", .Location = New Point(328, 8), .AutoSize = True}
    Friend WithEvents CheckBox1 As New CheckBox With {.Text = "Layer texture", .Location = New Point(8, 28), .AutoSize = True}
    ''' <summary>
    ''' Terrain starts checked, as do both noise-map boxes, so a new window shows the terrain and
    ''' creates both maps until the user unticks them.
    ''' </summary>
    Friend WithEvents CheckBox2 As New CheckBox With {.Text = "Terrain", .Location = New Point(8, 50), .AutoSize = True, .Checked = True}
    Friend WithEvents CheckBox3 As New CheckBox With {.Text = "Edges", .Location = New Point(8, 72), .AutoSize = True}
    Friend WithEvents CheckBox4 As New CheckBox With {.Text = "Text buildings", .Location = New Point(8, 94), .AutoSize = True}
    Friend WithEvents CheckBox5 As New CheckBox With {.Text = "Text sources", .Location = New Point(8, 116), .AutoSize = True}
    Friend WithEvents CheckBox6 As New CheckBox With {.Text = "Text receivers", .Location = New Point(8, 138), .AutoSize = True}
    Friend WithEvents CheckBox10 As New CheckBox With {.Text = "Text barriers", .Location = New Point(8, 160), .AutoSize = True}
    Friend WithEvents CheckBox7 As New CheckBox With {.Text = "Vertical noise map", .Location = New Point(168, 28), .AutoSize = True, .Checked = True}
    Friend WithEvents CheckBox8 As New CheckBox With {.Text = "Building noise map", .Location = New Point(168, 50), .AutoSize = True, .Checked = True}
    ''' <summary>
    ''' DropDownList lets the user pick only the five listed items and allows no free text; both
    ''' lists are filled the same way in the constructor.
    ''' </summary>
    Friend WithEvents ComboBox1 As New ComboBox With {.Location = New Point(168, 80), .Width = 140, .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents ComboBox2 As New ComboBox With {.Location = New Point(168, 110), .Width = 140, .DropDownStyle = ComboBoxStyle.DropDownList}
    ''' <summary>
    ''' The flight height is kept as text and starts at "2"; this form does not convert it.
    ''' </summary>
    Friend WithEvents TextBox1 As New TextBox With {.Text = "2", .Location = New Point(328, 28), .Width = 80}

    ''' <summary>
    ''' The window is built in code with a fixed 420 × 190 client area and a tool-window frame, and
    ''' it has no taskbar entry.
    ''' </summary>
    Public Sub New()
        Me.Text = "Options"
        Me.FormBorderStyle = FormBorderStyle.FixedToolWindow
        Me.ShowInTaskbar = False
        Me.ClientSize = New Size(420, 190)
        ' Reihenfolge wie die Auswertung in Draw: Tag, Abend, Nacht, Tag/Abend, Tag/Abend/Nacht
        For Each Liste As ComboBox In New ComboBox() {ComboBox1, ComboBox2}
            Liste.Items.AddRange(New Object() {"LrD", "LrE", "LrN", "LrDE", "LDEN"})
            ' Each list starts on LrD, at index 0.
            Liste.SelectedIndex = 0
        Next
        ' The controls exist from their field initialisers but appear only once they are added
        ' here.
        Me.Controls.AddRange(New Control() {Label1, Label2, Label3, CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5, CheckBox6, CheckBox10,
                                            CheckBox7, CheckBox8, ComboBox1, ComboBox2, TextBox1})
    End Sub

    ''' <summary>
    ''' Das Fenster wird nur versteckt, damit die Optionen erhalten bleiben.
    ''' </summary>
    Private Sub Option3D_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Only a close by the user is turned into hiding; any other close reason, such as the
        ' application ending, still closes the form.
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub
End Class
