Imports System.Math
Imports System.IO
Imports System.Threading
Imports TatukGIS.NDK
Imports TatukGIS.NDK.TGIS_Utils

Public Class CreateTerrain

   ''' <summary>
   ''' The Terrain.exe process started by CreateGrid; both reader threads read its redirected
   ''' streams, so it must be started before they are.
   ''' </summary>
   Dim m_Process As Process
   Dim m_OutputThread As Thread
   Dim m_ErrorThread As Thread
   ''' <summary>
   ''' The most recent line received from the external process, written by AddText on a reader
   ''' thread and read by IncProgressBar or AddTextToTextBox on the UI thread.
   ''' </summary>
   Dim m_strTextToAdd As String
   ''' <summary>
   ''' Serialises AddText between the output and error threads so one thread cannot overwrite
   ''' m_strTextToAdd before the UI thread has consumed it.
   ''' </summary>
   Private ReadOnly m_TextLock As New Object
   Private ErgPath As String = ""
   ''' <summary>
   ''' Set by the caller before the form loads; the value "Messwertinterpolation" makes the load
   ''' handler preset the raster width to 2.
   ''' </summary>
   Public Modus As String = ""


   ''' <summary>
   ''' Reads standard error line by line on its own thread and forwards every non-empty line to
   ''' AddText.
   ''' </summary>
   Private Sub StreamError()
      Dim textAux As String
      textAux = m_Process.StandardError.ReadLine
      Try
         ' A string length is never negative, so this loop ends only through the EndOfStream check
         ' or through an exception, which the empty Catch discards.
         While textAux.Length >= 0
            If textAux.Length <> 0 Then AddText(textAux)

            If m_Process.StandardError.EndOfStream Then Return
            textAux = m_Process.StandardError.ReadLine
         End While
      Catch
      End Try

   End Sub

   ''' <summary>
   ''' Reads standard output on its own thread; when the stream ends ReadLine returns Nothing,
   ''' reading its Length throws, and the Catch is the path that calls Ende_Berechnung to move the
   ''' finished grid.
   ''' </summary>
   Private Sub StreamOutput()
      Dim textAux As String
      textAux = m_Process.StandardOutput.ReadLine

      Try
         While textAux.Length >= 0
            ' Empty lines are dropped here, so only text or progress values reach the UI.
            If textAux.Length <> 0 Then AddText(textAux)
            textAux = m_Process.StandardOutput.ReadLine
         End While
      Catch
         ' Any exception in this loop, including the one at end of stream, leads to the grid being
         ' moved, so the move happens once per run when the output stream is exhausted.
         Ende_Berechnung(True)
      End Try
   End Sub

   ''' <summary>
   ''' Called from the reader threads; lines containing "Calc:" are treated as progress values and
   ''' all other lines are appended to the text box.
   ''' </summary>
   Private Sub AddText(ByVal strText As String)
      ' Invoke blocks until the UI thread has run the delegate, so holding the lock across it
      ' guarantees the delegate still sees the line stored here.
      SyncLock m_TextLock
         m_strTextToAdd = strText

         If m_strTextToAdd.Contains("Calc:") Then
            Me.Invoke(New MethodInvoker(AddressOf IncProgressBar))

         Else
            Me.Invoke(New MethodInvoker(AddressOf AddTextToTextBox))
         End If
      End SyncLock

   End Sub


   ''' <summary>
   ''' Only a True argument does anything; CopyFile is marshalled to the UI thread so its message
   ''' box and file work run there, and any exception from Invoke or from CopyFile is discarded.
   ''' </summary>
   Private Sub Ende_Berechnung(ByVal _ende As Boolean)
      If _ende Then
         Try
            Me.Invoke(New MethodInvoker(AddressOf CopyFile))
         Catch ex As Exception

         End Try
      End If
   End Sub

   ''' <summary>
   ''' Moves the temporary terraingrid.grd produced by Terrain.exe to TerrainGrid.grd in the
   ''' project's grid folder.
   ''' </summary>
   Private Sub CopyFile()
      Dim pfadTemp As String

      pfadTemp = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\terraingrid.grd"

      ' If a grid already exists the user is asked first; answering No leaves both the old grid
      ' and the temporary file in place.
      If My.Computer.FileSystem.FileExists(ProjSetup.General.PathToGridFolder & "\TerrainGrid.grd") Then
         If MsgBox("Overwrite the existing file?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            My.Computer.FileSystem.MoveFile(pfadTemp, ProjSetup.General.PathToGridFolder & "\TerrainGrid.grd", True)
         End If
      Else
         ' When the target does not exist the move is done without the overwrite flag; a missing
         ' temporary file makes MoveFile throw, which reaches the caught Invoke in
         ' Ende_Berechnung.
         My.Computer.FileSystem.MoveFile(pfadTemp, ProjSetup.General.PathToGridFolder & "\TerrainGrid.grd")
      End If


   End Sub

   ''' <summary>
   ''' Turns a progress line into a bar value by removing the "Calc:" marker and parsing the rest,
   ''' for example "Calc:42" gives 42.
   ''' </summary>
   Private Sub IncProgressBar()
      Try
         Dim textToNumber As Integer

         ' Text that is not an integer, or a number outside the bar's Minimum to Maximum range,
         ' throws and is ignored, leaving the bar unchanged.
         textToNumber = Convert.ToInt32(m_strTextToAdd.Replace("Calc:", ""))
         ProgressBar1.Value = textToNumber
      Catch ex As Exception

      End Try
   End Sub

   ''' <summary>
   ''' Appends the current line with a line break and moves the caret to the end so the newest
   ''' output stays at the end of the text.
   ''' </summary>
   Private Sub AddTextToTextBox()
      TextBox1.AppendText(m_strTextToAdd & vbCrLf)
      TextBox1.SelectionStart = TextBox1.Text.Length
   End Sub

#Region "Public Variables"
   ''' <summary>
   ''' One breakline segment of Button1_Click with both 3D end points; Schnittpunkt marks it to be
   ''' left out after the crossing test and Böschung marks it as coming from a slope layer.
   ''' </summary>
   Structure Segment
      Dim x1, y1, z1, x2, y2, z2 As Double
      Dim Schnittpunkt As Boolean
      Dim Böschung As Boolean
   End Structure
#End Region

   ''' <summary>
   ''' Requires a project; the button is disabled so a second asynchronous run cannot start while
   ''' Terrain.exe is still working, and only the load handler enables it again.
   ''' </summary>
   Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Create_Grid.Click
      If IsNothing(ProjSetup.General.ProjectName) Then Exit Sub

      Create_Grid.Enabled = False
      CreateGrid()
   End Sub

   Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
      ' Closing with Cancel leaves any already started Terrain.exe and its reader threads running.
      Me.DialogResult = Windows.Forms.DialogResult.Cancel
      Me.Close()
   End Sub

#Region "Another Form"
   Public Sub Init_Window()

   End Sub
#End Region

#Region "Form_Load"
   ''' <summary>
   ''' Sets German captions when the language is German, enables the interpolation button, fills the
   ''' layer list and the view selector, and resets the output controls.
   ''' </summary>
   Private Sub CreateTerrain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
      If Sprache = Sprachen.deutsch Then
         Me.Text = "Erstelle Gelände"
         Label2.Text = "Gelände Layer:"
         Button1.Text = "Start"
         Create_Grid.Text = "Erstelle Grid"
         GroupBox1.Text = "Erstelle Gelände"
         GroupBox2.Text = "Erstelle Grid"
         CheckBox1.Text = "Beseitige Schnittpunkte"
         CheckBox2.Text = "Punkt Triangulation"
         Button1.Text = "Erstelle Gelände"
         Label49.Text = "Berechne Gelände nur innerhalb des Views:"
         Label1.Text = "Raster (m):"
      End If

      ' The module status for measurement interpolation decides the initial state of Button2.
      Dim Validation As New Rechenkern.Modul_Validation("/MAPANDGIS")
      Dim status As Rechenkern.Modul.Status = Validation.get_Modul_Status("Messwertinterpolation")
      If status = Rechenkern.Modul.Status.Voll_Version Then
         Button2.Enabled = True
      Else
         Button2.Enabled = False
      End If

      If Modus = "Messwertinterpolation" Then
         ' Measurement interpolation starts with a raster width of 2 instead of the designer's
         ' value.
         Me.NumericUpDown1.Value = 2
      End If
      Button2.Enabled = True
      ' The list is rebuilt on every load, so checks reflect each layer's VerwendeInBerechnung
      ' flag rather than earlier selections.
      CheckedListBox1.Items.Clear()
      TextBox1.Text = ""
      Create_Grid.Enabled = True
      ProgressBar1.Value = 0

      ' ###################################################################
      '  Layer-Listbox
      ' ===================================================================

      For Each l_kvp As KeyValuePair(Of String, Layer) In LayerV.LayerListe
         ' Only height-related layer kinds are offered; each is pre-checked according to its
         ' VerwendeInBerechnung flag.
         Select Case l_kvp.Value.Objektart

            Case Objektarten.Hoehenpunkte
               Me.CheckedListBox1.Items.Add(l_kvp.Value.LayerName, l_kvp.Value.VerwendeInBerechnung)

            Case Objektarten.Höhenlinien
               Me.CheckedListBox1.Items.Add(l_kvp.Value.LayerName, l_kvp.Value.VerwendeInBerechnung)

            Case Objektarten.Böschung
               Me.CheckedListBox1.Items.Add(l_kvp.Value.LayerName, l_kvp.Value.VerwendeInBerechnung)

            Case Objektarten.Gelände
               Me.CheckedListBox1.Items.Add(l_kvp.Value.LayerName, l_kvp.Value.VerwendeInBerechnung)

            Case Objektarten.Messpunkt
               Me.CheckedListBox1.Items.Add(l_kvp.Value.LayerName, l_kvp.Value.VerwendeInBerechnung)

            Case Objektarten.Nicht_Zugewiesen
               ' Unassigned layers are offered only when they are TGIS_LayerDGN layers, and they
               ' start unchecked.
               If Funktionen.GetTatukType(l_kvp.Value.LayerName, False) = "TGIS_LayerDGN" Then
                  Me.CheckedListBox1.Items.Add(l_kvp.Value.LayerName, False)
               End If

         End Select
      Next

      Dim kvp As KeyValuePair(Of String, ViewClass)

      Me.cmbView.Items.Clear()
      ' The blank first entry means no view restriction; the calculation code tests SelectedIndex
      ' > 0 before using a view.
      Me.cmbView.Items.Add("")
      For Each kvp In ProjSetup.ViewList
         Me.cmbView.Items.Add(kvp.Key)
      Next

   End Sub
#End Region

#Region "Create Grid"
   ''' <summary>
   ''' Writes one "x,y,z" line per height sample of the checked layers to AppData\temp\terrain.xyz,
   ''' counts the lines in i_pos, then starts Terrain.exe on that file and returns without waiting;
   ''' results arrive through StreamOutput and CopyFile.
   ''' </summary>
   Private Sub CreateGrid()
      ProjSetup.Terrain = New TerrainSetup

      Dim r As Double
      Dim Layer1 As TGIS_LayerSHP
      Dim i_pos As Integer
      Dim endFlag As Boolean
      Dim _ext_ As TGIS_Extent
      Dim Feature_n As Double
      Dim _xyz_String As String
      Dim offset As Double
      Dim Grid_Datei As String
      Dim n As TGIS_Point
      Dim RasterW As Integer
      Dim result As Integer
      Dim _line As TGIS_Shape
      Dim x_new, y_new As Double
      Dim Writer As StreamWriter
      Dim Aufruf1 As String
      Dim n_Point3D As TGIS_Point3D
      Dim _extFlag As Boolean
      Dim MaxValue As Double
      Dim Z_Value As Double

      For Each UsedLayer As String In Me.CheckedListBox1.CheckedItems
         ' A checked name is used only if it is still a key of LayerListe, and the stored name is
         ' the layer's LayerName.
         If LayerV.LayerListe.ContainsKey(UsedLayer) Then ProjSetup.Terrain.UsedLayerNames.Add(LayerV.LayerListe(UsedLayer).LayerName)
      Next

      ' Height offset from the second numeric field; in this method it is added only to the Z of
      ' DGN vertices.
      offset = CDbl(Me.NumericUpDown2.Value)

      ' A chosen view restricts only the DGN layers here; the other layer kinds are searched over
      ' their full extent.
      If cmbView.SelectedIndex > 0 Then
         _extFlag = True
         Dim vw As ViewClass = ProjSetup.ViewList(cmbView.SelectedItem.ToString)
         _ext_ = GisExtent(vw.Extent.XMin, vw.Extent.YMin, vw.Extent.XMax, vw.Extent.YMax)
      End If

      ' The raster width is passed to Terrain.exe twice, as the X and Y cell size argument.
      RasterW = Convert.ToInt32(Me.NumericUpDown1.Value)
      MaxValue = 0.0
      ' Spacing in map units at which slope lines are resampled below.
      Feature_n = 5

      Try
         If Not IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp") Then
            IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp")
         End If
      Catch ex As Exception
         ' If the temp folder cannot be created the method returns quietly, with the Create_Grid
         ' button still disabled.
         Exit Sub
      End Try

      ' The writer is created before the Try so the Finally can always close it; an exception
      ' inside still leaves the method after the file is closed.
      Writer = New StreamWriter(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\terrain.xyz")
      n = Nothing
      i_pos = 0
      Try

      ' Prepare with inverted extremes lets the first real coordinate replace each bound.
      ProjSetup.Terrain.Extent.Prepare(Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue)

      For Each layername As String In ProjSetup.Terrain.UsedLayerNames

         Dim actLayer As Layer = LayerV.LayerListe(layername)

         Select Case actLayer.Objektart

            Case Objektarten.Hoehenpunkte
               ' Z_Abs names the attribute that holds the absolute height; an empty name means the
               ' layer has no height and is skipped.
               Dim Hoehe As String = actLayer("Z_Abs")

               If Hoehe <> "" Then
                  Layer1 = Form1.GIS.Get(actLayer.LayerName)

                  TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
                  Application.DoEvents()

                  ' Every point shape of the layer is visited; only its first vertex is written,
                  ' with X and Y rounded to 0.1 and the height text copied unchanged.
                  _line = Layer1.FindFirst(Layer1.Extent)
                  While Not _line Is Nothing
                     Dim Z_Max As String = CStr(_line.GetField(Hoehe))

                     ' MaxValue is only tracked here; Val reads the leading number, so a
                     ' non-numeric height counts as 0.
                     If Val(Z_Max) > MaxValue Then
                        MaxValue = Val(Z_Max)
                     End If

                     Writer.WriteLine(Round(_line.GetPoint(0, 0).X, 1) & "," & Round(_line.GetPoint(0, 0).Y, 1) & "," & Z_Max)
                     i_pos = i_pos + 1

                     _line = Layer1.FindNext
                  End While
               End If

            Case Objektarten.Höhenlinien
               Dim Hoehe As String = actLayer("Z1_Abs")

               If Hoehe <> "" Then
                  Layer1 = Form1.GIS.Get(actLayer.LayerName)

                  TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
                  Application.DoEvents()

                  _line = Layer1.FindFirst(Layer1.Extent)
                  While Not _line Is Nothing
                     ' NumPoints is the index of the last vertex of the first part, so the loop
                     ' below covers every vertex of that part.
                     Dim NumPoints As Integer = _line.GetNumPoints - 1
                     Dim Z_Max As String = CStr(_line.GetField(Hoehe))

                     If Val(Z_Max) > MaxValue Then
                        MaxValue = Val(Z_Max)
                     End If

                     For i As Integer = 0 To NumPoints
                        ' Contour vertices are written unrounded, each with the line's single
                        ' attribute height.
                        Writer.WriteLine(_line.GetPoint(0, i).X & "," & _line.GetPoint(0, i).Y & "," & Z_Max)
                        i_pos = i_pos + 1
                     Next

                     _line = Layer1.FindNext
                  End While
               End If

            Case Objektarten.Böschung
               ' Slope lines interpolate between the shoulder height Z1_Abs and the foot height
               ' Z2_Abs; a missing foot field falls back to the shoulder, giving a constant
               ' height.
               Dim Schulter As String = actLayer("Z1_Abs")
               Dim Fuss As String = actLayer("Z2_Abs")

               If Schulter <> "" Then
                  If Fuss = "" Then Fuss = Schulter
                  Layer1 = Form1.GIS.Get(actLayer.LayerName)

                  TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
                  Application.DoEvents()

                  _line = Layer1.FindFirst(Layer1.Extent)
                  While Not _line Is Nothing
                     Dim NumPoints As Integer = _line.GetNumPoints - 1
                     Dim z1 As String = CStr(_line.GetField(Schulter))
                     Dim z2 As String = CStr(_line.GetField(Fuss))
                     Dim rStart As Double = 0

                     If Val(z1) > MaxValue Then
                        MaxValue = Val(z1)
                     End If

                     ' For a line with several vertices, each edge from vertex i-1 to i is
                     ' resampled every Feature_n units, so vertex 0 itself is not written and
                     ' sampling starts 5 units along the first edge.
                     For i As Integer = 0 To NumPoints
                        If NumPoints > 0 Then
                           r = 0
                           endFlag = False
                           If i > 0 Then
                              ' r grows by 5 per step until KoordInAbstand sets endFlag for this
                              ' edge; the height is interpolated with rStart + r, the distance
                              ' along the whole line, and its total length.
                              Do
                                 r = r + Feature_n
                                 result = Rechenkern.Geometrie.KoordInAbstand(r, _line.GetPoint(0, i - 1).X, _line.GetPoint(0, i - 1).Y, _line.GetPoint(0, i).X, _line.GetPoint(0, i).Y, x_new, y_new, endFlag)
                                 Rechenkern.Geometrie.hAufLinie_inAbst(rStart + r, _line.Length, CDbl(z1), CDbl(z2), Z_Value)
                                 Writer.WriteLine(Round(x_new, 1) & "," & Round(y_new, 1) & "," & Z_Value)
                                 i_pos = i_pos + 1
                              Loop Until endFlag
                              ' rStart carries the length of all finished edges, so with edges of
                              ' 12 and 8 units the second edge's samples are taken at 12 + 5, 12 +
                              ' 10 and so on.
                              rStart = rStart + GisLineLength(_line.GetPoint(0, i - 1), _line.GetPoint(0, i))
                           End If
                        Else
                           ' A single-vertex slope shape is written as one point with the shoulder
                           ' height.
                           Writer.WriteLine(Round(_line.GetPoint(0, i).X, 1) & "," & Round(_line.GetPoint(0, i).Y, 1) & "," & z1)
                           i_pos = i_pos + 1
                        End If
                     Next

                     _line = Layer1.FindNext
                  End While
               End If

            Case Objektarten.Gelände
               TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
               Application.DoEvents()
               ' Terrain grid layers are read from their file; every cell becomes one point.
               Dim _Grid As New GridInfo(actLayer.LayerDateiname)
               _Grid.CalcXYExtent()
               _Grid.ReadValues()

               Dim cellsize As Double = _Grid.CELLSIZE1
               ' Subtracting half a cell turns the lower-left cell centre into the grid's corner,
               ' so points lie at cell corners: cellsize 10 and XLLCENTER 105 give llx 100 and
               ' column 3 at x 130.
               Dim llx As Double = _Grid.XLLCENTER1 - cellsize / 2
               Dim lly As Double = _Grid.YLLCENTER1 - cellsize / 2
               Dim NCOLS As Integer = _Grid.NCOLS1 - 1
               Dim NROWS As Integer = _Grid.NROWS1 - 1
               Dim No_Data_Value As Double = _Grid.NODATA_VALUE1

               Dim Elevation As Single
               Dim Y_pos As Double
               For y As Integer = 0 To NROWS
                  Y_pos = lly + y * cellsize
                  For x As Integer = 0 To NCOLS
                     Elevation = _Grid.Values(x, y)
                     ' No-data cells are written with the project base height instead of being
                     ' skipped.
                     If Elevation = No_Data_Value Then
                        Elevation = ProjSetup.General.BasicH
                     End If

                     If Elevation > MaxValue Then
                        MaxValue = Elevation
                     End If

                     Writer.WriteLine(Round(llx + x * cellsize, 1) & "," & Round(Y_pos, 1) & "," & Elevation)
                     i_pos = i_pos + 1
                  Next
               Next

            Case Objektarten.Nicht_Zugewiesen 'Triangulation-Type
               Dim dgnLayer As TGIS_LayerDGN = Form1.GIS.Get(actLayer.LayerName)

               TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
               Application.DoEvents()
               ' Without a chosen view the DGN layer is searched over its own extent.
               If Not _extFlag Then
                  _ext_ = dgnLayer.Extent
               End If
               dgnLayer = Form1.GIS.Get(actLayer.LayerName)

               TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
               Application.DoEvents()

               _line = dgnLayer.FindFirst(_ext_)
               While Not _line Is Nothing
                  Dim NumPoints As Integer = _line.GetNumPoints - 1

                  For i As Integer = 0 To NumPoints
                     n_Point3D = _line.GetPoint3D(0, i)

                     If Val(n_Point3D.Z) > MaxValue Then
                        MaxValue = Val(n_Point3D.Z)
                     End If

                     ' DGN coordinates are rounded to 0.1 and the height offset is added to Z,
                     ' while MaxValue compares the Z without the offset.
                     Writer.WriteLine(Round(n_Point3D.X, 1) & "," & Round(n_Point3D.Y, 1) & "," & n_Point3D.Z + offset)
                     i_pos = i_pos + 1
                  Next

                  _line = dgnLayer.FindNext
               End While

         End Select
      Next

      Finally
         Writer.Close()
         Writer.Dispose()
      End Try

      ' The embedded Terrain.exe is written to the user's application data folder on every run,
      ' replacing any earlier copy.
      My.Computer.FileSystem.WriteAllBytes(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Terrain.exe", My.Resources.Terrain, False)

      _xyz_String = ""
      ' Paths are wrapped in double quotes so spaces survive the command line, and backslashes
      ' become forward slashes, for example "C:/…/temp/terrain.xyz".
      _xyz_String = Chr(34)
      _xyz_String = _xyz_String & My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\terrain.xyz"
      _xyz_String = _xyz_String & Chr(34)
      _xyz_String = _xyz_String.Replace("\", "/")

      Grid_Datei = ""
      Grid_Datei = Chr(34)
      Grid_Datei = Grid_Datei & My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\terraingrid.grd"
      Grid_Datei = Grid_Datei & Chr(34)
      Grid_Datei = Grid_Datei.Replace("\", "/")

      ' The middle argument has the form width;width;count, for example raster 5 and 1200 written
      ' lines give "5;5;1200"; i_pos must match the number of lines written.
      Aufruf1 = RasterW & ";" & RasterW & ";" & i_pos

      Try
         m_Process = New Process

         ' UseShellExecute must be False for stream redirection to work, and CreateNoWindow keeps
         ' a console window from appearing.
         With m_Process.StartInfo
            .FileName = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Terrain.exe"
            .Arguments = _xyz_String & " " & Aufruf1 & " " & Grid_Datei
            .UseShellExecute = False
            .CreateNoWindow = True
            .RedirectStandardOutput = True
            .RedirectStandardError = True
            .RedirectStandardInput = True
         End With
         m_Process.Start()

         ' Standard output and error are drained on separate threads so that neither pipe buffer
         ' fills up and stalls the process while the UI stays responsive.
         m_OutputThread = New Thread(New ThreadStart(AddressOf StreamOutput))
         m_OutputThread.Start()

         m_ErrorThread = New Thread(New ThreadStart(AddressOf StreamError))
         m_ErrorThread.Start()

      Catch ex As Exception
         ' Start failures are shown with the " -1-" suffix; the Create_Grid button then stays
         ' disabled.
         MsgBox(ex.Message & " -1-")
      End Try

   End Sub
#End Region

#Region "Create Grid out of xyz-File"
   ''' <summary>
   ''' Converts an existing xyz text file into a normalised terrain.xyz, runs Terrain.exe
   ''' synchronously to produce temp\importgrid.grd, and returns True only if that file exists
   ''' afterwards.
   ''' </summary>
   Public Function CreateGrid_from_xyz(ByVal _pfad As String, ByVal utm_flag As Boolean, ByVal _ext As TGIS_Extent, ByVal _extFlag As Boolean, ByVal RasterW As Integer) As Boolean

      Dim _xyz_String As String
      Dim xyz_line As String
      Dim i_pos As Integer
      Dim a_str() As String
      Dim n As TGIS_Point
      Dim Writer As IO.StreamWriter
      Dim Reader As StreamReader
      ' Fields may be separated by commas, spaces, semicolons or tabs, and repeated separators are
      ' merged through RemoveEmptyEntries.
      Dim delimStr As Char() = New Char() {","c, " "c, ";"c, ControlChars.Tab}
      Dim c As Double = 0.0

      Dim Grid_Datei As String
      Dim Aufruf1 As String
      Dim MaxValue As Double = 0.0
      Dim Z_Max As String = ""

      Try
         If Not IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp") Then
            IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp")
         End If

         ' The old importgrid.grd is deleted first, so the final File.Exists check reflects only
         ' this run.
         If IO.File.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\importgrid.grd") Then
            IO.File.Delete(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\importgrid.grd")
         End If
      Catch ex As Exception
         Exit Function
      End Try


      ' Unlike the input, the rewritten file always uses commas and rounds X and Y to 0.1.
      Writer = New StreamWriter(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\terrain.xyz")
      n = Nothing
      i_pos = 0


      Reader = New StreamReader(_pfad)
      Try
      Do While True
         xyz_line = Reader.ReadLine()
         ' ReadLine returns Nothing at the end of the file, which is the only exit of this loop.
         If IsNothing(xyz_line) Then Exit Do

         ' c accumulates the share of the file length read so far, counting characters without
         ' line endings; a 24-character line in a 1000-byte file adds 2.4.
         c = c + (xyz_line.Length / CDbl(Reader.BaseStream.Length) * 100)

         xyz_line = xyz_line.Trim
         ' Each line needs at least three fields; a shorter line throws when indexed, and the
         ' Finally still closes both files.
         a_str = xyz_line.Split(delimStr, StringSplitOptions.RemoveEmptyEntries)

         If utm_flag Then
            ' With utm_flag set, an X whose decimal point sits at index 8 loses its first two
            ' characters, so "32512345.67" becomes "512345.67".
            If a_str(0).IndexOf(".") = 8 Then
               a_str(0) = a_str(0).Substring(2)
            End If
         End If


         If _extFlag Then
            ' With _extFlag set, only points inside _ext count and are written; i_pos counts
            ' written lines, not input lines.
            If GisIsPointInsideExtent(GisPoint(CDbl(a_str(0)), CDbl(a_str(1))), _ext) Then
               ' Val keeps the leading number of the height field, and storing it in the string
               ' Z_Max writes it back as text, so a non-numeric height becomes "0".
               Z_Max = Val(a_str(2))

               If Val(Z_Max) > MaxValue Then
                  MaxValue = Val(Z_Max)
               End If

               Writer.WriteLine(Round(CDbl(a_str(0)), 1) & "," & Round(CDbl(a_str(1)), 1) & "," & Z_Max)
               i_pos = i_pos + 1
            End If
         Else

            Z_Max = Val(a_str(2))
            If Val(Z_Max) > MaxValue Then
               MaxValue = Val(Z_Max)
            End If
            Writer.WriteLine(Round(CDbl(a_str(0)), 1) & "," & Round(CDbl(a_str(1)), 1) & "," & Z_Max)

            i_pos = i_pos + 1
         End If
      Loop

      Finally
         Reader.Close()
         Writer.Close()
         Writer.Dispose()
      End Try

      My.Computer.FileSystem.WriteAllBytes(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Terrain.exe", My.Resources.Terrain, False)

      _xyz_String = ""
      _xyz_String = Chr(34)
      _xyz_String = _xyz_String & My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\terrain.xyz"
      _xyz_String = _xyz_String & Chr(34)
      _xyz_String = _xyz_String.Replace("\", "/")

      Grid_Datei = ""
      Grid_Datei = Chr(34)
      Grid_Datei = Grid_Datei & My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\importgrid.grd"
      Grid_Datei = Grid_Datei & Chr(34)
      Grid_Datei = Grid_Datei.Replace("\", "/")

      ' Same argument layout as in CreateGrid, with i_pos as the number of written points.
      Aufruf1 = RasterW & ";" & RasterW & ";" & i_pos

      Try
         Dim Laufzeit As Integer = 50000
         Dim sysPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.System)
         ' No stream is redirected here, so the process's output is neither read nor shown.
         Dim startInfo As New ProcessStartInfo

         With startInfo
            .FileName = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Terrain.exe"
            .Arguments = _xyz_String & " " & Aufruf1 & " " & Grid_Datei
            .UseShellExecute = False
            .CreateNoWindow = True
         End With
         Dim exeProcess As Process = Process.Start(startInfo)
         ' After 50000 ms, a process still running is asked to close its main window if it
         ' responds and has one; otherwise it is killed.
         exeProcess.WaitForExit(Laufzeit)
         If Not exeProcess.HasExited Then
            If exeProcess.Responding Then
               If Not exeProcess.CloseMainWindow() Then exeProcess.Kill()
            Else
               exeProcess.Kill()
            End If
         End If

      Catch ex As Exception
         MsgBox(ex.Message & " -1-")
      End Try

      ' The result only says whether a grid file was produced, not whether Terrain.exe finished
      ' normally.
      Return IO.File.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp\importgrid.grd")
   End Function
#End Region

#Region "Terrain Erstellen"
   ''' <summary>
   ''' Builds the project terrain: breaklines from contour and slope layers, an optional crossing
   ''' removal, point sources, four corner points, then a .poly or .node file that SuperGrid
   ''' triangulates and saves to the terrain file.
   ''' </summary>
   Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
      If IsNothing(ProjSetup.General.ProjectName) Then Exit Sub

      Dim _extFlag As Boolean
      Dim _ext_ As TGIS_Extent
      Dim border As Integer
      Dim intersX, intersY As Double
      Dim seg As Segment
      Dim dx, dy As Double

      ' A new global SuperGrid and TerrainSetup are created per run, so nothing from an earlier
      ' terrain survives; the Triangulation is replaced again further down.
      SuperGrid = New Rechenkern.Super_Grid
      ProjSetup.Terrain = New TerrainSetup
      SuperGrid.Triangulation.p_list.Clear()
      SuperGrid.Triangulation.t_list.Clear()
      TextBox1.Text = ""
      ' Height offset added to every Z taken from layers, but not to the base height of the corner
      ' points.
      Dim offset As Double = CDbl(Me.NumericUpDown2.Value)

      If cmbView.SelectedIndex > 0 Then
         _extFlag = True
         Dim vw As ViewClass = ProjSetup.ViewList(cmbView.SelectedItem.ToString)
         _ext_ = GisExtent(vw.Extent.XMin, vw.Extent.YMin, vw.Extent.XMax, vw.Extent.YMax)
      End If

      ' The triangulation works in the project's temp folder, where the .poly or .node file is
      ' written below.
      SuperGrid.Triangulation = New Rechenkern.Triangulation(ProjSetup.General.PathToTempFolder)

      For Each UsedLayer As String In Me.CheckedListBox1.CheckedItems
         If LayerV.LayerListe.ContainsKey(UsedLayer) Then ProjSetup.Terrain.UsedLayerNames.Add(LayerV.LayerListe(UsedLayer).LayerName)
      Next

      ' Nothing is computed without at least one checked layer that is still known to LayerListe.
      If ProjSetup.Terrain.UsedLayerNames.Count = 0 Then
         MsgBox("No Terrain-Layer selected!")
         Exit Sub
      End If

      ' Pointlist and Segmentlist hold the text lines of the output file, and p_list holds the
      ' same points as objects; point numbers start at 1, so point n is p_list(n - 1).
      Dim Pointlist As New List(Of String)
      Dim Segmentlist As New List(Of String)
      Dim n_Pointlist As TGIS_Point
      Dim n_Point3D As TGIS_Point3D
      Dim RasterW As Integer
      Dim sub_nr, sub_segment As Integer
      Dim NrPoints, NrSegments As Integer
      Dim Max_Z_Value As Double
      Dim Min_Z_Value As Double

      RasterW = Convert.ToInt32(Me.NumericUpDown1.Value)

      sub_segment = 0

      Try
         If Not IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp") Then
            IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp")
         End If
      Catch ex As Exception
         Exit Sub
      End Try


      n_Pointlist = Nothing
      sub_nr = 0
      Dim tp As New TGIS_Topology
      tp.Tolerance = 0.1

      ' A positive project offset is enlarged by 100 before use, so OffsetX 500 shifts every X by
      ' 600, while zero or negative offsets are used unchanged.
      Dim OffsetX As Double = ProjSetup.General.OffsetX
      Dim OffsetY As Double = ProjSetup.General.OffsetY

      If ProjSetup.General.OffsetX > 0.0 Then OffsetX = ProjSetup.General.OffsetX + 100
      If ProjSetup.General.OffsetY > 0.0 Then OffsetY = ProjSetup.General.OffsetY + 100

      ' The terrain extent is grown from the shifted layer extents in the breakline pass and is
      ' what the 40-unit cell index is built on.
      ProjSetup.Terrain.Extent.Prepare(Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue)

      For Each layername As String In ProjSetup.Terrain.UsedLayerNames

         Dim actLayer As Layer = LayerV.LayerListe(layername)

         Select Case actLayer.Objektart

            Case Objektarten.Höhenlinien
               Dim Hoehe As String = actLayer("Z1_Abs")
               Dim USE_Z As String = actLayer("USE_POINT_Z")
               Dim USE_Z_FLAG As Boolean = False
               Dim SET_ZERO_FLAG As Boolean = False
               Dim STATUSField As String = actLayer("STATUS")
               Dim contourLayer As TGIS_LayerSHP = Form1.GIS.Get(actLayer.LayerName)

               ' For layers whose DefaultDimension is 4 or 16, a configured USE_POINT_Z field lets
               ' each shape choose vertex Z; if neither that field nor a height field is
               ' configured, every shape uses vertex Z through SET_ZERO_FLAG.
               Select Case contourLayer.DefaultDimension
                  Case 4, 16
                     If USE_Z <> "" Then USE_Z_FLAG = True
                     If USE_Z = "" And Hoehe = "" Then
                        USE_Z_FLAG = True
                        SET_ZERO_FLAG = True
                     End If

                  Case Else
                     USE_Z_FLAG = False
               End Select

               ' A contour layer is used when it has a height field or qualifies for vertex Z;
               ' otherwise it is skipped without a message.
               If Not Hoehe = "" Or USE_Z_FLAG Then

                  Dim _line As TGIS_Shape, polyline As TGIS_ShapePolygon
                  contourLayer = Form1.GIS.Get(actLayer.LayerName)

                  TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
                  Application.DoEvents()

                  ' With no view chosen, the layer's own extent is both the search area and the
                  ' clip area of the 2D branch.
                  If Not _extFlag Then
                     _ext_ = contourLayer.Extent
                  End If

                  If ProjSetup.Terrain.Extent.XMax < _ext_.XMax + OffsetX Then
                     ProjSetup.Terrain.Extent.XMax = _ext_.XMax + OffsetX
                  End If
                  If ProjSetup.Terrain.Extent.YMax < _ext_.YMax + OffsetY Then
                     ProjSetup.Terrain.Extent.YMax = _ext_.YMax + OffsetY
                  End If
                  If ProjSetup.Terrain.Extent.XMin > _ext_.XMin + OffsetX Then
                     ProjSetup.Terrain.Extent.XMin = _ext_.XMin + OffsetX
                  End If
                  If ProjSetup.Terrain.Extent.YMin > _ext_.YMin + OffsetY Then
                     ProjSetup.Terrain.Extent.YMin = _ext_.YMin + OffsetY
                  End If

                  _line = contourLayer.FindFirst(_ext_)

                  While Not _line Is Nothing


                     Dim Z_Value As Double
                     Dim NumPoints As Integer

                     ' Shapes whose shifted lower-left corner is negative are skipped and counted
                     ' in sub_segment, which is reported after the run.
                     If _line.Extent.XMin + OffsetX < 0 Or _line.Extent.YMin + OffsetY < 0 Then
                        sub_segment = sub_segment + 1
                        GoTo nextContour
                     End If

                     ' Shapes with STATUS -1 are excluded from the terrain.
                     If Val(_line.GetField(STATUSField)) = -1 Then GoTo nextContour

                     NumPoints = _line.GetNumPoints - 1

                     '############# Create Hoehenliniensegmente 3D #################

                     If USE_Z_FLAG And Val(_line.GetField(USE_Z)) = 1 Or SET_ZERO_FLAG Then
                        ' Reached when (USE_Z_FLAG And USE_POINT_Z = 1) Or SET_ZERO_FLAG, since
                        ' And binds tighter than Or; each vertex gets the next point number and is
                        ' joined to the previous one, so a three-vertex line starting after point
                        ' 10 gives points 11 to 13 and segments 11–12 and 12–13.
                        For i As Integer = 0 To NumPoints

                           n_Point3D = _line.GetPoint3D(0, i)
                           NrPoints = NrPoints + 1
                           Pointlist.Add(NrPoints & vbTab & n_Point3D.X + OffsetX & vbTab & n_Point3D.Y + OffsetY & vbTab & n_Point3D.Z + offset)
                           SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(n_Point3D.X + OffsetX, n_Point3D.Y + OffsetY, n_Point3D.Z + offset))
                           If i > 0 Then
                              NrSegments = NrSegments + 1
                              ' The last column 0 marks a contour segment; slope segments carry 1,
                              ' which the crossing removal reads back as Böschung.
                              Segmentlist.Add(NrSegments & vbTab & NrPoints - 1 & vbTab & NrPoints & vbTab & "0")
                           End If

                        Next

                        '############# Create Hoehenliniensegmente 2D #################
                     Else


                        ' In the 2D branch the whole line takes its attribute height plus the
                        ' offset, and the line is clipped to the search extent before its vertices
                        ' are numbered.
                        Z_Value = Convert.ToDouble(_line.GetField(Hoehe)) + offset
                        polyline = _line.GetIntersect(_ext_)

                        If Not IsNothing(polyline) Then
                           ' Only the first part of the clipped shape is read; if clipping yields
                           ' Nothing the shape adds no points.
                           NumPoints = polyline.GetNumPoints - 1

                           For j As Integer = 0 To NumPoints
                              n_Pointlist = polyline.GetPoint(0, j)

                              NrPoints = NrPoints + 1
                              Pointlist.Add(NrPoints & vbTab & n_Pointlist.X + OffsetX & vbTab & n_Pointlist.Y + OffsetY & vbTab & Z_Value)
                              SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(n_Pointlist.X + OffsetX, n_Pointlist.Y + OffsetY, Z_Value))
                              If j > 0 Then
                                 NrSegments = NrSegments + 1
                                 Segmentlist.Add(NrSegments & vbTab & NrPoints - 1 & vbTab & NrPoints & vbTab & "0")
                              End If
                           Next

                        End If


                     End If



' Both skip conditions jump here so the search always moves on to the next shape.
nextContour:         _line = contourLayer.FindNext

                  End While
               End If 'Abfrage keine Höhe

            ' Slope layers follow the same rules as contour layers, but their segments are flagged
            ' 1 and their heights run from shoulder to foot.
            Case Objektarten.Böschung
               Dim Schulter As String = actLayer("Z1_Abs")
               Dim Fuss As String = actLayer("Z2_Abs")
               Dim USE_Z As String = actLayer("USE_POINT_Z")
               Dim STATUSField As String = actLayer("STATUS")
               Dim USE_Z_FLAG As Boolean = False
               Dim SET_ZERO_FLAG As Boolean = False
               Dim contourLayer As TGIS_LayerSHP = Form1.GIS.Get(actLayer.LayerName)

               Select Case contourLayer.DefaultDimension
                  Case 4, 16
                     If USE_Z <> "" Then USE_Z_FLAG = True
                     If USE_Z = "" And Schulter = "" Then
                        USE_Z_FLAG = True
                        SET_ZERO_FLAG = True
                     End If

                  Case Else
                     USE_Z_FLAG = False
               End Select
               If Not Schulter = "" Or USE_Z_FLAG Then
                  If Fuss = "" Then Fuss = Schulter

                  TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
                  Application.DoEvents()

                  Dim _line As TGIS_Shape

                  If Not _extFlag Then
                     _ext_ = contourLayer.Extent
                  End If

                  ' The terrain extent grows with the slope layer's own extent, even when a view
                  ' restricts the search.
                  If ProjSetup.Terrain.Extent.XMax < contourLayer.Extent.XMax + OffsetX Then ProjSetup.Terrain.Extent.XMax = contourLayer.Extent.XMax + OffsetX
                  If ProjSetup.Terrain.Extent.YMax < contourLayer.Extent.YMax + OffsetY Then ProjSetup.Terrain.Extent.YMax = contourLayer.Extent.YMax + OffsetY
                  If ProjSetup.Terrain.Extent.XMin > contourLayer.Extent.XMin + OffsetX Then ProjSetup.Terrain.Extent.XMin = contourLayer.Extent.XMin + OffsetX
                  If ProjSetup.Terrain.Extent.YMin > contourLayer.Extent.YMin + OffsetY Then ProjSetup.Terrain.Extent.YMin = contourLayer.Extent.YMin + OffsetY

                  _line = contourLayer.FindFirst(_ext_)

                  While Not IsNothing(_line)


                     Dim Z_Value As Double
                     Dim z1_Value, z2_Value As Double
                     Dim NumPoints As Integer

                     If _line.Extent.XMin + OffsetX < 0 Or _line.Extent.YMin + OffsetY < 0 Then
                        sub_segment = sub_segment + 1
                        GoTo nextSlope
                     End If

                     If Val(_line.GetField(STATUSField)) = -1 Then GoTo nextSlope


                     NumPoints = _line.GetNumPoints - 1

                     '############# Create Böschungssegmente 3D #####################
                     If USE_Z_FLAG And Val(_line.GetField(USE_Z)) = 1 Or SET_ZERO_FLAG Then
                        For i As Integer = 0 To NumPoints
                           n_Point3D = _line.GetPoint3D(0, i)
                           NrPoints = NrPoints + 1
                           Pointlist.Add(NrPoints & vbTab & n_Point3D.X + OffsetX & vbTab & n_Point3D.Y + OffsetY & vbTab & n_Point3D.Z + offset)
                           SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(n_Point3D.X + OffsetX, n_Point3D.Y + OffsetY, n_Point3D.Z + offset))
                           If i > 0 Then
                              NrSegments = NrSegments + 1
                              Segmentlist.Add(NrSegments & vbTab & NrPoints - 1 & vbTab & NrPoints & vbTab & "1")
                           End If
                        Next

                        '############# Create Böschungssegmente 2D #####################
                     Else
                        ' r is the distance along the line to the current vertex, so vertex 0 gets
                        ' the shoulder height and later vertices are interpolated towards the foot
                        ' by their distance over the line length.
                        Dim r As Double = 0
                        z1_Value = Convert.ToDouble(_line.GetField(Schulter)) + offset
                        z2_Value = Convert.ToDouble(_line.GetField(Fuss)) + offset
                        For i2 As Integer = 0 To NumPoints
                           n_Pointlist = _line.GetPoint(0, i2)

                           Call Rechenkern.Geometrie.hAufLinie_inAbst(r, _line.Length, z1_Value, z2_Value, Z_Value)

                           NrPoints = NrPoints + 1
                           Pointlist.Add(NrPoints & vbTab & n_Pointlist.X + OffsetX & vbTab & n_Pointlist.Y + OffsetY & vbTab & Z_Value)
                           SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(n_Pointlist.X + OffsetX, n_Pointlist.Y + OffsetY, Z_Value))
                           If i2 > 0 Then
                              NrSegments = NrSegments + 1
                              Segmentlist.Add(NrSegments & vbTab & NrPoints - 1 & vbTab & NrPoints & vbTab & "1")
                           End If
                           ' The distance to the next vertex is added after the current vertex is
                           ' written and is skipped on the last vertex, which has no successor.
                           If Not i2 > NumPoints - 1 Then
                              r = r + GisLineLength(n_Pointlist, _line.GetPoint(0, i2 + 1))
                           End If
                        Next
                     End If

nextSlope:           _line = contourLayer.FindNext

                  End While
               End If 'Abfrage keine Höhe

         End Select
      Next

      '################ Schnittpunkte beseitigen #########################
      If CheckBox1.Checked AndAlso Segmentlist.Count > 0 Then
         ' The segments are rebuilt from their point numbers, which are 1-based and therefore
         ' reduced by one to index p_list.
         Dim Segments(Segmentlist.Count - 1) As Segment
         Dim Schnittpunkte As New List(Of PointD)
         Dim segIndex As Integer = 0

         For Each segLine As String In Segmentlist
            Dim parts() As String = segLine.Split(ControlChars.Tab)

            seg.x1 = SuperGrid.Triangulation.p_list(CInt(parts(1)) - 1).x
            seg.y1 = SuperGrid.Triangulation.p_list(CInt(parts(1)) - 1).y
            seg.z1 = SuperGrid.Triangulation.p_list(CInt(parts(1)) - 1).z
            seg.x2 = SuperGrid.Triangulation.p_list(CInt(parts(2)) - 1).x
            seg.y2 = SuperGrid.Triangulation.p_list(CInt(parts(2)) - 1).y
            seg.z2 = SuperGrid.Triangulation.p_list(CInt(parts(2)) - 1).z
            If CInt(parts(3)) = 1 Then
               seg.Böschung = True
            Else
               seg.Böschung = False
            End If
            Segments(segIndex) = seg
            segIndex = segIndex + 1
         Next

         ' All lists are cleared because only the surviving segments are written back, with fresh
         ' point numbers.
         NrPoints = 0
         NrSegments = 0
         Segmentlist.Clear()
         Pointlist.Clear()
         SuperGrid.Triangulation.p_list.Clear()

         ' A crossing within 0.001 of an end point of the tested segment, in both X and Y, is
         ' ignored so that segments sharing a vertex are not treated as crossing.
         Dim tolerance As Double = 0.001
         ' Cells are 40 units wide; a 1000-unit wide extent gives Int(25 + 1) = 26 columns, and
         ' border keeps its default 0.
         Dim nx As Integer = CInt(Int((ProjSetup.Terrain.Extent.XMax - ProjSetup.Terrain.Extent.XMin) / 40 + 1))
         Dim ny As Integer = CInt(Int((ProjSetup.Terrain.Extent.YMax - ProjSetup.Terrain.Extent.YMin) / 40 + 1))
         Dim maxEntries As Integer = 200
         ' For each cell, slot 0 holds how many segments are registered and slots 1 to count hold
         ' their indexes into Segments.
         Dim cellIndex(nx + border, ny + border, maxEntries) As Integer
         Dim nxNew As Integer = CInt(Int((ProjSetup.Terrain.Extent.XMax - ProjSetup.Terrain.Extent.XMin) / 40 + 1))
         Dim nyNew As Integer = CInt(Int((ProjSetup.Terrain.Extent.YMax - ProjSetup.Terrain.Extent.YMin) / 40 + 1))
         Dim lastSeg As Integer = Segments.Length - 1

         For s1 As Integer = 0 To lastSeg
            ' Segments whose first end point has X or Y not above 0 skip the crossing test but
            ' stay in Segments and are written back like survivors.
            If Segments(s1).x1 > 0 And Segments(s1).y1 > 0 Then
               Dim cxMin As Double = (Min(Segments(s1).x1, Segments(s1).x2) - ProjSetup.Terrain.Extent.XMin) / 40
               Dim cxMax As Double = (Max(Segments(s1).x1, Segments(s1).x2) - ProjSetup.Terrain.Extent.XMin) / 40
               Dim cyMin As Double = (Min(Segments(s1).y1, Segments(s1).y2) - ProjSetup.Terrain.Extent.YMin) / 40
               Dim cyMax As Double = (Max(Segments(s1).y1, Segments(s1).y2) - ProjSetup.Terrain.Extent.YMin) / 40
               ' The candidate cells are the segment's bounding box widened by one cell on every
               ' side, limited to the cells of cellIndex.
               Dim colFrom As Integer = Max(0, CInt(Int(cxMin)) - 1)
               Dim colTo As Integer = Min(nx, CInt(Int(cxMax)) + 1)
               Dim rowFrom As Integer = Max(0, CInt(Int(cyMin)) - 1)
               Dim rowTo As Integer = Min(ny, CInt(Int(cyMax)) + 1)

               For col As Integer = colFrom To colTo
                  For row As Integer = rowFrom To rowTo
                     Dim hits As Integer = 0
                     Dim intersects As Boolean
                     ' Cell col spans XMin + 40 * (col - 1) to XMin + 40 * col, and row likewise
                     ' in Y, so column 3 covers XMin + 80 to XMin + 120; a to d are its four
                     ' corners.
                     Dim xa As Double = ProjSetup.Terrain.Extent.XMin + 40 * (col - 1)
                     Dim ya As Double = ProjSetup.Terrain.Extent.YMin + 40 * (row - 1)
                     Dim xb As Double = ProjSetup.Terrain.Extent.XMin + 40 * (col - 1)
                     Dim yb As Double = ProjSetup.Terrain.Extent.YMin + 40 * row
                     Dim xc As Double = ProjSetup.Terrain.Extent.XMin + 40 * col
                     Dim yc As Double = ProjSetup.Terrain.Extent.YMin + 40 * row
                     Dim xd As Double = ProjSetup.Terrain.Extent.XMin + 40 * col
                     Dim yd As Double = ProjSetup.Terrain.Extent.YMin + 40 * (row - 1)

                     ' Each of the four cell edges crossed by the segment counts as a hit.
                     intersects = Rechenkern.Geometrie.SegmentsIntersect(Segments(s1).x1, Segments(s1).y1, Segments(s1).x2, Segments(s1).y2, xa, ya, xb, yb, intersX, intersY)
                     If intersects Then hits = hits + 1
                     intersects = Rechenkern.Geometrie.SegmentsIntersect(Segments(s1).x1, Segments(s1).y1, Segments(s1).x2, Segments(s1).y2, xb, yb, xc, yc, intersX, intersY)
                     If intersects Then hits = hits + 1
                     intersects = Rechenkern.Geometrie.SegmentsIntersect(Segments(s1).x1, Segments(s1).y1, Segments(s1).x2, Segments(s1).y2, xc, yc, xd, yd, intersX, intersY)
                     If intersects Then hits = hits + 1
                     intersects = Rechenkern.Geometrie.SegmentsIntersect(Segments(s1).x1, Segments(s1).y1, Segments(s1).x2, Segments(s1).y2, xd, yd, xa, ya, intersX, intersY)
                     If intersects Then hits = hits + 1

                     Dim px As Double = Segments(s1).x1
                     Dim py As Double = Segments(s1).y1
                     ' An end point lying inside the cell also counts as a hit, using the same
                     ' 1-based cell numbering: X = XMin + 85 gives Floor(2.125) + 1 = 3.
                     Dim pcol As Integer = CInt(Int(Floor((px - ProjSetup.Terrain.Extent.XMin) / 40) + 1))
                     Dim prow As Integer = CInt(Int(Floor((py - ProjSetup.Terrain.Extent.YMin) / 40) + 1))
                     If col = pcol And row = prow Then hits = 1

                     px = Segments(s1).x2
                     py = Segments(s1).y2
                     pcol = CInt(Int(Floor((px - ProjSetup.Terrain.Extent.XMin) / 40) + 1))
                     prow = CInt(Int(Floor((py - ProjSetup.Terrain.Extent.YMin) / 40) + 1))
                     If col = pcol And row = prow Then hits = 1

                     If hits >= 1 Then
                        Dim count As Integer = cellIndex(col, row, 0)
                        ' A cell holds at most 1000 segments; beyond that a segment is neither
                        ' tested nor registered in that cell.
                        If count + 1 <= 1000 Then
                           ' The third dimension grows by 100 slots when the cell is full; ReDim
                           ' Preserve may only resize the last dimension, so the first two sizes
                           ' stay as they are.
                           If count + 1 >= maxEntries Then
                              maxEntries = maxEntries + 100
                              ReDim Preserve cellIndex(nxNew + border, nyNew + border, maxEntries)
                           End If

                           Dim blocked As Boolean = False
                           ' The segment is tested against every segment already registered in
                           ' this cell.
                           For k As Integer = 1 To count
                              Dim s2 As Integer = cellIndex(col, row, k)
                              intersects = Rechenkern.Geometrie.SegmentsIntersect(Segments(s1).x1, Segments(s1).y1, Segments(s1).x2, Segments(s1).y2, Segments(s2).x1, Segments(s2).y1, Segments(s2).x2, Segments(s2).y2, intersX, intersY)
                              If (Abs(intersX - Segments(s1).x1) < tolerance Or Abs(intersX - Segments(s1).x2) < tolerance) AndAlso (Abs(intersY - Segments(s1).y1) < tolerance Or Abs(intersY - Segments(s1).y2) < tolerance) Then
                                 intersects = False
                              End If
                              If intersects Then
                                 Schnittpunkte.Add(New PointD(intersX, intersY))
                                 ' On a crossing the point is recorded; a contour segment being
                                 ' tested is dropped and not registered, while a slope segment
                                 ' being tested survives and drops the registered segment instead.
                                 If Not Segments(s1).Böschung Then
                                    Segments(s1).Schnittpunkt = True
                                    blocked = True
                                 Else
                                    Segments(s2).Schnittpunkt = True
                                 End If
                              End If
                           Next

                           If Not blocked Then
                              ' Only segments that were not dropped are registered, so later
                              ' segments are tested against survivors only.
                              cellIndex(col, row, count + 1) = s1
                              cellIndex(col, row, 0) = count + 1
                           End If
                        End If
                     End If
                  Next
               Next
            End If
         Next

         ' Releases the cell index before the points are rebuilt.
         cellIndex = Nothing

         ' Each surviving segment gets two new points even where segments shared a vertex, so two
         ' survivors give points 1 to 4 and segments 1–2 and 3–4, now without the contour or slope
         ' marker.
         For Each validSeg As Segment In Segments
            If Not validSeg.Schnittpunkt Then
               NrPoints = NrPoints + 1
               Pointlist.Add(NrPoints & vbTab & validSeg.x1 & vbTab & validSeg.y1 & vbTab & validSeg.z1)
               SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(validSeg.x1, validSeg.y1, validSeg.z1))
               NrPoints = NrPoints + 1
               Pointlist.Add(NrPoints & vbTab & validSeg.x2 & vbTab & validSeg.y2 & vbTab & validSeg.z2)
               SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(validSeg.x2, validSeg.y2, validSeg.z2))
               NrSegments = NrSegments + 1
               Segmentlist.Add(NrSegments & vbTab & NrPoints - 1 & vbTab & NrPoints)
            End If
         Next

         ' Crossing points are shown as red circled markers in a fresh "Terrain_Problems" layer,
         ' replacing any layer of that name and numbered from 1; their coordinates include the X
         ' and Y offsets.
         If Schnittpunkte.Count > 0 Then
            Dim problemLayer As New TGIS_LayerVector
            Dim problemShape As TGIS_Shape
            Dim problemNr As Integer

            problemLayer.Name = "Terrain_Problems"
            problemLayer.AddField("Nr", TGIS_FieldType.Number, 0, 10)
            If Form1.GIS_Layer_Name_Exists(problemLayer.Name) Then
               Form1.GIS.Delete(problemLayer.Name)
            End If
            Form1.GIS.Add(problemLayer)

            problemNr = 0
            For Each problemPoint As PointD In Schnittpunkte
               problemNr = problemNr + 1
               problemShape = problemLayer.CreateShape(TGIS_ShapeType.Point)
               problemShape.AddPart()
               problemShape.AddPoint(GisPoint(problemPoint.X, problemPoint.Y))
               problemShape.SetField("Nr", problemNr)
               problemShape.Params.Marker.Size = 160
               problemShape.Params.Marker.SmartSize = 16
               problemShape.Params.Marker.Color = Color.Red
               problemShape.Params.Marker.OutlineWidth = 2
               problemShape.Params.Marker.Style = TGIS_MarkerStyle.Circle
               problemShape.Params.Marker.OutlineColor = Color.Yellow
            Next
            Form1.GIS.Update()
         End If
      End If

      '##################################### Punkt Liste #################################

      For Each layername As String In ProjSetup.Terrain.UsedLayerNames

         ' Point-type sources are added after the crossing removal, so they never take part in it
         ' and are numbered after the breakline points.
         Dim actLayer As Layer = LayerV.LayerListe(layername)

         Select Case actLayer.Objektart

            Case Objektarten.Hoehenpunkte
               Dim Hoehe As String = actLayer("Z_Abs")
               Dim USE_Z As String = actLayer("USE_POINT_Z")
               Dim STATUSField As String = actLayer("STATUS")
               Dim USE_Z_FLAG As Boolean = False
               Dim SET_ZERO_FLAG As Boolean = False
               Dim pointLayer As TGIS_LayerSHP = Form1.GIS.Get(actLayer.LayerName)

               Select Case pointLayer.DefaultDimension
                  Case 4, 16
                     If USE_Z <> "" Then USE_Z_FLAG = True
                     If USE_Z = "" And Hoehe = "" Then
                        USE_Z_FLAG = True
                        SET_ZERO_FLAG = True
                     End If

                  Case Else
                     USE_Z_FLAG = False
               End Select

               If Not Hoehe = "" Or USE_Z_FLAG Then
                  TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
                  Application.DoEvents()

                  If Not _extFlag Then
                     _ext_ = pointLayer.Extent
                  End If

                  Dim _line As TGIS_Shape = pointLayer.FindFirst(_ext_)
                  While Not _line Is Nothing
                     Dim Z_Value As Double

                     ' Shapes with STATUS -1 are skipped; the height is the vertex Z or the
                     ' attribute value, each plus the offset.
                     If Val(_line.GetField(STATUSField)) <> -1 Then
                        If USE_Z_FLAG And Val(_line.GetField(USE_Z)) = 1 Or SET_ZERO_FLAG Then
                           Z_Value = _line.GetPoint3D(0, 0).Z + offset
                        Else
                           Z_Value = _line.GetField(Hoehe) + offset
                        End If

                        n_Pointlist = _line.GetPoint(0, 0)
                        ' Unlike the breakline pass, the sign test uses the unshifted point, and
                        ' rejected points add to sub_segment.
                        If n_Pointlist.X >= 0 And n_Pointlist.Y >= 0 Then
                           NrPoints = NrPoints + 1
                           Pointlist.Add(NrPoints & vbTab & n_Pointlist.X + OffsetX & vbTab & n_Pointlist.Y + OffsetY & vbTab & Z_Value)
                           SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(n_Pointlist.X + OffsetX, n_Pointlist.Y + OffsetY, Z_Value))
                        Else
                           sub_segment = sub_segment + 1
                        End If
                     End If

                     _line = pointLayer.FindNext
                  End While
               End If

            Case Objektarten.Gelände
               Dim esriGrid As New Rechenkern.EsriGrid
               esriGrid.Path = Form1.GIS.Get(actLayer.LayerName).Path
               esriGrid.Open()

               TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf

               If Not _extFlag Then
                  _ext_ = Form1.GIS.Get(actLayer.LayerName).Extent
               End If

               ' Every cell of the terrain grid is visited column by column.
               For gridCol As Integer = 0 To esriGrid.NCOLS - 1
                  For gridRow As Integer = 0 To esriGrid.NROWS - 1
                     Dim Z_Value As Double

                     ' The offset is added before the sign test; the extent test uses the unshifted
                     ' position.
                     esriGrid.CellToProj(gridCol, gridRow, dx, dy)
                     dx = dx + OffsetX
                     dy = dy + OffsetY

                     If dx >= 0 And dy >= 0 Then
                        If GisIsPointInsideExtent(New TGIS_Point(dx - OffsetX, dy - OffsetY), _ext_) Then
                           Z_Value = esriGrid.GridValue(gridCol, gridRow) + offset
                           ' Cells whose raw value equals the grid's no-data value are left out
                           ' rather than replaced.
                           If esriGrid.GridValue(gridCol, gridRow) <> esriGrid.NODATA_VALUE Then
                              NrPoints = NrPoints + 1
                              Pointlist.Add(NrPoints & vbTab & dx & vbTab & dy & vbTab & Z_Value)
                              SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(dx, dy, Z_Value))
                           End If
                        End If
                     Else
                        sub_segment = sub_segment + 1
                     End If
                  Next
               Next

            ' DGN vertices are all taken with their Z plus the offset, provided their unshifted X
            ' and Y are not negative.
            Case Objektarten.Nicht_Zugewiesen 'Triangulation-Type
               Dim dgnLayer As TGIS_LayerDGN = Form1.GIS.Get(actLayer.LayerName)

               TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
               Application.DoEvents()
               If Not _extFlag Then
                  _ext_ = dgnLayer.Extent
               End If

               Dim _line As TGIS_Shape
               _line = dgnLayer.FindFirst(_ext_)
               While Not _line Is Nothing
                  Dim NumPoints As Integer

                  NumPoints = _line.GetNumPoints - 1

                  For i As Integer = 0 To NumPoints
                     n_Point3D = _line.GetPoint3D(0, i)
                     If n_Point3D.X >= 0 And n_Point3D.Y >= 0 Then
                        NrPoints = NrPoints + 1
                        Pointlist.Add(NrPoints & vbTab & n_Point3D.X + OffsetX & vbTab & n_Point3D.Y + OffsetY & vbTab & n_Point3D.Z + offset)
                        SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(n_Point3D.X + OffsetX, n_Point3D.Y + OffsetY, n_Point3D.Z + offset))
                     Else
                        sub_segment = sub_segment + 1
                     End If
                  Next

                  _line = dgnLayer.FindNext

               End While

         End Select
      Next

      ' The terrain extent is now recomputed from all collected points and replaces the one grown
      ' in the breakline pass.
      Dim XMin As Double = 999999999
      Dim YMin As Double = 999999999
      Dim XMax As Double = -999999999
      Dim YMax As Double = -999999999

      ' Starting at 0 and 100000 means the stored maximum is never below 0 and the minimum never
      ' above 100000; heights from -5 to -1 give MaxZ 0.
      Max_Z_Value = 0.0
      Min_Z_Value = 100000.0

      '################ Get Extent ##################################

      For Each _p As Rechenkern.PointZ In SuperGrid.Triangulation.p_list
         XMax = Max(XMax, _p.x)
         XMin = Min(XMin, _p.x)
         YMax = Max(YMax, _p.y)
         YMin = Min(YMin, _p.y)
         Max_Z_Value = Max(Max_Z_Value, _p.z)
         Min_Z_Value = Min(Min_Z_Value, _p.z)
      Next

      ProjSetup.Terrain.Extent.XMax = XMax
      ProjSetup.Terrain.Extent.YMax = YMax
      ProjSetup.Terrain.Extent.XMin = XMin
      ProjSetup.Terrain.Extent.YMin = YMin
      SuperGrid.MaxValue = Max_Z_Value
      SuperGrid.MinValue = Min_Z_Value

      ProjSetup.Terrain.MaxZ = Max_Z_Value
      ProjSetup.Terrain.MinZ = Min_Z_Value


      ' A corner point at the project base height is added at each corner of the extent unless a
      ' point already has exactly those coordinates, so the triangulation reaches the whole
      ' rectangle; offset_ext is 0, so the corners lie on the extent.
      With ProjSetup.Terrain
         Dim offset_ext As Double = 0.0
         Dim Basic_H As Double = ProjSetup.General.BasicH
         Dim equalcheck As New FindClass(.Extent.XMin, .Extent.YMax)

         If IsNothing(SuperGrid.Triangulation.p_list.Find(AddressOf equalcheck.PredicateFunction)) Then
            NrPoints = NrPoints + 1
            Pointlist.Add(NrPoints & vbTab & .Extent.XMin - offset_ext & vbTab & .Extent.YMax + offset_ext & vbTab & Basic_H)
            SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(.Extent.XMin - offset_ext, .Extent.YMax + offset_ext, Basic_H))
         End If

         equalcheck = New FindClass(.Extent.XMax, .Extent.YMax)

         If IsNothing(SuperGrid.Triangulation.p_list.Find(AddressOf equalcheck.PredicateFunction)) Then
            NrPoints = NrPoints + 1
            Pointlist.Add(NrPoints & vbTab & .Extent.XMax + offset_ext & vbTab & .Extent.YMax + offset_ext & vbTab & Basic_H)
            SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(.Extent.XMax + offset_ext, .Extent.YMax + offset_ext, Basic_H))
         End If

         equalcheck = New FindClass(.Extent.XMax, .Extent.YMin)

         If IsNothing(SuperGrid.Triangulation.p_list.Find(AddressOf equalcheck.PredicateFunction)) Then
            NrPoints = NrPoints + 1
            Pointlist.Add(NrPoints & vbTab & .Extent.XMax + offset_ext & vbTab & .Extent.YMin - offset_ext & vbTab & Basic_H)
            SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(.Extent.XMax + offset_ext, .Extent.YMin - offset_ext, Basic_H))
         End If

         equalcheck = New FindClass(.Extent.XMin, .Extent.YMin)

         If IsNothing(SuperGrid.Triangulation.p_list.Find(AddressOf equalcheck.PredicateFunction)) Then
            NrPoints = NrPoints + 1
            Pointlist.Add(NrPoints & vbTab & .Extent.XMin - offset_ext & vbTab & .Extent.YMin - offset_ext & vbTab & Basic_H)
            SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(.Extent.XMin - offset_ext, .Extent.YMin - offset_ext, Basic_H))
         End If
      End With


      ' Without point triangulation a .poly file with points, segments and zero holes and regions
      ' is written; with it a .node file with points only; write errors are discarded.
      Try


         If (Not CheckBox2.Checked) Then

            Dim NrPolypoints As Integer = 0
            Dim Writer As New StreamWriter(ProjSetup.General.PathToTempFolder & "\terrain.poly")

            'HEAD section
            Writer.WriteLine("# Points")
            ' The header line is the number of point lines followed by 2; segment lines refer to
            ' the point numbers written before them.
            Writer.WriteLine(Pointlist.Count & "  2")

            'Points
            For Each Line As String In Pointlist
               Writer.WriteLine(Line)
               NrPolypoints = NrPolypoints + 1
            Next
            Writer.WriteLine("# Segments")
            Writer.WriteLine(Segmentlist.Count & "  2")

            'Segments
            For Each Line As String In Segmentlist
               Writer.WriteLine(Line)
               NrPolypoints = NrPolypoints + 1
            Next

            Writer.WriteLine("#")
            Writer.WriteLine("#  Hole")
            Writer.WriteLine("#  Count")
            Writer.WriteLine("#")
            Writer.WriteLine("0")
            Writer.WriteLine("#")
            Writer.WriteLine("#  Hole_index  X  Y")
            Writer.WriteLine("#")
            Writer.WriteLine("#")
            Writer.WriteLine("#  Region")
            Writer.WriteLine("#  Count")
            Writer.WriteLine("#")
            Writer.WriteLine("0")
            Writer.Close()
            Writer.Dispose()


         Else

            Dim NrPolypoints As Integer = 0
            Dim writer As New StreamWriter(ProjSetup.General.PathToTempFolder & "\terrain.node")

            writer.WriteLine(Pointlist.Count & "  2 0 0")

            For Each line As String In Pointlist
               writer.WriteLine(line)
               NrPolypoints = NrPolypoints + 1
            Next
            writer.Close()
            writer.Dispose()
         End If
      Catch ex As Exception

      End Try


      ' SuperGrid takes its bounds from the recomputed extent and uses the base height as its
      ' no-data value.
      SuperGrid.Triangulation.Path = ProjSetup.General.PathToTempFolder

      SuperGrid.XMin = ProjSetup.Terrain.Extent.XMin
      SuperGrid.XMax = ProjSetup.Terrain.Extent.XMax
      SuperGrid.YMax = ProjSetup.Terrain.Extent.YMax
      SuperGrid.YMin = ProjSetup.Terrain.Extent.YMin
      SuperGrid.NODATA_VALUE = ProjSetup.General.BasicH

      Me.TextBox1.ScrollBars = ScrollBars.Vertical
      If Sprache = Sprachen.deutsch Then
         Me.TextBox1.Text = Me.TextBox1.Text & "Berechne Gelände" & vbCrLf
      Else
         Me.TextBox1.Text = Me.TextBox1.Text & "Calculating Terrain" & vbCrLf
      End If

      ' The third argument is True exactly when the .poly file with segments was written.
      Dim _ok As Boolean
      If Not CheckBox2.Checked Then
         _ok = SuperGrid.Create_SuperGrid4(10, 1, True)
      Else
         _ok = SuperGrid.Create_SuperGrid4(10, 1, False)
      End If

      ' On success the terrain is marked unchanged, stamped with time and SuperGrid's UID, and
      ' saved, creating the grid folder if needed.
      If _ok Then

         ProjSetup.Terrain.TerrainChanged = False
         ProjSetup.Terrain.CreationDate = Now
         ProjSetup.Terrain.UID = SuperGrid.UID

         TextBox1.Text &= "Writing Tarrain.bin" & vbCrLf

         If Not My.Computer.FileSystem.DirectoryExists(ProjSetup.General.PathToGridFolder) Then My.Computer.FileSystem.CreateDirectory(ProjSetup.General.PathToGridFolder)
         SuperGrid.Save(ProjSetup.General.PathToTerrainFile)
         ' The skipped-object count is reported whether the run succeeded or failed.
         If sub_segment > 0 Then
            TextBox1.Text = TextBox1.Text & "-----------------------------------------------------------------------" & vbCrLf
            If Sprache = Sprachen.deutsch Then
               TextBox1.Text = TextBox1.Text & sub_segment & " Objekte ignoriert (negative Koordinaten)!" & vbCrLf
            Else
               TextBox1.Text = TextBox1.Text & sub_segment & " Objects Ignored (negativ coordinates)!" & vbCrLf
            End If
            TextBox1.Text = TextBox1.Text & "-----------------------------------------------------------------------" & vbCrLf
         End If
         TextBox1.Text = TextBox1.Text & "Ready." & vbCrLf
         ProjSetup.Terrain.UseTerrain = True
      Else
         MsgBox("Fehler bei der Geländeerstellung", MsgBoxStyle.Critical)
         If sub_segment > 0 Then
            TextBox1.Text = TextBox1.Text & "-----------------------------------------------------------------------" & vbCrLf
            TextBox1.Text = TextBox1.Text & sub_segment & " Objekte mit negativen Koordinaten gefunden!" & vbCrLf
            TextBox1.Text = TextBox1.Text & "-----------------------------------------------------------------------" & vbCrLf
         End If
      End If
      ' The bar is set to 100 and back to 0 within the same handler.
      ProgressBar1.Value = 100
      ProgressBar1.Value = 0
   End Sub
#End Region

#Region "Segment Layer"
   <Obsolete()>
   Private Sub SegmentLayer()
      SuperGrid = New Rechenkern.Super_Grid
      ProjSetup.Terrain = New TerrainSetup
      SuperGrid.Triangulation.p_list.Clear()
      SuperGrid.Triangulation.t_list.Clear()
      TextBox1.Text = ""
      SuperGrid.Triangulation = New Rechenkern.Triangulation(ProjSetup.General.PathToTempFolder)


      For Each UsedLayer As String In Me.CheckedListBox1.CheckedItems
         If LayerV.LayerListe.ContainsKey(UsedLayer) Then ProjSetup.Terrain.UsedLayerNames.Add(LayerV.LayerListe(UsedLayer).LayerName)
      Next

      If ProjSetup.Terrain.UsedLayerNames.Count = 0 Then
         MsgBox("No Terrain-Layer selected!")
         Exit Sub
      End If

      Dim Pointlist As New List(Of String)
      Dim Segmentlist As New List(Of String)
      Dim n_Pointlist As TGIS_Point
      Dim RasterW As Integer
      Dim NrPoints, NrSegments As Integer
      Dim Max_Z_Value As Double = 0
      Dim Min_Z_Value As Double = 100000
      Dim Feature_n As Double = 5

      RasterW = Convert.ToInt32(Me.NumericUpDown1.Value)

      Try
         If Not IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp") Then
            IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp")
         End If
      Catch ex As Exception
         Exit Sub
      End Try

      n_Pointlist = Nothing
      NrPoints = 0
      Form1.CreateNewLayer("HL_Segmente", TGIS_ShapeType.Arc, Objektarten.Höhenlinien, LayerVerwaltung.dBFelder.Höhenlinie, LayerVerwaltung.dBFelder.HöhenlinieErg)
      Dim Layer1 As TGIS_LayerSHP, Layer_Segment As TGIS_LayerSHP
      Layer_Segment = Form1.GIS.Get("HL_Segmente")

      ProjSetup.Terrain.Extent.Prepare(Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue)

      For Each layername As String In ProjSetup.Terrain.UsedLayerNames

         Dim actLayer As Layer = LayerV.LayerListe(layername)

         Select Case actLayer.Objektart

            Case Objektarten.Höhenlinien
               Dim Hoehe As String = actLayer("Z1_Abs")

               If Hoehe <> "" Then
                  Layer1 = Form1.GIS.Get(actLayer.LayerName)
                  ' The segment layer takes the field structure of each contour layer so
                  ' CopyFields can copy the attributes.
                  Layer_Segment.ImportStructure(Layer1)

                  TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
                  Application.DoEvents()

                  If ProjSetup.Terrain.Extent.XMax < Layer1.Extent.XMax Then ProjSetup.Terrain.Extent.XMax = Layer1.Extent.XMax
                  If ProjSetup.Terrain.Extent.YMax < Layer1.Extent.YMax Then ProjSetup.Terrain.Extent.YMax = Layer1.Extent.YMax
                  If ProjSetup.Terrain.Extent.XMin > Layer1.Extent.XMin Then ProjSetup.Terrain.Extent.XMin = Layer1.Extent.XMin
                  If ProjSetup.Terrain.Extent.YMin > Layer1.Extent.YMin Then ProjSetup.Terrain.Extent.YMin = Layer1.Extent.YMin

                  Dim _shp As TGIS_Shape, _line As TGIS_Shape


                  _line = Layer1.FindFirst(Layer1.Extent)
                  While Not _line Is Nothing


                     Dim Z_Value As Double


                     Z_Value = Convert.ToDouble(_line.GetField(Hoehe))

                     Max_Z_Value = Max(Max_Z_Value, Z_Value)
                     Min_Z_Value = Min(Min_Z_Value, Z_Value)
                     '############# Create Hoehenliniensegmente #################
                     For i As Integer = 0 To _line.GetNumPoints - 1
                        n_Pointlist = _line.GetPoint(0, i)
                        NrPoints = NrPoints + 1
                        Pointlist.Add(NrPoints & vbTab & n_Pointlist.X & vbTab & n_Pointlist.Y & vbTab & Z_Value)
                        SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(n_Pointlist.X, n_Pointlist.Y, Z_Value))
                        If i > 0 Then
                           NrSegments = NrSegments + 1
                           Segmentlist.Add(NrSegments & vbTab & NrPoints - 1 & vbTab & NrPoints)

                           _shp = Layer_Segment.CreateShape(TGIS_ShapeType.Arc)
                           _shp.CopyFields(_line)
                           _shp.AddPart()
                           _shp.AddPoint(_line.GetPoint(0, i - 1))
                           _shp.AddPoint(_line.GetPoint(0, i))

                        End If

                     Next
                     _line = Layer1.FindNext

                  End While
               End If 'Abfrage keine Höhe


         End Select
      Next

   End Sub
#End Region

#Region "Create Interpolation"
   ''' <summary>
   ''' Interpolates measurement values over one calculation area: boundary vertices and measurement
   ''' points are triangulated by SuperGrid, and the surface is rasterised into a named grid in the
   ''' results folder.
   ''' </summary>
   Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
      If IsNothing(ProjSetup.General.ProjectName) Then Exit Sub

      SuperGrid = New Rechenkern.Super_Grid
      ' The value -9999 serves as no-data both for unmatched boundary vertices and for grid cells
      ' outside the area.
      SuperGrid.NODATA_VALUE = -9999
      ProjSetup.Terrain = New TerrainSetup

      SuperGrid.Triangulation.p_list.Clear()
      SuperGrid.Triangulation.t_list.Clear()
      TextBox1.Text = ""

      SuperGrid.Triangulation = New Rechenkern.Triangulation(ProjSetup.General.PathToTempFolder)

      Dim Pointlist As New List(Of String)
      Dim Segmentlist As New List(Of String)
      Dim n_Pointlist As TGIS_Point
      Dim RasterW As Double = CDbl(Me.NumericUpDown1.Value)
      Dim sub_segment As Integer = 0
      Dim NrPoints As Integer
      Dim OrderLayer As String
      Dim OrderValue As String
      Dim Target_Shape As TGIS_Shape

      Try
         If Not IO.Directory.Exists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp") Then
            IO.Directory.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\temp")
         End If
      Catch ex As Exception
         Exit Sub
      End Try

      n_Pointlist = Nothing
      NrPoints = 0
      OrderValue = ""
      Target_Shape = Nothing
      ' A shape selected in the main form is used if its layer is a calculation area and the
      ' selection is not "All".
      If LayerV.LayerListe.ContainsKey(Form1.Lbl_Sel_Shp_LayerName.Text) Then
         If LayerV.LayerListe(Form1.Lbl_Sel_Shp_LayerName.Text).Objektart = Objektarten.Berechnungsgebiet _
         AndAlso Not (Form1.cmbShpId.SelectedItem.ToString.Equals("All")) Then
            Dim target_lay As TGIS_LayerVector = Form1.GIS.Get(Form1.Lbl_Sel_Shp_LayerName.Text)
            Target_Shape = target_lay.GetShape(CInt(Form1.cmbShpId.SelectedItem))
         End If
      End If

      If IsNothing(Target_Shape) Then
         ' Otherwise the first calculation-area layer is used, but only if it holds exactly one
         ' shape; in every other case the user is asked to select an area and nothing is computed.
         If LayerV.GetListofLayer(Objektarten.Berechnungsgebiet, True).Count > 0 Then
            Dim target_lay As TGIS_LayerVector = Form1.GIS.Get(LayerV.GetListofLayer(Objektarten.Berechnungsgebiet, True).Item(0))
            Dim _counter As Integer = 0
            For Each _shp As TGIS_Shape In target_lay.Loop
               _counter = _counter + 1
            Next

            If _counter = 1 Then Target_Shape = target_lay.FindFirst()
         End If

         If IsNothing(Target_Shape) Then
            MsgBox("Bitte Berechnungsgebiet auswählen")
            Exit Sub
         End If

      End If

      ' The grid name comes from the attribute named by the layer's NAME setting, cleaned for use
      ' as a file name.
      OrderLayer = LayerV.LayerListe(Target_Shape.Layer.Name)("NAME")
      OrderValue = Funktionen.CleanFilename(CStr(Target_Shape.GetField(OrderLayer)), "")

      ' An empty name falls back to the current short time with colons replaced, such as "14_05".
      If OrderValue = "" Then OrderValue = Now.ToShortTimeString.Replace(":", "_")

      Dim Extent As New Extent_Struct

      ' The extent is taken from the target shape alone and later sets SuperGrid's bounds.
      Extent.Prepare(Double.MaxValue, Double.MaxValue, Double.MinValue, Double.MinValue)

      If Extent.XMax < Target_Shape.Extent.XMax Then Extent.XMax = Target_Shape.Extent.XMax
      If Extent.YMax < Target_Shape.Extent.YMax Then Extent.YMax = Target_Shape.Extent.YMax
      If Extent.XMin > Target_Shape.Extent.XMin Then Extent.XMin = Target_Shape.Extent.XMin
      If Extent.YMin > Target_Shape.Extent.YMin Then Extent.YMin = Target_Shape.Extent.YMin

      Dim pointer As TGIS_Point
      Dim pointliste As New List(Of Rechenkern.PointZ)
      For Each layername As String In LayerV.GetListofLayer(Objektarten.Messpunkt, True)

         Dim actLayer As Layer = LayerV.LayerListe(layername)

         Select Case actLayer.Objektart

            Case Objektarten.Messpunkt
               Dim Ordner As String = actLayer("VALUE")
               Dim Layer1 As TGIS_LayerSHP = Form1.GIS.Get(actLayer.LayerName)

               If Ordner <> "" Then

                  TextBox1.Text = TextBox1.Text & "Preparing Layer: " & actLayer.LayerName & vbCrLf
                  Application.DoEvents()

                  Dim _shp As TGIS_Shape

                  ' Only measurement points found within the target shape's extent under the shape
                  ' relation "T" are read.
                  _shp = Layer1.FindFirst(Target_Shape.Extent, "", Target_Shape, "T", True)
                  While Not _shp Is Nothing

                     Dim Z_Value As Double

                     Z_Value = CDbl(_shp.GetField(Ordner))

                     pointer = _shp.GetFirstPoint
                     ' Points with a negative X or Y are skipped and counted in sub_segment.
                     If pointer.X >= 0 And pointer.Y >= 0 Then
                        pointliste.Add(New Rechenkern.PointZ(pointer.X, pointer.Y, Z_Value))
                     Else
                        sub_segment = sub_segment + 1

                     End If
                     _shp = Layer1.FindNext

                  End While
               End If 'Abfrage keine Höhe
            Case Else

         End Select
      Next

      Dim j As Integer = 0
      ' Each boundary vertex takes the value of the nearest measurement closer than 10 units, or
      ' -9999 if there is none; with candidates at 4 and 7 units the one at 4 wins.
      For i As Integer = 0 To Target_Shape.GetNumPoints - 1

         pointer = Target_Shape.GetPoint(0, i)

         Dim p As Rechenkern.PointZ

         Dim dist As Double = 100
         Dim dist_new As Double = 100

         Dim Z_Value_IPFred As Double = -9999

         For Each p In pointliste
            dist = Rechenkern.Geometrie.Dist(p.x, p.y, pointer.X, pointer.Y)
            If dist < 10 Then

               If dist_new > dist Then
                  dist_new = dist
                  Z_Value_IPFred = p.z
               End If
            End If

         Next

         NrPoints = NrPoints + 1
         Pointlist.Add(NrPoints & vbTab & pointer.X & vbTab & pointer.Y & vbTab & Z_Value_IPFred)
         SuperGrid.Triangulation.p_list.Add(New Rechenkern.PointZ(pointer.X, pointer.Y, Z_Value_IPFred))

         ' Consecutive boundary vertices are joined by segments marked 0, so the area's outline
         ' becomes a breakline.
         If i > 0 Then
            j = j + 1
            Segmentlist.Add(j & vbTab & NrPoints - 1 & vbTab & NrPoints & vbTab & "0")
         End If
      Next

      Dim triangLayer As New TGIS_LayerDelaunay


      ' Measurement points follow the boundary points, and the same PointZ objects are added to
      ' p_list.
      For Each p As Rechenkern.PointZ In pointliste

         NrPoints = NrPoints + 1
         Pointlist.Add(NrPoints & vbTab & p.x & vbTab & p.y & vbTab & p.z)
         SuperGrid.Triangulation.p_list.Add(p)
      Next

      Dim XMin As Double = 999999999
      Dim YMin As Double = 999999999
      Dim XMax As Double = -999999999
      Dim YMax As Double = -999999999


      '################ Get Extent ##################################
      Dim Max_Z_Value As Double = 0.0
      Dim Min_Z_Value As Double = 100000.0

      ' An unmatched boundary vertex makes the minimum -9999, because its no-data value takes part
      ' in the minimum.
      For Each _p As Rechenkern.PointZ In SuperGrid.Triangulation.p_list
         XMax = Max(XMax, _p.x)
         XMin = Min(XMin, _p.x)
         YMax = Max(YMax, _p.y)
         YMin = Min(YMin, _p.y)
         Max_Z_Value = Max(Max_Z_Value, _p.z)
         Min_Z_Value = Min(Min_Z_Value, _p.z)
      Next

      ProjSetup.Terrain.Extent.XMax = XMax
      ProjSetup.Terrain.Extent.YMax = YMax
      ProjSetup.Terrain.Extent.XMin = XMin
      ProjSetup.Terrain.Extent.YMin = YMin
      SuperGrid.MaxValue = Max_Z_Value
      SuperGrid.MinValue = Min_Z_Value

      ProjSetup.Terrain.MaxZ = Max_Z_Value
      ProjSetup.Terrain.MinZ = Min_Z_Value

      Try


         If (Not CheckBox2.Checked) Then

            Dim NrPolypoints As Integer = 0

            Dim writer As New StreamWriter(ProjSetup.General.PathToTempFolder & "\terrain.poly")

            'Points
            writer.WriteLine("# Points")
            writer.WriteLine(Pointlist.Count & "  2")

            For Each line As String In Pointlist
               writer.WriteLine(line)
               NrPolypoints = NrPolypoints + 1
            Next
            writer.WriteLine("# Segments")
            writer.WriteLine(Segmentlist.Count & "  2")
            'Segments
            For Each line As String In Segmentlist
               writer.WriteLine(line)
               NrPolypoints = NrPolypoints + 1
            Next

            writer.WriteLine("#")
            writer.WriteLine("#  Hole")
            writer.WriteLine("#  Count")
            writer.WriteLine("#")
            writer.WriteLine("0")
            writer.WriteLine("#")
            writer.WriteLine("#  Hole_index  X  Y")
            writer.WriteLine("#")
            writer.WriteLine("#")
            writer.WriteLine("#  Region")
            writer.WriteLine("#  Count")
            writer.WriteLine("#")
            writer.WriteLine("0")
            writer.Close()
            writer.Dispose()


         Else

            Dim NrPolypoints As Integer = 0
            Dim writer As New StreamWriter(ProjSetup.General.PathToTempFolder & "\terrain.node")

            writer.WriteLine(Pointlist.Count & "  2 0 0")

            For Each line As String In Pointlist
               writer.WriteLine(line)
               NrPolypoints = NrPolypoints + 1
            Next
            writer.Close()
            writer.Dispose()
         End If
      Catch ex As Exception

      End Try


      SuperGrid.Triangulation.Path = ProjSetup.General.PathToTempFolder

      ' SuperGrid is bounded by the target shape's extent rather than by the point extent written
      ' to ProjSetup.Terrain.
      SuperGrid.XMin = Extent.XMin
      SuperGrid.XMax = Extent.XMax
      SuperGrid.YMax = Extent.YMax
      SuperGrid.YMin = Extent.YMin
      SuperGrid.NODATA_VALUE = -9999


      Me.TextBox1.ScrollBars = ScrollBars.Vertical
      Me.TextBox1.Text = Me.TextBox1.Text & "Calculating Interpolation" & vbCrLf

      Dim _ok As Boolean
      If Not CheckBox2.Checked Then
         ' Same call as for the terrain but with 0 as the second argument; the third is True when
         ' the .poly file was written.
         _ok = SuperGrid.Create_SuperGrid4(10, 0, True)
      Else
         _ok = SuperGrid.Create_SuperGrid4(10, 0, False)
      End If

      If _ok Then
         Me.TextBox1.Text = Me.TextBox1.Text & "Writing " & OrderValue & ".grd" & vbCrLf
         If sub_segment > 0 Then
            TextBox1.Text = TextBox1.Text & "-----------------------------------------------------------------------" & vbCrLf
            TextBox1.Text = TextBox1.Text & sub_segment & " Objects Ignored (negativ coordinates)!" & vbCrLf
            TextBox1.Text = TextBox1.Text & "-----------------------------------------------------------------------" & vbCrLf
         End If
         TextBox1.Text = TextBox1.Text & "Ready." & vbCrLf
      Else
         MsgBox("Fehler bei der Interpolation", MsgBoxStyle.Critical)
      End If
      ProgressBar1.Value = 100

      ' The grid is written whether or not Create_SuperGrid4 reported success.
      CreateGridFromSHP(SuperGrid,
                        Target_Shape,
                        OrderValue,
                        RasterW)

   End Sub
#End Region

#Region "Create_Grid_From_Shape"
   ''' <summary>
   ''' Writes an ESRI-style grid of cell size Grid_Weite over the shape's extent, sampling SGrid at
   ''' each cell centre inside the polygon and -9999 elsewhere.
   ''' </summary>
   Public Sub CreateGridFromSHP(ByRef SGrid As Rechenkern.Super_Grid, ByVal Shape As TGIS_Shape, ByVal Grid_Name As String, ByVal Grid_Weite As Double)

      Dim NewGrid As New Rechenkern.EsriGrid
      Dim rows, cols As Integer
      Dim pt As TGIS_Point
      Dim z As Single
      Dim GridFile As String

      ' The cell counts are truncated, so a width of 103 with cell size 5 gives 20 columns
      ' covering 100 units, and the remainder on the upper and right sides is not gridded.
      cols = Int((Shape.Extent.XMax - Shape.Extent.XMin) / (Grid_Weite))
      rows = Int((Shape.Extent.YMax - Shape.Extent.YMin) / (Grid_Weite))

      GridFile = ProjSetup.General.PathToResultsFolder & "\" & Grid_Name & ".grd"
      NewGrid.CELLSIZE = Grid_Weite
      NewGrid.NCOLS = cols
      NewGrid.NROWS = rows
      ' Cell centres start half a cell inside the extent's lower-left corner.
      NewGrid.XLLCENTER = Shape.Extent.XMin + Grid_Weite / 2
      NewGrid.YLLCENTER = Shape.Extent.YMin + Grid_Weite / 2
      NewGrid.NODATA_VALUE = -9999
      NewGrid.Path = GridFile
      NewGrid.Init_Grid()

      ' Assigning Nothing to the point structure sets both coordinates to 0 before they are
      ' overwritten.
      pt = Nothing
      Dim Y_Pos As Double = NewGrid.YLLCENTER
      Dim X_Pos As Double = NewGrid.XLLCENTER
      For y As Integer = 0 To rows - 1
         pt.Y = Y_Pos + y * Grid_Weite
         For x As Integer = 0 To cols - 1
            pt.X = X_Pos + x * Grid_Weite
            z = -9999
            If GisIsPointInsidePolygon(pt, Shape) Then
               z = SGrid.Get_Super_Z_2(pt.X, pt.Y)
            Else
               z = -9999
            End If
            ' Rows are stored flipped, so y = 0, the southernmost row, goes to index rows - 1 and
            ' the first stored row is the northernmost.
            NewGrid.GridValue(x, rows - 1 - y) = z
         Next
      Next
      NewGrid.Save()
   End Sub
#End Region

   ''' <summary>
   ''' Predicate object for List.Find that matches a point whose X and Y equal the stored values
   ''' exactly.
   ''' </summary>
   Private Class FindClass
      Private _x As Double
      Private _y As Double

      Public Sub New(ByVal x As Double, ByVal y As Double)
         _x = x
         _y = y
      End Sub

      Public Function PredicateFunction(ByVal bo As Rechenkern.PointZ) As Boolean
         ' Exact floating-point comparison means a point off by any tiny amount does not match,
         ' and the corner point is then added anyway.
         If bo.x = _x And bo.y = _y Then Return True
         Return False
      End Function
   End Class


End Class
