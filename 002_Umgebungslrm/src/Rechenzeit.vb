''' <summary>
''' Tracks progress through a number of computation items and reports elapsed and estimated
''' remaining time as hh:mm:ss strings. Start must run first, since both times are measured from
''' StartZ. IP_Berechnet must be called once per finished item so the counters behind the estimate
''' stay current.
''' </summary>
Public Class Rechenzeit
    Private _anzahl_IPs As Integer
    Private _anz_Berechnete_IPs As Integer
    Private _anz_Verbleibende_IPs As Integer
    Private _verstricheneZeit As String
    Private _geschätzteRestZeit As String
    Private StartZ As DateTime
    Public Sub New()

    End Sub
    Public Sub New(ByVal Anzahl_der_IPs As Integer)
        _anzahl_IPs = Anzahl_der_IPs
    End Sub

    Public Sub Start()
        StartZ = Now
    End Sub
    ''' <summary>
    ''' Resets the total to 1 and the finished count to 0; the remaining count keeps its last value
    ''' until the next IP_Berechnet.
    ''' </summary>
    Public Sub _Stop()
        _anzahl_IPs = 1
        _anz_Berechnete_IPs = 0
    End Sub

  ''' <summary>
  ''' The remaining count is held at a minimum of 1, so the estimate never reaches zero, even after
  ''' the last item.
  ''' </summary>
  Public Sub IP_Berechnet()
    _anz_Berechnete_IPs = _anz_Berechnete_IPs + 1
    _anz_Verbleibende_IPs = _anzahl_IPs - _anz_Berechnete_IPs
    If _anz_Verbleibende_IPs < 1 Then _anz_Verbleibende_IPs = 1
  End Sub

    Public Property Anzahl_IPs() As Integer
        Get
            Return _anzahl_IPs
        End Get
        Set(ByVal value As Integer)
            _anzahl_IPs = value
        End Set
    End Property

    Public ReadOnly Property Anz_Berechnete_IPs() As Integer
        Get
            Return _anz_Berechnete_IPs
        End Get
    End Property

    Public ReadOnly Property Anz_Verbleibende_IPs() As Integer
        Get
            Return _anz_Verbleibende_IPs
        End Get
    End Property

    Public ReadOnly Property VerstricheneZeit() As String
        Get
            Dim ts As TimeSpan
            ts = Now.Subtract(StartZ)
            ' Hours come from TotalHours and can exceed 24, and "0#" pads each part to two digits.
            _verstricheneZeit = Math.Floor(ts.TotalHours).ToString("0#") & ":" & ts.Minutes.ToString("0#") & ":" & ts.Seconds.ToString("0#")
            Return _verstricheneZeit
        End Get
    End Property

    Public ReadOnly Property GeschätzteRestZeit() As String
        Get
            Dim ts As TimeSpan = Now.Subtract(StartZ)
            ' Average seconds per finished item times items left: 90 s for 3 items with 6 left
            ' gives 180 s, shown as 00:03:00. Before any item is finished the division gives NaN
            ' or Infinity, which the range check turns into "?:?:?".
            Dim Restzeit As Double = (ts.TotalSeconds / _anz_Berechnete_IPs * _anz_Verbleibende_IPs) 'Sekunden
            If Restzeit > 0 And Restzeit < 1000000 Then
                ts = TimeSpan.FromSeconds(Restzeit)
                _geschätzteRestZeit = Math.Floor(ts.TotalHours).ToString("0#") & ":" & ts.Minutes.ToString("0#") & ":" & ts.Seconds.ToString("0#")
            Else
                _geschätzteRestZeit = "?:?:?"
            End If


            Return _geschätzteRestZeit
        End Get
    End Property
End Class
