''' <summary>
''' Liest und schreibt Werte einer ini-Datei ([Sektion], Schlüssel=Wert). Sektionen und Schlüssel
''' werden ohne Beachtung der Groß-/Kleinschreibung gefunden.
''' </summary>
Public Class INIDatei

    ''' <summary>
    ''' Only the path is stored; each call rereads the file, which need not exist yet.
    ''' </summary>
    Private _Pfad As String

    Public Sub New(ByVal Pfad As String)
        _Pfad = Pfad
    End Sub

    Public ReadOnly Property Pfad() As String
        Get
            Return _Pfad
        End Get
    End Property

    ''' <summary>
    ''' Gibt den Wert des Schlüssels zurück, oder Standard, wenn Datei, Sektion oder Schlüssel fehlen.
    ''' Der Wert wird auf Puffergröße - 1 Zeichen gekürzt.
    ''' </summary>
    Public Function WertLesen(ByVal Sektion As String, ByVal Schlüssel As String, Optional ByVal Standard As String = "", Optional ByVal Puffergröße As Integer = 1024) As String
        Dim Wert As String = Standard
        If IO.File.Exists(_Pfad) Then
            Dim Zeilen() As String = IO.File.ReadAllLines(_Pfad, System.Text.Encoding.Default)
            Dim Zeile As Integer = FindeSchlüssel(Zeilen, Sektion, Schlüssel)
            If Zeile >= 0 Then
                ' The value is everything after the first "=", trimmed, so a line "a = b=c" yields
                ' "b=c".
                Wert = Zeilen(Zeile).Substring(Zeilen(Zeile).IndexOf("="c) + 1).Trim
                ' One pair of surrounding double quotes is stripped; a lone quote stays since a
                ' length of 2 is required.
                If Wert.Length >= 2 AndAlso Wert.StartsWith("""") AndAlso Wert.EndsWith("""") Then Wert = Wert.Substring(1, Wert.Length - 2)
            End If
        End If
        ' The cut also applies to Standard: with the default 1024 at most 1023 characters come
        ' back, and Puffergröße 0 or less yields "".
        If Wert.Length > Puffergröße - 1 Then Wert = Wert.Substring(0, Math.Max(Puffergröße - 1, 0))
        Return Wert
    End Function

    ''' <summary>
    ''' Setzt den Wert des Schlüssels; fehlen Datei oder Sektion, werden sie angelegt.
    ''' </summary>
    Public Sub WertSchreiben(ByVal Sektion As String, ByVal Schlüssel As String, ByVal Wert As String)
        Dim Zeilen As New List(Of String)
        If IO.File.Exists(_Pfad) Then Zeilen.AddRange(IO.File.ReadAllLines(_Pfad, System.Text.Encoding.Default))

        Dim Zeile As Integer = FindeSchlüssel(Zeilen.ToArray, Sektion, Schlüssel)
        If Zeile >= 0 Then
            ' The key keeps its existing spelling without surrounding spaces and the old value is
            ' replaced; the new value is written as given, without adding quotes.
            Zeilen(Zeile) = Zeilen(Zeile).Substring(0, Zeilen(Zeile).IndexOf("="c)).Trim & "=" & Wert
        Else
            Dim SektionsZeile As Integer = FindeSektion(Zeilen.ToArray, Sektion)
            If SektionsZeile < 0 Then
                Zeilen.Add("[" & Sektion & "]")
                Zeilen.Add(Schlüssel & "=" & Wert)
            Else
                ' Hinter dem letzten Eintrag der Sektion einfügen
                Dim Ende As Integer = SektionsZeile + 1
                ' Walk to the next header or the file end, then back over blank lines so the key
                ' follows the last entry: section at 0, entries at 1 and 2, blank at 3, header at
                ' 4 gives Ende 4, then 3, and the key is inserted at 3.
                While Ende < Zeilen.Count AndAlso Not Zeilen(Ende).Trim.StartsWith("[")
                    Ende += 1
                End While
                While Ende > SektionsZeile + 1 AndAlso Zeilen(Ende - 1).Trim = ""
                    Ende -= 1
                End While
                Zeilen.Insert(Ende, Schlüssel & "=" & Wert)
            End If
        End If
        IO.File.WriteAllLines(_Pfad, Zeilen.ToArray, System.Text.Encoding.Default)
    End Sub

    Private Function FindeSektion(ByVal Zeilen() As String, ByVal Sektion As String) As Integer
        For i As Integer = 0 To Zeilen.Length - 1
            ' The first matching header wins, so a repeated section later in the file is never
            ' read or written.
            If String.Equals(Zeilen(i).Trim, "[" & Sektion & "]", StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    Private Function FindeSchlüssel(ByVal Zeilen() As String, ByVal Sektion As String, ByVal Schlüssel As String) As Integer
        Dim i As Integer = FindeSektion(Zeilen, Sektion)
        If i < 0 Then Return -1
        For i = i + 1 To Zeilen.Length - 1
            Dim Text As String = Zeilen(i).Trim
            If Text.StartsWith("[") Then Exit For
            Dim Gleich As Integer = Text.IndexOf("="c)
            ' Gleich > 0 skips lines without "=" and lines starting with it; the first matching
            ' key before the next "[" line wins.
            If Gleich > 0 AndAlso String.Equals(Text.Substring(0, Gleich).Trim, Schlüssel, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

End Class
