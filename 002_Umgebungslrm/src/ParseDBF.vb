''' <summary>
''' Liest eine dBase-Datei (.dbf, dBase III/IV) in eine DataTable: Spalten nach den Feldern der
''' Datei, gelöschte Sätze bleiben draußen.
''' </summary>
Public Class ParseDBF

    ''' <summary>
    ''' The header is read first, then one 32-byte descriptor per field up to the 0x0D terminator,
    ''' then the records. Each field becomes one column in file order, so column f of a row shares
    ''' its index with Typen(f) and Längen(f).
    ''' </summary>
    Public Shared Function ReadDBF(ByVal Pfad As String) As DataTable
        Dim Tabelle As New DataTable(IO.Path.GetFileNameWithoutExtension(Pfad))
        ' Field names and texts are decoded as Windows-1252 single bytes.
        Dim Kodierung As System.Text.Encoding = System.Text.Encoding.GetEncoding(1252)
        Using Leser As New IO.BinaryReader(IO.File.OpenRead(Pfad))
            ' Skips the version byte and the three-byte date of the last update.
            Leser.ReadBytes(4)
            Dim AnzahlSätze As Integer = Leser.ReadInt32
            Dim KopfLänge As Integer = Leser.ReadInt16
            Dim SatzLänge As Integer = Leser.ReadInt16
            ' Skips the reserved rest of the 32-byte header.
            Leser.ReadBytes(20)

            Dim Typen As New List(Of Char)
            Dim Längen As New List(Of Integer)
            Do
                Dim Kennung As Byte = Leser.ReadByte
                If Kennung = &HD Then Exit Do
                Dim Name As String = Kodierung.GetString(New Byte() {Kennung}.Concat(Leser.ReadBytes(10)).ToArray).TrimEnd(Chr(0))
                Dim Typ As Char = Chr(Leser.ReadByte)
                Leser.ReadBytes(4)
                Dim Länge As Integer = Leser.ReadByte
                Dim Nachkomma As Integer = Leser.ReadByte
                Leser.ReadBytes(14)
                Select Case Typ
                    Case "N"c, "F"c
                        ' Whole numbers under 10 digits, such as N(8,0), become Integer columns;
                        ' N(10,0) or N(12,3) become Double.
                        Tabelle.Columns.Add(Name, If(Nachkomma = 0 And Länge < 10, GetType(Integer), GetType(Double)))
                    Case "L"c
                        Tabelle.Columns.Add(Name, GetType(Boolean))
                    Case "D"c
                        Tabelle.Columns.Add(Name, GetType(Date))
                    Case Else
                        Tabelle.Columns.Add(Name, GetType(String))
                End Select
                Typen.Add(Typ)
                Längen.Add(Länge)
            Loop

            ' Records start at the header length stated in the file, not at the reader's current
            ' position.
            Leser.BaseStream.Seek(KopfLänge, IO.SeekOrigin.Begin)
            For s As Integer = 1 To AnzahlSätze
                Dim Satz() As Byte = Leser.ReadBytes(SatzLänge)
                If Satz.Length < SatzLänge Then Exit For
                ' A record whose flag byte is "*" is deleted and skipped; Pos starts at 1 below so
                ' that it steps over this byte.
                If Satz(0) = AscW("*"c) Then Continue For
                Dim Zeile As DataRow = Tabelle.NewRow
                Dim Pos As Integer = 1
                For f As Integer = 0 To Typen.Count - 1
                    Dim Text As String = Kodierung.GetString(Satz, Pos, Längen(f)).Trim
                    Pos += Längen(f)
                    ' An empty value, or one that cannot be parsed, leaves the cell DBNull.
                    If Text = "" Then Continue For
                    Select Case Typen(f)
                        Case "N"c, "F"c
                            Dim Zahl As Double
                            If Double.TryParse(Text, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Zahl) Then Zeile(f) = Zahl
                        Case "L"c
                            ' For logical fields, T, t, Y, y, J or j read as True and anything
                            ' else reads as False.
                            Zeile(f) = "TtYyJj".Contains(Text)
                        Case "D"c
                            Dim Datum As Date
                            If Date.TryParseExact(Text, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Datum) Then Zeile(f) = Datum
                        Case Else
                            Zeile(f) = Text
                    End Select
                Next
                Tabelle.Rows.Add(Zeile)
            Next
        End Using
        Return Tabelle
    End Function

End Class
