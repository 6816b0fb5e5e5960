Imports System.Xml.XPath

Partial Public Class RKern

    ''' <summary>
    ''' Liest den Abschnitt MAPANDGIS_Export/Setup, den Write_Calc_XML der Oberfläche schreibt, in
    ''' Setup und die Felder der Meteorologie (C0 je 10°-Sektor) und der Interpolation der
    ''' Reflexionen. Elemente ohne Gegenstück im Kern werden übergangen.
    ''' </summary>
    Friend Sub Load_Calc_XML_Setup(ByVal _xiter As XPath.XPathNodeIterator)

        ' TimeDef is replaced by a new empty list before anything is read, so only "Time_Def"
        ' entries found during this call end up in it, and they are appended in document order.
        Me.Setup.TimeDef = New List(Of Integer)

        ' Each node the iterator yields is taken as a Setup element whose child elements are
        ' walked in document order. If a scalar name appears twice, the later value overwrites the
        ' earlier one.
        While _xiter.MoveNext()
            ' The clone is what moves into the children, so the iterator's own current node stays
            ' where it is for the next MoveNext.
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()
            Do
                Select Case xIterator2.Name
                    Case "Language" : Setup.Language = xIterator2.Value
                    ' Val reads the leading number of the text with a period as decimal separator,
                    ' whatever the current culture. Text that does not start with a number gives 0
                    ' instead of an error, so a malformed number silently becomes 0 in every
                    ' Val-based case below.
                    Case "BasicH" : Setup.GOK = Val(xIterator2.Value)
                    Case "CalcArt" : Setup.CalcArt = xIterator2.Value
                    Case "DBTolerance" : Setup.DBTolerance = Val(xIterator2.Value)
                    Case "DefaultG" : Setup.DefaultG = Val(xIterator2.Value)
                    Case "Humidity" : Setup.Feuchte = Val(xIterator2.Value)
                    Case "LminP" : Setup.LminP_L = Val(xIterator2.Value)
                    ' CBool on a string accepts "True"/"False" in any letter case, or a numeric
                    ' string (nonzero means True). Any other text throws InvalidCastException,
                    ' which ends this method with the remaining elements unread.
                    Case "NoiseReduction" : Setup.SoundReduction = CBool(xIterator2.Value)
                    Case "ProjPath" : Setup.ProjNurPfadName = xIterator2.Value
                    Case "ResultsTableName" : Setup.ResultsTableName = xIterator2.Value
                    Case "SumResultsTableName" : Setup.SumResultsTableName = xIterator2.Value
                    Case "ProjectName" : Setup.ProjectName = xIterator2.Value
                    Case "Variant_Name" : Setup.VariantName = xIterator2.Value
                    Case "Radius" : Setup.MaxQIPAbst = Val(xIterator2.Value)
                    Case "ReflRadius" : Setup.ReflRadius = Val(xIterator2.Value)
                    ' CInt rounds half to even, e.g. "2.5" gives 2 and "3.5" gives 4.
                    Case "RefZahl" : Setup.RefZahl = CInt(Val(xIterator2.Value))
                    Case "Refl_IP_ignore_own_facede" : Setup.Refl_IP_ignore_own_facede = CBool(xIterator2.Value)
                    Case "RefZahl_S03_12" : Setup.RefZahl_S03_12 = CInt(Val(xIterator2.Value))
                    Case "Lateral_Diffraction_Radius" : Setup.Lateral_Diffraction_Radius = Val(xIterator2.Value)
                    ' Die Regelwerke stehen als ganze Zahlen der Aufzählungen in der Datei.
                    Case "Regulation_Industry" : Setup.RegIndu = CType(CInt(Val(xIterator2.Value)), Industry)
                    ' CType to an enumeration does not check that the number is a defined member,
                    ' so an unknown number is stored unchanged, as for Regulation_Industry.
                    Case "Regulation_Railroad" : Setup.RegRail = CType(CInt(Val(xIterator2.Value)), RailRoad)
                    Case "Regulation_Road" : Setup.RegRoad = CType(CInt(Val(xIterator2.Value)), Road)
                    Case "Temperature" : Setup.Temperatur = Val(xIterator2.Value)
                    ' The interpolation bounds go into the kernel fields IntvonW and IntbisW, not
                    ' into Setup.
                    Case "Interp_From" : IntvonW = Val(xIterator2.Value)
                    Case "Interp_To" : IntbisW = Val(xIterator2.Value)
                    ' Schalter stehen als True/False in der Datei, der Kern zählt 1 und 0.
                    Case "GL10Flag" : Setup.GL10Flag = If(CBool(xIterator2.Value), 1, 0)
                    Case "Agr_Aatm_Cmet_0" : Setup.Agr_Aatm_Cmet_0 = CBool(xIterator2.Value)
                    Case "ChangeCulture" : Setup._changeculture = CBool(xIterator2.Value)
                    Case "OffsetX" : Setup.OffsetX = Val(xIterator2.Value)
                    Case "OffsetY" : Setup.OffsetY = Val(xIterator2.Value)
                    ' UseTerrain is stored as 1 or 0 in GelFlag, the same conversion as GL10Flag.
                    Case "UseTerrain" : Setup.GelFlag = If(CBool(xIterator2.Value), 1, 0)
                    Case "TerrainPath" : Setup.Path_to_Terrain = xIterator2.Value
                    ' 36 C0-Werte je Zeitraum, durch Komma getrennt, Sektor 0 bei 0°.
                    Case "C0_D" : C0_Lesen(xIterator2.Value, WittC0Day)
                    ' C0_Lesen writes into the existing arrays, so WittC0Day, WittC0Evening and
                    ' WittC0Night must already exist. Sectors missing from the list keep whatever
                    ' they held before.
                    Case "C0_E" : C0_Lesen(xIterator2.Value, WittC0Evening)
                    Case "C0_N" : C0_Lesen(xIterator2.Value, WittC0Night)
                    Case "GridH" : Setup.ZGrid = Val(xIterator2.Value)
                    Case "GridWidth" : Setup.WGrid = Val(xIterator2.Value)
                    ' The noise map extents are stored as written; OffsetX/OffsetY are only stored
                    ' here and are not applied to these values.
                    Case "XMaxRaster" : Setup.XMaxNoiseMap = Val(xIterator2.Value)
                    Case "XMinRaster" : Setup.XMinNoiseMap = Val(xIterator2.Value)
                    Case "YMaxRaster" : Setup.YMaxNoiseMap = Val(xIterator2.Value)
                    Case "YMinRaster" : Setup.YMinNoiseMap = Val(xIterator2.Value)
                    Case "VGrid_Raster_Width" : Setup.VGrid_Raster_Width = Val(xIterator2.Value)
                    Case "VGrid_Path" : Setup.VGrid_Path = xIterator2.Value
                    Case "Time_Def"
                        ' Time_Def is a semicolon list; blank parts are skipped. E.g. "6;22;" adds
                        ' 6 and 22, while a non-numeric part adds 0 through Val.
                        For Each Teil As String In xIterator2.Value.Split(";"c)
                            If Teil.Trim <> "" Then Setup.TimeDef.Add(CInt(Val(Teil)))
                        Next
                    Case "ReferenceTime_D" : Setup.ReferenceTime_D = Val(xIterator2.Value)
                    Case "ReferenceTime_E" : Setup.ReferenceTime_E = Val(xIterator2.Value)
                    Case "ReferenceTime_N" : Setup.ReferenceTime_N = Val(xIterator2.Value)
                    Case "TimePenalty_D" : Setup.TimePenalty_D = Val(xIterator2.Value)
                    Case "TimePenalty_E" : Setup.TimePenalty_E = Val(xIterator2.Value)
                    Case "TimePenalty_N" : Setup.TimePenalty_N = Val(xIterator2.Value)
                    Case "Time_TALaerm_D" : Setup.Time_TALaerm_D = Val(xIterator2.Value)
                    Case "Time_TALaerm_RZ" : Setup.Time_TALaerm_RZ = Val(xIterator2.Value)
                    Case "Time_TALaerm_N" : Setup.Time_TALaerm_N = Val(xIterator2.Value)
                    Case "UseCustomReferenceTimes" : Setup.UseCustomReferenceTimes = CBool(xIterator2.Value)
                    Case "Center_Point"
                        ' Center_Point is "x;y" with a semicolon. With fewer than two parts
                        ' CenterPoint is left unchanged; z is always set to 0 and no offset is
                        ' added.
                        Dim xy() As String = xIterator2.Value.Split(";"c)
                        If xy.Length > 1 Then Setup.CenterPoint = New PointZ(Val(xy(0)), Val(xy(1)), 0)
                End Select
            Loop While xIterator2.MoveToNext()
        End While

    End Sub

    ''' <summary>
    ''' Überträgt eine durch Komma getrennte Liste von C0-Werten in das Sektorfeld; fehlende
    ''' Sektoren behalten ihren Wert.
    ''' </summary>
    Private Shared Sub C0_Lesen(ByVal Liste As String, ByVal C0Feld() As Double)
        ' E.g. "1.5,2,3" into a 36-sector array sets sectors 0 to 2 to 1.5, 2 and 3 and leaves 3
        ' to 35 untouched. Entries beyond the array length are ignored, and each entry goes
        ' through Val, so a blank entry becomes 0.
        Dim Werte() As String = Liste.Split(","c)
        For i As Integer = 0 To Math.Min(Werte.Length, C0Feld.Length) - 1
            C0Feld(i) = Val(Werte(i))
        Next
    End Sub

    ''' <summary>
    ''' Liest jedes Kindelement "Building" als Gebäude. Mit Modul werden die Punkte um dessen
    ''' Mittelpunkt gedreht, wie bei den Schallschirmen.
    ''' </summary>
    Friend Sub Load_Calc_XML_IP_BuildingObjects(ByVal _xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double, Optional ByVal _modul As Modul_Berechnung = Nothing)
        ' koord is declared once for the whole call and is only assigned when a "k" element is
        ' present.
        Dim koord As String = ""

        While _xiter.MoveNext()
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()
            Do
                ' Child elements with any other name are skipped without a message.
                If xIterator2.Name = "Building" Then
                    Dim Geb As New BuildingO
                    ' The heights are kept in locals and handed to SetBuildingObject rather than
                    ' stored on the building; a missing element leaves 0.
                    Dim Z1_Abs As Double = 0.0
                    Dim Z1_Rel As Double = 0.0

                    ' The navigator steps down into the building's fields; MoveToParent after the
                    ' inner loop brings it back to the Building element so the outer MoveToNext
                    ' continues with the next sibling.
                    xIterator2.MoveToFirstChild()
                    Do
                        Select Case xIterator2.Name
                            Case "NAME" : Geb.Komment = xIterator2.Value
                            Case "Layer" : Geb.LayerName = xIterator2.Value
                            Case "RL" : Geb.RL_L = Val(xIterator2.Value)
                            Case "DELTA_Z" : Geb.DELTA_Z = Val(xIterator2.Value)
                            ' Die Oberfläche schreibt GLK nur bei "j" oder "1".
                            Case "GLK" : Geb.GLK = (xIterator2.Value = "j" Or xIterator2.Value = "1")
                            Case "Street_No" : Geb.StreetNo = xIterator2.Value
                            Case "min_lO" : Geb.min_l = Val(xIterator2.Value)
                            Case "hEG" : Geb.hEG = Val(xIterator2.Value)
                            Case "hOG" : Geb.hOG = Val(xIterator2.Value)
                            ' Only the exact text "1" switches point heights on; "True" or "j"
                            ' count as False here, unlike GLK.
                            Case "USE_POINT_Z" : Geb.USE_POINT_Z = (xIterator2.Value = "1")
                            Case "Z1_Abs" : Z1_Abs = Val(xIterator2.Value)
                            Case "Z1_Rel" : Z1_Rel = Val(xIterator2.Value)
                            Case "k" : koord = xIterator2.Value
                            Case "EZ" : Geb.EZ = Val(xIterator2.Value)
                            Case "UID" : Geb.UID = xIterator2.Value
                            Case "STATUS" : Geb.Status = CInt(Val(xIterator2.Value))
                            Case "VALUES_3D" : Geb.Values_3D = xIterator2.Value
                        End Select
                    Loop While xIterator2.MoveToNext()
                    xIterator2.MoveToParent()

                    If Geb.USE_POINT_Z Then
                        ' With point heights, the third number of each point goes into zAbs, and a
                        ' point written with only two numbers gets 0. Without them only x1/y1 are
                        ' filled and zAbs is not touched.
                        Call Koord_to_Array(koord, Geb.x1, Geb.y1, Geb.zAbs, offX, offY)
                    Else
                        Call Koord_to_Array(koord, Geb.x1, Geb.y1, offX, offY)
                    End If

                    ' Rotation happens only when a module is given and its angle is nonzero. The
                    ' points already contain offX/offY at this stage, so the module centre is
                    ' applied in those shifted coordinates. Each point is turned about the centre
                    ' by Modul_Angle.
                    If Not IsNothing(_modul) AndAlso _modul.Modul_Angle <> 0 Then
                        For i As Integer = 0 To Geb.x1.Length - 1
                            Dim tmppt As Geometrie.Coord = Geometrie.rotatepoint360(New Geometrie.Coord(Geb.x1(i), Geb.y1(i)), New Geometrie.Coord(_modul.Modul_Center_X, _modul.Modul_Center_Y), _modul.Modul_Angle)
                            Geb.x1(i) = tmppt.X
                            Geb.y1(i) = tmppt.Y
                        Next
                    End If

                    ' The building reaches SetBuildingObject only after its coordinates are final,
                    ' offset and rotation included.
                    Call SetBuildingObject(Geb, Z1_Abs, Z1_Rel)
                End If
            Loop While xIterator2.MoveToNext()
        End While

    End Sub

    ''' <summary>
    ''' Each "LandUse" child becomes a LandUseO, its "k" list is turned into x1/y1 shifted by
    ''' offX/offY, and it is passed to SetLandUseObject; other children are skipped.
    ''' </summary>
    Friend Sub Load_Calc_XML_LandUse(ByVal _xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double)
        Dim koord As String = ""

        While _xiter.MoveNext()
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()
            Do
                If xIterator2.Name = "LandUse" Then
                    Dim L As New LandUseO

                    xIterator2.MoveToFirstChild()
                    Do
                        Select Case xIterator2.Name
                            Case "NAME" : L.Komment = xIterator2.Value
                            Case "Layer" : L.LayerName = xIterator2.Value
                            Case "USE" : L.Use = xIterator2.Value
                            Case "IRW_D" : L.IRW_D = Val(xIterator2.Value)
                            Case "IRW_N" : L.IRW_N = Val(xIterator2.Value)
                            Case "k" : koord = xIterator2.Value
                            Case "UID" : L.UID = xIterator2.Value
                            Case "STATUS" : L.Status = CInt(Val(xIterator2.Value))
                            Case "VALUES_3D" : L.Values_3D = xIterator2.Value
                        End Select
                    Loop While xIterator2.MoveToNext()
                    xIterator2.MoveToParent()

                    ' Any third coordinate in "k" is dropped here, since this overload discards z.
                    Call Koord_to_Array(koord, L.x1, L.y1, offX, offY)
                    Call SetLandUseObject(L)
                End If
            Loop While xIterator2.MoveToNext()
        End While

    End Sub

    ''' <summary>
    ''' Works like the land-use reader for "Ground" elements, reading the ground value G and passing
    ''' each object to SetGroundObject.
    ''' </summary>
    Friend Sub Load_Calc_XML_Ground_Objects(ByVal _xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double)
        Dim koord As String = ""

        While _xiter.MoveNext()
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()
            Do
                If xIterator2.Name = "Ground" Then
                    Dim g As New GroundO

                    xIterator2.MoveToFirstChild()
                    Do
                        Select Case xIterator2.Name
                            Case "NAME" : g.Komment = xIterator2.Value
                            Case "Layer" : g.LayerName = xIterator2.Value
                            Case "G" : g.G = Val(xIterator2.Value)
                            Case "k" : koord = xIterator2.Value
                            Case "UID" : g.UID = xIterator2.Value
                            Case "STATUS" : g.Status = CInt(Val(xIterator2.Value))
                            Case "VALUES_3D" : g.Values_3D = xIterator2.Value
                        End Select
                    Loop While xIterator2.MoveToNext()
                    xIterator2.MoveToParent()

                    Call Koord_to_Array(koord, g.x1, g.y1, offX, offY)
                    Call SetGroundObject(g)
                End If
            Loop While xIterator2.MoveToNext()
        End While

    End Sub

    ''' <summary>
    ''' Reads "CalcArea" elements, which carry only name, layer, outline, UID, status and 3D values,
    ''' and passes each to SetCalcObject.
    ''' </summary>
    Friend Sub Load_Calc_XML_CalcArea_Objects(ByVal _xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double)
        Dim koord As String = ""

        While _xiter.MoveNext()
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()
            Do
                If xIterator2.Name = "CalcArea" Then
                    Dim C As New CalcAreaO

                    xIterator2.MoveToFirstChild()
                    Do
                        Select Case xIterator2.Name
                            Case "NAME" : C.Komment = xIterator2.Value
                            Case "Layer" : C.LayerName = xIterator2.Value
                            Case "k" : koord = xIterator2.Value
                            Case "UID" : C.UID = xIterator2.Value
                            Case "STATUS" : C.Status = CInt(Val(xIterator2.Value))
                            Case "VALUES_3D" : C.Values_3D = xIterator2.Value
                        End Select
                    Loop While xIterator2.MoveToNext()
                    xIterator2.MoveToParent()

                    Call Koord_to_Array(koord, C.x1, C.y1, offX, offY)
                    Call SetCalcObject(C)
                End If
            Loop While xIterator2.MoveToNext()
        End While

    End Sub

    ''' <summary>
    ''' Ampeln (Kreuzungen) sind Punkte: "k" hält einen Punkt "x y".
    ''' </summary>
    Friend Sub Load_Calc_XML_Crossing_Objects(ByVal _xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double)
        Dim koord As String = ""

        While _xiter.MoveNext()
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()
            Do
                If xIterator2.Name = "Crossing" Then
                    Dim a As New CrossingO

                    xIterator2.MoveToFirstChild()
                    Do
                        Select Case xIterator2.Name
                            Case "NAME" : a.Komment = xIterator2.Value
                            Case "Layer" : a.LayerName = xIterator2.Value
                            ' The operating time is rounded to a whole number by CInt, half to
                            ' even.
                            Case "OP_TIME" : a.OP_TIME = CInt(Val(xIterator2.Value))
                            Case "k" : koord = xIterator2.Value
                            Case "UID" : a.UID = xIterator2.Value
                            Case "STATUS" : a.Status = CInt(Val(xIterator2.Value))
                            Case "VALUES_3D" : a.Values_3D = xIterator2.Value
                        End Select
                    Loop While xIterator2.MoveToNext()
                    xIterator2.MoveToParent()

                    ' "k" goes through the list overload, so x1/y1 become arrays; a single point
                    ' "x y" gives one element each.
                    Call Koord_to_Array(koord, a.x1, a.y1, offX, offY)
                    Call SetCrossingObject(a)
                End If
            Loop While xIterator2.MoveToNext()
        End While

    End Sub

    ''' <summary>
    ''' Bewuchsflächen stehen als "FoliageArea" in der Datei. Ohne Punkthöhen gilt Z1_Rel als
    ''' Wuchshöhe über Gelände.
    ''' </summary>
    Friend Sub Load_Calc_XML_Foliage_Objects(ByVal _xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double)
        Dim koord As String = ""

        While _xiter.MoveNext()
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()
            Do
                If xIterator2.Name = "FoliageArea" Then
                    Dim f As New FoliageO
                    Dim Z1_Rel As Double = 0.0

                    xIterator2.MoveToFirstChild()
                    Do
                        Select Case xIterator2.Name
                            Case "NAME" : f.Komment = xIterator2.Value
                            Case "Layer" : f.LayerName = xIterator2.Value
                            Case "ATT_PARAM" : f.ATT_PARAM = Val(xIterator2.Value)
                            ' As for buildings, only the exact text "1" turns point heights on.
                            Case "USE_POINT_Z" : f.USE_POINT_Z = (xIterator2.Value = "1")
                            Case "Z1_Rel" : Z1_Rel = Val(xIterator2.Value)
                            Case "k" : koord = xIterator2.Value
                            Case "UID" : f.UID = xIterator2.Value
                            Case "STATUS" : f.Status = CInt(Val(xIterator2.Value))
                            Case "VALUES_3D" : f.Values_3D = xIterator2.Value
                        End Select
                    Loop While xIterator2.MoveToNext()
                    xIterator2.MoveToParent()

                    If f.USE_POINT_Z Then
                        Call Koord_to_Array(koord, f.x1, f.y1, f.zAbs, offX, offY)
                    Else
                        Call Koord_to_Array(koord, f.x1, f.y1, offX, offY)
                    End If
                    ' Z1_Rel is handed over separately; with point heights the zAbs values come
                    ' from the third numbers in "k".
                    Call SetFoliageObject(f, Z1_Rel)
                End If
            Loop While xIterator2.MoveToNext()
        End While

    End Sub

    ''' <summary>
    ''' Reads "VGrid" elements; unlike the other readers, NAME goes to the NAME field and an integer
    ''' ID is read. Z1_Rel is passed to SetVGridObject.
    ''' </summary>
    Friend Sub Load_Calc_XML_VGrid_Objects(ByVal _xiter As XPath.XPathNodeIterator, ByVal offX As Double, ByVal offY As Double)
        Dim koord As String = ""

        While _xiter.MoveNext()
            Dim xIterator2 As XPath.XPathNavigator = _xiter.Current.Clone

            xIterator2.MoveToFirstChild()
            Do
                If xIterator2.Name = "VGrid" Then
                    Dim v As New VGridO
                    Dim Z1_Rel As Double = 0.0

                    xIterator2.MoveToFirstChild()
                    Do
                        Select Case xIterator2.Name
                            Case "NAME" : v.NAME = xIterator2.Value
                            Case "Layer" : v.LayerName = xIterator2.Value
                            Case "ID" : v.ID = CInt(Val(xIterator2.Value))
                            Case "Z1_Rel" : Z1_Rel = Val(xIterator2.Value)
                            Case "k" : koord = xIterator2.Value
                            Case "UID" : v.UID = xIterator2.Value
                            Case "STATUS" : v.Status = CInt(Val(xIterator2.Value))
                            Case "VALUES_3D" : v.Values_3D = xIterator2.Value
                        End Select
                    Loop While xIterator2.MoveToNext()
                    xIterator2.MoveToParent()

                    Call Koord_to_Array(koord, v.x1, v.y1, offX, offY)
                    Call SetVGridObject(v, Z1_Rel)
                End If
            Loop While xIterator2.MoveToNext()
        End While

    End Sub

    ''' <summary>
    ''' Nimmt eine 3D-Reflektorfläche (Viereck mit Punkthöhen) auf. Ohne Z_IS_ABS sind die Höhen
    ''' relativ zum Gelände am jeweiligen Punkt. Die Fläche wird in die Dreiecke p0-p1-p2 und
    ''' p0-p2-p3 zerlegt, an denen ReflexionAn3DRef spiegelt.
    ''' </summary>
    Sub SetReflector3DObject(ByVal R As Reflector3DO)
        ' Status -1 drops the element without any message.
        If R.Status = -1 Then Exit Sub

        ' The point count comes from x1. At least three points and a z array of exactly that
        ' length are required, otherwise the element is reported as ignored and nothing is stored.
        R.StpZahl = R.x1.Length
        If R.StpZahl < 3 Or IsNothing(R.z) OrElse R.z.Length <> R.StpZahl Then
            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (not a polygon element)", R.LayerName, R.UID))
            Exit Sub
        End If

        ' A result below 1 from SetMIN_MAX rejects the element, and that result code is reported
        ' through AddMessage.
        Dim Ergebnis As Integer = SetMIN_MAX(R.x1, R.y1)
        If Ergebnis < 1 Then
            AddMessage(Ergebnis, R.LayerName, R.UID)
            Exit Sub
        End If
        ' Each layer name is registered only once, because adding an existing key to the
        ' dictionary would fail.
        If Not MessageList.LayerNameList.ContainsKey(R.LayerName) Then
            MessageList.LayerNameList.Add(R.LayerName, "Reflector3D; " & R.LayerName)
        End If

        ' zAbs and zRel are reallocated with one entry per point, discarding earlier contents.
        ReDim R.zAbs(R.StpZahl - 1)
        ReDim R.zRel(R.StpZahl - 1)
        ' Starting from the opposite extremes lets the first point set both the maximum and the
        ' minimum.
        R.zMaxHoheAbs = Double.MinValue
        R.zMinHoheAbs = Double.MaxValue
        For i As Integer = 0 To R.StpZahl - 1
            Dim Gel As Double
            GelandeHohe(R.Is_Abs, R.x1(i), R.y1(i), -1, Gel)
            ' E.g. Is_Abs False, z=3 and ground 100 give zAbs 103 and zRel 3. Is_Abs True with
            ' z=103 gives zAbs 103 and zRel 3.
            If R.Is_Abs Then
                R.zAbs(i) = R.z(i)
                R.zRel(i) = R.z(i) - Gel
            Else
                R.zAbs(i) = R.z(i) + Gel
                R.zRel(i) = R.z(i)
            End If
            R.zMaxHoheAbs = Math.Max(R.zMaxHoheAbs, R.zAbs(i))
            R.zMinHoheAbs = Math.Min(R.zMinHoheAbs, R.zAbs(i))
        Next

        ' Ein Dreieck hat nur drei Punkte: dann sind beide Dreiecke dieselbe Fläche.
        Dim Letzter As Integer = Math.Min(3, R.StpZahl - 1)
        ' Letzter is 3 for four or more points and 2 for three, so the triangles are (0,1,2) and
        ' (0,2,3). Points after the fourth are not used in either triangle.
        R.Dreieck1 = New Super_Grid_Triangle(New PointZ(R.x1(0), R.y1(0), R.zAbs(0)), New PointZ(R.x1(1), R.y1(1), R.zAbs(1)), New PointZ(R.x1(2), R.y1(2), R.zAbs(2)))
        R.Dreieck2 = New Super_Grid_Triangle(New PointZ(R.x1(0), R.y1(0), R.zAbs(0)), New PointZ(R.x1(2), R.y1(2), R.zAbs(2)), New PointZ(R.x1(Letzter), R.y1(Letzter), R.zAbs(Letzter)))

        ' Only reflectors that pass every check above are added to HelpReflector3DList.
        HelpReflector3DList.Add(R)
    End Sub

    ''' <summary>
    ''' Zerlegt die Koordinatenliste der Berechnungsdatei "x y,x y,..." (auch "x y z") in Felder
    ''' und verschiebt um offX/offY. Zahlen mit Punkt als Dezimalzeichen.
    ''' </summary>
    Public Shared Sub Koord_to_Array(ByVal Koord As String, ByRef x1() As Double, ByRef y1() As Double, ByVal offX As Double, ByVal offY As Double)
        ' The z values produced by the full overload are discarded here.
        Dim z() As Double = Nothing
        Koord_to_Array(Koord, x1, y1, z, offX, offY)
    End Sub

    ''' <summary>
    ''' E.g. "10 20,30 40 5" with offX=100 and offY=0 gives x1 {110,130}, y1 {20,40} and z {0,5}. z
    ''' is never shifted, and all three arrays always have the same length.
    ''' </summary>
    Public Shared Sub Koord_to_Array(ByVal Koord As String, ByRef x1() As Double, ByRef y1() As Double, ByRef z() As Double, ByVal offX As Double, ByVal offY As Double)
        Dim lx As New List(Of Double)
        Dim ly As New List(Of Double)
        Dim lz As New List(Of Double)

        For Each Punkt As String In Koord.Split(","c)
            ' Runs of spaces are tolerated thanks to RemoveEmptyEntries. A part with fewer than
            ' two numbers, such as a trailing comma, adds no point.
            Dim Teile() As String = Punkt.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            If Teile.Length > 1 Then
                lx.Add(Val(Teile(0)) + offX)
                ly.Add(Val(Teile(1)) + offY)
                If Teile.Length > 2 Then lz.Add(Val(Teile(2))) Else lz.Add(0.0)
            End If
        Next

        ' The ByRef arrays are replaced by new ones; an empty or blank Koord yields three empty
        ' arrays.
        x1 = lx.ToArray
        y1 = ly.ToArray
        z = lz.ToArray
    End Sub

    ''' <summary>
    ''' Ein einzelner Punkt "x y" oder "x y z"; ohne dritten Wert bleibt z wie übergeben.
    ''' </summary>
    Public Shared Sub Koord_to_Array(ByVal Koord As String, ByRef x1 As Double, ByRef y1 As Double, ByVal offX As Double, ByVal offY As Double, Optional ByRef z As Double = 0)
        ' With fewer than two numbers x1 and y1 keep their passed-in values. A third number sets z
        ' without offset.
        Dim Teile() As String = Koord.Trim.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        If Teile.Length > 1 Then
            x1 = Val(Teile(0)) + offX
            y1 = Val(Teile(1)) + offY
            If Teile.Length > 2 Then z = Val(Teile(2))
        End If
    End Sub

    ''' <summary>
    ''' Wandelt einen Eintrag einer Spektrenliste; was sich nicht wandeln lässt, wird 0.
    ''' </summary>
    Public Shared Function StringArrayToDblArray(ByVal s As String) As Double
        ' CDbl parses with the current culture's separators, unlike Val, and any exception it
        ' throws is turned into 0.
        Dim w As Double = Nothing
        Try
            w = CDbl(s)
        Catch ex As Exception
            w = 0
        End Try
        Return w
    End Function

End Class
