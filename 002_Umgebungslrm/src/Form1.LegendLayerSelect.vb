' Fills the layer tab of the main form when a legend entry is selected, and handles the controls
' on that tab. Selecting a layer first hides or disables every layer-dependent control, then
' switches back on only what the layer kind supports (group, pixel, grid, vector or shape), and
' stores the active name in ALayerName. That name is the key into LayerV.LayerListe, which the
' object-type combo, the field-assignment grid menu, the use-in-calculation checkbox and the
' palette combo all read and write back to. The initLegend flag stops the palette handler from
' acting while the palette combo is being refilled. The remaining handlers reorder ListView1 rows
' by drag and drop and re-lay out the scale bar, legend, tab panels and Emission_Tabelle when the
' form or splitter changes size.
#Region "Imports"

Imports Umgebungslärm.Funktionen
Imports Umgebungslärm.Konstanten
Imports TatukGIS.NDK
Imports System
Imports System.IO
Imports System.Drawing.Printing
Imports Eval3
Imports System.Globalization.CultureInfo

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "DEKLARE"

    'Statusmeldungen-------------------------------------------------------------------------------------------
    Private Sub GIS_Legend_OnLayerSelect(sender As Object, e As TatukGIS.NDK.TGIS_LayerEventArgs) Handles GIS_Legend.LayerSelect
        ' Clicking an empty part of the legend gives no layer, and the method returns before
        ' anything is cleared, so the tab keeps showing the previous layer.
        If e.Layer Is Nothing Then
            Exit Sub
        End If

        ' These three lists are emptied for every real layer selection, and nothing in this method
        ' refills them.
        SelectionQuery.AutoCompleteCustomSource.Clear()
        Selection_dB_List.DropDownItems.Clear()
        Query_Layer_List.DropDownItems.Clear()

        Try

            '------------------------------------------------------------------------------
            'Ermitteln des obersten Layers (ist nur bei Gruppenlayer von Bedeutung) und Tabs, Felder und Combos füllen
            Dim strTopLayerName As String = GetTopLayerName(e.Layer)

            ' An empty top-layer name skips all tab updates, leaving only the three lists above
            ' cleared.
            If Len(strTopLayerName) > 0 Then

                ' Reset block: every control that depends on the layer kind is hidden or disabled
                ' here, so each branch below only has to switch on what its kind supports, and a
                ' layer matching no branch keeps this reset state.
                StatusLabel2.Text = ""
                ALayerName = strTopLayerName
                TabPage2.Text = strTopLayerName
                TabPage2.ToolTipText = "Layer: " & strTopLayerName

                LblLayerName.Text = strTopLayerName

                UseInCalculation.Visible = False

                BtnPoint.Enabled = False
                BtnLine.Enabled = False
                BtnPolygon.Enabled = False
                BtnCircle.Enabled = False
                btnEditShp.Enabled = False

                DataGridView1.Visible = False
                ListView1.Visible = False
                Button2.Visible = False


                CheckBox1.Visible = False

                Label4.Visible = False
                ComboBox2.Visible = False
                PictureBox1.Visible = False

                CalculationsToolStripMenuItem.Enabled = False
                ShowTableToolStripMenuItem.Enabled = False
                DBTableToolStripMenuItem.Enabled = False
                DuplicateLayerToolStripMenuItem.Enabled = False

                CmbObjektarten.Items.Clear()
                ' The combo holds only the unassigned entry until a grid or shape branch fills in
                ' the valid types.
                CmbObjektarten.Items.Add(CmbObjTypen.GetObjName(Objektarten.Nicht_Zugewiesen))
                GroupBox1.Visible = False

                'Tab-Infos
                If e.Layer.GetType.BaseType.Name = "TGIS_LayerGroup" Then
                    ' For a group layer, the group's own name replaces the top-layer name in
                    ' ALayerName and the tab title. The shape tab and map selection are cleared,
                    ' and the method returns before any LayerListe lookup, so group layers need no
                    ' entry there. The test looks only at the direct base class name.
                    ALayerName = e.Layer.Name
                    TabPage2.Text = e.Layer.Name
                    SetInfo("", -1)
                    ClearShpTab()
                    DeselectAllShapes()
                    TabPage2.ImageIndex = Objektarten.Nicht_Zugewiesen
                    TextBox1.Text = "Group Layer"
                    Exit Sub
                Else
                    ' The info text is built in order: file info, blank line, extent, then the
                    ' cell width (grids) and scope (vectors) are appended by the branches below.
                    TextBox1.Text = e.Layer.FileInfo + vbNewLine
                    Dim eExtend As TGIS_Extent = e.Layer.Extent()
                    TextBox1.Text += vbNewLine
                    ' Each coordinate is rounded to two decimals, so an XMin of 3512345.678 is
                    ' shown as 3512345.68.
                    TextBox1.Text += "Extent: " & Math.Round(eExtend.XMin, 2) & ", " & Math.Round(eExtend.YMin, 2) & " / " & Math.Round(eExtend.XMax, 2) & ", " & Math.Round(eExtend.YMax, 2)
                    TextBox1.Text += vbNewLine

                    Dim myLayerBild As TGIS_LayerPixel = TryCast(e.Layer, TGIS_LayerPixel)

                    If Not IsNothing(myLayerBild) Then
                        CheckBox1.Visible = True
                        ' The LayerListe indexer is used here without a ContainsKey check, so a
                        ' pixel layer must already be registered; a missing key throws and ends in
                        ' the message box of the Catch below.
                        CheckBox1.Checked = LayerV.LayerListe(ALayerName).WeissIstTransparent
                        GroupBox1.Left = Panel1.Left
                        ' The georeferencing group is placed directly under Panel1 with a 20 pixel
                        ' gap.
                        GroupBox1.Top = Panel1.Top + Panel1.Height + 20
                        GroupBox1.Visible = True
                        ' A NumericUpDown only accepts values within its Minimum and Maximum; an
                        ' extent outside that range throws and lands in the Catch.
                        Image_Left_X_NUD.Value = CType(eExtend.XMin, Decimal)
                        Image_Left_Y_NUD.Value = CType(eExtend.YMin, Decimal)
                        If eExtend.XMax - eExtend.XMin > 0 Or eExtend.YMax - eExtend.YMin > 0 Then
                            ' Width and height are the extent spans, so an extent from X 100 to
                            ' 350 gives a width of 250; if neither span is positive, both fields
                            ' are set to 0.
                            Image_W_NUD.Value = CType(eExtend.XMax - eExtend.XMin, Decimal)
                            Image_H_NUD.Value = CType(eExtend.YMax - eExtend.YMin, Decimal)
                        Else
                            Image_W_NUD.Value = 0
                            Image_H_NUD.Value = 0
                        End If
                    End If

                    Dim myLayerGrd As TGIS_LayerGRD = TryCast(e.Layer, TGIS_LayerGRD)

                    If Not IsNothing(myLayerGrd) Then
                        ' Grid layers replace the unassigned-only list with the grid object types
                        ' and keep the attribute grid and list hidden.
                        CmbObjektarten.Items.Clear()
                        Dim myTypeList As List(Of String) = CmbObjTypen.GetGrdTypList
                        For Each typ As String In myTypeList
                            CmbObjektarten.Items.Add(typ)
                        Next
                        DataGridView1.Visible = False
                        ListView1.Visible = False

                        '30.11.2019
                        Dim myGridInfo As New GridInfo(e.Layer.Path)
                        ' The cell width comes from a GridInfo built from the layer's file path,
                        ' not from the TatukGIS layer object.
                        TextBox1.Text += "Cell-Width: " & myGridInfo.CELLSIZE1.ToString

                        ' initLegend stays True while ComboBox2 is refilled and preselected, so
                        ' ComboBox2_SelectedIndexChanged does not re-apply a palette to the layer;
                        ' it is reset below.
                        initLegend = True

                        ComboBox2.Items.Clear()


                        ' One entry per palette key in FarbDefinitionLK.myDef, in the dictionary's
                        ' enumeration order.
                        For Each pair As KeyValuePair(Of String, FarbDefinitionLärmkarte.FarbDefinition) In FarbDefinitionLK.myDef

                            ComboBox2.Items.Add(pair.Key)

                        Next


                        ' The stored palette is preselected only if it is set and still a known
                        ' key; otherwise the combo has no selected item.
                        If Not IsNothing(LayerV.LayerListe(ALayerName).Farbpalette) Then
                            If FarbDefinitionLK.myDef.ContainsKey(LayerV.LayerListe(ALayerName).Farbpalette) Then
                                ComboBox2.SelectedItem = LayerV.LayerListe(ALayerName).Farbpalette
                            End If
                        End If

                        initLegend = False
                        'End 30.11.2019


                        UseInCalculation.Checked = LayerV.LayerListe(ALayerName).VerwendeInBerechnung
                        ' The palette combo and preview are offered only for the noise-map object
                        ' type.
                        If LayerV.LayerListe(ALayerName).Objektart = Objektarten.Lärmkarte Then
                            Label4.Visible = True
                            ComboBox2.Visible = True
                            PictureBox1.Visible = True
                        End If

                        ' Only terrain grids get the use-in-calculation checkbox.
                        If LayerV.LayerListe(ALayerName).Objektart = Objektarten.Gelände Then
                            SetUseInCalculationBox(True)
                            UseInCalculation.Visible = True
                        End If
                    End If

                    'Feldzuordnung + Layerinfo
                    Dim myLayerVec As TGIS_LayerVector = TryCast(e.Layer, TGIS_LayerVector)
                    If Not IsNothing(myLayerVec) Then

                        ' Any vector layer gets the attribute grid, list and table menus. Shape
                        ' layers also get the shape object types, the checkbox and digitizing
                        ' buttons matching their default shape type; other vector layers keep the
                        ' unassigned-only type list.
                        Dim myLayerShp As TGIS_LayerSHP = TryCast(e.Layer, TGIS_LayerSHP)
                        If Not IsNothing(myLayerShp) Then
                            CmbObjektarten.Items.Clear()
                            Dim myTypeList As List(Of String) = CmbObjTypen.GetShpTypList
                            For Each typ As String In myTypeList
                                CmbObjektarten.Items.Add(typ)
                            Next
                            UseInCalculation.Visible = True
                            SetDigButtons(myLayerShp.DefaultShapeType)
                        End If
                        DataGridView1.Visible = True
                        ListView1.Visible = True
                        CalculationsToolStripMenuItem.Enabled = True
                        ShowTableToolStripMenuItem.Enabled = True
                        DBTableToolStripMenuItem.Enabled = True
                        DuplicateLayerToolStripMenuItem.Enabled = True
                        DBTableToolStripMenuItem.Enabled = True

                        'Übersetzung  ----------------------------------------------------------
                        DataGridView1.Visible = True
                        ListView1.Visible = True

                        Button2.Visible = True

                        ' This branch checks ContainsKey, so unregistered vector layers still show
                        ' their grid and list but keep the reset checkbox state.
                        If LayerV.LayerListe.ContainsKey(ALayerName) Then

                            Dim aOT As Objektarten = LayerV.LayerListe(ALayerName).Objektart
                            ' Contour lines and height points call SetUseInCalculationBox with
                            ' True, every other type with False.
                            If aOT = Objektarten.Höhenlinien Or aOT = Objektarten.Hoehenpunkte Then
                                SetUseInCalculationBox(True)
                            Else
                                SetUseInCalculationBox(False)
                            End If

                            If aOT = Objektarten.Nicht_Zugewiesen Then UseInCalculation.Visible = False

                            ' Setting Checked raises UseInCalculation_CheckedChanged only when the
                            ' value changes, and that handler writes the same value back to the
                            ' layer entry.
                            UseInCalculation.Checked = LayerV.LayerListe(ALayerName).VerwendeInBerechnung
                        End If


                        'DBFelder mit Typen im DataGrid anzeigen
                        If TabControl1.TabPages.ContainsKey("Tabelle") Then
                            ' The "Tabelle" tab is removed so a table from the previously selected
                            ' layer is not left open.
                            TabControl1.TabPages.RemoveByKey("Tabelle")
                        End If

                        '###################################################################
                        ErstelleLayerEigenschaften(ALayerName)
                        '###################################################################


                        'Selection
                        Dim strScope As String = myLayerVec.Scope

                        ' A non-empty scope puts "(Scope!)" in front of the tab title and appends
                        ' the scope to the info text. SelectionQuery follows the scope only while
                        ' the ScopeToolStripMenuItem1 option is checked, and is cleared under the
                        ' same condition when there is no scope.
                        If strScope.Length > 0 Then

                            If ScopeToolStripMenuItem1.Checked = True Then
                                SelectionQuery.Text = myLayerVec.Scope
                            End If

                            TabPage2.Text = "(Scope!) " + strTopLayerName
                            TextBox1.Text += vbNewLine
                            TextBox1.Text += "Scope: " & strScope
                        Else
                            TabPage2.Text = strTopLayerName
                            If ScopeToolStripMenuItem1.Checked = True Then
                                SelectionQuery.Text = ""
                            End If
                        End If

                    End If

                    If LayerV.LayerListe.ContainsKey(ALayerName) Then
                        ' Setting SelectedItem to the stored type can raise
                        ' CmbObjektarten_SelectedIndexChanged, which then finds the same type and
                        ' returns without changes.
                        CmbObjektarten.SelectedItem = CmbObjTypen.GetObjName(LayerV.LayerListe(ALayerName).Objektart)
                        ' The Objektarten value is used directly as the tab's image index, so the
                        ' tab image list is ordered by the enum values.
                        TabPage2.ImageIndex = LayerV.LayerListe(ALayerName).Objektart
                        LayerKomment.Text = LayerV.LayerListe(ALayerName).Kommentar
                    End If

                End If

                '------------------------------------------------------------------------------

            End If
            Exit Sub
        Catch ex As Exception
            ' Any exception from the lookups or control values is only shown; the controls keep
            ' whatever partial state they reached.
            MsgBox(ex.Message)
        End Try

    End Sub

    'ComboBox Objektart--------------------------------------------------------------------------------------
    Private Sub CmbObjektarten_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles CmbObjektarten.DrawItem
        ' An index of -1 means no item to draw, such as an empty combo.
        If e.Index = -1 Then Exit Sub
        Dim firstItem As String = CmbObjektarten.Items(e.Index).ToString
        ' The CmbObjTypen indexer maps the display name back to its object type, whose number is
        ' also the image index into ImageList2.
        Dim image_index As Integer = CmbObjTypen(firstItem)
        e.DrawFocusRectangle()
        If e.State = 785 Then '785 = Focus, NoAccelerator, NoFocusRect, Selected
            e.Graphics.FillRectangle(Brushes.Blue, e.Bounds)
            ' The text x-position is twice the icon width in absolute pixels, so with 16 pixel
            ' icons the text starts at x = 32, to the right of the icon drawn at e.Bounds.X.
            e.Graphics.DrawString(firstItem, e.Font, Brushes.White, New Point(ImageList2.Images(image_index).Width * 2, e.Bounds.Y))
        Else
            e.Graphics.FillRectangle(Brushes.White, e.Bounds)
            e.Graphics.DrawString(firstItem, e.Font, Brushes.Black, New Point(ImageList2.Images(image_index).Width * 2, e.Bounds.Y))
        End If
        ' The icon is drawn last so the background fill does not cover it.
        e.Graphics.DrawImage(ImageList2.Images(image_index), New System.Drawing.Point(e.Bounds.X, e.Bounds.Y))
    End Sub

    Private Sub CmbObjektarten_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmbObjektarten.SelectedIndexChanged
        ' ALayerName is Nothing until a layer has been selected in the legend.
        If IsNothing(ALayerName) Then Exit Sub
        Dim atLayerType As String
        If LayerV.LayerListe.ContainsKey(ALayerName) Then
            ' The handler branches on the TatukGIS class name of the layer, since shape and grid
            ' layers allow different object types.
            atLayerType = GetTatukLayerType(ALayerName)
            Dim atLayer As New Layer
            Dim val As Objektarten
            Dim strName As String
            Select Case atLayerType
                Case "TGIS_LayerSHP"
                    ' If the chosen type equals the stored one, the handler returns. This also
                    ' ends the re-entry that occurs when the code below resets SelectedItem to the
                    ' stored type.
                    val = CmbObjTypen(CmbObjektarten.SelectedItem.ToString)
                    If LayerV.LayerListe(ALayerName).Objektart = val Then '"Nicht Zugewiesen" wird übergangen. Deshalb wird "val" zum verarbeiten weitergeleitet.
                        Exit Sub
                    Else
                        ' For a type not valid for shape layers, the combo is first set back to
                        ' the stored type (that re-entry returns at the equality check), and then
                        ' the message is shown.
                        If CmbObjTypen.ObjIsShpType(val) = False Then
                            strName = CmbObjTypen.GetObjName(val)
                            CmbObjektarten.SelectedItem = CmbObjTypen.GetObjName(LayerV.LayerListe(ALayerName).Objektart)
                            MsgBox("The object type -" + strName + "- is not valid for shp-layer!", vbCritical)
                            Exit Sub

                        ElseIf LayerV.LayerListe(ALayerName).Objektart = Objektarten.Nicht_Zugewiesen Then
                            ' Moving from unassigned to a type is accepted without asking, since
                            ' there is no field assignment to lose.
                            LayerV.LayerListe(ALayerName).Objektart = val
                            UseInCalculation.Visible = True
                        Else
                            ' Switching between two assigned types asks first. Yes clears the
                            ' field assignment and the calculation flag and stores the new type;
                            ' No sets the combo back. Both answers rebuild the property grid
                            ' through ErstelleLayerEigenschaften.
                            If LayerV.LayerListe(ALayerName).Objektart <> val Then
                                If MsgBox("Delete actual settings?", vbYesNo) = vbYes Then
                                    LayerV.LayerListe(ALayerName).FeldZuordnung.Clear()
                                    LayerV.LayerListe(ALayerName).Objektart = val
                                    LayerV.LayerListe(ALayerName).VerwendeInBerechnung = False
                                    UseInCalculation.Checked = False

                                    '###############################################################################
                                    ErstelleLayerEigenschaften(ALayerName)
                                    '###############################################################################

                                Else
                                    CmbObjektarten.SelectedItem = CmbObjTypen.GetObjName(LayerV.LayerListe(ALayerName).Objektart)
                                    '###############################################################################
                                    ErstelleLayerEigenschaften(ALayerName)
                                    '###############################################################################

                                End If
                                UseInCalculation.Visible = True 'Neu 08.11.2019

                            End If
                        End If
                        'Label Digitalisierungsbuttons
                        TabPage2.ImageIndex = LayerV.LayerListe(ALayerName).Objektart
                        ' The tab icon and ListView1 are refreshed from the layer entry after any
                        ' accepted or rejected change.
                        InitListView1(ALayerName)
                    End If

                Case "TGIS_LayerGRD"
                    ' Same rules as the shape branch, checked against the grid type list, but the
                    ' checkbox visibility is left unchanged.
                    val = CmbObjTypen(CmbObjektarten.SelectedItem.ToString)
                    If LayerV.LayerListe(ALayerName).Objektart = val Then '"Nicht Zugewiesen" wird übergangen. Deshalb wird "val" zum verarbeiten weitergeleitet.
                        Exit Sub
                    Else
                        If CmbObjTypen.ObjIsGrdType(val) = False Then
                            strName = CmbObjTypen.GetObjName(val)
                            CmbObjektarten.SelectedItem = CmbObjTypen.GetObjName(LayerV.LayerListe(ALayerName).Objektart)
                            MsgBox("The object type -" + strName + "- is not valid for grd-layer!", vbCritical)
                            Exit Sub
                        ElseIf LayerV.LayerListe(ALayerName).Objektart = Objektarten.Nicht_Zugewiesen Then
                            LayerV.LayerListe(ALayerName).Objektart = val
                        Else
                            If LayerV.LayerListe(ALayerName).Objektart <> val Then
                                If MsgBox("Delete actual settings?", vbYesNo) = vbYes Then
                                    LayerV.LayerListe(ALayerName).FeldZuordnung.Clear()
                                    LayerV.LayerListe(ALayerName).Objektart = val
                                    LayerV.LayerListe(ALayerName).VerwendeInBerechnung = False
                                    UseInCalculation.Checked = False
                                    '###############################################################################
                                    ErstelleLayerEigenschaften(ALayerName)
                                    '###############################################################################

                                Else
                                    CmbObjektarten.SelectedItem = CmbObjTypen.GetObjName(LayerV.LayerListe(ALayerName).Objektart)
                                    '###############################################################################
                                    ErstelleLayerEigenschaften(ALayerName)
                                    '###############################################################################
                                End If
                            End If
                        End If
                        'Label Digitalisierungsbuttons
                        TabPage2.ImageIndex = LayerV.LayerListe(ALayerName).Objektart
                        InitListView1(ALayerName)
                    End If
                Case Else
                    ' Layers that are neither shape nor grid can only stay unassigned: any choice
                    ' is set back, and a message appears only when something other than unassigned
                    ' was chosen.
                    Dim anObjekt As Objektarten = CmbObjTypen(CmbObjektarten.SelectedItem.ToString)
                    CmbObjektarten.SelectedItem = CmbObjTypen.GetObjName(LayerV.LayerListe(ALayerName).Objektart)
                    If anObjekt <> Objektarten.Nicht_Zugewiesen Then
                        MsgBox("No object type available for this layer!", vbCritical)
                    End If
            End Select

        End If
    End Sub


    Private Sub ListView1_DragDrop(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragDrop
        ' Moves the selected rows to the row under the drop point; a drop outside any row does
        ' nothing.
        If ListView1.SelectedItems.Count = 0 Then Exit Sub
        Dim point As Point = ListView1.PointToClient(New Point(e.X, e.Y))
        Dim dragToItem As ListViewItem = ListView1.GetItemAt(point.X, point.Y)
        If dragToItem Is Nothing Then Exit Sub
        Dim dropIndex As Integer = dragToItem.Index
        Dim i As Integer
        ' Hinzufügen aller ausgewählten Items in das ListView_Ergebnisse
        Dim myItems(ListView1.SelectedItems.Count) As ListViewItem
        For i = 0 To ListView1.SelectedItems.Count - 1
            ' The selected items are copied into an array first because removing items changes
            ' SelectedItems while the loop runs; the loop bounds are evaluated once.
            myItems(i) = ListView1.SelectedItems.Item(i)
        Next
        ' Löschen der ausgewählten Items aus dem ListView_Items
        For i = 0 To ListView1.SelectedItems.Count - 1
            With myItems(i)
                Dim insertIndex As Integer = dropIndex
                ' Dropping onto one of the moved items stops at that point, and moves already done
                ' stay in place.
                If .Index = insertIndex Then
                    Exit Sub
                ElseIf .Index < insertIndex Then
                    ' An item above the target is inserted one past the drop index, because its
                    ' original still sits above until removed. Example: rows A,B,C,D, dragging A
                    ' onto C inserts a copy at 3 (A,B,C,A',D), and removing A leaves B,C,A',D.
                    insertIndex += 1
                Else
                    ' Items below the target go to dropIndex + i, so several moved items keep
                    ' their relative order.
                    insertIndex = dropIndex + i
                End If
                ' Insert the item in the specified location.
                ' Create a copy (clone) of the dragged item
                Dim insertitem As ListViewItem = CType(.Clone, ListViewItem)
                ' A clone is inserted and the original removed, since one ListViewItem cannot sit
                ' in the list twice.
                ListView1.Items.Insert(insertIndex, insertitem)
                ListView1.Items.Remove(myItems(i))
            End With
        Next
    End Sub

    Private Sub ListView1_DragEnter(sender As Object, e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter
        Dim i As Integer
        ' The move effect is granted only when the drag carries ListView1's selected-items
        ' collection, which ListView1_ItemDrag passes; any other drag keeps the default effect and
        ' cannot be dropped.
        For i = 0 To e.Data.GetFormats().Length - 1

            If e.Data.GetFormats()(i).Equals("System.Windows.Forms.ListView+SelectedListViewItemCollection") Then
                e.Effect = DragDropEffects.Move
            End If
        Next
    End Sub

    Private Sub ListView1_ItemDrag(sender As Object, e As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag
        Try
            ' Exceptions while the drag runs are ignored, for the reason given in the comment
            ' below.
            ListView1.DoDragDrop(ListView1.SelectedItems, DragDropEffects.Move)
        Catch ex As Exception
            'Exceptionfehler auf grund des Datumformats, wenn lokale Einstellung (deutsch) geändert.
        End Try
    End Sub

    Private Sub DataGridView1_CellClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellClick
        If e.ColumnIndex() = 1 Then
            Dim comboColumn As New DataGridViewComboBoxColumn
        End If
    End Sub

    Private Sub DataGridView1_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DataGridView1.MouseDown
        ' The right-click menu opens only for a registered layer with an assigned object type.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If LayerV.LayerListe.Count = 0 Then Exit Sub
            If Not LayerV.LayerListe.ContainsKey(ALayerName) Then Exit Sub
            If LayerV.LayerListe(ALayerName).Objektart = Objektarten.Nicht_Zugewiesen Then Exit Sub
            Dim hti As DataGridView.HitTestInfo = DataGridView1.HitTest(e.Location.X, e.Location.Y)
            Dim cell As DataGridViewCell
            If hti.Type = DataGridViewHitTestType.Cell Then
                cell = DataGridView1.Rows(hti.RowIndex).Cells(hti.ColumnIndex)
                ' A right-click on an unselected cell makes it the only selection, so the menu
                ' acts on the clicked cell.
                If cell.Selected = False Then
                    DataGridView1.ClearSelection()
                    cell.Selected = True
                End If

                ' Column 0 holds the database field names, which cannot be assigned, so no menu is
                ' shown there.
                If cell.ColumnIndex = 0 Then
                    Exit Sub
                End If

                AuswahlMenu.Items.Clear()

                ' The menu is rebuilt on every click from the layer's available fields and
                ' attributes.
                InitContextMenu(LayerV.LayerListe(ALayerName).GetVerfügbareFelder, LayerV.LayerListe(ALayerName).GetAttribute)

                AuswahlMenu.Show(DataGridView1, e.Location)

            End If
        End If


    End Sub

    ''' <summary>
    ''' Applies the chosen menu entry to every selected cell. The cell's previous attribute name is
    ''' dropped from FeldZuordnung first, "&lt;-" leaves the cell empty, and any other entry maps
    ''' that attribute to a dBFeld holding the row's column-0 field name and row index.
    ''' </summary>
    Private Sub ContextMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim tsmi As System.Windows.Forms.ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        Dim c As DataGridViewCell
        For Each c In DataGridView1.SelectedCells

            Dim myAlt As String

            myAlt = CType(c.Value, String)

            If Not myAlt Is Nothing Then
                If LayerV.LayerListe(ALayerName).FeldZuordnung.ContainsKey(myAlt) Then
                    LayerV.LayerListe(ALayerName).FeldZuordnung.Remove(myAlt)
                End If
            End If

            If tsmi.Text = "<-" Then
                c.Value = ""
                If Not myAlt Is Nothing Then
                    If LayerV.LayerListe(ALayerName).FeldZuordnung.ContainsKey(myAlt) Then
                        LayerV.LayerListe(ALayerName).FeldZuordnung.Remove(myAlt)
                    End If
                End If
            Else

                Dim df As New dBFeld
                df.Feldname = DataGridView1.Rows(c.RowIndex).Cells(0).Value
                df.Index = c.RowIndex

                Dim vecLayer As TGIS_LayerVector = CType(GIS.Get(ALayerName), TGIS_LayerVector)
                Dim Feldindex = vecLayer.FindField(df.Feldname)

                ' An attribute of string type may only be mapped to a string field of the layer;
                ' the field type is looked up by name through FindField.
                If LayerV.LayerListe(ALayerName).GetAttribute(tsmi.Text).FeldTyp = TatukGIS.NDK.TGIS_FieldType.String Then
                    If (vecLayer.FieldInfo(Feldindex).FieldType) = TatukGIS.NDK.TGIS_FieldType.String Then
                        c.Value = tsmi.Text
                        LayerV.LayerListe(ALayerName).SetFeldZuordnung(tsmi.Text) = df
                    Else
                        MsgBox("Field-Type must be String!", vbCritical)
                    End If
                Else
                    c.Value = tsmi.Text
                    LayerV.LayerListe(ALayerName).SetFeldZuordnung(tsmi.Text) = df
                End If

            End If

        Next
        ' ListView1 is refreshed once after all selected cells are handled.
        InitListView1(ALayerName)
    End Sub

    Private Sub UseInCalculation_CheckedChanged(sender As Object, e As System.EventArgs) Handles UseInCalculation.CheckedChanged
        If IsNothing(ALayerName) Then Exit Sub
        ' Keeps the layer entry in step with the checkbox, including changes made in code when a
        ' layer is selected.
        LayerV.LayerListe(ALayerName).VerwendeInBerechnung = UseInCalculation.Checked
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The automatic assignment runs first, and the property grid is rebuilt afterwards to show
        ' its result.
        Call TryToAssociate(ALayerName)
        ErstelleLayerEigenschaften(ALayerName)
    End Sub

    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' Skipped while the combo is being filled on layer selection, and applied only to
        ' noise-map layers.
        If initLegend = False Then

            If LayerV.LayerListe(ALayerName).Objektart = Objektarten.Lärmkarte Then

                SetNewPalette(ALayerName, ComboBox2.SelectedItem.ToString)
                ' The palette name is stored so the next selection of this layer preselects it.
                LayerV.LayerListe(ALayerName).Farbpalette = ComboBox2.SelectedItem.ToString

                PictureBox1.Refresh()
            End If
        End If

    End Sub

    Private Sub ComboBox2_MouseEnter(sender As System.Object, e As System.EventArgs) Handles ComboBox2.MouseEnter
        ' Hover or focus shows the palette preview at 400 pixels high; picFocus records that it is
        ' showing, and Refresh forces a repaint.
        PictureBox1.Height = 400
        PictureBox1.Visible = True
        picFocus = True
        PictureBox1.Refresh()
    End Sub

    Private Sub ComboBox2_MouseLeave(sender As System.Object, e As System.EventArgs) Handles ComboBox2.MouseLeave
        ' Leaving with the mouse hides the preview even if the combo still has focus, and losing
        ' focus hides it even under the mouse.
        PictureBox1.Visible = False
        picFocus = False
        PictureBox1.Refresh()
    End Sub

    Private Sub ComboBox2_GotFocus(sender As Object, e As System.EventArgs) Handles ComboBox2.GotFocus
        PictureBox1.Height = 400
        PictureBox1.Visible = True
        picFocus = True
        PictureBox1.Refresh()
    End Sub

    Private Sub ComboBox2_LostFocus(sender As Object, e As System.EventArgs) Handles ComboBox2.LostFocus
        PictureBox1.Visible = False
        picFocus = False
        PictureBox1.Refresh()
    End Sub

    Private Sub Form1_LocationChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.LocationChanged
        ' Emission_Tabelle is laid out again in its current view mode when the form moves, but
        ' only while it is visible.
        If Emission_Tabelle.Visible Then
            Emission_Tabelle.SetView(Emission_Tabelle.Actual_View_Mode)
        End If

    End Sub

    Private Sub Form1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The scale bar is kept at the map's bottom right, 25 pixels from the edges when map
        ' scrollbars are enabled and 10 pixels otherwise.
        If My.Settings.Options_Map_Scrollbars = True Then
            TgiS_ControlScale1.Left = (GIS.Right - TgiS_ControlScale1.Width - 25)
            TgiS_ControlScale1.Top = (GIS.Top + GIS.Height - TgiS_ControlScale1.Height - 25)
        Else
            TgiS_ControlScale1.Left = (GIS.Right - TgiS_ControlScale1.Width - 10)
            TgiS_ControlScale1.Top = (GIS.Top + GIS.Height - TgiS_ControlScale1.Height - 10)
        End If

        If Emission_Tabelle.Visible Then

            Emission_Tabelle.SetView(Emission_Tabelle.Actual_View_Mode)

        End If

        Try
            ' The old Graphics object is disposed before a new one is created for the resized map.
            If g IsNot Nothing Then g.Dispose()
            g = GIS.CreateGraphics
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    Private Sub TabPage2_Resize(sender As System.Object, e As System.EventArgs) Handles TabPage2.Resize
        ' The grid and list fill the tab except for a 110 pixel band.
        DataGridView1.Height = TabPage2.Height - 110
        ListView1.Height = TabPage2.Height - 110
    End Sub

    Private Sub SplitContainer1_Resize(sender As Object, e As System.EventArgs) Handles SplitContainer1.Resize

        ' Legend and Panel2 are 10 pixels narrower than the splitter's second panel, and the shape
        ' info tab is 5 pixels narrower again. Panel2 takes the height left under the legend minus
        ' 35 pixels.
        Dim iDev As Integer = SplitContainer1.Panel2.Width - 10

        GIS_Legend.Width = iDev
        Panel2.Width = iDev

        Panel2.Height = SplitContainer1.Height - GIS_Legend.Height - 35

        TabShpInfo.Width = iDev - 5

        TabShpInfo.Height = Panel2.Height - 80


        If Emission_Tabelle.Visible Then
            Emission_Tabelle.SetView(Emission_Tabelle.Actual_View_Mode)
        End If


    End Sub

    Private Sub SplitContainer1_SplitterMoved(sender As Object, e As System.Windows.Forms.SplitterEventArgs) Handles SplitContainer1.SplitterMoved
        ' Moving the splitter runs the same layout as a resize.
        SplitContainer1_Resize(sender, e)

    End Sub

#End Region

End Class
