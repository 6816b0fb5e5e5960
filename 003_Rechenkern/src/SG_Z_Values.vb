''' <summary>
''' Value type bundling five Double heights, h1 to h5, copied whole on assignment.
''' </summary>
Public Structure SG_Z_Values
    Public h1 As Double
    Public h2 As Double
    Public h3 As Double
    Public h4 As Double
    Public h5 As Double
End Structure
