Namespace My
    ''' <summary>
    ''' ChangeCulture as the .NET Framework does it: a new, changeable culture, so that the callers
    ''' can set its NaN symbol afterwards (Mono's version hands out the read-only invariant culture
    ''' for "").
    ''' </summary>
    Partial Friend Class MyApplication
        Public Shadows Sub ChangeCulture(ByVal cultureName As String)
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(cultureName)
        End Sub
    End Class
End Namespace
