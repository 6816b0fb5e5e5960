' Handles interactive digitizing on the map form and imports a spectrum table. Polygons, circles
' and split lines are built step by step from mouse events, each arriving as a DigStatus value.
' Each digitize method keeps its committed vertices in the shared PointList and rebuilds the
' editor's current shape from that list as the cursor moves. On the final status it copies the
' shape into the ALayerName layer or passes it on, registers it with AddUID and AddUndo, and
' discards the editor shape. Start must come first, because it creates the editor shape and the
' PointList that later cases read. Import_Spek_dB turns each DBF row into a Spektrum added to
' Spek_dB.
Imports Rechenkern
Imports TatukGIS.NDK
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry
Imports Eval3
Imports System.Net
Imports System.Threading

Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports iTextSharp.text.html



Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"


    ''' <summary>
    ''' Holds the area brush pattern of the target layer, captured when polygon digitizing starts,
    ''' while the shape being drawn is given a solid fill.
    ''' </summary>
    Private LayerAreaPattern As TGIS_BrushStyle

#End Region

#Region "Mouse  && Punkt_Auswahl / Cicle /Line"

    ''' <summary>
    ''' Polygon digitalisieren
    ''' </summary>
    ''' <param name="Status"></param>
    ''' <param name="pnt"></param>
    ''' <param name="_RechterWinkel"></param>
    Public Sub digitizePolygon(ByVal Status As DigStatus, ByVal pnt As TGIS_Point, Optional _RechterWinkel As Boolean = False)
        ' Every status is ignored outside Edit mode, so DigAktiv and PointList keep whatever state
        ' they had.
        If GIS.Mode = TatukGIS.NDK.TGIS_ViewerMode.Edit Then

            Dim Area As Double
            Select Case Status

                ' Start clears PointList, switches snapping off (no snap layer, zero margin) and
                ' opens a one-part polygon on the ALayerName layer at pnt.
                Case DigStatus.Start

                    Dim Layer As New TGIS_LayerVector

                    DigAktiv = True
                    PointList = New List(Of TGIS_Point)

                    GIS.Editor.SnapLayer = Nothing
                    GIS.Editor.SnapMargin = 0

                    Layer = GIS.Get(ALayerName)
                    LayerAreaPattern = DirectCast(Layer.Params.Area, TGIS_ParamsFeature).Pattern
                    ' With IgnoreShapeParams False the solid pattern set on the current shape
                    ' below is drawn instead of the layer pattern; Ende sets it back to True.
                    Layer.IgnoreShapeParams = False

                    GIS.Editor.CreateShape(Layer, pnt, TGIS_ShapeType.Polygon)
                    GIS.Editor.CurrentShape.AddPart()

                    CType(GIS.Editor.CurrentShape, TGIS_Shape).Params.Area.Pattern = TGIS_BrushStyle.Solid
                    GIS.Editor.ShowTracking = True

                ' MouseMove rebuilds a preview from the committed points plus the cursor; it reads
                ' the last PointList entry, so at least one point must already have been added
                ' through Punkte_hinzufügen.
                Case DigStatus.MouseMove
                    Dim L As Double
                    Dim pnt2 As New TGIS_Point

                    pnt2 = pnt


                    Dim Winkel1 As Double = 0.0
                    ' Winkel returns radians, converted here to degrees rounded to one decimal,
                    ' e.g. 0.5236 rad gives 30.0.
                    Winkel1 = Math.Round(Winkel(pnt2) * 180 / Math.PI, 1)

                    ' In fast mode the preview is skipped and only length and angle are shown; the
                    ' rebuild then happens on each click in Punkte_hinzufügen.
                    If My.Settings.Options_MAP_Fast_Digitizing = False Then

                        Dim s As TGIS_Shape


                        s = GIS.Editor.CurrentShape 'Alten Shapereset damit nur 1 Shape Digitalisiert wird
                        ' Locking the extent while Reset and AddPoint run defers extent updates
                        ' until Unlock, so the shape is rebuilt completely before its extent is
                        ' invalidated.
                        s.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                        s.Reset()
                        s.AddPart()
                        For Each pnt3 As TGIS_Point In PointList
                            s.AddPoint(pnt3)
                        Next

                        ' Right-angle mode adds a point by bearing instead of the cursor: ±π/2
                        ' with the distance from the last committed point to the cursor, the sign
                        ' following Winkel1, e.g. Winkel1 = -12.3 gives bearing -π/2.
                        If _RechterWinkel = True Then
                            If Winkel1 < 0 Then
                                s.AddPointBearing(-0.5 * Math.PI, TGIS_Utils.GisLineLength(PointList(PointList.Count - 1), pnt2), False)
                            Else
                                s.AddPointBearing(0.5 * Math.PI, TGIS_Utils.GisLineLength(PointList(PointList.Count - 1), pnt2), False)
                            End If
                        Else
                            s.AddPoint(pnt2)
                        End If


                        s.Unlock()

                        GIS.InvalidateExtent(s.Extent, True)

                        ' L is the distance from the last committed vertex to the cursor; Area is
                        ' that of the preview shape, so it already includes the cursor point.
                        L = Math.Round(TGIS_Utils.GisLineLength(PointList(PointList.Count - 1), pnt2), 2)
                        Area = Math.Round(GIS.Editor.CurrentShape.Area, 2)

                        StatusLabel2.Text = "L: " & L & "  A: " & Area & " W: " & Math.Round(Winkel1, 1) & "°"

                    Else

                        L = Math.Round(TGIS_Utils.GisLineLength(PointList(PointList.Count - 1), pnt2), 2)
                        StatusLabel2.Text = "L: " & L & " W: " & Math.Round(Winkel1, 1) & "°"
                    End If


                ' In fast mode a click first rebuilds the shape as MouseMove would; any exception
                ' is swallowed, and with an empty PointList the Count check skips the rebuild.
                Case DigStatus.Punkte_hinzufügen

                    If My.Settings.Options_MAP_Fast_Digitizing = True Then
                        Try

                            Dim L As Double
                            Dim pnt2 As New TGIS_Point

                            pnt2 = pnt


                            Dim Winkel1 As Double = 0.0
                            Winkel1 = Math.Round(Winkel(pnt2) * 180 / Math.PI, 1)
                            If PointList.Count > 0 Then
                                Dim s As TGIS_Shape

                                s = GIS.Editor.CurrentShape 'Alten Shapereset damit nur 1 Shape Digitalisiert wird
                                s.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                                s.Reset()
                                s.AddPart()
                                For Each pnt3 As TGIS_Point In PointList
                                    s.AddPoint(pnt3)
                                Next
                                If _RechterWinkel = True Then
                                    If Winkel1 < 0 Then
                                        s.AddPointBearing(-0.5 * Math.PI, TGIS_Utils.GisLineLength(PointList(PointList.Count - 1), pnt2), False)
                                    Else
                                        s.AddPointBearing(0.5 * Math.PI, TGIS_Utils.GisLineLength(PointList(PointList.Count - 1), pnt2), False)
                                    End If
                                Else
                                    s.AddPoint(pnt2)
                                End If
                                s.Unlock()

                                GIS.InvalidateExtent(s.Extent, True)

                                L = Math.Round(TGIS_Utils.GisLineLength(PointList(PointList.Count - 1), pnt2), 2)
                                Area = Math.Round(GIS.Editor.CurrentShape.Area, 2)

                                StatusLabel2.Text = "L: " & L & "  A: " & Area & " W: " & Math.Round(Winkel1, 1) & "°"
                            End If

                        Catch ex As Exception

                        End Try

                    End If

                    ' The committed vertex is read back from the editor shape rather than taken
                    ' from pnt: the only point when the shape has one, otherwise the point at
                    ' index GetNumPoints - 2 of part 0.
                    If GIS.Editor.CurrentShape.GetNumPoints = 1 Then

                        PointList.Add(GIS.Editor.CurrentShape.GetLastPoint)
                    Else

                        PointList.Add(GIS.Editor.CurrentShape.GetPoint(0, GIS.Editor.CurrentShape.GetNumPoints - 2))
                    End If
                    GIS.Editor.CurrentShape.AddPoint(PointList.Item(PointList.Count - 1))
                    ' LineLastL records the shape length after the new vertex is appended.
                    LineLastL = GIS.Editor.CurrentShape.Length
                ' Ende stores the polygon in the target layer, or, when the target is "Selection",
                ' uses it as a selection area instead.
                Case DigStatus.Ende
                    DigPolygon = False
                    DigAktiv = False

                    Add_Digi_Points()


                    Dim Layer1 As New TGIS_LayerVector
                    Layer1 = GIS.Get(ALayerName)
                    ' Restores layer-wide styling for the stored shape now that the solid preview
                    ' fill is no longer needed.
                    Layer1.IgnoreShapeParams = True
                    If ALayerName <> "Selection" Then

                        ' Only a polygon with positive area is stored; a degenerate one just
                        ' refreshes the view, returns to Selection mode and re-enables the legend.
                        If GIS.Editor.CurrentShape.Area > 0 Then

                            Dim _Topologie As New TGIS_Topology

                            ' FixShape with a tolerance of 0.05 map units may repair the geometry
                            ' into several parts, which the GetNumParts check below reports to the
                            ' user.
                            _Topologie.Tolerance = 0.05

                            Dim S0 As TGIS_Shape
                            ' AddShape returns the layer's own shape; that shape, not the editor
                            ' shape, is fixed, selected and registered with UID and undo.
                            S0 = Layer1.AddShape(GIS.Editor.CurrentShape)
                            S0 = _Topologie.FixShape(S0)

                            S0.Layer.DeselectAll()

                            S0.IsSelected = True

                            ' The per-shape pattern is set to the layer pattern so the stored
                            ' polygon does not keep the solid preview fill.
                            S0.Params.Area.Pattern = Layer1.Params.Area.Pattern

                            AddUID(S0)
                            AddUndo(Layer1, S0)
                            If S0.GetNumParts > 1 Then

                                If Sprache = Sprachen.english Then

                                    MsgBox("MultiPart Poylgons are not allowed in the calculation!", MsgBoxStyle.Critical)

                                Else
                                    MsgBox("Achtung: MultiPart Polygone werden in der Berechnung nicht unterstützt!", MsgBoxStyle.Critical)

                                End If

                            End If

                        Else
                            GIS.Update()
                            GIS.Mode = TGIS_ViewerMode.Selection
                            GIS_Legend.Enabled = True
                        End If
                    Else
                        ' For the Selection layer the active legend layer becomes ALayerName and a
                        ' copy of the polygon drives AuswahlAusPolygon; without an active legend
                        ' layer nothing happens here.
                        If IsNothing(GIS_Legend.GIS_Layer) = False Then
                            ALayerName = GIS_Legend.GIS_Layer.Name
                            AuswahlAusPolygon(GIS.Editor.CurrentShape.CreateCopy)
                            GIS.Editor.CurrentShape.Delete()
                            GIS.Mode = TGIS_ViewerMode.Selection
                            GIS.Update()
                            DeselectLayerName = ALayerName

                        End If
                    End If

                    ' The editor shape is discarded in every branch and the polygon toolbar button
                    ' is unchecked.
                    GIS.Editor.DeleteShape()
                    BtnPolygon.Checked = False
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Start stores the centre as PointList(0), MouseMove previews the circle through the cursor
    ''' and MouseUP commits it; the default Radius of -1 means the radius comes from the cursor
    ''' distance.
    ''' </summary>
    Public Sub digitizeCircle(ByVal Status As DigStatus, ByVal pnt As TGIS_Point, Optional ByVal Radius As Double = -1)

        If GIS.Mode = TatukGIS.NDK.TGIS_ViewerMode.Edit Then

            Select Case Status


                Case DigStatus.Start

                    Dim Layer As New TGIS_LayerSHP

                    DigAktiv = True
                    PointList = New List(Of TGIS_Point)
                    PointList.Add(pnt)
                    Layer = GIS.Get(ALayerName)

                    GIS.Editor.CreateShape(Layer, pnt, TGIS_ShapeType.Polygon)
                    GIS.Editor.CurrentShape.AddPart()
                Case DigStatus.MouseMove
                    Dim _pnt As New TGIS_Point
                    Dim Kreis_end As New TGIS_Point3D
                    Dim NoP As Integer
                    Dim u As New TGIS_Utils
                    _pnt = pnt

                    ' The centre is passed to StrokeArc as a 3D point with Z and M set to zero.
                    Kreis_end = TGIS_Utils.GisPoint3D(PointList(0).X, PointList(0).Y, 0, 0)

                    Dim Rad As Double

                    Rad = TGIS_Utils.GisLineLength(PointList(0), _pnt)

                    ' Small circles get fewer vertices: a radius below 20 map units gives 18
                    ' points (20° steps), otherwise 36 (10° steps); e.g. radius 15 yields 18
                    ' vertices.
                    If Rad < 20 Then
                        NoP = 18

                    Else
                        NoP = 36

                    End If
                    GIS.Editor.CurrentShape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)

                    GIS.Editor.CurrentShape.Reset()
                    GIS.Editor.CurrentShape.AddPart()
                    ' Full circle: start angle 0, sweep 2π, rotation 0, with equal radii on both
                    ' axes.
                    GIS.Editor.CurrentShape.StrokeArc(Kreis_end, Rad, Rad, 0, 2 * Math.PI, 0, NoP)
                    GIS.Editor.CurrentShape.Unlock()

                    GIS.Editor.ShowTracking = True

                    ' The whole visible extent is invalidated because the circle may have shrunk
                    ' or grown past its previous extent.
                    GIS.InvalidateExtent(GIS.VisibleExtent, True)
                    StatusLabel2.Text = "R: " & Math.Round(Rad, 2) & "  A: " & Math.Round(GIS.Editor.CurrentShape.Area, 2)

                Case DigStatus.MouseUP

                    Dim _pnt As New TGIS_Point

                    Dim S0 As TGIS_Shape
                    Dim Kreis_end As New TGIS_Point3D
                    Dim NoP As Integer
                    Dim u As New TGIS_Utils

                    DigCircle = False
                    DigAktiv = False

                    Kreis_end = TGIS_Utils.GisPoint3D(PointList(0).X, PointList(0).Y, 0, 0)

                    Dim Rad As Double

                    ' Any Radius above -1, including 0, is used as given and the cursor position
                    ' is ignored.
                    If Radius > -1 Then
                        Rad = Radius
                    Else
                        _pnt = pnt 'pnt das aktuelle EndPoint ist

                        Rad = TGIS_Utils.GisLineLength(PointList(0), _pnt)
                    End If

                    If Rad < 20 Then
                        NoP = 18

                    Else
                        NoP = 36

                    End If
                    GIS.Editor.CurrentShape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                    GIS.Editor.CurrentShape.Reset()
                    GIS.Editor.CurrentShape.AddPart()
                    GIS.Editor.CurrentShape.StrokeArc(Kreis_end, Rad, Rad, 0, 2 * Math.PI, 0, NoP)
                    GIS.Editor.CurrentShape.Unlock()
                    GIS.Editor.ShowTracking = False


                    Dim Layer1 As New TGIS_LayerSHP

                    Layer1 = GIS.Get(ALayerName)


                    ' The circle is stored as built, without the area check or topology fix
                    ' applied to polygons.
                    S0 = Layer1.AddShape(GIS.Editor.CurrentShape)

                    S0.Layer.DeselectAll()
                    S0.IsSelected = True

                    AddUID(S0)
                    AddUndo(Layer1, S0)
                    BtnCircle.Checked = False
                    StatusLabel2.Text = "R: " & Math.Round(Rad, 2) & "  A: " & Math.Round(GIS.Editor.CurrentShape.Area, 2)
                    ' Clears and hides the text boxes for centre and radius input, putting the
                    ' "Radius" placeholder back.
                    TSTBx_CircleX.Text = ""
                    TSTBx_CircleX.Visible = False
                    TSTBx_CircleY.Text = ""
                    TSTBx_CircleY.Visible = False
                    TSTBx_Circle_Rad.Text = "Radius"
                    TSTBx_Circle_Rad.Visible = False 'Textbox ausblenden
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Layer mit Linie schneiden
    ''' </summary>
    ''' <param name="Status"></param>
    ''' <param name="pnt"></param>
    ''' <param name="_RechterWinkel"></param>
    ''' <remarks>Nicht implementiert / fast_Digitizeing</remarks>
    Public Sub digitizeSplitLine(ByVal Status As DigStatus, ByVal pnt As TGIS_Point, Optional _RechterWinkel As Boolean = False)
        ' Only X and Y are copied from pnt; the shape is created with XY dimension.
        Dim _pnt3d As New TGIS_Point3D

        ' Unlike the polygon and circle methods, no Edit-mode check guards these steps.
        Select Case Status
            Case DigStatus.Start
                Dim Lay As New TGIS_LayerVector
                ' The split line is drawn as an arc on the "Selection" layer, with ZOrder 0 and
                ' the field Name set to "SplitLine".
                Lay = GIS.Get("Selection")
                Lay.ZOrder = 0
                DigAktiv = True
                PointList = New List(Of TGIS_Point)
                _pnt3d.X = pnt.X
                _pnt3d.Y = pnt.Y
                GIS.Editor.CreateShape(Lay, _pnt3d, TGIS_ShapeType.Arc, TGIS_DimensionType.XY)
                GIS.Editor.CurrentShape.AddPart()
                GIS.Editor.CurrentShape.SetField("Name", "SplitLine")
                GIS.Editor.ShowTracking = True
            ' The preview uses PointList plus the cursor and works with an empty list, since no
            ' previous point is read.
            Case DigStatus.MouseMove
                GIS.Editor.CurrentShape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                GIS.Editor.CurrentShape.Reset()
                GIS.Editor.CurrentShape.AddPart()
                For Each pnt2 As TGIS_Point In PointList
                    GIS.Editor.CurrentShape.AddPoint(pnt2)
                Next
                GIS.Editor.CurrentShape.AddPoint(pnt)
                GIS.Editor.CurrentShape.Unlock()

                GIS.InvalidateExtent(GIS.VisibleExtent, True)

            ' Each click is kept in PointList and appended to the shape directly.
            Case DigStatus.Punkte_hinzufügen
                PointList.Add(pnt)
                GIS.Editor.CurrentShape.AddPoint(pnt)

            ' Ende rebuilds the line from the clicked points only, dropping the cursor preview
            ' point, before SplitLayerWithLine runs; the line is then deleted.
            Case DigStatus.Ende
                DigSplitLine = False
                DigAktiv = False
                GIS.Editor.CurrentShape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                GIS.Editor.CurrentShape.Reset()
                GIS.Editor.CurrentShape.AddPart()
                For Each pnt2 As TGIS_Point In PointList
                    GIS.Editor.CurrentShape.AddPoint(pnt2)
                Next
                GIS.Editor.CurrentShape.Unlock()
                GIS.Editor.ShowTracking = False
                Funktionen.SplitLayerWithLine()
                GIS.Mode = TGIS_ViewerMode.Selection
                GIS.Editor.DeleteShape()
                ToolStripButton26.Checked = False

        End Select

    End Sub
#End Region

#Region "Import Spektrum"

    ''' <summary>
    ''' Reads the DBF file at Pfad and adds one Spektrum per row to Spek_dB; columns are matched by
    ''' name, so their order does not matter and unknown columns are skipped.
    ''' </summary>
    Public Sub Import_Spek_dB(ByVal Pfad As String)

        Dim TempTabelle As New DataTable
        TempTabelle = ParseDBF.ReadDBF(Pfad)

        Dim temp As SpekternClass.Spektrum

        For i As Integer = 0 To TempTabelle.Rows.Count - 1
            ' A new object per row keeps the added spectra independent; bands without a matching
            ' column keep their default values.
            temp = New SpekternClass.Spektrum

            For j As Integer = 0 To TempTabelle.Columns.Count - 1
                Select Case TempTabelle.Columns(j).ColumnName

                    Case "NAME"

                        temp.Kommentar = TempTabelle.Rows(i).Item(j).ToString

                    Case "ID"
                        temp.UID = TempTabelle.Rows(i).Item(j).ToString

                    ' Frequency limits, weighting and spectrum type columns are read past without
                    ' being stored.
                    Case "LOWERFREQ"

                    Case "UPPERFREQ"

                    Case "L_WEIGHT"

                    Case "SPEC_TYPE"

                    Case "VALUE_18" '63Hz
                        ' CDbl parses the cell text with the current culture; an empty or
                        ' non-numeric cell throws and stops the import, leaving rows already added
                        ' in Spek_dB.
                        temp.S63 = CDbl(TempTabelle.Rows(i).Item(j).ToString)

                    Case "VALUE_21" '125Hz
                        temp.S125 = CDbl(TempTabelle.Rows(i).Item(j).ToString)

                    Case "VALUE_24" '250Hz
                        temp.S250 = CDbl(TempTabelle.Rows(i).Item(j).ToString)

                    Case "VALUE_27" '500Hz
                        temp.S500 = CDbl(TempTabelle.Rows(i).Item(j).ToString)

                    Case "VALUE_30" '1000Hz
                        temp.S1000 = CDbl(TempTabelle.Rows(i).Item(j).ToString)

                    Case "VALUE_33" '2000Hz
                        temp.S2000 = CDbl(TempTabelle.Rows(i).Item(j).ToString)

                    Case "VALUE_36" '4000Hz
                        temp.S4000 = CDbl(TempTabelle.Rows(i).Item(j).ToString)

                    Case "VALUE_39" '8000Hz
                        temp.S8000 = CDbl(TempTabelle.Rows(i).Item(j).ToString)

                End Select

            Next
            ' The spectrum is added only after all columns of its row have been processed.
            Spek_dB.AddSpektrum(temp)
        Next
    End Sub

#End Region
End Class
