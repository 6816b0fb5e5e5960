' Shows the attribute table of a vector layer from Form1.GIS in a grid through the shared
' GIS_DataSet. ErstelleTabelle must run first to open the dataset and bind the grid. Entering a
' row moves the dataset's current record and zooms the map to that shape. Ctrl+V or Shift+Insert
' pastes tab-separated clipboard text cell by cell. OK closes the dataset; Cancel first rejects
' the table's edits.
Imports System.Windows.Forms

Public Class Layer_dB_Table

    Sub ErstelleTabelle(ByVal LayerName As String, Optional ByVal Auswahl_Liste As System.Collections.Generic.List(Of Int32) = Nothing)

        Dim UT As New TatukGIS.NDK.TGIS_Utils


        ' Same immediate-base-class test as the layer dialog; any other layer leaves the grid
        ' unbound.
        If CType(Form1.GIS.Get(LayerName), TatukGIS.NDK.TGIS_LayerAbstract).GetType().BaseType.Name = "TGIS_LayerVector" Then

            Dim tLayer As New TatukGIS.NDK.TGIS_LayerVector
            tLayer = CType(Form1.GIS.Get(LayerName), TatukGIS.NDK.TGIS_LayerVector)

            ' Opening over the layer's full extent loads every shape into the table.
            GIS_DataSet.Open(tLayer, tLayer.Extent)

            DataGridView1.DataSource = GIS_DataSet.Tables(0)

        End If

    End Sub

    Private Sub DataGridView1_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DataGridView1.CellValidating


    End Sub

    Private Sub DataGridView1_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged


    End Sub

    Private Sub DataGridView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyUp

        If (e.Control AndAlso e.KeyCode = Keys.V) OrElse (e.Shift AndAlso e.KeyCode = Keys.Insert) Then

            PasteData(Me.DataGridView1)

        End If

    End Sub
    Private Sub DataGridView1_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowEnter


        If Not IsNothing(DataGridView1.CurrentRow) Then
            ' Keeps the dataset cursor on the grid row, so ActiveShape refers to that row's shape.
            GIS_DataSet.CurrentRow = e.RowIndex
        Else
            GIS_DataSet.CurrentRow = 0
        End If

        If GIS_DataSet.ActiveShape Is Nothing = False Then
            ' Lock and Unlock bracket the extent change so the map updates once.
            Form1.GIS.Lock()
            Form1.GIS.VisibleExtent = GIS_DataSet.ActiveShape.Extent
            Form1.GIS.Unlock()

        End If


    End Sub

    Sub PasteData(ByRef dgv As DataGridView)
        Dim PasteArray() As String
        Dim RowArray() As String

        Dim ColIndex As Integer
        Dim RowIndex As Integer
        Dim Paste_RowCount As Integer
        Dim Paste_ColCount As Integer
        Dim j As Integer
        Dim i As Integer
        Dim ID As Integer

        Dim item As New UndoItem

        ' Trailing CR/LF is removed so a copied block ending in a newline does not produce an
        ' extra empty line.
        Dim pasteText As String = Windows.Forms.Clipboard.GetText.TrimEnd(ControlChars.Cr, ControlChars.Lf)
        Dim rowContent() As String

        rowContent = pasteText.Split(New String() {Environment.NewLine}, StringSplitOptions.None)

        RowIndex = dgv.CurrentCellAddress.Y
        ColIndex = dgv.CurrentCellAddress.X

        ' Column 0 holds the UID, so a paste starting there is refused entirely.
        If ColIndex = 0 Then
            If Sprache = Sprachen.deutsch Then
                MsgBox("Spalte UID ist schreibgeschützt")
            Else
                MsgBox("Column UID is read only")
            End If
            Exit Sub
        End If

        Paste_RowCount = rowContent.Length

        ' Clamps to the rows below the current one, e.g. 10 rows, current row 7, 5 pasted lines
        ' gives 3.
        If Paste_RowCount > (dgv.Rows.Count - RowIndex) Then

            Paste_RowCount = (dgv.Rows.Count - RowIndex)

        End If
        For i = 0 To Paste_RowCount - 1

            ' An empty line is skipped without advancing RowIndex, so lines "a", "", "b" pasted at
            ' row 2 fill rows 2 and 3. It still counts toward the clamped line total.
            If rowContent(i) <> "" Then

                PasteArray = rowContent(i).Split(vbTab)

                Paste_ColCount = ColIndex

                ID = CInt(dgv.Rows(RowIndex).Cells("GIS_UID").Value)


                For j = 0 To PasteArray.Length - 1


                    ' Values beyond the last column are dropped for this line.
                    If Paste_ColCount > (dgv.ColumnCount - 1) Then

                        Exit For
                    End If

                    If RowIndex > dgv.Rows.Count - 1 Then
                        Exit Sub
                    End If

                    With dgv.Item(Paste_ColCount, RowIndex)

                        ' A value the cell rejects is silently skipped and the paste continues
                        ' with the next cell.
                        Try
                            .Value = PasteArray(j).TrimStart
                        Catch ex As Exception

                        End Try

                    End With
                    Paste_ColCount = Paste_ColCount + 1


                Next
                RowIndex = RowIndex + 1

            End If
        Next

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Closes the dataset without rejecting the edits made in the table.
        GIS_DataSet.Close()
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Reverts all unaccepted grid edits in the table before it is cleared and closed.
        GIS_DataSet.Tables(0).RejectChanges()
        GIS_DataSet.Tables(0).Reset()
        GIS_DataSet.Close()
        Close()
    End Sub
End Class
