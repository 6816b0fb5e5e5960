' Handles the attribute grid TabShpInfo and the shape-ID combo box cmbShpId for the layer named in
' Lbl_Sel_Shp_LayerName.Text. Choosing an ID loads that shape's attributes through SetInfo.
' Editing a value cell writes the value back to one shape or to every listed shape and records an
' undo item. A right click on a row offers a linked application. The loops treat combo index 0 as
' the "All" entry and indexes from 1 up as shape UIDs. TabFill and cmbShpId_AddItems_Flag keep the
' grid and combo handlers from acting while those controls are being filled. Toolbar handlers
' flash, center, zoom or open the edit window for the single selected shape, and Set_Quellen_Wert
' lets other code write one field with undo.
Imports System.Drawing
Imports System.Xml.Serialization
Imports TatukGIS.NDK
Imports System.Drawing.Drawing2D
Imports System.Threading.Thread
Imports System.Xml.XPath
Imports System.Runtime.Serialization.Formatters
Imports Umgebungslärm.Funktionen.PkgEntry
Imports Umgebungslärm.ExternalRasterLayerLib.HeadTail
Imports LmE_Berechnung
Imports Umgebungslärm.LmE_Berechnung
Imports System.Security.AccessControl
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Security.Permissions
Imports System.Linq
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Reflection

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Releases a native icon handle. Icon.FromHandle does not take ownership of the handle, so the
    ''' handle returned by ExtractIcon has to be destroyed here once the bitmaps have been made from
    ''' it.
    ''' </summary>
    Private Declare Function DestroyIconHandle Lib "user32" Alias "DestroyIcon" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Right click on a data cell: the lower-cased field name in column 0 is looked up in
    ''' ShellExecuteList.Apps. If it is found, a one-entry context menu is built from the
    ''' application's Komment text. The field name and cell value are stored on ShellExecuteList for
    ''' AuswahlNewMenu_Click to use.
    ''' </summary>
    Private Sub TabShpInfo_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles TabShpInfo.CellMouseClick

        ' Row or column index -1 means a header cell was clicked, which has no field or value to
        ' pass on.
        If e.Button = System.Windows.Forms.MouseButtons.Right AndAlso e.RowIndex > -1 And e.ColumnIndex > -1 Then

            Try
                If Not IsNothing(TabShpInfo.CurrentRow) Then
                    Dim Name As String = CType(TabShpInfo.Item(0, e.RowIndex).Value, String)
                    Dim Value As String = CType(TabShpInfo.Item(1, e.RowIndex).Value, String)
                    ' Lower-casing makes the lookup independent of how the field name is written
                    ' in the layer, as long as the Apps keys are stored in lower case.
                    Name = Name.ToLower
                    If ShellExecuteList.Apps.ContainsKey(Name) Then
                        Dim Handle As IntPtr
                        Handle = Funktionen.ExtractIcon(Me.Handle, ShellExecuteList.Apps.Item(Name).ApplicationPath, 0)
                        ' A handle of zero or one is treated as "no icon", and the else branch
                        ' then builds the entry without an image.
                        If Handle <> IntPtr.Zero And Handle <> 1 Then
                            Dim SysIcon As System.Drawing.Icon
                            SysIcon = System.Drawing.Icon.FromHandle(Handle)
                            Dim ExtPoint As System.Drawing.Point

                            Me.AppListMenue.Items.Clear()
                            ' ToBitmap is called before DestroyIconHandle, so the bitmaps no
                            ' longer depend on the native handle when it is released.
                            Me.Button4.BackgroundImage = SysIcon.ToBitmap
                            Me.AppListMenue.Items.Add(ShellExecuteList.Apps.Item(Name).Komment, SysIcon.ToBitmap, AddressOf AuswahlNewMenu_Click)
                            DestroyIconHandle(Handle)
                            ExtPoint = TabShpInfo.PointToScreen(New System.Drawing.Point(e.X, e.Y))

                            ExtPoint = Me.PointToScreen(New System.Drawing.Point(e.X, e.Y))
                            ShellExecuteList.SelectedField = Name
                            ShellExecuteList.SelectedFielValue = Value
                            Me.AppListMenue.Show()
                            ' The menu is placed at the click point converted from form
                            ' coordinates, shifted by the grid's offset inside the form.
                            Me.AppListMenue.Top = ExtPoint.Y + TabShpInfo.Location.Y
                            Me.AppListMenue.Left = ExtPoint.X + TabShpInfo.Location.X
                        Else
                            Dim ExtPoint As System.Drawing.Point
                            Me.AppListMenue.Items.Clear()

                            Me.AppListMenue.Items.Add(ShellExecuteList.Apps.Item(Name).Komment, Nothing, AddressOf AuswahlNewMenu_Click)
                            ExtPoint = TabShpInfo.PointToScreen(New System.Drawing.Point(e.X, e.Y))

                            ShellExecuteList.SelectedField = Name
                            ShellExecuteList.SelectedFielValue = Value
                            Me.AppListMenue.Show()
                            ' Without an icon, the click point is converted through the grid
                            ' itself, so its screen coordinates are used unchanged.
                            Me.AppListMenue.Top = ExtPoint.Y
                            Me.AppListMenue.Left = ExtPoint.X
                        End If
                    End If
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Enter and Tab end an edit while the grid moves on to the next cell, and Mono's grid does not
    ''' survive being rebuilt (SetInfo) in that move: the value is then written when the grid is done.
    ''' An edit ended by a click is written at once, before the click's own handler (e.g. a click on
    ''' the map) shows another object.
    ''' </summary>
    Private Sub TabShpInfo_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles TabShpInfo.CellEndEdit
        ' BeginInvoke posts the write to the form's message queue, so it runs only after the grid
        ' has finished its own cell change. A direct call runs before any pending mouse handler.
        If Control.MouseButtons = Windows.Forms.MouseButtons.None Then BeginInvoke(New Action(Of Object, DataGridViewCellEventArgs)(AddressOf TabShpInfo_CellValueChanged), sender, e) Else TabShpInfo_CellValueChanged(sender, e)
    End Sub
    ''' <summary>
    ''' Only edits in column 1 (the value column) are written back, and column 0 holds the field
    ''' name. TabFill blocks this handler while the grid is being filled, so filling does not write
    ''' to shapes. It runs when the edit has ended (TabShpInfo_CellEndEdit), as the grid is rebuilt
    ''' here (Show_Edit_Window), which Mono's grid does not survive while it is still storing the value.
    ''' </summary>
    Private Sub TabShpInfo_CellValueChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If e.ColumnIndex = 1 And Not TabFill Then
            Dim FieldName As String = ""
            Dim ShpUID As Integer = -1
            Dim SHPLayer As New TGIS_LayerVector
            ' The field name comes from column 0 of the edited row. The new value is read from
            ' column 1 of the same row further down.
            FieldName = CType(TabShpInfo.Rows.Item(e.RowIndex).Cells(0).Value, String)
            '' Wenn kein Layer ausgewählt, dann mache nichts
            If cmbShpId.SelectedIndex = -1 Then
                Exit Sub
            End If

            ' "All" writes the new value into the same field of every listed shape. One undo item
            ' then holds copies of all the changed shapes taken before the write.
            If cmbShpId.SelectedItem.ToString = "All" Then
                Dim Utils As New TGIS_Utils
                Dim undoItm As New UndoItem
                Dim Shapes As New List(Of TGIS_Shape)
                SHPLayer = GIS.Get(Lbl_Sel_Shp_LayerName.Text)
                undoItm.UndoArt = enmUndoArt.dBFieldsOfShapes
                undoItm.LayerName = SHPLayer.Name
                ' On a source layer, each changed road shape also gets its emission value
                ' recomputed under the project's road regulation. Other kinds of source object are
                ' redrawn through Show_Edit_Window instead.
                If LayerV.LayerListe.Item(SHPLayer.Name).Get_ist_QuellenLayer Then

                    Me.ToolStripProgressBar1.Value = 0
                    For i As Integer = 1 To cmbShpId.Items.Count - 1
                        ShpUID = CType(cmbShpId.Items.Item(i), Integer)
                        ' Shapes that are missing, or a layer without the field, are skipped, so
                        ' they are neither copied into the undo item nor changed.
                        If Not SHPLayer.FindField(FieldName) = -1 And Not IsNothing(SHPLayer.GetShape(ShpUID)) Then
                            ' CreateCopy is taken before SetField, so the undo item keeps the old
                            ' attribute values.
                            Shapes.Add(SHPLayer.GetShape(ShpUID).CreateCopy)
                            SHPLayer.GetShape(ShpUID).SetField(FieldName, TabShpInfo.Rows.Item(e.RowIndex).Cells(1).Value)
                            ' The object kind is looked up by ALayerName, while the shapes come
                            ' from the layer named in the label. Both names must refer to the same
                            ' layer for the recalculation to match.
                            Select Case LayerV(ALayerName)
                                Case Objektarten.Strasse
                                    Select Case ProjSetup.General.Regulation_Road
                                        Case Road.NMPB_Interim
                                            Dim LME As New NMPB_Interim(SHPLayer.GetShape(ShpUID), LayerV.LayerListe(ALayerName).FeldZuordnung)
                                            LME.SaveLmE_to_Shape()
                                        Case Road.RLS90
                                            Dim LME As New RLS90_LmE(SHPLayer.GetShape(ShpUID), LayerV.LayerListe(ALayerName).FeldZuordnung)
                                            LME.SaveLmE_to_Shape()
                                        Case Road.VBUS
                                            Dim LME As New VBUS_LmE(SHPLayer.GetShape(ShpUID), LayerV.LayerListe(ALayerName).FeldZuordnung)
                                            LME.SaveLmE_to_Shape()
                                        Case Road.NMPB_Routes_96

                                    End Select

                                Case Else
                                    Show_Edit_Window(SHPLayer.Name, ShpUID, False, False)
                            End Select
                            ' Progress is the share of UIDs handled so far. For example, with
                            ' "All" plus 4 UIDs (Count 5), i = 2 gives 2 / 4 * 100 = 50.
                            Me.ToolStripProgressBar1.Value = (i / (cmbShpId.Items.Count - 1)) * 100
                            ' DoEvents lets the progress bar repaint and keeps the window
                            ' responsive during long loops.
                            Application.DoEvents()
                        End If
                    Next
                Else
                    For i As Integer = 1 To cmbShpId.Items.Count - 1
                        ShpUID = CType(cmbShpId.Items.Item(i), Integer)
                        If Not SHPLayer.FindField(FieldName) = -1 And Not IsNothing(SHPLayer.GetShape(ShpUID)) Then
                            Shapes.Add(SHPLayer.GetShape(ShpUID).CreateCopy)
                            SHPLayer.GetShape(ShpUID).SetField(FieldName, TabShpInfo.Rows.Item(e.RowIndex).Cells(1).Value)

                        End If

                    Next


                End If
                ' The undo item is added even when no shape qualified, in which case its list is
                ' empty.
                undoItm.Shapes = Shapes
                Undo.AddUndo = undoItm

            Else
                If Not IsNothing(cmbShpId.Items.Item(cmbShpId.SelectedIndex)) Then
                    ShpUID = CType(cmbShpId.SelectedItem, Integer)

                    ' The exact type name is compared, so a subclass of TGIS_LayerSHP does not
                    ' take this branch.
                    If GIS.Get(Lbl_Sel_Shp_LayerName.Text).GetType.Name = "TGIS_LayerSHP" Then
                        Dim undoItm As New UndoItem

                        SHPLayer = GIS.Get(Lbl_Sel_Shp_LayerName.Text)
                        If SHPLayer.FindField(FieldName) = -1 Or IsNothing(SHPLayer.GetShape(ShpUID)) Then
                            Exit Sub
                        End If
                        undoItm.UndoArt = enmUndoArt.dBField
                        undoItm.LayerName = SHPLayer.Name
                        undoItm.FeldName = FieldName
                        undoItm.shpUID = ShpUID
                        ' The old field value is captured before the write, so undo can restore
                        ' it.
                        undoItm.FeldValue = SHPLayer.GetShape(ShpUID).GetField(FieldName)

                        Try
                            SHPLayer.GetShape(ShpUID).SetField(FieldName, TabShpInfo.Rows.Item(e.RowIndex).Cells(1).Value)
                            ' The undo item is registered only after SetField succeeds. A failing
                            ' write shows the error message and adds no undo item.
                            Undo.AddUndo = undoItm
                            ' Show_Edit_Window rebuilds the grid, so the scroll position and
                            ' current cell are saved here and restored afterwards. This keeps the
                            ' user at the row they edited.
                            Dim sf As Integer = TabShpInfo.FirstDisplayedScrollingRowIndex
                            Show_Edit_Window(SHPLayer.Name, ShpUID, False, True)
                            TabShpInfo.FirstDisplayedScrollingRowIndex = sf
                            TabShpInfo.CurrentCell = TabShpInfo(e.ColumnIndex, e.RowIndex)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Critical)
                        End Try

                    ElseIf GIS.Get(Lbl_Sel_Shp_LayerName.Text).GetType.Name = "TGIS_LayerVector" Then
                        SHPLayer = GIS.Get(Lbl_Sel_Shp_LayerName.Text)
                        If SHPLayer.FindField(FieldName) = -1 Or IsNothing(SHPLayer.GetShape(ShpUID)) Then
                            Exit Sub
                        End If
                        Try
                            SHPLayer.GetShape(ShpUID).SetField(FieldName, TabShpInfo.Rows.Item(e.RowIndex).Cells(1).Value)
                            Dim sf As Integer = TabShpInfo.FirstDisplayedScrollingRowIndex
                            Show_Edit_Window(SHPLayer.Name, ShpUID, False, True)
                            TabShpInfo.FirstDisplayedScrollingRowIndex = sf
                            TabShpInfo.CurrentCell = TabShpInfo(e.ColumnIndex, e.RowIndex)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Critical)
                        End Try
                    Else
                        Exit Sub
                    End If
                Else
                    Exit Sub
                End If
            End If

        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Writes one field of the shape with the given UID and records an undo item. The function
    ''' returns True on success and False if SetField throws. Nothing is converted to False when the
    ''' layer is not a TGIS_LayerSHP (subclasses included), the field is missing or the shape is not
    ''' found.
    ''' </summary>
    Public Function Set_Quellen_Wert(ByVal _LayerName As String, ByVal _ShpUid As Integer, ByVal _FeldName As String, ByVal _value As Object) As Boolean 'tabShpInfo

        If TypeOf GIS.Get(_LayerName) Is TGIS_LayerSHP Then
            Dim SHPLayer As TGIS_LayerSHP
            SHPLayer = GIS.Get(_LayerName)

            If SHPLayer.FindField(_FeldName) = -1 Or IsNothing(SHPLayer.GetShape(_ShpUid)) Then
                Return (Nothing)
            End If

            Dim undoItm As New UndoItem

            undoItm.UndoArt = enmUndoArt.dBField
            undoItm.LayerName = SHPLayer.Name
            undoItm.FeldName = _FeldName
            undoItm.shpUID = _ShpUid
            ' The previous value is read before SetField, so the undo item keeps the value that
            ' undo restores.
            undoItm.FeldValue = SHPLayer.GetShape(_ShpUid).GetField(_FeldName)

            Try
                SHPLayer.GetShape(_ShpUid).SetField(_FeldName, _value)
                Undo.AddUndo = undoItm
                Return (True)
            Catch ex As Exception
                Return (False)
            End Try
        Else
            Return (Nothing)
        End If
    End Function

    ''' <summary>
    ''' Finds the shape by the text value of the layer's configured "UID" attribute instead of the
    ''' internal shape number. The value is then written the same way as in the other overload. If
    ''' no shape matches, the function ends without a Return and gives False.
    ''' </summary>
    Public Function Set_Quellen_Wert(ByVal _LayerName As String, ByVal _UID As String, ByVal _FeldName As String, ByVal _value As Object) As Boolean 'tabShpInfo

        If TypeOf GIS.Get(_LayerName) Is TGIS_LayerSHP Then
            Dim SHPLayer As TGIS_LayerSHP = GIS.Get(_LayerName)

            ' The attribute name comes from the layer's "UID" entry in LayerListe. An empty name
            ' means no such attribute is configured, and the function returns False.
            Dim UID_FieldName As String = LayerV.LayerListe.Item(_LayerName)("UID")
            If SHPLayer.FindField(_FeldName) = -1 Or UID_FieldName = "" Then
                Return (Nothing)
            End If
            ' Single quotes in the value are doubled so the filter string stays well formed. For
            ' example, a UID of A'1 gives the filter UIDFIELD='A''1' when UIDFIELD is the
            ' configured attribute.
            Dim tmp As String = UID_FieldName & "='" & Replace(_UID, "'", "''") & "'"
            ' The search covers the whole layer extent and returns only the first matching shape.
            ' Any further shapes with the same UID value are left unchanged.
            Dim shape As TGIS_Shape = SHPLayer.FindFirst(SHPLayer.Extent, tmp, Nothing, "", True)

            If Not IsNothing(shape) Then
                Dim undoItm As New UndoItem
                undoItm.UndoArt = enmUndoArt.dBField
                undoItm.LayerName = SHPLayer.Name
                undoItm.FeldName = _FeldName
                undoItm.shpUID = shape.Uid
                undoItm.FeldValue = shape.GetField(_FeldName)

                Try
                    ' MakeEditable returns the shape instance that can be written, so the result
                    ' replaces the found shape before SetField.
                    shape = shape.MakeEditable
                    shape.SetField(_FeldName, _value)
                    Undo.AddUndo = undoItm
                    Return (True)
                Catch ex As Exception
                    Return (False)
                End Try

            End If

        Else
            Return (Nothing)
        End If
    End Function

    ''' <summary>
    ''' Marks that the list was opened, so a mouse move while choosing an item does not start a
    ''' drag.
    ''' </summary>
    Private Sub cmbShpId_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbShpId.DropDown
        cmbShpId_DropDownList = True
    End Sub

    Private Sub cmbShpId_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbShpId.MouseDown
        cmbShpId_MouseIsDown = True
    End Sub

    Private Sub cmbShpId_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmbShpId.MouseMove
        ' A drag starts only on a move that directly follows a press, and only if the list was not
        ' opened. Both flags are cleared at the end of every move, so each press can start at most
        ' one drag.
        If cmbShpId_MouseIsDown = True And cmbShpId_DropDownList = False Then
            If LayerV.LayerListe.ContainsKey(Lbl_Sel_Shp_LayerName.Text) Then
                ' Only shapes of source layers can be dragged, and only when an item is selected.
                If LayerV.LayerListe(Lbl_Sel_Shp_LayerName.Text).Get_ist_QuellenLayer AndAlso Not IsNothing(cmbShpId.SelectedItem) Then
                    cmbShpId.AllowDrop = True
                    ' For "All" the combo box itself is the drag data, so the target can read
                    ' every UID from it. Otherwise the single selected UID is passed.
                    If cmbShpId.SelectedItem.ToString = "All" Then
                        cmbShpId.DoDragDrop(cmbShpId, DragDropEffects.Move)
                    Else
                        cmbShpId.DoDragDrop(cmbShpId.SelectedItem, DragDropEffects.Move)
                    End If
                End If
            End If
        End If
        cmbShpId_MouseIsDown = False
        cmbShpId_DropDownList = False
    End Sub

    Private Sub cmbShpId_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbShpId.SelectedIndexChanged
        Dim ShpUID As Integer = -1
        cmbShpId.ToolTipText = ""
        If cmbShpId.SelectedIndex = -1 Then Exit Sub
        ' The flag is set while items are being added, so filling the list does not reload the
        ' grid once per item.
        If cmbShpId_AddItems_Flag Then Exit Sub
        If cmbShpId.Items.Item(cmbShpId.SelectedIndex) Is Nothing Then
        ElseIf cmbShpId.Items.Item(cmbShpId.SelectedIndex).ToString = "All" Then
            If cmbShpId.Items.Count > 2 Then
                ' Count minus one leaves out the "All" entry. For example, 6 items give "Count:
                ' 5". The tooltip appears only when the list holds at least two shapes.
                cmbShpId.ToolTipText = "Count: " & cmbShpId.Items.Count - 1
            End If
            ' A UID of -1 tells SetInfo to show the layer-wide "All" view instead of one shape.
            SetInfo(Lbl_Sel_Shp_LayerName.Text, -1)
        Else
            ShpUID = CType(cmbShpId.Items.Item(cmbShpId.SelectedIndex), Integer)
            SetInfo(Lbl_Sel_Shp_LayerName.Text, ShpUID)
        End If
    End Sub

    Private Sub TBtnFlash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBtnFlash.Click
        Dim ShpUID As Integer = -1
        Dim SHPLayer As New TGIS_LayerVector
        ' Wenn kein Layer ausgewählt, dann mache nichts
        If cmbShpId.SelectedIndex = -1 Then
            Exit Sub
        End If

        If (Not cmbShpId.Items.Item(cmbShpId.SelectedIndex) Is Nothing) And cmbShpId.SelectedIndex > -1 Then
            ' Flash, Center and Zoom act only on one shape, so "All" ends the handler before any
            ' UID is parsed.
            If cmbShpId.Items.Item(cmbShpId.SelectedIndex).ToString = "All" Then Exit Sub Else ShpUID = CType(cmbShpId.Items.Item(cmbShpId.SelectedIndex), Integer)

            Dim utils As New TGIS_Utils
            If TypeOf (GIS.Get(Lbl_Sel_Shp_LayerName.Text)) Is TGIS_LayerVector Then
                SHPLayer = CType(GIS.Get((Lbl_Sel_Shp_LayerName.Text)), TGIS_LayerVector)
                Dim shp As TGIS_Shape = SHPLayer.GetShape(ShpUID)
                If Not (shp Is Nothing) Then
                    ' Briefly highlights the selected shape on the map.
                    shp.Flash()
                End If
            End If
        End If
    End Sub

    Private Sub TBtnCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBtnCenter.Click
        Dim ShpUID As Integer = -1
        Dim SHPLayer As New TGIS_LayerVector
        ' Wenn kein Layer ausgewählt, dann mache nichts
        If cmbShpId.SelectedIndex = -1 Then
            Exit Sub
        End If

        If Not IsNothing(cmbShpId.Items.Item(cmbShpId.SelectedIndex)) Then
            If cmbShpId.Items.Item(cmbShpId.SelectedIndex).ToString = "All" Then Exit Sub Else ShpUID = CType(cmbShpId.Items.Item(cmbShpId.SelectedIndex), Integer)

            If TypeOf (GIS.Get(Lbl_Sel_Shp_LayerName.Text)) Is TGIS_LayerVector Then
                SHPLayer = CType(GIS.Get((Lbl_Sel_Shp_LayerName.Text)), TGIS_LayerVector)
                Dim shp As TGIS_Shape = SHPLayer.GetShape(ShpUID)
                If Not (shp Is Nothing) Then
                    ' The view is centered on the shape's first vertex, not on the middle of its
                    ' extent. The zoom level stays the same.
                    GIS.CenterViewport(shp.GetFirstPoint)
                End If
            End If
        End If

    End Sub

    Private Sub TBtnZoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBtnZoom.Click
        Dim ShpUID As Integer = -1
        Dim SHPLayer As New TGIS_LayerVector
        ' Wenn kein Layer ausgewählt, dann mache nichts
        If cmbShpId.SelectedIndex = -1 Then
            Exit Sub
        End If
        If (Not cmbShpId.Items.Item(cmbShpId.SelectedIndex) Is Nothing) Then
            If cmbShpId.Items.Item(cmbShpId.SelectedIndex).ToString = "All" Then Exit Sub Else ShpUID = CType(cmbShpId.Items.Item(cmbShpId.SelectedIndex), Integer)

            Dim utils As New TGIS_Utils
            If TypeOf (GIS.Get(Lbl_Sel_Shp_LayerName.Text)) Is TGIS_LayerVector Then
                SHPLayer = CType(GIS.Get((Lbl_Sel_Shp_LayerName.Text)), TGIS_LayerVector)
                Dim Shp As TGIS_Shape = SHPLayer.GetShape(ShpUID)
                If Not (Shp Is Nothing) Then
                    ' Setting the visible extent to the shape's bounding box zooms the map so the
                    ' whole shape fills the view.
                    GIS.VisibleExtent = Shp.Extent
                End If
            End If
        End If
    End Sub
    Private Sub ToolStripButton12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton12.Click

        ' Bildpfade der Auswahl ermitteln
        Dim PicPaths As List(Of String) = CreatePicPaths(-1, "")
        ' An empty path list only triggers a notice in the current UI language, and no picture
        ' window opens.
        If PicPaths.Count > 0 Then
            Funktionen.ShowPicForm(PicPaths.ToArray)
        Else
            If Sprache = Sprachen.deutsch Then
                Call Notify("Keine Bilder gefunden!")
            Else
                Call Notify("No Picture(s) found!")
            End If
            Exit Sub 'Keine Bilder gefunden
        End If

    End Sub
    Private Sub btn_show_Edit_Window_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_show_Edit_Window.Click
        Dim ShpUID As Integer = -1
        Dim SHPLayer As New TGIS_LayerSHP
        ' Wenn kein Layer ausgewählt, dann mache nichts
        If cmbShpId.SelectedIndex = -1 Then
            Exit Sub
        End If

        If (Not cmbShpId.Items.Item(cmbShpId.SelectedIndex) Is Nothing) And cmbShpId.SelectedIndex > -1 Then

            If cmbShpId.Items.Item(cmbShpId.SelectedIndex).ToString = "All" Then Exit Sub Else ShpUID = CType(cmbShpId.Items.Item(cmbShpId.SelectedIndex), Integer)

            Dim utils As New TGIS_Utils
            ' The edit window opens only for layers whose exact type is TGIS_LayerSHP. For "All",
            ' or any other layer type, nothing happens.
            If GIS.Get(Lbl_Sel_Shp_LayerName.Text).GetType.Name = "TGIS_LayerSHP" Then
                SHPLayer = CType(GIS.Get((Lbl_Sel_Shp_LayerName.Text)), TGIS_LayerSHP)
                Dim shp As TGIS_Shape = SHPLayer.GetShape(ShpUID)
                If Not (shp Is Nothing) Then
                    ' The layer name and UID are taken from the found shape, so the window opens
                    ' for the shape that actually exists in the layer.
                    Show_Edit_Window(shp.Layer.Name, shp.Uid, True, True)
                End If
            End If
        End If

    End Sub
    Private Sub btn_delete_shape_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_delete_shape.Click
        ' The deletion steps are handled entirely by Prepare_Shape_Deleting.
        Prepare_Shape_Deleting()
    End Sub

    Public Sub SendMessageToClient(ByVal Client As Byte, ByVal Message As String)

    End Sub

    ''' <summary>
    ''' A checked layer is included in the calculation through VerwendeInBerechnung. If that layer
    ''' is currently shown on TabPage2, its UseInCalculation box is set to match.
    ''' </summary>
    Private Sub ListView2_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView2.ItemCheck
        Try
            If initListView2 = False Then ' Doppelte Ausführung bei Initialisierung verhindern
                ' Ein oder Ausschalten des Layers
                LayerV.LayerListe.Item(ListView2.Items(e.Index).Text).VerwendeInBerechnung = CBool(e.NewValue)

                ' Check ob im Tab Register des ausgewählte Element den Haken gesetzt hat bzw. wenn der Tabitem gerade ausgewählt ist, kann dieser auch direkt betätigt werden
                If TabPage2.Text = ListView2.Items(e.Index).Text Then
                    ' CBool turns the new check state into a Boolean: Unchecked (0) gives False,
                    ' and Checked (1) or Indeterminate (2) gives True.
                    UseInCalculation.Checked = CBool(e.NewValue)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Erzeuget den Layer "Selection" falls Layer nicht existiert
    '''  </summary>
    '''  <param name="Extent">Ausdehnung des Layers; ohne Angabe wird die Ausdehnung des Viewers verwendet</param>
    Public Sub AddSelectionLayer(Optional ByVal Extent As TGIS_Extent = Nothing)
        ' The layer is created only once. Later calls do nothing, even when they pass a different
        ' extent.
        If IsNothing(GIS.Get("Selection")) Then
            Dim SelectLayer As New TGIS_LayerVector
            SelectLayer.Name = "Selection"
            If Not IsNothing(Extent) Then
                SelectLayer.Extent = Extent
            Else
                SelectLayer.Extent = GIS.Extent
            End If
            ' A clear area pattern keeps polygons on the layer from covering the map beneath them,
            ' and the layer is hidden from the legend. A single text field "Name" of width 200 is
            ' added.
            SelectLayer.Params.Area.Pattern = TGIS_BrushStyle.Clear
            SelectLayer.HideFromLegend = True
            SelectLayer.AddField("Name", TGIS_FieldType.String, 200, 0)
            GIS.Add(SelectLayer)
        End If

    End Sub
End Class
