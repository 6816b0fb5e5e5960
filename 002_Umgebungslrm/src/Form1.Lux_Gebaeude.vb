' Menu handlers on the main form that edit attributes of building, road and address layers in the
' map control. Most handlers fetch layers by fixed name through GIS.Get, walk shapes with
' FindFirst/FindNext or Loop, and call MakeEditable before each SetField, so those layers and
' fields must already exist in the project. Several handlers read or write a "touched" status
' field on building shapes. Other handlers import a GML building file, copy a table structure,
' reproject a layer from EPSG 4326 to EPSG 2169, and select road segments whose two end points are
' not both inside polygons of the Selection layer.
Option Strict Off
Option Explicit On

Imports System.IO
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports System.IO.Directory
Imports System.IO.Path

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills HABITANT_C for inhabited bldg3 buildings in two passes. The first pass sums HABITANT
    ''' per commune and divides that sum by the commune's fixed number to get a ratio. The second
    ''' pass divides each building's HABITANT by that ratio and rounds to 2 decimals. Example: a
    ''' commune with number 2043 whose buildings sum to 4086 gets ratio 2, so a building with
    ''' HABITANT 10 gets 5. Within a commune, the HABITANT_C values therefore add up to about its
    ''' number.
    ''' </summary>
    Private Sub BerechnungHABITANTToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BerechnungHABITANTToolStripMenuItem.Click

        Dim Layer_part As TGIS_LayerSHP 'Teilflächen

        Dim summe As Double
        summe = 0

        ' Keys must match COMMUNE exactly after ToUpper, accents included, or the commune's
        ' buildings are skipped. Dictionary.Add throws on a duplicate key.
        Dim dictionary As New Dictionary(Of String, Integer)()
        dictionary.Add("DIPPACH", 4071)
        dictionary.Add("GARNICH", 2043)
        dictionary.Add("HOBSCHEID", 3434)
        dictionary.Add("KÄERJENG", 10033)
        dictionary.Add("KEHLEN", 5457)
        dictionary.Add("KOERICH", 2520)
        dictionary.Add("KOPSTAL", 3448)
        dictionary.Add("MAMER", 8695)
        dictionary.Add("SEPTFONTAINES", 813)
        dictionary.Add("STEINFORT", 4762)
        dictionary.Add("BETTEMBOURG", 10400)
        dictionary.Add("DIFFERDANGE", 24805)
        dictionary.Add("DUDELANGE", 20003)
        dictionary.Add("ESCH-SUR-ALZETTE", 33939)
        dictionary.Add("FRISANGE", 4344)
        dictionary.Add("KAYL", 8247)
        dictionary.Add("LEUDELANGE", 2445)
        dictionary.Add("MONDERCANGE", 6510)
        dictionary.Add("PETANGE", 17973)
        dictionary.Add("RECKANGE-SUR-MESS", 2304)
        dictionary.Add("ROESER", 5891)
        dictionary.Add("RUMELANGE", 5422)
        dictionary.Add("SANEM", 15748)
        dictionary.Add("SCHIFFLANGE", 9924)
        dictionary.Add("BERTRANGE", 7387)
        dictionary.Add("CONTERN", 3511)
        dictionary.Add("HESPERANGE", 14650)
        dictionary.Add("LUXEMBOURG", 115227)
        dictionary.Add("NIEDERANVEN", 5866)
        dictionary.Add("SANDWEILER", 3450)
        dictionary.Add("SCHUTTRANGE", 4147)
        dictionary.Add("STEINSEL", 5171)
        dictionary.Add("STRASSEN", 8497)
        dictionary.Add("WALFERDANGE", 7818)
        dictionary.Add("WEILER-LA-TOUR", 2245)
        dictionary.Add("BISSEN", 2879)
        dictionary.Add("BOEVANGE-SUR-ATTERT", 2280)
        dictionary.Add("COLMAR-BERG", 2115)
        dictionary.Add("FISCHBACH", 1174)
        dictionary.Add("HEFFINGEN", 1239)
        dictionary.Add("LAROCHETTE", 2101)
        dictionary.Add("LINTGEN", 2811)
        dictionary.Add("LORENTZWEILER", 3798)
        dictionary.Add("MERSCH", 9046)
        dictionary.Add("NOMMERN", 1331)
        dictionary.Add("TUNTANGE", 1608)
        dictionary.Add("CLERVAUX", 4847)
        dictionary.Add("PARC HOSINGEN", 3350)
        dictionary.Add("TROISVIERGES", 3112)
        dictionary.Add("WEISWAMPACH", 1676)
        dictionary.Add("WINCRANGE", 4141)
        dictionary.Add("BETTENDORF", 2659)
        dictionary.Add("BOURSCHEID", 1751)
        dictionary.Add("DIEKIRCH", 6896)
        dictionary.Add("ERPELDANGE-SUR-SÛRE", 2396)
        dictionary.Add("ETTELBRUCK", 8541)
        dictionary.Add("FEULEN", 1903)
        dictionary.Add("MERTZIG", 2080)
        dictionary.Add("REISDORF", 1121)
        dictionary.Add("SCHIEREN", 1902)
        dictionary.Add("VALLÉE DE LERNZ", 2570)
        dictionary.Add("BECKERICH", 2437)
        dictionary.Add("ELL", 1230)
        dictionary.Add("GROSBOUS", 992)
        dictionary.Add("PRÉIZERDAUL", 1621)
        dictionary.Add("RAMBROUCH", 4202)
        dictionary.Add("REDANGE-SUR-ATTERT", 2609)
        dictionary.Add("SAEUL", 723)
        dictionary.Add("USELDANGE", 1658)
        dictionary.Add("VICHTEN", 1186)
        dictionary.Add("WAHL", 951)
        dictionary.Add("PUTSCHEID", 1090)
        dictionary.Add("TANDEL", 1943)
        dictionary.Add("VIANDEN", 1918)
        dictionary.Add("BOULAIDE", 1122)
        dictionary.Add("ESCH-SUR-SÛRE", 2572)
        dictionary.Add("GOESDORF", 1466)
        dictionary.Add("KIISCHPELT", 1114)
        dictionary.Add("LAC DE LA HAUTE SÛRE", 1722)
        dictionary.Add("WILTZ", 6522)
        dictionary.Add("WINSELER", 1162)
        dictionary.Add("BEAUFORT", 2545)
        dictionary.Add("BECH", 1231)
        dictionary.Add("BERDORF", 1931)
        dictionary.Add("CONSDORF", 1902)
        dictionary.Add("ECHTERNACH", 5249)
        dictionary.Add("MOMPACH", 1283)
        dictionary.Add("ROSPORT", 2222)
        dictionary.Add("WALDBILLIG", 1644)
        dictionary.Add("BETZDORF", 3637)
        dictionary.Add("BIWER", 1857)
        dictionary.Add("FLAXWEILER", 1978)
        dictionary.Add("GREVENMACHER", 4794)
        dictionary.Add("JUNGLINSTER", 7261)
        dictionary.Add("MANTERNACH", 1916)
        dictionary.Add("MERTERT", 4364)
        dictionary.Add("WORMELDANGE", 2685)
        dictionary.Add("BOUS", 1518)
        dictionary.Add("DALHEIM", 2045)
        dictionary.Add("LENNINGEN", 1800)
        dictionary.Add("MONDORF-LES-BAINS", 4800)
        dictionary.Add("REMICH", 3482)
        dictionary.Add("SCHENGEN", 4615)
        dictionary.Add("STADTBREDIMUS", 1794)
        dictionary.Add("WALDBREDIMUS", 929)

        Dim Dic_Gemeinde As New Dictionary(Of String, Double)

        ' When bldg3 is not loaded, nothing is computed. Option Strict Off permits the implicit
        ' narrowing to TGIS_LayerSHP.
        Layer_part = GIS.Get("bldg3")
        If IsNothing(Layer_part) = False Then
            Dim Shp_part As TGIS_Shape
            Dim query As String

            ' The whole layer is scanned once per dictionary entry, so the run time grows with
            ' entries times inhabited shapes.
            For Each item As KeyValuePair(Of String, Integer) In dictionary
                query = "INHABITED=1" + " AND " + "COMMUNE<>''"
                For Each Shp_part In Layer_part.Loop(Layer_part.Extent, query, Nothing, "")
                    ' Only shapes whose upper-cased COMMUNE equals the current key add to the sum.
                    ' CDbl throws if a HABITANT value cannot be converted.
                    If CStr(Shp_part.GetField("COMMUNE")).ToUpper = item.Key Then summe = summe + CDbl(Shp_part.GetField("HABITANT"))
                Next
                ' A commune with no matching buildings stores ratio 0, which the second pass
                ' skips. Resetting the sum afterwards keeps one commune's total from leaking into
                ' the next.
                Dic_Gemeinde.Add(item.Key, summe / item.Value)
                summe = 0
            Next

            Dim Chunk_NEW As Double
            Dim Shp As TGIS_Shape
            Dim querychunk As String
            querychunk = "INHABITED=1" + " AND " + "COMMUNE<>''"
            ' Buildings whose commune is missing from the table, or whose ratio is 0, keep their
            ' existing HABITANT_C.
            For Each Shp In Layer_part.Loop(Layer_part.Extent, querychunk, Nothing, "")
                Shp = Shp.MakeEditable
                Dim Hb As Double
                Hb = CDbl(Shp.GetField("HABITANT"))

                Dim Stadt As String
                Stadt = CStr(Shp.GetField("COMMUNE"))
                Stadt = Stadt.ToUpper
                Dim ratio As Double
                ' TryGetValue avoids an exception for unknown communes, and the ratio > 0 test
                ' prevents a division by zero.
                If Dic_Gemeinde.TryGetValue(Stadt, ratio) AndAlso ratio > 0 Then
                    Chunk_NEW = Math.Round(Hb / ratio, 2)

                    Shp.SetField("HABITANT_C", Chunk_NEW)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets road_t to 1 on every bldg2 building that has at least one troncon_route_any segment
    ''' found for it. The segment search uses the building's extent, the building shape and the
    ''' relation string "T". Buildings with no hit are never written, so they keep whatever road_t
    ''' they had before.
    ''' </summary>
    Private Sub PrüfenobGebäudevonStrberührtToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PrüfenobGebäudevonStrberührtToolStripMenuItem.Click
        Dim Layer_part As TGIS_LayerVector 'Teilflächen
        Dim Layer_strasse As TGIS_LayerVector
        Dim Shp_part As TGIS_Shape 'Teilflächen
        Dim Shp_Strasse As TGIS_Shape

        Dim AddressID As String
        AddressID = ""

        Dim GemeindeName As String
        GemeindeName = ""

        Dim topology As New TGIS_Topology
        Layer_strasse = CType(GIS.Get("troncon_route_any"), TGIS_LayerVector)
        Layer_part = CType(GIS.Get("bldg2"), TGIS_LayerVector)

        Shp_part = Layer_part.FindFirst(Layer_part.Extent)

        While Not (Shp_part Is Nothing)
            ' The search on the road layer runs inside the building loop. FindNext on the building
            ' layer then continues the building search.
            Shp_Strasse = Layer_strasse.FindFirst(Shp_part.Extent, "", Shp_part, "T")

            While Not (Shp_Strasse Is Nothing)
                ' The inner loop walks all hits even though the first hit already sets the flag.
                ' Each further hit repeats the same write.
                Shp_part = Shp_part.MakeEditable
                Shp_part.SetField("road_t", 1)
                Shp_Strasse = Layer_strasse.FindNext
            End While
            Shp_part = Layer_part.FindNext
        End While
    End Sub

    ''' <summary>
    ''' For each bldg3 building, finds the address points in "adresses" related to it by "T" and
    ''' writes each point's ID into Adress_ID. When several points match, the value written last is
    ''' the one that stays.
    ''' </summary>
    Private Sub PrüfenobAdrpunktimGebToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles PrüfenobAdrpunktimGebToolStripMenuItem.Click
        Dim Layer_part As TGIS_LayerVector 'Teilflächen
        Dim Layer_strasse As TGIS_LayerVector
        Dim Shp_part As TGIS_Shape 'Teilflächen
        Dim Shp_Strasse As TGIS_Shape

        Dim AddressID As String
        AddressID = ""

        Dim GemeindeName As String
        GemeindeName = ""

        Dim topology As New TGIS_Topology
        Layer_strasse = CType(GIS.Get("adresses"), TGIS_LayerVector)
        Layer_part = CType(GIS.Get("bldg3"), TGIS_LayerVector)
        Shp_part = Layer_part.FindFirst(Layer_part.Extent)

        While Not (Shp_part Is Nothing)
            Shp_Strasse = Layer_strasse.FindFirst(Shp_part.Extent, "", Shp_part, "T")

            While Not (Shp_Strasse Is Nothing)
                Shp_part = Shp_part.MakeEditable
                ' CStr turns the ID into text, so Adress_ID receives a string whatever type the ID
                ' field has.
                AddressID = CStr(Shp_Strasse.GetField("ID"))
                Shp_part.SetField("Adress_ID", AddressID)
                Shp_Strasse = Layer_strasse.FindNext
            End While
            Shp_part = Layer_part.FindNext
        End While

    End Sub

    ''' <summary>
    ''' Works inside bldg3 only: building outlines have S_LAYER batiment_any and building parts have
    ''' S_LAYER bat_s_any. For each outline, the parts related to it by "T" are collected and their
    ''' areas summed. When the area check passes, the outline's Z_ROOF and NATURE are copied onto
    ''' every collected part.
    ''' </summary>
    Private Sub GebattrübertragenbestchoiseToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GebattrübertragenbestchoiseToolStripMenuItem.Click
        Dim Layer_part As TGIS_LayerVector 'Bodenbebauung
        Dim Layer_Gebäude As TGIS_LayerVector 'Gebäude
        Dim Shp_part As TGIS_Shape 'Bodenbebauung
        Dim Shp_geb As TGIS_Shape 'Gebäude

        Dim summe As Double
        summe = 0

        Dim topology As New TGIS_Topology
        Dim addresID As Integer
        addresID = 0

        Dim shp_arrgeb As New List(Of Integer)
        Layer_Gebäude = CType(GIS.Get("bldg3"), TGIS_LayerVector)

        Dim Height As Double
        Dim Art As Double
        Dim IDGeb As Double

        Layer_part = CType(GIS.Get("bldg3"), TGIS_LayerVector)
        ' CDbl throws if Z_ROOF, NATURE or OBJECTID of an outline cannot be converted to a number.
        For Each Shp_geb In Layer_part.Loop(Layer_part.Extent, "S_LAYER ='batiment_any'")
            Height = CDbl(Shp_geb.GetField("Z_ROOF"))
            Art = CDbl(Shp_geb.GetField("NATURE"))
            IDGeb = CDbl(Shp_geb.GetField("OBJECTID"))

            ' Only the part Uids are kept here, because the parts are fetched again and made
            ' editable after the area check.
            For Each Shp_part In Layer_part.Loop(Shp_geb.Extent, "S_LAYER ='bat_s_any'", Shp_geb, "T")
                shp_arrgeb.Add(Shp_part.Uid)
                summe = summe + Shp_part.Area
            Next
            ' Made editable before the check because both branches write touched on the outline.
            Shp_geb = Shp_geb.MakeEditable()

            ' This holds when the parts cover 80% to 120% of the building area. Example: a 100 m²
            ' building with parts totalling 85 m² passes (80 <= 85 <= 120); with 70 m² or 300 m²
            ' it gets touched=2.
            If Shp_geb.Area * 0.8 <= summe And summe <= Shp_geb.Area * 1.2 Then

                ' Marks the result: -1 on a building whose values were copied, 1 on its parts, and
                ' 2 on a building whose parts cover too little or too much.
                Shp_geb.SetField("touched", -1)
                ' Layer_Gebäude and Layer_part are the same bldg3 layer, so GetShape finds the
                ' parts by the Uids collected above.
                For Each item In shp_arrgeb
                    Dim t As TGIS_Shape = Layer_Gebäude.GetShape(item)
                    t = t.MakeEditable
                    t.SetField("Z_ROOF", Height)
                    t.SetField("NATURE", Art)
                    t.SetField("touched", 1)
                Next
            Else
                Shp_geb.SetField("touched", 2)
            End If
            ' Clearing the list and the sum for each outline keeps parts and areas from being
            ' counted again for the next outline.
            shp_arrgeb.Clear()
            summe = 0
        Next
    End Sub

    ''' <summary>
    ''' Gives Z_REL to batiment_all buildings marked touched=10. For each such building, it takes
    ''' the value from batiment_any shapes found inside a buffer around the building. The buffer
    ''' starts at 20 and grows until some shape with Z_REL &gt; 0 is found. Example: if the shapes
    ''' within 20 all have 0, the search runs at 30, then at 40, and so on.
    ''' </summary>
    Private Sub GebHöhezuordnenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GebHöhezuordnenToolStripMenuItem.Click
        Dim Layer_part As TGIS_LayerVector 'Bodenbebauung
        Dim Layer_Gebäude As TGIS_LayerVector 'Gebäude
        Dim Shp_part As TGIS_Shape 'Bodenbebauung
        Dim Shp_geb As TGIS_Shape 'Gebäude
        Dim Buffer_Shape As TGIS_Shape
        Dim Z As Double

        Dim topology As New TGIS_Topology
        Dim addresID As Integer
        addresID = 0

        Dim shp_arrgeb As New List(Of Integer)
        Dim Topo2 As New TGIS_Topology
        Layer_part = CType(GIS.Get("batiment_any"), TGIS_LayerVector)

        Dim buffer As Integer = 20

        Layer_Gebäude = CType(GIS.Get("batiment_all"), TGIS_LayerVector)

        ' This guard is what ends the growing search. If batiment_any has no shape with Z_REL > 0
        ' at all, the loop below could never advance and would run forever.
        If Layer_part.FindFirst(Layer_part.Extent, "Z_REL>0") Is Nothing Then Exit Sub

        Shp_geb = Layer_Gebäude.FindFirst(Layer_Gebäude.Extent, "touched=" + CStr(10))
        Do While Not Shp_geb Is Nothing

            ' A new buffer shape is made on each round, and its extent and geometry limit the
            ' search for parts.
            Buffer_Shape = Topo2.MakeBuffer(Shp_geb, buffer)
            Shp_part = Layer_part.FindFirst(Buffer_Shape.Extent, "", Buffer_Shape, "T")

            While Not (Shp_part Is Nothing)

                ' Every part visited writes its Z_REL onto the building, zeros included. The
                ' building ends with the first positive value found, or with 0 while the search
                ' keeps widening.
                Z = CDbl(Shp_part.GetField("Z_REL"))
                Shp_geb = Shp_geb.MakeEditable
                Shp_geb.SetField("Z_REL", Z)
                If Z > 0 Then
                    Exit While
                End If
                Shp_part = Layer_part.FindNext
            End While
            ' The same building is searched again with a buffer 10 wider until a part with Z_REL
            ' > 0 is found. Only then does FindNext move on, and the buffer goes back to 20.
            buffer += 10
            If Z > 0 Then
                Z = 0
                buffer = 20
                Shp_geb = Layer_Gebäude.FindNext
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Only opens the BNM_Operations form, non-modally, and returns at once.
    ''' </summary>
    Private Sub BulidingNoiseMapCalculationsToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BulidingNoiseMapCalculationsToolStripMenuItem.Click


        BNM_Operations.Show()
    End Sub

    ''' <summary>
    ''' For bldg3 buildings with touched greater than 2, finds the first bat_s_any shape inside the
    ''' building's extent with the same OBJECTID and copies its TYPE into NATURE.
    ''' </summary>
    Private Sub CopyTYPEbatsanyToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyTYPEbatsanyToolStripMenuItem.Click
        Dim Layer_TypeBatsAny As TGIS_LayerVector
        Dim Layer_Gebäude As TGIS_LayerVector
        Dim Shp_Gebaude As TGIS_Shape
        Dim Shp_typeBatsAny As TGIS_Shape
        Dim Uid_TypeBatsAny As String
        Uid_TypeBatsAny = ""

        Dim IDBatsAny As String
        IDBatsAny = ""

        Dim topology As New TGIS_Topology
        Layer_TypeBatsAny = CType(GIS.Get("bat_s_any"), TGIS_LayerVector)
        Layer_Gebäude = CType(GIS.Get("bldg3"), TGIS_LayerVector)

        Shp_Gebaude = Layer_Gebäude.FindFirst(Layer_Gebäude.Extent, "touched>2")

        While Not (Shp_Gebaude Is Nothing)
            IDBatsAny = CStr(Shp_Gebaude.GetField("OBJECTID"))
            ' OBJECTID is quoted in the query, so it is compared as text.
            Shp_typeBatsAny = Layer_TypeBatsAny.FindFirst(Shp_Gebaude.Extent, "OBJECTID='" + IDBatsAny + "'")
            ' The inner While ends after one pass through Exit While, so it acts as an If: only
            ' the first match is used, and a building without a match is left unchanged.
            While Not (Shp_typeBatsAny Is Nothing)
                Shp_Gebaude = Shp_Gebaude.MakeEditable
                Uid_TypeBatsAny = CStr(Shp_typeBatsAny.GetField("TYPE"))
                Shp_Gebaude.SetField("NATURE", Uid_TypeBatsAny)
                Exit While
            End While
            Shp_Gebaude = Layer_Gebäude.FindNext
        End While

    End Sub


    'Import Nachbar Gebäude 
    Private Sub GebäudeNRWToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GebäudeNRWToolStripMenuItem.Click
        'Import Gebäude

        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub

        ' Only one .gml file can be picked.
        OpenFileDialog1.Filter = "(.gml)|*.gml"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.ShowHelp = True
        OpenFileDialog1.Multiselect = False

        Dim LayerType As TatukLayerTypes

        If OpenFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            LayerType = TatukLayerTypes.Unknown

            If Len(OpenFileDialog1.FileName) > 0 Then
                Dim FileInfo As FileInfo = New FileInfo(OpenFileDialog1.FileName)

                ' Files outside the project shape folder are copied into it, so the layer is
                ' always opened from that folder.
                If Not Directory.Exists(ProjSetup.General.PathToShpFolder) Then
                    Directory.CreateDirectory(ProjSetup.General.PathToShpFolder)
                End If

                ' if layer is not in Project folder.
                If FileInfo.DirectoryName <> ProjSetup.General.PathToShpFolder Then
                    ' Search and Copy all the files with same names (like pair of jpg and jpw; shp, shx and dbf)
                    Funktionen.CopyFilesAllExtentions(FileInfo.FullName, ProjSetup.General.PathToShpFolder)
                End If

                ' at this moment the shape file will be in the current folder -- Project folder
                Dim pathToLayer As String = ProjSetup.General.PathToShpFolder & "\" & FileInfo.Name

                Dim fileInfoX = New FileInfo(pathToLayer)

                ' The layer is created with the file name as its name, and that name is later the
                ' key in LayerListe. This check therefore also keeps the later Add from throwing
                ' on a duplicate key.
                If LayerV.LayerListe.ContainsKey(fileInfoX.Name) Then
                    MsgBox("Layer exists, please remove layer from project!")
                    Exit Sub
                End If

                Try
                    Dim Layer_gml As TGIS_LayerVector
                    ' GisCreateLayer picks the reader from the file; the result is cast to a
                    ' vector layer, and any failure lands in the Catch below.
                    Layer_gml = CType(TGIS_Utils.GisCreateLayer(GetFileName(pathToLayer), pathToLayer), TGIS_LayerVector)
                    If Layer_gml IsNot Nothing Then

                        GIS.Add(Layer_gml)

                        Dim Art_EN As String
                        Art_EN = fileInfoX.Extension.ToLower()


                        If Art_EN = ".gml" Then
                            LayerType = TatukLayerTypes.LayerGML
                        End If

                        ' The project's own layer list gets an entry with no object type assigned.
                        ' The type is set to LayerGML only when the extension is .gml.
                        Dim newLayer As Layer = New Layer()
                        newLayer.LayerName = Layer_gml.Name
                        newLayer.LayerDateiname = Layer_gml.Path
                        newLayer.Objektart = Objektarten.Nicht_Zugewiesen
                        newLayer.TatukLayerType = LayerType

                        LayerV.LayerListe.Add(newLayer.LayerName, newLayer)


                        ' The legend and the visible extent are switched to the new layer before
                        ' it is cleaned up.
                        GIS_Legend.GIS_Layer = Layer_gml
                        GIS_Legend.Update()

                        GIS.VisibleExtent = Layer_gml.Extent
                        GIS.Update()

                        Dim Shp As TGIS_Shape
                        Dim i As Integer
                        ' Shapes whose GIS_AREA is 0 are deleted first.
                        For Each Shp In Layer_gml.Loop(Layer_gml.Extent, "GIS_AREA=0")
                            Shp = Shp.MakeEditable
                            Shp.Delete()
                        Next

                        ' The counter alternates between 0 and 1, so every second remaining shape
                        ' is deleted. Example: for positions 0, 1, 2 and 3, the shapes at 1 and 3
                        ' are deleted. The kept shapes have MEASUREDHEIGHT cut to 4 characters, so
                        ' "123.456" becomes "123." and "12.345" becomes "12.3".
                        i = 0
                        For Each Shp In Layer_gml.Loop(Layer_gml.Extent)
                            If i = 1 Then
                                Shp = Shp.MakeEditable
                                Shp.Delete()
                                i = -1
                            Else
                                Shp = Shp.MakeEditable
                                Dim Höhe As String
                                Höhe = CStr(Shp.GetField("MEASUREDHEIGHT"))
                                If Höhe.Length > 4 Then
                                    Höhe = Höhe.Substring(0, 4)
                                    Shp.SetField("MEASUREDHEIGHT", Höhe)
                                End If
                            End If
                            i += 1
                        Next
                    End If

                    ' Only the first building layer in the project's list receives the copies, and
                    ' only after the user answers yes.
                    Dim listofLayer As List(Of String) = LayerV.GetListofLayer(Objektarten.Gebäude, False)

                    If listofLayer.Count > 0 Then
                        If MsgBox("Sollen die Gebäude übertragen werden?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            Dim Shp_neu As TGIS_Shape
                            Dim Layer_Gebäude As TGIS_LayerSHP
                            Layer_Gebäude = CType(GIS.Get(listofLayer(0)), TGIS_LayerSHP)

                            ' Each GML shape is copied into the building layer, and its
                            ' MEASUREDHEIGHT is stored as a number in Z1_Rel.
                            For Each Shp As TGIS_Shape In Layer_gml.Loop(Layer_gml.Extent)
                                Shp_neu = Layer_Gebäude.AddShape(Shp.CreateCopy)
                                Shp_neu = Shp_neu.MakeEditable
                                Shp_neu.SetField("Z1_Rel", CDbl(Shp.GetField("MEASUREDHEIGHT")))
                            Next
                            ' The extent is recalculated so that zooming covers the added shapes.
                            Layer_Gebäude.RecalcExtent()
                            ZoomToLayer(Layer_Gebäude.Name)
                        End If
                    End If

                Catch ex As Exception
                    ' Any exception in creating, cleaning or copying shows this message. Changes
                    ' made before the error are not undone.
                    MessageBox.Show("File can't be open" & vbLf & ex.Message)
                End Try
            End If

        End If


    End Sub

    ''' <summary>
    ''' Copies the field structure of LUX_NRL into the layer named by ALayerName. Both layers must
    ''' be loaded.
    ''' </summary>
    Private Sub ImportLayerStructureToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ImportLayerStructureToolStripMenuItem.Click
        Dim Layer_NRL As New TGIS_LayerSHP
        Layer_NRL = CType(GIS.Get("LUX_NRL"), TGIS_LayerSHP)
        Dim layervector As TGIS_LayerVector = CType(GIS.Get(ALayerName), TGIS_LayerVector)
        layervector.ImportStructure(CType(Layer_NRL, TGIS_LayerVector))
    End Sub

    ''' <summary>
    ''' Reprojects the layer named by ALayerName. It first declares the existing coordinates as EPSG
    ''' 4326 without moving them, then replaces each shape's geometry with a copy converted to EPSG
    ''' 2169.
    ''' </summary>
    Private Sub OsmkoordtransToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles OsmkoordtransToolStripMenuItem.Click
        Dim Layervector As TGIS_LayerVector
        Layervector = CType(GIS.Get(ALayerName), TGIS_LayerVector)
        Dim CSFrom As TGIS_CSCoordinateSystem
        Dim CSTo As TGIS_CSCoordinateSystem

        CSFrom = TGIS_CSFactory.ByEPSG(4326)
        CSTo = TGIS_CSFactory.ByEPSG(2169)

        Layervector.CS = CSFrom

        Dim Shp As TGIS_Shape
        Dim GeomNew As TGIS_Shape
        Shp = Layervector.FindFirst(Layervector.Extent)
        While Shp IsNot Nothing

            Shp = Shp.MakeEditable
            ' The converted copy is taken before Reset, because Reset clears the shape's geometry.
            GeomNew = Shp.CreateCopyCS(CSTo)
            Shp.Reset()
            Shp.AppendGeometry(GeomNew)

            Shp = Layervector.FindNext
        End While

        ' The target system is set only after all shapes are converted, so the layer reports the
        ' system of the coordinates it now holds. The extent is then recomputed from them.
        Layervector.CS = CSTo
        Layervector.RecalcExtent()
    End Sub

    ''' <summary>
    ''' Marks road segments inside the Selection layer's extent whose first point or last point lies
    ''' in no Selection polygon. The two ends may lie in different polygons. Each marked segment is
    ''' selected and its Uid is added to cmbShpId after the "All" entry.
    ''' </summary>
    Private Sub RoadnebenstreckenfilternToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RoadnebenstreckenfilternToolStripMenuItem.Click

        Dim Layer_Streets As TGIS_LayerVector
        Dim Shp_Street As TGIS_Shape
        Dim Shp As TGIS_Shape

        Dim Found_first As Boolean
        Dim Found_end As Boolean

        Dim AlterId As Integer
        AlterId = 0

        Dim topology As New TGIS_Topology
        Dim shp_arrgeb As New List(Of Integer)
        Dim topology1 As New TGIS_Topology

        Layer_Streets = CType(GIS.Get("troncon_route_any"), TGIS_LayerVector)

        Dim buffer As Integer = 20

        Dim Layer_Selection As TGIS_LayerVector = CType(GIS.Get("Selection"), TGIS_LayerVector)
        Lbl_Sel_Shp_LayerName.Text = "troncon_route_any"
        cmbShpId.Items.Clear()
        cmbShpId.Items.Add("All")

        Shp_Street = Layer_Streets.FindFirst(Layer_Selection.Extent, "", Nothing, "")

        While Not (Shp_Street Is Nothing)

            ' Only Selection shapes whose extent overlaps the segment's extent are tested. Each
            ' one is cast to a polygon, and the cast throws if a shape is not a polygon.
            Shp = Layer_Selection.FindFirst(Shp_Street.Extent)
            ' Both flags start false for every segment, so one segment's result does not carry
            ' over to the next.
            Found_first = False
            Found_end = False
            While Not (Shp Is Nothing)

                If TGIS_Utils.GisIsPointInsidePolygon(Shp_Street.GetFirstPoint(), CType(Shp, TGIS_ShapePolygon)) = True Then Found_first = True
                If TGIS_Utils.GisIsPointInsidePolygon(Shp_Street.GetLastPoint(), CType(Shp, TGIS_ShapePolygon)) = True Then Found_end = True

                ' The search stops once both ends are found inside polygons.
                If Found_first = True And Found_end = True Then
                    Exit While
                End If

                Shp = Layer_Selection.FindNext
            End While

            If Found_first = False Or Found_end = False Then
                Shp_Street = Shp_Street.MakeEditable
                Shp_Street.IsSelected = True
                cmbShpId.Items.Add(Shp_Street.Uid)
            End If

            Shp_Street = Layer_Streets.FindNext
        End While

        ' Redraws the map so the new selection becomes visible.
        GIS.Update()

    End Sub


    ''' <summary>
    ''' Delegates to draw_endline.
    ''' </summary>
    Private Sub DrawendlineToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DrawendlineToolStripMenuItem.Click
        draw_endline()
    End Sub

End Class
