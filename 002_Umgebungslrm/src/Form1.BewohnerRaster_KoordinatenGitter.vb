' Menu handlers of the main form that act on the map control GIS and on the active layer named by
' ALayerName. Most of the work builds a grid of 100-unit square tiles around a chosen tile. It
' sums the EZ_KORR values of the source points that fall in each tile, then writes a 3×3
' neighbourhood mean back to each tile. Other handlers build a point grid shapefile registered in
' LayerV.LayerListe, add a polyline with intermediate points, create Delaunay layers, copy layer
' styles to and from ini files, invert a selection and set the language. A language dialog is
' built at runtime, and its buttons find their controls through the button's parent form.
Imports Rechenkern
Imports System.Threading
Imports System.Drawing.Drawing2D
Imports Rechenkern.Geometrie


Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds the language dialog in code. The combo box lists the names of the Sprachen enum and
    ''' preselects the current language; idx stays 0 if no name matches. If Sprache is neither
    ''' deutsch nor english, the title and texts stay empty.
    ''' </summary>
    Private Sub LanguageToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LanguageToolStripMenuItem.Click
        Dim OkButton As Button = New Button
        Dim AbbButton As Button = New Button
        Dim CBox As New ComboBox
        Dim label As New Label
        Dim info As New TextBox
        Dim f As New Form
        Dim value As String
        Dim idx As Integer
        Dim Sprachtyp As Type

        Sprachtyp = GetType(Sprachen)

        f.MaximizeBox = False
        f.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        f.Height = 180
        Try
            CBox.Items.Clear()
            For Each value In System.Enum.GetNames(Sprachtyp)
                CBox.Items.Add(value)
                If System.Enum.GetName(Sprachtyp, Sprache) = value Then idx = CBox.Items.Count - 1
            Next

            CBox.SelectedIndex = idx
            Select Case Sprache
                Case Sprachen.deutsch
                    f.Text = "Sprach-Einstellung"
                    label.Text = "Sprache:"
                    info.Text = "Änderungen an dieser Einstellung werden erst beim nächsten Programmstart wirksam."
                Case Sprachen.english
                    f.Text = "Language"
                    label.Text = "Language:"
                    info.Text = "Changes to this setting take effect at the next program start."
            End Select

            label.Top = 13 : label.Left = 5 : label.AutoSize = True
            ' The multiline box takes the form's back colour and is later disabled, so the notice
            ' reads like a label and cannot be edited.
            info.Top = 40 : info.Left = 5 : info.Multiline = True : info.Height = 60 : info.Width = 180 : info.BackColor = f.BackColor
            OkButton.Text = "OK"
            OkButton.Top = 10
            AbbButton.Text = "Cancel"
            AbbButton.Top = 40

            ' Both buttons share handlers that reach the dialog only through the sender's Parent,
            ' because the dialog is a local variable of this method.
            AddHandler OkButton.Click, AddressOf Btn_Click
            AddHandler AbbButton.Click, AddressOf Btn2_Click

            ' Btn_Click looks the combo box up by this name, so the name must match there.
            CBox.Name = "CBox"

            f.Controls.Add(label)
            f.Controls.Add(info)
            f.Controls.Add(CBox)
            f.Controls.Add(OkButton)
            f.Controls.Add(AbbButton)
            CBox.Top = 10
            CBox.Left = label.Width + 5
            OkButton.Left = CBox.Left + CBox.Width + 5
            AbbButton.Left = CBox.Left + CBox.Width + 5
            info.SelectionStart = 0
            info.SelectionLength = 0
            info.Enabled = False
            ' Runs modally until a button handler closes the form. The form is then disposed here,
            ' or in the Catch if building it failed.
            f.ShowDialog()
            f.Dispose()
        Catch ex As Exception
            f.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Stores the selected index, not the name, in My.Settings. It matches a Sprachen value only
    ''' while the enum's values run 0, 1, 2 … in the order GetNames returns them. The new language
    ''' takes effect at the next start, as the dialog text says.
    ''' </summary>
    Private Sub Btn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim b As Button = DirectCast(sender, Button)
        Dim Box As ComboBox
        Dim f As Form
        f = b.Parent
        Box = f.Controls.Item("CBox")

        My.Settings.Sprache = Box.SelectedIndex
        My.Settings.Save()
        f.Close()
    End Sub
    ''' <summary>
    ''' Closes the dialog without saving anything.
    ''' </summary>
    Private Sub Btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim b As Button = DirectCast(sender, Button)
        Dim f As Form
        f = b.Parent
        f.Close()
    End Sub

    Private Sub FindReplaceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindReplaceToolStripMenuItem.Click
        ReplaceForm.InitReplace()
        ReplaceForm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Asks for a tile layer and a tile name, then lays a new layer "GKachel" of 100×100 squares
    ''' over that tile. Each square receives the summed EZ_KORR of the source points inside it (EZ)
    ''' and a smoothed value (EZ_MW).
    ''' </summary>
    Private Sub BewohnerRasterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BewohnerRasterToolStripMenuItem.Click
        Dim util As TatukGIS.NDK.TGIS_Utils
        Dim TmpMitte As Double, TmpKorr As Double, ActualKoll As Integer
        Dim Kollektiv As Integer
        Dim i21 As Integer, i22 As Integer
        Dim KachelLayer As TatukGIS.NDK.TGIS_LayerVector
        Dim Kachel As TatukGIS.NDK.TGIS_Shape
        Dim ShpKachel As TatukGIS.NDK.TGIS_LayerVector
        Dim KachelName As String = ""
        Dim Kachel_Shape As TatukGIS.NDK.TGIS_Shape
        Dim InputDummy As String

        Layer_Select.InitLayer("Select a Kachel-Layer", TatukLayerTypes.LayerVector)
        Layer_Select.ShowDialog()

        KachelName = Layer_Select.LayerName
        ' An empty name means the selection dialog was cancelled.
        If KachelName = "" Then Exit Sub

        ShpKachel = CType(GIS.Get(KachelName), TatukGIS.NDK.TGIS_LayerVector)
        InputDummy = InputBox("Name der Kachel:", "Eingabe", "TC1")
        ' Single quotes are doubled so the entered name stays one string literal in the filter. If
        ' no shape has that NAME, the method ends here.
        Kachel_Shape = ShpKachel.FindFirst(ShpKachel.Extent, "NAME = '" & InputDummy.Replace("'", "''") & "'", Nothing)
        If IsNothing(Kachel_Shape) Then Exit Sub

        Dim Split As Integer = 120
        Dim ESplit As Integer = 160

        ' Columns and rows are the tile's width and height in whole 100-unit cells plus 2. For
        ' example, a width of 1050 gives Int(10.5)+2 = 12 columns, spanning XMin-100 to XMin+1100
        ' and so covering XMax = XMin+1050 with a spare cell at each side.
        ESplit = CInt(Int((Kachel_Shape.Extent.XMax - Kachel_Shape.Extent.XMin) / 100) + 2)
        Split = CInt(Int((Kachel_Shape.Extent.YMax - Kachel_Shape.Extent.YMin) / 100) + 2)

        Dim ZonalKoeff(,) As Double
        Dim Dist As Double = 100
        util = New TatukGIS.NDK.TGIS_Utils
        Dim Start As TatukGIS.NDK.TGIS_Point = New TatukGIS.NDK.TGIS_Point
        Start = TatukGIS.NDK.TGIS_Utils.GisPoint(ProjSetup.Raster.XMin, ProjSetup.Raster.YMax)

        '-----------------Kachel----------------------
        KachelLayer = New TatukGIS.NDK.TGIS_LayerVector
        KachelLayer.Name = "GKachel"
        KachelLayer.AddField("ID", TatukGIS.NDK.TGIS_FieldType.String, 100, 0)
        KachelLayer.AddField("EZ", TatukGIS.NDK.TGIS_FieldType.Float, 0, 0)
        KachelLayer.AddField("EZ_KM2", TatukGIS.NDK.TGIS_FieldType.Float, 0, 0)
        KachelLayer.AddField("EZ_MW", TatukGIS.NDK.TGIS_FieldType.Float, 0, 0)

        ' The grid starts one cell left of and above the tile, so the tile is surrounded by a
        ' margin of cells.
        Start.X = Kachel_Shape.Extent.XMin - 100
        Start.Y = Kachel_Shape.Extent.YMax + 100
        KachelLayer.Extent = GIS.Extent

        ' An existing GKachel layer is removed first, so a second run replaces the grid instead of
        ' adding a duplicate name.
        If GIS.Get("GKachel") Is Nothing Then
            GIS.Add(KachelLayer)
        Else
            GIS.Delete("GKachel")
            GIS.Add(KachelLayer)
        End If
        ' From here ShpKachel points to the new grid layer, not to the layer chosen by the user.
        ShpKachel = CType(GIS.Get("GKachel"), TatukGIS.NDK.TGIS_LayerVector)

        i21 = 1
        ' Cells are numbered row by row from the top-left, starting at 1: the cell in row i,
        ' column a gets ID (i-1)*ESplit + a. The neighbourhood step below relies on this
        ' numbering.
        For i As Integer = 1 To Split Step 1
            For a As Integer = 1 To ESplit Step 1
                Kachel = KachelLayer.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Polygon)
                Kachel.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                Kachel.AddPart()
                ' Corners run top-left, top-right, bottom-right, bottom-left and back to top-left,
                ' which closes the ring.
                Kachel.AddPoint(util.GisPoint(Start.X + (a - 1) * Dist, Start.Y - (i - 1) * Dist))
                Kachel.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(Start.X + (a) * Dist, Start.Y - (i - 1) * Dist))
                Kachel.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(Start.X + (a) * Dist, Start.Y - (i) * Dist))
                Kachel.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(Start.X + (a - 1) * Dist, Start.Y - (i) * Dist))
                Kachel.AddPoint(util.GisPoint(Start.X + (a - 1) * Dist, Start.Y - (i - 1) * Dist))
                Kachel.SetField("ID", i21.ToString)
                ' A clear brush leaves the cells as outlines, so the layers below stay visible.
                Kachel.Params.Area.Pattern = TatukGIS.NDK.TGIS_BrushStyle.Clear
                Kachel.Unlock()
                i21 += 1
            Next
        Next

        '------------------------------------------------------------------------------------

        Dim polyTPs As New TatukGIS.NDK.TGIS_Topology
        Dim PolyTP As TatukGIS.NDK.TGIS_Shape

        Dim MulRE As Double = 41
        TmpMitte = 0
        TmpKorr = 0
        Dim Quellen As TatukGIS.NDK.TGIS_LayerVector = GIS.Get(ALayerName)
        Dim Quelle As TatukGIS.NDK.TGIS_Shape

        Dim Zaehler As Integer = 0

        ' The upper bound is Split*ESplit, so every ID from 1 up to that value has a slot and slot
        ' 0 stays unused.
        Dim Kreuz() As Double = New Double(Split * ESplit) {}

        Kachel = ShpKachel.FindFirst(ShpKachel.Extent)
        Do Until IsNothing(Kachel)
            TmpMitte = 0
            TmpKorr = 0
            ' The extent query returns candidates in the cell's bounding box. The point-in-polygon
            ' test then decides which source points really count. Every candidate is also marked
            ' selected on the source layer.
            Quelle = Quellen.FindFirst(Kachel.Extent)
            Do Until IsNothing(Quelle)
                Quelle.IsSelected = True
                If TatukGIS.NDK.TGIS_Utils.GisIsPointInsidePolygon(Quelle.GetFirstPoint, Kachel) = True Then
                    TmpKorr = TmpKorr + Quelle.GetField("EZ_KORR")

                End If
                Quelle = Quellen.FindNext

            Loop
            ' MakeEditable returns the shape to write to, so the variable is replaced before
            ' SetField.
            Kachel = Kachel.MakeEditable
            Kachel.SetField("EZ", TmpKorr)
            Kreuz((Kachel.GetField("ID"))) = TmpKorr
            Kachel = ShpKachel.FindNext
        Loop

        Dim Punkt() As Double = New Double(Split * ESplit) {}
        Dim Punkt_Save(,) As Double

        ActualKoll = Split * ESplit
        ' Only inner cells are smoothed: rows 2..Split-1 and columns 2..ESplit-1. The outer ring
        ' of cells keeps Punkt = 0 and so gets EZ_MW 0.
        For a As Integer = 2 To Split - 1 Step 1
            For i As Integer = 2 To ESplit - 1 Step 1
                Dim Summe As Double = 0
                i21 = (a - 1) * ESplit + i
                For i22 = 1 To 9 Step 1
                    ' GetCollNr turns the centre ID and the position 1..9 into a cell ID. Results
                    ' of 0 or below add nothing, but the sum is still divided by 9.
                    Kollektiv = GetCollNr(i21, i22, ESplit)

                    If Kollektiv > 0 Then
                        Summe = Summe + Kreuz((Kollektiv))
                    End If

                Next
                ' Example: nine neighbours holding 2 each give 18 / 9 = 2, stored as 2 × 100 =
                ' 200.
                Summe = Summe / 9

                Punkt(i21) = Summe * 100
            Next
        Next

        Kachel = ShpKachel.FindFirst(ShpKachel.Extent)
        Do Until IsNothing(Kachel)
            ' Each cell's own ID selects its smoothed value, so the order in which FindNext
            ' returns cells does not matter.
            i21 = CInt(Kachel.GetField("ID"))
            Kachel = Kachel.MakeEditable
            Kachel.SetField("EZ_MW", Math.Round(Punkt(i21), 1))
            Kachel = ShpKachel.FindNext
            Zaehler = Zaehler + 1

        Loop
        Zaehler = Zaehler

    End Sub

    ''' <summary>
    ''' Creates a Delaunay layer named "test" from the active layer. It is coloured in 10 zones from
    ''' white to blue by GIS_AREA, over the range 1e7 to 1.3e9, and uses the map's coordinate
    ''' system.
    ''' </summary>
    Private Sub BilToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BilToolStripMenuItem.Click
        Dim Quellen As TatukGIS.NDK.TGIS_LayerVector
        Quellen = CType(GIS.Get(ALayerName), TatukGIS.NDK.TGIS_LayerVector)
        Dim ShpPoly As TatukGIS.NDK.TGIS_Shape
        Dim Dreieck As TatukGIS.NDK.TGIS_LayerDelaunay

        ShpPoly = Quellen.GetShape(10)

        Dreieck = New TatukGIS.NDK.TGIS_LayerDelaunay
        Dim ShpLayer As TatukGIS.NDK.TGIS_LayerVector
        ShpLayer = New TatukGIS.NDK.TGIS_LayerDelaunay
        ShpLayer.Name = "test"
        ShpLayer.ImportLayer(GIS.Get(ALayerName), GIS.Extent, TatukGIS.NDK.TGIS_ShapeType.Unknown)
        ShpLayer.Transparency = 60
        ShpLayer.Params.Render.Expression = "GIS_AREA"
        ShpLayer.Params.Render.MinVal = 10000000.0
        ShpLayer.Params.Render.MaxVal = 1300000000.0
        ShpLayer.Params.Render.StartColor = Color.White
        ShpLayer.Params.Render.EndColor = Color.Blue
        ShpLayer.Params.Render.Zones = 10
        ShpLayer.Params.Area.Color = TatukGIS.NDK.TGIS_Utils.GIS_RENDER_COLOR
        ShpLayer.CS = GIS.CS
        GIS.Add(ShpLayer)
        GIS.Update()
        GIS_Legend.Update()
    End Sub

#Region "Auto_Koordinatengitter einfügen"
    ''' <summary>
    ''' A Graphics object from CreateGraphics belongs to the control's state at the time of
    ''' creation, so the shared g is disposed and recreated on each resize. The scale bar is kept 3
    ''' pixels inside the map's bottom-right corner.
    ''' </summary>
    Private Sub GIS_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles GIS.Resize
        Try
            If g IsNot Nothing Then g.Dispose()
            g = GIS.CreateGraphics
            TgiS_ControlScale1.Left = GIS.Right - TgiS_ControlScale1.Width - 3
            TgiS_ControlScale1.Top = GIS.Top + GIS.Height - TgiS_ControlScale1.Height - 3
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub GKGitterToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GKGitterToolStripMenuItem.Click
        SetProjectExtent.ShowDialog()
    End Sub

    ''' <summary>
    ''' Writes Help_Raster.shp in the project's shapefile folder as a grid of cross markers starting
    ''' at (minX, minY). It returns False only when the user declines to overwrite an existing file.
    ''' </summary>
    Public Function AddKoordinatenGitter(ByVal minX As Double, ByVal minY As Double, ByVal Abstand As Double, ByVal Width As Double, ByVal Height As Double) As Boolean
        Dim Abst As Integer
        Dim i As Integer
        Dim j As Integer
        Dim ShpLayer As TatukGIS.NDK.TGIS_LayerSHP
        Dim NeuerLayer As Layer
        Dim PointGK As TatukGIS.NDK.TGIS_Point
        PointGK = New TatukGIS.NDK.TGIS_Point
        Dim Shapes As TatukGIS.NDK.TGIS_Shape
        Dim CoordLayer As TatukGIS.NDK.TGIS_LayerSHP = New TatukGIS.NDK.TGIS_LayerSHP
        Dim tempLayerX As Double
        Dim tempLayerY As Double


        Dim Funktion As String = "Help_Raster"
        Dim LayerPath As String = ProjSetup.General.PathToShpFolder & "\" & Funktion & ".shp"

        If My.Computer.FileSystem.DirectoryExists(ProjSetup.General.PathToShpFolder) = False Then
            My.Computer.FileSystem.CreateDirectory(ProjSetup.General.PathToShpFolder)
        End If
        If System.IO.File.Exists(LayerPath) Then
            Dim Fragetext As String
            If Sprache = Sprachen.deutsch Then
                Fragetext = "Ein Layer mit diesem Namen existiert bereits. Soll der Layer überschrieben werden?"
            Else
                Fragetext = "Layer with this name allready exists. Delete layer?"
            End If
            ' On Yes, the layer is removed from the map before its files are deleted, then rebuilt
            ' below under the same name.
            If MsgBox(Fragetext, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                If Not IsNothing(GIS.Get("Help_Raster")) Then
                    GIS.Delete("Help_Raster")
                End If
                Funktionen.DeleteShapeFile(LayerPath)
            Else
                Return False
            End If
        End If


        'Create shape-file
        ShpLayer = New TatukGIS.NDK.TGIS_LayerSHP
        ShpLayer.DefaultShapeType = TatukGIS.NDK.TGIS_ShapeType.Point
        ShpLayer.DefaultDimension = TatukGIS.NDK.TGIS_DimensionType.XY
        ShpLayer.Build(LayerPath, GIS.Extent, TatukGIS.NDK.TGIS_ShapeType.Point, TatukGIS.NDK.TGIS_DimensionType.XYZM)
        ShpLayer.Path = LayerPath
        ShpLayer.Name = Funktion

        ' The layer registry is keyed by name, so an old entry is removed before the new one is
        ' added. The grid layer is marked as not used in calculations.
        If LayerV.LayerListe.ContainsKey(ShpLayer.Name) Then LayerV.LayerListe.Remove(ShpLayer.Name)
        NeuerLayer = New Layer
        NeuerLayer.LayerName = ShpLayer.Name
        NeuerLayer.LayerDateiname = ShpLayer.Path
        NeuerLayer.Objektart = Objektarten.Nicht_Zugewiesen
        NeuerLayer.VerwendeInBerechnung = False
        NeuerLayer.TatukLayerType = TatukLayerTypes.LayerSHP
        GIS.Add(ShpLayer)
        ShpLayer.RecalcExtent()

        ' Removes the _DUMMY field when the built layer has one.
        If ShpLayer.FindField("_DUMMY") <> -1 Then
            ShpLayer.DeleteField("_DUMMY")
        End If

        LayerV.LayerListe.Add(NeuerLayer.LayerName, NeuerLayer)
        GIS_Legend.GIS_Layer = ShpLayer

        '---------------------------------------------------------------------------------


        CoordLayer = GIS.Get("Help_Raster")
        CoordLayer.RevertAll()
        '---------------------------------------------------------------------------------


        Dim I1 As Integer = CInt(Int(Width / Abstand))
        Dim J1 As Integer = CInt(Int(Height / Abstand))
        '-------


        tempLayerX = minX
        tempLayerY = minY

        CoordLayer.Params.Marker.Style = TatukGIS.NDK.TGIS_MarkerStyle.Cross
        CoordLayer.Params.Marker.Color = Color.LightGray
        CoordLayer.Params.Marker.Size = 150
        '---------------------------------------------------------------------------------
        For i = 0 To I1 Step 1
            For j = 0 To J1 Step 1
                Shapes = CoordLayer.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Point, TatukGIS.NDK.TGIS_DimensionType.XY)
                Shapes.AddPart()
                PointGK = TatukGIS.NDK.TGIS_Utils.GisPoint(tempLayerX + (i * Abstand), tempLayerY + (j * Abstand))
                Shapes.AddPoint(PointGK)
            Next
        Next
        CoordLayer.RecalcExtent()
        ' The view zooms to the new grid once its extent has been recalculated.
        GIS.VisibleExtent = CoordLayer.Extent
        GIS.Update()
        GIS_Legend.Update()
        Return True

    End Function
    ''' <summary>
    ''' Adds one arc to the active layer, running from the start point to the end point with
    ''' intermediate points from KoordInAbstand.
    ''' </summary>
    Public Function AddLinePolygon(ByVal Xanf As Double, ByVal Yanf As Double, ByVal Abstand As Double, ByVal Xend As Double, ByVal Yend As Double) As Boolean
        Dim Entfernung As Double
        Dim GKPoint As TatukGIS.NDK.TGIS_Point
        GKPoint = New TatukGIS.NDK.TGIS_Point
        Dim Shapes As TatukGIS.NDK.TGIS_Shape

        Dim Temp As Boolean
        Dim tempX As Double
        Dim tempY As Double

        Dim TempLayer As TatukGIS.NDK.TGIS_LayerSHP = New TatukGIS.NDK.TGIS_LayerSHP
        TempLayer = GIS.Get(ALayerName)

        ' Entfernung from Dist only bounds the loop below.
        Entfernung = Dist(Xanf, Yanf, Xend, Yend)

        Shapes = TempLayer.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Arc, TatukGIS.NDK.TGIS_DimensionType.XY)
        Shapes.AddPart()
        Shapes.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(Xanf, Yanf))

        ' Both bounds are rounded to integers. A length of 1000 with Abstand 300 asks for offsets
        ' 0, 300, 600 and 900. A point is added only when KoordInAbstand leaves Temp False.
        For I As Integer = 0 To CInt(Entfernung) Step CInt(Abstand)
            Call KoordInAbstand(I, Xanf, Yanf, Xend, Yend, tempX, tempY, Temp)
            If Temp = False Then
                GKPoint = TatukGIS.NDK.TGIS_Utils.GisPoint(tempX, tempY)
                Shapes.AddPoint(GKPoint)
            End If
        Next
        ' The end point is appended last, whatever the loop added.
        Shapes.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(Xend, Yend))

        TempLayer.RecalcExtent()
        GIS.VisibleExtent = TempLayer.Extent
        GIS.Update()
        GIS_Legend.Update()

    End Function
#End Region
    ''' <summary>
    ''' Saves the active layer's full parameter list, its style, to an ini file chosen by the user.
    ''' The dialog opens in the Styles folder under the user's application data.
    ''' </summary>
    Private Sub ExportStyleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportStyleToolStripMenuItem.Click
        Dim sfd As New SaveFileDialog
        Dim sname As String
        sfd.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Styles"
        sfd.Filter = "*.ini|*.ini"
        sfd.FilterIndex = 1
        sfd.RestoreDirectory = True
        If sfd.ShowDialog = DialogResult.OK Then
            sname = sfd.FileName
            Dim ALayer As TatukGIS.NDK.TGIS_LayerAbstract = GIS.Get(ALayerName)
            Dim Aini As New TatukGIS.NDK.TGIS_Ini(ALayer, sname)
            ALayer.ParamsList.SaveToIni(Aini)
            Aini.Save()
        End If
    End Sub

    Private Sub ImportStyleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportStyleToolStripMenuItem.Click
        Dim ALayer As TatukGIS.NDK.TGIS_LayerAbstract = GIS.Get(ALayerName)
        Dim sname As String
        Dim ofd As New OpenFileDialog
        ofd.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Styles"
        ofd.Filter = "*.ini|*.ini"
        ofd.FilterIndex = 1
        ofd.RestoreDirectory = True
        If ofd.ShowDialog = DialogResult.OK Then
            sname = ofd.FileName
            Dim Aini As New TatukGIS.NDK.TGIS_Ini(ALayer, sname)
            ' Parameters are reset to defaults before loading. Settings missing from the ini file
            ' therefore fall back to defaults instead of keeping the layer's previous values.
            ALayer.ParamsList.ClearAndSetDefaults()
            ALayer.ParamsList.LoadFromIni(Aini)
            GIS.Update()
        End If

    End Sub

    Private Sub ImportDbfToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImportDbfToolStripMenuItem.Click
        Dim Data As DataTable = New DataTable
        Data = ParseDBF.ReadDBF("E:\test\Kunde\Projekt\180403 Projekt\180403_Projekt_SPEC.dbf")
        Dim rdt As String = ""
    End Sub

    ''' <summary>
    ''' The result layer name is fixed, so a second run is refused while TTriangulation is still on
    ''' the map.
    ''' </summary>
    Private Sub TriangulationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TriangulationToolStripMenuItem.Click
        If Not GIS.Get("TTriangulation") Is Nothing Then
            MessageBox.Show("Result layer already exists. Use different name.")
            Exit Sub
        End If

        Dim TLayer As TatukGIS.NDK.TGIS_LayerVector
        TLayer = New TatukGIS.NDK.TGIS_LayerDelaunay
        TLayer.Name = "TTriangulation"

        TLayer.ImportLayer(GIS.Get(ALayerName), GIS.Get(ALayerName).Extent, TatukGIS.NDK.TGIS_ShapeType.Unknown)
        TLayer.Transparency = 60
        ' Triangles are coloured in 10 zones by GIS_AREA over the range 0 to 0.1, so this colour
        ' range only separates triangles whose area is no more than 0.1.
        TLayer.Params.Render.Expression = "GIS_AREA"
        TLayer.Params.Render.MinVal = 0
        TLayer.Params.Render.MaxVal = 0.1
        TLayer.Params.Render.StartColor = Color.White
        TLayer.Params.Render.EndColor = Color.Blue
        TLayer.Params.Render.Zones = 10
        TLayer.Params.Area.Color = TatukGIS.NDK.TGIS_Utils.GIS_RENDER_COLOR
        GIS.Add(TLayer)
        GIS.Update()
        GIS_Legend.Update()
    End Sub

    Private Sub FindDuplicatesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindDuplicatesToolStripMenuItem.Click
        Find_Double_Shapes_and_Select()
    End Sub

    ''' <summary>
    ''' Flips the selection of every shape in the layer named by the label. The combo box is
    ''' refilled with "All" followed by the Uids of the shapes that are now selected.
    ''' </summary>
    Private Sub btn_Invert_Selection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Invert_Selection.Click
        Try
            Dim cnt As List(Of Object) = New List(Of Object)()
            Dim gisLayer As TatukGIS.NDK.TGIS_LayerVector = CType(GIS.[Get](Lbl_Sel_Shp_LayerName.Text), TatukGIS.NDK.TGIS_LayerVector)
            If IsNothing(gisLayer) Then
                Return
            End If
            ' An empty filter over the full extent visits every shape of the layer.
            Dim Shp As TatukGIS.NDK.TGIS_Shape = gisLayer.FindFirst(gisLayer.Extent, "")
            cmbShpId.Items.Clear()
            cmbShpId.Items.Add("All")

            While Shp IsNot Nothing
                ' The shape is made editable before its selection flag is changed, as for field
                ' writes above.
                Shp = Shp.MakeEditable()
                If Shp.IsSelected Then
                    Shp.IsSelected = False
                Else
                    Shp.IsSelected = True
                    cnt.Add(Shp.Uid)
                End If
                Shp = gisLayer.FindNext()
            End While

            ' With exactly one newly selected shape, the "All" entry is dropped, so the single Uid
            ' becomes item 0 and is selected.
            If cnt.Count = 1 Then cmbShpId.Items.RemoveAt(0)

            If cnt.Count > 0 Then
                cmbShpId.Items.AddRange(cnt.ToArray())
                cmbShpId.SelectedIndex = 0
                Notify(cnt.Count.ToString() + " Item(s) Selected!")
            End If

            GIS.Update()

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Recomputes the active layer's extent from its shapes and reports the new bounds rounded to
    ''' one decimal.
    ''' </summary>
    Private Sub RecalcExtentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RecalcExtentToolStripMenuItem.Click
        If IsNothing(ALayerName) Then Exit Sub
        Dim vectorLayer As TatukGIS.NDK.TGIS_LayerAbstract = GIS.Get(ALayerName)
        If IsNothing(vectorLayer) = False Then
            vectorLayer.RecalcExtent()
            Notify("Extent: " & Math.Round(vectorLayer.Extent.XMin, 1) & ", " & _
                   Math.Round(vectorLayer.Extent.YMin, 1) & ", " & _
                   Math.Round(vectorLayer.Extent.XMax, 1) & ", " & _
                   Math.Round(vectorLayer.Extent.YMax, 1))
        End If
    End Sub


End Class
