''' <summary>
''' Beurteilungszeiten (SetupClass.RefTime): TimeDef ordnet jeder Stunde 0..23 Tag, Abend oder Nacht zu.
''' </summary>
Public Class RefTimeClass
    ''' <summary>
    ''' The reference times count entries rather than check hours, so duplicate or missing hours
    ''' change them.
    ''' </summary>
    Public TimeDef As New List(Of Times)
    Public TimePenalty_D As Double
    Public TimePenalty_E As Double
    Public TimePenalty_N As Double
    Public Time_TALaerm_D As Double
    Public Time_TALaerm_RZ As Double
    Public Time_TALaerm_N As Double
    Public UseCustomReferenceTimes As Boolean

    Public ReadOnly Property ReferenceTime_D() As Integer
        Get
            Return Stunden(Times.DAY)
        End Get
    End Property

    Public ReadOnly Property ReferenceTime_E() As Integer
        Get
            Return Stunden(Times.EVENING)
        End Get
    End Property

    Public ReadOnly Property ReferenceTime_N() As Integer
        Get
            Return Stunden(Times.NIGHT)
        End Get
    End Property

    Private Function Stunden(ByVal Zeit As Times) As Integer
        ' Counts matching entries. For example, 16 DAY, 2 EVENING and 6 NIGHT entries give 16, 2
        ' and 6, and an empty list gives 0 for all three.
        Return TimeDef.FindAll(Function(t) t = Zeit).Count
    End Function
End Class
