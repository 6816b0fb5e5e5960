''' <summary>
''' Holds one named record's numeric results together with its position, height, layer name and
''' identifier. Double values are stored exactly as assigned and rounded only when read, to the
''' number of decimals chosen at construction. Changing that setting therefore changes only what
''' callers see, never the stored data.
''' </summary>
Public Class IP_Gesammt_Erg
    Public IP_Name As String

    ''' <summary>
    ''' These backing fields keep full precision, and only the public getters round them.
    ''' </summary>
    Private _ld, _le, _ln, _lde, _lden As Double
    Private _z As Double
    Private _layerName As String
    Private _uID As String
    Private _x, _y As Double

    ''' <summary>
    ''' Every Double getter rounds to this many decimal places, which defaults to 1 under the
    ''' parameterless constructor.
    ''' </summary>
    Private _round As Integer = 1

    Sub New ()

    End Sub

    ''' <summary>
    ''' Round must lie between 0 and 15, or Math.Round throws ArgumentOutOfRangeException on the
    ''' first Double read rather than here.
    ''' </summary>
    Sub New (ByVal Round As Integer)
        _round = Round
    End Sub

    Public Property Ld() As Double
        Get
            ' Math.Round defaults to banker's rounding, so with _round = 1 a stored 52.25 reads as
            ' 52.2, not 52.3.
            Return Math.Round(_ld, _round)
        End Get
        Set(ByVal value As Double)
            _ld = value
        End Set
    End Property

    Public Property Le() As Double
        Get
            Return Math.Round(_le, _round)
        End Get
        Set(ByVal value As Double)
            _le = value
        End Set
    End Property

    Public Property Ln() As Double
        Get
            Return Math.Round(_ln, _round)
        End Get
        Set(ByVal value As Double)
            _ln = value
        End Set
    End Property

    Public Property Lde() As Double
        Get
            Return Math.Round(_lde, _round)
        End Get
        Set(ByVal value As Double)
            _lde = value
        End Set
    End Property

    Public Property Lden() As Double
        Get
            Return Math.Round(_lden, _round)
        End Get
        Set(ByVal value As Double)
            _lden = value
        End Set
    End Property

    Public Property Z() As Double
        Get
            Return Math.Round(_z, _round)
        End Get
        Set(ByVal value As Double)
            _z = value
        End Set
    End Property

    Public Property LayerName() As String
        Get
            ' The strings are returned unrounded and are Nothing until set.
            Return _layerName
        End Get
        Set(ByVal value As String)
            _layerName = value
        End Set
    End Property

    Public Property UID() As String
        Get
            Return _uID
        End Get
        Set(ByVal value As String)
            _uID = value
        End Set
    End Property

    ''' <summary>
    ''' Coordinates round like the results, so with _round = 0 a stored 12.7 reads as 13.
    ''' </summary>
    Public Property x() As Double
        Get
            Return Math.Round(_x, _round)
        End Get
        Set(ByVal value As Double)
            _x = value
        End Set
    End Property

    Public Property y() As Double
        Get
            Return Math.Round(_y, _round)
        End Get
        Set(ByVal value As Double)
            _y = value
        End Set
    End Property
End Class
