Imports TatukGIS.NDK

''' <summary>
''' Adds, renames or deletes a column of the active layer's table (Form1.ALayerName).
''' SetFeldAction chooses which of the three groups is shown.
''' </summary>
Public Class TableColAdd

    Public Enum FieldOption
        Add
        Rename
        Delete
    End Enum

    Private _FeldAction As FieldOption

    ''' <summary>
    ''' Set this before showing the dialog: the value decides which group box is visible and which
    ''' branch Button1_Click runs.
    ''' </summary>
    Public Property SetFeldAction As FieldOption
        Get
            Return _FeldAction
        End Get
        Set(value As FieldOption)
            _FeldAction = value
            GroupBox1.Visible = (value = FieldOption.Add)
            GroupBox2.Visible = (value = FieldOption.Rename)
            GroupBox3.Visible = (value = FieldOption.Delete)
        End Set
    End Property

    Private Sub TableColAdd_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The field types are filled only once, so reopening the same form instance keeps the
        ' user's choice.
        If ComboBox1.Items.Count = 0 Then
            For Each Feldtyp As TGIS_FieldType In [Enum].GetValues(GetType(TGIS_FieldType))
                ComboBox1.Items.Add(Feldtyp)
            Next
            ComboBox1.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Prefills the new name with the old one, which the rename branch rejects until it is changed.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        RenameFeldName.Text = CStr(ComboBox2.SelectedItem)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' If the active layer is missing or is not a vector layer, the click does nothing.
        Dim aLayer As TGIS_LayerVector = TryCast(Form1.GIS.Get(Form1.ALayerName), TGIS_LayerVector)
        If IsNothing(aLayer) Then Exit Sub

        Try
            Select Case _FeldAction
                Case FieldOption.Add
                    ' A blank name leaves the dialog open without a result.
                    If TextBox1.Text.Trim = "" Then Exit Sub
                    aLayer.AddField(TextBox1.Text.Trim, CType(ComboBox1.SelectedItem, TGIS_FieldType), CInt(NumericUpDown1.Value), CInt(NumericUpDown2.Value))

                Case FieldOption.Rename
                    Dim AlterName As String = CStr(ComboBox2.SelectedItem)
                    Dim NeuerName As String = RenameFeldName.Text.Trim
                    ' Missing column, blank name or an unchanged name all leave the dialog open.
                    If IsNothing(AlterName) Or NeuerName = "" Or NeuerName = AlterName Then Exit Sub
                    ' The column is copied under the new name with its type and width, then the old
                    ' one is deleted.
                    Dim Info As TGIS_FieldInfo = aLayer.FieldInfo(aLayer.FindField(AlterName))
                    aLayer.AddField(NeuerName, Info.FieldType, Info.Width, Info.Decimal)
                    For Each shp As TGIS_Shape In aLayer.Loop(aLayer.Extent, "", Nothing, "", True)
                        shp.SetField(NeuerName, shp.GetField(AlterName))
                    Next
                    ' The old column is deleted only after all values are copied, so an exception
                    ' while copying leaves both columns in the layer.
                    aLayer.DeleteField(AlterName)

                Case FieldOption.Delete
                    If IsNothing(ComboBox3.SelectedItem) Then Exit Sub
                    aLayer.DeleteField(CStr(ComboBox3.SelectedItem))
            End Select
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try

        ' OK is only set when an action ran without an exception.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
