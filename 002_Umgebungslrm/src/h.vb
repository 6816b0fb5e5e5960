''' <summary>
''' Hilfsobjekt der parallelen Einzelpunktrechnung: der geladene Rechenkern v und die Rechnung eines Immissionspunktes (w).
''' </summary>
Public Class h
    Public v As Rechenkern.RKern

    ''' <summary>
    ''' Rechnet einen Immissionspunkt und schreibt sein Ergebnis. IPCalc arbeitet auf den Feldern von v, daher rechnet immer nur ein Punkt zugleich.
    ''' </summary>
    Public Sub w(ByVal R As Rechenkern.RKern.ReceiverO)
        SyncLock v
            v.IPCalc(R.x1, R.y1, If(R.Is_Abs, R.zAbs, R.zRel), R.Is_Abs, True)
        End SyncLock
    End Sub
End Class
