' Computes noise levels at an immission point held in the shared fields IP11X, IP11Y, IP11hAbs and
' IP11hRel. IPCalc sets that point, runs whichever road, rail and industry calculations have
' sources, and turns their summed energies into day, evening, night, day-evening and
' day-evening-night levels. HAreaCalc handles one industrial area polygon: it cuts the polygon
' with rings of growing radius around the point, then hands each piece inside the polygon to
' FreieAusbreit as a line source. After that it sorts the per-source results and sums them.
' CalcVGrid calls IPCalc for a stack of heights along each vertical section and writes the levels
' to an XML file. Both entry points reset the shared result arrays before they use them.
Imports Main = Rechenkern

Partial Public Class RKern

#Region "Variables"
    '************************************************************************************************************************
    'Allgemeine Objekte
    '************************************************************************************************************************

    '-------------------------------------------------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------------------------------------------------
    'Quelobjekte
    '-------------------------------------------------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------------------------------------------------
    '---------------------------------------------------------------------------------
    '------------------------------------------------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------------------------------------------------
    'IP-Daten
    '-------------------------------------------------------------------------------------------------------------------------

#End Region

#Region "IndustrieAreal"
    ''' <summary>
    ''' Rasterberechnung nach ISO 9613 oder VDI2714
    ''' </summary>
    ''' <param name="HPArea">Arealobjekt für Slitzung</param>
    ''' <param name="RI">Ref vereinfachung</param>
    ''' <param name="QuellArt">Tag nacht oder beides</param>
    ''' <remarks></remarks>
    Friend Sub HAreaCalc(ByVal HPArea As HAreaO, ByVal RI As Integer, ByVal QuellArt As QArt_Enum)
        Dim NSeg, NSegAct As Integer
        Dim p1, p2, p3 As Geometrie.Coord
        Dim Pi11, z As Double
        Dim i, j, IAngzahl As Integer
        Dim ANfang, AEnde As Double
        Dim Abergang As Double
        Dim SchnittP As Geometrie.Coord
        Dim schnittx, schnitty As Double
        ' MinDisAbs and maxdisAbs end up as the smallest and largest contour x, and mindis and
        ' maxdisY as the smallest and largest contour y. maxdis holds the distance from the point
        ' to the farthest vertex.
        Dim mindis, MinDisAbs, maxdis, maxdisAbs, maxdisY As Double
        Dim indexmin, indexmax As Integer
        Dim Kontur_x() As Double
        Dim Kontur_y() As Double
        Dim L_Knoten() As Geometrie.Coord
        Dim R_Knoten() As Geometrie.Coord
        Dim SchnittZ As Integer
        Dim occ As Boolean
        Dim SchnittFlag As Boolean
        Dim occ_In, occ_Act As Integer
        Dim X() As Double
        Dim Y() As Double
        Dim SpanAusdehnung As Double
        Dim MinStrecke As Double
        Dim Strecke As Double
        Dim NSegOrgin As Integer
        Dim Segment() As Geometrie.Segment
        '--------------------------------------------------------------------------------------
        lftIndex = 0
        '--------------------------------------------------------------------------------------
        AbarLoga = 0.0#
        AgrLoga = 0.0#
        AtmLoga = 0.0#
        LwReLoga = 0.0#
        CmetDayLoga = 0.0#
        CmetEveningLoga = 0.0#
        CmetNightLoga = 0.0#
        AdivLoga = 0.0#
        ''--------------------------------------------------------------------------------------
        ReDim LALogaInd_1Q_Okt_AlleAb_D(8)
        ReDim LALogaInd_1Q_Okt_AlleAb_E(8)
        ReDim LALogaInd_1Q_Okt_AlleAb_N(8)
        ''--------------------------------------------------------------------------------------
        ReDim LogaRInd_1Q_Okt_AlleAb_D(8)
        ReDim LogaRInd_1Q_Okt_AlleAb_E(8)
        ReDim LogaRInd_1Q_Okt_AlleAb_N(8)
        ''--------------------------------------------------------------------------------------
        ReDim LogaMRInd_1Q_Okt_AlleAb_D(8)
        ReDim LogaMRInd_1Q_Okt_AlleAb_E(8)
        ReDim LogaMRInd_1Q_Okt_AlleAb_N(8)
        ''--------------------------------------------------------------------------------------
        LAbschnittGes = 0.0#
        ''--------------------------------------------------------------------------------------
        'Verarbeitung in Einzelsegmente
        ''--------------------------------------------------------------------------------------
        '**************************************************************************************
        For dummy = 1 To 8
            OktavReferenz(dummy) = HPArea.OktavReferenz(dummy)
        Next
        '**************************************************************************************
        If HPArea.StpZahl > 0 Then ' Es gibt Knoten
            ' L_Knoten keeps the vertices for the fallback at the end of the ring loop, where the
            ' contour edges themselves are used as line sources.
            ReDim L_Knoten(HPArea.StpZahl * 2)
            ReDim R_Knoten(HPArea.StpZahl * 2)
            ReDim Kontur_x(HPArea.StpZahl)
            ReDim Kontur_y(HPArea.StpZahl)

            For i = 0 To HPArea.StpZahl - 1
                '........................................................................................
                L_Knoten(i).X = HPArea.x1(i)
                L_Knoten(i).Y = HPArea.y1(i)
                '........................................................................................
            Next i
            '----------------------------------------------------------------------------------------
            NSegAct = 0
            ' NSegAct ends equal to StpZahl and is the vertex count used by all contour loops
            ' below.
            For i = 0 To HPArea.StpZahl - 1
                '........................................................................................
                Kontur_x(i) = HPArea.x1(i)
                Kontur_y(i) = HPArea.y1(i)
                NSegAct = NSegAct + 1
                '.........................................................................................
            Next i
            '----------------------------------------------------------------------------------------
            Pi11 = 0.0#
            Teil05Flag = False
            occ = False
            If HPArea.StpZahl > 0 Then ' Kontur vorhanden
                ReDim Kontur_x(HPArea.StpZahl)
                ReDim Kontur_y(HPArea.StpZahl)
                NSegAct = 0
                For i = 0 To HPArea.StpZahl - 1
                    '.................................................................................
                    Kontur_x(i) = HPArea.x1(i)
                    Kontur_y(i) = HPArea.y1(i)
                    NSegAct = NSegAct + 1
                    '.................................................................................
                Next i
                '---------------------------------------------------------------------------
                MinStrecke = Double.MaxValue
                maxdis = Double.MinValue
                MinDisAbs = Double.MaxValue
                maxdisAbs = Double.MinValue
                mindis = Double.MaxValue
                indexmin = 0
                ' indexmin and indexmax are the vertices with the smallest and largest x. On ties
                ' the earlier vertex is kept, because the comparisons are strict.
                For i = 0 To NSegAct - 1
                    '........................................................................
                    If Kontur_x(i) < MinDisAbs Then
                        MinDisAbs = Kontur_x(i)
                        indexmin = i
                    End If
                    If Kontur_x(i) > maxdisAbs Then
                        maxdisAbs = Kontur_x(i)
                        indexmax = i
                    End If
                    If Kontur_y(i) < mindis Then
                        mindis = Kontur_y(i)
                    End If
                    If Kontur_y(i) > maxdisY Then
                        maxdisY = Kontur_y(i)
                    End If
                Next
                '---------------------------------------------------------------------------
                p3.X = IP11X
                p3.Y = IP11Y
                For i = 0 To NSegAct - 2
                    '........................................................................
                    P11.X = Kontur_x(i)
                    P11.Y = Kontur_y(i)
                    P22.X = Kontur_x(i + 1)
                    P22.Y = Kontur_y(i + 1)
                    Geometrie.FindClosestPointOnLineSegment(p3, P11, P22, P33)
                    z = Geometrie.Dist(IP11X, IP11Y, P33.X, P33.Y)
                    If z < MinStrecke Then
                        MinStrecke = z
                    End If
                Next
                '.........................................................................
                For i = 0 To NSegAct - 1
                    '.........................................................................
                    z = Geometrie.Dist(IP11X, IP11Y, Kontur_x(i), Kontur_y(i))
                    If z > maxdis Then maxdis = z
                    '........................................................................
                Next
                '---------------------------------------------------------------------------
                Dim NordRichtung As New Geometrie.Vector_3D
                Dim EckRichtung As New Geometrie.Vector_3D
                Dim newstartgrad As Double
                Dim newstartgradD As Double
                Dim p As Double
                NordRichtung.X = 0.0
                NordRichtung.Y = 10.0
                NordRichtung.Z = 0.0

                EckRichtung.X = Kontur_x(indexmin) - IP11X
                EckRichtung.Y = Kontur_y(indexmin) - IP11Y
                EckRichtung.Z = 0.0
                ' A zero vector has no angle, so p keeps its previous value (zero on first use)
                ' when that vertex coincides with the point.
                If ((EckRichtung.X <> 0.0) Or (EckRichtung.Y <> 0.0)) Then
                    p = Geometrie.Vector3Angle(NordRichtung, EckRichtung)
                End If
                newstartgrad = Geometrie.Degrees(p)
                '---------------------------------------------------------------------------
                EckRichtung.X = Kontur_x(indexmax) - IP11X
                EckRichtung.Y = Kontur_y(indexmax) - IP11Y
                EckRichtung.Z = 0.0
                If ((EckRichtung.X <> 0.0) Or (EckRichtung.Y <> 0.0)) Then
                    p = Geometrie.Vector3Angle(NordRichtung, EckRichtung)
                End If
                newstartgradD = Geometrie.Degrees(p)
                '---------------------------------------------------------------------------
                If Math.Abs(newstartgradD - newstartgrad) > 1.0 Then
                    IAngzahl = 3 * CInt((360.0 / Math.Abs(newstartgradD - newstartgrad)))
                Else
                    IAngzahl = 32 'wegen DBTolerance
                End If
                If IAngzahl > 32 Then IAngzahl = 32
                ' Rings always cover the full circle from 0 to 360 degrees; pieces away from the
                ' area are dropped later by the bounding-box and inside tests.
                ANfang = 0
                AEnde = 360
                '-------------------------------------------------------------------------------------------------------
                'Start Entfernung und Schrittweitenzahl festlegen größerer Abstand alle 10 m Veränderung Abstand
                '-------------------------------------------------------------------------------------------------------
                Abergang = MinStrecke
                Dim Egeba As Double
                Dim Anfa As Double
                ' A zero MinStrecke (point on the contour) is replaced by 1 so the logarithm stays
                ' defined.
                Egeba = 11 + BewSchw * Math.Log10(If(MinStrecke > 0.0#, MinStrecke, 1.0#))
                Anfa = 11 + BewSchw * Math.Log10(maxdis)
                Dim abba As Double
                abba = (Anfa - Egeba) * 2.0 'Laute ausbreitung
                'Log ausbreitung feststellen
                If Setup.DBTolerance = 0 Then
                    If abba < 10 Then
                        abba = 10
                    End If
                End If

                abba = (maxdis - MinStrecke) / abba
                Abergang = MinStrecke + abba

                ' The first radius is never below 1 m.
                If Abergang < 1.0 Then
                    Abergang = 1.0#
                End If
                ' occ_In = 4 marks a point within the contour, as in the tests below. The first
                ' ring is then put at 2 m, so the part of the area around the point is taken
                ' first.
                Geometrie.INSIDE(Kontur_x, Kontur_y, NSegAct, IP11X, IP11Y, occ_In)
                If occ_In = 4 Then
                    Abergang = 2.0# 'Dadurch wird der Punkt in der Mitte der Fläche als erstes gebildet.
                End If
                '-------------------------------------------------------------------------------------------------------
                Do 'Durchlauf der sektorweisen Aufteilung mit Entfernung
                    '-------------------------------------------------------------------------------------------------------
                    ' Einteilung in IAngzahl Rechteckflächen ausgehend vom IP
                    ' Ausgabe in RecktFläche X,Y Knoten Adressen 1-12
                    '-------------------------------------------------------------------------------------------------------
                    ReDim Segment(IAngzahl + 1)
                    Vieleck_Segment(IAngzahl, ANfang, AEnde, Abergang, IP11X, IP11Y, NSeg, Segment)
                    Abergang = Abergang + abba
                    ' Pieces lying wholly beyond one side of the contour's bounding box cannot
                    ' meet the area. They are marked by setting X1 to 9999999, and every later
                    ' pass checks that value to skip them.
                    For i = 0 To NSeg - 1
                        '------------------------------------------------------------------------------------------
                        If Segment(i).X1 < MinDisAbs And Segment(i).X2 < MinDisAbs Then
                            Segment(i).X1 = 9999999
                        ElseIf Segment(i).X1 > maxdisAbs And Segment(i).X2 > maxdisAbs Then
                            Segment(i).X1 = 9999999
                        ElseIf Segment(i).Y1 < mindis And Segment(i).Y2 < mindis Then
                            Segment(i).X1 = 9999999
                        ElseIf Segment(i).Y1 > maxdisY And Segment(i).Y2 > maxdisY Then
                            Segment(i).X1 = 9999999
                        End If
                        '------------------------------------------------------------------------------------------
                    Next
                    '-----------------------------------------------------------------------------------------------
                    For j = 0 To NSeg - 1
                        '-----------------------------------------------------------------------------------------
                        ReDim Segment(j).XS(NSegAct)
                        ReDim Segment(j).YS(NSegAct)
                        If Segment(j).X1 = 9999999 Then GoTo label2
                        '-----------------------------------------------------------------------------------------
                        'Kontur

                        SchnittZ = 0

                        ' Each edge between consecutive vertices is tested. Intersection points
                        ' are stored in edge order, not in order along the piece.
                        For i = 0 To NSegAct - 2
                            '.........................................................................................
                            SchnittFlag = Geometrie.SegmentsIntersect(Segment(j).X1, Segment(j).Y1, Segment(j).X2, Segment(j).Y2, Kontur_x(i), Kontur_y(i), Kontur_x(i + 1), Kontur_y(i + 1), schnittx, schnitty)
                            If SchnittFlag = True Then
                                Segment(j).XS(SchnittZ) = schnittx
                                Segment(j).YS(SchnittZ) = schnitty
                                SchnittZ = SchnittZ + 1
                            End If
                            '.........................................................................................
                        Next i
                        Segment(j).Schnittzahl = SchnittZ
' Marked pieces also reach this label, so their XAb arrays exist too; the arrays get two slots
' beyond the intersection count.
label2:
                        ReDim Segment(j).XAb1(Segment(j).Schnittzahl + 2)
                        ReDim Segment(j).YAb1(Segment(j).Schnittzahl + 2)
                        ReDim Segment(j).XAb2(Segment(j).Schnittzahl + 2)
                        ReDim Segment(j).YAb2(Segment(j).Schnittzahl + 2)
                    Next j
                    ' Each piece is classified by its intersection count, and only its parts
                    ' inside the contour are kept as start/end pairs in XAb1/YAb1 and XAb2/YAb2.
                    ' NSegOrgin counts those parts.
                    For j = 0 To NSeg - 1
                        '-----------------------------------------------------------------------------------------
                        NSegOrgin = 0
                        If Segment(j).X1 = 9999999 Then GoTo label3
                        '-----------------------------------------------------------------------------------------
                        'Schnitt Ortung
                        '-----------------------------------------------------------------------------------------
                        ' Typ 1 1 Schnittpunkt Typ 2 Spitze Typ 3 2 Schnittpunkte Typ 4 Wert Ganz innerhalb oder aussserhanlb

                        Select Case Segment(j).Schnittzahl
                            ' With no intersection the piece is wholly inside or wholly outside,
                            ' so testing its start point decides it.
                            Case 0 ' Typ 4
                                Geometrie.INSIDE(Kontur_x, Kontur_y, NSegAct, (Segment(j).X1), (Segment(j).Y1), occ_In)
                                If occ_In <> 4 Then
                                    Segment(j).X1 = 9999999
                                Else ' Wert Punkt ganz drinnen
                                    Segment(j).XAb1(NSegOrgin) = Segment(j).X1
                                    Segment(j).YAb1(NSegOrgin) = Segment(j).Y1
                                    Segment(j).XAb2(NSegOrgin) = Segment(j).X2
                                    Segment(j).YAb2(NSegOrgin) = Segment(j).Y2
                                    NSegOrgin = NSegOrgin + 1
                                End If
                                '-----------------------------------------------------------------------------------------------
                            Case 1
                                'Punkte Tan Bereich
                                Geometrie.INSIDE(Kontur_x, Kontur_y, NSegAct, (Segment(j).X1), (Segment(j).Y1), occ_In)
                                If occ_In <> 4 Then
                                    Geometrie.INSIDE(Kontur_x, Kontur_y, NSegAct, (Segment(j).X2), (Segment(j).Y2), occ_Act)
                                End If
                                'Punkte innerhalb an Abstand überprüfen
                                If occ_In = 4 Then
                                    Segment(j).XAb2(NSegOrgin) = Segment(j).XS(0)
                                    Segment(j).YAb2(NSegOrgin) = Segment(j).YS(0)
                                    Segment(j).XAb1(NSegOrgin) = Segment(j).X1
                                    Segment(j).YAb1(NSegOrgin) = Segment(j).Y1
                                    NSegOrgin = NSegOrgin + 1  ' Vektor
                                    Segment(j).Schnittzahl = NSegOrgin
                                Else
                                    Segment(j).XAb2(NSegOrgin) = Segment(j).XS(0)
                                    Segment(j).YAb2(NSegOrgin) = Segment(j).YS(0)
                                    Segment(j).XAb1(NSegOrgin) = Segment(j).X2
                                    Segment(j).YAb1(NSegOrgin) = Segment(j).Y2
                                    NSegOrgin = NSegOrgin + 1  ' Vektor
                                    Segment(j).Schnittzahl = NSegOrgin
                                End If
                                '------------------------------------------------------------------------------------------------------------------
                            Case Is >= 2
                                '-----------------------------------------------------------------------------------------------
                                ReDim X(Segment(j).Schnittzahl + 2)
                                ReDim Y(Segment(j).Schnittzahl + 2)
                                X(0) = Segment(j).X1
                                Y(0) = Segment(j).Y1
                                X(Segment(j).Schnittzahl + 1) = Segment(j).X2
                                Y(Segment(j).Schnittzahl + 1) = Segment(j).Y2
                                For k As Integer = 0 To Segment(j).Schnittzahl - 1
                                    '..................................................................................................
                                    ' LP und RP Array
                                    X(k + 1) = Segment(j).XS(k)
                                    Y(k + 1) = Segment(j).YS(k)
                                    '.................................................................................................
                                Next
                                Array.Sort(X, Y, 0, Segment(j).Schnittzahl + 2)
                                '-----------------------------------------------------------------------------------------------
                                '-----Kurzabstand innerhalb der Industrie wird festgehalten
                                For st_zahl = 0 To Segment(j).Schnittzahl

                                    p1.X = X(st_zahl)
                                    p1.Y = Y(st_zahl)
                                    p2.X = X(st_zahl + 1)
                                    p2.Y = Y(st_zahl + 1)

                                    SchnittP = Geometrie.MidLine(p1, p2)

                                    Geometrie.INSIDE(Kontur_x, Kontur_y, NSegAct, SchnittP.X, SchnittP.Y, occ_In)
                                    If occ_In = 4 Then
                                        Segment(j).XAb1(NSegOrgin) = X(st_zahl)
                                        Segment(j).YAb1(NSegOrgin) = Y(st_zahl)
                                        Segment(j).XAb2(NSegOrgin) = X(st_zahl + 1)
                                        Segment(j).YAb2(NSegOrgin) = Y(st_zahl + 1)
                                        NSegOrgin = NSegOrgin + 1  ' Vektor
                                        Segment(j).Schnittzahl = NSegOrgin
                                    End If
                                Next st_zahl
                                '------------------------------------------------------------------------------------------------
                        End Select
                        ' From here on Schnittzahl holds the number of kept inside parts, not the
                        ' intersection count, for the source loop below.
                        Segment(j).Schnittzahl = NSegOrgin
label3:
                    Next j
                    '---------------------------------------------------------------------------------------------------
                    For j = 0 To NSeg - 1

                        If Segment(j).X1 = 9999999 Then GoTo Littlelabel
                        '--------------------------------------------------------------------------------------
                        'Schallausbreitung Schalldruck aufsummierung nach Abstand bei unterschiedlichen Schwerpunkten

                        For Ke = 0 To Segment(j).Schnittzahl - 1
                            '.....................................................................................
                            Strecke = Geometrie.Dist(Segment(j).XAb1(Ke), Segment(j).YAb1(Ke), Segment(j).XAb2(Ke), Segment(j).YAb2(Ke))
                            FreieAusbreit(LArt_Enum.Indu, QuellArt, HPArea.LwDay, HPArea.LwNight, RI, 0, Strecke, Segment(j).XAb1(Ke), Segment(j).YAb1(Ke), Segment(j).XAb2(Ke), Segment(j).YAb2(Ke))
                        Next
                        occ = True
                        '-------------------------------------

Littlelabel:

                    Next j
                    '------------------
                    If occ = False AndAlso Abergang > maxdis Then
                        For Ke = 0 To HPArea.StpZahl - 2
                            'Freie Ausbreitung da Punkte weg
                            Strecke = Geometrie.Dist(L_Knoten(Ke).X, L_Knoten(Ke).Y, L_Knoten(Ke + 1).X, L_Knoten(Ke + 1).Y)
                            FreieAusbreit(LArt_Enum.Indu, QuellArt, HPArea.LwDay, HPArea.LwNight, RI, 0, Strecke, L_Knoten(Ke).X, L_Knoten(Ke).Y, L_Knoten(Ke + 1).X, L_Knoten(Ke + 1).Y)
                            SpanAusdehnung = 10 * Math.Log10((LsFreiLogaGes_N))
                        Next
                    End If

                Loop Until Abergang > maxdis
                '--------------------------------------------------------------------------------------------------------
            End If
            ' With a tolerance set, the first lftIndex sub-source levels for day and night are
            ' sorted ascending, with their original indices carried along, before AusbreitToleranz
            ' uses them.
            If Setup.DBTolerance > 0.0# Then
                Array.Sort(QuellenSubPegel_D, QuellenSubOrigI_D, 0, lftIndex)
                Array.Sort(QuellenSubPegel_N, QuellenSubOrigI_N, 0, lftIndex)
            End If
            AusbreitToleranz(LArt_Enum.Indu, -1, QuellArt)

            ' The area's summed result is then formed with its status and the day, evening and
            ' night norm values.
            SumIPegelIndu(HPArea.Status, RI, QuellArt, HPArea.NormD, HPArea.NormE, HPArea.NormN)
        End If
    End Sub
#End Region


#Region "Immissionsrechnung"
    ''' <summary>
    ''' Berechnung des Immissionspunktes an Koordianten
    ''' </summary>
    ''' <param name="X_IP">X Koordinate</param>
    ''' <param name="Y_IP">Y-Koordinate</param>
    ''' <param name="Z_IP">Z-Koordinate</param>
    ''' <param name="IsAbs">Höhe relativ-Absolut</param>
    ''' <param name="WriteResult">ErgebnisdateiSchreiben</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IPCalc(ByVal X_IP As Double, ByVal Y_IP As Double, ByVal Z_IP As Double, Optional ByVal IsAbs As Boolean = False, Optional ByVal WriteResult As Boolean = False) As IPCalcResults
        ' Level fields are only set when their energy sum is positive; otherwise they keep the
        ' value IP starts with.
        Dim IP As IPCalcResults
        '###############################################################################
        'Anpassung Ergebnisse RLS/Industrie Anschreiben (da erste Rechnung alte Daten hat)
        '###############################################################################
        ReDim ErgebnisPegelRLS_Day(MaxIDRLS) 'Einzelpunktdaten nach RLS Tag
        ReDim ErgebnisPegelRLS_Evening(MaxIDRLS) 'Einzelpunktdaten nach RLS Abend
        ReDim ErgebnisPegelRLS_Night(MaxIDRLS) 'Einzelpunktdaten nach RLS Nacht
        ReDim ErgebnisPegelS03_Day(MaxIDS03) 'Einzelpunktdaten nach S03 Tag
        ReDim ErgebnisPegelS03_Evening(MaxIDS03) 'Einzelpunktdaten nach Abend
        ReDim ErgebnisPegelS03_Night(MaxIDS03) 'Einzelpunktdaten nach S03 Nacht
        ReDim ErgebnisPegelIndu(MaxIDIndu) 'Einzelpunktdaten nach Industriebereich
        For RI = 0 To MaxIDIndu
            ReDim ErgebnisPegelIndu(RI).DeltaL(8)
        Next
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''


        IP.LandUse = ""
        ' The road, rail and industry calculations read the point from these shared fields.
        IP11X = X_IP
        IP11Y = Y_IP
        ' Both heights are kept. Example: a relative input of 4 on terrain at 100 gives IP11hAbs
        ' 104 and IP11hRel 4. An absolute input of 104 on the same terrain gives IP11hRel 4.
        If IsAbs = False Then
            Dim AbsHIP As Double
            GelandeHohe(False, IP11X, IP11Y, -1, AbsHIP)
            IP11hAbs = Z_IP + AbsHIP
            IP11hRel = Z_IP
        Else
            IP11hAbs = Z_IP
            GelandeHohe(False, IP11X, IP11Y, -1, IP11hRel)
            IP11hRel = Z_IP - IP11hRel
        End If
        IPNr = 0
        ' PrufZuschlag receives ZUFlag and IP.LandUse only under the two TA Lärm industry methods,
        ' when land uses exist and penalties are not avoided. AvoidPenalty forces the flag to 0.
        ZUFlag = 1 'Aufruf des Zuschlags
        If (Setup.RegIndu = Main.Industry.TALaerm_ISO9613 Or Setup.RegIndu = Main.Industry.TALearm_VDI2714) AndAlso Setup.AvoidPenalty = False Then
            If LanduseAnzahl > 0 Then
                PrufZuschlag(ZUFlag, IP.LandUse)
            End If
        End If
        If Setup.AvoidPenalty = True Then
            ZUFlag = 0
        End If
        '-------------------------------------------------------------------------------------------------------------
        ' Voxel Berechnung den IP Reflexionen'
        '-------------------------------------------------------------------------------------------------------------
        If Setup.RefZahl > 0 Then
            VoxelReflexionIP()
        End If
        '-------------------------------------------------------------------------------------------------------------
        If RoadAnzahl > 0 Then
            lftIndex = 0
            RoadCalc(False)
        End If
        '-------------------------------------------------------------------------------------------------------------
        If RailAnzahl > 0 Then
            lftIndex = 0
            If Setup.RegRail = Main.RailRoad.SCHALL03_14 Then
                RailCalc_14(False)
            Else
                RailCalc(False)
            End If

        End If
        '---------------------------------------------------------------------------------------------------------------------
        ' Aufruf der Berechnung Industrie
        '-------------------------------------------------------------------------------------------------------------------
        If InduAnzahl > 0 Then
            lftIndex = 0
            InduCalc(WriteResult)
        End If
        '-------------------------------------------------------------------------------------------------------------------
        IP.LeqGes = LogaInd_AlleQ_D + LogaRoad_AlleQ_D + LogaRail_AlleQ_D
        If IP.LeqGes > 0.0# Then IP.LeqDGes = 10.0# * Math.Log10(IP.LeqGes) + DemoDelta
        IP.LeqGes = LogaInd_AlleQ_E + LogaRoad_AlleQ_E + LogaRail_AlleQ_E
        If IP.LeqGes > 0.0# Then IP.LeqEGes = 10.0# * Math.Log10(IP.LeqGes) + DemoDelta
        IP.LeqGes = LogaInd_AlleQ_N + LogaRoad_AlleQ_N + LogaRail_AlleQ_N
        If IP.LeqGes > 0.0# Then IP.LeqNGes = 10.0# * Math.Log10(IP.LeqGes) + DemoDelta
        IP.LeqGes = LogaInd_AlleQ_DE + LogaRoad_AlleQ_DE + LogaRail_AlleQ_DE
        If IP.LeqGes > 0.0# Then IP.LeqDEGes = 10.0# * Math.Log10(IP.LeqGes) + DemoDelta
        IP.LeqGes = LogaInd_AlleQ_DEN + LogaRoad_AlleQ_DEN + LogaRail_AlleQ_DEN
        If IP.LeqGes > 0.0# Then IP.LeqDENGes = 10.0# * Math.Log10(IP.LeqGes) + DemoDelta
        '---------------------------------------------------------------------------------------------------------------------
        'Ausgabe in Ergebnisdatei
        '---------------------------------------------------------------------------------------------------------------------
        If WriteResult Then
            ErgDateiEp = Setup.ResultNameOext + "_Res.xml"
            ErgTab.SaveResults(ErgDateiEp, Setup._changeculture, Setup.ProjectName)
        End If
        IPCalc = IP
    End Function

    ''' <summary>
    ''' Computes a vertical noise grid. Each VGrid object is a line between two points, split into
    ''' columns VGrid_Width wide, and each column is evaluated at heights VGrid_Width apart from the
    ''' object's top down to the terrain. All levels go to the XML file at Path.
    ''' </summary>
    Public Sub CalcVGrid(ByVal Path As String, ByVal VGrid_Width As Double)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        ReDim ErgebnisPegelRLS_Day(MaxIDRLS) 'Einzelpunktdaten nach RLS Tag
        ReDim ErgebnisPegelRLS_Evening(MaxIDRLS) 'Einzelpunktdaten nach RLS Abend
        ReDim ErgebnisPegelRLS_Night(MaxIDRLS) 'Einzelpunktdaten nach RLS Nacht
        ReDim ErgebnisPegelS03_Day(MaxIDS03) 'Einzelpunktdaten nach S03 Tag
        ReDim ErgebnisPegelS03_Evening(MaxIDS03) 'Einzelpunktdaten nach Abend
        ReDim ErgebnisPegelS03_Night(MaxIDS03) 'Einzelpunktdaten nach S03 Nacht
        ReDim ErgebnisPegelIndu(MaxIDIndu) 'Einzelpunktdaten nach Industriebereich
        For RI = 0 To MaxIDIndu
            ReDim ErgebnisPegelIndu(RI).DeltaL(8)
        Next
        Dim Cnt As Integer = 0
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim iAnzahlLHs As Integer
        Dim jbalken As Integer
        Dim builderd, buildere, buildern, builderde, builderden As System.Text.StringBuilder
        Dim height, AktHeight, GelHoehe As Double
        Dim TopId As Integer
        Dim IP As IPCalcResults
        Dim Xal, yal, xar, yar, Hoehe As Double
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        Dim CaltimeGauge As New HighSpeedTimeGauge
        Dim xmlWriterSetup As New System.Xml.XmlWriterSettings
        xmlWriterSetup.Indent = True

        ' The culture is switched to the invariant culture so numbers written with ToString use a
        ' fixed format; the previous culture is restored only at the very end.
        Dim culture As String = My.Application.Culture.Name
        My.Application.ChangeCulture("")

        ' The root element VGrid holds the width and then one Schnitt element per section, each
        ' containing one Col element per column.
        Dim Vgird_xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(Path, xmlWriterSetup)
        '
        Vgird_xmlWriter.WriteStartDocument()
        Vgird_xmlWriter.WriteStartElement("VGrid")
        '
        If VGrid_Width <= 0.0# Then
            VGrid_Width = 2.0#
        End If
        '
        Vgird_xmlWriter.WriteElementString("VGrid_Width", VGrid_Width.ToString)
        '

        Dim MaxLoops As Integer = 0
        For gruppenidLoop As Integer = 0 To VGRidAnzahl - 1
            Hoehe = VGRidObject(gruppenidLoop).Laenge
            '
            MaxLoops += CInt(Hoehe / VGrid_Width) '
        Next
        '
        CaltimeGauge.Start()
        For gruppenidLoop As Integer = 0 To VGRidAnzahl - 1
            'läuft die Vegrid Anzahl ab
            Hoehe = VGRidObject(gruppenidLoop).Laenge
            AktHeight = VGRidObject(gruppenidLoop).z1Rel
            ' CInt rounds to nearest with ties to even: a 25 m section with width 2 gives 12.5,
            ' which rounds to 12 columns.
            iAnzahlLHs = CInt(Hoehe / VGrid_Width) ' Abstände messen ausgangspunkt bei 0 Höhe Anzahl der Befundpunkte
            Vgird_xmlWriter.WriteStartElement("Schnitt")
            Vgird_xmlWriter.WriteElementString("ZAbs", VGRidObject(gruppenidLoop).z1Abs.ToString)
            ' Only the first two points of the object define the section line.
            Xal = VGRidObject(gruppenidLoop).x1(0) 'Start Element
            yal = VGRidObject(gruppenidLoop).y1(0) 'Start Element
            xar = VGRidObject(gruppenidLoop).x1(1) 'End Element
            yar = VGRidObject(gruppenidLoop).y1(1) 'End Element
            '
            For i As Integer = 0 To iAnzahlLHs - 1
                'Loops die Anzahl
                '
                Cnt = Cnt + 1 'Progressbar erhöhen
                ' Progress is the share of columns done, and the estimate scales elapsed time by
                ' 100/progress. Example: 30 s at 25 percent gives 120 s.
                ProgressValue = Cnt / MaxLoops * 100 'Rechnen Progressbar anzahl einzelpkt der Prgress stand
                If ProgressValue > 100 Then
                    ProgressValue = 100
                End If
                SendEventProgress(ProgressValue) 'weitergeben an Gui das die Progresbar steigt alle 100
                SendEventMessage("Elapsed Time (s): " & CaltimeGauge.ElapsedTimeInSeconds.ToString) 'Laufzeit angeben
                If ProgressValue > 0 Then
                    SendEventMessage("Estimated Time (s): " & Math.Round(CaltimeGauge.ElapsedTimeInSeconds / ProgressValue * 100).ToString) 'Vorrausberechnete Zeit
                End If
                '
                Dim AktDelta As Double
                AktDelta = VGrid_Width / 2
                '
                Dim xImissMid As Double
                Dim yImissMid As Double
                Dim xmitterl As Double
                Dim ymitterl As Double
                Dim xmitterr As Double
                Dim ymitterr As Double
                '
                Geometrie.KoordInAbstand(i * VGrid_Width, Xal, yal, xar, yar, xImissMid, yImissMid, False) '
                Geometrie.KoordInAbstand(i * VGrid_Width - AktDelta, Xal, yal, xar, yar, xmitterl, ymitterl, False)
                Geometrie.KoordInAbstand(i * VGrid_Width + AktDelta, Xal, yal, xar, yar, xmitterr, ymitterr, False)
                ' Col holds the edge coordinates rounded to two decimals, the height count and the
                ' five level lists.
                Vgird_xmlWriter.WriteStartElement("Col")
                Vgird_xmlWriter.WriteElementString("xl", Math.Round(xmitterl, 2).ToString)
                Vgird_xmlWriter.WriteElementString("yl", Math.Round(ymitterl, 2).ToString)
                Vgird_xmlWriter.WriteElementString("xr", Math.Round(xmitterr, 2).ToString)
                Vgird_xmlWriter.WriteElementString("yr", Math.Round(ymitterr, 2).ToString)
                '

                GelandeHohe(False, xImissMid, yImissMid, -1, GelHoehe) 'Errechnete Geländehöhe
                TopId = (VGRidObject(gruppenidLoop).z1Abs - GelHoehe) / VGrid_Width 'Halbe Auflösung
                Vgird_xmlWriter.WriteElementString("z_anz", TopId.ToString)
                builderd = New System.Text.StringBuilder
                buildere = New System.Text.StringBuilder
                buildern = New System.Text.StringBuilder
                builderde = New System.Text.StringBuilder
                builderden = New System.Text.StringBuilder
                ' The For bound is read once when the loop starts, so the increment of TopId
                ' inside does not change the number of heights. z_anz was already written.
                For jbalken = 0 To TopId
                    If ExitCalculation = True Then Exit For
                    TopId = TopId + 1
                    height = VGRidObject(gruppenidLoop).z1Abs - jbalken * VGrid_Width
                    ' Each height is passed as absolute, so IPCalc derives the relative height
                    ' from the terrain; no result file is written per height.
                    IP = IPCalc(xImissMid, yImissMid, height, True)
                    ' Levels are rounded to two decimals and each is followed by a semicolon, top
                    ' height first.
                    builderd.Append(Math.Round(IP.LeqDGes, 2))
                    builderd.Append(";")
                    buildere.Append(Math.Round(IP.LeqEGes, 2))
                    buildere.Append(";")
                    buildern.Append(Math.Round(IP.LeqNGes, 2))
                    buildern.Append(";")
                    builderde.Append(Math.Round(IP.LeqDEGes, 2))
                    builderde.Append(";")
                    builderden.Append(Math.Round(IP.LeqDENGes, 2))
                    builderden.Append(";")
                Next
                Vgird_xmlWriter.WriteElementString("LeqD", builderd.ToString)
                Vgird_xmlWriter.WriteElementString("LeqE", buildere.ToString)
                Vgird_xmlWriter.WriteElementString("LeqN", buildern.ToString)
                Vgird_xmlWriter.WriteElementString("LeqDE", builderde.ToString)
                Vgird_xmlWriter.WriteElementString("LeqDEN", builderden.ToString)
                Vgird_xmlWriter.WriteEndElement()
                ' On cancel, the current column is still closed with the values gathered so far
                ' and the outer loops stop, so all end elements are written and the XML stays well
                ' formed.
                If ExitCalculation = True Then Exit For
            Next
            Vgird_xmlWriter.WriteEndElement()
            If ExitCalculation = True Then Exit For
        Next
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        SendEventProgress(100) 'Senden das die Progresbar auf 100 ist
        CaltimeGauge.Stop()
        BerechnungsZeit = CaltimeGauge.DurationInMilliSeconds 'Laufzeit der Berechnung
        RaiseEvent Message(Nothing, "Calculation time: " & Math.Round(CaltimeGauge.DurationInSeconds) & " s") 'Ausgabe der Rechenzeit
        Vgird_xmlWriter.WriteEndElement()
        Vgird_xmlWriter.WriteEndDocument()
        Vgird_xmlWriter.Close()
        ' KalkEnde runs before the culture is restored.
        KalkEnde()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        My.Application.ChangeCulture(culture)
    End Sub

#End Region
End Class
