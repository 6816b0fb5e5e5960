' Handles the 3D form's toolbar, menu, mouse, keyboard and print events around an Eyeshot viewport
' that shows a scene built by the Rechenkern calculation kernel. The scene-creation handlers
' replace the shared RKern, prepare or read CalcXML.xml in the calculation folder, load it, write
' the message protocol and then call Erstelle3D. The selection handler sets aEntity, and the
' delete and edit buttons act on it together with aUID and aLayerName. Viewport geometry sits in
' coordinates shifted by the model minimum (ModelMinX, ModelMinY), so the status readout and the
' camera plane convert between those and absolute positions. Printing renders the viewport to a
' bitmap and fits it below a centred project title.
Imports TatukGIS.NDK
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Eyeshot.Control
Imports devDept.Graphics
Imports System.IO
Imports Rechenkern.Geometrie
Imports Rechenkern.Calculation


Partial Public Class Ansicht3D_v6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Receives the absolute X/Y/Z readout that the MouseUp handler builds from the picked triangle
    ''' point.
    ''' </summary>
    Private WithEvents mainStatusLabel As System.Windows.Forms.ToolStripStatusLabel


    ''' <summary>
    ''' Deletes the GIS shape behind the selected entity, then removes that object's entities from
    ''' the viewport, except for objects of type Schallschirme.
    ''' </summary>
    Private Sub ToolStripButton13_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton13.Click 'delete panel
        If IsNothing(aEntity) Then Exit Sub

        Dim ID_List As New List(Of Integer)
        ID_List.Add(aUID)
        Form1.Delete_shapes(aLayerName, ID_List)

        ' SperreTabelle(True) is the same call the selection handler makes before it searches for
        ' a newly selected entity.
        SperreTabelle(True)

        Dim SelData As CustomData = CType(aEntity.EntityData, CustomData)

        Dim tmpLIST As New List(Of Entities.Entity)


        ' Viewport entities with the Schallschirme type are left in the scene; only the GIS shape
        ' is deleted for them.
        If SelData.Typ <> Objektarten.Schallschirme Then

            ' Matches are collected first and removed afterwards, because removing from a
            ' collection inside its own For Each makes the enumerator throw.
            For Each ent As Entity In SingleViewportLayout2.Entities

                ' An entity matches only when both ID and Typ agree, since different object types
                ' can share an ID. Every entity is expected to carry CustomData; one without it
                ' ends the handler with an exception.
                If CType(ent.EntityData, CustomData).ID = SelData.ID _
                    And CType(ent.EntityData, CustomData).Typ = SelData.Typ Then
                    tmpLIST.Add(ent)
                End If
            Next

            For Each ent In tmpLIST
                SingleViewportLayout2.Entities.Remove(ent)
            Next

        End If
        

        ' Regen rebuilds the graphics data after the removals, and Refresh repaints the control.
        SingleViewportLayout2.Entities.Regen()
        SingleViewportLayout2.Refresh()
    End Sub

    ''' <summary>
    ''' Opens the shape behind the selected entity for editing in the main GIS form, but only when
    ''' the layer's runtime type name is exactly TGIS_LayerSHP.
    ''' </summary>
    Private Sub ToolStripButton14_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton14.Click 'Edit Panel
        Dim Shape As New TGIS_LayerSHP
        Dim Utils As New TGIS_Utils


        ' Comparing the type name as a string means subclasses of TGIS_LayerSHP do not pass this
        ' check.
        If Form1.GIS.Get(aLayerName).GetType().Name = "TGIS_LayerSHP" Then
            Shape = CType(Form1.GIS.Get(aLayerName), TGIS_LayerSHP)

            Dim shp As TGIS_Shape
            ' An unknown UID returns Nothing and the handler does nothing more.
            shp = CType(Shape, TGIS_LayerVector).GetShape(CType(aUID, Integer))
            If IsNothing(shp) Then
                Exit Sub
            Else

                ' Other selections are cleared and the shape tab is reset so that Form1 shows only
                ' this one shape.
                Form1.DeselectAllShapes()

                Form1.ClearShpTab()

                Form1.cmbShpId.Items.Add(CType(aUID, Integer))
                Form1.Lbl_Sel_Shp_LayerName.Text = aLayerName
                Form1.cmbShpId.SelectedIndex = 0

                ' The shape returned by MakeEditable is the one marked as selected, so it replaces
                ' the looked-up reference.
                shp = shp.MakeEditable
                shp.IsSelected = True

                Form1.GIS.Update()

            End If
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the scene without zooming. Zentrier is cleared first; the creation handlers in this
    ''' file skip ZoomFit while it is False and set it back to True when they finish.
    ''' </summary>
    Private Sub ToolStripButton15_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton15.Click 'refresh
        Zentrier = False 'keine Zentrierung und Hineinzoomen
        ' A disabled viewport takes no mouse or keyboard input while the rebuild triggered by
        ' PerformClick runs.
        SingleViewportLayout2.Enabled = False
        ToolStripMenuItem1.PerformClick() 'Erstellen
        SingleViewportLayout2.Enabled = True
    End Sub


    Private Sub GebKarteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Writes the current viewport entities as a binary STL file; cancelling the dialog writes
    ''' nothing.
    ''' </summary>
    Private Sub ExportSTLToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExportSTLToolStripMenuItem.Click
        Dim sfd As New SaveFileDialog
        sfd.InitialDirectory = "."
        sfd.Filter = "*.STL|*.STL|All files (*.*)|*.*"
        sfd.FilterIndex = 1
        sfd.RestoreDirectory = True

        If sfd.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            SingleViewportLayout2.WriteBinarySTL(sfd.FileName, False)
        End If
    End Sub

    ''' <summary>
    ''' Builds the 3D scene with module placements: it gathers module definitions from the module
    ''' layers, writes CalcXML.xml for the chosen view, and loads it into a new RKern together with
    ''' the module list.
    ''' </summary>
    Private Sub CreateSceneWithModulesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateSceneWithModulesToolStripMenuItem.Click
        Try
            ' No project path means no project is open, so nothing is built.
            If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub

            Dim ModulLayers As List(Of String) = LayerV.GetListofLayer(Objektarten.Modul, True)

            Dim Module_Berechnung_List As New List(Of Rechenkern.Modul_Berechnung)

            ' RKern is replaced before any work, so a failure below leaves a fresh, unloaded
            ' kernel rather than the previous scene's.
            RKern = New Rechenkern.RKern(Nothing)
            AchtungWennRKernBerechnung = True
            ToolStripLabel1.Text = ""

            For Each modlayer As String In ModulLayers

                Dim MoldlayerV As TatukGIS.NDK.TGIS_LayerVector = Form1.GIS.Get(modlayer)
                If IsNothing(MoldlayerV) Then Continue For

                ' The layer list stores field names per layer, so these strings name the shape
                ' fields to read, not the values themselves.
                Dim absPath As String = LayerV.LayerListe(modlayer)("MOD_PATH")
                Dim angle As String = LayerV.LayerListe(modlayer)("ANGLE")
                Dim Name As String = LayerV.LayerListe(modlayer)("NAME")
                Dim ID As String = LayerV.LayerListe(modlayer)("ID")
                Dim STATUS As String = LayerV.LayerListe(modlayer)("STATUS")

                For Each shp As TGIS_Shape In MoldlayerV.Loop

                    ' Any failure while reading one shape skips only that shape; the loop
                    ' continues with the next one.
                    Try
                        Dim ShapeStatus As Double = shp.GetField(STATUS)

                        ' A shape is skipped when its layer has no path field configured or its
                        ' status field holds -1.
                        If Not absPath = "" And Not ShapeStatus = -1 Then

                            Dim Modul As New Rechenkern.Modul_Berechnung
                            Dim ModulPath As String = shp.GetField(absPath) 'Pfad zur xml-Datei

                            ' A path without a backslash counts as relative to the shape folder,
                            ' so "a.xml" becomes PathToShpFolder & "\a.xml".
                            If Not ModulPath.Contains("\") Then ModulPath = ProjSetup.General.PathToShpFolder & "\" & ModulPath

                            ' The shape's first point is taken as the module's placement point.
                            Dim ptMidlle As TGIS_Point = shp.GetFirstPoint()

                            Modul.Modul_Name = shp.GetField(Name)
                            Modul.Modul_Path = ModulPath
                            Modul.Modul_Center_X = ptMidlle.X
                            Modul.Modul_Center_Y = ptMidlle.Y
                            Modul.Modul_Angle = Val(shp.GetField(angle))

                            'Nun muss derr Rechenkern Origin berechnet werden 
                            'Geometrie.Coord an der Stelle im Modul xxx  
                            Dim Kern As Rechenkern.RKern = New Rechenkern.RKern(Nothing)

                            ' Each module's own XML is loaded into a separate throwaway kernel
                            ' only to learn its origin; modules whose file is missing or fails to
                            ' load are left out of the list.
                            If IO.File.Exists(Modul.Modul_Path) Then
                                '------------------Koordiaten für das File aufstellen 
                                ptMidlle.X = Modul.Modul_Center_X
                                ptMidlle.Y = Modul.Modul_Center_Y
                                '---------------------------------
                                Kern.ParaEinstellung()

                                If Kern.Load_Calc_XML(Modul.Modul_Path, False, Nothing) Then

                                    Dim ModulOrigin As Coord
                                    ' When the module's CenterPoint is exactly (0, 0), the centre
                                    ' of its model extent is used instead. For example, ModelMinX
                                    ' 100 and ModelMaxX 300 give an origin X of 100 + 200/2 = 200.
                                    If Kern.Setup.CenterPoint.x = 0.0 And Kern.Setup.CenterPoint.y = 0.0 Then
                                        ModulOrigin.X = Kern.Setup.ModelMinX + (Kern.Setup.ModelMaxX - Kern.Setup.ModelMinX) / 2.0
                                        ModulOrigin.Y = Kern.Setup.ModelMinY + (Kern.Setup.ModelMaxY - Kern.Setup.ModelMinY) / 2.0
                                    Else
                                        ModulOrigin.X = Kern.Setup.CenterPoint.x
                                        ModulOrigin.Y = Kern.Setup.CenterPoint.y
                                    End If

                                   ' The offset moves the module from its own origin to the
                                   ' placement point: a first point X of 1200 with origin X 200
                                   ' gives _dx = 1000.
                                   Modul._dx = ptMidlle.X - ModulOrigin.X
                                   Modul._dy = ptMidlle.Y - ModulOrigin.Y

                                   Module_Berechnung_List.Add(Modul)
                                End If

                            End If

                        End If
                    Catch ex As Exception
                    End Try
                Next



            Next

            '---------------------------
            ProjSetup.General.CalcArt = "3D"

            ' Index 0 and view names missing from ViewList both write the calculation XML without
            ' an extent; a known named view limits it to that view's stored extent.
            If Me.cmbView.SelectedIndex > 0 Then
                Dim Ext As New TGIS_Extent

                If ProjSetup.ViewList.ContainsKey(CStr(Me.cmbView.SelectedItem)) Then 
                    Dim CurExtent As Extent_Struct = ProjSetup.ViewList(CStr(Me.cmbView.SelectedItem)).Extent
                    Ext = TGIS_Utils.GisExtent(CurExtent.XMin, CurExtent.YMin, CurExtent.XMax, CurExtent.YMax)
                    Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, Ext, False, Nothing)
                Else
                    Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, Nothing, False, Nothing)
                End If

            Else
                Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, Nothing, False, Nothing)
            End If


            '----------------------------

            RKern.ParaEinstellung()
            ' The module list with its offsets is handed to the main kernel here; on success the
            ' kernel's messages are saved as the project protocol in the results folder.
            If RKern.Load_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", False, Module_Berechnung_List) Then
                RKern.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
            Else
                MsgBox("Error in the calculation-file Calc_XML.xml!", MsgBoxStyle.Critical)
                Exit Sub
            End If

            '----------------------------------------------------------------------------------

            ToolStripProgressBar1.Value = 5

            ToolStripProgressBar1.Value = 10


            SingleViewportLayout2.Invalidate()
            SingleViewportLayout2.Cursor = Cursors.WaitCursor
            ToolStripProgressBar1.Value = 15

            ' Erstelle3D runs while AchtungWennRKernBerechnung is True; afterwards RKern_Start_ID
            ' records the kernel's CreationID for the built scene.
            Erstelle3D()
            RKern_Start_ID = RKern.CreationID
            AchtungWennRKernBerechnung = False

            If Zentrier Then
                SingleViewportLayout2.ZoomFit()
            End If

            SingleViewportLayout2.Cursor = Cursors.Arrow
            Me.Refresh()
            Zentrier = True


        Catch ex As Exception
            ' On any error the cursor and progress bar are reset and the message is shown; the
            ' scene stays as far as it was built.
            SingleViewportLayout2.Cursor = Cursors.Arrow
            ToolStripProgressBar1.Value = 0
            MsgBox(ex.Message)
        End Try


    End Sub

    Private Sub PropertiesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PropertiesToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' On a click while KameraPosFlag is set, saves the current view and places a custom camera at
    ''' the clicked ground point, turning the flag off so later clicks do nothing here.
    ''' </summary>
    Private Sub SingleViewportLayout2_Click(sender As System.Object, e As System.EventArgs) Handles SingleViewportLayout2.Click

        If IsNothing(RKern) Then Exit Sub


        Dim sPlane As New devDept.Geometry.Plane

        Dim Punkt As New Point3D
        ' The coordinates below are relative to the model minimum, so Single holds these small
        ' values with far less rounding than it would give absolute coordinates.
        Dim x, y, z As Single

        With RKern

            If KameraPosFlag Then
                SingleViewportLayout2.SaveCurrentView(StandardKamera)
                KameraPosFlag = False

                Dim pt1, pt2, pt3 As Point3D

                ' The plane runs through three model-extent corners in shifted coordinates at z =
                ' 0. With MinX 1000, MaxX 1500, MinY 2000 and MaxY 2600 it passes through (0,0,0),
                ' (0,600,0) and (500,600,0).
                x = .Setup.ModelMinX - .Setup.ModelMinX
                y = .Setup.ModelMinY - .Setup.ModelMinY
                z = 0
                pt1 = New Point3D(x, y, z)

                x = .Setup.ModelMinX - .Setup.ModelMinX
                y = .Setup.ModelMaxY - .Setup.ModelMinY
                z = 0
                pt2 = New Point3D(x, y, z)

                x = .Setup.ModelMaxX - .Setup.ModelMinX
                y = .Setup.ModelMaxY - .Setup.ModelMinY
                z = 0
                pt3 = New Point3D(x, y, z)

                Plane = New devDept.Geometry.Plane(pt1, pt2, pt3)

                ' The mouse position is converted to client coordinates and then to a world point
                ' under the cursor; only its X and Y are kept, and the height is fixed at 4.
                Dim pnt3d As Point3D = SingleViewportLayout2.ScreenToWorld(SingleViewportLayout2.PointToClient(MousePosition))
                Punkt.X = pnt3d.X
                Punkt.Y = pnt3d.Y
                Punkt.z = 4


                ' A new myCamera replaces the current camera, and both its myLocation and its
                ' Target are set to the clicked point before the small initial rotation.
                SingleViewportLayout2.Camera = New myCamera

                CType(SingleViewportLayout2.Camera, myCamera).myLocation.X = Punkt.X
                CType(SingleViewportLayout2.Camera, myCamera).myLocation.Y = Punkt.Y
                CType(SingleViewportLayout2.Camera, myCamera).myLocation.z = Punkt.z

                SingleViewportLayout2.Camera.Target = New Point3D(Punkt.X, Punkt.Y, Punkt.z)


                myRotateCamera(0.1)

            End If

        End With


    End Sub

    Private Sub SingleViewportLayout2_Mouse3DButtonDown(sender As Object, e As devDept.Eyeshot.Mouse3D.ButtonEventArgs) Handles SingleViewportLayout2.Mouse3DButtonDown

    End Sub

    ''' <summary>
    ''' Shows the absolute coordinates of the surface point under the cursor in the status label
    ''' after a mouse release over a Mesh, Quad or Triangle.
    ''' </summary>
    Private Sub SingleViewportLayout2_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles SingleViewportLayout2.MouseUp

        Dim aFace As Entity
        Dim p1 As Point3D = New Point3D
        Dim uvm As Point3D
        Dim vertexIndex As Integer

        Dim i As Integer = SingleViewportLayout2.GetEntityUnderMouseCursor(e.Location)
        If i <> -1 Then
            'FindClosestTriangle engaged!!!!!!! can be really timewasting on complex structures!!!!!!!!!!!!

            aFace = SingleViewportLayout2.Entities(i)

            ' The match uses the exact type name, so subclasses such as custom triangle types fall
            ' through and show no readout.
            Select Case aFace.GetType().ToString()

                Case "devDept.Eyeshot.Entities.Mesh", "devDept.Eyeshot.Entities.Quad", "devDept.Eyeshot.Entities.Triangle"

                    Try
                        ' Any exception from picking or from a missing RKern is swallowed, and the
                        ' label keeps its previous text.
                        Dim j As Integer = SingleViewportLayout2.FindClosestTriangle(aFace, e.Location, uvm, vertexIndex)
                        If j >= 0 Then
                            ' Adding the model minimum back undoes the scene shift: uvm.X 250 with
                            ' ModelMinX 1000 shows X = 1250. Z is shown as it is.
                            mainStatusLabel.Text = "X= " & Str(uvm.X + RKern.Setup.ModelMinX) & "  Y=  " & Str(uvm.Y + RKern.Setup.ModelMinY) & "  Z  " & Str(uvm.Z)
                        End If

                    Catch
                    End Try

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Left/A and Right/D turn the camera by -2 and +2 through myRotateCamera; the near and far
    ''' planes are then recomputed for the new view direction before the form is invalidated.
    ''' </summary>
    Private Sub SingleViewportLayout2_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) Handles SingleViewportLayout2.PreviewKeyDown

        Select Case e.KeyData
            Case Keys.Up, Keys.W

            Case Keys.Down, Keys.S

            Case Keys.Left, Keys.A
                myRotateCamera(-2)
                SingleViewportLayout2.AdjustNearAndFarPlanes()
                Me.Invalidate()

            Case Keys.Right, Keys.D
                myRotateCamera(2)
                SingleViewportLayout2.AdjustNearAndFarPlanes()
                Me.Invalidate()

        End Select

    End Sub


    ''' <summary>
    ''' Locks the table, then finds the first selected entity of a listed type and selects its
    ''' record by Typ and ID, unlocking the table and returning.
    ''' </summary>
    Private Sub SingleViewportLayout2_SelectionChanged(sender As Object, e As EventArgs) Handles SingleViewportLayout2.SelectionChanged

        Dim Punkt As New Point3D
        Dim nor As New Point3D
        Dim snor As New Point3D

        SperreTabelle(True)

        Dim Temp As CustomData
        For Each ent As Entity In SingleViewportLayout2.Entities

            Temp = CType(ent.EntityData, CustomData)

            ' aEntity is set for every selected entity, including unlisted types, so when no
            ' listed type is selected it ends as the last selected entity and the table stays
            ' locked.
            If ent.Selected Then
                aEntity = ent 'für die Bearbeitungswerkzeuge

                Select Case ent.GetType().ToString()
                    Case "devDept.Eyeshot.Entities.Quad"

                        SperreTabelle(False)
                        ' A selected Quad of type Reflektor3D unlocks the table but selects no
                        ' record.
                        If Not Temp.Typ = Objektarten.Reflektor3D Then SelectTabelle(Temp.Typ, Temp.ID)
                        Exit Sub

                    Case "devDept.Eyeshot.Entities.Mesh"
                        SperreTabelle(False)
                        SelectTabelle(Temp.Typ, Temp.ID)
                        Exit Sub

                    Case "devDept.Eyeshot.Entities.Triangle"
                        SperreTabelle(False)
                        SelectTabelle(Temp.Typ, Temp.ID)
                        Exit Sub
                    ' A type name containing "+" is .NET's form for a nested class, here
                    ' MyTriangle inside Draw.
                    Case "Umgebungslärm.Draw+MyTriangle"
                        SperreTabelle(False)
                        SelectTabelle(Temp.Typ, Temp.ID)
                        Exit Sub

                    Case "devDept.Eyeshot.Entities.Joint", "devDept.Eyeshot.Entities.Bar"
                        SperreTabelle(False)
                        SelectTabelle(Temp.Typ, Temp.ID)
                        Exit Sub

                    Case "devDept.Eyeshot.Entities.LinearPath"
                        SperreTabelle(False)
                        SelectTabelle(Temp.Typ, Temp.ID)
                        Exit Sub

                End Select
            End If
        Next

    End Sub

    Private Sub TerainToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles TerainToolStripMenuItem.Click


    End Sub

    Private Sub ReceiverToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ReceiverToolStripMenuItem.Click


    End Sub

    Private Sub cmbView_Click(sender As System.Object, e As System.EventArgs) Handles cmbView.Click


    End Sub


    Private Sub ToolStripSplitButton1_ButtonClick(sender As System.Object, e As System.EventArgs) Handles ToolStripSplitButton1.ButtonClick


    End Sub

#Region "Print"

    ''' <summary>
    ''' Prints the project name centred in a 30-point blue font, then hands the remaining page area
    ''' to PrintPageRaster for the viewport image.
    ''' </summary>
    Private Sub PrintDocument1_PrintPage(sender As System.Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument1.PrintPage


        Dim Verticaloffset As Integer
        Dim nextY As Single

        ' print layout titel 1*******************************************************************************

        Dim printableArea As RectangleF = CType(e.MarginBounds, RectangleF)

        ' The rectangle keeps the size of the margin bounds but is moved to the page's top-left
        ' corner.
        printableArea.X = 0
        printableArea.Y = 0

        Dim PrintTitel As String = ProjSetup.General.ProjectName
        Dim stringSize2 As SizeF
        Dim stringFont2 As Font


        stringFont2 = New Font(Me.Font.FontFamily, 30, FontStyle.Regular)
        stringSize2 = e.Graphics.MeasureString(PrintTitel, stringFont2)

        nextY = printableArea.Top
        e.Graphics.DrawString(PrintTitel, stringFont2, Brushes.Blue, printableArea.Left + (printableArea.Width / 2) - (stringSize2.Width / 2), nextY)


        '---------------------------------------------------------------------------------------
        'Print Layout Titel 2
        Verticaloffset = 0
        ' nextY moves down twice by the title height, plus 20 once: a title 46 high gives 46 + 20
        ' + 46 = 112 for the image top.
        nextY += stringSize2.Height + 20

        Dim stringFont As New Font(Me.Font.FontFamily, 12, FontStyle.Regular)

        nextY += stringSize2.Height + Verticaloffset

        Dim marginfromborder As Integer = 5

        Me.PrintPageRaster(sender, e, nextY, Verticaloffset, printableArea, marginfromborder)

    End Sub

    ''' <summary>
    ''' Renders the viewport at four times the target rectangle's size for print sharpness, scales
    ''' it to fit, and draws it centred horizontally at nextY.
    ''' </summary>
    Private Sub PrintPageRaster(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs, ByRef nextY As Single, ByVal verticalOffset As Integer, ByVal printable As RectangleF, ByVal marginFromBorder As Integer)

        ' The image area is the printable width less 20, and the printable height less its top and
        ' 150 more.
        Dim rect As New RectangleF(printable.Left, nextY, printable.Width - 20, printable.Height - printable.Top - 150)
        Dim sImage As System.Drawing.Bitmap      
        Dim size As System.Drawing.Size
        ' A 600 x 800 target rectangle requests a 2400 x 3200 bitmap; size then receives the
        ' fitted dimensions from ScaleImageSizeToPrintRect.
        sImage = SingleViewportLayout2.RenderToBitmap(New Size(CType(rect.Width, Integer) * 4, CType(rect.Height, Integer) * 4))
        ScaleImageSizeToPrintRect(rect, sImage.Size, size)

        DrawViewFrame(e.Graphics, String.Empty, rect, marginFromBorder)

        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
        e.Graphics.DrawImage(sImage, CType(rect.Left + ((rect.Width - size.Width) / 2), Integer), CType(rect.Top, Integer), size.Width, size.Height)
        ' The rendered bitmap is disposed right after drawing, and the viewport is refreshed once
        ' rendering is done.
        sImage.Dispose()

        SingleViewportLayout2.Refresh()

    End Sub
    ''' <summary>
    ''' Grows the print rectangle by the margin on every side and draws the title centred just above
    ''' that enlarged frame; the page handler passes an empty title.
    ''' </summary>
    Private Sub DrawViewFrame(ByVal graphics As Graphics, ByVal title As String, ByVal printRect As RectangleF, ByVal marginFromBorder As Integer)
        Dim frameRect As New Rectangle(CInt(printRect.X - marginFromBorder), CInt(printRect.Y - marginFromBorder), CInt(printRect.Width + (2 * marginFromBorder)), CInt(printRect.Height + (2 * marginFromBorder)))
        ' Draw title
        Dim titleSize As SizeF = graphics.MeasureString(title, Me.Font)
        graphics.DrawString(title, Me.Font, Brushes.Black, CType(frameRect.Left + ((frameRect.Width / 2) - (titleSize.Width / 2)), Single), frameRect.Top - titleSize.Height)

    End Sub


#End Region

    ''' <summary>
    ''' Builds the scene from the existing CalcXML.xml, without module placements and without
    ''' rewriting the file; otherwise it follows the same load, protocol, build and zoom steps as
    ''' the module handler.
    ''' </summary>
    Private Sub CreateFromCalcXMLToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CreateFromCalcXMLToolStripMenuItem.Click
        Try


            If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub

            RKern = New Rechenkern.RKern(Nothing)
            AchtungWennRKernBerechnung = True
            ToolStripLabel1.Text = ""

            '-----------------------------Neu!!!------------------
            ProjSetup.General.CalcArt = "3D"


            RKern.ParaEinstellung()
            ' If the file is missing or unreadable the kernel load fails, an error box is shown,
            ' and the new RKern stays unloaded.
            If RKern.Load_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", False, Nothing) Then
                RKern.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
            Else
                MsgBox("Error in the calculation-file Calc_XML.xml!", MsgBoxStyle.Critical)
                Exit Sub
            End If


            '----------------------------------------------------------------------------------

            ToolStripProgressBar1.Value = 5

            ToolStripProgressBar1.Value = 10

            SingleViewportLayout2.ActionMode = CType(8, devDept.Eyeshot.actionType)

            SingleViewportLayout2.Invalidate()
            SingleViewportLayout2.Cursor = Cursors.WaitCursor
            ToolStripProgressBar1.Value = 15

            Erstelle3D()
            RKern_Start_ID = RKern.CreationID
            AchtungWennRKernBerechnung = False

            If Zentrier Then
                SingleViewportLayout2.ZoomFit()
            End If

            SingleViewportLayout2.Cursor = Cursors.Arrow
            Me.Refresh()

            Zentrier = True


           
        Catch ex As Exception
            SingleViewportLayout2.Cursor = Cursors.Arrow
            ToolStripProgressBar1.Value = 0
            MsgBox(ex.Message)
        End Try

      
    End Sub

    ''' <summary>
    ''' Writes the current viewport entities to a Wavefront OBJ file; cancelling the dialog writes
    ''' nothing.
    ''' </summary>
    Private Sub ExportObjToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExportObjToolStripMenuItem.Click
        Dim sfd As New SaveFileDialog
        sfd.InitialDirectory = "."
        sfd.Filter = "*.Obj|*.Obj|All files (*.*)|*.*"
        sfd.FilterIndex = 1
        sfd.RestoreDirectory = True
        If sfd.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            SingleViewportLayout2.WriteOBJ(sfd.FileName, False)
        End If
    End Sub

    ''' <summary>
    ''' Holds a search string so that findMethod can serve, through AddressOf, as a Predicate(Of
    ''' BuildingO) that matches a building by its UID.
    ''' </summary>
    Public Class FindFindStrategy

        Dim _SearchString As String

        Public Sub New(ByVal SearchString As String)
            _SearchString = SearchString
        End Sub

        Public Function findMethod(ByVal Building As Rechenkern.RKern.BuildingO) As Boolean

            If Building.UID = _SearchString Then
                Return True
            Else
                Return False
            End If

        End Function

    End Class

    Structure dB_Höhen
        Dim Z1_Rel As Double
        Dim Z2_Rel As Double
        Dim Z1_Abs As Double
        Dim Z2_Abs As Double
    End Structure

End Class

''' <summary>
''' Camera subclass whose public myLocation starts at (100, 0, 0) and is overwritten by the click
''' handler when the camera is placed.
''' </summary>
Public Class myCamera
    Inherits Camera
    Public myLocation As New Point3D(100, 0, 0)
    Private myUpVector As Vector3D = Vector3D.AxisZ

End Class

#Region "maybe some use in future"


''' <summary>
''' Hidden-lines paper view whose WorkCompleted override has an empty body and does not call MyBase,
''' so the base completion step does not run.
''' </summary>
Friend Class MyHiddenLinesViewPrint
    Inherits HiddenLinesViewOnPaper

    Public Sub New(ByVal data As HiddenLinesViewSettings)
        MyBase.New(data)
    End Sub

    Protected Overrides Sub WorkCompleted(ByVal viewportLayout As ViewportLayout)
    End Sub

End Class

#End Region
