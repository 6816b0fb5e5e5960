''' <summary>
''' Thins a comma-separated XYZ point file by skipping its first line, snapping X and Y to a 10-unit
''' grid with fixed offsets subtracted, rounding Z to one decimal, and writing one
''' semicolon-separated point per grid cell to a second file.
''' </summary>
Class TestFunktionen
    Public Shared Sub XYZ_Daten_ausdünnen()
        Dim s As String
        Dim sr As IO.StreamReader = New IO.StreamReader("e:\6640all.txt")
        Dim sw As IO.StreamWriter = New IO.StreamWriter("e:\6640all2.txt")
        Dim I As Integer = 0
        Dim Arr() As String
        Dim X, Y, Z As String
        Dim hz As Double = 0
        Dim di As Dictionary(Of String, String) = New Dictionary(Of String, String)

        Do
            s = sr.ReadLine

            If IsNothing(s) Then Exit Do

            Arr = s.Split(",")


            If I > 0 AndAlso Arr.Length >= 3 Then


                ' Snaps to a 10-unit grid and removes the offset, e.g. 2501234.7 gives 1230.
                X = Int(Val(Arr(0)) / 10) * 10 - 2500000
                Y = Int(Val(Arr(1)) / 10) * 10 - 5600000
                Z = Math.Round(Val(Arr(2)), 1)

                If Val(Z) > hz Then hz = Val(Z)

                ' Only the first line of each grid cell is written.
                If Not di.ContainsKey(X & Y) Then
                    di.Add(X & Y, "1")
                    sw.WriteLine(X & ";" & Y & ";" & Z)
                End If
            End If
            I += 1



        Loop
        sr.Close()
        sr.Dispose()
        sw.Close()
        sw.Dispose()



    End Sub

End Class
