''' <summary>
''' A form that turns the vertices of the selected shapefile layer into a grid layer by way of an
''' external console program. Load fills the field list and proposes a grid name. Button2 writes
''' sampled points with the chosen field's value to a temporary xyz file, starts Terrain.exe and
''' enables Timer1. Timer1 reads the tool's output one line at a time until it ends, then copies,
''' corrects and imports the resulting .grd as a new layer. nProz, StdOut and Zeile are shared by
''' Button2, Timer1 and Button1, which stops the timer and kills the tool.
''' </summary>
Public Class ExternTerrain

    ''' <summary>
    ''' Standard output of the running tool, taken in Button2 and read and disposed by Timer1.
    ''' </summary>
    Private StdOut As IO.StreamReader
    ''' <summary>
    ''' Pending background line read; Nothing means no read is in flight, so the next tick starts
    ''' one.
    ''' </summary>
    Private Zeile As Threading.Tasks.Task(Of String)
    Private outPath As String = ""
    ''' <summary>
    ''' Created up front so Close and HasExited can be called before any tool has been started.
    ''' </summary>
    Private nProz As New Process
    Private Sub ExternTerrain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The form only works on shapefile layers; any other layer type shows a message and closes
        ' the form.
        ComboBox1.Items.Clear()

        LayerName.Text = ""

        'Load the shape
        If Funktionen.GetTatukLayerType(Form1.ALayerName) = "TGIS_LayerSHP" Then

            Dim temp_file As TatukGIS.NDK.TGIS_LayerVector
            Dim LFile As IO.FileInfo
            Dim tempString As String = LayerV.LayerListe.Item(Form1.ALayerName).LayerDateiname
            LFile = New IO.FileInfo(tempString)

            TextBox1.Text = ""
            ProgressBar1.Value = 0

            temp_file = CType(Form1.GIS.Get(Form1.ALayerName), TatukGIS.NDK.TGIS_LayerVector)

            'Get shape fields
            For i As Integer = 0 To temp_file.Fields.Count - 1 Step 1

                ' Field names are listed in the layer's field order, so index 0 is the first
                ' field.
                ComboBox1.Items.Add(temp_file.FieldInfo(i).NewName)

            Next i

            ' Preselecting the first field gives Button2 a value field without user action.
            If ComboBox1.Items.Count >= 1 Then

                ComboBox1.SelectedIndex = 0

            End If

            If LayerV.LayerListe.Item(Form1.ALayerName).Objektart = Umgebungslärm.Objektarten.Höhenlinien Then
                ' For contour layers the field mapped to "Z1_Abs" replaces the default choice.
                ComboBox1.SelectedItem = LayerV.LayerListe.Item(Form1.ALayerName).GetFeldName("Z1_Abs")
            End If

            ' The proposed grid name swaps the extension for "_Grid", e.g. "roads.shp" becomes
            ' "roads_Grid".
            LayerName.Text = LFile.Name.Replace(LFile.Extension, "_Grid")

        Else
            MsgBox("No Shape-Layer selected")

            Close()

        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        'Create Grid
        Dim Fortlaufend As Double

        Dim abstandEnde As Boolean

        ' Spacing at which points are placed along each segment of a shape.
        Dim Abst As Double = Convert.ToDouble(Abstand.Value)

        Dim RasterW As Integer
        Dim KoordRes As Integer

        Dim XWert As Double
        Dim YWert As Double


        If Funktionen.GetTatukLayerType(Form1.ALayerName) = "TGIS_LayerSHP" Then

            Dim temp_file As TatukGIS.NDK.TGIS_LayerSHP = CType(Form1.GIS.Get(Form1.ALayerName), TatukGIS.NDK.TGIS_LayerSHP)
            Dim res As Integer
            Dim LFile As IO.FileInfo
            Dim ComLines As String
            Dim MyComLine As String
            Dim point As TatukGIS.NDK.TGIS_Point
            Dim tempString As String = LayerV.LayerListe.Item(Form1.ALayerName).LayerDateiname
            LFile = New IO.FileInfo(tempString)

            Dim Shape As TatukGIS.NDK.TGIS_Shape

            Dim contours As IO.StreamWriter

            Dim Grid As String

            Dim FieldValue As String = ""

            ' The finished layer is registered under "<name>.grd", so an existing key with that
            ' name would collide at the end.
            If LayerV.LayerListe.ContainsKey(LayerName.Text & ".grd") = True Then
                MsgBox("Please rename the Layer-Name", MsgBoxStyle.Critical)
                Exit Sub
            End If

            TextBox1.Text = "Prepare grid calculation." & Chr(13) & Chr(10)
            Try
                ' The temp folder under the user's application data holds both the xyz input and
                ' the tool's grid output; if it can't be created, the click ends silently.
                If IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp") = False Then
                    IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp")
                End If
            Catch ex1 As Exception

                Exit Sub

            End Try

            ' Each run overwrites the previous xyz file.
            contours = New IO.StreamWriter(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\tmpxyz.xyz")
            Try

                point = New TatukGIS.NDK.TGIS_Point

                Application.DoEvents()

                If IsNothing(ComboBox1.SelectedItem) = False Then
                    ' With no field selected, FieldValue stays empty and that empty name is passed
                    ' to GetField.
                    FieldValue = ComboBox1.SelectedItem
                End If

                RasterW = Convert.ToInt32(RasterWidth.Value)
                res = 0

                ' Starts an iteration over every shape in the layer's full extent; FindNext at the
                ' loop end advances it.
                Shape = temp_file.FindFirst(temp_file.Extent, "", Nothing, "", True)

                Dim numPoints As Integer
                Dim GridSegment As String

                While Not (Shape Is Nothing)

                    ' Only part 0 of each shape is read; numPoints is its last vertex index.
                    numPoints = Shape.GetPartSize(0) - 1
                    GridSegment = Convert.ToString(Shape.GetField(FieldValue), System.Globalization.CultureInfo.InvariantCulture)


                    For pointer As Integer = 0 To numPoints Step 1

                        ' Shapes with several vertices are resampled segment by segment; a
                        ' single-vertex shape is written as-is.
                        If numPoints > 0 Then

                            Fortlaufend = 0
                            abstandEnde = False

                            ' Pointer 0 writes nothing; each later pointer samples the segment
                            ' from the previous vertex. KoordInAbstand sets abstandEnde once the
                            ' distance passes the segment end. With Abst 10 on a 25 m segment, it
                            ' is asked for points at 10, 20, 30 and so on until it reports the
                            ' end.
                            If pointer > 0 Then

                                Do
                                    Fortlaufend = Fortlaufend + Abst

                                    KoordRes = Rechenkern.Geometrie.KoordInAbstand(Fortlaufend, Shape.GetPoint(0, pointer - 1).X, Shape.GetPoint(0, pointer - 1).Y, Shape.GetPoint(0, pointer).X, Shape.GetPoint(0, pointer).Y, XWert, YWert, abstandEnde)

                                    ' Each line is "x,y,value" rounded to 0.1 m; the numbers use a
                                    ' dot as decimal separator, so the comma delimiter splits the
                                    ' fields.
                                    contours.WriteLine(Math.Round(XWert, 1).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Math.Round(YWert, 1).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & GridSegment)
                                    ' res counts every written line and is passed to the tool as
                                    ' the number of input points.
                                    res = res + 1

                                Loop Until abstandEnde = True

                            End If

                        Else

                            ' A single-vertex shape contributes its vertex directly.
                            contours.WriteLine(Math.Round(Shape.GetPoint(0, pointer).X, 1).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & Math.Round(Shape.GetPoint(0, pointer).Y, 1).ToString(System.Globalization.CultureInfo.InvariantCulture) & "," & GridSegment)
                            res = res + 1

                        End If

                    Next pointer

                    Shape = temp_file.FindNext
                End While

            Finally
                ' The writer is closed before the tool starts, so the file is complete on disk.
                contours.Close()
            End Try
            ProgressBar1.Value = 0

            'Call console program "Terrain"

            ComLines = ""
            ' First argument: the quoted application data folder with forward slashes.
            ComLines = Chr(34)
            ComLines += My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
            ComLines += Chr(34)
            ComLines = ComLines.Replace("\", "/")


            MyComLine = ""
            MyComLine = Chr(34)
            ' Third argument: the quoted output file, e.g. "temp\roads_Grid.grd".
            MyComLine += "temp\" + LayerName.Text + ".grd"
            MyComLine += Chr(34)

            ' Second argument, e.g. raster width 5 and 1200 points gives "5;5;1200" in quotes.
            Grid = Chr(34) & RasterW & ";" & RasterW & ";" & res & Chr(34)

            Try
                ' The handle of any previous run is released before a new process object is made.
                nProz.Close()
                nProz = New System.Diagnostics.Process

                ' A reader left from an earlier run, with its line still being read, is released
                ' before the new one is taken.
                If IsNothing(StdOut) = False Then
                    StdOut.Dispose()
                End If
                Zeile = Nothing

                nProz.StartInfo.FileName = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Terrain.exe"
                nProz.StartInfo.Arguments = ComLines & " " & Grid & " " & MyComLine
                ' Redirecting output requires UseShellExecute to be False; the redirected stream
                ' is what Timer1 parses.
                nProz.StartInfo.RedirectStandardOutput = True
                nProz.StartInfo.UseShellExecute = False
                nProz.StartInfo.CreateNoWindow = True
                nProz.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
                nProz.Start()

                StdOut = nProz.StandardOutput()
                ' From here on, progress and completion are driven entirely by Timer1.
                Timer1.Enabled = True

            Catch ex57 As Exception

                MsgBox(ex57.Message & " -1-")

            End Try

        Else
            MsgBox("No Shape-Layer Selected!")

            Close()

        End If


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        'Kill Console program

        Timer1.Enabled = False

        If IsNothing(nProz) = False Then

            Try
                ' HasExited throws InvalidOperationException when no process was ever started,
                ' which the catch absorbs.
                If nProz.HasExited = False Then
                    nProz.Kill()
                End If
            Catch exNoProcess As InvalidOperationException
                'No process was started or it has already ended
            End Try

            nProz.Close()

            Close()
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Starts non-empty so that an error in the first block never triggers the import in the
        ' second; only a finished read returning Nothing does.
        Dim lLine As String = ""

        Try

            Dim tempString As String
            Dim prozent As Integer

            ' One line is read per tick, so the tool's output is consumed at the timer's rate.
            ' The line is read in the background: a tick before the tool has written it leaves the
            ' form free (and Exit Calculation usable); Nothing marks the end of the tool's output.
            If IsNothing(Zeile) Then Zeile = StdOut.ReadLineAsync()
            ' Exit Sub skips the completion block too, so an unfinished read leaves everything for
            ' a later tick.
            If Not Zeile.IsCompleted Then Exit Sub
            lLine = Zeile.Result
            Zeile = Nothing
            ' End of output leaves lLine as Nothing, which the second block takes as the signal to
            ' import.
            If IsNothing(lLine) Then Exit Try
            tempString = lLine

            If tempString.Contains("Calc:") = True Then

                ' A line like "Calc:42" sets the bar to 42. A non-number or a value outside the
                ' bar's range throws, which stops the timer and skips the import.
                prozent = Convert.ToInt32(tempString.Replace("Calc:", ""))


                ProgressBar1.Value = prozent

            Else

                ' Any other line is appended to the log box.
                TextBox1.Text += tempString & Chr(13) & Chr(10)

            End If
        Catch Fehler As Exception

            Timer1.Enabled = False

            MsgBox(Fehler.Message)

        End Try

        Try

            If IsNothing(lLine) Then

                Timer1.Enabled = False
                nProz.Close()
                ' Process and reader are released before the grid is used, so a later Button2
                ' starts fresh.
                StdOut.Dispose()

                Try
                    'Copy grid to project folder
                    If IO.File.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\temp\" + LayerName.Text + ".grd") = True Then
                        ' Overwrites a grid of the same name in the project grid folder.
                        IO.File.Copy(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData + "\temp\" + LayerName.Text + ".grd", ProjSetup.General.PathToGridFolder + "\" + LayerName.Text + ".grd", True)

                    End If

                Catch ex As Exception

                    MsgBox(ex.Message)
                    ' On a failed copy the form stays open with the timer stopped.
                    Exit Sub

                End Try


                ' If the tool produced no grid, nothing is imported and the form stays open.
                If IO.File.Exists(ProjSetup.General.PathToGridFolder + "\" + LayerName.Text + ".grd") = True Then

                    TextBox1.Text += "Create Layer" & Chr(13) & Chr(10)

                    'Create and import Layer
                    Dim Extent As TatukGIS.NDK.TGIS_Extent = New TatukGIS.NDK.TGIS_Extent

                    Dim myLayerG As New TatukGIS.NDK.TGIS_LayerGRD

                    myLayerG.Path = ProjSetup.General.PathToGridFolder + "\" + LayerName.Text + ".grd"

                    Dim LFile1 As New IO.FileInfo(myLayerG.Path)

                    myLayerG.Name = LFile1.Name

                    myLayerG.Open()

                    Dim GridInfo1 As New GridInfo(myLayerG.Path)

                    ' The grid file is corrected after opening. A second GridInfo then reads the
                    ' extent from the corrected file.
                    GridInfo1.CorrectGridFile()

                    Dim EXtent1 As New TatukGIS.NDK.TGIS_Extent

                    Dim GridInfo As New GridInfo(myLayerG.Path)

                    GridInfo.CalcXYExtent()

                    EXtent1.XMin = GridInfo.XMin
                    EXtent1.XMax = GridInfo.XMax
                    EXtent1.YMin = GridInfo.YMin
                    EXtent1.YMax = GridInfo.YMax

                    ' The computed extent is set explicitly before RecalcExtent, and the map then
                    ' zooms to it.
                    myLayerG.Extent = EXtent1

                    myLayerG.RecalcExtent()

                    Form1.GIS.Add(myLayerG)
                    Form1.GIS.VisibleExtent = myLayerG.Extent

                    Form1.GIS.Update()
                    Form1.GIS_Legend.Update()


                    Dim NewLayer As New Layer

                    NewLayer.LayerName = myLayerG.Name
                    NewLayer.LayerDateiname = myLayerG.Path

                    ' Both branches currently give Gelände.
                    Select Case LayerV.LayerListe.Item(Form1.ALayerName).Objektart

                        Case Umgebungslärm.Objektarten.Höhenlinien

                            NewLayer.Objektart = Objektarten.Gelände

                        Case Else

                            NewLayer.Objektart = Objektarten.Gelände

                    End Select

                    ' Registered under the file name, e.g. "roads_Grid.grd", which is the key
                    ' Button2 checks for clashes.
                    LayerV.LayerListe.Add(NewLayer.LayerName, NewLayer)

                    Close()

                End If

            End If
        Catch Fehler As Exception

            Timer1.Enabled = False

            MsgBox(Fehler.Message)

        End Try
    End Sub

End Class
