' Menu and toolbar handlers on the main form that select, repair, copy and look up shapes on the
' map's vector layers, check for an update, open OSM data and run a parallel receiver calculation.
' Most handlers work on the layer named by ALayerName and fetch layers from GIS by name. The
' selection routines write the UIDs they select into cmbShpId, with "All" as the first entry, and
' the repair handler reads that list back. The search box fills MultiLayerSelectShapes and resets
' its index, and the next and previous buttons then step through that list. The Layer_Select
' dialog must be shown before its LayerName is read, and an empty name counts as a cancel.
Option Explicit On

Imports Rechenkern
Imports System.IO
Imports TatukGIS.NDK
Imports System.Net

Partial Public Class Form1
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Copies the field structure and every shape of a layer chosen in the dialog into the active
    ''' layer, then redraws the map.
    ''' </summary>
    Private Sub ImpLayerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImpLayerToolStripMenuItem.Click
        'Import the Structure of one Layer to the Active one

        Dim Activ_Layer As TGIS_LayerVector = GIS.Get(ALayerName)

        ' Pending edits on the active layer are saved before its structure is changed by the
        ' import below.
        Activ_Layer.SaveAll()

        Dim Layer_to_copy As TGIS_LayerVector
        Dim Layer_to_copy_shp As TGIS_Shape

        Layer_Select.InitLayer("Select a Kopie-Layer", TatukLayerTypes.LayerVector)
        Layer_Select.ShowDialog()

        ' An empty LayerName means the dialog was closed without a choice, so nothing is imported.
        Select Case Layer_Select.LayerName
            Case Is <> ""
                Layer_to_copy = GIS.Get(Layer_Select.LayerName)
            Case Else
                Exit Sub
        End Select

        'import Stucture from the selected Layer
        Activ_Layer.ImportStructure(Layer_to_copy)
        'and Add all Shapes
        Layer_to_copy_shp = Layer_to_copy.FindFirst(Layer_to_copy.Extent)

        ' FindFirst and FindNext share the copy layer's cursor, so the loop ends when FindNext
        ' returns Nothing after the last shape inside the layer's extent.
        Do While Layer_to_copy_shp IsNot Nothing
            Activ_Layer.AddShape(Layer_to_copy_shp.CreateCopy, True) 'CreateCopy (Attributes)
            Layer_to_copy_shp = Layer_to_copy.FindNext
        Loop
        GIS.Update()


    End Sub


    ''' <summary>
    ''' Starts the external application configured for the selected field and passes it the field's
    ''' current value.
    ''' </summary>
    Public Sub AuswahlNewMenu_Click(sender As System.Object, e As System.EventArgs)
        Dim start As New ProcessStartInfo
        ' The optional parameter and the value are joined with no separator, so a parameter of
        ' "-open " and a value of "17" give the arguments "-open 17".
        start.Arguments = ShellExecuteList.Apps(ShellExecuteList.SelectedField).OptionalParameter + ShellExecuteList.SelectedFielValue

        start.FileName = ShellExecuteList.Apps(ShellExecuteList.SelectedField).ApplicationPath  'ApplicationPath
        Process.Start(start)
    End Sub

    ''' <summary>
    ''' On a layer chosen in the dialog, selects every shape that meets any shape of the active
    ''' layer, lists the UIDs in cmbShpId after "All", and reports how many were found.
    ''' </summary>
    Public Sub SelectShapes_All_WithAll()


        Dim Temp_Shp As TGIS_Shape
        Dim Temp_Select_Shp As TGIS_Shape

        Dim Activ_Layer As TGIS_LayerVector = GIS.Get(ALayerName)

        Dim Temp_Shps As TGIS_LayerVector
        Dim Temp_Layer_Name As String


        ' The dialog caption follows the interface language set in Sprache.
        If Sprache = Sprachen.deutsch Then
            Temp_Layer_Name = "Auswählen auf folgendem Layer:"
        Else
            Temp_Layer_Name = "Select on following layer:"
        End If

        Layer_Select.InitLayer(Temp_Layer_Name, TatukLayerTypes.LayerVector)
        Layer_Select.ShowDialog()

        Select Case Layer_Select.LayerName
            Case Is <> ""
                Temp_Shps = GIS.Get(Layer_Select.LayerName)
            Case Else
                Exit Sub
        End Select

        ' Old selections are cleared first, so the combo and the map show only the result of this
        ' run.
        DeselectAllShapes()
        Lbl_Sel_Shp_LayerName.Text = Layer_Select.LayerName

        cmbShpId.Items.Clear()
        cmbShpId.Items.Add("All")

        ' The hourglass is prepared once here, shaken after each outer shape and released after
        ' both loops.
        GIS.HourglassPrepare()

        For Each Temp_Shp In Activ_Layer.Loop(Activ_Layer.Extent)

            ' For each active-layer shape, the search box is its extent widened by 150 map units
            ' on every side, e.g. XMin 1000 becomes 850. The DE-9IM pattern "T********" keeps only
            ' shapes whose interior meets the active shape's interior. The GIS_SELECTED='false'
            ' filter skips shapes that an earlier outer shape already selected, so no UID enters
            ' the combo twice.
            For Each Temp_Select_Shp In Temp_Shps.Loop(TGIS_Utils.GisExtent(Temp_Shp.Extent.XMin - 150, Temp_Shp.Extent.YMin - 150, Temp_Shp.Extent.XMax + 150, Temp_Shp.Extent.YMax + 150), "GIS_SELECTED='false'", Temp_Shp, "T********")
                ' Selecting needs the editable form of the shape, and the UID that goes into the
                ' list is read from that form.
                Temp_Shp = Temp_Select_Shp.MakeEditable
                Temp_Shp.IsSelected = True
                cmbShpId.Items.Add(Temp_Shp.Uid)
            Next

            GIS.HourglassShake()
            ' Lets the window handle pending messages during a long loop so the form stays
            ' responsive.
            My.Application.DoEvents()
        Next

        GIS.HourglassRelease()

        GIS.Update()

        ' The combo always holds at least "All" at this point, so it is preselected and the legend
        ' is switched to the searched layer.
        If cmbShpId.Items.Count > 0 Then
            cmbShpId.SelectedIndex = 0
            GIS_Legend.GIS_Layer = Temp_Shps
            GIS_Legend.Update()
        End If

        ' The count excludes the leading "All" entry, so three listed UIDs report "3 Items
        ' Selected!".
        If cmbShpId.Items.Count > 1 Then
            Notify(cmbShpId.Items.Count - 1 & " Items Selected!")
        Else
            Notify("No Items Selected!")
        End If
    End Sub


    ''' <summary>
    ''' Repairs shape geometry on the active layer with the topology fixer, either for every
    ''' selected shape or for the one UID chosen in cmbShpId.
    ''' </summary>
    Private Sub FixShapeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FixShapeToolStripMenuItem.Click
        Dim Activ_Layer As TGIS_LayerVector
        Dim Temp_Topolo As New TGIS_Topology
        Dim nfx As Boolean
        Dim Temp_Shp As TGIS_Shape
        Dim Fixed_Shp As TGIS_Shape
        ' nfx is handed to FixShapeEx as a by-reference flag and starts False for each run.
        nfx = False


        ' With "All" first and at least one UID after it, every selected shape on the active layer
        ' is repaired. Otherwise a selected combo entry other than "All" is used as the UID of a
        ' single shape.
        If cmbShpId.Items.Count > 1 AndAlso cmbShpId.Items(0).ToString = "All" Then
            Activ_Layer = GIS.Get(ALayerName)

            ' Walks the whole projected extent of the active layer with its FindFirst/FindNext
            ' cursor and fixes only shapes whose IsSelected flag is set.
            Temp_Shp = Activ_Layer.FindFirst(Activ_Layer.ProjectedExtent)
            Do While Temp_Shp IsNot Nothing
                If Temp_Shp.IsSelected = True Then
                    Temp_Shp = Temp_Shp.MakeEditable
                    Fixed_Shp = Temp_Topolo.FixShapeEx(Temp_Shp, False, nfx)
                    ' The fixer's geometry is copied back only when it returns a different shape
                    ' object, so the repaired geometry ends up on the shape that belongs to the
                    ' layer.
                    If Fixed_Shp IsNot Nothing AndAlso Fixed_Shp IsNot Temp_Shp Then Temp_Shp.CopyGeometry(Fixed_Shp)
                End If
                Temp_Shp = Activ_Layer.FindNext
            Loop
        ElseIf CStr(cmbShpId.SelectedItem) <> "All" Then
            ' The selected combo entry is used as the UID of a shape on the active layer.
            Temp_Shp = GIS.Get(ALayerName).GetShape(cmbShpId.SelectedItem)
            Temp_Shp = Temp_Shp.MakeEditable
            Fixed_Shp = Temp_Topolo.FixShapeEx(Temp_Shp, False, nfx)
            If Fixed_Shp IsNot Nothing AndAlso Fixed_Shp IsNot Temp_Shp Then Temp_Shp.CopyGeometry(Fixed_Shp)

        End If



    End Sub

    Private Sub CombineShapesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CombineShapesToolStripMenuItem.Click
        CombineShapes()

    End Sub

    Private Sub ShpPartsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShpPartsToolStripMenuItem.Click
        SplitShapeParts()
    End Sub

    ''' <summary>
    ''' Selects every shape with more than one part on the active layer and lists their UIDs in
    ''' cmbShpId after "All", so the repair handler can act on all of them.
    ''' </summary>
    Private Sub SelectShpsPartsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectShpsPartsToolStripMenuItem.Click
        Dim Layer As New TGIS_LayerSHP
        Dim Src_Records As New Dictionary(Of Integer, Integer) 'Kombine from Feates to the New one
        Dim New_feat As TGIS_Shape
        Dim Org_Shp As TGIS_Shape


        ' GIS.Get returns the layer registered under the active name and replaces the empty layer
        ' created in the declaration.
        Layer = GIS.Get(ALayerName)

        If Not IsNothing(Layer) Then
            cmbShpId.Items.Clear()

            cmbShpId.Items.Add("All")
            Lbl_Sel_Shp_LayerName.Text = ALayerName

            For Each Org_Shp In Layer.Loop

                ' Only multi-part shapes are selected, and single-part shapes keep their current
                ' selection state.
                If Org_Shp.GetNumParts > 1 Then
                    New_feat = Org_Shp.MakeEditable

                    New_feat.IsSelected = True
                    cmbShpId.Items.Add(New_feat.Uid)
                End If

            Next

        End If


    End Sub

    Private Sub SelectSameShapesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectSameShapesToolStripMenuItem.Click

        SelectSameShapes()

    End Sub

    ''' <summary>
    ''' Asks for the name of the attribute field holding absolute heights and passes it to
    ''' SetPointZ_from_dBase.
    ''' </summary>
    Private Sub SetPointZfromdBaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetPointZfromdBaseToolStripMenuItem.Click

        Dim Tabelspalte As String
        Tabelspalte = InputBox("Feldname mit absoluten Höhe")

        ' An empty answer, which is also what Cancel gives in InputBox, ends the handler without
        ' changes.
        If Tabelspalte <> "" Then

            SetPointZ_from_dBase(Tabelspalte)
        Else
            Exit Sub
        End If


    End Sub

    Private Sub InfoToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InfoToolStripMenuItem.Click
        ShowCalculationInfo()
    End Sub

    Private Sub CoordTransformToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CoordTransformToolStripMenuItem.Click
        Funktionen.TatukTransformation.Koordinaten_Transformation(ALayerName, False)

    End Sub

    ''' <summary>
    ''' Downloads a one-line version file over HTTP and shows a small dialog that compares its
    ''' version with the running assembly's version.
    ''' </summary>
    Private Sub CheckUpdateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CheckUpdateToolStripMenuItem.Click

        Dim UpAdr As String
        Dim HttpWReq As HttpWebRequest
        Dim HttpWResp As HttpWebResponse
        Dim reader As StreamReader
        Dim VersionString As String
        Dim AktVersion As String

        UpAdr = "http://www.noise-vendor.example/DE/MAPANDGIS/MAPANDGIS_VERSION_INFO.txt"


        Try
            ' Anfrage definieren
            HttpWReq = WebRequest.Create(UpAdr)
            ' Antwortobjekt anlegen
            HttpWResp = HttpWReq.GetResponse()
            ' Stream auf die Antwort aufmachen
            reader = New StreamReader(HttpWResp.GetResponseStream)
            ' ... und auslesen
            'Datentyp ist String
            VersionString = reader.ReadLine


            If VersionString <> "" Then
                If VersionString.Contains("VERSION=") Then
                    AktVersion = VersionString.Replace("VERSION=", "")

                    ' The dialog is built in code: a read-only multiline text box with the message
                    ' and a link label placed below it at Top = 100.
                    Dim aForm As New System.Windows.Forms.Form
                    Dim LinkLabel1 As New System.Windows.Forms.LinkLabel
                    Dim TextBox1 As New TextBox

                    LinkLabel1.AutoSize = True
                    LinkLabel1.Text = "http://www.noise-vendor.example/DE/MAPANDGIS/Update/index.html"
                    LinkLabel1.Top = 100


                    TextBox1.Multiline = True
                    TextBox1.Height = 100
                    TextBox1.Width = 400
                    TextBox1.BackColor = aForm.BackColor

                    If Sprache = Sprachen.deutsch Then
                        ' The comparison is plain string inequality against the four-part assembly
                        ' version, so any difference, even a lower server version, produces the
                        ' new-version message.
                        If My.Application.Info.Version.ToString <> AktVersion Then
                            TextBox1.Text = vbCrLf & "Eine neue Version von MAPANDGIS ist verfügbar (Version: " & AktVersion & ")"
                        Else
                            TextBox1.Text = vbCrLf & "Sie haben die aktuelle MAPANDGIS-Version installiert."
                        End If
                    Else
                        If My.Application.Info.Version.ToString <> AktVersion Then
                            TextBox1.Text = vbCrLf & "A new version of MAPANDGIS is available (Version: " & AktVersion & ")"
                        Else
                            TextBox1.Text = vbCrLf & "You have installed the latest MAPANDGIS version."
                        End If
                    End If


                    TextBox1.ReadOnly = True
                    aForm.Text = "MAPANDGIS - Information"
                    aForm.Controls.Add(LinkLabel1)
                    aForm.Controls.Add(TextBox1)
                    ' Clears the text selection and moves focus to the link so the message text
                    ' does not appear highlighted when the dialog opens.
                    TextBox1.SelectionStart = 0
                    TextBox1.SelectionLength = 0
                    TextBox1.DeselectAll()
                    LinkLabel1.Focus()
                    aForm.Width = 400
                    aForm.Height = 200

                    aForm.ShowDialog()


                    aForm.Dispose()
                End If

            End If
        Catch ex As Exception
            ' Network, HTTP and reading errors all end here and are shown as a message box.
            MsgBox(ex.Message, vbCritical)
        Finally
            ' The reader and the response are closed only if they were created, which also covers
            ' a failure before either was assigned.
            If reader IsNot Nothing Then reader.Close()
            If HttpWResp IsNot Nothing Then HttpWResp.Close()
        End Try

    End Sub

    ''' <summary>
    ''' Opens OSM data from a path the user types in, sets the map's coordinate system to EPSG code
    ''' 25832, adds the layer to the map and registers it in LayerV.LayerListe under its name.
    ''' </summary>
    Private Sub OSMToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OSMToolStripMenuItem.Click
        Dim StrgListe As String
        Try
            Dim OSM_Lay As New TGIS_LayerOSM
            Dim La_Su_SS1_Sebber As Layer

            StrgListe = InputBox("Path to OSM-Data", "OSM-Data")
            OSM_Lay.Path = StrgListe
            OSM_Lay.Open()
            GIS.CS = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(25832)
            GIS.Add(OSM_Lay)
            ' The registry entry gets no assigned object type and is recorded with the WMS layer
            ' type.
            La_Su_SS1_Sebber = New Layer With {
                                .LayerName = OSM_Lay.Name,
                                .LayerDateiname = OSM_Lay.Path,
                                .Objektart = Objektarten.Nicht_Zugewiesen,
                                .TatukLayerType = TatukLayerTypes.LayerWMS}

            LayerV.LayerListe.Add(La_Su_SS1_Sebber.LayerName, La_Su_SS1_Sebber)

        Catch ex As Exception
            ' Any failure while opening, adding or registering the layer is reported in a message
            ' box.
            MsgBox(ex.Message, vbCritical)
        End Try


    End Sub

    Private Sub ShowModulesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowModulesToolStripMenuItem.Click


        Call create_Module_Layer()

    End Sub


    Private Sub ModuleCalculationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ModuleCalculationToolStripMenuItem.Click
        Modul_Berechnung()
    End Sub

    Private Sub SetCenterPointToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles SetCenterPointToolStripMenuItem1.Click
        ' Only raises the flag; the center point itself is not set in this handler.
        Ref_CenterPoint = True
    End Sub

    Private Sub DeleteCenterPointToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteCenterPointToolStripMenuItem.Click

        ' The center point is reset to the coordinate origin (0, 0), and the map is redrawn
        ' afterwards.
        ProjSetup.Misc.Center_Point = New PointD(0, 0)

        GIS.Update()
    End Sub

    Private Sub ShowCenterPointToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowCenterPointToolStripMenuItem.Click

        ' Copies the menu item's check state into the display flag and redraws so the map reflects
        ' it.
        If ShowCenterPointToolStripMenuItem.Checked Then
            Show_CenterPoint = True
        Else
            Show_CenterPoint = False
        End If

        GIS.Update()
    End Sub

    ''' <summary>
    ''' Sets the map's coordinate system from an EPSG code and redraws the map.
    ''' </summary>
    Private Sub SetMapCoordSystemToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SetMapCoordSystemToolStripMenuItem.Click
        Dim cs As TGIS_CSCoordinateSystem
        cs = TGIS_CSFactory.ByEPSG(25832)


        cs = TGIS_CSFactory.ByEPSG(2166)

        cs = TGIS_CSFactory.ByEPSG(0)

        GIS.CS = cs  'Coord System should be set to "unknow" - EPSG:0

        GIS.Update()

    End Sub

    ''' <summary>
    ''' For each shape of the "Lärmschutzobjekte" layer, copies twelve attributes from the matching
    ''' record of the "Export_Output3" layer.
    ''' </summary>
    Private Sub ExifGPSToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExifGPSToolStripMenuItem.Click


        Dim LSO_Layer As TGIS_LayerVector = GIS.Get("Lärmschutzobjekte")
        Dim LSO_Layer_Attr As TGIS_LayerSHP = GIS.Get("Export_Output3")
        Dim shpLSO As TGIS_Shape
        Dim Feat_ID() As String
        Dim ID As String
        Dim OFFSET As String
        Dim AUTOROUTE As String
        Dim SECTION As String
        Dim LIEU As String
        Dim PR_DEBUT As String
        Dim PR_FIN As String
        Dim COTE As String
        Dim TYPE As String
        Dim MATERIEL As String
        Dim HAUTEUR As String
        Dim LONGUEUR As String
        Dim LONGUEUR_CAL As String
        Dim gefundenes_Shp2 As TGIS_Shape

        Dim shpLSO_Edit As TGIS_Shape

        Dim where As String
        For Each shpLSO In LSO_Layer.Loop

            ' The lookup key is the part of the ID before the first underscore, so an ID of
            ' "A12_3" builds the filter ID='A12'.
            ID = shpLSO.GetField("ID")
            Feat_ID = ID.Split("_")

            If Feat_ID(0).Contains("_") Then
                where = "ID='" + Feat_ID(0).Remove("_") + "'"
            Else
                where = "ID='" + Feat_ID(0) + "'"
            End If

            ' Only the first match inside the attribute layer's extent is used; shapes with no
            ' match keep their fields unchanged.
            gefundenes_Shp2 = LSO_Layer_Attr.FindFirst(LSO_Layer_Attr.Extent, where)  'varname of the attribute layer
            If Not IsNothing(gefundenes_Shp2) Then

                OFFSET = gefundenes_Shp2.GetField("OFFSET")
                AUTOROUTE = gefundenes_Shp2.GetField("AUTOROUTE")
                SECTION = gefundenes_Shp2.GetField("SECTION")
                LIEU = gefundenes_Shp2.GetField("LIEU")
                PR_DEBUT = gefundenes_Shp2.GetField("PR_DEBUT")
                PR_FIN = gefundenes_Shp2.GetField("PR_FIN")
                COTE = gefundenes_Shp2.GetField("COTE")
                TYPE = gefundenes_Shp2.GetField("TYPE")
                MATERIEL = gefundenes_Shp2.GetField("MATERIEL")
                HAUTEUR = gefundenes_Shp2.GetField("HAUTEUR")
                LONGUEUR = gefundenes_Shp2.GetField("LONGUEUR")
                LONGUEUR_CAL = gefundenes_Shp2.GetField("L_CALCULEE")

                ' Fields are written through the editable form of the shape.
                shpLSO_Edit = shpLSO.MakeEditable

                shpLSO_Edit.SetField("OFFSET", OFFSET)
                shpLSO_Edit.SetField("AUTOROUTE", AUTOROUTE)
                shpLSO_Edit.SetField("SECTION", SECTION)
                shpLSO_Edit.SetField("LIEU", LIEU)
                shpLSO_Edit.SetField("PR_DEBUT", PR_DEBUT)
                shpLSO_Edit.SetField("PR_FIN", PR_FIN)
                shpLSO_Edit.SetField("COTE", COTE)
                shpLSO_Edit.SetField("TYPE", TYPE)
                shpLSO_Edit.SetField("MATERIEL", MATERIEL)
                shpLSO_Edit.SetField("HAUTEUR", HAUTEUR)
                shpLSO_Edit.SetField("LONGUEUR", LONGUEUR)
                shpLSO_Edit.SetField("L_CALCULEE", LONGUEUR_CAL)

            End If





        Next
    End Sub

    ''' <summary>
    ''' Opens the terrain creation dialog modally.
    ''' </summary>
    Private Sub ToolStripMenuItem4_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem4.Click
        CreateTerrain.ShowDialog()
    End Sub

    Private Sub ToolStripMenuItem5_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem5.Click
        ' The import dialog opens only when its Init call returns True.
        If Modul_Import.Init = True Then
            Modul_Import.ShowDialog()
        End If
    End Sub

    Private Sub ToolStripMenuItem6_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem6.Click

        actFileExportExecute()


    End Sub

    Private Sub ToolStripTextBox1_Click(sender As Object, e As EventArgs) Handles ToolStripTextBox1.Click
    End Sub

    ''' <summary>
    ''' When Enter is pressed, runs the box's text as an attribute filter on every active vector
    ''' layer and collects each match as a layer name and UID pair.
    ''' </summary>
    Private Sub ToolStripTextBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles ToolStripTextBox1.KeyUp
        Dim strSelect As String
        Dim Temp_Layer As TGIS_LayerAbstract
        Dim Temp_Vektor_Layer As TGIS_LayerVector
        Dim Temp_Shape As TGIS_Shape

        If e.KeyCode = Keys.Enter Then
            strSelect = ToolStripTextBox1.Text

            ' The list is emptied and the index set to -1 so that the first press of the next
            ' button shows entry 0.
            MultiLayerSelectShapes.Clear()
            MultiLayerSelectShapesIndex = -1


            For Each Temp_Layer In GIS.Items
                'Check all Layers for Vektor and Active Status
                If TypeOf Temp_Layer Is TGIS_LayerVector AndAlso Temp_Layer.Active Then
                    Temp_Vektor_Layer = Temp_Layer

                    For Each Temp_Shape In Temp_Vektor_Layer.Loop(Temp_Vektor_Layer.Extent, strSelect)
                        MultiLayerSelectShapes.Add(New Shp_Selection(Temp_Shape.Layer.Name, Temp_Shape.Uid))
                    Next

                End If

            Next

            Notify(MultiLayerSelectShapes.Count & " objects found.")

            ' The next button is enabled only when something was found.
            If MultiLayerSelectShapes.Count = 0 Then
                ToolStripButton29.Enabled = False
            Else
                ToolStripButton29.Enabled = True
            End If
        End If


    End Sub

    ''' <summary>
    ''' Shows the search result at MultiLayerSelectShapesIndex: it looks up the shape by layer name
    ''' and UID, selects it, lists it in cmbShpId, shows its info and points the legend at its
    ''' layer.
    ''' </summary>
    Public Sub Show_Next_Prev_SelectedShape()

        Try
            If MultiLayerSelectShapes.Count > 0 And MultiLayerSelectShapesIndex < MultiLayerSelectShapes.Count Then
                Dim Temp_var As Shp_Selection = MultiLayerSelectShapes(MultiLayerSelectShapesIndex)

                Dim Temp_Shp As TGIS_Shape = GIS.Get(Temp_var.LayerName).GetShape(Temp_var.UID)

                ' ClearShpTab runs before the new UID is added, so the combo then shows the
                ' current result.
                Call ClearShpTab()

                Temp_Shp = Temp_Shp.MakeEditable

                Temp_Shp.IsSelected = True

                cmbShpId.Items.Add(Temp_Shp.Uid)

                Lbl_Sel_Shp_LayerName.Text = Temp_Shp.Layer.Name

                Call SetInfo(Temp_Shp.Layer.Name, Temp_Shp.Uid)
                GIS_Legend.GIS_Layer = Temp_Shp.Layer

            End If
            ' The map is redrawn even when the index is outside the list, and any exception is
            ' caught here.
            GIS.Update()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Moves to the next search result and wraps past the end, e.g. with 3 results index 2 becomes
    ''' 3, which equals the count, so it restarts at 0.
    ''' </summary>
    Private Sub ToolStripButton29_Click(sender As Object, e As EventArgs) Handles ToolStripButton29.Click
        MultiLayerSelectShapesIndex = MultiLayerSelectShapesIndex + 1
        If MultiLayerSelectShapesIndex = MultiLayerSelectShapes.Count Then
            MultiLayerSelectShapesIndex = 0
        End If

        Call Show_Next_Prev_SelectedShape()

    End Sub

    ''' <summary>
    ''' Moves to the previous search result and wraps below zero to the last entry, e.g. with 3
    ''' results index 0 becomes -1 and then 2.
    ''' </summary>
    Private Sub ToolStripButton30_Click(sender As Object, e As EventArgs) Handles ToolStripButton30.Click
        MultiLayerSelectShapesIndex = MultiLayerSelectShapesIndex - 1
        If MultiLayerSelectShapesIndex < 0 Then
            MultiLayerSelectShapesIndex = MultiLayerSelectShapes.Count - 1
        End If

        Call Show_Next_Prev_SelectedShape()
    End Sub


    ''' <summary>
    ''' Builds a receiver list from all receiver-point layers, prepares the calculation core from a
    ''' freshly written calculation XML file, and calculates the receivers in parallel.
    ''' </summary>
    Private Sub ParallelToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ParallelToolStripMenuItem.Click
        Dim CalcHelper As New ParallelReceiverCalc

        Dim ModuleLayerListTemp As List(Of String) = LayerV.GetListofLayer(Objektarten.Modul)
        Dim IMP_LayerListTemp As List(Of String) = LayerV.GetListofLayer(Objektarten.Immissionspunkte)

        Dim ModulKollektiv As New List(Of Rechenkern.Modul_Berechnung)
        Dim ReceiverKollektiv As New List(Of Rechenkern.RKern.ReceiverO)

        Dim MultiReceiverPath_nicht_Typo_Compatible As String
        Dim MultiReceiverName As String
        Dim MultiReceiverAttribute_z_Rel As String
        Dim MultiReceiverAttribute_z_Abs As String
        Dim MultiReceiverAttribute_Status As String
        Dim MultiReceiverLayer As TGIS_LayerVector
        Dim MultiReceiverAttribute_Nummer As Integer
        Dim MultiRecPerShp As RKern.ReceiverO
        Dim MultiReceiverShape As TGIS_Shape
        Dim MultiReceiverPoint As TGIS_Point

        'Receiver Kollektive Parallel berechnung, Probleml. ist die abh. Absorption

        For Each MultiReceiverPath_nicht_Typo_Compatible In IMP_LayerListTemp
            MultiReceiverLayer = GIS.Get(MultiReceiverPath_nicht_Typo_Compatible)
            ' For each layer the registry supplies the attribute field names for the receiver's
            ' name, relative height, absolute height and status; an empty name means that value is
            ' not read.
            MultiReceiverName = LayerV.LayerListe(MultiReceiverPath_nicht_Typo_Compatible)("NAME")
            MultiReceiverAttribute_z_Rel = LayerV.LayerListe(MultiReceiverPath_nicht_Typo_Compatible)("Z1_Rel")
            MultiReceiverAttribute_z_Abs = LayerV.LayerListe(MultiReceiverPath_nicht_Typo_Compatible)("Z1_Abs")
            MultiReceiverAttribute_Status = LayerV.LayerListe(MultiReceiverPath_nicht_Typo_Compatible)("STATUS")

            For Each MultiReceiverShape In MultiReceiverLayer.Loop
                MultiRecPerShp = New Rechenkern.RKern.ReceiverO
                MultiReceiverAttribute_Nummer = 0
                If MultiReceiverAttribute_Status <> "" Then
                    ' The status field's value is converted to an Integer, and a status of -1
                    ' leaves the shape out of the calculation.
                    MultiReceiverAttribute_Nummer = MultiReceiverShape.GetField(MultiReceiverAttribute_Status)
                End If

                If MultiReceiverAttribute_Nummer <> -1 Then
                    If MultiReceiverName <> "" Then
                        MultiRecPerShp.Komment = MultiReceiverShape.GetField(MultiReceiverName)
                    End If
                    If MultiReceiverAttribute_z_Rel <> "" Then
                        ' An empty or non-numeric field value is skipped and leaves the default
                        ' relative height.
                        If IsNumeric(MultiReceiverShape.GetField(MultiReceiverAttribute_z_Rel)) Then
                            MultiRecPerShp.zRel = CDbl(MultiReceiverShape.GetField(MultiReceiverAttribute_z_Rel))
                        End If
                    End If
                    ' A numeric absolute height of 235.5 sets zAbs to 235.5 and marks the receiver
                    ' absolute; a non-numeric value leaves zAbs as created, and Is_Abs is set only
                    ' if zAbs ends up non-zero.
                    If MultiReceiverAttribute_z_Abs <> "" Then
                        If IsNumeric(MultiReceiverShape.GetField(MultiReceiverAttribute_z_Abs)) Then
                            MultiRecPerShp.zAbs = CDbl(MultiReceiverShape.GetField(MultiReceiverAttribute_z_Abs))
                        End If

                        If MultiRecPerShp.zAbs <> 0 Then
                            MultiRecPerShp.Is_Abs = True
                        End If
                    End If

                    ' The receiver's position is the first point of the shape.
                    MultiReceiverPoint = MultiReceiverShape.GetFirstPoint
                    MultiRecPerShp.x1 = MultiReceiverPoint.X
                    MultiReceiverPoint = MultiReceiverShape.GetFirstPoint
                    MultiRecPerShp.y1 = MultiReceiverPoint.Y

                    ReceiverKollektiv.Add(MultiRecPerShp)

                End If
            Next
        Next

        ' The progress bar is reset before the calculation begins.
        ToolStripProgressBar1.Value = 0

        '--------------Die Rechnung lossssssss

        CalcHelper.Kern = New RKern(Nothing)

        CalcHelper.Kern.ParaEinstellung()


        ' Results are written to <results folder>\<project name>_Res.xml.
        CalcHelper.Kern.SetErgTabPath = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Res.xml"


        Dim MultiCalcFile As String = ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_Setup.XML"

        ' Switches the project to single-point calculation mode and clears the result table names
        ' before the calculation XML is written.
        ProjSetup.General.CalcArt = "1/Einzelpunkt"
        ProjSetup.General.ResultsTableName = ""
        ProjSetup.General.SumResultsTableName = ""

        ' An open single-point results window is closed and released before the new calculation.
        If Not IsNothing(EinzelPunkt_Erg_Form) Then
            Call EinzelPunkt_Erg_Form.Close()
            EinzelPunkt_Erg_Form = Nothing
        End If
        ' Writes the current setup to CalcXML.xml in the calculation folder, and the core then
        ' reads the same file back, so both calls must use the same path.
        Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, Nothing, False, Nothing)


        ' Preparation and the parallel run happen only when the core loads the file successfully.
        If CalcHelper.Kern.Load_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", False, Nothing) = True Then


            CalcHelper.Kern.BerechnungsVorbereitung()

            ' CalcHelper.CalcReceiver is called for each receiver on thread-pool threads, all sharing
            ' CalcHelper.Kern, which must be loaded and prepared before this line. The call returns
            ' only after every receiver has been processed.
            Parallel.ForEach(ReceiverKollektiv, AddressOf CalcHelper.CalcReceiver)

            For Each ReceiV As Rechenkern.RKern.ReceiverO In ReceiverKollektiv

            Next


        End If


    End Sub
End Class
