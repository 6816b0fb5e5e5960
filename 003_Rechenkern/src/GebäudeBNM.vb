' Holds building data for the calculation: storey heights plus facades, whose points each carry a
' list of per-point results. GetHeights and GetLeq turn these lists into semicolon-separated text,
' one value per entry.
Imports System.Text

Class GebäudeBNM
    Public StockwerkHöhen As New List(Of Double)
    Public Fassaden As New List(Of Fassade)

    ''' <summary>
    ''' Joins the heights in list order with ";" and trims the last separator, so 3.0 and 2.8 give
    ''' "3;2.8". An empty list gives "". Numbers are formatted with the current culture.
    ''' </summary>
    Public Function GetHeights() As String
        Dim r As New StringBuilder
        Dim i As Integer
        For i = 0 To StockwerkHöhen.Count - 1
            r.Append(StockwerkHöhen(i))
            r.Append(";")
        Next
        Return r.ToString.TrimEnd(";"c)
    End Function

    Class Fassade
        Public Nr As Integer

        Public Col As New List(Of FassadenPoints)

        ' Orientierung von Nord
        Public FassadeRichtung As Double

    End Class

    Class FassadenPoints
        Public x As Double
        Public y As Double
        Public r1x As Double
        Public r1y As Double
        Public r2x As Double
        Public r2y As Double
        Public r3x As Double
        Public r3y As Double
        Public r4x As Double
        Public r4y As Double

        Public ColErgList As New List(Of RKern.IPCalcResults)

        ''' <summary>
        ''' Returns five strings in a fixed order: D, E, N, DE and DEN totals. Unlike GetHeights,
        ''' each string keeps a trailing ";". An empty ColErgList gives five empty strings.
        ''' </summary>
        Public Function GetLeq() As String()
            Dim _ldg, _lde, _ldn, _ldeg, _ldeng As New StringBuilder

            For Each iperg In ColErgList
                _ldg.Append(iperg.LeqDGes)
                _ldg.Append(";")
                _lde.Append(iperg.LeqEGes)
                _lde.Append(";")
                _ldn.Append(iperg.LeqNGes)
                _ldn.Append(";")


                _ldeg.Append(iperg.LeqDEGes)
                _ldeg.Append(";")
                _ldeng.Append(iperg.LeqDENGes)
                _ldeng.Append(";")
            Next
            Dim arre(4) As String
            arre(0) = _ldg.ToString
            arre(1) = _lde.ToString
            arre(2) = _ldn.ToString
            arre(3) = _ldeg.ToString
            arre(4) = _ldeng.ToString
            Return arre

        End Function

    End Class

End Class
