' Reads an Esri ASCII elevation grid in steps that build on one another. The constructor parses
' only the header into size, origin, cell size and no-data value. ReadValues then needs NCOLS and
' NROWS to size the matrix and fill it, along with the min and max heights. CalcXYExtent turns the
' header into a bounding box. CorrectGridFile rewrites a centre-based header into corner form and
' swaps the new file in for the original.
Imports System.IO

''' <summary>
''' Die Berechnung erfolgt unter Berücksichtigung der Geländehöhen.
''' Dazu liegen an den Punkten x,y die entsprechenden Geländehöhen vor. 
''' Die Informationen erfolgen entsprechend dem Esri-ASCII-Grid-Format
''' </summary>
Public Class GridInfo
    Private NCOLS As Integer
    Private NROWS As Integer
    Private XLLCENTER, YLLCENTER, CELLSIZE As Double
#Region "Eigenschaften"
    Public Property [CELLSIZE1]() As Double
        Set(value As Double)
            CELLSIZE = value
        End Set
        Get
            Return CELLSIZE
        End Get
    End Property

    Public Property [NCOLS1]() As Integer
        Set(value As Integer)
            NCOLS = value
        End Set
        Get
            Return NCOLS
        End Get
    End Property

    Private NODATA_VALUE As Single
    Public Property [NODATA_VALUE1]() As Single
        Set(value As Single)
            NODATA_VALUE = value
        End Set
        Get
            Return NODATA_VALUE
        End Get
    End Property

    Public Property [NROWS1]() As Integer
        Set(value As Integer)
            NROWS = value
        End Set
        Get
            Return NROWS
        End Get
    End Property


    Public Property [XLLCENTER1]() As Double
        Set(value As Double)
            XLLCENTER = value
        End Set
        Get
            Return XLLCENTER
        End Get
    End Property

    Public Property [YLLCENTER1]() As Double
        Set(value As Double)
            YLLCENTER = value
        End Set
        Get
            Return YLLCENTER
        End Get
    End Property

    ''' <summary>
    ''' Starts at the lowest Single so that any real height read by ReadValues replaces it. If every
    ''' cell is no-data, it stays at Single.MinValue; the same holds for MinValue at
    ''' Single.MaxValue.
    ''' </summary>
    Private _MaxValue As Single = Single.MinValue
    Public Property [MaxValue]() As Single
        Set(value As Single)
            _MaxValue = value
        End Set
        Get
            Return _MaxValue
        End Get
    End Property


    Private _MinValue As Single = Single.MaxValue
    Public Property [MinValue]() As Single
        Set(value As Single)
            _MinValue = value
        End Set
        Get
            Return _MinValue
        End Get
    End Property




#End Region


    ''' <summary>
    ''' These stay zero until CalcXYExtent is called.
    ''' </summary>
    Public XMin, XMax, YMin, YMax As Double

    Private _Path As String


    Public Sub New(Pfad As String)
        Dim tmp As String
        Dim tmpPfad As String = Pfad
        Me._Path = Pfad

        ' An empty path leaves every header field at zero, so ReadValues then builds an empty or
        ' invalid matrix.
        If Pfad = "" Then
            Exit Sub
        End If


        Dim GridFileDelimiter As String = " "

        Using MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(tmpPfad)
            Dim ersterdurchgang As Boolean = False
            Do While Not MyReader.EndOfData

                ' Header keywords are matched without regard to case. Each If strips its keyword
                ' and reads the number from what is left. Val parses with a period as the decimal
                ' sign and stops at the first character it cannot read.
                tmp = UCase(MyReader.ReadLine())

                If InStr(tmp, "NCOLS") > 0 Then
                    tmp = tmp.Replace("NCOLS", "")
                    NCOLS = Int(tmp)
                End If
                If InStr(tmp, "NROWS") > 0 Then
                    tmp = tmp.Replace("NROWS", "")
                    NROWS = Int(tmp)
                End If


                If InStr(tmp, "XLLCENTER") > 0 Then
                    tmp = tmp.Replace("XLLCENTER", "")
                    XLLCENTER = Val(tmp)

                End If

                ' A corner value goes into the same field as a centre value. The later shift turns
                ' it into a centre.
                If InStr(tmp, "XLLCORNER") > 0 Then
                    tmp = tmp.Replace("XLLCORNER", "")
                    XLLCENTER = Val(tmp)
                    ersterdurchgang = True

                End If


                If InStr(tmp, "YLLCENTER") > 0 Then
                    tmp = tmp.Replace("YLLCENTER", "")
                    YLLCENTER = Val(tmp)
                End If

                If InStr(tmp, "YLLCORNER") > 0 Then
                    tmp = tmp.Replace("YLLCORNER", "")
                    YLLCENTER = Val(tmp)
                End If

                If InStr(tmp, "CELLSIZE") > 0 Then
                    tmp = tmp.Replace("CELLSIZE", "")
                    CELLSIZE = Val(tmp)
                End If

                If InStr(tmp, "NODATA_VALUE") > 0 Then
                    tmp = tmp.Replace("NODATA_VALUE", "")
                    NODATA_VALUE = Val(tmp)
                End If
                ' The loop stops once the parser is past the header, so the data rows are never
                ' scanned here.
                If MyReader.LineNumber > 6 Then
                    Exit Do
                End If
            Loop
            ' Only an xllcorner line sets the flag. The shift then moves x and y up by half a
            ' cell, so cellsize 10 turns 500 into 505 and 800 into 805.
            If ersterdurchgang Then
                XLLCENTER += CELLSIZE * 0.5
                YLLCENTER += CELLSIZE * 0.5
            End If
        End Using
    End Sub


    ''' <summary>
    ''' Indexed (column, row). Row index 0 is the bottom row of the grid, because the file lists
    ''' rows from the top down.
    ''' </summary>
    Public Values(,) As Single

    Public Sub ReadValues()
        If IsNothing(Me._Path) Then
            Exit Sub
        End If
        Dim GridFileDelimiter As String = " "
        ' The first data line in the file is the top row, so filling starts at the highest row
        ' index and counts down.
        Dim zeile As Integer = Me.NROWS - 1
        ReDim Me.Values(Me.NCOLS - 1, Me.NROWS - 1)
        Using MyReaderVal As New Microsoft.VisualBasic.FileIO.TextFieldParser(Me._Path)
            MyReaderVal.Delimiters = New String() {GridFileDelimiter}
            Dim ersterdurchgang As Boolean = False
            Dim linetext() As String

            While Not MyReaderVal.EndOfData
                linetext = MyReaderVal.ReadFields()

                '# header = 6 lines
                If MyReaderVal.LineNumber > 7 OrElse MyReaderVal.LineNumber = -1 Then
                    Dim zzz As Integer = 0
                    Dim tmpval As Single
                    ' A line with fewer than NCOLS fields is skipped and does not use up a row.
                    If linetext.Length >= Me.NCOLS Then
                        For i As Integer = 0 To Me.NCOLS - 1
                            tmpval = Val(linetext(i))
                            Me.Values(i, zeile) = tmpval
                            ' Cells equal to the no-data value are stored but kept out of the min
                            ' and max.
                            If tmpval <> Me.NODATA_VALUE Then
                                Me._MaxValue = Math.Max(Me._MaxValue, tmpval)
                                Me._MinValue = Math.Min(Me._MinValue, tmpval)
                            End If

                        Next
                        zeile -= 1
                    End If

                End If

            End While
        End Using

    End Sub


    ''' <summary>
    ''' Example: center 1000.5 and 2000, cellsize 1, 10 columns and 5 rows give XMin 1000, XMax
    ''' 1010, YMin 1999.5 and YMax 2004.5.
    ''' </summary>
    Public Sub CalcXYExtent()
        Try
            ' The stored value is a cell centre, so the outer edge lies half a cell below it. Each
            ' max adds the full count of cells to that edge.
            Me.XMin = Me.XLLCENTER - 0.5 * Me.CELLSIZE
            Me.YMin = Me.YLLCENTER - 0.5 * Me.CELLSIZE
            Me.XMax = Me.XLLCENTER - 0.5 * Me.CELLSIZE + Me.NCOLS * Me.CELLSIZE
            Me.YMax = Me.YLLCENTER - 0.5 * Me.CELLSIZE + Me.NROWS * Me.CELLSIZE
        Catch ex As Exception

        End Try
    End Sub

    Public Sub CorrectGridFile()
        Dim Fi As New FileInfo(Me._Path)
        ' Output goes next to the source file as name_2.ext, for example dem.asc gives dem_2.asc.
        Dim sqlErgebnisDatei As String = Fi.DirectoryName & "\" &
                                        Replace(Fi.Name, Fi.Extension, "") & "_2" & Fi.Extension
        Using str As New StreamWriter(sqlErgebnisDatei)
        Dim tmpzeile As String
        Using MyReaderVal As New Microsoft.VisualBasic.FileIO.TextFieldParser(Me._Path)

            Do While Not MyReaderVal.EndOfData


                tmpzeile = ""
                ' Every line is copied in upper case, header and data alike.
                tmpzeile = UCase(MyReaderVal.ReadLine())


                ' Only centre lines are rewritten. They become corner lines half a cell lower,
                ' written with a period decimal, so centre 505 with cellsize 10 is written as
                ' "xllcorner 500". Lines that already hold corners are only upper-cased.
                If InStr(tmpzeile, "XLLCENTER") > 0 Then
                    tmpzeile = "xllcorner " & (XLLCENTER - 0.5 * CELLSIZE).ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If
                If InStr(tmpzeile, "YLLCENTER") > 0 Then
                    tmpzeile = "yllcorner " & (YLLCENTER - 0.5 * CELLSIZE).ToString(System.Globalization.CultureInfo.InvariantCulture)
                End If
                str.WriteLine(tmpzeile)

            Loop
            str.Close()

        End Using
        End Using

        ' The rewritten copy takes the original's place under its own name.
        ReplaceFile(sqlErgebnisDatei, Me._Path, Me._Path & ".bac")


    End Sub

    Public Sub ReplaceFile(ByVal FileToMoveAndDelete As String, ByVal FileToReplace As String, ByVal BackupOfFileToReplace As String)


        Dim tmpFile As New FileInfo(FileToMoveAndDelete)
        Try
            ' FileInfo.Replace moves the new file onto the target and saves the old target as the
            ' backup. Deleting the backup afterwards leaves no .bac file behind.
            tmpFile.Replace(FileToReplace, BackupOfFileToReplace, False)
            tmpFile = New FileInfo(BackupOfFileToReplace)
            tmpFile.Delete()
        Catch Excptn As Exception


        End Try
    End Sub

    Private Shared Sub AddText(ByVal fs As FileStream, ByVal value As String)
        ' GetBytes writes no byte-order mark even though the encoding is built with one, so only
        ' the text bytes reach the stream.
        Dim info As Byte() = New System.Text.UTF8Encoding(True).GetBytes(value)
        fs.Write(info, 0, info.Length)
    End Sub


End Class
