''' <summary>
''' Holds the project settings as public objects that other code reads and replaces directly:
''' general calculation values, the result raster, tiles, meteorology, hour classes, named views,
''' terrain, building noise map and miscellaneous values. New fills these objects from an INI file
''' in the current user's application-data folder and then applies fixed values. LoadAsXML and
''' SaveAsXML move the same objects to and from a project XML file, so element names must change in
''' both methods together. Both XML methods switch the application culture to invariant while they
''' run, so numbers use "." in the file. SetKacheln divides the raster into tiles and needs Raster
''' and General.Radius set first, which is why LoadAsXML reads those sections before the tile
''' sections.
''' </summary>
Public Class SetupClass

    'Variable für Start - Setup
    Public General As New GeneralClass
    Public Raster As New RasterClass
    Public Kacheln As New KachelClass
    Public Meteorologie As New MeteorologieClass
    Public RefTime As New RefTimeClass
    ''' <summary>
    ''' View extents keyed by view name. AddView keeps names unique. LoadAsXML clears and refills
    ''' this dictionary, while SaveAsXML writes only the values and relies on each Name to rebuild
    ''' the key.
    ''' </summary>
    Public ViewList As New Dictionary(Of String, ViewClass)
    Public Terrain As New TerrainSetup
    ''' <summary>
    ''' GebLK and Misc are the only setup objects LoadAsXML does not replace, so their values
    ''' survive loading a file that lacks their sections.
    ''' </summary>
    Public GebLK As New GebäudeLK
    Public Misc As New Misc_Setup

    ''' <summary>
    ''' Builds the defaults in three steps: INI values when the file exists, then fixed values, then
    ''' building-noise-map and raster values read from the INI without checking whether the file
    ''' exists. An unreadable Boolean text in the INI makes CBool throw, and the exception leaves
    ''' the constructor.
    ''' </summary>
    Public Sub New()

        'Bezugszeitdefinition initialisieren--Stunden = 0..23
        Dim h As Integer
        ' Seeds 24 Empty entries so that TimeDef(0) to TimeDef(23) exist before the indexed
        ' assignments below; without them those assignments would have no element to replace.
        For h = 0 To 23
            RefTime.TimeDef.Add(Times.Empty)
        Next

        '*************************** Setup aus INI - Datei auslesen*********************

        Dim IniDat As New INIDatei(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\MAPANDGIS.ini")

        ' Only the values inside this block depend on the file existing; after the block the INI
        ' object is still read for GebLK and Raster.
        If System.IO.File.Exists(IniDat.Pfad) Then


            ' Val reads the leading number and ignores culture, so "2000" gives 2000, "0,5" gives
            ' 0, and an empty or non-numeric entry gives 0 rather than an error. Most keys here
            ' come from the section spelled Genaral, the same spelling the XML methods use as
            ' element name.
            General.Radius = Val(IniDat.WertLesen("Genaral", "Radius", "2000", 1024))
            General.Temperature = Val(IniDat.WertLesen("Genaral", "Temperature", "10", 1024))
            General.Humidity = Val(IniDat.WertLesen("Genaral", "Humidity", "70", 1024))
            ' CInt rounds half to even after Val, so "2.5" becomes 2 and "3.5" becomes 4.
            General.RefZahl = CInt(Val(IniDat.WertLesen("Genaral", "RefZahl", "1", 1024)))
            ' This key is read from the section General, not Genaral like its neighbours, so in
            ' the INI file it must sit under General.
            General.RefZahl_Schall03_12 = CInt(Val(IniDat.WertLesen("General", "RefZahl_S03_12", "3", 1024)))
            General.ReflRadius = Val(IniDat.WertLesen("Genaral", "ReflRadius", "30", 1024))
            General.Lateral_Diffraction_Radius = Val(IniDat.WertLesen("Genaral", "Lateral_Diffraction_Radius", "1000", 1024))
            General.DBTolerance = Val(IniDat.WertLesen("Genaral", "DBTolerance", "0", 1024))
            General.DefaultG = Val(IniDat.WertLesen("Genaral", "DefaultG", "0", 1024))
            General.LminP = Val(IniDat.WertLesen("Genaral", "LminP", "0", 1024))
            General.Intepolation_From = Val(IniDat.WertLesen("Genaral", "Intepolation_From", "0.5", 1024))
            General.Intepolation_To = Val(IniDat.WertLesen("Genaral", "Intepolation_To", "3", 1024))
            ' CBool accepts "True" or "False" in any letter case, and numeric text ("0" is False,
            ' other numbers True); any other text throws InvalidCastException.
            General.GL10Flag = CBool(IniDat.WertLesen("Genaral", "GL10Flag", "False", 1024))
            General.Agr_Aatm_Cmet_0 = CBool(IniDat.WertLesen("Genaral", "Agr_Aatm_Cmet_0", "False", 1024))
            General.Refl_IP_ignore_own_facede = CBool(IniDat.WertLesen("Genaral", "Refl_IP_ignore_own_facede", "False", 1024))

            ' These three hour counts come from the section Beurteilungszeit, while the penalties
            ' and hour classes below come from Reference_Time.
            RefTime.Time_TALaerm_RZ = Val(IniDat.WertLesen("Beurteilungszeit", "Time_TALaerm_RZ", "3", 1024))
            RefTime.Time_TALaerm_D = Val(IniDat.WertLesen("Beurteilungszeit", "Time_TALaerm_D", "13", 1024))
            RefTime.Time_TALaerm_N = Val(IniDat.WertLesen("Beurteilungszeit", "Time_TALaerm_N", "8", 1024))

            RefTime.TimePenalty_D = Val(IniDat.WertLesen("Reference_Time", "TimePenalty_D", "0", 1024))
            RefTime.TimePenalty_E = Val(IniDat.WertLesen("Reference_Time", "TimePenalty_E", "6", 1024))
            RefTime.TimePenalty_N = Val(IniDat.WertLesen("Reference_Time", "TimePenalty_N", "10", 1024))

            ' Each hour 0 to 23 gets its class from its own key. The defaults give N for hours
            ' 0–5, D for 6–17, E for 18–21 and N for 22–23. A letter other than D, E or N yields
            ' Times.Empty through GetRefTimeFromIni.
            RefTime.TimeDef(0) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_0", "N", 1024))
            RefTime.TimeDef(1) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_1", "N", 1024))
            RefTime.TimeDef(2) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_2", "N", 1024))
            RefTime.TimeDef(3) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_3", "N", 1024))
            RefTime.TimeDef(4) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_4", "N", 1024))
            RefTime.TimeDef(5) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_5", "N", 1024))
            RefTime.TimeDef(6) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_6", "D", 1024))
            RefTime.TimeDef(7) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_7", "D", 1024))
            RefTime.TimeDef(8) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_8", "D", 1024))
            RefTime.TimeDef(9) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_9", "D", 1024))
            RefTime.TimeDef(10) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_10", "D", 1024))
            RefTime.TimeDef(11) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_11", "D", 1024))
            RefTime.TimeDef(12) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_12", "D", 1024))
            RefTime.TimeDef(13) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_13", "D", 1024))
            RefTime.TimeDef(14) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_14", "D", 1024))
            RefTime.TimeDef(15) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_15", "D", 1024))
            RefTime.TimeDef(16) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_16", "D", 1024))
            RefTime.TimeDef(17) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_17", "D", 1024))
            RefTime.TimeDef(18) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_18", "E", 1024))
            RefTime.TimeDef(19) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_19", "E", 1024))
            RefTime.TimeDef(20) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_20", "E", 1024))
            RefTime.TimeDef(21) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_21", "E", 1024))
            RefTime.TimeDef(22) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_22", "N", 1024))
            RefTime.TimeDef(23) = GetRefTimeFromIni(IniDat.WertLesen("Reference_Time", "Ref_Time_23", "N", 1024))

            ' The INI keys here are English (C0_Constant, C0_Direct, C0_Statistic), while the XML
            ' elements written by SaveAsXML are C0_Konstant, C0_Direkt and C0_Windstatistik.
            Meteorologie.C0_Konstant = CBool(IniDat.WertLesen("Meteorologie", "C0_Constant", "True", 1024))
            ' Only the day factor is narrowed to Single, matching the CSng used for the same
            ' property in LoadAsXML.
            Meteorologie.C0_KonstantFactor_D = CSng(Val(IniDat.WertLesen("Meteorologie", "C0_Constant_Factor_D", "2", 1024)))
            Meteorologie.C0_KonstantFactor_E = Val(IniDat.WertLesen("Meteorologie", "C0_Constant_Factor_E", "1", 1024))
            Meteorologie.C0_KonstantFactor_N = Val(IniDat.WertLesen("Meteorologie", "C0_Constant_Factor_N", "0", 1024))
            Meteorologie.C0_direkt = CBool(IniDat.WertLesen("Meteorologie", "C0_Direct", "True", 1024))
            Meteorologie.C0_Windstatistik = CBool(IniDat.WertLesen("Meteorologie", "C0_Statistic", "True", 1024))

        End If

        'nicht übergebene Variable
        General.Regulation_Industry = Industry.ISO9613
        ' These fixed values are set on every construction, whatever the INI holds. LoadAsXML
        ' replaces General and Meteorologie with fresh objects, so these assignments do not
        ' survive a load. After a load only the XML elements Regulation_Industry, Regulation_Road,
        ' Regulation_Railroad, Noise_Reduction and UseDayFactors set these values again.
        ' ResultsTableName and SumResultsTableName have no XML element at all.
        General.Regulation_Road = Road.RLS90
        General.Regulation_Railroad = RailRoad.SCHALL03_12
        General.NoiseReduction = False
        General.ResultsTableName = "_Res.xml"
        General.SumResultsTableName = "_Results.xml"
        General.changeculture_calcXML = False
        Meteorologie.UseDayFactors = True

        'GebäudeLK
        GebLK.RundenAb = 0.1
        GebLK.Runden = True
        GebLK.BalkenBreite = 2.0
        GebLK.Abstand = 0.5
        GebLK.hEG = 2.8
        GebLK.hOG = 2.8
        GebLK.MinL = 2.0
        GebLK.Stockwerke = True
        ' Each fixed GebLK value above is overwritten further down by an INI read whose default
        ' equals it. These reads run whether or not the INI file exists.
        GebLK.Abstand = Val(IniDat.WertLesen("Building_Noise_Map", "Abstand", "0.5", 1024))
        GebLK.Delta_l = Val(IniDat.WertLesen("Building_Noise_Map", "Delta_l", "0", 1024))
        GebLK.Ein_IP_pro_Fassade = CBool(IniDat.WertLesen("Building_Noise_Map", "Ein_IP_pro_Fassade", "False", 1024))
        GebLK.hEG = Val(IniDat.WertLesen("Building_Noise_Map", "hEG", "2.8", 1024))
        GebLK.hOG = Val(IniDat.WertLesen("Building_Noise_Map", "hOG", "2.8", 1024))
        GebLK.MinL = Val(IniDat.WertLesen("Building_Noise_Map", "MinL", "2", 1024))
        GebLK.Stockwerke = CBool(IniDat.WertLesen("Building_Noise_Map", "Stockwerke", "True", 1024))



        ' Val ignores the culture like the calls around it, so the INI value uses "." as decimal
        ' separator.
        GebLK.RundenAb = CSng(Val(IniDat.WertLesen("Building_Noise_Map", "RundenAb", "0.1", 1024)))
        GebLK.Runden = CBool(IniDat.WertLesen("Building_Noise_Map", "Runden_Aktiv", "True", 1024))
        ' Addition has no fixed value above; its default "0.0" gives 0.
        GebLK.Addition = Val(IniDat.WertLesen("Building_Noise_Map", "Addition", "0.0", 1024))
        GebLK.BalkenBreite = CSng(Val(IniDat.WertLesen("Building_Noise_Map", "Breite_Farbbalken", "2.0", 1024)))

        ' GridH and GridWidth come from the INI with defaults 4 and 10. VGrid_Raster_Width is
        ' always set to 10 here and changes only through LoadAsXML.
        Raster.GridH = Val(IniDat.WertLesen("Raster", "GridH", "4", 1024))
        Raster.GridWidth = Val(IniDat.WertLesen("Raster", "GridWidth", "10", 1024))
        Raster.VGrid_Raster_Width = 10.0

        ' UID starts as an empty string; LoadAsXML replaces Terrain and sets UID only when the
        ' file has a UID element.
        Terrain.UID = ""

    End Sub


    ''' <summary>
    ''' Maps the one-letter hour class from the INI to Times. The match is exact and case-sensitive:
    ''' "D", "E" and "N" give DAY, EVENING and NIGHT, while "d", " D" or "" fall through to
    ''' Times.Empty.
    ''' </summary>
    Public Function GetRefTimeFromIni(ByVal Art As String) As Times
        Dim iArt As String = Art

        Select Case iArt

            Case "D"
                Return Times.DAY

            Case "E"
                Return Times.EVENING

            Case "N"
                Return Times.NIGHT

        End Select

        Return Times.Empty
    End Function

    ''' <summary>
    ''' Einlesen Setup als XML-Datei
    ''' </summary>
    ''' <param name="Path">Ein String der den Pfad und Datenamen angibt der gelesen werden soll.</param>
    ''' <remarks></remarks>
    Public Sub LoadAsXML(ByVal Path As String)
        Dim szDaten As String

        ' "" selects the invariant culture, so CDbl, CBool and CStr use "." as the decimal point.
        ' This matches what SaveAsXML writes under the same switch. The previous culture is
        ' restored when the method ends, also after an exception.
        Dim sCult As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")
        Try

        szDaten = ""

        szDaten = Path

        'Werte erstmal zurücksetzen, da es alte Dateien gibst, die Werte aufweisen, welche
        'in aktuellen Dateien nicht mehr vorkommen
        General = New GeneralClass
        Raster = New RasterClass
        Kacheln = New KachelClass
        ' The new RefTimeClass replaces the object whose 24 hour entries New created; only a
        ' RefTimeSetup element further down refills TimeDef.
        RefTime = New RefTimeClass
        Meteorologie = New MeteorologieClass
        Terrain = New TerrainSetup
        ' Clearing, rather than replacing, keeps the same dictionary instance, so any reference
        ' another object holds to ViewList sees the loaded views.
        ViewList.Clear()

        'Falls Wert noch nicht verfügbar ist
        General.Lateral_Diffraction_Radius = 1000.0


        ' DTDs are skipped and no resolver is set, so external entities or schemas named in the
        ' file are not fetched while loading.
        Dim xSett As New System.Xml.XmlReaderSettings
        xSett.DtdProcessing = System.Xml.DtdProcessing.Ignore
        xSett.XmlResolver = Nothing
        Dim xReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(Path, xSett)
        Dim xDoc As System.Xml.XPath.XPathDocument = Nothing
        Try
            ' XPathDocument reads the whole file into memory, so the reader can be closed right
            ' away; the Finally closes it even when parsing throws.
            xDoc = New System.Xml.XPath.XPathDocument(xReader)
        Finally
            xReader.Close()
        End Try
        Dim Iterator As System.Xml.XPath.XPathNodeIterator
        ' Each section below restarts from the root and selects Setup/<section>. A missing section
        ' gives no iterations and leaves the values of the fresh objects.
        Dim xNav As System.Xml.XPath.XPathNavigator = xDoc.CreateNavigator()
        xNav.MoveToRoot()
        Dim xNavClone As System.Xml.XPath.XPathNavigator
        Dim i As Integer
        Dim xNav2 As System.Xml.XPath.XPathNavigator
        Dim xNav3 As System.Xml.XPath.XPathNavigator
        Dim xNav4 As System.Xml.XPath.XPathNavigator
        Dim Heuf_D() As String, k As Integer
        Dim Heuf_E() As String, l As Integer
        Dim Heuf_N() As String, m As Integer
        Dim C0_D() As String, n As Integer
        Dim C0_E() As String, o As Integer
        Dim C0_N() As String, p As Integer
        Dim C0_D_d() As String, q As Integer
        Dim C0_E_d() As String, r As Integer
        Dim C0_N_d() As String, s As Integer
        Dim xNav7 As System.Xml.XPath.XPathNavigator
        Dim RefZeit() As String, t As Integer
        Dim xNav8 As System.Xml.XPath.XPathNavigator
        Dim xNav9 As System.Xml.XPath.XPathNavigator
        Dim aktView As ViewClass
        Dim uselng() As String
        Dim f As String
        Dim achse() As String
        ' Receives the exception from a failed Terrain extent parse; it is only stored, so that
        ' failure does not stop the load.
        Dim Letztes As System.Exception


        'General
        Iterator = xNav.Select("Setup/Genaral")
        While Iterator.MoveNext
            ' Cloning keeps Iterator.Current in place, so walking the clone through the children
            ' does not disturb the iteration. Value is each child's text content. Children with
            ' unknown names match no case and are skipped, so files with extra or missing elements
            ' still load.
            xNavClone = Iterator.Current.Clone()
            xNavClone.MoveToFirstChild()

            Do
                Select Case xNavClone.Name

                    Case "ProjectName"
                        General.ProjectName = xNavClone.Value

                    Case "ProjectPath"
                        General.ProjectPath = xNavClone.Value

                    Case "ProjDate"
                        General.ProjDate = xNavClone.Value

                    Case "Comments"
                        General.Comments = xNavClone.Value

                    Case "Radius"
                        General.Radius = CDbl(xNavClone.Value)

                    Case "CalcArt"
                        General.CalcArt = xNavClone.Value

                    Case "Xmax"
                        ' Xmax is parsed with an explicit invariant culture while its neighbours
                        ' use CDbl; under the invariant culture set above, both read "." as the
                        ' decimal point.
                        General.Xmax = Convert.ToDouble(xNavClone.Value, System.Globalization.CultureInfo.InvariantCulture)

                    Case "Xmin"
                        General.Xmin = CDbl(xNavClone.Value)

                    Case "Ymax"
                        General.Ymax = CDbl(xNavClone.Value)

                    Case "Ymin"
                        General.Ymin = CDbl(xNavClone.Value)

                    Case "BasicH"
                        General.BasicH = CDbl(xNavClone.Value)

                    Case "ExtrudeTerrain"
                        ' The element is named ExtrudeTerrain, but the property keeps the spelling
                        ' ExtrudeTarrain.
                        General.ExtrudeTarrain = CBool(xNavClone.Value)

                    Case "Temperature"
                        ' Unlike CDbl, Val never throws on malformed text; it returns 0 instead.
                        General.Temperature = Val(xNavClone.Value)

                    Case "Humidity"
                        General.Humidity = Val(xNavClone.Value)

                    Case "Regulation_Industry"
                        ' The regulation elements hold the integer value of each enum, as
                        ' SaveAsXML writes them with CInt.
                        General.Regulation_Industry = CInt(xNavClone.Value)

                    Case "Regulation_Road"
                        General.Regulation_Road = CInt(xNavClone.Value)

                    Case "Regulation_Railroad"
                        General.Regulation_Railroad = CInt(xNavClone.Value)

                    Case "RefZahl"
                        General.RefZahl = CInt(xNavClone.Value)

                    Case "RefZahl_S03_12"
                        General.RefZahl_Schall03_12 = CInt(xNavClone.Value)

                    Case "ReflRadius"
                        General.ReflRadius = CDbl(xNavClone.Value)

                    Case "Lateral_Diffraction_Radius"
                        General.Lateral_Diffraction_Radius = CDbl(xNavClone.Value)

                    ' ApplicationVersion receives the version text stored in the file, not that of
                    ' the running program.
                    Case "Version"
                        General.ApplicationVersion = xNavClone.Value

                    Case "DBTolerance"
                        General.DBTolerance = CDbl(xNavClone.Value)

                    Case "DefaultG"
                        General.DefaultG = CDbl(xNavClone.Value)

                    Case "LminP"
                        General.LminP = CDbl(xNavClone.Value)

                    Case "Noise_Reduction"
                        General.NoiseReduction = CBool(xNavClone.Value)

                    ' The element names say Interpolation, while the properties are spelled
                    ' Intepolation.
                    Case "Interpolation_From"
                        General.Intepolation_From = Val(xNavClone.Value)

                    Case "Interpolation_To"
                        General.Intepolation_To = Val(xNavClone.Value)

                    Case "GL10Flag"
                        General.GL10Flag = CBool(xNavClone.Value)

                    Case "Agr_Aatm_Cmet_0"
                        General.Agr_Aatm_Cmet_0 = CBool(xNavClone.Value)

                    Case "OffsetX"
                        General.OffsetX = Val(xNavClone.Value)

                    Case "OffsetY"
                        General.OffsetY = Val(xNavClone.Value)

                    Case "Refl_IP_ignore_own_facede"
                        General.Refl_IP_ignore_own_facede = CBool(xNavClone.Value)

                End Select
            Loop While xNavClone.MoveToNext()


        End While

        'Raster
        xNav.MoveToRoot()
        ' Raster must be read before the tile sections, because SetKacheln below builds the tiles
        ' from Raster's extent.
        Iterator = xNav.Select("Setup/Raster")
        While Iterator.MoveNext
            xNav2 = Iterator.Current.Clone()
            xNav2.MoveToFirstChild()

            Do
                Select Case xNav2.Name

                    Case "GridH"
                        Raster.GridH = CDbl(xNav2.Value)

                    Case "GridWidth"
                        Raster.GridWidth = CDbl(xNav2.Value)

                    Case "XMax"
                        Raster.XMax = CDbl(xNav2.Value)

                    Case "XMin"
                        Raster.XMin = CDbl(xNav2.Value)

                    Case "YMax"
                        Raster.YMax = CDbl(xNav2.Value)

                    Case "YMin"
                        Raster.YMin = CDbl(xNav2.Value)

                    Case "VGrid_Raster_Width"
                        Raster.VGrid_Raster_Width = CDbl(xNav2.Value)

                    Case "VGrid_ColorPalette"
                        Raster.VGrid_Farbpalette = xNav2.Value

                End Select
            Loop While xNav2.MoveToNext()
        End While

        'Kacheln allgemein
        xNav.MoveToRoot()
        ' Only AnzH, AnzV and UseTiles are read. Breite, Hoehe and Flaeche, which SaveAsXML
        ' writes, are ignored here and recomputed by SetKacheln.
        Iterator = xNav.Select("Setup/Kacheln")
        While Iterator.MoveNext
            xNav2 = Iterator.Current.Clone()
            xNav2.MoveToFirstChild()

            Do
                Select Case xNav2.Name

                    Case "AnzH"
                        Kacheln.AnzH = CInt(xNav2.Value)

                    Case "AnzV"
                        Kacheln.AnzV = CInt(xNav2.Value)

                    Case "UseTiles"
                        Kacheln.UseTiles = CBool(xNav2.Value)

                End Select
            Loop While xNav2.MoveToNext()


        End While

        'Kacheln mit Dateien
        Dim anz As Integer = 0
        ' Tiles are built only when both counts are positive. For example, AnzH = 3 and AnzV = 2
        ' give anz = 6, so Kachel_1 to Kachel_6 are searched. SetKacheln uses Raster and
        ' General.Radius, both already loaded above.
        If Kacheln.AnzH > 0 And Kacheln.AnzV > 0 Then
            anz = Kacheln.AnzH * Kacheln.AnzV

            SetKacheln(Kacheln.AnzH, Kacheln.AnzV)
        End If

        ' When anz is 0 the loop does not run and no file lists are read.
        For i = 1 To anz
            xNav.MoveToRoot()
            Iterator = xNav.Select("Setup/Kachel_" & i.ToString)
            While Iterator.MoveNext
                xNav3 = Iterator.Current().Clone()
                xNav3.MoveToFirstChild()

                Do
                    ' Every child whose name contains Datei_ adds its value to the tile's file
                    ' list, in document order. The ContainsKey test skips the files when
                    ' SetKacheln returned early for a raster area below 100 and left no tile under
                    ' that key.
                    If InStr(xNav3.Name(), "Datei_") <> 0 AndAlso Kacheln.KachelList.ContainsKey(i.ToString) Then
                        Kacheln.KachelList.Item(i.ToString).ListOfFiles.Add(xNav3.Value)

                    End If

                Loop While xNav3.MoveToNext()
            End While
        Next

        'Meteorologie
        xNav.MoveToRoot()
        Iterator = xNav.Select("Setup/Meteorologie")
        While (Iterator.MoveNext())
            xNav4 = (Iterator.Current.Clone())
            xNav4.MoveToFirstChild()
            Do
                Select Case xNav4.Name()
                    ' SelectedTime is matched but its value is not used.
                    Case "SelectedTime"
                    Case "UseDayFactors"
                        Meteorologie.UseDayFactors = CBool(xNav4.Value)
                    Case "Calme_D"
                        Meteorologie.Calme_D = Val(xNav4.Value)
                    Case "Calme_E"
                        Meteorologie.Calme_E = Val(xNav4.Value)
                    Case "Calme_N"
                        Meteorologie.Calme_N = Val(xNav4.Value)
                    Case "C0_Direkt"
                        Meteorologie.C0_direkt = CBool(xNav4.Value)
                    Case "C0_Konstant"
                        Meteorologie.C0_Konstant = CBool(xNav4.Value)
                    Case "C0_Windstatistik"
                        Meteorologie.C0_Windstatistik = CBool(xNav4.Value)
                    Case "Heuf_0-330_D"
                        ' Each semicolon-separated value goes to the same index of the
                        ' distribution array, so the element must hold no more values than the
                        ' array has slots. SaveAsXML writes exactly 12 values (indices 0 to 11).
                        ' With fewer values, the remaining slots keep what the fresh
                        ' MeteorologieClass put there.
                        Heuf_D = xNav4.Value.Split(";")
                        For k = (0) To (Heuf_D.GetLength(0) - 1)
                            Meteorologie.Heuf_Verteilung_D(k) = Val(Heuf_D(k))
                        Next
                    Case "Heuf_0-330_E"
                        Heuf_E = xNav4.Value.Split(";")
                        For l = (0) To (Heuf_E.GetLength(0) - 1)
                            Meteorologie.Heuf_Verteilung_E(l) = Val(Heuf_E(l))
                        Next
                    Case "Heuf_0-330_N"
                        Heuf_N = xNav4.Value.Split(";")
                        For m = (0) To (Heuf_N.GetLength(0) - 1)
                            Meteorologie.Heuf_Verteilung_N(m) = Val(Heuf_N(m))
                        Next
                    Case "C0_0-350_D"
                        ' The three C0_0-350 elements and the three _direkt elements follow the
                        ' same pattern, with 36 values each as SaveAsXML writes them; Val turns an
                        ' empty piece into 0.
                        C0_D = xNav4.Value.Split(";")
                        For n = (0) To (C0_D.GetLength(0) - 1)
                            Meteorologie.C0_10_D(n) = Val(C0_D(n))
                        Next
                    Case "C0_0-350_E"
                        C0_E = xNav4.Value.Split(";")
                        For o = (0) To (C0_E.GetLength(0) - 1)
                            Meteorologie.C0_10_E(o) = Val(C0_E(o))
                        Next
                    Case "C0_0-350_N"
                        C0_N = xNav4.Value.Split(";")
                        For p = (0) To (C0_N.GetLength(0) - 1)
                            Meteorologie.C0_10_N(p) = Val(C0_N(p))
                        Next
                    Case "C0_10_D_direkt"
                        C0_D_d = xNav4.Value.Split(";")
                        For q = (0) To (C0_D_d.GetLength(0) - 1)
                            Meteorologie.C0_10_D_direkt(q) = Val(C0_D_d(q))
                        Next
                    Case "C0_10_E_direkt"
                        C0_E_d = xNav4.Value.Split(";")
                        For r = (0) To (C0_E_d.GetLength(0) - 1)
                            Meteorologie.C0_10_E_direkt(r) = Val(C0_E_d(r))
                        Next
                    Case "C0_10_N_direkt"
                        C0_N_d = xNav4.Value.Split(";")
                        For s = (0) To (C0_N_d.GetLength(0) - 1)
                            Meteorologie.C0_10_N_direkt(s) = Val(C0_N_d(s))
                        Next
                    Case "C0_KonstantFactor"
                        ' The element without a suffix holds the day factor, matching SaveAsXML,
                        ' and is narrowed to Single.
                        Meteorologie.C0_KonstantFactor_D = CSng(xNav4.Value)
                    Case "C0_KonstantFactor_E"
                        Meteorologie.C0_KonstantFactor_E = CDbl(xNav4.Value)
                    Case "C0_KonstantFactor_N"
                        Meteorologie.C0_KonstantFactor_N = CDbl(xNav4.Value)
                End Select
            Loop While (xNav4.MoveToNext())
        End While

        'Beurteilungszeit
        xNav.MoveToRoot()
        Iterator = xNav.Select("Setup/Beurteilungszeit")
        While Iterator.MoveNext
            xNav7 = (Iterator.Current.Clone())
            xNav7.MoveToFirstChild()

            Do
                Select Case xNav7.Name

                    Case "RefTimeSetup"
                        ' The list is cleared and rebuilt, one entry per hour, from the integers
                        ' SaveAsXML wrote with CInt. The entry count comes from the file, and
                        ' SaveAsXML later reads TimeDef(0) to TimeDef(23), so the file must have
                        ' held at least 24 values.
                        RefTime.TimeDef.Clear()
                        RefZeit = xNav7.Value.ToString.Split(";")
                        For t = 0 To (RefZeit.Length - 1)
                            RefTime.TimeDef.Add(CInt(RefZeit(t)))
                        Next t

                    ' RefTime_D, RefTime_E and RefTime_N, which SaveAsXML writes, have no case
                    ' here and are not read back.
                    Case "TimeP_D"
                        RefTime.TimePenalty_D = CDbl(xNav7.Value)

                    Case "TimeP_E"
                        RefTime.TimePenalty_E = CDbl(xNav7.Value)

                    Case "TimeP_N"
                        RefTime.TimePenalty_N = CDbl(xNav7.Value)

                    Case "Time_TALaerm_D"
                        RefTime.Time_TALaerm_D = CDbl(xNav7.Value)

                    Case "Time_TALaerm_RZ"
                        RefTime.Time_TALaerm_RZ = CDbl(xNav7.Value)

                    Case "Time_TALaerm_N"
                        RefTime.Time_TALaerm_N = CDbl(xNav7.Value)

                    Case "UseCustomReferenceTimes"
                        RefTime.UseCustomReferenceTimes = CBool(xNav7.Value)

                End Select
            Loop While xNav7.MoveToNext

        End While

        'Viewlist
        xNav.MoveToRoot()
        Iterator = xNav.Select("Setup/ViewList")
        While Iterator.MoveNext

            xNav8 = Iterator.Current.Clone()
            ' The clone walks the children of ViewList. For each View element it descends into the
            ' fields, then climbs back to the View with MoveToParent, so the outer loop can
            ' continue with the next sibling. Children not named View are skipped.
            xNav8.MoveToFirstChild()
            Do
                If xNav8.Name = "View" Then

                    aktView = New ViewClass
                    xNav8.MoveToFirstChild()
                    Do
                        Select Case xNav8.Name

                            Case "Name"
                                aktView.Name = xNav8.Value

                            Case "XMin"
                                aktView.Extent.XMin = CDbl(xNav8.Value)

                            Case "XMax"
                                aktView.Extent.XMax = CDbl(xNav8.Value)

                            Case "YMin"
                                aktView.Extent.YMin = CDbl(xNav8.Value)

                            Case "YMax"
                                aktView.Extent.YMax = CDbl(xNav8.Value)

                        End Select
                    Loop While xNav8.MoveToNext
                    xNav8.MoveToParent()
                    ' AddView keeps the first view with a given Name; a later view with the same
                    ' Name is dropped, and the False result is not checked.
                    AddView(aktView)
                End If
            Loop While xNav8.MoveToNext
        End While

        'Building_Noise_Map
        xNav.MoveToRoot()
        ' Element names differ from some property names: Ein_IP sets Ein_IP_pro_Fassade, Runden
        ' sets RundenAb, Breite sets BalkenBreite and Runden_Aktiv sets Runden. Because GebLK is
        ' not replaced, a file without this section keeps the current values.
        Iterator = xNav.Select("Setup/Building_Noise_Map")
        While Iterator.MoveNext
            xNav9 = (Iterator.Current.Clone())
            xNav9.MoveToFirstChild()
            Do
                Select Case xNav9.Name

                    Case "Abstand"
                        GebLK.Abstand = CDbl(xNav9.Value)

                    Case "Delta_l"
                        GebLK.Delta_l = CDbl(xNav9.Value)

                    Case "Ein_IP"
                        GebLK.Ein_IP_pro_Fassade = CBool(xNav9.Value)

                    Case "hEG"
                        GebLK.hEG = CDbl(xNav9.Value)

                    Case "hOG"
                        GebLK.hOG = CDbl(xNav9.Value)

                    Case "MinL"
                        GebLK.MinL = CDbl(xNav9.Value)

                    Case "Stockwerke"
                        GebLK.Stockwerke = CBool(xNav9.Value)

                    Case "Farbpalette"
                        GebLK.Farbpalette = xNav9.Value

                    Case "Runden"
                        GebLK.RundenAb = CSng(xNav9.Value)

                    Case "Addition"
                        GebLK.Addition = CDbl(xNav9.Value)

                    Case "Breite"
                        GebLK.BalkenBreite = CSng(xNav9.Value)

                    Case "Runden_Aktiv"
                        GebLK.Runden = CBool(xNav9.Value)

                End Select
            Loop While xNav9.MoveToNext()

        End While

        '----Terrain-----------------
        xNav.MoveToRoot()
        Iterator = xNav.Select("Setup/Terrain")
        While Iterator.MoveNext
            xNav9 = (Iterator.Current.Clone())
            xNav9.MoveToFirstChild()
            Do
                Select Case xNav9.Name
                    Case "CreationDate"
                        ' The value is a Windows file time (100-nanosecond ticks since 1601 UTC)
                        ' converted to local time. SaveAsXML does not write CreationDate, so it is
                        ' set only when the file contains it.
                        Terrain.CreationDate = DateTime.FromFileTime(CLng(xNav9.Value))

                    Case "Extent"
                        ' The four values come in the order XMax;XMin;YMax;YMin, and Prepare
                        ' receives XMin, YMin, XMax, YMax. For example, "500;100;800;200" gives
                        ' Prepare(100, 200, 500, 800). Any other count is skipped, and a parse
                        ' error is stored in Letztes while the load continues.
                        achse = xNav9.Value.Split(";")
                        If achse.Length = 4 Then
                            Try
                                Terrain.Extent.Prepare(CDbl(achse(1)), CDbl(achse(3)), CDbl(achse(0)), CDbl(achse(2)))
                            Catch ex As Exception
                                Letztes = ex
                            End Try

                        End If

                    Case "MaxZ"
                        Terrain.MaxZ = CDbl(xNav9.Value)

                    Case "MinZ"
                        Terrain.MinZ = CDbl(xNav9.Value)

                    Case "TerrainChanged"
                        Terrain.TerrainChanged = CBool(xNav9.Value)

                    Case "UsedLayerNames"
                        ' Each piece is appended to UsedLayerNames. An empty element still adds
                        ' one empty name, because splitting an empty string returns one empty
                        ' piece.
                        uselng = xNav9.Value.Split(";")
                        For Each f In uselng
                            Terrain.UsedLayerNames.Add(f)
                        Next

                    Case "UID"
                        Terrain.UID = xNav9.Value

                    Case "UseTerrain"
                        Terrain.UseTerrain = CBool(xNav9.Value)

                End Select
            Loop While xNav9.MoveToNext()
        End While
        '---------------------

        ' Misc
        xNav.MoveToRoot()
        Iterator = xNav.Select("Setup/Misc")
        While Iterator.MoveNext
            xNav9 = (Iterator.Current.Clone())
            xNav9.MoveToFirstChild()
            Do
                Select Case xNav9.Name

                    Case "PicturePath"
                        Misc.Alternativ_Path_to_Pictures = xNav9.Value

                    Case "Center_Point"
                        Try
                            ' Val turns non-numeric pieces into 0, so only a value without a
                            ' semicolon reaches the Catch: index 1 then does not exist, and the
                            ' point is reset to 0,0.
                            Misc.Center_Point = New PointD(Val(xNav9.Value.Split(";")(0)), Val(xNav9.Value.Split(";")(1)))
                        Catch ex As Exception
                            Misc.Center_Point = New PointD(0, 0)
                        End Try


                End Select
            Loop While xNav9.MoveToNext()

        End While

        Finally
            My.Application.ChangeCulture(sCult)
        End Try
    End Sub

    ''' <summary>
    ''' Writes every setup object under a Setup root, using the element names LoadAsXML expects.
    ''' Under the invariant culture, the implicit conversions of Double and Boolean values to text
    ''' give "." decimals and True/False. The Finally restores the culture and closes the writer
    ''' even after an exception, which can leave a partly written file.
    ''' </summary>
    Public Sub SaveAsXML(ByVal Path As String)
        Dim szDaten As String
        Dim szVal As String
        Dim sCult As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")
        Dim xmlWriter As System.Xml.XmlWriter = Nothing
        Try

        szDaten = ""

        szDaten = Path

        ' An existing file is deleted first, so if creating or filling the writer fails later, the
        ' old file is already gone.
        If System.IO.File.Exists(szDaten) Then
            System.IO.File.Delete(szDaten)
        End If

        Dim xmlsett As New System.Xml.XmlWriterSettings
        xmlsett.Indent = True

        xmlWriter = System.Xml.XmlWriter.Create(szDaten, xmlsett)

        xmlWriter.WriteStartDocument()
        xmlWriter.WriteStartElement("Setup")

        'Genaral
        xmlWriter.WriteStartElement("Genaral")

        With General
            xmlWriter.WriteElementString("ProjectName", .ProjectName)
            xmlWriter.WriteElementString("ProjectPath", .ProjectPath)
            xmlWriter.WriteElementString("ProjDate", .ProjDate)
            ' LastSaveTime is written for information only; LoadAsXML has no case for it.
            xmlWriter.WriteElementString("LastSaveTime", Now.ToLocalTime.ToString)
            xmlWriter.WriteElementString("Comments", .Comments)
            xmlWriter.WriteElementString("Radius", .Radius)
            xmlWriter.WriteElementString("CalcArt", .CalcArt)
            xmlWriter.WriteElementString("Xmin", .Xmin)
            xmlWriter.WriteElementString("Xmax", .Xmax)
            xmlWriter.WriteElementString("Ymin", .Ymin)
            xmlWriter.WriteElementString("Ymax", .Ymax)
            xmlWriter.WriteElementString("BasicH", .BasicH)
            xmlWriter.WriteElementString("ExtrudeTerrain", .ExtrudeTarrain)
            xmlWriter.WriteElementString("Temperature", .Temperature)
            xmlWriter.WriteElementString("Humidity", .Humidity)
            ' Enums are written as their integer values, which LoadAsXML converts back with CInt.
            xmlWriter.WriteElementString("Regulation_Industry", CInt(.Regulation_Industry))
            xmlWriter.WriteElementString("Regulation_Road", CInt(.Regulation_Road))
            xmlWriter.WriteElementString("Regulation_Railroad", CInt(.Regulation_Railroad))
            xmlWriter.WriteElementString("RefZahl", .RefZahl)
            xmlWriter.WriteElementString("ReflRadius", .ReflRadius)
            xmlWriter.WriteElementString("Lateral_Diffraction_Radius", .Lateral_Diffraction_Radius)
            xmlWriter.WriteElementString("RefZahl_S03_12", .RefZahl_Schall03_12)
            xmlWriter.WriteElementString("Version", .ApplicationVersion)
            xmlWriter.WriteElementString("DBTolerance", .DBTolerance)
            xmlWriter.WriteElementString("DefaultG", .DefaultG)
            xmlWriter.WriteElementString("LminP", .LminP)
            xmlWriter.WriteElementString("Noise_Reduction", .NoiseReduction)
            xmlWriter.WriteElementString("Interpolation_From", .Intepolation_From)
            xmlWriter.WriteElementString("Interpolation_To", .Intepolation_To)
            xmlWriter.WriteElementString("GL10Flag", .GL10Flag)
            xmlWriter.WriteElementString("Agr_Aatm_Cmet_0", .Agr_Aatm_Cmet_0)
            xmlWriter.WriteElementString("OffsetX", .OffsetX)
            xmlWriter.WriteElementString("OffsetY", .OffsetY)
            xmlWriter.WriteElementString("Refl_IP_ignore_own_facede", .Refl_IP_ignore_own_facede)
        End With

        xmlWriter.WriteEndElement()
        'Raster
        xmlWriter.WriteStartElement("Raster")

        With Raster
            xmlWriter.WriteElementString("GridH", .GridH)
            xmlWriter.WriteElementString("GridWidth", .GridWidth)
            xmlWriter.WriteElementString("XMax", .XMax)
            xmlWriter.WriteElementString("XMin", .XMin)
            xmlWriter.WriteElementString("YMax", .YMax)
            xmlWriter.WriteElementString("YMin", .YMin)
            xmlWriter.WriteElementString("VGrid_Raster_Width", .VGrid_Raster_Width)
            xmlWriter.WriteElementString("VGrid_ColorPalette", .VGrid_Farbpalette)
        End With

        xmlWriter.WriteEndElement()
        'Kacheln
        xmlWriter.WriteStartElement("Kacheln")

        With Kacheln
            xmlWriter.WriteElementString("AnzH", .AnzH)
            xmlWriter.WriteElementString("AnzV", .AnzV)
            ' Tile width, height and area are written for information; LoadAsXML ignores them and
            ' recomputes the tiles through SetKacheln.
            xmlWriter.WriteElementString("Breite", .KachelWidth)
            xmlWriter.WriteElementString("Hoehe", .KachelHeight)
            xmlWriter.WriteElementString("Flaeche", .KachelArea_Km2)
            xmlWriter.WriteElementString("UseTiles", .UseTiles)
        End With

        xmlWriter.WriteEndElement()

        Dim k As Integer
        Dim i As Integer
        Dim aktStr As String

        ' Each tile number k needs an entry under the key k.ToString in KachelList, as SetKacheln
        ' creates them. Each tile's files are numbered from Datei_1, and LoadAsXML finds them by
        ' the Datei_ part of the name.
        For k = 1 To Kacheln.AnzahlKacheln
            xmlWriter.WriteStartElement("Kachel_" & k.ToString)
            i = 1
            For Each aktStr In Kacheln.KachelList(k.ToString).ListOfFiles
                xmlWriter.WriteElementString("Datei_" & i, aktStr)
                i += 1
            Next

            xmlWriter.WriteEndElement()
        Next

        'Meteorologie

        xmlWriter.WriteStartElement("Meteorologie")

        With Meteorologie
            xmlWriter.WriteElementString("UseDayFactors", .UseDayFactors)
            xmlWriter.WriteElementString("Calme_D", .Calme_D)
            xmlWriter.WriteElementString("Calme_E", .Calme_E)
            xmlWriter.WriteElementString("Calme_N", .Calme_N)
            xmlWriter.WriteElementString("C0_Direkt", .C0_direkt)
            xmlWriter.WriteElementString("C0_Konstant", .C0_Konstant)
            xmlWriter.WriteElementString("C0_Windstatistik", .C0_Windstatistik)
            szVal = ""
            i = (0)
            ' Joins the 12 values with semicolons and no trailing separator; values 1 to 12 give
            ' "1;2;…;12". LoadAsXML splits them back by index.
            While i <= (11)
                szVal &= .Heuf_Verteilung_D(i).ToString
                If i < (11) Then szVal &= (";")
                i += 1
            End While
            xmlWriter.WriteElementString("Heuf_0-330_D", szVal)
            szVal = ""
            i = (0)
            While i <= (11)
                szVal &= .Heuf_Verteilung_E(i).ToString
                If i < (11) Then szVal &= (";")
                i += 1
            End While
            xmlWriter.WriteElementString("Heuf_0-330_E", szVal)
            szVal = ""
            i = (0)
            While i <= (11)
                szVal &= .Heuf_Verteilung_N(i).ToString
                If i < (11) Then szVal &= (";")
                i += 1
            End While
            xmlWriter.WriteElementString("Heuf_0-330_N", szVal)
            szVal = ""
            i = (0)
            ' The C0 arrays are written the same way, with 36 values each (indices 0 to 35).
            While i <= (35)
                szVal &= .C0_10_D(i).ToString
                If i < (35) Then szVal &= (";")
                i += 1
            End While
            xmlWriter.WriteElementString("C0_0-350_D", szVal)
            szVal = ""
            i = (0)
            While i <= (35)
                szVal &= .C0_10_E(i).ToString
                If i < (35) Then szVal &= (";")
                i += 1
            End While
            xmlWriter.WriteElementString("C0_0-350_E", szVal)
            szVal = ""
            i = (0)
            While i <= (35)
                szVal &= .C0_10_N(i).ToString
                If i < (35) Then szVal &= (";")
                i += 1
            End While
            xmlWriter.WriteElementString("C0_0-350_N", szVal)
            szVal = ""
            i = (0)
            While i <= (35)
                szVal &= .C0_10_D_direkt(i).ToString
                If i < (35) Then szVal &= (";")
                i += 1
            End While
            xmlWriter.WriteElementString("C0_10_D_direkt", szVal)
            szVal = ""
            i = (0)
            While i <= (35)
                szVal &= .C0_10_E_direkt(i).ToString
                If i < (35) Then szVal &= (";")
                i += 1
            End While
            xmlWriter.WriteElementString("C0_10_E_direkt", szVal)
            szVal = ""
            i = (0)
            While i <= (35)
                szVal &= .C0_10_N_direkt(i).ToString
                If i < (35) Then szVal &= (";")
                i += 1
            End While
            xmlWriter.WriteElementString("C0_10_N_direkt", szVal)
            ' The day factor goes under the name without a suffix, which LoadAsXML maps back to
            ' C0_KonstantFactor_D.
            xmlWriter.WriteElementString("C0_KonstantFactor", .C0_KonstantFactor_D)
            xmlWriter.WriteElementString("C0_KonstantFactor_E", .C0_KonstantFactor_E)
            xmlWriter.WriteElementString("C0_KonstantFactor_N", .C0_KonstantFactor_N)
        End With

        xmlWriter.WriteEndElement()

        'Beurteilungszeit
        xmlWriter.WriteStartElement("Beurteilungszeit")

        With RefTime
            szVal = ""
            i = (0)
            ' Writes TimeDef(0) to TimeDef(23) as integers joined by semicolons, so TimeDef must
            ' hold at least 24 entries.
            While i <= (23)
                If i < (23) Then
                    szVal &= CInt(.TimeDef(i)) & ";"
                Else
                    szVal &= CInt(.TimeDef(i))
                End If
                i += 1
            End While
            xmlWriter.WriteElementString("RefTimeSetup", szVal)
            xmlWriter.WriteElementString("RefTime_D", .ReferenceTime_D)
            xmlWriter.WriteElementString("RefTime_E", .ReferenceTime_E)
            xmlWriter.WriteElementString("RefTime_N", .ReferenceTime_N)
            xmlWriter.WriteElementString("TimeP_D", .TimePenalty_D)
            xmlWriter.WriteElementString("TimeP_E", .TimePenalty_E)
            xmlWriter.WriteElementString("TimeP_N", .TimePenalty_N)
            xmlWriter.WriteElementString("Time_TALaerm_D", .Time_TALaerm_D)
            xmlWriter.WriteElementString("Time_TALaerm_RZ", .Time_TALaerm_RZ)
            xmlWriter.WriteElementString("Time_TALaerm_N", .Time_TALaerm_N)
            xmlWriter.WriteElementString("UseCustomReferenceTimes", .UseCustomReferenceTimes)
        End With

        xmlWriter.WriteEndElement()

        'Viewlist
        xmlWriter.WriteStartElement("ViewList")
        Dim akt As KeyValuePair(Of String, ViewClass)
        ' Only the view values are written; LoadAsXML rebuilds each dictionary key from Name
        ' through AddView.
        For Each akt In ViewList

            xmlWriter.WriteStartElement("View")

            xmlWriter.WriteElementString("Name", akt.Value.Name)
            xmlWriter.WriteElementString("XMin", akt.Value.Extent.XMin)
            xmlWriter.WriteElementString("XMax", akt.Value.Extent.XMax)
            xmlWriter.WriteElementString("YMin", akt.Value.Extent.YMin)
            xmlWriter.WriteElementString("YMax", akt.Value.Extent.YMax)
            xmlWriter.WriteEndElement()
        Next
        xmlWriter.WriteEndElement()

        'Gebäude
        xmlWriter.WriteStartElement("Building_Noise_Map")
        With GebLK
            xmlWriter.WriteElementString("Abstand", .Abstand)
            xmlWriter.WriteElementString("Delta_l", .Delta_l)
            xmlWriter.WriteElementString("Ein_IP", .Ein_IP_pro_Fassade)
            xmlWriter.WriteElementString("hEG", .hEG)
            xmlWriter.WriteElementString("hOG", .hOG)
            xmlWriter.WriteElementString("MinL", .MinL)
            xmlWriter.WriteElementString("Stockwerke", .Stockwerke)
            xmlWriter.WriteElementString("Farbpalette", .Farbpalette)
            xmlWriter.WriteElementString("Runden", .RundenAb)
            xmlWriter.WriteElementString("Addition", .Addition)
            xmlWriter.WriteElementString("Breite", .BalkenBreite)
            xmlWriter.WriteElementString("Runden_Aktiv", .Runden)
        End With

        xmlWriter.WriteEndElement()

        'Terrain
        xmlWriter.WriteStartElement("Terrain")
        With Terrain
            ' The order XMax;XMin;YMax;YMin is the order LoadAsXML reads back.
            xmlWriter.WriteElementString("Extent", .Extent.XMax & ";" & .Extent.XMin & ";" & .Extent.YMax & ";" & .Extent.YMin)
            xmlWriter.WriteElementString("MaxZ", .MaxZ)
            xmlWriter.WriteElementString("MinZ", .MinZ)
            xmlWriter.WriteElementString("TerrainChanged", .TerrainChanged)
            Dim sl As String = ""
            Dim sAkt As String
            ' Joins layer names with a trailing semicolon, which TrimEnd then strips; names A and
            ' B give "A;B;" and then "A;B". TrimEnd removes every trailing semicolon, so a last
            ' name ending in ";" loses it. An empty list writes an empty element, which LoadAsXML
            ' reads back as one empty name.
            For Each sAkt In .UsedLayerNames
                sl = sl & sAkt & ";"
            Next
            sl = sl.TrimEnd(";")
            xmlWriter.WriteElementString("UsedLayerNames", sl)
            xmlWriter.WriteElementString("UID", .UID)
            xmlWriter.WriteElementString("UseTerrain", .UseTerrain)
        End With
        xmlWriter.WriteEndElement()


        ' Misc
        xmlWriter.WriteStartElement("Misc")
        With Misc
            xmlWriter.WriteElementString("PicturePath", .Alternativ_Path_to_Pictures)
            ' Written as X;Y, the form LoadAsXML splits at the semicolon.
            xmlWriter.WriteElementString("Center_Point", (.Center_Point.X & ";" & .Center_Point.Y))

        End With
        xmlWriter.WriteEndElement()

        xmlWriter.WriteEndDocument()
        Finally
            My.Application.ChangeCulture(sCult)
            ' The culture is restored before the writer is closed; the text was already formatted
            ' under the invariant culture, so flushing it is unaffected.
            If xmlWriter IsNot Nothing Then xmlWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Setzt und bearbeitet die Kachellisten neu. Wird auch verwendet, wenn die Einstellung im Kachelbox unter Setup
    ''' geändert werden.
    ''' </summary>
    ''' <param name="AnzH">Anzahl der Kacheln, horizontal, in x-Richtung</param>
    ''' <param name="AnzV">Anzahl der Kacheln, vertikal, in y-Richtung</param>
    ''' <remarks>Ist die Rasterfläche kleiner als 100, wird nichts gesetzt. Es muss sichergestellt
    '''          sein, dass das Raster vorher schon entsprechend eingerichtet ist.</remarks>
    Public Sub SetKacheln(ByVal AnzH As Integer, ByVal AnzV As Integer)


        ' Returns before the clear below, so for a raster area below 100 the existing KachelList
        ' stays as it was.
        If Raster.RasterArea < 100 Then
            Exit Sub
        End If

        Dim Zaehler As Integer = 1
        Dim i As Integer
        Dim RasterHeight As Double
        Dim RasterWidth As Double
        Dim KHoehe As Double
        Dim KWidth As Double
        Dim Noise_Result_Grid_COL As Integer
        Dim Noise_Result_Grid_ROW As Integer
        Dim aktKachel As KachelClass.EineKachel

        Kacheln.KachelList.Clear()
        Noise_Result_Grid_COL = AnzH * AnzV

        RasterWidth = Raster.RasterWidth
        RasterHeight = Raster.RasterHeight

        ' Both counts must be positive. Tile size is the raster size divided evenly: a 2000 by
        ' 1000 raster with AnzH = 2 and AnzV = 2 gives tiles 1000 wide and 500 high.
        KWidth = RasterWidth / AnzH
        KHoehe = RasterHeight / AnzV

        Kacheln.KachelHeight = KHoehe
        Kacheln.KachelWidth = KWidth

        ' Rows start at the top edge (Raster.YMax) and columns at Raster.XMin, numbered row by row
        ' from 1. Continuing the example with XMin = 0 and YMax = 1000: tile 1 spans X 0–1000 and
        ' Y 500–1000, tile 2 spans X 1000–2000 in the same row, and tile 3 spans X 0–1000 and Y
        ' 0–500.
        For Noise_Result_Grid_ROW = 0 To AnzV - 1
            For i = 0 To AnzH - 1
                aktKachel = New KachelClass.EineKachel
                aktKachel.Nr = Zaehler
                aktKachel.XMin = Raster.XMin + (i * KWidth)
                aktKachel.XMax = aktKachel.XMin + KWidth
                aktKachel.YMax = Raster.YMax - Noise_Result_Grid_ROW * KHoehe
                aktKachel.YMin = aktKachel.YMax - KHoehe
                ' SetShp receives General.Radius, so General must be set before the tiles are
                ' built, as LoadAsXML ensures by reading the General section first.
                aktKachel.SetShp(General.Radius)
                ' Keys are the tile numbers as text, the form LoadAsXML and SaveAsXML use to find
                ' each tile.
                Kacheln.KachelList.Add(Zaehler.ToString, aktKachel)
                Zaehler += 1
            Next i
        Next Noise_Result_Grid_ROW
    End Sub


    ''' <summary>
    ''' Creates the project folder, a Temp subfolder and six subfolders named after the project.
    ''' Temp is kept with its content if it exists. Each of the six others is deleted with all its
    ''' contents and recreated, so existing maps, pictures, shape files, grid files, calculation
    ''' files and results are removed. Any exception returns False, possibly after some folders were
    ''' already emptied.
    ''' </summary>
    Public Shared Function CreateProjectFolder(ByVal Path As String, ByVal ProjectName As String) As Boolean

        Dim NeuerOrdner As String = ""
        Try
            If System.IO.Directory.Exists(Path) = False Then
                System.IO.Directory.CreateDirectory(Path)
            End If

            NeuerOrdner = Path & "\Temp"
            If System.IO.Directory.Exists(NeuerOrdner) = False Then
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            End If

            ' Paths are joined with a backslash; Path Proj and ProjectName A give Proj\A_Maps.
            NeuerOrdner = Path & "\" & ProjectName & "_Maps"
            If System.IO.Directory.Exists(NeuerOrdner) = False Then
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            Else
                My.Computer.FileSystem.DeleteDirectory(NeuerOrdner, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            End If

            NeuerOrdner = Path & "\" & ProjectName & "_Pictures"
            If System.IO.Directory.Exists(NeuerOrdner) = False Then
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            Else
                My.Computer.FileSystem.DeleteDirectory(NeuerOrdner, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            End If

            NeuerOrdner = Path & "\" & ProjectName & "_ShapeFiles"
            If System.IO.Directory.Exists(NeuerOrdner) = False Then
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            Else
                My.Computer.FileSystem.DeleteDirectory(NeuerOrdner, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            End If

            NeuerOrdner = Path & "\" & ProjectName & "_GridFiles"
            If System.IO.Directory.Exists(NeuerOrdner) = False Then
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            Else
                My.Computer.FileSystem.DeleteDirectory(NeuerOrdner, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            End If

            NeuerOrdner = Path & "\" & ProjectName & "_CalculationFiles"
            If System.IO.Directory.Exists(NeuerOrdner) = False Then
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            Else
                My.Computer.FileSystem.DeleteDirectory(NeuerOrdner, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            End If

            NeuerOrdner = Path & "\" & ProjectName & "_Results"
            If System.IO.Directory.Exists(NeuerOrdner) = False Then
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            Else
                My.Computer.FileSystem.DeleteDirectory(NeuerOrdner, Microsoft.VisualBasic.FileIO.DeleteDirectoryOption.DeleteAllContents)
                System.IO.Directory.CreateDirectory(NeuerOrdner)
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Adds the view under its Name and returns True. If the name is already present, the
    ''' dictionary is left unchanged and False is returned, so an existing view is never replaced.
    ''' </summary>
    Public Function AddView(ByVal View As ViewClass) As Boolean


        If Not ViewList.ContainsKey(View.Name) Then
            ViewList.Add(View.Name, View)
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Removes the view with this name; an unknown name does nothing.
    ''' </summary>
    Public Sub DeleteView(ByVal Name As String)

        If ViewList.ContainsKey(Name) = True Then
            ViewList.Remove(Name)
        End If

    End Sub

End Class
