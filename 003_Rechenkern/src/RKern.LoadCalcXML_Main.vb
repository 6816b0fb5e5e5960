' Loads a calculation model from an XML export into the RKern state. Load_Calc_XML opens the file
' with XPath and reads the Setup and SetupBNM sections first. It then reads each object section in
' a fixed order, handing each node set to a matching Load_Calc_XML_* reader and calling the
' related Init routine right after it. The readers walk each selected element's children by name
' with a cloned navigator and add X/Y offsets to coordinates, so Setup has to be read before any
' object section. After loading, the bounds are widened, the strip arrays and ground grids are
' prepared, and time and version are stamped into Setup.
Imports System.IO
Imports System.Management
Imports System.Web.Services
Imports System.Xml.XPath
Imports Rechenkern.Berechnung.DataSet_Calculation

Partial Public Class RKern

    ''' <summary>
    ''' Returns False when the file does not exist, or when any exception is raised while loading;
    ''' the exception is then recorded in MessageList. Otherwise it returns True. Qsi_Export = True
    ''' builds terrain barrier segments over the whole terrain extent instead of the source/IP
    ''' window. _Modul may be Nothing, and module entries whose Modul_Path does not exist are
    ''' skipped without a message.
    ''' </summary>
    Public Function Load_Calc_XML(ByVal Path As String, Optional ByVal Qsi_Export As Boolean = False, Optional _Modul As List(Of Modul_Berechnung) = Nothing) As Boolean


        ' The culture is captured before the early return, so a missing file leaves the culture
        ' untouched. The Finally block restores this value on every other path.
        Dim curCulture As String = My.Application.Culture.Name
        If System.IO.File.Exists(Path) = False Then Return False

        ' The document is parsed once. Every section below is selected with xn.MoveToRoot followed
        ' by a relative path, so each Select starts from the root no matter where the navigator
        ' was left.
        Dim Dok As New XPath.XPathDocument(Path)
        Dim xIterator As XPath.XPathNodeIterator
        Dim xn As XPath.XPathNavigator = Dok.CreateNavigator

        ' Switches to the invariant culture for the whole load; curCulture is put back in the
        ' Finally block.
        My.Application.ChangeCulture("")
        Try

            RaiseEvent Message(Nothing, "Preparing calculation!")

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/Setup")

            ' The values used below (OffsetX/OffsetY, RegIndu, CalcArt, GelFlag) are read from
            ' Me.Setup after this call, so the Setup section must be loaded first.
            Call Load_Calc_XML_Setup(xIterator)

            ' The offsets are captured once and passed to every reader of the main file. Module
            ' files use their own _dx/_dy instead.
            Dim offX As Double = Me.Setup.OffsetX
            Dim offY As Double = Me.Setup.OffsetY

            BestimmePan_Ref()

            '********************************************************************************
            '
            '   Wechsel Industrie -> VBUI, TALaerm
            '
            '********************************************************************************
            Select Case Me.Setup.RegIndu
                ' VBUI and TALaerm_ISO9613 set Iso9613 to 1, and TALearm_VDI2714 sets it to 0. Any
                ' other RegIndu keeps whatever value was loaded.
                Case Industry.VBUI
                    Me.Setup.Iso9613 = 1
                Case Industry.TALaerm_ISO9613
                    Me.Setup.Iso9613 = 1
                Case Industry.TALearm_VDI2714
                    Me.Setup.Iso9613 = 0
            End Select
            '*********************************************************************
            'SETUP_GLK
            '*********************************************************************

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/SetupBNM")
            Call Load_Calc_XML_SetupBNM(xIterator)


            '********************************************************************************
            '
            '   Importieren der Source_IP_MIN_MAX
            '
            '********************************************************************************
            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/Source_IP_MIN_MAX")
            ' The bounds are stored already shifted by the offsets; for example, MinX 100 with
            ' offX 5000 is stored as 5100.
            Call Load_Calc_XML_Source_IP_MIN_MAX(xIterator, offX, offY)
            ' InStr with CompareMethod.Binary is case-sensitive, so only a CalcArt containing
            ' exactly "Raster" passes the min corner and then the max corner to SetMIN_MAX.
            If InStr(Me.Setup.CalcArt, "Raster", CompareMethod.Binary) > 0 Then
                Call SetMIN_MAX(Setup.Source_IP_MinX, Setup.Source_IP_MinY)
                Call SetMIN_MAX(Setup.Source_IP_MaxX, Setup.Source_IP_MaxY)
            End If

            ' The project folder and project name are joined with a backslash.
            Me.Setup.ResultNameOext = Me.Setup.ProjNurPfadName & "\" & Me.Setup.ProjectName

            '********************************************************************************
            '
            '   create Supergrid
            '
            '********************************************************************************
            If Me.Setup.GelFlag = 1 Then

                ' GelFlag = 1 from Setup only requests terrain. It is reset to 0 when building or
                ' opening the grid fails, so later checks of GelFlag = 1 mean the grid was created
                ' or opened successfully.
                SuperGrid_rk = New Super_Grid
                If Setup.Application_Name = "Noise3D" Or Setup.Application_Name = "Sketchup" Then
                    ' For these two application names, the grid is built from the same XML file
                    ' with the given offsets. Every other application opens Setup.Path_to_Terrain
                    ' instead.
                    If SuperGrid_rk.Create_SuperGrid5(Path, 10, 0.1, offX, offY) = True Then
                        Me.Setup.GelFlag = 1
                    Else
                        Me.Setup.GelFlag = 0
                    End If
                Else
                    ' Modell laden
                    If SuperGrid_rk.open(Setup.Path_to_Terrain, 1) = False Then
                        Me.Setup.GelFlag = 0
                        ' A failed terrain open only adds an info message; loading continues
                        ' without terrain.
                        MessageList.AddMessage(New RKern_Messages.Info("Error open Terrain-File!", "", ""))
                    Else
                        Me.Setup.GelFlag = 1
                    End If
                End If
            End If

            '*********************************************************************
            ' Gelaende Objekte einlesen in GelTriOjekte
            '*********************************************************************
            If Me.Setup.GelFlag = 1 And Me.Setup.CalcArt <> "3D" Then
                ' Terrain barrier segments are built only when terrain is active and CalcArt is
                ' not "3D".
                Dim relObjects() As HindernisK

                If Qsi_Export = False Then
                    ' If either Source_IP max value is negative, the source/IP window is not used
                    ' and the whole terrain extent is taken instead. Otherwise the segments are
                    ' limited to the source/IP rectangle.
                    If Me.Setup.Source_IP_MaxX < 0 Or Me.Setup.Source_IP_MaxY < 0 Then
                        relObjects = Me.SuperGrid_rk.Create_Barrier_Segments(Me.SuperGrid_rk.XMin, Me.SuperGrid_rk.YMin, Me.SuperGrid_rk.XMax, Me.SuperGrid_rk.YMax)
                    Else
                        relObjects = Me.SuperGrid_rk.Create_Barrier_Segments(Me.Setup.Source_IP_MinX, Me.Setup.Source_IP_MinY, Me.Setup.Source_IP_MaxX, Me.Setup.Source_IP_MaxY)
                    End If

                Else
                    relObjects = Me.SuperGrid_rk.Create_Barrier_Segments(Me.SuperGrid_rk.XMin, Me.SuperGrid_rk.YMin, Me.SuperGrid_rk.XMax, Me.SuperGrid_rk.YMax)
                End If


                ' AnzGelelemente holds the number of segments returned, while the element count
                ' list records GelTriZahl after all the SetGelTriObject calls.
                AnzGelelemente = relObjects.Length
                For Each hb As HindernisK In relObjects
                    SetGelTriObject(hb)
                Next
                MessageList.ElementCountList.Add("TerrainObjects", GelTriZahl)

                ' Releases the segment array once each segment has been handed to SetGelTriObject.
                relObjects = Nothing
            End If

            '*********************************************************************
            ' Objekte einlesen and Array übergeben
            '*********************************************************************
            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/Bridge_Objects")
            ' Each section is read completely and its Init routine is called before the next
            ' section starts. The order is: bridges, 3D reflectors, screens, receivers, sources,
            ' buildings, land use, ground, calculation areas, crossings, foliage, VGrid.
            Call Load_Calc_XML_Bridge_Objects(xIterator, offX, offY)
            Call InitBridgeObjects()

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/Reflector3D_Objects")
            Call Load_Calc_XML_Reflektor3D(xIterator, offX, offY)
            Call InitReflector3DObjects()

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/ScreenObjects")
            ' Nothing as the last argument marks objects that come from the main file rather than
            ' from a module.
            Call Load_Calc_XML_ScreenObjects(xIterator, offX, offY, Nothing)

            ' Each existing module file is parsed separately. Its screen objects are shifted by
            ' that module's _dx/_dy and tagged with the module item.
            If Not IsNothing(_Modul) Then
                For Each _Item As Modul_Berechnung In _Modul
                    If System.IO.File.Exists(_Item.Modul_Path) Then
                        Dim ModulDok As New XPath.XPathDocument(_Item.Modul_Path)
                        Dim xNav As XPath.XPathNavigator = ModulDok.CreateNavigator
                        Dim xIt As XPath.XPathNodeIterator
                        xNav.MoveToRoot()
                        xIt = xNav.Select("MAPANDGIS_Export/ScreenObjects")
                        Call Load_Calc_XML_ScreenObjects(xIt, _Item._dx, _Item._dy, _Item)
                    End If
                Next
            End If

            ' InitScreenObjects runs only after the module screen objects have been added, so
            ' those objects take part in the same initialization.
            Call InitScreenObjects()
            Call CreateCrownRect()  'Objekte Bäume

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/IP_Objects")
            Call Load_Calc_XML_IP_Objects(xIterator, offX, offY)
            ' Receivers are initialized before the source section is read.
            Call InitReceiverObjects()


            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/Source_Objects")
            Call Load_Calc_XML_Source_Objects(xIterator, offX, offY, Nothing)
            ' Module source objects are added before InitIndustrieObjects, InitRailObjects and
            ' InitRoadObjects, so those three routines see main and module sources together.
            If Not IsNothing(_Modul) Then
                For Each _Item As Modul_Berechnung In _Modul
                    If System.IO.File.Exists(_Item.Modul_Path) Then
                        Dim ModulDok As New XPath.XPathDocument(_Item.Modul_Path)
                        Dim xNav As XPath.XPathNavigator = ModulDok.CreateNavigator
                        Dim xIt As XPath.XPathNodeIterator
                        xNav.MoveToRoot()
                        xIt = xNav.Select("MAPANDGIS_Export/Source_Objects")
                        Call Load_Calc_XML_Source_Objects(xIt, _Item._dx, _Item._dy, _Item)
                    End If
                Next
            End If
            Call InitIndustrieObjects()
            Call InitRailObjects()
            Call InitRoadObjects()

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/BuildingObjects")
            Call Load_Calc_XML_IP_BuildingObjects(xIterator, offX, offY, Nothing)
            ' Module buildings are handled the same way as screens and sources and are included
            ' before InitBuildingObjects.
            If Not IsNothing(_Modul) Then
                For Each _Item As Modul_Berechnung In _Modul
                    If System.IO.File.Exists(_Item.Modul_Path) Then
                        Dim ModulDok As New XPath.XPathDocument(_Item.Modul_Path)
                        Dim xNav As XPath.XPathNavigator = ModulDok.CreateNavigator
                        Dim xIt As XPath.XPathNodeIterator
                        xNav.MoveToRoot()
                        xIt = xNav.Select("MAPANDGIS_Export/BuildingObjects")
                        Call Load_Calc_XML_IP_BuildingObjects(xIt, _Item._dx, _Item._dy, _Item)
                    End If
                Next
            End If
            Call InitBuildingObjects()    'Gebäude

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/LandUseObjects")
            Call Load_Calc_XML_LandUse(xIterator, offX, offY)
            Call InitLandUseObjects()    'Landnutzung

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/Ground_Objects")
            Call Load_Calc_XML_Ground_Objects(xIterator, offX, offY)
            Call InitGroundObjects()

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/CalcArea_Objects")
            Call Load_Calc_XML_CalcArea_Objects(xIterator, offX, offY)
            Call InitCalcObjects()

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/Crossing_Objects")
            Call Load_Calc_XML_Crossing_Objects(xIterator, offX, offY)
            Call InitCrossingObjects()

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/Foliage_Objects")
            Call Load_Calc_XML_Foliage_Objects(xIterator, offX, offY)
            Call InitFoliage()

            xn.MoveToRoot()
            xIterator = xn.Select("MAPANDGIS_Export/VGrid_Objects")
            Call Load_Calc_XML_VGrid_Objects(xIterator, offX, offY)
            Call InitVGrid()

            '*********************************************************************
            '
            ' Pys. Vektoren ( roads rail, industrie)
            ' hier  in Kanten umscheiben
            '
            '*********************************************************************


            InitHindernisK()



            ' When terrain is active and the model bounds are still at Double.MaxValue, the
            ' terrain extent from SuperGrid_rk becomes the model extent.
            If Me.Setup.GelFlag = 1 And Me.Setup.ModelMinX = Double.MaxValue And Me.Setup.ModelMinX = Double.MaxValue Then
                ' Model MIN-MAX does not exist
                Me.Setup.ModelMinX = Me.SuperGrid_rk.XMin
                Me.Setup.ModelMinY = Me.SuperGrid_rk.YMin
                Me.Setup.ModelMaxX = Me.SuperGrid_rk.XMax
                Me.Setup.ModelMaxY = Me.SuperGrid_rk.YMax
            End If
            ' Each side is widened by ReflRadius + 50, and the minimum values are clamped at 0.
            ' For example, ModelMinX 30 with ReflRadius 200 gives -220, which is clamped to 0;
            ' ModelMaxX 1000 becomes 1250.
            Me.Setup.ModelMinX = Me.Setup.ModelMinX - Me.Setup.ReflRadius - 50
            If Me.Setup.ModelMinX < 0 Then Me.Setup.ModelMinX = 0
            Me.Setup.ModelMaxX = Me.Setup.ModelMaxX + Me.Setup.ReflRadius + 50
            Me.Setup.ModelMinY = Me.Setup.ModelMinY - Me.Setup.ReflRadius - 50
            If Me.Setup.ModelMinY < 0 Then Me.Setup.ModelMinY = 0
            Me.Setup.ModelMaxY = Me.Setup.ModelMaxY + Me.Setup.ReflRadius + 50

            '*********************************************************************
            'Gauss-Kruger
            '*********************************************************************

            Setup.Calc_GausD()

            ' StreifenBreite divides XGAusD into StreifenZahl equal strips; for example, an XGAusD
            ' of 400 gives a StreifenBreite of 20.
            StreifenZahl = 20            ' Streifen zum Abspeichern

            'SegmentObjekt Sort in Streifen sowie Object and Time
            StreifenBreite = Me.Setup.XGAusD / StreifenZahl

            ' CInt rounds to the nearest integer (ties to even), so an XGAusD of 400.4 gives a
            ' first dimension with index range 0 to 402.
            ReDim StreifenFeld(CInt(Me.Setup.XGAusD) + 2, CInt(Me.Setup.YGAusD) + 2)

            ' ReDim takes an upper bound, so each of these three arrays gets StreifenZahl + 1
            ' entries, indexed 0 to 20.
            ReDim KlassenGrenze(StreifenZahl)    ' Indexgrenze je Streifen
            ReDim KantenEckIndex(StreifenZahl)   'Kanten-Index je Streifen
            ReDim KantenEck(StreifenZahl)        'Kanten Speicher je Streifen

            ' Edges are sorted into strips only when edges exist, so a model without any skips
            ' KantenInStreifen.
            If KantenAbschZahl > 0 Then
                Call KantenInStreifen()
            End If

            '*******************************************************************
            'Gruendflaechen-Objekte Bearbeiten '
            '*******************************************************************

            If ModelAktFlag = 0 Then VoxelFeld()
            ' VoxelFeld runs only while ModelAktFlag is 0. Setting the flag to 1 makes later loads
            ' skip it.
            ModelAktFlag = 1

            Dim Timer As HighSpeedTimeGauge
            Timer = New HighSpeedTimeGauge

            ' GValidFlag is reset on every load and becomes True only when one of the two blocks
            ' below builds a ground grid.
            GValidFlag = False
            ' The bounds start at the opposite extremes, so the first coordinate replaces them.
            ' Both blocks below share these variables.
            Dim mnx As Double = Double.MaxValue
            Dim mnY As Double = Double.MaxValue
            Dim maX As Double = Double.MinValue
            Dim maY As Double = Double.MinValue

            ' QuelleAufGebaude runs whenever industry objects exist. The ground grid inside this
            ' block is built only when GL10Flag is 0 and ground objects exist.
            If InduAnzahl > 0 Then

                If Setup.GL10Flag = 0 And GroundAnzahl > 0 Then
                    GValidFlag = True
                    ' The bounds are taken over every x1 value, then every y1 value, of all ground
                    ' objects. For example, x1 {10, 40} and {25, 90} give mnx 10 and maX 90.
                    For Each aG As GroundO In GroundObject
                        For Each aItm As Double In aG.x1
                            mnx = Math.Min(mnx, aItm)
                            maX = Math.Max(maX, aItm)
                        Next
                    Next
                    For Each aG As GroundO In GroundObject
                        For Each aItm As Double In aG.y1
                            mnY = Math.Min(mnY, aItm)
                            maY = Math.Max(maY, aItm)
                        Next
                    Next

                    ' MachGArray must run before FillPolygon_G so the grid exists when the
                    ' polygons are written into it.
                    Call MachGArray(mnx, mnY, maX, maY)

                    For Each aG As GroundO In GroundObject
                        Dim DataLi As New List(Of PointZ)
                        For ii As Integer = 0 To aG.x1.Length - 1
                            ' x1 and y1 are paired by index into points with z = 0, and the number
                            ' of points follows x1.Length.
                            DataLi.Add(New PointZ(aG.x1(ii), aG.y1(ii), 0))
                        Next
                        Call FillPolygon_G(aG.G, DataLi)
                    Next
                End If

                Call QuelleAufGebaude()
            End If

            ' Ground objects also produce the ground grid under the NMPBInterim road rule,
            ' independent of industry objects. If both blocks run, the bounds here keep extending
            ' the values already gathered above.
            If Setup.RegRoad = Road.NMPBInterim AndAlso GroundAnzahl > 0 Then
                GValidFlag = True
                For Each aG As GroundO In GroundObject
                    For Each aItm As Double In aG.x1
                        mnx = Math.Min(mnx, aItm)
                        maX = Math.Max(maX, aItm)
                    Next
                Next
                For Each aG As GroundO In GroundObject
                    For Each aItm As Double In aG.y1
                        mnY = Math.Min(mnY, aItm)
                        maY = Math.Max(maY, aItm)
                    Next
                Next
                For Each aG As GroundO In GroundObject
                    Dim DataLi As New List(Of PointZ)
                    For ii As Integer = 0 To aG.x1.Length - 1
                        DataLi.Add(New PointZ(aG.x1(ii), aG.y1(ii), 0))
                    Next
                Next

                Call MachGArray(mnx, mnY, maX, maY)

                For Each aG As GroundO In GroundObject
                    Dim DataLi As New List(Of PointZ)
                    For ii As Integer = 0 To aG.x1.Length - 1
                        DataLi.Add(New PointZ(aG.x1(ii), aG.y1(ii), 0))
                    Next
                    Call FillPolygon_G(aG.G, DataLi)
                Next
            End If

            ' StreifenFeld is released once the strip sorting and ground processing no longer need
            ' it.
            StreifenFeld = Nothing

            '**********************************************************************
            ' Berechnungszeitpunkt Einstellen und Version wegschreiben
            '**********************************************************************
            Me.Setup.Calculation_Time = Now.ToString
            ' The version comes from the running assembly, so results carry the build that
            ' produced them.
            Me.Setup.Version = My.Application.Info.Version.ToString

            ' MessageList receives the Setup object itself, holding the time and version just
            ' written.
            MessageList.SetupVariables = Me.Setup
            If MessageList.MessageCount > 0 Then


            End If
            ' AndAlso keeps SuperGrid_rk from being read when terrain is off; in that case it may
            ' never have been created.
            If Me.Setup.GelFlag = 1 AndAlso Me.SuperGrid_rk.Outside_of_Terrain_falag Then _
                 MessageList.AddMessage(New RKern_Messages.Info("Some Objects are located outside the defined terrain area", "", ""))

            ' The culture is restored here on success and again by Finally, which also covers the
            ' exception path.
            My.Application.ChangeCulture(curCulture)


        Catch ex As Exception

            ' The exception is stored as a message instead of being rethrown, so callers only see
            ' False. Finally still restores the culture.
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
            Return False

        Finally
            My.Application.ChangeCulture(curCulture)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' For every selected element, each child is matched by name and unknown names are ignored. Val
    ''' parses leading numeric text with a dot as decimal separator, so "1.5" gives 1.5 and "abc"
    ''' gives 0. CBool accepts True/False or numeric text and raises on other text; Load_Calc_XML
    ''' catches that error.
    ''' </summary>
    Friend Sub Load_Calc_XML_SetupBNM(ByVal _xiter As XPath.XPathNodeIterator)

        While _xiter.MoveNext()
            ' A clone is used so that moving into the children does not move the iterator's own
            ' current node.
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()
            Do
                Select Case xIterator2.Name
                    Case "Distance" : SetupBNM.AbstVonFassade = Val(xIterator2.Value)
                    Case "Addition" : SetupBNM.Addition = Val(xIterator2.Value)
                    Case "Color_Bar_Width" : SetupBNM.BalkenB = Val(xIterator2.Value)
                    Case "Delta_l" : SetupBNM.DeltaIP = Val(xIterator2.Value)
                    Case "One_Point_per_Facade" : SetupBNM.EinIP = CBool(xIterator2.Value)
                    Case "FirstFloor_Z" : SetupBNM.HEGStock = Val(xIterator2.Value)
                    Case "UpperFloor_Z" : SetupBNM.DeltaHStock = Val(xIterator2.Value)
                    Case "MinL" : SetupBNM.MindLFassade = Val(xIterator2.Value)
                    Case "Round_Up" : SetupBNM.RundenAb = Val(xIterator2.Value)
                    Case "Use_Round_Value" : SetupBNM.Runden = CBool(xIterator2.Value)
                    Case "Floors" : SetupBNM.StockJa = CBool(xIterator2.Value)
                    Case "Path" : SetupBNM.Path = xIterator2.Value

                End Select

            Loop While xIterator2.MoveToNext()

        End While


    End Sub

    ''' <summary>
    ''' Each bound is shifted by the offset passed in. A child that is missing leaves the earlier
    ''' value in Setup unchanged.
    ''' </summary>
    Friend Sub Load_Calc_XML_Source_IP_MIN_MAX(ByVal _xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double)

        While _xiter.MoveNext()
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()
            Do
                Select Case xIterator2.Name
                    Case "MinX"
                        Me.Setup.Source_IP_MinX = Val(xIterator2.Value) + offX
                    Case "MinY"
                        Me.Setup.Source_IP_MinY = Val(xIterator2.Value) + offY
                    Case "MaxX"
                        Me.Setup.Source_IP_MaxX = Val(xIterator2.Value) + offX
                    Case "MaxY"
                        Me.Setup.Source_IP_MaxY = Val(xIterator2.Value) + offY
                End Select

            Loop While xIterator2.MoveToNext()

        End While

    End Sub


    ''' <summary>
    ''' Each Reflector3D child becomes a new object that is filled from its fields and handed to
    ''' SetReflector3DObject. Other children of the section are skipped. koord lives outside the
    ''' loop and changes only when a "k" field appears, so a reflector without "k" is built from the
    ''' previous reflector's coordinate text.
    ''' </summary>
    Friend Sub Load_Calc_XML_Reflektor3D(ByVal _xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double)

        Dim koord As String = ""

        While _xiter.MoveNext()
            Dim Reflector3D As Reflector3DO
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()

            Do
                If xIterator2.Name = "Reflector3D" Then

                    Reflector3D = New Reflector3DO

                    xIterator2.MoveToFirstChild()

                    Do
                        Select Case xIterator2.Name
                            Case "ID" : Reflector3D.ID = xIterator2.Value
                            Case "NAME" : Reflector3D.Name = xIterator2.Value
                            Case "AS_BUILDING"
                                ' Only the exact text "1" yields True; "true" or "yes" give False.
                                If xIterator2.Value = "1" Then
                                    Reflector3D.AS_BUILDUNG = True
                                Else
                                    Reflector3D.AS_BUILDUNG = False
                                End If

                            Case "Z_IS_ABS"
                                If xIterator2.Value = "1" Then
                                    Reflector3D.Is_Abs = True
                                Else
                                    Reflector3D.Is_Abs = False
                                End If

                            Case "Layer" : Reflector3D.LayerName = xIterator2.Value
                            Case "RL_TOP" : Reflector3D.RL_TOP = Val(xIterator2.Value)
                            Case "RL_DOWN" : Reflector3D.RL_DOWN = Val(xIterator2.Value)
                            Case "k"
                                koord = ""
                                koord = xIterator2.Value
                            Case "UID" : Reflector3D.UID = xIterator2.Value
                            ' CInt rounds the parsed value to the nearest integer, ties to even,
                            ' so "3.7" becomes 4 and "2.5" becomes 2.
                            Case "STATUS" : Reflector3D.Status = CInt(Val(xIterator2.Value))
                            Case "VALUES_3D" : Reflector3D.Values_3D = xIterator2.Value


                        End Select

                    Loop While xIterator2.MoveToNext()

                    ' Returning to the Reflector3D element lets the outer loop's MoveToNext reach
                    ' the next sibling reflector instead of ending after the last field.
                    xIterator2.MoveToParent()
                    ' The coordinates are converted after all fields have been read, so the
                    ' position of "k" inside the element does not matter. The offsets are applied
                    ' here as well.
                    Call Koord_to_Array(koord, Reflector3D.x1, Reflector3D.y1, Reflector3D.z, offX, offY)

                    Call SetReflector3DObject(Reflector3D)


                End If


            Loop While xIterator2.MoveToNext()

        End While


    End Sub


    ''' <summary>
    ''' This uses the same walk as the reflector reader. Z1_Abs and Z1_Rel start at 0 for each
    ''' bridge and are given to SetBridgeObject rather than stored while reading.
    ''' </summary>
    Friend Sub Load_Calc_XML_Bridge_Objects(ByVal _xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double)

        Dim koord As String = ""

        While _xiter.MoveNext()
            Dim Bridge As BridgeO
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()

            Do
                If xIterator2.Name = "Bridge" Then

                    Dim Z1_Abs = 0.0
                    Dim Z1_Rel = 0.0

                    Bridge = New BridgeO

                    xIterator2.MoveToFirstChild()

                    Do
                        Select Case xIterator2.Name
                            Case "NAME" : Bridge.Komment = xIterator2.Value
                            Case "Layer" : Bridge.LayerName = xIterator2.Value
                            Case "RL_L" : Bridge.RL_L = Val(xIterator2.Value)
                            Case "USE_POINT_Z"
                                If xIterator2.Value = "1" Then
                                    Bridge.USE_POINT_Z = True
                                Else
                                    Bridge.USE_POINT_Z = False
                                End If
                            Case "Z1_Abs" : Z1_Abs = Val(xIterator2.Value)
                            Case "Z1_Rel" : Z1_Rel = Val(xIterator2.Value)
                            Case "k"
                                koord = ""
                                koord = xIterator2.Value
                            Case "UID" : Bridge.UID = xIterator2.Value
                            Case "STATUS" : Bridge.Status = CInt(Val(xIterator2.Value))
                            Case "VALUES_3D" : Bridge.Values_3D = xIterator2.Value

                        End Select

                    Loop While xIterator2.MoveToNext()

                    xIterator2.MoveToParent()

                    ' USE_POINT_Z decides whether the per-point heights are read into zAbs.
                    ' Because the choice is made after the field loop, it does not matter whether
                    ' USE_POINT_Z comes before or after "k".
                    If Bridge.USE_POINT_Z = True Then
                        Call Koord_to_Array(koord, Bridge.x1, Bridge.y1, Bridge.zAbs, offX, offY)
                    Else
                        Call Koord_to_Array(koord, Bridge.x1, Bridge.y1, offX, offY)
                    End If

                    ' Each bridge is registered with its two heights. InitBridgeObjects is called
                    ' only after the whole section has been read.
                    Call SetBridgeObject(Bridge, Z1_Abs, Z1_Rel)


                End If

            Loop While xIterator2.MoveToNext()

        End While

    End Sub

End Class
