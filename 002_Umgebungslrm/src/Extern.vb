' Builds contour lines from the selected grid layer in one of two ways and adds the result to the
' map. Button2 writes an embedded Contouring.exe, passes it the application-data folder and a
' "min;step;max" string, and reads its standard output and error on two background threads. Lines
' holding "Calc:" move the progress bar and other lines go to the text box. When standard output
' ends, control passes through Ende_Berechnung to CopyHL on the UI thread, which imports the
' resulting shapefile. Button3 instead contours in-process, exports a line shapefile and, with
' CheckBox2 set, a classified area shapefile. ReadGridValues, run on load, fills the level boxes
' that both paths read.
Imports TatukGIS.NDK
Imports TatukGIS.NDK.TGIS_Utils
Imports System.Threading
Imports System.Drawing
Imports System.IO
Imports devDept
Imports devDept.Eyeshot
Imports Rechenkern
Imports Rechenkern.Geometrie
Imports System.Math

Public Class Extern

#Region "Fields"

    ''' <summary>
    ''' External contouring process started by Button2_Click; it is killed and closed by
    ''' Button1_Click or on FormClosed.
    ''' </summary>
    Dim m_Process As Process
    ''' <summary>
    ''' Background thread running StreamOutput, so standard output is drained while the UI stays
    ''' responsive.
    ''' </summary>
    Dim m_OutputThread As Thread
    ''' <summary>
    ''' Background thread running StreamError; reading both redirected pipes at once keeps either
    ''' one from filling and stalling the process.
    ''' </summary>
    Dim m_ErrorThread As Thread
    ''' <summary>
    ''' Last line received from the process. AddText sets it and the UI-thread methods
    ''' IncProgressBar and AddTextToTextBox read it, so it must only be written under m_TextLock.
    ''' </summary>
    Dim m_strTextToAdd As String
    Dim m_TextLock As New Object
    Dim ErgPath As String = ""

#End Region 'Fields

#Region "Methods"

    ''' <summary>
    ''' Stream error of processinfo
    ''' </summary>
    Private Sub StreamError()
        ' Reads standard error line by line until EndOfStream is reported. Any exception,
        ' including the one raised when ReadLine returns Nothing, ends the loop silently.
        Dim strTextToAdd As String
        strTextToAdd = m_Process.StandardError.ReadLine
        Try
            Do Until strTextToAdd.Length < 0
                ' A non-zero Length converts to True, so empty lines are not forwarded.
                If strTextToAdd.Length Then
                    AddText(strTextToAdd)
                End If
                If m_Process.StandardError.EndOfStream Then
                    Exit Do
                End If
                strTextToAdd = m_Process.StandardError.ReadLine
            Loop
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Stream output of processinfo
    ''' </summary>
    Private Sub StreamOutput()
        ' Reads standard output line by line. ReadLine returns Nothing once the process closes the
        ' stream, and reading Length on Nothing throws. The Catch is therefore the normal exit,
        ' and it calls Ende_Berechnung(True) to start the import.
        Dim strTextToAdd As String
        strTextToAdd = m_Process.StandardOutput.ReadLine
        Try
            Do Until strTextToAdd.Length < 0
                If strTextToAdd.Length Then
                    AddText(strTextToAdd)
                End If
                strTextToAdd = m_Process.StandardOutput.ReadLine
            Loop
        Catch
            ' Any other exception while reading also ends here, so the import is attempted after a
            ' failed read as well.
            Ende_Berechnung(True)
        End Try
    End Sub

    ''' <summary>
    ''' Add text to the textbox
    ''' </summary>
    Private Sub AddText(ByVal strText As String)
        ' Control.Invoke runs the delegate on the UI thread and waits for it. The lock keeps the
        ' other reader thread from overwriting the shared field before it is read.
        SyncLock m_TextLock
            m_strTextToAdd = strText
            'Invoke the method using the delegate.
            If m_strTextToAdd.Contains("Calc:") Then
                Me.Invoke(New MethodInvoker(AddressOf IncProgressBar))
            Else
                Me.Invoke(New MethodInvoker(AddressOf AddTextToTextBox))
            End If
        End SyncLock
    End Sub

    ''' <summary>
    ''' Runs on the output reader thread. When _ende is True, it marshals CopyHL onto the UI thread.
    ''' Invoke throws if the form is already gone, for example after cancelling, and that exception
    ''' is swallowed.
    ''' </summary>
    Private Sub Ende_Berechnung(ByVal _ende As Boolean)
        If _ende Then
            Try
                Me.Invoke(New MethodInvoker(AddressOf CopyHL))
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the external process has finished. It builds the shapefile named
    ''' after LayerName via Funktionen.CrateHLShapefile, waits half a second, imports that file from
    ''' the project temp folder as an unassigned layer, and then closes the form.
    ''' </summary>
    Private Sub CopyHL()
        Dim LayerNameStr As String
        LayerNameStr = LayerName.Text
        Funktionen.CrateHLShapefile(LayerNameStr, True)
        Threading.Thread.Sleep(500)
        Form1.ImportShapeLayer(ProjSetup.General.PathToTempFolder & "\" & LayerNameStr & ".shp", Objektarten.Nicht_Zugewiesen)
        Me.Close()
    End Sub

    Private Sub IncProgressBar()
        Try
            ' Every "Calc:" occurrence is removed and the rest is parsed. For example, "Calc:42"
            ' sets the bar to 42. Text that is not an integer, or a value outside the bar's range,
            ' throws and is ignored, so the bar keeps its previous value.
            Dim i As Integer = Convert.ToInt32(m_strTextToAdd.Replace("Calc:", ""))
            ProgressBar1.Value = i

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Add text to the text box
    ''' </summary>
    Private Sub AddTextToTextBox()
        TextBox1.AppendText(m_strTextToAdd + vbCrLf)
        ' Moving the caret to the end keeps the newest line in view.
        TextBox1.SelectionStart = TextBox1.Text.Length
    End Sub

    ''' <summary>
    ''' Starts the external contouring run for the selected grid layer. It only works when the
    ''' active layer is a TGIS_LayerGRD. Otherwise it shows a message and does nothing.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Funktionen.GetTatukLayerType(Form1.ALayerName) = "TGIS_LayerGRD" Then
            TextBox1.Text = ""
            ProgressBar1.Value = 0
            Dim TGridLayer As TGIS_LayerGRD
            TGridLayer = Form1.GIS.Get(Form1.ALayerName)
            Dim MinValue As String = TGridLayer.MinHeight
            Dim MaxValue As String = TGridLayer.MaxHeight
            Dim StepWidth As String = "5"
            Dim GridPath As String = TGridLayer.Path
            Dim Parameters As String = ""
            Dim GridFile As New FileInfo(GridPath)
            Dim Asciipath As String = ""
            ' The LayerName text must not already be a key in LayerV.LayerListe, because CopyHL
            ' later imports a layer under that name.
            If LayerV.LayerListe.ContainsKey(LayerName.Text) = True Then
                MsgBox("Please rename the Layer-Name", MsgBoxStyle.Critical)
                Exit Sub
            End If
            Try
                If Not IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp") Then
                    IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp")
                End If
                ' The grid is copied to %AppData%\temp\tmpgrid.grd, overwriting any earlier copy.
                ' Any failure while creating the folder or copying the file ends the click
                ' silently, before the process is started.
                GridFile.CopyTo(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\tmpgrid.grd", True)
            Catch ex As Exception
                Exit Sub
            End Try


            ' The executable is rewritten from the embedded resource on every run, overwriting an
            ' existing copy.
            My.Computer.FileSystem.WriteAllBytes(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Contouring.exe", My.Resources.Contouring, False)

            ' The first argument is the application-data folder in quotes with backslashes turned
            ' into forward slashes. The executable is not given a file name. The grid sits at
            ' temp/tmpgrid.grd below that folder.
            Parameters = """"
            Parameters += My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            Parameters += """"
            Parameters = Parameters.Replace("\", "/")
            Asciipath = """"
            Asciipath = Asciipath & "temp\" & LayerName.Text & ".asc"
            Asciipath += """"

            If LayerV.LayerListe(Form1.ALayerName).Objektart = Objektarten.Lärmkarte Then
                MinValue = 35
                MaxValue = 180
                StepWidth = 5
            End If
            ' The three values passed on are the ones in the text boxes, which ReadGridValues
            ' filled when the form loaded and which the user may have edited.
            MinValue = MinVal.Text
            StepWidth = Me.StepWidth.Text
            MaxValue = MaxVal.Text

            ' Quotes typed into the boxes are stripped and the three values are joined into one
            ' quoted argument. For example, 35, 5 and 80 become "35;5;80".
            Dim Param2 As String = """" & MinValue.Replace("""", "") & ";" & StepWidth.Replace("""", "") & ";" & MaxValue.Replace("""", "") & """"

            m_Process = New Process

            With m_Process.StartInfo
                .FileName = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Contouring.exe"
                .Arguments = Parameters & " " & Param2
                ' UseShellExecute must be False for the standard streams to be redirected.
                .UseShellExecute = False
                .CreateNoWindow = True
                .RedirectStandardOutput = True
                .RedirectStandardError = True
                .RedirectStandardInput = True
            End With

            'Start the process
            m_Process.Start()
            ' The reader threads start only after Start, because the redirected streams exist only
            ' once the process is running.
            Dim ThreadStart2 As New System.Threading.ThreadStart(AddressOf StreamOutput)
            m_OutputThread = New System.Threading.Thread(ThreadStart2)
            m_OutputThread.Start()

            'Start the error thread
            Dim ThreadStart1 As New System.Threading.ThreadStart(AddressOf StreamError)
            m_ErrorThread = New System.Threading.Thread(ThreadStart1)
            m_ErrorThread.Start()
        Else
            MsgBox("No Grid-Layer Selected!")
        End If
    End Sub

    Private Sub Extern_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' German captions are set only for Sprachen.deutsch. Otherwise the designer texts stay in
        ' place.
        If Sprache = Sprachen.deutsch Then
            Text = "Erstelle Isolinien"
            Label1.Text = "von: "
            Label3.Text = "Schrittweite: "
            Label2.Text = "bis: "
            Button2.Text = "Erstelle Isolinien"
            Button1.Text = "Abbrechen"
        End If
        TextBox1.Text = ""
        ProgressBar1.Value = 0

        ' Fills LayerName, MinVal, MaxVal and StepWidth. It may close the form if the selected
        ' layer is unsuitable.
        ReadGridValues()
    End Sub

    ''' <summary>
    ''' Proposes the output layer name and the contour range for the selected grid. The default
    ''' layer name is "Isoline_" plus the grid's file name without its extension, so "noise.grd"
    ''' gives "Isoline_noise".
    ''' </summary>
    Public Sub ReadGridValues()
        If Funktionen.GetTatukLayerType(Form1.ALayerName) = "TGIS_LayerGRD" Then
            Dim TGridLayer As TGIS_LayerGRD
            TGridLayer = Form1.GIS.Get(Form1.ALayerName)
            Dim MinValue As String = TGridLayer.MinHeight
            Dim MaxValue As String = TGridLayer.MaxHeight
            Dim StepWidth As String = "5"
            Dim Path As String
            Path = LayerV.LayerListe(Form1.ALayerName).LayerDateiname
            Dim GridFile As New FileInfo(Path)
            LayerName.Text = "Isoline_" & GridFile.Name.Replace(GridFile.Extension, "")
            ' Only the Lärmkarte and Gelände object types are accepted. Me.Close does not return
            ' from this method, so the boxes below are still filled before the form closes.
            If LayerV.LayerListe(Form1.ALayerName).Objektart = Objektarten.Lärmkarte Or LayerV.LayerListe(Form1.ALayerName).Objektart = Objektarten.Gelände Then

            Else
                MsgBox("Not supported Objekt-Type for the selected Grid-Layer")
                Me.Close()
            End If
            If LayerV.LayerListe(Form1.ALayerName).Objektart = Objektarten.Lärmkarte Then
                ' For Lärmkarte grids, the lower level is 35 or the next multiple of the step
                ' above MinHeight. For example, a MinHeight of 37.2 with step 5 gives
                ' Int(7.44)*5+5 = 40, and an exact 40 gives Int(8)*5+5 = 45. The upper level is
                ' fixed at 80 and the step at 5.
                If MinValue > 35 Then
                    MinValue = Int(MinValue / StepWidth) * StepWidth + StepWidth
                Else
                    MinValue = 35
                End If
                MaxValue = 80
                StepWidth = 5
            End If
            ' For Gelände grids, the boxes get the grid's own MinHeight and MaxHeight with a step
            ' of 5.
            MinVal.Text = MinValue
            MaxVal.Text = MaxValue
            Me.StepWidth.Text = StepWidth
        Else
            MsgBox("No Grid-Layer Selected!")
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Cancel. It acts only after Button2 has started a process: it kills the process if it is
    ''' still running, releases it and closes the form. Before any run, the click does nothing.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not IsNothing(m_Process) Then
            If Not m_Process.HasExited Then
                m_Process.Kill()
            End If
            m_Process.Close()
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Closing the form kills a still-running process. HasExited throws on a Process that was
    ''' already closed, for example after Button1_Click, so that check is wrapped in a Try. The
    ''' field is cleared afterwards so that no later handler reuses the released object.
    ''' </summary>
    Private Sub Extern_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles MyBase.FormClosed
        If Not IsNothing(m_Process) Then
            Try
                If Not m_Process.HasExited Then
                    m_Process.Kill()
                End If
            Catch ex As Exception

            End Try
            m_Process.Close()
            m_Process = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Contours the selected grid in-process and registers the result. The form closes at the end,
    ''' including after an error message. The early Exit Sub checks skip that close, so the user can
    ''' correct the name or step and try again.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            If Funktionen.GetTatukLayerType(Form1.ALayerName) = "TGIS_LayerGRD" Then
                Dim IsoLayer As TGIS_LayerVector = New TGIS_LayerVector
                Dim ShpLayer As New TGIS_LayerSHP
                Dim StepWidth As Double
                ' The name is cleaned first, because it becomes part of the shapefile paths built
                ' below.
                LayerName.Text = Funktionen.CleanFilename(LayerName.Text, "")
                Dim LayerPath As String = ProjSetup.General.PathToShpFolder & "\" & LayerName.Text & ".shp"
                Dim LayerPath2 As String = ProjSetup.General.PathToShpFolder & "\" & LayerName.Text & "ISO_AREA.shp"
                Dim LayerPath3 As String = ProjSetup.General.PathToShpFolder & "\" & LayerName.Text & "_ISOF.shp"
                Dim Text1 As String = ""
                Dim Text2 As String = ""
                If Sprache = Sprachen.deutsch Then
                    Text1 = "Name existiert bereits!"
                    Text2 = "Datei existiert bereits!"
                Else
                    Text1 = "Please rename the Layer-Name"
                    Text2 = "Please deleate the file or enter new layer name"
                End If
                If Not IsNothing(Form1.GIS.Get(LayerName.Text)) Then
                    MsgBox(Text1, MsgBoxStyle.Critical)
                    Exit Sub
                End If
                Dim GridLayer As TGIS_LayerGRD = Form1.GIS.Get(Form1.ALayerName)
                ' Contours are collected into a temporary vector layer with a two-decimal float
                ' field "Z". A leftover layer of the same name is removed before this one is
                ' added. Every exit path below deletes it again.
                IsoLayer.Name = "Iso_Lines_tmp_ks"
                IsoLayer.AddField("Z", TGIS_FieldType.Float, 0, 2)

                If Not IsNothing(Form1.GIS.Get("Iso_Lines_tmp_ks")) Then
                    Form1.GIS.Delete("Iso_Lines_tmp_ks")
                End If
                Form1.GIS.Add(IsoLayer)
                Dim StartValue As Double = Val(MinVal.Text)
                Dim EndeValue As Double = Val(MaxVal.Text)
                StepWidth = Val(Me.StepWidth.Text)
                ' CInt rounds, so step widths below 0.5 are rejected as well as 0. For example,
                ' 0.4 is refused and 0.6 is accepted.
                If CInt(StepWidth) = 0 Then
                    Form1.GIS.Delete("Iso_Lines_tmp_ks")
                    MsgBox("Invalid step width", MsgBoxStyle.Critical)
                    Exit Sub
                End If
                Dim ValueList As New List(Of Double)
                Dim i As Integer
                ' The counter is an Integer, so the levels are whole numbers. From 35 to 80 with
                ' step 5, the list is 35, 40, …, 80, which is 10 levels.
                For i = StartValue To EndeValue Step StepWidth
                    ValueList.Add(i)
                Next
                Dim gr As New TGIS_LayerGRD
                Dim eg As New Rechenkern.EsriGrid
                ' With CheckBox2 set, the grid is opened through Rechenkern.EsriGrid. Every cell
                ' in the first and last row and column is set to 180, and the grid is saved after
                ' Path points at GridtoArea.grd in the temp folder. That file is then opened as a
                ' TGIS_LayerGRD and contoured instead of the original. The later pass treats lines
                ' whose first and last points coincide as closed areas.
                If Me.CheckBox2.Checked = True Then
                    eg.Path = GridLayer.Path
                    eg.Open()
                    eg.Path = ProjSetup.General.PathToTempFolder & "\GridtoArea.grd"
                    Dim NumRows As Integer = eg.NROWS
                    Dim NumCols As Integer = eg.NCOLS
                    For x As Integer = 0 To NumCols - 1
                        eg.GridValue(x, 0) = 180
                        eg.GridValue(x, NumRows - 1) = 180
                    Next
                    For y As Integer = 0 To NumRows - 1
                        eg.GridValue(0, y) = 180
                        eg.GridValue(NumCols - 1, y) = 180
                    Next
                    eg.Save()
                    gr.Path = ProjSetup.General.PathToTempFolder & "\GridtoArea.grd"
                    gr.Name = "GridToArea.grd"
                    gr.Open()
                    GisGenerateContour(gr, StepWidth, GridLayer.MinHeight, ValueList.Count, ValueList.ToArray(), True, GridLayer.NoDataValue, IsoLayer, "Z", Me.CheckBox1.Checked)

                Else
                    ' Without CheckBox2, the original grid layer is contoured directly. In both
                    ' calls, the level list, NoDataValue and the target field "Z" are the same.
                    GisGenerateContour(GridLayer, StepWidth, GridLayer.MinHeight, ValueList.Count, ValueList.ToArray(), True, GridLayer.NoDataValue, IsoLayer, "Z", Me.CheckBox1.Checked)
                End If

                ShpLayer.Name = LayerName.Text
                ShpLayer.Path = LayerPath
                ShpLayer.AddField("Z", TGIS_FieldType.Float, 0, 2)
                ShpLayer.DefaultShapeType = TGIS_ShapeType.Arc
                ShpLayer.DefaultDimension = TGIS_DimensionType.XYZ
                ' An existing file at LayerPath aborts the run before Build, so no shapefile is
                ' overwritten.
                If My.Computer.FileSystem.FileExists(LayerPath) Then
                    Form1.GIS.Delete("Iso_Lines_tmp_ks")
                    MsgBox(Text2, MsgBoxStyle.Critical)
                    Exit Sub
                End If
                ShpLayer.Build(LayerPath, GridLayer.Extent, TGIS_ShapeType.Arc, TGIS_DimensionType.XYZ)
                ' Copies every contour from the temporary layer into the new line shapefile, and
                ' then the temporary layer is removed from the map.
                IsoLayer.ExportLayer(ShpLayer, IsoLayer.Extent, TGIS_ShapeType.Unknown, "", False)
                Form1.GIS.Delete("Iso_Lines_tmp_ks")
                Form1.GIS.Add(ShpLayer)
                Dim Layer As New Layer

                Layer.LayerName = ShpLayer.Name
                Layer.LayerDateiname = ShpLayer.Path
                Layer.Objektart = Objektarten.Nicht_Zugewiesen
                Layer.VerwendeInBerechnung = False
                Layer.TatukLayerType = TatukLayerTypes.LayerSHP
                ' The line layer is registered as unassigned and not used in calculation. With
                ' CheckBox2 set, this entry is replaced further down by the area layer.
                LayerV.LayerListe.Add(Layer.LayerName, Layer)
                Form1.GIS.Update()
                If Me.CheckBox2.Checked = True Then
                    Dim ShapePolyList As New List(Of Shp_Polygon)
                    Dim AllP As Integer = 0
                    ' Only contours with Z up to 80 are turned into areas. A line whose first and
                    ' last points coincide is handled as a closed polygon. A line where only X or
                    ' only Y matches goes to the ElseIf branch. Any other line is skipped.
                    For Each Shape As TGIS_Shape In ShpLayer.Loop(ShpLayer.Extent, "Z<=80", Nothing, "", True)
                        If Shape.GetFirstPoint.X = Shape.GetLastPoint.X And Shape.GetFirstPoint.Y = Shape.GetLastPoint.Y Then
                            Dim ShpPolygon As New Shp_Polygon
                            ShpPolygon.WTK = Shape.AsPolygon.ExportToWKT
                            ShpPolygon.Area = Shape.AsPolygon.Area
                            Dim ValueP As Integer = Shape.GetField("Z")
                            ShpPolygon.Value = ValueP
                            Dim _DistToPoint As Double = 0
                            Dim n As Integer = 0
                            ' Every second vertex pair is sampled: segments 0–1, 2–3 and so on.
                            ' ThickLine, with the cell size as width, yields four points. The
                            ' midpoints of points 1–2 and of points 3–4 are tested against the
                            ' polygon, and each midpoint that falls inside adds its grid value to
                            ' the sum and a line to Points.xyz.
                            For a As Integer = 0 To Shape.GetNumPoints - 2 Step 2
                                Dim Y1 As Double
                                Dim X1 As Double
                                Dim X2 As Double
                                Dim Y2 As Double
                                Dim X3 As Double
                                Dim Y3 As Double
                                Dim X4 As Double
                                Dim Y4 As Double
                                ThickLine(Shape.GetPoint(0, a).X, Shape.GetPoint(0, a).Y, Shape.GetPoint(0, a + 1).X, Shape.GetPoint(0, a + 1).Y, eg.CELLSIZE, X1, Y1, X2, Y2, X3, Y3, X4, Y4)
                                Dim MidLineCoords2 As Rechenkern.Geometrie.Coord
                                Dim MidLineCoords1 As Rechenkern.Geometrie.Coord
                                Dim MidCoordLine1 As Rechenkern.Geometrie.Coord
                                Dim MidCoordLine2 As Rechenkern.Geometrie.Coord
                                MidLineCoords1 = New Rechenkern.Geometrie.Coord(X1, Y1)
                                MidLineCoords2 = New Rechenkern.Geometrie.Coord(X2, Y2)
                                MidCoordLine1 = Rechenkern.Geometrie.MidLine(MidLineCoords1, MidLineCoords2)
                                MidLineCoords2 = New Rechenkern.Geometrie.Coord(X3, Y3)
                                MidLineCoords1 = New Rechenkern.Geometrie.Coord(X4, Y4)
                                MidCoordLine2 = Rechenkern.Geometrie.MidLine(MidLineCoords2, MidLineCoords1)
                                Dim HitLinecheck As Boolean = False
                                If GisIsPointInsidePolygon(GisPoint(MidCoordLine1.X, MidCoordLine1.Y), Shape.AsPolygon) Then
                                    _DistToPoint = _DistToPoint + eg.GridValueXY(MidCoordLine1.X, MidCoordLine1.Y)
                                    My.Computer.FileSystem.WriteAllText(ProjSetup.General.PathToTempFolder & "\Points.xyz", MidCoordLine1.X & ";" & MidCoordLine1.Y & ";" & _DistToPoint & vbCrLf, True)
                                    HitLinecheck = True
                                    n = n + 1

                                End If
                                If GisIsPointInsidePolygon(GisPoint(MidCoordLine2.X, MidCoordLine2.Y), Shape.AsPolygon) Then
                                    _DistToPoint = _DistToPoint + eg.GridValueXY(MidCoordLine2.X, MidCoordLine2.Y)
                                    My.Computer.FileSystem.WriteAllText(ProjSetup.General.PathToTempFolder & "\Points.xyz", MidCoordLine2.X & ";" & MidCoordLine2.Y & ";" & _DistToPoint & vbCrLf, True)
                                    HitLinecheck = True
                                    n = n + 1
                                End If
                                ' Sampling ends after the iteration in which the running hit count
                                ' equals 3.
                                If HitLinecheck = True And n = 3 Then
                                    Exit For
                                End If
                            Next

                            ' The mean of the inside samples becomes the level inside the polygon.
                            ' When no midpoint fell inside, n is 0, the division gives no usable
                            ' value, and the grid value at the polygon's centroid is used instead.
                            _DistToPoint = _DistToPoint / n
                            If n = 0 Then
                                _DistToPoint = eg.GridValueXY(Shape.AsPolygon.Centroid().X, Shape.AsPolygon.Centroid().Y)
                            End If
                            ShpPolygon.Pegel_In = _DistToPoint
                            ' The class depends on whether the contour level is at least the mean
                            ' inside level. For example, level 45 with an inside mean of 42 takes
                            ' this table and gives Color_ID 2 ">40 <= 45". With an inside mean of
                            ' 50 it takes the Else table and gives Color_ID 3 ">45 <= 50". A level
                            ' matching no Case leaves Color_ID at 0 and Legend at Nothing.
                            If ValueP >= _DistToPoint Then
                                Select Case ValueP
                                    Case Is <= 35
                                        ShpPolygon.Color_ID = 0
                                        ShpPolygon.Legend = "<35 dB(A)"
                                    Case 40
                                        ShpPolygon.Color_ID = 1
                                        ShpPolygon.Legend = ">35 <= 40 dB(A)"
                                    Case 45
                                        ShpPolygon.Color_ID = 2
                                        ShpPolygon.Legend = ">40 <= 45 dB(A)"
                                    Case 50
                                        ShpPolygon.Color_ID = 3
                                        ShpPolygon.Legend = ">45 <= 50 dB(A)"
                                    Case 55
                                        ShpPolygon.Color_ID = 4
                                        ShpPolygon.Legend = ">50 <= 55 dB(A)"
                                    Case 60
                                        ShpPolygon.Color_ID = 5
                                        ShpPolygon.Legend = ">55 <= 60 dB(A)"
                                    Case 65
                                        ShpPolygon.Color_ID = 6
                                        ShpPolygon.Legend = ">60 <= 65 dB(A)"
                                    Case 70
                                        ShpPolygon.Color_ID = 7
                                        ShpPolygon.Legend = ">65 <= 70 dB(A)"
                                    Case 75
                                        ShpPolygon.Color_ID = 8
                                        ShpPolygon.Legend = ">70 <= 75 dB(A)"
                                    Case 80
                                        ShpPolygon.Color_ID = 9
                                        ShpPolygon.Legend = ">75 <= 80 dB(A)"
                                    Case Is > 80
                                        ShpPolygon.Color_ID = 10
                                        ShpPolygon.Legend = ">85 dB(A)"
                                End Select
                            Else
                                Select Case ValueP
                                    Case Is < 30
                                        ShpPolygon.Color_ID = 0
                                        ShpPolygon.Legend = "<35 dB(A)"
                                    Case 35
                                        ShpPolygon.Color_ID = 1
                                        ShpPolygon.Legend = ">35 <= 40 dB(A)"
                                    Case 40
                                        ShpPolygon.Color_ID = 2
                                        ShpPolygon.Legend = ">40 <= 45 dB(A)"
                                    Case 45
                                        ShpPolygon.Color_ID = 3
                                        ShpPolygon.Legend = ">45 <= 50 dB(A)"
                                    Case 50
                                        ShpPolygon.Color_ID = 4
                                        ShpPolygon.Legend = ">50 <= 55 dB(A)"
                                    Case 55
                                        ShpPolygon.Color_ID = 5
                                        ShpPolygon.Legend = ">55 <= 60 dB(A)"
                                    Case 60
                                        ShpPolygon.Color_ID = 6
                                        ShpPolygon.Legend = ">60 <= 65 dB(A)"
                                    Case 65
                                        ShpPolygon.Color_ID = 7
                                        ShpPolygon.Legend = ">65 <= 70 dB(A)"
                                    Case 70
                                        ShpPolygon.Color_ID = 8
                                        ShpPolygon.Legend = ">70 <= 75 dB(A)"
                                    Case 75
                                        ShpPolygon.Color_ID = 9
                                        ShpPolygon.Legend = ">75 <= 80 dB(A)"
                                    Case Is > 75
                                        ShpPolygon.Color_ID = 10
                                        ShpPolygon.Legend = ">85 dB(A)"
                                End Select
                            End If
                            ShapePolyList.Add(ShpPolygon)
                        ElseIf Shape.GetFirstPoint.X = Shape.GetLastPoint.X Or Shape.GetFirstPoint.Y = Shape.GetLastPoint.Y Then
                            Dim ShpPolygon As New Shp_Polygon
                            ShpPolygon.WTK = Shape.AsPolygon.ExportToWKT
                            ShpPolygon.Area = Shape.AsPolygon.Area
                            Dim ValueP As Integer = Shape.GetField("Z")
                            ShpPolygon.Value = ValueP
                            Dim X1 As Double
                            Dim Y1 As Double
                            Dim X2 As Double
                            Dim Y2 As Double
                            Dim X3 As Double
                            Dim Y3 As Double
                            Dim X4 As Double
                            Dim Y4 As Double
                            Dim MinValue As Double
                            Dim MaxValue As Double
                            ThickLine(Shape.GetFirstPoint.X, Shape.GetFirstPoint.Y, Shape.GetPoint(0, 1).X, Shape.GetPoint(0, 1).Y, eg.CELLSIZE + 1, X1, Y1, X2, Y2, X3, Y3, X4, Y4)
                            Try
                                If GisIsPointInsidePolygon(GisPoint(X1, Y1), Shape.AsPolygon) Then
                                    MinValue = eg.GridValueXY(X1, Y1)
                                Else
                                    MaxValue = eg.GridValueXY(X4, Y4)
                                End If
                                If GisIsPointInsidePolygon(GisPoint(X4, Y4), Shape.AsPolygon) Then
                                    MinValue = eg.GridValueXY(X4, Y4)
                                Else
                                    MaxValue = eg.GridValueXY(X1, Y1)
                                End If

                            Catch ex As Exception

                            End Try

                            ' Same two class tables as for closed lines, chosen by comparing the
                            ' level with the inside sample MinValue.
                            If ValueP >= MinValue Then
                                Select Case ValueP
                                    Case Is <= 35
                                        ShpPolygon.Color_ID = 0
                                        ShpPolygon.Legend = "<35 dB(A)"
                                    Case 40
                                        ShpPolygon.Color_ID = 1
                                        ShpPolygon.Legend = ">35 <= 40 dB(A)"
                                    Case 45
                                        ShpPolygon.Color_ID = 2
                                        ShpPolygon.Legend = ">40 <= 45 dB(A)"
                                    Case 50
                                        ShpPolygon.Color_ID = 3
                                        ShpPolygon.Legend = ">45 <= 50 dB(A)"
                                    Case 55
                                        ShpPolygon.Color_ID = 4
                                        ShpPolygon.Legend = ">50 <= 55 dB(A)"
                                    Case 60
                                        ShpPolygon.Color_ID = 5
                                        ShpPolygon.Legend = ">55 <= 60 dB(A)"
                                    Case 65
                                        ShpPolygon.Color_ID = 6
                                        ShpPolygon.Legend = ">60 <= 65 dB(A)"
                                    Case 70
                                        ShpPolygon.Color_ID = 7
                                        ShpPolygon.Legend = ">65 <= 70 dB(A)"
                                    Case 75
                                        ShpPolygon.Color_ID = 8
                                        ShpPolygon.Legend = ">70 <= 75 dB(A)"
                                    Case 80
                                        ShpPolygon.Color_ID = 9
                                        ShpPolygon.Legend = ">75 <= 80 dB(A)"
                                    Case Is > 80
                                        ShpPolygon.Color_ID = 10
                                        ShpPolygon.Legend = ">85 dB(A)"
                                End Select
                            Else
                                Select Case ValueP
                                    Case Is < 30
                                        ShpPolygon.Color_ID = 0
                                        ShpPolygon.Legend = "<35 dB(A)"
                                    Case 35
                                        ShpPolygon.Color_ID = 1
                                        ShpPolygon.Legend = ">35 <= 40 dB(A)"
                                    Case 40
                                        ShpPolygon.Color_ID = 2
                                        ShpPolygon.Legend = ">40 <= 45 dB(A)"
                                    Case 45
                                        ShpPolygon.Color_ID = 3
                                        ShpPolygon.Legend = ">45 <= 50 dB(A)"
                                    Case 50
                                        ShpPolygon.Color_ID = 4
                                        ShpPolygon.Legend = ">50 <= 55 dB(A)"
                                    Case 55
                                        ShpPolygon.Color_ID = 5
                                        ShpPolygon.Legend = ">55 <= 60 dB(A)"
                                    Case 60
                                        ShpPolygon.Color_ID = 6
                                        ShpPolygon.Legend = ">60 <= 65 dB(A)"
                                    Case 65
                                        ShpPolygon.Color_ID = 7
                                        ShpPolygon.Legend = ">65 <= 70 dB(A)"
                                    Case 70
                                        ShpPolygon.Color_ID = 8
                                        ShpPolygon.Legend = ">70 <= 75 dB(A)"
                                    Case 75
                                        ShpPolygon.Color_ID = 9
                                        ShpPolygon.Legend = ">75 <= 80 dB(A)"
                                    Case Is > 75
                                        ShpPolygon.Color_ID = 10
                                        ShpPolygon.Legend = ">85 dB(A)"
                                End Select
                            End If
                            ShapePolyList.Add(ShpPolygon)
                        End If
                    Next
                    Dim ShpComparer As New Shp_Polygon_Comparer
                    ' Sorts the list by area, largest first. For example, areas 1200, 500 and 80
                    ' are written to the area layer in that order.
                    ShapePolyList.Sort(ShpComparer)

                    Dim ShpLayer2 As New TGIS_LayerSHP
                    ShpLayer2.Name = LayerName.Text & "_ISO_AREA"
                    ShpLayer2.Path = LayerPath2
                    ' Color_ID and Pegel_In are stored as 255-character string fields, although
                    ' the structure holds them as Integer and String.
                    ShpLayer2.AddField("Value", TGIS_FieldType.Float, 0, 10)
                    ShpLayer2.AddField("Legend", TGIS_FieldType.String, 255, 0)
                    ShpLayer2.AddField("Color_ID", TGIS_FieldType.String, 255, 0)
                    ShpLayer2.AddField("Pegel_In", TGIS_FieldType.String, 255, 0)
                    ShpLayer2.DefaultShapeType = TGIS_ShapeType.Polygon
                    ShpLayer2.DefaultDimension = TGIS_DimensionType.XYZ
                    ShpLayer2.Build(LayerPath2, GridLayer.Extent, TGIS_ShapeType.Polygon, TGIS_DimensionType.XYZ)
                    Form1.GIS.Add(ShpLayer2)

                    For Each ShapePoly As Shp_Polygon In ShapePolyList
                        ' Each polygon's geometry is rebuilt from its WKT text, and its four
                        ' attributes are copied over.
                        Dim ShpLayer2Shape As TGIS_Shape = ShpLayer2.CreateShape(TGIS_ShapeType.Polygon)
                        ShpLayer2Shape.AddPart()
                        ShpLayer2Shape.ImportFromWKT(ShapePoly.WTK)
                        ShpLayer2Shape.SetField("Value", ShapePoly.Value)
                        ShpLayer2Shape.SetField("Color_ID", ShapePoly.Color_ID)
                        ShpLayer2Shape.SetField("Legend", ShapePoly.Legend)
                        ShpLayer2Shape.SetField("Pegel_In", ShapePoly.Pegel_In)
                    Next

                    ' Styling comes from DIN_18005_ISO_AREA.ini in the Styles folder under
                    ' application data. ParamsList is cleared first so that only the ini's
                    ' sections apply.
                    Dim Path3 As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Styles\DIN_18005_ISO_AREA.ini"
                    Dim Ini As New TGIS_Ini(ShpLayer2, Path3)
                    ShpLayer2.ParamsList.Clear()
                    ShpLayer2.ParamsList.LoadFromIni(Ini)
                    ' The line layer's entry is removed from LayerListe and from the map. The same
                    ' Layer variable is then refilled and added under the area layer's name, so
                    ' only the area layer stays registered.
                    If LayerV.LayerListe.ContainsKey(Layer.LayerName) Then
                        LayerV.LayerListe.Remove(Layer.LayerName)
                    End If
                    Form1.GIS.Delete(ShpLayer.Name)
                    Layer.LayerName = ShpLayer2.Name
                    Layer.LayerDateiname = ShpLayer2.Path
                    Layer.Objektart = Objektarten.Nicht_Zugewiesen
                    Layer.VerwendeInBerechnung = False
                    Layer.TatukLayerType = TatukLayerTypes.LayerSHP
                    LayerV.LayerListe.Add(Layer.LayerName, Layer)
                    Form1.GIS.Update()
                End If


            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Me.Close()
    End Sub

#End Region 'Methods

    ''' <summary>
    ''' Orders Shp_Polygon values by Area in descending order. A larger area returns -1 and so sorts
    ''' first, and equal areas return 0.
    ''' </summary>
    Public Class Shp_Polygon_Comparer
        Implements IComparer(Of Shp_Polygon)

        Public Function Compare(ByVal x As Shp_Polygon, ByVal y As Shp_Polygon) As Integer Implements System.Collections.Generic.IComparer(Of Shp_Polygon).Compare
            If Val(x.Area) > Val(y.Area) Then
                Return -1
            End If
            If Val(x.Area) < Val(y.Area) Then
                Return 1
            End If
            Return 0
        End Function
    End Class
    ''' <summary>
    ''' One area polygon waiting to be written. WTK holds the WKT text from ExportToWKT, Value the
    ''' contour level, Area the polygon area, Color_ID the class from 0 to 10, Legend its label, and
    ''' Pegel_In the averaged grid value sampled inside the polygon.
    ''' </summary>
    Public Structure Shp_Polygon
        Public WTK As String
        Public Value As Double
        Public Area As Double
        Public Color_ID As Integer
        Public Legend As String
        Public Pegel_In As String
    End Structure

End Class
