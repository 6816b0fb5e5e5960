''' <summary>
''' Meteorologie (SetupClass.Meteorologie): Windrichtungshäufigkeiten in 30°-Sektoren, C0 in
''' 10°-Sektoren je Tag/Abend/Nacht.
''' </summary>
Public Class MeteorologieClass
    Public UseDayFactors As Boolean
    Public Calme_D As Double
    Public Calme_E As Double
    Public Calme_N As Double
    Public C0_direkt As Boolean
    Public C0_Konstant As Boolean
    Public C0_Windstatistik As Boolean
    Public C0_KonstantFactor_D As Single
    Public C0_KonstantFactor_E As Double
    Public C0_KonstantFactor_N As Double
    Public Heuf_Verteilung_D(11) As Double
    Public Heuf_Verteilung_E(11) As Double
    Public Heuf_Verteilung_N(11) As Double
    Public C0_10_D(35) As Double
    Public C0_10_E(35) As Double
    Public C0_10_N(35) As Double
    Public C0_10_D_direkt(35) As Double
    Public C0_10_E_direkt(35) As Double
    Public C0_10_N_direkt(35) As Double

    ''' <summary>
    ''' Die 36 C0-Werte (0°..350°) der Zeit, nach der gewählten Art: konstant, direkt eingegeben
    ''' oder aus der Windstatistik.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal Zeit As Times) As Double()
        Get
            Dim Werte(35) As Double
            ' Konstant is checked before direkt, so it wins when both flags are set; with neither
            ' flag set, the wind-statistics arrays are returned. Zeit 0, 1 and 2 pick the _D, _E
            ' and _N values, because Choose counts from 1.
            If C0_Konstant Then
                Dim Faktor As Double = Choose(Zeit + 1, C0_KonstantFactor_D, C0_KonstantFactor_E, C0_KonstantFactor_N)
                ' Fills all 36 sectors with one value, e.g. a factor of 2 gives 36 entries of 2,
                ' in a new array on each call.
                For i As Integer = 0 To 35
                    Werte(i) = Faktor
                Next
                Return Werte
            End If
            ' Returns the stored array itself, so a caller that changes it also changes this
            ' object's data.
            If C0_direkt Then Return Choose(Zeit + 1, C0_10_D_direkt, C0_10_E_direkt, C0_10_N_direkt)
            Return Choose(Zeit + 1, C0_10_D, C0_10_E, C0_10_N)
        End Get
    End Property

    ''' <summary>
    ''' A Zeit outside 0 to 2 makes Choose return Nothing, which comes back as 0.0.
    ''' </summary>
    Public Function GetCalme_byTime(ByVal Zeit As Times) As Double
        Return Choose(Zeit + 1, Calme_D, Calme_E, Calme_N)
    End Function
End Class
