''' <summary>
''' Ergebnis von Form1.test_matrix für einen Block: Höhenspanne, mittlere, kleinste und größte Höhe,
''' Blockbreite, Mittelpunkt und die Punkte der kleinsten und größten Höhe.
''' </summary>
Public Class Test_Result
    Public diffH As Double
    Public Avarage_H As Double
    Public Min_H As Double
    Public Max_H As Double
    Public _w As Integer
    Public Point As TatukGIS.NDK.TGIS_Point
    Public Point_Min As TatukGIS.NDK.TGIS_Point
    Public Point_Max As TatukGIS.NDK.TGIS_Point
End Class
