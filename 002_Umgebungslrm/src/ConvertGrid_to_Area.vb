' Turns the active grid layer into map layers in three ways, each started by its own button.
' Button1 copies the grid to a temp folder, extracts the embedded Contouring program and runs it
' with a quoted "min;step;max" argument. When the output reader thread reaches the end of the
' stream, Ende_Berechnung runs StartTriang on the UI thread. CratePolyfile then writes the
' Z-tagged polylines of temp\tmpgrid.asc, plus one row of grid points, to a poly file,
' triangulates it and fills a new vector layer with coloured triangles. Button2 contours the grid
' with TatukGIS into a shapefile and overlays a Delaunay layer, and Button3 writes a banded copy
' of the grid.
Imports System.Threading
Imports TatukGIS.NDK

Imports System.IO
Imports Rechenkern

Public Class ConvertGrid_to_Area

    ''' <summary>
    ''' Created by CalcContours, read through this field by both reader threads on each ReadLine,
    ''' and disposed by StartTriang.
    ''' </summary>
    Private m_Process As Process
    ''' <summary>
    ''' Reader threads draining standard output and standard error of m_Process.
    ''' </summary>
    Private m_OutputThread As Thread
    Private m_ErrorThread As Thread
    ''' <summary>
    ''' Holds the last line handed to AddText by either reader thread.
    ''' </summary>
    Private m_strTextToAdd As String

    ''' <summary>
    ''' Checks the target layer and name, copies the grid to temp\tmpgrid.grd for CratePolyfile, and
    ''' derives limits from the palette. It then launches the external run, and the rest of the work
    ''' continues after this handler returns.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        Dim mySteping As Double


        If Funktionen.GetTatukLayerType(Form1.ALayerName) = "TGIS_LayerGRD" Then
            TextBox1.Text = ""
            ProgressBar1.Value = 0
            Dim myGrid As TGIS_LayerGRD = Form1.GIS.Get(Form1.ALayerName)


            Dim myPath As String = myGrid.path
            Dim myFileInfo As New FileInfo(myPath)
            Dim BerechneteGitter As String = ""


            ' The new layer name must not already exist in LayerV.LayerListe; this check runs
            ' before any file is written.
            If LayerV.LayerListe.ContainsKey(LayerName.Text) Then
                MsgBox("Please rename the Layer-Name", MsgBoxStyle.Critical)
                Exit Sub
            End If

            ' Any failure while creating the folder or copying ends the handler with no message.
            ' The copy overwrites an existing tmpgrid.grd, which CratePolyfile later reads for the
            ' grid extent.
            Try
                If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp") Then Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp")
                myFileInfo.CopyTo(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\tmpgrid.grd", True)
            Catch ex As Exception
                Exit Sub
            End Try

            Dim myMaxVal, myMinVal As Double


            ' ColorDef is looked up by key. Entry 1 gives the band width, entry 0's HighValue the
            ' maximum and the last key's LowValue the minimum, so key 0 holds the highest band.
            ' With bands 0: 75-80, 1: 70-75 ... 8: 35-40, this yields width 5, max 80 and min 35.
            ' With no palette selected, min and max stay 0.
            If Not IsNothing(ComboBox1.SelectedItem) AndAlso Form1.FarbDefinitionLK.myDef.ContainsKey(ComboBox1.SelectedItem) = True Then
                Dim myFarbdefinition As FarbDefinitionLärmkarte.FarbDefinition = Form1.FarbDefinitionLK.myDef(ComboBox1.SelectedItem)
                ' A palette whose entry 1 has a low value not below its high value is rejected
                ' before anything is started.
                If myFarbdefinition.ColorDef(1).LowValue < myFarbdefinition.ColorDef(1).HighValue Then
                    Dim Stringbreit As Double = myFarbdefinition.ColorDef(1).HighValue - myFarbdefinition.ColorDef(1).LowValue
                    myMaxVal = myFarbdefinition.ColorDef(0).HighValue
                    myMinVal = myFarbdefinition.ColorDef(myFarbdefinition.ColorDef.Count - 1).LowValue
                    mySteping = Int(Stringbreit)
                Else
                    MsgBox("Invalid Color Palete")
                    Exit Sub
                End If
            End If

            ' A zero step (band width under 1, or no palette) falls back to 5. The next line then
            ' sets the step passed to CalcContours to 1 whatever the palette gave.
            If mySteping = 0 Then mySteping = 5

            mySteping = 1

            ' Returns as soon as the process and reader threads are running; the form is closed
            ' later by StartTriang.
            CalcContours(myMinVal, mySteping, myMaxVal)

        Else
            MsgBox("No Grid-Layer Selected!")
        End If

    End Sub
    ''' <summary>
    ''' Sends the limits as one quoted argument, so zmin 35, step 1 and zmax 80 give "35;1;80". The
    ''' Doubles are turned into text with the current culture, so a fractional value may carry a
    ''' comma. Because _step is an Integer, a Double passed in is rounded.
    ''' </summary>
    Public Sub CalcContours(ByVal zmin As Double, ByVal _step As Integer, ByVal zmax As Double)

        Dim Arguments As String = """" & zmin & ";" & _step & ";" & zmax & """"
        Dim Rechengitter As String = ""

        ' Writes the embedded Contouring program to the application data folder on every call,
        ' replacing any existing copy.
        My.Computer.FileSystem.WriteAllBytes(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Contouring.exe", My.Resources.Contouring, False)

        ' The first argument is the application data folder in quotes, with every backslash
        ' changed to a forward slash.
        Rechengitter = """"
        Rechengitter += My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        Rechengitter += """"
        Rechengitter = Rechengitter.Replace("\", "/")

        m_Process = New Process
        With m_Process.StartInfo
            .FileName = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Contouring.exe"
            .Arguments = Rechengitter & " " & Arguments

            ' Redirection needs UseShellExecute False. Standard output and standard error are read
            ' on separate threads so that neither pipe fills up and stalls the child while the
            ' other is being read.
            .UseShellExecute = False
            .CreateNoWindow = True
            .RedirectStandardOutput = True
            .RedirectStandardError = True
            .RedirectStandardInput = True
        End With
        m_Process.Start()
        Dim threadGetOutputStart As ThreadStart = New ThreadStart(AddressOf StreamOutput)
        m_OutputThread = New Thread(threadGetOutputStart)
        m_OutputThread.Start()
        Dim threadGetErrorStart As ThreadStart = New ThreadStart(AddressOf StreamError)
        m_ErrorThread = New Thread(threadGetErrorStart)
        m_ErrorThread.Start()
    End Sub
    ''' <summary>
    ''' Runs on m_OutputThread and passes non-empty lines to AddText. The loop condition holds for
    ''' every string, so the loop ends only when ReadLine returns Nothing at end of stream. Reading
    ''' Length then throws, and the Catch starts the follow-up through Ende_Berechnung; any other
    ''' read exception starts it as well.
    ''' </summary>
    Private Sub StreamOutput()
        Dim strLine As String = m_Process.StandardOutput.ReadLine

        Try
            While (strLine.Length >= 0)
                If Not strLine.Length = 0 Then
                    AddText(strLine)
                End If
                strLine = m_Process.StandardOutput.ReadLine
            End While
        Catch ex As Exception
            Ende_Berechnung(True)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Runs on m_ErrorThread and feeds non-empty lines to AddText. It stops at EndOfStream or on
    ''' any exception and, unlike StreamOutput, never starts the follow-up.
    ''' </summary>
    Private Sub StreamError()

        Dim strLine As String = m_Process.StandardError.ReadLine
        Try
            While (strLine.Length >= 0)
                If Not strLine.Length = 0 Then
                    AddText(strLine)
                End If
                If m_Process.StandardError.EndOfStream Then Exit Sub
                strLine = m_Process.StandardError.ReadLine
            End While
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Called from both reader threads. It only stores the latest line and touches no control, so
    ''' it needs no marshalling to the UI thread.
    ''' </summary>
    Private Sub AddText(ByVal strText As String)
        m_strTextToAdd = strText



        If m_strTextToAdd.Contains("Calc:") Then
        End If

    End Sub
    ''' <summary>
    ''' Switches the captions to German when Sprache is deutsch, and lists every palette key of
    ''' FarbDefinitionLK.myDef in ComboBox1, where the buttons and CratePolyfile read the selection.
    ''' </summary>
    Private Sub ConvertGrid_to_Area_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If Sprache = Sprachen.deutsch Then
            Me.Text = "Konvertiere Lärmkarte zu Plygon"
            Label1.Text = "Wähle Farbpalette"
            Button1.Text = "Konvertiere"
        End If

        ComboBox1.Items.Clear()
        For Each myfarbkey In Form1.FarbDefinitionLK.myDef
            ComboBox1.Items.Add(myfarbkey.Key)
        Next
    End Sub
    ''' <summary>
    ''' Called on the output thread. Invoke runs StartTriang on the UI thread, because it builds
    ''' layers and closes the form, and blocks the caller until StartTriang returns. Exceptions from
    ''' Invoke are ignored.
    ''' </summary>
    Private Sub Ende_Berechnung(_ende As Boolean)

        If _ende = True Then
            Try
                Me.Invoke(New MethodInvoker(AddressOf StartTriang))
            Catch ex As Exception

            End Try
        End If
    End Sub
    Private Sub StartTriang()
        ' Waits half a second on the UI thread before disposing the process and reading the result
        ' files in temp.
        Thread.Sleep(500)
        m_Process.Dispose()
        Dim myNewGrid As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\tmpgrid.asc"
        CratePolyfile()

        Me.Close()
    End Sub
    ''' <summary>
    ''' Builds temp\terrain.poly from two sources: the Z-tagged polylines in temp\tmpgrid.asc and
    ''' one row of points from tmpgrid.grd. It triangulates them with Rechenkern.Triangulation and
    ''' turns each triangle into a coloured polygon. Points are added to p_list in the same order
    ''' they are numbered in the file.
    ''' </summary>
    Public Sub CratePolyfile()
        Dim mytriangle As New Rechenkern.Triangulation(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\")
        Dim myshape As TGIS_Shape

        Dim myExtent As New TGIS_Extent


        Dim myNewGrid As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\tmpgrid.asc"
        Dim myGridInfo As GridInfo

        Dim polyfile As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\terrain.poly"
        Dim myStreamReader As New StreamReader(myNewGrid)

        Dim myTextList As New List(Of String)
        Dim myPointList As New List(Of String)
        Dim myStringofLine As String = ""
        Dim myLineCount As Integer = 0
        Dim zeilen() As String
        Dim myPointCount As Integer = 0
        Dim mySegmentCount As Integer

        Dim myPoint As New TGIS_Point

        ' Reads until ReadLine returns Nothing. Each line is split on ';', and only lines whose
        ' first field ends in 0, 1, 4, 5, 6 or 9 are used.
        Do
            myStringofLine = myStreamReader.ReadLine()
            myLineCount += 1
            If IsNothing(myStringofLine) Then Exit Do

            zeilen = myStringofLine.Split(";")
            Dim First As Boolean = True
            Dim Myz As Double
            Dim CountofPoints As Integer = 0
            Dim myLength As Double = 0.0
            Dim myunsortedList As New List(Of PointZ)
            If zeilen(0).EndsWith("4") Or zeilen(0).EndsWith("5") Or zeilen(0).EndsWith("6") Or zeilen(0).EndsWith("9") Or zeilen(0).EndsWith("0") Or zeilen(0).EndsWith("1") Then

                ' Each field is split on spaces, and fields with fewer than two tokens are
                ' ignored. The first usable field supplies the line's Z from its second token, and
                ' every later one supplies an X Y pair. Val reads '.' as the decimal mark in any
                ' culture and yields 0 for unreadable text.
                For Each _COOR In zeilen
                    Dim Str() As String = _COOR.Split(" ")
                    If Str.Length > 1 Then
                        If First = True Then
                            Myz = Val(Str(1))
                            First = False
                        Else
                            myPoint.X = Val(Str(0))
                            myPoint.Y = Val(Str(1))
                            myunsortedList.Add(New Rechenkern.PointZ(myPoint.X, myPoint.Y, Myz))
                        End If
                    End If
                Next

                'Länge der Linie


                For iL = 0 To myunsortedList.Count - 2
                    myLength += Rechenkern.Geometrie.Dist(myunsortedList(iL).x, myunsortedList(iL).y, myunsortedList(iL + 1).x, myunsortedList(iL + 1).y)
                Next
                ' A polyline whose summed segment lengths are 20 or less is dropped completely,
                ' with no points or segments written.
                If myLength > 20 Then
                    ' Points get a running 1-based number across all lines, so point n in the file
                    ' is the n-th item added to p_list. Segments link each point only to the
                    ' previous point of the same line. A 3-point line after point 10 adds points
                    ' 11, 12 and 13 and segments 11-12 and 12-13.
                    For i = 0 To myunsortedList.Count - 1

                        myPointCount += 1
                        CountofPoints += 1

                        myTextList.Add("" & myPointCount & vbTab & myunsortedList(i).x & vbTab & myunsortedList(i).y & vbTab & Myz)
                        mytriangle.p_list.Add(myunsortedList(i))
                        If CountofPoints > 1 Then
                            mySegmentCount += 1
                            myPointList.Add("" & mySegmentCount & vbTab & myPointCount - 1 & vbTab & myPointCount & vbTab & "0")
                        End If


                    Next
                End If
            End If


        Loop
        myStreamReader.Close()
        myStreamReader.Dispose()

        '########################################################################################
        Dim Headline As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\tmpgrid.grd"
        ' Reads the grid copied by Button1_Click for its extent, cell size, column and row counts
        ' and cell values.
        myGridInfo = New GridInfo(Headline)
        myGridInfo.CalcXYExtent()
        myGridInfo.ReadValues()

        Dim XMin As Double = myGridInfo.XMin
        Dim XMax As Double = myGridInfo.XMax

        Dim YMin As Double = myGridInfo.YMin
        Dim YMax As Double = myGridInfo.YMax

        Dim step3 As Double = myGridInfo.CELLSIZE1
        Dim xcount As Integer = myGridInfo.NCOLS1 - 1
        Dim ycount As Integer = myGridInfo.NROWS1 - 1

        ' Adds one point per column along y = YMax, taking Z from column i of row NROWS-1, with
        ' numbering continuing after the polyline points and no segments. For XMin 1000, cell size
        ' 10 and 3 columns, the x values are 1000, 1010 and 1020.
        For i = 0 To xcount
            mytriangle.p_list.Add(New PointZ(XMin + (i * step3), YMax, CDbl(myGridInfo.Values(i, ycount))))
            myPointCount += 1
            myTextList.Add("" & myPointCount & vbTab & XMin + (i * step3) & vbTab & YMax & vbTab & myGridInfo.Values(i, ycount))
        Next

        Dim myStreamWriter As New StreamWriter(polyfile)

        Dim Count As Integer = 0

        ' The layout is a points header with the count and 2, then the numbered points. A segments
        ' header with the count and 2 follows, then the segments, and finally a hole count of 0
        ' and a region count of 0, with comment lines in between.
        myStreamWriter.WriteLine("# Points")
        myStreamWriter.WriteLine(myTextList.Count & "  2")
        For Each ss As String In myTextList
            myStreamWriter.WriteLine(ss)
            Count += 1
        Next

        myStreamWriter.WriteLine("# Segments")
        myStreamWriter.WriteLine(myPointList.Count & "  2")
        For Each ss As String In myPointList
            myStreamWriter.WriteLine(ss)
            Count += 1
        Next

        myStreamWriter.WriteLine("#")
        myStreamWriter.WriteLine("#  Hole")
        myStreamWriter.WriteLine("#  Count")
        myStreamWriter.WriteLine("#")

        myStreamWriter.WriteLine("0")

        myStreamWriter.WriteLine("#")
        myStreamWriter.WriteLine("#  Hole_index  X  Y")
        myStreamWriter.WriteLine("#")

        myStreamWriter.WriteLine("#")
        myStreamWriter.WriteLine("#  Region")
        myStreamWriter.WriteLine("#  Count")
        myStreamWriter.WriteLine("#")


        myStreamWriter.WriteLine("0")
        myStreamWriter.Close()
        myStreamWriter.Dispose()

        ' After triangulation, t_list holds triangles as the indexes p1, p2 and p3 into p_list.
        mytriangle.Delaunay_Triangulation_Poly_File(True)

        '########################################################################################

        Dim myTGIS_LayerVector As New TGIS_LayerVector

        ' An empty name box falls back to "LKarte", and the layer joins the map before any shapes
        ' are created.
        myTGIS_LayerVector.Name = If(LayerName.Text = "", "LKarte", LayerName.Text)
        myTGIS_LayerVector.AddField("Z1", TGIS_FieldType.Float, 0, 10)
        myTGIS_LayerVector.AddField("Z2", TGIS_FieldType.Float, 0, 10)
        myTGIS_LayerVector.AddField("Z3", TGIS_FieldType.Float, 0, 10)
        myTGIS_LayerVector.AddField("Color_ID", TGIS_FieldType.Number, 0, 10)
        Form1.GIS.Add(myTGIS_LayerVector)

        Dim utils As New TGIS_Utils
        Dim myFarbDef As FarbDefinitionLärmkarte.FarbDefinition
        ' Uses the selected palette, otherwise the palette named by StandartPalette.
        If Not IsNothing(ComboBox1.SelectedItem) AndAlso Form1.FarbDefinitionLK.myDef.ContainsKey(ComboBox1.SelectedItem) = True Then
            myFarbDef = Form1.FarbDefinitionLK.myDef(ComboBox1.SelectedItem)
        Else
            myFarbDef = Form1.FarbDefinitionLK.myDef(Form1.FarbDefinitionLK.StandartPalette)
        End If

        ' Each palette entry becomes one drawing section matched by Color_ID equal to the entry's
        ' key. It is filled solid with LowColor, drawn without an outline and shown in the legend
        ' with the entry's text.
        myTGIS_LayerVector.ParamsList.Clear()
        myTGIS_LayerVector.IgnoreShapeParams = True
        For Each myKey In myFarbDef.ColorDef
            myTGIS_LayerVector.ParamsList.Add()
            myTGIS_LayerVector.Params.Query = "Color_ID=" & myKey.Value.Key
            myTGIS_LayerVector.Params.Legend = myKey.Value.Text
            myTGIS_LayerVector.Params.Area.Pattern = TGIS_BrushStyle.Solid
            myTGIS_LayerVector.Params.Area.Color = myKey.Value.LowColor
            myTGIS_LayerVector.Params.Area.OutlineStyle = TGIS_PenStyle.Clear
            myTGIS_LayerVector.Params.Area.ShowLegend = True
        Next

        With mytriangle
            For i = 0 To .t_list.Count - 1
                Try
                    Dim P1 As Integer = .t_list(i).p1
                    Dim P2 As Integer = .t_list(i).p2
                    Dim P3 As Integer = .t_list(i).p3
                    ' Only the upper bound of the indexes is checked, and failing triangles are
                    ' skipped. An exception inside one triangle skips only that triangle.
                    If P1 < .p_list.Count And P2 < .p_list.Count And P3 < .p_list.Count Then
                        myshape = myTGIS_LayerVector.CreateShape(TGIS_ShapeType.Polygon)
                        myshape.AddPart()
                        myshape.Params.Area.Pattern = TGIS_BrushStyle.Solid
                        myshape.AddPoint(TGIS_Utils.GisPoint(.p_list(P1).x, .p_list(P1).y))
                        myshape.AddPoint(TGIS_Utils.GisPoint(.p_list(P2).x, .p_list(P2).y))
                        myshape.AddPoint(TGIS_Utils.GisPoint(.p_list(P3).x, .p_list(P3).y))
                        ' Color_ID comes from the mean of the three corner Z values. Corners 50,
                        ' 55 and 60 give 55, which FindColorIndex maps to a palette entry.
                        Dim MyDouble As Double = ((.p_list(P1).z + .p_list(P2).z + .p_list(P3).z) / 3)
                        myshape.SetField("Z1", .p_list(P1).z)
                        myshape.SetField("Z2", .p_list(P2).z)
                        myshape.SetField("Z3", .p_list(P3).z)
                        myshape.SetField("Color_ID", myFarbDef.FindColorIndex(MyDouble))
                    End If
                Catch ex As Exception

                End Try
            Next
        End With
    End Sub

    ''' <summary>
    ''' Repeats Button1_Click's checks and grid copy, then contours the grid with TatukGIS instead
    ''' of the external program. Fixed levels 35 to 80 in steps of 5 replace any palette values. The
    ''' lines go to test.shp in the project's shapefile folder, and a Delaunay layer built from that
    ''' shapefile is added on top.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Dim mySteping As Double
        If Funktionen.GetTatukLayerType(Form1.ALayerName) = "TGIS_LayerGRD" Then
            TextBox1.Text = ""
            ProgressBar1.Value = 0
            Dim myGrid As TGIS_LayerGRD = Form1.GIS.Get(Form1.ALayerName)

            Dim myPath As String = myGrid.path
            Dim myFileInfo As New FileInfo(myPath)
            Dim BerechneteGitter As String = ""


            If LayerV.LayerListe.ContainsKey(LayerName.Text) Then
                MsgBox("Please rename the Layer-Name", MsgBoxStyle.Critical)
                Exit Sub
            End If

            Try
                If Not Directory.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp") Then Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp")
                myFileInfo.CopyTo(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\tmpgrid.grd", True)
            Catch ex As Exception
                Exit Sub
            End Try

            Dim myMaxVal, myMinVal As Double


            If Not IsNothing(ComboBox1.SelectedItem) AndAlso Form1.FarbDefinitionLK.myDef.ContainsKey(ComboBox1.SelectedItem) = True Then
                Dim myFarbdefinition As FarbDefinitionLärmkarte.FarbDefinition = Form1.FarbDefinitionLK.myDef(ComboBox1.SelectedItem)
                If myFarbdefinition.ColorDef(1).LowValue < myFarbdefinition.ColorDef(1).HighValue Then
                    Dim Stringbreit As Double = myFarbdefinition.ColorDef(1).HighValue - myFarbdefinition.ColorDef(1).LowValue
                    myMaxVal = myFarbdefinition.ColorDef(0).HighValue
                    myMinVal = myFarbdefinition.ColorDef(myFarbdefinition.ColorDef.Count - 1).LowValue
                    mySteping = Int(Stringbreit)
                Else
                    MsgBox("Invalid Color Palete")
                    Exit Sub
                End If
            End If

            If mySteping = 0 Then mySteping = 5

            mySteping = 1


            Dim myGridLayer As TGIS_LayerGRD = Form1.GIS.Get(Form1.ALayerName)
            Dim myLayer As New TGIS_LayerVector
            myLayer.DefaultDimension = TGIS_DimensionType.XYZ
            myLayer.DefaultShapeType = TGIS_ShapeType.Arc
            myLayer.Name = "Iso_Lines_tmp_ks"
            myLayer.AddField("Z", TGIS_FieldType.Float, 0, 2)
            ' An earlier temporary layer of the same name is removed first, so the map never holds
            ' two of them.
            If Not IsNothing(Form1.GIS.Get("Iso_Lines_tmp_ks")) Then
                Form1.GIS.Delete("Iso_Lines_tmp_ks")
            End If
            Form1.GIS.Add(myLayer)
            '    Contour
            myMinVal = Val(35)
            myMaxVal = Val(80)
            mySteping = Val(5)
            Dim contours As List(Of Double) = New List(Of Double)
            ' Produces the levels 35, 40, ... 80, ten values passed as an array together with
            ' their count.
            For i As Integer = CInt(myMinVal) To CInt(myMaxVal) Step CInt(mySteping)
                contours.Add(i)
            Next

            TGIS_Utils.GisGenerateContour(myGridLayer, mySteping, CDbl(myGridLayer.MinHeight), contours.Count, contours.ToArray, True, CDbl(myGridLayer.NoDataValue), myLayer, "Z", True)

            Dim myLKarteLayer As New TGIS_LayerSHP
            myLKarteLayer.Name = "test.shp"
            myLKarteLayer.Path = ProjSetup.General.PathToShpFolder & "\test.shp"
            myLKarteLayer.AddField("Z", TGIS_FieldType.Float, 0, 2)
            myLKarteLayer.DefaultShapeType = TGIS_ShapeType.Arc
            myLKarteLayer.DefaultDimension = TGIS_DimensionType.XYZ
            ' If test.shp already exists, the handler stops here and Iso_Lines_tmp_ks stays in the
            ' map.
            If My.Computer.FileSystem.FileExists(myLKarteLayer.Path) = True Then
                Exit Sub
            End If

            myLKarteLayer.Build(myLKarteLayer.Path, myGridLayer.Extent, TGIS_ShapeType.Arc, TGIS_DimensionType.XYZ)
            ' Copies the shapes of the temporary layer into the new shapefile, after which the
            ' temporary layer is removed and the shapefile layer is added.
            myLayer.ExportLayer(myLKarteLayer, myLayer.Extent, TGIS_ShapeType.Unknown, "", False)

            Form1.GIS.Delete("Iso_Lines_tmp_ks")
            Form1.GIS.Add(myLKarteLayer)

            ' Imports the layer found under the map name test.shp. It renders areas by GIS_AREA
            ' from 45 to 80 in 10 zones starting at white, with transparency 60 and the map's
            ' coordinate system.
            Dim myLayerDelaunay As TGIS_LayerVector = New TGIS_LayerDelaunay
            myLayerDelaunay.Name = "test"
            myLayerDelaunay.ImportLayer(Form1.GIS.Get("test.shp"), Form1.GIS.Extent, TGIS_ShapeType.Unknown, "", False)
            myLayerDelaunay.Transparency = 60
            myLayerDelaunay.Params.Render.Expression = "GIS_AREA"
            myLayerDelaunay.Params.Render.MinVal = 45
            myLayerDelaunay.Params.Render.MaxVal = 80
            myLayerDelaunay.Params.Render.StartColor = Color.White
            myLayerDelaunay.Params.Render.Zones = 10

            myLayerDelaunay.Params.Area.Color = TGIS_Utils.GIS_RENDER_COLOR
            myLayerDelaunay.CS = Form1.GIS.CS
            Form1.GIS.Add(myLayerDelaunay)

            Form1.GIS.Update()
            Form1.GIS_Legend.Update()

        End If
    End Sub

    ''' <summary>
    ''' Writes a banded copy of the source grid file. Each cell not equal to NODATA_VALUE is divided
    ''' by the step (the palette band width, or 5) and rounded with CInt, which rounds halves to
    ''' even. With step 5, 57.4 becomes 11 and 62.5 becomes 12. The result is saved under a path
    ''' built from FileInfo2 with "_band" before the extension, without a name check or temp copy.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim mySteping As Double
        If Funktionen.GetTatukLayerType(Form1.ALayerName) = "TGIS_LayerGRD" Then
            TextBox1.Text = ""
            ProgressBar1.Value = 0
            Dim myGrid As TGIS_LayerGRD = Form1.GIS.Get(Form1.ALayerName)

            Dim myPath As String = myGrid.path
            Dim myFileInfo As New FileInfo(myPath)
            Dim BerechneteGitter As String = ""


            Dim myMaxVal, myMinVal As Double


            If Not IsNothing(ComboBox1.SelectedItem) AndAlso Form1.FarbDefinitionLK.myDef.ContainsKey(ComboBox1.SelectedItem) = True Then
                Dim myFarbdefinition As FarbDefinitionLärmkarte.FarbDefinition = Form1.FarbDefinitionLK.myDef(ComboBox1.SelectedItem)
                If myFarbdefinition.ColorDef(1).LowValue < myFarbdefinition.ColorDef(1).HighValue Then
                    Dim Stringbreit As Double = myFarbdefinition.ColorDef(1).HighValue - myFarbdefinition.ColorDef(1).LowValue
                    myMaxVal = myFarbdefinition.ColorDef(0).HighValue
                    myMinVal = myFarbdefinition.ColorDef(myFarbdefinition.ColorDef.Count - 1).LowValue
                    mySteping = Int(Stringbreit)
                Else
                    MsgBox("Invalid Color Palete")
                    Exit Sub
                End If
            End If

            If mySteping = 0 Then mySteping = 5

            Dim myEsriGrid As New Rechenkern.EsriGrid
            myEsriGrid.Path = myPath
            myEsriGrid.Open()
            For i = 0 To myEsriGrid.NCOLS - 1
                For j = 0 To myEsriGrid.NROWS - 1
                    Dim myVal = myEsriGrid.GridValue(i, j)
                    Dim myIntValue As Integer = CInt(myVal / mySteping)
                    If myVal <> myEsriGrid.NODATA_VALUE Then
                        myEsriGrid.GridValue(i, j) = myIntValue
                    End If
                Next
            Next
            Dim myFileInfo2 As New FileInfo2(myPath)
            myEsriGrid.Path = myFileInfo2.DirectoryName & "\" & myFileInfo2.NameOExtention & "_band" & myFileInfo2.Extension
            myEsriGrid.Save()
        Else
            MsgBox("No Grid-Layer Selected!")
        End If
    End Sub
End Class
