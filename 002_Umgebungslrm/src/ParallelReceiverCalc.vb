''' <summary>
''' Hilfsobjekt der parallelen Einzelpunktrechnung: der geladene Rechenkern Kern und die Rechnung eines Immissionspunktes (CalcReceiver).
''' </summary>
Public Class ParallelReceiverCalc
    Public Kern As Rechenkern.RKern

    ''' <summary>
    ''' Rechnet einen Immissionspunkt und schreibt sein Ergebnis. IPCalc arbeitet auf den Feldern von Kern, daher rechnet immer nur ein Punkt zugleich.
    ''' </summary>
    Public Sub CalcReceiver(ByVal R As Rechenkern.RKern.ReceiverO)
        SyncLock Kern
            Kern.IPCalc(R.x1, R.y1, If(R.Is_Abs, R.zAbs, R.zRel), R.Is_Abs, True)
        End SyncLock
    End Sub
End Class
