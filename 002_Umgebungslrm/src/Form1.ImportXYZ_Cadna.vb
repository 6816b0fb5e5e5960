' Imports XYZ elevation files and semicolon- or tab-separated source tables into new map layers.
' Each import picks a file with an OpenFileDialog, creates a layer through CreateNewLayer and
' fetches it from GIS by the same name. It then reads the file line by line, splits each line into
' fields, turns the fields into shapes with attribute values, and recalculates the layer extent at
' the end. The XYZ menu handler also offers clipping to a saved view and four thinning modes, some
' of which write a grid or a thinned point file to disk and read that instead. test and
' test_matrix scan a grid in square blocks, split blocks whose height range is large, and collect
' one or two representative 3D points per block.
Imports Rechenkern
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Eventhandler"
    
#Region "Import"

    ''' <summary>
    ''' Runs the whole XYZ import as one sequence: source file, Combo_Select options, target layer
    ''' name, then the mode chosen by the first checked radio button. Mode 1 builds a grid file and
    ''' turns each cell that is not NODATA into a point, then returns early. Modes 2 to 4 write a
    ''' thinned XYZ file and pass it to the shared line reader below. If no radio button is checked,
    ''' the original file goes straight to that reader. Cancelling any dialog returns before a layer
    ''' is created.
    ''' </summary>
    Private Sub XYZToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XYZToolStripMenuItem.Click
        ' The cursor is saved before WaitCursor is set so the normal end, the mode 1 early return
        ' and the Catch can all put it back.
        Dim aktcursor As Cursor = GIS.Cursor
        Try
            Dim DataStr As String

            ' Split uses RemoveEmptyEntries, so a run of separators counts as one. "100.5
            ' 200.0;30" yields three fields even with two spaces.
            Dim seperators() As Char = {","c, " "c, ";"c, ControlChars.Tab}

            Dim filedialog2 As New OpenFileDialog
            filedialog2.InitialDirectory = "."
            filedialog2.Filter = "*.xyz|*.xyz|*.txt|*.txt|All files (*.*)|*.*"
            filedialog2.FilterIndex = 1
            filedialog2.RestoreDirectory = True
            Dim xyzdatei As FileInfo2

            If filedialog2.ShowDialog() = Windows.Forms.DialogResult.OK Then
                xyzdatei = New FileInfo2(filedialog2.FileName)
            Else
                Exit Sub
            End If

            If Sprache = Sprachen.english Then
                ' Combo_Select is a shared dialog set up for this import. ComboBox1 holds the view
                ' names, CheckBox1 sets inv_ys, NumericUpDown1 gives the mode 1 threshold and
                ' RadioButton1 to 4 pick the mode.
                Combo_Select.Init("Limit import to view-extent?")
            Else
                Combo_Select.Init("Import auf View begrenzen?")
            End If
            Combo_Select.CheckBox1.Visible = True
            Combo_Select.CheckBox2.Visible = True
            Combo_Select.NumericUpDown1.Visible = True
            Combo_Select.Text = "Import XYZ"
            If (Combo_Select.ShowDialog()) = DialogResult.OK Then
                Dim inv_ys As Boolean
                ' inv_ys goes to the grid builders. In the line reader it also cuts the first two
                ' characters off x when x has its "." at index 8. For example "32512345.67"
                ' becomes "512345.67".
                inv_ys = Combo_Select.CheckBox1.Checked

                Dim import_on_view As Boolean = False
                ' importextent stays at its default value unless a known view is chosen. The line
                ' reader uses it only when import_on_view is set, but mode 1 receives both of them
                ' either way.
                Dim importextent As TatukGIS.NDK.TGIS_Extent
                ' Clipping turns on only when the selected text is a key in ProjSetup.ViewList. An
                ' empty list, no selection or an unknown name imports the whole file.
                If Combo_Select.ComboBox1.Items.Count > 0 Then
                    Dim viewstr As String = ""
                    If Not IsNothing(Combo_Select.ComboBox1.SelectedItem) Then
                        viewstr = Combo_Select.ComboBox1.SelectedItem.ToString
                        If ProjSetup.ViewList.ContainsKey(viewstr) Then
                            import_on_view = True
                            importextent.XMin = ProjSetup.ViewList.Item(viewstr).Extent.XMin
                            importextent.XMax = ProjSetup.ViewList.Item(viewstr).Extent.XMax
                            importextent.YMin = ProjSetup.ViewList.Item(viewstr).Extent.YMin
                            importextent.YMax = ProjSetup.ViewList.Item(viewstr).Extent.YMax
                        End If
                    End If
                End If

                Dim savedialog As New SaveFileDialog
                Dim shppath = ProjSetup.General.PathToShpFolder & "\" & xyzdatei.NameOExtention & ".shp"
                ' The default layer name is the XYZ file name without extension. A confirmed save
                ' dialog replaces it with the chosen shapefile's name.
                Dim newlayername = xyzdatei.NameOExtention
                savedialog.DefaultExt = ".shp"
                savedialog.InitialDirectory = ProjSetup.General.PathToShpFolder
                savedialog.FileName = xyzdatei.NameOExtention & ".shp"
                savedialog.Filter = "*.shp|*.shp"
                If savedialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' Only the base name of the chosen path is used, as newlayername. The path
                    ' itself is not passed on.
                    Dim shpfile As New FileInfo2(savedialog.FileName)
                    newlayername = shpfile.NameOExtention

                Else
                    Exit Sub
                End If
                savedialog.Dispose()

                'Progressbar auf 0 setzen
                ToolStripProgressBar1.Value = 0

                'Layer erstellen
                CreateNewLayer(newlayername, TatukGIS.NDK.TGIS_ShapeType.MultiPoint, Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg)

                ' GIS.Get finds the layer by the name just given to CreateNewLayer, so both calls
                ' must use the same string.
                Dim newLayerPtr As TatukGIS.NDK.TGIS_LayerSHP = GIS.Get(newlayername)

                'Datendatei öffnen und einlesen
                Dim myShape As TatukGIS.NDK.TGIS_Shape
                Dim zwert As String = ""
                ' The wait cursor is set only after all dialogs are closed, so the user sees the
                ' normal cursor while choosing options.
                GIS.Cursor = Cursors.WaitCursor

                Dim fullpathfilename = xyzdatei.FullName

                ' Select Case True runs the first case whose Checked value is True, in the order
                ' RadioButton1 to 4.
                Select Case True
                    Case Combo_Select.RadioButton1.Checked

                        ' DoEvents on both sides of Notify lets the status message paint before
                        ' the grid build blocks the UI thread.
                        System.Windows.Forms.Application.DoEvents()
                        Notify("Import vorbereiten")
                        System.Windows.Forms.Application.DoEvents()
                        ' The Decimal value from the up-down control is turned into a Double for
                        ' CreateGrid_from_xyz.
                        Dim threashold_value = Convert.ToDouble(Combo_Select.NumericUpDown1.Value)
                        CreateTerrain.CreateGrid_from_xyz(xyzdatei.FullName, inv_ys, importextent, import_on_view, threashold_value)

                        Notify("Höhenpunkte wurden vereinfacht")
                        ' This path must match where CreateGrid_from_xyz writes its grid. If no
                        ' file is there, no points are added, but the extent is still recalculated
                        ' and the view still zooms to the layer.
                        Dim grid_path As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\importgrid.grd"
                        If System.IO.File.Exists(grid_path) Then
                            Dim import_grid As New EsriGrid
                            import_grid.Path = grid_path
                            import_grid.Open()

                            Dim pr As Double = 0

                            ' Progress advances once per column. With NCOLS = 200 the bar reads 25
                            ' at m = 50 and never reaches 100 inside the loop.
                            For m As Integer = 0 To import_grid.NCOLS - 1
                                'Progress berechnung
                                pr = (CDbl(m) / CDbl(import_grid.NCOLS)) * 100
                                If ToolStripProgressBar1.Value <= 100 Then
                                    ToolStripProgressBar1.Value = pr
                                End If
                                For n As Integer = 0 To import_grid.NROWS - 1

                                    'Alle Punkte des gitters durchlaufen
                                    If import_grid.GridValue(m, n) <> import_grid.NODATA_VALUE Then
                                        myShape = newLayerPtr.CreateShape(TatukGIS.NDK.TGIS_ShapeType.MultiPoint, TatukGIS.NDK.TGIS_DimensionType.XY)
                                        ' Each shape edit sits between Lock(Extent) and Unlock.
                                        ' The layer extent is recalculated once, after the loop.
                                        myShape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)

                                        myShape.AddPart()

                                        zwert = Val(import_grid.GridValue(m, n))
                                        Dim x As Double
                                        Dim y As Double
                                        ' CellToProj returns the projected x and y of column m and
                                        ' row n through its ByRef arguments.
                                        import_grid.CellToProj(m, n, x, y)

                                        ' The height is stored twice: as the point's Z, with the
                                        ' measure set to 0, and in the Z_Abs attribute field.
                                        myShape.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(x, y, zwert, 0))
                                        myShape.SetField("Z_Abs", zwert)


                                        myShape.Unlock()
                                    End If
                                Next
                            Next


                        End If

                        newLayerPtr.RecalcExtent()
                        ZoomToLayer(newLayerPtr.Name)
                        ToolStripProgressBar1.Value = 100
                        GIS.Cursor = aktcursor
                        ' Mode 1 leaves here, so it skips the shared line reader. In this handler
                        ' it is the only mode that zooms to the new layer.
                        Exit Sub

                    Case Combo_Select.RadioButton2.Checked
                        ' Modes 2 to 4 differ only in the last argument of Simplify_Grid_to_XYZ
                        ' (1, 2 or 3). All of them write simplifyed.grd and simplifyed_points.xyz
                        ' into the results folder.
                        Dim newgriddata As EsriGrid = EsriGrid.ImportXYZ(xyzdatei.FullName, ProjSetup.General.PathToResultsFolder & "\simplifyed.grd", inv_ys)
                        EsriGrid.Simplify_Grid_to_XYZ(newgriddata, ProjSetup.General.PathToResultsFolder & "\simplifyed_points.xyz", 1)
                        ' Pointing the reader at the thinned file means the positive-value filter
                        ' and view clipping below apply to the thinned points.
                        fullpathfilename = ProjSetup.General.PathToResultsFolder & "\simplifyed_points.xyz"

                    Case Combo_Select.RadioButton3.Checked
                        Dim newgriddata As EsriGrid = EsriGrid.ImportXYZ(xyzdatei.FullName, ProjSetup.General.PathToResultsFolder & "\simplifyed.grd", inv_ys)
                        EsriGrid.Simplify_Grid_to_XYZ(newgriddata, ProjSetup.General.PathToResultsFolder & "\simplifyed_points.xyz", 2)
                        fullpathfilename = ProjSetup.General.PathToResultsFolder & "\simplifyed_points.xyz"

                    Case Combo_Select.RadioButton4.Checked
                        Dim newgriddata As EsriGrid = EsriGrid.ImportXYZ(xyzdatei.FullName, ProjSetup.General.PathToResultsFolder & "\simplifyed.grd", inv_ys)
                        EsriGrid.Simplify_Grid_to_XYZ(newgriddata, ProjSetup.General.PathToResultsFolder & "\simplifyed_points.xyz", 3)
                        fullpathfilename = ProjSetup.General.PathToResultsFolder & "\simplifyed_points.xyz"
                End Select

                ' The Using block closes the reader even when a line makes the import throw.
                Using ImportDatei As New StreamReader(fullpathfilename)
                Dim pr2 As Double = 0
                Do
                    DataStr = ImportDatei.ReadLine

                    If IsNothing(DataStr) Then
                        Exit Do
                    End If

                    'Progressberechnung
                    pr2 += (CDbl(DataStr.Length) / CDbl(ImportDatei.BaseStream.Length)) * 100
                    If ToolStripProgressBar1.Value <= 100 Then
                        ToolStripProgressBar1.Value = pr2
                    End If

                    'Probleme mit dem string beseitigen
                    DataStr = DataStr.Trim()
                    ' A blank line or one with fewer than three fields throws at TabArray
                    ' indexing. The outer Catch then shows the message and ends the import,
                    ' without RecalcExtent, and shapes already added stay in the layer.
                    Dim TabArray() As String = DataStr.Split(seperators, StringSplitOptions.RemoveEmptyEntries)

                    If inv_ys Then
                        If TabArray(0).IndexOf(".") = 8 Then
                            TabArray(0) = TabArray(0).Substring(2)
                        End If
                    End If

                    ' Val reads the leading number and stops at the first character it cannot use.
                    ' A field with no number gives 0, and the filter below drops that point.
                    Dim xwert As Double = Val(TabArray(0))
                    Dim ywert As Double = Val(TabArray(1))
                    zwert = Val(TabArray(2))

                    ' A point is kept only if x, y and z are all greater than 0. Otherwise the
                    ' line is dropped without notice.
                    If xwert > 0 And ywert > 0 And zwert > 0 Then
                        If import_on_view Then
                            ' The point is tested against the extent of the chosen view. Points
                            ' outside it are skipped.
                            If TatukGIS.NDK.TGIS_Utils.GisIsPointInsideExtent(TatukGIS.NDK.TGIS_Utils.GisPoint(xwert, ywert), importextent) Then
                                myShape = newLayerPtr.CreateShape(TatukGIS.NDK.TGIS_ShapeType.MultiPoint, TatukGIS.NDK.TGIS_DimensionType.XY)
                                myShape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)

                                myShape.AddPart()
                                myShape.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(xwert, ywert, zwert, 0))
                                myShape.SetField("Z_Abs", zwert)


                                myShape.Unlock()
                            End If
                        Else
                            myShape = newLayerPtr.CreateShape(TatukGIS.NDK.TGIS_ShapeType.MultiPoint, TatukGIS.NDK.TGIS_DimensionType.XY)
                            myShape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)

                            myShape.AddPart()
                            myShape.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(xwert, ywert, zwert, 0))
                            myShape.SetField("Z_Abs", zwert)


                            myShape.Unlock()
                        End If
                    End If
                Loop

                ' This branch recalculates the extent but does not call ZoomToLayer.
                newLayerPtr.RecalcExtent()

                ToolStripProgressBar1.Value = 100
                ImportDatei.Close()
                ImportDatei.Dispose()
                End Using
            End If
            GIS.Cursor = aktcursor
        Catch ex As Exception
            MsgBox(ex.Message)
            GIS.Cursor = aktcursor
        End Try
    End Sub

    ''' <summary>
    ''' Scans a grid as a 32 x 32 array of 64-cell blocks, so columns and rows 0 to 2047, and
    ''' refines step by step. A block whose height range (diffH) is above 1.0 is split into four
    ''' 32-cell blocks, then into 16-cell blocks, then into 8-cell blocks. A block that stays within
    ''' its limit adds one centre point at its mean height. The points collect in listingOfPoints3D.
    ''' </summary>
    Sub test()
        Dim to_x = 31
        Dim to_y = 31

        Dim newgrid As EsriGrid
        Dim CursorX As Integer
        Dim CursorY As Integer

        Dim listingOfPoints3D As New List(Of TatukGIS.NDK.TGIS_Point3D)

        For m As Integer = 0 To to_x
            ' A width of 63 covers 64 cells inclusive. For example m = 1 covers columns 64 to 127.
            CursorX = m * 64

            For n As Integer = 0 To to_y
                CursorY = n * 64

                Dim testresult = test_matrix(newgrid, CursorX, CursorY, 63)


                If testresult.diffH > 1.0 Then

                    For muc As Integer = 0 To 1
                        For nyc As Integer = 0 To 1
                            ' Each sub-block starts at an offset of 0 or 32 and spans 32 cells.
                            ' muc = 1, nyc = 0 starts at column CursorX + 32 and row CursorY.
                            Dim testresult2 = test_matrix(newgrid, CursorX + muc * 32, CursorY + nyc * 32, 31)
                            If testresult2.diffH > 1.0 Then

                                For mur As Integer = 0 To 1
                                    For nyr As Integer = 0 To 1
                                        Dim testresult3 = test_matrix(newgrid, CursorX + muc * 32 + mur * 16, CursorY + nyc * 32 + nyr * 16, 15)

                                        If testresult3.diffH > 1.0 Then

                                            For mrc As Integer = 0 To 1
                                                For nrc As Integer = 0 To 1
                                                    ' The offsets add up through the levels as 32, 16
                                                    ' and 8. In block m = 0, with every offset index at
                                                    ' 1, the 8-cell block covers columns 56 to 63.
                                                    Dim testresult4 = test_matrix(newgrid, CursorX + muc * 32 + mur * 16 + mrc * 8, CursorY + nyc * 32 + nyr * 16 + nrc * 8, 7)

                                                    If testresult4.diffH > 1.0 Then

                                                        ' For an 8-cell block with a range over 1.0, the
                                                        ' lowest and highest cells are kept at their own
                                                        ' positions instead of a single mean point.
                                                        listingOfPoints3D.Add(TatukGIS.NDK.TGIS_Utils.GisPoint3D(testresult4.Point_Min.X, testresult4.Point_Min.Y, testresult4.Min_H))
                                                        listingOfPoints3D.Add(TatukGIS.NDK.TGIS_Utils.GisPoint3D(testresult4.Point_Max.X, testresult4.Point_Max.Y, testresult4.Max_H))
                                                    Else
                                                        listingOfPoints3D.Add(TatukGIS.NDK.TGIS_Utils.GisPoint3D(testresult4.Point.X, testresult4.Point.Y, testresult4.Avarage_H))
                                                    End If
                                                Next
                                            Next

                                        Else
                                            ' At the 16-cell level, a range above 0.5 and up to
                                            ' 1.0 keeps the lowest and highest points. A range of
                                            ' 0.5 or less keeps one centre point at the mean
                                            ' height.
                                            If testresult3.diffH > 0.5 Then
                                                listingOfPoints3D.Add(TatukGIS.NDK.TGIS_Utils.GisPoint3D(testresult3.Point_Min.X, testresult3.Point_Min.Y, testresult3.Min_H))
                                                listingOfPoints3D.Add(TatukGIS.NDK.TGIS_Utils.GisPoint3D(testresult3.Point_Max.X, testresult3.Point_Max.Y, testresult3.Max_H))
                                            Else
                                                listingOfPoints3D.Add(TatukGIS.NDK.TGIS_Utils.GisPoint3D(testresult3.Point.X, testresult3.Point.Y, testresult3.Avarage_H))
                                            End If
                                        End If
                                    Next
                                Next
                            Else
                                ' A 32-cell block whose range is 1.0 or less is replaced by a
                                ' single centre point at its mean height.
                                listingOfPoints3D.Add(TatukGIS.NDK.TGIS_Utils.GisPoint3D(testresult2.Point.X, testresult2.Point.Y, testresult2.Avarage_H))

                            End If
                        Next
                    Next
                Else
                    ' A 64-cell block whose range is 1.0 or less is replaced by a single centre
                    ' point, the coarsest outcome.
                    listingOfPoints3D.Add(TatukGIS.NDK.TGIS_Utils.GisPoint3D(testresult.Point.X, testresult.Point.Y, testresult.Avarage_H))

                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Scans the square from col_cursor, row_cursor through col_cursor + m_width, row_cursor +
    ''' m_width inclusive, skipping cells beyond NCOLS or NROWS and cells equal to NODATA_VALUE.
    ''' dMIN starts at -10000 and tracks the largest value, with its cell in Point_Max. dMax starts
    ''' at 10000 and tracks the smallest, with its cell in Point_Min. Values 5, 8 and 3 give Max_H
    ''' 8, Min_H 3 and diffH 5. If every cell is skipped, diffH is -20000 and Avarage_H is not set.
    ''' </summary>
    Function test_matrix(ByRef grid As EsriGrid, col_cursor As Integer, row_cursor As Integer, m_width As Integer) As Test_Result

        Dim value As Single
        Dim dMIN As Double = -10000
        Dim dMax As Double = 10000
        Dim result As New Test_Result
        Dim list_of_values As New List(Of Double)
        Dim x As Double
        Dim y As Double

        For m As Integer = col_cursor To col_cursor + m_width
            For n As Integer = row_cursor To row_cursor + m_width
                ' If GridValue throws, the exception is ignored and value keeps what it held from
                ' the previous cell, or 0 before the first one.
                Try
                    ' Blocks at the grid's right or bottom edge are cut off here, so they hold
                    ' fewer cells than (m_width + 1)².
                    If m < grid.NCOLS And n < grid.NROWS Then
                        value = grid.GridValue(m, n)
                    Else
                        Continue For
                    End If
                Catch ex As Exception

                End Try
                If value = grid.NODATA_VALUE Then Continue For
                list_of_values.Add(value)

                If dMIN < value Then
                    dMIN = value
                    grid.CellToProj(m, n, x, y)
                    result.Point_Max = TatukGIS.NDK.TGIS_Utils.GisPoint(x, y)
                End If
                If dMax > value Then
                    dMax = value
                    grid.CellToProj(m, n, x, y)
                    result.Point_Min = TatukGIS.NDK.TGIS_Utils.GisPoint(x, y)
                End If
            Next
        Next
        result._w = m_width
        ' The mean is taken only over the values that were collected, which avoids calling Average
        ' on an empty list.
        If list_of_values.Count > 0 Then result.Avarage_H = list_of_values.Average()
        result.Min_H = dMax
        result.Max_H = dMIN
        result.diffH = dMIN - dMax
        ' The centre cell is rounded by CInt, which rounds halves to even. For col_cursor 64 and
        ' width 63, 64 + 31.5 = 95.5 gives column 96.
        grid.CellToProj(CInt(col_cursor + m_width / 2), CInt(row_cursor + m_width / 2), x, y)
        result.Point = TatukGIS.NDK.TGIS_Utils.GisPoint(x, y)
        Return result
    End Function

    'XYZ wird innerhalb des Kartenausschnitts geladen. 

    Private Sub Import_HPunkte_innerhalb_View()
        ' Imports an XYZ file clipped to the view selected in ToolStripComboBox1, using the same
        ' reading loop as the menu handler. It has no inv_ys handling and no positive-value
        ' filter. The layer is created before the view is looked up, so if that lookup throws, the
        ' new empty layer remains and the Catch only shows the message.
        Try
            Dim seperators() As Char = {","c, " "c, ";"c, ControlChars.Tab}

            Dim filedialog2 As New OpenFileDialog
            filedialog2.InitialDirectory = "."
            filedialog2.Filter = "*.xyz|*.xyz|*.txt|*.txt|All files (*.*)|*.*"
            filedialog2.FilterIndex = 1
            filedialog2.RestoreDirectory = True
            Dim xyzdatei As FileInfo2

            If filedialog2.ShowDialog() = Windows.Forms.DialogResult.OK Then
                xyzdatei = New FileInfo2(filedialog2.FileName)
            Else
                Exit Sub
            End If

            'Layer erstellen
            Dim newlayername As String
            newlayername = xyzdatei.NameOExtention

            CreateNewLayer(newlayername, TatukGIS.NDK.TGIS_ShapeType.MultiPoint, Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg)
            Dim TempView = ProjSetup.ViewList.Item(ToolStripComboBox1.SelectedItem.ToString)
            ' GisExtent takes xmin, ymin, xmax, ymax in that order, which differs from the order
            ' of the view's Extent fields.
            Dim clipextent = TatukGIS.NDK.TGIS_Utils.GisExtent(TempView.Extent.XMin, TempView.Extent.YMin, TempView.Extent.XMax, TempView.Extent.YMax)
            Dim newLayerPtr As TatukGIS.NDK.TGIS_LayerSHP = GIS.Get(newlayername)

            'Datendatei öffnen und einlesen
            Using ImportDatei As New StreamReader(xyzdatei.FullName)
            Dim Dateizeile As String
            Dim myShape As TatukGIS.NDK.TGIS_Shape
            Dim zwert As String = ""
            Dim pr As Double

            'Progressbar auf 0 setzen
            ToolStripProgressBar1.Value = 0

            Do
                Dateizeile = ImportDatei.ReadLine

                If IsNothing(Dateizeile) Then
                    Exit Do
                End If

                'Progressberechnung
                pr += (CDbl(Dateizeile.Length) / CDbl(ImportDatei.BaseStream.Length)) * 100
                If ToolStripProgressBar1.Value <= 100 Then
                    ToolStripProgressBar1.Value = pr
                End If

                'Probleme mit dem string beseitigen
                Dateizeile = Dateizeile.Trim()
                ' A line with fewer than two fields throws before the extent test, and the outer
                ' Catch ends the whole import.
                Dim TabArray() As String = Dateizeile.Split(seperators, StringSplitOptions.RemoveEmptyEntries)

                Dim test As Boolean

                ' x, y and z go through Val, which reads "." as the decimal separator whatever
                ' the culture.
                test = TatukGIS.NDK.TGIS_Utils.GisIsPointInsideExtent(TatukGIS.NDK.TGIS_Utils.GisPoint(Val(TabArray(0)), Val(TabArray(1))), clipextent)

                ' Only points inside clipextent become shapes. Zero or negative values are kept,
                ' unlike in the menu handler.
                If test = True Then
                    myShape = newLayerPtr.CreateShape(TatukGIS.NDK.TGIS_ShapeType.MultiPoint, TatukGIS.NDK.TGIS_DimensionType.XY)
                    myShape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)

                    myShape.AddPart()

                    zwert = Val(TabArray(2))

                    ' x and y are read again with Val here. They are the same values as in the
                    ' extent test.
                    myShape.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(Val(TabArray(0)), Val(TabArray(1)), zwert, 0))
                    myShape.SetField("Z_Abs", zwert)

                    myShape.Unlock()
                End If

            Loop

            newLayerPtr.RecalcExtent()

            ' Unlike the menu handler's reading path, this import zooms the view to the new layer
            ' when it finishes.
            ZoomToLayer(newLayerPtr.Name)
            ToolStripProgressBar1.Value = 100
            ImportDatei.Close()
            ImportDatei.Dispose()
            End Using

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads a semicolon- or tab-separated table in which each line of ten or more fields becomes
    ''' one polygon shape with two points. Fields 3/4 and 6/7 are the x/y of the two points. Fields
    ''' 0, 1, 2 and 9 go to NAME, NR, GROUP and SPECT_ID, and fields 5 and 8 go to Z1_Rel and Z2_Rel
    ''' through Val. The layer is created with the Objektarten.SenkrechteFlächenquelle object type.
    ''' </summary>
    Private Sub import_Cadna_FV_csv()


        Try
            ' Only semicolon and tab separate fields, so spaces and commas stay inside a field,
            ' for example in names.
            Dim seperators() As Char = {";"c, ControlChars.Tab}
            Dim ImportDatei As StreamReader

            Dim filedialog2 As New OpenFileDialog
            filedialog2.InitialDirectory = "."
            filedialog2.Filter = "*.csv|*.csv|*.txt|*.txt|All files (*.*)|*.*"
            filedialog2.FilterIndex = 1
            filedialog2.RestoreDirectory = True
            Dim xyzdatei As FileInfo2

            If filedialog2.ShowDialog() = Windows.Forms.DialogResult.OK Then
                xyzdatei = New FileInfo2(filedialog2.FileName)
            Else
                Exit Sub
            End If

            'Layer erstellen
            Dim newlayername As String
            newlayername = xyzdatei.NameOExtention

            CreateNewLayer(newlayername, TatukGIS.NDK.TGIS_ShapeType.Polygon, Objektarten.SenkrechteFlächenquelle, LayerVerwaltung.dBFelder.SenkrechteFlächenquelle, LayerVerwaltung.dBFelder.SenkrechteFlächenquelleErg)
            Dim newLayerPtr As TatukGIS.NDK.TGIS_LayerSHP = GIS.Get(newlayername)

            'Datendatei öffnen und einlesen
            ImportDatei = New StreamReader(xyzdatei.FullName)
            Dim Dateizeile As String
            Dim myShape As TatukGIS.NDK.TGIS_Shape
            Dim zwert As String = ""
            Dim pr As Double

            'Progressbar auf 0 setzen
            ToolStripProgressBar1.Value = 0

            Do
                ' A line with fewer than ten fields is skipped, and an exception on one line, e.g. a
                ' header, is swallowed; reading goes on with the next line.
                Try

                    Dateizeile = ImportDatei.ReadLine

                    If IsNothing(Dateizeile) Then
                        Exit Do
                    End If

                    'Progressberechnung
                    pr += (CDbl(Dateizeile.Length) / CDbl(ImportDatei.BaseStream.Length)) * 100
                    If ToolStripProgressBar1.Value <= 100 Then
                        ToolStripProgressBar1.Value = pr
                    End If

                    'Probleme mit dem string beseitigen
                    Dateizeile = Dateizeile.Trim()
                    Dim TabArray() As String = Dateizeile.Split(seperators, StringSplitOptions.RemoveEmptyEntries)
                    ' Continue Do inside the Try moves on to the next line without creating a
                    ' shape.
                    If TabArray.Length < 10 Then Continue Do
                    ' The coordinate fields go to GisPoint3D as strings, so they are converted by
                    ' Visual Basic's String-to-Double rules with the current culture. Z1_Rel and
                    ' Z2_Rel go through Val instead. "Q1;7;G;100.5;200.5;2;110.5;200.5;4;S1" gives
                    ' p1 (100.5, 200.5), p2 (110.5, 200.5), Z1_Rel 2 and Z2_Rel 4.
                    Dim p1 As TatukGIS.NDK.TGIS_Point3D = TatukGIS.NDK.TGIS_Utils.GisPoint3D(TabArray(3), TabArray(4), 0, 0)
                    Dim p2 As TatukGIS.NDK.TGIS_Point3D = TatukGIS.NDK.TGIS_Utils.GisPoint3D(TabArray(6), TabArray(7), 0, 0)


                    ' The shape is locked before its part and points are added and unlocked after
                    ' its fields are set. A line that throws in between is skipped by the inner
                    ' Catch.
                    myShape = newLayerPtr.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Polygon, TatukGIS.NDK.TGIS_DimensionType.XY)
                    myShape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)

                    myShape.AddPart()

                    zwert = Val(TabArray(2))


                    myShape.AddPoint3D(p1)
                    myShape.AddPoint3D(p2)
                    myShape.SetField("NAME", TabArray(0))
                    myShape.SetField("NR", TabArray(1))
                    ' GROUP receives the raw text of field 2, not a number.
                    myShape.SetField("GROUP", TabArray(2))

                    myShape.SetField("SPECT_ID", TabArray(9))
                    myShape.SetField("Z1_Rel", Val(TabArray(5)))
                    myShape.SetField("Z2_Rel", Val(TabArray(8)))





                    myShape.Unlock()
                Catch ex As Exception

                End Try

            Loop

            ' The extent is recalculated once, after all lines, because each shape locked its
            ' extent while it was edited.
            newLayerPtr.RecalcExtent()

            ZoomToLayer(newLayerPtr.Name)
            ToolStripProgressBar1.Value = 100
            ImportDatei.Close()
            ImportDatei.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Parses the same ten-field layout as import_Cadna_FV_csv and builds the same two-point
    ''' polygon shapes. It differs only in the object type and field sets passed to CreateNewLayer
    ''' (Objektarten.Linienquelle).
    ''' </summary>
    Private Sub import_Cadna_LI_csv()


        Try
            ' As in the other table import, only semicolon and tab separate fields.
            Dim seperators() As Char = {";"c, ControlChars.Tab}
            Dim ImportDatei As StreamReader

            Dim filedialog2 As New OpenFileDialog
            filedialog2.InitialDirectory = "."
            filedialog2.Filter = "*.csv|*.csv|*.txt|*.txt|All files (*.*)|*.*"
            filedialog2.FilterIndex = 1
            filedialog2.RestoreDirectory = True
            Dim xyzdatei As FileInfo2

            If filedialog2.ShowDialog() = Windows.Forms.DialogResult.OK Then
                xyzdatei = New FileInfo2(filedialog2.FileName)
            Else
                Exit Sub
            End If

            'Layer erstellen
            Dim newlayername As String
            newlayername = xyzdatei.NameOExtention

            CreateNewLayer(newlayername, TatukGIS.NDK.TGIS_ShapeType.Polygon, Objektarten.Linienquelle, LayerVerwaltung.dBFelder.Linienquelle, LayerVerwaltung.dBFelder.LinienquelleErg)
            Dim newLayerPtr As TatukGIS.NDK.TGIS_LayerSHP = GIS.Get(newlayername)

            'Datendatei öffnen und einlesen
            ImportDatei = New StreamReader(xyzdatei.FullName)
            Dim Dateizeile As String
            Dim myShape As TatukGIS.NDK.TGIS_Shape
            Dim zwert As String = ""
            Dim pr As Double

            'Progressbar auf 0 setzen
            ToolStripProgressBar1.Value = 0

            Do
                Try

                    ' A line that throws, such as a header with non-numeric coordinates, is
                    ' dropped by the inner Catch and reading goes on.
                    Dateizeile = ImportDatei.ReadLine

                    If IsNothing(Dateizeile) Then
                        Exit Do
                    End If

                    'Progressberechnung
                    pr += (CDbl(Dateizeile.Length) / CDbl(ImportDatei.BaseStream.Length)) * 100
                    If ToolStripProgressBar1.Value <= 100 Then
                        ToolStripProgressBar1.Value = pr
                    End If

                    'Probleme mit dem string beseitigen
                    Dateizeile = Dateizeile.Trim()
                    Dim TabArray() As String = Dateizeile.Split(seperators, StringSplitOptions.RemoveEmptyEntries)
                    ' Lines with fewer than ten fields are skipped without creating a shape.
                    If TabArray.Length < 10 Then Continue Do
                    ' p1 and p2 come from fields 3/4 and 6/7, converted with the current culture
                    ' because they are passed as strings.
                    Dim p1 As TatukGIS.NDK.TGIS_Point3D = TatukGIS.NDK.TGIS_Utils.GisPoint3D(TabArray(3), TabArray(4), 0, 0)
                    Dim p2 As TatukGIS.NDK.TGIS_Point3D = TatukGIS.NDK.TGIS_Utils.GisPoint3D(TabArray(6), TabArray(7), 0, 0)


                    myShape = newLayerPtr.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Polygon, TatukGIS.NDK.TGIS_DimensionType.XY)
                    myShape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)

                    myShape.AddPart()

                    zwert = Val(TabArray(2))


                    ' Each shape gets exactly two points, in file order: start then end.
                    myShape.AddPoint3D(p1)
                    myShape.AddPoint3D(p2)
                    myShape.SetField("NAME", TabArray(0))
                    myShape.SetField("NR", TabArray(1))
                    myShape.SetField("GROUP", TabArray(2))

                    myShape.SetField("SPECT_ID", TabArray(9))
                    ' Val reads only a leading number, so "2.5 m" gives 2.5 and text gives 0.
                    myShape.SetField("Z1_Rel", Val(TabArray(5)))
                    myShape.SetField("Z2_Rel", Val(TabArray(8)))





                    myShape.Unlock()
                Catch ex As Exception

                End Try

            Loop

            newLayerPtr.RecalcExtent()

            ' When the whole file has been read, the view zooms to the new layer and the bar is
            ' set to 100.
            ZoomToLayer(newLayerPtr.Name)
            ToolStripProgressBar1.Value = 100
            ImportDatei.Close()
            ImportDatei.Dispose()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
#End Region

#End Region
  
End Class
