' Runs the noise calculation in one or both of two modes, chosen by substrings of Setup.CalcArt: a
' mode for single receiver points and a grid mode. Both modes set the receiver fields held outside
' this method (IP11X, IP11Y, IP11hRel, IP11hAbs, IPNr, ZUFlag, lftIndex). They then call RoadCalc,
' a rail calculation and InduCalc, which leave energy sums in fields that this code turns into
' levels with 10·log10. The point mode writes a per-receiver table and a summary XML table. The
' grid mode fills one EsriGrid per source category and time period, saves the grids the regulation
' calls for, and passes each saved file to InterUnterGebaude. BerechnungsVorbereitung runs before
' any receiver is evaluated, and the message protocol is written on every path that reaches the
' end.
Imports System.Math

Partial Public Class RKern

#Region "public Calculation"

#Region "Public Functions"

    ''' <summary>
    ''' Entry point for a full calculation run. Both mode blocks are plain If blocks, so a CalcArt
    ''' string that contains both "Einzelpunkt" and "Raster" runs the point mode first and then the
    ''' grid mode. Either block can return early through Exit Sub, which skips writing the protocol
    ''' file and the final timing message.
    ''' </summary>
    Public Sub SAOSBerechnung()

        ' The result and protocol files below are written under Setup.ResultNameOext, so the
        ' project folder is created before anything tries to write into it.
        If Not My.Computer.FileSystem.DirectoryExists(Setup.ProjNurPfadName) Then
            My.Computer.FileSystem.CreateDirectory(Setup.ProjNurPfadName)
        End If

        Dim LoopI As Integer
        Dim LoopII As Integer
        Dim DeltaX As Double
        Dim XFang As Double
        Dim XEnde As Double
        Dim YFang As Double
        Dim YEnde As Double
        Dim xzahlInt As Integer
        Dim yzahlInt As Integer
        Dim x As Integer
        Dim y As Integer
        Dim xidelta As Integer
        Dim zideltaInv As Integer
        Dim GebFlag As Integer
        Dim xi As Integer
        Dim zi As Integer
        Dim Indexibuf As Integer
        Dim RefTime_Ind_DE As Double
        Dim RefTime_Traffic_DE As Double
        Dim KoorZ As Double
        Dim SiLogRoadD As Double
        Dim SiLogRailD As Double
        Dim SiLogInduE As Double
        Dim PegelRoadD As Double
        Dim PegelRoadE As Double
        Dim PegelRoadN As Double
        Dim PegelRailD As Double
        Dim PegelRailE As Double
        Dim PegelRailN As Double
        Dim PegelInduD As Double
        Dim PegelInduE As Double
        Dim PegelInduN As Double
        Dim LAIsoGesMinN As Double

        Dim FaktorT2S As Double
        Dim FaktorN2S As Double

        ' Turns the evening and night penalties, given in dB, into energy factors. For example, a
        ' 5 dB penalty gives 10^0.5 ≈ 3.162. These factors are used only in the grid mode's
        ' industry DE and DEN combinations.
        FaktorT2S = 10 ^ (TimePenalty_E * 0.1)
        FaktorN2S = 10 ^ (TimePenalty_N * 0.1)

        ' Reference-time sums used as the denominator of time-weighted energy means.
        ' RefTime_Ind_DE weights the industry day and evening energies in the grid loop.
        RefTime_Traffic_DE = RefTime_Traffic_D + RefTime_Traffic_E
        RefTime_Ind_DE = RefTime_Indu_D + RefTime_Indu_E

        ' Must run before the timer starts and before any receiver is evaluated, because every
        ' calculation call below depends on what it prepares.
        BerechnungsVorbereitung()

        'Schnelle Zeitanzeige
        Dim h2ptime As HighSpeedTimeGauge = New HighSpeedTimeGauge
        h2ptime.Start()

        ' InStr returns the 1-based position of the text or 0 when it is missing, so a test for >
        ' 0 means the mode name appears anywhere in CalcArt.
        If InStr(Setup.CalcArt, "Einzelpunkt") > 0 Then

            RaiseEvent Message(Nothing, "Starting calculation!")

            Dim SetRS As New Xml.XmlWriterSettings
            SetRS.Indent = True

            ' An empty table name falls back to a fixed suffix. Otherwise the configured name is
            ' appended directly to the result path without a separator, so it must carry its own
            ' extension.
            If Setup.ResultsTableName = "" Then
                ErgDateiEp = Setup.ResultNameOext + "_Res.xml"
            Else
                ErgDateiEp = Setup.ResultNameOext + Setup.ResultsTableName
            End If

            If Setup.SumResultsTableName = "" Then
                PathToGesammtTabelle = Setup.ResultNameOext + "_Results.xml"
            Else
                PathToGesammtTabelle = Setup.ResultNameOext + Setup.SumResultsTableName
            End If


            ' The per-receiver table file is deleted first, so a run that stops early does not
            ' leave the previous run's table in place under the same name.
            If My.Computer.FileSystem.FileExists(ErgDateiEp) Then
                My.Computer.FileSystem.DeleteFile(ErgDateiEp)
            End If

            SendEventProgress(0)

            '3. Pegelrechnung 

            For LoopI = 0 To ReceiverAnzahl - 1
                ' ReDim without Preserve allocates fresh, zeroed arrays for each receiver, so the
                ' per-source levels of one receiver never carry over into the next.
                ReDim ErgebnisPegelRLS_Day(MaxIDRLS)
                ReDim ErgebnisPegelRLS_Evening(MaxIDRLS)
                ReDim ErgebnisPegelRLS_Night(MaxIDRLS)
                ReDim ErgebnisPegelS03_Day(MaxIDS03)
                ReDim ErgebnisPegelS03_Evening(MaxIDS03)
                ReDim ErgebnisPegelS03_Night(MaxIDS03)

                ReDim ErgebnisPegelIndu(MaxIDIndu)

                For LoopII = 0 To MaxIDIndu
                    ' DeltaL(8) gives nine elements, indices 0 to 8, for each industry source.
                    ReDim ErgebnisPegelIndu(LoopII).DeltaL(8)
                Next

                IP11X = ReceiverObject(LoopI).x1
                IP11Y = ReceiverObject(LoopI).y1

                ' IPNr tells the calculation routines which receiver is active. The grid mode sets
                ' it to -1 instead.
                IPNr = LoopI


                ' ZUFlag starts at 1 for each receiver. PrufZuschlag is consulted only for the two
                ' TA Lärm industry regulations, and only when industry sources and land-use areas
                ' both exist. AvoidPenalty then forces the flag to 0, whatever the check produced.
                ZUFlag = 1

                If (Setup.RegIndu = Industry.TALaerm_ISO9613 Or Setup.RegIndu = Industry.TALearm_VDI2714) And
                                                     (Not (Setup.AvoidPenalty)) And
                                                     InduAnzahl > 0 And LanduseAnzahl > 0 Then

                    PrufZuschlag(ZUFlag, "")
                End If

                If Setup.AvoidPenalty Then
                    ZUFlag = 0
                End If

                ' The receiver's own relative and absolute heights are used here. The grid mode
                ' instead derives them from Setup.ZGrid and the terrain height.
                IP11hRel = ReceiverObject(LoopI).zRel
                IP11hAbs = ReceiverObject(LoopI).zAbs

                '3.3 Reflexion

                If Setup.RefZahl > 0 Then

                    ' Reflections are prepared for the current receiver position before any source
                    ' routine runs, because those routines read the receiver fields set above.
                    VoxelReflexionIP()
                End If

                '4.1.1 Strassenemissionen je Punktquelle bestimmen

                If RoadAnzahl > 0 Then

                    ' lftIndex is reset before each source category, so every calculation routine
                    ' starts counting from 0.
                    lftIndex = 0

                    RoadCalc(True)

                End If

                '4.2 Eisenbahnimmission

                If RailAnzahl > 0 Then

                    lftIndex = 0

                    ' Only the point mode switches to RailCalc_14 for SCHALL03_14. The grid loop
                    ' always calls RailCalc.
                    If Setup.RegRail = RailRoad.SCHALL03_14 Then
                        RailCalc_14(True)
                    Else
                        RailCalc(True)
                    End If

                End If

                '4.2 Industrieimmission

                If InduAnzahl > 0 Then

                    lftIndex = 0

                    InduCalc(True)

                End If

                If ReceiverAnzahl > 1 Then
                    ' Progress is spread over the receivers. For example, with 5 receivers,
                    ' receiver index 2 reports 100/4·2 = 50. A single receiver would divide by
                    ' zero, so it reports a fixed 95 instead.
                    ProgressValue = CInt((100 / (ReceiverAnzahl - 1)) * LoopI)
                Else
                    ProgressValue = 95
                End If

                SendEventProgress(ProgressValue)

                'Gesammt_erg eintragen

                If IPNr <> -1 Then
                    ' Builds one summary entry for each receiver from the energy sums that the
                    ' three calculation routines left for all sources.
                    Dim ip_ges As New IP_Gesammt_Erg

                    ip_ges.IP_Name = ReceiverObject(IPNr).Komment
                    ip_ges.x = ReceiverObject(IPNr).x1
                    ip_ges.y = ReceiverObject(IPNr).y1

                    'Ln
                    Dim summe As Double = LogaInd_AlleQ_N + LogaRoad_AlleQ_N + LogaRail_AlleQ_N

                    ' The night total is rounded to 4 decimals in dB and turned back into energy.
                    ' For example, 10·log10(123456.789) ≈ 50.9151 is kept as 50.9151, so Ln below
                    ' is taken from the rounded level. A zero sum skips both steps and leaves Ln
                    ' unset.
                    If summe > 0 Then
                        Dim summe_r As Double = 10 * Log10(summe)
                        summe_r = Math.Round(summe_r, 4)
                        summe = 10 ^ (0.1 * summe_r)
                    End If


                    If summe > 0 Then
                        ' DemoDelta is added to every level written into the summary table.
                        ip_ges.Ln = 10 * Log10(summe) + DemoDelta
                    End If

                    'Lde
                    summe = LogaInd_AlleQ_DE + LogaRoad_AlleQ_DE + LogaRail_AlleQ_DE

                    If summe > 0 Then
                        ip_ges.Lde = 10 * Log10(summe) + DemoDelta
                    End If

                    'Höhe
                    ip_ges.Z = ReceiverObject(IPNr).zRel

                    ip_ges.LayerName = ReceiverObject(IPNr).LayerName

                    ip_ges.UID = ReceiverObject(IPNr).UID


                    ' Ld, Le and Lden are filled in only when one of the listed regulations is
                    ' active. For other regulations only Ln and Lde are set.
                    If Setup.RegIndu = Industry.VBUI Or
                                  Setup.RegRoad = Road.VBUS Or
                                  Setup.RegRoad = Road.NMPBInterim Or
                                  Setup.RegRoad = Road.NMPB_Routes_96 Or
                                  Setup.RegRail = RailRoad.VBUSCH Then

                        'Ld
                        summe = LogaInd_AlleQ_D + LogaRoad_AlleQ_D + LogaRail_AlleQ_D

                        If summe > 0 Then
                            ip_ges.Ld = 10 * Log10(summe) + DemoDelta
                        End If

                        'Le
                        summe = LogaInd_AlleQ_E + LogaRoad_AlleQ_E + LogaRail_AlleQ_E

                        If summe > 0 Then
                            ip_ges.Le = 10 * Log10(summe) + DemoDelta
                        End If

                        'Lden
                        summe = LogaInd_AlleQ_DEN + LogaRoad_AlleQ_DEN + LogaRail_AlleQ_DEN

                        If summe > 0 Then
                            ip_ges.Lden = 10 * Log10(summe) + DemoDelta
                        End If
                    End If

                    ' Entries are appended in receiver order, so the summary list has one row for
                    ' each receiver evaluated before any abort.
                    Gesammt_Erg.IP_Liste.Add(ip_ges)

                End If

                ' A requested abort returns straight from the method. The tables, the end event
                ' and the protocol file are then not written for this run.
                If ExitCalculation Then
                    Exit Sub
                End If

            Next LoopI

            'Results Save 
            ErgTab.SaveResults(ErgDateiEp, Setup._changeculture, Setup.ProjectName)

            'Summen Tabelle :

            Gesammt_Erg.SaveAsXML(PathToGesammtTabelle, Setup.ProjectName)

            ' Progress is set to 100 after both tables have been saved. BerechnungEnde is raised
            ' only when no variant name is set.
            SendEventProgress(100)

            If Setup.VariantName = "" Then
                RaiseEvent BerechnungEnde(True)
            End If

        End If 'EinzelPunktBerechnung


        'Berechnungs zeit anzeigen

        h2ptime.Stop()

        ' Grid mode: every cell centre of the noise-map rectangle is treated as a receiver, and
        ' the levels are stored in EsriGrid rasters.
        If InStr(Setup.CalcArt, "Raster") > 0 Then

            RaiseEvent Message(Nothing, "Preparing calculation!")

            ' These parameterless instances exist so that every grid variable holds an object.
            ' Only the categories that have sources are replaced below by grids sized to the map,
            ' and only those are saved.
            Dim LaeAllPegD As New EsriGrid
            Dim LaeAllPegE As New EsriGrid
            Dim LaeAllPegN As New EsriGrid
            Dim LRRasterD As New EsriGrid
            Dim LRRasterE As New EsriGrid
            Dim LRRasterN As New EsriGrid
            Dim LIRasterD As New EsriGrid
            Dim LIRasterE As New EsriGrid
            Dim LIRasterN As New EsriGrid
            Dim LaeAllPegDEN As New EsriGrid
            Dim LRRasterDEN As New EsriGrid
            Dim LIRasterDEN As New EsriGrid
            Dim LaeAllPegDE As New EsriGrid
            Dim LRRasterDE As New EsriGrid
            Dim LIRasterDE As New EsriGrid
            Dim LSRasterDE As New EsriGrid
            Dim LSRasterN As New EsriGrid

            ' Fresh industry result arrays are allocated once for the whole grid, instead of once
            ' per point as in the point mode.
            ReDim ErgebnisPegelIndu(MaxIDIndu)

            For LoopI = 0 To MaxIDIndu
                ReDim ErgebnisPegelIndu(LoopI).DeltaL(0 To 8)
            Next LoopI

            'Namen für alle Grid-Files RasterArt einen Text davor und eine Dateiendung 
            Dim Natxtd, Nagtxtd, Nagtxtd2, Nadentxtd, Nadetxtd As String
            Dim Nbtxtd, Nbgtxtd, Nbhtxtd, Nbidentxtd, Nbidetxtd As String
            Dim Nctxtd, Ncgtxtd, Nchtxtd, Ncidentxtd, Ncidetxtd As String
            Dim Ngesdetxtd, Ngesntxtd As String
            ' File-name suffixes for the grids, one per category and period, plus two combined
            ' grids. Each is appended to Setup.ResultNameOext together with ".grd".
            Natxtd = "_Road_D"
            Nagtxtd = "_Road_E"
            Nagtxtd2 = "_Road_N"
            Nadentxtd = "_Road_DEN"
            Nadetxtd = "_Road_DE"
            Nbtxtd = "_Rail_D"
            Nbgtxtd = "_Rail_E"
            Nbhtxtd = "_Rail_N"
            Nbidentxtd = "_Rail_DEN"
            Nbidetxtd = "_Rail_DE"
            Nctxtd = "_Indu_D"
            Ncgtxtd = "_Indu_E"
            Nchtxtd = "_Indu_N"
            Ncidentxtd = "_Indu_DEN"
            Ncidetxtd = "_Indu_DE"
            Ngesdetxtd = "_Road_Rail_Indu__DE"
            Ngesntxtd = "_Road_Rail_Indu__N"

            Dim FeedbackName As String

            'Alle Rasterdateien löschen
            FeedbackName = Setup.ResultNameOext + Natxtd + ".grd"
            ' Every possible grid file is deleted before the run. Later, the existence checks
            ' before InterUnterGebaude then match only files saved in this run, not leftovers from
            ' earlier runs with other regulations.
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nagtxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nagtxtd2 + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nadentxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nadetxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nbtxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nbgtxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nbhtxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nbidentxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nbidetxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nctxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Ncgtxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Nchtxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Ncidentxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Ncidetxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Ngesdetxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            FeedbackName = Setup.ResultNameOext + Ngesntxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                My.Computer.FileSystem.DeleteFile(FeedbackName)
            End If

            '1. Immissionsort= Kein IP
            IPNr = -1

            '3.0 Schrittweite bestimmen
            ' A width of 0 falls back to 10 so the cell counts below stay finite.
            If Setup.WGrid = 0 Then
                ' Writes the fallback back into Setup, so later readers of WGrid also see 10.
                Setup.WGrid = 10
            End If

            ' Half a cell width, used to place each receiver at the centre of its cell rather than
            ' at the corner.
            DeltaX = (Setup.WGrid / 2)

            ' Int truncates, so a partial strip at the edge is dropped. For example, XMin 0, XMax
            ' 105 and WGrid 10 give 10 columns with centres at 5, 15, …, 95.
            xzahlInt = CInt(Int((Setup.XMaxNoiseMap - Setup.XMinNoiseMap) / Setup.WGrid))
            yzahlInt = CInt(Int((Setup.YMaxNoiseMap - Setup.YMinNoiseMap) / Setup.WGrid))


            ' An empty or inverted map rectangle ends the run after logging a message. The old
            ' grid files have already been deleted by then.
            If xzahlInt <= 0 Or yzahlInt <= 0 Then
                Dim mess As New RKern_Messages.Exception_Info
                mess.Message = "Please check input grid extensions"
                MessageList.AddMessage(mess)
                Exit Sub

            End If

            XFang = Setup.XMinNoiseMap
            YFang = Setup.YMinNoiseMap

            ' Corner of the last full cell. In the example above this is 0 + 9·10 = 90.
            XEnde = Setup.XMinNoiseMap + ((xzahlInt - 1) * Setup.WGrid)
            YEnde = Setup.YMinNoiseMap + ((yzahlInt - 1) * Setup.WGrid)

            ' The first column's centre, including the offset. IP11X then advances once per
            ' finished column at the bottom of the outer loop.
            IP11X = XFang + DeltaX + Setup.OffsetX

            ' The array runs from 0 to each count inclusive and starts filled with -1. A cell that
            ' still holds -1 when the loop reads it counts as outside any building.
            ' GebaudeRasterNeu is called next with the cell width, counts, first cell centre plus
            ' offsets and grid height.
            ReDim RastGebIntFeld(xzahlInt, yzahlInt)

            For xi = 0 To xzahlInt
                For zi = 0 To yzahlInt
                    RastGebIntFeld(xi, zi) = -1
                Next zi
            Next xi

            ' Builds a name of the form ResultNameOext + "lk_x<first centre x>_y<first centre
            ' y>_gw<width>.log". The y part also uses DeltaX, which equals the half cell in both
            ' directions.
            Dim TempFehler As String() = New String(7) {}

            TempFehler(0) = Setup.ResultNameOext
            TempFehler(1) = "lk_x"
            TempFehler(2) = (XFang + DeltaX).ToString
            TempFehler(3) = "_y"
            TempFehler(4) = (YFang + DeltaX).ToString
            TempFehler(5) = "_gw"
            TempFehler(6) = Setup.WGrid.ToString
            TempFehler(7) = ".log"

            Dim Fehlerdatei As String = TempFehler(0) + TempFehler(1) + TempFehler(2) + TempFehler(3) + TempFehler(4) + TempFehler(5) + TempFehler(6) + TempFehler(7)

            'Nun grobe Abschätzung die alle Gebäude betreffende Rasterzelle durchgeführt werden
            GebaudeRasterNeu(Setup.WGrid, xzahlInt, yzahlInt, XFang + DeltaX + Setup.OffsetX, YFang + DeltaX + Setup.OffsetY, Setup.ZGrid)

            ''4.2 Strassenemissionen je Punktquelle bestimmen

            If RoadAnzahl > 0 Then

                Dim ALDxtxtd, ALExtxtd, ALExtxtd2, ALRdentxtd, ALRdetxtd As String

                ALDxtxtd = Setup.ResultNameOext + Natxtd
                ALExtxtd = Setup.ResultNameOext + Nagtxtd
                ALExtxtd2 = Setup.ResultNameOext + Nagtxtd2
                ALRdentxtd = Setup.ResultNameOext + Nadentxtd
                ALRdetxtd = Setup.ResultNameOext + Nadetxtd

                ' Each grid has the same size, origin and cell width, and is given the fill value
                ' -99 and its file name. The origin passed here is the first cell centre without
                ' OffsetX/OffsetY, while the receiver coordinates in the loop include the offsets.
                LaeAllPegD = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ALDxtxtd + ".grd")
                LaeAllPegN = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ALExtxtd2 + ".grd")
                LaeAllPegE = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ALExtxtd + ".grd")
                LaeAllPegDEN = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ALRdentxtd + ".grd")
                LaeAllPegDE = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ALRdetxtd + ".grd")
            End If 'Strasse

            If RailAnzahl > 0 Then
                Dim BLDxtxtd, BLExtxtd, BLNxtxtd, BLRdentxtd, BLRdetxtd As String
                BLDxtxtd = Setup.ResultNameOext + Nbtxtd
                BLExtxtd = Setup.ResultNameOext + Nbgtxtd
                BLNxtxtd = Setup.ResultNameOext + Nbhtxtd
                BLRdentxtd = Setup.ResultNameOext + Nbidentxtd
                BLRdetxtd = Setup.ResultNameOext + Nbidetxtd

                ' The rail grids mirror the road grids, with the rail suffixes.
                LRRasterD = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, BLDxtxtd + ".grd")
                LRRasterE = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, BLExtxtd + ".grd")
                LRRasterN = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, BLNxtxtd + ".grd")
                LRRasterDEN = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, BLRdentxtd + ".grd")
                LRRasterDE = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, BLRdetxtd + ".grd")

            End If

            If InduAnzahl > 0 Then

                Dim ILDxtxtd, ILExtxtd, ILNxtxtd, ILRdentxtd, ILRdetxtd As String
                ILDxtxtd = Setup.ResultNameOext + Nctxtd
                ILExtxtd = Setup.ResultNameOext + Ncgtxtd
                ILNxtxtd = Setup.ResultNameOext + Nchtxtd
                ILRdentxtd = Setup.ResultNameOext + Ncidentxtd
                ILRdetxtd = Setup.ResultNameOext + Ncidetxtd
                ' The industry grids are built the same way, with the industry suffixes.
                LIRasterD = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ILDxtxtd + ".grd")
                LIRasterE = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ILExtxtd + ".grd")
                LIRasterN = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ILNxtxtd + ".grd")
                LIRasterDEN = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ILRdentxtd + ".grd")
                LIRasterN = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ILNxtxtd + ".grd")
                LIRasterDE = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ILRdetxtd + ".grd")

            End If


            ' The combined DE and N grids are sized only when road or rail sources exist, or for
            ' the two named applications.
            If RailAnzahl > 0 Or RoadAnzahl > 0 Or Setup.Application_Name = "Noise3D" Or Setup.Application_Name = "Sketchup" Then

                Dim ALRTxtd, ALRTxtd2 As String

                ALRTxtd = Setup.ResultNameOext + Ngesdetxtd
                ALRTxtd2 = Setup.ResultNameOext + Ngesntxtd

                LSRasterDE = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ALRTxtd + ".grd")
                LSRasterN = New EsriGrid(xzahlInt, yzahlInt, XFang + DeltaX, YFang + DeltaX, Setup.WGrid, -99, ALRTxtd2 + ".grd")

            End If


            '.4 RasterBerechnung

            xidelta = 0
            ' xidelta and zideltaInv are only assigned in the loop. The row actually written is
            ' computed inline as yzahlInt - 1 - y.
            zideltaInv = 0

            ' xi and zi are running column and row counters that track x and y. zi is reset after
            ' each column, and both drive the receiver coordinates.
            xi = 0
            zi = 0

            RaiseEvent Message(Nothing, "Starting calculation!")
            ProgressValue = 0

            ' Columns are in the outer loop and rows in the inner loop. Progress is updated once
            ' per cell but changes only per column.
            For x = 0 To xzahlInt - 1

                For y = 0 To yzahlInt - 1

                    xidelta = x
                    ' Rows are stored flipped, so the southernmost calculation row (y = 0) lands
                    ' in the last grid row. For example, with 10 rows, y = 0 goes to row 9.
                    zideltaInv = yzahlInt - 1 - y

                    ProgressValue = CInt((100 / xzahlInt) * x)
                    SendEventProgress(ProgressValue)

                    ' Exit For leaves only the row loop. The column loop still runs on, each later
                    ' column exits on its first row, and the grids are then saved with the cells
                    ' finished so far.
                    If ExitCalculation = True Then
                        Exit For
                    End If


                    SendEventMessage("Elapsed Time (s): " + h2ptime.ElapsedTimeInSeconds.ToString)

                    If ProgressValue > 0 Then
                        ' Linear estimate of the total time from the share done. For example, 30 s
                        ' elapsed at 25 % gives 30/25·100 = 120 s.
                        SendEventMessage("Estimated Time (s): " + Math.Round((h2ptime.ElapsedTimeInSeconds / ProgressValue) * 100).ToString)
                    End If

                    'Berechnungspunkt bestimmen
                    '4. y-Start 
                    IP11Y = YFang + ((Setup.WGrid) * zi) + DeltaX + Setup.OffsetY
                    zi = zi + 1

                    ' The energy accumulators and levels are cleared for each cell, because the
                    ' calculation routines add into the accumulators and a cell without result
                    ' must not inherit the previous cell's values.
                    LAIsoLogaGesAlleRoadQD = 0.0
                    LAIsoLogaGesAlleRoadQE = 0.0
                    LAIsoLogaGesAlleRoadQN = 0.0
                    LAIsoLogaGesAlleRailQD = 0.0
                    LAIsoLogaGesAlleRailQE = 0.0
                    LAIsoLogaGesAlleRailQN = 0.0
                    LAIsoLogaGesAlleInduQD = 0.0
                    LAIsoLogaGesAlleInduQE = 0.0
                    LAIsoLogaGesAlleInduQN = 0.0
                    PegelRoadD = 0.0
                    PegelRoadE = 0.0
                    PegelRoadN = 0.0
                    PegelRailD = 0.0
                    PegelRailE = 0.0
                    PegelRailN = 0.0
                    PegelInduD = 0.0
                    PegelInduE = 0.0
                    PegelInduN = 0.0

                    ZUFlag = 1

                    ' Unlike the point mode, this check does not require industry sources.
                    ' AvoidPenalty again overrides the result with 0.
                    If (Setup.RegIndu = Industry.TALaerm_ISO9613 Or Setup.RegIndu = Industry.TALearm_VDI2714) And
                                                         (Not Setup.AvoidPenalty) And
                                                         LanduseAnzahl > 0 Then

                        Call PrufZuschlag(ZUFlag, "")
                    End If

                    If Setup.AvoidPenalty Then
                        ZUFlag = 0
                    End If


                    ' Indexibuf is written only when calculation areas exist. Without them it
                    ' keeps its initial 0, so every cell is calculated. Cells with a non-zero
                    ' value are not written at all and keep whatever the grid holds.
                    If CalcAreaAnzahl > 0 Then
                        Call PrufRasterInBer(Indexibuf)
                    End If

                    'Prüfen ob in Gebaude 

                    GebFlag = 0
                    ' The building test uses the loop indices x and y directly, that is, the
                    ' unflipped row order.
                    If RastGebIntFeld(x, y) > -1 Then
                        GebFlag = 1
                    End If

                    If Indexibuf = 0 Then

                        If GebFlag = 0 Then

                            'Höhe bestimmen und daraus dann Abstand zum Boden
                            KoorZ = 0

                            ' KoorZ receives the terrain height at the cell centre. The receiver
                            ' stands Setup.ZGrid above it, so the absolute height is terrain plus
                            ' ZGrid.
                            GelandeHohe(False, IP11X, IP11Y, -1, KoorZ)
                            IP11hRel = Setup.ZGrid
                            IP11hAbs = Setup.ZGrid + KoorZ

                            'Reflexionen

                            If Setup.RefZahl > 0 Then

                                ' Reflections are prepared for this cell's position before the
                                ' source routines run.
                                VoxelReflexionIP()

                            End If

                            '5.1 Strassenemissionen je Gridpunkt bestimmen

                            lftIndex = 0

                            If RoadAnzahl > 0 Then

                                ' A False return logs the cell and leaves its three road grids
                                ' unwritten for this cell.
                                If RoadCalc(False) Then

                                    If LAIsoLogaGesAlleRoadQD > 0 Then
                                        ' Energy sums become levels only when positive. For
                                        ' example, a sum of 1e6 gives 60 dB. A zero sum leaves the
                                        ' level at 0 instead of taking log10 of 0.
                                        PegelRoadD = 10.0 * (Math.Log10(LAIsoLogaGesAlleRoadQD))
                                    End If

                                    If LAIsoLogaGesAlleRoadQE > 0 Then
                                        PegelRoadE = 10.0 * (Math.Log10(LAIsoLogaGesAlleRoadQE))
                                    End If

                                    If LAIsoLogaGesAlleRoadQN > 0 Then
                                        PegelRoadN = 10.0 * (Math.Log10(LAIsoLogaGesAlleRoadQN))
                                    End If

                                    ' Levels are stored rounded to 2 decimals in the flipped row.
                                    LaeAllPegD(x, yzahlInt - 1 - y) = Math.Round(PegelRoadD, 2)
                                    LaeAllPegE(x, yzahlInt - 1 - y) = Math.Round(PegelRoadE, 2)
                                    LaeAllPegN(x, yzahlInt - 1 - y) = Math.Round(PegelRoadN, 2)
                                Else
                                    MessageList.AddMessage(New RKern_Messages.Info("Fehler Lärmkartenberechnung: X=" & x & " Y=" & y, "", ""))
                                End If

                            End If

                            '5.2 Eisenbahnemissionen je Gridpunkt bestimmen

                            lftIndex = 0

                            If RailAnzahl > 0 Then

                                ' The grid path calls RailCalc whatever RegRail is set to.
                                If RailCalc(False) Then

                                    If LAIsoLogaGesAlleRailQD > 0 Then
                                        PegelRailD = 10.0 * (Math.Log10(LAIsoLogaGesAlleRailQD))
                                    End If

                                    If LAIsoLogaGesAlleRailQE > 0 Then
                                        PegelRailE = 10.0 * (Math.Log10(LAIsoLogaGesAlleRailQE))
                                    End If

                                    If LAIsoLogaGesAlleRailQN > 0 Then
                                        PegelRailN = 10.0 * (Math.Log10(LAIsoLogaGesAlleRailQN))
                                    End If

                                    LRRasterD(x, yzahlInt - 1 - y) = Math.Round(PegelRailD, 2)
                                    LRRasterE(x, yzahlInt - 1 - y) = Math.Round(PegelRailE, 2)
                                    LRRasterN(x, yzahlInt - 1 - y) = Math.Round(PegelRailN, 2)
                                Else
                                    MessageList.AddMessage(New RKern_Messages.Info("Fehler Lärmkartenberechnung: X=" & x & " Y=" & y, "", ""))
                                End If

                            End If


                            '5.3 Industrieemissionen je Reseptor bestimmen

                            lftIndex = 0

                            If InduAnzahl > 0 Then

                                ' InduCalc follows the same pattern: a False return logs the cell
                                ' and leaves its industry grids unwritten.
                                If InduCalc(False) Then

                                    If LAIsoLogaGesAlleInduQD > 0 Then
                                        PegelInduD = 10.0 * (Math.Log10(LAIsoLogaGesAlleInduQD))
                                    End If

                                    If LAIsoLogaGesAlleInduQE > 0 Then
                                        PegelInduE = 10.0 * (Math.Log10(LAIsoLogaGesAlleInduQE))
                                    End If

                                    If LAIsoLogaGesAlleInduQN > 0 Then
                                        PegelInduN = 10.0 * (Math.Log10(LAIsoLogaGesAlleInduQN))
                                    End If

                                    LIRasterD(x, yzahlInt - 1 - y) = Math.Round(PegelInduD, 2)
                                    LIRasterE(x, yzahlInt - 1 - y) = Math.Round(PegelInduE, 2)
                                    LIRasterN(x, yzahlInt - 1 - y) = Math.Round(PegelInduN, 2)
                                Else
                                    MessageList.AddMessage(New RKern_Messages.Info("Fehler Lärmkartenberechnung: X=" & x & " Y=" & y, "", ""))
                                End If


                            End If

                            'Pegel je Rasterpunkt erst hier addieren, da die Werte für 
                            'jeweils einen Rasterpunkt feststehen.

                            If RoadAnzahl > 0 Then

                                ' The road and rail DE grids are written from the day energy
                                ' alone. The SiLog values are declared once and only overwritten
                                ' here, so a category without sources keeps its initial 0 in the
                                ' totals below.
                                SiLogRoadD = LAIsoLogaGesAlleRoadQD
                                LaeAllPegDE(x, yzahlInt - 1 - y) = Math.Round(10.0 * Log10(SiLogRoadD), 2)
                            End If

                            If RailAnzahl > 0 Then

                                SiLogRailD = LAIsoLogaGesAlleRailQD
                                LRRasterDE(x, yzahlInt - 1 - y) = Math.Round(10.0 * Log10(SiLogRailD), 2)

                            End If

                            If InduAnzahl > 0 Then

                                Dim TimeFactorE As Double

                                ' The evening penalty factor is dropped (set to 1) when ZUFlag is
                                ' 0.
                                TimeFactorE = FaktorT2S
                                If ZUFlag = 0 Then
                                    TimeFactorE = 1
                                End If

                                ' Time-weighted energy mean of day and evening. For example, T_D
                                ' 12, T_E 4, both energies 1e5 and factor 3.162 give (12 +
                                ' 4·3.162)/16·1e5 ≈ 1.54e5, which is about 51.9 dB.
                                SiLogInduE = RefTime_Indu_D / RefTime_Ind_DE * LAIsoLogaGesAlleInduQD + RefTime_Indu_E / RefTime_Ind_DE * LAIsoLogaGesAlleInduQE * TimeFactorE
                                LIRasterDE(x, yzahlInt - 1 - y) = Math.Round(10.0 * Log10(SiLogInduE), 2)
                                ' DEN combines the DE energy and the night energy, multiplied by
                                ' FaktorN2S, weighted by their reference times before taking the log.
                                LIRasterDEN(x, yzahlInt - 1 - y) = Math.Round(10.0 * Log10((RefTime_Ind_DE * SiLogInduE + RefTime_Indu_N * LAIsoLogaGesAlleInduQN * FaktorN2S) / (RefTime_Ind_DE + RefTime_Indu_N)), 2)
                            End If

                            Dim LAIsoGesTotalD_round As Double
                            ' The combined DE level sums the energies of the three categories
                            ' before the log, then adds DemoDelta and rounds to 2 decimals.
                            LAIsoGesTotalD_round = Math.Round(10.0 * (Math.Log10(SiLogRoadD + SiLogRailD + SiLogInduE)) + DemoDelta, 2)

                            LSRasterDE(x, yzahlInt - 1 - y) = LAIsoGesTotalD_round

                            ' The combined night level sums the three night energies directly,
                            ' without any penalty factor.
                            LAIsoGesMinN = Math.Round(10.0 * Log10(LAIsoLogaGesAlleRoadQN + LAIsoLogaGesAlleRailQN + LAIsoLogaGesAlleInduQN) + DemoDelta, 2)
                            LSRasterN(x, yzahlInt - 1 - y) = LAIsoGesMinN

                        Else

                            ' Cells inside a building get the fixed value 10 in every grid of
                            ' every category that has sources, and in both combined grids.
                            If RoadAnzahl > 0 Then

                                LaeAllPegD(x, yzahlInt - 1 - y) = 10
                                LaeAllPegE(x, yzahlInt - 1 - y) = 10
                                LaeAllPegN(x, yzahlInt - 1 - y) = 10
                                LaeAllPegDE(x, yzahlInt - 1 - y) = 10
                                LaeAllPegDEN(x, yzahlInt - 1 - y) = 10

                            End If 'Strasse

                            If RailAnzahl > 0 Then

                                LRRasterD(x, yzahlInt - 1 - y) = 10
                                LRRasterE(x, yzahlInt - 1 - y) = 10
                                LRRasterN(x, yzahlInt - 1 - y) = 10
                                LRRasterDE(x, yzahlInt - 1 - y) = 10
                                LRRasterDEN(x, yzahlInt - 1 - y) = 10

                            End If ''EBahn


                            If InduAnzahl > 0 Then

                                LIRasterD(x, yzahlInt - 1 - y) = 10
                                LIRasterE(x, yzahlInt - 1 - y) = 10
                                LIRasterN(x, yzahlInt - 1 - y) = 10
                                LIRasterDE(x, yzahlInt - 1 - y) = 10
                                LIRasterDEN(x, yzahlInt - 1 - y) = 10

                            End If

                            LSRasterN(x, yzahlInt - 1 - y) = 10
                            LSRasterDE(x, yzahlInt - 1 - y) = 10
                        End If
                    End If ' If indexibuf = 0 Then
                Next y

                ' Prozent is set to the share of columns done before this one.
                Prozent = xi / xzahlInt
                zi = 0
                ' Moves the receiver x to the next column centre, with xi + 1 because xi is
                ' incremented only after this line.
                IP11X = XFang + Setup.WGrid * (xi + 1) + DeltaX + Setup.OffsetX
                xi = xi + 1


            Next x 'DurchlaufIndex

            RaiseEvent Message(Nothing, "Writing results!")

            ' Day and night grids are always saved for each category that has sources. The E, DEN
            ' and DE grids are saved only for the matching Swiss-type regulation, except the
            ' industry DE grid, which is always saved.
            If RoadAnzahl > 0 Then
                LaeAllPegD.Save()
                If Setup.RegRoad = Road.VBUS Then
                    LaeAllPegE.Save()
                End If
                LaeAllPegN.Save()
                If Setup.RegRoad = Road.VBUS Then
                    LaeAllPegDEN.Save()
                End If
                If Setup.RegRoad = Road.VBUS Then
                    LaeAllPegDE.Save()
                End If
            End If
            If RailAnzahl > 0 Then
                LRRasterD.Save()
                If Setup.RegRail = RailRoad.VBUSCH Then
                    LRRasterE.Save()
                End If
                LRRasterN.Save()
                If Setup.RegRail = RailRoad.VBUSCH Then
                    LRRasterDEN.Save()
                End If
                If Setup.RegRail = RailRoad.VBUSCH Then
                    LRRasterDE.Save()
                End If
            End If
            If InduAnzahl > 0 Then
                LIRasterD.Save()
                If Setup.RegIndu = Industry.VBUI Then
                    LIRasterE.Save()
                End If
                LIRasterN.Save()
                If Setup.RegIndu = Industry.VBUI Then
                    LIRasterDEN.Save()
                End If
                LIRasterDE.Save()
            End If

            ' The combined grids are saved for every industry regulation except VBUI.
            If Setup.RegIndu <> Industry.VBUI Then
                LSRasterDE.Save()
                LSRasterN.Save()
            End If

            ' Because old files were deleted at the start, the existence checks pass only for
            ' grids saved in this run, so only those are handed to InterUnterGebaude.
            If RoadAnzahl > 0 Then

                FeedbackName = Setup.ResultNameOext + Natxtd + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If

                FeedbackName = Setup.ResultNameOext + Nagtxtd + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If

                FeedbackName = Setup.ResultNameOext + Nagtxtd2 + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If

                FeedbackName = Setup.ResultNameOext + Nadentxtd + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If

                FeedbackName = Setup.ResultNameOext + Nadetxtd + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If


            End If


            If RailAnzahl > 0 Then

                FeedbackName = Setup.ResultNameOext + Nbtxtd + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If

                FeedbackName = Setup.ResultNameOext + Nbgtxtd + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)

                End If

                FeedbackName = Setup.ResultNameOext + Nbhtxtd + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)

                End If

                FeedbackName = Setup.ResultNameOext + Nbidentxtd + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)

                End If

                FeedbackName = Setup.ResultNameOext + Nbidetxtd + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)

                End If

            End If


            If InduAnzahl > 0 Then

                FeedbackName = Setup.ResultNameOext + Nctxtd + ".grd"
                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If

                FeedbackName = Setup.ResultNameOext + Ncgtxtd + ".grd"

                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If

                FeedbackName = Setup.ResultNameOext + Nchtxtd + ".grd"

                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If

                FeedbackName = Setup.ResultNameOext + Ncidentxtd + ".grd"

                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If

                FeedbackName = Setup.ResultNameOext + Ncidetxtd + ".grd"

                If My.Computer.FileSystem.FileExists(FeedbackName) Then
                    InterUnterGebaude(FeedbackName)
                End If
            End If


            ' The combined grids get the same treatment, independent of which categories have
            ' sources.
            FeedbackName = Setup.ResultNameOext + Ngesdetxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                InterUnterGebaude(FeedbackName)
            End If


            FeedbackName = Setup.ResultNameOext + Ngesntxtd + ".grd"
            If My.Computer.FileSystem.FileExists(FeedbackName) Then
                InterUnterGebaude(FeedbackName)
            End If

        End If ' Rasterberechnung


        ' In demo mode a warning is added to the protocol, matching the DemoDelta added to the
        ' levels above.
        If Is_DemoMode Then

            MessageList.AddMessage(New RKern_Messages.Info("DEMOVERSION - Don't use the Results!", "", ""))

        End If

        ' The protocol is written after both modes, so it holds the messages from every cell and
        ' every receiver that produced one.
        MessageList.WriteXML(Setup.ResultNameOext + "_Protokoll.xml")

        'Berechnungs zeit anzeigen
        h2ptime.Stop()
        ' The total duration in milliseconds is kept in BerechnungsZeit for callers. The message
        ' shows it rounded to whole seconds.
        BerechnungsZeit = h2ptime.DurationInMilliSeconds

        RaiseEvent Message(Nothing, "Calculation time: " & Math.Round(h2ptime.DurationInSeconds) & " s")
        SendEventProgress(100)
        ' ProgressValue is set to 100 after the event is sent, so later reads also see completion.
        ProgressValue = 100

    End Sub

#End Region

#End Region

End Class
