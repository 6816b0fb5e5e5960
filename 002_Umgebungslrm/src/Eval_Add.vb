' Supplies a natural log, a string replace and a pass-through of its input, and as an iVariableBag
' resolves no variable names at all.
Imports Eval3
Public Class Eval_Add
    Implements iVariableBag


    Public Function GStr(ByVal imput As String) As String

        Return imput


    End Function

    Function log(ByVal val As Double) As Double

        Return Math.Log(val)

    End Function
    Function replace(ByVal val As String, find As String, replacewith As String) As String


        Return val.Replace(find, replacewith)

    End Function
    Function GetVariable(ByVal varname As String) As iEvalTypedValue Implements iVariableBag.GetVariable

        ' Every name gets Nothing, so this bag contributes no variables.
        Return Nothing
    End Function

End Class
