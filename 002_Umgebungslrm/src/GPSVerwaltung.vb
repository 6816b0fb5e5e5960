''' <summary>
''' Converts GPS positions given in WGS84 into one target projected system chosen once in the
''' constructor, and keeps a running blend of the positions passed to AddPosition. The constructor
''' fixes target_cs, which KoordTransform then uses for every conversion. GPS_Mittelung collects
''' every added point, while AktuellerMittelwert holds the blended value.
''' </summary>
Public Class GPSVerwaltung
    Public GPS_IsRunning As Boolean = False
    Public ComPort As Integer
    Public GPS_Time As DateTime

    Private KoordTransformation As Integer
    Private target_cs As TatukGIS.NDK.TGIS_CSCoordinateSystem
    Public GPS_Position As TatukGIS.NDK.TGIS_Point
    Public GPS_Mittelung As List(Of TatukGIS.NDK.TGIS_Point) = New List(Of TatukGIS.NDK.TGIS_Point)
    Public AktuellerMittelwert As TatukGIS.NDK.TGIS_Point
    Public Mittelung As Boolean
    Public Enum GPS_Transform
        GK_2
        GK_3
        GK_4
        GK_5
        UTM_31N
        UTM_32N
        UTM_33N

        Luxemburg
    End Enum
    Public Sub New(ByVal _target_cs As GPS_Transform, _com_port As Integer)
        ' Each enum member maps to one EPSG code; target_cs stays Nothing only for a value outside
        ' the enum.
        Select Case _target_cs
            Case GPS_Transform.Luxemburg
                target_cs = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(2169) 'LUREF / Luxembourg TM'
            Case GPS_Transform.GK_2
                target_cs = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(31466)
            Case GPS_Transform.GK_3
                target_cs = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(31467)
            Case GPS_Transform.GK_4
                target_cs = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(31468)
            Case GPS_Transform.GK_5
                target_cs = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(31469)
            Case GPS_Transform.UTM_31N
                target_cs = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(25831)
            Case GPS_Transform.UTM_32N
                target_cs = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(25832)
            Case GPS_Transform.UTM_33N
                target_cs = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(25833)


        End Select
        ComPort = _com_port
    End Sub
    Public Function KoordTransform(_wgs84_point As TatukGIS.NDK.TGIS_Point) As TatukGIS.NDK.TGIS_Point

        ' The source system is built anew on each call, and the point is projected into the
        ' target_cs set in the constructor.
        Dim wgs84_cs As TatukGIS.NDK.TGIS_CSCoordinateSystem = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(4326)

        Return wgs84_cs.ToCS(target_cs, _wgs84_point)

    End Function
    Public Sub AddPosition(Point As TatukGIS.NDK.TGIS_Point)
        GPS_Mittelung.Add(Point)

        ' The first point sets the value. Each later point is averaged with the current value, so
        ' it counts for half: X values 0, 4, 8 give 0, then 2, then 5.
        If GPS_Mittelung.Count = 1 Then
            AktuellerMittelwert = Point
        Else
            AktuellerMittelwert.X = AktuellerMittelwert.X + Point.X
            AktuellerMittelwert.X = AktuellerMittelwert.X / 2

            AktuellerMittelwert.Y = AktuellerMittelwert.Y + Point.Y
            AktuellerMittelwert.Y = AktuellerMittelwert.Y / 2

        End If


    End Sub
End Class
