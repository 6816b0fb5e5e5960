' Builds the 3D scene in the form's viewport from the object collections of the calculation core
' `RKern`. `Erstelle3D` first sets up rendering and removes old entities, either all of them or
' all but the terrain contours. It then hands the viewport to one `Draw` routine per object
' category that has at least one object, and advances the progress bar between steps. After
' drawing, `SichtMenuAktuell` applies the menu check states to visibility. `IsRkernValid3DView`
' reports whether the core still matches the one recorded for this view. `SperreTabelle` locks or
' unlocks the table and its toolbar together.
Imports System.Diagnostics.Debug
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports TatukGIS.NDK
Imports System.Drawing.Printing
Imports TatukGIS.VisibilityTools
Imports System.Windows.Forms
Imports Umgebungslärm.Ansicht3D_v6
Partial Public Class Ansicht3D_v6
    Inherits System.Windows.Forms.Form

    Public PolyEye As New List(Of Point3D)
    Public PolyTarget As New List(Of Point3D)


    Public Zentrier As Boolean = True

    Public FlagTabelleSchreiben As Boolean = False
    Public AchtungWennRKernBerechnung As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' The viewport is unlocked right after the designer components are created, so it is ready
        ' before any drawing method runs.
        SingleViewportLayout2.Unlock("EYESHOT-LICENSE-KEY-PLACEHOLDER")
    End Sub

    ''' <summary>
    ''' True only when a core exists and its `CreationID` equals the recorded `RKern_Start_ID`. A
    ''' missing core or a differing ID gives False, so callers can tell that the data shown no
    ''' longer comes from the current core.
    ''' </summary>
    Public ReadOnly Property IsRkernValid3DView As Boolean
        Get
            If Not IsNothing(Module1.RKern) Then
                If RKern_Start_ID = Module1.RKern.CreationID Then
                    Return True ' wir haben die korrekte Szenario nummer und können Daten von RKern ausgeben
                Else
                    Return False

                End If
            Else
                Return False
            End If

        End Get

    End Property


    Public Sub Erstelle3D()

        ' Labels and the selection are reset and the render style is fixed on every rebuild. The
        ' style uses simple planar shadows at zero opacity, no reflections and thin black edges
        ' with silhouettes drawn on top.
        SingleViewportLayout2.Labels.Clear()
        SingleViewportLayout2.Entities.ClearSelection()
        SingleViewportLayout2.Invalidate()
        SingleViewportLayout2.PlanarShadowOpacity = 0
        SingleViewportLayout2.Rendered.ShadowMode = shadowType.Simple_Planar
        SingleViewportLayout2.Rendered.ReflectionsIntensity = 0
        SingleViewportLayout2.Rendered.PlanarReflections = False
        SingleViewportLayout2.Rendered.EdgeColorMethod = edgeColorMethodType.Simple
        SingleViewportLayout2.Rendered.EdgeColor = Color.Black
        SingleViewportLayout2.Rendered.EdgeThickness = 0.001
        SingleViewportLayout2.Rendered.SilhouettesDrawingMode = silhouettesDrawingType.SilhouettesOverEverything
        SingleViewportLayout2.SelectionColor = My.Settings.Set_3D_Terrain_Color


        SingleViewportLayout2.Grid.Visible = False


        If Option3D.CheckBox2.Checked Then
            SingleViewportLayout2.Entities.Clear()
        End If

        ' `_r` is a local reference to the shared core and is used for all counts and objects
        ' below.
        Dim _r As Rechenkern.RKern = RKern


        ' Löschen aller Entities
        If Option3D.CheckBox2.Checked Then
            SingleViewportLayout2.Entities.Clear()
        Else
            ' With `CheckBox2` unchecked, every entity whose `CustomData.Typ` is not `Höhenlinien`
            ' is marked as selected. `DeleteSelected` then removes only those, so existing terrain
            ' contours survive the rebuild.
            Dim _cd As CustomData
            For Each item In SingleViewportLayout2.Entities
                _cd = item.EntityData
                If Not _cd.Typ = Objektarten.Höhenlinien Then
                    item.Selected = True
                End If
            Next
        End If

        ' When everything was already cleared, this call finds nothing selected. The `Invalidate`
        ' afterwards redraws the emptied viewport.
        SingleViewportLayout2.Entities.DeleteSelected()

        SingleViewportLayout2.Invalidate()

        SingleViewportLayout2.ActionMode = devDept.Eyeshot.actionType.None

        ' Terrain is drawn only when the core's setup has `GelFlag` = 1 and the terrain menu item
        ' is checked.
        If _r.Setup.GelFlag = 1 Then
            If TerrainToolStripMenuItem.Checked Then
                ' Berechnung und Zeichnen des Geländes

                If cmbView.SelectedIndex > 0 Then

                    Dim ext As New TGIS_Extent
                    If ProjSetup.ViewList.ContainsKey(cmbView.SelectedItem) Then
                        Dim d = ProjSetup.ViewList(cmbView.SelectedItem).Extent
                        ext = TGIS_Utils.GisExtent(d.XMin, d.YMin, d.XMax, d.YMax)
                        Draw.MachGelande3DAusTriangulation(SingleViewportLayout2, ext)
                    Else
                        Draw.MachGelande3DAusTriangulation(SingleViewportLayout2, ext)
                    End If

                Else
                    Draw.MachGelande3DAusTriangulation(SingleViewportLayout2, New TGIS_Extent)
                End If

            End If
        End If

        ' The progress bar moves in fixed steps from 25 to 95, one step before each category. The
        ' value depends on the order of the steps and not on how much work each one does.
        ToolStripProgressBar1.Value = 25
        If _r.RoadAnzahl > 0 Then
            Draw.MachRoad3D(SingleViewportLayout2)

        End If

        ToolStripProgressBar1.Value = 30
        If _r.RailAnzahl > 0 Then
            ' The -1 argument is passed the same way to most category routines below.
            Draw.MachRail3D_Line(SingleViewportLayout2, Objektarten.Schiene, -1)
        End If

        ToolStripProgressBar1.Value = 35
        If _r.LQAnzahl > 0 Then

            Draw.Mach3D_Line(SingleViewportLayout2, -1)

        End If
        ToolStripProgressBar1.Value = 40
        If _r.PQAnzahl > 0 Then
            Draw.MachPoint3D(SingleViewportLayout2, -1)
        End If
        ToolStripProgressBar1.Value = 45
        If _r.ReceiverAnzahl > 0 Then
            Draw.MachReceiver3D(SingleViewportLayout2)
        End If
        ToolStripProgressBar1.Value = 50
        If _r.ScreenAnzahl > 0 Then
            Draw.MachScreen3D(SingleViewportLayout2, -1, -1)
        End If
        ToolStripProgressBar1.Value = 55
        If _r.VAQAnzahl > 0 Then
            Draw.MachVArea3D(SingleViewportLayout2, -1)
        End If
        ToolStripProgressBar1.Value = 60
        If _r.HAQAnzahl > 0 Then
            Dim vi As Integer
            ' Each height-area object is drawn on its own. `VALUES_3D_Interpreter` parses its
            ' `Values_3D`. If `_fit` is False, or the area is absolute (`Is_Abs`), the plain area
            ' routine is used; otherwise the area is built from the triangulation. `Or` evaluates
            ' both operands.
            For vi = 0 To RKern.HAQAnzahl - 1
                Dim o As New VALUES_3D_Interpreter(_r.HAreaObject(vi).Values_3D)
                If o._fit = False Or _r.HAreaObject(vi).Is_Abs = True Then
                    Draw.MachHArea3D(SingleViewportLayout2, vi)
                Else ' Zeichne Höhenquellflächen aus Triangulation
                    Draw.MachHArea3D_Triangulation(SingleViewportLayout2, vi)
                End If
            Next
        End If
        ToolStripProgressBar1.Value = 65
        If _r.FoliageAnzahl > 0 Then
            Draw.MachFoliage3D_Triangulation(SingleViewportLayout2, -1)
        End If
        ToolStripProgressBar1.Value = 70
        If _r.BuildingAnzahl > 0 Then
            Draw.MachBuilding3D(SingleViewportLayout2, -1)
        End If
        ToolStripProgressBar1.Value = 80
        If _r.ParkQAnzahl > 0 Then
            Draw.MachPark3D(SingleViewportLayout2, -1)
        End If
        ToolStripProgressBar1.Value = 85
        If _r.BridgeAnzahl > 0 Then
            Draw.MachBridge3D(SingleViewportLayout2)
        End If
        ToolStripProgressBar1.Value = 90
        If _r.LanduseAnzahl > 0 Then
            Draw.MachLanduse3D(SingleViewportLayout2)
        End If
        If _r.GroundAnzahl > 0 Then
            Draw.MachGround3D_2(SingleViewportLayout2)
        End If
        If _r.CrossingAnzahl > 0 Then
            Draw.MachCrossing3D(SingleViewportLayout2)
        End If
        ToolStripProgressBar1.Value = 95
        If _r.Reflector3DAnzahl > 0 Then
            Draw.MachReflektor3D(SingleViewportLayout2)
        End If


        ' The two optional overlays depend only on `CheckBox7` and `CheckBox8` in `Option3D`, not
        ' on any object count.
        If Option3D.CheckBox7.Checked Then
            Draw.MachBNM3D_2(SingleViewportLayout2)
        End If
        If Option3D.CheckBox8.Checked Then
            Draw.machVGrid3d(SingleViewportLayout2)
        End If

        SingleViewportLayout2.AutoHideLabels = True

        ' Visibility is applied after all entities exist, so newly drawn objects follow the
        ' current menu check states.
        SichtMenuAktuell()

        SingleViewportLayout2.Refresh()

        ToolStripProgressBar1.Value = 100

        ' Only the local reference is released; the shared core is unchanged.
        _r = Nothing

        ' The bar is set to 100 and then back to 0 at once, leaving it empty after each rebuild.
        ToolStripProgressBar1.Value = 0

    End Sub
    ''' <summary>
    ''' For each listed object type, the Checked state of its menu item is passed to
    ''' `SetSichtbar3D`, one call per type.
    ''' </summary>
    Sub SichtMenuAktuell()
        SetSichtbar3D(Objektarten.Immissionspunkte, ReceiverToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Punktquelle, PointSourceToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Linienquelle, LineSourceToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Flächenquelle, AreaSourceToolStripMenuItem1.Checked)
        SetSichtbar3D(Objektarten.SenkrechteFlächenquelle, VerticalAreaSourceToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Strasse, RoadToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Schiene, RailwayToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Gebäude, BuildingToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Schallschirme, ScreenToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Höhenlinien, TerrainToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Bodeneigenschaften, GroundPropertyToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Nutzung, DesignatedLandUseToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Berechnungsgebiet, CalcAreaToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Bewuchs, FoliageToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Brücke, BridgeToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Böschung, EmbankmentToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Ampel, CrossingToolStripMenuItem.Checked)
        SetSichtbar3D(Objektarten.Reflektor3D, DReflectorToolStripMenuItem.Checked)

    End Sub

    Private Sub rotateButton_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub invertSelectionButton_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub openButton_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub saveButton_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub

    Private Sub websiteButton_Click(ByVal sender As Object, ByVal e As EventArgs)
    End Sub


    ''' <summary>
    ''' True disables both the data grid and `ToolStrip2`; False enables both, so the two are always
    ''' switched together.
    ''' </summary>
    Public Sub SperreTabelle(_gesperrt As Boolean)

        If _gesperrt Then
            DataGridView1.Enabled = False
            ToolStrip2.Enabled = False
        Else
            DataGridView1.Enabled = True
            ToolStrip2.Enabled = True

        End If
    End Sub

End Class
