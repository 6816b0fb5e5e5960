''' <summary>
''' Aufteilung des Rasters in Kacheln (SetupClass.Kacheln, gefüllt von SetupClass.SetKacheln).
''' </summary>
Public Class KachelClass
    Public AnzH As Integer
    Public AnzV As Integer
    Public UseTiles As Boolean
    Public KachelWidth As Double
    Public KachelHeight As Double
    Public KachelList As New Dictionary(Of String, EineKachel)

    ''' <summary>
    ''' Fläche einer Kachel in km².
    ''' </summary>
    Public ReadOnly Property KachelArea_Km2() As Double
        Get
            Return KachelWidth * KachelHeight / 1000000.0
        End Get
    End Property

    Public ReadOnly Property AnzahlKacheln() As Integer
        Get
            Return KachelList.Count
        End Get
    End Property

    Public Class EineKachel
        Public Nr As Integer
        Public XMin As Double
        Public XMax As Double
        Public YMin As Double
        Public YMax As Double
        Public ListOfFiles As New List(Of String)
        ''' <summary>
        ''' Die Kachel, um den Suchradius erweitert: Quellen darin wirken auf die Kachel.
        ''' </summary>
        Public Shp As Extent_Struct

        Public Sub SetShp(ByVal Radius As Double)
            Shp.Prepare(XMin - Radius, YMin - Radius, XMax + Radius, YMax + Radius)
        End Sub
    End Class
End Class
