Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Datei-Menü"

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        OpenFile()
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
        SaveProject()
    End Sub

    Private Sub ShapeFileToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShapeFileToolStripMenuItem.Click
        ' Shapefiles are imported only once a project path is set; with no project open, the menu
        ' item does nothing.
        If IsNothing(ProjSetup.General.ProjectPath) = True Then Exit Sub
        ' These settings are assigned on every call, so values left on OpenFileDialog1 by another
        ' use of the dialog do not carry over.
        OpenFileDialog1.Filter = "Shapefile (.shp)|*.shp"
        OpenFileDialog1.DefaultExt = "shp"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = True

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            ' Each selected shapefile is imported separately, one call per file.
            For Each Shapefile As String In OpenFileDialog1.FileNames
                ImportShapeLayer(Shapefile)
            Next
        End If
    End Sub

#End Region

End Class
