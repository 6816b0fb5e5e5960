''' <summary>
''' Sets the coordinate system of the map by its EPSG code.
''' </summary>
Public Class Set_Coordinate_System

    Private Sub Set_Coordinate_System_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Label2.Text = "EPSG:" & Form1.GIS.CS.EPSG
        NumericUpDown1.Value = Form1.GIS.CS.EPSG
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Form1.GIS.CS = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(CInt(NumericUpDown1.Value))
        Form1.GIS.Update()
    End Sub

End Class
