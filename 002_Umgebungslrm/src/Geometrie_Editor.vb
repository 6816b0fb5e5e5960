' Edits the vertex list of one GIS shape in a grid and writes it back to the shape. InitGeometrie
' copies the first part's points into the DataTable GTable, binds it to the grid and fills the
' text box with shape facts. Grid edits, context-menu inserts and deletes, and clipboard pastes
' change only GTable. Enter or Button1 rebuild the shape from the rows and close the form.
' Entering or validating a cell fills the public ShowPoint, DrawingPnt and PointID and refreshes
' Form1's map. InitGeometrie must run before any handler, since they all use _Shp or GTable.
Imports TatukGIS.NDK
Imports System.ComponentModel

Public Class Geometrie_Editor
    ''' <summary>
    ''' Shape passed to InitGeometrie; commits write into the editable shape that MakeEditable
    ''' returns for it.
    ''' </summary>
    Dim _Shp As TGIS_Shape
    Public ShowPoint As Boolean = False
    Public DrawingPnt As TGIS_Point
    Public PointID As Integer
    ''' <summary>
    ''' Filled in InitGeometrie with the shape's WKT before any edit, so the geometry as it was on
    ''' opening is kept as text.
    ''' </summary>
    Public Undo_Geometrie As String = ""

    ''' <summary>
    ''' Last cell the mouse entered; the context-menu handlers take its RowIndex as the row to
    ''' insert at or delete. It is Nothing until the mouse has entered a cell.
    ''' </summary>
    Private mouseLocation As DataGridViewCellEventArgs
    ''' <summary>
    ''' One row per vertex with ID, X, Y and Z; row order is the point order written back on commit.
    ''' </summary>
    Dim GTable As DataTable

    ''' <summary>
    ''' Escape closes without writing anything back; Enter runs the same commit as Button1 and then
    ''' closes.
    ''' </summary>
    Private Sub Geometrie_Editor_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

        If e.KeyCode = Keys.Enter Then
            If Not IsNothing(_Shp) Then


                Dim _SHPEdit As TGIS_Shape
                ' After Reset and AddPart, every table row is added to one new part in row order,
                ' inside a Lock/Unlock pair on the extent.
                _SHPEdit = _Shp.MakeEditable
                _SHPEdit.Reset()
                _SHPEdit.Lock(TGIS_Lock.Extent)
                _SHPEdit.AddPart()


                For Each MESAREO As DataRow In Me.GTable.Rows()
                    Dim newPoint As New TGIS_Point3D
                    ' Each value becomes an invariant-culture string so Val, which reads only a
                    ' dot as decimal separator, gets "12.5" for 12.5. A DBNull cell becomes "" and
                    ' Val gives 0.
                    newPoint.X = Val(Convert.ToString(MESAREO("X"), System.Globalization.CultureInfo.InvariantCulture))
                    newPoint.Y = Val(Convert.ToString(MESAREO("Y"), System.Globalization.CultureInfo.InvariantCulture))
                    newPoint.Z = Val(Convert.ToString(MESAREO("Z"), System.Globalization.CultureInfo.InvariantCulture))
                    _SHPEdit.AddPoint3D(newPoint)
                Next

                _SHPEdit.Unlock()

            End If

            Me.Close()
        End If
    End Sub

    Private Sub Geometrie_Editor_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub


    ''' <summary>
    ''' Loads the shape into the editor: stores it and its WKT, rebuilds GTable and the grid
    ''' columns, and writes type, size, dimension and point count to TextBox1.
    ''' </summary>
    Sub InitGeometrie(_Shape As TGIS_Shape)
        _Shp = _Shape
        Me.Undo_Geometrie = _Shape.ExportToWKT
        Dim iCntr As Integer

        Me.GTable = New DataTable
        Me.GTable.Columns.Add("ID", GetType(Integer))
        Me.GTable.Columns.Add("X", GetType(Double))
        Me.GTable.Columns.Add("Y", GetType(Double))
        Me.GTable.Columns.Add("Z", GetType(Double))

        ' One value array reused for every row; Rows.Add builds a new row from its values.
        Dim defrows = New Object(3) {}

        'Alle Punkte hinzufügen!

        For iCntr = 0 To _Shape.GetPartSize(0) - 1 Step 1
            ' Only part 0 is read, and ID is the point's index in that part, so a 5-point part
            ' gives IDs 0 to 4. Z is taken from GetPoint3D, X and Y from GetPoint.
            defrows(0) = iCntr
            defrows(1) = _Shp.GetPoint(0, iCntr).X
            defrows(2) = _Shp.GetPoint(0, iCntr).Y
            defrows(3) = _Shp.GetPoint3D(0, iCntr).Z
            Me.GTable.Rows.Add(defrows)
        Next

        ' A cell still in edit when the editor was last closed (a refused value, then Return) is let
        ' go first: Mono's grid cannot clear its columns under a cell in edit.
        Me.DGV_Geometrie.CancelEdit()
        ' Clearing the columns lets binding to the new GTable create them again, one per table
        ' column, which the width lines look up by name.
        Me.DGV_Geometrie.Columns.Clear()
        Me.DGV_Geometrie.DataSource = Me.GTable
        Me.DGV_Geometrie.Columns("ID").Width = 30
        Me.DGV_Geometrie.Columns("X").Width = 100
        Me.DGV_Geometrie.Columns("Y").Width = 100
        Me.DGV_Geometrie.Columns("Z").Width = 100
        ' For dimensions 4 and 16 the Z column is shown only when the layer's field mapped to
        ' USE_POINT_Z holds "1" or is empty; all other cases hide it. A hidden Z is still written
        ' back on commit.
        Select Case _Shp.Dimension
            Case 4, 16
                Dim Pointfeldname As String = LayerV.LayerListe(_Shp.Layer.Name).GetFeldName("USE_POINT_Z")
                Select Case CStr(_Shp.GetField(Pointfeldname))
                    Case "1", ""
                        Me.DGV_Geometrie.Columns("Z").Visible = True
                    Case Else
                        Me.DGV_Geometrie.Columns("Z").Visible = False
                End Select
            Case Else
                Me.DGV_Geometrie.Columns("Z").Visible = False
        End Select
        Select Case _Shp.ShapeType
            Case TGIS_ShapeType.Point
                TextBox1.Text = "Type: Point" & vbNewLine
            Case TGIS_ShapeType.Arc
                TextBox1.Text = "Type: Line" & vbNewLine
                TextBox1.Text += "Length: " & Math.Round(_Shp.Length, 2).ToString & vbNewLine

            Case TGIS_ShapeType.Polygon
                TextBox1.Text = "Type: Polygon" & vbNewLine
                TextBox1.Text += " Area: " _
                     & Math.Round(_Shp.Area, 2).ToString _
                    & " / Length: " & Math.Round(_Shp.Length, 2).ToString & vbNewLine
        End Select
        ' Only part 0 is listed in the grid, so a multipart shape gets a warning line.
        If _Shp.GetNumParts > 1 Then
            TextBox1.Text += "WARNING: Multipart shapes are not supported in the calculation!" & vbNewLine
        End If

        ' Drops the first 16 characters of the dimension's text form.
        TextBox1.Text += "Dimension: " & _Shp.Dimension.ToString.Remove(0, 16) & vbNewLine
        TextBox1.Text += "Points: " & _Shp.GetNumPoints & vbNewLine

    End Sub


    ''' <summary>
    ''' Same commit as Enter in the KeyUp handler: the shape is rebuilt from GTable rows and the
    ''' form closes.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        If Not IsNothing(_Shp) Then


            Dim _SHPEdit As TGIS_Shape
            _SHPEdit = _Shp.MakeEditable
            _SHPEdit.Reset()
            _SHPEdit.Lock(TGIS_Lock.Extent)
            _SHPEdit.AddPart()


            For Each MESAREO As DataRow In Me.GTable.Rows()
                Dim newPoint As New TGIS_Point3D
                newPoint.X = Val(Convert.ToString(MESAREO("X"), System.Globalization.CultureInfo.InvariantCulture))
                newPoint.Y = Val(Convert.ToString(MESAREO("Y"), System.Globalization.CultureInfo.InvariantCulture))
                newPoint.Z = Val(Convert.ToString(MESAREO("Z"), System.Globalization.CultureInfo.InvariantCulture))
                _SHPEdit.AddPoint3D(newPoint)
            Next

            _SHPEdit.Unlock()

        End If

        Me.Close()




    End Sub


    ''' <summary>
    ''' Places the marker on the entered row. Val of an empty cell gives 0, and PointID keeps its
    ''' previous value when the row's ID is DBNull, as on a row the grid has just added.
    ''' </summary>
    Private Sub DGV_Geometrie_CellEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DGV_Geometrie.CellEnter
        ShowPoint = True
        DrawingPnt = New TGIS_Point
        DrawingPnt.X = Val(Me.DGV_Geometrie.Rows(e.RowIndex).Cells("X").Value.ToString)
        DrawingPnt.Y = Val(Me.DGV_Geometrie.Rows(e.RowIndex).Cells("Y").Value.ToString)
        If Not IsDBNull(Me.DGV_Geometrie.Rows(e.RowIndex).Cells("ID").Value) Then
            PointID = Convert.ToInt32(Me.DGV_Geometrie.Rows(e.RowIndex).Cells("ID").Value)
        End If
        Form1.GIS.Refresh()
    End Sub


    ''' <summary>
    ''' For point shapes the menu is closed and disabled as soon as it opens, so insert and delete
    ''' are offered only for lines and polygons.
    ''' </summary>
    Private Sub ContextMenuStrip1_Opened(sender As Object, e As EventArgs) Handles ContextMenuStrip1.Opened
        If _Shp.ShapeType = TGIS_ShapeType.Point Then
            ContextMenuStrip1.Close()
            ContextMenuStrip1.Enabled = False
        Else
            ContextMenuStrip1.Enabled = True
        End If
    End Sub

    Private Sub ContextMenuStrip1_Opening(sender As Object, e As CancelEventArgs) Handles ContextMenuStrip1.Opening
    End Sub

    Private Sub DGV_Geometrie_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DGV_Geometrie.CellMouseEnter
        mouseLocation = e
    End Sub

    ''' <summary>
    ''' Inserts a 0,0,0 point at the hovered row and renumbers every ID from 0. Hovering row 2 of 4
    ''' puts the new row at index 2, and the old rows 2 and 3 become IDs 3 and 4.
    ''' </summary>
    Private Sub AddRowBeforeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddRowBeforeToolStripMenuItem.Click

        Dim iCntr As Integer
        iCntr = mouseLocation.RowIndex()
        If iCntr > -1 Then

            Dim NewRow As DataRow = Me.GTable.NewRow

            NewRow("ID") = iCntr
            NewRow("X") = 0
            NewRow("Y") = 0
            NewRow("Z") = 0

            Me.GTable.Rows.InsertAt(NewRow, iCntr)

            Dim Zaehler As Integer = 0
            For Each rw As DataRow In Me.GTable.Rows
                rw("ID") = Zaehler
                Zaehler += 1

            Next


        End If

    End Sub

    ''' <summary>
    ''' Inserts after the hovered row: hovering row 1 inserts at index 2. Hovering the header gives
    ''' RowIndex -1, so the insert goes to index 0.
    ''' </summary>
    Private Sub AddAfterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddAfterToolStripMenuItem.Click
        Dim iCntr As Integer
        iCntr = mouseLocation.RowIndex() + 1
        If iCntr > -1 Then

            Dim NewRow As DataRow = Me.GTable.NewRow

            NewRow("ID") = iCntr
            NewRow("X") = 0
            NewRow("Y") = 0
            NewRow("Z") = 0

            Me.GTable.Rows.InsertAt(NewRow, iCntr)

            Dim Zaehler As Integer = 0
            For Each rw As DataRow In Me.GTable.Rows
                rw("ID") = Zaehler
                Zaehler += 1

            Next


        End If
    End Sub

    ''' <summary>
    ''' Removes the hovered row, then renumbers the rest so IDs stay 0 to n-1 with no gaps.
    ''' </summary>
    Private Sub DeleteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteToolStripMenuItem.Click
        Dim iCntr As Integer
        iCntr = mouseLocation.RowIndex()
        If iCntr > -1 Then

            Me.GTable.Rows.RemoveAt(iCntr)
            Dim Zaehler As Integer = 0
            For Each rw As DataRow In Me.GTable.Rows
                rw("ID") = Zaehler
                Zaehler += 1
            Next
        End If

    End Sub

    ''' <summary>
    ''' Turns a typed comma into a dot before Val, so "3,75" is stored as 3.75. Val stops at the
    ''' first character it cannot read, so "1.2.3" gives 1.2. ParsingApplied keeps the grid from
    ''' converting the text again. Only cells whose current value is a Double are handled, and
    ''' CellValidating has already accepted the text.
    ''' </summary>
    Private Sub DGV_Geometrie_CellParsing(ByVal sender As Object, _
    ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs) _
    Handles DGV_Geometrie.CellParsing


        ' Ignore invalid row and column values.
        If (e.ColumnIndex = 0) Or e.RowIndex < 0 Then
            Exit Sub
        End If

        If Not IsNothing(DGV_Geometrie.Item(e.ColumnIndex, e.RowIndex).Value) Then
            If DGV_Geometrie.Item(e.ColumnIndex, e.RowIndex).Value.GetType Is GetType(Double) Then
                e.Value = Val(e.Value.ToString.Replace(",", "."))
                e.ParsingApplied = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Clears the row's error text and moves the marker to the row just validated. Unlike
    ''' CellEnter, the ID is converted with no DBNull check.
    ''' </summary>
    Private Sub DGV_Geometrie_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DGV_Geometrie.CellValidated
        DGV_Geometrie.Rows(e.RowIndex).ErrorText = ""

        ShowPoint = True
        DrawingPnt = New TGIS_Point
        DrawingPnt.X = Val(Me.DGV_Geometrie.Rows(e.RowIndex).Cells("X").Value.ToString)
        DrawingPnt.Y = Val(Me.DGV_Geometrie.Rows(e.RowIndex).Cells("Y").Value.ToString)
        PointID = Convert.ToInt32(Me.DGV_Geometrie.Rows(e.RowIndex).Cells("ID").Value)
        Form1.GIS.Refresh()
    End Sub

    ''' <summary>
    ''' Empty text is accepted unchecked; any other text must pass Double.TryParse under the current
    ''' culture, or the edit is held open with an error on the row. The check covers every column,
    ''' ID included.
    ''' </summary>
    Private Sub DGV_Geometrie_CellValidating(ByVal sender As Object, _
        ByVal e As DataGridViewCellValidatingEventArgs) _
        Handles DGV_Geometrie.CellValidating

        Dim parsedValue As Double
        Dim result As Boolean = Double.TryParse(e.FormattedValue.ToString(), _
            parsedValue)
        If (String.IsNullOrEmpty(e.FormattedValue.ToString())) Then
            Exit Sub
        End If

        If Not result Then
            e.Cancel = True
            DGV_Geometrie.Rows(e.RowIndex).ErrorText = _
                "Only Numbers allowed!"
        End If

    End Sub

    ''' <summary>
    ''' Zoom, Zenter and Flash act on _Shp as it stands, so table edits not yet committed do not
    ''' show in them.
    ''' </summary>
    Private Sub Zoom_Click(sender As Object, e As EventArgs) Handles Zoom.Click
        Form1.GIS.VisibleExtent = _Shp.Extent
    End Sub

    Private Sub Zenter_Click(sender As Object, e As EventArgs) Handles Zenter.Click
        Form1.GIS.CenterViewport(_Shp.Centroid)
    End Sub

    Private Sub Flash_Click(sender As Object, e As EventArgs) Handles Flash.Click
        _Shp.Flash()
    End Sub

    ''' <summary>
    ''' Closes without writing GTable back to the shape.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Replaces GTable with points from the clipboard text. Three layouts are tried in order: a
    ''' table with an "x (m)" header, one line of slash-separated pairs, then one point per line.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        If Clipboard.ContainsText() = True Then
            Dim CLPTempText As String = Clipboard.GetText.Trim
            Dim cachefile() As String = CLPTempText.Split(Environment.NewLine)

            ' Header layout: each following line needs at least two tab-separated values, and Z is
            ' 0. ID is the line index, so the first data line gets ID 1. The table is cleared even
            ' when no line gives a point.
            If cachefile(0).StartsWith("x (m)") Then

                Dim iCntr As Integer

                Me.GTable.Rows.Clear()
                For iCntr = 1 To cachefile.Length - 1 Step 1
                    Dim line As String = cachefile(iCntr).Trim
                    Dim linepart() As String = line.Split(vbTab)
                    If linepart.Length >= 2 Then
                        Dim NewRow As DataRow = Me.GTable.NewRow

                        NewRow("ID") = iCntr
                        NewRow("X") = Val(linepart(0).Replace(",", "."))
                        NewRow("Y") = Val(linepart(1).Replace(",", "."))
                        NewRow("Z") = 0
                        Me.GTable.Rows.Add(NewRow)
                    End If

                Next

                Exit Sub
            End If

            ' Single-line layout: "1;2/3;4/5;6/7;8/" splits into five pieces, and the loop stops
            ' before the last, giving four points. A piece without exactly one ";" is dropped, and
            ' IDs keep the piece index.
            If cachefile.Length = 1 Then
                Dim line As String = cachefile(0).Trim
                Dim linepart() As String = line.Split("/")
                If linepart.Length > 3 Then
                    Me.GTable.Rows.Clear()

                    Dim jCntr As Integer
                    For jCntr = 0 To linepart.Length - 2 Step 1

                        Dim linepoint As String = linepart(jCntr)
                        Dim linepointPart() As String = linepoint.Split(";")
                        If linepointPart.Length = 2 Then
                            Dim NewRow As DataRow = Me.GTable.NewRow

                            NewRow("ID") = jCntr
                            NewRow("X") = Val(linepointPart(0).Replace(",", "."))
                            NewRow("Y") = Val(linepointPart(1).Replace(",", "."))
                            NewRow("Z") = 0
                            Me.GTable.Rows.Add(NewRow)
                        End If
                    Next

                    Exit Sub
                End If
            End If

            ' Split always returns at least one element, so this fallback always runs; the table is
            ' cleared only when at least one line holds a point.
            ' Lines use single spaces, or tabs when no space is present. Lines with 2 or 3 values
            ' are kept and all others dropped; every ID here is 0.
            If cachefile.Length >= 1 Then
                Dim pastedRows As New System.Collections.Generic.List(Of DataRow)



                For Each pnt As String In cachefile
                    Dim linepoint As String = pnt.Trim
                    ' Splitting on a single space keeps empty parts, so "1  2" with two spaces
                    ' gives three parts: X 1, Y from "" as 0, and Z 2. Tabs are tried only when
                    ' the line holds no space.
                    Dim linepointPart() As String = linepoint.Split(" ")
                    If linepointPart.Length = 1 Then
                        linepoint = pnt.Trim
                        linepointPart = linepoint.Split(vbTab)
                    End If
                    Select Case linepointPart.Length
                        Case 2
                            Dim NewRow As DataRow = Me.GTable.NewRow

                            NewRow("ID") = 0
                            NewRow("X") = Val(linepointPart(0).Replace(",", "."))
                            NewRow("Y") = Val(linepointPart(1).Replace(",", "."))
                            NewRow("Z") = 0
                            pastedRows.Add(NewRow)

                        Case 3
                            Dim NewRow As DataRow = Me.GTable.NewRow

                            NewRow("ID") = 0
                            NewRow("X") = Val(linepointPart(0).Replace(",", "."))
                            NewRow("Y") = Val(linepointPart(1).Replace(",", "."))
                            NewRow("Z") = Val(linepointPart(2).Replace(",", "."))
                            pastedRows.Add(NewRow)
                        Case Else

                    End Select


                Next

                If pastedRows.Count > 0 Then
                    Me.GTable.Rows.Clear()
                    For Each pastedRow As DataRow In pastedRows
                        Me.GTable.Rows.Add(pastedRow)
                    Next
                End If

            End If


        End If
    End Sub

    Private Sub ToolStrip1_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ToolStrip1.ItemClicked

    End Sub
End Class
