' Menu and toolbar handlers on the main form start noise calculations, open result windows, change
' the map view and export source data, all working on the shared project settings in
' ProjSetup.General and the GIS viewer. A single-point run writes the setup to CalcXML.xml in the
' calculation folder and hands that file to a new RKern, which reads it, calculates, and writes a
' message log into the results folder. Each result window is held in a form field, closed and
' rebuilt on every call, and pointed at a result XML named after the project. The viewer-mode
' buttons check DigAktiv first, so a digitising session in progress ends only after the user
' confirms.
Imports System.IO
Imports Eval3
Imports mXparser.Mathematics
Imports System.Xml
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only runs when tiling is off; with tiles on the click does nothing beyond setting CalcArt to
    ''' single-point mode.
    ''' </summary>
    Private Sub CreateModuleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateModuleToolStripMenuItem.Click
        ProjSetup.General.CalcArt = "1/Einzelpunkt"
        If ProjSetup.Kacheln.UseTiles = False Then
            Dim Modul = New Rechenkern.Modul_Validation("/MAPANDGIS")
            Try
                Dim saveFileDialog As New SaveFileDialog
                saveFileDialog.DefaultExt = ".mdx"
                saveFileDialog.Filter = "*.mdx|*.mdx"
                ' Write_Calc_XML returns False on failure, which shows the message box; cancelling
                ' the dialog writes nothing.
                If saveFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If Not Write_Calc_XML(saveFileDialog.FileName, Nothing, Nothing, False, Nothing) Then MsgBox("Error writing the calculation file!", MsgBoxStyle.Critical)
                End If
                ' Dispose is reached only when no exception is thrown; an exception skips it and
                ' lands in the empty Catch.
                saveFileDialog.Dispose()
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Order of a single-point run: write the setup file, let the kernel set its parameters, load
    ''' the file, calculate, finish, then save the message log. Each step works on the file or state
    ''' the one before it left behind.
    ''' </summary>
    Private Sub SinglePointToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SinglePointToolStripMenuItem.Click
        Try
            ' Without a project path every folder path below would be incomplete, so the handler
            ' stops at once.
            If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub
            Dim LogFileName As String
            ' A new kernel is created for each run, so nothing carries over from an earlier
            ' calculation; the result table path is set on it before any step runs.
            RKern = New Rechenkern.RKern(Nothing)
            RKern.SetErgTabPath = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Res.xml"
            LogFileName = ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_Setup.XML"
            ProjSetup.General.CalcArt = "1/Einzelpunkt"
            ' Both table names are emptied so this run does not reuse names left from an earlier
            ' raster or tiled run.
            ProjSetup.General.ResultsTableName = ""
            ProjSetup.General.SumResultsTableName = ""
            If ProjSetup.Kacheln.UseTiles = False Then
                ' An open single-point result window is closed and released before the run starts,
                ' so no old window stays on screen next to the new results.
                If Not IsNothing(EinzelPunkt_Erg_Form) Then EinzelPunkt_Erg_Form.Close() : EinzelPunkt_Erg_Form = Nothing
                ' The file on disk is the only hand-off: Write_Calc_XML writes CalcXML.xml and
                ' Load_Calc_XML reads the same path back. If writing fails, nothing else happens
                ' and no message appears.
                If (Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, Nothing, False, Nothing)) Then
                    RKern.ParaEinstellung()
                    If RKern.Load_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", False, Nothing) Then
                        RKern.SAOSBerechnung()
                        RKern.KalkEnde()
                        RKern.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
                    Else
                        ' The log is written on a failed load too, so the messages that explain
                        ' the failure are kept in the results folder.
                        RKern.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
                        MsgBox("Error in the calculation-file Calc_XML.xml!", MsgBoxStyle.Critical)
                    End If
                End If
            End If
            ' With tiles on, the single-point steps above are skipped and only MakeCalkFiles2
            ' runs.
            If ProjSetup.Kacheln.UseTiles Then MakeCalkFiles2()
        Catch ex As Exception
            ' Any exception from the steps above is shown as two separate boxes, first the message
            ' and then its source.
            MsgBox(ex.Message)
            MsgBox(ex.Source)
        End Try
    End Sub


    ''' <summary>
    ''' Raster, vertical grid and building noise map runs are not done here; each shows
    ''' BerechnungsInfo and passes it a mode string ("3/Raster", "VGrid", "BNM") that picks the
    ''' calculation.
    ''' </summary>
    Private Sub RasterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RasterToolStripMenuItem.Click
        BerechnungsInfo.Show()
        BerechnungsInfo.initCalculation("3/Raster")
        Exit Sub
    End Sub

    Private Sub VerticalGridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerticalGridToolStripMenuItem.Click
        BerechnungsInfo.Show()
        BerechnungsInfo.initCalculation("VGrid")
        Exit Sub
    End Sub

    Private Sub BuildingNoiseMapToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildingNoiseMapToolStripMenuItem.Click
        BerechnungsInfo.Show()
        BerechnungsInfo.initCalculation("BNM")
        Exit Sub
    End Sub

    ''' <summary>
    ''' The dialog opens in the results folder and lists only .BNM files; the chosen path goes
    ''' unchanged to Funktionen.ShowBuildingNoiseMap.
    ''' </summary>
    Private Sub ShowBuildingNoiseMapToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowBuildingNoiseMapToolStripMenuItem.Click
        Dim file As New OpenFileDialog
        file.InitialDirectory = ProjSetup.General.PathToResultsFolder
        file.Filter = ".BNM|*.BNM"
        If file.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Funktionen.ShowBuildingNoiseMap(file.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Only removes the two named layers when they exist and redraws after each removal; it adds no
    ''' layer.
    ''' </summary>
    Sub Show_BuildingNoiseMap()

        If Not IsNothing(GIS.Get("Building_Noise_Map")) Then GIS.Delete("Building_Noise_Map") : GIS.Update()
        If Not IsNothing(GIS.Get("Building_Points")) Then GIS.Delete("Building_Points") : GIS.Update()
    End Sub

    Private Sub ResultTableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ResultTableToolStripMenuItem.Click
        show_EP_Table()
    End Sub

    Private Sub GroupLevelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroupLevelToolStripMenuItem.Click
        Show_Group_Tab()
    End Sub

    Private Sub SumLevelToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SumLevelToolStripMenuItem.Click
        Show_Sum_Tab()
    End Sub

    ''' <summary>
    ''' Any open sum window is closed and set to Nothing first, so the check below is always true
    ''' and a fresh window is built each time.
    ''' </summary>
    Sub Show_Sum_Tab()

        If Not IsNothing(Gesammt_Erg_Form) Then Gesammt_Erg_Form.Close() : Gesammt_Erg_Form = Nothing
        If IsNothing(Gesammt_Erg_Form) Then
            If Not IsNothing(ProjSetup.General.ProjectName) Then
                Gesammt_Erg_Form = New Rechenkern.Gesammt_Erg
                ' In this form, only English shows English; every other language shows German.
                If Sprache = Sprachen.english Then
                    Gesammt_Erg_Form.Anzeigesprache = Rechenkern.Gesammt_Erg.Sprachen.English
                Else
                    Gesammt_Erg_Form.Anzeigesprache = Rechenkern.Gesammt_Erg.Sprachen.German
                End If
                ' The sum window reads <project>_Results.xml, while the group and single-point
                ' windows read <project>_Res.xml.
                Gesammt_Erg_Form.PathTOResults = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Results.xml"
                ' EU_Regulation is set only for the EU interim regulation; for any other
                ' regulation the form keeps its own default.
                If ProjSetup.General.Regulation_Industry = Industry.EU_Interim Then Gesammt_Erg_Form.EU_Regulation = True
                Gesammt_Erg_Form.Show()
                Gesammt_Erg_Form.Activate()
            End If

        End If

    End Sub
    Sub Show_Group_Tab()

        If Not IsNothing(Group_Erg_Form) Then Group_Erg_Form.Close() : Group_Erg_Form = Nothing
        If IsNothing(Group_Erg_Form) Then
            If Not IsNothing(ProjSetup.General.ProjectName) Then
                Group_Erg_Form = New Rechenkern.Group_Results
                ' Same language rule as the sum window: only English shows English, every other
                ' language shows German.
                If Sprache = Sprachen.english Then
                    Group_Erg_Form.Anzeigesprache = Rechenkern.Group_Results.Sprachen.English
                Else
                    Group_Erg_Form.Anzeigesprache = Rechenkern.Group_Results.Sprachen.German
                End If
                ' Reads the same <project>_Res.xml that the single-point run sets as the kernel's
                ' result table.
                Group_Erg_Form.PathTOResults = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Res.xml"
                Group_Erg_Form.Show()
                Group_Erg_Form.Activate()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Does the same as the result-table menu item: opens the single-point window with default
    ''' arguments.
    ''' </summary>
    Private Sub PartilalToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PartialToolStripMenuItem.Click
        show_EP_Table()
    End Sub

    ''' <summary>
    ''' Visible and IP_NAME let callers open the window quietly or preselect a point; like the other
    ''' result windows it is always closed and rebuilt.
    ''' </summary>
    Sub show_EP_Table(Optional ByVal Visible As Boolean = True, Optional ByVal IP_NAME As String = "")

        If Not IsNothing(EinzelPunkt_Erg_Form) Then EinzelPunkt_Erg_Form.Close() : EinzelPunkt_Erg_Form = Nothing
        If IsNothing(EinzelPunkt_Erg_Form) Then
            If Not IsNothing(ProjSetup.General.ProjectName) Then
                EinzelPunkt_Erg_Form = New Rechenkern.EP_Ergebnisse
                ' Visible = False still shows the form, but minimised and without a taskbar
                ' button.
                If Visible = True Then
                    EinzelPunkt_Erg_Form.WindowState = Windows.Forms.FormWindowState.Normal
                Else
                    EinzelPunkt_Erg_Form.WindowState = Windows.Forms.FormWindowState.Minimized
                    EinzelPunkt_Erg_Form.ShowInTaskbar = False
                End If

                EinzelPunkt_Erg_Form.TabPath = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Res.xml"
                ' In this form, only Deutsch shows German; every other language shows English.
                If Sprache = Sprachen.deutsch Then
                    EinzelPunkt_Erg_Form.Anzeigesprache = Rechenkern.EP_Ergebnisse.Sprachen.deutsch
                Else
                    EinzelPunkt_Erg_Form.Anzeigesprache = Rechenkern.EP_Ergebnisse.Sprachen.english
                End If
                ' LastEPTabRowIndex is passed in so the new window can start on a stored row
                ' instead of the first one.
                EinzelPunkt_Erg_Form.InitRow_Index = LastEPTabRowIndex
                EinzelPunkt_Erg_Form.Show()
                EinzelPunkt_Erg_Form.Activate()
                ' The point is selected only after Show, once the form is on screen; an empty name
                ' leaves the form's own selection.
                If IP_NAME <> "" Then EinzelPunkt_Erg_Form.Set_IP_Comobox(IP_NAME)
            End If
        End If

    End Sub

    ''' <summary>
    ''' The two handlers only show or hide the scale bar control; they do not change the map scale.
    ''' </summary>
    Private Sub MeterToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MeterToolStripMenuItem.Click
        TgiS_ControlScale1.Visible = True
    End Sub

    Private Sub OffToolStripMenuItem_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OffToolStripMenuItem.Click
        TgiS_ControlScale1.Visible = False
    End Sub

    ''' <summary>
    ''' Each scale item sets ScaleAsFloat to the reciprocal of the number in its handle name, so
    ''' Scale_10000 gives 1/10000 = 0.0001, then redraws.
    ''' </summary>
    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale_10000.Click
        GIS.ScaleAsFloat = 0.0001
        GIS.Update()
    End Sub

    Private Sub Scale_5000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale_5000.Click
        GIS.ScaleAsFloat = 0.0002
        GIS.Update()
    End Sub

    Private Sub Scale_2000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale_2000.Click
        GIS.ScaleAsFloat = 0.0005
        GIS.Update()
    End Sub

    Private Sub Scale_1000_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale_1000.Click
        GIS.ScaleAsFloat = 0.001
        GIS.Update()
    End Sub

    Private Sub Scale_500_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale_500.Click
        GIS.ScaleAsFloat = 0.002
        GIS.Update()
    End Sub
    Private Sub Scale_250_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Scale_250.Click
        GIS.ScaleAsFloat = 0.004
        GIS.Update()
    End Sub
    ''' <summary>
    ''' 0.01 is 1/100, the largest of these fixed scales.
    ''' </summary>
    Private Sub ToolStripMenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem8.Click
        GIS.ScaleAsFloat = 0.01
        GIS.Update()
    End Sub

    Private Sub PalFormToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PalFormToolStripMenuItem.Click
        PalForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The Standard, View and building noise map toolbar items store their state in My.Settings;
    ''' Transform and Select change visibility only and store nothing.
    ''' </summary>
    Private Sub StandardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StandardToolStripMenuItem.Click
        ' The handler flips Checked itself; if CheckOnClick were also on, the two flips would
        ' cancel and the toolbar would not change.
        StandardToolStripMenuItem.Checked = Not StandardToolStripMenuItem.Checked
        My.Settings.ToolStandard = StandardToolStripMenuItem.Checked
        If StandardToolStripMenuItem.Checked = True Then
            ToolStrip2.Visible = True
        Else
            ToolStrip2.Visible = False
        End If
    End Sub

    Private Sub TransformToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TransformToolStripMenuItem1.Click
        TransformToolStripMenuItem1.Checked = Not TransformToolStripMenuItem1.Checked
        If TransformToolStripMenuItem1.Checked = True Then
            ToolStrip4.Visible = True
        Else
            ToolStrip4.Visible = False
        End If
    End Sub

    Private Sub ViewToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ViewToolStripMenuItem1.Click
        ViewToolStripMenuItem1.Checked = Not ViewToolStripMenuItem1.Checked
        My.Settings.ToolView = ViewToolStripMenuItem1.Checked
        If ViewToolStripMenuItem1.Checked = True Then
            ToolStrip5.Visible = True
        Else
            ToolStrip5.Visible = False
        End If
    End Sub

    Private Sub BuildingNoiseMapToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildingNoiseMapToolStripMenuItem1.Click
        BuildingNoiseMapToolStripMenuItem1.Checked = Not BuildingNoiseMapToolStripMenuItem1.Checked
        My.Settings.ToolStrip6 = BuildingNoiseMapToolStripMenuItem1.Checked
        If BuildingNoiseMapToolStripMenuItem1.Checked = True Then
            ToolStrip6.Visible = True
        Else
            ToolStrip6.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows or hides only the BtnSelect button, not a whole toolbar.
    ''' </summary>
    Private Sub SelectToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectToolStripMenuItem1.Click
        SelectToolStripMenuItem1.Checked = Not SelectToolStripMenuItem1.Checked
        If SelectToolStripMenuItem1.Checked = True Then
            BtnSelect.Visible = True
        Else
            BtnSelect.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' These database items each open their table form modally; the main form waits until it
    ''' closes.
    ''' </summary>
    Private Sub SpectrumDBaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SpectrumDBaseToolStripMenuItem.Click
        SpektrenForm.ShowDialog()
    End Sub

    Private Sub RWDBaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RWDBaseToolStripMenuItem.Click
        RSpektrenForm.ShowDialog()
    End Sub

    Private Sub DirectivityDBaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DirectivityDBaseToolStripMenuItem.Click
        RichtWirkungForm.ShowDialog()
    End Sub


    Private Sub ZugkategorieDBaseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZugkategorieDBaseToolStripMenuItem.Click
        Zug_Kategorie_Tabelle.ShowDialog()
    End Sub

    Private Sub TrainClassesSchall032012ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrainClassesSchall032012ToolStripMenuItem.Click
        Zug_Kategorie_Tabelle_Schall03_12.ShowDialog()
    End Sub

    ''' <summary>
    ''' Asks for a name and creates a polygon-type layer of object type AUSTAL_Pq with its input and
    ''' result field sets. Those layers are the ones the AUSTAL export reads.
    ''' </summary>
    Private Sub PointSourceToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PointSourceToolStripMenuItem1.Click
        Dim LayerName As String
        LayerName = EnterLayerName()
        CreateNewLayer(LayerName, TGIS_ShapeType.Polygon, Objektarten.AUSTAL_Pq, LayerVerwaltung.dBFelder.AUSTAL_Pq, LayerVerwaltung.dBFelder.AUSTAL_Pq_Erg)
        ' The field mapping of the new layer is cleared right after creation, so the layer starts
        ' with no mapped fields.
        LayerV.LayerListe(LayerName).FeldZuordnung.Clear()
    End Sub

    Private Sub LineSourceToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineSourceToolStripMenuItem1.Click
        MsgBox("ToDo")
    End Sub

    Private Sub AreaSourceToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AreaSourceToolStripMenuItem1.Click
        MsgBox("ToDo")
    End Sub

    Private Sub ControlPointsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ControlPointsToolStripMenuItem.Click
        MsgBox("ToDo")
    End Sub

    ''' <summary>
    ''' Builds an AUSTAL 2000 input file from every AUSTAL_Pq layer and starts the program. Each
    ''' shape adds one tab-separated column to the xq, yq, hq and so2 lines, in layer order and then
    ''' shape order, and every line ends with a tab.
    ''' </summary>
    Private Sub CalcToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalcToolStripMenuItem.Click
        Dim dx, dy, x0, y0, twx As Double
        Dim twc As String
        Dim tlayer As TatukGIS.NDK.TGIS_LayerSHP
        Dim Tshape As TatukGIS.NDK.TGIS_Shape
        Dim tasc As String
        Dim text As String = "xq  "
        Dim tyext As String = "yq  "
        Dim thext As String = "hq  "
        Dim tso2 As String = "so2    "
        Dim str_writer As StreamWriter
        ' dx and dy are used twice: they are subtracted from the source coordinates and written
        ' out as gx and gy. Changing one value changes both, so the offsets and the header stay
        ' consistent.
        dx = 2570823.0
        dy = 5649310.0
        ' Layers of any other object type are skipped by the empty Case Else.
        For Each L As KeyValuePair(Of String, Layer) In Module1.LayerV.LayerListe
            Select Case L.Value.Objektart
                Case Objektarten.AUSTAL_Pq
                    tlayer = GIS.Get(L.Value.LayerName)
                    ' FindFirst over the layer's full extent and then FindNext visit every shape
                    ' in the layer.
                    Tshape = tlayer.FindFirst(tlayer.Extent)
                    Do Until Tshape Is Nothing
                        tasc = ""
                        ' Each source contributes only its first point, written as its place
                        ' relative to gx/gy (the coordinate minus the reference value) and rounded
                        ' to 0.1. For example, an X of 2570800.0 gives 2570800.0 − 2570823.0 = −23.0.
                        text = text & Math.Round(Tshape.GetFirstPoint.X - dx, 1) & ChrW(9)
                        tyext = tyext & Math.Round(Tshape.GetFirstPoint.Y - dy, 1) & ChrW(9)
                        ' Hq and SO2 are written exactly as GetField returns them, with no
                        ' rounding or unit change.
                        tasc = Tshape.GetField("Hq")
                        thext = thext & tasc & ChrW(9)
                        tasc = Tshape.GetField("SO2")
                        tso2 = tso2 & tasc & ChrW(9)
                        Tshape = tlayer.FindNext()
                    Loop
                Case Else
            End Select
        Next
        ' The output path, title, weather file and grid header are fixed text; only the source
        ' lines come from layer data. Numbers joined with & or ToString follow the current
        ' culture's decimal separator.
        str_writer = New StreamWriter("C:\AustalTest\austal2000.txt")
        str_writer.WriteLine("------------------------------------------------------------------------")
        str_writer.WriteLine("' Eingabedatei für AUSTAL 2000 ")
        str_writer.WriteLine("------------------------------------------------------------------------")
        str_writer.WriteLine()
        str_writer.WriteLine("--------Allgemeine Rechenparameter--------------------------------------")
        str_writer.WriteLine("ti    " & ChrW(34) & "TestSO2" & ChrW(34))
        str_writer.WriteLine("az    " & ChrW(34) & "c:\austaltest\Meteodata\anno99.akt" & ChrW(34))
        str_writer.WriteLine("qs    -4")
        str_writer.WriteLine("--------Definition des Rechengitters------------------------------------")
        str_writer.WriteLine("gx    " & dx.ToString())
        str_writer.WriteLine("gy    " & dy.ToString())
        str_writer.WriteLine("x0    -1250")
        str_writer.WriteLine("y0    -1250")
        str_writer.WriteLine("dd    50")
        str_writer.WriteLine("nx    50")
        str_writer.WriteLine("ny    50")
        str_writer.WriteLine("z0    0.8")
        str_writer.WriteLine("--------Definition der Quellegeometrie(n)--------------------------------")
        str_writer.WriteLine(text.ToString())
        str_writer.WriteLine(tyext.ToString())
        str_writer.WriteLine(thext.ToString())
        str_writer.WriteLine("--------Definition der Quellstaerken------------------------------------")
        str_writer.WriteLine(tso2.ToString())
        str_writer.Close()
        ' Shell starts the program without waiting, so the handler returns while the calculation
        ' may still be running.
        Shell(ChrW(34) & "C:\austaltest\AUSTAL2000\austal2000.exe" & ChrW(34) & " C:\AustalTest\")
    End Sub

    ''' <summary>
    ''' Reads a fixed .dmna file and then converts it; the conversion works on whatever Load_dmna
    ''' read.
    ''' </summary>
    Private Sub LoadDmnaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadDmnaToolStripMenuItem.Click
        Dim dmna As New Austal2000.dmna_Grid
        dmna.Load_dmna("C:\test.dmna")
        dmna.ConvertToASCII_Grid()
    End Sub

    ''' <summary>
    ''' Replaces the viewer's coordinate system with the one looked up by EPSG code 4326 and
    ''' redraws; the layers are not changed.
    ''' </summary>
    Private Sub TranspToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TranspToolStripMenuItem.Click
        Dim tCS As TGIS_CSCoordinateSystem
        tCS = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(4326)
        GIS.CS = tCS
        GIS.Update()
    End Sub

    Private Sub SmoothToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SmoothToolStripMenuItem.Click
        ' Checks only the direct base class by name, so a layer two classes below TGIS_LayerVector
        ' would not match. For a match it only turns on the R-tree spatial index; no geometry is
        ' changed.
        If GIS.Get(ALayerName).GetType.BaseType.Name = "TGIS_LayerVector" Then
            Dim Ant As TGIS_LayerVector = GIS.Get(ALayerName)
            Ant.UseRTree = True
        End If
    End Sub

    ''' <summary>
    ''' Builds a new Voronoi layer from the active layer's points and colours each cell by its area.
    ''' The layer is named "voronoi", is 60 percent transparent and is added to the viewer and the
    ''' legend.
    ''' </summary>
    Private Sub StopToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StopToolStripMenuItem.Click
        Dim nextBoundaries As TGIS_LayerVector
        nextBoundaries = New TGIS_LayerVoronoi() ' Set correct type
        nextBoundaries.Name = "voronoi"

        ' Only features within the current viewer extent are imported, as points, with no field
        ' filter.
        nextBoundaries.ImportLayer(GIS.Get(ALayerName), GIS.Extent, _
           TGIS_ShapeType.Point, "", False)
        nextBoundaries.Transparency = 60
        nextBoundaries.Params.Render.Expression = "GIS_AREA"
        ' Areas from 1.0E+7 to 1.3E+9 are spread over 10 colour zones from white to red.
        nextBoundaries.Params.Render.MinVal = 1.0E+7
        nextBoundaries.Params.Render.MaxVal = 1.3E+9
        nextBoundaries.Params.Render.StartColor = System.Drawing.Color.White
        nextBoundaries.Params.Render.EndColor = System.Drawing.Color.Red
        nextBoundaries.Params.Render.Zones = 10
        ' The area colour is set to the render colour, so the fill takes each shape's colour from
        ' the zone ramp above.
        nextBoundaries.Params.Area.Color = TatukGIS.NDK.TGIS_Utils.GIS_RENDER_COLOR()

        ' The new layer takes the viewer's coordinate system so it lines up with the layers it was
        ' built from.
        nextBoundaries.CS = GIS.CS
        GIS.Add(nextBoundaries)
        GIS.Update()
        GIS_Legend.Update()
    End Sub

    ''' <summary>
    ''' Copies every shape of a layer chosen in the dialog into the active layer, with its geometry
    ''' and field values. The field structure of the chosen layer is imported first.
    ''' </summary>
    Private Sub CopyParameterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyParameterToolStripMenuItem.Click

        Dim KachelLayer As TGIS_LayerVector = GIS.Get(ALayerName)
        ' Pending edits to the target are saved before the dialog opens; this happens even if the
        ' user then cancels.
        KachelLayer.SaveAll()
        '-----Iiter über Kachel-Layer
        Dim Tshape As TGIS_Shape
        Dim tlayer As TGIS_LayerSHP
        Layer_Select.InitLayer("Select a Kachel-Layer", TatukLayerTypes.LayerVector)
        Layer_Select.ShowDialog()
        Dim TLayerName As String = Layer_Select.LayerName
        ' An empty name means the dialog was cancelled; nothing is imported, but the save above
        ' has already run.
        If TLayerName = "" Then Exit Sub

        tlayer = GIS.Get(TLayerName)
        ' The structure is imported before any shape is copied, so CopyFields finds the source
        ' fields on the target.
        KachelLayer.ImportStructure(CType(tlayer, TGIS_LayerVector))
        Tshape = tlayer.FindFirst(tlayer.Extent)
        Do Until Tshape Is Nothing
            Dim NewShape As TGIS_Shape
            ' Each copy is created as a 2-D point, whatever the source shape's type, and then
            ' receives the source geometry.
            NewShape = KachelLayer.CreateShape(TGIS_ShapeType.Point, TGIS_DimensionType.XY)
            NewShape.CopyGeometry(Tshape)
            NewShape.CopyFields(Tshape)
            Tshape = tlayer.FindNext()
        Loop
        GIS.Update()
    End Sub


    ''' <summary>
    ''' Saves the toolbar layout together with the other user settings, including the toolbar flags
    ''' set by the toggle items above; loading restores only the toolbar layout.
    ''' </summary>
    Private Sub SaveToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem1.Click
        ToolStripManager.SaveSettings(Me)
        My.Settings.Save()
    End Sub

    Private Sub LoadToolstripSettingsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadToolstripSettingsToolStripMenuItem.Click
        ToolStripManager.LoadSettings(Me)
    End Sub

    ''' <summary>
    ''' The four mode buttons follow the same rule: while digitising, the mode changes only after
    ''' the user confirms. Escape runs first and then the new mode is set; answering No keeps both
    ''' the mode and the digitising.
    ''' </summary>
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        If DigAktiv Then
            If MsgBox("Digitalisierung abbrechen?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Escape()
                GIS.Mode = TGIS_ViewerMode.Zoom
            End If
        Else
            GIS.Mode = TGIS_ViewerMode.Zoom
        End If
    End Sub

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        If DigAktiv Then
            If MsgBox("Digitalisierung abbrechen?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Escape()
                GIS.Mode = TGIS_ViewerMode.UserDefined
            End If
        Else
            GIS.Mode = TGIS_ViewerMode.UserDefined
        End If
    End Sub


    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        If DigAktiv Then
            If MsgBox("Digitalisierung abbrechen?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Escape()
                GIS.Mode = TGIS_ViewerMode.Select
            End If
        Else
            GIS.Mode = TGIS_ViewerMode.Select
        End If
    End Sub


    Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
        If DigAktiv Then
            If MsgBox("Digitalisierung abbrechen?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Escape()
                GIS.Mode = TGIS_ViewerMode.Drag
            End If
        Else
            GIS.Mode = TGIS_ViewerMode.Drag
        End If
    End Sub

    Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
        ZoomToLayer(ALayerName)
    End Sub

    ''' <summary>
    ''' Zooms to the union of all layer extents, leaving out the "Selection" layer, and gives that
    ''' layer the same extent.
    ''' </summary>
    Private Sub ToolStripButton17_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton17.Click
        Dim Tlayer As TGIS_LayerAbstract
        Dim myExt As TGIS_Extent
        Try

            ' The first layer starts the union without the name check; the loop from index 1 skips
            ' only later layers named "Selection".
            If GIS.Items.Count > 0 Then
                Tlayer = GIS.Items(0)
                myExt = Tlayer.Extent
                For i As Integer = 1 To GIS.Items.Count - 1
                    Tlayer = GIS.Items(i)
                    If Tlayer.Name = "Selection" Then Continue For
                    myExt = TGIS_Utils.GisMaxExtent(myExt, Tlayer.Extent)
                Next

            End If
            ' Setting the Selection layer's extent to the full union keeps it covering every layer
            ' shown.
            Tlayer = GIS.Get("Selection")
            If Not IsNothing(Tlayer) Then Tlayer.Extent = myExt
            GIS.VisibleExtent = myExt

            GIS.Update()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
