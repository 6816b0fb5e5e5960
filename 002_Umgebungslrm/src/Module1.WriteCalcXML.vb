' Builds the XML input file for the calculation from the project settings and the GIS layers, and
' returns True when the whole document was written. The method first checks that at least one
' layer is marked for use in the calculation. It then switches the application culture, because
' every number is turned into text through the current culture. After that it writes one fixed
' "Setup" block, one "SetupBNM" block and one section per object kind, walking each matching
' vector layer with FindFirst/FindNext. A running bounding box of the written immission points and
' sources is widened by the reflection radius and written last. The culture is restored in every
' case.
Imports System.IO
Imports System.Math
Imports System.Xml

Imports TatukGIS.NDK


Partial Module Module1


    ''' <summary>
    ''' Writes the Rechenkern XML file
    ''' </summary>
    ''' <param name="Path">XML File Path</param>
    ''' <param name="dgv">Variant defining datagrid view</param>
    ''' <param name="_extent">Extent for calculation</param>
    ''' <param name="_verbose">Export all database fields</param>
    ''' <param name="_kachel">Tile for calculation</param>
    Public Function Write_Calc_XML(ByVal Path As String, ByVal dgv As System.Windows.Forms.DataGridView, _extent As TatukGIS.NDK.TGIS_Extent, Optional ByVal _verbose As Boolean = False, Optional ByVal _kachel As Rechenkern.RKern.Kachel = Nothing) As Boolean
        ' A single layer with VerwendeInBerechnung set is enough to go on. The loop stops at the
        ' first one, and the object kind of that layer plays no part in this check.
        Dim found_layer As Boolean = False
        For Each kvp In LayerListe
            If kvp.Value.VerwendeInBerechnung = True Then
                found_layer = True
                Exit For
            End If
        Next
        ' With no active layer the user gets a message in the current UI language and the method
        ' returns False. This happens before the culture is changed and before any file is
        ' touched, so nothing needs to be restored here.
        If Not found_layer Then
            If Sprache = Sprachen.deutsch Then
                MsgBox("Keine aktiven Layer vorhanden!", MsgBoxStyle.Critical, "MAPANDGIS")
            Else
                MsgBox("No active layers available!", MsgBoxStyle.Critical, "MAPANDGIS")
            End If
            Return False
        End If

        ' The writer starts as Nothing so that the Finally block can tell whether XmlWriter.Create
        ' was ever reached before it calls Close.
        Dim writer As System.Xml.XmlWriter = Nothing

        ' This flag stays False unless the Try block runs through to its end. Any exception raised
        ' on the way leaves it False, and that is the value returned.
        Dim Write_Calc_XML_OK As Boolean

        ' The current culture name is saved here so that the Finally block can switch back to it.
        ' The culture change below affects the whole application, not just this export.
        Dim L_name As String = My.Application.Culture.Name

        ' Most values are passed to WriteElementString as numbers or Booleans and are turned into
        ' strings through the current culture. With the flag off, the invariant culture ("")
        ' writes 1.5 as "1.5". With the flag on, "de-DE" writes the same value as "1,5". The
        ' reader of this file must expect the same format.
        If Not ProjSetup.General.changeculture_calcXML Then
            My.Application.ChangeCulture("")
        Else
            My.Application.ChangeCulture("de-DE")
        End If


        ' The body is one Try block. Any exception, from file access, a missing layer entry or a
        ' failing conversion, ends the export silently with a False result, and the Finally block
        ' still runs.
        Try

            Dim Quelltyp_NEP As String = ""
            Dim Quellgruppe_typ = ""
            Dim Quellname As String = ""

            Dim PathXML As String = ""

            ' The bounding box starts inverted, with the minimums very large and the maximums very
            ' small. This way the first Min/Max update taken from a written shape replaces the
            ' start values entirely.
            Dim _xmin As Double = 99999999.9
            Dim _ymin As Double = 99999999.9
            Dim _xmax As Double = -99999999.9
            Dim _ymax As Double = -99999999.9




            PathXML = Path
            ' The calculation folder is created if it is missing. Note that the XML itself goes to
            ' the Path argument, which this check does not cover.
            If Not Directory.Exists(ProjSetup.General.PathToCalculationFolder) Then
                Directory.CreateDirectory(ProjSetup.General.PathToCalculationFolder)
            End If
            ' Any existing file at the target path is removed first, so a failed run never leaves
            ' the previous file in place under the same name.
            If File.Exists(PathXML) Then
                File.Delete(PathXML)
            End If
            ' Form1.Notify is called before any XML is written, so the message appears even when
            ' the export later fails.
            Form1.Notify("Preparing calculation")

            Dim _extent2 As TGIS_Extent


            ' With Indent switched on, every element goes on its own indented line. This changes
            ' only the layout of the file and has no effect on the content.
            Dim settings As XmlWriterSettings = New XmlWriterSettings()
            settings.Indent = True
            writer = XmlWriter.Create(PathXML, settings)
            ' This writes the XML declaration. The root element "MAPANDGIS_Export" opened next is
            ' never closed by an explicit call; WriteEndDocument at the end closes it.
            writer.WriteStartDocument()

            'Global Informationen der Berechnung#################################################
            writer.WriteStartElement("MAPANDGIS_Export")
            ' All global calculation parameters go into "Setup" as flat child elements. Each child
            ' carries one setting copied from ProjSetup.
            writer.WriteStartElement("Setup") 'Globale Angaben

            ' Any language other than German is written as "en", so the reader only ever sees "de"
            ' or "en".
            Select Case Sprache
                Case Sprachen.deutsch
                    writer.WriteElementString("Language", "de")
                Case Sprachen.english
                    writer.WriteElementString("Language", "en")
                Case Else
                    writer.WriteElementString("Language", "en")
            End Select

            ' These general settings are converted to text as they are written. Numeric ones
            ' therefore follow the culture chosen above.
            writer.WriteElementString("BasicH", ProjSetup.General.BasicH)
            writer.WriteElementString("CalcArt", ProjSetup.General.CalcArt)
            writer.WriteElementString("Comments", ProjSetup.General.Comments)

            writer.WriteElementString("DBTolerance", ProjSetup.General.DBTolerance)

            writer.WriteElementString("DefaultG", ProjSetup.General.DefaultG)
            writer.WriteElementString("Humidity", ProjSetup.General.Humidity)
            writer.WriteElementString("LminP", ProjSetup.General.LminP)
            writer.WriteElementString("NoiseReduction", ProjSetup.General.NoiseReduction)
            writer.WriteElementString("ProjDate", ProjSetup.General.ProjDate)
            writer.WriteElementString("ProjPath", ProjSetup.General.PathToResultsFolder)
            writer.WriteElementString("ResultsTableName", ProjSetup.General.ResultsTableName)
            writer.WriteElementString("SumResultsTableName", ProjSetup.General.SumResultsTableName)

            ' When a variant grid is passed, its control name is added to the project name. For
            ' example, project "P" with grid "V1" gives "P_V1".
            If IsNothing(dgv) = True Then
                writer.WriteElementString("ProjectName", ProjSetup.General.ProjectName)
            Else
                writer.WriteElementString("ProjectName", ProjSetup.General.ProjectName & "_" & dgv.Name)
            End If
            ' The "Variant_Name" element exists only when a variant grid is given. A reader must
            ' therefore treat this element as optional.
            If IsNothing(dgv) = False Then
                writer.WriteElementString("Variant_Name", dgv.Name)
            End If

            writer.WriteElementString("Radius", ProjSetup.General.Radius)
            writer.WriteElementString("ReflRadius", ProjSetup.General.ReflRadius)
            writer.WriteElementString("RefZahl", ProjSetup.General.RefZahl)
            writer.WriteElementString("Refl_IP_ignore_own_facede", ProjSetup.General.Refl_IP_ignore_own_facede)
            writer.WriteElementString("RefZahl_S03_12", ProjSetup.General.RefZahl_Schall03_12)
            writer.WriteElementString("Lateral_Diffraction_Radius", ProjSetup.General.Lateral_Diffraction_Radius)


            ' The regulation settings are enumerations. CInt writes their integer codes rather
            ' than their names.
            writer.WriteElementString("Regulation_Industry", CInt(ProjSetup.General.Regulation_Industry))
            writer.WriteElementString("Regulation_Railroad", CInt(ProjSetup.General.Regulation_Railroad))
            writer.WriteElementString("Regulation_Road", CInt(ProjSetup.General.Regulation_Road))


            writer.WriteElementString("Temperature", ProjSetup.General.Temperature)
            writer.WriteElementString("Xmax", ProjSetup.General.Xmax)
            writer.WriteElementString("Xmin", ProjSetup.General.Xmin)
            writer.WriteElementString("Ymax", ProjSetup.General.Ymax)
            writer.WriteElementString("Ymin", ProjSetup.General.Ymin)
            writer.WriteElementString("Interp_From", ProjSetup.General.Intepolation_From)
            writer.WriteElementString("Interp_To", ProjSetup.General.Intepolation_To)
            writer.WriteElementString("GL10Flag", ProjSetup.General.GL10Flag)


            writer.WriteElementString("Agr_Aatm_Cmet_0", ProjSetup.General.Agr_Aatm_Cmet_0)


            ' This element takes its value from changeculture_eptable. That is a different setting
            ' from changeculture_calcXML, the flag that chose the culture for this file.
            writer.WriteElementString("ChangeCulture", ProjSetup.General.changeculture_eptable)
            writer.WriteElementString("OffsetX", ProjSetup.General.OffsetX)
            writer.WriteElementString("OffsetY", ProjSetup.General.OffsetY)
            writer.WriteElementString("UseTerrain", ProjSetup.Terrain.UseTerrain)
            writer.WriteElementString("TerrainPath", ProjSetup.General.PathToTerrainFile)
            ' Each meteorology array is written as one comma-separated string. Under the "de-DE"
            ' culture, whose decimals are commas, ";" separates the values, as it does the points.
            writer.WriteElementString("C0_D", ArrayToString(ProjSetup.Meteorologie.Item(Times.DAY), If(ProjSetup.General.changeculture_calcXML, ";"c, ","c)))
            writer.WriteElementString("C0_E", ArrayToString(ProjSetup.Meteorologie.Item(Times.EVENING), If(ProjSetup.General.changeculture_calcXML, ";"c, ","c)))
            writer.WriteElementString("C0_N", ArrayToString(ProjSetup.Meteorologie.Item(Times.NIGHT), If(ProjSetup.General.changeculture_calcXML, ";"c, ","c)))
            ' Calme is written separately for day, evening and night, each taken from the
            ' meteorology settings for that time.
            writer.WriteElementString("Calme_D", ProjSetup.Meteorologie.GetCalme_byTime(Times.DAY))
            writer.WriteElementString("Calme_E", ProjSetup.Meteorologie.GetCalme_byTime(Times.EVENING))
            writer.WriteElementString("Calme_N", ProjSetup.Meteorologie.GetCalme_byTime(Times.NIGHT))


            ' These are the grid height and the grid spacing of the calculation raster, copied
            ' from the raster settings.
            writer.WriteElementString("GridH", ProjSetup.Raster.GridH)
            writer.WriteElementString("GridWidth", ProjSetup.Raster.GridWidth)

            If Not IsNothing(_kachel) Then
                writer.WriteElementString("XMaxRaster", ProjSetup.Raster.XMax)
                writer.WriteElementString("XMinRaster", ProjSetup.Raster.XMin)
                writer.WriteElementString("YMaxRaster", ProjSetup.Raster.YMax)
                writer.WriteElementString("YMinRaster", ProjSetup.Raster.YMin)
            Else
                writer.WriteElementString("XMaxRaster", _kachel.XMax)
                writer.WriteElementString("XMinRaster", _kachel.XMin)
                writer.WriteElementString("YMaxRaster", _kachel.YMax)
                writer.WriteElementString("YMinRaster", _kachel.YMin)
            End If


            ' The VGrid output path is assembled from the results folder and the project name. For
            ' example, folder R and project P give R\P_VGrid.xml.
            writer.WriteElementString("VGrid_Raster_Width", ProjSetup.Raster.VGrid_Raster_Width)
            writer.WriteElementString("VGrid_Path", ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_VGrid.xml")


            ' Each time definition is appended as its integer code followed by ";". Codes 1 and 3,
            ' for example, first give "1;3;" and then, after the Remove below, "1;3".
            Dim TimeDefs As String = ""
            For Each _time As Times In ProjSetup.RefTime.TimeDef
                TimeDefs = TimeDefs & CInt(_time) & ";"
            Next
            ' This removes the trailing ";". If TimeDef is empty, the string has length 0 and
            ' Remove(-1, 1) throws. The Catch block then turns that into a False result.
            TimeDefs = TimeDefs.Remove(TimeDefs.Length - 1, 1)

            writer.WriteElementString("Time_Def", TimeDefs)
            writer.WriteElementString("ReferenceTime_D", ProjSetup.RefTime.ReferenceTime_D)
            writer.WriteElementString("ReferenceTime_E", ProjSetup.RefTime.ReferenceTime_E)
            writer.WriteElementString("ReferenceTime_N", ProjSetup.RefTime.ReferenceTime_N)
            writer.WriteElementString("TimePenalty_D", ProjSetup.RefTime.TimePenalty_D)
            writer.WriteElementString("TimePenalty_E", ProjSetup.RefTime.TimePenalty_E)
            writer.WriteElementString("TimePenalty_N", ProjSetup.RefTime.TimePenalty_N)
            writer.WriteElementString("Time_TALaerm_D", ProjSetup.RefTime.Time_TALaerm_D)
            writer.WriteElementString("Time_TALaerm_RZ", ProjSetup.RefTime.Time_TALaerm_RZ)
            writer.WriteElementString("Time_TALaerm_N", ProjSetup.RefTime.Time_TALaerm_N)
            writer.WriteElementString("UseCustomReferenceTimes", ProjSetup.RefTime.UseCustomReferenceTimes)
            ' The centre point is written as "X;Y". Each coordinate is formatted in the current
            ' culture.
            writer.WriteElementString("Center_Point", ProjSetup.Misc.Center_Point.X & ";" & ProjSetup.Misc.Center_Point.Y)

            ' This closes "Setup". Every section below is a sibling of it under the root element.
            writer.WriteEndElement()

            ' "SetupBNM" carries the GebLK settings under English element names. For example,
            ' Abstand is written as "Distance" and Stockwerke as "Floors".
            writer.WriteStartElement("SetupBNM")
            writer.WriteElementString("Distance", ProjSetup.GebLK.Abstand)
            writer.WriteElementString("Addition", ProjSetup.GebLK.Addition)
            writer.WriteElementString("Color_Bar_Width", ProjSetup.GebLK.BalkenBreite)
            writer.WriteElementString("Delta_l", ProjSetup.GebLK.Delta_l)
            writer.WriteElementString("One_Point_per_Facade", ProjSetup.GebLK.Ein_IP_pro_Fassade)
            writer.WriteElementString("FirstFloor_Z", ProjSetup.GebLK.hEG)
            writer.WriteElementString("UpperFloor_Z", ProjSetup.GebLK.hOG)
            writer.WriteElementString("MinL", ProjSetup.GebLK.MinL)
            writer.WriteElementString("Round_Up", ProjSetup.GebLK.RundenAb)
            writer.WriteElementString("Use_Round_Value", ProjSetup.GebLK.Runden)
            writer.WriteElementString("Floors", ProjSetup.GebLK.Stockwerke)
            writer.WriteElementString("Path", ProjSetup.GebLK.SavePath)

            writer.WriteEndElement()


            ' Auf dem Raster anwenden
            If ProjSetup.General.CalcArt = "3/Raster" Then
                ' For a raster calculation the bounding box starts at the raster bounds instead of
                ' the inverted start values. Sources and immission points can then only widen it,
                ' never shrink it below the raster.
                _xmin = ProjSetup.Raster.XMin
                _ymin = ProjSetup.Raster.YMin
                _xmax = ProjSetup.Raster.XMax
                _ymax = ProjSetup.Raster.YMax
            End If



            '###################################################################################################################

            'Start des Exports der Objekte aus der GIS Oberfläche.

            '###################################################################################################################

            ' Brücken exportieren

            writer.WriteStartElement("Bridge_Objects")

            ' These variables are shared by all the layer sections. Each section assigns them
            ' again for every layer before it reads them.
            Dim _status, _3D, Z_IS_ABS As String
            Dim _id As String
            Dim _layer As String

            Dim h_b As String
            Dim h_f_b As String
            Dim _RL As String
            Dim use_z_bridge As String

            Dim shp As TGIS_Shape

            Dim _layerv As TGIS_LayerVector

            ' Only layers whose object kind is bridge and that are marked for the calculation are
            ' exported here. Layers that are missing in the GIS are skipped further down.
            For Each kvp In LayerListe

                If kvp.Value.Objektart = Objektarten.Brücke And kvp.Value.VerwendeInBerechnung Then

                    ' The layer is looked up by its key in the map control. If the lookup returns
                    ' Nothing, the loop moves on to the next layer.
                    _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)

                    If IsNothing(_layerv) Then Continue For

                    ' The entries of the layer's setting (NAME, Z1_Abs and so on) are read once
                    ' per layer. They are then resolved for each shape through GetShapeValue.
                    _layer = kvp.Value("NAME")



                    h_b = kvp.Value("Z1_Abs")
                    h_f_b = kvp.Value("Z1_Rel")
                    _RL = kvp.Value("RL_L")
                    use_z_bridge = kvp.Value("USE_POINT_Z")


                    _status = kvp.Value("STATUS")
                    _3D = kvp.Value("VALUES_3D")


                    ' The caller's extent is used only when all four coordinates are non-zero; the
                    ' non-short-circuit And checks every one. An extent with XMin = 0 and the rest
                    ' set therefore falls back to the full extent of the layer.
                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                    End If

                    ' FindFirst starts a search of the layer within the extent, and FindNext
                    ' continues it until it returns Nothing. The next search on the same layer
                    ' object must not begin before this loop ends.
                    shp = _layerv.FindFirst(_extent2)

                    While Not IsNothing(shp)
                        ' Shapes whose status reads as -1 are left out. Val gives 0 for an empty
                        ' or non-numeric status, so such shapes are exported. "-1.0" reads as -1
                        ' and is skipped.
                        Dim val_ As Double = Val(Module1.GetShapeValue(_status, shp))
                        If val_ <> -1 Then


                            writer.WriteStartElement("Bridge")
                            writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                            writer.WriteElementString("Layer", shp.Layer.Name)

                            writer.WriteElementString("RL_L", Module1.GetShapeValue(_RL, shp))


                            ' Heights follow a fixed order. If no USE_POINT_Z entry is set and the
                            ' shape has Z (XYZ or XYZM), its own Z is used. Otherwise, a per-shape
                            ' value of "1" also selects Z. Anything else writes Z1_Abs/Z1_Rel and
                            ' 2D coordinates.
                            If use_z_bridge = "" And (shp.Dimension = TGIS_DimensionType.XYZ Or shp.Dimension = TGIS_DimensionType.XYZM) Then
                                writer.WriteElementString("USE_POINT_Z", CStr(1))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, True))
                            ElseIf (Module1.GetShapeValue(use_z_bridge, shp) = CStr(1)) Then
                                writer.WriteElementString("USE_POINT_Z", CStr(1))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, True))

                            Else
                                writer.WriteElementString("Z1_Abs", Module1.GetShapeValue(h_b, shp))
                                writer.WriteElementString("Z1_Rel", Module1.GetShapeValue(h_f_b, shp))
                                writer.WriteElementString("USE_POINT_Z", CStr(0))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, False))

                            End If


                            ' The GIS UID of the shape is written for every exported object, next
                            ' to the configured NAME.
                            writer.WriteElementString("UID", CStr(shp.Uid))

                            writer.WriteElementString("STATUS", Module1.GetShapeValue(_status, shp))

                            ' VALUES_3D is written only when the calculation type is exactly "3D".
                            ' In every other mode the element is left out.
                            If ProjSetup.General.CalcArt = "3D" Then
                                writer.WriteElementString("VALUES_3D", Module1.GetShapeValue(_3D, shp))
                            End If


                            ' In verbose mode, write_all_dB_Fields adds further elements inside
                            ' the open "Bridge" element before it is closed.
                            If _verbose = True Then
                                Module1.write_all_dB_Fields(writer, shp)
                            End If


                            ' This closes "Bridge". The start and end calls must stay paired
                            ' inside the status check, or the nesting of the document breaks.
                            writer.WriteEndElement()
                        End If
                        shp = _layerv.FindNext
                    End While
                End If
            Next

            ' "Bridge_Objects" is written even when no bridge layer is active, and in that case it
            ' is an empty element.
            writer.WriteEndElement()


            '###################################################################################################################

            ' Reflektoren 3D exportieren

            writer.WriteStartElement("Reflector3D_Objects")

            Dim is_building, _down, _top As String
            Dim Pic As String

            ' Reflector layers differ from bridges in one way: their coordinates are always
            ' written with Z. There is no USE_POINT_Z choice here.
            For Each kvp In LayerListe

                If kvp.Value.Objektart = Objektarten.Reflektor3D And kvp.Value.VerwendeInBerechnung Then

                    _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)


                    If IsNothing(_layerv) Then Continue For

                    ' The ID, NAME and height entries are read from the layer setting once. They
                    ' are then resolved for each shape.
                    _id = kvp.Value("ID")
                    _layer = kvp.Value("NAME")
                    Z_IS_ABS = kvp.Value("Z_IS_ABS")
                    is_building = kvp.Value("AS_BUILDING")
                    _top = kvp.Value("RL_TOP")
                    _down = kvp.Value("RL_DOWN")
                    Pic = kvp.Value("Picture")
                    _status = kvp.Value("STATUS")
                    _3D = kvp.Value("VALUES_3D")

                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                    End If

                    shp = _layerv.FindFirst(_extent2)

                    While Not IsNothing(shp)
                        Dim val_ = Val(Module1.GetShapeValue(_status, shp))
                        If val_ <> -1 Then


                            writer.WriteStartElement("Reflector3D")
                            writer.WriteElementString("ID", Module1.GetShapeValue(_id, shp))
                            writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                            writer.WriteElementString("Layer", shp.Layer.Name)
                            writer.WriteElementString("Z_IS_ABS", GetShapeValue(Z_IS_ABS, shp))
                            writer.WriteElementString("AS_BUILDING", GetShapeValue(is_building, shp))
                            writer.WriteElementString("RL_TOP", GetShapeValue(_top, shp))
                            writer.WriteElementString("RL_DOWN", GetShapeValue(_down, shp))
                            ' CoordinatesToString is called with True for every reflector, so the
                            ' Z values of the shape go into "k" no matter what its dimension is.
                            Dim points = Module1.CoordinatesToString(shp, True)
                            writer.WriteElementString("k", points)


                            writer.WriteElementString("UID", CStr(shp.Uid))
                            writer.WriteElementString("STATUS", GetShapeValue(_status, shp))

                            If ProjSetup.General.CalcArt = "3D" Then
                                writer.WriteElementString("VALUES_3D", GetShapeValue(_3D, shp))
                            End If


                            If _verbose = True Then
                                Module1.write_all_dB_Fields(writer, shp)
                            End If

                            writer.WriteEndElement()
                        End If
                        shp = _layerv.FindNext
                    End While
                End If
            Next
            writer.WriteEndElement()


            ' Immission points are exported only for the single-point ("1/Einzelpunkt") and "3D"
            ' calculation types. For the other types no "IP_Objects" element exists at all.
            If ProjSetup.General.CalcArt = "1/Einzelpunkt" Or ProjSetup.General.CalcArt = "3D" Then

                '###################################################################################################################

                ' Immissionspunkte exportieren

                writer.WriteStartElement("IP_Objects")

                Dim IP_Z, IP_Z_Rel As String
                Dim use_z As String

                Dim id As String

                For Each kvp In LayerListe

                    If kvp.Value.Objektart = Objektarten.Immissionspunkte And kvp.Value.VerwendeInBerechnung Then

                        _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)

                        If IsNothing(_layerv) Then Continue For

                        _layer = kvp.Value("NAME")
                        id = kvp.Value("ID")
                        IP_Z = kvp.Value("Z1_Abs")
                        IP_Z_Rel = kvp.Value("Z1_Rel")
                        use_z = kvp.Value("USE_POINT_Z")

                        _status = kvp.Value("STATUS")
                        _3D = kvp.Value("VALUES_3D")

                        ' In the fallback the layer extent is widened by 1 at XMax and YMax. A
                        ' layer holding a single point has an extent of zero width and height;
                        ' widened, it becomes a 1 by 1 box.
                        If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                            _extent2 = _extent
                        Else
                            _extent2 = _layerv.Extent
                            _extent2.XMax = _extent2.XMax + 1
                            _extent2.YMax = _extent2.YMax + 1
                        End If

                        shp = _layerv.FindFirst(_extent2)

                        While Not IsNothing(shp)
                            Dim val_ = Val(Module1.GetShapeValue(_status, shp))
                            If val_ <> -1 Then


                                writer.WriteStartElement("IP")
                                writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                                writer.WriteElementString("Layer", shp.Layer.Name)
                                writer.WriteElementString("ID", Module1.GetShapeValue(id, shp))

                                ' For a 3D point with no USE_POINT_Z entry, a configured Z1_Abs or
                                ' Z1_Rel entry takes precedence and gives USE_POINT_Z 0. In either
                                ' case, the point's own Z is still written into "k".
                                If use_z = "" And (shp.Dimension = TGIS_DimensionType.XYZ Or shp.Dimension = TGIS_DimensionType.XYZM) Then
                                    If IP_Z <> "" Or IP_Z_Rel <> "" Then
                                        writer.WriteElementString("USE_POINT_Z", CStr(0))

                                        writer.WriteElementString("Z1_Abs", Module1.GetShapeValue(IP_Z, shp))
                                        writer.WriteElementString("Z1_Rel", Module1.GetShapeValue(IP_Z_Rel, shp))
                                    Else
                                        writer.WriteElementString("USE_POINT_Z", CStr(1))
                                    End If


                                    ' Only the first vertex, GetPoint(0, 0), is used, written as
                                    ' "X Y Z" with single spaces. CStr formats each value in the
                                    ' current culture, so under de-DE the decimal commas appear
                                    ' inside this string.
                                    writer.WriteElementString("k", CStr(shp.GetPoint(0, 0).X) & " " & CStr(shp.GetPoint(0, 0).Y) & " " & CStr(shp.GetPoint3D(0, 0).Z))
                                ElseIf (Module1.GetShapeValue(use_z, shp) = CStr(1)) Then
                                    writer.WriteElementString("USE_POINT_Z", CStr(1))
                                    writer.WriteElementString("k", CStr(shp.GetPoint(0, 0).X) & " " & CStr(shp.GetPoint(0, 0).Y) & " " & CStr(shp.GetPoint3D(0, 0).Z))
                                Else


                                    writer.WriteElementString("Z1_Abs", Module1.GetShapeValue(IP_Z, shp))
                                    writer.WriteElementString("Z1_Rel", Module1.GetShapeValue(IP_Z_Rel, shp))
                                    writer.WriteElementString("USE_POINT_Z", CStr(0))
                                    ' In this branch "k" holds only "X Y", and the height comes
                                    ' from the Z1 elements above.
                                    writer.WriteElementString("k", CStr(shp.GetPoint3D(0, 0).X) & " " & CStr(shp.GetPoint3D(0, 0).Y))
                                End If


                                writer.WriteElementString("UID", CStr(shp.Uid))
                                writer.WriteElementString("STATUS", Module1.GetShapeValue(_status, shp))

                                If ProjSetup.General.CalcArt = "3D" Then
                                    writer.WriteElementString("VALUES_3D", Module1.GetShapeValue(_3D, shp))
                                End If


                                If _verbose = True Then
                                    Module1.write_all_dB_Fields(writer, shp)
                                End If

                                writer.WriteEndElement()
                                ' Only written immission points and written sources widen the
                                ' bounding box. Bridges, buildings and the other kinds never
                                ' change it.
                                _xmin = Min(shp.Extent.XMin, _xmin)
                                _ymin = Min(shp.Extent.YMin, _ymin)
                                _xmax = Max(shp.Extent.XMax, _xmax)
                                _ymax = Max(shp.Extent.YMax, _ymax)

                            End If
                            shp = _layerv.FindNext
                        End While
                    End If
                Next

                writer.WriteEndElement()

            End If


            '###################################################################################################################

            ' Quellen  exportieren

            writer.WriteStartElement("Source_Objects")

            Dim nr_Index As Integer
            Dim i_ As Integer


            Dim Typ_ As String = ""
            Dim row_gruppe As String = ""
            Dim objektname As String = ""

            ' Without a variant grid, every shape of every source layer inside the extent is
            ' exported. With a grid, only the shapes listed in its rows are exported.
            If IsNothing(dgv) = True Then

                Dim _SpektrumInst2 As New SpekternClass.Spektrum

                ' The source layer names come from LayerV.GetListofQuellenLayer. The object kind
                ' of each layer is then read from LayerV.LayerListe.
                Dim quellenL As List(Of String) = LayerV.GetListofQuellenLayer(True)


                For Each name As String In (quellenL)

                    _layerv = CType(Form1.GIS.Get(name), TGIS_LayerVector)

                    If IsNothing(_layerv) Then Continue For

                    Dim quellen As Quellen_F_Name = Nothing

                    ' The object kind picks the element tag passed to Write_Source. A kind not
                    ' listed in the Select falls back to "Source".
                    Dim type As Objektarten = LayerV.LayerListe(name).Objektart

                    ' Welche Quellart ist der Layer?
                    Select Case type
                        Case Objektarten.Punktquelle
                            Typ_ = "PointS"
                        Case Objektarten.Linienquelle
                            Typ_ = "LineS"
                        Case Objektarten.SenkrechteFlächenquelle
                            Typ_ = "VAreaS"
                        Case Objektarten.Flächenquelle
                            Typ_ = "AreaS"
                        Case Objektarten.Strasse
                            Typ_ = "RoadS"
                        Case Objektarten.Schiene
                            Typ_ = "RailS"
                        Case Objektarten.Schall_03_2012
                            Typ_ = "Rail_Schall_03_12"
                        Case Objektarten.Parkplatz
                            Typ_ = "ParkS"
                        Case Else
                            Typ_ = "Source"


                    End Select

                    ' Aufteilen der Quellen in einen String/ Double Layer.
                    quellen.NR = LayerV.LayerListe(name)("NR")
                    quellen.Name = LayerV.LayerListe(name)("NAME")
                    quellen.Z1_Abs = LayerV.LayerListe(name)("Z1_Abs")
                    quellen.Z1_Rel = LayerV.LayerListe(name)("Z1_Rel")
                    quellen.Z2_Abs = LayerV.LayerListe(name)("Z2_Abs")
                    quellen.Z2_Rel = LayerV.LayerListe(name)("Z2_Rel")
                    quellen.lw_d = LayerV.LayerListe(name)("LW_D")
                    quellen.lw_e = LayerV.LayerListe(name)("LW_E")
                    quellen.lw_n = LayerV.LayerListe(name)("LW_N")
                    quellen.use_te = LayerV.LayerListe(name)("USE_TE")
                    quellen.te_d = LayerV.LayerListe(name)("TE_D")
                    quellen.te_e = LayerV.LayerListe(name)("TE_E")
                    quellen.te_n = LayerV.LayerListe(name)("TE_N")
                    quellen.ko_w = LayerV.LayerListe(name)("KO_W")
                    quellen.k_t = LayerV.LayerListe(name)("K_T")
                    quellen.k_i = LayerV.LayerListe(name)("K_I")
                    quellen.spec_id = LayerV.LayerListe(name)("SPECT_ID")
                    quellen.rspec_id = LayerV.LayerListe(name)("R_ID")
                    quellen.rw_id = LayerV.LayerListe(name)("Directivity")
                    quellen.OFFSET_AXIS = LayerV.LayerListe(name)("OFFSET_AXIS")
                    quellen.s_typ = LayerV.LayerListe(name)("SOURCE_TYP")
                    quellen.sr = LayerV.LayerListe(name)("SR")
                    quellen.scs = LayerV.LayerListe(name)("SCS")
                    quellen.slope_value = LayerV.LayerListe(name)("SLOPE_VALUE")
                    quellen.dstro_type = LayerV.LayerListe(name)("DSTRO_TYPE")
                    quellen.DREFL = LayerV.LayerListe(name)("DREFL")
                    quellen.lme_d = LayerV.LayerListe(name)("LME_D")
                    quellen.lme_e = LayerV.LayerListe(name)("LME_E")
                    quellen.lme_n = LayerV.LayerListe(name)("LME_N")
                    quellen.LMEAe_D = LayerV.LayerListe(name)("LMEAe_D")
                    quellen.LMEAe_E = LayerV.LayerListe(name)("LMEAe_E")
                    quellen.LMEAe_N = LayerV.LayerListe(name)("LMEAe_N")
                    quellen.Lw_D_0 = LayerV.LayerListe(name)("Lw_D_0")
                    quellen.Lw_D_4 = LayerV.LayerListe(name)("Lw_D_4")
                    quellen.Lw_D_5 = LayerV.LayerListe(name)("Lw_D_5")
                    quellen.Lw_N_0 = LayerV.LayerListe(name)("Lw_N_0")
                    quellen.Lw_N_4 = LayerV.LayerListe(name)("Lw_N_4")
                    quellen.Lw_N_5 = LayerV.LayerListe(name)("Lw_N_5")
                    quellen.UID = LayerV.LayerListe(name)("UID")
                    quellen.Gruppe = LayerV.LayerListe(name)("GROUP")
                    quellen.EMI_TYPE = LayerV.LayerListe(name)("EMI_TYPE")
                    quellen.USE_POINT_Z = LayerV.LayerListe(name)("USE_POINT_Z")
                    quellen.TYPE = LayerV.LayerListe(name)("TYPE")
                    quellen.STATUS = LayerV.LayerListe(name)("STATUS")
                    quellen.VALUES_3D = LayerV.LayerListe(name)("VALUES_3D")
                    quellen.MEANFREQ = LayerV.LayerListe(name)("MEANFREQ")

                    ' This uses the same extent rule as the immission points, including the
                    ' widening by 1 that covers a layer made of a single point.
                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                        _extent2.XMax = _extent2.XMax + 1
                        _extent2.YMax = _extent2.YMax + 1
                    End If

                    Dim writeShp = _layerv.FindFirst(_extent2)

                    While Not IsNothing(writeShp)

                        ' Write_Source writes the element and reports whether it did. Only when it
                        ' returns True does the shape extend the bounding box.
                        If Write_Source(writer, type, quellen, writeShp, Typ_, _verbose) Then
                            _xmin = Min(writeShp.Extent.XMin, _xmin)
                            _ymin = Min(writeShp.Extent.YMin, _ymin)
                            _xmax = Max(writeShp.Extent.XMax, _xmax)
                            _ymax = Max(writeShp.Extent.YMax, _ymax)
                        End If

                        writeShp = _layerv.FindNext
                    End While

                Next

            Else

                ' Es wird eine Variante übergeben
                nr_Index = dgv.Rows.Count - 2

                Dim _spektrumClass As New SpekternClass.Spektrum

                ' The loop runs from row 0 to Count - 2, so the last row is never visited. For
                ' example, 5 rows give the indices 0 through 3.
                For i_ = 0 To nr_Index

                    ' The Layer cell names the source layer for the row. Rows with an empty Layer
                    ' cell are skipped.
                    row_gruppe = dgv.Rows.Item(i_).Cells("Layer").Value.ToString()

                    If row_gruppe = "" Then Continue For

                    ' Rows whose SR cell is -1 are skipped. AndAlso checks for DBNull first, so
                    ' the comparison is never made against a database null.
                    If Not IsDBNull(dgv.Rows(i_).Cells("SR").Value) AndAlso dgv.Rows(i_).Cells("SR").Value = -1 Then Continue For


                    ' Rows naming a layer that Is_Valid_Quellen_Layer rejects are skipped without
                    ' any message.
                    If LayerV.Is_Valid_Quellen_Layer(row_gruppe) Then

                        _layerv = CType(Form1.GIS.Get(row_gruppe), TGIS_LayerVector)

                        If IsNothing(_layerv) Then Continue For


                        Dim type As Objektarten = LayerV.LayerListe(row_gruppe).Objektart


                        ' The UID cell of the row identifies the one shape to export from that
                        ' layer.
                        objektname = dgv.Rows.Item(i_).Cells("UID").Value.ToString()

                        If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                            _extent2 = _extent
                        Else
                            _extent2 = _layerv.Extent
                        End If


                        ' The shape is found by an attribute filter on the layer's UID field.
                        ' Single quotes are doubled so that the value stays one literal; for
                        ' example, A'1 becomes 'A''1'.
                        Dim writeShp = _layerv.FindFirst(_extent2, LayerV.LayerListe(row_gruppe).GetFeldName("UID") & " ='" & objektname.Replace("'", "''") & "'")

                        ' Only the first shape that matches is written; FindNext is not called
                        ' here. Rows that find no shape produce no output.
                        If Not IsNothing(writeShp) Then


                            Dim quellen As Quellen_F_Name = Nothing

                            ' Welche Quellart ist der Layer?
                            Select Case type
                                Case Objektarten.Punktquelle
                                    Typ_ = "PointS"
                                Case Objektarten.Linienquelle
                                    Typ_ = "LineS"
                                Case Objektarten.SenkrechteFlächenquelle
                                    Typ_ = "VAreaS"

                                Case Objektarten.Flächenquelle
                                    Typ_ = "AreaS"

                                Case Objektarten.Strasse
                                    Typ_ = "RoadS"
                                    quellen.scs = LayerV.LayerListe(row_gruppe)("SCS")
                                Case Objektarten.Schiene
                                    Typ_ = "RailS"
                                Case Objektarten.Schall_03_2012
                                    Typ_ = "Rail_Schall_03_12"
                                Case Objektarten.Parkplatz
                                    Typ_ = "ParkS"
                                Case Else
                                    Typ_ = "Source"

                            End Select

                            ' Aufteilen der Quellen in einen String/ Double Layer.
                            quellen.NR = LayerV.LayerListe(row_gruppe)("NR")
                            quellen.Name = LayerV.LayerListe(row_gruppe)("NAME")
                            quellen.Z1_Abs = LayerV.LayerListe(row_gruppe)("Z1_Abs")
                            quellen.Z1_Rel = LayerV.LayerListe(row_gruppe)("Z1_Rel")
                            quellen.Z2_Abs = LayerV.LayerListe(row_gruppe)("Z2_Abs")
                            quellen.Z2_Rel = LayerV.LayerListe(row_gruppe)("Z2_Rel")
                            quellen.lw_d = LayerV.LayerListe(row_gruppe)("LW_D")
                            quellen.lw_e = LayerV.LayerListe(row_gruppe)("LW_E")
                            quellen.lw_n = LayerV.LayerListe(row_gruppe)("LW_N")
                            quellen.use_te = LayerV.LayerListe(row_gruppe)("USE_TE")
                            quellen.te_d = LayerV.LayerListe(row_gruppe)("TE_D")
                            quellen.te_e = LayerV.LayerListe(row_gruppe)("TE_E")
                            quellen.te_n = LayerV.LayerListe(row_gruppe)("TE_N")
                            quellen.ko_w = LayerV.LayerListe(row_gruppe)("KO_W")
                            quellen.k_t = LayerV.LayerListe(row_gruppe)("K_T")
                            quellen.k_i = LayerV.LayerListe(row_gruppe)("K_I")
                            quellen.spec_id = LayerV.LayerListe(row_gruppe)("SPECT_ID")
                            quellen.rspec_id = LayerV.LayerListe(row_gruppe)("R_ID")
                            quellen.rw_id = LayerV.LayerListe(row_gruppe)("Directivity")
                            quellen.OFFSET_AXIS = LayerV.LayerListe(row_gruppe)("OFFSET_AXIS")
                            quellen.s_typ = LayerV.LayerListe(row_gruppe)("SOURCE_TYP")
                            quellen.scs = LayerV.LayerListe(row_gruppe)("SCS")
                            quellen.slope_value = LayerV.LayerListe(row_gruppe)("SLOPE_VALUE")
                            quellen.dstro_type = LayerV.LayerListe(row_gruppe)("DSTRO_TYPE")
                            quellen.sr = LayerV.LayerListe(row_gruppe)("SR")
                            quellen.DREFL = LayerV.LayerListe(row_gruppe)("DREFL")
                            quellen.lme_d = LayerV.LayerListe(row_gruppe)("LME_D")
                            quellen.lme_e = LayerV.LayerListe(row_gruppe)("LME_E")
                            quellen.lme_n = LayerV.LayerListe(row_gruppe)("LME_N")
                            quellen.LMEAe_D = LayerV.LayerListe(row_gruppe)("LMEAe_D")
                            quellen.LMEAe_E = LayerV.LayerListe(row_gruppe)("LMEAe_E")
                            quellen.LMEAe_N = LayerV.LayerListe(row_gruppe)("LMEAe_N")
                            quellen.Lw_D_0 = LayerV.LayerListe(row_gruppe)("Lw_D_0")
                            quellen.Lw_D_4 = LayerV.LayerListe(row_gruppe)("Lw_D_4")
                            quellen.Lw_D_5 = LayerV.LayerListe(row_gruppe)("Lw_D_5")
                            quellen.Lw_N_0 = LayerV.LayerListe(row_gruppe)("Lw_N_0")
                            quellen.Lw_N_4 = LayerV.LayerListe(row_gruppe)("Lw_N_4")
                            quellen.Lw_N_5 = LayerV.LayerListe(row_gruppe)("Lw_N_5")
                            quellen.UID = LayerV.LayerListe(row_gruppe)("UID")
                            quellen.Gruppe = LayerV.LayerListe(row_gruppe)("GROUP")
                            quellen.EMI_TYPE = LayerV.LayerListe(row_gruppe)("EMI_TYPE")
                            quellen.USE_POINT_Z = LayerV.LayerListe(row_gruppe)("USE_POINT_Z")
                            quellen.TYPE = LayerV.LayerListe(row_gruppe)("TYPE")
                            quellen.STATUS = LayerV.LayerListe(row_gruppe)("STATUS")
                            quellen.VALUES_3D = LayerV.LayerListe(row_gruppe)("VALUES_3D")
                            quellen.MEANFREQ = LayerV.LayerListe(row_gruppe)("MEANFREQ")


                            ' As in the other branch, the bounding box grows only when
                            ' Write_Source reports that the shape was written.
                            If Write_Source(writer, type, quellen, writeShp, Typ_, _verbose) Then
                                _xmin = Min(writeShp.Extent.XMin, _xmin)
                                _ymin = Min(writeShp.Extent.YMin, _ymin)
                                _xmax = Max(writeShp.Extent.XMax, _xmax)
                                _ymax = Max(writeShp.Extent.YMax, _ymax)
                            End If

                        End If
                    End If

                Next

            End If


            ' This closes "Source_Objects". It is written in both modes, even when no source
            ' matched.
            writer.WriteEndElement()


            '###################################################################################################################

            ' Gebäude exportieren

            writer.WriteStartElement("BuildingObjects")

            Dim Building_Height, BuildingEG_Height, BuildingOG_Height As String
            Dim Building_Z1_Abs, Building_Z1_Rel, Building_DELTA_Z As String
            Dim Building_GLK, Building_Street_No, Building_LminO As String
            Dim Building_EZ As String
            Dim GLK As String

            Dim _use_z As String
            Dim Pic_building, id_build As String


            ' Buildings are exported from every active building layer inside the extent. The same
            ' status filter applies as for the other kinds.
            For Each kvp In LayerListe

                If kvp.Value.Objektart = Objektarten.Gebäude And kvp.Value.VerwendeInBerechnung Then

                    _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)

                    If IsNothing(_layerv) Then Continue For

                    _layer = kvp.Value("NAME")
                    id_build = kvp.Value("ID")

                    Building_Height = kvp.Value("RL")
                    BuildingEG_Height = kvp.Value("hEG")
                    BuildingOG_Height = kvp.Value("hOG")
                    Building_Z1_Abs = kvp.Value("Z1_Abs")
                    Building_Z1_Rel = kvp.Value("Z1_Rel")
                    Building_DELTA_Z = kvp.Value("DELTA_Z")
                    Building_GLK = kvp.Value("GLK")
                    Building_Street_No = kvp.Value("Street_No")
                    Building_LminO = kvp.Value("min_lO")
                    Building_EZ = kvp.Value("EZ")
                    Pic_building = kvp.Value("Picture")
                    _use_z = kvp.Value("USE_POINT_Z")
                    _status = kvp.Value("STATUS")
                    _3D = kvp.Value("VALUES_3D")


                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                    End If

                    shp = _layerv.FindFirst(_extent2)
                    While Not IsNothing(shp)

                        Dim val_ = Val(Module1.GetShapeValue(_status, shp))
                        If val_ <> -1 Then


                            writer.WriteStartElement("Building")
                            writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                            writer.WriteElementString("Layer", shp.Layer.Name)
                            writer.WriteElementString("RL", Module1.GetShapeValue(Building_Height, shp))
                            writer.WriteElementString("DELTA_Z", Module1.GetShapeValue(Building_DELTA_Z, shp))

                            ' The Street_No, min_lO, hEG and hOG elements are written only when
                            ' the shape's GLK value is exactly "j" or "1". Any other value,
                            ' including "J" or "yes", leaves them out.
                            GLK = Module1.GetShapeValue(Building_GLK, shp)
                            If GLK = "j" Or GLK = "1" Then
                                writer.WriteElementString("GLK", Module1.GetShapeValue(Building_GLK, shp))
                                writer.WriteElementString("Street_No", Module1.GetShapeValue(Building_Street_No, shp))
                                writer.WriteElementString("min_lO", Module1.GetShapeValue(Building_LminO, shp))
                                writer.WriteElementString("hEG", Module1.GetShapeValue(BuildingEG_Height, shp))
                                writer.WriteElementString("hOG", Module1.GetShapeValue(BuildingOG_Height, shp))
                            End If


                            ' Building heights follow the same order as bridges: shape Z when no
                            ' USE_POINT_Z entry is set and the shape has Z, then a per-shape "1",
                            ' then the Z1 fields.
                            If _use_z = "" And (shp.Dimension = TGIS_DimensionType.XYZ Or shp.Dimension = TGIS_DimensionType.XYZM) Then
                                writer.WriteElementString("USE_POINT_Z", CStr(1))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, True))
                            ElseIf (Module1.GetShapeValue(_use_z, shp) = CStr(1)) Then
                                writer.WriteElementString("USE_POINT_Z", CStr(1))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, True))
                            Else


                                writer.WriteElementString("Z1_Abs", Module1.GetShapeValue(Building_Z1_Abs, shp))
                                writer.WriteElementString("Z1_Rel", Module1.GetShapeValue(Building_Z1_Rel, shp))
                                writer.WriteElementString("USE_POINT_Z", CStr(0))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, False))

                            End If


                            ' EZ is written for every building, whichever height branch was taken.
                            writer.WriteElementString("EZ", Module1.GetShapeValue(Building_EZ, shp))


                            writer.WriteElementString("UID", CStr(shp.Uid))
                            writer.WriteElementString("STATUS", Module1.GetShapeValue(_status, shp))

                            If ProjSetup.General.CalcArt = "3D" Then
                                writer.WriteElementString("VALUES_3D", Module1.GetShapeValue(_3D, shp))
                            End If


                            If _verbose = True Then
                                Module1.write_all_dB_Fields(writer, shp)
                            End If


                            writer.WriteEndElement()
                        End If
                        shp = _layerv.FindNext
                    End While
                End If
            Next

            writer.WriteEndElement()


            '###################################################################################################################

            ' Schallschirme exportieren

            writer.WriteStartElement("ScreenObjects")

            Dim Screen_Height, Screen_Height_R, Screen_Z1_Abs, Screen_Z1_Rel, Screen_Z2_Abs, Screen_Z2_Rel As String
            Dim use_z_screen As String

            Dim crown_type, crown_vert, crown_hor As String


            For Each kvp In LayerListe

                ' Screens carry separate heights for the left and right side (RL_L and RL_R), as
                ' well as crown settings, for each shape.
                If kvp.Value.Objektart = Objektarten.Schallschirme And kvp.Value.VerwendeInBerechnung Then

                    _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)

                    If IsNothing(_layerv) Then Continue For


                    _layer = kvp.Value("NAME")
                    Screen_Height = kvp.Value("RL_L")
                    Screen_Height_R = kvp.Value("RL_R")
                    Screen_Z1_Abs = kvp.Value("Z1_Abs")
                    Screen_Z1_Rel = kvp.Value("Z1_Rel")
                    Screen_Z2_Abs = kvp.Value("Z2_Abs")
                    Screen_Z2_Rel = kvp.Value("Z2_Rel")
                    use_z_screen = kvp.Value("USE_POINT_Z")
                    crown_type = kvp.Value("Crown_Type")
                    crown_vert = kvp.Value("Crown_Vert")
                    crown_hor = kvp.Value("Crown_Hor")
                    _status = kvp.Value("STATUS")
                    _3D = kvp.Value("VALUES_3D")


                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                    End If


                    shp = _layerv.FindFirst(_extent2)
                    While Not IsNothing(shp)
                        Dim val_ As Double = Val(Module1.GetShapeValue(_status, shp))
                        If val_ <> -1 Then


                            writer.WriteStartElement("Screen")
                            writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                            writer.WriteElementString("Layer", shp.Layer.Name)
                            writer.WriteElementString("RL_L", Module1.GetShapeValue(Screen_Height, shp))
                            writer.WriteElementString("RL_R", Module1.GetShapeValue(Screen_Height_R, shp))
                            writer.WriteElementString("Crown_Type", Module1.GetShapeValue(crown_type, shp))
                            writer.WriteElementString("Crown_Vert", Module1.GetShapeValue(crown_vert, shp))
                            writer.WriteElementString("Crown_Hor", Module1.GetShapeValue(crown_hor, shp))


                            ' Screens differ from buildings only in the fallback branch, which
                            ' writes both ends, Z1 and Z2, in absolute and relative form.
                            If use_z_screen = "" And (shp.Dimension = TGIS_DimensionType.XYZ Or shp.Dimension = TGIS_DimensionType.XYZM) Then
                                writer.WriteElementString("USE_POINT_Z", CStr(1))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, True))
                            ElseIf (Module1.GetShapeValue(use_z_screen, shp) = CStr(1)) Then
                                writer.WriteElementString("USE_POINT_Z", CStr(1))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, True))
                            Else


                                writer.WriteElementString("Z1_Abs", Module1.GetShapeValue(Screen_Z1_Abs, shp))
                                writer.WriteElementString("Z1_Rel", Module1.GetShapeValue(Screen_Z1_Rel, shp))
                                writer.WriteElementString("Z2_Abs", Module1.GetShapeValue(Screen_Z2_Abs, shp))
                                writer.WriteElementString("Z2_Rel", Module1.GetShapeValue(Screen_Z2_Rel, shp))
                                writer.WriteElementString("USE_POINT_Z", CStr(0))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, False))

                            End If

                            writer.WriteElementString("UID", CStr(shp.Uid))
                            writer.WriteElementString("STATUS", Module1.GetShapeValue(_status, shp))

                            If ProjSetup.General.CalcArt = "3D" Then
                                writer.WriteElementString("VALUES_3D", Module1.GetShapeValue(_3D, shp))
                            End If


                            If _verbose = True Then
                                Module1.write_all_dB_Fields(writer, shp)
                            End If


                            writer.WriteEndElement()
                        End If
                        shp = _layerv.FindNext
                    End While
                End If
            Next

            writer.WriteEndElement()


            ' Landnutzung exportieren

            writer.WriteStartElement("LandUseObjects")

            Dim Landuse_Use, Landuse_IRW_D, Landuse_IRW_N As String


            For Each kvp In LayerListe

                ' Land use areas always have 2D coordinates, carry no height elements, and include
                ' the daytime and night values IRW_D and IRW_N.
                If kvp.Value.Objektart = Objektarten.Nutzung And kvp.Value.VerwendeInBerechnung Then

                    _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)

                    If IsNothing(_layerv) Then Continue For

                    _layer = kvp.Value("NAME")
                    Landuse_Use = kvp.Value("Use")
                    Landuse_IRW_D = kvp.Value("IRW_D")
                    Landuse_IRW_N = kvp.Value("IRW_N")
                    _status = kvp.Value("STATUS")
                    _3D = kvp.Value("VALUES_3D")

                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                    End If

                    shp = _layerv.FindFirst(_extent2)
                    While Not IsNothing(shp)
                        Dim val_ As Double = Val(Module1.GetShapeValue(_status, shp))
                        If val_ <> -1 Then


                            writer.WriteStartElement("LandUse")
                            writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                            writer.WriteElementString("Layer", shp.Layer.Name)

                            writer.WriteElementString("USE", Module1.GetShapeValue(Landuse_Use, shp))
                            writer.WriteElementString("IRW_D", Module1.GetShapeValue(Landuse_IRW_D, shp))
                            writer.WriteElementString("IRW_N", Module1.GetShapeValue(Landuse_IRW_N, shp))

                            ' The coordinates are written without Z, even when the shape has them.
                            writer.WriteElementString("k", Module1.CoordinatesToString(shp, False))

                            writer.WriteElementString("UID", CStr(shp.Uid))
                            writer.WriteElementString("STATUS", Module1.GetShapeValue(_status, shp))

                            If ProjSetup.General.CalcArt = "3D" Then
                                writer.WriteElementString("VALUES_3D", Module1.GetShapeValue(_3D, shp))
                            End If


                            If _verbose = True Then
                                Module1.write_all_dB_Fields(writer, shp)
                            End If


                            writer.WriteEndElement()
                        End If
                        shp = _layerv.FindNext
                    End While
                End If
            Next

            writer.WriteEndElement()

            ' Bodeneigenschaften

            writer.WriteStartElement("Ground_Objects")

            Dim g As String

            For Each kvp In LayerListe

                ' Ground areas carry only their G value alongside the common NAME, Layer, UID and
                ' STATUS elements.
                If kvp.Value.Objektart = Objektarten.Bodeneigenschaften And kvp.Value.VerwendeInBerechnung Then

                    _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)

                    If IsNothing(_layerv) Then Continue For

                    _layer = kvp.Value("NAME")
                    g = kvp.Value("G")
                    _status = kvp.Value("STATUS")
                    _3D = kvp.Value("VALUES_3D")

                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                    End If

                    shp = _layerv.FindFirst(_extent2)
                    While Not IsNothing(shp)
                        Dim val_ As Double = Val(Module1.GetShapeValue(_status, shp))
                        If val_ <> -1 Then

                            writer.WriteStartElement("Ground")
                            writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                            writer.WriteElementString("Layer", shp.Layer.Name)
                            writer.WriteElementString("G", Module1.GetShapeValue(g, shp))

                            writer.WriteElementString("k", Module1.CoordinatesToString(shp, False))


                            writer.WriteElementString("UID", CStr(shp.Uid))
                            writer.WriteElementString("STATUS", Module1.GetShapeValue(_status, shp))

                            If ProjSetup.General.CalcArt = "3D" Then
                                writer.WriteElementString("VALUES_3D", Module1.GetShapeValue(_3D, shp))
                            End If


                            If _verbose = True Then
                                Module1.write_all_dB_Fields(writer, shp)
                            End If

                            writer.WriteEndElement()
                        End If
                        shp = _layerv.FindNext
                    End While
                End If
            Next

            writer.WriteEndElement()


            ' Berechnungsgebiet exportieren

            writer.WriteStartElement("CalcArea_Objects")

            For Each kvp In LayerListe

                ' Calculation areas are written only with NAME, 2D coordinates and the common
                ' fields.
                If kvp.Value.Objektart = Objektarten.Berechnungsgebiet And kvp.Value.VerwendeInBerechnung Then

                    _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)

                    If IsNothing(_layerv) Then Continue For


                    _layer = kvp.Value("NAME")
                    _status = kvp.Value("STATUS")
                    _3D = kvp.Value("VALUES_3D")

                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                    End If

                    shp = _layerv.FindFirst(_extent2)
                    While Not IsNothing(shp)
                        Dim val_ As Double = Val(Module1.GetShapeValue(_status, shp))
                        If val_ <> -1 Then

                            writer.WriteStartElement("CalcArea")
                            writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                            writer.WriteElementString("Layer", shp.Layer.Name)

                            writer.WriteElementString("k", CoordinatesToString(shp, False))


                            writer.WriteElementString("UID", CStr(shp.Uid))
                            writer.WriteElementString("STATUS", Module1.GetShapeValue(_status, shp))

                            If ProjSetup.General.CalcArt = "3D" Then
                                writer.WriteElementString("VALUES_3D", Module1.GetShapeValue(_3D, shp))
                            End If


                            If _verbose = True Then
                                Module1.write_all_dB_Fields(writer, shp)
                            End If


                            writer.WriteEndElement()
                        End If
                        shp = _layerv.FindNext
                    End While
                End If
            Next

            writer.WriteEndElement()


            ' Bewuchs exportieren

            writer.WriteStartElement("Foliage_Objects")

            Dim foliage_att As String
            Dim foliage_use_z As String
            Dim FoliageH As String

            For Each kvp In LayerListe

                ' Foliage uses the same height order as buildings. Its fallback writes only
                ' Z1_Rel, taken from the layer's Z1_Rel entry, and never an absolute height.
                If kvp.Value.Objektart = Objektarten.Bewuchs And kvp.Value.VerwendeInBerechnung Then

                    _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)

                    If IsNothing(_layerv) Then Continue For

                    _layer = kvp.Value("NAME")


                    foliage_att = kvp.Value("ATT_PARAM")
                    FoliageH = kvp.Value("Z1_Rel")
                    foliage_use_z = kvp.Value("USE_POINT_Z")
                    _status = kvp.Value("STATUS")
                    _3D = kvp.Value("VALUES_3D")

                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                    End If


                    shp = _layerv.FindFirst(_extent2)
                    While Not IsNothing(shp)
                        Dim val_ As Double = Val(Module1.GetShapeValue(_status, shp))
                        If val_ <> -1 Then


                            writer.WriteStartElement("FoliageArea")
                            writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                            writer.WriteElementString("Layer", shp.Layer.Name)
                            writer.WriteElementString("ATT_PARAM", Module1.GetShapeValue(foliage_att, shp))


                            If foliage_use_z = "" And (shp.Dimension = TGIS_DimensionType.XYZ Or shp.Dimension = TGIS_DimensionType.XYZM) Then
                                writer.WriteElementString("USE_POINT_Z", CStr(1))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, True))
                            ElseIf (Module1.GetShapeValue(foliage_use_z, shp) = CStr(1)) Then
                                writer.WriteElementString("USE_POINT_Z", CStr(1))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, True))
                            Else
                                writer.WriteElementString("Z1_Rel", Module1.GetShapeValue(FoliageH, shp))
                                writer.WriteElementString("USE_POINT_Z", CStr(0))
                                writer.WriteElementString("k", Module1.CoordinatesToString(shp, False))

                            End If


                            writer.WriteElementString("UID", CStr(shp.Uid))
                            writer.WriteElementString("STATUS", Module1.GetShapeValue(_status, shp))

                            If ProjSetup.General.CalcArt = "3D" Then
                                writer.WriteElementString("VALUES_3D", Module1.GetShapeValue(_3D, shp))
                            End If


                            If _verbose = True Then
                                Module1.write_all_dB_Fields(writer, shp)
                            End If


                            writer.WriteEndElement()
                        End If
                        shp = _layerv.FindNext
                    End While
                End If
            Next

            writer.WriteEndElement()


            ' Ampeln exportieren

            writer.WriteStartElement("Crossing_Objects")

            Dim at As String

            For Each kvp In LayerListe

                ' Crossings carry their operating time and 2D coordinates.
                If kvp.Value.Objektart = Objektarten.Ampel And kvp.Value.VerwendeInBerechnung Then

                    _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)

                    If IsNothing(_layerv) Then Continue For


                    _layer = kvp.Value("NAME")
                    at = kvp.Value("OP_TIME")
                    _status = kvp.Value("STATUS")
                    _3D = kvp.Value("VALUES_3D")

                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                    End If

                    shp = _layerv.FindFirst(_extent2)
                    While Not IsNothing(shp)

                        Dim val_ As Double = Val(Module1.GetShapeValue(_status, shp))
                        If val_ <> -1 Then


                            writer.WriteStartElement("Crossing")

                            writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                            writer.WriteElementString("Layer", shp.Layer.Name)

                            writer.WriteElementString("OP_TIME", Module1.GetShapeValue(at, shp))
                            writer.WriteElementString("k", CoordinatesToString(shp, False))


                            writer.WriteElementString("UID", CStr(shp.Uid))
                            writer.WriteElementString("STATUS", Module1.GetShapeValue(_status, shp))

                            If ProjSetup.General.CalcArt = "3D" Then
                                writer.WriteElementString("VALUES_3D", Module1.GetShapeValue(_3D, shp))
                            End If


                            If _verbose = True Then
                                Module1.write_all_dB_Fields(writer, shp)
                            End If

                            writer.WriteEndElement()
                        End If
                        shp = _layerv.FindNext
                    End While
                End If
            Next

            writer.WriteEndElement()


            'VGrid Points

            writer.WriteStartElement("VGrid_Objects")

            For Each kvp In LayerListe

                If kvp.Value.Objektart = Objektarten.VGrid And kvp.Value.VerwendeInBerechnung Then

                    _layerv = CType(Form1.GIS.Get(kvp.Key), TGIS_LayerVector)

                    If IsNothing(_layerv) Then Continue For

                    _layer = kvp.Value("NAME")
                    ' These mappings are declared locally, so they exist only inside this layer
                    ' loop and are read again for each VGrid layer.
                    Dim Z1_Rel = kvp.Value("Z1_Rel")
                    Dim id__ = kvp.Value("ID")
                    Dim grid_width = kvp.Value("Grid_Width")
                    _status = kvp.Value("STATUS")
                    _3D = kvp.Value("VALUES_3D")

                    If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                        _extent2 = _extent
                    Else
                        _extent2 = _layerv.Extent
                    End If

                    shp = _layerv.FindFirst(_extent2)
                    While Not IsNothing(shp)
                        Dim val_ As Double = Val(Module1.GetShapeValue(_status, shp))
                        If val_ <> -1 Then


                            writer.WriteStartElement("VGrid")
                            writer.WriteElementString("NAME", Module1.GetShapeValue(_layer, shp))
                            writer.WriteElementString("Layer", shp.Layer.Name)
                            writer.WriteElementString("ID", Module1.GetShapeValue(id__, shp))
                            writer.WriteElementString("Z1_Rel", Module1.GetShapeValue(Z1_Rel, shp))
                            writer.WriteElementString("k", Module1.CoordinatesToString(shp, False))


                            writer.WriteElementString("UID", CStr(shp.Uid))
                            writer.WriteElementString("STATUS", Module1.GetShapeValue(_status, shp))

                            If ProjSetup.General.CalcArt = "3D" Then
                                writer.WriteElementString("VALUES_3D", Module1.GetShapeValue(_3D, shp))
                            End If


                            If _verbose = True Then
                                Module1.write_all_dB_Fields(writer, shp)
                            End If

                            writer.WriteEndElement()
                        End If
                        shp = _layerv.FindNext
                    End While
                End If
            Next

            writer.WriteEndElement()

            ' minimale und maximale Koordinaten der Quellen und Immissionspunkte exportieren

            writer.WriteStartElement("Source_IP_MIN_MAX")

            ' The bounding box is widened by the reflection radius on every side. For example,
            ' sources spanning X 1000 to 1500 with ReflRadius 200 give MinX 800 and MaxX 1700.
            _xmin = _xmin - ProjSetup.General.ReflRadius
            _ymin = _ymin - ProjSetup.General.ReflRadius

            _xmax = _xmax + ProjSetup.General.ReflRadius
            _ymax = _ymax + ProjSetup.General.ReflRadius

            ' If nothing widened the box and this is not a raster calculation, the inverted start
            ' values are written, moved inward by the radius, so MinX stays larger than MaxX.
            writer.WriteElementString("MinX", _xmin)
            writer.WriteElementString("MinY", _ymin)
            writer.WriteElementString("MaxX", _xmax)
            writer.WriteElementString("MaxY", _ymax)


            writer.WriteEndElement()

            ' WriteEndDocument closes every element that is still open, including the root
            ' "MAPANDGIS_Export", which was never ended explicitly.
            writer.WriteEndDocument()

            ' The flag is set only after the whole document has been written without an exception.
            Write_Calc_XML_OK = True

        Catch ex As Exception
            ' The exception is discarded, and the caller sees only False. Whatever part was
            ' already written stays in the file, because the writer is still closed below.
            Write_Calc_XML_OK = False

        Finally
            ' Closing the writer flushes the buffered output to disk. It runs after both success
            ' and failure, but only if Create got far enough to assign the writer.
            If Not IsNothing(writer) Then
                writer.Close()
            End If
            ' The saved culture is restored even after an exception, so the rest of the
            ' application formats numbers as it did before the call.
            My.Application.ChangeCulture(L_name)
        End Try

        ' The result is True only for a complete file. A missing active layer or any exception
        ' gives False.
        Return Write_Calc_XML_OK

    End Function 'Schreibe_Rechenkern_XML_File

End Module
