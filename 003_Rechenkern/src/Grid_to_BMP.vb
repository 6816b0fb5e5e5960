''' <summary>
''' Renders a grid file as a bitmap: GridInfo reads the grid at Path, and a Bitmap sized columns by
''' rows is filled by walking every column and every row, reading Values(column, row) and setting
''' that pixel. The image is saved next to the input with the last three characters of the path
''' replaced by "bmp", so dem.asc becomes dem.bmp, and the Using block disposes it.
''' </summary>
Module Grid_to_BMP


    Function Convert_to_bmp(ByVal Path As String, ByVal Palette As List(Of Color)) As Boolean

        Dim GridInfoV As New GridInfo(Path)

        GridInfoV.ReadValues()

        Dim NZEILEN1 As Integer = GridInfoV.NROWS1
        Dim NSPALTEN1 As Integer = GridInfoV.NCOLS1

        Using Bmp As New Bitmap(NSPALTEN1, NZEILEN1)

        Dim index, index1 As Integer
        Dim BEPASSMODE1 As Boolean = False
        Dim WMax As Single
        Dim color As Color

        For index = 0 To NSPALTEN1 - 1
            For index1 = 0 To NZEILEN1 - 1
                WMax = GridInfoV.Values(index, index1)


                Bmp.SetPixel(index, index1, color)
            Next
        Next

        Bmp.Save(Path.Substring(0, Path.Length - 3) & "bmp")

        Return BEPASSMODE1
        End Using
    End Function

End Module
