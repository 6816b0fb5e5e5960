' Implements the main form's toolbar: buttons that put the GIS viewer into digitizing, selection,
' measuring or geometry-editing modes, plus the transformation and attribute-query tools. Most
' tool buttons follow the same order: they end any active digitizing through Escape, check their
' own button, switch GIS to Edit mode with a cursor, and raise one shared flag such as DigPoint,
' DigRect or LinealAnf that records which tool is active. Transformations work in two steps: a
' drop-down relabels the two input boxes for the chosen operation, and BtnTransformOK_Click parses
' those boxes and passes the values to Funktionen.TatukTransformation, applied to selected or to
' all shapes according to the SelectedShapes/AllShapes pair. Scope_Select stores each query in the
' active layer's QueryList and then either selects the matching shapes or sets them as the layer's
' display scope.
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports devDept.Eyeshot
Imports System.Runtime.InteropServices

Imports TatukGIS.NDK


Partial Public Class Form1
   Inherits System.Windows.Forms.Form


   ''' <summary>
   ''' Starts point digitizing, the same way BtnLine_Click starts line digitizing.
   ''' </summary>
   Private Sub BtnPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPoint.Click

      ' Escape runs only when the active layer is not an Immissionspunkte layer and cmbShpId lists
      ' more than its leading "All" entry, so at least one shape uid is listed. A point layer
      ' keeps its listed selection.
      If LayerV.LayerListe(ALayerName).Objektart <> Objektarten.Immissionspunkte And cmbShpId.Items.Count > 1 Then
         Escape()
      End If

      BtnPoint.Checked = True
      GIS.Mode = TGIS_ViewerMode.Edit
      GIS.Cursor = Windows.Forms.Cursors.Cross
      ' DigPoint records that point digitizing is active, and GIS_Legend stays disabled while the
      ' tool runs.
      DigPoint = True
      GIS_Legend.Enabled = False

   End Sub

   Private Sub BtnLine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnLine.Click

      ' Same rule as for points, but a SenkrechteFlächenquelle layer keeps its listed selection
      ' when a line is digitized.
      If LayerV.LayerListe(ALayerName).Objektart <> Objektarten.SenkrechteFlächenquelle And cmbShpId.Items.Count > 1 Then

         Escape()

      End If

      BtnLine.Checked = True
      GIS.Mode = TGIS_ViewerMode.Edit
      GIS.Cursor = Windows.Forms.Cursors.Cross
      DigLine = True
      GIS_Legend.Enabled = False

   End Sub

   Private Sub BtnPolygon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPolygon.Click

      'Falls Shapes aktiv, wird EndEdit aufgerufen.
      Escape()

      BtnPolygon.Checked = True
      GIS.Mode = TGIS_ViewerMode.Edit
      GIS.Cursor = Windows.Forms.Cursors.Cross
      DigPolygon = True
      GIS_Legend.Enabled = False

   End Sub

   ''' <summary>
   ''' Circle input needs a center and a radius, so the three toolbar text boxes are shown and the
   ''' radius box gets focus for typing.
   ''' </summary>
   Private Sub TBtnCircle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCircle.Click

      'Falls Shapes aktiv, wird EndEdit aufgerufen.
      Escape()

      BtnCircle.Checked = True
      GIS.Mode = TGIS_ViewerMode.Edit
      GIS.Cursor = Windows.Forms.Cursors.Cross
      TSTBx_CircleX.Visible = True
      TSTBx_CircleY.Visible = True
      TSTBx_Circle_Rad.Visible = True
      TSTBx_Circle_Rad.Focus()

      DigCircle = True
      GIS_Legend.Enabled = False

   End Sub

   ''' <summary>
   ''' Starts a rectangle selection. The user is asked to confirm only when digitizing is already
   ''' active, and answering No leaves that digitizing untouched.
   ''' </summary>
   Private Sub BtnRectangle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRectangle.Click

      If DigAktiv AndAlso MsgBox("Digitalisierung abbrechen?", vbYesNo) = MsgBoxResult.No Then Exit Sub

      Escape()

      ' The "Selection" layer must exist before its Extent is set below, so it is created over the
      ' current view extent if it is missing.
      If IsNothing(GIS.Get("Selection")) Then AddSelectionLayer(GIS.Extent)

      BtnRectangle.Checked = True
      GIS.Mode = TGIS_ViewerMode.Edit
      GIS.Cursor = Cursors.Cross
      DigRect = True

      ' Auswahl.AuswahlR marks this drag as a shape-selection rectangle, as opposed to the
      ' RasterAuswahl set by TBtnRaster_Click.
      Auswahl.AuswahlR = True

      ' The selection layer's extent is reset to the current view, and RecalcExtent is then called
      ' so the layer's stored extent is recomputed.
      GIS.Get("Selection").Extent = GIS.Extent
      GIS.Get("Selection").RecalcExtent()


   End Sub

   Private Sub ToolStripButton17_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEditShp.Click


      ' The edit-shape button has no logic of its own: it raises ToolStripButton19's click
      ' handler.
      ToolStripButton19.PerformClick()


   End Sub


   Private Sub BtnEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEditUndo.Click

      GIS.Editor.Undo()
      ' After an undo, the Redo button is enabled exactly when the editor reports a step that can
      ' be redone.
      If GIS.Editor.CanRedo Then
         BtnEditRedo.Enabled = True
      Else
         BtnEditRedo.Enabled = False
      End If

   End Sub

   Private Sub BtnEditRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEditRedo.Click

      GIS.Editor.Redo()

      ' The Redo button is updated the same way after a redo, so it becomes disabled once the redo
      ' history is used up.
      If GIS.Editor.CanRedo Then
         BtnEditRedo.Enabled = True
      Else
         BtnEditRedo.Enabled = False
      End If

   End Sub

   Private Sub BtnEditUndoAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEditUndoAll.Click

      ' Do...Loop While calls Undo once before testing CanUndo, then repeats until the editor has
      ' nothing left to undo.
      Do

         GIS.Editor.Undo()

      Loop While GIS.Editor.CanUndo = True


   End Sub

   Private Sub BtnEditOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnEditOK.Click

      end_GeometrieBearbeiten()

   End Sub

   ''' <summary>
   ''' Closes a geometry-edit session: EndEdit commits the edited shape, the viewer returns to
   ''' Select mode, and the four edit-session buttons are hidden. It is called from the OK button.
   ''' </summary>
   Sub end_GeometrieBearbeiten()

      GIS.Editor.EndEdit()
      EditingShape = False
      GIS.Mode = TGIS_ViewerMode.Select
      btnEditShp.Checked = False
      BtnEditUndo.Visible = False
      BtnEditRedo.Visible = False
      BtnEditUndoAll.Visible = False
      BtnEditOK.Visible = False

   End Sub

   Private Sub TBtnRaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBtnRaster.Click

      ' Unlike BtnRectangle_Click, this handler calls Escape only after a Yes answer. When no
      ' digitizing is active, no Escape is called here at all.
      If DigAktiv Then
         Select Case MsgBox("Digitalisierung abbrechen?", vbYesNo)
            Case Is = vbYes : Escape()
            Case Is = vbNo : Exit Sub
         End Select
      End If

      TBtnRaster.Checked = True
      If IsNothing(GIS.Get("Selection")) Then AddSelectionLayer(GIS.Extent)

      GIS.Mode = TGIS_ViewerMode.Edit
      GIS.Cursor = Windows.Forms.Cursors.Cross
      DigRect = True

      ' RasterAuswahl marks the rectangle as a raster selection. The flags DigRect and the
      ' Selection layer setup are shared with the rectangle tool.
      Auswahl.RasterAuswahl = True

      GIS.Get("Selection").Extent = GIS.Extent
      GIS.Get("Selection").RecalcExtent()

   End Sub

   ''' <summary>
   ''' Starts the tool flagged by LinealAnf after the same cancel-digitizing prompt, using an arrow
   ''' cursor instead of the cross used by the other tools.
   ''' </summary>
   Private Sub ToolStripButton14_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton14.Click

      If DigAktiv Then
         Select Case MsgBox("Digitalisierung abbrechen?", vbYesNo)
            Case Is = vbYes : Escape()
            Case Is = vbNo : Exit Sub
         End Select
      End If

      ToolStripButton14.Checked = True
      GIS.Mode = TGIS_ViewerMode.Edit
      GIS.Cursor = Windows.Forms.Cursors.Arrow
      LinealAnf = True

   End Sub

   Private Sub ToolStripButton26_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton26.Click

      ' The test compares the name of the layer's immediate base class. A layer class derived
      ' directly from TGIS_LayerVector passes, while a class one level further down would fail and
      ' show the message instead.
      If GIS.Get(ALayerName).GetType.BaseType.Name = "TGIS_LayerVector" Then

         GIS.Mode = TGIS_ViewerMode.Edit
         GIS.Cursor = Cursors.Cross

         If IsNothing(GIS.Get("Selection")) Then AddSelectionLayer(GIS.Extent)

         If Not IsNothing(GIS.Get("Selection")) Then

            Dim LayerVector As TGIS_LayerVector = CType(GIS.Get("Selection"), TGIS_LayerVector)
            ' The Selection layer is emptied before splitting: FindFirst with an empty query over
            ' the layer's own extent visits every shape, and each one is deleted before FindNext
            ' moves on.
            Dim Shape As TGIS_Shape = LayerVector.FindFirst(LayerVector.Extent, "", Nothing, "", True)
            Do While Not IsNothing(Shape)
               Shape.Delete()
               Shape = LayerVector.FindNext()
            Loop
            GIS.Update()
         End If

         ToolStripButton26.Checked = True
         ' DigSplitLine is set after the old selection geometry is cleared, so the split tool
         ' starts on an empty Selection layer.
         DigSplitLine = True

      Else
         MsgBox("Plesae select Vector-Layer first!", vbInformation)
      End If
   End Sub

   Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click

      ' Opening a project reuses the File menu item's handler.
      OpenToolStripMenuItem.PerformClick()

   End Sub

   Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click

      SaveProject()

   End Sub

   Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click

      MsgBox("ToDo", vbOKOnly)

   End Sub

   Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click

      ' Copies the current map view to the clipboard through the viewer's PrintClipboard.
      GIS.PrintClipboard()

   End Sub

   ''' <summary>
   ''' Pastes an enhanced metafile from the clipboard into PictureBox1 through the Win32 clipboard
   ''' wrappers in Funktionen.
   ''' </summary>
   Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click

      Dim enhmetafile As Metafile
      Dim BSA As IntPtr

      ' Clipboard queries are made only after OpenClipboard succeeds, and CloseClipboard is called
      ' only on that same path, so each open is matched by one close.
      If Funktionen.OpenClipboard(Me.Handle) Then
         If Funktionen.IsClipboardFormatAvailable(Funktionen.CF_ENHMETAFILE) Then
            BSA = Funktionen.GetClipboardData(Funktionen.CF_ENHMETAFILE)
            ' A zero handle means the clipboard returned no data, and PictureBox1 keeps its
            ' previous image.
            If Not BSA.Equals(New System.IntPtr(0)) Then
               enhmetafile = New Metafile(BSA, True)
               PictureBox1.Image = enhmetafile
            End If
         End If
         Funktionen.CloseClipboard()
      End If

   End Sub

   Private Sub ToolStripButton18_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButton18.Click

      Dim Ext As TGIS_Extent

      ' The visible extent is saved before the print preview opens and written back afterwards, so
      ' the map shows the same view after the dialog closes.
      Ext = GIS.VisibleExtent
      PrintPreview.PrintExtent = GIS.VisibleExtent
      PrintPreview.ShowDialog()
      GIS.VisibleExtent = Ext
      GIS.Update()
   End Sub

   Private Sub BtnUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnUndo.Click

      ' This is the project-level undo in Undo.doUndo, separate from the geometry editor's undo
      ' stack used by BtnEditUndo.
      Undo.doUndo()

   End Sub

   Private Sub ToolStripButton16_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton16.Click


   End Sub

   Private Sub ToolStripButton13_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton13.Click

      SinglePointToolStripMenuItem.PerformClick()

   End Sub

   ''' <summary>
   ''' Configures the transformation inputs for the chosen menu item. BtnTransformOK_Click later
   ''' branches on which Transform item is Checked.
   ''' </summary>
   Private Sub TransformationFunctionsBtn_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles TransformationFunctionsBtn.DropDownItemClicked

      'Remove all Checks
      TransformMove.Checked = False
      TransformRotate.Checked = False
      TransformScale.Checked = False
      TransformTransformationMatrix.Checked = False
      TransformSimplify.Checked = False
      TransformSmooth.Checked = False

      'Set text of transformation button name to selected menu item:
      TransformationFunctionsBtn.Text = e.ClickedItem.Text

      'Select transformation function
      TransformTBox1.Width = 50
      TransformTBox2.Width = 50


      Select Case e.ClickedItem.Name
         Case TransformMove.Name
            ToolStripLabel1.Text = "dX:"
            ToolStripLabel2.Text = "dY:"
            ToolStripLabel1.Visible = True
            TransformTBox1.Visible = True
            TransformTBox1.Text = ""
            TransformTBox1.ToolTipText = ""
            ToolStripLabel2.Visible = True
            TransformTBox2.Visible = True
            TransformTBox2.Text = ""

         Case TransformRotate.Name
            ' The rotate case sets only the label text and hides the second input. Box 1 keeps
            ' whatever visibility and text it had before.
            If Sprache = Sprachen.deutsch Then
               ToolStripLabel1.Text = "Winkel:"
            Else
               ToolStripLabel1.Text = "Angle:"
            End If
            ToolStripLabel2.Visible = False
            TransformTBox2.Text = ""
            TransformTBox2.Visible = False

         Case TransformScale.Name
            ToolStripLabel1.Text = "sX:"
            ToolStripLabel2.Text = "sY:"
            ToolStripLabel1.Visible = True
            TransformTBox1.Visible = True
            TransformTBox1.Text = ""
            ToolStripLabel2.Visible = True
            TransformTBox2.Visible = True
            TransformTBox2.Text = ""

         Case TransformTransformationMatrix.Name
            ' The label lists the twelve semicolon-separated values that the matrix branch of
            ' BtnTransformOK_Click splits and reads in this order.
            ToolStripLabel1.Text = "m11;m12;m13;m21;m22;m23;m31;m32;m33;dx;dy;dz"
            ToolStripLabel2.Text = ""
            ToolStripLabel1.Visible = True
            TransformTBox1.Visible = True
            TransformTBox1.Text = ""
            TransformTBox1.Width = 200
            ToolStripLabel2.Visible = False
            TransformTBox2.Visible = False
            TransformTBox2.Text = ""

         Case TransformSimplify.Name
            If Sprache = Sprachen.deutsch Then
               ToolStripLabel1.Text = "Toleranz:"
            Else
               ToolStripLabel1.Text = "Tolerance:"
            End If
            ToolStripLabel1.Visible = True
            TransformTBox1.Visible = True
            TransformTBox1.Text = ""
            ToolStripLabel2.Visible = False
            TransformTBox2.Visible = False
            TransformTBox2.Text = ""

         Case TransformSmooth.Name
            If Sprache = Sprachen.deutsch Then
               ToolStripLabel1.Text = "Faktor:"
            Else
               ToolStripLabel1.Text = "Smooth Factor:"
            End If
            ToolStripLabel1.Visible = True
            TransformTBox1.Visible = True
            TransformTBox1.Text = ""
            ToolStripLabel2.Visible = False
            TransformTBox2.Visible = False
            TransformTBox2.Text = ""

      End Select

   End Sub

   Private Sub ToolStripSplitButton1_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripSplitButton1.DropDownItemClicked

      ' SelectedShapes and AllShapes are kept mutually exclusive, and the split button shows the
      ' chosen item's text. Transform calls pass True for selected shapes and False for all
      ' shapes.
      Select Case e.ClickedItem.Name
         Case SelectedShapes.Name
            ToolStripSplitButton1.Text = e.ClickedItem.Text
            SelectedShapes.Checked = True
            AllShapes.Checked = False
         Case AllShapes.Name
            ToolStripSplitButton1.Text = e.ClickedItem.Text
            SelectedShapes.Checked = False
            AllShapes.Checked = True
      End Select

   End Sub


   ''' <summary>
   ''' Reads the inputs for the checked transformation. Each number goes through Val after commas
   ''' are replaced by dots, because Val only accepts a dot as the decimal point. For example, "1,5"
   ''' becomes "1.5" and gives 1.5, while empty or non-numeric text gives 0.
   ''' </summary>
   Private Sub BtnTransformOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnTransformOK.Click

      Dim VectorX, VectorY, VectorZ As Double
      Dim dx, dy, dz, sx, sy, Angle As Double
      Dim c As String = ""
      Dim xf As Object
      Dim sf As Object

      'Move Shapes of SelectionLayer for dx and dy
      If TransformMove.Checked = True Then

         dx = Val(TransformTBox1.Text.Replace(",", "."))
         dy = Val(TransformTBox2.Text.Replace(",", "."))

         ' A pixel layer is moved by shifting its extent. For example, XMin 100 and XMax 200 with
         ' dx = 10 become 110 and 210. The world file is then rewritten with the new corners so
         ' the shift is stored next to the raster file.
         If GIS.Get(ALayerName).GetType().BaseType.Name = "TGIS_LayerPixel" Then

            'All Raster Files  will be moved
            Dim BaseExtent As New TGIS_Extent

            Dim LayerPixel As TGIS_LayerPixel = CType(GIS.Get(ALayerName), TGIS_LayerPixel)
            BaseExtent = LayerPixel.Extent

            BaseExtent.XMax = BaseExtent.XMax + dx
            BaseExtent.XMin = BaseExtent.XMin + dx
            BaseExtent.YMax = BaseExtent.YMax + dy
            BaseExtent.YMin = BaseExtent.YMin + dy
            LayerPixel.Extent = BaseExtent
            SaosKalibrierung.WriteWorldFile(LayerPixel.Extent.XMax, LayerPixel.Extent.YMax, LayerPixel.Extent.XMin, LayerPixel.Extent.YMin, LayerPixel.BitWidth, LayerPixel.BitHeight, LayerPixel.Path)
            GIS.Update()

         Else
            If SelectedShapes.Checked Then
               Call Funktionen.TatukTransformation.Verschieben(ALayerName, True, dx, dy) 'Transform Selected Shapes
            Else
               Call Funktionen.TatukTransformation.Verschieben(ALayerName, False, dx, dy) 'Transform All Shapes
            End If
         End If
      End If


      ' This check is independent of the move branch, so for a pixel layer the "not supported"
      ' message also appears right after a move.
      If GIS.Get(ALayerName).GetType.BaseType.Name = "TGIS_LayerPixel" Then
         If Sprache = Sprachen.deutsch Then
            MsgBox("Pixel-Layer werden nicht unterstützt.", vbInformation)
         Else
            MsgBox("Pixel-Layer are not supported.", vbInformation)
         End If
      Else


         If TransformRotate.Checked Then
            Angle = Val(TransformTBox1.Text.Replace(",", "."))


            ' A Center_Point of exactly (0,0) counts as unset, and Nothing is passed as the
            ' rotation center. Any other point is used as the pivot.
            If ProjSetup.Misc.Center_Point.X = 0 And ProjSetup.Misc.Center_Point.Y = 0 Then
               xf = Nothing
            Else
               xf = ProjSetup.Misc.Center_Point
            End If

            If SelectedShapes.Checked Then
               Call Funktionen.TatukTransformation.Drehen(ALayerName, True, Angle, xf) 'Selected Shapes
            Else
               Call Funktionen.TatukTransformation.Drehen(ALayerName, False, Angle, xf)
            End If

         End If

         If TransformScale.Checked Then

            ' For scaling, dx and dy hold the X and Y scale factors from the two boxes. An empty
            ' box therefore gives a factor of 0.
            dx = Val(TransformTBox1.Text.Replace(",", "."))
            dy = Val(TransformTBox2.Text.Replace(",", "."))

            ' The scale origin follows the same (0,0)-means-unset rule as the rotation pivot.
            If ProjSetup.Misc.Center_Point.X = 0 And ProjSetup.Misc.Center_Point.Y = 0 Then
               sf = Nothing
            Else
               sf = ProjSetup.Misc.Center_Point
            End If

            If SelectedShapes.Checked Then
               Call Funktionen.TatukTransformation.Skalieren(ALayerName, True, dx, dy, sf) 'Selected Shapes
            Else
               Call Funktionen.TatukTransformation.Skalieren(ALayerName, False, dx, dy, sf) 'All Shapes
            End If
         End If

         If TransformTransformationMatrix.Checked Then

            Dim HV(2, 2) As Double
            Dim m(11) As String

            TransformTBox1.Text = TransformTBox1.Text.Replace(",", ".")
            ' The text is split on semicolons after commas become dots. At least 12 parts are
            ' required, and any parts beyond the twelfth are ignored.
            m = TransformTBox1.Text.Split(";"c)

            If m.GetLength(0) >= 12 Then
               ' The first three values go into VectorX..VectorZ, the next six into columns 1 and
               ' 2 of HV, and the last three into dx, dy and dz.
               VectorX = Val(m(0))
               VectorY = Val(m(1))
               VectorZ = Val(m(2))
               HV(0, 1) = Val(m(3))
               HV(1, 1) = Val(m(4))
               HV(2, 1) = Val(m(5))
               HV(0, 2) = Val(m(6))
               HV(1, 2) = Val(m(7))
               HV(2, 2) = Val(m(8))
               dx = Val(m(9))
               dy = Val(m(10))
               dz = Val(m(11))

               If SelectedShapes.Checked Then
                  Dim Extent As TGIS_Extent = Funktionen.TatukTransformation.CalcExtent_SelectedShapes(ALayerName)
               Else
                  Call Funktionen.TatukTransformation.Line_Polygon_Simplify(ALayerName, False, dx) 'All Shapes
               End If
            Else
               MsgBox("You must enter all parameters.")
            End If
         End If


         If TransformSimplify.Checked Then

            ' For simplify, dx carries the tolerance typed into box 1.
            dx = Val(TransformTBox1.Text.Replace(",", "."))
            If SelectedShapes.Checked Then
               Call Funktionen.TatukTransformation.Line_Polygon_Simplify(ALayerName, True, dx) 'Selected Shapes
            Else
               Call Funktionen.TatukTransformation.Line_Polygon_Simplify(ALayerName, False, dx) 'All Shapes
            End If
         End If

         If TransformSmooth.Checked Then

            ' For smooth, dx carries the smoothing factor typed into box 1.
            dx = Val(TransformTBox1.Text.Replace(",", "."))
            If SelectedShapes.Checked Then
               Call Funktionen.TatukTransformation.Line_Polygon_Smooth(ALayerName, True, dx) 'Selected Shapes
            Else
               Call Funktionen.TatukTransformation.Line_Polygon_Smooth(ALayerName, False, dx) 'All Shapes
            End If
         End If

      End If

   End Sub

   ''' <summary>
   ''' Switches the query box between selecting shapes and setting a layer scope. Scope mode colors
   ''' the box turquoise and loads the active vector layer's current Scope so it can be edited. Any
   ''' exception is discarded.
   ''' </summary>
   Private Sub ToolStripSplitButton2_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripSplitButton2.DropDownItemClicked

      Try

         ToolStripSplitButton2.Text = e.ClickedItem.Text

         Select Case e.ClickedItem.Name
            Case SelectToolStripMenuItem.Name
               SelectToolStripMenuItem.Checked = True
               ScopeToolStripMenuItem1.Checked = False

               SelectionQuery.BackColor = Color.White
               SelectionQuery.Text = ""

            Case ScopeToolStripMenuItem1.Name
               SelectToolStripMenuItem.Checked = False
               ScopeToolStripMenuItem1.Checked = True

               SelectionQuery.BackColor = Color.Turquoise

               Dim Utils As New TGIS_Utils

               If GIS.Get(ALayerName).GetType.BaseType.Name = "TGIS_LayerVector" Then
                  SelectionQuery.Text = CType(GIS.Get(ALayerName), TGIS_LayerVector).Scope
               End If
         End Select
      Catch ex As Exception

      End Try

   End Sub


   Private Sub BtnSelectOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSelectOK.Click


      Scope_Select()


   End Sub

   ''' <summary>
   ''' Runs the query in SelectionQuery against the active layer, in whichever mode
   ''' ToolStripSplitButton2 has checked. Exceptions are discarded, so a bad query simply changes
   ''' nothing further.
   ''' </summary>
   Sub Scope_Select()

      Dim t As String
      Dim Layer As TGIS_LayerVector
      Dim dbfGroupShape As TGIS_Shape
      Dim Abfragewert As String
      Dim Utils As New TGIS_Utils

      Try

         Dim bereits_vorhanden As Boolean = False

         ' The query text is added to the layer's QueryList only if an identical string is not
         ' already there, so the history menu holds no duplicates.
         For Each Abfragewert In LayerV.LayerListe(ALayerName).QueryList
            If Abfragewert = SelectionQuery.Text Then
               bereits_vorhanden = True
            End If
         Next

         If bereits_vorhanden = False Then LayerV.LayerListe(ALayerName).QueryList.Add(SelectionQuery.Text)

         If SelectToolStripMenuItem.Checked Then

            If IsNothing(CType(GIS_Legend.GIS_Layer, TGIS_LayerVector)) Then Exit Sub

            If TypeOf GIS_Legend.GIS_Layer Is TGIS_LayerVector Then

               Dim msg(3) As String
               If Sprache = Sprachen.deutsch Then
                  msg(0) = "Nichts ausgewählt!"
                  msg(1) = "Ausgewählt: 1 Shape!"
                  msg(2) = "Ausgewählt: "
                  msg(3) = " Shapes!"
               Else
                  msg(0) = "No Items Selected!"
                  msg(1) = "Selected: 1 Item!"
                  msg(2) = "Selected: "
                  msg(3) = " Items!"
               End If

               Lbl_Sel_Shp_LayerName.Text = GIS_Legend.GIS_Layer.Name
               ' Previous selections are cleared, and cmbShpId is rebuilt with "All" at index 0
               ' followed by the uid of every shape that matches the query.
               DeselectAllShapes()
               cmbShpId.Items.Clear()
               cmbShpId.Items.Add("All")

               Layer = CType(GIS_Legend.GIS_Layer, TGIS_LayerVector)
               For Each dbfGroupShape In Layer.Loop(Layer.Extent, SelectionQuery.Text, Nothing, "", True)
                  ' MakeEditable returns the editable instance of the shape, and IsSelected is set
                  ' on that returned instance.
                  dbfGroupShape = dbfGroupShape.MakeEditable()

                  dbfGroupShape.IsSelected = True
                  cmbShpId.Items.Add(dbfGroupShape.Uid)


               Next
               GIS.Update()

               ' The count includes the "All" entry. A count of 1 means no match. A count of 2
               ' means one shape, so "All" is removed and the single uid is shown. A count of 5
               ' reports "Selected: 4 Items!".
               If cmbShpId.Items.Count = 1 Then
                  Notify(msg(0))
               Else
                  If cmbShpId.Items.Count = 2 Then
                     cmbShpId.Items.RemoveAt(0)
                     Notify(msg(1))
                  Else
                     Notify(msg(2) & cmbShpId.Items.Count - 1 & msg(3))
                  End If
                  cmbShpId.SelectedIndex = 0
               End If

            End If
         End If


         ' Scope mode does not select anything. It assigns the query as the layer's Scope, which
         ' filters the shapes the layer shows.
         If ScopeToolStripMenuItem1.Checked Then

            If TypeOf GIS.Get(ALayerName) Is TGIS_LayerVector Then
               Layer = CType(GIS.Get(ALayerName), TGIS_LayerVector)
               If IsNothing(Layer) Then Exit Sub
               Layer.Scope = SelectionQuery.Text
               GIS.Update()
            End If
         End If

         ' The history drop-down is rebuilt from QueryList after each run, so a newly added query
         ' appears at once.
         Query_Layer_List.DropDownItems.Clear()
         For Each t In LayerV.LayerListe(ALayerName).QueryList
            Query_Layer_List.DropDownItems.Add(t)
         Next

      Catch ex As Exception

      End Try

   End Sub

   Private Sub Selection_dB_List_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles Selection_dB_List.DropDownItemClicked


      ' Appends the clicked item's text and a trailing space to the query, then moves the caret to
      ' the end so typing continues after the inserted text.
      SelectionQuery.Text = SelectionQuery.Text & e.ClickedItem.Text & " "
      SelectionQuery.Select(SelectionQuery.Text.Length, 1)
      SelectionQuery.Focus()



   End Sub

   Private Sub ToolStripComboBox1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.Enter

   End Sub

   Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged

      Dim ext As Extent_Struct
      Dim GIS_Extent As New TGIS_Extent

      Try

         ' Looks up the saved view by the selected name in ProjSetup.ViewList and converts its
         ' corners to a TGIS_Extent. An unknown name throws, is caught by the outer handler, and
         ' leaves the view unchanged.
         ext = ProjSetup.ViewList(CStr(ToolStripComboBox1.SelectedItem)).Extent
         GIS_Extent = TGIS_Utils.GisExtent(ext.XMin, ext.YMin, ext.XMax, ext.YMax)
         Try
            ToolStripComboBox1.ToolTipText = ToolStripComboBox1.SelectedItem.ToString
         Catch ex As Exception
         End Try

         GIS.VisibleExtent = GIS_Extent
         GIS.Update()

      Catch ex As Exception
      End Try


   End Sub

End Class
