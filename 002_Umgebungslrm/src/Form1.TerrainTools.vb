' Handlers on the main form that paste copied shapes into the active vector layer, toggle legend
' state, flash a status message, and build diagnostic layers and files from the project terrain.
' Pasting takes one of two paths: shapes copied from the active layer are re-added as clones,
' while shapes from another layer are rebuilt through WKT to suit the target layer's geometry
' type, with heights carried over. Each terrain tool loads a new Rechenkern.Super_Grid from the
' project terrain file into the shared SuperGrid field. It then adds an in-memory vector layer of
' triangles, cells or barrier segments, or writes a grid file. The handlers share form state such
' as ALayerName, CopyShapes, cmbShpId, NotifyAnz and ToolStripProgressBar1.
Imports System.Threading
Imports System.Math
Imports System.IO
Imports System.Windows.Forms.DataFormats
Imports System.IO.Path
Imports System.Security
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Net.NetworkInformation
Imports Microsoft
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports System.Runtime
Imports RichTextBoxPrintCtrl
Imports System.Data
Imports System.Drawing.Printing.PrintDocument
Imports iTextSharp.text.pdf
Imports OeEsriShape
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pastes every shape in CopyShapes into the layer named by ALayerName, but only when that
    ''' layer is a plain vector layer. It selects each pasted shape and lists its Uid in cmbShpId.
    ''' An empty CopyShapes does nothing and shows no message.
    ''' </summary>
    Public Sub Shape_Paste2()
        Dim AType As String
        AType = Funktionen.GetTatukType(ALayerName, True)
        If AType = "TGIS_LayerVector" Then
            If CopyShapes.Count > 0 Then
                DeselectAllShapes()
                ' Previous selection and shape-table contents are cleared so that, after "All" at
                ' index 0, the combo holds only the UIDs pasted now.
                ClearShpTab()
                cmbShpId.Items.Add("All")
                cmbShpId.SelectedIndex = 0
                ' The same-layer test looks only at the first copied shape, so the whole batch
                ' takes the path chosen by that shape's layer.
                If CopyShapes(0).Layer.Name = ALayerName Then
                    Dim TLayer As New TGIS_LayerVector
                    Dim i1 As Integer = 0
                    TLayer = GIS.Get(CopyShapes(0).Layer.Name)
                    If TLayer Is Nothing Then Exit Sub
                    For i = i1 To CopyShapes.Count - 1
                        ' AddToLayer puts a clone into the source layer, and MakeEditable returns
                        ' the shape that must be used for all later edits, hence the reassignment.
                        Dim AShape As TGIS_Shape = CopyShapes(i).AddToLayer()
                        AShape = AShape.MakeEditable
                        AShape.IsSelected = True
                        cmbShpId.Items.Add(AShape.Uid)

                        ' A string UID field gets a fresh GUID, so a pasted duplicate does not
                        ' carry its original's identifier. A UID field of any other type is left
                        ' as copied.
                        Dim TFieldExists As Integer = AShape.Layer.FindField("UID")

                        If TFieldExists >= 0 Then
                            If AShape.Layer.FieldInfo(TFieldExists).FieldType = TGIS_FieldType.String Then
                                AShape.SetField("UID", Guid.NewGuid.ToString)
                            End If
                        End If
                    Next
                    SetInfo(ALayerName, -1)
                Else
                    Dim TLayer As New TGIS_LayerVector
                    Dim i1 As Integer = 0
                    TLayer = GIS.Get(ALayerName)
                    If TLayer Is Nothing Then Exit Sub

                    Dim LayerZ As Boolean = False
                    Dim LayerZ1 As Boolean = False
                    Dim ZAttributeName As String = ""
                    ' The target layer's height attribute name comes from LayerV.LayerListe, with
                    ' Z_Abs preferred over Z1_Abs. When both are empty, no height is transferred
                    ' and both Z flags stay False.
                    ZAttributeName = LayerV.LayerListe(ALayerName)("Z_Abs")
                    If ZAttributeName = "" Then
                        ZAttributeName = LayerV.LayerListe(ALayerName)("Z1_Abs")
                    End If

                    If ZAttributeName <> "" Then
                        ' A DXF source layer means heights are read from the DXF_ELEVATION field.
                        If Funktionen.GetTatukType(Funktionen.GetTopLayerName(CopyShapes(0).Layer), False) = "TGIS_LayerDXF" Then LayerZ = True

                        ' A non-empty Z_ABS on the first copied shape enables copying Z_ABS for
                        ' the whole batch. If both flags are set, the Z_ABS value is written
                        ' second and wins.
                        If CopyShapes(0).Layer.FindField("Z_ABS") >= 0 Then
                            If CopyShapes(0).GetField("Z_ABS").ToString <> "" Then
                                LayerZ1 = True
                            End If
                        End If
                    End If

                    For i = i1 To CopyShapes.Count - 1
                        ' Each new shape starts as a Null XY shape and receives its geometry from
                        ' WKT according to the target layer's SupportedShapes. Source types not
                        ' listed for a target type leave the shape without geometry; for example,
                        ' a Point copied into a polygon layer adds a shape with no points.
                        Dim AShape As TGIS_Shape = TLayer.CreateShape(TGIS_ShapeType.Null, TGIS_DimensionType.XY)
                        AShape.Reset()
                        Select Case TLayer.SupportedShapes
                            Case TGIS_ShapeType.Point
                                Select Case CopyShapes(i).ShapeType
                                    Case TGIS_ShapeType.Point, TGIS_ShapeType.MultiPoint
                                        AShape.ImportFromWKT(CopyShapes(i).ExportToWKT)
                                    Case TGIS_ShapeType.Arc
                                        AShape.ImportFromWKT(CopyShapes(i).AsPoint.ExportToWKT)
                                    Case TGIS_ShapeType.Polygon
                                        AShape.ImportFromWKT(CopyShapes(i).AsPoint.ExportToWKT)
                                    Case TGIS_ShapeType.Null
                                        AShape.ImportFromWKT(CopyShapes(i).ExportToWKT)
                                End Select
                            Case TGIS_ShapeType.Arc
                                Select Case CopyShapes(i).ShapeType
                                    Case TGIS_ShapeType.Arc
                                        AShape.ImportFromWKT(CopyShapes(i).ExportToWKT)
                                    Case TGIS_ShapeType.Polygon
                                        AShape.ImportFromWKT(CopyShapes(i).AsArc.ExportToWKT)
                                    Case TGIS_ShapeType.MultiPoint
                                        AShape.ImportFromWKT(CopyShapes(i).AsMultiPoint.ExportToWKT)
                                    Case TGIS_ShapeType.Point
                                        AShape.ImportFromWKT(CopyShapes(i).AsPoint.ExportToWKT)
                                End Select
                            Case TGIS_ShapeType.Polygon
                                Select Case CopyShapes(i).ShapeType
                                    Case TGIS_ShapeType.Arc
                                        AShape.ImportFromWKT(CopyShapes(i).AsPolygon.ExportToWKT)
                                    Case TGIS_ShapeType.Polygon
                                        AShape.ImportFromWKT(CopyShapes(i).AsPolygon.ExportToWKT)
                                    Case CType(128, TGIS_ShapeType)
                                        AShape.ImportFromWKT(CopyShapes(i).AsPolygon.ExportToWKT)
                                End Select
                        End Select
                        If LayerZ = True Then
                            AShape = AShape.MakeEditable
                            Dim H As Object = CopyShapes(i).GetField("DXF_ELEVATION")
                            AShape.SetField(ZAttributeName, H)
                        End If

                        If LayerZ1 = True Then
                            AShape = AShape.MakeEditable
                            Dim H As Object = CopyShapes(i).GetField("Z_ABS")
                            AShape.SetField(ZAttributeName, H)
                        End If

                        ' Errors from copying attributes are ignored, so a shape whose fields
                        ' cannot be copied is still pasted with whatever fields were already set.
                        Try
                            AShape.CopyFields(CopyShapes(i))
                        Catch ex As Exception

                        End Try

                        ' Unlike the same-layer path, this path writes a GUID to any UID field
                        ' regardless of its type.
                        If AShape.Layer.FindField("UID") > -1 Then
                            AShape.SetField("UID", Guid.NewGuid.ToString)
                        End If

                        AShape.IsSelected = True
                        cmbShpId.Items.Add(AShape.Uid)

                    Next
                    SetInfo(ALayerName, -1)
                End If
                ' The map is redrawn once after the whole batch rather than per shape.
                GIS.Update()
                ' The count reported is the size of CopyShapes, including shapes whose geometry
                ' could not be converted.
                Notify("Paste " & CopyShapes.Count & " Item(s)")
            End If
        Else
            Notify("Could not Paste the Items on Selected Layer!")
        End If
    End Sub

    Private Sub DelFieldsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DelFieldsToolStripMenuItem.Click
        deleteLuxFields()
    End Sub

    Private Sub SplitGridToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SplitGridToolStripMenuItem.Click
        ConvertGridToPoints("")
    End Sub

    ''' <summary>
    ''' Flashes NotifyLabel while NotifyAnz counts ticks. Select Case 6 with Case Is &gt;= NotifyAnz
    ''' tests 6 &gt;= NotifyAnz, so only ticks 0 to 6 alternate the colour: 0 gives red, 1 black, 2
    ''' red, and so on up to 6 red. Later ticks stay black.
    ''' </summary>
    Private Sub NotifyTimer_Tick(sender As Object, e As EventArgs) Handles NotifyTimer.Tick
        NotifyLabel.ForeColor = Color.Black
        Select Case 6
            Case Is >= NotifyAnz
                If NotifyAnz Mod 2 <> 0 Then
                    NotifyLabel.ForeColor = Color.Black
                Else
                    NotifyLabel.ForeColor = Color.Red
                End If
        End Select

        NotifyAnz += 1

        ' After 50 ticks the message is cleared and the timer stopped, and the counter is reset so
        ' the next notification starts flashing from zero.
        If NotifyAnz >= 50 Then
            NotifyAnz = 0
            NotifyLabel.Text = ""
            NotifyTimer.Stop()
            NotifyTimer.Enabled = False
        End If

        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Collapses or expands every layer in the legend on alternate clicks, starting with collapse.
    ''' The Static flag keeps the state between clicks.
    ''' </summary>
    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        Static Dim1 As Boolean = True
        For i = 0 To GIS.Items.Count - 1
            GIS.Items(i).Collapsed = Dim1
        Next
        ' This parses as Dim1 = (Dim1 = False), which negates the flag for the next click.
        Dim1 = Dim1 = False
        Me.GIS_Legend.Update()
    End Sub

    ''' <summary>
    ''' Switches every layer active or inactive on alternate clicks, starting with active. The icon
    ''' shows the state just applied, before the flag is negated.
    ''' </summary>
    Private Sub PictureBox3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox3.Click
        Static Dim1 As Boolean = True
        For i = 0 To GIS.Items.Count - 1
            GIS.Items(i).Active = Dim1
        Next

        If Dim1 = True Then
            PictureBox3.Image = My.Resources.Active_on
        Else
            PictureBox3.Image = My.Resources.Active_off
        End If
        Dim1 = Dim1 = False
        Me.GIS.Update()
        Me.GIS_Legend.Update()
    End Sub

    ''' <summary>
    ''' Copies the legend image to the clipboard; any failure is silently ignored.
    ''' </summary>
    Private Sub PictureBox4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox4.Click
        Try
            GIS_Legend.PrintClipboard()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Asks for a grid layer and a new cell width, then has GridInterpolation write the resampled
    ''' grid to a file chosen by the user. Cancelling the layer choice, the width prompt or the save
    ''' dialog ends the handler without changes.
    ''' </summary>
    Private Sub GridInterpolationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GridInterpolationToolStripMenuItem.Click
        Dim AText As String
        If Sprache = Sprachen.deutsch Then
            AText = "Bitte wählen Sie einen Grid-Layer aus."
        Else
            AText = "Select a Grid-Layer"
        End If
        Layer_Select.InitLayer(AText, TatukLayerTypes.LayerGRD)
        Layer_Select.ShowDialog()
        If Layer_Select.LayerName <> "" Then

            Dim APath As String = GIS.Get(Layer_Select.LayerName).Path

            Dim SaveF As New SaveFileDialog
            Dim Grid As New GridInfo(APath)

            Dim Weite As Double = 10

            Dim AWert As String

            If Sprache = Sprachen.deutsch Then
                AWert = InputBox("Neue Raster-Weite", "Grid-Interpolation" & Layer_Select.LayerName & " (Raster-Weite:" & Grid.CELLSIZE1 & "m)")
            Else
                AWert = InputBox("Enter new Raster-Width", "Grid-Interpolation" & Layer_Select.LayerName & " (Cell-Width:" & Grid.CELLSIZE1 & "m)")
            End If

            If AWert = "" Then
                Exit Sub
            Else
                ' The comma is replaced before Val so both decimal separators work; for example
                ' "2,5" becomes 2.5. Val returns 0 for non-numeric text, so such text is rejected
                ' together with zero and negative widths.
                If Val(AWert.Replace(",", ".")) > 0 Then
                    Weite = Val(AWert.Replace(",", "."))
                Else
                    If Sprache = Sprachen.deutsch Then
                        MsgBox("Ungültige Eingabe!", MsgBoxStyle.Critical)
                    Else
                        MsgBox("Wrong Input Value!", MsgBoxStyle.Critical)
                    End If
                    Exit Sub
                End If
            End If

            SaveF.DefaultExt = ".grd"
            SaveF.Filter = "*.grd|*.grd"

            SaveF.InitialDirectory = ProjSetup.General.PathToResultsFolder

            If SaveF.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim NewPath As String = SaveF.FileName
                GridInterpolation.InterpolateGrid(APath, NewPath, Weite)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws every terrain triangle as an unfilled polygon in a new "Triangulation" layer, storing
    ''' the three corner heights and the triangle index.
    ''' </summary>
    Private Sub ShowTriangulationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowTriangulationToolStripMenuItem.Click
        If IsNothing(ProjSetup.General.ProjectName) Then Exit Sub
        Application.UseWaitCursor = True
        Application.DoEvents()

        SuperGrid = New Rechenkern.Super_Grid
        SuperGrid.open(ProjSetup.General.PathToTerrainFile, 1)
        If IsNothing(SuperGrid) Then Exit Sub

        ' A UID mismatch between the terrain file and the project only warns; the layer is still
        ' built from the opened file.
        If SuperGrid.UID <> ProjSetup.Terrain.UID Then
            MsgBox("The Terrain-File UID don´t match the Terrain UID that was saved with the Project!")
        End If

        Dim AShape As TGIS_Shape

        Dim PID1, PID2, PID3 As Integer

        Dim TLayer As New TGIS_LayerVector
        TLayer.Name = "Triangulation"
        TLayer.AddField("Z1", TGIS_FieldType.Float, 0, 10)
        TLayer.AddField("Z2", TGIS_FieldType.Float, 0, 10)
        TLayer.AddField("Z3", TGIS_FieldType.Float, 0, 10)
        TLayer.AddField("TIndex", TGIS_FieldType.Number, 0, 10)

        GIS.Add(TLayer)

        Dim Utils = New TGIS_Utils
        With SuperGrid.Triangulation
            For I1 As Integer = 0 To .t_list.Count - 1
                Try
                    PID1 = .t_list(I1).p1
                    PID2 = .t_list(I1).p2
                    PID3 = .t_list(I1).p3

                    ' Triangles that reference a point index beyond p_list are skipped, but they
                    ' still advance the progress bar.
                    If PID1 < .p_list.Count And PID2 < .p_list.Count And PID3 < .p_list.Count Then

                        AShape = TLayer.CreateShape(TGIS_ShapeType.Polygon)
                        AShape.AddPart()
                        ' A clear brush draws only triangle outlines, so overlapping layers stay
                        ' visible.
                        AShape.Params.Area.Pattern = TGIS_BrushStyle.Clear

                        AShape.AddPoint(TGIS_Utils.GisPoint(.p_list(PID1).x, .p_list(PID1).y))
                        AShape.AddPoint(TGIS_Utils.GisPoint(.p_list(PID2).x, .p_list(PID2).y))
                        AShape.AddPoint(TGIS_Utils.GisPoint(.p_list(PID3).x, .p_list(PID3).y))

                        AShape.SetField("Z1", .p_list(PID1).z)
                        AShape.SetField("Z2", .p_list(PID2).z)
                        AShape.SetField("Z3", .p_list(PID3).z)
                        AShape.SetField("TIndex", I1)
                    End If

                    Dim Prozent As Double
                    ' The progress step is 100 divided by the last index; with 101 triangles each
                    ' step is 1 and index 100 reaches 100. With exactly one triangle the divisor
                    ' is zero, and the resulting conversion error is swallowed by the Catch.
                    Prozent = 100 / (.t_list.Count - 1)
                    ToolStripProgressBar1.Value = CInt(I1 * Prozent)
                    Application.DoEvents()
                Catch ex As Exception

                End Try
            Next
        End With
        Application.UseWaitCursor = False
        GIS.Update()
    End Sub

    Private Sub CreateContoursToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateContoursToolStripMenuItem1.Click
        Extern.ShowDialog()
    End Sub


    ''' <summary>
    ''' Draws every Super_Grid cell as a square polygon in a new "SuperGrid" layer, with the cell
    ''' height h1, its triangle IDs and its column/row index.
    ''' </summary>
    Private Sub ShowSupergridToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowSupergridToolStripMenuItem.Click
        If IsNothing(ProjSetup.General.ProjectName) Then Exit Sub

        SuperGrid = New Rechenkern.Super_Grid
        SuperGrid.open(ProjSetup.General.PathToTerrainFile, 1)
        If IsNothing(SuperGrid) Then Exit Sub

        If SuperGrid.UID <> ProjSetup.Terrain.UID Then
            MsgBox("The Terrain-File UID don´t match the Terrain UID that was saved with the Project!")
        End If

        Dim Utils = New TGIS_Utils

        Dim TLayer As New TGIS_LayerVector
        TLayer.Name = "SuperGrid"
        TLayer.AddField("VAL", TGIS_FieldType.Float, 0, 10)
        TLayer.AddField("VAL2", TGIS_FieldType.String, 0, 10)
        TLayer.AddField("Index", TGIS_FieldType.String, 0, 40)

        GIS.Add(TLayer)

        Dim AShape As TGIS_Shape

        With SuperGrid
            Dim SX, SY As Double
            Dim SC As Double = .CELLSIZE
            For I As Integer = 0 To .NCOLS - 1
                For I2 As Integer = 0 To .NROWS - 1
                    AShape = TLayer.CreateShape(TGIS_ShapeType.Polygon)
                    ' The cell's lower-left corner is derived from the column and row; with
                    ' CELLSIZE 5, I = 2 and I2 = 3, the square spans XMin+10 to XMin+15 and
                    ' YMin+15 to YMin+20.
                    SX = .XMin + I * SC
                    SY = .YMin + I2 * SC
                    AShape.AddPart()
                    AShape.AddPoint(TGIS_Utils.GisPoint(SX, SY))
                    AShape.AddPoint(TGIS_Utils.GisPoint(SX, SY + SC))
                    AShape.AddPoint(TGIS_Utils.GisPoint(SX + SC, SY + SC))
                    AShape.AddPoint(TGIS_Utils.GisPoint(SX + SC, SY))

                    Dim AVal2 As String = ""
                    ' Triangle IDs are joined as text, each followed by ", ", so a non-empty list
                    ' ends with a trailing separator.
                    For Each ID As Integer In .Values(I, I2).Triangles
                        AVal2 &= ID.ToString & ", "
                    Next

                    AShape.SetField("VAL", .Values(I, I2).h1)
                    AShape.SetField("VAL2", AVal2)
                    AShape.SetField("Index", CStr(I) & " / " & CStr(I2))
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' Builds barrier segments for the full terrain extent and draws each one as a two-point line
    ''' in a new "HindernisK" layer. The ID field holds the segment's z1Abs value.
    ''' </summary>
    Private Sub ShowHindKToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ShowHindKToolStripMenuItem.Click
        If IsNothing(ProjSetup.General.ProjectName) Then Exit Sub

        SuperGrid = New Rechenkern.Super_Grid
        SuperGrid.open(ProjSetup.General.PathToTerrainFile, 1)
        If IsNothing(SuperGrid) Then Exit Sub

        If SuperGrid.UID <> ProjSetup.Terrain.UID Then
            MsgBox("The Terrain-File UID don´t match the Terrain UID that was saved with the Project!")
        End If


        Dim TLayer As New TGIS_LayerVector
        TLayer.Name = "HindernisK"
        TLayer.AddField("ID", TGIS_FieldType.Float, 0, 10)
        GIS.Add(TLayer)


        Dim HK_Arr() As Rechenkern.RKern.HindernisK = SuperGrid.Create_Barrier_Segments(SuperGrid.XMin, SuperGrid.YMin, SuperGrid.XMax, SuperGrid.YMax)

        Dim Max As Integer = UBound(HK_Arr)

        ' An empty array gives UBound -1, so no lines are drawn. With a single segment Max is 0,
        ' and the progress conversion error is caught after the segment has been added.
        For I4 As Integer = 0 To Max
            Try
                Dim AShape As TGIS_Shape
                AShape = TLayer.CreateShape(TGIS_ShapeType.Arc)
                AShape.AddPart()
                AShape.AddPoint(TGIS_Utils.GisPoint(HK_Arr(I4).x1, HK_Arr(I4).y1))
                AShape.AddPoint(TGIS_Utils.GisPoint(HK_Arr(I4).x2, HK_Arr(I4).y2))
                AShape.SetField("ID", HK_Arr(I4).z1Abs)
                ToolStripProgressBar1.Value = CInt((I4 / Max) * 100)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Writes the terrain as Terrain_Grid.grd in the project's grid folder and reports the path.
    ''' The file name is fixed, and unlike the other terrain tools this one does not compare the
    ''' UID.
    ''' </summary>
    Private Sub ExportTerrainToGridToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportTerrainToGridToolStripMenuItem.Click
        If IsNothing(ProjSetup.General.ProjectName) Then Exit Sub
        SuperGrid = New Rechenkern.Super_Grid
        SuperGrid.open(ProjSetup.General.PathToTerrainFile, 1)
        If IsNothing(SuperGrid) Then Exit Sub
        SuperGrid.Extract_Grid(ProjSetup.General.PathToGridFolder & "\Terrain_Grid.grd")
        If Sprache = Sprachen.deutsch Then
            MsgBox("Das Geländegrid wurde im folgenden Verzeichnis erstellt:" & ProjSetup.General.PathToGridFolder & "\Terrain_Grid.grd", MsgBoxStyle.Information)
        Else
            MsgBox("Terraingrid was created in the following directory:" & ProjSetup.General.PathToGridFolder & "\Terrain_Grid.grd", MsgBoxStyle.Information)
        End If
    End Sub
End Class
