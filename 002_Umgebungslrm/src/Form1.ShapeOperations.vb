' Partial Form1 code that resets the layer and shape info controls, draws a GPS cross, places
' raster images by extent, sets the digitizing buttons for a shape type, finds picture files named
' in a shape attribute, and edits vector layers by merging, splitting, exporting, flagging
' duplicate shapes and overwriting Z values. Most of the editing routines work on the layer named
' by ALayerName and read shape UIDs from cmbShpId. Index 0 of cmbShpId is taken to be the "All"
' entry and later entries are UIDs, which is how Find_Double_Shapes_and_Select fills it. Each
' editing routine ends with GIS.Update so the map redraws.
Imports System.IO
Imports System.Data.OleDb
Imports System.Threading
Imports System.Collections.Generic
Imports TatukGIS.NDK.WinForms
Imports TatukGIS.NDK
Imports System.Security.Cryptography
Imports System.Math
Imports System.Resources
Imports System.Data
Imports devDept.Eyeshot, devDept.Graphics, devDept.Geometry
Imports BTReaderInterface
Imports System.Drawing.Printing
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variabeln"


#End Region

#Region "TabPage2 - Layer Info"


    ''' <summary>
    ''' Puts the shape tab back to its empty state; once cmbShpId is cleared, SelectedItem is
    ''' Nothing, so CombineShapes and CombineShapes_gleiche_ID exit at once until it is filled
    ''' again.
    ''' </summary>
    Public Sub ClearShpTab()
        Lbl_Sel_Shp_LayerName.Text = "-"
        PictureBox6.Image = Nothing
        Label2.Text = ""

        PictureBox7.Visible = False

        Label3.Text = ""
        cmbShpId.Items.Clear()
        cmbShpId.Text = ""

        ' Drops any pending cell edit before the rows are removed.
        TabShpInfo.CancelEdit()
        TabShpInfo.Rows.Clear()


        PictureBox8.Visible = False
        Label11.Text = ""
    End Sub


    ''' <summary>
    ''' Shares PictureBox6, Label2 and PictureBox7 with ClearShpTab, so calling either one clears
    ''' that common preview.
    ''' </summary>
    Public Sub ClearLayerInfoTab()

        LblLayerName.Text = "-"
        PictureBox6.Image = Nothing
        Label2.Text = ""

        PictureBox7.Visible = False

        TabPage2.Text = "-"
        DataGridView1.Visible = False
        ListView1.Visible = False
        TextBox1.Text = ""

        LayerKomment.Text = ""
        GroupBox1.Visible = False

        CmbObjektarten.Items.Clear()
        ' The key is the string "0", so the image-list entry is picked by that key name, not by
        ' index 0.
        TabPage2.ImageKey = CStr(0)
    End Sub


#End Region

    ''' <summary>
    ''' Draws a red cross at the GPS position on the shared Graphics g, and does nothing when GPS is
    ''' Nothing. The map position is turned into screen pixels, and each arm reaches GPS_Size pixels
    ''' on both sides. For example, with GPS_Size 10 at pixel (200,150) the lines run from x 190 to
    ''' 210 and from y 140 to 160. The pen is made and disposed on every call.
    ''' </summary>
    Public Sub Draw_GPS()
        If Not IsNothing(GPS) Then
            Dim GPSPosPixel As System.Drawing.Point
            Dim gpsPen As Pen
            GPSPosPixel = GIS.MapToScreen(GPS.GPS_Position)
            gpsPen = New Pen(Color.Red, My.Settings.GPS_Width)
            g.DrawLine(gpsPen, GPSPosPixel.X - My.Settings.GPS_Size, GPSPosPixel.Y, GPSPosPixel.X + My.Settings.GPS_Size, GPSPosPixel.Y)
            g.DrawLine(gpsPen, GPSPosPixel.X, GPSPosPixel.Y - My.Settings.GPS_Size, GPSPosPixel.X, GPSPosPixel.Y + My.Settings.GPS_Size)
            gpsPen.Dispose()
        End If
    End Sub
    Public Sub Set_Image_Extent(ByVal Image_Layer_Name As String, ByVal Img_Bottom_Corner_X As Double, _
                                ByVal Img_Bottom_Corner_Y As Double, ByVal Img_Width As Double, _
                                ByVal Img_Height As Double, _
                                Optional ByVal Write_World_File As Boolean = True)
        '**************************************************************************************************
        ' Das Bild "Image_Layer_Name" wird am Punkt "Img_Bottom_Corner_X/Img_Bottom_Corner_Y" (=unten links) 
        ' platziert und in X und Y-Richtung auf die Breite / Höhe "Img_Width / Img_Height" skaliert.
        ' Es wird automatisch eine *.wld-Datei geschrieben.
        '**************************************************************************************************
        Dim Img_Extend As TGIS_Extent
        Img_Extend = New TatukGIS.NDK.TGIS_Extent()
        ' Only layers whose direct base class is named TGIS_LayerPixel are handled; for any other
        ' layer the call changes nothing.
        If GIS.Get(Image_Layer_Name).GetType.BaseType.Name = "TGIS_LayerPixel" Then
            Dim Layer_Pixel As TGIS_LayerPixel
            Layer_Pixel = CType(GIS.Get(Image_Layer_Name), TGIS_LayerPixel)
            With Img_Extend
                ' The given corner is the lower left. Corner (1000, 2000) with width 500 and
                ' height 300 gives X 1000 to 1500 and Y 2000 to 2300.
                .XMax = Img_Bottom_Corner_X + Img_Width
                .XMin = Img_Bottom_Corner_X
                .YMax = Img_Bottom_Corner_Y + Img_Height
                .YMin = Img_Bottom_Corner_Y
            End With
            Layer_Pixel.Extent = Img_Extend

            If Write_World_File = True Then
                ' The world file is built from the extent just assigned, the raster's pixel width
                ' and height and its file path, with the maxima passed before the minima.
                SaosKalibrierung.WriteWorldFile(Layer_Pixel.Extent.XMax, Layer_Pixel.Extent.YMax, Layer_Pixel.Extent.XMin, Layer_Pixel.Extent.YMin, _
                               Layer_Pixel.BitWidth, Layer_Pixel.BitHeight, Layer_Pixel.Path)
            End If
            GIS.Update()
        End If
    End Sub

    ''' <summary>
    ''' Any language other than deutsch gets the English caption; the terrain flag only adds the
    ''' "(Gelände)"/"(Terrain)" suffix.
    ''' </summary>
    Public Sub SetUseInCalculationBox(Optional ByVal Gelände As Boolean = False)


        If Gelände = True Then
            If Sprache = Sprachen.deutsch Then
                UseInCalculation.Text = "Verwende in Berechnung (Gelände)"
            Else
                UseInCalculation.Text = "Use in Calculation (Terrain)"
            End If
        Else
            If Sprache = Sprachen.deutsch Then
                UseInCalculation.Text = "Verwende in Berechnung"
            Else
                UseInCalculation.Text = "Use in Calculation"
            End If
        End If

    End Sub
    ''' <summary>
    ''' Point and MultiPoint enable only the point tool, Arc only the line tool, and Polygon both
    ''' the polygon and circle tools. Unknown disables all four drawing buttons but leaves
    ''' btnEditShp as it was. Any other shape type changes no button.
    ''' </summary>
    Public Sub SetDigButtons(ByVal ShapeTyp As TatukGIS.NDK.TGIS_ShapeType)

        Select Case ShapeTyp
            Case TGIS_ShapeType.Point
                BtnPoint.Enabled = True
                BtnLine.Enabled = False
                BtnPolygon.Enabled = False
                BtnCircle.Enabled = False
                btnEditShp.Enabled = True
            Case TGIS_ShapeType.MultiPoint
                BtnPoint.Enabled = True
                BtnLine.Enabled = False
                BtnPolygon.Enabled = False
                BtnCircle.Enabled = False
                btnEditShp.Enabled = True
            Case TGIS_ShapeType.Arc
                BtnPoint.Enabled = False
                BtnLine.Enabled = True
                BtnPolygon.Enabled = False
                BtnCircle.Enabled = False
                btnEditShp.Enabled = True
            Case TGIS_ShapeType.Polygon
                BtnPoint.Enabled = False
                BtnLine.Enabled = False
                BtnPolygon.Enabled = True
                BtnCircle.Enabled = True
                btnEditShp.Enabled = True
            Case TGIS_ShapeType.Unknown
                BtnPoint.Enabled = False
                BtnLine.Enabled = False
                BtnPolygon.Enabled = False
                BtnCircle.Enabled = False
        End Select
    End Sub

    ''' <summary>
    ''' Returns the existing picture files named in a shape's picture field. The shape comes from
    ''' the arguments when both are given (UID above -1 and a non-empty layer name). Otherwise it
    ''' comes from the selected cmbShpId entry and Lbl_Sel_Shp_LayerName. No selection, or the "All"
    ''' entry, returns an empty list.
    ''' </summary>
    Public Function CreatePicPaths(Optional ByVal _ShpUID As Integer = -1, Optional ByVal _LayerName As String = "") As List(Of String)
        Dim ShpID As Integer = -1
        Dim LayerName As String = ""
        Dim Shp As TGIS_LayerSHP = New TatukGIS.NDK.TGIS_LayerSHP
        Dim Picture_File_Path As String = ""
        Dim Return_List As New List(Of String)




        If _ShpUID > -1 And _LayerName <> "" Then
            LayerName = _LayerName
            ShpID = _ShpUID
        ElseIf cmbShpId.SelectedIndex > -1 Then
            If Not cmbShpId.Items(cmbShpId.SelectedIndex) Is Nothing Then
                If cmbShpId.Items(cmbShpId.SelectedIndex).ToString = "All" Then
                    Return Return_List
                End If
            End If


            ShpID = CInt(cmbShpId.Items(cmbShpId.SelectedIndex))
            LayerName = Lbl_Sel_Shp_LayerName.Text
        Else
            Return Return_List
        End If




        ' The runtime type name must be exactly TGIS_LayerSHP, so a layer of a derived class does
        ' not match and the list stays empty.
        If ShpID > -1 AndAlso GIS.Get(LayerName).GetType.Name = "TGIS_LayerSHP" Then

            Shp = CType(GIS.Get(LayerName), TGIS_LayerSHP)

            ' The attribute field that holds picture names is looked up per layer under the key
            ' "Picture"; an empty name means the layer has no picture field.
            Dim PicField = LayerV.LayerListe(LayerName)("Picture")
            If PicField <> "" Then
                Dim TestShp As TatukGIS.NDK.TGIS_Shape = CType(Shp, TGIS_LayerVector).GetShape(ShpID)
                If Not TestShp Is Nothing Then
                    Dim Value As String = CType(TestShp.GetField(PicField), String)

                    If Not IsNothing(Value) Then

                        ' The field holds a semicolon-separated list, and the result keeps its
                        ' order and any repeated entries. For "a.jpg; C:\img\b.jpg", "a.jpg" is
                        ' looked up in the picture folders and "C:\img\b.jpg" is used as given.
                        ' Names whose file is not found anywhere are dropped without notice.
                        Dim allPics() As String = Value.Split(CType(";", Char))
                        For i = 0 To allPics.Length - 1

                            ' In Visual Basic "\\" is two literal backslashes, so an entry counts
                            ' as a full path when it has a drive colon or a UNC-style double
                            ' backslash.
                            If allPics(i).Contains(":") Or allPics(i).Contains("\\") Then
                                Picture_File_Path = allPics(i).Trim

                                If File.Exists(Picture_File_Path) Then
                                    Return_List.Add(Picture_File_Path)
                                End If
                            Else
                                Picture_File_Path = Path.Combine(ProjSetup.General.PathToPictureFolder, allPics(i).Trim)

                                If File.Exists(Picture_File_Path) Then
                                    Return_List.Add(Picture_File_Path)
                                Else
                                    ' The alternative folder is tried only when the main picture
                                    ' folder lacks the file, so a file present in both is returned
                                    ' once, from the main folder.
                                    Picture_File_Path = Path.Combine(ProjSetup.Misc.Alternativ_Path_to_Pictures, allPics(i).Trim)

                                    If File.Exists(Picture_File_Path) Then
                                        Return_List.Add(Picture_File_Path)
                                    End If
                                End If
                            End If

                        Next

                    End If
                End If
            End If
        End If
        Return Return_List
    End Function

    ''' <summary>
    ''' Merges every shape listed in cmbShpId into one and needs at least two UIDs after the "All"
    ''' entry.
    ''' </summary>
    Public Sub CombineShapes()
        Try
            Dim GisLayer As TGIS_LayerVector = CType(GIS.Get(ALayerName), TGIS_LayerVector)


            If IsNothing(cmbShpId.SelectedItem) Then
                Exit Sub
            End If

            If cmbShpId.Items.Count <= 2 Then
                'Nur ein Shape ist vorhanden
                Exit Sub
            End If

            ' Index 0 is skipped as the "All" entry. For items All, 5, 8, 12, shape 5 first
            ' absorbs 8 and then 12, and 8 and 12 are deleted.
            Dim GisShape As TGIS_Shape = GisLayer.GetShape(CInt(cmbShpId.Items(1)))
            Dim GisShape2 As TGIS_Shape
            For i = 2 To cmbShpId.Items.Count - 1

                GisShape2 = GisLayer.GetShape(CInt(cmbShpId.Items(i)))

                ' Combine puts the union into the shape it is called on and returns it, which becomes the base for the next
                ' step. Each merged shape is deleted. The shape at Items(1) is never deleted here.
                GisShape = GisShape.Combine(GisShape2, TGIS_TopologyCombineType.TGIS_CombineUnion)
                GisShape2.Delete()

            Next


        Catch ex As Exception
            ' An error ends the loop, but merges already done stay in the layer.
            MessageBox.Show(ex.Message)
        End Try
        ' Runs after a caught error too, but not after the early Exit Sub returns inside the Try.
        GIS.Update()
    End Sub
    ''' <summary>
    ''' Like CombineShapes, but merges only shapes whose NAME attribute is equal, so each name ends
    ''' up as one shape.
    ''' </summary>
    Public Sub CombineShapes_gleiche_ID()
        Try
            Dim GisLayer As TGIS_LayerVector = CType(GIS.Get(ALayerName), TGIS_LayerVector)
            Dim NameToID As Dictionary(Of String, List(Of Integer))

            If IsNothing(cmbShpId.SelectedItem) Then
                Exit Sub
            End If

            If cmbShpId.Items.Count <= 2 Then
                'Nur ein Shape ist vorhanden
                Exit Sub
            End If
            NameToID = New Dictionary(Of String, List(Of Integer))
            Dim Name As String

            ' Builds a map from NAME to UIDs in combo order. For items All, 3, 4, 7 with names A,
            ' B, A, the map is A:[3,7] and B:[4]. Shape 3 absorbs 7 and 7 is deleted, while 4 is
            ' left alone.
            For X = 1 To cmbShpId.Items.Count - 1
                Name = GisLayer.GetShape(CInt(cmbShpId.Items(X))).GetField("NAME").ToString
                If NameToID.ContainsKey(Name) = False Then
                    Dim ls As New List(Of Integer)
                    ls.Add(CInt(cmbShpId.Items(X)))
                    NameToID.Add(Name, ls)
                Else
                    NameToID.Item(Name).Add(CInt(cmbShpId.Items(X)))
                End If

            Next
            For Each keyValue In NameToID
                ' Names held by a single shape are left unchanged.
                If keyValue.Value.Count > 1 Then
                    Dim GisShape As TGIS_Shape = GisLayer.GetShape(keyValue.Value.Item(0))
                    Dim GisShape2 As TGIS_Shape
                    For i = 1 To keyValue.Value.Count - 1

                        GisShape2 = GisLayer.GetShape(keyValue.Value.Item(i))

                        GisShape = GisShape.Combine(GisShape2, TGIS_TopologyCombineType.TGIS_CombineUnion)
                        GisShape2.Delete()

                    Next
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        GIS.Update()
    End Sub
    ''' <summary>
    ''' Turns each part of a multipart shape into its own new shape with the same attributes, then
    ''' deletes the original. With "All" selected it does this for every UID after index 0;
    ''' otherwise only the selected shape is split.
    ''' </summary>
    Public Sub SplitShapeParts()

        Dim GisLayer As TGIS_LayerVector = CType(GIS.Get(ALayerName), TGIS_LayerVector)
        Dim GisShape As TGIS_Shape
        Dim GisShape2 As TGIS_Shape
        Dim i As Integer
        Dim j As Integer

        Try
            If cmbShpId.SelectedItem.ToString = "All" Then
                For i = 1 To cmbShpId.Items.Count - 1

                    GisShape = GisLayer.GetShape(CInt(cmbShpId.Items(i)))
                    If GisShape.GetNumParts > 1 Then
                        j = 0
                        ' The check is made after each pass, which is fine here because the shape
                        ' has more than one part.
                        Do
                            GisShape2 = GisLayer.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XY)
                            ' Each new shape gets the original's attribute values and one part
                            ' holding part j's points in order. Parts of 4, 5 and 4 points give
                            ' three new shapes of 4, 5 and 4 points.
                            GisShape2.CopyFields(GisShape)
                            GisShape2.AddPart()
                            For k = 0 To GisShape.GetPartSize(j) - 1
                                GisShape2.AddPoint(GisShape.GetPoint(j, k))
                            Next
                            j += 1
                        Loop While j < GisShape.GetNumParts
                        ' The delete is applied to the editable shape that MakeEditable returns.
                        GisShape = GisShape.MakeEditable
                        GisShape.Delete()
                    End If

                Next
            Else
                GisShape = GisLayer.GetShape(CInt(cmbShpId.SelectedItem))

                If GisShape.GetNumParts > 1 Then
                    For j = 0 To GisShape.GetNumParts - 1
                        GisShape2 = GisLayer.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XY)
                        GisShape2.CopyFields(GisShape)
                        GisShape2.AddPart()
                        For k = 0 To GisShape.GetPartSize(j) - 1
                            GisShape2.AddPoint(GisShape.GetPoint(j, k))
                        Next
                    Next
                    GisShape.Delete()
                End If
            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        GIS.Update()
    End Sub

    ''' <summary>
    ''' The export form chooses the source layer, extent mode, shape type, query and coordinate
    ''' system, and the save dialog then gives the target file. The file extension picks the layer
    ''' class, and ImportLayer copies the filtered shapes into it. Cancelling either dialog leaves
    ''' without exporting.
    ''' </summary>
    Private Sub actFileExportExecute()
        expForm = New Viewer.ExportForm()
        Try
            Dim ext As String

            dlgFileSave = New SaveFileDialog()
            dlgFileSave.Filter = "Arcview Shape File (*.shp, *.shx, *.dbf)|*.SHP|Autocad (*.dxf)|*.DXF|Mapinfo Interchange (*.mif, *.mid)|*.MIF"
            expForm.mainForm = Me
            If expForm.ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If
            dlgFileSave.FileName = ""
            If dlgFileSave.ShowDialog() <> DialogResult.OK Then
                Exit Sub
            End If

            ext = Path.GetExtension(dlgFileSave.FileName)
            Dim newLayer As TatukGIS.NDK.TGIS_LayerVector
            ' The extension is lowercased before comparing, so ".SHP" matches too. ".ttkls" is not
            ' offered in the filter but is accepted when typed, and that layer is created from the
            ' file name.
            If [String].Compare(ext.ToLower(), ".shp") = 0 Then
                newLayer = New TatukGIS.NDK.TGIS_LayerSHP()

            ElseIf [String].Compare(ext.ToLower(), ".mif") = 0 Then
                newLayer = New TatukGIS.NDK.TGIS_LayerMIF()

            ElseIf [String].Compare(ext.ToLower(), ".dxf") = 0 Then
                newLayer = New TatukGIS.NDK.TGIS_LayerDXF()


            ElseIf [String].Compare(ext.ToLower(), ".ttkls") = 0 Then
                newLayer = CType(TGIS_Utils.GisCreateLayer("", dlgFileSave.FileName), TGIS_LayerVector)
            Else
                MessageBox.Show("Unrecognized file extension")
                Exit Sub
            End If
            Dim newShapeType As TGIS_ShapeType = TGIS_ShapeType.Unknown
            Dim newExtent As TGIS_Extent
            newExtent = TGIS_Utils.GisWholeWorld()
            Dim keepFields As Boolean
            keepFields = False


            ' 0 exports the whole world, 1 the visible extent, and 2 the visible extent with
            ' keepFields set. Any other value stops with a message before anything is written.
            Select Case expForm.SelectedExtent

                Case 0
                    ' all extent
                    newExtent = TGIS_Utils.GisWholeWorld()
                    keepFields = False
                    Exit Select
                Case 1
                    ' visible extent
                    newExtent = GIS.VisibleExtent
                    keepFields = False
                    Exit Select
                Case 2
                    ' visible extent, keep fields
                    newExtent = GIS.VisibleExtent
                    keepFields = True
                    Exit Select
                Case Else
                    MessageBox.Show("Untested extent case.")
                    Exit Sub

            End Select
            ' Combo index 0 to 5 maps to Unknown, Arc, Polygon, Point, MultiPoint and MultiPatch.
            ' Any other index stops with a message.
            Select Case expForm.cmbShapeType.SelectedIndex

                Case 0
                    newShapeType = TGIS_ShapeType.Unknown
                    Exit Select
                Case 1
                    newShapeType = TGIS_ShapeType.Arc
                    Exit Select
                Case 2
                    newShapeType = TGIS_ShapeType.Polygon
                    Exit Select
                Case 3
                    newShapeType = TGIS_ShapeType.Point
                    Exit Select
                Case 4
                    newShapeType = TGIS_ShapeType.MultiPoint
                    Exit Select
                Case 5
                    newShapeType = TGIS_ShapeType.MultiPatch
                    Exit Select
                Case Else
                    MessageBox.Show("Untested shape type case.")
                    Exit Sub
            End Select
            Try
                ' Path and CS are set before ImportLayer reads the layer named in cmbLayersList,
                ' filtered by the extent, shape type and the query text from edtQuery.
                newLayer.Path = dlgFileSave.FileName
                newLayer.CS = expForm.CS
                newLayer.ImportLayer(CType(GIS.Get(expForm.cmbLayersList.Text), TGIS_LayerVector), newExtent, newShapeType, expForm.edtQuery.Text, keepFields)
            Finally
                ' There is no Catch in either Try, so import errors reach the caller after both
                ' Finally blocks run.
                newLayer = Nothing
            End Try
        Finally
            ' Runs on every exit path, including the early Exit Sub returns after a cancelled
            ' dialog or an unknown extension.
            expForm.Dispose()
            If Not IsNothing(dlgFileSave) Then dlgFileSave.Dispose()
            expForm = Nothing
        End Try

    End Sub

#Region "Find Same Shapes"
    ''' <summary>
    ''' For each shape, looks for other unselected shapes in its extent that are spatially equal. On
    ''' the first such match it selects both and adds the match's UID to cmbShpId. The combo is
    ''' reset to "All" plus these UIDs, and the label is set to ALayerName, so CombineShapes and
    ''' SplitShapeParts then act on the duplicates found.
    ''' </summary>
    Public Sub Find_Double_Shapes_and_Select()
        Dim GisLayer As TGIS_LayerVector = CType(GIS.Get(ALayerName), TGIS_LayerVector)
        Dim gisshape2 As TGIS_Shape

        Lbl_Sel_Shp_LayerName.Text = ALayerName
        cmbShpId.Items.Clear()
        cmbShpId.Items.Add("All")

        For Each s As TGIS_Shape In GisLayer.Loop((GisLayer.Extent)) 'Do for All Shapes
            ' Already selected shapes are left out of the search. With three equal shapes A, B, C
            ' visited in that order, A finds B, then B finds C, and C finds nothing. The combo
            ' then holds All, B, C, and A's UID is never added.
            For Each s2 As TGIS_Shape In GisLayer.Loop(s.Extent, "GIS_SELECTED='false'", s, TGIS_Utils.GIS_RELATE_EQUALITY) ' All  Shapes in the existing Extent which are not selected (with same extend and lastet Shape)
                ' The search can return the outer shape itself, so a match needs a different UID.
                If s.Uid <> s2.Uid Then
                    s = s.MakeEditable
                    s.IsSelected = True 'Select Shape
                    gisshape2 = s2.MakeEditable
                    gisshape2.IsSelected = True 'Select Shape
                    cmbShpId.Items.Add(gisshape2.Uid)
                    Exit For 'jump from inner loop
                End If
            Next

        Next 'next Shape
        GIS.Update()
    End Sub

    ''' <summary>
    ''' Marks duplicates through the DOPPELT attribute instead of the combo: the first unselected
    ''' shape matching the given nine-character relation pattern is selected and gets DOPPELT = 1. A
    ''' shape already flagged with DOPPELT = 1 flags no others. For a matching pair A, B, A marks B,
    ''' and B, now flagged, marks nobody.
    ''' </summary>
    Public Sub SelectSameShapes()
        Dim GisLayer As TGIS_LayerVector = CType(GIS.Get(ALayerName), TGIS_LayerVector)
        Dim gisshape2 As TGIS_Shape

        For Each s As TGIS_Shape In GisLayer.Loop((GisLayer.Extent)) 'Do for All Shapes
            For Each s2 As TGIS_Shape In GisLayer.Loop(s.Extent, "GIS_SELECTED='false'", s, "T*F***FF*") ' All  Shapes in the existing Extent which are not selected (with same extend and lastet Shape)
                If s.Uid <> s2.Uid Then
                    If s.GetField("DOPPELT") = 0 Then
                        gisshape2 = s2.MakeEditable
                        gisshape2.IsSelected = True 'Select Shape
                        gisshape2.SetField("DOPPELT", 1)
                        Exit For 'jump from inner loop
                    End If
                End If
            Next

        Next 'next Shape

        GIS.Update()
    End Sub
#End Region

    ''' <summary>
    ''' For each selected shape in the ALayerName layer, sets the Z of every vertex to the value of
    ''' the given attribute field, keeping X, Y and the part layout. Nothing happens when the field
    ''' is not found.
    ''' </summary>
    Public Sub SetPointZ_from_dBase(ByVal Field_Name As String)

        Dim SHPlayer As New TGIS_LayerSHP
        SHPlayer = CType(GIS.Get(ALayerName), TGIS_LayerSHP)

        If Not IsNothing(SHPlayer) Then
            If CType(SHPlayer, TGIS_LayerVector).FindField(Field_Name) > -1 Then

                For Each Shp As TGIS_Shape In CType(SHPlayer, TGIS_LayerVector).Loop()

                    If Shp.IsSelected = True Then
                        Dim z_val As Double = CType(Shp.GetField(Field_Name), Double)
                        Dim Liste As New List(Of TGIS_Point3D)
                        Dim Teilgrenzen As New List(Of Integer)

                        ' Vertices are stored in one flat list, and Teilgrenzen records the
                        ' running count at the end of each part. Parts of 4 and 3 points give 7
                        ' vertices and Teilgrenzen [4, 7].
                        For teil = 0 To Shp.GetNumParts - 1
                            For punkt = 0 To Shp.GetPartSize(teil) - 1

                                Liste.Add(Shp.GetPoint3D(teil, punkt))

                            Next
                            Teilgrenzen.Add(Liste.Count)
                        Next

                        ' The editable shape's geometry is cleared and rebuilt from the saved list
                        ' between Lock and Unlock.
                        Shp = Shp.MakeEditable
                        Shp.Reset()

                        Shp.Lock(TGIS_Lock.Extent)


                        Shp.AddPart()

                        For idx = 0 To Liste.Count - 1

                            ' A new part starts at each index equal to a recorded boundary, so
                            ' index 4 opens the second part and the final count 7 is never
                            ' reached. The idx > 0 check keeps the first part from being opened
                            ' twice when a leading part is empty.
                            If idx > 0 AndAlso Teilgrenzen.Contains(idx) Then Shp.AddPart()
                            Shp.AddPoint3D(TGIS_Utils.GisPoint3D(Liste(idx).X, Liste(idx).Y, z_val))

                        Next

                        Shp.Unlock()

                    End If
                Next

            End If
        End If

    End Sub

End Class
