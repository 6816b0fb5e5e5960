' Evaluates an arithmetic expression string to a Double using two stacks: ops for pending
' operators and functions, and var for operand values. Eval calls Parse for one token at a time.
' Numbers go onto var, while operators first reduce entries of higher or equal priority through
' Prior and doOperation and are then pushed; brackets bound those reductions. The letters a, b, c,
' x and y stand for the field values, and both stacks are fields cleared at the start of each
' Eval.
Imports System.Math
Imports System.Collections

Namespace Arrows
Public Class Math_Evaluetor
    ''' <summary>
    ''' Values substituted for the letters x, y, a, b and c inside numeric tokens; only Parse reads
    ''' them, since doOperation declares its own local x and y.
    ''' </summary>
    Dim x As Double = 2
    Dim y As Double = 3
    Dim a As Double = 4
    Dim b As Double = 5
    Dim c As Double = 6
    ''' <summary>
    ''' var also holds 0 placeholders so that doOperation can always pop two values.
    ''' </summary>
    Dim ops As New Stack()
    Dim var As New Stack()

    ''' <summary>
    ''' Returns the value of expr, or Nothing (0 for a Double) after showing an error. Example
    ''' "2(3+4)": 2 is pushed, the "(" triggers an implied "*", the bracket reduces 3+4 to 7, and
    ''' the final loop gives 14.
    ''' </summary>
    Private Function Eval(ByVal expr As String) As Double

        Dim i As Integer 'Mathematical evaluator
        ' True while an operand, function, minus sign or bracket is expected and False right after
        ' a value, so the checks below can tell unary from binary position.
        Dim firstTerm As Boolean = True
        Dim Type As String = ""
        Dim num As Double = 0
        Dim fexpr As String = ""

        ops.Clear()
        var.Clear()

        i = 1
        While i <= Len(expr)
            Dim startid = i
            'get the next expression element
            '(parse always returns the next expression element - a number, operator,
            'function or bracket of the contents of expr, starting at position ptr, returning
            'type as the type of element found)
            Parse(expr, i, Type, fexpr, num, firstTerm)

            If Type = "Invalid character" Then
                DoError(Type, startid)
                Return Nothing
            ElseIf firstTerm And Type = "Operator" Then
                DoError("Variable expected", startid)
                Return Nothing
            ElseIf Not firstTerm And Type = "Open bracket" Then
                'implied multiplication, eg 4x, 2(3+4)
                'insert implied op
                fexpr = "*"
                ' Parse has already moved i past the "(", so stepping back makes the next pass
                ' read the same bracket again, now with firstTerm True, and push it after the
                ' inserted "*".
                Type = "Operator"
                'and decrement ptr so we parse this all again
                i = i - 1
            ElseIf Not firstTerm And Type <> "Operator" And Type <> "Close bracket" Then
                ' Reached when a number or function directly follows a value, as in "2 sin x";
                ' "2x" never gets here because Parse reads it as one numeric token.
                DoError("Operator expected", startid)
                Return Nothing
            End If

            Select Case Type
                Case "Numeric"
                    Var.Push(num)
                    firstTerm = False
                Case "Operator"
                    If ops.Count > 0 Then
                        ' Because Prior uses >=, equal priorities reduce left to right: "8-3-2"
                        ' computes 8-3 first and gives 3, and "2^3^2" gives 64.
                        While ops.Count > 0 AndAlso Prior(ops.Peek(), fexpr)
                            doOperation()
                        End While
                    End If
                    ops.Push(fexpr)
                    ' ² and ° are postfix, so the 0 pushed here becomes the y that doOperation
                    ' pops first. The earlier operand becomes x, and firstTerm stays False so that
                    ' an operator must follow.
                    If fexpr = "²" Or fexpr = "°" Then
                        ' impliziter operator, daher erhöht sich die anzahl der Variablen um eins
                        ' und das hinzugefügte variable muss auf 0 gesetzt werden.
                        var.Push(0)
                    Else
                        firstTerm = True
                    End If

                Case "Function"
                    ' Functions and "_" take their argument after them, so the 0 sits below it and
                    ' becomes the unused x in doOperation.
                    ops.Push(fexpr)
                    var.Push(0)
                Case "Open bracket"
                    ops.Push("(")
                Case "Close bracket"
                    While ops.Count <> 0 AndAlso (ops.Peek() <> "(")
                        doOperation()
                    End While
                    If ops.Count = 0 Then
                        MsgBox("Invalid expression")
                        Return Nothing
                    Else
                        fexpr = ops.Pop()
                    End If
            End Select
        End While

        ' Reduces while at least two values remain. For "(1+2", "+" gives 3 and the loop then
        ' stops with "(" still on ops, so the check below reports the expression as invalid.
        While ops.Count > 0 And var.Count > 1  'dirty hack
            doOperation()
        End While

        If ops.Count > 0 Or var.Count <> 1 Then
            MsgBox("Invalid expression")
        Else
            Return var.Pop()
        End If
    End Function

    Private Function Prior(ByVal op1 As Object, ByVal op2 As Object) As Boolean
        Prior = Priority(op1) >= Priority(op2)
    End Function
    ''' <summary>
    ''' Unlisted tokens and "(" get 0, so no operator pushed above a "(" ever pops it. Because "_"
    ''' ranks highest, in "-2^2" the negation is applied when "^" arrives, and the result is 4.
    ''' </summary>
    Private Function Priority(ByVal op) 'determine priority of operator op
        Select Case op
            Case "(" : Priority = 0
            Case "+", "-" : Priority = 1
            Case "*", "/" : Priority = 2
            Case "sin", "cos", "tan", "log", "ln", "exp", "sqr" : Priority = 3
            Case "^", "²", "°" : Priority = 4
            Case "_" : Priority = 5 ' Schaltet das negative Vorzeichen, welches an 1. Stelle steht nach merzen um
            Case Else : Priority = 0
        End Select
    End Function

    ''' <summary>
    ''' Pops the operator, then the right and left values. Unary entries use one of them: x for ²
    ''' and °, y for functions and "_". The result is pushed back onto var and also returned.
    ''' </summary>
    Private Function doOperation() 'perform last operation from ops, fetching arguments from var and
        'pushing result back onto var

        Dim fn As String : fn = ops.Pop()

        Dim y As Double : y = var.Pop()
        Dim x As Double : x = var.Pop()

        Select Case fn
            Case "+" : y = x + y
            Case "-" : y = x - y
            Case "*" : y = x * y
            Case "/" : y = x / y
            Case "^" : y = x ^ y
            Case "²" : y = x * x
            ' For "sin 90°" the ° is applied first, giving 90*PI/180 = PI/2, and sin then yields
            ' 1.
            Case "°" : y = x * PI / 180

            Case "sin" : y = Sin(y)
            Case "cos" : y = Cos(y)
            Case "tan" : y = Tan(y)
            Case "log" : y = Log10(y)
            Case "ln" : y = Log(y)
            Case "exp" : y = Exp(y)
            Case "sqr" : y = Sqrt(y)
            Case "_" : y = -y 'negative one's complemment, see above
        End Select

        var.Push(y)

        doOperation = y
    End Function


    ''' <summary>
    ''' Reads one token at eptr after skipping spaces and sets type, op for operator or function
    ''' names, and value for numbers; eptr is left just after the token, and varexpected is Eval's
    ''' firstTerm.
    ''' </summary>
    Private Sub Parse(ByVal expr, ByRef eptr, ByRef type, ByRef op, ByRef value, ByVal varexpected)
        Dim [decimal] As Integer = 1
        Dim DecimalFound As Boolean = False
        Dim firstChar As Boolean = True
        Dim fracpart As Boolean = False

        While Mid(expr, eptr, 1) = " " 'skip spaces
            eptr = eptr + 1
        End While

        type = ""
        op = ""
        value = 0


        ' expr is ByVal, so this rewrite only changes Parse's copy; it sends the minus sign to the
        ' function branch below as "_".
        If varexpected And (Mid(expr, eptr, 1) = "-") Then
            'convert unary minus to one's complement operator
            'eg -x -> _x
            Mid(expr, eptr, 1) = "_"
        End If

        Dim ch As String : ch = Mid(expr, eptr, 1)
        ' Without this, the "c" of "cos" would be read as the variable c.
        If Mid(expr, eptr, 3) = "cos" Then ch = "cos"

        Select Case ch
            Case "(" : type = "Open bracket" : eptr = eptr + 1
            Case ")" : type = "Close bracket" : eptr = eptr + 1
            ' A numeric token runs over digits, a dot and the letters, and each letter multiplies
            ' the value read so far. Example "3x²": 3, then 3*2 = 6, then the ² is absorbed,
            ' giving 12.
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "a", "b", "c", "x", "y" 'a number, compute value
                type = "Numeric"
                Do
                    Dim c1 As String = Mid(expr, eptr, 1)
                    Select Case c1
                        Case "a"
                            If firstChar Then
                                value = a
                            Else
                                value = value * a
                            End If
                        Case "b"
                            If firstChar Then
                                value = b
                            Else
                                value = value * b
                            End If
                        Case "c"
                            If firstChar Then
                                value = c
                            Else
                                value = value * c
                            End If
                        Case "x"
                            If firstChar Then
                                value = x
                            Else
                                value = value * x
                            End If
                            If Mid(expr, eptr + 1, 1) = "²" Then
                                value = value * x
                                eptr = eptr + 1
                            End If

                        Case "y"
                            If firstChar Then
                                value = y
                            Else
                                value = value * y
                            End If
                            If Mid(expr, eptr + 1, 1) = "²" Then
                                value = value * y
                                eptr = eptr + 1
                            End If
                        Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                            value = 10 * value + Val(Mid(expr, eptr, 1))
                            ' Counts the digits after the dot: "2.5" collects 25 with [decimal] =
                            ' 10, and the division below yields 2.5.
                            If DecimalFound Then [decimal] = 10 * [decimal]
                        Case "."
                            DecimalFound = True
                        Case Else
                            ' Any other character, including the empty string past the end, ends
                            ' the token; stepping back cancels the increment below so that eptr
                            ' stays on that character.
                            eptr = eptr - 1
                            fracpart = True
                    End Select
                    firstChar = False
                    eptr = eptr + 1 'get rest of number
                Loop Until fracpart
                value = value / [decimal]
            Case "+", "-", "*", "/", "^", "²", "°" 'an operator
                type = "Operator"
                op = Mid(expr, eptr, 1)
                eptr = eptr + 1
            ' Tried in order: "_", then two-letter "ln", then the three-letter names.
            Case Else
                type = "Function"
                Dim c2 As String : c2 = Mid(expr, eptr, 1)
                Select Case c2
                    Case "_" 'one's complement negation operator - see above
                        op = Mid(expr, eptr, 1)
                        eptr = eptr + 1
                    Case Else
                        Dim c3 As String : c3 = Mid(expr, eptr, 2)
                        Select Case c3
                            Case "ln"
                                op = Mid(expr, eptr, 2)
                                eptr = eptr + 2
                            Case Else
                                Dim c4 As String : c4 = Mid(expr, eptr, 3)
                                Select Case c4
                                    Case "sin", "cos", "tan", "log", "exp", "sqr"
                                        op = Mid(expr, eptr, 3)
                                        eptr = eptr + 3
                                    Case Else
                                        type = "Invalid character"
                                End Select
                        End Select
                End Select
        End Select
    End Sub

    Private Sub DoError(ByVal message, ByVal ptr)
        Debug.Print(message + " at position " + CStr(ptr))
        MsgBox(message)

    End Sub


End Class
End Namespace
