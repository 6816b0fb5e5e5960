Public Class RefKoordinaten

    Private Sub RefKoordinaten_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Sprache = Sprachen.deutsch Then
            Me.Text = "Koordinaten Eingabe"
        End If
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ' Mono takes the caption that Text brings from the client area and keeps the form's size, so
        ' OK and Cancel lay below it: the form grows by that height, the buttons stay in place.
        Dim Fehlt As Integer = Me.Button1.Bottom + 1 - Me.ClientSize.Height
        If Fehlt > 0 Then
            Me.Height += Fehlt
            Me.Button1.Top -= Fehlt
            Me.Button2.Top -= Fehlt
        End If
        Me.DataGridView1.Rows.Clear()
        ' Exactly three rows, numbered 1 to 3 with zero coordinates, so InitKoordinates can
        ' address rows 0 to 2 by index.
        Me.DataGridView1.Rows.Add(1, 0, 0)
        Me.DataGridView1.Rows.Add(2, 0, 0)
        Me.DataGridView1.Rows.Add(3, 0, 0)
        Me.DataGridView1.RowHeadersVisible = False

    End Sub

    Public Sub InitKoordinates(ByVal p1 As PointD, ByVal p2 As PointD, ByVal p3 As PointD)

        ' Column 0 holds Nr, columns 1 and 2 hold X and Y; errors are shown in a message box
        ' instead of being thrown.
        Try

            ' Startwerte füllen
            Me.DataGridView1.Item(1, 0).Value = p1.X
            Me.DataGridView1.Item(2, 0).Value = p1.Y

            Me.DataGridView1.Item(1, 1).Value = p2.X
            Me.DataGridView1.Item(2, 1).Value = p2.Y

            Me.DataGridView1.Item(1, 2).Value = p3.X
            Me.DataGridView1.Item(2, 2).Value = p3.Y

        Catch ex As Exception

            MsgBox(ex.Message)

        End Try

    End Sub

End Class
