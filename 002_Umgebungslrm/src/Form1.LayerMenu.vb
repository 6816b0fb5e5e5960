' Adds the main form's menu actions for layers and projects. It imports a delimited area-source
' file into a new polygon layer, opens recently used projects, and quits the program. It also
' creates empty layers of each object kind, edits, shows and prints attribute tables, duplicates
' layers, clears a layer scope, opens project setup, and writes the calculation XML. Most actions
' work on the layer named by ALayerName, fetched through GIS.Get, together with the layer registry
' LayerV.LayerListe. New layers are made by EnterLayerName followed by CreateNewLayer. Several
' actions first build a Rechenkern.Modul_Validation and stop, or skip prompts, when it reports a
' demo version.
Imports TatukGIS.NDK
Imports TatukGIS.RTL
Imports TatukGIS.NDK.WinForms
Imports System.IO
Imports System.Security.Cryptography
Imports System.Reflection
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Environment
Imports devDept.Eyeshot.Labels
Imports devDept.Graphics
Imports System.Resources
Imports System.Runtime.InteropServices


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "ToolWissen"

#End Region

#Region "Imports und Exporte"


    ''' <summary>
    ''' Reads a semicolon- or tab-separated text file and turns each line into a polygon in a new
    ''' layer named after the file without its extension. Each line needs at least ten columns: 0
    ''' name, 1 number, 2 group, 3–4 first vertex, 5 relative height, 6–7 second vertex, 8 picture,
    ''' 9 spectrum id. A line that fails to parse loses its half-built shape but does not stop the
    ''' import.
    ''' </summary>
    Private Sub import_Cadna_FQ_csv()
        Try
            Dim Trennzeichen() As Char = {";"c, ControlChars.Tab}
            Dim TmpWert As Double
            Dim Zeile As String
            Dim OFD As New OpenFileDialog()
            OFD.InitialDirectory = "."
            OFD.Filter = "*.csv|*.csv|*.txt|*.txt|All files (*.*)|*.*"
            OFD.FilterIndex = 1
            OFD.RestoreDirectory = True
            Dim f As FileInfo2
            ' Cancelling the dialog leaves before any layer is created.
            If OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
                f = New FileInfo2(OFD.FileName)
            Else : Exit Sub
            End If
            Dim Layername As String = f.NameOExtention
            Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Polygon
            ' The layer is created with the area-source input and result field sets, the same ones
            ' used by the Area Source menu item further down.
            CreateNewLayer(Layername, ShapeType, Objektarten.Flächenquelle, LayerVerwaltung.dBFelder.Flächenquelle, LayerVerwaltung.dBFelder.FlächenquelleErg)
            Dim Lay As TGIS_LayerSHP
            ' Relies on CreateNewLayer having added a shape-file layer under exactly this name,
            ' since the result is stored as TGIS_LayerSHP.
            Lay = GIS.Get(Layername)
            Dim SR As New StreamReader(f.FullName)
            Dim shp As TGIS_Shape
            Dim spektren_Name As String = ""
            ToolStripProgressBar1.Value = 0
            Do
                Try
                    shp = Nothing
                    Zeile = SR.ReadLine

                    If IsNothing(Zeile) Then Exit Do
                    TmpWert += (Zeile.Length / SR.BaseStream.Length) * 100
                    If ToolStripProgressBar1.Value <= 100 Then
                        ToolStripProgressBar1.Value = CInt(TmpWert)
                    End If
                    ' Trimming before splitting removes leading and trailing separators and
                    ' spaces, so they do not create extra columns.
                    Zeile = Zeile.Trim
                    ' RemoveEmptyEntries merges repeated separators, so an empty column shifts
                    ' every later value one index to the left.
                    Dim word() As String = Zeile.Split(Trennzeichen, StringSplitOptions.RemoveEmptyEntries)
                    ' The shape exists before any column is parsed, which is why the Catch block
                    ' must delete it when parsing fails.
                    shp = Lay.CreateShape(ShapeType, TGIS_DimensionType.Unknown)
                    shp.Lock(TGIS_Lock.Extent)
                    shp.AddPart()
                    spektren_Name = CStr(Val(word(2)))
                    ' CDbl parses with the current culture, so the coordinates must use the
                    ' system's decimal separator. Otherwise the line fails and is skipped.
                    shp.AddPoint3D(TGIS_Utils.GisPoint3D(CDbl(word(3)), CDbl(word(4)), 0.0))
                    shp.AddPoint3D(TGIS_Utils.GisPoint3D(CDbl(word(6)), CDbl(word(7)), 0.0))
                    ' The third vertex is the second vertex moved by +10 in x and +15 in y.
                    ' Columns 6 and 7 holding 100 and 200 give a third vertex of 110, 215. All z
                    ' values are 0.
                    shp.AddPoint3D(TGIS_Utils.GisPoint3D(CDbl(word(6)) + 10, CDbl(word(7)) + 15, 0.0))
                    shp.SetField("NAME", word(0))
                    shp.SetField("NR", word(1))
                    shp.SetField("GROUP", word(2))
                    shp.SetField("SPECT_ID", word(9))
                    ' Val always reads '.' as the decimal point and returns 0 for non-numeric
                    ' text, so these two fields never make a line fail, unlike the CDbl
                    ' coordinates.
                    shp.SetField("Z1_Rel", Val(word(5)))
                    shp.SetField("Picture", Val(word(8)))
                    shp.Unlock()

                Catch ex As Exception
                    ' shp is reset to Nothing at the start of each pass, so only the shape from
                    ' the failing line is unlocked and deleted, not one from an earlier line.
                    If Not IsNothing(shp) Then
                        shp.Unlock()
                        shp.Delete()
                    End If
                End Try
            Loop
            ' The layer extent is recomputed once after all lines so that the zoom covers every
            ' imported shape.
            Lay.RecalcExtent()

            ZoomToLayer(Lay.Name)
            ToolStripProgressBar1.Value = 100
            SR.Close()
            SR.Dispose()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region


    ''' <summary>
    ''' Opens a project from the recent-files list. If a project is active and this is not a demo,
    ''' it first saves the user settings and asks whether to save. Yes saves and then opens, No
    ''' opens without saving, and Cancel keeps the current project. With no active project, or in
    ''' the demo, it opens directly. A missing file only shows a message.
    ''' </summary>
    Public Sub openProject_List(ByVal Path As String)
        If System.IO.File.Exists(Path) Then
            Dim VAL As New Rechenkern.Modul_Validation("/MAPANDGIS")

            If AktivesProjekt = True And VAL.IS_Demo_Version = False Then
                ' Benutzerspezifische Einstellungen speichern
                My.Settings.Save()
                Select Case MsgBox("Save Project?", MsgBoxStyle.YesNoCancel, "Open Project")

                    Case MsgBoxResult.Yes
                        SaveProject()
                    Case MsgBoxResult.Cancel
                        Exit Sub
                End Select
                OpenProject(Path)
            Else
                OpenProject(Path)
            End If
        Else
            MsgBox("File Not Found!", MsgBoxStyle.Information)
        End If

    End Sub
    ''' <summary>
    ''' These four handlers have no Handles clause, so they run only if attached at runtime. Each
    ''' passes one stored recent-file path to openProject_List.
    ''' </summary>
    Private Sub MenuFile1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        openProject_List(My.Settings.OpendFile1)
    End Sub
    Private Sub MenuFile2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        openProject_List(My.Settings.OpendFile2)
    End Sub
    Private Sub MenuFile3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        openProject_List(My.Settings.OpendFile3)
    End Sub
    Private Sub MenuFile4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        openProject_List(My.Settings.OpendFile4)
    End Sub

    ''' <summary>
    ''' Quits the program. The demo version ends at once with no prompt and without saving settings.
    ''' Otherwise the dialog caption depends on Messkataster. With an active project, Yes saves and
    ''' ends, No ends, and Cancel returns to the program. End stops the process immediately without
    ''' raising form closing events.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Dim VAL As New Rechenkern.Modul_Validation("/MAPANDGIS")

        If VAL.IS_Demo_Version = True Then
            End
        End If
        Dim ProgName As String
        If Messkataster = True Then
            ProgName = "Quit Messkataster"
        Else
            ProgName = "Quit MAPANDGIS"
        End If
        If AktivesProjekt = True Then
            ' Benutzerspezifische Einstellungen speichern
            My.Settings.Save()
            Select Case MsgBox("Save Project?", MsgBoxStyle.YesNoCancel, ProgName)
                Case MsgBoxResult.Yes
                    SaveProject()
                    End
                Case MsgBoxResult.No
                    End
                Case MsgBoxResult.Cancel
                    Exit Sub
            End Select
        Else
            End
        End If
    End Sub
#Region "Edit Menu"
    ''' <summary>
    ''' Every Edit-menu handler follows the same pattern. It asks for a name, then calls
    ''' CreateNewLayer with a shape type, an Objektarten kind, and that kind's input and result
    ''' field sets. Receivers, point sources, terrain points, crossings, modules and measuring
    ''' points use Point. Line-like kinds use Arc, and area kinds use Polygon. A new kind needs a
    ''' matching Objektarten value and both field sets.
    ''' </summary>
    Private Sub ReceiverToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReceiverToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Point
        CreateNewLayer(Layername, ShapeType, Objektarten.Immissionspunkte, LayerVerwaltung.dBFelder.Immissionspunkt, LayerVerwaltung.dBFelder.ImmissionspunktErg)
    End Sub

    Private Sub PointSourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PointSourceToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Point
        CreateNewLayer(Layername, ShapeType, Objektarten.Punktquelle, LayerVerwaltung.dBFelder.Punktquelle, LayerVerwaltung.dBFelder.PunktquelleErg)
    End Sub

    Private Sub LineSourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LineSourceToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Arc
        CreateNewLayer(Layername, ShapeType, Objektarten.Linienquelle, LayerVerwaltung.dBFelder.Linienquelle, LayerVerwaltung.dBFelder.LinienquelleErg)
    End Sub

    Private Sub AreaSourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AreaSourceToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Polygon
        CreateNewLayer(Layername, ShapeType, Objektarten.Flächenquelle, LayerVerwaltung.dBFelder.Flächenquelle, LayerVerwaltung.dBFelder.FlächenquelleErg)
    End Sub

    ''' <summary>
    ''' The vertical area source is created as an Arc layer, not a Polygon layer.
    ''' </summary>
    Private Sub VerticalAreaSourceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VerticalAreaSourceToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Arc
        CreateNewLayer(Layername, ShapeType, Objektarten.SenkrechteFlächenquelle, LayerVerwaltung.dBFelder.SenkrechteFlächenquelle, LayerVerwaltung.dBFelder.SenkrechteFlächenquelleErg)
    End Sub

    Private Sub RoadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RoadToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Arc
        CreateNewLayer(Layername, ShapeType, Objektarten.Strasse, LayerVerwaltung.dBFelder.Strasse, LayerVerwaltung.dBFelder.StrasseErg)
    End Sub

    Private Sub ParkingLotToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ParkingLotToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Polygon
        CreateNewLayer(Layername, ShapeType, Objektarten.Parkplatz, LayerVerwaltung.dBFelder.Parkplatz, LayerVerwaltung.dBFelder.ParkplatzErg)
    End Sub

    Private Sub RailwayToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RailwayToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Arc
        CreateNewLayer(Layername, ShapeType, Objektarten.Schiene, LayerVerwaltung.dBFelder.Schiene, LayerVerwaltung.dBFelder.SchieneErg)
    End Sub

    ''' <summary>
    ''' The Objektarten value and the field-set names are spelled differently here, so both must be
    ''' kept as they are.
    ''' </summary>
    Private Sub Schall032012ToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Schall032012ToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Arc
        CreateNewLayer(Layername, ShapeType, Objektarten.Schall_03_2012, LayerVerwaltung.dBFelder.Schall03_12, LayerVerwaltung.dBFelder.Schall03_12Erg)
    End Sub

    Private Sub BuildingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildingToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Polygon
        CreateNewLayer(Layername, ShapeType, Objektarten.Gebäude, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg)
    End Sub

    Private Sub ScreenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScreenToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Arc
        CreateNewLayer(Layername, ShapeType, Objektarten.Schallschirme, LayerVerwaltung.dBFelder.Schallschirm, LayerVerwaltung.dBFelder.SchallschirmErg)
    End Sub

    Private Sub Reflector3DToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Reflector3DToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Polygon
        CreateNewLayer(Layername, ShapeType, Objektarten.Reflektor3D, LayerVerwaltung.dBFelder.Reflektor3D, LayerVerwaltung.dBFelder.Reflektor3DErg)
    End Sub

    Private Sub TerrainToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TerrainToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Arc
        CreateNewLayer(Layername, ShapeType, Objektarten.Höhenlinien, LayerVerwaltung.dBFelder.Höhenlinie, LayerVerwaltung.dBFelder.HöhenlinieErg)
    End Sub

    Private Sub TerrainPointsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TerrainPointsToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Point
        CreateNewLayer(Layername, ShapeType, Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg)
    End Sub

    Private Sub GroundPropertyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GroundPropertyToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Polygon
        CreateNewLayer(Layername, ShapeType, Objektarten.Bodeneigenschaften, LayerVerwaltung.dBFelder.Bodeneigenschaften, LayerVerwaltung.dBFelder.BodeneigenschaftenErg)
    End Sub

    Private Sub DesignatedLandUseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DesignatedLandUseToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Polygon
        CreateNewLayer(Layername, ShapeType, Objektarten.Nutzung, LayerVerwaltung.dBFelder.Nutzung, LayerVerwaltung.dBFelder.NutzungErg)
    End Sub

    Private Sub FoliageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FoliageToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Polygon
        CreateNewLayer(Layername, ShapeType, Objektarten.Bewuchs, LayerVerwaltung.dBFelder.Bewuchs, LayerVerwaltung.dBFelder.BewuchsErg)
    End Sub

    Private Sub BridgeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BridgeToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Polygon
        CreateNewLayer(Layername, ShapeType, Objektarten.Brücke, LayerVerwaltung.dBFelder.Brücke, LayerVerwaltung.dBFelder.BrückeErg)
    End Sub

    Private Sub EmbankmentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EmbankmentToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Arc
        CreateNewLayer(Layername, ShapeType, Objektarten.Böschung, LayerVerwaltung.dBFelder.Böschung, LayerVerwaltung.dBFelder.BöschungErg)
    End Sub

    Private Sub CrossingToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CrossingToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Point
        CreateNewLayer(Layername, ShapeType, Objektarten.Ampel, LayerVerwaltung.dBFelder.Ampel, LayerVerwaltung.dBFelder.AmpelErg)
    End Sub

    Private Sub CalculaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalculaToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Polygon
        CreateNewLayer(Layername, ShapeType, Objektarten.Berechnungsgebiet, LayerVerwaltung.dBFelder.Berechnungsgebiet, LayerVerwaltung.dBFelder.BerechnungsgebietErg)
    End Sub

    Private Sub VGridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles VGridToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Arc
        CreateNewLayer(Layername, ShapeType, Objektarten.VGrid, LayerVerwaltung.dBFelder.VGrid, LayerVerwaltung.dBFelder.VGridErg)
    End Sub

    Private Sub ModuleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModuleToolStripMenuItem.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Point
        CreateNewLayer(Layername, ShapeType, Objektarten.Modul, LayerVerwaltung.dBFelder.Modul, LayerVerwaltung.dBFelder.ModulErg)
    End Sub

    ''' <summary>
    ''' Creates a measuring-point layer. The input field set is named Messpunkte, while the result
    ''' set is MesspunktErg.
    ''' </summary>
    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        Dim Layername As String = EnterLayerName()
        Dim ShapeType As TGIS_ShapeType = TGIS_ShapeType.Point
        CreateNewLayer(Layername, ShapeType, Objektarten.Messpunkt, LayerVerwaltung.dBFelder.Messpunkte, LayerVerwaltung.dBFelder.MesspunktErg)
    End Sub

#End Region
#Region "Edit Table"

    ''' <summary>
    ''' The action mode is set before ShowDialog so the dialog opens ready to add a column.
    ''' </summary>
    Private Sub AddColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddColumnToolStripMenuItem.Click
        TableColAdd.SetFeldAction = TableColAdd.FieldOption.Add
        TableColAdd.ShowDialog()
    End Sub
    ''' <summary>
    ''' Works only when the active layer's runtime type name is exactly TGIS_LayerSHP; subclasses do
    ''' not match the string test. The list shows the NewName of each field not marked Deleted, so
    ''' pending renames appear under their new names. The first field is preselected and copied into
    ''' the rename box. With no live fields, setting SelectedIndex to 0 raises an exception.
    ''' </summary>
    Private Sub RenameColumnToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameColumnToolStripMenuItem1.Click

        TableColAdd.SetFeldAction = TableColAdd.FieldOption.Rename

        Dim shpUtils As New TGIS_Utils
        If GIS.Get(ALayerName).GetType.Name = "TGIS_LayerSHP" Then
            Dim TmpLayerSHP As New TGIS_LayerSHP
            TmpLayerSHP = CType(GIS.Get(ALayerName), TGIS_LayerSHP)
            TableColAdd.ComboBox2.Items.Clear()
            For i As Integer = 0 To TmpLayerSHP.Fields.Count - 1
                If TmpLayerSHP.FieldInfo(i).Deleted = False Then
                    TableColAdd.ComboBox2.Items.Add(TmpLayerSHP.FieldInfo(i).NewName)
                End If
            Next
            TableColAdd.ComboBox2.SelectedIndex = 0
            TableColAdd.RenameFeldName.Text = CStr(TableColAdd.ComboBox2.SelectedItem)
            TableColAdd.SetFeldAction = TableColAdd.FieldOption.Rename
            TableColAdd.ShowDialog()
        End If
    End Sub
    ''' <summary>
    ''' Same layer test and field list as rename, but fills ComboBox3 and opens the dialog in delete
    ''' mode. The dialog is shown only for shape-file layers.
    ''' </summary>
    Private Sub DeleteColumnToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteColumnToolStripMenuItem.Click
        Dim shpUtils2 As New TGIS_Utils
        If GIS.Get(ALayerName).GetType.Name = "TGIS_LayerSHP" Then
            Dim TmpLayerSHP As New TGIS_LayerSHP
            TmpLayerSHP = CType(GIS.Get(ALayerName), TGIS_LayerSHP)

            TableColAdd.ComboBox3.Items.Clear()
            For i As Integer = 0 To TmpLayerSHP.Fields.Count - 1
                If TmpLayerSHP.FieldInfo(i).Deleted = False Then
                    TableColAdd.ComboBox3.Items.Add(TmpLayerSHP.FieldInfo(i).NewName)
                End If
            Next
            TableColAdd.ComboBox3.SelectedIndex = 0

            TableColAdd.SetFeldAction = TableColAdd.FieldOption.Delete
            TableColAdd.ShowDialog()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' The table is built from the selected shapes only when the shape-id list has entries and the
    ''' selection label names the active layer. Otherwise every shape is used. TabView is then
    ''' printed. Because And does not short-circuit, both conditions are always evaluated.
    ''' </summary>
    Private Sub PrintTableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintTableToolStripMenuItem.Click
        Try
            If cmbShpId.Items.Count > 0 And Lbl_Sel_Shp_LayerName.Text = ALayerName Then
                ErstelleTabelle(True)
            Else
                ErstelleTabelle(False)
            End If
            PrintDGV.Print_DataGridView(TabView)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Does not rebuild the table, so it outputs whatever TabView holds from the last build.
    ''' </summary>
    Private Sub ExportToPdfToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToPdfToolStripMenuItem1.Click
        PrintDGV.Print_DataGridView(TabView)
    End Sub
    ''' <summary>
    ''' Copies the active vector layer into a new shape file and registers it. It does nothing in
    ''' the demo version, for non-vector layers, or when the entered name is empty.
    ''' </summary>
    Private Sub DuplicateLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DuplicateLayerToolStripMenuItem.Click, Copy_Layer.Click
        Dim VAL As New Rechenkern.Modul_Validation("/MAPANDGIS")

        If VAL.IS_Demo_Version = True Then
            Exit Sub
        End If
        If TypeOf GIS.Get(ALayerName) Is TGIS_LayerVector Then
            Try
                Dim Lay As New TGIS_LayerSHP
                Dim FileName As String = ""
                Dim FCount As Integer = 1
                Dim QuellLayer As TGIS_LayerVector
                QuellLayer = GIS.Get(ALayerName)
                Dim NewName As String = EnterLayerName()
                If NewName = "" Then
                    Exit Sub
                End If
                FileName = ProjSetup.General.PathToShpFolder & "\" & NewName & ".shp"
                Dim TestName As Boolean = True
                ' If Name.shp and Name_1.shp already exist, the first pass gives Name_1.shp with
                ' FCount 2, and the second gives Name_2.shp with FCount 3. Name_2.shp does not
                ' exist, so the loop stops there. After 1000 tries the copy is dropped without a
                ' message.
                While System.IO.File.Exists(FileName)
                    FileName = ProjSetup.General.PathToShpFolder & "\" & NewName & ".shp"
                    FileName = FileName.Replace(".shp", "_" & FCount.ToString & ".shp")
                    FCount += 1
                    If FCount > 1000 Then Exit Sub
                End While
                Dim d As New System.IO.FileInfo(FileName)
                Lay.Path = FileName
                ' The layer name comes from the final file name, so it can carry a _n suffix and
                ' differ from the name the user entered.
                Lay.Name = d.Name.Replace(d.Extension, "")
                Lay.DefaultDimension = TGIS_DimensionType.XYZ
                ' All shapes of any type are imported over the whole-world extent. The source's
                ' display parameters are then copied so the duplicate looks the same.
                Lay.ImportLayer(QuellLayer, TGIS_Utils.GisWholeWorld(), TGIS_ShapeType.Unknown)
                Lay.Params.Assign(QuellLayer.Params.CreateCopy)
                GIS.Add(Lay)
                ' The copy is registered with object kind Nicht_Zugewiesen, so it does not inherit
                ' the source's object kind.
                Dim Layer As New Layer
                Layer.LayerName = Lay.Name
                Layer.LayerDateiname = Lay.Path
                Layer.Objektart = Objektarten.Nicht_Zugewiesen
                Layer.TatukLayerType = TatukLayerTypes.LayerSHP
                LayerV.LayerListe.Add(Layer.LayerName, Layer)

                'NEUE UIDs AUSTEILEN
                If LayerV.Is_Valid_Quellen_Layer(ALayerName) Then

                    Dim QuellID As String = LayerV.LayerListe(ALayerName)("UID")
                    ' When the source is a valid source layer, every shape in the copy gets a new
                    ' GUID in UID so copies and originals never share an identifier. MakeEditable
                    ' must come before SetField, and FindFirst/FindNext walk the whole layer.
                    Dim shp As TGIS_Shape = Lay.FindFirst
                    While Not IsNothing(shp)
                        shp = shp.MakeEditable
                        shp.SetField("UID", System.Guid.NewGuid.ToString)
                        shp = Lay.FindNext()
                    End While
                End If
                GIS.Update()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try
        End If


    End Sub
#Region "Scope"
    ''' <summary>
    ''' Clears the Scope of the active vector layer and redraws. Any exception is swallowed, so a
    ''' failure gives no feedback.
    ''' </summary>
    Private Sub DeleteScopeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteScopeToolStripMenuItem.Click
        Try
            Dim shpUtils2 As New TGIS_Utils
            If TypeOf GIS.Get(ALayerName) Is TGIS_LayerVector Then
                CType(GIS.Get(ALayerName), TGIS_LayerVector).Scope = ""
                GIS.Update()
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows all shapes of the active registered vector layer in the "Tabelle" tab. If that tab
    ''' exists, its grid is disposed and the tab removed before ErstelleTabelle(False) rebuilds it.
    ''' This leaves one tab under that key. The tab is then shown and selected.
    ''' </summary>
    Private Sub AllShapesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AllShapesToolStripMenuItem.Click
        If IsNothing(ALayerName) Then Exit Sub

        If LayerV.LayerListe.ContainsKey(ALayerName) Then
            Dim shpUtils As New TGIS_Utils
            If TypeOf GIS.Get(ALayerName) Is TGIS_LayerVector Then
                Dim indexJTable As Integer
                If Not TabControl1.TabPages.ContainsKey("Tabelle") Then
                    ErstelleTabelle(False)
                Else
                    ' IndexOf finds TabView among the tab's controls. If TabView is not on that
                    ' tab, the index is -1 and the Item lookup raises an exception.
                    indexJTable = TabControl1.TabPages("Tabelle").Controls.IndexOf(TabView)
                    CType(TabControl1.TabPages("Tabelle").Controls.Item(indexJTable), DataGridView).Dispose()
                    TabControl1.TabPages.RemoveByKey("Tabelle")
                    ErstelleTabelle(False)
                End If
                TabControl1.TabPages("Tabelle").Show()
                TabControl1.TabPages("Tabelle").Focus()
                TabControl1.TabPages("Tabelle").Select()
                TabControl1.SelectTab("Tabelle")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rebuild as the all-shapes view, but ErstelleTabelle(True) limits the table to the
    ''' selected shapes.
    ''' </summary>
    Private Sub SelectedShapesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelectedShapesToolStripMenuItem.Click

        If IsNothing(ALayerName) Then Exit Sub

        If LayerV.LayerListe.ContainsKey(ALayerName) Then
            Dim shpUtils As New TGIS_Utils
            If TypeOf GIS.Get(ALayerName) Is TGIS_LayerVector Then
                Dim indexJTable As Integer
                If Not TabControl1.TabPages.ContainsKey("Tabelle") Then
                    ErstelleTabelle(True)
                Else
                    indexJTable = TabControl1.TabPages("Tabelle").Controls.IndexOf(TabView)
                    CType(TabControl1.TabPages("Tabelle").Controls.Item(indexJTable), DataGridView).Dispose()
                    TabControl1.TabPages.RemoveByKey("Tabelle")
                    ErstelleTabelle(True)
                End If
                TabControl1.TabPages("Tabelle").Show()
                TabControl1.TabPages("Tabelle").Focus()
                TabControl1.TabPages("Tabelle").Select()
                TabControl1.SelectTab("Tabelle")
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Nothing happens until a project name is set. InitSetupFlag is True only while
    ''' RefreshSetupForm fills the form, and it is False again before the user sees the dialog.
    ''' </summary>
    Private Sub PreparationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PreparationToolStripMenuItem.Click

        If IsNothing(ProjSetup.General.ProjectName) Then Exit Sub
        Setup.InitSetupFlag = True
        ProjSetup.RefreshSetupForm()
        Setup.InitSetupFlag = False

        Setup.ShowDialog()


    End Sub
    ''' <summary>
    ''' Writes the calculation XML for the mode string set below, but only when tiles are off; with
    ''' tiles on, nothing is written. For one company value from the validation, the file is
    ''' CalcXML_Komma.xml, with the culture flag raised, ';' as coordinate separator and True as the
    ''' fourth argument. Everyone else gets CalcXML.xml with False.
    ''' </summary>
    Private Sub CreateToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateToolStripMenuItem.Click
        ProjSetup.General.CalcArt = "1/Einzelpunkt"
        If ProjSetup.Kacheln.UseTiles = False Then
            Dim vali_norsazo As New Rechenkern.Modul_Validation("/MAPANDGIS")
            Try

                If vali_norsazo.Company = "Norsazo" Then
                    ProjSetup.General.changeculture_calcXML = True
                    ' The shared separator is switched only around this one Write_Calc_XML call.
                    ' It is set back to ',' right after the call and again in Finally.
                    KoordinatenSeparator = ";"
                    If Not Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML_Komma.xml", Nothing, Nothing, True, Nothing) Then MsgBox("Error writing the calculation file!", MsgBoxStyle.Critical)
                    KoordinatenSeparator = ","
                    ProjSetup.General.changeculture_calcXML = False
                Else
                    ' A False result from Write_Calc_XML shows an error message. A thrown
                    ' exception is shown by the Catch block instead.
                    If Not Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, Nothing, False, Nothing) Then MsgBox("Error writing the calculation file!", MsgBoxStyle.Critical)
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            Finally
                ' Separator and culture flags go back to their defaults even when writing fails,
                ' so later exports use ','. Errors are shown in a message.
                KoordinatenSeparator = ","
                ProjSetup.General.changeculture_calcXML = False
                ProjSetup.General.changeculture_eptable = False
            End Try
        End If
    End Sub

End Class
