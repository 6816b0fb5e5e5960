' Combines several ESRI grids cell by cell into one result grid and saves it. A caller sets the
' public result fields, appends one GrdDateiEigenschaft per input file through AddFileOperation,
' then calls CalculateGrid3. That method opens every input and derives a common extent and cell
' size. For each cell it applies each file's own operation to the sampled value, folds the values
' with GesOperation and writes the rounded result. The value -99 marks a dropped value and is also
' the NoData value of the output grid.
Imports System.IO
Imports Umgebungslärm.Rechenkern
Public Class GrdOperation
    ''' <summary>
    ''' One input line: the grid path, the operation for that file's values, and the number that
    ''' operation uses as factor, summand, level or threshold.
    ''' </summary>
    Structure GrdDateiEigenschaft
        Dim DateiName As String
        Dim Operation As String
        Dim OpNumwert As Double

        Public Sub New(_DateiName As String, _Operation As String, _OpNumwert As Double)
            DateiName = _DateiName
            Operation = _Operation
            OpNumwert = _OpNumwert
        End Sub
    End Structure
    Public GrdErgName As String
    ''' <summary>
    ''' Cell size of the result; 0 or less keeps the smallest cell size found among the inputs.
    ''' </summary>
    Public GrdBreite As Double
    ''' <summary>
    ''' Result extent; used only when all four bounds are greater than 0, otherwise the combined
    ''' extent of the inputs applies.
    ''' </summary>
    Public XErgMin As Double
    Public YErgMin As Double
    Public XErgMax As Double
    Public YErgMax As Double
    ''' <summary>
    ''' Decimal places passed to Math.Round for every result cell; the default 0 rounds to whole
    ''' numbers.
    ''' </summary>
    Public Runden As Integer
    ''' <summary>
    ''' Folds all file values of a cell: "+", " -" with a leading space, "++", "--" or "max"; any
    ''' other text keeps the last value that is not -99.
    ''' </summary>
    Public GesOperation As String

    Private OpZeilen As New List(Of GrdDateiEigenschaft)
    Public Sub New()

    End Sub

    Public Sub New(_GrdErgName As String, _GrdBreite As Double,
                   _XErgMin As Double, _YErgMin As Double,
                   _XErgMax As Double, _YErgMax As Double, GesOperation As String)
        GrdErgName = _GrdErgName
        GrdBreite = _GrdBreite
        XErgMin = _XErgMin
        YErgMin = _YErgMin
        XErgMax = _XErgMax
        YErgMax = _YErgMax
        Me.GesOperation = GesOperation
    End Sub

    ''' <summary>
    ''' Appends only; entries must be added before CalculateGrid3 runs, which reads all of them.
    ''' </summary>
    Public WriteOnly Property AddFileOperation As GrdDateiEigenschaft
        Set(value As GrdDateiEigenschaft)
            OpZeilen.Add(value)
        End Set
    End Property

    Public Sub CalculateGrid()


    End Sub
    Public Sub CalculateGrid3()
        Dim i0 As Integer
        Dim I As Integer
        Dim Runde As Integer
        Dim FileType As Integer
        Dim Operation As String
        Dim GesamtOp As String
        Dim Werte() As Double
        Dim Werteall() As Double
        Dim ValueGew() As Double
        Dim Gewicht() As Double
        Dim val As Double
        Dim valall As Double
        Dim val1 As Double
        Dim FileFeld As String
        Dim Breite As Double
        Dim Zellbreite As Double
        Dim DNoData As Double
        Dim maxval As Double
        Dim CornerOk As Boolean

        Dim ExtMinX As Double
        Dim ExtMinY As Double
        Dim ExtMaxX As Double
        Dim ExtMaxY As Double
        Dim gl As Double
        Dim newx1 As Double
        Dim newy1 As Double
        Dim gu As Double
        Dim ncols As Integer
        Dim nrows As Integer

        Dim agrid As New EsriGrid
        Dim GridOperation(0) As EsriGrid

        val = -99
        maxval = -99
        Breite = 1000
        ExtMinX = 999999999
        ExtMinY = 999999999

        ' Holds the highest index, not a count; with no entries it is -1, the arrays are empty,
        ' the loops are skipped, ExtMaxX stays 0 and the method exits before creating a grid.
        FileType = OpZeilen.Count - 1
        ReDim Werte(FileType)
        ReDim Gewicht(FileType)
        ReDim ValueGew(FileType)
        ReDim Werteall(FileType)
        ReDim GridOperation(FileType)

        Dim arrType(FileType) As GridTimeType

        GesamtOp = GesOperation
        'die Files in ein Feld eintragen
        For I = 0 To FileType
            Dim GridInfo As GrdDateiEigenschaft = OpZeilen.Item(I)
            FileFeld = GridInfo.DateiName
            GridOperation(I) = New EsriGrid

            GridOperation(I).Path = FileFeld
            CornerOk = GridOperation(I).Open

            'Prüfen ob Gridfiles von verschiedenen Tageszeiten sind

            Select Case Mid(FileFeld, Len(FileFeld) - 5, 2) '_D, _E, _N
                ' The two characters sit six from the end, so a name like "lden_D.asc" with a
                ' three-letter extension yields "_D"; other names get noType.
                Case "_D"
                    arrType(I) = GridTimeType.Day
                Case "_E"
                    arrType(I) = GridTimeType.Evening
                Case "_N"
                    arrType(I) = GridTimeType.Night
                Case Else
                    arrType(I) = GridTimeType.noType
            End Select

        Next
        'Minimum und Maximumwerte bestimmen
        For I0 = 0 To FileType

            ' Keeps the smallest cell size, starting from 1000, and the union of all input
            ' extents, each upper bound being the lower-left value plus cell size times columns or
            ' rows.
            Zellbreite = GridOperation(I0).CELLSIZE
            If Zellbreite < Breite Then
                Breite = Zellbreite
            End If
            gl = GridOperation(I0).XLLCENTER
            gu = GridOperation(I0).YLLCENTER
            If gl < ExtMinX Then
                ExtMinX = gl
            End If
            If gu < ExtMinY Then
                ExtMinY = gu
            End If
            newx1 = gl + Zellbreite * GridOperation(I0).NCOLS
            newy1 = gu + Zellbreite * GridOperation(I0).NROWS

            If newx1 > ExtMaxX Then
                ExtMaxX = newx1
            End If
            If newy1 > ExtMaxY Then
                ExtMaxY = newy1
            End If
        Next
        'Mögliche Änderung der Zellgröße durch TextboxBreite
        'Prüfen ob Grenzeinstellung gewünscht sind
        If GrdBreite > 0 Then
            ' An explicit result cell size overrides the one derived from the inputs.
            Breite = GrdBreite
        End If
        If XErgMin > 0 And XErgMax > 0 And YErgMin > 0 And YErgMax > 0 Then
            ExtMinX = XErgMin
            ExtMaxX = XErgMax
            ExtMinY = YErgMin
            ExtMaxY = YErgMax
        End If
        'Falls keine Schrittweite eingegeben wurde, Rasterweite = 5m
        If Breite = 0 Then
            ' Only reached when an input reports a cell size of 0 and no GrdBreite was given.
            Breite = 5
        End If
        'Überprüfen ob die Ausdehnung der Files in Ordnung ist
        If ExtMinX = 0 Or ExtMaxX = 0 Or ExtMinY = 0 Or ExtMaxY = 0 Then
            ' Leaves without writing anything when a bound is 0, as with no input grids, where
            ' ExtMaxX keeps its default.
            Exit Sub
        End If
        ' The Double quotient is rounded to Integer; e.g. 1000 to 2000 with cell size 10 gives 100
        ' columns.
        ncols = (ExtMaxX - ExtMinX) / Breite
        nrows = (ExtMaxY - ExtMinY) / Breite
        'Ergebnisraster erzeugen, noch keine Werte feststellen
        'ncols, nrows, xmin, ymin, cell, nodata, datnam
        agrid = New EsriGrid(ncols, nrows, ExtMinX, ExtMinY, Breite, -99, GrdErgName)

        'Jede Rasterzelle durchlaufen
        newy1 = ExtMinY
        ' Walks the result raster row by row from the lower-left corner; Do...Loop Until processes
        ' at least one cell per row and one row.
        Do
            newx1 = ExtMinX
            Do
                val1 = maxval
                valall = 0
                ' Reset per cell: val starts at -99 so "max" never falls below the marker, and
                ' valall collects the energy sums.
                val = -99
                'Gewichte und Dekadenwert berechnen
                For I0 = 0 To FileType
                    Dim GridInfo As GrdDateiEigenschaft = OpZeilen.Item(I0)
                    FileFeld = GridInfo.DateiName
                    GridInfo = OpZeilen.Item(I0)
                    Operation = GridInfo.Operation
                    GridInfo = OpZeilen.Item(I0)
                    val1 = GridInfo.OpNumwert
                    ' Each input is compared with its own NoData value, not with the output's -99.
                    DNoData = GridOperation(I0).NODATA_VALUE 'Abgefragt
                    'Einzelwerte eines Files bestimmen
                    If arrType(I0) <> -1 Or Runde <> -1 Then
                        ' Samples this input at the result cell's coordinate, so inputs with other
                        ' cell sizes or extents are read at the same points.
                        Werte(I0) = GridOperation(I0).GridValueXY(newx1, newy1)
                    Else
                        Werte(I0) = maxval
                    End If

                    'Bei NoData-Werten keine Operation ausführen
                    If arrType(I0) <> -1 And Runde <> -1 Then
                        ' "" and "n.o." mean no per-file operation, and NoData samples pass
                        ' unchanged to the total operation.
                        If Operation <> "" And Operation <> "n.o." Then
                            If Werte(I0) <> DNoData Then

                                Select Case Operation
                                    Case "*"
                                        Werte(I0) = Werte(I0) * val1
                                    Case "*(-1)"
                                        Werte(I0) = Werte(I0) * -1
                                    Case "+"
                                        Werte(I0) = Werte(I0) + val1
                                    Case "++"
                                        ' Energetic level addition of OpNumwert: 60 with 60 gives
                                        ' 10*log10(2*10^6) = 63.01; skipped when OpNumwert is 0 or
                                        ' less.
                                        If val1 > 0 Then Werte(I0) = 10 * Math.Log10((10 ^ (0.1 * Werte(I0))) + (10 ^ (0.1 * val1)))
                                    Case ">"
                                        ' Threshold operations replace values outside the range
                                        ' with -99, which the later energy sums skip.
                                        If Werte(I0) <= val1 Then Werte(I0) = maxval
                                    Case "<"
                                        If Werte(I0) >= val1 Then Werte(I0) = maxval
                                    Case ">="
                                        If Werte(I0) < val1 Then Werte(I0) = maxval
                                    Case "<="
                                        If Werte(I0) > val1 Then Werte(I0) = maxval
                                End Select
                            End If
                        End If
                    End If

                    'Gesamtoperation berechnen
                    Select Case GesamtOp
                        Case "+"
                            If I0 = 0 Then
                                val = Werte(I0)
                            Else
                                val = val + Werte(I0)
                            End If
                        ' The case text has a leading space, so GesOperation must be exactly " -";
                        ' the first file is the minuend.
                        Case " -"
                            If I0 = 0 Then 'erster Wert bilden
                                val = Werte(I0)
                            Else
                                val = val - Werte(I0)
                            End If
                        Case "++"
                            If Werte(I0) <> maxval Then
                                ' Adds the sound energy 10^(0.1*L) of each file, ignoring -99
                                ' values.
                                valall = valall + (10 ^ (0.1 * Werte(I0)))
                            End If
                        Case "--"
                            If I0 = 0 Then
                                ' Energetic subtraction: the first file's energy minus the others;
                                ' 63 and 60 give 1995262 - 1000000 = 995262, about 59.98 dB. The
                                ' first value is taken even if it is -99.
                                valall = (10 ^ (0.1 * Werte(I0)))
                            Else
                                If Werte(I0) <> maxval Then
                                    val1 = (10 ^ (0.1 * Werte(I0)))
                                    valall = valall - val1
                                End If
                            End If

                        Case "max"
                            val = Math.Max(val, Werte(I0))
                        Case Else
                            ' Later files overwrite earlier ones, so the last value that is not
                            ' -99 remains.
                            If Werte(I0) <> maxval Then
                                val = Werte(I0)
                            End If
                    End Select
                Next

                If GesamtOp = "++" Or GesamtOp = "--" Then
                    ' A sum of 0 or less, e.g. all inputs dropped or more energy subtracted than
                    ' present, yields -99.
                    If valall > 0 Then
                        val = 10 * Math.Log10(valall)
                    Else
                        val = maxval
                    End If
                End If
                If GesamtOp = "max" Then
                    ' Writes the rounded value at the exact coordinate of the result grid.
                    agrid.GridValueXY_exact(newx1, newy1) = Math.Round(val, Runden)
                Else
                    agrid.GridValueXY_exact(newx1, newy1) = Math.Round(val, Runden)
                End If



                ' Rounding the step to two decimals keeps repeated additions of Breite from
                ' drifting, so the stop test against ExtMaxX stays on the raster.
                newx1 = Math.Round(newx1 + Breite, 2)
            Loop Until newx1 >= ExtMaxX
            newy1 = Math.Round(newy1 + Breite, 2)
        Loop Until newy1 >= ExtMaxY
        agrid.Path = GrdErgName
        ' The result is saved under GrdErgName only after every cell has been computed.
        agrid.Save()

    End Sub

    ''' <summary>
    ''' Time-of-day class taken from the file name suffix _D, _E or _N; noType for any other name.
    ''' </summary>
    Public Enum GridTimeType
        noType
        Day
        Evening
        Night
    End Enum
End Class
