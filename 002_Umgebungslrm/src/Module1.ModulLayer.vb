' Exports bridge geometry to a calculation XML and builds a "MODUL_VIEW" GIS layer from module
' calculation files. Write_CalcXML_BridgeObjects walks the bridge layers in LayerV.LayerListe and
' writes one Bridge element per shape found in the requested extent. create_Module_Layer rebuilds
' MODUL_VIEW for each shape of each module layer. It loads that shape's calculation XML into a new
' Rechenkern.RKern, then copies the loaded points, lines, areas, screens and buildings into the
' layer, moved and optionally rotated onto the shape's first point. Load failures and exceptions
' are collected and, if any occurred, written to a protocol XML through the module-level RKern.
Imports System.Runtime.InteropServices
Imports devDept.Eyeshot
Imports System.Reflection
Imports TatukGIS.NDK
Imports TatukGIS.Renderer
Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing.Printing
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Drawing.Drawing2D
Imports ICSharpCode.SharpZipLib
Imports System.Drawing
Imports Umgebungslärm.clsOpenGL2

Partial Module Module1

    ''' <summary>
    ''' Wraps everything in one Bridge_Objects element and closes it again, so the caller's writer
    ''' ends up at the same nesting depth. The result is True on every path that returns normally. A
    ''' zero-filled _extent means the whole layer extent is used.
    ''' </summary>
    Public Function Write_CalcXML_BridgeObjects(ByVal writer As XmlWriter, ByVal _extent As TGIS_Extent, Optional ByVal _verbose As Boolean = False) As Boolean

        writer.WriteStartElement("Bridge_Objects")
        ' Layers are matched to GIS layers by the LayerListe key. A layer listed here but absent
        ' from Form1.GIS is skipped.
        For Each aktkeyValuepair As KeyValuePair(Of String, Layer) In LayerV.LayerListe
            Dim aktlay As Layer = aktkeyValuepair.Value
            If aktlay.Objektart = Objektarten.Brücke And aktlay.VerwendeInBerechnung = True Then
                Dim aktGISlayer As TGIS_LayerVector = Form1.GIS.Get(aktkeyValuepair.Key)
                If IsNothing(aktGISlayer) Then Continue For
                ' Field names are resolved once per layer through the layer's field mapping. An
                ' empty USE_POINT_Z mapping changes how heights are written below.
                Dim Bridge_Name_Feld As String = aktlay.GetFeldName("NAME")
                Dim z1_abs_Feld As String = aktlay.GetFeldName("Z1_Abs")
                Dim z1_rel_Feld As String = aktlay.GetFeldName("Z1_Rel")
                Dim rf_obj_value As String = aktlay.GetFeldName("RL_L")
                Dim use_points_value As String = aktlay.GetFeldName("USE_POINT_Z")
                Dim _myExtent As TGIS_Extent
                ' The given extent is used only when all four bounds are nonzero. For example, an
                ' extent with XMin = 0 counts as unset and the layer's full extent is searched
                ' instead.
                If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
                    _myExtent = _extent
                Else
                    _myExtent = aktGISlayer.Extent
                End If
                ' FindFirst/FindNext act as a cursor over shapes intersecting _myExtent. FindNext
                ' continues that search, so no other search on this layer may run inside the loop.
                Dim aktShape As TGIS_Shape = aktGISlayer.FindFirst(_myExtent)
                Do While Not aktShape Is Nothing
                    writer.WriteStartElement("Bridge")
                    writer.WriteElementString("NAME", GetShapeValue(Bridge_Name_Feld, aktShape))
                    writer.WriteElementString("Layer", aktShape.Layer.Name)
                    writer.WriteElementString("RL_L", GetShapeValue(rf_obj_value, aktShape))
                    ' With no USE_POINT_Z mapping and a shape carrying Z values (XYZ or XYZM), the
                    ' vertex heights themselves are exported. Coordinates are then written with
                    ' the Z flag and no Z1 fields.
                    If use_points_value = "" And (aktShape.Dimension = TGIS_DimensionType.XYZ Or aktShape.Dimension = TGIS_DimensionType.XYZM) Then
                        writer.WriteElementString("USE_POINT_Z", "1")
                        writer.WriteElementString("k", CoordinatesToString(aktShape, True))
                    Else
                        ' Otherwise the mapped field decides. Only the exact text "1" selects
                        ' per-vertex heights; any other value falls through to Z1_Abs/Z1_Rel plus
                        ' 2D coordinates.
                        Dim use_points_value_Feldwert As String = GetShapeValue(use_points_value, aktShape)
                        If use_points_value_Feldwert = "1" Then
                            writer.WriteElementString("USE_POINT_Z", "1")
                            writer.WriteElementString("k", CoordinatesToString(aktShape, True))
                        Else
                            ' In this branch heights come from the absolute and relative attribute
                            ' fields, and the coordinate string is built without Z.
                            writer.WriteElementString("Z1_Abs", GetShapeValue(z1_abs_Feld, aktShape))
                            writer.WriteElementString("Z1_Rel", GetShapeValue(z1_rel_Feld, aktShape))
                            writer.WriteElementString("USE_POINT_Z", "0")
                            writer.WriteElementString("k", CoordinatesToString(aktShape, False))
                        End If
                    End If
                    ' The shape UID is written for every bridge, whichever height branch was
                    ' taken.
                    writer.WriteElementString("UID", aktShape.Uid)

                    ' Verbose mode appends all database fields of the shape after the fixed
                    ' elements.
                    If _verbose Then
                        write_all_dB_Fields(writer, aktShape)
                    End If

                    ' Closes the Bridge element before the cursor moves on, keeping one element
                    ' per shape.
                    writer.WriteEndElement()
                    aktShape = aktGISlayer.FindNext
                Loop

            End If
        Next

        ' Written even when no bridge layer qualified, which yields an empty Bridge_Objects
        ' element.
        writer.WriteEndElement() ' Für Bruecken_Objects
        Return True

    End Function

    ''' <summary>
    ''' Rebuilds the MODUL_VIEW layer from scratch on every call. Every field is a string field, and
    ''' each shape receives its values through SetField.
    ''' </summary>
    Public Sub create_Module_Layer()

        Dim ModulLayer As New TGIS_LayerVector
        ModulLayer.Name = "MODUL_VIEW"

        ModulLayer.AddField("MOD_NAME", TGIS_FieldType.String, 0, 0)
        ModulLayer.AddField("NAME", TGIS_FieldType.String, 0, 0)
        ModulLayer.AddField("TYPE", TGIS_FieldType.String, 0, 0)
        ModulLayer.AddField("LW_D", TGIS_FieldType.String, 0, 0)
        ModulLayer.AddField("LW_N", TGIS_FieldType.String, 0, 0)
        ModulLayer.AddField("TE_D", TGIS_FieldType.String, 0, 0)
        ModulLayer.AddField("TE_E", TGIS_FieldType.String, 0, 0)
        ModulLayer.AddField("TE_N", TGIS_FieldType.String, 0, 0)
        ModulLayer.AddField("Z_Rel", TGIS_FieldType.String, 0, 0)
        ModulLayer.AddField("OBJECT_ID", TGIS_FieldType.String, 0, 0)

        ' An existing MODUL_VIEW is deleted first so the new layer can be added under the same
        ' name. Update refreshes the map after the removal.
        If Not IsNothing(Form1.GIS.Get("MODUL_VIEW")) Then
            Form1.GIS.Delete("MODUL_VIEW")
            Form1.GIS.Update()
        End If

        ' The layer is added before any shapes exist. CreateShape later fills this same instance,
        ' which is now part of the map.
        Form1.GIS.Add(ModulLayer)

        ' Names of layers of the Modul object type; each is looked up both in Form1.GIS and in
        ' LayerV.LayerListe.
        Dim Modullist As List(Of String) = LayerV.GetListofLayer(Objektarten.Modul, True)
        'Definition der Feldinhalte!
        Dim Messageliste As New List(Of Rechenkern.RKern_Messages.Message)

        For Each modulname As String In Modullist
            Dim GISlayer As TGIS_LayerVector = Form1.GIS.Get(modulname)
            If IsNothing(GISlayer) Then Continue For

            ' This lookup runs outside the per-shape Try. A module name missing from LayerListe
            ' therefore ends the whole method with an exception.
            Dim ModulPathFeldname As String = LayerV.LayerListe(modulname).GetFeldName("MOD_PATH")
            Dim Anglefieldname As String = LayerV.LayerListe(modulname).GetFeldName("ANGLE")

            For Each mod_shape As TGIS_Shape In GISlayer.Loop
                Try
                    ' Without a MOD_PATH mapping, every shape of the layer is passed over without
                    ' adding a message.
                    If ModulPathFeldname <> "" Then
                        Dim ModulPath As String = mod_shape.GetField(ModulPathFeldname)

                        ' A path with no backslash is treated as a bare file name in the project's
                        ' shape folder. For example, "a.xml" becomes PathToShpFolder & "\a.xml".
                        ' Any path containing a backslash is used unchanged.
                        If Not ModulPath.Contains("\") Then
                            ModulPath = ProjSetup.General.PathToShpFolder & "\" & ModulPath
                        End If

                        ' A fresh kernel per shape keeps objects of different modules apart.
                        ' ParaEinstellung is called before loading the file.
                        Dim aktKern As New Rechenkern.RKern(Nothing)
                        Dim Shape1stPoint As TGIS_Point = mod_shape.GetFirstPoint
                        aktKern.ParaEinstellung()
                        ' A False result records "Modul nicht gefunden!" with the layer name and
                        ' shape UID, and no geometry is created for that shape.
                        If aktKern.Load_Calc_XML(ModulPath, False, Nothing) Then

                            Dim differenzX As Double
                            Dim differenzY As Double

                            Dim ModelCenter As TGIS_Point

                            ' A CenterPoint of exactly (0,0) means none was set, so the midpoint
                            ' of the model bounds is used. For example, ModelMinX 100 and
                            ' ModelMaxX 300 give X = 100 + 200 / 2 = 200.
                            If aktKern.Setup.CenterPoint.x = 0 And aktKern.Setup.CenterPoint.y = 0 Then
                                ModelCenter.X = aktKern.Setup.ModelMinX + (aktKern.Setup.ModelMaxX - aktKern.Setup.ModelMinX) / 2
                                ModelCenter.Y = aktKern.Setup.ModelMinY + (aktKern.Setup.ModelMaxY - aktKern.Setup.ModelMinY) / 2
                            Else
                                ModelCenter = TGIS_Utils.GisPoint(aktKern.Setup.CenterPoint.x, aktKern.Setup.CenterPoint.y)
                            End If

                            ' The offset moves the model center onto the module shape's first
                            ' point. With first point (1000,500) and center (200,50), the offset
                            ' is (800,450), so a model point (210,60) lands at (1010,510).
                            differenzX = Shape1stPoint.X - ModelCenter.X
                            differenzY = Shape1stPoint.Y - ModelCenter.Y
                            ' Val reads the leading number of the field text. Text with no number
                            ' gives 0, which selects the plain translation path in every loop
                            ' below.
                            Dim WinkelDifferenz As Double = Val(mod_shape.GetField(Anglefieldname))

                            If Anglefieldname <> "" Then
                                WinkelDifferenz = Val(mod_shape.GetField(Anglefieldname))
                            End If

                            'Punktquellen generieren
                            Dim name_feldname As String = LayerV.LayerListe(modulname).GetFeldName("NAME")
                            ' The module shape's NAME value is stored as MOD_NAME on every
                            ' generated shape, linking it back to its module.
                            Dim ModulBezeichnung As String = mod_shape.GetField(name_feldname)
                            ' Each point source is first shifted by the offset. For a nonzero
                            ' angle it is then rotated about the shape's first point, which is
                            ' where the model center landed, so the module turns about its own
                            ' center.
                            If aktKern.PQAnzahl > 0 Then
                                For i As Integer = 0 To aktKern.PQAnzahl - 1
                                    ' One point shape with a single part per point object of the
                                    ' loaded file.
                                    Dim PointShape As TGIS_Shape = ModulLayer.CreateShape(TGIS_ShapeType.Point)
                                    PointShape.AddPart()
                                    Dim neuXY As Rechenkern.Geometrie.Coord
                                    If WinkelDifferenz = 0 Then
                                        neuXY = New Rechenkern.Geometrie.Coord(aktKern.PointObject(i).x1 + differenzX, aktKern.PointObject(i).y1 + differenzY)
                                    Else
                                        Dim tmp1stPkt As New Rechenkern.Geometrie.Coord(aktKern.PointObject(i).x1 + differenzX, aktKern.PointObject(i).y1 + differenzY)
                                        Dim RotationPkt As New Rechenkern.Geometrie.Coord(Shape1stPoint.X, Shape1stPoint.Y)
                                        neuXY = Rechenkern.Geometrie.rotatepoint360(tmp1stPkt, RotationPkt, WinkelDifferenz)
                                    End If
                                    PointShape.AddPoint(TGIS_Utils.GisPoint(neuXY.X, neuXY.Y))

                                    ' Point sources carry all level and time fields. The kernel
                                    ' values are stored into the string fields declared above.
                                    PointShape.SetField("MOD_NAME", ModulBezeichnung)
                                    PointShape.SetField("NAME", aktKern.PointObject(i).Komment)
                                    PointShape.SetField("TYPE", "Punktquelle")
                                    PointShape.SetField("LW_D", aktKern.PointObject(i).LwDay)
                                    PointShape.SetField("LW_N", aktKern.PointObject(i).LwNight)
                                    PointShape.SetField("TE_D", aktKern.PointObject(i).TE_D)
                                    PointShape.SetField("TE_E", aktKern.PointObject(i).TE_E)
                                    PointShape.SetField("TE_N", aktKern.PointObject(i).TE_N)
                                    PointShape.SetField("Z_Rel", aktKern.PointObject(i).z1Rel)
                                    PointShape.SetField("OBJECT_ID", aktKern.PointObject(i).UID)

                                Next

                            End If
                            'Linienquellen
                            If aktKern.LQAnzahl > 0 Then

                                For i As Integer = 0 To aktKern.LQAnzahl - 1
                                    ' Line sources become arcs with StpZahl vertices, each moved
                                    ' with the same offset-then-rotate rule.
                                    Dim LineShape As TGIS_Shape = ModulLayer.CreateShape(TGIS_ShapeType.Arc)
                                    LineShape.AddPart()
                                    Dim neuXY As Rechenkern.Geometrie.Coord

                                    For k As Integer = 0 To aktKern.LineObject(i).StpZahl - 1
                                        If WinkelDifferenz = 0 Then
                                            neuXY = New Rechenkern.Geometrie.Coord(aktKern.LineObject(i).x1(k) + differenzX, aktKern.LineObject(i).y1(k) + differenzY)
                                        Else
                                            Dim tmp1stPkt As New Rechenkern.Geometrie.Coord(aktKern.LineObject(i).x1(k) + differenzX, aktKern.LineObject(i).y1(k) + differenzY)
                                            Dim RotationPkt As New Rechenkern.Geometrie.Coord(Shape1stPoint.X, Shape1stPoint.Y)
                                            neuXY = Rechenkern.Geometrie.rotatepoint360(tmp1stPkt, RotationPkt, WinkelDifferenz)
                                        End If
                                        LineShape.AddPoint(TGIS_Utils.GisPoint(neuXY.X, neuXY.Y))
                                    Next

                                    LineShape.SetField("MOD_NAME", ModulBezeichnung)
                                    LineShape.SetField("NAME", aktKern.LineObject(i).Komment)
                                    LineShape.SetField("TYPE", "Linienquelle")
                                    LineShape.SetField("LW_D", aktKern.LineObject(i).LwDay)
                                    LineShape.SetField("LW_N", aktKern.LineObject(i).LwNight)
                                    LineShape.SetField("TE_D", aktKern.LineObject(i).TE_D)
                                    LineShape.SetField("TE_E", aktKern.LineObject(i).TE_E)
                                    LineShape.SetField("TE_N", aktKern.LineObject(i).TE_N)
                                    ' Line sources use zRel for Z_Rel, while point sources use
                                    ' z1Rel.
                                    LineShape.SetField("Z_Rel", aktKern.LineObject(i).zRel)
                                    LineShape.SetField("OBJECT_ID", aktKern.LineObject(i).UID)
                                Next
                            End If
                            'Senkrechte Flächenquellen
                            If aktKern.VAQAnzahl > 0 Then

                                For i As Integer = 0 To aktKern.VAQAnzahl - 1
                                    ' Vertical area sources are drawn as a two-vertex arc: only
                                    ' indices 0 and 1 of their coordinates are used. Z_Rel takes
                                    ' zoRel.
                                    Dim FlächeShape As TGIS_Shape = ModulLayer.CreateShape(TGIS_ShapeType.Arc)
                                    FlächeShape.AddPart()
                                    Dim neuXY As Rechenkern.Geometrie.Coord

                                    For k As Integer = 0 To 1
                                        If WinkelDifferenz = 0 Then
                                            neuXY = New Rechenkern.Geometrie.Coord(aktKern.VAreaObject(i).x1(k) + differenzX, aktKern.VAreaObject(i).y1(k) + differenzY)
                                        Else
                                            Dim tmp1stPkt As New Rechenkern.Geometrie.Coord(aktKern.VAreaObject(i).x1(k) + differenzX, aktKern.VAreaObject(i).y1(k) + differenzY)
                                            Dim RotationPkt As New Rechenkern.Geometrie.Coord(Shape1stPoint.X, Shape1stPoint.Y)
                                            neuXY = Rechenkern.Geometrie.rotatepoint360(tmp1stPkt, RotationPkt, WinkelDifferenz)
                                        End If
                                        FlächeShape.AddPoint(TGIS_Utils.GisPoint(neuXY.X, neuXY.Y))
                                    Next

                                    FlächeShape.SetField("MOD_NAME", ModulBezeichnung)
                                    FlächeShape.SetField("NAME", aktKern.VAreaObject(i).Komment)
                                    FlächeShape.SetField("TYPE", "Senkrechte Flächenquelle")
                                    FlächeShape.SetField("LW_D", aktKern.VAreaObject(i).LwDay)
                                    FlächeShape.SetField("LW_N", aktKern.VAreaObject(i).LwNight)
                                    FlächeShape.SetField("TE_D", aktKern.VAreaObject(i).TE_D)
                                    FlächeShape.SetField("TE_E", aktKern.VAreaObject(i).TE_E)
                                    FlächeShape.SetField("TE_N", aktKern.VAreaObject(i).TE_N)
                                    FlächeShape.SetField("Z_Rel", aktKern.VAreaObject(i).zoRel)
                                    FlächeShape.SetField("OBJECT_ID", aktKern.VAreaObject(i).UID)
                                Next
                            End If
                            'Horizontale Flächenquellen
                            If aktKern.HAQAnzahl > 0 Then

                                For i As Integer = 0 To aktKern.HAQAnzahl - 1
                                    ' Horizontal area sources become polygons from all StpZahl
                                    ' vertices.
                                    Dim FlächeShape As TGIS_Shape = ModulLayer.CreateShape(TGIS_ShapeType.Polygon)
                                    FlächeShape.AddPart()
                                    Dim neuXY As Rechenkern.Geometrie.Coord

                                    For k As Integer = 0 To aktKern.HAreaObject(i).StpZahl - 1
                                        If WinkelDifferenz = 0 Then
                                            neuXY = New Rechenkern.Geometrie.Coord(aktKern.HAreaObject(i).x1(k) + differenzX, aktKern.HAreaObject(i).y1(k) + differenzY)
                                        Else
                                            Dim tmp1stPkt As New Rechenkern.Geometrie.Coord(aktKern.HAreaObject(i).x1(k) + differenzX, aktKern.HAreaObject(i).y1(k) + differenzY)
                                            Dim RotationPkt As New Rechenkern.Geometrie.Coord(Shape1stPoint.X, Shape1stPoint.Y)
                                            neuXY = Rechenkern.Geometrie.rotatepoint360(tmp1stPkt, RotationPkt, WinkelDifferenz)
                                        End If
                                        FlächeShape.AddPoint(TGIS_Utils.GisPoint(neuXY.X, neuXY.Y))
                                    Next

                                    FlächeShape.SetField("MOD_NAME", ModulBezeichnung)
                                    FlächeShape.SetField("NAME", aktKern.HAreaObject(i).Komment)
                                    FlächeShape.SetField("TYPE", "Flächenquelle")
                                    FlächeShape.SetField("LW_D", aktKern.HAreaObject(i).LwDay)
                                    FlächeShape.SetField("LW_N", aktKern.HAreaObject(i).LwNight)
                                    FlächeShape.SetField("TE_D", aktKern.HAreaObject(i).TE_D)
                                    FlächeShape.SetField("TE_E", aktKern.HAreaObject(i).TE_E)
                                    FlächeShape.SetField("TE_N", aktKern.HAreaObject(i).TE_N)
                                    FlächeShape.SetField("Z_Rel", aktKern.HAreaObject(i).zRel)
                                    FlächeShape.SetField("OBJECT_ID", aktKern.HAreaObject(i).UID)
                                Next
                            End If
                            'Schirm
                            If aktKern.ScreenAnzahl > 0 Then

                                For i As Integer = 0 To aktKern.ScreenAnzahl - 1
                                    ' Screens are arcs without level or time values, so those
                                    ' fields stay unset on them.
                                    Dim ScreenShape As TGIS_Shape = ModulLayer.CreateShape(TGIS_ShapeType.Arc)
                                    ScreenShape.AddPart()
                                    Dim neuXY As Rechenkern.Geometrie.Coord

                                    For k As Integer = 0 To aktKern.ScreenObject(i).StpZahl - 1
                                        If WinkelDifferenz = 0 Then
                                            neuXY = New Rechenkern.Geometrie.Coord(aktKern.ScreenObject(i).x1(k) + differenzX, aktKern.ScreenObject(i).y1(k) + differenzY)
                                        Else
                                            Dim tmp1stPkt As New Rechenkern.Geometrie.Coord(aktKern.ScreenObject(i).x1(k) + differenzX, aktKern.ScreenObject(i).y1(k) + differenzY)
                                            Dim RotationPkt As New Rechenkern.Geometrie.Coord(Shape1stPoint.X, Shape1stPoint.Y)
                                            neuXY = Rechenkern.Geometrie.rotatepoint360(tmp1stPkt, RotationPkt, WinkelDifferenz)
                                        End If
                                        ScreenShape.AddPoint(TGIS_Utils.GisPoint(neuXY.X, neuXY.Y))
                                    Next

                                    ScreenShape.SetField("MOD_NAME", ModulBezeichnung)
                                    ScreenShape.SetField("NAME", aktKern.ScreenObject(i).Komment)
                                    ScreenShape.SetField("TYPE", "Schirm")
                                    ' Z_Rel here receives zoAbs(0), the first vertex's value from
                                    ' the absolute array, not a relative height.
                                    ScreenShape.SetField("Z_Rel", aktKern.ScreenObject(i).zoAbs(0))
                                    ScreenShape.SetField("OBJECT_ID", aktKern.ScreenObject(i).UID)

                                Next
                            End If
                            'Gebäude
                            If aktKern.BuildingAnzahl > 0 Then

                                For i As Integer = 0 To aktKern.BuildingAnzahl - 1
                                    ' Buildings become polygons. Only the first vertex's zRel is
                                    ' stored, and no level fields are set.
                                    Dim GebäudeShape As TGIS_Shape = ModulLayer.CreateShape(TGIS_ShapeType.Polygon)
                                    GebäudeShape.AddPart()
                                    Dim neuXY As Rechenkern.Geometrie.Coord

                                    For k As Integer = 0 To aktKern.BuildingObject(i).StpZahl - 1
                                        If WinkelDifferenz = 0 Then
                                            neuXY = New Rechenkern.Geometrie.Coord(aktKern.BuildingObject(i).x1(k) + differenzX, aktKern.BuildingObject(i).y1(k) + differenzY)
                                        Else
                                            Dim tmp1stPkt As New Rechenkern.Geometrie.Coord(aktKern.BuildingObject(i).x1(k) + differenzX, aktKern.BuildingObject(i).y1(k) + differenzY)
                                            Dim RotationPkt As New Rechenkern.Geometrie.Coord(Shape1stPoint.X, Shape1stPoint.Y)
                                            neuXY = Rechenkern.Geometrie.rotatepoint360(tmp1stPkt, RotationPkt, WinkelDifferenz)
                                        End If
                                        GebäudeShape.AddPoint(TGIS_Utils.GisPoint(neuXY.X, neuXY.Y))
                                    Next

                                    GebäudeShape.SetField("MOD_NAME", ModulBezeichnung)
                                    GebäudeShape.SetField("NAME", aktKern.BuildingObject(i).Komment)
                                    GebäudeShape.SetField("TYPE", "Gebäude")
                                    GebäudeShape.SetField("Z_Rel", aktKern.BuildingObject(i).zRel(0))
                                    GebäudeShape.SetField("OBJECT_ID", aktKern.BuildingObject(i).UID)

                                Next
                            End If
                        Else
                            ' The kernel message types are reused, so load failures appear in the
                            ' same protocol as other kernel messages.
                            Messageliste.Add(New Rechenkern.RKern_Messages.Info("Modul nicht gefunden!", GISlayer.Name, mod_shape.Uid))
                        End If
                    End If
                Catch ex As Exception
                    ' An exception affects only the current shape: its message is recorded and the
                    ' loop continues. Shapes already created for that module stay in the layer.
                    Messageliste.Add(New Rechenkern.RKern_Messages.Info(ex.Message, GISlayer.Name, mod_shape.Uid))
                End Try
            Next
        Next
        ' An optional style file in the user's application data folder supplies display
        ' parameters. If it is absent, the layer keeps its default parameters.
        Dim str = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Styles\Modul.ini"
        If System.IO.File.Exists(str) Then
            Dim newMi As New TGIS_Ini(ModulLayer, str)
            ModulLayer.ParamsList.LoadFromIni(newMi)
            Form1.GIS.Update()
        End If

        ' The list is created above and never reset, so only its count decides whether a protocol
        ' is written.
        If Not IsNothing(Messageliste) Then
            If Messageliste.Count > 0 Then
                ' The module-level RKern is replaced by an empty kernel used only to hold these
                ' messages. They are written to ProjectName_Protokoll.xml in the results folder,
                ' after which KalkEnde is called.
                RKern = New Rechenkern.RKern(Nothing)
                For Each tmpMessage As Rechenkern.RKern_Messages.Message In Messageliste
                    RKern.MessageList.AddMessage(tmpMessage)
                Next
                RKern.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.xml")
                RKern.KalkEnde()
            End If
        End If

    End Sub

End Module
