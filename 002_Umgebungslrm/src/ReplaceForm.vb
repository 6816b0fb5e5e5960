' Lets the user replace a piece of text in one non-deleted column of the active vector layer.
' InitReplace must run first to fill the column list. The button handler then walks the layer's
' shapes, optionally skipping unselected ones, rewrites matching text values, refreshes the map
' and reports a count.
Imports TatukGIS.NDK

''' <summary>
''' Finds a text in one column of the active layer and replaces it, in all objects or only in
''' the selected ones.
''' </summary>
Public Class ReplaceForm

    Public Sub InitReplace()
        ComboBox1.Items.Clear()
        Dim aLayer As TGIS_LayerVector = TryCast(Form1.GIS.Get(Form1.ALayerName), TGIS_LayerVector)
        If IsNothing(aLayer) Then Exit Sub
        Me.Text = "Suchen und Ersetzen - " & aLayer.Name
        For i As Integer = 0 To aLayer.Fields.Count - 1
            ' Fields marked deleted are left out; the others are listed by NewName, and
            ' Button1_Click passes that same string to GetField and SetField.
            If aLayer.FieldInfo(i).Deleted = False Then ComboBox1.Items.Add(aLayer.FieldInfo(i).NewName)
        Next
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim aLayer As TGIS_LayerVector = TryCast(Form1.GIS.Get(Form1.ALayerName), TGIS_LayerVector)
        If IsNothing(aLayer) Or IsNothing(ComboBox1.SelectedItem) Or TextBox1.Text = "" Then Exit Sub
        Dim Feld As String = CStr(ComboBox1.SelectedItem)
        Dim Anzahl As Integer = 0

        For Each shp As TGIS_Shape In aLayer.Loop(aLayer.Extent, "", Nothing, "", True)
            If CheckBox1.Checked And Not shp.IsSelected Then Continue For
            Dim Wert As Object = shp.GetField(Feld)
            ' Empty fields are skipped here, because CStr on DBNull would throw.
            If IsNothing(Wert) OrElse IsDBNull(Wert) Then Continue For
            Dim Text As String = CStr(Wert)
            ' The count is of changed shapes, not of replaced occurrences: "aaa" with "aa"
            ' replaced by "b" becomes "ba" and counts once.
            If Text.Contains(TextBox1.Text) Then
                shp.SetField(Feld, Text.Replace(TextBox1.Text, TextBox2.Text))
                Anzahl += 1
            End If
        Next

        Form1.GIS.Update()
        MsgBox(Anzahl & " ersetzt.", MsgBoxStyle.Information)
    End Sub

End Class
