' Shows the attribute table of a selected 3D object, runs the toolbar and menu commands of the 3D
' view, and rebuilds the 3D scene from a fresh calculation kernel. SelectTabelle maps an object
' kind and index in RKern to a shape UID and layer name, and passes them to schreib3DTab, which
' fills DataGridView1 from the GIS layer. The flags FlagTabelleSchreiben,
' AchtungWennRKernBerechnung and RKern_Start_ID are shared between the table code and the scene
' rebuild. A rebuild writes CalcXML, loads it into a new RKern and calls Erstelle3D, and
' afterwards the table is editable only while RKern.CreationID still equals the ID stored at that
' rebuild.
Imports devDept
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Geometry
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Translators
Imports devDept.Serialization
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Drawing.Printing
Imports System.Globalization

Partial Public Class Ansicht3D_v6
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Fills the table for the object with index IDNr in the RKern list that matches ObjectTyp. For
   ''' roads, rails and line sources it also sets ZOffset3DVar to 0.5 and copies that polyline's
   ''' StpZahl, start point, zRel and Bridge into PolyAni. Road objects supply their start point
   ''' from x1L/y1L, while the others use x1/y1.
   ''' </summary>
   Sub SelectTabelle(ByVal ObjectTyp As Objektarten, ByVal IDNr As Integer)
      ' Under On Error Resume Next, a bad IDNr or a missing object makes the failing statement be
      ' skipped and execution continue with the next one, so the method never raises an error to
      ' its caller.
      On Error Resume Next
      With RKern

         Select Case ObjectTyp
            Case Is = Objektarten.Strasse
               .Setup.ZOffset3DVar = 0.5
               schreib3DTab(.RoadObject(IDNr).shpUID, .RoadObject(IDNr).LayerName)
               .PolyAni.StpZahl = .RoadObject(IDNr).StpZahl
               .PolyAni.x1 = .RoadObject(IDNr).x1L
               .PolyAni.y1 = .RoadObject(IDNr).y1L
               .PolyAni.zRel = .RoadObject(IDNr).zRel
               .PolyAni.Bridge = .RoadObject(IDNr).Bridge
            Case Is = Objektarten.Schiene
               .Setup.ZOffset3DVar = 0.5
               schreib3DTab(.RailObject(IDNr).shpUID, .RailObject(IDNr).LayerName)
               .PolyAni.StpZahl = .RailObject(IDNr).StpZahl
               .PolyAni.x1 = .RailObject(IDNr).x1
               .PolyAni.y1 = .RailObject(IDNr).y1
               .PolyAni.zRel = .RailObject(IDNr).zRel
               .PolyAni.Bridge = .RailObject(IDNr).Bridge
            Case Is = Objektarten.Gebäude
               schreib3DTab(.BuildingObject(IDNr).UID, .BuildingObject(IDNr).LayerName)
            Case Is = Objektarten.Punktquelle
               schreib3DTab(.PointObject(IDNr).shpUID, .PointObject(IDNr).LayerName)
            Case Is = Objektarten.Flächenquelle
               schreib3DTab(.HAreaObject(IDNr).shpUID, .HAreaObject(IDNr).LayerName)
            Case Is = Objektarten.Parkplatz
               schreib3DTab(.ParkObject(IDNr).shpUID, .ParkObject(IDNr).LayerName)
            Case Is = Objektarten.SenkrechteFlächenquelle
               schreib3DTab(.VAreaObject(IDNr).shpUID, .VAreaObject(IDNr).LayerName)
            Case Is = Objektarten.Immissionspunkte
               schreib3DTab(.ReceiverObject(IDNr).UID, .ReceiverObject(IDNr).LayerName)
            Case Is = Objektarten.Schallschirme
               schreib3DTab(.Kanten(IDNr).UID, .Kanten(IDNr).LayerName)
            Case Is = Objektarten.Bewuchs
               schreib3DTab(.FoliageObject(IDNr).UID, .FoliageObject(IDNr).LayerName)
            Case Is = Objektarten.Brücke
               schreib3DTab(.BridgeObject(IDNr).UID, .BridgeObject(IDNr).LayerName)
            Case Is = Objektarten.Bodeneigenschaften
               schreib3DTab(.GroundObject(IDNr).UID, .GroundObject(IDNr).LayerName)
            Case Is = Objektarten.Nutzung
               schreib3DTab(.LandUseObject(IDNr).UID, .LandUseObject(IDNr).LayerName)
            Case Is = Objektarten.Linienquelle
               .Setup.ZOffset3DVar = 0.5
               schreib3DTab(.LineObject(IDNr).shpUID, .LineObject(IDNr).LayerName)
               .PolyAni.StpZahl = .LineObject(IDNr).StpZahl
               .PolyAni.x1 = .LineObject(IDNr).x1
               .PolyAni.y1 = .LineObject(IDNr).y1
               .PolyAni.zRel = .LineObject(IDNr).zRel
               .PolyAni.Bridge = .LineObject(IDNr).Bridge
            Case Is = Objektarten.Ampel
               schreib3DTab(.CrossingObject(IDNr).UID, .CrossingObject(IDNr).LayerName)
            Case Is = Objektarten.Reflektor3D
               schreib3DTab(.Reflector3DObject(IDNr).UID, .Reflector3DObject(IDNr).LayerName)
         End Select
      End With
      ' schreib3DTab sets this flag to False itself, but only on its main path, so it is set again
      ' here after every branch.
      FlagTabelleSchreiben = False

   End Sub

   ''' <summary>
   ''' Rebuilds DataGridView1 as two columns holding field name and value, one row per field of the
   ''' shape with the given UID in the GIS layer named Layer. If the layer is found but no shape
   ''' matches, the rows stay empty. If the layer is registered in LayerV.LayerListe, any height
   ''' fields found are collected into a dB_Höhen block and returned through Höhen. Otherwise Höhen
   ''' keeps whatever the caller passed in.
   ''' </summary>
   Sub schreib3DTab(ByRef UID As String, ByVal Layer As String, Optional ByRef Höhen As Object = Nothing)
      Dim intCntRowMax As Integer = 0
      With DataGridView1
         Dim FeldZuordn As New dBFelderZuordnung
         ' Column 0 holds the field names and stays frozen, grey and read-only, so only column 1
         ' takes user input.
         .RowHeadersVisible = 0 'Zeilenkopf ausblenden
         .Columns.Clear()
         .ColumnCount = 2
         .Columns(0).Frozen = True
         .Columns(0).DefaultCellStyle.BackColor = Color.LightGray
         .Columns(0).ReadOnly = True
      End With
      intCntRowMax = 0
      Dim Shp As TatukGIS.NDK.TGIS_Shape
      Dim L As TatukGIS.NDK.TGIS_LayerSHP = Form1.GIS.Get(Layer)

      Dim dBL As dB_Höhen 'Interfaceblock für Höhen
      ' With an unknown layer or an empty UID, the grid is left with its two columns and no rows,
      ' and only the column widths get resized.
      If Not IsNothing(L) And Not UID = "" Then
         intCntRowMax = L.Fields.Count - 1
         ' One row per layer field: a layer with 12 fields gives intCntRowMax = 11 and 12 rows.
         DataGridView1.RowCount = intCntRowMax + 1 'Anzahl der Tabellenzeilen

         Shp = L.GetShape(UID)
         If Not IsNothing(Shp) Then
            If Not Shp.IsDeleted Then
               ' Remembers the shape that is now shown, so later edits in the grid can be written
               ' back to it.
               aUID = UID : aLayerName = Shp.Layer.Name
               ' Cell changes made while the grid is being filled must not be taken as user edits,
               ' so the flag stays True until the loop ends.
               FlagTabelleSchreiben = True 'Ereignisse unterdrücken!

               If LayerV.LayerListe.ContainsKey(Layer) Then
                  PictureBox1.Image = Form1.ImageList2.Images(LayerV.LayerListe(Layer).Objektart)

                  ' Length and area are rounded to one decimal place. Math.Round rounds a midpoint
                  ' to the even digit, so 12.25 is shown as 12.2 and 12.35 as 12.4.
                  Label1.Text = Layer & " (L:" & Math.Round(Shp.Length, 1) & " | A:" & Math.Round(Shp.Area, 1) & ")"

                  ' Only source layers carry a spectrum. Its comment and summed level are looked
                  ' up by the value in the column mapped to the key SPECT_ID.
                  If LayerV.LayerListe(Layer).Get_ist_Indu_QuellenLayer Then
                     Dim Spalte_SpektralID As String = LayerV.LayerListe(Layer).FindKey_by_dBFieldName("SPECT_ID")
                     Label2.Text = Spek_dB.GetKommentFromHashlist(CStr(Shp.GetField(Spalte_SpektralID))) & " (" & Spek_dB.GetSumFromHashlist(CStr(Shp.GetField(Spalte_SpektralID))) & " dB)"
                     PictureBox2.Visible = True 'Bild wieder anzeigen
                  Else
                     PictureBox2.Visible = False
                     Label2.Text = ""
                  End If

                  'Felder nach Liste sortieren und einfügen
                  Dim listBelFelder As String() = LayerV.LayerListe(Layer).GetBelegteFelder
                  Dim intLenListBelFelder As Integer = listBelFelder.Length

                  Dim strFieldName, strKey As String
                  ' Rows follow the layer's field order. Each field's internal key is given as a
                  ' tooltip on the name cell, and the attribute text for that key as a tooltip on
                  ' the value cell.
                  For i As Integer = 0 To intCntRowMax
                     strFieldName = CStr(Shp.Layer.Fields(i).name)
                     strKey = LayerV.LayerListe(Layer).FindKey_by_dBFieldName(strFieldName)
                     DataGridView1.Item(0, i).Value = strFieldName
                     DataGridView1.Item(1, i).Value = Shp.GetField(strFieldName)
                     DataGridView1.Item(0, i).ToolTipText = "Key: " & strKey
                     DataGridView1.Item(1, i).ToolTipText = LayerV.LayerListe(Layer).GetAttribut(strKey)

                     'Welcher spezielle Wert ist anzuzeigen?
                     Select Case strKey
                        Case Is = "Z1_Rel"

                           dBL.Z1_Rel = Shp.GetField(strFieldName)

                        Case Is = "Z2_Rel"

                           dBL.Z2_Rel = Shp.GetField(strFieldName)

                        Case Is = "Z1_Abs"

                           dBL.Z1_Abs = Shp.GetField(strFieldName)

                        Case Is = "Z2_Abs"

                           dBL.Z2_Abs = Shp.GetField(strFieldName)


                        Case Is = "Picture"
                           Dim strVal As String = Shp.GetField(strFieldName)
                           If Not strVal = "" Then
                           End If

                     'anderes benötigt man hier nicht
                     End Select

                  Next
                  Höhen = dBL 'Interfaceblock weitergeben!

               Else

                  ' For layers without a LayerListe entry, field names come from
                  ' FieldInfo(i).NewName. No tooltips are set and no height block is returned.
                  For i As Integer = 0 To Shp.Layer.Fields.Count - 1
                     Dim strFieldName As String = Shp.Layer.FieldInfo(i).NewName
                     DataGridView1.Item(0, i).Value = strFieldName
                     DataGridView1.Item(1, i).Value = Shp.GetField(strFieldName)
                  Next

               End If

               FlagTabelleSchreiben = False

               ' If RKern was recreated after the scene was built, its CreationID differs from
               ' RKern_Start_ID. While AchtungWennRKernBerechnung is also True, the table is
               ' locked and the view counts as information only.
               If Not RKern.CreationID = RKern_Start_ID And AchtungWennRKernBerechnung Then
                  'Tabelle sperren!; 3D nur als Info
                  SperreTabelle(True)
                  ToolStripLabel1.Text = "3D is Outdated - Please Create new Scene!"
               Else
                  SperreTabelle(False)
                  ToolStripLabel1.Text = ""
               End If
            Else
               ' The grid keeps its rows but shows no values for a deleted shape.
               MsgBox("Shape is deleted!", MsgBoxStyle.Critical)
            End If
         End If
      End If

      DataGridView1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
   End Sub


   ''' <summary>
   ''' The mode is first reset to None and then set to the window-zoom mode.
   ''' </summary>
   Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click

      SingleViewportLayout2.ActionMode = actionType.None
      SingleViewportLayout2.ActionMode = actionType.ZoomWindow
      SingleViewportLayout2.ZoomCamera(i)

      SingleViewportLayout2.Refresh()

   End Sub

   ''' <summary>
   ''' Fits all entities into the viewport and requests a repaint.
   ''' </summary>
   Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
      SingleViewportLayout2.ZoomFit()
      SingleViewportLayout2.Invalidate()
   End Sub

   ''' <summary>
   ''' As with the other mode buttons, the current action mode is cleared before the zoom mode is
   ''' set.
   ''' </summary>
   Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
      SingleViewportLayout2.ActionMode = actionType.None
      SingleViewportLayout2.ActionMode = actionType.Zoom
   End Sub

   Private Sub ToolStripButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton4.Click
      SingleViewportLayout2.ActionMode = actionType.None
      ' Panning also switches to the hand cursor. The selection button sets the cursor back to an
      ' arrow.
      SingleViewportLayout2.ActionMode = actionType.Pan
      SingleViewportLayout2.Cursor = System.Windows.Forms.Cursors.Hand
   End Sub

   Private Sub ToolStripButton5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton5.Click
      SingleViewportLayout2.ActionMode = actionType.None
      SingleViewportLayout2.ActionMode = actionType.Rotate
   End Sub

   ''' <summary>
   ''' Switches to picking visible entities and clears any existing label and entity selection, so
   ''' the next pick starts with nothing selected.
   ''' </summary>
   Private Sub ToolStripButton6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton6.Click
      SingleViewportLayout2.ActionMode = actionType.SelectVisibleByPick

      SingleViewportLayout2.Viewports(0).Labels.ClearSelection()
      SingleViewportLayout2.Entities.ClearSelection()

      SingleViewportLayout2.Invalidate()
      SingleViewportLayout2.Cursor = System.Windows.Forms.Cursors.Arrow
   End Sub

    Private Sub ToolStripButton7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton7.Click
        SingleViewportLayout2.CopyToClipboardRaster(1)
    End Sub

   Private Sub ToolStripButton8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton8.Click
      ' The top, bottom and front buttons each set a standard view and then fit the model into it,
      ' because changing the view does not change the zoom.
      SingleViewportLayout2.SetView(viewType.Top)
      SingleViewportLayout2.ZoomFit()
      SingleViewportLayout2.Invalidate()
   End Sub

   Private Sub ToolStripButton9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton9.Click
      SingleViewportLayout2.SetView(viewType.Bottom)
      SingleViewportLayout2.ZoomFit()
      SingleViewportLayout2.Invalidate()
   End Sub

   Private Sub ToolStripButton10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton10.Click
      SingleViewportLayout2.SetView(viewType.Front)
      SingleViewportLayout2.ZoomFit()
      SingleViewportLayout2.Invalidate()
   End Sub

   ''' <summary>
   ''' Loads a saved Eyeshot scene into the viewport, starting in the working directory, and
   ''' repaints both the viewport and the form.
   ''' </summary>
   Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
      Dim ofd As New OpenFileDialog()
      ofd.InitialDirectory = "."
      ofd.Filter = "Eyeshot Professional files (*.eyeshotPro)|*.eyeshotPro|All files (*.*)|*.*"
      ofd.FilterIndex = 1
      ofd.RestoreDirectory = True

      If ofd.ShowDialog() = Windows.Forms.DialogResult.OK Then
         SingleViewportLayout2.OpenFile(ofd.FileName)
         SingleViewportLayout2.Invalidate()
         Me.Invalidate()
      End If
   End Sub

   ''' <summary>
   ''' Writes the current scene with Eyeshot's SaveFile to the name the user chooses.
   ''' </summary>
   Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click
      Dim sfd As New SaveFileDialog()
      sfd.InitialDirectory = "."
      sfd.Filter = " (*.G3D)|*.*"
      sfd.FilterIndex = 1
      sfd.RestoreDirectory = False
      sfd.FileName = ""
      If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
         SingleViewportLayout2.SaveFile(sfd.FileName)
      End If
   End Sub

   ''' <summary>
   ''' In metric regions each stored margin, kept in hundredths of an inch, is multiplied by 2.54
   ''' before the dialog opens, so 100 becomes 254. The margins cloned beforehand are put back when
   ''' the dialog is cancelled, so a cancel does not leave the scaled values behind.
   ''' </summary>
   Private Sub PageSetupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PageSetupToolStripMenuItem.Click
      Dim psd As New PageSetupDialog
      Dim oldMargins As Margins = CType(PrintDocument1.DefaultPageSettings.Margins.Clone(), Margins)
      If RegionInfo.CurrentRegion.IsMetric Then
         PrintDocument1.DefaultPageSettings.Margins.Top = CInt(PrintDocument1.DefaultPageSettings.Margins.Top * 2.54)
         PrintDocument1.DefaultPageSettings.Margins.Bottom = CInt(PrintDocument1.DefaultPageSettings.Margins.Bottom * 2.54)
         PrintDocument1.DefaultPageSettings.Margins.Left = CInt(PrintDocument1.DefaultPageSettings.Margins.Left * 2.54)
         PrintDocument1.DefaultPageSettings.Margins.Right = CInt(PrintDocument1.DefaultPageSettings.Margins.Right * 2.54)
      End If
      psd.Document = PrintDocument1
      psd.AllowMargins = True
      Dim dlgResult As DialogResult = psd.ShowDialog
      If dlgResult = Windows.Forms.DialogResult.OK Then
         PrintDocument1 = psd.Document
      Else
         PrintDocument1.DefaultPageSettings.Margins = oldMargins
      End If
   End Sub

   ''' <summary>
   ''' Recreates the 3D scene: writes CalcXML, loads it into a new calculation kernel, writes its
   ''' message log and builds the 3D entities. An early exit or an exception leaves
   ''' AchtungWennRKernBerechnung True and RKern already replaced. schreib3DTab then locks the
   ''' table, because the new CreationID no longer matches RKern_Start_ID.
   ''' </summary>
   Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
      Try
         Dim bolParamestFisch As Boolean = False

         ' Without a project path there is no calculation folder, so nothing is rebuilt and the
         ' old kernel stays.
         If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub

         'Rechenkern neu erzeugen
         RKern = New Rechenkern.RKern()

         AchtungWennRKernBerechnung = True

         ToolStripLabel1.Text = ""

         ProjSetup.General.CalcArt = "3D"

         '****************************************************
         'False => kein Fisch in CalcXML
         'True => TerainHintergrund in CalcXML

         If cmbView.SelectedIndex > 0 Then    'keine All Objects-Ansicht

            Dim ExtentGIS As New TatukGIS.NDK.TGIS_Extent

            If ProjSetup.ViewList.ContainsKey(cmbView.SelectedItem) Then
               Dim strExtent As Extent_Struct = ProjSetup.ViewList(cmbView.SelectedItem).Extent
               ExtentGIS = TatukGIS.NDK.TGIS_Utils.GisExtent(strExtent.XMin, strExtent.YMin, strExtent.XMax, strExtent.YMax)
               bolParamestFisch = Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, ExtentGIS, False, Nothing)
            Else
               bolParamestFisch = Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, Nothing, False, Nothing)
            End If

         Else  'es wird ohne Terrainhintergrund gerechnet
            bolParamestFisch = Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, Nothing, False, Nothing)
         End If

         ' Write_Calc_XML returns False when no calculation file could be produced. In that case
         ' the method stops before the kernel is configured or loaded.
         If Not bolParamestFisch Then Exit Sub

         '****************************************************

         'Rechenkern parametrieren
         RKern.ParaEinstellung()

         'Rechenkern aufrufen
         If RKern.Load_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", False, Nothing) Then
            ' The message log goes to the results folder as <ProjectName>_Protokoll.XML.
            RKern.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
         Else
            MsgBox("Error in the calculation-file Calc_XML.xml!", MsgBoxStyle.Critical)
            Exit Sub
         End If


         ToolStripProgressBar1.Value = 5

         ToolStripProgressBar1.Value = 10
         SingleViewportLayout2.ActionMode = actionType.SelectVisibleByPick

         SingleViewportLayout2.Invalidate()
         SingleViewportLayout2.Cursor = System.Windows.Forms.Cursors.WaitCursor

         ToolStripProgressBar1.Value = 15
         Erstelle3D()
         ' Recording the new kernel's CreationID and clearing the warning flag makes schreib3DTab
         ' unlock the table again.
         RKern_Start_ID = RKern.CreationID
         AchtungWennRKernBerechnung = False
         ' Zentrier is set True at the end of every successful run, so the view is fitted on later
         ' rebuilds whenever it is already True, and left alone while it is False.
         If Zentrier Then
            SingleViewportLayout2.ZoomFit()
         End If
         SingleViewportLayout2.Cursor = System.Windows.Forms.Cursors.Arrow

         Me.Refresh()
         Zentrier = True

         ToolStripProgressBar1.Value = 0
      Catch ex As Exception
         SingleViewportLayout2.Cursor = System.Windows.Forms.Cursors.Arrow
         ToolStripProgressBar1.Value = 0
         MsgBox(ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Opens the Option3D window hidden, moves it to the left edge of the right split panel, and
   ''' places it so its bottom edge lines up with the combined height of menu, toolbar and split
   ''' container below the form's top. Only then is it made visible, so it does not appear at its
   ''' old position first.
   ''' </summary>
   Private Sub DrawEdToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrawEdToolStripMenuItem.Click
      Option3D.Visible = False
      Option3D.Show()
      Option3D.Left = Me.Left + SplitContainer1.Panel2.Left
      Option3D.Top = Me.Top + SplitContainer1.Height + ToolStrip1.Height + MenuStrip1.Height - Option3D.Height
      Option3D.Activate()
      Option3D.Visible = True
   End Sub

   ''' <summary>
   ''' Each activation hides two menu items and refills cmbView from ProjSetup.ViewList, with All
   ''' Objects first. It also resets the selection to All Objects, so a view chosen earlier is lost
   ''' whenever the form is re-activated.
   ''' </summary>
   Private Sub Ansicht3D_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
      CalcAreaToolStripMenuItem.Visible = False
      EmbankmentToolStripMenuItem.Visible = False

      'cmbView Belegen

      cmbView.Items.Clear()
      cmbView.Items.Add("All Objects")
      For Each Eintrag As KeyValuePair(Of String, ViewClass) In ProjSetup.ViewList
         cmbView.Items.Add(Eintrag.Key)  'Namen der Ansichten einlesen
      Next

      cmbView.SelectedIndex = 0
   End Sub

   ''' <summary>
   ''' Turns the camera about the world Z axis by angleInDegrees. Changing Rotation moves the camera
   ''' location, so the target is shifted by the same offset that the location moved. This keeps the
   ''' camera in place and turns only its viewing direction.
   ''' </summary>
   Private Sub myRotateCamera(ByVal angleInDegrees As Double)

      Dim pt As Point3D = SingleViewportLayout2.Camera.Location

      ' rotate the camera
      SingleViewportLayout2.Camera.Rotation *= New Quaternion(Vector3D.AxisZ, angleInDegrees)

      ' compensate for the camera location changed by the Rotation property
      SingleViewportLayout2.Camera.Target += (pt - SingleViewportLayout2.Camera.Location)

   End Sub

   Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
      SingleViewportLayout2.CopyToClipboardRaster()
   End Sub

   ''' <summary>
   ''' FilterIndex is 1-based and follows the order of the filter string, with PNG preselected. All
   ''' four formats are written as raster images through WriteToFileRaster.
   ''' </summary>
   Private Sub SaveBitmapToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBitmapToolStripMenuItem.Click
      Dim sfd As New SaveFileDialog()
      sfd.InitialDirectory = ProjSetup.General.ProjectPath
      sfd.Filter = "Bitmap (*.bmp)|*.bmp|Portable Network Graphics (*.png)|*.png|Windows metafile (*.wmf)|*.wmf|Enhanced Windows Metafile (*.emf)|*.emf"
      sfd.FilterIndex = 2
      sfd.RestoreDirectory = True

      If sfd.ShowDialog() = Windows.Forms.DialogResult.OK Then
         Select Case sfd.FilterIndex
            Case 1
               SingleViewportLayout2.WriteToFileRaster(1, sfd.FileName, ImageFormat.Bmp)

            Case 2
               SingleViewportLayout2.WriteToFileRaster(1, sfd.FileName, ImageFormat.Png)

            Case 3
               SingleViewportLayout2.WriteToFileRaster(1, sfd.FileName, ImageFormat.Wmf)

            Case 4
               SingleViewportLayout2.WriteToFileRaster(1, sfd.FileName, ImageFormat.Emf)
         End Select
      End If
   End Sub

   ''' <summary>
   ''' Copies the main viewport into secondViewport, assigns it the current camera, and then opens
   ''' the print preview.
   ''' </summary>
   Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click

      ' clone the main viewport and apply it to the new one
      secondViewport = CType(SingleViewportLayout2.Viewports(0).Clone(), Viewport)
      secondViewport.Camera = SingleViewportLayout2.Camera

      Print()
   End Sub

   ''' <summary>
   ''' The preview renders PrintDocument1. OriginAtMargins makes drawing coordinates start at the
   ''' top-left margin, not at the paper edge. Errors from the preview are shown in a message box
   ''' and not passed on.
   ''' </summary>
   Sub Print()
      Dim printPreview As PrintPreviewDialog = New PrintPreviewDialog
      printPreview.Document = PrintDocument1
      PrintDocument1.OriginAtMargins = True
      Try
         printPreview.ShowDialog()
      Catch ex As Exception
         MessageBox.Show(ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Uses Eyeshot's own print preview, titled LANDALIO, in a 500 by 400 window, separate from the
   ''' PrintDocument1 path used by Print.
   ''' </summary>
   Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewToolStripMenuItem.Click
      SingleViewportLayout2.PrintDocumentName = "LANDALIO"

      ' print preview
      SingleViewportLayout2.PrintPreview(New Size(500, 400))
   End Sub

End Class
