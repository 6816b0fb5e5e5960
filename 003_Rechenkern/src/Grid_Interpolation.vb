''' <summary>
''' Resamples an Esri grid to cells of a new size by bilinear interpolation and saves the result as
''' a new grid. InterpolateGrid opens the source and settles an existing result file with the user.
''' It then copies source coordinates and values into 1-based arrays and asks INTERP2 for a value at
''' the projected position of every result cell. Cells that INTERP2 flags as outside the coordinate
''' range take a source cell's value directly. Both methods mark missing data with -99, and
''' Fortschritt reports progress after each result column.
''' </summary>
Public Class Grid_Interpolation
    Public Event Fortschritt(ByVal obj As Object, ByVal data As Integer)
    ''' <summary>
    ''' Interpolation is the result cell size, in the source's map units.
    ''' </summary>
    Public Sub InterpolateGrid(Path_Source_Grid As String,
                               Path_Result_Grid As String, Interpolation As Double)
        'Source Grid öffnen
        Dim EG As New EsriGrid
        Dim EG_Result As New EsriGrid
        EG.Path = Path_Source_Grid
        ' A source that fails to open ends the run before the result path is touched.
        If Not EG.Open Then Exit Sub

        'Result Bestimmen
        Dim FI As New IO.FileInfo(Path_Result_Grid)
        If My.Computer.FileSystem.FileExists(Path_Result_Grid) Then
            'dialog -overwrite
            If MessageBox.Show("Delete existing File?", "File Exists!",
                               MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = Windows.Forms.DialogResult.Yes Then
                ' A failed or cancelled deletion only shows the error, and the interpolation still
                ' runs.
                Try
                    My.Computer.FileSystem.DeleteFile(Path_Result_Grid, Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.DeletePermanently)
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            Else
                MessageBox.Show("Cancel Grid-Interpolation", "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Exit Sub
            End If
        End If

        'Grabbed from Interpolation
        Dim ZAUX As Double
        Dim NWIDTHOUT, NHEIGHTOUT As Integer
        Dim NGRIDX As Integer
        Dim X() As Double
        Dim Y() As Double
        Dim ZINT As Double
        Dim GWIDTH, GHEIGHT As Integer
        Dim GridOriginX, GridOriginY As Double
        Dim XPOS, YPOS As Double
        Dim INTOK As Boolean
        Dim MAXIX, MAXIY As Integer

        Dim i, j As Integer
        ' These are the last column and row indices. The arrays below get two more slots so
        ' INTERP2 can index from 1, and slot 0 stays at 0.
        NHEIGHTOUT = EG.NROWS - 1
        NWIDTHOUT = EG.NCOLS - 1
        'Max Width and Height empty Grid
        ReDim X(NWIDTHOUT + 1)
        ReDim Y(NHEIGHTOUT + 1)
        Dim Z_Grid(NWIDTHOUT + 1, NHEIGHTOUT + 1, 0) As Double
        j = 0
        For i = 0 To NWIDTHOUT
            j = 1
            ' Rows run from last to first, so Y(1) holds the last row's Y and Y(NROWS) holds that
            ' of row 0. INTERP2's bracket search expects Y to rise with its index.
            For ci = NHEIGHTOUT To 0 Step -1
                EG.CellToProj(i, ci, XPOS, YPOS)
                Y(j) = YPOS
                ZAUX = EG(i, ci)
                ' The source's own nodata becomes the -99 marker that INTERP2 and the result use.
                If ZAUX = EG.NODATA_VALUE Then ZAUX = -99 : EG(i, ci) = ZAUX
                Z_Grid(i + 1, j, 0) = ZAUX
                j = j + 1
            Next

            ' XPOS still holds the X of row 0, which stands for the whole column.
            X(i + 1) = XPOS

        Next
        ' Source cells copied or read outside the grid below then carry -99 for nodata as well.
        EG.NODATA_VALUE = -99

        INTOK = False

        'interpolation factor
        NGRIDX = Int(EG.CELLSIZE / Interpolation)

        ' Assigning to Integer rounds: 100 columns of 10 at Interpolation 3 give 333.33, which is
        ' stored as 333.
        GWIDTH = EG.NCOLS * EG.CELLSIZE / Interpolation
        GHEIGHT = EG.NROWS * EG.CELLSIZE / Interpolation

        ' Half a source cell back from the lower-left centre, then half a result cell in:
        ' XLLCENTER 1005, CELLSIZE 10 and Interpolation 2.5 give 1001.25.
        GridOriginX = EG.XLLCENTER - EG.CELLSIZE / 2 + Interpolation / 2
        GridOriginY = EG.YLLCENTER - EG.CELLSIZE / 2 + Interpolation / 2

        EG_Result = New EsriGrid(GWIDTH, GHEIGHT, GridOriginX, GridOriginY, Interpolation, -99.0, Path_Result_Grid)

        MAXIX = EG_Result.NCOLS - 1
        MAXIY = EG_Result.NROWS - 1

        For i = 0 To MAXIX
            For j = 0 To MAXIY
                EG_Result.CellToProj(i, j, XPOS, YPOS)
                INTERP2(NWIDTHOUT + 1, NHEIGHTOUT + 1, X, Y, Z_Grid, XPOS,
                        YPOS, ZINT, INTOK)
                EG_Result(i, j) = Math.Round(ZINT, 2)


                ' Outside the X/Y range, the source cell at i/NGRIDX, j/NGRIDX is copied. If that
                ' index fails, or NGRIDX is 0 because Interpolation exceeds CELLSIZE, the cell
                ' gets the nodata marker -99.
                If Not INTOK Then
                    Try
                        EG_Result(i, j) = Math.Round(EG(i \ NGRIDX, j \ NGRIDX), 2)
                    Catch ex As Exception
                        EG_Result(i, j) = EG.NODATA_VALUE
                    End Try

                End If
            Next
            RaiseEvent Fortschritt(Me, CInt((i / MAXIX) * 100))
        Next
        EG_Result.Save()
    End Sub

    ''' <summary>
    ''' Returns in TIVAL the bilinear value at (XVal, YVal) from the 1-based arrays, and clears
    ''' IntOK when the point lies beyond the largest X or Y.
    ''' </summary>
    Private Shared Sub INTERP2(ByVal nx As Integer, ByVal ny As Integer,
                               ByRef X() As Double, ByRef Y() As Double, ByRef z(,,) As Double,
                               ByVal XVal As Double, ByVal YVal As Double, ByRef TIVAL As Double,
                               ByRef IntOK As Boolean)

        IntOK = True
        'This subroutine performs bilinear interpolation.  Corner values of
        '10 (no data) or -99 are replaced by the average of the remaining
        'corner points.  If all four corners carry such values, the result
        'is -99 if any of them is -99, otherwise 10.
        Dim I As Integer
        Dim J As Integer
        Dim IX1 As Integer
        Dim IY1 As Integer
        Dim IXVAL As Boolean
        Dim ZL As Double
        Dim ZL2 As Double
        Dim YFRACT As Double
        Dim IOK As Integer
        Dim ZTEMP As Double
        Dim IYVAL As Boolean
        Dim ZU As Double
        Dim ZU2 As Double
        Dim XFRACT As Double
        Try
            IXVAL = False

            ' Takes the first column whose X is not below XVal; a value at or below X(1) clamps to
            ' column 1 with fraction 0. Example: X(1)=100, X(2)=110 and XVal 103 give IX1=1 and
            ' XFRACT 0.3.
            For I = 1 To nx

                If XVal <= X(I) Then
                    IXVAL = True
                    If I = 1 Then
                        XFRACT = 0
                        IX1 = 1
                    Else
                        IX1 = I - 1
                        XFRACT = (XVal - X(IX1)) / (X(I) - X(IX1))
                    End If
                    Exit For
                End If
            Next

            ' Same search along Y. Without a bracket, IX1 or IY1 stays 0 and slot 0 is read, but
            ' IntOK is cleared below so the caller replaces the value.
            IYVAL = False
            For J = 1 To ny

                If YVal <= Y(J) Then
                    IYVAL = True
                    If (J = 1) Then
                        YFRACT = 0
                        IY1 = 1
                    Else
                        IY1 = J - 1
                        YFRACT = (YVal - Y(IY1)) / (Y(J) - Y(IY1))
                    End If
                    Exit For
                End If
            Next
            'bilinear interpolation in rectangular X-Y space
            'check for 10 or -99 values emanating from interpolation

            Dim IGOOD As Integer = 0
            Dim IBAD As Integer = 0
            Dim ZSUM As Double = 0
            Dim NGOOD As Integer = 0
            Dim NBAD(4) As Integer

            If z(IX1, IY1, 0) = 10 Or z(IX1, IY1, 0) = -99 Then
                NGOOD = NGOOD + 1
                NBAD(1) = z(IX1, IY1, 0)
            Else
                ZSUM = ZSUM + z(IX1, IY1, 0)
                IGOOD = IGOOD + 1
            End If

            If z(IX1 + 1, IY1, 0) = 10 Or z(IX1 + 1, IY1, 0) = -99 Then
                NBAD(2) = z(IX1 + 1, IY1, 0)
                NGOOD = NGOOD + 1
            Else
                ZSUM = ZSUM + z(IX1 + 1, IY1, 0)
                IGOOD = IGOOD + 1
            End If

            If z(IX1, IY1 + 1, 0) = 10 Or z(IX1, IY1 + 1, 0) = -99 Then
                NGOOD = NGOOD + 1
                NBAD(3) = z(IX1, IY1 + 1, 0)
            Else
                ZSUM = ZSUM + z(IX1, IY1 + 1, 0)
                IGOOD = IGOOD + 1
            End If

            If z(IX1 + 1, IY1 + 1, 0) = 10 Or z(IX1 + 1, IY1 + 1, 0) = -99 Then
                NBAD(4) = z(IX1 + 1, IY1 + 1, 0)
                NGOOD = NGOOD + 1
            Else
                ZSUM = ZSUM + z(IX1 + 1, IY1 + 1, 0)
                IGOOD = IGOOD + 1
            End If

            ZL = z(IX1, IY1, 0)
            ZU = z(IX1 + 1, IY1, 0)
            ZL2 = z(IX1, IY1 + 1, 0)
            ZU2 = z(IX1 + 1, IY1 + 1, 0)

            ' With mixed corners, each flagged one takes the mean of the usable ones: corners 4,
            ' -99, 6 and 8 give 18 / 3, so ZU becomes 6.
            If NGOOD > 0 And IGOOD > 0 Then
                If NBAD(1) <> 0 Then ZL = ZSUM / IGOOD
                If NBAD(2) <> 0 Then ZU = ZSUM / IGOOD
                If NBAD(3) <> 0 Then ZL2 = ZSUM / IGOOD
                If NBAD(4) <> 0 Then ZU2 = ZSUM / IGOOD
            End If

            ZTEMP = ZL + XFRACT * (ZU - ZL)
            Dim ZTEMP1 As Double = ZL2 + XFRACT * (ZU2 - ZL2)
            TIVAL = ZTEMP + YFRACT * (ZTEMP1 - ZTEMP)

            If IXVAL = False Or IYVAL = False Then IntOK = False
            If NGOOD > 0 Then

                IOK = 0
                If NGOOD = 4 Then
                    For J = 1 To 4
                        If NBAD(J) = -99 Then
                            IOK = 2
                            Exit For
                        End If
                    Next J
                    If IOK = 2 Then
                        TIVAL = -99
                    Else
                        TIVAL = 10
                    End If
                End If
            End If
        Catch ex As Exception
            ' An exception yields -99 with IntOK still True, so the caller keeps -99 without
            ' copying a source cell.
            TIVAL = -99
        End Try
    End Sub

End Class
