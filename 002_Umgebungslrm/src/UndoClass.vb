' Keeps a bounded, newest-first stack of UndoItem entries and reverses edits to vector layers in
' Form1.GIS. AddUndo pushes an entry, and Undo_Info describes the newest one. doUndo pops the
' newest entry and writes its stored shapes, field values or WKT geometry back to the layer named
' in it. Form1.BtnUndo is enabled on push and disabled when the stack empties or is reset.
' UndoItem carries data for every undo kind, and UndoArt decides which fields doUndo reads.
Imports TatukGIS.NDK

Public Class UndoClass
    ''' <summary>
    ''' Maximum number of entries kept. When a 21st entry is pushed, the oldest is dropped.
    ''' </summary>
    Private Const Capaticy As Integer = 20
    Public WriteOnly Property AddUndo() As UndoItem
        Set(value As UndoItem)
            ' The newest entry goes to the front, so First is always the next one to undo.
            _undo_list.AddFirst(value)
            If _undo_list.Count > Capaticy Then
                _undo_list.RemoveLast()
            End If
            Form1.BtnUndo.Enabled = True
        End Set
    End Property
    Private _undo_list As System.Collections.Generic.LinkedList(Of UndoItem)
    Sub New()
        _undo_list = New System.Collections.Generic.LinkedList(Of UndoItem)
    End Sub

    Public ReadOnly Property Undo_Info() As String
        Get
            Dim lay As New TGIS_LayerVector

            ' An empty stack gives an empty string. Otherwise a field change reads "Layer, Field:
            ' value" and any other entry reads "Layer, kind".
            Select Case _undo_list.Count
                Case Is = 0
                    Return ""
                Case Else
                    Dim undo As UndoItem = _undo_list.First.Value
                    If Not IsNothing(undo.FeldName) Then
                        Return undo.LayerName & ", " & undo.FeldName & ": " & undo.FeldValue.ToString
                    Else
                        Return undo.LayerName & ", " & undo.UndoArt.ToString
                    End If
            End Select

        End Get
    End Property

    Public Sub doUndo()
        Dim lay As New TGIS_LayerVector

        If _undo_list.Count = 0 Then
            Exit Sub
        End If

        Dim undo As UndoItem = _undo_list.First.Value

        ' The entry is removed before its layer is checked, so an entry whose layer no longer
        ' exists is discarded rather than kept for a later attempt.
        _undo_list.RemoveFirst()

        If Form1.GIS.Get(undo.LayerName) Is Nothing Then
            Exit Sub
        End If

        lay = CType(Form1.GIS.Get(undo.LayerName), TGIS_LayerVector)

        If IsNothing(lay) Then
            Exit Sub
        End If

        Form1.Escape()

        Dim utils As New TGIS_Utils

        ' Restoration runs only when the layer object's direct base class is named
        ' TGIS_LayerVector. Any other layer gets neither a restore nor a map update.
        Select Case Form1.GIS.Get(undo.LayerName).GetType.BaseType.Name
            Case Is = "TGIS_LayerVector"
                Select Case undo.UndoArt
                    ' Reverses an addition by deleting the shape shpUID and each shape in
                    ' shpUIDList. Uids that no longer resolve to a shape are skipped.
                    Case enmUndoArt.clearShp
                        Dim sh As TGIS_Shape
                        sh = lay.GetShape(undo.shpUID)
                        If Not IsNothing(sh) Then
                            sh.Delete()
                        End If
                        If undo.shpUIDList.Count > 0 Then
                            For Each i As Integer In undo.shpUIDList
                                sh = lay.GetShape(i)
                                If Not IsNothing(sh) Then
                                    sh.Delete()
                                End If
                            Next
                        End If

                    ' Re-inserts the saved shape objects of a deletion, then clears the selection.
                    Case Is = enmUndoArt.RestoreDeletedShps
                        For Each sh As TGIS_Shape In undo.Shapes
                            lay.AddShape(sh, True)
                        Next
                        lay.DeselectAll()

                    ' Writes one saved field value back, then shows that shape as the only entry
                    ' in the shape-id list and selects it.
                    Case Is = enmUndoArt.dBField
                        Dim sh As TGIS_Shape
                        sh = lay.GetShape(undo.shpUID)
                        If Not sh Is Nothing Then
                            sh.SetField(undo.FeldName, undo.FeldValue)
                            Form1.Lbl_Sel_Shp_LayerName.Text = sh.Layer.Name
                            Form1.cmbShpId.Items.Clear()
                            Form1.cmbShpId.Items.Add(sh.Uid)
                            Form1.cmbShpId.SelectedIndex = 0
                            Form1.SetInfo(lay.Name, sh.Uid)
                            sh.IsSelected = True
                        End If

                    Case Is = enmUndoArt.dBFields

                        Dim sh As TGIS_Shape
                        sh = lay.GetShape(undo.shpUID)
                        If Not sh Is Nothing Then
                            ' Edits are applied to the shape returned by MakeEditable, so sh is
                            ' replaced by that return value.
                            sh = sh.MakeEditable()
                            ' Copies every field from the snapshot kept in undo.Shape.
                            sh.CopyFields(undo.Shape)
                            Form1.Lbl_Sel_Shp_LayerName.Text = sh.Layer.Name
                            Form1.cmbShpId.Items.Clear()
                            Form1.cmbShpId.Items.Add(sh.Uid)
                            Form1.cmbShpId.SelectedIndex = 0
                            Form1.SetInfo(lay.Name, sh.Uid)
                            sh.IsSelected = True
                        End If

                    ' Each snapshot is matched to its live shape by Uid. Snapshots with no
                    ' matching shape are ignored.
                    Case Is = enmUndoArt.dBFieldsOfShapes
                        For Each _new As TGIS_Shape In undo.Shapes
                            Dim sh As TGIS_Shape
                            sh = lay.GetShape(_new.Uid)
                            If Not sh Is Nothing Then
                                sh.CopyFields(_new)
                            End If
                        Next


                    Case Is = enmUndoArt.RestoreGeometry
                        Dim sh As TGIS_Shape
                        sh = lay.GetShape(undo.shpUID)
                        If Not sh Is Nothing Then
                            sh = sh.MakeEditable()
                            ' The old geometry is rebuilt from the WKT text saved in ShapeWTK.
                            sh.ImportFromWKT(undo.ShapeWTK)
                            Form1.SetInfo(lay.Name, sh.Uid)
                        End If

                    Case Is = enmUndoArt.dBFields_Geometrie
                        Dim sh As TGIS_Shape
                        sh = lay.GetShape(undo.shpUID)
                        If Not IsNothing(sh) Then
                            sh = sh.MakeEditable()
                            ' Fields are copied before the geometry is replaced, both from the
                            ' same entry.
                            sh.CopyFields(undo.Shape)
                            sh.ImportFromWKT(undo.ShapeWTK)
                            Form1.SetInfo(lay.Name, sh.Uid)
                        End If


                    Case Is = enmUndoArt.RestoreGeometries
                        Dim sh As TGIS_Shape
                        ' Each pair gives one shape uid and its own WKT text, so several shapes
                        ' can be reshaped by a single undo.
                        For Each _swtk As Shp_UID_WTK In undo.ShapeWTKs
                            sh = lay.GetShape(_swtk.UID)
                            If Not IsNothing(sh) Then
                                sh = sh.MakeEditable()
                                sh.ImportFromWKT(_swtk.WTK)
                            End If

                        Next
                End Select
                ' Redraws the map after any vector-layer restore.
                Form1.GIS.Update()
        End Select


        ' The button is disabled only once the last entry is consumed.
        If _undo_list.Count = 0 Then
            Form1.BtnUndo.Enabled = False
        End If

    End Sub

    Public Sub ResetUndoList()
        _undo_list.Clear()
        Form1.BtnUndo.Enabled = False
    End Sub
End Class

''' <summary>
''' Plain data holder for one undo step. The list fields start empty, so doUndo can loop over them
''' even when a kind does not use them.
''' </summary>
Public Class UndoItem
    Public UndoArt As enmUndoArt
    Public LayerName As String
    Public shpUID As Int32
    Public shpUIDList As New List(Of Int32)
    Public FeldName As String
    Public FeldValue As Object
    Public Shape As TGIS_Shape
    Public Shapes As New List(Of TGIS_Shape)
    Public ShapeWTKs As New List(Of Shp_UID_WTK)
    Public ShapeWTK As String

End Class
''' <summary>
''' Pairs a shape uid with the WKT text of its earlier geometry, for use in RestoreGeometries.
''' </summary>
Public Structure Shp_UID_WTK
    Public UID As Int32
    Public WTK As String
    Public Sub New(_uid As Integer, _wtk As String)
        UID = _uid
        WTK = _wtk
    End Sub
End Structure
