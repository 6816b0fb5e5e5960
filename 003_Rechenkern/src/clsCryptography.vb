Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Encrypts and decrypts the licence data with the framework's Rijndael; the key and IV are derived
''' from the given password.
''' </summary>
Public Class clsCryptography
    Public Enum ALGO
        RIJNDAEL
    End Enum

    ''' <summary>
    ''' Derives the key and IV with PBKDF2 (Rfc2898DeriveBytes) from the password, a constant salt
    ''' and 1000 iterations, so the same password always gives the same pair. The key takes the
    ''' first 32 derived bytes and the IV the next 16, so swapping the two GetBytes calls would make
    ''' earlier output undecryptable.
    ''' </summary>
    Private Shared Function Erzeuge(ByVal Passwort As String) As Rijndael
        Dim r As Rijndael = Rijndael.Create()
        Dim ableitung As New Rfc2898DeriveBytes(Passwort, System.Text.Encoding.UTF8.GetBytes("Rechenkern"), 1000)
        r.Key = ableitung.GetBytes(32)
        r.IV = ableitung.GetBytes(16)
        Return r
    End Function

    ''' <summary>
    ''' Copies the input through the transform into memory and returns True. A
    ''' CryptographicException, which is typical for a wrong password or damaged data, returns False
    ''' and leaves Ausgabe as it was. Other exceptions propagate to the caller.
    ''' </summary>
    Private Shared Function Umwandeln(ByVal Eingabe As Stream, ByRef Ausgabe As Byte(), ByVal Transform As ICryptoTransform, ByVal Puffer As Integer) As Boolean
        Try
            Using ms As New MemoryStream, cs As New CryptoStream(ms, Transform, CryptoStreamMode.Write)
                ' The chunk is at least 16 bytes, so a Puffer of 0 or below still reads 16 bytes
                ' at a time.
                Dim buf(Math.Max(Puffer, 16) - 1) As Byte
                Dim n As Integer = Eingabe.Read(buf, 0, buf.Length)
                While n > 0
                    cs.Write(buf, 0, n)
                    n = Eingabe.Read(buf, 0, buf.Length)
                End While
                ' Writes the padded last block, or checks and strips the padding when decrypting.
                ' It must run before ToArray, or the final block would be missing.
                cs.FlushFinalBlock()
                Ausgabe = ms.ToArray
            End Using
            Return True
        Catch ex As CryptographicException
            Return False
        End Try
    End Function

    Public Function Decode(ByVal Pfad As String, ByRef Ausgabe As Byte(), ByVal Passwort As String, ByVal Algorithmus As ALGO, ByVal Puffer As Integer) As Boolean
        If Not File.Exists(Pfad) Then Return False
        Using fs As New FileStream(Pfad, FileMode.Open, FileAccess.Read), r As Rijndael = Erzeuge(Passwort)
            Return Umwandeln(fs, Ausgabe, r.CreateDecryptor, Puffer)
        End Using
    End Function

    Public Function Decode(ByVal Daten As Byte(), ByRef Ausgabe As Byte(), ByVal Passwort As String, ByVal Algorithmus As ALGO, ByVal Puffer As Integer) As Boolean
        ' Null or empty input returns False without attempting decryption.
        If Daten Is Nothing OrElse Daten.Length = 0 Then Return False
        Using ms As New MemoryStream(Daten), r As Rijndael = Erzeuge(Passwort)
            Return Umwandeln(ms, Ausgabe, r.CreateDecryptor, Puffer)
        End Using
    End Function

    Public Function Encode(ByVal Daten As Byte(), ByRef Ausgabe As Byte(), ByVal Passwort As String, ByVal Algorithmus As ALGO, ByVal Puffer As Integer) As Boolean
        ' With the default PKCS7 padding, an empty array still encrypts to one 16-byte block.
        Using ms As New MemoryStream(Daten), r As Rijndael = Erzeuge(Passwort)
            Return Umwandeln(ms, Ausgabe, r.CreateEncryptor, Puffer)
        End Using
    End Function
End Class
