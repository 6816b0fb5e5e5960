''' <summary>
''' States of the FehlerMeldung event of RKern, sent as their Integer: 1 means finished with error.
''' </summary>
Public Class FehlerMeldungEventArgs
    Inherits EventArgs

    Public Enum States As Integer
        Abgeschlossen = 0
        Abgeschlossen_mit_Fehler = 1
    End Enum
End Class
