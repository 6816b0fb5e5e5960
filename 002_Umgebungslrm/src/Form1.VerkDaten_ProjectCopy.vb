' Event handlers of the main form that act on the map viewer `GIS`, the active layer name
' `ALayerName`, the shape list `cmbShpId` and the layer label `Lbl_Sel_Shp_LayerName`, plus the
' project settings in `ProjSetup`. Several handlers read the layer named in the label and a shape
' from `cmbShpId`; one refills both so that later handlers work on the shapes it found. Two
' routines walk every shape of the road2 layer and copy one attribute from the nearest line of
' another layer, logging each choice to a text file. The project-copy handler copies the project
' folders, rewrites layer paths to the new folders and then switches `ProjSetup` to the copy
' before saving.
Imports System.IO

Imports TatukGIS.NDK.WinForms
Imports TatukGIS.NDK


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Starts polygon digitizing into the Selection layer. It cancels any running digitizing with
    ''' `Escape`, creates Selection from the current map extent when it is missing, and leaves the
    ''' viewer in ZoomEx mode with a cross cursor, `DigPolygon` set and Selection as the active
    ''' layer name.
    ''' </summary>
    Private Sub ToolStripButton28_Click(sender As Object, e As EventArgs) Handles ToolStripButton28.Click


        ' Answering No leaves the running digitizing untouched; Yes lets `Escape` end it.
        If Me.DigAktiv Then
            If MsgBox("Digitalisierung abbrechen?", MsgBoxStyle.YesNo) = vbNo Then
                Exit Sub
            End If
        End If

        Escape()


        If IsNothing(Me.GIS.Get("Selection")) Then
            AddSelectionLayer(Me.GIS.Extent)
        End If

        Dim TL As TatukGIS.NDK.TGIS_LayerVector
        TL = Me.GIS.Get("Selection")

        ' This check still guards the mode change in case `AddSelectionLayer` did not produce a
        ' vector layer called Selection.
        If Not IsNothing(TL) Then
            Me.ALayerName = "Selection"
            Me.GIS.Mode = TatukGIS.NDK.TGIS_ViewerMode.ZoomEx
            Me.GIS.Cursor = Cursors.Cross
            Me.DigPolygon = True
        End If

    End Sub

    ''' <summary>
    ''' Buffers shapes of the layer named in the label and adds the results to the Selection layer.
    ''' A numeric entry in `cmbShpId` buffers that one shape, and the entry "All" buffers every
    ''' listed shape. Nothing happens unless `GetTatukType` reports the named layer as
    ''' `TGIS_LayerVector`.
    ''' </summary>
    Private Sub CreateBufferToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateBufferToolStripMenuItem.Click
        Dim MyTopology As TGIS_Topology
        Dim MyShape As TatukGIS.NDK.TGIS_Shape
        Dim NewBuffer As TatukGIS.NDK.TGIS_Shape
        Dim Dist As Double
        Dim MyLayer As TatukGIS.NDK.TGIS_LayerVector
        Dim i As Integer

        If Funktionen.GetTatukType(Me.Lbl_Sel_Shp_LayerName.Text, True) = "TGIS_LayerVector" Then
            MyLayer = Me.GIS.Get(Me.Lbl_Sel_Shp_LayerName.Text)
            If IsNothing(Me.GIS.Get("Selection")) Then AddSelectionLayer(Me.GIS.Extent)

            If IsNumeric(Me.cmbShpId.SelectedItem) Then
                MyShape = MyLayer.GetShape(Me.cmbShpId.SelectedItem)
                If Not IsNothing(MyShape) Then
                    MyTopology = New TGIS_Topology
                    ' `Val` reads only leading digits: "25 m" gives 25, while letters, an empty
                    ' box or a cancelled dialog give 0, and a buffer is still built with that
                    ' distance.
                    Dist = Val(InputBox("Abstand zum Objekt in m:", , "50"))
                    NewBuffer = MyTopology.MakeBuffer(MyShape, Dist, 5, True)
                    ' The buffer goes into the Selection layer, created above when it is missing.
                    CType(Me.GIS.Get("Selection"), TatukGIS.NDK.TGIS_LayerVector).AddShape(NewBuffer)

                End If


            End If

            ' The "All" branch asks for the distance once for all shapes. Its loop starts at index
            ' 1, so the item at index 0 is not buffered.
            If CStr(Me.cmbShpId.SelectedItem) = "All" Then
                Dist = Val(InputBox("Abstand zum Objekt in m:", , "50"))
                For i = 1 To Me.cmbShpId.Items.Count - 1

                    MyShape = MyLayer.GetShape(Me.cmbShpId.Items(i))
                    If Not IsNothing(MyShape) Then
                        MyTopology = New TGIS_Topology
                        NewBuffer = MyTopology.MakeBuffer(MyShape, Dist, 5, True)
                        CType(Me.GIS.Get("Selection"), TatukGIS.NDK.TGIS_LayerVector).AddShape(NewBuffer)

                    End If

                Next
            End If

        End If

        ' The redraw runs even when the label does not name a vector layer.
        Me.GIS.Update()

    End Sub

    Private Sub LizenzToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LizenzToolStripMenuItem.Click
        Dim aForm As New Rechenkern.LicenceViewer
        aForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Works only while SuperGrid is the active layer. It reads the `Index` field of the selected
    ''' grid cell as a slash-separated list of triangle IDs. Each ID becomes a query on the
    ''' Triangulation layer, for example "12/ 15" gives "TIndex = 12" and "TIndex = 15". The
    ''' matching triangles are selected and their Uids replace the entries in `cmbShpId`.
    ''' </summary>
    Private Sub SelectTrianglesFromSelectedGridcellToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectTrianglesFromSelectedGridcellToolStripMenuItem.Click
        If Me.ALayerName = "SuperGrid" Then
            Dim MyShape As TatukGIS.NDK.TGIS_Shape
            Dim MySuperGrid As TatukGIS.NDK.TGIS_LayerVector
            Dim Tab As String
            Dim search As String
            Dim IDs() As String
            Dim ID As String


            MySuperGrid = Me.GIS.Get(Me.ALayerName)
            If IsNothing(MySuperGrid) Then
                Exit Sub
            End If

            If IsNothing(Me.cmbShpId.SelectedItem) Then
                Exit Sub
            End If

            MyShape = MySuperGrid.GetShape(Me.cmbShpId.SelectedItem)
            If IsNothing(MyShape) Then
                Exit Sub
            End If

            Tab = MyShape.GetField("Index")

            ' The grid's selection is cleared before the variable is reused for the Triangulation
            ' layer.
            MySuperGrid.DeselectAll()
            MySuperGrid = Me.GIS.Get("Triangulation")
            If IsNothing(MySuperGrid) Then
                Exit Sub
            End If

            IDs = Tab.Split("/"c)
            ' The list and label now describe Triangulation, so handlers that read them act on the
            ' found triangles. If no ID matches, the list stays empty.
            Me.cmbShpId.Items.Clear()
            Me.Lbl_Sel_Shp_LayerName.Text = MySuperGrid.Name

            For Each ID In IDs
                search = "TIndex = " & ID.Trim
                MyShape = MySuperGrid.FindFirst(MySuperGrid.Extent, search, Nothing, "", True)
                If Not IsNothing(MyShape) Then
                    cmbShpId.Items.Add(MyShape.Uid)
                    ' Selection is set on the editable shape that `MakeEditable` returns, not on
                    ' the shape found by the query.
                    MyShape = MyShape.MakeEditable
                    MyShape.IsSelected = True

                End If

            Next

            Me.GIS.Update()

        End If
    End Sub

    ''' <summary>
    ''' Loads the terrain file into the form's `SuperGrid` and writes its triangulation to a PLY
    ''' file at a fixed path.
    ''' </summary>
    Private Sub ExportToPlyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportToPlyToolStripMenuItem.Click

        SuperGrid = New Rechenkern.Super_Grid
        SuperGrid.open(ProjSetup.General.PathToTerrainFile, 1)
        If IsNothing(SuperGrid) Then
            Exit Sub
        End If

        'Check UID

        If SuperGrid.UID <> ProjSetup.Terrain.UID Then
            ' A UID mismatch only shows a warning; the export still runs.
            MsgBox("The Terrain-File UID don´t match the Terrain UID that was saved with the Project!")
        End If

        SuperGrid.Triangulation.Export_to_PLY("e:\test.ply")

    End Sub

    ''' <summary>
    ''' For each shape of road2, finds the line of shape4200_gerichtet_link that lies nearest to the
    ''' shape's centroid. It then writes that line's `NO` value into the road2 shape and appends the
    ''' candidates to a log file.
    ''' </summary>
    Private Sub VerkDatenZuordnungToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerkDatenZuordnungToolStripMenuItem.Click
        Dim MyTopologie As New TGIS_Topology
        Dim TestLayersListe As List(Of VDK_Layer)
        TestLayersListe = New List(Of VDK_Layer)

        Dim PointObjekt1 As TatukGIS.NDK.TGIS_Point
        Dim CampID As Double


        Dim MyShape1 As TatukGIS.NDK.TGIS_Shape
        Dim NextShape1 As TatukGIS.NDK.TGIS_Shape

        Dim MyLayer1 As TatukGIS.NDK.TGIS_LayerVector
        Dim MyLayer2 As TatukGIS.NDK.TGIS_LayerVector

        ' Both layers are fetched by fixed name and are used without a check for `Nothing`.
        MyLayer1 = CType(Me.GIS.Get("shape4200_gerichtet_link"), TGIS_LayerVector)
        MyLayer2 = CType(Me.GIS.Get("road2"), TGIS_LayerVector)


        MyShape1 = MyLayer2.FindFirst(MyLayer2.Extent, "", Nothing, "", True)

        Dim dist As Double
        Dim act As VDK_Layer

        ' The outer loop uses road2's `FindFirst`/`FindNext` cursor, and the inner loop uses the
        ' other layer's cursor. Because they are separate layer objects, the inner search does not
        ' reset the outer one.
        Do Until MyShape1 Is Nothing

            PointObjekt1 = MyShape1.Centroid

            TestLayersListe.Clear()

            ' The box reaches 50 units on each side of the centroid and only narrows the
            ' candidates by extent. The distance test below decides which candidates count, so
            ' only lines closer than 35 are kept.
            NextShape1 = MyLayer1.FindFirst(TGIS_Utils.GisExtent(PointObjekt1.X - 50, PointObjekt1.Y - 50, PointObjekt1.X + 50, PointObjekt1.Y + 50), "", Nothing, "", True)

            Do Until NextShape1 Is Nothing

                dist = NextShape1.Distance(PointObjekt1, 0)

                If dist < 35 Then

                    CampID = NextShape1.GetField("NO")
                    act.NO = CampID
                    act.dist = dist
                    TestLayersListe.Add(act)

                End If

                NextShape1 = MyLayer1.FindNext


            Loop


            If TestLayersListe.Count > 0 Then

                ' Picks the smallest distance, comparing both sides rounded to 2 decimals with a
                ' strict greater-than, so a tie keeps the earlier candidate. For example,
                ' distances 12.344, 12.341 and 8.0 round to 12.34, 12.34 and 8.0: index 1 ties and
                ' is skipped, index 2 wins, and min_index is 2.
                Dim min_index = 0
                'shapes getrennt suchen werte vergleichbar machen indem man returnwerte nach bestimmter anzahl an nachkommstellen
                Dim acMinDist = TestLayersListe(0).dist


                For act_index = 1 To TestLayersListe.Count - 1 Step 1

                    If Math.Round(acMinDist, 2) > Math.Round((TestLayersListe(act_index).dist), 2) Then

                        acMinDist = Math.Round(TestLayersListe(act_index).dist, 2)
                        min_index = act_index

                    End If

                Next


                ' Writes the field on the editable copy that `MakeEditable` returns, and later
                ' `FindNext` calls continue on road2.
                MyShape1 = MyShape1.MakeEditable
                MyShape1.SetField("NO", TestLayersListe(min_index).NO)


                ' Each appended block holds the road shape's Uid and min_index, one tab-separated
                ' row per candidate (dist, NO, ADDVAL1, ADDVAL2) and a dashed separator.
                ' `WriteAllText` with append True creates the file on first use.
                My.Computer.FileSystem.WriteAllText("E:\Assign_Output.txt", MyShape1.Uid & vbTab & "min_index= " & min_index & vbNewLine, True)

                For Each allAct As VDK_Layer In TestLayersListe
                    My.Computer.FileSystem.WriteAllText("E:\Assign_Output.txt", allAct.dist & vbTab & allAct.NO & vbTab & allAct.ADDVAL1 & vbTab & allAct.ADDVAL2 & vbNewLine, True)
                Next


                My.Computer.FileSystem.WriteAllText("E:\Assign_Output.txt", "----------------------------------------------" & vbNewLine, True)

            End If

            MyShape1 = MyLayer2.FindNext
        Loop

    End Sub

    ''' <summary>
    ''' Follows the same nearest-line procedure as the handler above, but takes candidates from
    ''' roads_osm, reads their maxspeed and writes it into road2's V_MAX_OSM field. The log goes to
    ''' its own file.
    ''' </summary>
    Public Sub Osm_VMAX()

        Dim MyTopologie As New TGIS_Topology
        Dim TestLayersListe As List(Of VDK_Layer)
        TestLayersListe = New List(Of VDK_Layer)

        Dim PointObjekt1 As TatukGIS.NDK.TGIS_Point
        Dim CampID As Double


        Dim MyShape1 As TatukGIS.NDK.TGIS_Shape
        Dim NextShape1 As TatukGIS.NDK.TGIS_Shape

        Dim MyLayer1 As TatukGIS.NDK.TGIS_LayerVector
        Dim MyLayer2 As TatukGIS.NDK.TGIS_LayerVector

        MyLayer1 = CType(Me.GIS.Get("roads_osm"), TGIS_LayerVector)
        MyLayer2 = CType(Me.GIS.Get("road2"), TGIS_LayerVector)


        MyShape1 = MyLayer2.FindFirst(MyLayer2.Extent, "", Nothing, "", True)

        Dim dist As Double
        Dim act As VDK_Layer

        Do Until MyShape1 Is Nothing

            PointObjekt1 = MyShape1.Centroid

            TestLayersListe.Clear()

            NextShape1 = MyLayer1.FindFirst(TGIS_Utils.GisExtent(PointObjekt1.X - 50, PointObjekt1.Y - 50, PointObjekt1.X + 50, PointObjekt1.Y + 50), "", Nothing, "", True)

            Do Until NextShape1 Is Nothing

                dist = NextShape1.Distance(PointObjekt1, 0)

                If dist < 35 Then

                    ' The maxspeed value is stored as a Double. Text that does not start with a
                    ' number, such as a zone code or none, gives 0.
                    CampID = Val(NextShape1.GetField("maxspeed"))
                    act.NO = CampID
                    act.dist = dist
                    TestLayersListe.Add(act)

                End If

                NextShape1 = MyLayer1.FindNext


            Loop


            ' The same rounded, first-wins minimum search as above: equal rounded distances keep
            ' the earlier candidate.
            If TestLayersListe.Count > 0 Then

                Dim min_index = 0
                'shapes getrennt suchen werte vergleichbar machen indem man returnwerte nach bestimmter anzahl an nachkommstellen
                Dim acMinDist = TestLayersListe(0).dist


                For act_index = 1 To TestLayersListe.Count - 1 Step 1

                    If Math.Round(acMinDist, 2) > Math.Round((TestLayersListe(act_index).dist), 2) Then

                        acMinDist = Math.Round(TestLayersListe(act_index).dist, 2)
                        min_index = act_index

                    End If

                Next


                MyShape1 = MyShape1.MakeEditable
                MyShape1.SetField("V_MAX_OSM", TestLayersListe(min_index).NO)


                My.Computer.FileSystem.WriteAllText("E:\Assign_Output_OSM.txt", MyShape1.Uid & vbTab & "min_index= " & min_index & vbNewLine, True)

                For Each allAct As VDK_Layer In TestLayersListe
                    My.Computer.FileSystem.WriteAllText("E:\Assign_Output_OSM.txt", allAct.dist & vbTab & allAct.NO & vbTab & allAct.ADDVAL1 & vbTab & allAct.ADDVAL2 & vbNewLine, True)
                Next


                My.Computer.FileSystem.WriteAllText("E:\Assign_Output_OSM.txt", "----------------------------------------------" & vbNewLine, True)

            End If

            MyShape1 = MyLayer2.FindNext
        Loop

    End Sub

    ''' <summary>
    ''' Splits using the first entry of `cmbShpId`, not the selected one. Any exception, including
    ''' one from an empty list, is swallowed without a message.
    ''' </summary>
    Private Sub SplitWithSelectedShapeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SplitWithSelectedShapeToolStripMenuItem.Click
        Dim MyLayer As TGIS_LayerVector
        Dim MyShape As TGIS_Shape

        MyLayer = CType(Me.GIS.Get(Lbl_Sel_Shp_LayerName.Text), TGIS_LayerVector)
        If IsNothing(MyLayer) Then Exit Sub

        Try

            MyShape = MyLayer.GetShape(Me.cmbShpId.Items(0))
            If IsNothing(MyShape) Then Exit Sub

            Funktionen.SplitLayerWithShape(MyShape)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the variants table as a resizable tool window owned by the main form, so it stays
    ''' above the main form and minimises with it.
    ''' </summary>
    Private Sub VariantsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VariantsToolStripMenuItem.Click

        Emission_Tabelle.Owner = Me
        Emission_Tabelle.FormBorderStyle = FormBorderStyle.SizableToolWindow
        Emission_Tabelle.Show()


    End Sub

    Private Sub VariantsWindowModeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VariantsWindowModeToolStripMenuItem.Click

        ' Clearing the owner lets the table be placed and minimised apart from the main form. An
        ' owned table is closed first (its variants stay) and opens anew: under Mono the window of
        ' a shown form whose owner is cleared stays unmapped.
        If Not IsNothing(Emission_Tabelle.Owner) Then Emission_Tabelle.Close()
        Emission_Tabelle.Owner = Nothing
        Emission_Tabelle.FormBorderStyle = FormBorderStyle.Sizable
        Emission_Tabelle.Show()

    End Sub

    ''' <summary>
    ''' The export target is the project folder plus "\QSI_Export_" plus the project name; for
    ''' example, path C:\P and name Site give C:\P\QSI_Export_Site. Any error is shown as a message
    ''' box.
    ''' </summary>
    Private Sub QSIExportToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles QSIExportToolStripMenuItem1.Click

        Try
            If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub

            Dim MyQSI As New Funktionen

            MyQSI.QSI_EXport(ProjSetup.General.ProjectPath + "\QSI_Export_" + ProjSetup.General.ProjectName)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ApplicationFolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ApplicationFolderToolStripMenuItem.Click
        OpenWinExplorer(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData)
    End Sub

    Private Sub ProjectFolderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProjectFolderToolStripMenuItem.Click
        If Not IsNothing(ProjSetup.General.ProjectPath) Then
            OpenWinExplorer(ProjSetup.General.ProjectPath)
        End If
    End Sub


    ''' <summary>
    ''' The calculation layer list is rebuilt each time the third tab is opened. Tabs are matched by
    ''' name.
    ''' </summary>
    Private Sub TabControl1_Selected(sender As System.Object, e As System.Windows.Forms.TabControlEventArgs) Handles TabControl1.Selected
        If e.TabPage.Name = Me.TabPage3.Name Then
            ShowCalculationLayerList()
        End If
    End Sub

    ''' <summary>
    ''' Stamps the current transponder ID on the selected shape of the labelled layer. The target
    ''' field's name comes from the layer's TRANSP_ID entry in `LayerV.LayerListe`. The stored value
    ''' is the ID, a semicolon and `Now.ToString`, so its date format follows the current culture.
    ''' </summary>
    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        Dim MyShape As TGIS_Shape
        Dim TransField As String
        Dim MyLayer As TGIS_LayerVector

        If IsNothing(Trans) Then Exit Sub

        If Trans.TransponderID = "" Then Exit Sub

        MyLayer = GIS.Get(Me.Lbl_Sel_Shp_LayerName.Text)
        If IsNothing(MyLayer) Then Exit Sub

        TransField = LayerV.LayerListe.Item(MyLayer.Name)("TRANSP_ID")
        MyShape = MyLayer.GetShape(Me.cmbShpId.SelectedItem)

        ' An empty field name means no transponder field is configured for the layer, and nothing
        ' is written.
        If TransField = "" Then Exit Sub

        If Not IsNothing(MyShape) Then

            Dim AAA As String
            AAA = MyShape.GetField(TransField)

            ' A non-empty field needs confirmation before it is overwritten; an empty field is
            ' written directly. Both paths then update TIME_STEMP when the layer has that field,
            ' refresh the info display with `SetInfo` and clear the picture.
            If AAA.Length > 0 Then
                If MsgBox("Overwrite Transponder ID?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    MyShape.SetField(TransField, Trans.TransponderID & ";" & Now.ToString)
                    If MyLayer.FindField("TIME_STEMP") > -1 Then
                        MyShape.SetField("TIME_STEMP", Now.ToString)
                    End If
                    SetInfo(MyLayer.Name, MyShape.Uid)
                    Me.PictureBox5.Image = Nothing
                    Me.PictureBox5.Update()
                End If
            Else
                MyShape.SetField(TransField, Trans.TransponderID & ";" & Now.ToString)
                If MyLayer.FindField("TIME_STEMP") > -1 Then
                    MyShape.SetField("TIME_STEMP", Now.ToString)

                End If
                SetInfo(MyLayer.Name, MyShape.Uid)

                Me.PictureBox5.Image = Nothing
                Me.PictureBox5.Update()
            End If

        End If

    End Sub

    Private Sub TransponderToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TransponderToolStripMenuItem.Click
        Transponder.Show()
    End Sub

    ''' <summary>
    ''' Adds a WFS layer from a fixed address, assigns it EPSG 4326 (WGS 84) after adding it, and
    ''' redraws. If the active layer is a DXF layer, its data is then saved.
    ''' </summary>
    Private Sub TransformateLayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TransformateLayerToolStripMenuItem.Click
        Dim MyLayerWFS As New TatukGIS.NDK.TGIS_LayerWFS
        Dim MyLayerDXF As TGIS_LayerDXF
        Dim MyCS As TatukGIS.NDK.TGIS_CSCoordinateSystem
        MyLayerWFS.Path = "http://www.wms.nrw.de/geobasis/wms_nw_alk_vektor"
        MyLayerWFS.Open()
        GIS.Add(MyLayerWFS)
        MyCS = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(4326)
        MyLayerWFS.CS = MyCS
        GIS.Update()




        MyLayerDXF = TryCast(GIS.Get(Me.ALayerName), TatukGIS.NDK.TGIS_LayerDXF)
        If Not IsNothing(MyLayerDXF) Then
            MyLayerDXF.SaveData()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Copies the project into a new folder named after the chosen .MKS file. For example,
    ''' D:\Proj\Neu.MKS gives the folder D:\Proj\Neu and the project file D:\Proj\Neu\Neu.MKS. The
    ''' handler copies the shape, picture, map and grid folders, rewrites layer paths that point
    ''' into them, and then makes the copy the current project.
    ''' </summary>
    Private Sub CreateProjectCopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CreateProjectCopyToolStripMenuItem.Click

        Try


            Dim Mypath As String
            Dim FileInfo As IO.FileInfo
            Dim FilePathWP As String
            Dim FilePathKomplett As String

            Dim NewProjSetup As SetupClass2

            Mypath = ""
            Me.SaveFileDialog1.Filter = ".MKS|*.MKS"

            If Me.SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

                Mypath = Me.SaveFileDialog1.FileName
                FileInfo = New IO.FileInfo(Mypath)

                ' `DirectoryName` ends in a backslash only at a drive root, such as "D:\". That
                ' case gives D:\Neu without a doubled separator.
                If FileInfo.DirectoryName.EndsWith("\") Then
                    FilePathWP = FileInfo.DirectoryName & FileInfo.Name.Substring(0, FileInfo.Name.Length - FileInfo.Extension.Length)
                Else
                    FilePathWP = FileInfo.DirectoryName & "\" & FileInfo.Name.Substring(0, FileInfo.Name.Length - FileInfo.Extension.Length)
                End If

                ' If the folder already exists, `Mypath` is cleared and nothing is copied.
                ' `SaveProject` and the title update below still run for the current project.
                If My.Computer.FileSystem.DirectoryExists(FilePathWP) = False Then
                    My.Computer.FileSystem.CreateDirectory(FilePathWP)
                    FilePathKomplett = FilePathWP & "\" & FileInfo.Name
                    Mypath = FilePathKomplett
                Else
                    Mypath = ""
                End If


                If Len(Mypath) > 0 Then

                    Dim NewInfo As New System.IO.FileInfo(Mypath)
                    NewProjSetup = New SetupClass2
                    ' Removes the last four characters, the ".MKS" that the dialog filter adds, so
                    ' "Neu.MKS" becomes "Neu".
                    NewProjSetup.General.ProjectName = NewInfo.Name.Substring(0, NewInfo.Name.Length - 4)
                    NewProjSetup.General.ProjectPath = NewInfo.DirectoryName

                    SetupClass.CreateProjectFolder(NewProjSetup.General.ProjectPath, NewProjSetup.General.ProjectName)

                    ' The copy targets are read from `NewProjSetup`'s folder properties after its
                    ' name and path are set. A source folder that does not exist is skipped.
                    If My.Computer.FileSystem.DirectoryExists(ProjSetup.General.PathToShpFolder) Then
                        My.Computer.FileSystem.CopyDirectory(ProjSetup.General.PathToShpFolder, NewProjSetup.General.PathToShpFolder)
                    End If

                    If My.Computer.FileSystem.DirectoryExists(ProjSetup.General.PathToPictureFolder) Then
                        My.Computer.FileSystem.CopyDirectory(ProjSetup.General.PathToPictureFolder, NewProjSetup.General.PathToPictureFolder)
                    End If

                    If My.Computer.FileSystem.DirectoryExists(ProjSetup.General.PathToMapFolder) Then
                        My.Computer.FileSystem.CopyDirectory(ProjSetup.General.PathToMapFolder, NewProjSetup.General.PathToMapFolder)
                    End If

                    If My.Computer.FileSystem.DirectoryExists(ProjSetup.General.PathToGridFolder) Then
                        My.Computer.FileSystem.CopyDirectory(ProjSetup.General.PathToGridFolder, NewProjSetup.General.PathToGridFolder)
                    End If

                    Dim MyLayer As TGIS_LayerAbstract

                    ' Each layer path that starts with one of the old folders gets that folder
                    ' swapped for the new one. Each test runs on the path as already rewritten by
                    ' the earlier tests. The layer registry's `LayerDateiname` is updated to
                    ' match, so saved layer entries point into the copy.
                    For i As Integer = 0 To Me.GIS.Items.Count - 1
                        MyLayer = Me.GIS.Items.Items(i)
                        If MyLayer.Path <> "" Then
                            If MyLayer.Path.StartsWith(ProjSetup.General.PathToMapFolder) Then
                                MyLayer.Path = MyLayer.Path.Replace(ProjSetup.General.PathToMapFolder, NewProjSetup.General.PathToMapFolder)
                            End If
                            If MyLayer.Path.StartsWith(ProjSetup.General.PathToPictureFolder) Then
                                MyLayer.Path = MyLayer.Path.Replace(ProjSetup.General.PathToPictureFolder, NewProjSetup.General.PathToPictureFolder)
                            End If
                            If MyLayer.Path.StartsWith(ProjSetup.General.PathToShpFolder) Then
                                MyLayer.Path = MyLayer.Path.Replace(ProjSetup.General.PathToShpFolder, NewProjSetup.General.PathToShpFolder)
                            End If


                            If MyLayer.Path.StartsWith(ProjSetup.General.PathToGridFolder) Then
                                MyLayer.Path = MyLayer.Path.Replace(ProjSetup.General.PathToGridFolder, NewProjSetup.General.PathToGridFolder)
                            End If


                            If LayerV.LayerListe.ContainsKey(MyLayer.Name) Then
                                LayerV.LayerListe.Item(MyLayer.Name).LayerDateiname = MyLayer.Path
                            End If
                        End If
                    Next

                    ' The copied terrain file still carries the old project name; it is renamed to
                    ' "<new name>_Terrain.bin" when the two names differ.
                    If My.Computer.FileSystem.FileExists(NewProjSetup.General.PathToGridFolder & "\" & ProjSetup.General.ProjectName & "_Terrain.bin") Then

                        Dim MyName As String = NewProjSetup.General.ProjectName & "_Terrain.bin"
                        If MyName <> ProjSetup.General.ProjectName & "_Terrain.bin" Then
                            My.Computer.FileSystem.RenameFile(NewProjSetup.General.PathToGridFolder & "\" & ProjSetup.General.ProjectName & "_Terrain.bin", MyName)
                        End If
                    End If


                    ' Switching `ProjSetup` to the copy before `SaveProject` makes the project
                    ' that is saved and shown the copy.
                    ProjSetup.General.ProjectName = NewProjSetup.General.ProjectName
                    ProjSetup.General.ProjectPath = NewProjSetup.General.ProjectPath



                End If

                SaveProject()
                If Messkataster Then
                    ' The title is rebuilt from the now-current path and name. `Messkataster`
                    ' chooses its prefix.
                    Me.Text = "Messkataster    " & ProjSetup.General.ProjectPath & "\" & ProjSetup.General.ProjectName.ToString & "   Telvilor Schalltechnik GmbH"
                Else
                    Me.Text = "MAPANDGIS    " & ProjSetup.General.ProjectPath & "\" & ProjSetup.General.ProjectName.ToString & "   Telvilor Schalltechnik GmbH"
                End If

            End If


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Starts collecting reference points: the viewer enters Select mode with `Ref_Kali` set, and
    ''' any earlier points are discarded.
    ''' </summary>
    Private Sub ReferencePointsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ReferencePointsToolStripMenuItem.Click
        Me.GIS.Mode = TatukGIS.NDK.TGIS_ViewerMode.Select
        Me.Ref_Kali = True
        Me.RefPoints.Clear()
    End Sub

    ''' <summary>
    ''' The redraw removes the cleared reference points from the map.
    ''' </summary>
    Private Sub DelReferencePointsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DelReferencePointsToolStripMenuItem.Click
        Me.RefPoints.Clear()
        Me.GIS.Update()
    End Sub

    ''' <summary>
    ''' The flags must be set before `PerformClick`, because the button's click handler runs at once
    ''' and reads them. Here the whole layer is moved.
    ''' </summary>
    Private Sub MoveLayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveLayerToolStripMenuItem.Click
        Me.Move_Layer = True
        Me.Move_Layer_only_selected_Shapes = False
        Me.ToolStripButton3.PerformClick()
    End Sub

    ''' <summary>
    ''' Same as moving the layer, but with `Move_Layer_only_selected_Shapes` set, so only selected
    ''' shapes are meant to move.
    ''' </summary>
    Private Sub MoveLayeronlySelectedShapesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveLayeronlySelectedShapesToolStripMenuItem.Click
        Me.Move_Layer = True
        Me.Move_Layer_only_selected_Shapes = True
        Me.ToolStripButton3.PerformClick()
    End Sub


End Class
