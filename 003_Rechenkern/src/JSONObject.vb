''' <summary>
''' A JSON object as the licence web service sends it: its properties by name, each with value and
''' type. Strings may stand in double or single quotes; nested objects and arrays are kept as text.
''' </summary>
Public Class JSONObject
    Public Class JSONProperty
        Public Name As String
        Public Value As Object
        Public Type As JSONType
    End Class

    ''' <summary>
    ''' A repeated property name keeps only the last value, because the constructor assigns by key
    ''' rather than adding.
    ''' </summary>
    Private _properties As New Dictionary(Of String, JSONProperty)
    Private _text As String
    ''' <summary>
    ''' _pos is the single cursor shared by every helper: each one reads at _pos and leaves it just
    ''' past what it consumed.
    ''' </summary>
    Private _pos As Integer

    Public Sub New(ByVal json As String)
        _text = json.Trim
        _pos = 0
        Erwarte("{"c)
        Leerzeichen()
        ' An empty object "{}" returns here with no properties. Nothing after the closing brace of
        ' any object is examined.
        If Zeichen() = "}"c Then Return
        Do
            Leerzeichen()
            Dim p As New JSONProperty
            p.Name = LiesString()
            Leerzeichen()
            Erwarte(":"c)
            Leerzeichen()
            LiesWert(p)
            _properties(p.Name) = p
            Leerzeichen()
            ' A comma continues with the next property. Any other character ends the loop, and it
            ' must then be the closing brace.
            If Zeichen() = ","c Then _pos += 1 Else Exit Do
        Loop
        Erwarte("}"c)
    End Sub

    ''' <summary>
    ''' A property that the object does not have comes back with value Nothing and type undefined.
    ''' </summary>
    Public Function GetProperty(ByVal Name As String) As JSONProperty
        ' Lookup uses the dictionary's default comparer, so names match case-sensitively.
        If _properties.ContainsKey(Name) Then Return _properties(Name)
        Return New JSONProperty With {.Name = Name, .Type = JSONType.undefined}
    End Function

    Private Function Zeichen() As Char
        ' Reading past the end throws, so an unterminated string or object ends in a
        ' FormatException rather than an endless loop.
        If _pos >= _text.Length Then Throw New FormatException("JSON: unexpected end")
        Return _text(_pos)
    End Function

    Private Sub Leerzeichen()
        While _pos < _text.Length AndAlso Char.IsWhiteSpace(_text(_pos))
            _pos += 1
        End While
    End Sub

    Private Sub Erwarte(ByVal c As Char)
        Leerzeichen()
        If Zeichen() <> c Then Throw New FormatException("JSON: '" & c & "' expected at " & _pos)
        _pos += 1
    End Sub

    Private Function LiesString() As String
        Dim quote As Char = Zeichen()
        If quote <> """"c And quote <> "'"c Then Throw New FormatException("JSON: string expected at " & _pos)
        _pos += 1
        Dim sb As New System.Text.StringBuilder
        While Zeichen() <> quote
            Dim c As Char = Zeichen()
            ' Escapes not listed below keep the character itself, so \" appends a quote without
            ' ending the string, and \\ appends one backslash.
            If c = "\"c Then
                _pos += 1
                c = Zeichen()
                Select Case c
                    Case "n"c : c = vbLf
                    Case "t"c : c = vbTab
                    Case "r"c : c = vbCr
                    Case "b"c : c = vbBack
                    Case "f"c : c = vbFormFeed
                    Case "u"c
                        c = ChrW(Convert.ToInt32(_text.Substring(_pos + 1, 4), 16))
                        _pos += 4
                End Select
            End If
            sb.Append(c)
            _pos += 1
        End While
        _pos += 1
        Return sb.ToString
    End Function

    Private Sub LiesWert(ByVal p As JSONProperty)
        Dim c As Char = Zeichen()
        If c = """"c Or c = "'"c Then
            p.Value = LiesString() : p.Type = JSONType.string
        ElseIf c = "{"c Or c = "["c Then
            ' Depth counts opening and closing brackets of either kind. For [1,{"a":2}] it goes 1,
            ' 2, 1, 0, and the whole text, brackets included, is stored.
            Dim start As Integer = _pos, tiefe As Integer = 0
            Do
                c = Zeichen()
                ' Strings are skipped whole, so brackets inside quoted text do not change the
                ' depth.
                If c = """"c Or c = "'"c Then LiesString() : Continue Do
                If c = "{"c Or c = "["c Then tiefe += 1
                If c = "}"c Or c = "]"c Then tiefe -= 1
                _pos += 1
            Loop While tiefe > 0
            p.Value = _text.Substring(start, _pos - start)
            p.Type = If(_text(start) = "{"c, JSONType.object, JSONType.array)
        Else
            Dim start As Integer = _pos
            ' A bare value ends at a comma, a closing bracket, a space or the end of the text.
            While _pos < _text.Length AndAlso ",}] ".IndexOf(_text(_pos)) < 0
                _pos += 1
            End While
            Dim wort As String = _text.Substring(start, _pos - start)
            Select Case wort
                Case "true", "false" : p.Value = (wort = "true") : p.Type = JSONType.bool
                Case "null" : p.Value = Nothing : p.Type = JSONType.null
                Case Else
                    ' The type is chosen by the text: 12 becomes a Long of type int, while 12.5 or
                    ' 1e3 become a Double. Any other bare word makes Parse throw.
                    If wort.Contains(".") Or wort.Contains("e") Or wort.Contains("E") Then
                        p.Value = Double.Parse(wort, Globalization.CultureInfo.InvariantCulture) : p.Type = JSONType.double
                    Else
                        p.Value = Long.Parse(wort, Globalization.CultureInfo.InvariantCulture) : p.Type = JSONType.int
                    End If
            End Select
        End If
    End Sub
End Class
