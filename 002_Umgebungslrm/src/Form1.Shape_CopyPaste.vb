' Lets the user edit one selected shape with an undo snapshot, copy shapes into a shared buffer,
' and paste them back in several ways. Shape_Copy fills the form-level CopyShapes list with
' detached copies from the layer named in Lbl_Sel_Shp_LayerName, and enables the three paste menu
' items only when something was copied. Shape_Paste writes the buffer into the active layer
' ALayerName. It re-adds shapes unchanged when they came from that same layer, and otherwise
' converts their geometry to the target shape type, copying mapped fields and Z values. The
' polygon paste joins line pieces whose endpoints coincide into point chains and creates one new
' shape per chain.
Option Strict Off
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Resources

Imports System.Math


Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Checksums
Imports ICSharpCode.SharpZipLib.Core
Imports System.Data.OleDb

Imports BTReaderInterface
Imports System.Linq

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The current layer name must be handed to the dialog before it is shown modally.
    ''' </summary>
    Private Sub CalculationsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalculationsToolStripMenuItem.Click
        My.Forms.Layer_Calculations.Init_Layer_Calculations(ALayerName)
        My.Forms.Layer_Calculations.ShowDialog()
    End Sub

    ''' <summary>
    ''' Puts the single shape picked in cmbShpId, on the layer named by the label, into interactive
    ''' vertex editing, after saving an undo snapshot of it.
    ''' </summary>
    Private Sub ToolStripButton19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton19.Click
        Dim MyUseZ As String


        If IsNothing(cmbShpId.SelectedItem) Then
            Exit Sub
        End If

        ' The editor works on one shape at a time, so the "All" entry is rejected.
        If cmbShpId.SelectedItem.ToString = "All" Then
            MsgBox("Please select only one object!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        If TypeOf GIS.Get(Lbl_Sel_Shp_LayerName.Text) Is TGIS_LayerVector Then
            Dim MyLayer As TGIS_LayerVector = GIS.Get(Lbl_Sel_Shp_LayerName.Text)
            Dim myShape As TGIS_Shape = MyLayer.GetShape(cmbShpId.SelectedItem)
            If IsNothing(myShape) Then
                Exit Sub
            End If

            ' Decides whether the editor shows 3D vertex handles. On a layer with Z, a USE_POINT_Z
            ' value of "1" or empty turns them on and any other value turns them off. Layers
            ' without Z always get 2D handles. The physical field name is resolved through LayerV.
            Select Case MyLayer.SupportedDimensions
                Case TGIS_DimensionType.XYZ, TGIS_DimensionType.XYZM

                    MyUseZ = myShape.GetField(LayerV.LayerListe(myShape.Layer.Name).GetFeldName("USE_POINT_Z"))
                    Select Case MyUseZ
                        Case "1", ""

                            GIS.Editor.ShowPoints3D = True

                        Case Else
                            GIS.Editor.ShowPoints3D = False

                    End Select

                Case Else

                    GIS.Editor.ShowPoints3D = False

            End Select

            ' Shows the undo, redo and OK buttons that belong to the edit session started below.
            BtnEditUndo.Visible = True
            BtnEditRedo.Visible = True
            BtnEditUndoAll.Visible = True
            BtnEditOK.Visible = True
            btnEditShp.Checked = True

            ' The snapshot must be taken before EditShape. It keeps a detached copy with fields,
            ' the uid and the WKT of the untouched geometry, so RestoreGeometry can put the shape
            ' back.
            Dim MyUndoItem As New UndoItem
            MyUndoItem.UndoArt = enmUndoArt.RestoreGeometry
            Dim MyHlpShape As TGIS_Shape = myShape.CreateCopy
            MyHlpShape.CopyFields(myShape)
            MyUndoItem.shpUID = myShape.Uid
            MyUndoItem.Shape = MyHlpShape
            MyUndoItem.ShapeWTK = myShape.ExportToWKT

            ' A shape in a sublayer is recorded under its parent layer's name, so the restore can
            ' look up the top-level layer.
            If Not IsNothing(myShape.Layer.ParentLayer) Then
                MyUndoItem.LayerName = myShape.Layer.ParentLayer.Name
            Else
                MyUndoItem.LayerName = myShape.Layer.Name
            End If


            Undo.AddUndo = MyUndoItem

            GIS.Editor.EditShape(myShape, 0)


            ' Auto editor mode, a minimum move of 1 and the viewer's Edit mode route mouse drags
            ' on the map to the editor.
            GIS.Editor.EditorMode = TGIS_EditorModeEx.Auto
            GIS.Editor.MinMove = 1
            GIS.Mode = TGIS_ViewerMode.Edit


        End If


    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Shape_Copy()
    End Sub

    Private Sub PasteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteToolStripMenuItem.Click
        Shape_Paste()
    End Sub

    Private Sub PastecopyAllFieldsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PastecopyAllFieldsToolStripMenuItem.Click
        Shape_Paste2()
    End Sub

    ''' <summary>
    ''' Builds point chains in MyPoints from part 0 of each buffered shape. For every existing chain
    ''' with more than one point, the four indices record a match: MyShapeBegin means chain start
    ''' equals shape start, MyPointsEnd means chain end equals shape start, MyShapeEnd means chain
    ''' start equals shape end, and MyPointsBegin means chain end equals shape end. When several
    ''' chains match, the last one found wins.
    ''' </summary>
    Private Sub PasteAsPolygonToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PasteAsPolygonToolStripMenuItem.Click
        Try

            Dim MyLayer As TGIS_LayerVector
            Dim MyShapeBegin As Integer = -1
            Dim MyShapeEnd As Integer = -1
            Dim MyPointsBegin As Integer = -1
            Dim MyPointsEnd As Integer = -1


            If TypeOf (GIS.Get(ALayerName)) Is TGIS_LayerVector Then

                Dim MyXY As TatukGIS.NDK.TGIS_Point
                Dim MyXY2 As TatukGIS.NDK.TGIS_Point
                Dim mySinglePoints As List(Of TGIS_Point)
                Dim MyPoints As List(Of List(Of TGIS_Point))
                Dim mySinglePointsHlp As List(Of TGIS_Point)
                Dim mySinglePointsHlp2 As List(Of TGIS_Point)


                MyPoints = New List(Of List(Of TGIS_Point))
                For J As Integer = 0 To CopyShapes.Count - 1
                    ' The indices are reset for every shape, so a match from the previous shape
                    ' never carries over.
                    MyShapeBegin = -1
                    MyPointsEnd = -1
                    MyShapeEnd = -1
                    MyPointsBegin = -1

                    For i As Integer = 0 To MyPoints.Count - 1
                        mySinglePointsHlp = MyPoints(i)
                        If mySinglePointsHlp.Count > 1 Then
                            MyXY = mySinglePointsHlp(0)
                            MyXY2 = mySinglePointsHlp(mySinglePointsHlp.Count - 1)
                            If TGIS_Utils.GisIsSamePoint(CopyShapes(J).GetFirstPoint, MyXY) Then
                                MyShapeBegin = i
                            End If
                            If TGIS_Utils.GisIsSamePoint(CopyShapes(J).GetFirstPoint, MyXY2) Then
                                MyPointsEnd = i
                            End If
                            If TGIS_Utils.GisIsSamePoint(CopyShapes(J).GetLastPoint, MyXY) Then
                                MyShapeEnd = i
                            End If
                            If TGIS_Utils.GisIsSamePoint(CopyShapes(J).GetLastPoint, MyXY2) Then
                                MyPointsBegin = i
                            End If
                        End If
                    Next
                    ' Nothing touches this shape yet, so its part 0 starts a new chain.
                    If MyShapeBegin = -1 And MyShapeEnd = -1 And MyPointsEnd = -1 And MyPointsBegin = -1 Then
                        mySinglePoints = New List(Of TGIS_Point)
                        For i As Integer = 0 To CopyShapes(J).GetPartSize(0) - 1
                            mySinglePoints.Add(CopyShapes(J).GetPoint(0, i))
                        Next
                        MyPoints.Add(mySinglePoints)
                    ElseIf (MyShapeBegin > -1 Or MyPointsEnd > -1) And (MyShapeEnd > -1 Or MyPointsBegin > -1) Then
                        mySinglePoints = MyPoints(Math.Max(MyShapeBegin, MyPointsEnd))
                        mySinglePointsHlp = MyPoints(Math.Max(MyShapeEnd, MyPointsBegin))
                        mySinglePointsHlp2 = New List(Of TGIS_Point)

                        ' Start meets a chain start and end meets a chain start. The first chain
                        ' is reversed so it ends at the shared point. Then come the shape's
                        ' interior points 1..n-2, with the endpoints already present in the
                        ' chains, and then the second chain. Removing the higher index first keeps
                        ' the lower index valid.
                        If MyShapeBegin > -1 And MyShapeEnd > -1 Then
                            mySinglePoints.Reverse()
                            mySinglePointsHlp2.AddRange(mySinglePoints)
                            For i As Integer = 1 To CopyShapes(J).GetPartSize(0) - 2
                                mySinglePointsHlp2.Add(CopyShapes(J).GetPoint(0, i))
                            Next
                            mySinglePointsHlp2.AddRange(mySinglePointsHlp)
                            If MyShapeBegin = MyShapeEnd Then
                                MyPoints.RemoveAt(MyShapeBegin)
                            Else
                                MyPoints.RemoveAt(Math.Max(MyShapeBegin, MyShapeEnd))
                                MyPoints.RemoveAt(Math.Min(MyShapeBegin, MyShapeEnd))
                            End If

                        End If
                        ' Example: chain 0 is A..B and chain 1 is C..D, and the shape runs from B
                        ' to C. Then MyPointsEnd=0 and MyShapeEnd=1, the result is A..B, the
                        ' interior points, then C..D, and indices 1 and 0 are removed.
                        If MyPointsEnd > -1 And MyShapeEnd > -1 Then
                            mySinglePointsHlp2.AddRange(mySinglePoints)
                            For i As Integer = 1 To CopyShapes(J).GetPartSize(0) - 2
                                mySinglePointsHlp2.Add(CopyShapes(J).GetPoint(0, i))
                            Next
                            ' If the same chain ends at the shape start and starts at the shape
                            ' end, the shape closes it into a ring. The shape's last point is
                            ' added instead of appending the chain again. Example: chain A..B plus
                            ' shape B→A gives A..B, the interior points, then A.
                            If MyPointsEnd = MyShapeEnd Then
                                mySinglePointsHlp2.Add(CopyShapes(J).GetLastPoint)
                            Else
                                mySinglePointsHlp2.AddRange(mySinglePointsHlp)
                            End If

                            If MyPointsEnd = MyShapeEnd Then
                                MyPoints.RemoveAt(MyPointsEnd)
                            Else
                                MyPoints.RemoveAt(Math.Max(MyPointsEnd, MyShapeEnd))
                                MyPoints.RemoveAt(Math.Min(MyPointsEnd, MyShapeEnd))
                            End If
                        End If
                        ' Start meets a chain start and end meets a chain end. The result begins
                        ' with the chain ending at the shape end, walks the shape's interior
                        ' backwards, then continues with the chain beginning at the shape start. A
                        ' ring on one chain is closed with the shape's first point.
                        If MyShapeBegin > -1 And MyPointsBegin > -1 Then
                            mySinglePointsHlp2.AddRange(mySinglePointsHlp)
                            For i As Integer = CopyShapes(J).GetPartSize(0) - 2 To 1 Step -1
                                mySinglePointsHlp2.Add(CopyShapes(J).GetPoint(0, i))
                            Next
                            If MyShapeBegin = MyPointsBegin Then
                                mySinglePointsHlp2.Add(CopyShapes(J).GetFirstPoint)
                            Else
                                mySinglePointsHlp2.AddRange(mySinglePoints)
                            End If
                            If MyShapeBegin = MyPointsBegin Then
                                MyPoints.RemoveAt(MyShapeBegin)
                            Else
                                MyPoints.RemoveAt(Math.Max(MyShapeBegin, MyPointsBegin))
                                MyPoints.RemoveAt(Math.Min(MyShapeBegin, MyPointsBegin))
                            End If
                        End If
                        ' Start meets a chain end and end meets a chain end. The second chain is
                        ' reversed so it begins at the shape's end point.
                        If MyPointsEnd > -1 And MyPointsBegin > -1 Then
                            mySinglePointsHlp2.AddRange(mySinglePoints)
                            For i As Integer = 1 To CopyShapes(J).GetPartSize(0) - 2
                                mySinglePointsHlp2.Add(CopyShapes(J).GetPoint(0, i))
                            Next
                            mySinglePointsHlp.Reverse()
                            mySinglePointsHlp2.AddRange(mySinglePointsHlp)
                            If MyPointsEnd = MyPointsBegin Then
                                MyPoints.RemoveAt(MyPointsEnd)
                            Else
                                MyPoints.RemoveAt(Math.Max(MyPointsEnd, MyPointsBegin))
                                MyPoints.RemoveAt(Math.Min(MyPointsEnd, MyPointsBegin))
                            End If
                        End If
                        MyPoints.Add(mySinglePointsHlp2)
                    ElseIf (MyShapeBegin > -1 Or MyPointsEnd > -1) And (MyShapeEnd = -1 Or MyPointsBegin = -1) Then
                        mySinglePointsHlp = New List(Of TGIS_Point)
                        If MyShapeBegin > -1 Then
                            For i As Integer = CopyShapes(J).GetPartSize(0) - 1 To 1 Step -1
                                mySinglePointsHlp.Add(CopyShapes(J).GetPoint(0, i))
                            Next
                            MyPoints(MyShapeBegin).InsertRange(0, mySinglePointsHlp)
                        Else
                            For i As Integer = 1 To CopyShapes(J).GetPartSize(0) - 1
                                mySinglePointsHlp.Add(CopyShapes(J).GetPoint(0, i))
                            Next
                            MyPoints(MyPointsEnd).AddRange(mySinglePointsHlp)
                        End If


                    ElseIf (MyShapeBegin = -1 Or MyPointsEnd = -1) And (MyShapeEnd > -1 Or MyPointsBegin > -1) Then
                        mySinglePointsHlp = New List(Of TGIS_Point)
                        If MyShapeEnd > -1 Then
                            For i As Integer = 0 To CopyShapes(J).GetPartSize(0) - 2
                                mySinglePointsHlp.Add(CopyShapes(J).GetPoint(0, i))
                            Next
                            MyPoints(MyShapeEnd).InsertRange(0, mySinglePointsHlp)
                        Else
                            For i As Integer = CopyShapes(J).GetPartSize(0) - 2 To 0 Step -1
                                mySinglePointsHlp.Add(CopyShapes(J).GetPoint(0, i))
                            Next
                            MyPoints(MyPointsBegin).AddRange(mySinglePointsHlp)
                        End If

                    End If
                Next

                MyLayer = New TGIS_LayerVector
                ' The layer is taken from the viewer by name, replacing the freshly constructed
                ' object.
                MyLayer = GIS.Get(ALayerName)

                If MyLayer Is Nothing Then Exit Sub

                Dim MyNewShape As TGIS_Shape


                ' Each chain becomes one new shape with a single part, created through the target
                ' layer, with the points in chain order.
                For i As Integer = 0 To MyPoints.Count - 1
                    MyNewShape = MyLayer.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.Unknown)
                    MyNewShape = MyNewShape.MakeEditable

                    MyNewShape.AddPart()
                    For Each pt As TGIS_Point In MyPoints(i)
                        MyNewShape.AddPoint(pt)
                    Next
                    Dim MyTopo As New TGIS_Topology

                Next

                ' Redraws the viewer so the new shapes appear.
                GIS.Update()

            Else
                Notify("Could not Paste the Items on Selected Layer!")
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Fills CopyShapes with detached copies, clearing earlier contents first. The local ALayerName
    ''' hides the form field, so the source is the label's layer, not the paste target.
    ''' </summary>
    Public Sub Shape_Copy()
        Dim MyUtils As New TGIS_Utils


        Dim ALayerName As String = Lbl_Sel_Shp_LayerName.Text

        If TypeOf GIS.Get(ALayerName) Is TGIS_LayerVector AndAlso cmbShpId.Items.Count > 0 Then
            Dim FromLayer As New TGIS_LayerVector
            Dim HlpID As Integer
            Dim Shp As TGIS_Shape
            CopyShapes.Clear()
            Dim I As Integer = 0


            FromLayer = GIS.Get(ALayerName)
            If FromLayer Is Nothing Then Exit Sub

            ' With "All", every numeric combo entry is copied, so the "All" text entry itself is
            ' skipped. Uids no longer in the layer give Nothing and are skipped too.
            If cmbShpId.SelectedItem.ToString = "All" Then
                For J As Integer = I To cmbShpId.Items.Count - 1
                    If IsNumeric(cmbShpId.Items.Item(J)) Then
                        HlpID = cmbShpId.Items.Item(J)
                        Shp = FromLayer.GetShape(HlpID)
                        If Not IsNothing(Shp) Then
                            CopyShapes.Add(Shp.CreateCopy())
                        End If
                    End If
                Next
            ElseIf IsNumeric(cmbShpId.SelectedItem) Then
                HlpID = cmbShpId.SelectedItem
                Shp = FromLayer.GetShape(HlpID)
                If Not IsNothing(Shp) Then
                    CopyShapes.Add(Shp.CreateCopy)
                End If
            End If

            ' The paste items are only enabled while the buffer holds shapes. An empty copy
            ' disables them and reports "Copy 0 Item(s)".
            If CopyShapes.Count > 0 Then
                PasteToolStripMenuItem.Enabled = True
                PastecopyAllFieldsToolStripMenuItem.Enabled = True
                PasteAsPolygonToolStripMenuItem.Enabled = True
            Else
                PasteToolStripMenuItem.Enabled = False
                PastecopyAllFieldsToolStripMenuItem.Enabled = False
                PasteAsPolygonToolStripMenuItem.Enabled = False
            End If
            Notify("Copy " & CopyShapes.Count & " Item(s)")
        End If
    End Sub

    ''' <summary>
    ''' Pastes the buffer into the active layer ALayerName. The combo is rebuilt with "All" at index
    ''' 0 and each pasted uid after it, and the pasted shapes are left selected.
    ''' </summary>
    Public Sub Shape_Paste()
        'im dieser Version werden sämtliche Informationen kopiert
        If Funktionen.GetTatukType(ALayerName, True) <> "TGIS_LayerVector" Then
            Notify("Could not Paste the Items on Selected Layer!")
            Exit Sub
        End If
        If CopyShapes.Count <= 0 Then Exit Sub

        DeselectAllShapes()
        ClearShpTab()
        cmbShpId.Items.Add("All")
        cmbShpId.SelectedIndex = 0

        ' The same-layer case is decided by the first buffered shape alone. When it came from the
        ' target layer itself and not from a sublayer, each copy is re-added with AddToLayer, so
        ' all geometry and fields carry over.
        If CopyShapes(0).Layer.Name = ALayerName And IsNothing(CopyShapes(0).Layer.ParentLayer) Then
            Dim ToLayer As New TGIS_LayerVector
            Dim I As Integer = 0

            ToLayer = GIS.Get(CopyShapes(0).Layer.Name)
            If ToLayer Is Nothing Then Exit Sub

            Dim TS As TGIS_Shape
            For J As Integer = I To CopyShapes.Count - 1
                TS = CopyShapes.Item(J).AddToLayer
                TS = TS.MakeEditable
                TS.IsSelected = True
                cmbShpId.Items.Add(TS.Uid)

                ' A string UID field gets a fresh GUID, so the pasted duplicate does not share the
                ' original's identifier.
                Dim MyUIDIndex As Integer = TS.Layer.FindField("UID")
                If MyUIDIndex >= 0 Then
                    If TS.Layer.FieldInfo(MyUIDIndex).FieldType = TGIS_FieldType.String Then
                        TS.SetField("UID", System.Guid.NewGuid.ToString)
                    End If
                End If
            Next J
            ' A count of 2 means "All" plus exactly one pasted shape, which is then selected and
            ' shown. Otherwise SetInfo receives -1.
            If cmbShpId.Items.Count = 2 Then
                cmbShpId.SelectedIndex = 1
                SetInfo(ALayerName, cmbShpId.Items(1))
            Else
                SetInfo(ALayerName, -1)
            End If
        Else

            Dim ToLayer As New TGIS_LayerVector
            Dim I As Integer = 0
            ToLayer = GIS.Get(ALayerName)
            If ToLayer Is Nothing Then Exit Sub

            Dim MyDXF As Boolean = False
            Dim MyZ As Boolean = False

            Dim FromLayer As String
            FromLayer = CopyShapes(0).Layer.Name
            ' For a sublayer source, the parent name is used, because LayerV is keyed by top-level
            ' layer names.
            If Not IsNothing(CopyShapes(0).Layer.ParentLayer) Then
                FromLayer = CopyShapes(0).Layer.ParentLayer.Name
            End If
            Dim ToLayer2 As String
            ToLayer2 = ALayerName
            Dim StrList = New List(Of dBFeldNamen)
            Dim A As dBFeldNamen

            ' Fields are mapped only when both layers have the same object kind in LayerV and that
            ' kind is not Nicht_Zugewiesen. Every occupied logical field present in both layers
            ' pairs the source layer's physical name with the target's. Example: logical field F,
            ' stored as S1 in the source and D1 in the target, copies S1 into D1.
            If LayerV(FromLayer) = LayerV(ToLayer2) And LayerV(ToLayer2) <> Objektarten.Nicht_Zugewiesen Then

                Dim AFelderHlp() As String = LayerV.LayerListe(ToLayer2).GetBelegteFelder
                Dim VonFelderHlp() As String = LayerV.LayerListe(FromLayer).GetBelegteFelder

                For Each FF1 In AFelderHlp
                    For Each FF2 In VonFelderHlp
                        If FF1 = FF2 Then
                            A.SourceFeldName = LayerV.LayerListe(FromLayer)(FF1)
                            A.DestFeldName = LayerV.LayerListe(ToLayer2)(FF2)
                            StrList.Add(A)
                        End If
                    Next
                Next

                Dim myHlpList As Dictionary(Of String, String)
                myHlpList = New Dictionary(Of String, String)
                For K As Integer = 0 To CopyShapes(0).Layer.Fields.Count - 1
                    myHlpList.Add(CopyShapes(0).Layer.FieldInfo(K).Name, CopyShapes(0).Layer.FieldInfo(K).Name)
                Next

                Dim MyHlpDic As Dictionary(Of String, String)
                MyHlpDic = New Dictionary(Of String, String)
                For K As Integer = 0 To ToLayer.Fields.Count - 1
                    MyHlpDic.Add(ToLayer.FieldInfo(K).Name, ToLayer.FieldInfo(K).Name)
                Next
            End If

            ' The target Z field is Z_Abs, with Z1_Abs as the fallback. If neither is set, both Z
            ' flags stay false and no elevation is written.
            Dim MyZ_ABS As String
            MyZ_ABS = ""
            MyZ_ABS = LayerV.LayerListe(Me.ALayerName)("Z_Abs")
            If MyZ_ABS = "" Then MyZ_ABS = LayerV.LayerListe(Me.ALayerName)("Z1_Abs")


            If MyZ_ABS <> "" Then
                ' A DXF source supplies elevation from DXF_ELEVATION. A source with a non-empty
                ' Z_ABS value supplies it from Z_ABS. Both flags are decided from the first
                ' buffered shape and applied to all shapes.
                If Funktionen.GetTatukType(Funktionen.GetTopLayerName(CopyShapes(0).Layer), False) = "TGIS_LayerDXF" Then
                    MyDXF = True
                End If
                If CopyShapes(0).Layer.FindField("Z_ABS") >= 0 Then
                    If CopyShapes(0).GetField("Z_ABS").ToString <> "" Then
                        MyZ = True
                    End If
                End If
            End If

            ' Each shape starts as an empty shape of the target's default type. Its geometry is
            ' chosen by the target's supported type and the source type, and converted through
            ' AsPoint, AsArc or AsPolygon plus a WKT round trip. Pairs not listed leave the
            ' geometry empty after Reset. For example, a polygon pasted into a point layer goes
            ' through AsPoint.
            For J As Integer = I To CopyShapes.Count - 1

                Dim TS As TGIS_Shape
                TS = ToLayer.CreateShape(ToLayer.DefaultShapeType)
                TS = TS.MakeEditable

                TS.Reset()

                Select Case ToLayer.SupportedShapes

                    Case TGIS_ShapeType.MultiPoint
                        Select Case CopyShapes(J).ShapeType
                            Case TGIS_ShapeType.Point, TGIS_ShapeType.MultiPoint
                                TS.ImportFromWKT(CopyShapes(J).ExportToWKT)
                            Case TGIS_ShapeType.Arc
                                TS.ImportFromWKT(CopyShapes(J).AsPoint.ExportToWKT)
                            Case TGIS_ShapeType.Polygon
                                TS.ImportFromWKT(CopyShapes(J).AsPoint.ExportToWKT)
                            Case TGIS_ShapeType.Unknown
                                TS.ImportFromWKT(CopyShapes(J).ExportToWKT)
                        End Select
                    Case TGIS_ShapeType.Arc
                        'Ausnahme 13.12.2017 - nur um Adhoc-Daten zu kopieren
                        Select Case CopyShapes(J).ShapeType
                            Case TGIS_ShapeType.Arc
                                TS.CopyGeometry(CopyShapes(J))
                            Case TGIS_ShapeType.Polygon
                                TS.ImportFromWKT(CopyShapes(J).AsArc.ExportToWKT)
                        End Select
                    Case TGIS_ShapeType.Polygon
                        Select Case CopyShapes(J).ShapeType
                            Case TGIS_ShapeType.Arc
                                TS.ImportFromWKT(CopyShapes(J).AsPolygon.ExportToWKT)
                            Case TGIS_ShapeType.Polygon
                                TS.ImportFromWKT(CopyShapes(J).AsPolygon.ExportToWKT)
                            Case TGIS_ShapeType.MultiPatch
                                TS.ImportFromWKT(CopyShapes(J).AsPolygon.ExportToWKT)
                        End Select
                    Case TGIS_ShapeType.Point
                        Select Case CopyShapes(J).ShapeType
                            Case TGIS_ShapeType.Arc
                                TS.ImportFromWKT(CopyShapes(J).AsPoint.ExportToWKT)
                            Case TGIS_ShapeType.Polygon
                                TS.ImportFromWKT(CopyShapes(J).AsPoint.ExportToWKT)
                        End Select

                End Select

                ' When both flags are set, the Z_ABS value below overwrites the DXF elevation in
                ' the same target field.
                If MyDXF Then
                    TS = TS.MakeEditable

                    Dim MyElevation As Object
                    MyElevation = CopyShapes(J).GetField("DXF_ELEVATION")
                    TS.SetField(MyZ_ABS, MyElevation)
                End If

                If MyZ Then
                    TS = TS.MakeEditable

                    Dim MyElevation As Object
                    MyElevation = CopyShapes(J).GetField("Z_ABS")
                    TS.SetField(MyZ_ABS, MyElevation)
                End If

                ' Copies the mapped field values, except that a destination field named UID
                ' receives a new GUID.
                If StrList.Count > 0 Then
                    TS = TS.MakeEditable
                    For Each C In StrList
                        If C.DestFeldName = "UID" Then
                            TS.SetField(C.DestFeldName, System.Guid.NewGuid.ToString)
                        Else
                            Dim MyVal As Object
                            MyVal = CopyShapes(J).GetField(C.SourceFeldName)
                            TS.SetField(C.DestFeldName, MyVal)
                        End If
                    Next
                End If
                TS.IsSelected = True
                cmbShpId.Items.Add(TS.Uid)
            Next J
            If cmbShpId.Items.Count = 2 Then
                cmbShpId.SelectedIndex = 1
                SetInfo(ToLayer2, cmbShpId.Items(1))
            Else
                SetInfo(ToLayer2, -1)
            End If
        End If

        ' Redraws once after all shapes are added, then reports how many buffered shapes were
        ' pasted.
        GIS.Update()
        Notify("Paste " & CopyShapes.Count & " Item(s)")

    End Sub


End Class
