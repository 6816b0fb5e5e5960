' Stand-in for the external program triangle.exe: the console program around TriangleProgramm.

''' <summary>
''' triangle.exe [-switches] "file", as Triangulation starts it: the command line goes on to
''' TriangleProgramm.Ausfuehren.
''' </summary>
Module Triangle

    Function Main(ByVal args() As String) As Integer
        Return TriangleProgramm.Ausfuehren(String.Join(" ", args.Select(Function(a) If(a.StartsWith("-"), a, """" & a & """"))))
    End Function

End Module
