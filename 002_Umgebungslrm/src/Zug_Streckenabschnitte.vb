Imports TatukGIS.NDK

''' <summary>
''' Overview of the rail sections of Schall 03 - 2012: one row per shape of every layer of that
''' object type, with its assigned fields. A double click opens the section in its editor.
''' </summary>
Public Class Zug_Streckenabschnitte

    Private Sub Zug_Streckenabschnitte_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Sprache = Sprachen.english Then Me.Text = "Route sections Schall 03 - 2012"
        Fill_Table()
    End Sub

    ''' <summary>
    ''' Rebuilds the table completely, clearing the columns as well, so repeated calls do not
    ''' duplicate them. The columns become the union of the used fields of all layers. A shape whose
    ''' layer lacks a column leaves that cell empty.
    ''' </summary>
    Public Sub Fill_Table()
        DataGridView1.Rows.Clear()
        DataGridView1.Columns.Clear()
        DataGridView1.Columns.Add("Layer", "Layer")
        DataGridView1.Columns.Add("ShpUID", "Nr.")

        For Each LayerName As String In LayerV.GetListofLayer(Objektarten.Schall_03_2012, False)
            Dim aLayer As TGIS_LayerVector = TryCast(Form1.GIS.Get(LayerName), TGIS_LayerVector)
            If IsNothing(aLayer) Then Continue For
            ' Keys are the column names of the section fields. LayerListe(LayerName)(Key) gives
            ' the field name to read from the shape.
            Dim Keys() As String = LayerV.LayerListe(LayerName).GetBelegteFelder
            For Each Key As String In Keys
                If Not DataGridView1.Columns.Contains(Key) Then DataGridView1.Columns.Add(Key, Key)
            Next
            For Each shp As TGIS_Shape In aLayer.Loop(aLayer.Extent, "", Nothing, "", True)
                Dim Zeile As Integer = DataGridView1.Rows.Add()
                DataGridView1("Layer", Zeile).Value = LayerName
                DataGridView1("ShpUID", Zeile).Value = shp.Uid
                For Each Key As String In Keys
                    DataGridView1(Key, Zeile).Value = shp.GetField(LayerV.LayerListe(LayerName)(Key))
                Next
            Next
        Next
    End Sub

    Private Sub DataGridView1_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDoubleClick
        ' Double clicks on the header row are ignored.
        If e.RowIndex < 0 Then Exit Sub
        Dim LayerName As String = CStr(DataGridView1("Layer", e.RowIndex).Value)
        Dim ShpUID As Integer = CInt(DataGridView1("ShpUID", e.RowIndex).Value)
        ' When Show_Edit_Window returns False, the table is read again from the layers.
        If Not Form1.Show_Edit_Window(LayerName, ShpUID, True, True) Then Fill_Table()
    End Sub

End Class
