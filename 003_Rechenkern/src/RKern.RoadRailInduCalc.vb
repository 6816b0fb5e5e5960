' Computes noise levels for road, rail and industrial sources as part of the RKern class. Each
' routine first zeroes shared accumulators, then passes every source segment to FreieAusbreit. If
' a dB tolerance is set, it sorts the collected sub-source levels together with their original
' indices, and only then calls AusbreitToleranz, so this order must be kept. Road and rail convert
' each source's summed energy to decibels, add its normalisation terms and pass day, evening and
' night values to SchreibErgTable. Industrial sources finish through InduErgebnisse, SumIPegelIndu
' or HAreaCalc, and any exception is logged and reported as False.
Option Strict Off
Option Explicit On

Imports Rechenkern.Konstanten
Imports RKM
Imports System.Math

Partial Class RKern

#Region "Declarations"


    'jeder Punkt hat ein Array mit 8 Oktavpegeln

#End Region

#Region "Scanline"
    ''' <summary>
    ''' Berechnet die Pegel aller Straßenquellen
    ''' </summary>    
    Friend Function RoadCalc(ByVal SchreibTab As Boolean) As Boolean
        ' The accumulators are shared members, so they are zeroed first; otherwise totals from an
        ' earlier call would carry into this one.
        Try
            LogaRoad_AlleQ_D = 0
            LogaRoad_AlleQ_E = 0
            LogaRoad_AlleQ_N = 0
            LogaRoad_AlleQ_DE = 0
            LogaRoad_AlleQ_DEN = 0
            LsFreiLogaGes_D = 0
            LsFreiLogaGes_N = 0
            For i = 0 To RoadAnzahl - 1
                ' A polyline with StpZahl points has StpZahl-1 segments, so s stops at StpZahl-2
                ' and s+1 is always the segment's end point; a road with fewer than two points
                ' adds nothing.
                For s = 0 To RoadObject(i).StpZahl - 2
                    FreieAusbreit(LArt_Enum.Straße, QArt_Enum.Linie, RoadObject(i).LmEDay, RoadObject(i).LmENight, i, s, RoadObject(i).l2D(s), RoadObject(i).x1L(s), RoadObject(i).y1L(s), RoadObject(i).x1L(s + 1), RoadObject(i).y1L(s + 1))
                    If RoadObject(i).StrBreite > 1 Then
                        ' A road wider than 1 gets a second line on its right-hand coordinates
                        ' (x1R/y1R) with the same emission values and segment length; narrower
                        ' roads use only the left line.
                        FreieAusbreit(LArt_Enum.Straße, QArt_Enum.Linie, RoadObject(i).LmEDay, RoadObject(i).LmENight, i, s, RoadObject(i).l2D(s), RoadObject(i).x1R(s), RoadObject(i).y1R(s), RoadObject(i).x1R(s + 1), RoadObject(i).y1R(s + 1))
                    End If
                Next
            Next
            'Sub-Quellen sortieren, falls ein Toleranzwert vorliegt
            If Setup.DBTolerance > 0 Then
                ' Array.Sort with keys and items sorts the first lftIndex levels in ascending
                ' order and moves the original indices along with them, so each sorted level can
                ' still be traced back to its sub-source.
                Array.Sort(QuellenSubPegel_D, QuellenSubOrigI_D, 0, lftIndex)
                Array.Sort(QuellenSubPegel_N, QuellenSubOrigI_N, 0, lftIndex)
            End If
            ' Runs after the optional sort, so it sees the sub-source arrays in sorted order
            ' whenever a tolerance is set.
            AusbreitToleranz(LArt_Enum.Straße, -1, QArt_Enum.Linie)
            'Ergebnisse
            If IPNr <> -1 Then
                Dim No As Integer
                Dim RDNi_D, RDNi_E, RDNi_N, Lr_D, Lr_E, Lr_N As Double
                For s = 0 To RoadAnzahl - 1
                    ' Result arrays are indexed by the road's No, while SchreibErgTable below is
                    ' given the loop position s.
                    No = RoadObject(s).No
                    ' Reset for each road, so a road with no energy in a period reports 0 dB plus
                    ' its Norm term and does not inherit the previous road's level.
                    Lr_D = 0 : Lr_E = 0 : Lr_N = 0
                    'Dauerschallpegel
                    If ErgebnisPegelRLS_Day(No).ILogaPegel > 0 Then
                        ' Converts the summed energy to a level; for example ILogaPegel = 100000
                        ' gives 10·log10(1e5) = 50 dB. Zero or negative sums skip the logarithm
                        ' and leave 0.
                        Lr_D = 10 * Log10(ErgebnisPegelRLS_Day(No).ILogaPegel)
                    End If
                    If ErgebnisPegelRLS_Evening(No).ILogaPegel > 0 Then
                        Lr_E = 10 * Log10(ErgebnisPegelRLS_Evening(No).ILogaPegel)
                    End If
                    If ErgebnisPegelRLS_Night(No).ILogaPegel > 0 Then
                        Lr_N = 10 * Log10(ErgebnisPegelRLS_Night(No).ILogaPegel)
                    End If

                    ' The level becomes the road's result after adding its Norm term; for example
                    ' 50 dB with NormD = -3 gives 47.
                    RDNi_D = Lr_D + RoadObject(s).NormD
                    RDNi_E = Lr_E + RoadObject(s).NormE
                    RDNi_N = Lr_N + RoadObject(s).NormN
                    ' Values are rounded to four decimals before they are written out.
                    SchreibErgTable(RoadObject(s).Status, SchreibTab, LArt_Enum.Straße, QArt_Enum.Linie, Round(RDNi_D, 4), Round(RDNi_E, 4), Round(RDNi_N, 4), s, 0)
                Next
            End If
            RoadCalc = True

        Catch ex As Exception
            ' The exception is added to MessageList and the caller gets False; any accumulators
            ' filled before the failure keep their partial values.
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Berechnet die Pegel aller Schall03-Quellen
    ''' </summary>    
    Friend Function RailCalc(ByVal SchreibTab As Boolean) As Boolean
        Try
            LogaRail_AlleQ_D = 0
            LogaRail_AlleQ_E = 0
            LogaRail_AlleQ_N = 0
            LogaRail_AlleQ_DE = 0
            LogaRail_AlleQ_DEN = 0
            LsFreiLogaGes_D = 0
            LsFreiLogaGes_N = 0
            ' Same steps as RoadCalc, but each rail segment uses one line (x1/y1) and there is no
            ' width-dependent second line.
            For i = 0 To RailAnzahl - 1
                For s = 0 To RailObject(i).StpZahl - 2
                    FreieAusbreit(LArt_Enum.Schiene, QArt_Enum.Linie, RailObject(i).LmEDay, RailObject(i).LmENight, i, s, RailObject(i).l2D(s), RailObject(i).x1(s), RailObject(i).y1(s), RailObject(i).x1(s + 1), RailObject(i).y1(s + 1))
                Next
            Next

            'Sub-Quellen sortieren, falls ein Toleranzwert vorliegt
            If Setup.DBTolerance > 0 Then
                Array.Sort(QuellenSubPegel_D, QuellenSubOrigI_D, 0, lftIndex)
                Array.Sort(QuellenSubPegel_N, QuellenSubOrigI_N, 0, lftIndex)
            End If
            AusbreitToleranz(LArt_Enum.Schiene, -1, QArt_Enum.Linie)

            If IPNr <> -1 Then
                Dim No As Integer
                Dim RDNi_D, RDNi_E, RDNi_N, Lr_D, Lr_E, Lr_N As Double
                For s = 0 To RailAnzahl - 1
                    'Dauerschallpegel
                    No = RailObject(s).No
                    ' Lr_D/E/N start at 0 when declared and are reset after each write, so a
                    ' period with no energy gives 0 for the next source as well.
                    If ErgebnisPegelS03_Day(No).ILogaPegel > 0 Then
                        Lr_D = 10 * Log10(ErgebnisPegelS03_Day(No).ILogaPegel)
                    End If
                    If ErgebnisPegelS03_Evening(No).ILogaPegel > 0 Then
                        Lr_E = 10 * Log10(ErgebnisPegelS03_Evening(No).ILogaPegel)
                    End If
                    If ErgebnisPegelS03_Night(No).ILogaPegel > 0 Then
                        Lr_N = 10 * Log10(ErgebnisPegelS03_Night(No).ILogaPegel)
                    End If

                    RDNi_D = Lr_D + RailObject(s).NormD
                    RDNi_E = Lr_E + RailObject(s).NormE
                    RDNi_N = Lr_N + RailObject(s).NormN

                    SchreibErgTable(RailObject(s).Status, SchreibTab, LArt_Enum.Schiene, QArt_Enum.Linie, Round(RDNi_D, 4), Round(RDNi_E, 4), Round(RDNi_N, 4), s, 0)
                    ' This reset at the end of the loop does the same job as the reset at the
                    ' start of the loop in RoadCalc.
                    Lr_D = 0 : Lr_E = 0 : Lr_N = 0
                Next
            End If
            RailCalc = True

        Catch ex As Exception
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
            Return False
        End Try
    End Function
    ''' <summary> 
    ''' Berechnet die Pegel aller Schienenquellen
    ''' </summary>   
    Friend Function RailCalc_14(ByVal SchreibTab As Boolean) As Boolean
        ' Performs the same sequence as RailCalc, step for step, using the same S03 result arrays.
        Try
            LogaRail_AlleQ_D = 0
            LogaRail_AlleQ_E = 0
            LogaRail_AlleQ_N = 0
            LogaRail_AlleQ_DE = 0
            LogaRail_AlleQ_DEN = 0
            LsFreiLogaGes_D = 0
            LsFreiLogaGes_N = 0

            For i = 0 To RailAnzahl - 1
                For s = 0 To RailObject(i).StpZahl - 2
                    FreieAusbreit(LArt_Enum.Schiene, QArt_Enum.Linie, RailObject(i).LmEDay, RailObject(i).LmENight, i, s, RailObject(i).l2D(s), RailObject(i).x1(s), RailObject(i).y1(s), RailObject(i).x1(s + 1), RailObject(i).y1(s + 1))
                Next
            Next

            'Sub-Quellen sortieren, falls ein Toleranzwert vorliegt
            If Setup.DBTolerance > 0 Then
                Array.Sort(QuellenSubPegel_D, QuellenSubOrigI_D, 0, lftIndex)
                Array.Sort(QuellenSubPegel_N, QuellenSubOrigI_N, 0, lftIndex)
            End If

            AusbreitToleranz(LArt_Enum.Schiene, -1, QArt_Enum.Linie)

            If IPNr <> -1 Then
                Dim No As Integer
                Dim RDNi_D, RDNi_E, RDNi_N, Lr_D, Lr_E, Lr_N As Double
                For s = 0 To RailAnzahl - 1
                    'Dauerschallpegel
                    No = RailObject(s).No
                    If ErgebnisPegelS03_Day(No).ILogaPegel > 0 Then
                        Lr_D = 10 * Log10(ErgebnisPegelS03_Day(No).ILogaPegel)
                    End If
                    If ErgebnisPegelS03_Evening(No).ILogaPegel > 0 Then
                        Lr_E = 10 * Log10(ErgebnisPegelS03_Evening(No).ILogaPegel)
                    End If
                    If ErgebnisPegelS03_Night(No).ILogaPegel > 0 Then
                        Lr_N = 10 * Log10(ErgebnisPegelS03_Night(No).ILogaPegel)
                    End If

                    RDNi_D = Lr_D + RailObject(s).NormD
                    RDNi_E = Lr_E + RailObject(s).NormE
                    RDNi_N = Lr_N + RailObject(s).NormN
                    SchreibErgTable(RailObject(s).Status, SchreibTab, LArt_Enum.Schiene, QArt_Enum.Linie, Round(RDNi_D, 4), Round(RDNi_E, 4), Round(RDNi_N, 4), s, 0)
                    Lr_D = 0 : Lr_E = 0 : Lr_N = 0
                Next
            End If
            RailCalc_14 = True

        Catch ex As Exception
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Es werden die Summenpegel, sowie die Pegel aller an der Punkt/Linienquelle beteiligten Quellen berechnet
    ''' </summary>    
    Friend Function InduCalc(ByVal SchreibTab As Boolean) As Boolean
        Dim Gp As System.Drawing.Drawing2D.GraphicsPath
        Dim i, p, s As Integer
        Dim Teilung As Integer
        Dim Lges, ds, ho As Double
        Dim Qart As QArt_Enum
        Dim x1, y1, x2, y2, dsQ As Double
        Try
            ' The path is released in Finally, whether the routine completes or fails.
            Gp = New System.Drawing.Drawing2D.GraphicsPath

            LogaInd_AlleQ_D = 0
            LogaInd_AlleQ_E = 0
            LogaInd_AlleQ_N = 0
            LogaInd_AlleQ_DE = 0
            LogaInd_AlleQ_DEN = 0

            'Punkt Pegel 
            For p = 0 To PQAnzahl - 1
                ' Every point source starts from zeroed attenuation and Cmet accumulators and
                ' fresh octave arrays. ReDim(8) gives indices 0 to 8, and the loops use 1 to 8.
                AbarLoga = 0
                AgrLoga = 0
                AtmLoga = 0
                LwReLoga = 0
                CmetDayLoga = 0
                CmetEveningLoga = 0
                CmetNightLoga = 0
                AdivLoga = 0
                ReDim LALogaInd_1Q_Okt_AlleAb_D(8)
                ReDim LALogaInd_1Q_Okt_AlleAb_E(8)
                ReDim LALogaInd_1Q_Okt_AlleAb_N(8)
                ReDim LogaRInd_1Q_Okt_AlleAb_D(8)
                ReDim LogaRInd_1Q_Okt_AlleAb_E(8)
                ReDim LogaRInd_1Q_Okt_AlleAb_N(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_D(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_E(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_N(8)
                LAbschnittGes = 0

                For i = 1 To 8
                    ' Copies the source's eight octave reference levels into the shared
                    ' OktavReferenz array that the propagation routines read.
                    OktavReferenz(i) = PointObject(p).OktavReferenz(i)
                Next i

                Qart = QArt_Enum.PQ
                ' The checks run in order, so a source flagged both before and on a building is
                ' treated as Pq_über_Dach.
                If PointObject(p).VorGebaude Then Qart = QArt_Enum.PQ_vor_Geb
                If PointObject(p).AufGebaude Then Qart = QArt_Enum.Pq_über_Dach
                AusbreitPunktInd(Qart, PointObject(p).Kante, p, 0, PointObject(p).x1, PointObject(p).y1, PointObject(p).z1Rel, PointObject(p).z1Abs, 0)
                ' InduErgebnisse must run before the octave loop, because that loop reads
                ' ErgebnisPegelIndu(p).DeltaL.
                InduErgebnisse(p)

                For i = 1 To 8
                    ' Turns each octave level into energy. For example, reference 80, DeltaL -30
                    ' and CmetDay 2 give 48 dB, which is 10^4.8 ≈ 63096.
                    LALogaInd_1Q_Okt_AlleAb_D(i) = 10 ^ (0.1 * (PointObject(p).OktavReferenz(i) + ErgebnisPegelIndu(p).DeltaL(i) - CmetDay))
                    LALogaInd_1Q_Okt_AlleAb_E(i) = 10 ^ (0.1 * (PointObject(p).OktavReferenz(i) + ErgebnisPegelIndu(p).DeltaL(i) - CmetEvening))
                    LALogaInd_1Q_Okt_AlleAb_N(i) = 10 ^ (0.1 * (PointObject(p).OktavReferenz(i) + ErgebnisPegelIndu(p).DeltaL(i) - CmetNight))
                Next
                SumIPegelIndu(PointObject(p).Status, p, Qart, PointObject(p).NormD, PointObject(p).NormE, PointObject(p).NormN)
            Next p
            'Linien Pegel
            LsFreiLogaGes_D = 0
            LsFreiLogaGes_N = 0
            ' Line sources reset lftIndex for each source, so the sort and the tolerance pass
            ' cover only that source's own sub-sources.
            For i = 0 To LQAnzahl - 1
                lftIndex = 0
                AbarLoga = 0
                AgrLoga = 0
                AtmLoga = 0
                LwReLoga = 0
                CmetDayLoga = 0
                CmetEveningLoga = 0
                CmetNightLoga = 0
                AdivLoga = 0
                ReDim LALogaInd_1Q_Okt_AlleAb_D(8)
                ReDim LALogaInd_1Q_Okt_AlleAb_E(8)
                ReDim LALogaInd_1Q_Okt_AlleAb_N(8)
                ReDim LogaRInd_1Q_Okt_AlleAb_D(8)
                ReDim LogaRInd_1Q_Okt_AlleAb_E(8)
                ReDim LogaRInd_1Q_Okt_AlleAb_N(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_D(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_E(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_N(8)
                LAbschnittGes = 0
                For oc = 1 To 8
                    OktavReferenz(oc) = LineObject(i).OktavReferenz(oc)
                Next oc
                For s = 0 To LineObject(i).StpZahl - 2
                    ' Each segment is passed with its own start and end points and length l2D(s);
                    ' the sub-sources of all segments are collected before the sort.
                    FreieAusbreit(LArt_Enum.Indu, QArt_Enum.Linie, LineObject(i).LwDay, LineObject(i).LwNight, i, s, LineObject(i).l2D(s), LineObject(i).x1(s), LineObject(i).y1(s), LineObject(i).x1(s + 1), LineObject(i).y1(s + 1))
                Next s
                'Sub-Quellen sortieren, falls ein Toleranzwert vorliegt
                If Setup.DBTolerance > 0 Then
                    Array.Sort(QuellenSubPegel_D, QuellenSubOrigI_D, 0, lftIndex)
                    Array.Sort(QuellenSubPegel_N, QuellenSubOrigI_N, 0, lftIndex)
                End If

                AusbreitToleranz(LArt_Enum.Indu, -1, QArt_Enum.Linie)
                SumIPegelIndu(LineObject(i).Status, i, QArt_Enum.Linie, LineObject(i).NormD, LineObject(i).NormE, LineObject(i).NormN)
            Next i

            'Fläche Pegel
            LsFreiLogaGes_D = 0
            LsFreiLogaGes_N = 0
            For s = 0 To HAQAnzahl - 1
                ' Horizontal areas and parking lots share HAreaCalc and differ only in the source
                ' type passed to it.
                HAreaCalc(HAreaObject(s), s, QArt_Enum.waag_Fq)
            Next s

            'Parkplatz Pegel
            LsFreiLogaGes_D = 0
            LsFreiLogaGes_N = 0

            For s = 0 To ParkQAnzahl - 1
                HAreaCalc(ParkObject(s), s, QArt_Enum.Parkplatz)
            Next s

            'Vertikale Fläche Pegel
            LsFreiLogaGes_D = 0
            LsFreiLogaGes_N = 0

            For v = 0 To VAQAnzahl - 1
                Teilung = VertTeil
                lftIndex = 0
                AbarLoga = 0
                AgrLoga = 0
                AtmLoga = 0
                LwReLoga = 0
                CmetDayLoga = 0
                CmetEveningLoga = 0
                CmetNightLoga = 0
                AdivLoga = 0
                ReDim LALogaInd_1Q_Okt_AlleAb_D(8)
                ReDim LALogaInd_1Q_Okt_AlleAb_E(8)
                ReDim LALogaInd_1Q_Okt_AlleAb_N(8)
                ReDim LogaRInd_1Q_Okt_AlleAb_D(8)
                ReDim LogaRInd_1Q_Okt_AlleAb_E(8)
                ReDim LogaRInd_1Q_Okt_AlleAb_N(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_D(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_E(8)
                ReDim LogaMRInd_1Q_Okt_AlleAb_N(8)
                LAbschnittGes = 0
                For oc = 1 To 8
                    OktavReferenz(oc) = VAreaObject(v).OktavReferenz(oc)
                Next oc
                ' The horizontal extent of a vertical area runs from its first to its second
                ' point, and that distance is passed to FreieAusbreit as the source length.
                x1 = VAreaObject(v).x1(0)
                y1 = VAreaObject(v).y1(0)
                x2 = VAreaObject(v).x1(1)
                y2 = VAreaObject(v).y1(1)
                dsQ = Geometrie.Dist(x1, y1, x2, y2)
                ' Called once for each area. The sub-sources it collects are then reused by
                ' AusbreitToleranz for every height strip below.
                FreieAusbreit(LArt_Enum.Indu, QArt_Enum.senkr_Fq, VAreaObject(v).LwDay, VAreaObject(v).LwNight, v, 0, dsQ, x1, y1, x2, y2)

                'Sub-Quellen sortieren, falls ein Toleranzwert vorliegt
                If Setup.DBTolerance > 0 Then
                    Array.Sort(QuellenSubPegel_D, QuellenSubOrigI_D, 0, lftIndex)
                    Array.Sort(QuellenSubPegel_N, QuellenSubOrigI_N, 0, lftIndex)
                End If
                ho = 0
                Lges = (VAreaObject(v).zoAbs(0) - VAreaObject(v).zuAbs(0))
                ' The height zoAbs-zuAbs is split into VertTeil strips. If a strip would be
                ' thinner than VQMinLineScan, the minimum is used and the strip count is
                ' recalculated with CInt, which rounds.
                dsQ = Lges / Teilung
                If dsQ < VQMinLineScan Then
                    dsQ = VQMinLineScan
                    ho = dsQ
                    Teilung = CInt(Lges / dsQ)
                    ' When the height is smaller than half the minimum, CInt gives 0. In that case
                    ' one strip is used with ds = 0 and ho = Lges, so the single point sits at the
                    ' top edge. Example: height 0.4 with minimum 1.
                    If Teilung = 0 Then
                        Teilung = 1
                        dsQ = 0
                        ho = Lges
                    End If
                Else
                    ho = dsQ
                End If
                ' z = zu - dsQ/2 + ho puts each point at the middle of its strip. For example,
                ' height 10 with four strips gives zu+1.25, 3.75, 6.25 and 8.75. Height 3 with
                ' minimum 1 gives three strips at 0.5, 1.5 and 2.5.
                ds = dsQ / 2
                For i = 1 To Teilung
                    ' The relative and absolute heights are moved by the same offset; the shared
                    ' members VAreaZRel and VAreaZ hold the current strip height.
                    VAreaZRel = VAreaObject(v).zuRel(0) - ds + ho
                    VAreaZ = VAreaObject(v).zuAbs(0) - ds + ho
                    AusbreitToleranz(LArt_Enum.Indu, VAreaObject(v).Kante, QArt_Enum.senkr_Fq)
                    ho = ho + dsQ
                Next i
                ' The area is summed once, after all its strips have been propagated.
                SumIPegelIndu(VAreaObject(v).Status, v, QArt_Enum.senkr_Fq, VAreaObject(v).NormD, VAreaObject(v).NormE, VAreaObject(v).NormN)
            Next v

            InduCalc = True

        Catch ex As Exception
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
            Return False
        Finally
            ' The Nothing check covers an exception thrown before the path was created.
            If Gp IsNot Nothing Then Gp.Dispose()
        End Try
    End Function

#End Region

End Class
