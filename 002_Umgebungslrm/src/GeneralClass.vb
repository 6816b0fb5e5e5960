''' <summary>
''' Allgemeine Projekteinstellungen (SetupClass.General). Die Ordner des Projekts folgen aus
''' ProjectPath und ProjectName, so wie SetupClass.CreateProjectFolder sie anlegt.
''' </summary>
Public Class GeneralClass
    ''' <summary>
    ''' ProjectName and ProjectPath feed every PathTo property below; the other fields are plain
    ''' settings with no logic here.
    ''' </summary>
    Public ProjectName As String
    Public ProjectPath As String
    Public ProjDate As String
    Public Comments As String
    Public ApplicationVersion As String
    Public CalcArt As String
    Public Radius As Double
    Public Xmax As Double
    Public Xmin As Double
    Public Ymax As Double
    Public Ymin As Double
    Public BasicH As Double
    Public ExtrudeTarrain As Boolean
    Public Temperature As Double
    Public Humidity As Double
    Public Regulation_Industry As Industry
    Public Regulation_Road As Road
    Public Regulation_Railroad As RailRoad
    Public RefZahl As Integer
    Public RefZahl_Schall03_12 As Integer
    Public ReflRadius As Double
    Public Lateral_Diffraction_Radius As Double
    Public DBTolerance As Double
    Public DefaultG As Double
    Public LminP As Double
    Public NoiseReduction As Boolean
    Public Intepolation_From As Double
    Public Intepolation_To As Double
    Public GL10Flag As Boolean
    Public Agr_Aatm_Cmet_0 As Boolean
    Public Refl_IP_ignore_own_facede As Boolean
    Public OffsetX As Double
    Public OffsetY As Double
    Public ResultsTableName As String
    Public SumResultsTableName As String
    Public changeculture_calcXML As Boolean
    Public changeculture_eptable As Boolean

    ''' <summary>
    ''' Each path is rebuilt on every read, so changing ProjectPath or ProjectName moves all derived
    ''' folders at once; Temp is the only folder without the ProjectName prefix. If ProjectPath is
    ''' Nothing, &amp; treats it as "" and the result starts with "\".
    ''' </summary>
    Public ReadOnly Property PathToTempFolder() As String
        Get
            Return ProjectPath & "\Temp"
        End Get
    End Property

    Public ReadOnly Property PathToMapFolder() As String
        Get
            ' Parts are joined with a literal "\", so ProjectPath must not end in a separator:
            ' ProjectPath "...\Proj" and ProjectName "Nord" give "...\Proj\Nord_Maps", while
            ' "...\Proj\" would give a doubled "\\".
            Return ProjectPath & "\" & ProjectName & "_Maps"
        End Get
    End Property

    Public ReadOnly Property PathToPictureFolder() As String
        Get
            Return ProjectPath & "\" & ProjectName & "_Pictures"
        End Get
    End Property

    Public ReadOnly Property PathToShpFolder() As String
        Get
            Return ProjectPath & "\" & ProjectName & "_ShapeFiles"
        End Get
    End Property

    Public ReadOnly Property PathToGridFolder() As String
        Get
            Return ProjectPath & "\" & ProjectName & "_GridFiles"
        End Get
    End Property

    Public ReadOnly Property PathToCalculationFolder() As String
        Get
            ' Same pattern as the other folders, e.g. "...\Proj\Nord_CalculationFiles"; none of
            ' these properties creates or checks the folder.
            Return ProjectPath & "\" & ProjectName & "_CalculationFiles"
        End Get
    End Property

    Public ReadOnly Property PathToResultsFolder() As String
        Get
            Return ProjectPath & "\" & ProjectName & "_Results"
        End Get
    End Property

    ''' <summary>
    ''' Das Gelände (Super_Grid), das CreateTerrain als Terrain.bin in den Grid-Ordner schreibt.
    ''' </summary>
    Public ReadOnly Property PathToTerrainFile() As String
        Get
            ' Built on PathToGridFolder, so the terrain file follows ProjectName too, e.g.
            ' "...\Proj\Nord_GridFiles\Terrain.bin".
            Return PathToGridFolder & "\Terrain.bin"
        End Get
    End Property
End Class
