' Offers log, rounding, string replace and current-time helpers, and as an iVariableBag answers
' every variable name with a String-typed EvalVariable holding a fixed placeholder text.
Imports Eval3

Public Class FieldCalcFunctions
    Implements iVariableBag

    Function GetVariable(ByVal varname As String) As iEvalTypedValue Implements iVariableBag.GetVariable

        ' A new object is built on each lookup, so every name resolves and lookup never yields
        ' Nothing.
        Return New EvalVariable("dyn1", varname, "Not used yet", GetType(String))

    End Function

    Function log(ByVal val As Double) As Double

        Return Math.Log(val)

    End Function
    Function round(ByVal val As Double) As Double

        ' Math.Round without a mode rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
        Return Math.Round(val, 0)

    End Function
    Function round2(ByVal val As Double) As Double

        Return Math.Round(val, 2)

    End Function
    Function log10(ByVal val As Double) As Double

        Return Math.Log10(val)

    End Function

    Function replace(ByVal val As String, find As String, replacewith As String) As String


        Return val.Replace(find, replacewith)

    End Function
    Function TNow() As String

        Return Now.ToString

    End Function


End Class
