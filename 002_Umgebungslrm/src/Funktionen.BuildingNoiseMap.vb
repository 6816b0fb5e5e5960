' Turns a building noise XML file into two layers on the map in Form1.GIS, one of point markers
' and one of polygons, each carrying per-floor day, evening, night and combined levels, then fills
' the floor selector and applies a saved style. Alongside it sit a viewer that opens the first of
' a list of image files in a new window sized from the picture, and three overloads that turn
' space-separated coordinate text into numbers. QSI_EXport writes the project layers and the
' spectra they reference as shapefiles with an index file. SAOS_Höhen splits a height text into
' two values and an absolute flag. The map work depends on Form1 and its controls, and the viewer
' keeps its window in Picform so that a later call can close it.
Partial Public Class Funktionen

    ''' <summary>
    ''' Rebuilds Building_Noise_Map and Building_Points from the file at _path. Any exception inside
    ''' is shown in a message box and not passed to the caller. Layers already added stay on the map
    ''' with whatever shapes were written before the failure.
    ''' </summary>
    Public Shared Sub ShowBuildingNoiseMap(ByVal _path As String)

        ' Culture name saved before the switch to the invariant culture, so the Finally block can
        ' restore it.
        Dim AktCulture As String = My.Application.Culture.Name
        Try

            Dim Path_XML_File As String = ""
            Path_XML_File = _path

            ' A missing file returns before the culture is changed, but the Finally still runs and
            ' sets the saved culture again.
            If My.Computer.FileSystem.FileExists(Path_XML_File) = False Then
                MsgBox("File Not Found!", MsgBoxStyle.Information)
                Exit Sub
            End If

            'Set invariant culture
            My.Application.ChangeCulture("")

            Dim k As Integer = 0

            Dim nrGeb_idx As Integer = 0
            ' Highest floor index that produced a shape. It sizes the floor selector after
            ' parsing.
            Dim Floor As Integer = 0

            Dim Noise_Map As New TatukGIS.NDK.TGIS_LayerVector
            Dim Layer_BPoints As New TatukGIS.NDK.TGIS_LayerVector

            Dim Tat_Utils As New TatukGIS.NDK.TGIS_Utils


            ' Old layers with these names are removed first, so each load starts from fresh, empty
            ' layers instead of adding to the previous ones.
            If Not IsNothing(Form1.GIS.Get("Building_Noise_Map")) Then
                Form1.GIS.Delete("Building_Noise_Map")
            End If

            If Not IsNothing(Form1.GIS.Get("Building_Points")) Then
                Form1.GIS.Delete("Building_Points")
            End If


            ' Both layers are built with no file path over the current map extent. RecalcExtent
            ' after parsing fits the extents to the shapes.
            Noise_Map.Build("", Form1.GIS.Extent, TatukGIS.NDK.TGIS_ShapeType.Polygon)
            Noise_Map.Name = "Building_Noise_Map"
            Noise_Map.Caption = ""
            ' Polygon fields are floor and Building_ID as text, the five levels as floats, and an
            ' _M set that is filled from the Max*_V_n lists.
            Noise_Map.AddField("Floor", TatukGIS.NDK.TGIS_FieldType.String, 16, 2)
            Noise_Map.AddField("LeqD", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Noise_Map.AddField("LeqE", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Noise_Map.AddField("LeqN", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Noise_Map.AddField("LeqDE", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Noise_Map.AddField("LeqDEN", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Noise_Map.AddField("FNR", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)

            Noise_Map.AddField("LeqD_M", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Noise_Map.AddField("LeqE_M", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Noise_Map.AddField("LeqN_M", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Noise_Map.AddField("LeqDE_M", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Noise_Map.AddField("LeqDEN_M", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)

            Noise_Map.AddField("Building_ID", TatukGIS.NDK.TGIS_FieldType.String, 16, 2)

            ' The point layer has the same level fields, but MAX_P_* flags in place of the _M
            ' values.
            Layer_BPoints.Build("", Form1.GIS.Extent, TatukGIS.NDK.TGIS_ShapeType.Point)
            Layer_BPoints.Name = "Building_Points"

            Layer_BPoints.AddField("Floor", TatukGIS.NDK.TGIS_FieldType.String, 16, 2)
            Layer_BPoints.AddField("LeqD", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Layer_BPoints.AddField("LeqE", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Layer_BPoints.AddField("LeqN", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Layer_BPoints.AddField("LeqDE", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Layer_BPoints.AddField("LeqDEN", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Layer_BPoints.AddField("FNR", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)

            Layer_BPoints.AddField("MAX_P_D", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Layer_BPoints.AddField("MAX_P_E", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Layer_BPoints.AddField("MAX_P_N", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Layer_BPoints.AddField("MAX_P_DE", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)
            Layer_BPoints.AddField("MAX_P_DEN", TatukGIS.NDK.TGIS_FieldType.Float, 0, 2)

            Layer_BPoints.AddField("Building_ID", TatukGIS.NDK.TGIS_FieldType.String, 16, 2)

            Form1.GIS.Add(Noise_Map)
            Form1.GIS.Add(Layer_BPoints)

            ' Styling is applied to the instances the map returns by name after Add.
            Noise_Map = Form1.GIS.Get("Building_Noise_Map")
            Layer_BPoints = Form1.GIS.Get("Building_Points")

            ' The Clear pattern draws the polygons without fill.
            DirectCast(Noise_Map.Params.Area, TatukGIS.NDK.TGIS_ParamsFeature).Pattern = TatukGIS.NDK.TGIS_BrushStyle.Clear


            ' Downward triangles of size 150 with a 20-wide black solid outline. A style file
            ' found later replaces all of these settings.
            Layer_BPoints.Params.Marker.Size = 150
            Layer_BPoints.Params.Marker.Style = TatukGIS.NDK.TGIS_MarkerStyle.TriangleDown
            DirectCast(Layer_BPoints.Params.Marker, TatukGIS.NDK.TGIS_ParamsFeature).OutlineWidth = 20
            DirectCast(Layer_BPoints.Params.Marker, TatukGIS.NDK.TGIS_ParamsFeature).OutlinePattern = TatukGIS.NDK.TGIS_BrushStyle.Solid
            DirectCast(Layer_BPoints.Params.Marker, TatukGIS.NDK.TGIS_ParamsFeature).OutlineColor = Drawing.Color.Black
            Layer_BPoints.Params.Labels.Alignment = TatukGIS.NDK.TGIS_LabelAlignment.Center


            nrGeb_idx = 0
            k = 0
            Dim Gebauden_ID As String = ""

            ' DTDs are ignored and no resolver is set, so no external entity or document is
            ' fetched while the file loads.
            Dim XmlSettings As New System.Xml.XmlReaderSettings
            XmlSettings.DtdProcessing = System.Xml.DtdProcessing.Ignore
            XmlSettings.XmlResolver = Nothing
            Dim xDoc As System.Xml.XPath.XPathDocument
            Using Xml_Stream As New System.IO.FileStream(Path_XML_File, System.IO.FileMode.Open, System.IO.FileAccess.Read)
                Using Xml_Reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(Xml_Stream, XmlSettings)
                    ' The whole document is loaded into memory, and the file stream is closed
                    ' before navigation starts.
                    xDoc = New System.Xml.XPath.XPathDocument(Xml_Reader)
                End Using
            End Using
            Dim nav As System.Xml.XPath.XPathNavigator = xDoc.CreateNavigator
            Dim _text As String
            Dim str_Building As String = ""

            Dim _iterator As System.Xml.XPath.XPathNodeIterator
            Dim nav2 As System.Xml.XPath.XPathNavigator


            nav.MoveToRoot()
            _text = ""
            ' Expected nesting is BuildingNoiseMap > Building > Name, Heights, Facade > Direction,
            ' Col > level lists, XY, rect, Building_ID. Each level below steps in with
            ' MoveToFirstChild, walks the siblings with MoveToNext and steps back with
            ' MoveToParent, so the enclosing loop resumes among its own siblings.
            _iterator = nav.Select("BuildingNoiseMap")


            Dim Gebäude As TatukGIS.NDK.TGIS_Shape
            Dim Punkt_Shape As TatukGIS.NDK.TGIS_Shape


            ' Declared outside the loops, so a Col without a usable XY keeps the point of the
            ' previous Col.
            Dim Center_Pnt As TatukGIS.NDK.TGIS_Point

            Do While _iterator.MoveNext
                ' Clone leaves the iterator's own position untouched while nav2 walks the subtree.
                nav2 = _iterator.Current.Clone ' Create a copy
                nav2.MoveToFirstChild()

                Do
                    If nav2.Name = "Building" Then
                        nav2.MoveToFirstChild()
                        Do
                            Select Case nav2.Name
                                Case "Name"
                                    str_Building = nav2.Value
                                Case "Heights" ' Hoehen

                                Case "Facade"
                                    nav2.MoveToFirstChild()
                                    Do
                                        Select Case nav2.Name
                                            Case "Direction" 'Richtung

                                            Case "Col"

                                                ' These are fresh one-element arrays for each Col. A
                                                ' list missing from this Col therefore holds a
                                                ' single Nothing entry, not values left over from
                                                ' another Col.
                                                Dim LeqD_n(0) As String
                                                Dim LeqE_n(0) As String
                                                Dim LeqN_n(0) As String
                                                Dim LeqDE_n(0) As String
                                                Dim LeqDEN_n(0) As String
                                                Dim MaxD_n(0) As String
                                                Dim MaxE_n(0) As String
                                                Dim MaxN_n(0) As String
                                                Dim MaxDE_n(0) As String
                                                Dim MaxDEN_n(0) As String
                                                Dim MaxD_V_n(0) As String
                                                Dim MaxE_V_n(0) As String
                                                Dim MaxN_V_n(0) As String
                                                Dim MaxDE_V_n(0) As String
                                                Dim MaxDEN_V_n(0) As String
                                                Dim Building_ID As String = ""
                                                Dim Rect_X(0) As Double
                                                Dim Rect_Y(0) As Double


                                                nav2.MoveToFirstChild()
                                                Do

                                                    Select Case nav2.Name
                                                        Case "LeqD_n"
                                                            ' Each list holds one value per floor, and the index
                                                            ' is the floor: "55.1;57.3;58.0" gives floors 0 to
                                                            ' 2.
                                                            LeqD_n = nav2.Value.Split(";")
                                                        Case "LeqE_n"
                                                            LeqE_n = nav2.Value.Split(";")

                                                        Case "LeqN_n"
                                                            LeqN_n = nav2.Value.Split(";")
                                                        Case "LeqDE_n"
                                                            LeqDE_n = nav2.Value.Split(";")
                                                        Case "LeqDEN_n"
                                                            LeqDEN_n = nav2.Value.Split(";")

                                                        Case "XY"

                                                            ' XY holds "x y" separated by one space. Val reads
                                                            ' each part with a period as the decimal mark, so
                                                            ' "3500.5 5400.2" gives 3500.5 and 5400.2.
                                                            Dim s As String = nav2.Value
                                                            Dim tmpX_Y() As String = s.Split(" ")

                                                            If tmpX_Y.Length > 1 Then
                                                                Center_Pnt = Tat_Utils.GisPoint(Val(tmpX_Y(0)), Val(tmpX_Y(1)))
                                                            End If

                                                        Case "rect"

                                                            ' The rect text is handed to
                                                            ' Rechenkern.RKern.Koord_to_Array together with
                                                            ' Rect_X and Rect_Y. The first four entries of those
                                                            ' arrays become the polygon corners below.
                                                            Rechenkern.RKern.Koord_to_Array(nav2.Value, Rect_X, Rect_Y, 0, 0)

                                                        Case "MaxD_n"
                                                            MaxD_n = nav2.Value.Split(";")
                                                        Case "MaxD_V_n"
                                                            MaxD_V_n = nav2.Value.Split(";")

                                                        Case "MaxE_n"
                                                            MaxE_n = nav2.Value.Split(";")
                                                        Case "MaxE_V_n"
                                                            MaxE_V_n = nav2.Value.Split(";")

                                                        Case "MaxN_n"
                                                            MaxN_n = nav2.Value.Split(";")
                                                        Case "MaxN_V_n"
                                                            MaxN_V_n = nav2.Value.Split(";")

                                                        Case "MaxDE_n"
                                                            MaxDE_n = nav2.Value.Split(";")
                                                        Case "MaxDE_V_n"
                                                            MaxDE_V_n = nav2.Value.Split(";")

                                                        Case "MaxDEN_n"

                                                            MaxDEN_n = nav2.Value.Split(";")

                                                        Case "MaxDEN_V_n"
                                                            MaxDEN_V_n = nav2.Value.Split(";")

                                                        Case "Building_ID"
                                                            Building_ID = nav2.Value

                                                    End Select

                                                Loop While nav2.MoveToNext()

                                                ' LeqD_n sets the floor count. Every other list read
                                                ' with j must be at least as long, or the index
                                                ' error ends the whole load through the outer Catch.
                                                For j As Integer = 0 To LeqD_n.Length - 1

                                                    ' Floors whose LeqDE or LeqN text is exactly "0" get
                                                    ' no shapes. The test compares text, so "0.0" still
                                                    ' passes. And, unlike AndAlso, evaluates both sides,
                                                    ' so both lists are indexed.
                                                    If LeqDE_n(j) <> "0" And LeqN_n(j) <> "0" Then


                                                        ' Each kept floor gets one point and one polygon,
                                                        ' each locked until its fields are written.
                                                        Punkt_Shape = Layer_BPoints.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Point)
                                                        Punkt_Shape.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                                                        Punkt_Shape.AddPart()

                                                        Gebäude = Noise_Map.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Polygon)
                                                        Gebäude.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                                                        Gebäude.AddPart()


                                                        ' All floors of a Col share the same point, and only
                                                        ' the Floor field tells them apart.
                                                        Punkt_Shape.AddPoint(Center_Pnt)
                                                        Punkt_Shape.SetField("Floor", j)
                                                        ' Example: kept floors 0, 1 and 3 leave Floor at 3,
                                                        ' so the selector lists Floor 0 to Floor 3.
                                                        Floor = Math.Max(Floor, j)




                                                        ' Levels are parsed with Val and rounded to two
                                                        ' decimals, which matches the two decimals declared
                                                        ' for the fields.
                                                        Punkt_Shape.SetField("LeqD", Math.Round(Val(LeqD_n(j)), 2))
                                                        Punkt_Shape.SetField("LeqE", Math.Round(Val(LeqE_n(j)), 2))
                                                        Punkt_Shape.SetField("LeqN", Math.Round(Val(LeqN_n(j)), 2))
                                                        Punkt_Shape.SetField("LeqDE", Math.Round(Val(LeqDE_n(j)), 2))
                                                        Punkt_Shape.SetField("LeqDEN", Math.Round(Val(LeqDEN_n(j)), 2))


                                                        'Max Punkte
                                                        Gebäude.SetField("LeqD_M", Math.Round(Val(MaxD_n(j)), 2))
                                                        ' A MAX_P_* flag is set to 1 only where the matching
                                                        ' Max*_n entry is exactly "1". Otherwise the field
                                                        ' is left unset.
                                                        If MaxD_n(j) = "1" Then
                                                            Punkt_Shape.SetField("MAX_P_D", 1)
                                                        End If

                                                        Gebäude.SetField("LeqD_M", Math.Round(Val(MaxD_V_n(j)), 2))
                                                        If MaxE_n(j) = "1" Then
                                                            Punkt_Shape.SetField("MAX_P_E", 1)
                                                        End If

                                                        Gebäude.SetField("LeqE_M", Math.Round(Val(MaxE_V_n(j)), 2))
                                                        If MaxN_n(j) = "1" Then
                                                            Punkt_Shape.SetField("MAX_P_N", 1)
                                                        End If

                                                        Gebäude.SetField("LeqN_M", Math.Round(Val(MaxN_V_n(j)), 2))
                                                        If MaxDE_n(j) = "1" Then
                                                            Punkt_Shape.SetField("MAX_P_DE", 1)
                                                        End If

                                                        Gebäude.SetField("LeqDE_M", Math.Round(Val(MaxDE_V_n(j)), 2))
                                                        If MaxDEN_n(j) = "1" Then
                                                            Punkt_Shape.SetField("MAX_P_DEN", 1)
                                                        End If

                                                        Gebäude.SetField("LeqDEN_M", Math.Round(Val(MaxDEN_V_n(j)), 2))


                                                        Punkt_Shape.SetField("Building_ID", Building_ID)

                                                        ' Write Values
                                                        Punkt_Shape.Unlock()

                                                        Try
                                                            ' Corners 0 to 3 form the polygon. With fewer than
                                                            ' four corners the error is caught here, and the
                                                            ' polygon keeps the points added so far but none of
                                                            ' the fields set in this block.
                                                            Gebäude.AddPoint(Tat_Utils.GisPoint(Rect_X(0), Rect_Y(0)))
                                                            Gebäude.AddPoint(Tat_Utils.GisPoint(Rect_X(1), Rect_Y(1)))
                                                            Gebäude.AddPoint(Tat_Utils.GisPoint(Rect_X(2), Rect_Y(2)))
                                                            Gebäude.AddPoint(Tat_Utils.GisPoint(Rect_X(3), Rect_Y(3)))
                                                            Gebäude.SetField("Floor", j)

                                                            Gebäude.SetField("LeqD", Math.Round(Val(LeqD_n(j)), 2))
                                                            Gebäude.SetField("LeqE", Math.Round(Val(LeqE_n(j)), 2))
                                                            Gebäude.SetField("LeqN", Math.Round(Val(LeqN_n(j)), 2))
                                                            Gebäude.SetField("LeqDE", Math.Round(Val(LeqDE_n(j)), 2))
                                                            Gebäude.SetField("LeqDEN", Math.Round(Val(LeqDEN_n(j)), 2))

                                                            Gebäude.SetField("Building_ID", Building_ID)
                                                        Catch ex As Exception

                                                        End Try

                                                        ' Unlock sits outside the Try, so the polygon is
                                                        ' released even when its corners failed.
                                                        Gebäude.Unlock()

                                                    End If


                                                Next


                                                ' Steps back from the Col children to the Col
                                                ' element, so MoveToNext continues with the next
                                                ' Direction or Col.
                                                nav2.MoveToParent()

                                        End Select
                                    Loop While nav2.MoveToNext()

                                    ' Steps back to the Facade element.
                                    nav2.MoveToParent()
                            End Select

                        Loop While nav2.MoveToNext()

                        ' Steps back to the Building element, so the outer loop moves on to the
                        ' next child of BuildingNoiseMap.
                        nav2.MoveToParent()
                    End If


                Loop While nav2.MoveToNext()

            Loop


            ' The extents were set to the whole map at Build, and recalculating fits them to the
            ' shapes that were added.
            Layer_BPoints.RecalcExtent()
            Noise_Map.RecalcExtent()

            Form1.TStripCmb_Floor.Items.Clear()

            For A As Integer = 0 To Floor
                Form1.TStripCmb_Floor.Items.Add("Floor " & A.ToString)
            Next


            ' Optional style for the point layer, kept as Building_Points.ini in the Styles folder
            ' under the user's application data.
            Dim Pfad As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Styles"

            If My.Computer.FileSystem.FileExists(Pfad & "\Building_Points.ini") Then


                Dim tmpini As New TatukGIS.NDK.TGIS_Ini(Layer_BPoints, Pfad & "\Building_Points.ini")
                ' Defaults are restored before loading, so settings absent from the ini do not
                ' keep the values set above.
                Layer_BPoints.ParamsList.ClearAndSetDefaults()
                Layer_BPoints.ParamsList.LoadFromIni(tmpini)

                Form1.GIS.Update()
            End If

            If Form1.TStripCmb_Floor.Items.Count > 0 Then
                Form1.TStripCmb_Floor.SelectedIndex = 0

                ' Shows floor 0 first. It then triggers the click handler of the LeqDE menu item
                ' and refreshes the legend before the floor toolbar is enabled and shown.
                Form1.LeqDEToolStripMenuItem.PerformClick()
                Form1.RefreshGebLK_Legende()

                Form1.ToolStrip6.Enabled = True
                Form1.ToolStrip6.Visible = True
            End If

        Catch ex As Exception
            ' Reports any failure, from reading the file to a value list that is too short.
            ' Nothing is rethrown.
            MsgBox(ex.Message, MsgBoxStyle.Information)
        Finally
            ' This runs even after an exception, after the Catch above has shown it.
            My.Application.ChangeCulture(AktCulture)
        End Try


    End Sub


    ''' <summary>
    ''' Shows the first path of PicPath in a new window. PicPath must hold at least one entry,
    ''' because Items(0) is read without a check.
    ''' </summary>
    Public Shared Sub ShowPicForm(PicPath() As String)

        ' Only one viewer at a time: the window kept in Picform from a previous call is closed
        ' first.
        If Not IsNothing(Picform) Then
            Picform.Close()
        End If



        Picform = New Form
        Dim tmpPictureBox As New PictureBox

        ' The hidden combo box named CBox carries the full path list on the form, and only the
        ' first entry is displayed here.
        Dim CBO As New ComboBox
        CBO.Visible = False
        CBO.Name = "CBox"
        CBO.Items.Clear()
        For Each index As String In PicPath
            CBO.Items.Add(index)
        Next

        If CBO.Items.Count > 0 Then CBO.SelectedIndex = 0

        tmpPictureBox.Name = "PicBox"
        tmpPictureBox.SizeMode = PictureBoxSizeMode.Zoom


        ' If the first file is missing, the new form is left unshown and nothing is displayed.
        If My.Computer.FileSystem.FileExists(CBO.Items.Item(0)) = False Then
            Exit Sub
        End If


        ' Image.FromFile keeps the file open for as long as the image exists.
        tmpPictureBox.Image = Image.FromFile(CBO.Items.Item(0))

        Dim Picwidth As Integer = tmpPictureBox.Image.Width
        Dim Pheight As Double = 500
        ' The window width is fixed at 500, and the height follows the picture's aspect ratio. A
        ' 2000 x 1500 image gives factor 4, so the window is 500 x 375.
        Dim factor As Double = Picwidth / Pheight

        Picform.Width = Picwidth / factor
        Picform.Height = tmpPictureBox.Image.Height / factor
        ' The title shows position and count, for example "(1/3) - a.png".
        Picform.Text = "(1/" & CBO.Items.Count & ") - " & CBO.Items.Item(0)
        Picform.FormBorderStyle = FormBorderStyle.Sizable
        Picform.MaximizeBox = False
        Picform.MinimizeBox = False
        Picform.StartPosition = FormStartPosition.CenterScreen
        Picform.Controls.Add(CBO)
        Picform.Controls.Add(tmpPictureBox)
        ' KeyPreview lets the form see key presses before the picture box does.
        Picform.KeyPreview = True
        tmpPictureBox.Dock = DockStyle.Fill
        Picform.Tag = "PictureFenster"
        Picform.Show()


    End Sub


    ''' <summary>
    ''' Parses "x y,x y,..." into parallel arrays, so "10 20,30 40" gives _x {10, 30} and _y {20,
    ''' 40}. Pieces with fewer than two space-separated parts are skipped, and parts after the
    ''' second are ignored.
    ''' </summary>
    Public Shared Sub Koord_to_Array(Koord_Str As String, ByRef _x As Double(), ByRef _y As Double())

        Dim Polygon_Points() As String

        Dim Pnt_x As New List(Of Double)
        Dim Pnt_y As New List(Of Double)
        Dim x_y() As String

        Polygon_Points = Koord_Str.Split(",")

        For Each P As String In Polygon_Points
            x_y = P.Split(" ")
            If x_y.Length > 1 Then
                ' The strings are converted to Double implicitly, which follows the current
                ' culture and throws on empty text. A space after a comma, as in "10 20, 30 40",
                ' gives an empty first part.
                Pnt_x.Add(x_y(0))
                Pnt_y.Add(x_y(1))
            End If
        Next

        ' The arrays passed in are replaced, not filled, so their former size does not matter.
        _x = Pnt_x.ToArray
        _y = Pnt_y.ToArray

    End Sub

    ''' <summary>
    ''' Works like the two-array overload but also returns heights, and all three arrays stay the
    ''' same length. "1 2,3 4 5" gives _x {1, 3}, _y {2, 4} and _z {0, 5}. A piece with only one
    ''' part is skipped.
    ''' </summary>
    Public Shared Sub Koord_to_Array(Koord_Str As String, ByRef _x As Double(), ByRef _y As Double(), ByRef _z As Double())

        Dim Polygon_Points() As String

        Dim Pnt_x As New List(Of Double)
        Dim Pnt_y As New List(Of Double)
        Dim Pnt_Z As New List(Of Double)
        Dim x_y() As String

        Polygon_Points = Koord_Str.Split(",")

        For Each P As String In Polygon_Points
            x_y = P.Split(" ")
            ' A piece with exactly two parts gets height 0, so its z entry stays aligned with x
            ' and y.
            If x_y.Length = 2 Then
                Pnt_x.Add(x_y(0))
                Pnt_y.Add(x_y(1))
                Pnt_Z.Add(0)
            End If
            If x_y.Length >= 3 Then
                Pnt_x.Add(x_y(0))
                Pnt_y.Add(x_y(1))
                Pnt_Z.Add(x_y(2))
            End If
        Next

        _x = Pnt_x.ToArray
        _y = Pnt_y.ToArray
        _z = Pnt_Z.ToArray

    End Sub


    ''' <summary>
    ''' Parses one point, "x y" or "x y z". Text with fewer than two parts throws on x_y_z(1). With
    ''' exactly two parts, _z keeps whatever value it had before.
    ''' </summary>
    Public Shared Sub Koord_to_Array(Koord_Str As String, ByRef _x As Double, ByRef _y As Double, Optional ByRef _z As Double = 0)

        Dim x_y_z() As String = Koord_Str.Split(" ")

        _x = x_y_z(0)
        _y = x_y_z(1)
        If x_y_z.Length >= 3 Then
            _z = x_y_z(2)
        End If

    End Sub


    ''' <summary>
    ''' Writes the project as File › Import › QSI reads it back: the folder _Path gets one shapefile
    ''' per layer of an object type that the import knows, its fields named by the keys they are
    ''' assigned to (the import assigns fields by name) and the shapes with their heights (Z), and
    ''' the file "folder name".qsi lists them under [Files] as key=layer name. The spectra that the
    ''' shapes name in SPECT_ID go into the table of the point shapefile "folder name"_SPEC (a point
    ''' at 0,0 each) in the columns the import reads, listed as spec=.
    ''' </summary>
    Sub QSI_EXport(ByVal _Path As String)
        ' Create does nothing if the folder already exists. The folder's name also names the .qsi
        ' and _SPEC files.
        Dim Ordner As New IO.DirectoryInfo(_Path)
        Ordner.Create()
        Dim SpektrenIDs As New List(Of String)
        ' False overwrites an existing index file.
        Using Writer As New IO.StreamWriter(_Path & "\" & Ordner.Name & ".qsi", False)
            Writer.WriteLine("[Files]")
            ' Each layer known to LayerV becomes one shapefile and one [Files] line, in the
            ' enumeration order of LayerListe.
            For Each aktLayer As Layer In LayerV.LayerListe.Values
                Dim Schlüssel As String
                Select Case aktLayer.Objektart
                    Case Objektarten.Punktquelle : Schlüssel = "srcp"
                    Case Objektarten.Linienquelle : Schlüssel = "srcl"
                    Case Objektarten.Flächenquelle : Schlüssel = "srca"
                    Case Objektarten.Strasse : Schlüssel = "road"
                    Case Objektarten.Schiene : Schlüssel = "rail"
                    Case Objektarten.Parkplatz : Schlüssel = "park"
                    Case Objektarten.Immissionspunkte : Schlüssel = "recv"
                    Case Objektarten.Ampel : Schlüssel = "cros"
                    Case Objektarten.Gebäude : Schlüssel = "bldg"
                    Case Objektarten.Schallschirme : Schlüssel = "barr"
                    Case Objektarten.Böschung : Schlüssel = "hlin"
                    Case Objektarten.Hoehenpunkte : Schlüssel = "hgpt"
                    Case Objektarten.Bodeneigenschaften : Schlüssel = "gabs"
                    Case Objektarten.Bewuchs : Schlüssel = "area"
                    ' Object types without a key are left out of the export.
                    Case Else : Continue For
                End Select
                Dim Quelle As TatukGIS.NDK.TGIS_LayerVector = TryCast(Form1.GIS.Get(aktLayer.LayerName), TatukGIS.NDK.TGIS_LayerVector)
                ' Layers missing from the map, or not vector layers, are skipped and get no
                ' [Files] line.
                If IsNothing(Quelle) Then Continue For

                Dim Ziel As New TatukGIS.NDK.TGIS_LayerSHP
                ' Uses the same shape type and extent as the source, with XYZM so that heights are
                ' written.
                Ziel.Build(_Path & "\" & aktLayer.LayerName & ".shp", Quelle.Extent, Quelle.DefaultShapeType, TatukGIS.NDK.TGIS_DimensionType.XYZM)
                Dim Felder As New Dictionary(Of String, String)
                For Each Zuordnung As KeyValuePair(Of String, dBFeld) In aktLayer.FeldZuordnung
                    ' Mapped fields that the source layer lacks are neither added nor copied.
                    Dim Index As Integer = Quelle.FindField(Zuordnung.Value.Feldname)
                    If Index < 0 Then Continue For
                    Ziel.AddField(Zuordnung.Key, Quelle.FieldInfo(Index).FieldType, Quelle.FieldInfo(Index).Width, Quelle.FieldInfo(Index).Decimal)
                    Felder.Add(Zuordnung.Key, Zuordnung.Value.Feldname)
                Next
                For Each Shape As TatukGIS.NDK.TGIS_Shape In Quelle.Loop(Quelle.Extent)
                    ' False adds the geometry without the source attributes. Only the mapped
                    ' fields are then written, under their keys.
                    Dim Kopie As TatukGIS.NDK.TGIS_Shape = Ziel.AddShape(Shape, False)
                    For Each Feld As KeyValuePair(Of String, String) In Felder
                        Kopie.SetField(Feld.Key, Shape.GetField(Feld.Value))
                    Next
                    ' The spectrum ID of every shape is collected, duplicates included, because
                    ' only membership is tested later.
                    If Felder.ContainsKey("SPECT_ID") Then SpektrenIDs.Add(CStr(Shape.GetField(Felder("SPECT_ID"))))
                Next
                Ziel.SaveAll()
                ' The [Files] line is written only after the shapefile has been saved.
                Writer.WriteLine(Schlüssel & "=" & aktLayer.LayerName)
            Next
            Dim Spektren As New TatukGIS.NDK.TGIS_LayerSHP
            Spektren.Build(_Path & "\" & Ordner.Name & "_SPEC.shp", Form1.GIS.Extent, TatukGIS.NDK.TGIS_ShapeType.Point)
            Spektren.AddField("NAME", TatukGIS.NDK.TGIS_FieldType.String, 255, 0)
            Spektren.AddField("ID", TatukGIS.NDK.TGIS_FieldType.String, 255, 0)
            ' Adds eight value columns, VALUE_18, VALUE_21 up to VALUE_39. Band b below writes
            ' VALUE_(18 + 3b), so band 0 goes to VALUE_18 and band 7 to VALUE_39.
            For Band As Integer = 18 To 39 Step 3
                Spektren.AddField("VALUE_" & Band, TatukGIS.NDK.TGIS_FieldType.Float, 12, 4)
            Next
            For Each Spektrum As SpekternClass.Spektrum In Spek_dB.SpektrenBL
                ' Spectra that no exported shape refers to are left out. The file and its spec=
                ' line are written even when no spectrum remains.
                If Not SpektrenIDs.Contains(Spektrum.UID) Then Continue For
                Dim Zeile As TatukGIS.NDK.TGIS_Shape = Spektren.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Point)
                Zeile.AddPart()
                Zeile.AddPoint(New TatukGIS.NDK.TGIS_Point(0, 0))
                Zeile.SetField("NAME", Spektrum.Kommentar)
                Zeile.SetField("ID", Spektrum.UID)
                For Band As Integer = 0 To 7
                    Zeile.SetField("VALUE_" & (18 + 3 * Band), Spektrum.GetSpektrumArray(Band))
                Next
            Next
            Spektren.SaveAll()
            Writer.WriteLine("spec=" & Ordner.Name & "_SPEC")
        End Using
    End Sub

    ''' <summary>
    ''' Holds a pair of heights as text, plus whether they are absolute.
    ''' </summary>
    Structure SAOS_Höhen
        Public Z1 As String
        Public Z2 As String
        Public Absolut As Boolean

        ''' <summary>
        ''' An uppercase "A" anywhere marks the heights as absolute. Then every character except
        ''' digits, ".", "," and whitespace is dropped, runs of spaces become one, and the rest is
        ''' split at spaces. "12.5 15A" gives Z1 "12.5", Z2 "15" and Absolut True. With a single
        ''' value, Z2 stays Nothing.
        ''' </summary>
        Public Sub New(SAOS_Höhenstring As String)

            Dim _Höhen As String = SAOS_Höhenstring.Trim
            Dim _Höhen_Abs As Boolean = False

            If _Höhen.Contains("A") Then
                _Höhen_Abs = True
            End If

            ' Tabs and other whitespace survive this step, but the split below does not break on
            ' them.
            _Höhen = System.Text.RegularExpressions.Regex.Replace(_Höhen, "[^0-9.,\s]", "")
            _Höhen = System.Text.RegularExpressions.Regex.Replace(_Höhen, "[ ]+", " ")


            ' A leading space left after removing letters gives an empty first entry. "A 12"
            ' becomes " 12", so Z1 is "" and Z2 is "12".
            Dim _Splits() As String = _Höhen.Split(" ")


            ' Both branches fill Z1 and Z2 the same way and differ only in Absolut.
            If _Höhen_Abs = True Then
                Me.Z1 = _Splits(0)
                If _Splits.Length >= 2 Then
                    Me.Z2 = _Splits(1)
                End If
                Me.Absolut = True
            Else
                Me.Z1 = _Splits(0)
                If _Splits.Length >= 2 Then
                    Me.Z2 = _Splits(1)
                End If
                Me.Absolut = False
            End If

        End Sub


    End Structure


    Partial Class TatukTransformation


    End Class

End Class
