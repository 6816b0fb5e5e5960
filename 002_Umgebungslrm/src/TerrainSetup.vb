''' <summary>
''' Geländemodell des Projekts (SetupClass.Terrain).
''' </summary>
Public Class TerrainSetup
    Public CreationDate As Date
    Public Extent As Extent_Struct
    Public MaxZ As Double
    Public MinZ As Double
    Public TerrainChanged As Boolean
    Public UID As String = ""
    Public UseTerrain As Boolean
    ''' <summary>
    ''' Starts as an empty list, so callers can add names without creating it first.
    ''' </summary>
    Public UsedLayerNames As New List(Of String)
End Class
