''' <summary>
''' Stopwatch of the calculations: Start, Stop, the time while running (ElapsedTimeInSeconds) and
''' the time from Start to Stop (DurationInMilliSeconds, DurationInSeconds).
''' </summary>
Public Class HighSpeedTimeGauge
    Private _uhr As New Stopwatch

    Public Sub Start()
        _uhr.Reset()
        _uhr.Start()
    End Sub

    Public Sub [Stop]()
        _uhr.Stop()
    End Sub

    Public ReadOnly Property ElapsedTimeInSeconds As Double
        Get
            Return _uhr.Elapsed.TotalSeconds
        End Get
    End Property

    Public ReadOnly Property DurationInMilliSeconds As Double
        Get
            Return _uhr.Elapsed.TotalMilliseconds
        End Get
    End Property

    Public ReadOnly Property DurationInSeconds As Double
        Get
            Return _uhr.Elapsed.TotalSeconds
        End Get
    End Property
End Class
