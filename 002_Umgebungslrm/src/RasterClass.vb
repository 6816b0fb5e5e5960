''' <summary>
''' Rechenraster des Projekts (SetupClass.Raster).
''' </summary>
Public Class RasterClass
    Public GridH As Double
    Public GridWidth As Double
    Public XMax As Double
    Public XMin As Double
    Public YMax As Double
    Public YMin As Double
    Public VGrid_Raster_Width As Double
    Public VGrid_Farbpalette As String = ""

    Public ReadOnly Property RasterWidth() As Double
        Get
            ' Gives the width along X; it is negative if XMin is larger than XMax, since nothing
            ' here orders the bounds.
            Return XMax - XMin
        End Get
    End Property

    Public ReadOnly Property RasterHeight() As Double
        Get
            Return YMax - YMin
        End Get
    End Property

    Public ReadOnly Property RasterArea() As Double
        Get
            ' Multiplies width by height; for example, X 0..200 and Y 0..100 give 20000.
            Return RasterWidth * RasterHeight
        End Get
    End Property
End Class
