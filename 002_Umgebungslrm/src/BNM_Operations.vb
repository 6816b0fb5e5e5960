' Overlays up to three noise result inputs into one overall level per calculation point or grid
' cell. The form's text boxes give the input and output paths. Its check boxes switch on the
' land-use substitute for the third input, the +3 addition, the -5 shift on the second input and
' the round-up, and NumericUpDown3 supplies a base level that is summed into every result. Button2
' runs read_Files3 on line-based .bnm files when RadioButton1 is checked and read_Files4 on grid
' pairs otherwise, and both write a _La_res_Tag_Nacht and a _La_res_Tag result next to the
' TextBox7 path. Levels are combined energetically as 10·log10 of the summed 10^(L/10) terms, with
' -99 standing in for any absent input.
Imports Rechenkern
Imports TatukGIS.NDK
Imports System.ComponentModel

Public Class BNM_Operations
    ''' <summary>
    ''' Holds the lines at the same index of the three text inputs side by side, so one block can be
    ''' read from all of them with a single row index; Line1 also serves as the copy-through text
    ''' when the first input is absent.
    ''' </summary>
    Structure XML_Line
        Dim Line1 As String
        Dim Line2 As String
        Dim Line3 As String
    End Structure

    ''' <summary>
    ''' Single-result text variant: reads the active inputs into memory, then walks the stored rows.
    ''' Each 20-line block that starts with a "&lt;Col&gt;" line is rewritten with combined levels,
    ''' and every other line is copied unchanged into the TextBox7 file.
    ''' </summary>
    Sub read_Files()
        Dim b1 As Boolean = False
        Dim b2 As Boolean = False
        Dim b3 As Boolean = False
        Dim sr1 As IO.StreamReader
        Dim sr2 As IO.StreamReader
        Dim sr3 As IO.StreamReader
        Dim sw As IO.StreamWriter
        Dim xml_files As New List(Of XML_Line)
        Dim File1 As String = TextBox1.Text
        Dim File2 As String = TextBox2.Text
        Dim File3 As String = TextBox5.Text
        Dim File_res As String = TextBox7.Text
        ' An input is active only when its box is non-empty and the file exists. An empty box is
        ' skipped silently, and a missing file only shows a message, so the run continues without
        ' that input.
        If File1.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File1) Then
                MsgBox("Datei 1 nicht gefunden")
            Else
                b1 = True
            End If
        End If
        If File2.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File2) Then
                MsgBox("Datei 2 nicht gefunden")
            Else
                b2 = True
            End If
        End If
        If File3.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File3) Then
                MsgBox("Datei 3 nicht gefunden")
            Else
                b3 = True
            End If
        End If
        If b1 Then
            sr1 = New IO.StreamReader(File1)
        End If
        If b2 Then
            sr2 = New IO.StreamReader(File2)
        End If
        If b3 Then
            sr3 = New IO.StreamReader(File3)
        End If
        ' StreamWriter on a path creates the file or overwrites an existing one; it stays open
        ' until the end of the routine.
        sw = New IO.StreamWriter(File_res)
        ' Reads one line from every active input per pass. The first active input decides the end:
        ' once it reaches end of stream, all open readers are closed and the loop stops. Extra
        ' lines in the other inputs are then ignored, and a shorter input yields Nothing from
        ' ReadLine for its missing lines.
        Do
            Dim row As XML_Line
            If b1 Then row.Line1 = sr1.ReadLine()
            If b2 Then row.Line2 = sr2.ReadLine()
            If b3 Then row.Line3 = sr3.ReadLine()
            ' Line1 is the text copied to the output further down, so without the first input it
            ' takes the second input's line, or the third input's when the second is also absent.
            If Not b1 Then row.Line1 = If(b2, row.Line2, row.Line3)
            xml_files.Add(row)
            ' With no active input at all the condition is already true after the first pass, so a
            ' single empty row is stored.
            If If(b1, sr1.EndOfStream, If(b2, sr2.EndOfStream, Not b3 OrElse sr3.EndOfStream)) Then
                If b1 Then sr1.Close()
                If b2 Then sr2.Close()
                If b3 Then
                    sr3.Close()
                    Exit Do
                Else
                    Exit Do
                End If
            End If
        Loop
        ProgressBar1.Value = 0
        ' The loop counter is also advanced inside the body, so after a processed block the next
        ' pass starts on the line that follows that block's twentieth line.
        For line = 0 To xml_files.Count - 1
            ' The row index as a percentage of the last row index, e.g. row 50 of 101 stored rows
            ' sets the bar to 50.
            ProgressBar1.Value = line / (xml_files.Count - 1) * 100
            Dim found_Col As Boolean = False
            Dim item_Index As Integer
            Dim x_to_use As Integer
            Dim L_Docu As String
            Dim GSL_t() As Double
            Dim GSL_n() As Double
            Dim GSL() As Double
            Dim NGSL_t() As Double
            Dim NGSL_n() As Double
            Dim NGSL() As Double
            Dim LW_t() As Double
            Dim LW_n() As Double
            Dim LW() As Double

            ' A block starts wherever any active input holds a "<Col>" tag on the current row.
            ' From there the code reads fixed offsets in every active input, so all inputs must
            ' share the same block layout.
            If b1 Then
                If xml_files(line).Line1.Contains("<Col>") Then
                    found_Col = True
                End If
            End If
            If b2 Then
                If xml_files(line).Line2.Contains("<Col>") Then
                    found_Col = True
                End If
            End If
            If b3 Then
                If xml_files(line).Line3.Contains("<Col>") Then
                    found_Col = True
                End If
            End If
            If found_Col Then
                If b1 Then
                    ' Offsets 4 and 5 of the block hold semicolon-separated value lists, one value
                    ' per point of the block, parsed by ConvertStr.
                    GSL_t = ConvertStr(xml_files(line + 4).Line1)
                    GSL_n = ConvertStr(xml_files(line + 5).Line1)
                    GSL = New Double(GSL_n.Length) {}
                    For i = 0 To GSL_n.Length - 1
                        ' Per point the result is the larger of the offset-5 value and the
                        ' offset-4 value plus 10. With 50 at offset 4 and 55 at offset 5, the
                        ' difference 5 is below 10, so 60 is used; with 50 and 65, the 65 is kept.
                        If GSL_n(i) - GSL_t(i) < 10 Then
                            GSL(i) = GSL_t(i) + 10
                        Else
                            GSL(i) = GSL_n(i)
                        End If
                    Next
                    ' x_to_use is the point count of the block and item_Index the indentation of
                    ' its second line. Whichever active input is handled last sets both, and they
                    ' size the arrays and indent the written lines below.
                    x_to_use = GSL_n.Length
                    item_Index = xml_files(line + 1).Line1.IndexOf("<")
                End If
                If b2 Then
                    NGSL_t = ConvertStr(xml_files(line + 4).Line2)
                    NGSL_n = ConvertStr(xml_files(line + 5).Line2)
                    NGSL = New Double(NGSL_n.Length) {}
                    For i = 0 To NGSL_n.Length - 1
                        If NGSL_n(i) - NGSL_t(i) < 10 Then
                            NGSL(i) = NGSL_t(i) + 10
                        Else
                            NGSL(i) = NGSL_n(i)
                        End If
                    Next
                    x_to_use = NGSL_n.Length
                    item_Index = xml_files(line + 1).Line2.IndexOf("<")
                End If
                ' The third contribution comes either from the third input or, with CheckBox1,
                ' from a single land-use level for the whole block.
                If b3 Or CheckBox1.Checked Then
                    LW = New Double(x_to_use) {}
                    If CheckBox1.Checked Then
                        ' 55 remains the level when neither of the first two inputs is active.
                        ' Otherwise ConvertLanduse reads the offset-4 line of the first or second
                        ' input, and the second wins when both are active.
                        Dim t1 As Double = 55
                        If b1 Then
                            t1 = ConvertLanduse(xml_files(line + 4).Line1)
                        End If
                        If b2 Then
                            t1 = ConvertLanduse(xml_files(line + 4).Line2)
                        End If
                        For i = 0 To x_to_use
                            LW(i) = t1
                        Next
                    Else
                        ' Same rule as for the first two inputs, with a step of 15 instead of 10:
                        ' an offset-4 value of 40 and an offset-5 value of 50 give 55, because 50
                        ' - 40 = 10 is below 15.
                        LW_t = ConvertStr(xml_files(line + 4).Line3)
                        LW_n = ConvertStr(xml_files(line + 5).Line3)
                        LW = New Double(LW_n.Length - 1) {}
                        x_to_use = LW_n.Length
                        item_Index = xml_files(line + 1).Line3.IndexOf("<")
                        For i = 0 To LW_n.Length - 1
                            If LW_n(i) - LW_t(i) < 15 Then
                                LW(i) = LW_t(i) + 15
                            Else
                                LW(i) = LW_n(i)
                            End If
                        Next
                    End If
                End If

                ' Inactive inputs get x_to_use entries of -99 so the sum loop can index every
                ' array alike. 10^(-9.9) is about 1.3e-10, which leaves any real level unchanged
                ' at one decimal.
                If Not b1 Then
                    GSL = New Double(x_to_use - 1) {}
                    For i = 0 To x_to_use - 1
                        GSL(i) = -99
                    Next
                End If
                If Not b2 Then
                    NGSL = New Double(x_to_use - 1) {}
                    For i = 0 To x_to_use - 1
                        NGSL(i) = -99
                    Next
                End If
                If Not b3 And Not CheckBox1.Checked Then
                    LW = New Double(x_to_use - 1) {}
                    For i = 0 To x_to_use - 1
                        LW(i) = -99
                    Next
                End If

                Dim LQ(x_to_use - 1) As Double
                For i = 0 To x_to_use - 1
                    ' Energetic sum of the three contributions and the NumericUpDown3 base level.
                    ' Example: 60, 57, -99 and 40 give 10^6 + 10^5.7 + about 0 + 10^4 ≈ 1,511,187,
                    ' and 10·log10 of that is about 61.79, which is rounded to 61.8 on the next
                    ' line.
                    LQ(i) = 10 * Math.Log10(10 ^ (GSL(i) * 0.1) + 10 ^ (NGSL(i) * 0.1) + 10 ^ (LW(i) * 0.1) + 10 ^ (NumericUpDown3.Value * 0.1))
                    LQ(i) = Math.Round(LQ(i), 1)
                    ' CheckBox2 adds 3 after the first rounding, so the value stays on one
                    ' decimal.
                    If CheckBox2.Checked Then
                        LQ(i) += 3
                    End If
                    ' Round-up mode lifts any fractional part of at least 0.1 to the next whole
                    ' number, so 61.8 becomes 62 and 64.0 stays 64. The fraction is rounded to one
                    ' decimal first so that floating-point noise such as 0.0999… still counts as
                    ' 0.1.
                    If Runden_Aktiv.Checked Then
                        If Math.Round(LQ(i) - Int(LQ(i)), 1) >= 0.1 Then
                            LQ(i) = Math.Ceiling(LQ(i))
                        Else
                            LQ(i) = Int(LQ(i))
                        End If
                    Else
                        LQ(i) = Math.Round(LQ(i), 1)
                    End If
                Next
                L_Docu = ""
                Dim L_Docu_main As String = ""
                ' The block's first two lines are copied. Its offset 2 to 6 lines are replaced by
                ' the five tagged lines written below, and all five carry the same value list.
                sw.WriteLine(xml_files(line).Line1)
                sw.WriteLine(xml_files(line + 1).Line1)
                ' Values are joined with ";" in the current culture's number format, the same
                ' format DoubleConverter parses; the trailing separator is trimmed after the loop.
                For i2 = 0 To LQ.Length - 1
                    L_Docu_main &= LQ(i2) & ";"
                Next
                L_Docu_main = L_Docu_main.TrimEnd(";")


                ' Padding with item_Index spaces puts the new tag at the same column as the
                ' block's second line.
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqD_n>"
                L_Docu += L_Docu_main
                L_Docu += "</LeqD_n>"
                sw.WriteLine(L_Docu)

                L_Docu = ""
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqE_n>"
                L_Docu += L_Docu_main
                L_Docu += "</LeqE_n>"
                sw.WriteLine(L_Docu)

                L_Docu = ""
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqN_n>"
                L_Docu += L_Docu_main
                L_Docu += "</LeqN_n>"
                sw.WriteLine(L_Docu)

                L_Docu = ""
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqDE_n>"
                L_Docu += L_Docu_main
                L_Docu += "</LeqDE_n>"
                sw.WriteLine(L_Docu)

                L_Docu = ""
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqDEN_n>"
                L_Docu += L_Docu_main
                L_Docu += "</LeqDEN_n>"
                sw.WriteLine(L_Docu)
                L_Docu = ""


                ' Offsets 7 to 19 of the block are copied unchanged from Line1.
                sw.WriteLine(xml_files(line + 7).Line1)
                sw.WriteLine(xml_files(line + 8).Line1)
                sw.WriteLine(xml_files(line + 9).Line1)
                sw.WriteLine(xml_files(line + 10).Line1)
                sw.WriteLine(xml_files(line + 11).Line1)
                sw.WriteLine(xml_files(line + 12).Line1)
                sw.WriteLine(xml_files(line + 13).Line1)
                sw.WriteLine(xml_files(line + 14).Line1)
                sw.WriteLine(xml_files(line + 15).Line1)
                sw.WriteLine(xml_files(line + 16).Line1)
                sw.WriteLine(xml_files(line + 17).Line1)
                sw.WriteLine(xml_files(line + 18).Line1)
                sw.WriteLine(xml_files(line + 19).Line1)
                line += 19
            Else
                ' Rows outside a block are written as they are.
                sw.WriteLine(xml_files(line).Line1)

            End If
        Next
        sw.Close()
    End Sub

    ''' <summary>
    ''' Single-result grid variant: each of the three inputs is a pair of grids, and the raster
    ''' geometry comes from the first active pair. Every cell is combined with the same rule as the
    ''' text variant, and the result grid is saved to the TextBox7 path.
    ''' </summary>
    Sub read_Files2()


        Dim b1 As Boolean = False
        Dim b2 As Boolean = False
        Dim b3 As Boolean = False
        Dim value As Double
        Dim value2 As Double
        Dim value3 As Double
        Dim Grid_GSL As Rechenkern.EsriGrid
        Dim Grid_GSL2 As Rechenkern.EsriGrid
        Dim Grid_NGSL As Rechenkern.EsriGrid
        Dim Grid_NGSL2 As Rechenkern.EsriGrid

        Dim Grid_LW3 As Rechenkern.EsriGrid
        Dim Grid_LW4 As Rechenkern.EsriGrid
        Dim Grid_res As Rechenkern.EsriGrid
        Dim Grid_res2 As Rechenkern.EsriGrid
        Dim grid_xll_center As Double
        Dim grid_yll_center As Double
        Dim grid_cellsize As Double
        Dim grid_Ncols, grid_Nrows As Integer
        Dim File1 As String = TextBox1.Text
        Dim File2 As String = TextBox8.Text
        Dim File3 As String = TextBox2.Text
        Dim File4 As String = TextBox6.Text
        Dim File5 As String = TextBox5.Text
        Dim File6 As String = TextBox4.Text
        Dim File_res As String = TextBox7.Text
        ' A grid input is active only when both files of its pair exist: TextBox1 with TextBox8,
        ' TextBox2 with TextBox6, and TextBox5 with TextBox4.
        If File1.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File1) Or Not My.Computer.FileSystem.FileExists(File2) Then
                MsgBox("Datei 1 nicht gefunden")
            Else
                b1 = True
            End If
        End If
        If File3.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File3) Or Not My.Computer.FileSystem.FileExists(File4) Then
                MsgBox("Datei 2 nicht gefunden")
            Else
                b2 = True
            End If
        End If
        If File5.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File5) Or Not My.Computer.FileSystem.FileExists(File6) Then
                MsgBox("Datei 3 nicht gefunden")
            Else
                b3 = True
            End If
        End If
        ' The first active pair fixes the row and column count, the lower-left cell centre and the
        ' cell size used for the result grid.
        If b1 Then
            Grid_GSL = New EsriGrid()
            Grid_GSL.Path = File1
            Grid_GSL.Open()
            Grid_GSL2 = New EsriGrid()
            Grid_GSL2.Path = File2
            Grid_GSL2.Open()
            grid_Nrows = Grid_GSL.NROWS
            grid_Ncols = Grid_GSL.NCOLS
            grid_xll_center = Grid_GSL.XLLCENTER
            grid_yll_center = Grid_GSL.YLLCENTER
            grid_cellsize = Grid_GSL.CELLSIZE
        End If
        If b2 Then
            Grid_NGSL = New EsriGrid()
            Grid_NGSL.Path = File3
            Grid_NGSL.Open()
            Grid_NGSL2 = New EsriGrid()
            Grid_NGSL2.Path = File4
            Grid_NGSL2.Open()
            ' grid_Nrows and grid_Ncols are still 0 when no earlier pair was opened, so this test
            ' tells whether the geometry is already set. Later pairs are compared only by row and
            ' column count, using the first grid of each pair. A mismatch shows a message and
            ' leaves the routine before the result grid is created.
            If grid_Nrows > 0 And grid_Ncols > 0 Then
                If grid_Nrows <> Grid_NGSL.NROWS Or grid_Ncols <> Grid_NGSL.NCOLS Then

                    MsgBox("Dateien sind unterschiedlich!", MsgBoxStyle.Critical)
                    Exit Sub
                End If
            Else
                grid_Nrows = Grid_NGSL.NROWS
                grid_Ncols = Grid_NGSL.NCOLS
                grid_xll_center = Grid_NGSL.XLLCENTER
                grid_yll_center = Grid_NGSL.YLLCENTER
                grid_cellsize = Grid_NGSL.CELLSIZE
            End If

        End If
        If b3 Then
            Grid_LW3 = New EsriGrid()
            Grid_LW3.Path = File5
            Grid_LW3.Open()
            Grid_LW4 = New EsriGrid()
            Grid_LW4.Path = File6
            Grid_LW4.Open()
            If grid_Nrows > 0 And grid_Ncols > 0 Then
                If grid_Nrows <> Grid_LW3.NROWS Or grid_Ncols <> Grid_LW3.NCOLS Then

                    MsgBox("Dateien sind unterschiedlich!", MsgBoxStyle.Critical)
                    Exit Sub
                End If
            Else
                grid_Nrows = Grid_LW3.NROWS
                grid_Ncols = Grid_LW3.NCOLS
                grid_xll_center = Grid_LW3.XLLCENTER
                grid_yll_center = Grid_LW3.YLLCENTER
                grid_cellsize = Grid_LW3.CELLSIZE
            End If

        End If
        ' When no grid input is active, the geometry stays at zero, so the result grid has no rows
        ' or columns and the cell loops below do not run.
        Grid_res = New EsriGrid(grid_Ncols, grid_Nrows, grid_xll_center, grid_yll_center, grid_cellsize, -99, File_res)
        ' With CheckBox1, a scratch grid of the same geometry receives a land-use level for every
        ' cell. It gets an empty path and is only read below, never saved.
        If CheckBox1.Checked Then
            Grid_res2 = New EsriGrid(grid_Ncols, grid_Nrows, grid_xll_center, grid_yll_center, grid_cellsize, -99, "")
            Dim List_of_NutzungL As List(Of String) = LayerV.GetListofLayer(Objektarten.Nutzung, True)
            For i = 0 To grid_Nrows - 1
                For i2 = 0 To grid_Ncols - 1
                    Dim X_proj As Double
                    Dim Y_proj As Double
                    ' The lookup point is the cell's position in projected coordinates as returned
                    ' by CellToProj.
                    Grid_res2.CellToProj(i2, i, X_proj, Y_proj)
                    ' 55 remains when no polygon of the listed layers contains the point.
                    Grid_res2.GridValue(i2, i) = 55
                    ' Layers are searched in list order and shapes in layer order. The first
                    ' containing polygon decides and both loops stop, so overlapping polygons
                    ' resolve to the earlier one. The work grows with the number of cells times
                    ' the number of shapes.
                    For Each item In List_of_NutzungL
                        Dim nfound As Boolean = False
                        Dim mylayer As TatukGIS.NDK.TGIS_LayerVector = Form1.GIS.Get(item)
                        If IsNothing(mylayer) Then

                        Else
                            For Each Shape As TatukGIS.NDK.TGIS_Shape In mylayer.Loop(mylayer.Extent, "", Nothing, True)
                                Dim gispunkt As New TatukGIS.NDK.TGIS_Point(X_proj, Y_proj)
                                If TatukGIS.NDK.TGIS_Utils.GisIsPointInsidePolygon(gispunkt, Shape) Then
                                    ' The shape's "Use" field is turned into a level by
                                    ' ConvertLanduse2.
                                    Grid_res2.GridValue(i2, i) = ConvertLanduse2(Shape.GetField("Use"))
                                    nfound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If nfound Then Exit For
                    Next
                Next
            Next
        End If

        ProgressBar1.Value = 0

        ' Rows use index i and columns use i2, and GridValue takes the column first.
        For i = 0 To grid_Nrows - 1
            ' Progress is reported once per grid row, as the row index over the last row index
            ' times 100.
            ProgressBar1.Value = i / (grid_Nrows - 1) * 100
            For i2 = 0 To grid_Ncols - 1
                If b1 Then
                    ' Same max rule as the text variant: the TextBox1 grid's cell value, raised to
                    ' the TextBox8 grid's value plus 10 wherever that is higher.
                    Dim t1 As Double = Grid_GSL2.GridValue(i2, i)
                    Dim t2 As Double = Grid_GSL.GridValue(i2, i)
                    If t2 - t1 < 10 Then
                        value = t1 + 10
                    Else
                        value = t2
                    End If
                End If
                If b2 Then
                    Dim n1 As Double = Grid_NGSL2.GridValue(i2, i)
                    Dim n2 As Double = Grid_NGSL.GridValue(i2, i)
                    If n2 - n1 < 10 Then
                        value2 = n1 + 10
                    Else
                        value2 = n2
                    End If
                End If
                ' The third contribution is the land-use lookup with CheckBox1. Otherwise it is
                ' the larger of the TextBox5 grid value and the TextBox4 grid value plus 15.
                If b3 Or CheckBox1.Checked Then
                    If CheckBox1.Checked Then
                        value3 = Grid_res2.GridValue(i2, i)
                    Else
                        Dim t2 As Double = Grid_LW4.GridValue(i2, i)
                        Dim t3 As Double = Grid_LW3.GridValue(i2, i)

                        If t3 - t2 < 15 Then
                            value3 = t2 + 15
                        Else
                            value3 = t3
                        End If
                    End If
                End If

                ' value, value2 and value3 are declared outside the loops, so inactive inputs are
                ' reset to -99 for every cell.
                If Not b1 Then
                    value = -99
                End If
                If Not b2 Then
                    value2 = -99
                End If
                If Not b3 And Not CheckBox1.Checked Then
                    value3 = -99
                End If
                Dim s As Double
                ' The energetic sum, the +3 and the rounding follow the text variant step by step,
                ' so a text block and a grid give matching levels for the same inputs.
                s = 10 * Math.Log10(10 ^ (value * 0.1) + 10 ^ (value2 * 0.1) + 10 ^ (value3 * 0.1) + 10 ^ (NumericUpDown3.Value * 0.1))
                s = Math.Round(s, 1)
                If CheckBox2.Checked Then
                    s += 3
                End If
                If Runden_Aktiv.Checked Then
                    If Math.Round(s - Int(s), 1) >= 0.1 Then
                        s = Math.Ceiling(s)
                    Else
                        s = Int(s)
                    End If
                Else
                    s = Math.Round(s, 1)
                End If
                Grid_res.GridValue(i2, i) = s

            Next
        Next
        ' The whole result is written by this call, after every cell has been set.
        Grid_res.Save()
    End Sub

    ''' <summary>
    ''' Day/night text variant started by Button2 for .bnm files. It reads the inputs like
    ''' read_Files but computes two levels per point, one from the offset-4 lists and one from the
    ''' offset-5 lists. The larger goes to the _La_res_Tag_Nacht file and the offset-5 based level
    ''' to the _La_res_Tag file.
    ''' </summary>
    Sub read_Files3()


        Dim FI As FileInfo2
        Dim b1 As Boolean = False
        Dim b2 As Boolean = False
        Dim b3 As Boolean = False
        Dim sr1 As IO.StreamReader
        Dim sr2 As IO.StreamReader
        Dim sr3 As IO.StreamReader
        Dim sw As IO.StreamWriter
        Dim sw2 As IO.StreamWriter
        Dim xml_files As New List(Of XML_Line)
        Dim File1 As String = TextBox1.Text
        Dim File3 As String = TextBox2.Text
        Dim File5 As String = TextBox5.Text
        Dim File_res_NightVal As String
        Dim File_res_night As String
        ' CheckBox3 lowers both value lists of the second input by 5.
        Dim schiene_min5db As Double = 0
        If CheckBox3.Checked Then
            schiene_min5db = -5
        Else
            schiene_min5db = 0
        End If
        ' Both output names are built from the DirectoryName, NameOExtention and Extension of the
        ' TextBox7 path, with the suffix inserted before the extension.
        FI = New FileInfo2(TextBox7.Text)
        File_res_NightVal = FI.DirectoryName & "\" & FI.NameOExtention & "_La_res_Tag_Nacht" & FI.Extension
        File_res_night = FI.DirectoryName & "\" & FI.NameOExtention & "_La_res_Tag" & FI.Extension

        If File1.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File1) Then
                MsgBox("Datei 1 nicht gefunden")
            Else
                b1 = True
            End If
        End If
        If File3.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File3) Then
                MsgBox("Datei 2 nicht gefunden")
            Else
                b2 = True
            End If
        End If
        If File5.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File5) Then
                MsgBox("Datei 3 nicht gefunden")
            Else
                b3 = True
            End If
        End If
        If b1 Then
            sr1 = New IO.StreamReader(File1)
        End If
        If b2 Then
            sr2 = New IO.StreamReader(File3)
        End If
        If b3 Then
            sr3 = New IO.StreamReader(File5)
        End If
        Try
        ' Both writers create or overwrite their files. The Finally block closes them and every
        ' active reader even when a step inside throws.
        sw = New IO.StreamWriter(File_res_NightVal)
        sw2 = New IO.StreamWriter(File_res_night)
        ' The road file, or without it the first active input, decides when reading stops and
        ' gives the lines copied to the output. The other inputs are read one line per road line,
        ' so all files must share the same line layout.
        Do
            Dim row As XML_Line
            If b1 Then row.Line1 = sr1.ReadLine()
            If b2 Then row.Line2 = sr2.ReadLine()
            If b3 Then row.Line3 = sr3.ReadLine()
            If Not b1 Then row.Line1 = If(b2, row.Line2, row.Line3)
            xml_files.Add(row)
            If If(b1, sr1.EndOfStream, If(b2, sr2.EndOfStream, Not b3 OrElse sr3.EndOfStream)) Then
                If b1 Then sr1.Close()
                If b2 Then sr2.Close()
                If b3 Then
                    sr3.Close()
                    Exit Do
                Else
                    Exit Do
                End If
            End If
        Loop
        ProgressBar1.Value = 0
        ' Block detection and the 20-line layout are as in read_Files, but here every block and
        ' every plain line goes to both outputs.
        For line = 0 To xml_files.Count - 1
            ProgressBar1.Value = line / (xml_files.Count - 1) * 100
            Dim found_Col As Boolean = False
            Dim item_Index As Integer
            Dim x_to_use As Integer
            Dim L_Docu As String
            Dim GSL_NGSL1() As Double
            Dim N_GSL1() As Double
            Dim IRW() As Double
            Dim IRW2() As Double
            Dim LW() As Double
            Dim LW2() As Double

            If b1 Then
                If xml_files(line).Line1.Contains("<Col>") Then
                    found_Col = True
                End If
            End If

            If b2 Then
                If xml_files(line).Line2.Contains("<Col>") Then
                    found_Col = True
                End If
            End If
            If b3 Then
                If xml_files(line).Line3.Contains("<Col>") Then
                    found_Col = True
                End If
            End If
            If found_Col Then
                If b1 Then
                    ' Unlike read_Files, there is no max rule here: the offset-4 list of the first
                    ' input is raised by 10, the offset-5 list is used as read, and both are kept
                    ' for the two sums.
                    GSL_NGSL1 = ConvertStr(xml_files(line + 4).Line1)
                    N_GSL1 = ConvertStr(xml_files(line + 5).Line1)
                    For i = 0 To N_GSL1.Length - 1
                        GSL_NGSL1(i) += 10
                    Next
                    x_to_use = N_GSL1.Length
                    item_Index = xml_files(line + 1).Line1.IndexOf("<")
                End If
                If b2 Then
                    ' Second input: the offset-4 list gets +10 plus the CheckBox3 shift, and the
                    ' offset-5 list gets the shift alone. With CheckBox3, a value of 60 therefore
                    ' becomes 65 and 55 respectively.
                    IRW = ConvertStr(xml_files(line + 4).Line2)
                    IRW2 = ConvertStr(xml_files(line + 5).Line2)
                    For i = 0 To IRW2.Length - 1
                        IRW2(i) += schiene_min5db
                        IRW(i) = IRW(i) + 10 + schiene_min5db
                    Next
                    x_to_use = IRW2.Length
                    item_Index = xml_files(line + 1).Line2.IndexOf("<")
                End If
                If b3 Or CheckBox1.Checked Then
                    Dim t1 As Double
                    ' With CheckBox1 both lists of the third contribution hold the same land-use
                    ' level, so that term is equal in both sums.
                    If CheckBox1.Checked Then
                        t1 = 55
                        If b1 Then
                            t1 = ConvertLanduse(xml_files(line + 4).Line1)
                        End If
                        If b2 Then
                            t1 = ConvertLanduse(xml_files(line + 4).Line2)
                        End If
                        LW2 = New Double(x_to_use - 1) {}
                        LW = New Double(x_to_use - 1) {}
                        For i = 0 To x_to_use - 1
                            LW2(i) = t1
                            LW(i) = t1
                        Next

                    Else
                        ' Without CheckBox1 the third input's offset-4 list gets +15 and its
                        ' offset-5 list stays as read.
                        LW = ConvertStr(xml_files(line + 4).Line3)
                        LW2 = ConvertStr(xml_files(line + 5).Line3)
                        x_to_use = LW2.Length
                        item_Index = xml_files(line + 1).Line3.IndexOf("<")
                        For i = 0 To LW2.Length - 1
                            LW(i) = LW(i) + 15
                        Next
                    End If

                End If

                ' Missing inputs fill both of their lists with -99 at the block's point count,
                ' keeping every array the same length.
                If Not b1 Then
                    N_GSL1 = New Double(x_to_use - 1) {}
                    GSL_NGSL1 = New Double(x_to_use - 1) {}
                    For i = 0 To x_to_use - 1
                        N_GSL1(i) = -99
                        GSL_NGSL1(i) = -99
                    Next
                End If
                If Not b2 Then
                    IRW2 = New Double(x_to_use - 1) {}
                    IRW = New Double(x_to_use - 1) {}
                    For i = 0 To x_to_use - 1
                        IRW2(i) = -99
                        IRW(i) = -99
                    Next
                End If
                If Not b3 And Not CheckBox1.Checked Then
                    LW2 = New Double(x_to_use - 1) {}
                    LW = New Double(x_to_use - 1) {}
                    For i = 0 To x_to_use - 1
                        LW2(i) = -99
                        LW(i) = -99
                    Next
                End If

                ' All four arrays share the point count of the block.
                Dim LQ(x_to_use - 1) As Double
                Dim LQ_d(x_to_use - 1) As Double
                Dim LQ_file(x_to_use - 1) As Double
                Dim LQ_n_or_d(x_to_use - 1) As Double
                For i = 0 To x_to_use - 1
                    ' LQ sums the offset-5 lists and LQ_d the raised offset-4 lists, each with the
                    ' NumericUpDown3 base level, and each is rounded to one decimal before they
                    ' are compared.
                    LQ(i) = 10 * Math.Log10(10 ^ (N_GSL1(i) * 0.1) + 10 ^ (IRW2(i) * 0.1) + 10 ^ (LW2(i) * 0.1) + 10 ^ (NumericUpDown3.Value * 0.1))
                    LQ(i) = Math.Round(LQ(i), 1)
                    LQ_d(i) = 10 * Math.Log10(10 ^ (GSL_NGSL1(i) * 0.1) + 10 ^ (IRW(i) * 0.1) + 10 ^ (LW(i) * 0.1) + 10 ^ (NumericUpDown3.Value * 0.1))

                    LQ_d(i) = Math.Round(LQ_d(i), 1)
                    ' LQ_file keeps the higher of the two and LQ_n_or_d records which one it was:
                    ' 1 for LQ, including a tie, and -1 for LQ_d. Example: 61.8 against 62.4 gives
                    ' 62.4 and -1.
                    If LQ(i) >= LQ_d(i) Then
                        LQ_file(i) = LQ(i)
                        LQ_n_or_d(i) = 1
                    Else
                        LQ_file(i) = LQ_d(i)
                        LQ_n_or_d(i) = -1
                    End If
                    ' The +3 is applied to the values after the comparison, so it never changes
                    ' which sum was chosen.
                    If CheckBox2.Checked Then
                        LQ(i) += 3
                        LQ_d(i) += 3
                        LQ_file(i) += 3
                    End If
                    ' Only LQ_file and LQ are rounded here, as those are the two levels written;
                    ' in round-up mode 62.4 becomes 63.
                    If Runden_Aktiv.Checked Then
                        If Math.Round(LQ_file(i) - Int(LQ_file(i)), 1) >= 0.1 Then
                            LQ_file(i) = Math.Ceiling(LQ_file(i))
                        Else
                            LQ_file(i) = Int(LQ_file(i))
                        End If
                        If Math.Round(LQ(i) - Int(LQ(i)), 1) >= 0.1 Then
                            LQ(i) = Math.Ceiling(LQ(i))
                        Else
                            LQ(i) = Int(LQ(i))
                        End If
                    Else
                        LQ_file(i) = Math.Round(LQ_file(i), 1)
                        LQ(i) = Math.Round(LQ(i), 1)
                    End If

                Next
                Dim L_Docu_main_d_n_or_d As String = ""
                Dim L_Docu_main_d_night As String = ""
                L_Docu = ""
                Dim L_Docu_main As String = ""
                ' Both files start each block with the same two copied lines.
                sw.WriteLine(xml_files(line).Line1)
                sw.WriteLine(xml_files(line + 1).Line1)
                sw2.WriteLine(xml_files(line).Line1)
                sw2.WriteLine(xml_files(line + 1).Line1)
                ' Three value lists are built side by side: the maxima for the first file, the
                ' offset-5 levels for the second file, and the 1/-1 markers for both.
                For i2 = 0 To LQ_file.Length - 1
                    L_Docu_main &= LQ_file(i2) & ";"
                    L_Docu_main_d_night &= LQ_n_or_d(i2) & ";"
                    L_Docu_main_d_n_or_d &= LQ(i2) & ";"
                Next
                L_Docu_main = L_Docu_main.TrimEnd(";")
                L_Docu_main_d_night = L_Docu_main_d_night.TrimEnd(";")
                L_Docu_main_d_n_or_d = L_Docu_main_d_n_or_d.TrimEnd(";")

                ' The D, E, N and DE tags of the first file carry the maxima, and those of the
                ' second file carry the offset-5 levels.
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqD_n>"
                L_Docu += L_Docu_main
                L_Docu += "</LeqD_n>"
                sw.WriteLine(L_Docu)
                L_Docu = ""
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqD_n>"
                L_Docu += L_Docu_main_d_n_or_d
                L_Docu += "</LeqD_n>"
                sw2.WriteLine(L_Docu)
                L_Docu = ""

                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqE_n>"
                L_Docu += L_Docu_main
                L_Docu += "</LeqE_n>"
                sw.WriteLine(L_Docu)
                L_Docu = ""
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqE_n>"
                L_Docu += L_Docu_main_d_n_or_d
                L_Docu += "</LeqE_n>"
                sw2.WriteLine(L_Docu)
                L_Docu = ""

                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqN_n>"
                L_Docu += L_Docu_main
                L_Docu += "</LeqN_n>"
                sw.WriteLine(L_Docu)
                L_Docu = ""
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqN_n>"
                L_Docu += L_Docu_main_d_n_or_d
                L_Docu += "</LeqN_n>"
                sw2.WriteLine(L_Docu)
                L_Docu = ""

                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqDE_n>"
                L_Docu += L_Docu_main
                L_Docu += "</LeqDE_n>"
                sw.WriteLine(L_Docu)
                L_Docu = ""
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqDE_n>"
                L_Docu += L_Docu_main_d_n_or_d
                L_Docu += "</LeqDE_n>"
                sw2.WriteLine(L_Docu)
                L_Docu = ""

                ' In both files the DEN tag holds the 1/-1 markers instead of a level, showing per
                ' point which sum gave the maximum.
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqDEN_n>"
                L_Docu += L_Docu_main_d_night
                L_Docu += "</LeqDEN_n>"
                sw.WriteLine(L_Docu)
                L_Docu = ""
                L_Docu = L_Docu.PadLeft(item_Index)
                L_Docu += "<LeqDEN_n>"
                L_Docu += L_Docu_main_d_night
                L_Docu += "</LeqDEN_n>"
                sw2.WriteLine(L_Docu)
                L_Docu = ""

                ' The remaining 13 lines of the block are copied from Line1 into both files.
                sw.WriteLine(xml_files(line + 7).Line1)
                sw.WriteLine(xml_files(line + 8).Line1)
                sw.WriteLine(xml_files(line + 9).Line1)
                sw.WriteLine(xml_files(line + 10).Line1)
                sw.WriteLine(xml_files(line + 11).Line1)
                sw.WriteLine(xml_files(line + 12).Line1)
                sw.WriteLine(xml_files(line + 13).Line1)
                sw.WriteLine(xml_files(line + 14).Line1)
                sw.WriteLine(xml_files(line + 15).Line1)
                sw.WriteLine(xml_files(line + 16).Line1)
                sw.WriteLine(xml_files(line + 17).Line1)
                sw.WriteLine(xml_files(line + 18).Line1)
                sw.WriteLine(xml_files(line + 19).Line1)


                sw2.WriteLine(xml_files(line + 7).Line1)
                sw2.WriteLine(xml_files(line + 8).Line1)
                sw2.WriteLine(xml_files(line + 9).Line1)
                sw2.WriteLine(xml_files(line + 10).Line1)
                sw2.WriteLine(xml_files(line + 11).Line1)
                sw2.WriteLine(xml_files(line + 12).Line1)
                sw2.WriteLine(xml_files(line + 13).Line1)
                sw2.WriteLine(xml_files(line + 14).Line1)
                sw2.WriteLine(xml_files(line + 15).Line1)
                sw2.WriteLine(xml_files(line + 16).Line1)
                sw2.WriteLine(xml_files(line + 17).Line1)
                sw2.WriteLine(xml_files(line + 18).Line1)
                sw2.WriteLine(xml_files(line + 19).Line1)
                ' Advances past the 20-line block, as in read_Files.
                line += 19
            Else
                ' Lines outside blocks go unchanged into both files.
                sw.WriteLine(xml_files(line).Line1)
                sw2.WriteLine(xml_files(line).Line1)
            End If
        Next
        Finally
            If sw IsNot Nothing Then sw.Close()
            If sw2 IsNot Nothing Then sw2.Close()
            If b1 Then sr1.Close()
            If b2 Then sr2.Close()
            If b3 Then sr3.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Day/night grid variant started by Button2 when RadioButton1 is unchecked. For every cell it
    ''' forms one sum from the second grid of each pair, raised by 10 (15 for the third input), and
    ''' another sum from the first grids as read. The larger goes to the _La_res_Tag_Nacht grid and
    ''' the first-grid sum to the _La_res_Tag grid.
    ''' </summary>
    Sub read_Files4()

        'Hier wird bedacht, dass das Raster in Aufenthaltsräumen immer mit einem "Aufrunden ab 0,1" ohne Nacht- oder Tagzuschlag erstellt wird. Die Aufrundungen sollen erst nach der Rasterung (jeweis Tag und Nacht)
        Dim b1 As Boolean = False
        Dim b2 As Boolean = False
        Dim b3 As Boolean = False
        Dim Grid_GSL As Rechenkern.EsriGrid
        Dim Grid_NGSL As Rechenkern.EsriGrid
        Dim Grid_GSL2 As Rechenkern.EsriGrid
        Dim Grid_NGSL2 As Rechenkern.EsriGrid
        Dim Grid_LW3 As Rechenkern.EsriGrid
        Dim Grid_LW4 As Rechenkern.EsriGrid
        Dim Grid_res As Rechenkern.EsriGrid
        Dim Grid_res_N As Rechenkern.EsriGrid
        Dim Grid_res_Dand_N As Rechenkern.EsriGrid
        Dim grid_xll_center As Double
        Dim grid_yll_center As Double
        Dim grid_cellsize As Double
        Dim grid_Ncols, grid_Nrows As Integer
        Dim File1 As String = TextBox1.Text
        Dim File2 As String = TextBox8.Text
        Dim File3 As String = TextBox2.Text
        Dim File4 As String = TextBox6.Text
        Dim File5 As String = TextBox5.Text
        Dim File6 As String = TextBox4.Text
        Dim File_res_night_VAl As String = ""
        Dim File_res_night As String = ""

        Dim FI As FileInfo2

        FI = New FileInfo2(TextBox7.Text)
        ' Output names are built as in read_Files3.
        File_res_night_VAl = FI.DirectoryName & "\" & FI.NameOExtention & "_La_res_Tag_Nacht" & FI.Extension
        File_res_night = FI.DirectoryName & "\" & FI.NameOExtention & "_La_res_Tag" & FI.Extension
        Dim schiene_min5db As Double = 0
        If CheckBox3.Checked Then
            schiene_min5db = -5
        Else
            schiene_min5db = 0
        End If
        If File1.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File1) Or Not My.Computer.FileSystem.FileExists(File2) Then
                MsgBox("Datei 1 nicht gefunden")
            Else
                b1 = True
            End If
        End If
        If File3.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File3) Or Not My.Computer.FileSystem.FileExists(File4) Then
                MsgBox("Datei 2 nicht gefunden")
            Else
                b2 = True
            End If
        End If
        If File5.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(File5) Or Not My.Computer.FileSystem.FileExists(File6) Then
                MsgBox("Datei 3 nicht gefunden")
            Else
                b3 = True
            End If
        End If
        ' Pair activation, geometry take-over and the row and column check work as in read_Files2.
        If b1 Then
            Grid_GSL = New EsriGrid()
            Grid_GSL.Path = File1
            Grid_GSL.Open()
            Grid_GSL2 = New EsriGrid()
            Grid_GSL2.Path = File2
            Grid_GSL2.Open()

            grid_Nrows = Grid_GSL.NROWS
            grid_Ncols = Grid_GSL.NCOLS
            grid_xll_center = Grid_GSL.XLLCENTER
            grid_yll_center = Grid_GSL.YLLCENTER
            grid_cellsize = Grid_GSL.CELLSIZE
        End If
        If b2 Then
            Grid_NGSL = New EsriGrid()
            Grid_NGSL.Path = File3
            Grid_NGSL.Open()
            Grid_NGSL2 = New EsriGrid()
            Grid_NGSL2.Path = File4
            Grid_NGSL2.Open()
            If grid_Nrows > 0 And grid_Ncols > 0 Then
                If grid_Nrows <> Grid_NGSL.NROWS Or grid_Ncols <> Grid_NGSL.NCOLS Then

                    MsgBox("Dateien sind unterschiedlich!", MsgBoxStyle.Critical)
                    Exit Sub
                End If
            Else
                grid_Nrows = Grid_NGSL.NROWS
                grid_Ncols = Grid_NGSL.NCOLS
                grid_xll_center = Grid_NGSL.XLLCENTER
                grid_yll_center = Grid_NGSL.YLLCENTER
                grid_cellsize = Grid_NGSL.CELLSIZE
            End If

        End If
        If b3 Then
            Grid_LW3 = New EsriGrid()
            Grid_LW3.Path = File5
            Grid_LW3.Open()
            Grid_LW4 = New EsriGrid()
            Grid_LW4.Path = File6
            Grid_LW4.Open()
            If grid_Nrows > 0 And grid_Ncols > 0 Then
                If grid_Nrows <> Grid_LW3.NROWS Or grid_Ncols <> Grid_LW3.NCOLS Then

                    MsgBox("Dateien sind unterschiedlich!", MsgBoxStyle.Critical)
                    Exit Sub
                End If
            Else
                grid_Nrows = Grid_LW3.NROWS
                grid_Ncols = Grid_LW3.NCOLS
                grid_xll_center = Grid_LW3.XLLCENTER
                grid_yll_center = Grid_LW3.YLLCENTER
                grid_cellsize = Grid_LW3.CELLSIZE
            End If

        End If
        ' Both result grids share the collected geometry: Grid_res goes to the _La_res_Tag_Nacht
        ' file and Grid_res_N to the _La_res_Tag file.
        Grid_res = New EsriGrid(grid_Ncols, grid_Nrows, grid_xll_center, grid_yll_center, grid_cellsize, -99, File_res_night_VAl)
        Grid_res_N = New EsriGrid(grid_Ncols, grid_Nrows, grid_xll_center, grid_yll_center, grid_cellsize, -99, File_res_night)

        ' The land-use lookup grid is filled as in read_Files2.
        If CheckBox1.Checked Then
            Grid_res_Dand_N = New EsriGrid(grid_Ncols, grid_Nrows, grid_xll_center, grid_yll_center, grid_cellsize, -99, "")
            Dim List_of_NutzungL As List(Of String) = LayerV.GetListofLayer(Objektarten.Nutzung, True)
            For i = 0 To grid_Nrows - 1
                For i2 = 0 To grid_Ncols - 1
                    Dim X_proj As Double
                    Dim Y_proj As Double
                    Grid_res_Dand_N.CellToProj(i2, i, X_proj, Y_proj)
                    Grid_res_Dand_N.GridValue(i2, i) = 55
                    For Each item In List_of_NutzungL
                        Dim nfound As Boolean = False
                        Dim mylayer As TatukGIS.NDK.TGIS_LayerVector = Form1.GIS.Get(item)
                        If IsNothing(mylayer) Then

                        Else
                            For Each Shape As TatukGIS.NDK.TGIS_Shape In mylayer.Loop(mylayer.Extent, "", Nothing, True)
                                Dim gispunkt As New TatukGIS.NDK.TGIS_Point(X_proj, Y_proj)
                                If TatukGIS.NDK.TGIS_Utils.GisIsPointInsidePolygon(gispunkt, Shape) Then
                                    Grid_res_Dand_N.GridValue(i2, i) = ConvertLanduse2(Shape.GetField("Use"))
                                    nfound = True
                                    Exit For
                                End If
                            Next
                        End If
                        If nfound Then Exit For
                    Next
                Next
            Next
        End If

        ProgressBar1.Value = 0
        For i = 0 To grid_Nrows - 1
            ProgressBar1.Value = i / (grid_Nrows - 1) * 100

            For i2 = 0 To grid_Ncols - 1
                Dim l_GSL_n As Double
                Dim l_GSL_d As Double
                Dim l_NGSL_n As Double
                Dim l_NGSL_d As Double
                Dim l_LW_n As Double
                Dim l_LW_d As Double

                ' l_roh carries the NumericUpDown3 base level into both sums. It drops to -99 for
                ' any cell where an active input's first grid, or the land-use value, is -99, so
                ' such a cell gets no base level.
                Dim l_roh As Double
                Dim l_res_t As Double
                Dim l_res_n As Double
                'Für jede Spalte Bewertung durchführen
                l_roh = NumericUpDown3.Value

                If b1 Then
                    ' First input: the TextBox8 grid raised by 10 feeds the first sum, and the
                    ' TextBox1 grid as read feeds the second.
                    l_GSL_n = Grid_GSL2.GridValue(i2, i) + 10
                    l_GSL_d = Grid_GSL.GridValue(i2, i)
                    ' Example: with the first input active and its TextBox1 cell at -99, l_roh
                    ' becomes -99 and neither sum of that cell includes the base level.
                    If l_GSL_d = -99 Then l_roh = -99
                End If
                If b2 Then
                    ' Second input: the CheckBox3 shift goes onto both grids. The -99 test reads
                    ' the unshifted value, because a -5 shift would turn -99 into -104.
                    l_NGSL_n = Grid_NGSL2.GridValue(i2, i) + 10 + schiene_min5db
                    l_NGSL_d = Grid_NGSL.GridValue(i2, i) + schiene_min5db
                    If Grid_NGSL.GridValue(i2, i) = -99 Then l_roh = -99
                End If
                ' With CheckBox1 the land-use level feeds the second sum. Otherwise the TextBox4
                ' grid plus 15 feeds the first sum and the TextBox5 grid feeds the second.
                If b3 Or CheckBox1.Checked Then
                    If CheckBox1.Checked Then
                        l_LW_d = Grid_res_Dand_N.GridValue(i2, i)
                    Else
                        l_LW_n = Grid_LW4.GridValue(i2, i) + 15
                        l_LW_d = Grid_LW3.GridValue(i2, i)
                    End If
                    If l_LW_d = -99 Then l_roh = -99
                End If
                ' Setting both values of an inactive input to -99 keeps its terms near zero in
                ' either sum.
                If Not b1 Then
                    l_GSL_n = -99
                    l_GSL_d = -99
                End If
                If Not b2 Then
                    l_NGSL_n = -99
                    l_NGSL_d = -99
                End If
                If Not b3 And Not CheckBox1.Checked Then
                    l_LW_n = -99
                    l_LW_d = -99
                End If

                'SchzB (n)
                l_res_n = 10 * Math.Log10(10 ^ (l_GSL_n * 0.1) + 10 ^ (l_NGSL_n * 0.1) + 10 ^ (l_LW_n * 0.1) + 10 ^ (l_roh * 0.1))
                ' Example with only the first input active, a TextBox8 cell of 50, a TextBox1 cell
                ' of 62 and a base level of 30: the first sum is 10·log10(10^6 + 10^3 + two terms
                ' of about 1e-10) = 60.0, and the second is 10·log10(10^6.2 + 10^3) = 62.0.
                l_res_n = Math.Round(l_res_n, 1)
                'SchzB (d)
                l_res_t = 10 * Math.Log10(10 ^ (l_GSL_d * 0.1) + 10 ^ (l_NGSL_d * 0.1) + 10 ^ (l_LW_d * 0.1) + 10 ^ (l_roh * 0.1))
                l_res_t = Math.Round(l_res_t, 1)

                'höherer roher Schallemissionspegel aus l_res_n und l_res_t ermitteln
                Dim l_res As Double
                ' A tie keeps the second sum; in the example above the result is 62.0.
                If (l_res_t >= l_res_n) Then
                    l_res = l_res_t
                Else
                    l_res = l_res_n
                End If

                ' The +3 goes onto the maximum and onto the second sum, both already rounded to
                ' one decimal, after the comparison.
                If CheckBox2.Checked Then
                    'Addition von 3 dB auf den Summenpegel (gemäß DIN 4109 4.4.5.7)
                    l_res += 3
                    l_res_t += 3
                End If
                ' Both grid values use the same round-up rule as the text routines: 62.3 becomes
                ' 63 and 62.0 stays 62. Without it they stay on one decimal.
                If Runden_Aktiv.Checked Then
                    If Math.Round(l_res - Int(l_res), 1) >= 0.1 Then
                        l_res = Math.Ceiling(l_res)
                    Else

                        l_res = Int(l_res)

                    End If
                Else
                    l_res = Math.Round(l_res, 1)
                End If
                If Runden_Aktiv.Checked Then
                    If Math.Round(l_res_t - Int(l_res_t), 1) >= 0.1 Then
                        l_res_t = Math.Ceiling(l_res_t)
                    Else

                        l_res_t = Int(l_res_t)

                    End If
                Else
                    l_res_t = Math.Round(l_res_t, 1)
                End If

                ' Results at or below -60 are stored as -99. For example, a cell whose four terms
                ' are all -99 sums to about -93.0.
                If l_res > -60 Then
                    Grid_res.GridValue(i2, i) = l_res
                Else
                    Grid_res.GridValue(i2, i) = -99
                End If


                If l_res_t > -60 Then
                    Grid_res_N.GridValue(i2, i) = l_res_t
                Else
                    Grid_res_N.GridValue(i2, i) = -99
                End If
            Next
        Next
        ' Both grids are written only here, after every cell has been set.
        Grid_res.Save()
        Grid_res_N.Save()
    End Sub

    ''' <summary>
    ''' Parses the semicolon-separated numbers between the first "&gt;" and the last "&lt;" of a
    ''' line. Mid is 1-based: for "&lt;A&gt;1;2&lt;/A&gt;" the first "&gt;" is at index 2 and the
    ''' last "&lt;" at index 6, so Mid starts at position 4 for 3 characters and returns "1;2",
    ''' giving {1, 2}.
    ''' </summary>
    Public Function ConvertStr(ByVal _line As String) As Double()
        Dim form_defination As String
        Dim form_defination_e As String
        Dim xyz As String
        'Zeile aufteilen
        form_defination = Mid(_line, 1, _line.IndexOf(">") + 1)
        form_defination_e = Mid(_line, _line.LastIndexOf("<") + 1)
        xyz = Mid(_line, _line.IndexOf(">") + 2, _line.LastIndexOf("<") - _line.IndexOf(">") - 1)
        ' Each part goes through DoubleConverter, so an empty or unparsable part becomes 0 rather
        ' than raising an error.
        Return Array.ConvertAll(Of String, Double)(xyz.Split(";"), New Converter(Of String, Double)(AddressOf DoubleConverter))

    End Function
    ''' <summary>
    ''' Maps the text between the first "&gt;" and the last "&lt;" through the same code table as
    ''' ConvertLanduse2, and reads the landuse value from the passed line.
    ''' </summary>
    Public Function ConvertLanduse(ByVal _line As String) As Double
        ' An empty element is answered before the split, which would otherwise compute a negative
        ' length for Mid because its only ">" comes after its last "<".
        If _line.Contains("<LandUse />") Then


            Return 55
        End If
        Dim form_defination As String
        Dim form_defination_e As String
        Dim xyz As String
        'Zeile aufteilen
        form_defination = Mid(_line, 1, _line.IndexOf(">") + 1)
        form_defination_e = Mid(_line, _line.LastIndexOf("<") + 1)
        xyz = Mid(_line, _line.IndexOf(">") + 2, _line.LastIndexOf("<") - _line.IndexOf(">") - 1)


        ' Matching is on the whole extracted text, so a code with surrounding spaces or any
        ' unlisted code falls through to 55.
        Select Case xyz
            Case "WR"
                Return 50
            Case "WA", "WS"
                Return 55
            Case "GI"
                Return 70
            Case "GE"
                Return 65
            Case "MI", "MD", "MK"
                Return 60
            Case "MU"
                Return 63
            Case Else
                Return 55
        End Select

    End Function
    ''' <summary>
    ''' Same table as ConvertLanduse, but for a raw "Use" field value of a polygon; an empty value
    ''' gives 55 as well.
    ''' </summary>
    Public Function ConvertLanduse2(ByVal _Use As String) As Double
        If _Use = "" Then


            Return 55
        End If

        Select Case _Use
            Case "WR"
                Return 50
            Case "WA", "WS"
                Return 55
            Case "GI"
                Return 70
            Case "GE"
                Return 65
            Case "MI", "MD", "MK"
                Return 60
            Case "MU"
                Return 63
            Case Else
                Return 55
        End Select

    End Function

    ''' <summary>
    ''' Reads three text inputs in step, driven by the first one. Lines tagged LeqN_n or LeqDE_n are
    ''' parsed and counted, and every line except those where the first two inputs carry the same
    ''' one of these tags is copied from the first input into the TextBox7 file.
    ''' </summary>
    Private Sub BtnCalc_Click(sender As System.Object, e As System.EventArgs)
        Dim fine1 As String = TextBox1.Text
        Dim fine2 As String = TextBox2.Text
        Dim fine3 As String = TextBox5.Text
        Dim std_input As Boolean = False
        Dim tf_input As Boolean = False
        Dim nf_input As Boolean = False
        Dim OutPutfile As String = TextBox7.Text
        If fine1.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(fine1) Then
                MsgBox("Datei 1 nicht gefunden")
            Else
                std_input = True
            End If
        End If
        If fine2.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(fine2) Then
                MsgBox("Datei 2 nicht gefunden")
            Else
                tf_input = True
            End If
        End If
        If fine3.Length > 0 Then
            If Not My.Computer.FileSystem.FileExists(fine3) Then
                MsgBox("Datei 3 nicht gefunden")
            Else
                nf_input = True
            End If
        End If
        Dim file1 As New IO.StreamReader(fine1)
        Dim file2 As New IO.StreamReader(fine2)
        Dim file3 As New IO.StreamReader(fine3)

        Dim output As New IO.StreamWriter(OutPutfile)
        Dim count_l1 As Integer = 0
        Dim count_l2 As Integer = 0
        Dim count_l3 As Integer = 0
        ' The loop ends when the first input reaches end of stream.
        Do
            Dim text1 As String
            Dim text2 As String
            Dim text3 As String
            If std_input Then
                text1 = file1.ReadLine()
                If text1.Contains("<LeqN_n>") Then
                    Dim form_defination As String
                    Dim form_defination_e As String
                    Dim xyz1 As String
                    'Zeile aufteilen
                    form_defination = Mid(text1, 1, text1.IndexOf(">") + 1)
                    form_defination_e = Mid(text1, text1.LastIndexOf("<") + 1)
                    xyz1 = Mid(text1, text1.IndexOf(">") + 2, text1.LastIndexOf("<") - text1.IndexOf(">") - 1)
                    Dim input As Double() = Array.ConvertAll(Of String, Double)(xyz1.Split(";"), New Converter(Of String, Double)(AddressOf DoubleConverter))

                    count_l1 += 1
                End If
                If text1.Contains("<LeqDE_n>") Then
                    Dim form_defination As String
                    Dim form_defination_e As String
                    Dim xyz1 As String
                    'Zeile aufteilen
                    form_defination = Mid(text1, 1, text1.IndexOf(">") + 1)
                    form_defination_e = Mid(text1, text1.LastIndexOf("<") + 1)
                    xyz1 = Mid(text1, text1.IndexOf(">") + 2, text1.LastIndexOf("<") - text1.IndexOf(">") - 1)
                    Dim input As Double() = Array.ConvertAll(Of String, Double)(xyz1.Split(";"), New Converter(Of String, Double)(AddressOf DoubleConverter))

                    count_l1 += 1
                End If

            End If
            If tf_input Then
                text2 = file2.ReadLine()
            End If
            If nf_input Then
                text3 = file3.ReadLine()
            End If
            ' And binds tighter than Or, so the test reads: both lines carry LeqN_n, or both lines
            ' carry LeqDE_n.
            If text1.Contains("<LeqN_n>") And text2.Contains("<LeqN_n>") Or text1.Contains("<LeqDE_n>") And text2.Contains("<LeqDE_n>") Then
                Dim form_defination As String
                Dim form_defination_e As String
                Dim xyz1 As String
                'Zeile aufteilen
                form_defination = Mid(text1, 1, text1.IndexOf(">") + 1)
                form_defination_e = Mid(text1, text1.LastIndexOf("<") + 1)
                xyz1 = Mid(text1, text1.IndexOf(">") + 2, text1.LastIndexOf("<") - text1.IndexOf(">") - 1)

                Dim xyz2 As String
                xyz2 = Mid(text2, text2.IndexOf(">") + 2, text2.LastIndexOf("<") - text2.IndexOf(">") - 1)

                Dim input As Double() = Array.ConvertAll(Of String, Double)(xyz1.Split(";"), New Converter(Of String, Double)(AddressOf DoubleConverter))
                Dim input2 As Double() = Array.ConvertAll(Of String, Double)(xyz2.Split(";"), New Converter(Of String, Double)(AddressOf DoubleConverter))
            Else
                If Mid(text1, 1, text1.IndexOf(">")) = Mid(text2, 1, text2.IndexOf(">")) Then

                End If
                output.WriteLine(text1)
            End If

            If file1.EndOfStream Then
                file1.Close()
                file2.Close()
                output.Close()
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' Adds a fixed level energetically to every LeqN_n and LeqDE_n value of the TextBox1 file and
    ''' writes the result to the TextBox7 file. NumericUpDown2 supplies the level for LeqN_n lines
    ''' and NumericUpDown1 for LeqDE_n lines, and all other lines are copied as they are.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim fine1 As String = TextBox1.Text
        Dim fine2 As String = TextBox2.Text

        Dim OutPutfile As String = TextBox7.Text
        If Not My.Computer.FileSystem.FileExists(fine1) Then
            MsgBox("Datei 1 nicht gefunden")
            Exit Sub
        End If
        Dim file1 As New IO.StreamReader(fine1)
        Dim output As New IO.StreamWriter(OutPutfile)
        Try
        Do
            Dim text1 As String = file1.ReadLine()
            ' A rebuilt line holds only the indentation, the tag and the new values, so anything
            ' else on the original line is dropped.
            If text1.Contains("<LeqN_n>") Or text1.Contains("<LeqDE_n>") Then
                Dim form_defination_index As Integer
                ' The index of the first "<" is the line's indentation, reused as left padding so
                ' the rewritten line keeps its column.
                form_defination_index = text1.IndexOf("<")

                Dim form_defination As String
                Dim form_defination_e As String
                Dim xyz1 As String
                'Zeile aufteilen
                form_defination = Mid(text1, 1, text1.IndexOf(">") + 1)
                form_defination_e = Mid(text1, text1.LastIndexOf("<") + 1)
                xyz1 = Mid(text1, text1.IndexOf(">") + 2, text1.LastIndexOf("<") - text1.IndexOf(">") - 1)
                Dim input As Double() = Array.ConvertAll(Of String, Double)(xyz1.Split(";"), New Converter(Of String, Double)(AddressOf DoubleConverter))
                Dim ergebnis As String = ""
                If text1.Contains("<LeqN_n>") Then
                    ergebnis = ergebnis.PadLeft(form_defination_index)
                    ergebnis &= "<LeqN_n>"
                    For i = 0 To input.Length - 1
                        ' Example: a value of 58.0 with 58 from NumericUpDown2 gives
                        ' 10·log10(2·10^5.8) ≈ 61.01, rounded to 61.0.
                        input(i) = Math.Round(10 * Math.Log10(10 ^ (0.1 * input(i)) + 10 ^ (0.1 * Val(NumericUpDown2.Value))), 1)
                        ergebnis &= input(i) & ";"
                    Next
                    ergebnis = ergebnis.TrimEnd(";")

                    ergebnis &= "</LeqN_n>"
                End If
                If text1.Contains("<LeqDE_n>") Then

                    ergebnis = ergebnis.PadLeft(form_defination_index)
                    ergebnis &= "<LeqDE_n>"
                    For i = 0 To input.Length - 1
                        ' LeqDE_n values are raised the same way, using the level from
                        ' NumericUpDown1.
                        input(i) = Math.Round(10 * Math.Log10(10 ^ (0.1 * input(i)) + 10 ^ (0.1 * Val(NumericUpDown1.Value))), 1)
                        ergebnis &= input(i) & ";"
                    Next
                    ergebnis = ergebnis.TrimEnd(";")

                    ergebnis &= "</LeqDE_n>"


                End If
                output.WriteLine(ergebnis)
            Else
                output.WriteLine(text1)
            End If

            ' The end test follows the write, so the last line is written before the loop stops.
            If file1.EndOfStream Then
                file1.Close()
                output.Close()
                Exit Do
            End If
        Loop
        Finally
            file1.Close()
            output.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Parses with Double.TryParse under the current culture, so the decimal separator in the files
    ''' must match the machine's settings; text that fails to parse yields 0.
    ''' </summary>
    Private Function DoubleConverter(ByVal text As String) As Double
        Dim result As Double = 0
        Double.TryParse(text, result)
        Return result
    End Function

    ''' <summary>
    ''' Opens a file dialog and writes the chosen path into the passed control, which is taken
    ''' untyped and set late-bound through its text property. A cancelled dialog leaves the text as
    ''' it was.
    ''' </summary>
    Public Sub SetTextboxPath(ByVal TextBoox)
        Dim Dialog1 As New OpenFileDialog()


        ' The results folder is offered as the start folder only when a project name is set.
        If Not IsNothing(ProjSetup.General.ProjectName) Then
            Dialog1.InitialDirectory = ProjSetup.General.PathToResultsFolder
        End If
        ' RadioButton1 selects .bnm files and otherwise .grd files, matching the routine that
        ' Button2 will run.
        If RadioButton1.Checked Then
            Dialog1.Filter = "Gebäudelärmkarte (.bnm)|*.bnm"
        Else
            Dialog1.Filter = "Lärmkarte (.grd)|*.grd"
        End If


        Dialog1.FilterIndex = 1

        If Dialog1.ShowDialog() = DialogResult.OK Then
            TextBoox.text = Dialog1.FileName
        End If
    End Sub
    ''' <summary>
    ''' Save-dialog counterpart for the output path, with the same start folder and extension
    ''' choice.
    ''' </summary>
    Public Sub SetTextboxPath_save_dialog(ByVal TextBoox)
        Dim Dialog1 As New SaveFileDialog()
        If Not IsNothing(ProjSetup.General.ProjectName) Then
            Dialog1.InitialDirectory = ProjSetup.General.PathToResultsFolder
        End If
        If RadioButton1.Checked Then
            Dialog1.Filter = "(.bnm)|*.bnm"
        Else
            Dialog1.Filter = "(.grd)|*.grd"
        End If


        Dialog1.FilterIndex = 1

        If Dialog1.ShowDialog() = DialogResult.OK Then
            TextBoox.text = Dialog1.FileName
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking any path box opens the dialog for that same box.
    ''' </summary>
    Private Sub TextBox1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDoubleClick

        SetTextboxPath(sender)
    End Sub

    Private Sub TextBox2_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox2.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub

    Private Sub TextBox5_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox5.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub
    ''' <summary>
    ''' RadioButton1 selects the text routine read_Files3, otherwise the grid routine read_Files4.
    ''' Both run inside this click handler, so the form stays busy until they return.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        If RadioButton1.Checked Then
            read_Files3()
        Else
            read_Files4()
        End If

    End Sub

    ''' <summary>
    ''' Fills TextBox3 with fixed notes for the user when the form loads.
    ''' </summary>
    Private Sub BNM_Operations_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        TextBox3.Text = "Hinweise:" & vbNewLine
        TextBox3.Text &= "Bei der Berechnung der einzelnen Dateien dürfen keine Zuschläge vergeben werden." & vbNewLine
        TextBox3.Text &= "Die einzelnen Berechnungdateien müssen mit gleichen Einstellungen berechnet worden sein." & vbNewLine
        TextBox3.Text &= "Seit dem 29.09.2017 erfolgt die Überlagerung mehrerer Schallimmissionen getrennt für Tag und Nacht" & vbNewLine
        TextBox3.Text &= "Der resultierende Außenlärmpegel (Tag oder Nacht) wird für jeden Berechnungspunkt separat berechnet." & vbNewLine
        TextBox3.Text &= "Es werden zwei entsprechend gekennzeichnete Ergebnisdateien geschrieben (_La_res_Tag_Nacht, _La_res_Tag)" & vbNewLine
    End Sub

    Private Sub TextBox7_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox7.MouseDoubleClick
        SetTextboxPath_save_dialog(sender)
    End Sub

    Private Sub TextBox1_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    ''' <summary>
    ''' The second file of each pair (TextBox8, TextBox6, TextBox4) is read only by the grid
    ''' routines, so these boxes and their labels are disabled in text mode.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton1.CheckedChanged
        TextBox8.Enabled = False
        TextBox6.Enabled = False
        TextBox4.Enabled = False
        Label3.Enabled = False
        Label4.Enabled = False
        Label9.Enabled = False
    End Sub

    ''' <summary>
    ''' Grid mode turns the pair boxes and their labels back on.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles RadioButton2.CheckedChanged
        TextBox8.Enabled = True
        TextBox6.Enabled = True
        TextBox4.Enabled = True
        Label3.Enabled = True
        Label4.Enabled = True
        Label9.Enabled = True
    End Sub

    Private Sub TextBox8_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox8.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub

    Private Sub TextBox6_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox6.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub

    Private Sub TextBox4_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles TextBox4.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub

    Private Sub TextBox7_TextChanged(sender As System.Object, e As System.EventArgs) Handles TextBox7.TextChanged

    End Sub
End Class
