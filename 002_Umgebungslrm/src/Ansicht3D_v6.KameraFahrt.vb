' Drives the 3D noise-model view form: a camera fly-through along the RKern.PolyAni polyline,
' per-object-type visibility toggles, restoring a saved standard view, and writing edited heights
' or attribute values back into model objects and GIS shapes. KameraFahrt saves the current view
' into StandardKamera before flying, and both the end of a run and the error path restore it.
' AniFlag is shared between the menu handler and the flight loop as a run/stop signal. Correct_3D
' and the grid handler both work on the selected object given by aEntity, aUID and aLayerName.
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Tetra3d
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math
Imports TatukGIS.NDK


Partial Public Class Ansicht3D_v6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the camera height from Option3D.TextBox1 with Val, so non-numeric text gives 0. Starts
    ''' the fly-through and repaints the viewport once it ends.
    ''' </summary>
    Private Sub AnimationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AnimationToolStripMenuItem.Click

        Dim OpArt As Integer
        Dim KameraHoehe As Double
        Dim ZielHohe As Double
        Dim signal As Integer
        Dim TimeVal As Double

        ' signal is fixed at 1, so the Case 1 branch is what runs: mode 1 with the target height
        ' equal to the camera height, giving a level line of sight.
        signal = 1
        Select Case signal
            Case 0
                KameraHoehe = Val(Option3D.TextBox1.Text)
                ZielHohe = 2
                OpArt = 1
                KameraFahrt(OpArt, KameraHoehe, ZielHohe)
                AniFlag = 0
            Case 1
                OpArt = 1
                KameraHoehe = Val(Option3D.TextBox1.Text)
                ZielHohe = KameraHoehe
                KameraFahrt(OpArt, KameraHoehe, ZielHohe)
            Case 2
                KameraHoehe = Val(Option3D.TextBox1.Text)
                ZielHohe = KameraHoehe
                OpArt = 2
                TimeVal = 1
                KameraFahrt(OpArt, KameraHoehe, ZielHohe)
            Case 3
            Case 4
                AniFlag = 0
        End Select

        ' KameraFahrt has restored StandardKamera by this point, so this repaint shows the
        ' restored view.
        SingleViewportLayout2.Invalidate()

    End Sub

    ''' <summary>
    ''' Moves the camera along RKern.PolyAni one step at a time, redrawing synchronously at each
    ''' step. The heights arrive as Single, so the Double values from the caller are narrowed. Only
    ''' OpArt 1 has a body; any other value just saves and then restores the view.
    ''' </summary>
    Sub KameraFahrt(ByVal OpArt As Integer, ByVal KameraHohe As Single, ByVal ZielHohe As Single)

        'KameraFahrt
        'OpArt 1 = Eye and target
        '      2 = Target

        Dim AbsZ As Double
        Dim maxlen, abstand As Double
        Dim i, ii As Integer
        Dim laenge As Double
        Dim x_Geh, y_Geh As Double
        Dim x_Schau, y_Schau As Double
        Dim max_laenge As Double
        Dim anzahlPktMax As Integer
        Dim Eye As New Point3D
        Dim aPoint, aTpoint As Point3D
        Dim x_GT, x_GE, y_GT, y_GE, EyeHeight As Double
        Dim Brl As Point3D
        Dim tolg As Short
        Dim tempo, j As Single
        Dim I_Abs As Boolean
        Dim iResult As Integer
        Dim Zhelp As Double
        Dim xyVector As Vector3D
        Dim x_EHelp, y_EHelp, x_THelp, y_THelp As Double
        Dim eyeHelp As New Point3D

        ' Any runtime error in this method ends the run, restores the saved view and is
        ' reported.
        On Error GoTo KameraFehler
        Brl = New Point3D
        aPoint = New Point3D
        aTpoint = New Point3D
        xyVector = New Vector3D

        ' The view is saved before the camera is replaced. This lets the normal end, the error
        ' handler and RetriveViewToolStripMenuItem return to it.
        Call SingleViewportLayout2.SaveCurrentView(StandardKamera)
        ' myCamera exposes myLocation, which is set directly as the eye position at every step
        ' below.
        SingleViewportLayout2.Camera = New myCamera

        ' Clears the eye and target lists that Timer1_Tick replays, so no points from an earlier
        ' run remain.
        If PolyEye.Count > 0 Then
            PolyEye.Clear()
        End If

        If PolyTarget.Count > 0 Then
            PolyTarget.Clear()
        End If
        xyVector.X = 0
        xyVector.Y = 1
        xyVector.Z = 0

        ' 1 means running, 2 keeps the position fixed (j is not advanced) and 0 makes the loop
        ' exit after the current redraw.
        AniFlag = 1 ' Fahrt Starten

        Select Case OpArt
            Case 1

                ' abstand is both the step length per redraw and the look-ahead distance between
                ' eye and target.
                anzahlPktMax = 5   'Punkte pro Segment
                abstand = 5

                tempo = abstand   ' Meter pro timer Ereignis

                ' Guards against a zero step, which would keep j from growing and never end the
                ' inner loop.
                If tempo = 0 Then
                    tempo = 2
                End If

CKamera:

                ' Segment i runs from vertex i-1 to vertex i. With StpZahl below 2, no segment is
                ' flown and the view is restored straight away.
                For i = 1 To RKern.PolyAni.StpZahl - 1

                    x_Geh = RKern.PolyAni.x1(i - 1)
                    y_Geh = RKern.PolyAni.y1(i - 1)
                    x_Schau = RKern.PolyAni.x1(i)
                    y_Schau = RKern.PolyAni.y1(i)

                    j = 0
                    ' A segment longer than 10000 ends the whole method at once through Exit Sub,
                    ' before the restore at the end.
                    maxlen = RKern.Dist(x_Schau, y_Schau, x_Geh, y_Geh)
                    If maxlen > 10000 Then

                        Exit Sub
                    End If


                    Do

                        ' While AniFlag is 2, j stays the same and the same frame is computed
                        ' again on each pass.
                        If AniFlag <> 2 Then
                            j = j + tempo
                        End If
                        ' Produces the eye point x_GE/y_GE at distance j from the current start
                        ' along the direction of the segment end.
                        iResult = RKern.KoordInAbstand(j, x_Geh, y_Geh, x_Schau, y_Schau, x_GE, y_GE, I_Abs)
                        ' Near the corner, the target is carried onto the next segment so the
                        ' look-ahead stays about abstand long. Example: maxlen 23 and abstand 5
                        ' keep the target at the corner for j = 5, 10, 15. At j = 20 (above 18),
                        ' if the eye is 3 m short of the corner, the target is placed 2 m along
                        ' the next segment. On the last segment, the target keeps its previous
                        ' value.
                        If j > (maxlen - abstand) Then
                            If i < RKern.PolyAni.StpZahl - 1 Then
                                laenge = RKern.Dist(x_Schau, y_Schau, x_GE, y_GE)

                                x_EHelp = RKern.PolyAni.x1(i + 1)
                                y_EHelp = RKern.PolyAni.y1(i + 1)
                                iResult = RKern.KoordInAbstand(abstand - laenge, x_Schau, y_Schau, x_EHelp, y_EHelp, x_GT, y_GT, I_Abs)
                            End If

                        Else
                            ' Far from the corner, the target is simply the end vertex of the
                            ' segment.
                            x_GT = x_Schau
                            y_GT = y_Schau
                        End If


                        ' Geländehöhenbestimmung an den Punkten
                        Call RKern.GelandeHohe(RKern.PolyAni.Is_Abs, x_GE, y_GE, RKern.PolyAni.Bridge(0), tolg)
                        ' World coordinates are shifted by ModelMinX/ModelMinY into the
                        ' model-local frame of the viewport. Eye and target both take terrain
                        ' height tolg at the eye plus KameraHohe.
                        Eye.X = x_GE - RKern.Setup.ModelMinX
                        Eye.Y = y_GE - RKern.Setup.ModelMinY
                        Eye.Z = KameraHohe + tolg

                        aTpoint.X = x_GT - RKern.Setup.ModelMinX
                        aTpoint.Y = y_GT - RKern.Setup.ModelMinY
                        aTpoint.Z = KameraHohe + tolg

                        ' eyePos and targetPos are form-level copies of the current pose, which
                        ' Timer1_Tick also writes.
                        eyePos.X = Eye.X
                        eyePos.Y = Eye.Y
                        eyePos.Z = Eye.Z
                        targetPos.X = aTpoint.X
                        targetPos.Y = aTpoint.Y
                        targetPos.Z = aTpoint.Z

                        ' Each cast goes to the same myCamera instance that was installed before
                        ' the loop.
                        CType(SingleViewportLayout2.Camera, myCamera).myLocation.X = eyePos.X
                        CType(SingleViewportLayout2.Camera, myCamera).myLocation.Y = eyePos.Y
                        CType(SingleViewportLayout2.Camera, myCamera).myLocation.Z = eyePos.Z
                        SingleViewportLayout2.Camera.Target = New Point3D(targetPos.X, targetPos.Y, targetPos.Z)
                        SingleViewportLayout2.Invalidate()
                        ' Refresh paints synchronously, so every step is drawn while this loop
                        ' holds the UI thread. The near and far planes are adjusted afterwards for
                        ' the new pose.
                        SingleViewportLayout2.ZoomCamera(0)
                        SingleViewportLayout2.Refresh()
                        SingleViewportLayout2.AdjustNearAndFarPlanes()

                        ' Lets another handler stop the run by setting AniFlag to 0. This exit
                        ' also skips the view restore.
                        If AniFlag = 0 Then
                            Exit Sub
                        End If
                        ' The next step is measured from the eye just reached. Loop While j <
                        ' maxlen still compares the total of all steps on this segment.
                        x_Geh = x_GE
                        If i < RKern.PolyAni.StpZahl - 1 Then Zhelp = RKern.PolyAni.y1(i + 1)
                        y_Geh = y_GE
CheckPlot:
                    Loop While j < maxlen
                Next i

            Case 2
        End Select

        ' Normal end of the run: returns to the view saved before flying.
        SingleViewportLayout2.RestoreView(StandardKamera)
        SingleViewportLayout2.ZoomCamera(0)
        Exit Sub

' Stops the animation so no handler sees it as still running, reports the error and returns to the
' saved view.
KameraFehler:
        AniFlag = 0
        MsgBox("KameraFahrt / " & Err.Description)
        SingleViewportLayout2.RestoreView(StandardKamera)
        SingleViewportLayout2.ZoomCamera(0)

    End Sub

    ''' <summary>
    ''' Copies each recorded eye and target pair into eyePos/targetPos and repaints once per pair.
    ''' It then switches itself off, so one tick replays the whole list. PolyTarget needs at least
    ''' as many entries as PolyEye.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Dim index As Integer = 0
        For Each eye In PolyEye
            eyePos.X = PolyEye(index).X
            eyePos.Y = PolyEye(index).Y
            eyePos.Z = PolyEye(index).Z

            targetPos.X = PolyTarget(index).X
            targetPos.Y = PolyTarget(index).Y
            targetPos.Z = PolyTarget(index).Z
            SingleViewportLayout2.Refresh()

            index = index + 1
        Next eye

        Timer1.Enabled = False
    End Sub

    ''' <summary>
    ''' The three pens share round caps and dash caps. Silhouettes are drawn three pixels wide;
    ''' edges and wireframe are drawn one pixel wide.
    ''' </summary>
    Private Sub Ansicht3D_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PenSilho = New Pen(Color.Black, 3)
        PenEdge = New Pen(Color.Black, 1)
        PenWire = New Pen(Color.Black, 1)

        PenEdge.SetLineCap(LineCap.Round, LineCap.Round, DashCap.Round)
        PenSilho.SetLineCap(LineCap.Round, LineCap.Round, DashCap.Round)
        PenWire.SetLineCap(LineCap.Round, LineCap.Round, DashCap.Round)

        Try

            ' Only the German initialisation is called here; for any other language the designer
            ' texts stay as they are.
            If Sprache = Sprachen.deutsch Then
                Call InitAnsicht3DDeutsch()
            End If

        Catch ex2 As Exception
            MsgBox("Init / " & ex2.Message)

        End Try
    End Sub


    ''' <summary>
    ''' The viewport width follows the width of the primary screen minus the grid, not the current
    ''' width of the form.
    ''' </summary>
    Private Sub Ansicht3D_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        Dim screenBounds As System.Drawing.Rectangle = System.Windows.Forms.Screen.PrimaryScreen.Bounds
        SingleViewportLayout2.Width = screenBounds.Width - DataGridView1.Width
    End Sub

    ''' <summary>
    ''' Maps each drop-down item to the matching object type and sets visibility to the opposite of
    ''' the item's Checked state at the moment of the click. This handler does not change Checked
    ''' itself.
    ''' </summary>
    Private Sub ToolStripSplitButton1_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripSplitButton1.DropDownItemClicked

        Dim CurrentName As String

        CurrentName = e.ClickedItem.Name

        If CurrentName = ReceiverToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Immissionspunkte, Not ReceiverToolStripMenuItem.Checked)

        ElseIf CurrentName = PointSourceToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Punktquelle, Not PointSourceToolStripMenuItem.Checked)

        ElseIf CurrentName = LineSourceToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Linienquelle, Not LineSourceToolStripMenuItem.Checked)

        ElseIf CurrentName = AreaSourceToolStripMenuItem1.Name Then
            Call SetSichtbar3D(Objektarten.Flächenquelle, Not AreaSourceToolStripMenuItem1.Checked)

        ElseIf CurrentName = VerticalAreaSourceToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.SenkrechteFlächenquelle, Not VerticalAreaSourceToolStripMenuItem.Checked)

        ElseIf CurrentName = ParkingLotToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Parkplatz, Not ParkingLotToolStripMenuItem.Checked)

        ElseIf CurrentName = RoadToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Strasse, Not RoadToolStripMenuItem.Checked)

        ElseIf CurrentName = RailwayToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Schiene, Not RailwayToolStripMenuItem.Checked)

        ElseIf CurrentName = BuildingToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Gebäude, Not BuildingToolStripMenuItem.Checked)

        ElseIf CurrentName = ScreenToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Schallschirme, Not ScreenToolStripMenuItem.Checked)

        ElseIf CurrentName = TerrainToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Höhenlinien, Not TerrainToolStripMenuItem.Checked)

        ElseIf CurrentName = GroundPropertyToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Bodeneigenschaften, Not GroundPropertyToolStripMenuItem.Checked)

        ElseIf CurrentName = DesignatedLandUseToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Nutzung, Not DesignatedLandUseToolStripMenuItem.Checked)

        ElseIf CurrentName = CalcAreaToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Berechnungsgebiet, Not CalcAreaToolStripMenuItem.Checked)

        ElseIf CurrentName = FoliageToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Bewuchs, Not FoliageToolStripMenuItem.Checked)

        ElseIf CurrentName = BridgeToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Brücke, Not BridgeToolStripMenuItem.Checked)

        ElseIf CurrentName = EmbankmentToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Böschung, Not EmbankmentToolStripMenuItem.Checked)

        ElseIf CurrentName = TerainToolStripMenuItem.Name Then
            ' Both terrain items control the same Höhenlinien type.
            Call SetSichtbar3D(Objektarten.Höhenlinien, Not TerainToolStripMenuItem.Checked)

        ElseIf CurrentName = CrossingToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Ampel, Not CrossingToolStripMenuItem.Checked)

        ElseIf CurrentName = DReflectorToolStripMenuItem.Name Then
            Call SetSichtbar3D(Objektarten.Reflektor3D, Not DReflectorToolStripMenuItem.Checked)

        End If
        ' One repaint covers whichever type was toggled; no repaint is issued per entity.
        Me.SingleViewportLayout2.Refresh()

    End Sub

    ''' <summary>
    ''' Goes through every entity in the viewport. Each must carry CustomData in EntityData, because
    ''' its Typ decides whether that entity is changed.
    ''' </summary>
    Sub SetSichtbar3D(ByVal ObjArt As Objektarten, ByVal Sichtbar As Boolean)

        For Each ent As Entity In SingleViewportLayout2.Entities
            Dim aData As CustomData
            aData = CType(ent.EntityData, CustomData)
            If aData.Typ = ObjArt Then
                ent.Visible = Sichtbar
            End If

        Next

    End Sub


    ''' <summary>
    ''' Clears the rotation mode set by SetCameraRotation and goes back to StandardKamera.
    ''' </summary>
    Private Sub RetriveViewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RetriveViewToolStripMenuItem.Click
        KameraPosFlag = False
        SingleViewportLayout2.RestoreView(StandardKamera)
        SingleViewportLayout2.ZoomCamera(0)
        Me.Refresh()
    End Sub

    Private Sub SetCameraRotationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SetCameraRotationToolStripMenuItem.Click

        KameraPosFlag = True

    End Sub

    ''' <summary>
    ''' Acts only when the selected layer is a TatukGIS SHP layer and shape aUID exists. When
    ''' Show_Edit_Window returns False, the heights are read into astr through schreib3DTab, applied
    ''' to the 3D model, and the table is locked.
    ''' </summary>
    Private Sub ToolStripButton11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton11.Click


        Dim aL As New TGIS_LayerSHP
        Dim aU As New TGIS_Utils
        Dim shp As TGIS_Shape
        Dim astr As dB_Höhen

        If Form1.GIS.Get(aLayerName).GetType().Name = "TGIS_LayerSHP" Then
            aL = Form1.GIS.Get(aLayerName)

            shp = aL.GetShape(aUID)
            If Not shp Is Nothing Then
                If Not Form1.Show_Edit_Window(shp.Layer.Name, shp.Uid, True, True) Then

                    Call schreib3DTab(shp.Uid, shp.Layer.Name, astr)
                    Call Correct_3D(astr)
                    SperreTabelle(True)
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Rebuilds the selected object aEntity with new heights. The matching RKern Set call fills a
    ''' help list, element 0 or a range is copied back into the object array, Draw creates the new
    ''' entities and the help list is emptied for the next edit. The old entities are then removed.
    ''' </summary>
    Sub Correct_3D(ByVal Z_Werte As dB_Höhen)
        Dim aData As CustomData
        Dim id As Integer
        Dim Entlist As List(Of Entity)
        Dim aStpZahl As Integer
        Dim StpPos As Integer
        Dim art As Integer
        Dim Kategorie As String
        Dim x() As Double
        Dim y() As Double
        Dim i, Zindex As Integer


        ' aEntity must be the currently selected entity; its ID and Typ decide which model object
        ' is changed.
        aData = aEntity.EntityData             'retrival data

        'Entlist löschen
        Entlist = New List(Of Entity)
        'Selektion der Teile

        If aData.Typ <> Objektarten.Schallschirme AndAlso aData.Typ <> Objektarten.Strasse Then
            ' Collects the old entities that have the same ID and Typ as the selection, so they
            ' can be deleted after the new ones are drawn.
            For Each Entitiy As Entity In SingleViewportLayout2.Entities
                Dim bData As CustomData

                bData = CType(Entitiy.EntityData, CustomData)
                If (bData.ID = aData.ID) And bData.Typ = aData.Typ Then
                    Entlist.Add(Entitiy)
                End If
            Next

        End If


        Select Case aData.Typ
            Case Objektarten.Gebäude


                Call RKern.SetBuildingObject(RKern.BuildingObject(aData.ID), Z_Werte.Z1_Abs, Z_Werte.Z1_Rel)
                ' The result of SetBuildingObject is taken from HelpBuildingList(0), so that list
                ' must hold at least one entry.
                RKern.BuildingObject(aData.ID) = RKern.HelpBuildingList(0)
                Call Draw.MachBuilding3D(Me.SingleViewportLayout2, aData.ID)
                RKern.HelpBuildingList.Clear()
                RKern.HelpHindernisKList.Clear()
            Case Objektarten.Schallschirme
                ' For a screen, aData.ID indexes a single edge in RKern.Kanten, and the arrays
                ' hold the StpZahl vertices of the whole polyline.
                ReDim x(RKern.Kanten(aData.ID).StpZahl - 1)
                ReDim y(RKern.Kanten(aData.ID).StpZahl - 1)

                StpPos = RKern.Kanten(aData.ID).StpPos
                aStpZahl = RKern.Kanten(aData.ID).StpZahl
                ' StpPos is the position of the edge in its polyline, so id is the first edge and
                ' Zindex the last. Example: StpZahl 4 gives 3 edges; ID 12 with StpPos 1 gives id
                ' 11 and Zindex 13.
                id = aData.ID - StpPos
                'Anzahl der Entities
                Zindex = id + aStpZahl - 2
                i = 0
                Dim xx As Integer = RKern.Kanten.Length

                For j = id To Zindex
                    art = RKern.Kanten(j).Art
                    Kategorie = RKern.Kanten(j).Komment
                    x(i) = RKern.Kanten(j).x1
                    y(i) = RKern.Kanten(j).y1
                    i += 1
                    ' Only the last edge adds its end point, so N-1 edges give N vertices.
                    If j = Zindex Then
                        x(i) = RKern.Kanten(j).x2
                        y(i) = RKern.Kanten(j).y2
                    End If
                Next


                Call RKern.SetScreenObject(RKern.ScreenObject(aData.ID), Z_Werte.Z1_Abs, Z_Werte.Z2_Abs, Z_Werte.Z1_Rel, Z_Werte.Z2_Rel)
                i = 0
                ' HelpHindernisKList must hold one edge for each index from id to Zindex, in
                ' order.
                For j = id To Zindex
                    RKern.Kanten(j) = RKern.HelpHindernisKList(i)
                    i += 1
                Next

                Call Draw.MachScreen3D(SingleViewportLayout2, id, Zindex)
                RKern.HelpHindernisKList.Clear()
            Case Objektarten.Punktquelle
                Call RKern.SetPqObject(RKern.PointObject(aData.ID), Z_Werte.Z1_Abs, Z_Werte.Z1_Rel)
                RKern.PointObject(aData.ID) = RKern.HelpPqList(0)
                Call Draw.MachPoint3D(Me.SingleViewportLayout2, aData.ID)
                RKern.HelpPqList.Clear()
            Case Objektarten.Linienquelle
                Call RKern.SetLqObject(RKern.LineObject(aData.ID), Z_Werte.Z1_Abs, Z_Werte.Z2_Abs, Z_Werte.Z1_Rel, Z_Werte.Z2_Rel)
                RKern.LineObject(aData.ID) = RKern.HelpLqList(0)
                Call Draw.Mach3D_Line(Me.SingleViewportLayout2, aData.ID)
                RKern.HelpLqList.Clear()
            Case Objektarten.SenkrechteFlächenquelle
                Call RKern.SetVAreaObject(RKern.VAreaObject(aData.ID), Z_Werte.Z1_Rel, Z_Werte.Z2_Rel, Z_Werte.Z1_Abs, Z_Werte.Z2_Abs)
                RKern.VAreaObject(aData.ID) = RKern.HelpSFqList(0)
                Call Draw.MachVArea3D(Me.SingleViewportLayout2, aData.ID)
                RKern.HelpSFqList.Clear()
            Case Objektarten.Flächenquelle
                Call RKern.SetHAreaObject(RKern.HAreaObject(aData.ID), Z_Werte.Z1_Rel, Z_Werte.Z1_Abs)
                RKern.HAreaObject(aData.ID) = RKern.HelpFqList(0)
                Call Draw.MachHArea3D(Me.SingleViewportLayout2, aData.ID)
                RKern.HelpFqList.Clear()
            Case Objektarten.Strasse
            Case Objektarten.Schiene
                Call RKern.SetRailObject(RKern.RailObject(aData.ID), Z_Werte.Z1_Abs, Z_Werte.Z2_Abs, Z_Werte.Z1_Rel, Z_Werte.Z2_Rel)
                RKern.RailObject(aData.ID) = RKern.HelpRailList(0)
                Call Draw.MachRail3D_Line(Me.SingleViewportLayout2, Objektarten.Schiene, aData.ID)
                RKern.HelpRailList.Clear()
            Case Objektarten.Bewuchs
                Call RKern.SetFoliageObject(RKern.FoliageObject(aData.ID), Z_Werte.Z1_Rel)
                RKern.FoliageObject(aData.ID) = RKern.HelpFoliageList(0)
                Call Draw.MachFoliage3D(Me.SingleViewportLayout2, aData.ID)
                RKern.HelpFoliageList.Clear()

        End Select


        Dim indx As Integer

        'EntitiesDelete und neue Zeichnung
        If CType(aData.Typ, Integer) = Objektarten.Schallschirme Then
            ' Removing by range assumes the screen edges sit next to each other in Entities in
            ' edge order, starting StpPos places before the selected one. StpZahl-1 entities are
            ' removed.
            indx = SingleViewportLayout2.Entities.IndexOf(aEntity)
            Me.SingleViewportLayout2.Entities.RemoveRange(indx - StpPos, aStpZahl - 1)
        Else

            ' Roads add nothing to Entlist and draw nothing, so a road edit leaves the view as it
            ' was.
            For Each Entity As Entity In Entlist
                SingleViewportLayout2.Entities.Remove(Entity)
            Next
        End If


        ' Regen rebuilds the graphics data after the adds and removes, before the repaint.
        SingleViewportLayout2.Entities.Regen()
        SingleViewportLayout2.Refresh()

    End Sub

    ''' <summary>
    ''' Opens the picture viewer only if at least one image path exists for the selected shape.
    ''' </summary>
    Private Sub ToolStripButton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click

        Dim Pics As List(Of String)

        Pics = Form1.CreatePicPaths(aUID, aLayerName)
        If Pics.Count > 0 Then
            Funktionen.ShowPicForm(Pics.ToArray)
        End If

    End Sub


    ''' <summary>
    ''' Writes an edit in the value column back to the GIS shape. Column 0 of the same row holds the
    ''' field name.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged

        ' FlagTabelleSchreiben is True while the grid is filled by code, so those writes do not
        ' reach the shape.
        If e.ColumnIndex = 1 And FlagTabelleSchreiben = False Then

            Dim aLayer As TGIS_LayerVector
            Dim Wort As String = ""
            Dim shpUID As Integer = -1

            ' Without a selected shape (Nothing or -1), there is nothing to write.
            If IsNothing(aUID) Then
                Exit Sub
            End If

            If aUID = -1 Then
                Exit Sub
            End If

            aLayer = New TGIS_LayerVector

            Wort = CType(DataGridView1.Rows(e.RowIndex).Cells(0).Value, String)

            If Not IsNothing(aUID) Then

                shpUID = aUID
                Dim u As New TGIS_Utils

                ' Only SHP layers are edited. The field must exist and the shape must be found,
                ' otherwise the edit is dropped.
                If Form1.GIS.Get(aLayerName).GetType().Name = "TGIS_LayerSHP" Then
                    Dim UndoItem As New UndoItem
                    aLayer = Form1.GIS.Get(aLayerName)

                    If (aLayer.FindField(Wort) = -1) Or IsNothing(aLayer.GetShape(shpUID)) Then
                        Exit Sub
                    End If

                    ' The old value is stored before SetField, so undo can restore it.
                    UndoItem.UndoArt = enmUndoArt.dBField
                    UndoItem.LayerName = aLayer.Name
                    UndoItem.FeldName = Wort
                    UndoItem.shpUID = shpUID
                    UndoItem.FeldValue = aLayer.GetShape(shpUID).GetField(Wort)

                    Try
                        Dim aWert = DataGridView1.Rows(e.RowIndex).Cells(1).Value
                        Dim shp = aLayer.GetShape(shpUID)
                        ' SetField is applied to the editable shape that MakeEditable returns, not
                        ' to the one read above.
                        shp = shp.MakeEditable()
                        shp.SetField(Wort, aWert)


                        ' The undo entry is added only once SetField has succeeded. The edit
                        ' window is then refreshed for the same shape.
                        Form1.Undo.AddUndo = UndoItem
                        Form1.Show_Edit_Window(aLayer.Name, shpUID, False, True)

                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical)
                    End Try


                End If

            End If


        End If

    End Sub

End Class
