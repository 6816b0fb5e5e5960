' Converts the input vertical area sources, roads, rails and buildings into the kernel's internal
' lists. Each Set method first validates the geometry and registers the object's extent through
' SetMIN_MAX. It then works out absolute and relative heights per vertex from the terrain returned
' by GelandeHohe, derives the level normalisations and appends the object to a helper list.
' InitRoadObjects and InitRailObjects later move their helper lists into fixed arrays and clear
' them, so every SetRoadObject or SetRailObject call must come before the matching Init call.
' Buildings are also split into one obstacle edge per polygon side in HelpHindernisKList, and
' exceptions inside the Try blocks are reported to MessageList rather than thrown.
Partial Public Class RKern

    'Schienen
    'Strassen

    'Industrielärm

    Sub SetVAreaObject(ByVal SFq As VAreaO, ByVal Z1_Rel As Double, ByVal Z2_Rel As Double, ByVal Z1_Abs As Double, ByVal Z2_Abs As Double)

        ' Status -1 marks an excluded object; it is skipped without any message.
        If SFq.Status = -1 Then Exit Sub
        Dim Index As Integer

        Dim HelpSpec As Double
        Dim dz, Z1, Z2, Z1_D, Z2_D As Double
        Dim AnzahlObjekte As Integer
        Dim P1 As Integer

        ' AnzahlObjekte is the segment count, which is the vertex count minus one, so a single
        ' vertex gives 0 and the element is reported and dropped.
        AnzahlObjekte = SFq.x1.Length - 1
        If AnzahlObjekte = 0 Then
            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (no line element)", SFq.LayerName, SFq.UID))
            Exit Sub
        End If

        ' SetMIN_MAX returns a status code; any value below 1 is passed to AddMessage and the
        ' object is not added.
        P1 = SetMIN_MAX(SFq.x1, SFq.y1)

        'errorhandling
        If P1 < 1 Then
            AddMessage(P1, SFq.LayerName, SFq.UID)
            Exit Sub
        End If

        Dim LwDayHelp, LwDay, KI_KT_SR, SR, Ldummy As Double

        Try

            ' With point Z, the first two entries of zoAbs give the lower and upper absolute
            ' heights and override the passed values. They must be read here, because the ReDim
            ' below discards zoAbs.
            If SFq.USE_POINT_Z Then 'Z-Values are used
                SFq.Is_Abs = True
                Z1_Abs = SFq.zoAbs(0)
                Z2_Abs = SFq.zoAbs(1)
            End If

            'Eingabeparameter checken
            If Z1_Rel < 0 Or Z2_Rel < 0 Or Z1_Abs < 0 Or Z2_Abs < 0 Then
                MessageList.AddMessage(New RKern_Messages.Info("Negativ heights are not allowed!", SFq.LayerName, SFq.UID))
            End If
            ' Relative heights are ordered only when no absolute heights are given. Equal values
            ' also trigger the swap and the message, e.g. Z1_Rel = 3 and Z2_Rel = 3.
            If Z1_Abs = 0 And Z2_Abs = 0 Then 'und wenn UKRel und UKAbs == 0, dann muss OKRel >= UKRel sein, sonst tauschen
                If Z1_Rel >= Z2_Rel Then
                    dz = Z1_Rel
                    Z1_Rel = Z2_Rel
                    Z2_Rel = dz
                    MessageList.AddMessage(New RKern_Messages.Info("Z1_Rel >= Z2_Rel!", SFq.LayerName, SFq.UID))
                End If
            End If
            ' Absolute heights are ordered only when both are nonzero; with just one nonzero value
            ' nothing is swapped.
            If Z1_Abs <> 0 And Z2_Abs <> 0 Then  'wenn UKAbs und OKAbs != 0, sonst tauschen
                If Z1_Abs >= Z2_Abs Then
                    dz = Z1_Abs
                    Z1_Abs = Z2_Abs
                    Z2_Abs = dz
                    MessageList.AddMessage(New RKern_Messages.Info("Z1_Abs >= Z2_Abs!", SFq.LayerName, SFq.UID))
                End If
            End If

            ' ReDim without Preserve clears all four height arrays; only indices 0 and 1 are
            ' filled below.
            ReDim SFq.zoRel(0 To AnzahlObjekte), SFq.zuRel(0 To AnzahlObjekte), SFq.zoAbs(0 To AnzahlObjekte), SFq.zuAbs(0 To AnzahlObjekte)

            ' No is the index the object will have in HelpSFqList, taken before it is added.
            SFq.No = HelpSFqList.Count

            'Zeitzuschlag berechnen
            If Not SFq.USE_TE Then
                SFq.USE_TE = True
                SFq.TE_D = RefTime_Indu_D * 60
                SFq.TE_E = RefTime_Indu_E * 60
                SFq.TE_N = RefTime_Indu_N * 60
            End If
            ZeitBewertungIndu(SFq.USE_TE, SFq.TE_D, SFq.TE_E, SFq.TE_N, SFq.TEdB_D, SFq.TEdB_E, SFq.TEdB_N)

            ' This check only warns; corrections computed from a too-long operating time are kept.
            If SFq.TE_D > RefTime_Indu_D * 60 Or SFq.TE_E > RefTime_Indu_E * 60 Or SFq.TE_N > RefTime_Indu_N * 60 Then
                MessageList.AddMessage(New RKern_Messages.Info("Error: The operating time can't be longer than the referenz time! Use Num Add. or Number to correct it.", SFq.LayerName, SFq.UID))
            End If

            'Oktavspektrum checken
            For i As Integer = 1 To 8
                LwDayHelp += SFq.OktavReferenz(i)
            Next
            ' A band sum of exactly -1600 is flagged, but the object is still processed.
            If LwDayHelp = -1600 Then MessageList.AddMessage(New RKern_Messages.Info("Invalid Spectrum", SFq.LayerName, SFq.UID))

            ' Stores the index of the bridge under the first vertex in SFq.Bridge; -1 means no
            ' bridge, as the later test shows.
            PointOnBridge(-1, SFq.x1(0), SFq.y1(0), SFq.Bridge)

            'Z's zwischenspeichern
            Z1 = Z1_Rel
            Z2 = Z2_Rel
            Z1_D = Z1_Abs
            Z2_D = Z2_Abs

            ' A positive upper absolute height switches the object to absolute mode even if Is_Abs
            ' was false.
            If Z2_D > 0 Then SFq.Is_Abs = True

            ' The terrain height at the first vertex is the only terrain sample for this object;
            ' both vertices are based on it.
            GelandeHohe(SFq.Is_Abs, SFq.x1(0), SFq.y1(0), SFq.Bridge, LwDay) 'Vorlaufig Höhe zum Start holen

            ' Example: absolute 12/18 over terrain 10 gives relative 2/8, and relative 2/8 over
            ' terrain 10 gives absolute 12/18.
            If SFq.Is_Abs Then
                SFq.zuAbs(0) = Z1_D 'Absolut vorgebene werte nur bei z1 verwenden
                SFq.zoAbs(0) = Z2_D
                SFq.zuRel(0) = Z1_D - LwDay
                SFq.zoRel(0) = Z2_D - LwDay
            Else 'Relative Vorhohe wird zu Abs. Hohe addiert
                SFq.zuAbs(0) = LwDay + Z1
                SFq.zoAbs(0) = LwDay + Z2
                SFq.zuRel(0) = Z1
                SFq.zoRel(0) = Z2
            End If

            ' Index 1 copies index 0, so the area keeps one constant height range; any higher
            ' indices stay 0.
            SFq.zuAbs(1) = SFq.zuAbs(0)
            SFq.zoAbs(1) = SFq.zoAbs(0)
            SFq.zuRel(1) = SFq.zuRel(0)
            SFq.zoRel(1) = SFq.zoRel(0)

            'Gehen wir mal davon aus, dass die Brücke höher als der Wall ist!
            If SFq.Bridge > -1 Then Index = SFq.Bridge 'Zu welcher Brücke gehört SFq

            'Oktavspektrum A bewerten
            For i As Integer = 1 To 8
                ' Energetic sum of the eight bands: each level L adds 10^(0.1·L). Two bands at 80
                ' dB and six very low bands give 10·log10(2·10^8) ≈ 83 dB.
                Ldummy += 10 ^ (0.1 * SFq.OktavReferenz(i))
            Next

            ' If the sum is 1 or less, HelpSpec stays 0; the total is then stored in
            ' OktavReferenz(0).
            If Ldummy > 1 Then HelpSpec = 10 * Math.Log10(Ldummy)

            SFq.OktavReferenz(0) = HelpSpec

            SR = SFq.SR
            ' SR is subtracted only when Setup.SoundReduction is enabled.
            If Not Setup.SoundReduction Then SR = 0 'Schallreduzuerung mit pol. Konstante SoundReduction anschalten, wenn gewuenscht
            KI_KT_SR = SFq.KI + SFq.KT - SR '(nur schalldaempfung, wenn angeklickt)

            ' Each Norm value is the dB offset between the corrected level for that period and the
            ' spectrum total. Example: LwDay 95, KI_KT_SR 3, TEdB_D -2, KO_W 0 and HelpSpec 83
            ' give NormD 13.
            SFq.NormD = SFq.LwDay + KI_KT_SR + SFq.TEdB_D + SFq.KO_W - HelpSpec
            SFq.NormE = SFq.LwEvening + KI_KT_SR + SFq.TEdB_E + SFq.KO_W - HelpSpec
            SFq.NormN = SFq.LwNight + KI_KT_SR + SFq.TEdB_N + SFq.KO_W - HelpSpec

            HelpSFqList.Add(SFq)

            ' The layer name is registered once per name for later messages.
            If Not MessageList.LayerNameList.ContainsKey(SFq.LayerName) Then MessageList.LayerNameList.Add(SFq.LayerName, "VerticalAreaSource; " & SFq.LayerName)

        Catch ex As Exception
            ' An exception thrown before the list add leaves the object out of HelpSFqList.
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
        End Try

    End Sub
    ''' <summary>
    ''' The parameter order differs from SetVAreaObject: the absolute heights come first, then the
    ''' relative ones.
    ''' </summary>
    Sub SetRoadObject(ByVal R As RoadK, ByVal Z1_Abs As Double, ByVal Z2_Abs As Double, ByVal Z1_Rel As Double, ByVal Z2_Rel As Double)

        If R.Status = -1 Then Exit Sub

        Dim dz As Double
        ' This offset is added to every vertex height once all heights are final.
        Dim Z1_Temp As Double = 0.5 'wird der Straße hinzuaddiert, damit Fahrzeughoehe
        Dim HHilfe As Boolean
        Dim GanzeStrecke, Z1, Z2, Z1_D, Z2_D, L_Gel_M As Double
        Dim AnzahlObjekte As Integer
        Dim P1 As Integer
        Dim B_Samp, B_All, A_Samp, A_All As Double
        Dim XL1, YL1, XL2, YL2, XR1, YR1, XR2, YR2 As Double
        Dim x1_L_temp() As Double
        Dim y1_L_temp() As Double
        Dim x2_L_temp() As Double
        Dim y2_L_temp() As Double
        Dim x1_R_temp() As Double
        Dim y1_R_temp() As Double
        Dim x2_R_temp() As Double
        Dim y2_R_temp() As Double
        Dim Steigung As Double
        Dim s As Double

        Dim Z1Temp As Double

        AnzahlObjekte = R.x1M.Length - 1

        ' Covers both a single vertex (0) and an empty array (-1).
        If AnzahlObjekte <= 0 Then
            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (no line element)", R.LayerName, R.UID))
            Exit Sub
        End If

        Try

            ReDim x1_L_temp(0 To AnzahlObjekte)
            ReDim y1_L_temp(0 To AnzahlObjekte)
            ReDim x2_L_temp(0 To AnzahlObjekte)
            ReDim y2_L_temp(0 To AnzahlObjekte)
            ReDim x1_R_temp(0 To AnzahlObjekte)
            ReDim y1_R_temp(0 To AnzahlObjekte)
            ReDim x2_R_temp(0 To AnzahlObjekte)
            ReDim y2_R_temp(0 To AnzahlObjekte)

            ReDim R.x1L(0 To AnzahlObjekte) 'x,y-Mitte - links - rechts
            ReDim R.x1R(0 To AnzahlObjekte)
            ReDim R.y1L(0 To AnzahlObjekte)
            ReDim R.y1R(0 To AnzahlObjekte)

            ReDim R.zRel(0 To AnzahlObjekte)
            ReDim R.l2D(0 To AnzahlObjekte)
            ReDim R.Bridge(0 To AnzahlObjekte)
            ReDim R.UnderCrown(0 To AnzahlObjekte)

            ' With point Z, zAbs already holds the input vertex heights and is kept.
            If Not R.USE_POINT_Z Then ReDim R.zAbs(0 To AnzahlObjekte)

            R.No = HelpRoadList.Count

            ' StpZahl is the vertex count of the centreline.
            R.StpZahl = R.y1M.Length

            GanzeStrecke = 0
            dz = 0

            'Die ganze Strecke ermitteln
            For N As Integer = 0 To AnzahlObjekte - 1
                dz = Dist(R.x1M(N), R.y1M(N), R.x1M(N + 1), R.y1M(N + 1))
                GanzeStrecke = GanzeStrecke + dz
            Next N

            'Pruefen ob P_Strasse.ktr oder Strasse.ktr
            If R.LmENight <> 0 Then
                R.LmEReferenz = R.LmENight
            Else
                R.LmEReferenz = R.LmEDay
            End If

            ' With point Z, IsSteig is set as soon as any vertex height differs from the first;
            ' Steigung then stays 0.
            If R.USE_POINT_Z Then 'Z-Values are used
                R.Is_Abs = True
                Z1Temp = R.zAbs(0)
                For N As Integer = 1 To AnzahlObjekte
                    If R.zAbs(N) <> Z1Temp Then
                        R.IsSteig = True
                        Exit For
                    End If
                Next N
            Else
                ' A positive Z1_Abs selects absolute mode. A second height of 0 means "same as the
                ' first", which gives a flat road. Example: Z1 100, Z2 110 and length 500 give
                ' Steigung 0.02.
                Z1 = Z1_Abs
                If Z1 > 0 Then R.Is_Abs = True
                Z1 = Z1

                Z2 = Z2_Abs
                Z1_D = Z1_Rel
                Z2_D = Z2_Rel

                If R.Is_Abs Then
                    If Z2 = 0 Then Z2 = Z1
                    Steigung = (Z2 - Z1) / GanzeStrecke
                Else
                    If Z2_D = 0 Then Z2_D = Z1_D
                    Steigung = (Z2_D - Z1_D) / GanzeStrecke
                End If
            End If

            If Steigung <> 0 Then R.IsSteig = True

            s = 0 'gibt die gesamte gehendene Länge der maßgeblichen Straße an

            For N As Integer = 0 To AnzahlObjekte - 1

                ' Each inner vertex is looked up twice, as the end of one segment and the start of
                ' the next; both lookups give the same bridge.
                PointOnBridge(-1, R.x1M(N), R.y1M(N), R.Bridge(N))
                PointOnBridge(-1, R.x1M(N + 1), R.y1M(N + 1), R.Bridge(N + 1))
                ' UnderCrown is found per segment and copied to the end vertex. The next pass
                ' overwrites that value with the following segment's, so the last vertex keeps the
                ' last segment's value.
                PointUnderCrown(-1, R.x1M(N), R.y1M(N), R.x1M(N + 1), R.y1M(N + 1), R.UnderCrown(N))
                R.UnderCrown(N + 1) = R.UnderCrown(N)

                ' Roads wider than 1 are offset by half their width on each side. Narrow roads use
                ' the centreline as the left edge and leave the right edge arrays at 0.
                If R.StrBreite > 1 Then
                    ThickLine(R.x1M(N), R.y1M(N), R.x1M(N + 1), R.y1M(N + 1), R.StrBreite / 2, XL1, YL1, XL2, YL2, XR2, YR2, XR1, YR1)
                    x1_L_temp(N) = XL1
                    y1_L_temp(N) = YL1
                    x2_L_temp(N) = XL2
                    y2_L_temp(N) = YL2
                    x1_R_temp(N) = XR1
                    y1_R_temp(N) = YR1
                    x2_R_temp(N) = XR2
                    y2_R_temp(N) = YR2
                Else
                    R.x1L(N) = R.x1M(N)
                    R.y1L(N) = R.y1M(N)
                End If

                ' l2D holds one length per segment; its last entry stays 0.
                R.l2D(N) = Dist(R.x1M(N), R.y1M(N), R.x1M(N + 1), R.y1M(N + 1))

                'Höhe des Geländes am Anfang von SFq holen
                GelandeHohe(HHilfe, R.x1M(N), R.y1M(N), R.Bridge(N), L_Gel_M)
                Dim GelHoeheAnfang = L_Gel_M
                GelandeHohe(HHilfe, R.x1M(N + 1), R.y1M(N + 1), R.Bridge(N + 1), L_Gel_M)
                Dim GelHoeheEnde = L_Gel_M

                If R.USE_POINT_Z Then
                    R.zRel(N) = R.zAbs(N) - GelHoeheAnfang
                    R.zRel(N + 1) = R.zAbs(N + 1) - GelHoeheEnde
                Else
                    If R.Is_Abs Then
                        ' In absolute mode the height rises linearly with the walked length s, and
                        ' the relative height is that height minus terrain. Example: Z1 100,
                        ' Steigung 0.02, s 250 and terrain 95 give zRel 10.
                        R.zRel(N) = Z1 + (Steigung * s) - GelHoeheAnfang
                        s += R.l2D(N)
                        R.zRel(N + 1) = Z1 + (Steigung * s) - GelHoeheEnde
                        R.zAbs(N) = R.zRel(N) + GelHoeheAnfang
                        R.zAbs(N + 1) = R.zRel(N + 1) + GelHoeheEnde
                    Else
                        ' In relative mode the ramp is applied above terrain, so the absolute
                        ' height follows the terrain plus the ramp.
                        R.zRel(N) = Z1_D + (Steigung * s)
                        s += R.l2D(N)
                        R.zRel(N + 1) = Z1_D + (Steigung * s)
                        R.zAbs(N) = R.zRel(N) + GelHoeheAnfang
                        R.zAbs(N + 1) = R.zRel(N + 1) + GelHoeheEnde
                    End If
                End If
            Next N

            ' The first edge corner comes from the start of the first offset segment. Inner
            ' corners are where consecutive offset segments meet, returned by LINE_INTERSECTION
            ' through B_Samp/B_All and A_Samp/A_All.
            If R.StrBreite > 1 Then 'Berechnung der neuen Eckpunkte der dickeren Linien: für die darauffolgende Nachlaufkalukation! 
                R.x1L(0) = x1_L_temp(0)
                R.y1L(0) = y1_L_temp(0)

                R.x1R(0) = x1_R_temp(0)
                R.y1R(0) = y1_R_temp(0)

                For N As Integer = 0 To AnzahlObjekte - 1
                    HHilfe = LINE_INTERSECTION(x1_L_temp(N), y1_L_temp(N), x2_L_temp(N), y2_L_temp(N), x1_L_temp(N + 1), y1_L_temp(N + 1), x2_L_temp(N + 1), y2_L_temp(N + 1), B_Samp, B_All)
                    HHilfe = LINE_INTERSECTION(x1_R_temp(N), y1_R_temp(N), x2_R_temp(N), y2_R_temp(N), x1_R_temp(N + 1), y1_R_temp(N + 1), x2_R_temp(N + 1), y2_R_temp(N + 1), A_Samp, A_All)

                    R.x1L(N + 1) = B_Samp
                    R.y1L(N + 1) = B_All
                    R.x1R(N + 1) = A_Samp
                    R.y1R(N + 1) = A_All
                Next N

                ' The final corners come from the end of the last offset segment, replacing what
                ' the loop wrote at that index.
                R.x1L(AnzahlObjekte) = x2_L_temp(AnzahlObjekte - 1)
                R.y1L(AnzahlObjekte) = y2_L_temp(AnzahlObjekte - 1)
                R.x1R(AnzahlObjekte) = x2_R_temp(AnzahlObjekte - 1)
                R.y1R(AnzahlObjekte) = y2_R_temp(AnzahlObjekte - 1)

            Else
                R.x1L(AnzahlObjekte) = R.x1M(AnzahlObjekte)
                R.y1L(AnzahlObjekte) = R.y1M(AnzahlObjekte)
            End If

            'Errorhandling
            'Richtung checken (bei Rk-1 anders! da reine Verkehrsmenge und kein Straßennetz, untereinander
            'verbundene Straßen)

            If R.StrBreite > 1 Then
                ' Both edges in one call, so an edge that fails also undoes the other edge's extent.
                P1 = SetMIN_MAX(R.x1L.Concat(R.x1R).ToArray, R.y1L.Concat(R.y1R).ToArray)
            Else
                ' Narrow roads register only the centreline extent.
                P1 = SetMIN_MAX(R.x1L, R.y1L)
            End If

            ' Only status 1 accepts the road. The levels are raised by DREFL and lowered by SR,
            ' and the evening level only if it is positive, so a missing evening level stays 0.
            ' The reference was taken before this correction: day 70, night 62, DREFL 1 and SR 0
            ' give NormD 9 and NormN 1.
            If P1 = 1 Then
                R.LmEDay = R.LmEDay + R.DREFL - R.SR
                If R.LmEEvening > 0 Then R.LmEEvening = R.LmEEvening + R.DREFL - R.SR
                R.LmENight = R.LmENight + R.DREFL - R.SR

                R.NormD = R.LmEDay - R.LmEReferenz
                R.NormE = R.LmEEvening - R.LmEReferenz
                R.NormN = R.LmENight - R.LmEReferenz

                HelpRoadList.Add(R)
                If Not MessageList.LayerNameList.ContainsKey(R.LayerName) Then MessageList.LayerNameList.Add(R.LayerName, "Road; " & R.LayerName)
            Else
                ' A rejected road is reported but still goes through the height offset below.
                AddMessage(P1, R.LayerName, R.UID)
            End If

            ' Raises every vertex by Z1_Temp (0.5), including point Z heights.
            For N As Integer = 0 To AnzahlObjekte
                R.zAbs(N) = R.zAbs(N) + Z1_Temp
                R.zRel(N) = R.zRel(N) + Z1_Temp
            Next

        Catch ex As Exception
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
        End Try

    End Sub

    ''' <summary>
    ''' Moves the collected roads into RoadObject and empties HelpRoadList. With no roads, a
    ''' two-element array is allocated while RoadAnzahl stays 0.
    ''' </summary>
    Private Sub InitRoadObjects()

        RoadAnzahl = HelpRoadList.Count
        MessageList.ElementCountList.Add("Road", RoadAnzahl)
        MaxIDRLS = RoadAnzahl

        If HelpRoadList.Count = 0 Then
            ReDim RoadObject(1)
        Else
            ReDim RoadObject(RoadAnzahl - 1)
            HelpRoadList.CopyTo(RoadObject)
        End If

        HelpRoadList.Clear()

    End Sub

    ''' <summary>
    ''' Same height and level handling as SetRoadObject, but with no road width, no edge lines and
    ''' no DREFL. It can also add a second "Ae" source.
    ''' </summary>
    Public Sub SetRailObject(ByVal R As RailO, ByVal Z1_Abs As Double, ByVal Z2_Abs As Double, ByVal Z1_Rel As Double, ByVal Z2_Rel As Double)

        If R.Status = -1 Then Exit Sub

        Dim dz As Double
        Dim HHilfe As Boolean
        Dim GanzeStrecke, Z1, Z2, Z1_D, Z2_D, L_Gel_M As Double

        Dim AeR As RailO = Nothing
        ' The vehicle height is added to rails without absolute heights; it is 0 under
        ' SCHALL03_14.
        Dim fahrzeughoehe As Double = 0.6
        If Setup.RegRail = RailRoad.SCHALL03_14 Then fahrzeughoehe = 0
        Dim Z1Temp As Double
        Dim AnzahlObjekte As Integer
        Dim P1 As Integer
        Dim Steigung As Double

        AnzahlObjekte = R.x1.Length - 1
        ' StpZahl is set before the segment check, so it is written even for rejected rails.
        R.StpZahl = R.x1.Length

        If AnzahlObjekte <= 0 Then
            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (no line element)", R.LayerName, R.UID))
            Exit Sub
        End If

        ' Unlike roads, the extent is registered and checked before any arrays are built.
        P1 = SetMIN_MAX(R.x1, R.y1)

        If P1 < 1 Then
            AddMessage(P1, R.LayerName, R.UID)
            Exit Sub
        End If

        Try

            ReDim AeR.x1(0 To AnzahlObjekte)
            ReDim AeR.y1(0 To AnzahlObjekte)

            ReDim R.zRel(0 To AnzahlObjekte)
            ReDim AeR.zRel(0 To AnzahlObjekte)

            ' Here l2D has exactly one entry per segment.
            ReDim R.l2D(0 To AnzahlObjekte - 1)
            ReDim AeR.l2D(0 To AnzahlObjekte - 1)

            ReDim R.Bridge(0 To AnzahlObjekte)
            ReDim AeR.Bridge(0 To AnzahlObjekte)

            If Not R.USE_POINT_Z Then
                ReDim R.zAbs(0 To AnzahlObjekte)
            End If
            ReDim AeR.zAbs(0 To AnzahlObjekte)

            R.No = HelpRailList.Count

            GanzeStrecke = 0
            dz = 0

            'Die ganze Strecke ermitteln
            For N As Integer = 0 To AnzahlObjekte - 1
                dz = Dist(R.x1(N), R.y1(N), R.x1(N + 1), R.y1(N + 1))
                GanzeStrecke = GanzeStrecke + dz
            Next N

            'Pruefen ob P_Strasse.ktr oder Strasse.ktr
            If R.LmENight <> 0 Then
                R.LmEReferenz = R.LmENight
            Else
                R.LmEReferenz = R.LmEDay
            End If

            If R.USE_POINT_Z Then 'Z-Values are used
                R.Is_Abs = True
                Z1Temp = R.zAbs(0)
                For N As Integer = 1 To AnzahlObjekte
                    If R.zAbs(N) <> Z1Temp Then
                        R.IsSteig = True
                        Exit For
                    End If
                Next N
            Else
                Z1 = Z1_Abs
                If Z1 > 0 Then R.Is_Abs = True
                Z1 = Z1
                Z2 = Z2_Abs

                Z1_D = Z1_Rel
                Z2_D = Z2_Rel

                If R.Is_Abs Then
                    If Z2 = 0 Then Z2 = Z1
                    Steigung = (Z2 - Z1) / GanzeStrecke
                Else
                    If Z2_D = 0 Then Z2_D = Z1_D
                    Steigung = (Z2_D - Z1_D) / GanzeStrecke
                End If

            End If

            If Steigung <> 0 Then R.IsSteig = True

            Dim s As Double = 0 'gibt die gesamte gehendene Länge der Bahnstrecke an

            For N As Integer = 0 To AnzahlObjekte - 1

                PointOnBridge(-1, R.x1(N), R.y1(N), R.Bridge(N)) 'Liegen Punkte auf Brücke?
                PointOnBridge(-1, R.x1(N + 1), R.y1(N + 1), R.Bridge(N + 1))

                R.l2D(N) = Dist(R.x1(N), R.y1(N), R.x1(N + 1), R.y1(N + 1))
                GelandeHohe(HHilfe, R.x1(N), R.y1(N), R.Bridge(N), L_Gel_M)
                Dim GelHoeheAnfang = L_Gel_M
                GelandeHohe(HHilfe, R.x1(N + 1), R.y1(N + 1), R.Bridge(N + 1), L_Gel_M)
                Dim GelHoeheEnde = L_Gel_M

                If R.USE_POINT_Z Then
                    R.zRel(N) = R.zAbs(N) - GelHoeheAnfang
                    R.zRel(N + 1) = R.zAbs(N + 1) - GelHoeheEnde
                Else
                    If R.Is_Abs Then
                        R.zRel(N) = Z1 + (Steigung * s) - GelHoeheAnfang
                        s += R.l2D(N)
                        R.zRel(N + 1) = Z1 + (Steigung * s) - GelHoeheEnde
                        R.zAbs(N) = R.zRel(N) + GelHoeheAnfang
                        R.zAbs(N + 1) = R.zRel(N + 1) + GelHoeheEnde
                    Else
                        R.zRel(N) = Z1_D + (Steigung * s)
                        s += R.l2D(N)
                        R.zRel(N + 1) = Z1_D + (Steigung * s)
                        R.zAbs(N) = R.zRel(N) + GelHoeheAnfang
                        R.zAbs(N + 1) = R.zRel(N + 1) + GelHoeheEnde
                    End If
                End If
            Next N


            ' Under SCHALL03_14, SR is subtracted from the day and night octave tables (3 rows × 8
            ' bands) and no Norm values are computed. Other rail rules subtract SR from the single
            ' levels and derive the Norm values as roads do.
            If Setup.RegRail = RailRoad.SCHALL03_14 Then

                For k As Integer = 1 To 8
                    For j As Integer = 0 To 2
                        R.LwOktDay(j, k) = R.LwOktDay(j, k) - R.SR
                        R.LwOktNight(j, k) = R.LwOktNight(j, k) - R.SR
                    Next j
                Next k

            Else
                R.LmEDay = R.LmEDay - R.SR
                If R.LmEEvening > 0 Then R.LmEEvening = R.LmEEvening - R.SR
                R.LmENight = R.LmENight - R.SR

                R.NormD = R.LmEDay - R.LmEReferenz
                R.NormE = R.LmEEvening - R.LmEReferenz
                R.NormN = R.LmENight - R.LmEReferenz


            End If

            'ae Fläche 29.10.2020
            If Setup.RegRail = RailRoad.VBUSCH AndAlso (R.LmEDayAe > 0 Or R.LmEEveningAe > 0 Or R.LmENightAe > 0) Then
                AeR.No = R.No + 1
                AeR.Bonus = R.Bonus
                AeR.Group = R.Group
                AeR.IDGanzeObj = R.IDGanzeObj
                AeR.Is_Abs = R.Is_Abs
                AeR.IsSteig = R.IsSteig
                AeR.Komment = R.Komment & " (Ae)"
                AeR.l2D = R.l2D
                AeR.LayerName = R.LayerName
                AeR.LmEDay = R.LmEDayAe
                AeR.LmEEvening = R.LmEEveningAe
                AeR.LmENight = R.LmENightAe
                AeR.Bridge = R.Bridge
                AeR.StpZahl = R.StpZahl
                AeR.USE_POINT_Z = R.USE_POINT_Z
                AeR.Is_Aero = True
                AeR.UID = R.UID
                AeR.shpUID = R.shpUID
                AeR.SR = R.SR

                ' The Ae source takes its own reference: its night level if nonzero, otherwise its
                ' day level.
                If R.LmENightAe <> 0 Then
                    AeR.LmEReferenz = R.LmENightAe
                Else
                    AeR.LmEReferenz = R.LmEDayAe
                End If

                AeR.NormD = AeR.LmEDay - AeR.LmEReferenz
                AeR.NormE = AeR.LmEEvening - AeR.LmEReferenz
                AeR.NormN = AeR.LmENight - AeR.LmEReferenz


                For n As Integer = 0 To AnzahlObjekte - 1
                    AeR.x1(n) = R.x1(n)
                    AeR.y1(n) = R.y1(n)
                    AeR.x1(n + 1) = R.x1(n + 1)
                    AeR.y1(n + 1) = R.y1(n + 1)
                    AeR.l2D(n) = R.l2D(n)
                Next
            End If

            'rail height for CadnaR Visualisation (point use_point_z and abs_z have already correct height)
            For N As Integer = 0 To AnzahlObjekte
                If R.Is_Abs = False Then 'other use points without height information
                    R.zAbs(N) = R.zAbs(N) + fahrzeughoehe
                    R.zRel(N) = R.zRel(N) + fahrzeughoehe
                    If Setup.RegRail = RailRoad.VBUSCH Then
                        AeR.zAbs(N) = R.zAbs(N) + 4.5 'Schienenoberkante ist mit 4.5m angenommen worden
                        AeR.zRel(N) = R.zRel(N) + 4.5
                    End If
                Else
                    If Setup.RegRail = RailRoad.VBUSCH Then 'Fahrzeughohe nicht ersetzen sondern draufrechnen
                        AeR.zAbs(N) = R.zAbs(N) + 4.5 'Schienenoberkante ist mit 4.5m angenommen worden
                        AeR.zRel(N) = R.zRel(N) + 4.5
                    End If
                End If
            Next
            ' The rail is added before its Ae source, so the Ae entry directly follows it in
            ' HelpRailList.
            HelpRailList.Add(R)
            If Not MessageList.LayerNameList.ContainsKey(R.LayerName) Then MessageList.LayerNameList.Add(R.LayerName, "Rail; " & R.LayerName)


            If Setup.RegRail = RailRoad.VBUSCH AndAlso (R.LmEDayAe > 0 Or R.LmEEveningAe > 0 Or R.LmENightAe > 0) Then HelpRailList.Add(AeR)

        Catch ex As Exception
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
        End Try

    End Sub
    ''' <summary>
    ''' Moves the collected rails into RailObject and empties HelpRailList. With no rails, a
    ''' two-element array is allocated while RailAnzahl stays 0.
    ''' </summary>
    Public Sub InitRailObjects()

        RailAnzahl = HelpRailList.Count
        MessageList.ElementCountList.Add("Rail", RailAnzahl)
        MaxIDS03 = RailAnzahl

        If HelpRailList.Count = 0 Then
            ReDim RailObject(1)
        Else
            ReDim RailObject(RailAnzahl - 1)
            HelpRailList.CopyTo(RailObject)
        End If

        HelpRailList.Clear()

    End Sub


    ''' <summary>
    ''' Records the building and emits one obstacle edge for each pair of consecutive stored
    ''' vertices. There is no edge from the last vertex to the first, so a closed outline needs the
    ''' first vertex repeated at the end.
    ''' </summary>
    Sub SetBuildingObject(ByVal Geb As BuildingO, ByVal z_abs As Double, ByVal z_rel As Double)

        If Geb.Status = -1 Then Exit Sub 'issue exclusion

        ' ZMin_Gel starts very high and is lowered to the smallest sampled terrain height in the
        ' edge loop.
        Geb.ZMin_Gel = 9999999

        Geb.StpZahl = Geb.x1.Length

        Dim AnzahlObjekte As Integer
        Dim P1 As Integer
        AnzahlObjekte = Geb.StpZahl - 1

        ' At least three vertices, i.e. two segments, are required.
        If AnzahlObjekte < 2 Then
            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (not a polygon element)", Geb.LayerName, Geb.UID))
            Exit Sub
        End If

        P1 = SetMIN_MAX(Geb.x1, Geb.y1)

        If P1 < 1 Then
            AddMessage(P1, Geb.LayerName, Geb.UID)
            Exit Sub
        End If

        Dim Clockwise As Boolean

        Dim coords() As Coord
        Dim GelZ As Double, zmin As Double

        Try

            ReDim Geb.zRel(0 To AnzahlObjekte)

            If Not Geb.USE_POINT_Z Then ReDim Geb.zAbs(0 To AnzahlObjekte)

            Geb.No = HelpBuildingList.Count

            ' A zero RL_L is replaced by 1 before it is copied to the edges.
            If Geb.RL_L = 0 Then Geb.RL_L = 1

            Dim HachKurs As HindernisK
            Dim Z1Abs As Double
            Dim Z2Rel As Double


            'Ermittelt die Gelandehoehe fur den ersten Punkt:
            If Geb.USE_POINT_Z Then
                Geb.Is_Abs = True
            Else
                Z1Abs = z_abs
                If Z1Abs > 0 Then Geb.Is_Abs = True
                Z2Rel = z_rel
            End If

            ' zmin is the terrain at the first vertex, sampled without a bridge. It is the base
            ' for every vertex, so the whole building gets one ground level and one flat top.
            GelandeHohe(Geb.Is_Abs, Geb.x1(0), Geb.y1(0), -1, zmin)

            ReDim coords(0 To AnzahlObjekte)

            For n As Integer = 0 To AnzahlObjekte
                coords(n).X = Geb.x1(n)
                coords(n).Y = Geb.y1(n)
            Next

            ' The orientation follows the sign of SignedPolygonArea, and a positive area is stored
            ' as Clockwise.
            Clockwise = SignedPolygonArea(coords, AnzahlObjekte) > 0

            For i As Integer = 0 To AnzahlObjekte - 1

                HachKurs = New HindernisK
                HachKurs.USE_POINT_Z = Geb.USE_POINT_Z
                HachKurs.Komment = Geb.Komment
                HachKurs.UID = Geb.UID
                HachKurs.LayerName = Geb.LayerName

                HachKurs.No = Geb.No
                HachKurs.StpZahl = Geb.StpZahl
                HachKurs.StpPos = i
                HachKurs.RL_L = Geb.RL_L
                HachKurs.Eigenschaft = Geb.GLK.ToString
                HachKurs.Is_Abs = Geb.Is_Abs
                HachKurs.Art = 3
                HachKurs.Clockwise = Clockwise

                HachKurs.x1 = Geb.x1(i)
                HachKurs.y1 = Geb.y1(i)
                HachKurs.x2 = Geb.x1(i + 1)
                HachKurs.y2 = Geb.y1(i + 1)

                ' With point Z, the first vertex's height is used for the whole building.
                If Geb.USE_POINT_Z Then
                    Geb.zRel(i) = Geb.zAbs(0) - zmin
                    Geb.zRel(i + 1) = Geb.zRel(i)
                    Geb.zAbs(i) = Geb.zAbs(0)
                    Geb.zAbs(i + 1) = Geb.zAbs(0)
                Else
                    ' Example: z_abs 0, z_rel 8 and zmin 100 give zAbs 108 and zRel 8 at every
                    ' vertex.
                    If Geb.Is_Abs Then
                        Geb.zAbs(i) = Z1Abs
                        Geb.zRel(i) = Z1Abs - zmin
                    Else
                        Geb.zAbs(i) = Z2Rel + zmin
                        Geb.zRel(i) = Z2Rel
                    End If
                    Geb.zAbs(i + 1) = Geb.zAbs(i)
                    Geb.zRel(i + 1) = Geb.zRel(i)
                End If

                HachKurs.l2D = Dist(HachKurs.x1, HachKurs.y1, HachKurs.x2, HachKurs.y2)

                ' Both ends of each edge use zmin as ground, not the terrain at each vertex.
                HachKurs.z1Abs_Boden = zmin
                HachKurs.z2Abs_Boden = zmin


                If HachKurs.USE_POINT_Z Then
                    HachKurs.z1Abs = Geb.zAbs(0)
                    HachKurs.z2Abs = Geb.zAbs(0)
                Else
                    ' Outside point Z, a positive Z1Abs gives that absolute top; otherwise the top
                    ' is the relative height plus zmin.
                    If Z1Abs > 0 Then
                        HachKurs.z1Abs = Z1Abs
                        HachKurs.z2Abs = Z1Abs
                    Else
                        HachKurs.z1Abs = Z2Rel + zmin
                        HachKurs.z2Abs = Z2Rel + zmin
                    End If
                End If


                ' A nonzero DELTA_Z sets the lower edge |DELTA_Z| below the top, e.g. top 108 with
                ' DELTA_Z -3 gives 105.
                If Math.Abs(Geb.DELTA_Z) > 0 Then HachKurs.z1Abs_unten = HachKurs.z1Abs - Math.Abs(Geb.DELTA_Z)

                'Natürlich dem Kernel hinzufügen
                HelpHindernisKList.Add(HachKurs)

                ' Terrain is sampled at vertices 0 to AnzahlObjekte-1, so the last stored vertex
                ' does not affect ZMin_Gel.
                GelandeHohe(Geb.Is_Abs, Geb.x1(i), Geb.y1(i), -1, GelZ)
                Geb.ZMin_Gel = Math.Min(Geb.ZMin_Gel, GelZ)

            Next

            HelpBuildingList.Add(Geb)
            If Not MessageList.LayerNameList.ContainsKey(Geb.LayerName) Then MessageList.LayerNameList.Add(Geb.LayerName, "Building; " & Geb.LayerName)

        Catch ex As Exception
            ' Edges already added to HelpHindernisKList stay there if an exception stops the loop,
            ' but the building itself is not added.
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
        End Try

    End Sub

End Class
