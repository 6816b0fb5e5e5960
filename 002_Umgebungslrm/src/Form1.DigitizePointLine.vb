' Handles mouse digitizing on the map: dragging a selection rectangle, placing single point
' features, and drawing polylines, with optional snapping to a chosen building or screen shape.
' The rectangle and line routines are state machines driven by a DigStatus value. Start creates an
' editor shape and resets the shared PointList, MouseMove rebuilds a preview from PointList plus
' the cursor, and MouseUP or Ende commits the result to a layer. Because PointList, DigAktiv and
' LineLastL are shared form fields, Start has to run before the other states of the same drawing.
' Snapping reads the layer named in Lbl_Sel_Shp_LayerName and the shape id chosen in cmbShpId.
Option Explicit On
Option Strict Off

Imports System.Security.Cryptography
Imports System.Security
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports Rechenkern
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Rechteck Auswahl mit der Maus"
    'Digitalisierstatus: Start,Mausbewegung,Punkte_hinzufügen etc.
    'Hier wird eine Auswahlgeometrie nicht aus Ponts sondern aus einem Rechteck erstellt (Für die Schnellauswahl
    'Bei der Mausbewegung wird die Geometrie nach der definierten position aufgebauit
    'Am Ende wird die Auswahlgeometrie gespeichert und die Variablen resetted
    Public Sub digitizeAuswahlRechteck(ByVal Status As DigStatus, ByVal pnt As TGIS_Point)
        ' Holds the finished rectangle shape after MouseUP so its extent can still be used for
        ' redrawing once the editor shape is deleted.
        Dim _tempShp As TGIS_Shape
        Try
            Select Case Status
                ' Start: the first click becomes the fixed anchor corner in PointList(0), and the
                ' editor starts a cross-hatched polygon on the "Selection" layer that later states
                ' reshape.
                Case DigStatus.Start
                    Dim layer As TGIS_LayerVector = New TGIS_LayerVector()
                    PointList = New List(Of TGIS_Point)
                    layer = GIS.Get("Selection")
                    layer.ZOrder = 0

                    PointList.Add(pnt)
                    GIS.Editor.CreateShape(layer, pnt, TGIS_ShapeType.Polygon)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).Params.Area.Pattern = TGIS_BrushStyle.DiagCross
                    DigAktiv = True
                    ' Clears the existing selection only when the legend's current layer is a SHP
                    ' layer. Other layer types keep their selection.
                    If GIS_Legend.GIS_Layer.GetType.Name = "TGIS_LayerSHP" Then
                        Dim tempShpLayer As New TGIS_LayerSHP
                        tempShpLayer = CType(GIS_Legend.GIS_Layer, TGIS_LayerSHP)
                        tempShpLayer.DeselectAll()
                    Else

                    End If
                    DeselectLayerName = ALayerName

                ' The anchor and the cursor are opposite corners of an axis-aligned rectangle. For
                ' example, with anchor (100,200) and cursor (150,260), P2=(150,200), P3=(150,260)
                ' and P4=(100,260), and the ring closes back at (100,200) with five points.
                Case DigStatus.MouseMove
                    Dim StartPointP As New TGIS_Point
                    Dim P2, P3, P4 As New TGIS_Point

                    StartPointP = PointList(0)
                    P3 = pnt
                    P2 = TGIS_Utils.GisPoint(P3.X, StartPointP.Y)
                    P4 = TGIS_Utils.GisPoint(StartPointP.X, P3.Y)

                    ' Reset followed by AddPart empties the shape and opens one new ring, so each
                    ' mouse move replaces the preview rather than adding to it. The whole visible
                    ' extent is then invalidated to repaint it.
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).Lock(TGIS_Lock.Extent)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).Reset()
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPart()
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(StartPointP)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(P2)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(P3)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(P4)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(StartPointP)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).Unlock()
                    GIS.Editor.ShowTracking = True
                    GIS.InvalidateExtent(GIS.VisibleExtent, True)

                ' MouseUP rebuilds the final ring from the release point in the same way. If the
                ' release point equals the anchor, all five vertices coincide and the rectangle
                ' has zero area.
                Case DigStatus.MouseUP
                    Dim layer As TGIS_LayerVector = New TGIS_LayerVector()
                    layer = GIS.Get("Selection")
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).Lock(TGIS_Lock.Extent)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).Reset()
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPart()

                    Dim StartPointP As New TGIS_Point
                    Dim P2, P3, P4 As New TGIS_Point

                    StartPointP = PointList(0)
                    P3 = pnt
                    P2 = TGIS_Utils.GisPoint(P3.X, StartPointP.Y)
                    P4 = TGIS_Utils.GisPoint(StartPointP.X, P3.Y)

                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(StartPointP)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(P2)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(P3)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(P4)
                    CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(StartPointP)

                    CType(GIS.Editor.CurrentShape, TGIS_Shape).Unlock()
                    GIS.Editor.ShowTracking = False
                    ' AuswahlSHP keeps the rectangle shape. The follow-up modes below read their
                    ' bounds from its Extent.
                    _tempShp = (GIS.Editor.CurrentShape)
                    AuswahlSHP = _tempShp

                    CType(GIS.Editor.CurrentShape, TGIS_Shape).Delete()
                    GIS.InvalidateExtent(_tempShp.Extent)

                    ' Clears the flags that mark rectangle digitizing as active.
                    DigRect = False
                    DigAktiv = False

                    ' Three follow-up modes are flagged in Auswahl. Each mode that is set clears
                    ' its own flag and unchecks its toolbar button before acting, so the next
                    ' rectangle starts without a pending mode.
                    If Auswahl.AuswahlR = True Then
                        Auswahl.AuswahlR = False
                        BtnRectangle.Checked = False
                        AuswahlAusRechteck()
                    End If

                    ' The raster bounds are rounded to whole units with Math.Round's default
                    ' round-half-to-even, so 2.5 becomes 2 and 3.5 becomes 4. The rounded bounds
                    ' are then shown in a message box.
                    If Auswahl.RasterAuswahl = True Then
                        Auswahl.RasterAuswahl = False
                        TBtnRaster.Checked = False
                        ProjSetup.Raster.XMin = Math.Round(AuswahlSHP.Extent.XMin, 0)
                        ProjSetup.Raster.YMin = Math.Round(AuswahlSHP.Extent.YMin, 0)
                        ProjSetup.Raster.XMax = Math.Round(AuswahlSHP.Extent.XMax, 0)
                        ProjSetup.Raster.YMax = Math.Round(AuswahlSHP.Extent.YMax, 0)
                        MsgBox("X-Min: " & ProjSetup.Raster.XMin & vbCrLf & "Y-Min: " & ProjSetup.Raster.YMin _
                               & vbCrLf & "X-Max: " & ProjSetup.Raster.XMax & vbCrLf & "Y-Max: " & ProjSetup.Raster.YMax, MsgBoxStyle.OkOnly, "Info:")
                    End If
                    ' Saves the rectangle as a named view. The prompt and the duplicate-name
                    ' message follow Sprache, and English is the fallback.
                    If Auswahl.ViewAuswahl = True Then
                        Auswahl.ViewAuswahl = False
                        Dim View As New ViewClass
                        Dim VName As String
                        Dim VMessage As String
                        Select Case Sprache
                            Case Sprachen.deutsch
                                VName = "Bitte einen Namen für den View eingeben:"
                                VMessage = "Dieser Name wird schon verwendet."
                            Case Sprachen.english
                                VName = "Enter View Name:"
                                VMessage = "View-Name exists, please enter another name."
                            Case Else
                                VName = "Enter View Name:"
                                VMessage = "View-Name exists, please enter another name."
                        End Select
                        View.Name = InputBox(VName, "View")
                        ' An empty name, which is also what InputBox returns on Cancel, skips
                        ' creating the view. When AddView returns False the name is reported as
                        ' already in use and the view is not added to the combo box.
                        If View.Name <> "" Then
                            View.Extent.Prepare(AuswahlSHP.Extent.XMin, AuswahlSHP.Extent.YMin, AuswahlSHP.Extent.XMax, AuswahlSHP.Extent.YMax)
                            If ProjSetup.AddView(View) Then
                                ToolStripComboBox1.Items.Add(View.Name)
                            Else
                                MsgBox(VMessage, MsgBoxStyle.Critical)
                            End If
                        End If
                        BtnRectangle.Checked = False
                    End If

                    ' Removes the editor shape and returns the viewer to mode None, which ends the
                    ' rectangle tool.
                    GIS.Editor.DeleteShape()
                    GIS.Mode = TGIS_ViewerMode.None

                ' Adding points and Ende have no meaning for a rectangle, so these states do
                ' nothing.
                Case DigStatus.Punkte_hinzufügen

                Case DigStatus.Ende

            End Select
        Catch ex As Exception
            ' On any exception, all rectangle follow-up flags and their buttons are reset and the
            ' viewer mode is set to None, so a failed drag leaves no pending mode behind.
            Auswahl.RasterAuswahl = False
            TBtnRaster.Checked = False
            Auswahl.AuswahlR = False
            Auswahl.ViewAuswahl = False
            BtnRectangle.Checked = False
            GIS.Mode = TGIS_ViewerMode.None
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Snaps Point to the shape selected in cmbShpId on the layer named in Lbl_Sel_Shp_LayerName.
    ''' It returns True and sets RetPoint only when that shape's layer is a building or screen
    ''' layer, part 0 lies within Suchradius of Point, and the offset coordinate is nonzero. On
    ''' False, RetPoint is left unchanged.
    ''' </summary>
    Public Function GetSnapPoint(ByVal Point As TGIS_Point, ByVal AbstandAufShape As Double, ByRef RetPoint As TGIS_Point, Optional ByVal Suchradius As Double = 10) As Boolean
        Dim SearchLayer As TGIS_LayerVector
        Dim SearchShp As TGIS_Shape
        Dim SnapPoint As TGIS_Point
        Dim XSnap, YSNap As Double

        SearchLayer = GIS.Get(Lbl_Sel_Shp_LayerName.Text)

        If IsNothing(SearchLayer) = False And IsNothing(cmbShpId.SelectedItem) = False Then
            ' When "All" is chosen, Items(1) is used as the first real shape id. If "All" is the
            ' only entry, there is nothing to snap to.
            If cmbShpId.SelectedItem.ToString = "All" Then
                If cmbShpId.Items.Count > 1 Then
                    SearchShp = SearchLayer.GetShape(cmbShpId.Items(1))
                Else
                    Return False
                End If
            Else
                SearchShp = SearchLayer.GetShape(cmbShpId.SelectedItem)
            End If

            If IsNothing(SearchShp) = False Then
                SnapPoint = New TGIS_Point
                If LayerV.LayerListe(SearchShp.Layer.Name).Objektart = Objektarten.Gebäude Or LayerV.LayerListe(SearchShp.Layer.Name).Objektart = Objektarten.Schallschirme Then
                    ' Distance2Part measures from Point to part 0 and writes the nearest point on
                    ' that part into SnapPoint. Geometrie.KoordInAbstand1 then derives XSnap/YSnap
                    ' from SnapPoint, Point and AbstandAufShape.
                    If SearchShp.Distance2Part(Point, 0, 0, SnapPoint) <= Suchradius Then
                        Geometrie.KoordInAbstand1(AbstandAufShape, SnapPoint.X, SnapPoint.Y, Point.X, Point.Y, XSnap, YSNap)
                        ' A result of exactly (0,0) is treated as "no coordinate computed" and
                        ' reported as no snap.
                        If XSnap <> 0 Or YSNap <> 0 Then
                            Point.X = XSnap
                            Point.Y = YSNap
                            RetPoint = Point
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            End If
        End If
        Return False
    End Function

    'Hier wird entweder ein neuer Punkt erzeugt oder weitere Punkte für die ausgewählte Linie hinzugefügt
    Public Sub digitizePoint(ByVal _pnt As TGIS_Point)

        ' Only works in Edit mode. Each call creates one new point feature on ALayerName, with Z
        ' set to 0.
        If GIS.Mode = TGIS_ViewerMode.Edit Then
            Dim Snapaufshape As Boolean = False
            Dim X_Snap, Y_Snap As Double
            Dim P As TGIS_Point3D
            Dim Layer As New TGIS_LayerSHP

            P.X = _pnt.X
            P.Y = _pnt.Y
            P.Z = 0
            Layer = GIS.Get(ALayerName)
            GIS.Editor.CreateShape(Layer, P, TGIS_ShapeType.Point, TGIS_DimensionType.XYZ)
            Dim _tempShp As TGIS_Shape = (GIS.Editor.CurrentShape)
            _tempShp.Lock(TGIS_Lock.Extent)
            _tempShp.Reset()
            _tempShp.AddPart()
            ' Immission points and point sources can snap to the building or screen shape selected
            ' in cmbShpId. Every other object type adds the clicked position unchanged.
            Select Case LayerV.LayerListe(ALayerName).Objektart
                Case Objektarten.Immissionspunkte, Objektarten.Punktquelle

                    If cmbShpId.Items.Count >= 1 Then
                        Try
                            If LayerV.LayerListe.ContainsKey(Lbl_Sel_Shp_LayerName.Text) = True Then
                                If LayerV.LayerListe(Lbl_Sel_Shp_LayerName.Text).Objektart = Objektarten.Gebäude Or LayerV.LayerListe(Lbl_Sel_Shp_LayerName.Text).Objektart = Objektarten.Schallschirme Then
                                    Dim _SearchShp As TGIS_Shape
                                    Dim _SearchLayer As TGIS_LayerVector
                                    Dim SnapPoint As TGIS_Point
                                    ' Snapping applies only when the click is within 20 of the
                                    ' shape's first part.
                                    Dim Dist As Double = 20 'In Metern -> Distanz zum Gebäude bis wo ein Immissionspunkt fix auf das Gebäude gezeichnet wird

                                    _SearchLayer = GIS.Get(Lbl_Sel_Shp_LayerName.Text)
                                    _SearchShp = _SearchLayer.GetShape(cmbShpId.SelectedItem)
                                    Me.Escape()
                                    SnapPoint = New TGIS_Point
                                    If _SearchShp.Distance2Part(TGIS_Utils.GisPoint2DFrom3D(P), 0, 0, SnapPoint) <= Dist Then

                                        ' The offset passed to KoordInAbstand1 is 0.1 for point
                                        ' sources and 0.5 for immission points. Snapaufshape
                                        ' records that a snap happened.
                                        Select Case LayerV.LayerListe(ALayerName).Objektart
                                            Case Objektarten.Punktquelle
                                                Geometrie.KoordInAbstand1(0.1, SnapPoint.X, SnapPoint.Y, P.X, P.Y, X_Snap, Y_Snap)
                                            Case Objektarten.Immissionspunkte
                                                Geometrie.KoordInAbstand1(0.5, SnapPoint.X, SnapPoint.Y, P.X, P.Y, X_Snap, Y_Snap)
                                        End Select

                                        If X_Snap <> 0 Or Y_Snap <> 0 Then
                                            P.X = X_Snap
                                            P.Y = Y_Snap
                                            Snapaufshape = True
                                        End If
                                    End If
                                End If

                            End If
                            ' XYM shapes take the 2D form of P, and other dimensions take the full
                            ' 3D point.
                            If _tempShp.Dimension = TGIS_DimensionType.XYM Then
                                _tempShp.AddPoint(TGIS_Utils.GisPoint2DFrom3D(P))
                            Else
                                _tempShp.AddPoint3D(P)
                            End If
                        Catch ex As Exception
                            ' If anything in the snapping block throws, for example because no
                            ' matching layer or shape exists, P is still added so the click is not
                            ' lost.
                            _tempShp.AddPoint3D(P)
                        End Try

                    Else
                        _tempShp.AddPoint3D(P)
                    End If
                Case Else
                    _tempShp.AddPoint3D(P)
            End Select

            _tempShp.Unlock()
            GIS.Editor.ShowTracking = False
            ' The editor's shape is added to the layer. The returned copy becomes the only
            ' selected shape in that layer and receives a UID before the attribute defaults below
            ' are written to it.
            Dim NewShape As TGIS_Shape = Layer.AddShape(_tempShp)
            NewShape.Layer.DeselectAll()
            NewShape.IsSelected = True
            AddUID(NewShape)
            ' Point sources get a default depending on where they were placed. A snapped source
            ' gets KO_W = 3.0, and a failure to write that field is ignored. An unsnapped source
            ' is tested against all building layers.
            If LayerV.LayerListe(ALayerName).Objektart = Objektarten.Punktquelle Then
                If Snapaufshape = True Then 'Wenn der Snapauf shape = true ist so handelt es sich um einen gekennzeichneten Schallschirm
                    Dim Param As String
                    Param = LayerV.LayerListe(ALayerName).GetFeldName("KO_W")
                    If Param <> "" Then
                        Try
                            NewShape.SetField(Param, 3.0F)
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    Dim IstNeuerSchallschirm As Boolean
                    'Hier abprüfen ob es sich um einen gekennzeichneten Schallschirm handelt
                    Dim SchirmListe As List(Of String) = LayerV.GetListofLayer(Objektarten.Gebäude, True)
                    IstNeuerSchallschirm = False
                    ' Loops over building layers for shapes in a WITHIN relation with the new
                    ' point. On the first hit, SOURCE_TYP = 2 is written if the layer maps that
                    ' field, and both loops stop. If the field is not mapped, the search goes on.
                    For Each lay As String In SchirmListe
                        Dim Schirmlayer As TGIS_LayerVector = GIS.Get(lay)
                        If IsNothing(Schirmlayer) = False Then
                            For Each Shp As TGIS_Shape In Schirmlayer.Loop(Schirmlayer.Extent, "", NewShape, TGIS_Utils.GIS_RELATE_WITHIN(), True)
                                Dim Param As String
                                Param = LayerV.LayerListe(ALayerName).GetFeldName("SOURCE_TYP")
                                If Param <> "" Then
                                    NewShape.SetField(Param, 2)
                                    IstNeuerSchallschirm = True
                                End If
                                If IstNeuerSchallschirm = True Then Exit For
                            Next
                        End If
                        If IstNeuerSchallschirm = True Then Exit For
                    Next
                End If

            End If
            ' Registers the new shape for undo and releases the point tool button.
            AddUndo(Layer, NewShape)
            BtnPoint.Checked = False
        End If
    End Sub

    'Dies ist die Digitalisierfunktion für Linie/Geometrie
    Public Sub digitizeLine(ByVal Status As DigStatus, ByVal pnt As TGIS_Point, Optional ByVal _RechterWinkel As Boolean = False)
        'Hier wird unterschieden ob es sich um eine digitalisierFunktion oder um ein editieren geht
        If GIS.Mode = TGIS_ViewerMode.Edit Then
            ' Only works in Edit mode. Each DigStatus value advances one line drawing on
            ' ALayerName.
            Select Case Status
                ' Start clears LineLastL and PointList and creates an arc on ALayerName from the
                ' click. For vertical area sources, the first vertex is snapped with a 0.1 offset
                ' within 10. The start point is not put into PointList.
                Case DigStatus.Start
                    LineLastL = 0
                    Dim tempShpLayer As New TGIS_LayerSHP

                    Dim Obj As Objektarten
                    Obj = LayerV.LayerListe(ALayerName).Objektart
                    DigAktiv = True
                    PointList = New List(Of TGIS_Point)
                    tempShpLayer = GIS.Get(ALayerName)
                    If Obj = Objektarten.SenkrechteFlächenquelle Then
                        Dim P3 As New TGIS_Point
                        'Hier unterscheiden: Bei Schallschirm auf kante banden Snappen
                        If GetSnapPoint(pnt, 0.1, P3, 10) Then
                            GIS.Editor.CreateShape(tempShpLayer, P3, TGIS_ShapeType.Arc)
                        Else
                            GIS.Editor.CreateShape(tempShpLayer, pnt, TGIS_ShapeType.Arc)
                        End If
                    Else
                        GIS.Editor.CreateShape(tempShpLayer, pnt, TGIS_ShapeType.Arc)
                    End If

                    Dim _tempShp As TGIS_Shape = (GIS.Editor.CurrentShape)
                    _tempShp.Lock(TGIS_Lock.Extent)
                    _tempShp.AddPart()
                    GIS.Editor.ShowTracking = True
                    ' The editor's own snap layer is cleared, so the only snapping here comes from
                    ' GetSnapPoint.
                    GIS.Editor.SnapLayer = Nothing

                Case DigStatus.MouseMove

                    Dim AktPoint As New TGIS_Point
                    Dim Winkel As Double = 0
                    AktPoint = pnt
                    Dim _tempShp As TGIS_Shape = (GIS.Editor.CurrentShape)
                    ' Me.Winkel returns the cursor angle in radians, which is converted to degrees
                    ' with one decimal, so 0.7854 becomes 45.0. The sign of this angle chooses the
                    ' turn direction in right-angle mode.
                    Winkel = (Math.Round((Me.Winkel(AktPoint) * 180 / Math.PI), 1))
                    _tempShp.Lock(TGIS_Lock.Extent)
                    ' The preview is rebuilt on every move from the fixed vertices in PointList
                    ' plus one trailing cursor vertex. Ctrl-free mouse moves therefore never
                    ' accumulate points.
                    _tempShp.Reset()
                    _tempShp.AddPart()
                    For Each P1 In PointList
                        _tempShp.AddPoint(P1)
                    Next
                    ' Right-angle mode adds a vertex at a bearing of plus or minus pi/2. Its
                    ' length equals the distance from the last fixed vertex to the cursor, so last
                    ' vertex (0,0) and cursor (3,4) give length 5. PointList must already hold at
                    ' least one vertex here.
                    If _RechterWinkel = True Then
                        If Winkel < 0 Then
                            _tempShp.AddPointBearing(-1 / 2 * Math.PI, TGIS_Utils.GisLineLength(PointList(PointList.Count - 1), AktPoint), False)
                        Else
                            _tempShp.AddPointBearing(1 / 2 * Math.PI, TGIS_Utils.GisLineLength(PointList(PointList.Count - 1), AktPoint), False)
                        End If

                    Else
                        ' Without right-angle mode, the cursor vertex is snapped when GetSnapPoint
                        ' succeeds, using a 0.1 offset within 10. Otherwise the raw cursor is
                        ' used.
                        If GetSnapPoint(pnt, 0.1, AktPoint, 10) = True Then 'Hier wird der SnappedPoint nur berechnet, wenn Snapauf geometry Or senkrflächenquelle
                            _tempShp.AddPoint(AktPoint)
                        Else
                            _tempShp.AddPoint(pnt)
                        End If

                    End If
                    _tempShp.Unlock()

                    ' The status bar shows the total length, then in parentheses the length since
                    ' the last fixed vertex, then the angle. With a total of 12.34 and LineLastL
                    ' of 10, it reads "L: 12.34(2.34)  / W: …".
                    Dim tempL As Double = Math.Round(_tempShp.Length, 2)
                    StatusLabel2.Text = "L: " & tempL & "(" & Math.Round((tempL - LineLastL), 2) & ")  / W: " & Math.Round(Winkel, 1)

                    GIS.InvalidateExtent(_tempShp.Extent, True)

                Case DigStatus.Punkte_hinzufügen
                    ' AddP set to True blocks the add. Vertical area sources and VGrid lines are
                    ' limited to two fixed vertices, so a third is refused with a notice.
                    Dim AddP As Boolean = False
                    If LayerV.LayerListe.ContainsKey(ALayerName) = True Then
                        If LayerV.LayerListe(ALayerName).Objektart = Objektarten.SenkrechteFlächenquelle Or LayerV.LayerListe(ALayerName).Objektart = Objektarten.VGrid Then
                            If PointList.Count = 2 Then
                                AddP = True
                                Notify("Only 2 Points allowed!")
                            End If
                        End If
                    End If

                    If AddP = False Then
                        If LayerV.LayerListe(ALayerName).Objektart = Objektarten.SenkrechteFlächenquelle Then
                            Dim P3 As New TGIS_Point
                            ' The cursor vertex left by the last MouseMove, which is the shape's
                            ' last point, becomes fixed in PointList and is appended to the shape.
                            ' For vertical area sources it is snapped again first.
                            If GetSnapPoint(CType(GIS.Editor.CurrentShape, TGIS_Shape).GetLastPoint, 0.1, P3, 10) Then
                                PointList.Add(P3)
                                CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(PointList(PointList.Count - 1))
                            Else
                                PointList.Add(CType(GIS.Editor.CurrentShape, TGIS_Shape).GetLastPoint)
                                CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(PointList(PointList.Count - 1))
                            End If
                        Else
                            PointList.Add(CType(GIS.Editor.CurrentShape, TGIS_Shape).GetLastPoint)
                            CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPoint(PointList(PointList.Count - 1))
                        End If
                    End If
                    ' LineLastL becomes the current length, so the bracketed segment length in the
                    ' status bar restarts from this vertex.
                    LineLastL = CType(GIS.Editor.CurrentShape, TGIS_Shape).Length

                ' Ende clears the drawing flags and calls Add_Digi_Points. It then commits the
                ' editor shape to ALayerName as an arc, selects it alone, and gives it a UID.
                Case DigStatus.Ende

                    DigLine = False
                    DigAktiv = False
                    Add_Digi_Points()

                    Dim tempShpLayer As New TGIS_LayerSHP
                    Dim _Topogie As New TGIS_Topology
                    Dim _Shape As TGIS_Shape
                    _Topogie.Tolerance = 0.05
                    tempShpLayer = GIS.Get(ALayerName)

                    _Shape = CType(tempShpLayer.AddShape(CType(GIS.Editor.CurrentShape, TGIS_Shape).AsArc), TGIS_Shape)
                    _Shape.Layer.DeselectAll()
                    _Shape.IsSelected = True
                    ' Multi-part results are still committed. The user is only warned that the
                    ' calculation does not support them.
                    If _Shape.GetNumParts > 1 Then
                        If Sprache = Sprachen.english Then
                            MsgBox("MultiPart Poylgons are not allowed in the calculation!", MsgBoxStyle.Critical)
                        Else
                            MsgBox("Achtung: MultiPart Polygone werden in der Berechnung nicht unterstützt!", MsgBoxStyle.Critical)
                        End If
                    End If
                    AddUID(_Shape)
                    ' Object-type defaults: vertical area sources get KO_W = 3.0 and rail lines
                    ' get BONUS = 5.0. A missing field mapping or a failed write is reported in a
                    ' message box, but the shape is kept.
                    Select Case LayerV.LayerListe(ALayerName).Objektart
                        Case Objektarten.SenkrechteFlächenquelle
                            Dim Param As String
                            Param = LayerV.LayerListe(ALayerName).GetFeldName("KO_W")
                            If Param <> "" Then
                                Try
                                    _Shape.SetField(Param, 3.0F)
                                Catch ex As Exception
                                    MsgBox("Could not Set Parameter KO_W = 3!", MsgBoxStyle.Critical)
                                End Try
                            Else
                                MsgBox("Could not Set Parameter KO_W = 3!", MsgBoxStyle.Critical)
                            End If
                        Case Objektarten.Schiene
                            Dim Param As String
                            Param = LayerV.LayerListe(ALayerName).GetFeldName("BONUS")
                            If Param <> "" Then
                                Try
                                    _Shape.SetField(Param, 5.0F)
                                Catch ex As Exception
                                    MsgBox("Could not Set Parameter Bonus = 5!", MsgBoxStyle.Critical)
                                End Try
                            Else
                                MsgBox("Could not Set Parameter BONUS = 5!", MsgBoxStyle.Critical)
                            End If
                    End Select
                    ' Registers the committed shape for undo and releases the line tool button.
                    AddUndo(tempShpLayer, _Shape)
                    BtnLine.Checked = False
            End Select
        End If
    End Sub


End Class
