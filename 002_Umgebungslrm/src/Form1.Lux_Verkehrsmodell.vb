' Builds and prepares map layers for a noise calculation. Verkehrsmodell_zuordnen copies road
' shapes into a new "road_calc" layer and attaches traffic link data, using a node coordinate
' lookup and a list of link records per number. Import_OSM_Lux reprojects an OSM file into a new
' layer. MakeCalkFiles turns the layers flagged for calculation into calculation layers and writes
' the project's XML files. The helpers read a field width from a tagged text line and drop a fixed
' set of fields from the active layer.
Imports System.Text.Encoding
Imports System.IO
Imports System.Math
Imports TatukGIS.NDK
Imports TatukGIS.RTL
Imports Eyeshot = devDept.Eyeshot
Imports Rendering = devDept.Eyeshot.Rendering
Imports System.Linq
Imports TatukGIS.FMX.Version
Imports System.Xml
Imports System.Xml.Serialization
Imports Umgebungslärm.Funktionen
Imports Umgebungslärm.Funktionen_Datenbank_Sql

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Three passes that must run in this order: index nodes by number, group link records by link
    ''' number using that index, then walk the filtered road network and write one output shape per
    ''' matching record.
    ''' </summary>
    Public Sub Verkehrsmodell_zuordnen()
        Dim t As New TGIS_Topology()
        Dim ListeZuTence As New List(Of VDK_Layer)
        ' The three source layers are looked up by name in the viewer, so each must already be
        ' loaded under exactly these names.
        Dim Kanten_Layer As TGIS_LayerVector = GIS.Get("Lärmstudie_link_link")
        Dim Netz_Layer As TGIS_LayerVector = GIS.Get("road2")
        Dim Node_Layer As TGIS_LayerVector = GIS.Get("shape4200_gerichtet_node")

        Dim Node_Daten As Generic.Dictionary(Of Integer, Node_Data)
        Dim KovB_lines As Generic.Dictionary(Of Integer, Generic.List(Of cmtDaten))

        Dim maxActiveLayers As Integer
        Node_Daten = New Generic.Dictionary(Of Integer, Node_Data)
        ' Each node's coordinates are stored as the text "X=…;Y=…" so they can be written straight
        ' into the string fields FROMNODEXY and TONODEXY later on.
        For Each shp As TGIS_Shape In Node_Layer.Loop()

            Dim nn As Node_Data = Nothing
            nn.NO = shp.GetField("NO")
            nn.XY = "X=" & shp.GetField("XCOORD") & ";" & "Y=" & shp.GetField("YCOORD")
            ' Dictionary.Add throws if two nodes share the same NO, so node numbers must be unique
            ' in the node layer.
            Node_Daten.Add(nn.NO, nn)
        Next


        ' One link number can carry several records, for example both directions of a road, so
        ' each key holds a list rather than a single record.
        KovB_lines = New Generic.Dictionary(Of Integer, Generic.List(Of cmtDaten))
        maxActiveLayers = 0
        For Each shp As TGIS_Shape In Kanten_Layer.Loop()
            Dim NO As Integer = shp.GetField("NO")
            Dim itCMT As New cmtDaten
            itCMT._NO = NO
            itCMT._Fromnode = shp.GetField("FROMNODENO")
            itCMT._Tonode = shp.GetField("TONODENO")
            itCMT._ADDVAL1 = shp.GetField("ADDVAL1")
            itCMT._ADDVAL2 = shp.GetField("ADDVAL2")
            itCMT._ADDVAL3 = shp.GetField("ADDVAL3")
            itCMT._COUNBusse = shp.GetField("NUMSERVI~1")
            itCMT._NUMLANES = shp.GetField("NUMLANES")
            itCMT._NAME = shp.GetField("NAME")
            itCMT._ShpUid = shp.Uid
            ' A node number that is missing from the node index leaves the matching XY text unset,
            ' and the shape is still grouped.
            If Node_Daten.ContainsKey(itCMT._Fromnode) Then
                Dim itn As Node_Data = Node_Daten.Item(itCMT._Fromnode)
                itCMT._FromnodeXY = itn.XY
            End If
            If Node_Daten.ContainsKey(itCMT._Tonode) Then
                Dim itn As Node_Data = Node_Daten.Item(itCMT._Tonode)
                itCMT._TonodeXY = itn.XY
            End If
            ' maxActiveLayers is only raised when a record joins an existing list. It stays 0
            ' while every NO occurs once and becomes 2 when a second record arrives for one NO.
            If KovB_lines.ContainsKey(NO) Then
                KovB_lines.Item(NO).Add(itCMT)
                If KovB_lines.Item(NO).Count > maxActiveLayers Then maxActiveLayers = KovB_lines.Item(NO).Count
            Else
                Dim liste As New Generic.List(Of cmtDaten)
                liste.Add(itCMT)
                KovB_lines.Add(NO, liste)
            End If


        Next

        ' The output layer is added to the viewer before its structure is set. It gets every field
        ' of the road layer plus the eight link fields below.
        Dim vkm_cmt_link As New TGIS_LayerVector
        vkm_cmt_link.Name = "road_calc"
        GIS.Add(vkm_cmt_link)
        vkm_cmt_link.ImportStructure(Netz_Layer)
        vkm_cmt_link.AddField("FROMNODEXY", TGIS_FieldType.String, 255, 0)
        vkm_cmt_link.AddField("TONODEXY", TGIS_FieldType.String, 255, 0)
        vkm_cmt_link.AddField("ADDVAL1", TGIS_FieldType.Float, 0, 0)
        vkm_cmt_link.AddField("ADDVAL2", TGIS_FieldType.Float, 0, 0)
        vkm_cmt_link.AddField("ADDVAL3", TGIS_FieldType.Float, 0, 0)
        vkm_cmt_link.AddField("COUNT_BUS", TGIS_FieldType.Float, 0, 0)
        vkm_cmt_link.AddField("NUMLANES", TGIS_FieldType.Float, 0, 0)
        vkm_cmt_link.AddField("CMT_NAME", TGIS_FieldType.String, 255, 0)

        ' Only road shapes matching this attribute filter within the layer's whole extent are
        ' visited. The rest of the network never reaches the output layer.
        For Each shp As TGIS_Shape In Netz_Layer.Loop(Netz_Layer.ProjectedExtent, "(ID='1' and STATUS>=0 and MAJOR_R=1) or LUX_BALR=1")
            Dim OSM_NUM As Integer = shp.GetField("NO")
            If KovB_lines.ContainsKey(OSM_NUM) Then
                For Each itCMT As cmtDaten In KovB_lines.Item(OSM_NUM)

                    ' When ONE_LINK is 0, every record grouped under this NO yields its own copy
                    ' of the road, so a NO with two direction records gives two identical
                    ' geometries carrying different link values.
                    If shp.GetField("ONE_LINK") = 0 Then
                        Dim NewShape As TGIS_Shape = vkm_cmt_link.CreateShape(TGIS_ShapeType.Arc, TGIS_DimensionType.XYZM)
                        NewShape.CopyGeometry(shp)
                        For Each f As TGIS_FieldInfo In Netz_Layer.Fields
                            ' Fields flagged as deleted are skipped so that only live columns of
                            ' the source are copied.
                            If f.Deleted = False Then NewShape.SetField(f.Name, shp.GetField(f.Name))
                        Next
                        ' Node numbers are overwritten with the record's own direction here
                        ' because a shared road shape carries only one pair.
                        NewShape.SetField("FROMNODENO", itCMT._Fromnode)
                        NewShape.SetField("TONODENO", itCMT._Tonode)
                        NewShape.SetField("FROMNODEXY", itCMT._FromnodeXY)
                        NewShape.SetField("TONODEXY", itCMT._TonodeXY)
                        NewShape.SetField("ADDVAL1", itCMT._ADDVAL1)
                        NewShape.SetField("ADDVAL2", itCMT._ADDVAL2)
                        NewShape.SetField("ADDVAL3", itCMT._ADDVAL3)
                        NewShape.SetField("COUNT_BUS", itCMT._COUNBusse)
                        NewShape.SetField("NUMLANES", itCMT._NUMLANES)
                        NewShape.SetField("CMT_NAME", itCMT._NAME)
                    Else
                        Dim FROMNODENO As Integer = shp.GetField("FROMNODENO")
                        Dim TONODENO As Integer = shp.GetField("TONODENO")
                        ' For a road stored per direction, a record is kept only if its from and
                        ' to nodes match the shape exactly. Reversed or unrelated records produce
                        ' no shape.
                        If FROMNODENO = itCMT._Fromnode And TONODENO = itCMT._Tonode Then
                            Dim NewShape As TGIS_Shape = vkm_cmt_link.CreateShape(TGIS_ShapeType.Arc, TGIS_DimensionType.XYZM)
                            NewShape.CopyGeometry(shp)
                            For Each f As TGIS_FieldInfo In Netz_Layer.Fields
                                If f.Deleted = False Then NewShape.SetField(f.Name, shp.GetField(f.Name))
                            Next
                            ' FROMNODENO and TONODENO are not set again here because the match
                            ' above makes the copied source values equal to the record's.
                            NewShape.SetField("FROMNODEXY", itCMT._FromnodeXY)
                            NewShape.SetField("TONODEXY", itCMT._TonodeXY)
                            NewShape.SetField("ADDVAL1", itCMT._ADDVAL1)
                            NewShape.SetField("ADDVAL2", itCMT._ADDVAL2)
                            NewShape.SetField("ADDVAL3", itCMT._ADDVAL3)
                            NewShape.SetField("COUNT_BUS", itCMT._COUNBusse)
                            NewShape.SetField("NUMLANES", itCMT._NUMLANES)
                            NewShape.SetField("CMT_NAME", itCMT._NAME)
                        End If
                    End If

                Next
            End If

        Next

    End Sub


    Public Sub ImportLima(LiDatName As String)

    End Sub
    ''' <summary>
    ''' Returns how many characters lie between 1-based position _FeldA and the next "&lt;". For
    ''' "ab&lt;" and _FeldA = 1 the "&lt;" sits at position 3, giving 2. A "&lt;" right at _FeldA
    ''' gives 0, and no "&lt;" or a start past the end gives -1.
    ''' </summary>
    Public Function FeldbreiteBest(_FeldA As Integer, _BNAZeile As String) As Integer
        Dim teststr As String
        For i As Integer = _FeldA To Len(_BNAZeile)
            teststr = Mid(_BNAZeile, i, 1)
            If teststr = "<" Then
                Return i - _FeldA
            End If
        Next
        Return -1
    End Function

    Public Sub deleteLuxFields()
        ' Works on the layer named by ALayerName, which must be a shapefile layer holding all ten
        ' fields below.
        Dim lay As TGIS_LayerSHP = GIS.Get(ALayerName)

        ' Each field is found by its name and then deleted by its NewName, the name the layer
        ' currently uses for that field, so renamed fields are still hit.
        Dim fieldname As String = lay.FieldInfo(lay.FindField("Street_No")).NewName
        lay.DeleteField(fieldname)
        fieldname = lay.FieldInfo(lay.FindField("X")).NewName
        lay.DeleteField(fieldname)
        fieldname = lay.FieldInfo(lay.FindField("Y")).NewName
        lay.DeleteField(fieldname)
        fieldname = lay.FieldInfo(lay.FindField("RL")).NewName
        lay.DeleteField(fieldname)
        fieldname = lay.FieldInfo(lay.FindField("GLK")).NewName
        lay.DeleteField(fieldname)
        fieldname = lay.FieldInfo(lay.FindField("Delta_IO")).NewName
        lay.DeleteField(fieldname)
        fieldname = lay.FieldInfo(lay.FindField("min_l")).NewName
        lay.DeleteField(fieldname)
        fieldname = lay.FieldInfo(lay.FindField("hEG")).NewName
        lay.DeleteField(fieldname)
        fieldname = lay.FieldInfo(lay.FindField("hOG")).NewName
        lay.DeleteField(fieldname)
        fieldname = lay.FieldInfo(lay.FindField("Picture")).NewName
        lay.DeleteField(fieldname)

    End Sub

    ''' <summary>
    ''' Reads one fixed OSM file, which must exist at that path, and copies every shape into a new
    ''' "TestLayer" reprojected to EPSG 2169.
    ''' </summary>
    Public Sub Import_OSM_Lux()
        Dim lOSM As New TGIS_LayerOSM
        lOSM.Path = "E:\Eigene Dateien\Downloads\map(4).osm"
        lOSM.Open()
        GIS.Add(lOSM)
        ' Fetching the layer again by its name gives a vector layer reference with the structure
        ' that ImportStructure copies.
        Dim osmLay As TGIS_LayerVector = GIS.Get(lOSM.Name)
        Dim Layer2 As New TGIS_LayerVector
        Layer2.Name = "TestLayer"
        GIS.Add(Layer2)
        Layer2.ImportStructure(osmLay)
        Dim SourceCS As TGIS_CSCoordinateSystem = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(4326)
        Dim destCS As TGIS_CSCoordinateSystem = TatukGIS.NDK.TGIS_CSFactory.ByEPSG(2169)

        ' The target system is set before shapes are added so that the reprojected copies match
        ' the layer's coordinates.
        Layer2.CS = destCS
        ' An empty query over the full extent makes FindFirst and FindNext walk every shape of the
        ' OSM layer.
        Dim Rs As TGIS_Shape = osmLay.FindFirst(osmLay.Extent, "", Nothing, "", True)
        Dim newShp As TGIS_Shape
        While Rs IsNot Nothing

            newShp = Layer2.AddShape(Rs.CreateCopyCS(destCS), True)
            ' MakeEditable is called before CopyFields so the attribute copy goes to the shape
            ' returned for editing.
            newShp = newShp.MakeEditable
            newShp.CopyFields(Rs)
            Rs = osmLay.FindNext()
        End While
        ' The extent is recalculated once after all shapes are added so that the layer's bounds
        ' cover the new geometry.
        Layer2.RecalcExtent()
    End Sub
    Public Sub convertShapeZ(Path As String, OType As Objektarten, Optional Bilde_Z_Mittelwert As Boolean = False)

    End Sub

    <Obsolete>
    Public Function MakeCalkFiles() As Boolean
        ' Returns False at once when there are no layers. It also returns False at the end if no
        ' calculation layer was produced.
        If LayerV.LayerListe.Count = 0 Then Return False
        LayerV.RemoveDeletedLayers()


        Dim xmin, xmax, ymin, ymax As Double
        Dim AnzHoehenLayer, AnzKacheln, i As Integer
        Dim LayerV_nach As New LayerVerwaltung2
        AnzKacheln = ProjSetup.Kacheln.AnzahlKacheln
        ' Tiles are keyed by their number as text, "1" to AnzahlKacheln, and their file lists are
        ' emptied before the folder is wiped.
        For i = 1 To AnzKacheln
            ProjSetup.Kacheln.KachelList(i.ToString).ListOfFiles.Clear()
        Next

        DeleteAllFilesInFolder(ProjSetup.General.PathToCalculationFolder)

        Dim sw As New HighSpeedTimeGauge
        sw.Start()


        ' Seeding the project bounds with the extreme opposite values lets the first used layer's
        ' extent replace them outright. Later layers only widen them.
        ProjSetup.General.Xmin = Double.MaxValue
        ProjSetup.General.Xmax = Double.MinValue
        ProjSetup.General.Ymin = Double.MaxValue
        ProjSetup.General.Ymax = Double.MinValue
        AnzHoehenLayer = LayerV.LayerListe.Count
        ' Each layer advances the bar by a rounded step. With 3 layers Pro is 33.33 and CInt gives
        ' 33, so steps of 33 are capped at 100 once the next step would reach it.
        Dim Pro As Double = 100 / AnzHoehenLayer
        ToolStripProgressBar1.Value = 0
        Application.UseWaitCursor = True
        Application.DoEvents()
        ' Layers not flagged for calculation add nothing to the bounds or output, but they still
        ' advance the progress bar.
        For Each kv As KeyValuePair(Of String, Layer) In LayerV.LayerListe
            If kv.Value.VerwendeInBerechnung = True Then
                Dim Layer_A As TGIS_LayerVector = GIS.Get(kv.Value.LayerName)

                xmin = GIS.Get(kv.Value.LayerName).Extent.XMin
                xmax = GIS.Get(kv.Value.LayerName).Extent.XMax
                ymin = GIS.Get(kv.Value.LayerName).Extent.YMin
                ymax = GIS.Get(kv.Value.LayerName).Extent.YMax


                If ProjSetup.General.Xmin > xmin Then ProjSetup.General.Xmin = xmin
                If ProjSetup.General.Xmax < xmax Then ProjSetup.General.Xmax = xmax
                If ProjSetup.General.Ymin > ymin Then ProjSetup.General.Ymin = ymin
                If ProjSetup.General.Ymax < ymax Then ProjSetup.General.Ymax = ymax

                ' Every kind listed goes through the same CreateCalculationLayer call into
                ' LayerV_nach. Any kind not listed is left out of the calculation set.
                Select Case kv.Value.Objektart
                    Case Objektarten.Immissionspunkte
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Punktquelle
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Linienquelle
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Flächenquelle
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.SenkrechteFlächenquelle
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Strasse
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Ampel
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Parkplatz
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Schiene
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Gebäude
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Schallschirme
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Bewuchs
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Bodeneigenschaften
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Nutzung
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Berechnungsgebiet
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                    Case Objektarten.Brücke
                        CreateCalculationLayer(kv.Value, LayerV_nach)
                End Select

            End If
            If ToolStripProgressBar1.Value + CInt(Pro) < 100 Then
                ToolStripProgressBar1.Value += CInt(Pro)
            Else
                ToolStripProgressBar1.Value = 100
            End If
            ' DoEvents keeps the form repainting and the progress bar updating during the loop.
            Application.DoEvents()
        Next


        ' All five XML files go into the calculation folder, named with the project name as
        ' prefix. They are written after the loop so the layer list and project bounds are
        ' complete.
        LayerV_nach.SaveAsXML(ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_LayerV.XML")
        ProjSetup.SaveAsXML(ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_Setup.XML")
        Spek_dB.SaveAsXML(ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_Spektren_dB.XML")
        RSpek_dB.SaveAsXML(ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_RSpektren_dB.XML")
        RWirk_dB.SaveAsXML(ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_RWirkung_dB.XML")


        Application.UseWaitCursor = False


        sw.Stop()

        If LayerV_nach.LayerListe.Count = 0 Then Return False
        Return True


    End Function

End Class
