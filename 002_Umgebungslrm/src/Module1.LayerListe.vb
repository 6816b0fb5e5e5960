Partial Module Module1

    ''' <summary>
    ''' Die Layerliste der Layerverwaltung des Projekts (LayerV).
    ''' </summary>
    Public ReadOnly Property LayerListe As Dictionary(Of String, Layer)
        Get
            Return LayerV.LayerListe
        End Get
    End Property

End Module
