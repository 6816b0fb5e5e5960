Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Partial Public Class EsriGrid
    Public NCOLS%, NROWS%
    Public XLLCENTER#, YLLCENTER#, CELLSIZE#
    ''' <summary>
    ''' Cell values are Double, so a nodata value matches only if it is exact as Single, as -9999
    ''' is.
    ''' </summary>
    Public NODATA_VALUE!
    ''' <summary>
    ''' Running extremes of non-nodata cells, set by Open and never reset, so a second Open only
    ''' widens them. They keep these seeds if every cell is nodata.
    ''' </summary>
    Public _MaxValue# = Single.MinValue, _MinValue# = Single.MaxValue

    Public XMin, XMax, YMin, YMax As Double ' Rand des DGM

    Dim Values(,) As Double

    Public Sub New()
    End Sub

    Public Sub New(ByVal _ncols%, ByVal _nrows%, ByVal _xCenter#, ByVal _yCenter#, ByVal _cellsize#, ByVal _nodataVal!, ByVal _path$)

        NCOLS = _ncols : NROWS = _nrows : XLLCENTER = _xCenter
        YLLCENTER = _yCenter : CELLSIZE = _cellsize
        NODATA_VALUE = _nodataVal : Path = _path

        ReDim Values(_ncols - 1, _nrows - 1)
        Dim _col As Integer, _row As Integer
        For _col = 0 To _ncols - 1
            For _row = 0 To _nrows - 1
                Values(_col, _row) = _nodataVal
            Next _row
        Next _col

    End Sub

    ''' <summary>
    ''' NCOLS and NROWS must be set first. Earlier values are discarded and every cell gets
    ''' NODATA_VALUE.
    ''' </summary>
    Public Sub Init_Grid()
        ReDim Values(NCOLS - 1, NROWS - 1)
        Dim _col As Integer, _row As Integer
        For _col = 0 To NCOLS - 1
            For _row = 0 To NROWS - 1
                Values(_col, _row) = NODATA_VALUE
            Next _row
        Next _col
    End Sub

    ''' <summary>
    ''' Reads outside the grid return NODATA_VALUE and writes there are dropped, so callers need no
    ''' bounds check.
    ''' </summary>
    Default Public Property GridValue(ByVal _col As Integer, ByVal _row As Integer) As Double
        Get
            If _col >= 0 And _col < NCOLS AndAlso _row >= 0 And _row < NROWS Then
                Return (Values(_col, _row))
            Else
                Return (NODATA_VALUE)
            End If
        End Get
        Set(ByVal _value As Double)
            If _col >= 0 And _col < NCOLS AndAlso _row >= 0 And _row < NROWS Then
                Values(_col, _row) = _value
            End If
        End Set
    End Property

    Public Property GridValueXY(ByVal _x As Double, ByVal _y As Double) As Double
        Get
            ' Fix truncates toward zero, so x up to one cell west of XLLCENTER still maps to
            ' column 0.
            Dim _col% = Fix((_x - XLLCENTER) / CELLSIZE)
            Dim _row% = NROWS - 1 - Fix((_y - YLLCENTER) / CELLSIZE)
            If _col >= 0 And _col < NCOLS AndAlso _row >= 0 And _row < NROWS Then
                Return (Values(_col, _row))
            Else
                Return (NODATA_VALUE)
            End If
        End Get
        Set(ByVal _value As Double)
            Dim _col% = (Fix((_x - XLLCENTER) / CELLSIZE))
            Dim _row% = NROWS - 1 - Fix((_y - YLLCENTER) / CELLSIZE)
            If _col >= 0 And _col < NCOLS AndAlso _row >= 0 And _row < NROWS Then

                Values(_col, _row) = _value
            End If
        End Set
    End Property


    Public Property GridValueXY_exact(ByVal _x As Decimal, ByVal _y As Decimal) As Double
        Get
            ' Decimal minus the Double XLLCENTER yields Double, so the getter uses plain Double
            ' arithmetic.
            Dim _col% = Fix((_x - XLLCENTER) / CELLSIZE)
            Dim _row% = NROWS - 1 - Fix((_y - YLLCENTER) / CELLSIZE)
            If _col >= 0 And _col < NCOLS AndAlso _row >= 0 And _row < NROWS Then
                Return (Values(_col, _row))
            Else
                Return (NODATA_VALUE)
            End If
        End Get
        Set(ByVal _value As Double)
            Dim x0 As Decimal = XLLCENTER
            Dim y0 As Decimal = YLLCENTER
            Dim cs As Decimal = CELLSIZE

            ' Origin and cell size become Decimal so the division is exact in base ten. (100.3 -
            ' 100.0) / 0.1 gives 3 here; in Double it comes out just under 3 and Fix yields 2.
            Dim _col% = Convert.ToInt32(Fix((_x - x0) / cs))
            Dim _row% = NROWS - 1 - Fix((_y - y0) / cs)
            If _col >= 0 And _col < NCOLS AndAlso _row >= 0 And _row < NROWS Then

                Values(_col, _row) = _value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Rounds each height up to the next step of 5 within 25 to 80 (31.2 to 35, 12 to 25, 93 to
    ''' 80). It overwrites the grid in memory, then saves under the new path, which stays set.
    ''' </summary>
    Public Sub Convert_To_Step_Values(ByVal _Path As String)
        Dim col As Integer, row As Integer
        Dim z As Double

        For col = 0 To NCOLS - 1
            For row = 0 To NROWS - 1
                z = Me.GridValue(col, row)
                If z = NODATA_VALUE Then
                    Values(col, row) = NODATA_VALUE

                ElseIf z <= 25 Then
                    Values(col, row) = 25
                ElseIf z <= 30 Then
                    Values(col, row) = 30
                ElseIf z <= 35 Then
                    Values(col, row) = 35
                ElseIf z <= 40 Then
                    Values(col, row) = 40
                ElseIf z <= 45 Then
                    Values(col, row) = 45
                ElseIf z <= 50 Then
                    Values(col, row) = 50
                ElseIf z <= 55 Then
                    Values(col, row) = 55
                ElseIf z <= 60 Then
                    Values(col, row) = 60
                ElseIf z <= 65 Then
                    Values(col, row) = 65
                ElseIf z <= 70 Then
                    Values(col, row) = 70
                ElseIf z <= 75 Then
                    Values(col, row) = 75
                Else
                    Values(col, row) = 80
                End If

            Next row
        Next col
        Me.Path = _Path
        Me.Save()
    End Sub

    Public Sub CellToProj(ByVal col%, ByVal row%, ByRef xr#, ByRef yr#)
        xr = XLLCENTER + col * CELLSIZE
        ' Row 0 is the northern row: with NROWS = 10, row 9 gives YLLCENTER and row 0 gives
        ' YLLCENTER + 9 * CELLSIZE.
        yr = YLLCENTER + (NROWS - 1) * CELLSIZE - row * CELLSIZE
    End Sub


    Public Function CellToProj2(ByVal col%, ByVal row%) As PointZ
        Dim x1, y1 As Double
        x1 = XLLCENTER + col * CELLSIZE                             'Xkoordinate der Gridzelle von row und col
        y1 = YLLCENTER + (NROWS - 1) * CELLSIZE - row * CELLSIZE    'Ykoordinate der Gridzelle von row und col
        CellToProj2 = New PointZ(x1, y1, Math.Round(Me.GridValue(col, row), 2))
    End Function

    Public Path$

    Public Function Open() As Boolean
        Try
            Dim _line$ = " "
            Dim _firstLine As Boolean = True
            Dim _sep As Char() = {" "c, vbTab}
            Dim _row As Integer
            Using _tfp As New TextFieldParser(Path)
                _tfp.Delimiters = New String() {" ", vbTab}
                Dim flagcorner As Boolean = False
                Do Until _tfp.EndOfData
                    ' LineNumber is the 1-based number of the next line, so exactly the first six
                    ' lines are parsed as header and all later lines as data. With a five-line
                    ' header, the first data row is swallowed by the header parse.
                    If _tfp.LineNumber < 7 Then
                        _line = UCase(_tfp.ReadLine())
                        If InStr(_line, "NCOLS") > 0 Then
                            _line = _line.Replace("NCOLS", "")
                            NCOLS = CInt(_line)
                        End If
                        If InStr(_line, "NROWS") > 0 Then
                            _line = _line.Replace("NROWS", "")
                            NROWS = CInt(_line)
                        End If
                        If InStr(_line, "XLLCENTER") > 0 Then
                            _line = _line.Replace("XLLCENTER", "")
                            XLLCENTER = Val(_line)
                        End If
                        If InStr(_line, "XLLCORNER") > 0 Then
                            _line = _line.Replace("XLLCORNER", "")
                            XLLCENTER = Val(_line)
                            flagcorner = True
                        End If
                        If InStr(_line, "YLLCENTER") > 0 Then
                            _line = _line.Replace("YLLCENTER", "")
                            YLLCENTER = Val(_line)
                        End If
                        If InStr(_line, "YLLCORNER") > 0 Then
                            _line = _line.Replace("YLLCORNER", "")
                            YLLCENTER = Val(_line)
                        End If
                        If InStr(_line, "CELLSIZE") > 0 Then
                            _line = _line.Replace("CELLSIZE", "")
                            CELLSIZE = Val(_line)
                        End If
                        If InStr(_line, "NODATA_VALUE") > 0 Then
                            _line = _line.Replace("NODATA_VALUE", "")
                            NODATA_VALUE = Val(_line)
                        End If
                    Else
                        If _firstLine Then
                            ' Only XLLCORNER sets the flag, and it then shifts both X and Y by
                            ' half a cell from corner to centre. Corner 100 with CELLSIZE 2
                            ' becomes centre 101.
                            If flagcorner Then
                                XLLCENTER += 0.5 * CELLSIZE : YLLCENTER += 0.5 * CELLSIZE
                            End If
                            ' Values is sized here, so NCOLS and NROWS must come from the header.
                            ' Rows with fewer than NCOLS numbers are skipped without advancing
                            ' _row, extra numbers are ignored, and a row past NROWS throws, making
                            ' Open return False.
                            ReDim Values(NCOLS - 1, NROWS - 1)
                            _row = 0
                            _firstLine = False
                        End If
                        _line = _tfp.ReadLine()
                        _line = _line.Trim()
                        Dim _words As String() = _line.Split(_sep, StringSplitOptions.RemoveEmptyEntries)
                        Dim _count = 0
                        If _words.Length >= NCOLS Then
                            For _col = 0 To NCOLS - 1
                                Dim dVal# = Val(_words(_col))
                                Values(_col, _row) = dVal
                                If dVal <> NODATA_VALUE Then
                                    _MaxValue = Math.Max(_MaxValue, dVal)
                                    _MinValue = Math.Min(_MinValue, dVal)
                                End If
                            Next _col
                            _row += 1
                        End If
                    End If
                Loop
            End Using

            Return (True)
        Catch _ex As Exception
            Return (False)
        End Try
    End Function

    Public Sub Save()
        Try
            Dim _tfp As New StreamWriter(Path)
            Dim _line = ""
            _line = "NCOLS " & NCOLS
            _tfp.WriteLine(_line)
            _line = "NROWS " & NROWS
            _tfp.WriteLine(_line)

            ' Written as corners, half a cell below the centres, with decimal commas turned into
            ' dots so Val can read them back. Open adds the half cell again.
            _line = "xllcorner " & (XLLCENTER - 0.5 * CELLSIZE).ToString.Replace(",", ".")
            _tfp.WriteLine(_line)
            _line = "yllcorner " & (YLLCENTER - 0.5 * CELLSIZE).ToString.Replace(",", ".")
            _tfp.WriteLine(_line)

            _line = "CELLSIZE " & CELLSIZE.ToString.Replace(",", ".")
            _tfp.WriteLine(_line)
            _line = "NODATA_VALUE " & NODATA_VALUE
            _tfp.WriteLine(_line)
            For _row = 0 To NROWS - 1
                _line = ""
                For _col = 0 To NCOLS - 1
                    _line = _line & Me(_col, _row).ToString.Replace(",", ".") & " "
                Next _col
                _tfp.WriteLine(_line)
            Next
            _tfp.Close()

        Catch _ex As Exception
            ' A grid never given a path (one a calculation declared but did not set up) stays
            ' unsaved; any other failure goes to the caller.
            If Path <> "" Then Throw
        End Try
    End Sub

    Public Sub CalcXYExtent()
        Try
            ' X limits are outer cell edges: XLLCENTER 100.5, CELLSIZE 1 and NCOLS 10 give XMin
            ' 100 and XMax 110.
            XMin = XLLCENTER - 0.5 * CELLSIZE
            YMin = YLLCENTER - 0.5 * CELLSIZE
            XMax = (XLLCENTER - 0.5 * CELLSIZE + (NCOLS * CELLSIZE))
            YMax = (YLLCENTER - 0.5 * CELLSIZE + (NROWS * CELLSIZE))
        Catch ex As Exception
        End Try
    End Sub

    Public Shared Function ImportXYZ(ByVal path$, ByVal Save_Grid_Path$, Optional ByVal _utmflag As Boolean = True) As EsriGrid
        Try

            Dim _raw$, _words$()
            Dim _ch As Char() = {",", " ", ";", vbTab}
            Dim _Ymin# = 99999999, _Xmin# = 99999999, _Ymax# = -9999, _Xmax# = -9999
            Dim Balken As Double
            Dim _dgm As New EsriGrid, _z#
            Dim _change_utm_to_dhdn As Boolean = _utmflag
            Dim _NODATA As Double = -99

            ' First pass only finds the extent, and the second fills cells, so the file must stay
            ' the same between them.
            Dim _ip As New StreamReader(path)
            Do
                _raw = _ip.ReadLine 'abgerufene Zeile einlesen

                If IsNothing(_raw) Then Exit Do

                'Ladebalken
                Balken += (_raw.Length / _ip.BaseStream.Length) * 100

                _raw = _raw.Trim 'ungewollte Leerräume eleminieren
                _words = _raw.Split(_ch, StringSplitOptions.RemoveEmptyEntries) 'splitten raus filtern

                ' With the flag set, an X text with eight digits before its dot loses its first
                ' two characters, so "32512345.6" becomes "512345.6".
                If _change_utm_to_dhdn AndAlso _words(0).IndexOf(".") = 8 Then
                    _words(0) = _words(0).Substring(2)
                End If
                ' Every line needs at least three fields, the first two numeric. An empty line or
                ' a text line such as the "x;y;z" header from Simplify_Grid_to_XYZ throws, shows
                ' the message and returns Nothing.
                _z = Val(_words(2))
                ' X and Y are read with the invariant culture and z with Val, so both take the dot as
                ' the decimal separator whatever the current culture.
                _Xmin = Math.Min(Double.Parse(_words(0), Globalization.CultureInfo.InvariantCulture), _Xmin) 'kleinsten X Wert herausfinden
                _Ymin = Math.Min(Double.Parse(_words(1), Globalization.CultureInfo.InvariantCulture), _Ymin)
                _Xmax = Math.Max(Double.Parse(_words(0), Globalization.CultureInfo.InvariantCulture), _Xmax)
                _Ymax = Math.Max(Double.Parse(_words(1), Globalization.CultureInfo.InvariantCulture), _Ymax)

            Loop
            'loop 1 zum ermitteln der Ausdehnung
            _ip.Close()
            _ip.Dispose()

            ' Cell size is fixed at 1 and the size is the rounded span plus the cell of the last
            ' point: X from 1000 to 1099.6 gives NCOLS = CInt(99.6) + 1 = 101.
            _dgm.CELLSIZE = 1
            _dgm.NCOLS = CInt(_Xmax - _Xmin) + 1
            _dgm.NROWS = CInt(_Ymax - _Ymin) + 1
            _dgm.Path = Save_Grid_Path
            ' With Xmin = 1000 the origin is 999.5, so the westernmost point gives Fix(0.5) =
            ' column 0, and the southernmost point the bottom row.
            _dgm.XLLCENTER = _Xmin - 0.5 'Grid hat immer die Koordinaten der linken Unterecken und nicht der Mittelpunke 
            _dgm.YLLCENTER = _Ymin - 0.5
            _dgm.NODATA_VALUE = _NODATA
            ' Cells that no point falls in keep -99. A later point in the same cell overwrites an
            ' earlier one.
            _dgm.Init_Grid()

            _ip = New StreamReader(path)
            Do
                _raw = _ip.ReadLine 'abgerufene Zeile einlesen

                If IsNothing(_raw) Then Exit Do

                'Ladebalken
                Balken += (_raw.Length / _ip.BaseStream.Length) * 100

                _raw = _raw.Trim() 'ungewollte Leerräume eleminieren
                _words = _raw.Split(_ch, StringSplitOptions.RemoveEmptyEntries) 'splitten raus filtern

                If _change_utm_to_dhdn AndAlso _words(0).IndexOf(".") = 8 Then
                    _words(0) = _words(0).Substring(2)
                End If
                _z = Val(_words(2))
                _dgm.GridValueXY(Double.Parse(_words(0), Globalization.CultureInfo.InvariantCulture), Double.Parse(_words(1), Globalization.CultureInfo.InvariantCulture)) = _z
            Loop
            'loop 2 zum einfügen der werte
            _ip.Close()
            _ip.Dispose()
            _dgm.Save()
            Return _dgm

        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function

    Public Shared Sub Simplify_Grid_to_XYZ(ByVal gl As EsriGrid, ByVal _wirte_path_to_XYZ As String, ByVal simplify As Integer)
        ' hier wird Grid gradweiße getestet und vereinfacht und das ergebnis als XYZ gespeichert
        Dim Liste As New List(Of PointZ)
        Dim x, y As Integer

        Dim cX, cY As Integer
        Dim ergebnis As EsriGrid.Test_Result
        ' Index of the last tile that starts inside the grid: NCOLS = 200 gives (200 - 1) \ 64 = 3,
        ' so tiles start at columns 0 to 192.
        Dim xmax = (gl.NCOLS - 1) \ 64 ' schleife beginnt mit 0, xmax ist die letzte kachel
        Dim ymax = (gl.NROWS - 1) \ 64
        Dim dif As Double = 1 ' ist der schwellennwert, ab dem nicht mehr weiter unterteilt wird. dif sollte größer gleich 0.5 sein, ansonsten wird jede messzelle geprüft, da Höhendifferenz in matrix nie kleiner 0.5 sein kann


        ' Overwrites an existing file. Points are appended one call each after the loops, with
        ' numbers in current-culture format.
        My.Computer.FileSystem.WriteAllText(_wirte_path_to_XYZ, "x;y;z" & vbNewLine, False) ' überschreibt automatisch

        ' Tiles of 64 cells split into 32- and 16-cell blocks, and into 8-cell blocks when
        ' simplify is below 3, while diffH exceeds dif. Simplify 1 writes one mean point for an
        ' 8-block with diffH up to 0.5, otherwise its four points. Simplify 2 always writes the
        ' mean, and 0 or less writes nothing for 8-blocks.
        For x = 0 To xmax 'prüft die gesamte fläche auf seine größte höhendifferenz
            cX = x * 64
            For y = 0 To ymax
                cY = y * 64
                'hier wird entschieden ob die flächen oder felder unterteilt werden müssen oder grob als ein punkt übernommen werden
                'beginnen mit der größten fläche
                ergebnis = test_matrix(gl, cX, cY, 63) '64 felder breit          '<======================== Wichtig
                If ergebnis.diffH > dif Then ' wenn kleiner als ein kästchen, mittelwert verwenden
                    ' wenn größer als ein kästchen, die 4 quadrantenflächen testen
                    For a As Integer = 0 To 1
                        For c As Integer = 0 To 1
                            ergebnis = test_matrix(gl, cX + (a * 32), cY + (c * 32), 31) '32 felderbreit
                            If ergebnis.diffH > dif Then
                                ' wenn größer als 16  Felder, die 4 Quadrantenflächen(16er Felder) testen
                                For b As Integer = 0 To 1
                                    For d As Integer = 0 To 1
                                        ergebnis = test_matrix(gl, cX + (a * 32) + (b * 16), cY + (c * 32) + (d * 16), 15)
                                        If ergebnis.diffH > dif And simplify < 3 Then
                                            ' wenn größer als 8  Felder, die 4 Quadrantenflächen(8er Felder) testen
                                            For f As Integer = 0 To 1
                                                For q As Integer = 0 To 1
                                                    ergebnis = test_matrix(gl, cX + (a * 32) + (b * 16) + (f * 8), cY + (c * 32) + (d * 16) + (q * 8), 7)
                                                    If simplify = 1 Then
                                                        If ergebnis.diffH <= 0.5 Then
                                                            ' wenn kleiner als ein feld, aber trotzdem noch größer als der schwellwert, dann mittelwert werwenden
                                                            Liste.Add(ergebnis.Point_MW)
                                                        Else
                                                            ' wenn größer als ein feld, dann eine fläche aus vier punkten erstellen
                                                            Liste.Add(ergebnis.P_MW_8_1)
                                                            Liste.Add(ergebnis.P_MW_8_2)
                                                            Liste.Add(ergebnis.P_MW_8_3)
                                                            Liste.Add(ergebnis.P_MW_8_4)
                                                        End If
                                                    ElseIf simplify = 2 Then
                                                        Liste.Add(ergebnis.Point_MW)
                                                    End If
                                                Next
                                            Next

                                        ElseIf ergebnis.diffH > 0.5 Then
                                            ' wenn kleiner als 16 Felder, aber trotzdem größer als der schwellwert, die beiden extremwerte werwenden als Linie
                                            Liste.Add(ergebnis.Point_Min)
                                            Liste.Add(ergebnis.Point_Max)
                                        Else
                                            Liste.Add(ergebnis.Point_MW)
                                        End If
                                    Next
                                Next
                            Else
                                Liste.Add(ergebnis.Point_MW)
                            End If
                        Next
                    Next
                Else
                    Liste.Add(ergebnis.Point_MW)
                End If

            Next
        Next

        Dim Datei = My.Computer.FileSystem
        For Each p As PointZ In Liste
            ' A block without a data cell in the grid has no height (NaN) and gives no point.
            If Not Double.IsNaN(p.z) Then Datei.WriteAllText(_wirte_path_to_XYZ, p.x & ";" & p.y & ";" & p.z & vbNewLine, True)
        Next
    End Sub

    Public Shared Function MW_matrix(ByRef grid As EsriGrid, ByVal col_cursor As Integer, ByVal row_cursor As Integer, ByVal m_width As Integer) As PointZ
        ' y- Achse wird als Abstand vom Postitiven Wert
        ' von Norden kommend festgelegt
        Dim MW, max, min As Double
        max = -10000
        min = 10000
        MW = 0
        Dim count As Integer = 0
        ' Inclusive ranges, so m_width 7 averages an 8 by 8 block. Cells past NCOLS or NROWS are
        ' left out of sum and count, and so are no-data cells.
        For a As Integer = col_cursor To col_cursor + m_width
            For b As Integer = row_cursor To row_cursor + m_width
                If a < grid.NCOLS And b < grid.NROWS AndAlso grid(a, b) <> grid.NODATA_VALUE Then
                    Dim z As Double = grid(a, b)
                    MW += z
                    count += 1
                End If

            Next
        Next
        MW_matrix = grid.CellToProj2(col_cursor, row_cursor)
        ' Moves from the top-left cell centre by half the width east and south to the block centre
        ' (m_width 7, CELLSIZE 1: 3.5). A block wholly past the grid or of no-data cells leaves
        ' count 0, and z becomes NaN.
        MW_matrix = New PointZ(MW_matrix.x + (m_width * grid.CELLSIZE / 2), MW_matrix.y - (m_width * grid.CELLSIZE / 2), Math.Round(MW / count, 1))
    End Function

    ''' <summary>
    ''' Tests the block of (m_width + 1)² cells from the cursor (cells past the grid and no-data cells
    ''' left out): lowest and highest cell, mean height, their difference diffH, the block's mean
    ''' point and, for the 8-cell blocks, the mean points of its four quarters.
    ''' </summary>
    Public Shared Function test_matrix(ByRef grid As EsriGrid, ByVal col_cursor As Integer, ByVal row_cursor As Integer, ByVal m_width As Integer) As Test_Result
        Dim result As New Test_Result
        Dim dMin As Double = 10000
        Dim dMax As Double = -10000
        Dim summe As Double = 0
        Dim count As Integer = 0
        For a As Integer = col_cursor To col_cursor + m_width
            For b As Integer = row_cursor To row_cursor + m_width
                If a < grid.NCOLS And b < grid.NROWS AndAlso grid(a, b) <> grid.NODATA_VALUE Then
                    Dim z As Double = grid(a, b)
                    summe += z
                    count += 1
                    If z > dMax Then dMax = z : result.Point_Max = grid.CellToProj2(a, b)
                    If z < dMin Then dMin = z : result.Point_Min = grid.CellToProj2(a, b)
                End If
            Next
        Next
        result._w = m_width
        result.Avarage_H = summe / count
        result.Min_H = dMin
        result.Max_H = dMax
        result.diffH = dMax - dMin
        result.Point_MW = MW_matrix(grid, col_cursor, row_cursor, m_width)
        Dim h As Integer = (m_width + 1) \ 2
        result.P_MW_8_1 = MW_matrix(grid, col_cursor, row_cursor, h - 1)
        result.P_MW_8_2 = MW_matrix(grid, col_cursor + h, row_cursor, h - 1)
        result.P_MW_8_3 = MW_matrix(grid, col_cursor, row_cursor + h, h - 1)
        result.P_MW_8_4 = MW_matrix(grid, col_cursor + h, row_cursor + h, h - 1)
        Return result
    End Function


    ''' <summary>
    ''' Returned by test_matrix for one block. Simplify_Grid_to_XYZ compares diffH against dif and
    ''' 0.5.
    ''' </summary>
    Public Structure Test_Result
        Dim diffH As Double
        Dim Avarage_H As Double
        Dim Min_H As Double
        Dim Max_H As Double
        Dim Point_MW As PointZ
        Dim Point_Min As PointZ
        Dim Point_Max As PointZ
        Dim P_MW_8_1 As PointZ
        Dim P_MW_8_2 As PointZ
        Dim P_MW_8_3 As PointZ
        Dim P_MW_8_4 As PointZ
        Dim _w As Integer
    End Structure


End Class
