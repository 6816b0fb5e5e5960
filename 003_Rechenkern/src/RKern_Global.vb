''' <summary>
''' Values shared by the kernel's parts and forms: the path of the single point result table and
''' the licence info window.
''' </summary>
Public Module RKern_Global
    Public ErgTabPfad As String = ""
    Public Licform As Form

    Public Enum TabellenArt
        TeilErgebnissTabelle
    End Enum
End Module

''' <summary>
''' Prints a DataGridView as a table: header row, then the visible rows, over as many pages as
''' needed.
''' </summary>
Public Module PrintDGV
    Private _dgv As DataGridView
    Private _titel As String
    Private _zeile As Integer

    Public Sub Print_DataGridView(ByVal dgv As DataGridView, Optional ByVal Art As TabellenArt = TabellenArt.TeilErgebnissTabelle, Optional ByVal Titel As String = Nothing)
        _dgv = dgv
        ' Without a title, the owning form's caption is used; with no form either, _titel is
        ' Nothing, which VB compares equal to "", so no title line is printed.
        _titel = If(Titel, dgv.FindForm()?.Text)
        ' The row cursor carries over from page to page, so it must restart at 0 for each print
        ' job.
        _zeile = 0
        Using doc As New Printing.PrintDocument
            AddHandler doc.PrintPage, AddressOf Seite_Drucken
            Using dlg As New PrintDialog
                dlg.Document = doc
                If dlg.ShowDialog() = DialogResult.OK Then doc.Print()
            End Using
        End Using
    End Sub

    Private Sub Seite_Drucken(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        ' Columns are gathered again on each page, in on-screen order, and hidden ones are
        ' skipped.
        Dim spalten As List(Of DataGridViewColumn) = _dgv.Columns.Cast(Of DataGridViewColumn).Where(Function(c) c.Visible).OrderBy(Function(c) c.DisplayIndex).ToList
        If spalten.Count = 0 Then Return
        Dim r As Rectangle = e.MarginBounds
        ' All columns share the width equally: a 600-unit margin with 4 columns gives 150 per
        ' column.
        Dim breite As Single = r.Width / spalten.Count
        Using schrift As New Font(_dgv.Font.FontFamily, 7)
            Dim hoehe As Single = schrift.GetHeight(e.Graphics) + 2
            Dim y As Single = r.Top
            ' The title is repeated on every page and takes up two row heights.
            If _titel <> "" Then e.Graphics.DrawString(_titel, _dgv.Font, Brushes.Black, r.Left, y) : y += hoehe * 2
            For i As Integer = 0 To spalten.Count - 1
                e.Graphics.DrawString(spalten(i).HeaderText, schrift, Brushes.Black, New RectangleF(r.Left + i * breite, y, breite, hoehe))
            Next
            y += hoehe
            e.Graphics.DrawLine(Pens.Black, r.Left, y, r.Right, y)
            ' Stops before a row would cross the bottom margin. Hidden rows and the new-row line
            ' advance _zeile without using any space.
            While _zeile < _dgv.Rows.Count AndAlso y + hoehe <= r.Bottom
                Dim row As DataGridViewRow = _dgv.Rows(_zeile)
                If row.Visible AndAlso Not row.IsNewRow Then
                    For i As Integer = 0 To spalten.Count - 1
                        e.Graphics.DrawString(CStr(row.Cells(spalten(i).Index).FormattedValue), schrift, Brushes.Black, New RectangleF(r.Left + i * breite, y, breite, hoehe))
                    Next
                    y += hoehe
                End If
                _zeile += 1
            End While
        End Using
        ' While rows remain, PrintPage is raised again and resumes at _zeile.
        e.HasMorePages = _zeile < _dgv.Rows.Count
    End Sub
End Module
