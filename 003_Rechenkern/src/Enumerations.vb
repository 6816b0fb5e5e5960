''' <summary>
''' Defines selection enums and a height record; Road and RailRoad fix explicit integer values,
''' while the other enums number their members from 0.
''' </summary>
Public Enum Road
    RLS90 = 0
    NMPB_Routes_96 = 1
    VBUS = 2
    NMPBInterim = 3
End Enum

Public Structure Super_Grid_Heights
    Public h1 As Double
    Public h2 As Double
    ''' <summary>
    ''' Nothing until assigned; copies of the structure share the same list.
    ''' </summary>
    Public Triangles As List(Of Integer)
    Public Delta_Z As Double
End Structure

Public Enum RailRoad
    SCHALL03 = 0
    VBUSCH = 1
    RMRInterim = 2
    SCHALL03_14 = 3
End Enum

Enum Guidline As Integer
    EU
    Germany_TALärm
    Germany_VDI
End Enum

Public Enum JSONType As Integer
    [bool]
    [int]
    [double]
    [string]
    [object]
    array
    null

    undefined 'special javascript value
End Enum

Public Enum Industry As Integer
    TALaerm_ISO9613
    TALearm_VDI2714
    VBUI
End Enum
