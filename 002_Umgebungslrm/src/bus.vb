''' <summary>
''' Eine Strecke und wie viele Punkte einer Busfahrt im Suchradius um sie liegen.
''' </summary>
Public Structure bus
    Public shp_id As Integer
    Public anz_Str_im_radius As Integer

    Public Sub New(ByVal _shp_id As Integer, ByVal _anz_Str_im_radius As Integer)
        shp_id = _shp_id
        anz_Str_im_radius = _anz_Str_im_radius
    End Sub
End Structure
