''' <summary>
''' Dialog zum Ein- und Ausblenden der Spalten einer DataGridView (DataGridViewHelper).
''' </summary>
Public Class FormColumnsConfig
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The grid is changed only in BtnOK_Click, so closing the dialog any other way leaves every
    ''' column's visibility as it was.
    ''' </summary>
    Private _dataGridView As DataGridView
    Private WithEvents Spalten As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
    Private WithEvents BtnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}

    Public Sub New(ByVal dataGridView As DataGridView)
        _dataGridView = dataGridView
        Me.Text = "Columns"
        Me.ClientSize = New Size(260, 360)
        Me.AcceptButton = BtnOK
        Dim Sortiert As New List(Of DataGridViewColumn)
        For Each Spalte As DataGridViewColumn In dataGridView.Columns
            Sortiert.Add(Spalte)
        Next
        ' Sorting by DisplayIndex lists the columns in their on-screen order rather than their
        ' collection order.
        Sortiert.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
        For Each Spalte As DataGridViewColumn In Sortiert
            ' Each item stores the column name, and its check mirrors the column's current Visible
            ' state.
            Spalten.Items.Add(Spalte.Name, Spalte.Visible)
        Next
        Me.Controls.Add(Spalten)
        Me.Controls.Add(BtnOK)
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        For i As Integer = 0 To Spalten.Items.Count - 1
            ' Each column is found again by its name, so item i maps back to its column even
            ' though the list was sorted.
            _dataGridView.Columns(CStr(Spalten.Items(i))).Visible = Spalten.GetItemChecked(i)
        Next
    End Sub
End Class
