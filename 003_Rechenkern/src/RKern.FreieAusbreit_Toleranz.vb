' Fills a grid with polygon values by scanline, and builds the line-source contributions at one
' immission point. FreieAusbreit splits a line section into sub-segments and appends each to
' QuellenSub with the running free-field day and night level. AusbreitToleranz then walks those
' entries from lftIndex - 1 down to 0 and runs, for each entry, the road, rail or industrial
' walker that matches it. It stops early once the detailed total leads the free-field total of the
' entries not yet reached by the tolerance margin. The walkers share class state (ProjStpFeld,
' ProjStpFeldSm, P11/P22/P33, sm2dl, IP11X/IP11Y and the LAIso… accumulators), so Projektion has
' to fill the projection points before a walker runs. FillPolygon_G is separate: it rasterises one
' closed polygon into GArray and keeps the smallest nonzero value per cell.
Imports System.Data.OleDb
Imports System.Drawing.Drawing2D
Imports System.Security.Cryptography

Partial Public Class RKern

    ''' <summary>
    ''' Scanline fill: for each row from the smallest to the largest vertex y it collects the x
    ''' crossings of the polygon edges, sorts them and fills the spans between crossing pairs into
    ''' GArray in steps of GKartAufl. The list must be closed, with its last point repeating the
    ''' first; Gwert is stored scaled by 100, e.g. 0.35 becomes 35.
    ''' </summary>
    Friend Sub FillPolygon_G(ByVal Gwert As Double, ByVal V_PointListD As List(Of PointZ))

        Dim xA, xE, yA, yE, xAG, yAG As Double
        Dim NodeX As Integer, polycorners, nodes As Integer
        Dim polyY() As Integer
        Dim i, j, swap, polyYmin, polyYmax, ImMin, ImMax As Integer
        Dim pixelY As Single, maxPixelY As Integer, minPixelY As Integer
        Dim IsOnSide As Integer
        Dim IsEnd As Boolean
        Dim distG As Double, xG, yG As Double
        Dim IMAbstand As Integer, ImXIndex As Integer, ImYIndex As Integer

        ' The closing duplicate point is not counted, so a triangle given as four points yields
        ' polycorners = 3; with fewer than two corners the sub returns at once.
        polycorners = V_PointListD.Count - 1    ' Weil erster Punkt = letzter Punkt

        If polycorners < 2 Then Exit Sub

        ' Despite their names, the loop below puts the largest y into polyYmax, the smallest y
        ' into ImMin, the smallest x into polyYmin and the largest x into ImMax, each rounded to
        ' Integer.
        ImMin = Integer.MaxValue
        ImMax = Integer.MinValue
        polyYmin = Integer.MaxValue
        polyYmax = Integer.MinValue

        For i = 0 To polycorners - 1
            If polyYmax < V_PointListD(i).y Then polyYmax = V_PointListD(i).y
            If ImMin > V_PointListD(i).y Then ImMin = V_PointListD(i).y
            If polyYmin > V_PointListD(i).x Then polyYmin = V_PointListD(i).x
            If ImMax < V_PointListD(i).x Then ImMax = V_PointListD(i).x
        Next i
        ' A polygon with zero width or zero height after rounding fills nothing, so both cases
        ' return before any row is scanned.
        If ImMax - polyYmin = 0 Then Exit Sub
        If polyYmax - ImMin = 0 Then Exit Sub

        ' polyY holds the crossings of one row from index 1 upward; index 0 stays unused.
        ReDim polyY(polycorners)

        ' pixelY is a Single stepping by 1, so each value is one scan row in the coordinate units
        ' of the points.
        For pixelY = ImMin To polyYmax
            'Alle Kanten des Polygons prüfen, ob sie waagerecht durch die aktuelle Linearasterzeile geht.
            'Wenn ja, den Schnitt-Punkt speichern.
            nodes = 0
            NodeX = 0
            For i = 0 To polycorners
                j = i + 1
                ' The last index wraps to 0; because the last point repeats the first, that edge
                ' has zero length, its division below gives NaN, and NaN fails every range test,
                ' so it adds no crossing.
                If j > polycorners Then j = 0

                'xE berechnen
                xE = V_PointListD(j).x - (V_PointListD(j).x - V_PointListD(i).x) * (V_PointListD(j).y - (pixelY - 0.5)) / (V_PointListD(j).y - V_PointListD(i).y)

                ' The crossing is taken at pixelY - 0.5, half a row below the row that the
                ' inclusive y test checks. Example: edge (0,0)–(10,10) at pixelY 5 gives xE = 10 -
                ' 10·(10-4.5)/10 = 4.5. A horizontal edge divides by zero and gets an infinite xE
                ' outside its x span, so it adds no crossing.
                IsOnSide = 0
                If (V_PointListD(i).y <= V_PointListD(j).y) Then
                    If (V_PointListD(i).y <= pixelY) And (V_PointListD(j).y >= pixelY) Then
                        IsOnSide = 1
                    End If
                Else
                    If (V_PointListD(j).y <= pixelY) And (V_PointListD(i).y >= pixelY) Then
                        IsOnSide = 1
                    End If
                End If
                'Flächen wo die Grenze in die gleiche Richtung geht
                If IsOnSide = 1 Then
                    ' A crossing counts only if xE lies within the edge's own x span, inclusive at
                    ' both ends.
                    If V_PointListD(i).x <= V_PointListD(j).x Then
                        If xE >= V_PointListD(i).x And xE <= V_PointListD(j).x Then
                            nodes = nodes + 1
                        End If
                    Else
                        If xE >= V_PointListD(j).x And xE <= V_PointListD(i).x Then
                            nodes = nodes + 1
                        End If
                    End If
                    ' polyY is written only when this edge raised the count, so the slot index
                    ' equals the running crossing count. Assigning the Double xE to the Integer
                    ' array rounds half to even, e.g. 4.5 becomes 4.
                    If nodes <> NodeX Then
                        NodeX = nodes
                        polyY(nodes) = xE
                    End If
                End If
            Next i
            'Schnittpunkte x-Werte geordnet (insertion sort)
            i = 1
            ' Orders polyY(1..nodes) ascending by swapping neighbours and stepping back one place
            ' after each swap (a gnome sort). Example: 7, 3, 5 becomes 3, 7, 5 and then 3, 5, 7.
            Do While i <= nodes - 1
                If polyY(i) > polyY(i + 1) Then
                    swap = polyY(i) : polyY(i) = polyY(i + 1) : polyY(i + 1) = swap
                    If i > 1 Then i = i - 1
                Else
                    i = i + 1
                End If
            Loop
            'Flächen ausfüllen
            If nodes Mod 2 <> 0 Then nodes = nodes - 1
            ' With an odd count the largest crossing was dropped above, so spans pair crossings
            ' 1–2, 3–4 and so on, as in the even-odd rule.
            i = 1
            Do While i <= nodes - 1
                xA = polyY(i)
                yA = pixelY
                xE = polyY(i + 1)
                yE = pixelY
                ' distG grows by GKartAufl per step until KoordInAbstand reports the end of the
                ' span through IsEnd. distG is raised before the index is taken, so the first cell
                ' written lies one grid step right of xA.
                distG = 0
                Do
                    IMAbstand = Geometrie.KoordInAbstand(distG, xA, yA, xE, yE, xAG, yAG, IsEnd)
                    If IsEnd Then Exit Do
                    distG = distG + GKartAufl  '[m]
                    ' Cell indices are offsets from the grid origin divided by the cell size and
                    ' rounded: xA = 105, Ground_xmin = 100, distG = 10 and GKartAufl = 10 give
                    ' (105-100+10)/10 = 1.5, which rounds to 2.
                    ImXIndex = (xA - Ground_xmin + distG) / GKartAufl
                    ImYIndex = (yA - Ground_ymin) / GKartAufl
                    ' An empty cell (0) takes the new value; a filled cell keeps the smaller
                    ' value, so where polygons overlap the lowest Gwert·100 wins. A stored 0
                    ' counts as empty for later polygons.
                    If GArray(ImXIndex, ImYIndex) = 0 Then
                        GArray(ImXIndex, ImYIndex) = Gwert * 100
                    ElseIf Gwert * 100 < GArray(ImXIndex, ImYIndex) Then
                        GArray(ImXIndex, ImYIndex) = Gwert * 100
                    End If
                Loop

                i = i + 2
            Loop
        Next

    End Sub

    ''' <summary>
    ''' Exchanges the two ByRef arguments through a temporary; the function result is never
    ''' assigned, so it returns the default of T and only the side effect matters.
    ''' </summary>
    Private Shared Function Swap(Of T)(ByRef a As T, ByRef b As T) As T
        Dim c As T
        c = a
        a = b
        b = c
    End Function

    ''' <summary>
    ''' Splits the section (dx1,dy1)–(DX2,DY2) into sub-segments via Kriterium05, estimates each
    ''' sub-segment's free-field day and night level at IP11X/IP11Y, and appends one QuellenSub
    ''' entry per sub-segment at lftIndex. When both counts are 0, the whole section becomes a
    ''' single entry if LAb &gt; 0. At the end, the entry at lftIndex - 1 gets l = -1 if sm2dl
    ''' exceeds Setup.MaxQIPAbst, and AusbreitToleranz then skips the detailed propagation for it.
    ''' </summary>
    Friend Sub FreieAusbreit(ByVal LArt As LArt_Enum, ByVal QuellArt As QArt_Enum, ByVal LmE_Day As Double, ByVal LmE_Night As Double, ByVal RI As Integer, ByVal AI As Integer, ByVal LAb As Double, ByVal dx1 As Double, ByVal dy1 As Double, ByVal DX2 As Double, ByVal DY2 As Double)

        Dim LAbs As Double
        Dim D_WertI As Double, d_meI As Double, d_niI As Double, Ls_meI As Double, Ls_niI As Double
        Dim D_Lm25 As Double
        Dim Ab05, Ab1 As Integer
        Dim d_meIFrei As Double, d_niIFrei As Double
        Dim Ls_meIFrei_LogaAnteilRefl As Double, Ls_niIFrei_LogaAnteilRefl As Double
        Dim Denm1 As Double
        Dim i As Integer
        Dim h_Bar As Double
        Dim GammaZwui As Double

        D_Lm25 = 0
        ' For industrial sources a positive LAb lowers every level by 10·log10(LAb). Together with
        ' each piece's own length term this shares the emission by length: a 10 m piece of a 100 m
        ' section nets 10 - 20 = -10 dB.
        If LArt = LArt_Enum.Indu AndAlso LAb > 0 Then
            D_Lm25 = 10 * Math.Log10(LAb)
        End If

        ' The counts Ab05 and Ab1 and the division points in Proj05StpFeld1 and Proj05StpFeld2 are
        ' read after this call; n points give n-1 sub-segments, so a count of 1 adds nothing.
        Call Kriterium05(LAb, dx1, dy1, DX2, DY2, Ab05, Ab1)

        ' A positive count in either set skips the undivided fallback below, even when neither
        ' count reaches 2 and no entry results.
        If Ab05 > 0 Or Ab1 > 0 Then
            For i = 1 To Ab05 - 1

                P11.X = Proj05StpFeld1(i - 1).x : P11.Y = Proj05StpFeld1(i - 1).y
                P22.X = Proj05StpFeld1(i).x : P22.Y = Proj05StpFeld1(i).y

                P33.X = Geometrie.MidLine(P11, P22).X
                P33.Y = Geometrie.MidLine(P11, P22).Y

                Denm1 = Geometrie.Dist(P11.X, P11.Y, P22.X, P22.Y)  'DL
                'Minderungsterm
                LAbs = 10 * Math.Log10(Denm1)

                ' sm2dl is the shared midpoint-to-receiver distance; the value left by the last
                ' piece is the one the MaxQIPAbst check at the end of the sub reads.
                sm2dl = Geometrie.Dist(P33.X, P33.Y, IP11X, IP11Y)    'd

                'Minderung Zwischenuntersuchung
                GammaZwui = 0.5 / sm2dl * (34 + 600 / sm2dl) - 4.8

                ' The correction is capped at 0 so it can only lower the level. Examples: d = 100
                ' m gives 0.5/100·(34+6) - 4.8 = -4.6 dB, d = 10 m gives -0.1 dB, and at d = 5 m
                ' the positive 10.6 is cut to 0.
                If GammaZwui > 0 Then GammaZwui = 0

                'Luftabsorption bei bebautem Gebiet ohne Leq und Gamma
                h_Bar = -20 * Math.Log10(sm2dl) + 11.2 + LAbs + GammaZwui

                'Pegel bei freier Schallausbreitung
                d_meIFrei = LmE_Day + h_Bar - D_Lm25
                ' Traced: d = 100 m and a 10 m piece give h_Bar = -40 + 11.2 + 10 - 4.6 = -23.4,
                ' so with D_Lm25 = 0 a LmE_Day of 60 yields 36.6 dB.
                d_niIFrei = LmE_Night + h_Bar - D_Lm25

                'Quellenanteile als Linearen Wert berechnen
                Ls_meIFrei_LogaAnteilRefl = Math.Pow(10, (0.1 * d_meIFrei))
                ' Levels become energies so that contributions can be summed; 36.6 dB gives about
                ' 4571.
                Ls_niIFrei_LogaAnteilRefl = Math.Pow(10, (0.1 * d_niIFrei))

                'Ges. Logarithmisch Laut Formel nach Zwischenuntersuchung
                LsFreiLogaGes_D = LsFreiLogaGes_D + Ls_meIFrei_LogaAnteilRefl
                ' LsFreiLogaGes_D/N are not reset in this sub, so the sums run on across calls
                ' from whatever they hold on entry.
                LsFreiLogaGes_N = LsFreiLogaGes_N + Ls_niIFrei_LogaAnteilRefl

                'Quelle eintragen
                QuellenSub(lftIndex).X1 = P11.X : QuellenSub(lftIndex).Y1 = P11.Y
                QuellenSub(lftIndex).X2 = P22.X : QuellenSub(lftIndex).Y2 = P22.Y
                QuellenSub(lftIndex).l = Denm1
                QuellenSub(lftIndex).RID = RI : QuellenSub(lftIndex).AID = AI
                ' The original-index arrays get the identity mapping; AusbreitToleranz reads
                ' geometry through QuellenSubOrigI_N, so reordering these arrays reorders what it
                ' processes.
                QuellenSubOrigI_D(lftIndex) = lftIndex
                QuellenSubOrigI_N(lftIndex) = lftIndex

                ' The stored level is the running total up to and including this entry, not this
                ' piece alone: two pieces of 36.6 dB give 39.6 dB at the second entry.
                ' AusbreitToleranz compares against these totals.
                QuellenSubPegel_D(lftIndex) = 10 * Math.Log10(LsFreiLogaGes_D)
                QuellenSubPegel_N(lftIndex) = 10 * Math.Log10(LsFreiLogaGes_N)

                ' lftIndex is both the number of entries written and the next free slot.
                lftIndex = lftIndex + 1

            Next i

            ' The second point set is handled like the first; its entries follow the first set's
            ' entries and continue the same running sums.
            For i = 1 To Ab1 - 1

                P11.X = Proj05StpFeld2(i - 1).x : P11.Y = Proj05StpFeld2(i - 1).y
                P22.X = Proj05StpFeld2(i).x : P22.Y = Proj05StpFeld2(i).y

                P33.X = Geometrie.MidLine(P11, P22).X
                P33.Y = Geometrie.MidLine(P11, P22).Y

                Denm1 = Geometrie.Dist(P11.X, P11.Y, P22.X, P22.Y)  'DL
                'Minderungsterm
                LAbs = 10 * Math.Log10(Denm1)

                sm2dl = Geometrie.Dist(P33.X, P33.Y, IP11X, IP11Y)    'd

                'Minderung Zwischenuntersuchung
                GammaZwui = 0.5 / sm2dl * (34 + 600 / sm2dl) - 4.8

                If GammaZwui > 0 Then GammaZwui = 0

                'Luftabsorption bei bebautem Gebiet ohne Leq und Gamma
                h_Bar = -20 * Math.Log10(sm2dl) + 11.2 + LAbs + GammaZwui

                'Pegel bei freier Schallausbreitung
                d_meIFrei = LmE_Day + h_Bar - D_Lm25
                d_niIFrei = LmE_Night + h_Bar - D_Lm25

                'Quellenanteile als Linearen Wert berechnen
                Ls_meIFrei_LogaAnteilRefl = Math.Pow(10, (0.1 * d_meIFrei))
                Ls_niIFrei_LogaAnteilRefl = Math.Pow(10, (0.1 * d_niIFrei))

                'Ges. Logarithmisch Laut Formel nach Zwischenuntersuchung
                LsFreiLogaGes_D = LsFreiLogaGes_D + Ls_meIFrei_LogaAnteilRefl
                LsFreiLogaGes_N = LsFreiLogaGes_N + Ls_niIFrei_LogaAnteilRefl

                'Quelle eintragen
                QuellenSub(lftIndex).X1 = P11.X : QuellenSub(lftIndex).Y1 = P11.Y
                QuellenSub(lftIndex).X2 = P22.X : QuellenSub(lftIndex).Y2 = P22.Y
                QuellenSub(lftIndex).l = Denm1
                QuellenSub(lftIndex).RID = RI : QuellenSub(lftIndex).AID = AI
                QuellenSubOrigI_D(lftIndex) = lftIndex
                QuellenSubOrigI_N(lftIndex) = lftIndex

                QuellenSubPegel_D(lftIndex) = 10 * Math.Log10(LsFreiLogaGes_D)
                QuellenSubPegel_N(lftIndex) = 10 * Math.Log10(LsFreiLogaGes_N)

                lftIndex = lftIndex + 1

            Next i

        Else
            ' Undivided fallback: the whole section becomes one entry, and nothing is written when
            ' LAb is 0 or negative.
            If LAb > 0 Then

                P11.X = dx1 : P11.Y = dy1
                P22.X = DX2 : P22.Y = DY2

                P33.X = Geometrie.MidLine(P11, P22).X
                P33.Y = Geometrie.MidLine(P11, P22).Y

                'Minderungsterm
                LAbs = 10 * Math.Log10(LAb)

                sm2dl = Geometrie.Dist(P33.X, P33.Y, IP11X, IP11Y)    'd

                'Minderung Zwischenuntersuchung
                GammaZwui = 0.5 / sm2dl * (34 + 600 / sm2dl) - 4.8

                If GammaZwui > 0 Then GammaZwui = 0

                'Luftabsorption bei bebautem Gebiet ohne Leq und Gamma
                h_Bar = -20 * Math.Log10(sm2dl) + 11.2 + LAbs + GammaZwui

                'Pegel bei freier Schallausbreitung
                d_meIFrei = LmE_Day + h_Bar - D_Lm25
                d_niIFrei = LmE_Night + h_Bar - D_Lm25

                'Quellenanteile als Linearen Wert berechnen
                Ls_meIFrei_LogaAnteilRefl = Math.Pow(10, (0.1 * d_meIFrei))
                Ls_niIFrei_LogaAnteilRefl = Math.Pow(10, (0.1 * d_niIFrei))

                'Ges. Logarithmisch Laut Formel nach Zwischenuntersuchung
                LsFreiLogaGes_D = LsFreiLogaGes_D + Ls_meIFrei_LogaAnteilRefl
                LsFreiLogaGes_N = LsFreiLogaGes_N + Ls_niIFrei_LogaAnteilRefl

                'Quelle eintragen
                QuellenSub(lftIndex).X1 = P11.X : QuellenSub(lftIndex).Y1 = P11.Y
                QuellenSub(lftIndex).X2 = P22.X : QuellenSub(lftIndex).Y2 = P22.Y
                ' Here l takes LAb as passed, while divided entries store the measured piece
                ' length Denm1.
                QuellenSub(lftIndex).l = LAb
                QuellenSub(lftIndex).RID = RI : QuellenSub(lftIndex).AID = AI
                QuellenSubOrigI_D(lftIndex) = lftIndex
                QuellenSubOrigI_N(lftIndex) = lftIndex
                QuellenSubPegel_D(lftIndex) = 10 * Math.Log10(LsFreiLogaGes_D)
                QuellenSubPegel_N(lftIndex) = 10 * Math.Log10(LsFreiLogaGes_N)
                lftIndex = lftIndex + 1
            End If

        End If

        'Wenn Dist > Setup.MaxQIPAbst dann keine Weitere Berechnung nur Freie Schallausbreitung
        If lftIndex > 0 AndAlso sm2dl > Setup.MaxQIPAbst Then QuellenSub(lftIndex - 1).l = -1

    End Sub

    ''' <summary>
    ''' Walks the entries from lftIndex - 1 down to 0. It projects each sub-segment with Projektion
    ''' and hands the points to the walker chosen by LArt and by Setup.RegRoad or Setup.RegRail,
    ''' which add energies to the shared LAIso… accumulators. When DBTolerance is positive and Y
    ''' &gt; 1, the detailed level so far is compared with the free-field total of the entries still
    ''' ahead.
    ''' </summary>
    Friend Sub AusbreitToleranz(ByVal LArt As LArt_Enum, ByVal VorGebKant As Integer, ByVal QuellArt As QArt_Enum)

        Dim QuIndex_D, QuIndex_N As Integer
        Dim Abstp As Integer
        Dim Y As Integer
        Dim LAbs As Double,
            LAI_D As Double, LAI_N As Double
        Dim LAI_D_Neu As Double, LAI_N_Neu As Double, LAI_D_Alt As Double, LAI_N_Alt As Double
        Dim Pruef_D As Double, Pruef_N As Double
        Dim LAbGes_D(8) As Double, LAbGes_N(8) As Double, LAbGes_E(8) As Double
        Dim ToleranzAbs As Double

        ' Turns the dB tolerance into a level margin: a remainder lying ToleranzAbs below the
        ' accumulated level would raise the total by exactly DBTolerance. For 0.1 dB,
        ' -10·log10(10^0.01 - 1) ≈ 16.3 dB; for 3.01 dB it is about 0, and for larger tolerances
        ' it is negative.
        ToleranzAbs = -10 * Math.Log10((10 ^ (0.1 * Setup.DBTolerance)) - 1)
        ' ReDim without Preserve clears LogaS03 at the start of each walk.
        ReDim LogaS03(2, 8)
        '------------------------------------------------------------------------------------------
        ' Beiträge als logarithmische Pegel gesammelt und Absoluten Tolleranzwert erreicht ?
        '------------------------------------------------------------------------------------------
        For Y = lftIndex - 1 To 0 Step -1

            ' Teillinienelement ausmessen länge Dx
            Dim DX1 As Double
            ' DX1 is the entry's own sub-segment length taken from its stored end points; it goes
            ' to Projektion and to the walker.
            DX1 = Geometrie.Dist(QuellenSub(Y).X1, QuellenSub(Y).Y1, QuellenSub(Y).X2, QuellenSub(Y).Y2)

            ' Sortierte Quellenbeiträge erzeugen
            QuIndex_D = QuellenSubOrigI_D(Y)
            QuIndex_N = QuellenSubOrigI_N(Y)

            P11.X = QuellenSub(QuIndex_N).X1 : P11.Y = QuellenSub(QuIndex_N).Y1
            P22.X = QuellenSub(QuIndex_N).X2 : P22.Y = QuellenSub(QuIndex_N).Y2

            ' Entries with l = -1 get no detailed propagation. LAI_D and LAI_N then keep the
            ' previous entry's values (0 before the first), and the tolerance check below still
            ' uses them.
            If QuellenSub(QuIndex_N).l > -1 Then

                ' Projektionslinienstützpunkte bestimmen  Abstp = Anzahl Stützpunkte
                ' insgesamt durch Proj. Linie P11 - P22, ausgehend von P11.
                ' P11: Teillinienelementstützpunkt
                Projektion(0, DX1, P11.X, P11.Y, P22.X, P22.Y, Abstp)

                ' Each walker adds to its own accumulator set (industrial, road or rail), and LAI
                ' is read from that set's running total. A total of 0 is skipped to avoid Log10(0)
                ' and leaves LAI unchanged.
                Select Case LArt
                    Case LArt_Enum.Indu
                        Call AusbreitProjStpIndu(VorGebKant, QuellArt, Abstp, QuellenSub(QuIndex_N).RID, QuellenSub(QuIndex_N).AID, DX1)

                        If LAIsoLogaGesAlleInduQD > 0 Then LAI_D = 10 * Math.Log10(LAIsoLogaGesAlleInduQD)
                        If LAIsoLogaGesAlleInduQN > 0 Then LAI_N = 10 * Math.Log10(LAIsoLogaGesAlleInduQN)

                    Case LArt_Enum.Straße
                        Select Case Setup.RegRoad
                            Case Road.RLS90, Road.VBUS
                                Call AusbreitProjStpRLS(Abstp, QuIndex_N, DX1)
                                If LAIsoLogaGesAlleRoadQD > 0 Then LAI_D = 10 * Math.Log10(LAIsoLogaGesAlleRoadQD)
                                If LAIsoLogaGesAlleRoadQN > 0 Then LAI_N = 10 * Math.Log10(LAIsoLogaGesAlleRoadQN)

                            Case Road.NMPBInterim
                                Call AusbreitProjStpNMPB(Abstp, QuIndex_N, DX1)
                                If LAIsoLogaGesAlleRoadQD > 0 Then LAI_D = 10 * Math.Log10(LAIsoLogaGesAlleRoadQD)
                                If LAIsoLogaGesAlleRoadQN > 0 Then LAI_N = 10 * Math.Log10(LAIsoLogaGesAlleRoadQN)

                            ' For NMPB_Routes_96, and for RailRoad.RMRInterim below, no walker
                            ' runs here, so LAI keeps its previous value for such entries.
                            Case Road.NMPB_Routes_96

                        End Select
                    Case LArt_Enum.Schiene
                        Select Case Setup.RegRail
                            Case RailRoad.SCHALL03, RailRoad.VBUSCH
                                Call AusbreitProjStpS03(Abstp, QuIndex_N, DX1)
                                If LAIsoLogaGesAlleRailQD > 0 Then LAI_D = 10 * Math.Log10(LAIsoLogaGesAlleRailQD)
                                If LAIsoLogaGesAlleRailQN > 0 Then LAI_N = 10 * Math.Log10(LAIsoLogaGesAlleRailQN)

                            Case RailRoad.RMRInterim

                            Case RailRoad.SCHALL03_14
                                Call AusbreitProjStpS03_14(Abstp, QuIndex_N, DX1)    'Schall 03 2014
                                If LAIsoLogaGesAlleRailQD > 0 Then LAI_D = 10 * Math.Log10(LAIsoLogaGesAlleRailQD)
                                If LAIsoLogaGesAlleRailQN > 0 Then LAI_N = 10 * Math.Log10(LAIsoLogaGesAlleRailQN)
                        End Select
                End Select
            End If

            ' Entries 1 and 0 are always processed once reached, because the check needs Y > 1;
            ' QuellenSubPegel(Y - 1) is the free-field total of entries 0..Y-1, the part the walk
            ' has not yet reached.
            If Setup.DBTolerance > 0 AndAlso Y > 1 Then
                'TOLERANZABBRUCH, ob Beiträge der unteren Teillinienelemente kleinere
                'Differenz zu den bisherigen haben als Setup.DBTolerance

                LAI_D_Neu = 10 * Math.Log10(10 ^ (0.1 * LAI_D))
                ' 10·log10(10^(0.1·x)) gives back x, so LAI_D_Neu equals LAI_D up to rounding.
                LAI_N_Neu = 10 * Math.Log10(10 ^ (0.1 * LAI_N))
                LAI_D_Alt = QuellenSubPegel_D(Y - 1)
                LAI_N_Alt = QuellenSubPegel_N(Y - 1)

                Pruef_D = LAI_D_Neu - LAI_D_Alt
                Pruef_N = LAI_N_Neu - LAI_N_Alt

                ' Day and night must both pass. With a 16.3 dB margin, LAI_D = 55 against a
                ' remaining total of 38 gives Pruef_D = 17 > 16.3, but the walk ends only if the
                ' night difference also exceeds the margin.
                If Pruef_D > ToleranzAbs And Pruef_N > ToleranzAbs Then
                    ' This test matters only above about 3.01 dB tolerance, where the margin is
                    ' negative; the detailed level must then still lie above the remaining
                    ' free-field total.
                    If Pruef_D > 0 And Pruef_N > 0 Then Exit For
                End If

            End If

        Next Y

    End Sub

    '---------------------------------------------------------------------------------------------------------
    '  Straße   RLS90, VBUS
    '---------------------------------------------------------------------------------------------------------
    Friend Sub AusbreitProjStpRLS(ByVal Abstp As Integer, ByVal QuIndex As Integer, ByVal LAb As Double)
        ' Road walker for RLS90/VBUS. It forms one segment between each accepted projection point
        ' and the last accepted one, gets its free-field level at the segment midpoint, and adds
        ' the energy either per road object (IPNr <> -1) or to LAIsoLogaGesAlleRoadQD/QE/QN.
        Dim DenkpunktNr As Integer
        Dim LAb_D As Double
        Dim Xalt As Double, Yalt As Double, XNeu As Double, YNeu As Double  'Aktuelle Projektions-Linienelement-Stützpunkte
        Dim hal As Double, BI_D As Double, BI_N As Double, BE As Double         'Für Bodendämpfungsterm
        Dim d1 As Double    'Dämpfungsterm
        Dim DL As Double    'Dämpfungsterm
        Dim LAbs As Double
        Dim LsFrei As Double
        Dim LE_D As Double, LE_E As Double, LE_N As Double   '(A.11)
        Dim s As Double     'Durchstoßpkt auf Linie zw. Quellpkt und Immisionsort [m]
        Dim LS_D As Double, LS_E As Double, LS_N As Double   'Gesamtlärmpegel
        Dim LR_D As Double, LR_E As Double, LR_N As Double, dLr As Double, dLr1 As Double, dLr2 As Double   'Reflexion
        Dim DLs As Double
        Dim xnn As Double
        Dim i As Integer

        Dim LrWohli_D As Double, LrWohli_N As Double

        ' Xalt/Yalt hold the last accepted point and start at projection point 0; they move only
        ' when a point is accepted, so skipped points merge into the next segment.
        Xalt = ProjStpFeld(0).x : Yalt = ProjStpFeld(0).y
        For i = 1 To Abstp
            ' The per-segment reflection energies are zeroed before every point so that a value
            ' left from the previous point is not added again.
            LogaVerkehr_1Q_R_1Ab_D = 0
            LogaVerkehr_1Q_R_1Ab_E = 0
            LogaVerkehr_1Q_R_1Ab_N = 0
            ' A point is accepted only if its ProjStpFeldSm entry is not -1 and differs from the
            ' previous point's entry. Entries 4, 4, 5 skip point 1 and accept point 2, whose
            ' segment then runs from point 0 to point 2.
            If ProjStpFeldSm(i) <> -1 AndAlso ProjStpFeldSm(i) <> ProjStpFeldSm(i - 1) Then
                XNeu = ProjStpFeld(i).x : YNeu = ProjStpFeld(i).y  'Projektionslinienstützpunkt
                DL = Geometrie.Dist(Xalt, Yalt, XNeu, YNeu)   'DL
                ' LAbschnittGes is not reset here; it sums every processed segment length across
                ' walkers and calls.
                LAbschnittGes = LAbschnittGes + DL
                P11.X = Xalt : P11.Y = Yalt
                P22.X = XNeu : P22.Y = YNeu
                P33.X = Geometrie.MidLine(P11, P22).X
                P33.Y = Geometrie.MidLine(P11, P22).Y
                LAbs = 10 * Math.Log10(DL)
                ' Overwrites the shared sm2dl with this midpoint distance; LsFrei, LE_D and LE_E
                ' after AusbreitStrasseRLS feed the sums below.
                sm2dl = Geometrie.Dist(P33.X, P33.Y, IP11X, IP11Y) 'Abstand Immi-Punkt (P33) und Quellteillinienmitte
                Call AusbreitStrasseRLS(sm2dl, LAbs, P33.X, P33.Y, QuellenSub(QuIndex).RID, QuellenSub(QuIndex).AID,
                                        LsFrei, LE_D, LE_E)
                '
                '  Fülle Nimis-Rechenergebnisdatei
                '  + Ergebnisfeld zusammenstellen
                '
                If IPNr <> -1 Then
                    ' With a set IPNr the energies go per road object, indexed by its No. Night
                    ' uses LsFrei without an LE term, and the day and night reflection energies
                    ' are also kept in ILogaPegel_Ref.
                    DenkpunktNr = RoadObject(QuellenSub(QuIndex).RID).No
                    ErgebnisPegelRLS_Day(DenkpunktNr).ILogaPegel = ErgebnisPegelRLS_Day(DenkpunktNr).ILogaPegel + 10 ^ (0.1 * (LsFrei + LE_D + AmpelZuschlagDay)) + LogaVerkehr_1Q_R_1Ab_D
                    ErgebnisPegelRLS_Evening(DenkpunktNr).ILogaPegel = ErgebnisPegelRLS_Evening(DenkpunktNr).ILogaPegel + 10 ^ (0.1 * (LsFrei + LE_E + AmpelZuschlagEvening)) + LogaVerkehr_1Q_R_1Ab_E
                    ErgebnisPegelRLS_Night(DenkpunktNr).ILogaPegel = ErgebnisPegelRLS_Night(DenkpunktNr).ILogaPegel + 10 ^ (0.1 * (LsFrei + AmpelZuschlagNight)) + LogaVerkehr_1Q_R_1Ab_N
                    ErgebnisPegelRLS_Day(DenkpunktNr).ILogaPegel_Ref = ErgebnisPegelRLS_Day(DenkpunktNr).ILogaPegel_Ref + LogaVerkehr_1Q_R_1Ab_D
                    ErgebnisPegelRLS_Night(DenkpunktNr).ILogaPegel_Ref = ErgebnisPegelRLS_Night(DenkpunktNr).ILogaPegel_Ref + LogaVerkehr_1Q_R_1Ab_N
                Else
                    ' The free-field and day reflection energies merge into LrWohli_D, the base
                    ' for all three periods; e.g. LsFrei 40 dB plus a reflection energy of 10^4
                    ' gives 43.0 dB. Each period then adds its Norm value, LE term and
                    ' traffic-light surcharge, with no LE term at night.
                    xnn = 10 ^ (0.1 * LsFrei) + LogaVerkehr_1Q_R_1Ab_D
                    LrWohli_D = 10 * Math.Log10(xnn)
                    ' Objects with Status 1 add nothing to the accumulators here.
                    If RoadObject(QuellenSub(QuIndex).RID).Status <> 1 Then
                        LAIsoLogaGesAlleRoadQD = LAIsoLogaGesAlleRoadQD + 10 ^ (0.1 * (LrWohli_D + RoadObject(QuellenSub(QuIndex).RID).NormD + LE_D + AmpelZuschlagDay))
                        LAIsoLogaGesAlleRoadQE = LAIsoLogaGesAlleRoadQE + 10 ^ (0.1 * (LrWohli_D + RoadObject(QuellenSub(QuIndex).RID).NormE + LE_E + AmpelZuschlagEvening))
                        LAIsoLogaGesAlleRoadQN = LAIsoLogaGesAlleRoadQN + 10 ^ (0.1 * (LrWohli_D + RoadObject(QuellenSub(QuIndex).RID).NormN + AmpelZuschlagNight))
                    End If
                End If

                Xalt = ProjStpFeld(i).x : Yalt = ProjStpFeld(i).y
            End If
        Next i
    End Sub

    ''' <summary>
    ''' NMPB road walker: points are accepted and segments formed as in the RLS walker. For each
    ''' segment it derives source heights, runs voxel screening and AusbreitStrasseNMPB, sums six
    ''' frequency bands under two conditions weighted per period, and may add reflections before it
    ''' accumulates the result.
    ''' </summary>
    Friend Sub AusbreitProjStpNMPB(ByVal Abstp As Integer, ByVal QuIndex As Integer, ByVal LAb As Double)

        Dim DenkpunktNr As Integer
        Dim LAb_D As Double
        Dim Daempf1_A(8) As Double, Daempf1_B(8) As Double
        Dim Xalt As Double, Yalt As Double, XNeu As Double, YNeu As Double  'Aktuelle Projektions-Linienelement-Stützpunkte
        Dim Daempf2_A(8) As Double, Daempf2_B(8) As Double
        Dim LE_D As Double, LE_E As Double, LE_N As Double   '(A.11)
        Dim Z_d1 As Double, Z_d2 As Double, Z_d As Double
        Dim zDS1 As Double, zDS2 As Double
        Dim s As Double, Abschirmwinkel As Double 'Durchstoßpkt auf Linie zw. Quellpkt und Immisionsort [m]
        Dim BI_D As Double, BI_N As Double, BE As Double         'Für Bodendämpfungsterm
        Dim DLrefl() As Double, DLrefl_D() As Double, DLrefl_E() As Double, DLrefl_N() As Double
        Dim z0min As Double, z0max As Double, z0 As Double, h2aF As Double, h2aFS As Double
        Dim LS_D As Double, LS_E As Double, LS_N As Double
        Dim d1 As Double                         ' üblicher Abstand Emissionsort - Immissionsort
        ' This local sm2dl hides the shared one, so distances computed in this walker leave the
        ' shared value unchanged.
        Dim sm2dl As Double                      ' Abstand Immissionsort  - Mitte Teillinienelement
        Dim sm2dlH As Double
        Dim D_WertI As Double
        Dim dLams As Double
        Dim Di As Integer
        Dim RefZahl As Integer
        Dim DL As Double
        Dim LAbs As Double
        Dim LsFrei As Double
        Dim i As Integer

        Dim d2iMitGee As Double        ' Abstand Quelle Streuflächenelement - Mitte Teillinienelement
        Dim rxxx As Double
        Dim ExtEreigGeo As Double
        Dim Ls_meI_LogaAnteilRefl As Double, Ls_niI_LogaAnteilRefl As Double
        Dim Ls_Loga_ISO_Sum_Wirk_D As Double, Ls_Loga_ISO_Sum_Wirk_E As Double, Ls_Loga_ISO_Sum_Wirk_N As Double

        Dim d1xDL As Double

        Dim x1 As Double, y1 As Double

        Dim LmRefl_D As Double, LmRefl_N As Double

        Xalt = ProjStpFeld(0).x : Yalt = ProjStpFeld(0).y
        For i = 1 To Abstp
            LogaVerkehr_1Q_R_1Ab_D = 0
            LogaVerkehr_1Q_R_1Ab_E = 0
            LogaVerkehr_1Q_R_1Ab_N = 0
            If ProjStpFeldSm(i) <> -1 AndAlso ProjStpFeldSm(i) <> ProjStpFeldSm(i - 1) Then

                XNeu = ProjStpFeld(i).x : YNeu = ProjStpFeld(i).y  'Projektionslinienstützpunkt
                '
                ' Mittelpunkt der Teillinienelementes bestimmen
                DL = Geometrie.Dist(Xalt, Yalt, XNeu, YNeu)   'DL

                LAbschnittGes = LAbschnittGes + DL

                P11.X = Xalt : P11.Y = Yalt
                P22.X = XNeu : P22.Y = YNeu

                P33.X = Geometrie.MidLine(P11, P22).X
                P33.Y = Geometrie.MidLine(P11, P22).Y

                LAbs = 10 * Math.Log10(DL)

                sm2dl = Geometrie.Dist(P33.X, P33.Y, IP11X, IP11Y) 'Abstand Immi-Punkt (P33) und Quellteillinienmitte

                Dim zGv As Double, zG1 As Double, zGs1 As Double
                Dim RI As Integer
                Dim AI As Integer

                RI = QuellenSub(QuIndex).RID
                AI = QuellenSub(QuIndex).AID

                ' GelandeHohe gives the terrain height zG1 at the midpoint, using the object's
                ' Is_Abs mode and the bridge flag of section AI.
                Call GelandeHohe(RoadObject(RI).Is_Abs, P33.X, P33.Y, RoadObject(RI).Bridge(AI), zG1)

                ' Relative heights: zDS2 is the road height above ground and zDS1 that height plus
                ' terrain, e.g. zRel 2 on terrain 100 gives zDS1 = 102 and zDS2 = 2.
                If Not RoadObject(RI).Is_Abs Then
                    If RoadObject(RI).IsSteig Then
                        Dim D_GekoppelterAbstand As Double
                        D_GekoppelterAbstand = Geometrie.Dist(RoadObject(RI).x1M(AI), RoadObject(RI).y1M(AI), P33.X, P33.Y)
                        ' On sloped sections the height is interpolated between vertices AI and
                        ' AI+1 at the midpoint's distance from the section start (x1M, y1M) over
                        ' the 2D length l2D, so vertex AI+1 must exist.
                        Call Geometrie.hAufLinie_inAbst(D_GekoppelterAbstand, RoadObject(RI).l2D(AI), RoadObject(RI).zRel(AI), RoadObject(RI).zRel(AI + 1), zGv)
                    Else
                        zGv = RoadObject(RI).zRel(AI)
                    End If
                    zDS2 = zGv
                    zDS1 = zDS2 + zG1
                Else
                    If RoadObject(RI).IsSteig Then
                        Dim D_GekoppelterAbstand As Double
                        D_GekoppelterAbstand = Geometrie.Dist(RoadObject(RI).x1M(AI), RoadObject(RI).y1M(AI), P33.X, P33.Y)
                        Call Geometrie.hAufLinie_inAbst(D_GekoppelterAbstand, RoadObject(RI).l2D(AI), RoadObject(RI).zAbs(AI), RoadObject(RI).zAbs(AI + 1), zGv)
                    Else
                        zGv = RoadObject(RI).zAbs(AI)
                    End If
                    ' Absolute heights: zDS1 is the stored height and zDS2 its height above
                    ' terrain, clamped at 0. zAbs 105 on terrain 100 gives 5; zAbs 98 gives 0.
                    zDS1 = zGv
                    zDS2 = zDS1 - zG1    'Absolut hier
                    If zDS2 < 0 Then zDS2 = 0
                End If

                ' Voxel Abschirmung
                VoxelAbschirm(IP11X, IP11Y, P33.X, P33.Y)

                Dim LE_D_B As Double, LE_E_B As Double, LE_N_B As Double
                Dim ZwR As Integer

                ' LsFrei, the period weights LE_*_B and the two per-band attenuation sets
                ' Daempf1_* and Daempf2_* from this call drive the band loop below.
                Call AusbreitStrasseNMPB(False, -1, LAbs, P33.X, P33.Y, zDS1, zDS2, IP11X, IP11Y, IP11hRel, IP11hAbs, QuellenSub(QuIndex).RID, QuellenSub(QuIndex).AID, LsFrei,
                                     LE_D_B, LE_E_B, LE_N_B, Daempf1_A, Daempf1_B, Daempf2_A, Daempf2_B)

                ' The sums restart per segment, and only bands 2 to 7 of the 0..8 arrays enter
                ' them.
                Ls_Loga_ISO_Sum_Wirk_D = 0
                Ls_Loga_ISO_Sum_Wirk_E = 0
                Ls_Loga_ISO_Sum_Wirk_N = 0
                For Di = 2 To 7
                    LmRefl_D = RoadObject(RI).LmEReferenz + NMPBSpek(Di) + LAbs
                    ' Band level per condition: reference emission plus band spectrum and length
                    ' term, minus LsFrei, air absorption and that condition's two attenuation
                    ' terms.
                    Ls_meI_LogaAnteilRefl = LmRefl_D - LsFrei - AatmFeld(Di) - Daempf1_A(Di) - Daempf1_B(Di)
                    Ls_niI_LogaAnteilRefl = LmRefl_D - LsFrei - AatmFeld(Di) - Daempf2_A(Di) - Daempf2_B(Di)
                    ' Each period mixes the two conditions by its weight: LE_D_B = 0.5 with band
                    ' levels 40 and 34 dB gives 0.5·10^4 + 0.5·10^3.4 ≈ 6256, about 38 dB for that
                    ' band.
                    Ls_Loga_ISO_Sum_Wirk_D = Ls_Loga_ISO_Sum_Wirk_D + LE_D_B * 10 ^ (0.1 * Ls_meI_LogaAnteilRefl) + (1 - LE_D_B) * 10 ^ (0.1 * Ls_niI_LogaAnteilRefl)
                    Ls_Loga_ISO_Sum_Wirk_E = Ls_Loga_ISO_Sum_Wirk_E + LE_E_B * 10 ^ (0.1 * Ls_meI_LogaAnteilRefl) + (1 - LE_E_B) * 10 ^ (0.1 * Ls_niI_LogaAnteilRefl)
                    Ls_Loga_ISO_Sum_Wirk_N = Ls_Loga_ISO_Sum_Wirk_N + LE_N_B * 10 ^ (0.1 * Ls_meI_LogaAnteilRefl) + (1 - LE_N_B) * 10 ^ (0.1 * Ls_niI_LogaAnteilRefl)
                Next
                ' A zero sum leaves LS unchanged, so it keeps the previous segment's value (0
                ' before the first).
                If Ls_Loga_ISO_Sum_Wirk_D > 0 Then LS_D = 10 * Math.Log10(Ls_Loga_ISO_Sum_Wirk_D)
                If Ls_Loga_ISO_Sum_Wirk_E > 0 Then LS_E = 10 * Math.Log10(Ls_Loga_ISO_Sum_Wirk_E)
                If Ls_Loga_ISO_Sum_Wirk_N > 0 Then LS_N = 10 * Math.Log10(Ls_Loga_ISO_Sum_Wirk_N)
                '
                ' Reflexion
                '
                If Setup.RefZahl > 0 Then
                    ' Reflections receive the segment end points, midpoint, both heights and the
                    ' local sm2dl.
                    Reflexion(LArt_Enum.Straße, QArt_Enum.Linie, -1, False, -1, RI, AI, -1, P11.X, P11.Y, P22.X, P22.Y, P33.X, P33.Y, zDS2, zDS1, IP11X, IP11Y, IP11hRel, IP11hAbs, LAbs, sm2dl)
                End If

                ' Fülle Nimis-Rechenergebnisdatei --- Pegel gesammelt!
                If IPNr <> -1 Then
                    Dim ZEG_E_ET As Double, ZEG_E_EKU_1H As Double, ZEG_E_EKU_2H As Double
                    Dim ZEG_E_EKU_ungerade As Double, ZEG_E_EKU_gerade As Double
                    ' Per-object path as in the RLS walker, but LS_* already hold the period
                    ' weighting, and only the night reflection energy is kept in ILogaPegel_Ref.
                    DenkpunktNr = RoadObject(QuellenSub(QuIndex).RID).No

                    ErgebnisPegelRLS_Day(DenkpunktNr).ILogaPegel = ErgebnisPegelRLS_Day(DenkpunktNr).ILogaPegel + 10 ^ (0.1 * LS_D) + LogaVerkehr_1Q_R_1Ab_D
                    ErgebnisPegelRLS_Evening(DenkpunktNr).ILogaPegel = ErgebnisPegelRLS_Evening(DenkpunktNr).ILogaPegel + 10 ^ (0.1 * LS_E) + LogaVerkehr_1Q_R_1Ab_E
                    ErgebnisPegelRLS_Night(DenkpunktNr).ILogaPegel = ErgebnisPegelRLS_Night(DenkpunktNr).ILogaPegel + 10 ^ (0.1 * LS_N) + LogaVerkehr_1Q_R_1Ab_N
                    ErgebnisPegelRLS_Night(DenkpunktNr).ILogaPegel_Ref = ErgebnisPegelRLS_Night(DenkpunktNr).ILogaPegel_Ref + LogaVerkehr_1Q_R_1Ab_N

                Else
                    'Für den Beurteilungspegel am Ende der Teillinienelemente die Beiträge der
                    'Zerlegung in Teillinienelemente Logarithmisch aufsummieren.
                    'ohne Refl.-Anteil
                    '
                    If RoadObject(QuellenSub(QuIndex).RID).Status <> 1 Then
                        ' Reflection energies are not added in this branch, and Status 1 objects
                        ' are left out.
                        LAIsoLogaGesAlleRoadQD = LAIsoLogaGesAlleRoadQD + 10 ^ (0.1 * LS_D)
                        LAIsoLogaGesAlleRoadQE = LAIsoLogaGesAlleRoadQE + 10 ^ (0.1 * LS_E)
                        LAIsoLogaGesAlleRoadQN = LAIsoLogaGesAlleRoadQN + 10 ^ (0.1 * LS_N)
                    End If
                End If

                'Für die Auslegung der Projektionslinienstützpunkte weiter
                Xalt = ProjStpFeld(i).x : Yalt = ProjStpFeld(i).y

            End If
        Next i

    End Sub
    '---------------------------------------------------------------------------------------------------------
    '  Schiene   Schall 03
    '---------------------------------------------------------------------------------------------------------
    Friend Sub AusbreitProjStpS03(ByVal Abstp As Integer, ByVal QuIndex As Integer, ByVal LAb As Double)

        ' Rail walker for Schall 03: points are accepted and segments formed as in the road
        ' walkers. AusbreitS03 supplies LsFrei, LE_D and LE_E for each midpoint, and results go
        ' per rail object or into LAIsoLogaGesAlleRailQD/QE/QN.
        Dim DenkpunktNr As Integer
        Dim LAb_D As Double
        Dim Xalt As Double, Yalt As Double, XNeu As Double, YNeu As Double  'Aktuelle Projektions-Linienelement-Stützpunkte
        Dim LE_D As Double, LE_E As Double, LE_N As Double   '(A.11)
        Dim ZD2 As Double, Z_d2 As Double, Z_d1 As Double    'Höhe Stützpunkt für Abschirmung
        Dim s As Double, Abschirmwinkel As Double 'Durchstoßpkt auf Linie zw. Quellpkt und Immisionsort [m]
        Dim BI_D As Double, BI_N As Double, BE As Double         'Für Bodendämpfungsterm
        Dim DLrefl() As Double, DLrefl_D() As Double, DLrefl_E() As Double, DLrefl_N() As Double
        Dim z0min As Double, z0 As Double, h2aF As Double
        Dim LS_D As Double, LS_E As Double, LS_N As Double
        Dim D_WertI As Double, d2i As Double
        Dim dLams As Double
        Dim Di As Integer
        Dim RefZahl As Integer
        Dim DL As Double
        Dim LAbs As Double
        Dim LsFrei As Double
        Dim i As Integer

        Dim P31 As String, P35 As String, P37 As String, P3G As String
        Dim r9 As String
        Dim d2iMitGee As Double        ' Abstand Quelle Streuflächenelement - Mitte Teillinienelement
        Dim rxxx As Double
        Dim ExtEreigGeo As Double
        Dim h_Bar As Double
        Dim Ls_meI_LogaAnteilRefl As Double, Ls_niI_LogaAnteilRefl As Double
        Dim Ls_Loga_ISO_Sum_Wirk_D As Double, Ls_Loga_ISO_Sum_Wirk_N As Double

        Dim d1xDL As Double

        Dim x1 As Double, y1 As Double

        Xalt = ProjStpFeld(0).x : Yalt = ProjStpFeld(0).y
        For i = 1 To Abstp
            LogaVerkehr_1Q_R_1Ab_D = 0
            LogaVerkehr_1Q_R_1Ab_E = 0
            LogaVerkehr_1Q_R_1Ab_N = 0
            ' Entries of -1 and repeats of the previous point's entry are skipped, and their
            ' length merges into the next accepted segment.
            If ProjStpFeldSm(i) <> -1 AndAlso ProjStpFeldSm(i) <> ProjStpFeldSm(i - 1) Then

                XNeu = ProjStpFeld(i).x : YNeu = ProjStpFeld(i).y  'Projektionslinienstützpunkt

                'Mittelpunkt der Teillinienelementes bestimmen
                DL = Geometrie.Dist(Xalt, Yalt, XNeu, YNeu)   'DL
                LAbschnittGes = LAbschnittGes + DL

                P11.X = Xalt : P11.Y = Yalt
                P22.X = XNeu : P22.Y = YNeu

                P33.X = Geometrie.MidLine(P11, P22).X
                P33.Y = Geometrie.MidLine(P11, P22).Y

                LAbs = 10 * Math.Log10(DL)

                sm2dl = Geometrie.Dist(P33.X, P33.Y, IP11X, IP11Y) 'Abstand Immi-Punkt (P33) und Quellteillinienmitte

                ' Unlike the RLS call, the segment end points are passed as well as the midpoint
                ' and sm2dl.
                Call AusbreitS03(sm2dl, LAbs, P33.X, P33.Y, P11.X, P11.Y, P22.X, P22.Y, QuellenSub(QuIndex).RID, QuellenSub(QuIndex).AID,
                                   LsFrei, LE_D, LE_E)

                '  Fülle Nimis-Rechenergebnisdatei --- Pegel gesammelt!
                If IPNr <> -1 Then
                    ' Per-object path without a traffic-light surcharge; night uses LsFrei alone
                    ' plus the night reflection energy, which is also kept in ILogaPegel_Ref.
                    DenkpunktNr = RailObject(QuellenSub(QuIndex).RID).No
                    ErgebnisPegelS03_Day(DenkpunktNr).ILogaPegel = ErgebnisPegelS03_Day(DenkpunktNr).ILogaPegel + 10 ^ (0.1 * (LsFrei + LE_D)) + LogaVerkehr_1Q_R_1Ab_D
                    ErgebnisPegelS03_Evening(DenkpunktNr).ILogaPegel = ErgebnisPegelS03_Evening(DenkpunktNr).ILogaPegel + 10 ^ (0.1 * (LsFrei + LE_E)) + LogaVerkehr_1Q_R_1Ab_E
                    ErgebnisPegelS03_Night(DenkpunktNr).ILogaPegel = ErgebnisPegelS03_Night(DenkpunktNr).ILogaPegel + 10 ^ (0.1 * LsFrei) + LogaVerkehr_1Q_R_1Ab_N
                    ErgebnisPegelS03_Night(DenkpunktNr).ILogaPegel_Ref = ErgebnisPegelS03_Night(DenkpunktNr).ILogaPegel_Ref + LogaVerkehr_1Q_R_1Ab_N
                Else
                    Dim xnn As Double, LrWohli_D As Double, LrWohli_N As Double
                    ' Free-field and day reflection energies form LrWohli_D, the base for all
                    ' three periods; LsFrei 40 dB with no reflection gives 40 dB, to which day
                    ' adds NormD and LE_D.
                    xnn = 10 ^ (0.1 * LsFrei) + LogaVerkehr_1Q_R_1Ab_D
                    LrWohli_D = 10 * Math.Log10(xnn)

                    'Für den Beurteilungspegel am Ende der Tlinie die Beiträge der Zerlegung in Tlinien Logarithmisch aufsummieren. ohne Refl.-Anteil

                    If RailObject(QuellenSub(QuIndex).RID).Status <> 1 Then
                        ' Status 1 objects are excluded, and night adds only NormN with no LE
                        ' term.
                        LAIsoLogaGesAlleRailQD = LAIsoLogaGesAlleRailQD + 10 ^ (0.1 * (LrWohli_D + RailObject(QuellenSub(QuIndex).RID).NormD + LE_D))
                        LAIsoLogaGesAlleRailQE = LAIsoLogaGesAlleRailQE + 10 ^ (0.1 * (LrWohli_D + RailObject(QuellenSub(QuIndex).RID).NormE + LE_E))
                        LAIsoLogaGesAlleRailQN = LAIsoLogaGesAlleRailQN + 10 ^ (0.1 * (LrWohli_D + RailObject(QuellenSub(QuIndex).RID).NormN))
                    End If
                End If

                'Für die Auslegung der Projektionslinienstützpunkte weiter
                Xalt = ProjStpFeld(i).x : Yalt = ProjStpFeld(i).y

            End If    ' Nur neue Stützpunkte im Abstand des Gitterarrays werden bearbeitet

        Next i

    End Sub

End Class
