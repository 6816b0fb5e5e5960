''' <summary>
''' Coordinate grid (layer Help_Raster) with points every Abstand metres over a rectangle; starts
''' with the visible map extent.
''' </summary>
Public Class SetProjectExtent

    Private Sub SetProjectExtent_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim Ausschnitt As TatukGIS.NDK.TGIS_Extent = Form1.GIS.VisibleExtent
        NumericUpDown1.Value = CDec(Math.Floor(Ausschnitt.XMin))
        NumericUpDown2.Value = CDec(Math.Floor(Ausschnitt.YMin))
        If NumericUpDown3.Value = 0 Then NumericUpDown3.Value = 100
        NumericUpDown4.Value = CDec(Math.Ceiling(Ausschnitt.XMax - Ausschnitt.XMin))
        NumericUpDown5.Value = CDec(Math.Ceiling(Ausschnitt.YMax - Ausschnitt.YMin))
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If NumericUpDown3.Value <= 0 Then Exit Sub
        Form1.AddKoordinatenGitter(CDbl(NumericUpDown1.Value), CDbl(NumericUpDown2.Value), CDbl(NumericUpDown3.Value), CDbl(NumericUpDown4.Value), CDbl(NumericUpDown5.Value))
    End Sub

End Class
