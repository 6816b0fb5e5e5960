' Menu and toolbar handlers of the main form that bring outside data into GIS layers and run a few
' layer and grid operations. Each import follows the same steps. It creates a layer with
' CreateNewLayer and fetches it back from GIS by the same name. It then adds shapes one at a time
' between Lock and Unlock, and finally passes the layer to ZoomToLayer. The XYZ and CSV imports
' share one loop: they can restrict the import to the extent of a saved view chosen in
' Combo_Select, split each line on commas, spaces, semicolons or tabs, and add one 3D point per
' line. Other handlers start a calculation from the project's XML files, set the map scale from a
' toolbar box, buffer the selected shape, and copy attributes between overlapping shapes of two
' layers with fixed names.
Imports TatukGIS.NDK
Imports TatukGIS.NDK.TGIS_Utils
Imports Rechenkern
Imports System.IO
Imports System.Threading
Imports System.Security.Permissions
Imports devDept.Eyeshot
Imports Calculation

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private m As Boolean

    Private Sub XportCalcTablesToCSVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles XportCalcTablesToCSVToolStripMenuItem.Click
        Export_CalTablesTo_CSV()
    End Sub

    Private Sub GIS_PrintPage(_sender As Object, _e As TatukGIS.NDK.TGIS_PrintPageEventArgs) Handles GIS.PrintPage

    End Sub

    ''' <summary>
    ''' Fills the info window with German descriptions of three menu functions. Each ends in CR LF
    ''' so it shows as its own paragraph, and the box is cleared first so that repeated clicks do
    ''' not add the text again.
    ''' </summary>
    Private Sub InfoToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles InfoToolStripMenuItem1.Click
        Info_unsuported_functions.RichTextBox1.Clear()
        Info_unsuported_functions.RichTextBox1.AppendText("Set Coordinate System... -> Kann zur Koordinatentransformation zwischen verschiedenen Bezugssystemen verwendet werden" & Chr(13) & Chr(10))
        Info_unsuported_functions.RichTextBox1.AppendText("Select with all Shapes... -> Es ist möglich mit selektierten Shapes eines Layers Shapes auf einem anderen Layer zu markieren. Z.Bsp. können Höhenpunkte die sich innerhalb von mehreren Gebädepolygonen befinden gelöscht werden." & Chr(13) & Chr(10))
        Info_unsuported_functions.RichTextBox1.AppendText("Create Buffer... -> Um ein ausgewähltes Objekt wird ein Puffer (neues Shape) in dem vorgegebenem Abstand erstellt. Kann z.B. dazu verwendet werden um Gebäude auszuwählen die in einem bestimmten Abstand zur einer Straße (der Puffer um das Straßenpolygon erstellen) liegen." & Chr(13) & Chr(10))
        Info_unsuported_functions.Show()
    End Sub

    ''' <summary>
    ''' Reads a BNA file (per record: quoted names and a point count, then that many "x,y" lines)
    ''' into a new layer named after the file, without object type like an imported shapefile (the
    ''' type is chosen on the layer info tab). The count gives the kind: 1 a point, a negative count a
    ''' line, 2 an ellipse (centre, then major and minor radius; minor 0 is a circle) taken as a
    ''' polygon, more a polygon whose ring ends where it returns to its first point (further points
    ''' are the next ring). A shapefile holds one kind, so a file of several kinds gives one layer
    ''' each, named file_Polygon, file_Linie, file_Punkt. The names go into NAME, NAME2, NAME3...
    ''' The file is read twice: for the kinds and their most names, then for the shapes.
    ''' </summary>
    Private Sub BNAToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BNAToolStripMenuItem.Click
        ' Without an open project the handler returns before any dialog is shown.
        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub
        OpenFileDialog1.Filter = "BNA (.bna)|*.bna|All files (*.*)|*.*"
        OpenFileDialog1.DefaultExt = "bna"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = False
        If OpenFileDialog1.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub

        Try
            ' The file name without extension is the base of every layer name created below.
            Dim Dateiname As String = New FileInfo2(OpenFileDialog1.FileName).NameOExtention
            ' NamenZahl holds, for each shape kind, the largest number of name fields found in any
            ' record header of that kind. Layers holds the layer created for each kind. Layers
            ' stays empty during the first pass, so that pass only counts.
            Dim NamenZahl As New Dictionary(Of TGIS_ShapeType, Integer)
            Dim Layers As New Dictionary(Of TGIS_ShapeType, TGIS_LayerSHP)
            ' In pass 1 NamenZahl is still empty, so the inner loop creates no layers and every
            ' record is skipped at the ContainsKey test after being counted. Pass 2 first creates
            ' one layer per counted kind, then reads the file again and builds the shapes.
            For Durchgang As Integer = 1 To 2
                For Each Art As TGIS_ShapeType In NamenZahl.Keys
                    Dim LayerName As String = Dateiname
                    ' A suffix is added only when the file mixes kinds. For example, a file
                    ' "roads" holding lines and points gives roads_Linie and roads_Punkt, while a
                    ' file holding only lines gives the single layer "roads".
                    If NamenZahl.Count > 1 Then LayerName = Dateiname & If(Art = TGIS_ShapeType.Point, "_Punkt", If(Art = TGIS_ShapeType.Arc, "_Linie", "_Polygon"))
                    ' If CreateNewLayer fails, the kind gets no entry in Layers, so its records
                    ' are later skipped instead of raising an error.
                    If Not CreateNewLayer(LayerName, Art, Objektarten.Nicht_Zugewiesen, LayerVerwaltung.dBFelder.NichtZugeordnet, LayerVerwaltung.dBFelder.NichtZugeordnetErg) Then Continue For
                    Layers.Add(Art, GIS.Get(LayerName))
                    ' One 255-character string field is created per name column. A largest count
                    ' of 3 gives NAME, NAME2 and NAME3.
                    For n As Integer = 1 To NamenZahl(Art)
                        Layers(Art).AddField(If(n = 1, "NAME", "NAME" & n), TGIS_FieldType.String, 255, 0)
                    Next
                Next
                ' Setting the comma delimiter and HasFieldsEnclosedInQuotes keeps a quoted name
                ' that contains commas in one field.
                Using Leser As New FileIO.TextFieldParser(OpenFileDialog1.FileName)
                    Leser.SetDelimiters(",")
                    Leser.HasFieldsEnclosedInQuotes = True
                    Do Until Leser.EndOfData
                        ' The last header field is the point count and every field before it is a
                        ' name. CInt throws on a count that is not a number, which ends the import
                        ' in the Catch below.
                        Dim Kopf() As String = Leser.ReadFields()
                        Dim Anzahl As Integer = CInt(Kopf(Kopf.Length - 1))
                        Dim Punkte As New List(Of TGIS_Point)
                        ' Coordinate lines are read until at least |count| points are collected. A
                        ' line may hold several x,y pairs because the loop steps by two, and an
                        ' odd trailing value is ignored. Val turns text that is not a number into
                        ' 0 instead of throwing.
                        Do While Punkte.Count < Math.Abs(Anzahl)
                            Dim Werte() As String = Leser.ReadFields()
                            For i As Integer = 0 To Werte.Length - 2 Step 2
                                Punkte.Add(GisPoint(Val(Werte(i)), Val(Werte(i + 1))))
                            Next
                        Loop
                        ' Polygon is the default. A count of 0 reads no points and still yields an
                        ' empty polygon shape in pass 2.
                        Dim Art As TGIS_ShapeType = TGIS_ShapeType.Polygon
                        If Math.Abs(Anzahl) = 1 Then
                            Art = TGIS_ShapeType.Point
                        ElseIf Anzahl < 0 Then
                            Art = TGIS_ShapeType.Arc
                        ElseIf Anzahl = 2 Then
                            ' The ellipse is axis-aligned and sampled at 5-degree steps (pi/36). k
                            ' runs from 0 to 72, giving 73 points, so the last point repeats the
                            ' first and closes the ring. Example: centre (100,200) with second
                            ' point (10,0) is a circle of radius 10 that starts and ends at
                            ' (110,200).
                            Dim Mitte As TGIS_Point = Punkte(0)
                            Dim Rx As Double = Punkte(1).X
                            Dim Ry As Double = If(Punkte(1).Y = 0, Rx, Punkte(1).Y)
                            Punkte.Clear()
                            For k As Integer = 0 To 72
                                Punkte.Add(GisPoint(Mitte.X + Rx * Math.Cos(k * Math.PI / 36), Mitte.Y + Ry * Math.Sin(k * Math.PI / 36)))
                            Next
                        End If
                        ' Counting runs in both passes. In pass 2 it no longer matters, because
                        ' the layers and their fields were already created from the first pass's
                        ' counts.
                        If NamenZahl.ContainsKey(Art) Then NamenZahl(Art) = Math.Max(NamenZahl(Art), Kopf.Length - 1) Else NamenZahl.Add(Art, Kopf.Length - 1)
                        If Not Layers.ContainsKey(Art) Then Continue Do
                        Dim aShape As TGIS_Shape = Layers(Art).CreateShape(Art)
                        aShape.Lock(TGIS_Lock.Extent)
                        aShape.AddPart()
                        ' Anfang is the index of the current ring's first point. Example: for
                        ' points A B C A D E F D, a new part starts after i=3, and Anfang becomes
                        ' 4. The closing D at i=7 is the last point, so the i < Count-1 test keeps
                        ' an empty part from being opened after it.
                        Dim Anfang As Integer = 0
                        For i As Integer = 0 To Punkte.Count - 1
                            aShape.AddPoint(Punkte(i))
                            ' A ring that is back at its first point ends there; points left start the next ring.
                            If Art = TGIS_ShapeType.Polygon AndAlso i > Anfang AndAlso i < Punkte.Count - 1 AndAlso Punkte(i).X = Punkte(Anfang).X AndAlso Punkte(i).Y = Punkte(Anfang).Y Then
                                aShape.AddPart()
                                Anfang = i + 1
                            End If
                        Next
                        ' Header name n goes to NAME or NAME(n+1), matching the fields made in
                        ' pass 2. Because the field count is the maximum for the kind, every
                        ' record's names fit.
                        For n As Integer = 0 To Kopf.Length - 2
                            aShape.SetField(If(n = 0, "NAME", "NAME" & (n + 1)), Kopf(n))
                        Next
                        aShape.Unlock()
                    Loop
                End Using
            Next
            ' Each created layer is passed to ZoomToLayer in turn.
            For Each aktLayer As TGIS_LayerSHP In Layers.Values
                ZoomToLayer(aktLayer.Name)
            Next
        Catch ex As Exception
            ' Any failure, such as a bad count or a read error, shows its message and ends the
            ' import. Layers and shapes already added are not removed here.
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for a .txt target, starting in the project folder when one is set. The coordinates are
    ''' written only if the dialog returns OK.
    ''' </summary>
    Private Sub ExportGeometrieToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportGeometrieToolStripMenuItem.Click
        Dim saveFD As SaveFileDialog = New SaveFileDialog
        If Not IsNothing(ProjSetup.General.ProjectPath) Then
            saveFD.InitialDirectory = ProjSetup.General.ProjectPath
        End If
        saveFD.Filter = "*.txt|*.txt"
        saveFD.FilterIndex = 1
        saveFD.RestoreDirectory = True

        If saveFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Export_Koordinaten_als_Text(saveFD.FileName)
        End If


    End Sub
    Private Sub ToolStripTextBox2_Click(sender As Object, e As EventArgs) Handles ToolStripTextBox2.Click
        ' Under Mono Enter in the drop-down's box raises Click, not KeyDown, and a mouse click into
        ' the box none: a scale typed there, after "1:" or alone, is taken here.
        If Val(ToolStripTextBox2.Text.Replace("1:", "")) > 0 Then GIS.ScaleAsFloat = 1.0 / Val(ToolStripTextBox2.Text.Replace("1:", ""))
        ToolStripTextBox2.Text = ""
    End Sub

    ''' <summary>
    ''' Example: typing "2500" and Enter sets the scale to 1/2500 = 0.0004. For "1:2500", Val stops
    ''' at the colon and returns 1, so the scale is briefly set to 1.0. PerformClick then raises
    ''' Click, which strips "1:", reads 2500, sets 1/2500 and clears the box. Afterwards "1:" is put
    ''' back as the prompt. Text that gives 0 or less does nothing and is left in the box.
    ''' </summary>
    Private Sub ToolStripTextBox2_KeyDown(sender As Object, e As KeyEventArgs) Handles ToolStripTextBox2.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Val(ToolStripTextBox2.Text) > 0 Then
                GIS.ScaleAsFloat = 1.0 / Val(ToolStripTextBox2.Text)
                ToolStripTextBox2.PerformClick()
                ToolStripTextBox2.Text = "1:"
            End If
        End If
    End Sub

    Private Sub CreateGridfromUseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateGridfromUseToolStripMenuItem.Click
        CreateGridFromSHP(ALayerName)
    End Sub

    Private Sub ImportCalkXMLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportCalkXMLToolStripMenuItem.Click
        Try

            ' Without an open project nothing is calculated.
            If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub
            ' A new RKern is made for each run, with its result table set to <Results
            ' folder>\<project>_Res.xml.
            RKern = New RKern
            RKern.SetErgTabPath = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Res.xml"
            Dim SetupFile As String = ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_Setup.XML"
            ' The project is marked as a single-point calculation, and both result table names are
            ' cleared before the run.
            ProjSetup.General.CalcArt = "1/Einzelpunkt"
            ProjSetup.General.ResultsTableName = ""
            ProjSetup.General.SumResultsTableName = ""
            If ProjSetup.Kacheln.UseTiles = False Then
                ' Any open single-point result form is closed and its reference released before
                ' the new calculation.
                If Not IsNothing(EinzelPunkt_Erg_Form) Then
                    EinzelPunkt_Erg_Form.Close()
                    EinzelPunkt_Erg_Form = Nothing
                End If
                ' Steps run in this order: parameter setup, then loading CalcXML.xml, and only if
                ' loading returns True, the calculation and KalkEnde. The message list is written
                ' to <project>_Protokoll.XML in both branches, so the log also records a failed
                ' load.
                RKern.ParaEinstellung()
                If RKern.Load_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml") = True Then
                    RKern.SAOSBerechnung()
                    RKern.KalkEnde()
                    RKern.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
                Else
                    RKern.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
                    MsgBox("Error in the calculation-file Calc_XML.xml!", vbCritical)
                End If
            End If


            ' With tiles, MakeCalkFiles2 runs instead. The RKern and project settings made above
            ' are still applied first.
            If ProjSetup.Kacheln.UseTiles = True Then

                MakeCalkFiles2()


            End If
        Catch ex As Exception
            ' Both the message and the source of the exception are shown, one after the other.
            MsgBox(ex.Message)
            MsgBox(ex.Source)
        End Try

    End Sub

    Private Sub ImportXYZShipfinderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportXYZShipfinderToolStripMenuItem.Click
        ' Declared outside the Try so the Catch can dispose the reader when reading fails.
        Dim aStreamReader As StreamReader = Nothing
        Try
            Dim ext As TGIS_Extent
            Dim Limit_Extent As Boolean
            Dim aktLayer As TGIS_LayerSHP
            Dim Delimiters() As Char = {",", " ", ";", vbTab}
            Dim Import_Tempfile As FileInfo2
            Dim OFD As New OpenFileDialog
            OFD.InitialDirectory = "."
            OFD.Filter = "*.xyz|*.xyz|*.txt|*.txt|All files (*.*)|*.*"
            OFD.FilterIndex = 1
            OFD.RestoreDirectory = True
            If OFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Import_Tempfile = New FileInfo2(OFD.FileName)
            Else
                Exit Sub
            End If

            ' The dialog lists saved views. Only when an item is selected and found in
            ' ProjSetup.ViewList is ext copied from that view and the import limited. Otherwise
            ' every line is imported.
            If Sprache = Sprachen.english Then
                Combo_Select.Init("Limit import to view-extent?")
            Else
                Combo_Select.Init("Import auf View begrenzen?")
            End If
            Combo_Select.ShowDialog()
            Limit_Extent = False
            If Combo_Select.ComboBox1.Items.Count > 0 Then
                Dim aViewName As String = ""
                If Not (IsNothing(Combo_Select.ComboBox1.SelectedItem)) Then
                    aViewName = Combo_Select.ComboBox1.SelectedItem.ToString
                    If ProjSetup.ViewList.ContainsKey(aViewName) Then
                        Limit_Extent = True
                        ext.XMin = ProjSetup.ViewList(aViewName).Extent.XMin
                        ext.XMax = ProjSetup.ViewList(aViewName).Extent.XMax
                        ext.YMin = ProjSetup.ViewList(aViewName).Extent.YMin
                        ext.YMax = ProjSetup.ViewList(aViewName).Extent.YMax
                    End If
                End If
            End If

            Dim sLayerName As String
            Dim aShape As TGIS_Shape
            Dim aZeile As String
            Dim abschnitte() As String
            Dim StreamReaderPosition As Double
            Dim ZeilenWert As String = ""


            sLayerName = Import_Tempfile.NameOExtention
            ' The layer is created as a height-point layer, then given five more fields for the
            ' ship data read below.
            CreateNewLayer(sLayerName, TatukGIS.NDK.TGIS_ShapeType.Point, Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg)
            aktLayer = GIS.Get(sLayerName)

            aktLayer.AddField("HEADING", TGIS_FieldType.Float, 0, 1)
            aktLayer.AddField("COURSE", TGIS_FieldType.Float, 0, 1)
            aktLayer.AddField("SPEED", TGIS_FieldType.Float, 0, 1)
            aktLayer.AddField("NAME", TGIS_FieldType.String, 254, 0)
            aktLayer.AddField("MMSI", TGIS_FieldType.String, 254, 0)

            aStreamReader = New StreamReader(Import_Tempfile.FullName)
            ZeilenWert = ""
            ' Progress adds each line's length as a percentage of the file's byte length. A
            ' 50-character line in a 10,000-byte file adds 0.5. Line breaks are not counted, so
            ' the bar is set to 100 explicitly after the loop.
            ToolStripProgressBar1.Value = 0
            Do
                aZeile = aStreamReader.ReadLine
                If IsNothing(aZeile) Then Exit Do

                StreamReaderPosition += aZeile.Length / aStreamReader.BaseStream.Length * 100
                If ToolStripProgressBar1.Value <= 100 Then ToolStripProgressBar1.Value = StreamReaderPosition
                aZeile = aZeile.Trim
                ' Column use: 2 is MMSI, 3 is X, 4 is Y, 5 is course, 6 is speed, 7 is heading and
                ' 9 is name. Quotes are removed only from the coordinates. The first line is
                ' parsed like every other, and a line with fewer than ten fields throws, which
                ' stops the import with its message.
                abschnitte = aZeile.Split(Delimiters, StringSplitOptions.RemoveEmptyEntries)
                If Limit_Extent = True Then
                    ' The extent test uses the same X and Y that become the point, so only points
                    ' inside the chosen view are created.
                    If GisIsPointInsideExtent(GisPoint(CDbl(abschnitte(3).Replace("""", "")), CDbl(abschnitte(4).Replace("""", ""))), ext) = True Then
                        aShape = aktLayer.CreateShape(TGIS_ShapeType.Point, TGIS_DimensionType.XYZ)
                        aShape.Lock(TGIS_Lock.Extent)
                        aShape.AddPart()
                        ' The Z value is always 0: the string "0" is converted back with CDbl.
                        ZeilenWert = 0
                        aShape.AddPoint3D(GisPoint3D(CDbl(abschnitte(3).Replace("""", "")), CDbl(abschnitte(4).Replace("""", "")), CDbl(ZeilenWert), 0))
                        aShape.SetField("HEADING", abschnitte(7))
                        aShape.SetField("COURSE", abschnitte(5))
                        aShape.SetField("SPEED", abschnitte(6))
                        aShape.SetField("NAME", abschnitte(9))
                        aShape.SetField("MMSI", abschnitte(2))
                        aShape.Unlock()
                    End If
                Else
                    aShape = aktLayer.CreateShape(TGIS_ShapeType.Point, TGIS_DimensionType.XYZ)
                    aShape.Lock(TGIS_Lock.Extent)
                    aShape.AddPart()
                    ZeilenWert = 0
                    aShape.AddPoint3D(GisPoint3D(CDbl(abschnitte(3).Replace("""", "")), CDbl(abschnitte(4).Replace("""", "")), CDbl(ZeilenWert), 0))
                    aShape.SetField("HEADING", abschnitte(7))
                    aShape.SetField("COURSE", abschnitte(5))
                    aShape.SetField("SPEED", abschnitte(6))
                    aShape.SetField("NAME", abschnitte(9))
                    aShape.SetField("MMSI", abschnitte(2))
                    aShape.Unlock()
                End If
            Loop
            ' The layer extent is recalculated once after all shapes are added, before zooming to
            ' the layer.
            aktLayer.RecalcExtent()
            ZoomToLayer(aktLayer.Name)
            ToolStripProgressBar1.Value = 100
            aStreamReader.Close()
            aStreamReader.Dispose()
        Catch ex As Exception
            ' On error the reader is disposed. Shapes created before the failing line remain in
            ' the layer.
            If Not IsNothing(aStreamReader) Then aStreamReader.Dispose()
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub S03PolygonmitTeilstückenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles S03PolygonmitTeilstückenToolStripMenuItem.Click
        Create_Line.ShowDialog()
    End Sub

    ''' <summary>
    ''' The tooltip is read from Undo.Undo_Info on every hover, so it follows the current undo
    ''' state.
    ''' </summary>
    Private Sub BtnUndo_MouseEnter(sender As Object, e As EventArgs) Handles BtnUndo.MouseEnter
        BtnUndo.ToolTipText = Undo.Undo_Info
    End Sub

    ''' <summary>
    ''' Opens one grid file and sets every border cell (first and last row, first and last column)
    ''' to 180; corner cells are written twice. Path is set to a second file name before Save is
    ''' called. GridValue takes the column index first.
    ''' </summary>
    Private Sub WriteGridToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles WriteGridToolStripMenuItem.Click
        Dim aGrid_1 As New EsriGrid
        Dim aGrid_2 As New EsriGrid
        aGrid_1.Path = "E:\test\Flächenkarte\test\test_GridFiles\GMH-KatasterIndu_N_5m.grd"
        aGrid_1.Open()
        aGrid_1.Path = "E:\test\Flächenkarte\test\test_GridFiles\Grid_Rand_10.grd"
        Dim nRow, nCol As Integer

        nRow = aGrid_1.NROWS
        nCol = aGrid_1.NCOLS
        For iCol As Integer = 0 To nCol - 1
            aGrid_1.GridValue(iCol, 0) = 180
            aGrid_1.GridValue(iCol, nRow - 1) = 180

        Next
        For iRow As Integer = 0 To nRow - 1
            aGrid_1.GridValue(0, iRow) = 180
            aGrid_1.GridValue(nCol - 1, iRow) = 180
        Next
        aGrid_1.Save()
    End Sub

    ''' <summary>
    ''' Same flow as the XYZ import, except that the first line is skipped as a header. Column 2 is
    ''' the height, which is stored both as Z and in Z_Abs, and columns 3 and 4 are X and Y.
    ''' </summary>
    Private Sub ImportCSVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportCSVToolStripMenuItem.Click
        Dim aStreamReader As StreamReader = Nothing
        Try
            Dim ext As TGIS_Extent
            Dim Limit_Extent As Boolean
            Dim aktLayer As TGIS_LayerSHP

            Dim Delimiters() As Char = {",", " ", ";", vbTab}
            Dim Import_Tempfile As FileInfo2
            Dim OFD As New OpenFileDialog
            OFD.InitialDirectory = "."
            OFD.Filter = "*.csv|*.csv|*.txt|*.txt|All files (*.*)|*.*"
            OFD.FilterIndex = 1
            OFD.RestoreDirectory = True
            If OFD.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Import_Tempfile = New FileInfo2(OFD.FileName)
            Else
                Exit Sub
            End If

            If Sprache = Sprachen.english Then
                Combo_Select.Init("Limit import to view-extent?")
            Else
                Combo_Select.Init("Import auf View begrenzen?")
            End If
            Combo_Select.ShowDialog()
            Limit_Extent = False
            If Combo_Select.ComboBox1.Items.Count > 0 Then
                Dim aViewName As String = ""
                If Not (IsNothing(Combo_Select.ComboBox1.SelectedItem)) Then
                    aViewName = Combo_Select.ComboBox1.SelectedItem.ToString
                    If ProjSetup.ViewList.ContainsKey(aViewName) Then
                        Limit_Extent = True
                        ext.XMin = ProjSetup.ViewList(aViewName).Extent.XMin
                        ext.XMax = ProjSetup.ViewList(aViewName).Extent.XMax
                        ext.YMin = ProjSetup.ViewList(aViewName).Extent.YMin
                        ext.YMax = ProjSetup.ViewList(aViewName).Extent.YMax
                    End If
                End If
            End If

            Dim sLayerName As String
            Dim aShape As TGIS_Shape
            Dim aZeile As String
            Dim abschnitte() As String
            Dim zeilennummer As Integer
            Dim StreamReaderPosition As Double
            Dim ZeilenWert As String = ""


            sLayerName = Import_Tempfile.NameOExtention
            CreateNewLayer(sLayerName, TatukGIS.NDK.TGIS_ShapeType.Point, Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg)
            aktLayer = GIS.Get(sLayerName)
            aStreamReader = New StreamReader(Import_Tempfile.FullName)
            ZeilenWert = ""
            zeilennummer = 0
            ToolStripProgressBar1.Value = 0
            Do
                aZeile = aStreamReader.ReadLine
                zeilennummer += 1 ' wird an headern vorbei gezählt
                If IsNothing(aZeile) Then Exit Do
                If zeilennummer > 1 Then
                    StreamReaderPosition += aZeile.Length / aStreamReader.BaseStream.Length * 100
                    If ToolStripProgressBar1.Value <= 100 Then ToolStripProgressBar1.Value = StreamReaderPosition
                    aZeile = aZeile.Trim
                    abschnitte = aZeile.Split(Delimiters, StringSplitOptions.RemoveEmptyEntries)
                    If Limit_Extent = True Then
                        If GisIsPointInsideExtent(GisPoint(CDbl(abschnitte(3)), CDbl(abschnitte(4))), ext) = True Then
                            aShape = aktLayer.CreateShape(TGIS_ShapeType.Point, TGIS_DimensionType.XYZ)
                            aShape.Lock(TGIS_Lock.Extent)
                            aShape.AddPart()
                            ' Val returns 0 for a height that is not a number, while CDbl on X or
                            ' Y throws and ends the import.
                            ZeilenWert = Val(abschnitte(2))
                            aShape.AddPoint3D(GisPoint3D(CDbl(abschnitte(3)), CDbl(abschnitte(4)), CDbl(ZeilenWert), 0))
                            aShape.SetField("Z_Abs", ZeilenWert)
                            aShape.Unlock()
                        End If
                    Else
                        aShape = aktLayer.CreateShape(TGIS_ShapeType.Point, TGIS_DimensionType.XYZ)
                        aShape.Lock(TGIS_Lock.Extent)
                        aShape.AddPart()
                        ZeilenWert = Val(abschnitte(2))
                        aShape.AddPoint3D(GisPoint3D(CDbl(abschnitte(3)), CDbl(abschnitte(4)), CDbl(ZeilenWert), 0))
                        aShape.SetField("Z_Abs", ZeilenWert)
                        aShape.Unlock()
                    End If
                End If
            Loop
            aktLayer.RecalcExtent()
            ZoomToLayer(aktLayer.Name)
            ToolStripProgressBar1.Value = 100
            aStreamReader.Close()
            aStreamReader.Dispose()
        Catch ex As Exception
            If Not IsNothing(aStreamReader) Then aStreamReader.Dispose()
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ContextMenuStrip1_GisLegend_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStrip1_GisLegend.ItemClicked

    End Sub

    Private Sub Zoom_to_Layer_Click(sender As Object, e As EventArgs) Handles Zoom_to_Layer.Click
        ' Zooms only when the legend has a selected layer.
        If Not IsNothing(GIS_Legend.GIS_Layer) Then
            ZoomToLayer(ALayerName)
        End If
    End Sub

    Private Sub Open_in_Explorer_Click(sender As Object, e As EventArgs) Handles Open_in_Explorer.Click
        ' Acts only when the legend has a selected layer and that layer has a file path.
        If Not IsNothing(GIS_Legend.GIS_Layer) Then
            If Not IsNothing(GIS_Legend.GIS_Layer.Path) Then
                Dim aFileInfo As New FileInfo(GIS_Legend.GIS_Layer.Path)
                ' "/select," makes Explorer open the containing folder with the file highlighted.
                ' The path is quoted so spaces do not split it. Where there is no Explorer the folder is opened.
                If Environment.OSVersion.Platform = PlatformID.Unix Then OpenWinExplorer(IO.Path.GetDirectoryName(GIS_Legend.GIS_Layer.Path.Replace("\", "/"))) Else Process.Start("explorer.exe", "/select, """ & GIS_Legend.GIS_Layer.Path & """")
            End If
        End If
    End Sub

    Private Sub GridBerchnungsGToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GridBerchnungsGToolStripMenuItem.Click
        Grid_inside_BerG(ALayerName)
    End Sub

    ''' <summary>
    ''' Opens a grid at a fixed path and writes a step-value version of it to a second fixed file.
    ''' </summary>
    Private Sub GridRoundToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GridRoundToolStripMenuItem.Click
        Dim EsriGrid As New EsriGrid

        EsriGrid.Path = "E:\Rechenmodelle\2015_Allarix_Schiffahrt\Schiff_Koeln_Berechnung\Schifffahrt_2015\Datenübergabe\Lärmkarte_Berufsschifffahrt_Rhein_2015_N.grd"
        EsriGrid.Open()
        EsriGrid.Convert_To_Step_Values("E:\Rechenmodelle\2015_Allarix_Schiffahrt\Schiff_Koeln_Berechnung\Schifffahrt_2015\Datenübergabe\Lärmkarte_Berufsschifffahrt_Rhein_2015_N_Max_ramp.grd")

    End Sub

    Private Sub BandanlagenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BandanlagenToolStripMenuItem.Click
        Imoprt_Bandanlagen.ShowDialog()
    End Sub

    Private Sub FingerprintToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FingerprintToolStripMenuItem.Click
        Dim FingerPrint As String
        FingerPrint = Rechenkern.Security.FingerPrint.Value()
    End Sub

    Private Sub MInderungToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles MInderungToolStripMenuItem1.Click
        Minderung.Show()
    End Sub

    Private Sub SelectWithAllShapesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectWithAllShapesToolStripMenuItem.Click
        SelectShapes_All_WithAll()
    End Sub

    Private Sub CreateBufferToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles CreateBufferToolStripMenuItem1.Click
        ' Acts only when the layer named in the selection label is a vector layer and the shape-id
        ' box holds a number.
        If Funktionen.GetTatukType(Lbl_Sel_Shp_LayerName.Text, True) = "TGIS_LayerVector" Then
            Dim aLayer As TGIS_LayerVector
            aLayer = GIS.Get(Lbl_Sel_Shp_LayerName.Text)
            If IsNumeric(cmbShpId.SelectedItem) Then
                Dim aShape As TGIS_Shape
                aShape = aLayer.GetShape(CInt(cmbShpId.SelectedItem))
                If Not IsNothing(aShape) Then
                    Dim aTopology As New TGIS_Topology
                    Dim BufferDist As Double
                    ' Val returns 0 when the input box is cancelled or not a number, so a buffer
                    ' with distance 0 is still built.
                    BufferDist = Val(InputBox("Abstand zum Objekt in m:", "", "50"))
                    Dim bshape As TGIS_Shape = aTopology.MakeBuffer(aShape, BufferDist, 5, True)
                    ' The buffer shape goes to the "Selection" layer, created when it is missing;
                    ' the source layer is not changed.
                    If IsNothing(GIS.Get("Selection")) Then AddSelectionLayer(GIS.Extent)
                    CType(GIS.Get("Selection"), TGIS_LayerVector).AddShape(bshape)
                End If
            End If
        End If
        ' The map is redrawn in every case, even when no buffer was made.
        GIS.Update()
    End Sub

    ''' <summary>
    ''' For each shape of commune_any, every bldg3 shape found in its extent that passes the
    ''' relation string "T" against it gets the commune's toponyme in COMMUNE. A building matched by
    ''' several communes keeps the name from the last commune visited.
    ''' </summary>
    Private Sub KantonGebzuordnenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KantonGebzuordnenToolStripMenuItem.Click
        Dim aStr As String = ""
        Dim aStr2 As String = ""
        Dim aShape As TGIS_Shape
        Dim bShape As TGIS_Shape
        Dim aLayer As TGIS_LayerVector
        Dim bLayer As TGIS_LayerVector
        Dim aTopology As New TGIS_Topology


        bLayer = GIS.Get("commune_any")
        aLayer = GIS.Get("bldg3")

        ' The two layers keep separate search cursors, so the inner FindFirst/FindNext on bldg3
        ' does not disturb the outer FindNext on commune_any.
        aShape = bLayer.FindFirst(bLayer.Extent)
        Do While Not aShape Is Nothing
            aStr2 = aShape.GetField("toponyme")
            bShape = aLayer.FindFirst(aShape.Extent, , aShape, "T")
            Do While Not bShape Is Nothing
                ' MakeEditable's result is written to, because the field is set on the returned
                ' shape.
                bShape = bShape.MakeEditable()
                bShape.SetField("COMMUNE", aStr2)
                bShape = aLayer.FindNext
            Loop
            aShape = bLayer.FindNext
        Loop


    End Sub

    ''' <summary>
    ''' For each bat_s_any shape, every batiment_any shape matched with relation "T" is marked with
    ''' touched = 1. Only the first match, when Cnt is 0, copies Z_ROOF, NATURE and OBJECTID onto
    ''' the bat_s_any shape; OBJECTID goes into its OBJECTID2 field.
    ''' </summary>
    Private Sub GebAttrübertragenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GebAttrübertragenToolStripMenuItem.Click

        Dim aShape As TGIS_Shape
        Dim bShape As TGIS_Shape
        Dim aLayer As TGIS_LayerVector
        Dim bLayer As TGIS_LayerVector
        Dim aTopology As New TGIS_Topology
        Dim H, B, OID As Double
        Dim Cnt As Integer = 0

        bLayer = GIS.Get("bat_s_any")
        aLayer = GIS.Get("batiment_any")

        aShape = bLayer.FindFirst(bLayer.Extent)
        Do While Not aShape Is Nothing
            ' The counter is reset for each outer shape, so every bat_s_any shape takes its
            ' attributes from its own first match.
            Cnt = 0
            bShape = aLayer.FindFirst(aShape.Extent, , aShape, "T")
            Do While Not bShape Is Nothing
                bShape = bShape.MakeEditable()
                bShape.SetField("touched", 1)
                If Cnt = 0 Then
                    H = bShape.GetField("Z_ROOF")
                    B = bShape.GetField("NATURE")
                    OID = bShape.GetField("OBJECTID")
                    aShape = aShape.MakeEditable()
                    aShape.SetField("Z_ROOF", H)
                    aShape.SetField("NATURE", B)
                    aShape.SetField("OBJECTID2", OID)
                End If
                Cnt += 1
                bShape = aLayer.FindNext
            Loop
            aShape = bLayer.FindNext
        Loop

    End Sub

End Class
