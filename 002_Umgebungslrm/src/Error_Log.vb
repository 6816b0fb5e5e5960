<Serializable()> Public Class Error_Log
    Private _max_Logs As Integer = 1000
    Public _err_list As New Queue(Of Exception)

    Private _fehler As Exception
    Property Max_Logs As Integer
        Get
            Return _max_Logs
        End Get
        Set(value As Integer)
            _max_Logs = value
        End Set
    End Property
    Property Fehler As Exception

        Get
            Return _fehler

        End Get
        Set(ByVal value As Exception)
            ' Entries are dropped while the count exceeds Max_Logs, so the queue
            ' holds up to Max_Logs + 1 entries.
            While _err_list.Count > _max_Logs
                _err_list.Dequeue()
            End While
            _err_list.Enqueue(value)
            _fehler = value

        End Set
    End Property


End Class
