' Turns parsed bridge, receiver and noise source elements into the working data of the calculation
' core. Each Set...Object call works on one element: it checks the coordinates through SetMIN_MAX
' and resolves absolute and relative heights against the ground, and against a bridge deck where
' PointOnBridge finds one, with GelandeHohe. For sources it also computes the day, evening and
' night level offsets, then appends the element to its Help...List. The matching Init...Objects
' method must run after all Set calls of its kind: it copies the list into the object array,
' records the count in the ...Anzahl field and in MessageList.ElementCountList, and clears the
' list. Elements with Status -1 are skipped silently, and elements that fail the checks are
' reported through the message list and dropped.
Imports System.Math
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.InteropServices

Partial Public Class RKern

    '************* Declaration Section ****************




    '***************** Gauß *************

    'Meldungen und Strings sind in einer gesonderten Klasse in einer eigenen DLL geladen worden

    'Ergebnissammlungsbereich
    '------------------------
    '------------------------



#Region " Variables for Setup "
#End Region

#Region " Anzahl Objekte und Ausbreitungsmodelle "

#End Region

#Region " Object-references to arrays "

#End Region


    ''' <summary>
    ''' Splits a bridge polyline into one HindernisK obstacle segment per edge and stores the bridge
    ''' itself in HelpBridgeList. A bridge of n points gives n-1 segments, with no closing edge from
    ''' the last point back to the first. The deck is flat: every vertex gets one height, taken from
    ''' the first point's z, from z_abs when it is above 0, or else from z_rel above the ground at
    ''' the first vertex. Example: z_abs 0, z_rel 5 and ground 100 give zAbs 105 and zRel 5 at every
    ''' vertex.
    ''' </summary>
    Sub SetBridgeObject(ByVal B As BridgeO, ByVal z_abs As Double, ByVal z_rel As Double)
        If B.Status = -1 Then Exit Sub
        Dim pRef, z_Abs_ref, z_rel_ref As Double, NumStp, i, pR As Integer


        'Mehrfache Verwendung des Bridge Arrays in der HindernisS 
        B.StpZahl = B.x1.Length
        ' pR is the last vertex index, so fewer than three points (pR < 2) do not form a polygon
        ' and the bridge is reported and skipped.
        pR = B.x1.Length - 1
        If pR < 2 Then
            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (not a polygon element)", B.LayerName, B.UID))
            Exit Sub
        End If
        ' SetMIN_MAX returns a status code; values below 1 are error codes that AddMessage turns
        ' into a message for this layer and element.
        NumStp = SetMIN_MAX(B.x1, B.y1)
        If NumStp < 1 Then
            AddMessage(NumStp, B.LayerName, B.UID)
            Exit Sub
        Else
            If Not MessageList.LayerNameList.ContainsKey(B.LayerName) Then
                MessageList.LayerNameList.Add(B.LayerName, "Bridge; " & B.LayerName)
            End If
        End If
        ' zRel is always rebuilt per vertex, while zAbs is rebuilt only when heights come from the
        ' parameters, because with USE_POINT_Z it holds the input point heights read below.
        ReDim B.zRel(pR)
        If Not B.USE_POINT_Z Then
            ReDim B.zAbs(pR)
        End If
        ' No is taken before the Add at the end, so it is the index the bridge gets in
        ' HelpBridgeList and later in BridgeObject; each segment copies the same value, which ties
        ' it to its bridge.
        B.No = HelpBridgeList.Count
        ' An RL_L of 0 is replaced by 1, so segments never inherit 0.
        If B.RL_L = 0 Then B.RL_L = 1
        ' Point heights count as absolute; otherwise a z_abs above 0 selects absolute mode, and 0
        ' or less leaves z_rel as a height above ground.
        If B.USE_POINT_Z Then
            B.Is_Abs = True
        Else
            z_Abs_ref = z_abs
            If z_Abs_ref > 0 Then B.Is_Abs = True
            z_rel_ref = z_rel
        End If
        ' The ground height is taken at the first vertex only, without a bridge (-1); it is the
        ' single reference for all vertices, so sloping ground under the bridge does not bend the
        ' deck.
        GelandeHohe(B.Is_Abs, B.x1(0), B.y1(0), -1, pRef)

        For i = 0 To pR - 1
            Dim Hind As New HindernisK
            Hind.USE_POINT_Z = B.USE_POINT_Z
            Hind.Komment = B.Komment
            Hind.UID = B.UID
            Hind.LayerName = B.LayerName
            Hind.No = HelpBridgeList.Count
            Hind.StpZahl = B.StpZahl
            Hind.x1 = B.x1(i)
            Hind.y1 = B.y1(i)
            Hind.x2 = B.x1(i + 1)
            Hind.y2 = B.y1(i + 1)
            Hind.RL_L = B.RL_L

            ' With point heights, every vertex is overwritten with the first point's height, so
            ' later point z values do not change the deck and it stays level.
            If B.USE_POINT_Z Then
                B.zAbs(i) = B.zAbs(0)
                B.zAbs(i + 1) = B.zAbs(0)
                B.zRel(i) = B.zAbs(0) - pRef
                B.zRel(i + 1) = B.zRel(i)
            Else
                If B.Is_Abs Then
                    B.zAbs(i) = z_Abs_ref
                    B.zRel(i) = z_Abs_ref - pRef
                Else
                    B.zAbs(i) = z_rel_ref + pRef
                    B.zRel(i) = z_rel_ref
                End If
                ' The end vertex copies the start vertex, and the next pass writes the same values
                ' again, so the arrays end up uniform.
                B.zAbs(i + 1) = B.zAbs(i)
                B.zRel(i + 1) = B.zRel(i)
            End If

            Hind.l2D = Geometrie.Dist(Hind.x1, Hind.y1, Hind.x2, Hind.y2)
            ' 13 is the Art code given to every segment built from a bridge.
            Hind.Art = 13
            Hind.Is_Abs = B.Is_Abs

            ' The segment heights repeat the three-way choice made for the zAbs array above, so
            ' both agree.
            If B.Is_Abs Then
                If Hind.USE_POINT_Z Then
                    Hind.z1Abs = B.zAbs(0)
                    Hind.z2Abs = B.zAbs(0)
                Else
                    Hind.z1Abs = z_Abs_ref
                    Hind.z2Abs = z_Abs_ref
                End If

            Else
                Hind.z1Abs = z_rel_ref + pRef
                Hind.z2Abs = z_rel_ref + pRef
            End If
            ' The lower edge sits 0.5 below the deck top; a deck at 105 gets 104.5.
            Hind.z1Abs_Boden = Hind.z1Abs - 0.5
            Hind.z2Abs_Boden = Hind.z2Abs - 0.5
            'Versuch, die Brückenhöhe um die Verbindung zur Brückenunterseite zu glätten 
            HelpHindernisKList.Add(Hind)

        Next i

        'Hinweis: Brücken sind in der HindernisKKonversion enthalten!!
        HelpBridgeList.Add(B)

    End Sub


    ''' <summary>
    ''' Konvertiert die Liste der Brückenobjekte in ein Array
    ''' (Die Brücken sind in der HindernisKKonversion enthalten!!)
    ''' </summary>
    Sub InitBridgeObjects()

        BridgeAnzahl = HelpBridgeList.Count
        MessageList.ElementCountList.Add("Bridge", BridgeAnzahl)
        ' With no bridges the array still gets two empty slots (ReDim(1)) rather than none, so
        ' BridgeAnzahl, not the array length, gives the number of valid entries.
        If HelpBridgeList.Count = 0 Then
            ReDim BridgeObject(1)
        Else
            ReDim BridgeObject(BridgeAnzahl - 1)
            ' CopyTo keeps list order, so each bridge lands at the index stored in its No.
            HelpBridgeList.CopyTo(BridgeObject)
        End If
        ' Clearing the list makes the next round of Set calls start from zero; calling Init again
        ' without new Set calls yields an empty array.
        HelpBridgeList.Clear()

    End Sub

    ''' <summary>
    ''' Hands the collected 3D reflectors from HelpReflector3DList over to Reflector3DObject, with
    ''' the same two-slot empty array and count rule as the bridges.
    ''' </summary>
    Sub InitReflector3DObjects()
        Reflector3DAnzahl = HelpReflector3DList.Count
        MessageList.ElementCountList.Add("Reflector3D", Reflector3DAnzahl)
        If HelpReflector3DList.Count = 0 Then
            ReDim Reflector3DObject(1)
        Else
            ReDim Reflector3DObject(Reflector3DAnzahl - 1)
            HelpReflector3DList.CopyTo(Reflector3DObject)
        End If
        HelpReflector3DList.Clear()
    End Sub

    ''' <summary>
    ''' Places one receiver point: it checks the point, finds a bridge under it, sets absolute and
    ''' relative heights and registers the point by name. Unlike the other Set methods, any status
    ''' other than exactly 1 is rejected.
    ''' </summary>
    Sub SetReceiverObject(ByVal R As ReceiverO, ByVal Z1_Abs As Double, ByVal Z1_Rel As Double)
        If R.Status = -1 Then Exit Sub
        Dim MinMaxTest, P As Integer, Z1_Abs_ref, Z1_rel_ref, h As Double
        MinMaxTest = SetMIN_MAX(R.x1, R.y1)

        If MinMaxTest <> 1 Then
            AddMessage(MinMaxTest, R.LayerName, R.UID)
            Exit Sub

        Else
            R.No = HelpReceiverList.Count
            If R.USE_POINT_Z Then
                R.Is_Abs = True
            Else
                Z1_Abs_ref = Z1_Abs
                If Z1_Abs_ref > 0 Then R.Is_Abs = True
                Z1_rel_ref = Z1_Rel
            End If

            R.Is_Abs = R.Is_Abs
            ' PointOnBridge sets R.Bridge for this point, and GelandeHohe then takes the height
            ' reference h with that bridge index, so the relative height refers to whatever the
            ' lookup returns for a bridge rather than plain ground.
            PointOnBridge(-1, R.x1, R.y1, R.Bridge)
            GelandeHohe(R.Is_Abs, R.x1, R.y1, R.Bridge, h)
            ' Example: Z1_Abs 0, Z1_Rel 4 and h 250 give zAbs 254 and zRel 4; with Z1_Abs 260
            ' instead, zAbs is 260 and zRel 10.
            If R.USE_POINT_Z Then
                R.zRel = R.zAbs - h
            ElseIf R.Is_Abs Then
                R.zAbs = Z1_Abs_ref
                R.zRel = Z1_Abs_ref - h
            Else
                R.zAbs = Z1_rel_ref + h
                R.zRel = Z1_rel_ref
            End If

            ' The receiver's key is its comment, falling back to ID; a second receiver with the
            ' same key is reported with code -4 and dropped, though its No was already assigned.
            If R.Komment = "" Then R.Komment = R.ID
            If Not HelpReceiverList.ContainsKey(R.Komment) Then
                HelpReceiverList.Add(R.Komment, R)
                ' The name list in ErgTab grows in step with HelpReceiverList, in insertion order.
                ErgTab.List_Off_IP_Names.Add(R.Komment)
            Else
                AddMessage(-4, R.LayerName, R.UID)
            End If
        End If
    End Sub

    Sub InitReceiverObjects()
        ReceiverAnzahl = HelpReceiverList.Count
        MessageList.ElementCountList.Add("Receiver", ReceiverAnzahl)
        If HelpReceiverList.Count = 0 Then
            ReDim ReceiverObject(1)
        Else
            ReDim ReceiverObject(ReceiverAnzahl - 1)
            ' Values are copied in the dictionary's enumeration order, and No values were assigned
            ' from Count when each receiver was inserted.
            HelpReceiverList.Values.CopyTo(ReceiverObject, 0)
        End If
        HelpReceiverList.Clear()
    End Sub

    ''' <summary>
    ''' Hands the five source lists (point, line, horizontal area, park and vertical area) over to
    ''' their arrays in one pass, with the same empty two-slot rule as the bridges.
    ''' </summary>
    Sub InitIndustrieObjects()

        '+++++++++++++++++++++++++++++++++
        '++++ Umsetzen PQList in PQ ++++++
        '+++++++++++++++++++++++++++++++++

        PQAnzahl = HelpPqList.Count
        MessageList.ElementCountList.Add("PointSource", PQAnzahl)
        If HelpPqList.Count = 0 Then
            ReDim PointObject(1)
        Else
            ReDim PointObject(PQAnzahl - 1)
            HelpPqList.CopyTo(PointObject)
        End If
        HelpPqList.Clear()


        '+++++++++++++++++++++++++++++++++
        '++++ Umsetzen LqList in Lq ++++++
        '+++++++++++++++++++++++++++++++++
        LQAnzahl = HelpLqList.Count
        MessageList.ElementCountList.Add("LineSource", LQAnzahl)
        If HelpLqList.Count = 0 Then
            ReDim LineObject(1)
        Else
            ReDim LineObject(LQAnzahl - 1)
            HelpLqList.CopyTo(LineObject)
        End If
        HelpLqList.Clear()

        '+++++++++++++++++++++++++++++++++
        '++++ Umsetzen FqList in Fq ++++++
        '+++++++++++++++++++++++++++++++++

        HAQAnzahl = HelpFqList.Count
        MessageList.ElementCountList.Add("HorizontalAreaSource", HAQAnzahl)

        If HelpFqList.Count = 0 Then
            ReDim HAreaObject(1)
        Else
            ReDim HAreaObject(HAQAnzahl - 1)
            HelpFqList.CopyTo(HAreaObject)
        End If
        HelpFqList.Clear()

        '+++++++++++++++++++++++++++++++++
        '++++ Umsetzen ParkList in Park ++
        '+++++++++++++++++++++++++++++++++

        ParkQAnzahl = HelpParkList.Count
        MessageList.ElementCountList.Add("ParkAreaSource", ParkQAnzahl)

        If HelpParkList.Count = 0 Then
            ReDim ParkObject(1)
        Else
            ReDim ParkObject(ParkQAnzahl - 1)
            HelpParkList.CopyTo(ParkObject)
        End If
        HelpParkList.Clear()

        '+++++++++++++++++++++++++++++++++
        '++++ Umsetzen FqSList in Fq ++++++
        '+++++++++++++++++++++++++++++++++


        VAQAnzahl = HelpSFqList.Count
        MessageList.ElementCountList.Add("VerticalAreaSource", VAQAnzahl)
        If HelpSFqList.Count = 0 Then
            ReDim VAreaObject(1)
        Else
            ReDim VAreaObject(VAQAnzahl - 1)
            HelpSFqList.CopyTo(VAreaObject)
        End If
        HelpSFqList.Clear()

        ' InduAnzahl and MaxIDIndu both become the sum of the five counts; for example, 3 point, 2
        ' line and 1 area source give 6.
        InduAnzahl = PQAnzahl + LQAnzahl + HAQAnzahl + VAQAnzahl + ParkQAnzahl
        MaxIDIndu = InduAnzahl

    End Sub

    ''' <summary>
    ''' Fügt eine Punktquelle zur QListe hinzu
    ''' </summary>
    ''' <param name="Pq">Punktquellenobjekt</param>
    ''' <param name="z_abs">Absolute Referenzhöhe der Quelle</param>
    ''' <param name="z_rel">Relative Referenzhöhe der Quelle</param>
    Sub SetPqObject(ByVal Pq As PointO, ByVal z_abs As Double, ByVal z_rel As Double)
        ' Prepares one point source: it checks the position, fills in operating times, resolves
        ' the height and computes the offsets NormD/E/N, then adds the source to HelpPqList. An
        ' exception anywhere is logged as Exception_Info and ends the processing of this source.
        If Pq.Status = -1 Then Exit Sub
        Dim PruefeSpektrum, bridge As Integer, InputSpectrumStatus, z_abs_ref, z_rel_ref, A1, A2 As Double


        Dim pref As Double, logsum As Double, summe As Double, L_Korr_D As Double, gewicht As Double
        Try

            PruefeSpektrum = SetMIN_MAX(Pq.x1, Pq.y1)

            If PruefeSpektrum = 1 Then

                ErgTab.add_Group_Name = Pq.Group

                ' A source without its own operating times runs the whole reference period in each
                ' of day, evening and night; the factor 60 scales the reference times to the unit
                ' that TE_ values are compared in below.
                If Pq.USE_TE = False Then
                    Pq.USE_TE = True
                    Pq.TE_D = RefTime_Indu_D * 60
                    Pq.TE_E = RefTime_Indu_E * 60
                    Pq.TE_N = RefTime_Indu_N * 60
                End If

                ' ZeitBewertungIndu writes the time corrections TEdB_D/E/N from the operating
                ' times, and these enter the Norm values below.
                ZeitBewertungIndu(Pq.USE_TE, Pq.TE_D, Pq.TE_E, Pq.TE_N, Pq.TEdB_D, Pq.TEdB_E, Pq.TEdB_N)

                ' An operating time longer than the reference time is only reported; the source is
                ' still processed with the longer time.
                If Pq.TE_D > RefTime_Indu_D * 60 Or Pq.TE_E > RefTime_Indu_E * 60 Or Pq.TE_N > RefTime_Indu_N * 60 Then
                    MessageList.AddMessage(New RKern_Messages.Info("Error: The operating time can't be longer than the referenz time! Use Num Add. or Number to correct it.", Pq.LayerName, Pq.UID))
                End If

                PointOnBridge(-1, Pq.x1, Pq.y1, Pq.Bridge)
                If Pq.Bridge > -1 Then bridge = Pq.Bridge

                '## Invalid Spectrum
                For i = 1 To 8
                    InputSpectrumStatus += Pq.OktavReferenz(i)
                Next
                ' Eight octave bands summing to exactly -1600, for example all at -200, are
                ' reported as an invalid spectrum, but the source is still kept.
                If InputSpectrumStatus = -1600 Then MessageList.AddMessage(New RKern_Messages.Info("Invalid Spectrum", Pq.LayerName, Pq.UID))

                z_rel_ref = 0
                z_abs_ref = 0

                ' A z_abs above 0 switches to absolute height, while 0 or less means z_rel is a
                ' height above ground. GelandeHohe receives Is_Abs before the USE_POINT_Z override
                ' below.
                z_abs_ref = z_abs
                If z_abs_ref > 0 Then Pq.Is_Abs = True

                z_rel_ref = z_rel
                GelandeHohe(Pq.Is_Abs, Pq.x1, Pq.y1, Pq.Bridge, pref)
                A1 = pref
                If Pq.USE_POINT_Z Then Pq.Is_Abs = True
                ' AufGebaude is cleared for point and absolute heights and keeps its input value
                ' only for heights relative to ground.
                If Pq.USE_POINT_Z Then
                    Pq.z1Abs = Pq.z1Abs
                    Pq.z1Rel = Pq.z1Abs - pref
                    Pq.AufGebaude = False
                ElseIf Pq.Is_Abs Then
                    Pq.z1Abs = z_abs_ref
                    Pq.z1Rel = z_abs_ref - A1
                    Pq.AufGebaude = False
                Else
                    Pq.z1Abs = z_rel_ref + A1
                    Pq.z1Rel = z_rel_ref
                End If

                '# Berechnung von 1dB SHIFT
                For i = 1 To 8
                    summe += 10 ^ (0.1 * Pq.OktavReferenz(i))
                Next
                If summe > 1 Then logsum = 10 * Log10(summe)

                Pq.OktavReferenz(0) = logsum 'neuen A-bewerteten Wert sichern

                ' The sound reduction SR counts only when Setup.SoundReduction is on; KI and KT
                ' are always added.
                L_Korr_D = Pq.SR
                If Not Setup.SoundReduction Then
                    L_Korr_D = 0
                End If

                gewicht = Pq.KI + Pq.KT - L_Korr_D

                ' Each Norm is the period's target level plus corrections minus the spectrum's own
                ' total, that is, the shift the spectrum needs to reach that level. Example: LwDay
                ' 100, gewicht 3, TEdB_D 0, KO_W 0 and logsum 99.03 give NormD 3.97.
                Pq.NormD = Pq.LwDay + gewicht + Pq.TEdB_D + Pq.KO_W - logsum
                Pq.NormE = Pq.LwEvening + gewicht + Pq.TEdB_E + Pq.KO_W - logsum
                Pq.NormN = Pq.LwNight + gewicht + Pq.TEdB_N + Pq.KO_W - logsum

                HelpPqList.Add(Pq)

                ' Each layer name is recorded once with its element type, and later elements on
                ' the same layer keep the first entry.
                If Not MessageList.LayerNameList.ContainsKey(Pq.LayerName) Then
                    MessageList.LayerNameList.Add(Pq.LayerName, "PointSource; " & Pq.LayerName)
                End If


            Else
                AddMessage(PruefeSpektrum, Pq.LayerName, Pq.UID)
            End If
        Catch ex As Exception
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
            'ignore all following 
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a polyline source of at least two points. It computes the 2D length, bridge and
    ''' heights along the line and the length term GesamtLdB, then the same Norm offsets as for
    ''' point sources.
    ''' </summary>
    Sub SetLqObject(ByVal Lq As LineO, ByVal Z1_Abs As Double, ByVal Z2_Abs As Double, ByVal Z1_Rel As Double, ByVal Z2_Rel As Double)
        If Lq.Status = -1 Then Exit Sub
        Dim t As Integer, PruefeSpektrum, bridge As Integer, h, z1_abs_ref, z1_rel_ref, z2_abs_ref, z2_rel_ref, dz As Double, pref, ale_bridge_1_z As Double, ale_bridge_2_z As Double, LDive As Double

        Lq.StpZahl = Lq.x1.Length
        Dim counter As Integer

        counter = Lq.x1.Length - 1
        ' counter is the last vertex index, so a single point (counter 0) is not a line.
        If counter <= 0 Then
            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (no line element)", Lq.LayerName, Lq.UID))
            Exit Sub
        End If

        PruefeSpektrum = SetMIN_MAX(Lq.x1, Lq.y1)
        If PruefeSpektrum < 1 Then
            AddMessage(PruefeSpektrum, Lq.LayerName, Lq.UID)
            Exit Sub
        End If

        Try


            ' These arrays have one entry per vertex (counter + 1); l2D fills only indices 0 to
            ' counter - 1, one per segment.
            ReDim Lq.zRel(counter), Lq.l2D(counter), Lq.Bridge(counter)

            If Lq.USE_POINT_Z = False Then ReDim Lq.zAbs(counter)
            Lq.No = HelpLqList.Count
            If Lq.USE_TE = False Then
                Lq.USE_TE = True
                Lq.TE_D = RefTime_Indu_D * 60
                Lq.TE_E = RefTime_Indu_E * 60
                Lq.TE_N = RefTime_Indu_N * 60
            End If

            ZeitBewertungIndu(Lq.USE_TE, Lq.TE_D, Lq.TE_E, Lq.TE_N, Lq.TEdB_D, Lq.TEdB_E, Lq.TEdB_N)
            If Lq.TE_D > RefTime_Indu_D * 60 Or Lq.TE_E > RefTime_Indu_E * 60 Or Lq.TE_N > RefTime_Indu_N * 60 Then
                MessageList.AddMessage(New RKern_Messages.Info("Error: The operating time can't be longer than the referenz time! Use Num Add. or Number to correct it.", Lq.LayerName, Lq.UID))
            End If

            '## Invalid Spectrum
            Dim InputSpectrumStatus As Double = 0
            For t = 1 To 8
                InputSpectrumStatus += Lq.OktavReferenz(t)
            Next
            If InputSpectrumStatus = -1600 Then MessageList.AddMessage(New RKern_Messages.Info("Invalid Spectrum", Lq.LayerName, Lq.UID))

            Dim Lange As Double
            LDive = 0
            Lange = 0
            ' LDive sums the segment lengths into the total length. It is raised to 0.1 only while
            ' the running sum is still 0, so a line made only of zero-length segments ends at 0.1,
            ' and neither Log10 nor the slope division sees zero.
            For i = 0 To counter - 1
                Lange = Geometrie.Dist(Lq.x1(i), Lq.y1(i), Lq.x1(i + 1), Lq.y1(i + 1))
                LDive = LDive + Lange
                If LDive = 0 Then LDive = 0.1
            Next
            ' A total length of 100 gives GesamtLdB 20, and 1000 gives 30.
            Lq.GesamtLdB = 10 * Log10(LDive)
            '##Werte auslesen
            Dim m As Double
            '####################################
            '### Überprüfung auf Höhenversätze###
            '####################################
            If Lq.USE_POINT_Z Then
                Lq.Is_Abs = True
                m = Lq.zAbs(0)
                For t = 1 To counter
                    If Lq.zAbs(t) <> m Then
                        Lq.IsSteig = True
                        Exit For
                    End If
                Next

            Else
                z1_abs_ref = Z1_Abs

                If z1_abs_ref > 0 Then Lq.Is_Abs = True

                z2_abs_ref = Z2_Abs
                z1_rel_ref = Z1_Rel
                z2_rel_ref = Z2_Rel

                If Lq.Is_Abs = True Then
                    ' In both modes an end height of exactly 0 means no end height was given, and
                    ' the line stays level at the start height.
                    If (z2_abs_ref = 0) Then z2_abs_ref = z1_abs_ref
                    ' m is the height change per unit of horizontal length over the whole line;
                    ' for example, z1 10, z2 20 and LDive 100 give m = 0.1.
                    m = (z2_abs_ref - z1_abs_ref) / LDive
                Else
                    If (z2_rel_ref = 0) Then z2_rel_ref = z1_rel_ref
                    m = (z2_rel_ref - z1_rel_ref) / LDive
                End If

                If m <> 0 Then Lq.IsSteig = True

            End If
            ' s is the horizontal distance from the first vertex, advanced by each segment, so
            ' heights change linearly along the path: with m = 0.1, a vertex 50 along lies 5 above
            ' the start.
            Dim s As Double
            s = 0
            For t = 0 To counter - 1
                ' Both ends of each segment get their own bridge lookup and ground height, so
                ' relative heights follow what lies under each vertex; inner vertices are computed
                ' twice with the same inputs.
                PointOnBridge(-1, Lq.x1(t), Lq.y1(t), Lq.Bridge(t))
                'mögliche entfernte brücke finden
                PointOnBridge(-1, Lq.x1(t + 1), Lq.y1(t + 1), Lq.Bridge(t + 1))
                Lq.l2D(t) = Geometrie.Dist(Lq.x1(t), Lq.y1(t), Lq.x1(t + 1), Lq.y1(t + 1))
                'ergibt die dist funktion 0, rechnet sie dann nicht weiter, von daher hier mal keine null
                If Lq.l2D(t) = 0 Then Lq.l2D(t) = 0.1

                GelandeHohe(Lq.Is_Abs, Lq.x1(t), Lq.y1(t), Lq.Bridge(t), pref)
                ale_bridge_1_z = pref
                GelandeHohe(Lq.Is_Abs, Lq.x1(t + 1), Lq.y1(t + 1), Lq.Bridge(t + 1), pref)
                ale_bridge_2_z = pref
                If Lq.USE_POINT_Z Then
                    Lq.zRel(t) = Lq.zAbs(t) - ale_bridge_1_z
                    Lq.zRel(t + 1) = Lq.zAbs(t + 1) - ale_bridge_2_z
                ElseIf Lq.Is_Abs Then
                    Lq.zRel(t) = z1_abs_ref + m * s - ale_bridge_1_z
                    s += Lq.l2D(t)
                    Lq.zRel(t + 1) = z1_abs_ref + m * s - ale_bridge_2_z
                    Lq.zAbs(t) = Lq.zRel(t) + ale_bridge_1_z
                    Lq.zAbs(t + 1) = Lq.zRel(t + 1) + ale_bridge_2_z
                Else
                    Lq.zRel(t) = z1_rel_ref + m * s
                    s += Lq.l2D(t)
                    Lq.zRel(t + 1) = z1_rel_ref + m * s
                    Lq.zAbs(t) = Lq.zRel(t) + ale_bridge_1_z
                    Lq.zAbs(t + 1) = Lq.zRel(t + 1) + ale_bridge_2_z
                End If

            Next

            Dim logsum As Double
            '******** Abstand **********
            '# Berechnung von 1dB SHIFT
            Dim temp As Double
            ' Same energy sum of bands 1 to 8 and the same Norm offsets as in SetPqObject.
            For t = 1 To 8
                temp += 10 ^ (0.1 * Lq.OktavReferenz(t))
            Next
            If temp > 1 Then logsum = 10 * Log10(temp)

            Lq.OktavReferenz(0) = logsum 'neuen A-bewerteten Wert sichern

            '******** Abstand Ende**********
            Dim gewicht As Double
            Dim L_Korr_D As Double

            L_Korr_D = Lq.SR
            If Not Setup.SoundReduction Then
                L_Korr_D = 0

            End If

            gewicht = Lq.KI + Lq.KT - L_Korr_D

            Lq.NormD = Lq.LwDay + gewicht + Lq.TEdB_D + Lq.KO_W - logsum
            Lq.NormE = Lq.LwEvening + gewicht + Lq.TEdB_E + Lq.KO_W - logsum
            Lq.NormN = Lq.LwNight + gewicht + Lq.TEdB_N + Lq.KO_W - logsum

            HelpLqList.Add(Lq)
            If Not MessageList.LayerNameList.ContainsKey(Lq.LayerName) Then
                MessageList.LayerNameList.Add(Lq.LayerName, "LineSource; " & Lq.LayerName)
            End If


        Catch ex As Exception
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
            'ignore all following 
        End Try
    End Sub

    ''' <summary>
    ''' Prepares a horizontal area source from a polygon of at least three points. The parameters
    ''' come relative height first, then absolute, which is the reverse of the point source order.
    ''' </summary>
    Sub SetHAreaObject(ByVal Fq As HAreaO, ByVal Z1_Rel As Double, ByVal Z1_Abs As Double)
        If Fq.Status = -1 Then Exit Sub
        Dim NumStp, t, i, NullTest As Integer, pRef, dz As Double

        Fq.StpZahl = Fq.x1.Length
        NumStp = Fq.StpZahl - 1

        If NumStp < 2 Then
            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (not a polygon element)", Fq.LayerName, Fq.UID))
            Exit Sub
        End If

        NullTest = SetMIN_MAX(Fq.x1, Fq.y1)

        If NullTest < 1 Then
            AddMessage(NullTest, Fq.LayerName, Fq.UID)
            Exit Sub
        End If

        Try

            If Fq.USE_POINT_Z = False Then ReDim Fq.zAbs(NumStp)
            ReDim Fq.zRel(NumStp)
            Fq.No = HelpFqList.Count
            If Fq.USE_TE = False Then
                Fq.USE_TE = True
                Fq.TE_D = RefTime_Indu_D * 60
                Fq.TE_E = RefTime_Indu_E * 60
                Fq.TE_N = RefTime_Indu_N * 60
            End If

            ZeitBewertungIndu(Fq.USE_TE, Fq.TE_D, Fq.TE_E, Fq.TE_N, Fq.TEdB_D, Fq.TEdB_E, Fq.TEdB_N)
            If Fq.TE_D > RefTime_Indu_D * 60 Or Fq.TE_E > RefTime_Indu_E * 60 Or Fq.TE_N > RefTime_Indu_N * 60 Then
                MessageList.AddMessage(New RKern_Messages.Info("Error: The operating time can't be longer than the referenz time! Use Num Add. or Number to correct it.", Fq.LayerName, Fq.UID))
            End If

            '## Invalid Spectrum
            Dim InputSpectrumStatus As Double = 0
            For t = 1 To 8
                InputSpectrumStatus += Fq.OktavReferenz(t)
            Next
            If InputSpectrumStatus = -1600 Then MessageList.AddMessage(New RKern_Messages.Info("Invalid Spectrum", Fq.LayerName, Fq.UID))

            ' Only the first vertex is checked for a bridge, and its result feeds the single
            ' ground lookup that every vertex shares.
            PointOnBridge(-1, Fq.x1(0), Fq.y1(0), Fq.Bridge)
            If Fq.USE_POINT_Z Then
                Fq.Is_Abs = True
            Else
                ' dz is the height above ground used in relative mode, and a Z1_Abs above 0
                ' switches to absolute mode.
                dz = Z1_Rel
                If Z1_Abs > 0 Then Fq.Is_Abs = True
            End If

            GelandeHohe(Fq.Is_Abs, Fq.x1(0), Fq.y1(0), Fq.Bridge, pRef)
            '####################################
            '### Überprüfung auf Höhenversätze###
            '####################################
            For i = 0 To Fq.StpZahl - 1
                ' With point heights each vertex keeps its own absolute height, and zRel is
                ' measured from the first vertex's ground, not its own: with pRef 100, zAbs values
                ' 103 and 105 give zRel 3 and 5.
                If Fq.USE_POINT_Z Then
                    Fq.zRel(i) = Fq.zAbs(i) - pRef
                    Fq.zAbs(i) = Fq.zAbs(i)
                ElseIf Fq.Is_Abs Then
                    Fq.zAbs(i) = Z1_Abs
                    Fq.zRel(i) = Z1_Abs - pRef
                Else
                    Fq.zAbs(i) = dz + pRef
                    Fq.zRel(i) = dz
                End If
            Next i

            Dim logsum As Double

            '******** Abstand **********
            '# Berechnung von 1dB SHIFT
            Dim temp As Double
            For t = 1 To 8
                temp += 10 ^ (0.1 * Fq.OktavReferenz(t))
            Next
            If temp > 1 Then logsum = 10 * Log10(temp)

            Fq.OktavReferenz(0) = logsum 'neuen A-bewerteten Wert sichern

            '******** Abstand Ende**********

            Dim gewicht As Double
            Dim L_Korr_D As Double

            L_Korr_D = Fq.SR
            If Not Setup.SoundReduction Then
                L_Korr_D = 0
            End If

            gewicht = Fq.KI + Fq.KT - L_Korr_D

            Fq.NormD = Fq.LwDay + gewicht + Fq.TEdB_D + Fq.KO_W - logsum
            Fq.NormE = Fq.LwEvening + gewicht + Fq.TEdB_E + Fq.KO_W - logsum
            Fq.NormN = Fq.LwNight + gewicht + Fq.TEdB_N + Fq.KO_W - logsum

            HelpFqList.Add(Fq)
            If Not MessageList.LayerNameList.ContainsKey(Fq.LayerName) Then
                MessageList.LayerNameList.Add(Fq.LayerName, "HorizontalAreaSource; " & Fq.LayerName)
            End If

        Catch ex As Exception
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
            'ignore all following 
        End Try

    End Sub


    ''' <summary>
    ''' Same preparation as SetHAreaObject for a park area polygon, collected in HelpParkList; only
    ''' the Norm values differ.
    ''' </summary>
    Sub SetParkObject(ByVal PO As HAreaO, ByVal Z1_Rel As Double, ByVal Z1_Abs As Double)
        If PO.Status = -1 Then Exit Sub
        Dim NumStp, t, i, NullTest As Integer, pRef, dz As Double

        PO.StpZahl = PO.x1.Length
        NumStp = PO.StpZahl - 1

        If NumStp < 2 Then
            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (not a polygon element)", PO.LayerName, PO.UID))
            Exit Sub
        End If

        NullTest = SetMIN_MAX(PO.x1, PO.y1)

        If NullTest < 1 Then
            AddMessage(NullTest, PO.LayerName, PO.UID)
            Exit Sub
        End If

        Try

            If PO.USE_POINT_Z = False Then ReDim PO.zAbs(NumStp)
            ReDim PO.zRel(NumStp)
            PO.No = HelpParkList.Count
            If PO.USE_TE = False Then
                PO.USE_TE = True
                PO.TE_D = RefTime_Indu_D * 60
                PO.TE_E = RefTime_Indu_E * 60
                PO.TE_N = RefTime_Indu_N * 60
            End If

            ZeitBewertungIndu(PO.USE_TE, PO.TE_D, PO.TE_E, PO.TE_N, PO.TEdB_D, PO.TEdB_E, PO.TEdB_N)
            If PO.TE_D > RefTime_Indu_D * 60 Or PO.TE_E > RefTime_Indu_E * 60 Or PO.TE_N > RefTime_Indu_N * 60 Then
                MessageList.AddMessage(New RKern_Messages.Info("Error: The operating time can't be longer than the referenz time! Use Num Add. or Number to correct it.", PO.LayerName, PO.UID))
            End If

            '## Invalid Spectrum
            Dim InputSpectrumStatus As Double = 0

            For t = 1 To 8
                InputSpectrumStatus += PO.OktavReferenz(t)
            Next
            If InputSpectrumStatus = -1600 Then MessageList.AddMessage(New RKern_Messages.Info("Invalid Spectrum", PO.LayerName, PO.UID))

            PointOnBridge(-1, PO.x1(0), PO.y1(0), PO.Bridge)
            If PO.USE_POINT_Z Then
                PO.Is_Abs = True
            Else
                dz = Z1_Rel
                If Z1_Abs > 0 Then PO.Is_Abs = True
            End If

            GelandeHohe(PO.Is_Abs, PO.x1(0), PO.y1(0), PO.Bridge, pRef)
            '####################################
            '### Überprüfung auf Höhenversätze###
            '####################################
            For i = 0 To PO.StpZahl - 1
                If PO.USE_POINT_Z Then
                    PO.zRel(i) = PO.zAbs(i) - pRef
                    PO.zAbs(i) = PO.zAbs(i)
                ElseIf PO.Is_Abs Then
                    PO.zAbs(i) = Z1_Abs
                    PO.zRel(i) = Z1_Abs - pRef
                Else
                    PO.zAbs(i) = dz + pRef
                    PO.zRel(i) = dz
                End If
            Next i

            Dim logsum As Double

            '******** Abstand **********
            '# Berechnung von 1dB SHIFT
            Dim temp As Double
            For t = 1 To 8
                temp += 10 ^ (0.1 * PO.OktavReferenz(t))
            Next
            If temp > 1 Then logsum = 10 * Log10(temp)

            PO.OktavReferenz(0) = logsum 'neuen A-bewerteten Wert sichern

            '******** Abstand Ende**********

            Dim gewicht As Double
            Dim L_Korr_D As Double

            L_Korr_D = PO.SR
            If Not Setup.SoundReduction Then
                L_Korr_D = 0
            End If

            ' gewicht is formed as for the other sources, but each Norm below adds a fixed 36.2
            ' that the other Set methods do not.
            gewicht = PO.KI + PO.KT - L_Korr_D

            'Filtert die stille nacht raus 

            PO.NormD = PO.LwDay + gewicht + PO.TEdB_D + PO.KO_W - logsum + 36.2
            ' A period level of exactly 0 counts as no activity: the Norm for that period is
            ' forced to -200 whatever the other terms are, and evening and night follow the same
            ' rule.
            If PO.LwDay = 0 Then PO.NormD = -200

            PO.NormE = PO.LwEvening + gewicht + PO.TEdB_E + PO.KO_W - logsum + 36.2
            If PO.LwEvening = 0 Then PO.NormE = -200

            PO.NormN = PO.LwNight + gewicht + PO.TEdB_N + PO.KO_W - logsum + 36.2
            If PO.LwNight = 0 Then PO.NormN = -200

            HelpParkList.Add(PO)
            If Not MessageList.LayerNameList.ContainsKey(PO.LayerName) Then
                MessageList.LayerNameList.Add(PO.LayerName, "Park; " & PO.LayerName)
            End If

        Catch ex As Exception
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
            'ignore all following 
        End Try

    End Sub

End Class
