' Prepares the shared state that the RKern calculation reads later: octave-band tables, air
' absorption per band, result-table columns, a cell index of building and screen edges, and
' ground-grid dimensions. It also attaches sources to nearby edges or to the roofs they stand on,
' fills gaps in grid files, and converts operating times into level corrections. All of these
' methods talk to each other through class fields rather than parameters. VoxelFeld fills
' VoxelInt, which QuelleVorGebaude then reads through VoxelUmPunktIndBest. VoxelAbschirm fills
' AbschKFeld, which QuelleAufGebaude and AufGebaude_H then scan. BerechnungsVorbereitung calls
' QuelleVorGebaude near its end, so VoxelInt must already hold the edge index by then.
Imports System.IO
Imports System.IO.File
Imports System.Data
Imports System.Data.OleDb
Imports Rechenkern.Berechnung
Imports System.Runtime.Serialization.Formatters.Binary

Partial Public Class RKern


    ''' <summary>
    ''' Adds the 11 columns of a per-band result table: source kind, sub-source number, eight octave
    ''' bands and a total. Calling it twice on the same DataTable throws a DuplicateNameException,
    ''' because ADO.NET rejects repeated column names.
    ''' </summary>
    Public Sub TabSpalten(ByVal TabS As DataTable)

        TabS.Columns.Add("Quellart", GetType(String))
        TabS.Columns.Add("Teilquelle", GetType(Integer))
        TabS.Columns.Add("63", GetType(Double))
        TabS.Columns.Add("125", GetType(Double))
        TabS.Columns.Add("250", GetType(Double))
        TabS.Columns.Add("500", GetType(Double))
        TabS.Columns.Add("1k", GetType(Double))
        TabS.Columns.Add("2k", GetType(Double))
        TabS.Columns.Add("4k", GetType(Double))
        TabS.Columns.Add("8k", GetType(Double))
        TabS.Columns.Add("Ges", GetType(Double))

    End Sub

    ''' <summary>
    ''' Resets the per-run arrays and derives the per-band tables used by the calculation. It also
    ''' clamps the reflection settings, allocates the per-edge stamp arrays, attaches sources to
    ''' nearby edges and, where needed, couples adjoining screens.
    ''' </summary>
    Public Sub BerechnungsVorbereitung()
        Dim i As Integer
        Dim WSpeed As Double
        Dim WLaenge As Double
        Dim Alpha As Double
        Dim B As Double
        Dim h As Double
        Dim Ph As Double
        Dim Temp_Kelvin As Double
        Dim RefDruck As Double

        Dim f(8) As Double

        ' Each ReDim without Preserve discards old contents, so these obstacle buffers start empty
        ' with 10001 slots each.
        ReDim HindernisDB(10000)
        ReDim HindernisDBSm(10000)

        SchirmHDiff = 0.3

        ' Exact band centres from the base-10 series, rounded by Rund2; for example 10^(3*0.7) =
        ' 10^2.1 is about 125.89 rather than the nominal 125. Index 0 is unused, and bands run 1
        ' to 8 here and in every per-band array below.
        f(1) = Geometrie.Rund2(10 ^ (3 * 0.6)) '63Hz
        f(2) = Geometrie.Rund2(10 ^ (3 * 0.7)) '125Hz
        f(3) = Geometrie.Rund2(10 ^ (3 * 0.8)) '250Hz
        f(4) = Geometrie.Rund2(10 ^ (3 * 0.9)) '500Hz
        f(5) = Geometrie.Rund2(10 ^ (3 * 1.0)) '1kHZ
        f(6) = Geometrie.Rund2(10 ^ (3 * 1.1)) '2kHz
        f(7) = Geometrie.Rund2(10 ^ (3 * 1.2)) '4kHz
        f(8) = Geometrie.Rund2(10 ^ (3 * 1.3)) '8kHz

        OktavF(1) = 63
        OktavF(2) = 125
        OktavF(3) = 250
        OktavF(4) = 500
        OktavF(5) = 1000
        OktavF(6) = 2000
        OktavF(7) = 4000
        OktavF(8) = 8000

        WSpeed = 340
        ' Wavelength per band is the speed of sound divided by frequency; for example 340 / 1000
        ' gives 0.34 m at 1 kHz.
        OktavL(1) = WSpeed / 62.5 '63Hz
        OktavL(2) = WSpeed / 125 '125Hz
        OktavL(3) = WSpeed / 250 '250Hz
        OktavL(4) = WSpeed / 500 '500Hz
        OktavL(5) = WSpeed / 1000 '1kHZ
        OktavL(6) = WSpeed / 2000 '2kHz
        OktavL(7) = WSpeed / 4000 '4kHz
        OktavL(8) = WSpeed / 8000 '8kHz

        ' Saturation vapour pressure from temperature, then molar concentration of water vapour B
        ' from relative humidity. B is reused further down for a different intermediate value.
        Temp_Kelvin = Setup.Temperatur + 273.15 'Grad Kelvin
        RefDruck = 101.325 'kPa
        h = -6.8346 * (273.16 / Temp_Kelvin) ^ 1.261 + 4.6151
        Ph = RefDruck * (10 ^ h)
        B = Setup.Feuchte * (Ph / RefDruck)

        ' Relaxation frequencies fr0 and frn both depend on humidity B and temperature. They feed
        ' the per-band absorption formula in the loop below.
        fr0 = 24.0# + 40400 * B * (0.02 + B) / (0.391 + B)
        frn = (Temp_Kelvin / 293.15) ^ (-0.5) * (9.0# + 280 * B * Math.Exp(-4.17 * ((Temp_Kelvin / 293.15) ^ (-0.333333) - 1)))

        ' Despite its name, WLaenge holds the band frequency f(i), not the wavelength. 8.686
        ' converts nepers to decibels, so AlphaL(i) is the absorption coefficient times f squared
        ' times the temperature- and relaxation-dependent factor B.
        For i = 1 To 8

            WLaenge = f(i)
            Alpha = 8.686 * WLaenge * WLaenge

            B = 1.84 * 10 ^ (-11) * (Temp_Kelvin / 293.15) ^ (0.5) + (Temp_Kelvin / 293.15) ^ (-2.5) * (0.01275 * Math.Exp(-2239.1 / Temp_Kelvin) * (fr0 + (WLaenge * WLaenge) / fr0) ^ (-1) + 0.1068 * Math.Exp(-3352 / Temp_Kelvin) * (frn + (WLaenge * WLaenge) / frn) ^ (-1))

            AlphaL(i) = Alpha * B

        Next

        ' For the humidity 70 % with temperature 10, 20 or 30, fixed tabulated values replace the
        ' formula results. Any other temperature falls through the Select untouched and keeps the
        ' computed values.
        If Setup.Feuchte = 70 Then

            Select Case Setup.Temperatur

                Case 10
                    AlphaL(1) = 0.1
                    AlphaL(2) = 0.4
                    AlphaL(3) = 1.0
                    AlphaL(4) = 1.9
                    AlphaL(5) = 3.7
                    AlphaL(6) = 9.7
                    AlphaL(7) = 32.8
                    AlphaL(8) = 117.0

                Case 20
                    AlphaL(1) = 0.1
                    AlphaL(2) = 0.3
                    AlphaL(3) = 1.1
                    AlphaL(4) = 2.8
                    AlphaL(5) = 5.0
                    AlphaL(6) = 9.0
                    AlphaL(7) = 22.9
                    AlphaL(8) = 76.6

                Case 30
                    AlphaL(1) = 0.1
                    AlphaL(2) = 0.3
                    AlphaL(3) = 1.0
                    AlphaL(4) = 3.1
                    AlphaL(5) = 7.4
                    AlphaL(6) = 12.7
                    AlphaL(7) = 23.1
                    AlphaL(8) = 59.3

            End Select

            ' The tabulated values are written per kilometre, so they are divided by 1000 to match
            ' the scale of the computed ones; for example 3.7 becomes 0.0037. The temperature test
            ' must match the Case list above, or formula values would be divided too.
            If Setup.Temperatur = 10 Or Setup.Temperatur = 20 Or Setup.Temperatur = 30 Then
                For i = 1 To 8
                    AlphaL(i) = AlphaL(i) / 1000
                Next
            End If

        End If

        ' The same kind of override for 15 degrees at humidities 20, 50 or 80. It runs after the
        ' 70 % block, but the two conditions never both hold, so neither block overwrites the
        ' other.
        If Setup.Temperatur = 15 Then

            Select Case Setup.Feuchte

                Case 20
                    AlphaL(1) = 0.3
                    AlphaL(2) = 0.6
                    AlphaL(3) = 1.2
                    AlphaL(4) = 2.7
                    AlphaL(5) = 8.2
                    AlphaL(6) = 28.2
                    AlphaL(7) = 88.8
                    AlphaL(8) = 202

                Case 50
                    AlphaL(1) = 0.1
                    AlphaL(2) = 0.5
                    AlphaL(3) = 1.2
                    AlphaL(4) = 2.2
                    AlphaL(5) = 4.2
                    AlphaL(6) = 10.8
                    AlphaL(7) = 36.2
                    AlphaL(8) = 129

                Case 80
                    AlphaL(1) = 0.1
                    AlphaL(2) = 0.3
                    AlphaL(3) = 1.1
                    AlphaL(4) = 2.4
                    AlphaL(5) = 4.1
                    AlphaL(6) = 8.3
                    AlphaL(7) = 23.7
                    AlphaL(8) = 82.8

            End Select

            If Setup.Feuchte = 20 Or Setup.Feuchte = 50 Or Setup.Feuchte = 80 Then
                For i = 1 To 8
                    AlphaL(i) = AlphaL(i) / 1000
                Next
            End If

        End If

        ' When Setup.Iso9613 is 0, the 10 degree / 70 % case gets its own set, already on the
        ' divided scale. Because this runs last, it replaces the table values written above for
        ' that case.
        If Setup.Iso9613 = 0 Then
            If Setup.Temperatur = 10 And Setup.Feuchte = 70 Then
                AlphaL(1) = 0.0
                AlphaL(2) = 0.001
                AlphaL(3) = 0.001
                AlphaL(4) = 0.002
                AlphaL(5) = 0.004
                AlphaL(6) = 0.008
                AlphaL(7) = 0.021
                AlphaL(8) = 0.052
            End If
        End If

        ' A fixed set kept separately from AlphaL. It equals the 10 degree / 70 % table divided by
        ' 1000, for example 37 per mille at 1 kHz becomes 0.0037, and it ignores the Setup
        ' temperature and humidity.
        AlphaL_S03_14(1) = 0.0001
        AlphaL_S03_14(2) = 0.0004
        AlphaL_S03_14(3) = 0.001
        AlphaL_S03_14(4) = 0.0019
        AlphaL_S03_14(5) = 0.0037
        AlphaL_S03_14(6) = 0.0097
        AlphaL_S03_14(7) = 0.0328
        AlphaL_S03_14(8) = 0.117

        ' The reflection order is capped at 10, and secondary reflections are switched on for any
        ' order above 1. The separate order RefZahl_S03_12 is capped at 3.
        If Setup.RefZahl > 10 Then Setup.RefZahl = 10
        If Setup.RefZahl > 1 Then SekRef = True
        If Setup.RefZahl_S03_12 > 3 Then Setup.RefZahl_S03_12 = 3

        NMPBSpek(1) = 0.0
        NMPBSpek(2) = -14.5
        NMPBSpek(3) = -10.2
        NMPBSpek(4) = -7.2
        NMPBSpek(5) = -3.9
        NMPBSpek(6) = -6.4
        NMPBSpek(7) = -11.4
        NMPBSpek(8) = 0.0

        If Setup.RegRail = RailRoad.VBUSCH Then SBonus = 0


        For i = 0 To 17
            DayF(i) = 100
        Next
        For i = 0 To 17
            EveningF(i) = 75
        Next
        For i = 0 To 17
            NightF(i) = 100
        Next

        ' These loops run after the three above, so on return each of the 18 entries holds DayF 0,
        ' EveningF 75 and NightF 0.
        For i = 0 To 17
            DayF(i) = 0
        Next
        For i = 0 To 17
            EveningF(i) = 75
        Next
        For i = 0 To 17
            NightF(i) = 0
        Next

        ' Edge sorting is only done when edges exist.
        If KantenAbschZahl > 0 Then SortEckStreifen()

        ' Three-element scratch arrays for triangle corners, indexed 0 to 2.
        ReDim DreieckX(2)
        ReDim DreieckY(2)
        ReDim Dreieck_X(2)
        ReDim Dreieck_Y(2)

        ' DzFeld gets nine entries so that bands 1 to 8 can be addressed directly.
        ReDim DzFeld(8)

        If KantenAbschZahl > 0 Then

            ' Per-edge stamp arrays, one slot per edge. QuelleVorGebaude compares KantenStrahlIDDz
            ' against the running StrahlIDDz, so it needs this array sized before it is called.
            ReDim KantenStrahlIDDz(KantenAbschZahl)
            ReDim KantenStrahlIDRef(KantenAbschZahl)
            ReDim KantenStrahlIDRefM(KantenAbschZahl)
            ReDim KantenStrahlIDProjRef(KantenAbschZahl)
            ReDim KStrahlIDSeit(KantenAbschZahl)
        End If

        ' Holds 37 values (0 to 36) for each industrial source index.
        ReDim RWW36(InduAnzahl, 36)

        QuelleVorGebaude()

        ' Screen coupling runs only when industrial sources exist and SeitBeug is set.
        If InduAnzahl > 0 AndAlso SeitBeug Then
            SchirmGebaudeVerlinkung()
        End If

    End Sub

    ''' <summary>
    ''' Fills cells of an ESRI grid whose value is exactly 10 with the mean of their usable eight
    ''' neighbours, rounded to 2 decimals. The file is opened twice: GArrayA is only read and Grid
    ''' is only written. Every fill therefore uses the original neighbour values, so a newly filled
    ''' cell never feeds into the cell next to it. If either Open fails, the method returns without
    ''' saving anything.
    ''' </summary>
    Friend Sub InterUnterGebaude(ByVal GridDatei As String)
        Dim outfi As FileInfo
        Dim Grid As EsriGrid
        Dim Wert As Double
        Dim i As Integer
        Dim Wi As Double
        Dim InterZahl As Integer
        Dim WertF(7) As Double
        Dim ib As Boolean
        Dim GArrayA As EsriGrid
        Dim NUCOLS As Integer
        Dim NUROWS As Integer

        GArrayA = New EsriGrid
        GArrayA.Path = GridDatei
        ib = GArrayA.Open
        If Not ib Then
            Exit Sub
        End If
        Grid = New EsriGrid
        Grid.Path = GridDatei
        ib = Grid.Open
        If Not ib Then
            Exit Sub
        End If

        outfi = New FileInfo(GArrayA.Path)

        If My.Computer.FileSystem.FileExists(GridDatei) Then

            ' The upper indices are inclusive, so a grid with NCOLS 100 is scanned for columns 0
            ' to 99.
            NUCOLS = GArrayA.NCOLS - 1
            NUROWS = GArrayA.NROWS - 1

            For ColI = 0 To NUCOLS
                For RowI = 0 To NUROWS
                    Wert = GArrayA.GridValue(ColI, RowI)

                    ' Clearing WertF for every cell makes neighbours outside the border read as 0.
                    ' Zero is one of the skipped values below, so border cells average fewer
                    ' neighbours.
                    ReDim WertF(7)

                    ' Neighbour slots run 0 to 7: row above (left, centre, right), same row (left,
                    ' right), row below (left, centre, right). Each slot is guarded so it never
                    ' reads outside the grid.
                    If Wert = 10.0# Then

                        If ColI > 0 And RowI > 0 Then
                            WertF(0) = GArrayA(ColI - 1, RowI - 1)
                        End If
                        If RowI > 0 Then
                            WertF(1) = GArrayA(ColI, RowI - 1)
                        End If
                        If ColI < NUCOLS And RowI > 0 Then
                            WertF(2) = GArrayA(ColI + 1, RowI - 1)
                        End If
                        If ColI > 0 Then
                            WertF(3) = GArrayA(ColI - 1, RowI)
                        End If
                        If ColI < NUCOLS Then
                            WertF(4) = GArrayA(ColI + 1, RowI)
                        End If
                        If ColI > 0 And RowI < NUROWS Then
                            WertF(5) = GArrayA(ColI - 1, RowI + 1)
                        End If
                        If RowI < NUROWS Then
                            WertF(6) = GArrayA(ColI, RowI + 1)
                        End If
                        If ColI < NUCOLS And RowI < NUROWS Then
                            WertF(7) = GArrayA(ColI + 1, RowI + 1)
                        End If

                        Wi = 0
                        InterZahl = 0
                        For i = 0 To 7
                            ' Neighbours equal to 0, 10, -99 or -96 are excluded from the mean.
                            ' For example, neighbours 50.2 and 51.0 with the rest excluded give
                            ' 101.2 / 2 = 50.6.
                            If WertF(i) = 0.0 Then
                            ElseIf WertF(i) = 10.0# Then
                            ElseIf WertF(i) = -99.0# Then
                            ElseIf WertF(i) = -96.0# Then
                            Else
                                Wi = Wi + WertF(i)
                                InterZahl = InterZahl + 1
                            End If
                        Next

                        ' If no neighbour qualifies, the cell keeps its value of 10.
                        If InterZahl > 0 Then

                            Dim tWert = Wi / (InterZahl * 1.0)
                            Grid(ColI, RowI) = Math.Round(tWert, 2)

                        End If
                    End If

                Next
            Next

        End If

        ' Save is reached whenever both opens succeeded, even if the file check above skipped the
        ' fill loop.
        Grid.Save()

    End Sub

    ''' <summary>
    ''' Builds VoxelInt, a square-cell index of edges. Slot 0 of each cell holds the count, and
    ''' slots 1 onward hold the indices into Kanten of the edges touching that cell. The same pass
    ''' also sets the cell size DGXY, the reflection search radius in cells (IndRMax) and the cell
    ''' counts used elsewhere.
    ''' </summary>
    Friend Sub VoxelFeld()
        Dim GInd As Integer
        Dim IDRasterXE As Integer
        Dim IDRasterXA As Integer
        Dim IDRasterYE As Integer
        Dim IDRasterYA As Integer
        Dim IDRasterXC As Integer
        Dim IDRasterYC As Integer
        Dim XGRX As Double
        Dim YGRY As Double
        Dim XGAX As Double
        Dim YGAY As Double
        Dim VOBZahl As Integer
        Dim VoxelDimX As Integer
        Dim VoxelDimY As Integer
        Dim VoxelDimZ As Integer
        Dim ZVB As Integer
        Dim SchnittPX As Double
        Dim SchnittPY As Double
        Dim IDRasterXEC As Integer
        Dim IDRasterYEC As Integer
        Dim IAnzSchnitte As Integer
        Dim E1X As Double
        Dim E1Y As Double
        Dim E2X As Double
        Dim E2Y As Double
        Dim E3X As Double
        Dim E3Y As Double
        Dim E4X As Double
        Dim E4Y As Double
        Dim ZEckX As Double
        Dim ZEckY As Double
        Dim ICSi As Integer
        Dim GebInt As Boolean

        VoxelDimZ = 2

        DGXY = 40

        ' A first cell count at 40 m is used only to estimate the density ZVB, the number of
        ' elements per cell. For example, XGAusD 4000 and YGAusD 2000 give 101 * 51 = 5151 cells;
        ' 200000 elements give about 39 per cell, which switches DGXY to 10.
        XDGZahl = Int(Setup.XGAusD / DGXY + 1)
        YDGZahl = Int(Setup.YGAusD / DGXY + 1)

        ZVB = AnzGelelemente / (XDGZahl * YDGZahl)

        Select Case ZVB
            Case Is < 20
                DGXY = 40

            Case Else
                DGXY = 10

        End Select

        ' The reflection radius is converted to whole cells, with at least one cell unless the
        ' radius is 0. If the result exceeds 500 m it is lowered by one cell and written back. For
        ' example, radius 520 at DGXY 10 gives 52, then 51, and Setup.ReflRadius becomes 510.
        IndRMax = Int(System.Math.Round(Setup.ReflRadius / DGXY))
        If IndRMax = 0 Then IndRMax = 1
        If Setup.ReflRadius = 0 Then IndRMax = 0

        If IndRMax * DGXY > 500 Then
            IndRMax = IndRMax - 1
            Setup.ReflRadius = IndRMax * DGXY
        End If

        IndRMaxQuad = Int(IndRMax ^ 2)

        ' The cell counts are recomputed because DGXY may have changed above.
        XDGZahl = Int(Setup.XGAusD / DGXY + 1)
        YDGZahl = Int(Setup.YGAusD / DGXY + 1)

        VOBZahl = 200

        ' Two extra cells in x and y leave room for the one-cell margin added around each edge
        ' below. The third dimension starts with 200 slots and grows on demand.
        VoxelDimX = XDGZahl + VoxelDimZ
        VoxelDimY = YDGZahl + VoxelDimZ
        ReDim VoxelInt(VoxelDimX, VoxelDimY, VOBZahl)

        For GInd = 0 To KantenAbschZahl - 1

            ' Edges whose start point has neither coordinate above 0 are left out of the index.
            If Kanten(GInd).x1 > 0 Or Kanten(GInd).y1 > 0 Then

                XGRX = (System.Math.Min(Kanten(GInd).x1, Kanten(GInd).x2) - Setup.ModelMinX) / DGXY
                XGAX = (System.Math.Max(Kanten(GInd).x1, Kanten(GInd).x2) - Setup.ModelMinX) / DGXY
                YGRY = (System.Math.Min(Kanten(GInd).y1, Kanten(GInd).y2) - Setup.ModelMinY) / DGXY
                YGAY = (System.Math.Max(Kanten(GInd).y1, Kanten(GInd).y2) - Setup.ModelMinY) / DGXY

                ' The edge's bounding box is converted to cell indices and widened by one cell on
                ' each side. This makes sure every cell the edge may cross is tested.
                IDRasterXA = CInt(Int(XGRX)) - 1
                IDRasterXE = CInt(Int(XGAX)) + 1
                IDRasterYA = CInt(Int(YGRY)) - 1
                IDRasterYE = CInt(Int(YGAY)) + 1

                For IDRasterXC = IDRasterXA To IDRasterXE
                    For IDRasterYC = IDRasterYA To IDRasterYE

                        IAnzSchnitte = 0
                        ' Cell C spans ModelMin + DGXY*(C-1) to ModelMin + DGXY*C. E1 to E4 are
                        ' its corners, listed in order around the cell, so consecutive pairs form
                        ' the four sides tested below.
                        E1X = Setup.ModelMinX + DGXY * (IDRasterXC - 1)
                        E1Y = Setup.ModelMinY + DGXY * (IDRasterYC - 1)
                        E2X = Setup.ModelMinX + DGXY * (IDRasterXC - 1)
                        E2Y = Setup.ModelMinY + DGXY * IDRasterYC
                        E3X = Setup.ModelMinX + DGXY * IDRasterXC
                        E3Y = Setup.ModelMinY + DGXY * IDRasterYC
                        E4X = Setup.ModelMinX + DGXY * IDRasterXC
                        E4Y = Setup.ModelMinY + DGXY * (IDRasterYC - 1)
                        ' Segment 1
                        GebInt = Geometrie.SegmentsIntersect(Kanten(GInd).x1, Kanten(GInd).y1, Kanten(GInd).x2, Kanten(GInd).y2,
                        E1X, E1Y, E2X, E2Y,
                        SchnittPX, SchnittPY)

                        If GebInt Then
                            IAnzSchnitte = IAnzSchnitte + 1
                        End If
                        ' Segment 2
                        GebInt = Geometrie.SegmentsIntersect(Kanten(GInd).x1, Kanten(GInd).y1, Kanten(GInd).x2, Kanten(GInd).y2,
                        E2X, E2Y, E3X, E3Y,
                        SchnittPX, SchnittPY)

                        If GebInt Then
                            IAnzSchnitte = IAnzSchnitte + 1
                        End If
                        ' Segment 3
                        GebInt = Geometrie.SegmentsIntersect(Kanten(GInd).x1, Kanten(GInd).y1, Kanten(GInd).x2, Kanten(GInd).y2,
                        E3X, E3Y, E4X, E4Y,
                        SchnittPX, SchnittPY)

                        If GebInt Then
                            IAnzSchnitte = IAnzSchnitte + 1
                        End If
                        ' Segment 4
                        GebInt = Geometrie.SegmentsIntersect(Kanten(GInd).x1, Kanten(GInd).y1, Kanten(GInd).x2, Kanten(GInd).y2,
                        E4X, E4Y, E1X, E1Y,
                        SchnittPX, SchnittPY)

                        If GebInt Then
                            IAnzSchnitte = IAnzSchnitte + 1
                        End If
                        ' An edge that lies wholly inside a cell crosses no side, so each endpoint
                        ' is also mapped to its cell. For example, with DGXY 10, ModelMinX 0 and x
                        ' 25, floor(2.5) + 1 = 3, which is the cell spanning 20 to 30.
                        ZEckX = Kanten(GInd).x1
                        ZEckY = Kanten(GInd).y1

                        IDRasterXEC = Int(Math.Floor((ZEckX - Setup.ModelMinX) / DGXY) + 1)
                        IDRasterYEC = Int(Math.Floor((ZEckY - Setup.ModelMinY) / DGXY) + 1)
                        If IDRasterXC = IDRasterXEC And IDRasterYC = IDRasterYEC Then
                            IAnzSchnitte = 1
                        End If

                        ZEckX = Kanten(GInd).x2
                        ZEckY = Kanten(GInd).y2

                        IDRasterXEC = Int(Math.Floor((ZEckX - Setup.ModelMinX) / DGXY) + 1)
                        IDRasterYEC = Int(Math.Floor((ZEckY - Setup.ModelMinY) / DGXY) + 1)
                        If IDRasterXC = IDRasterXEC And IDRasterYC = IDRasterYEC Then
                            IAnzSchnitte = 1
                        End If

                        If IAnzSchnitte >= 1 Then

                            ICSi = VoxelInt(IDRasterXC, IDRasterYC, 0)
                            ' A cell holds at most 1000 edges; further edges are not recorded.
                            ' When the next slot reaches the current depth, the array grows by
                            ' 100. ReDim Preserve works here because only the last dimension
                            ' changes.
                            If ICSi + 1 <= 1000 Then

                                If ICSi + 1 >= VOBZahl Then
                                    VOBZahl = VOBZahl + 100
                                    ReDim Preserve VoxelInt(VoxelDimX, VoxelDimY, VOBZahl)
                                End If
                                VoxelInt(IDRasterXC, IDRasterYC, ICSi + 1) = GInd
                                VoxelInt(IDRasterXC, IDRasterYC, 0) = ICSi + 1
                            End If

                        End If

                    Next
                Next


            End If

        Next

    End Sub

    ''' <summary>
    ''' Finds, for each point source and each area source with KO_W of 3 or more, the nearest edge
    ''' of kind 3 or 8 that is closer than AbstKantMin. It searches only the cells returned by
    ''' VoxelUmPunktIndBest, so VoxelInt must already be built. The index of the chosen edge is
    ''' stored in Kante.
    ''' </summary>
    Friend Sub QuelleVorGebaude()

        For IndexPS As Integer = 0 To PQAnzahl - 1

            ' Every point source is reset to -1 first, so sources with no qualifying edge, or with
            ' KO_W below 3, end up with -1.
            PointObject(IndexPS).Kante = -1

            If PointObject(IndexPS).KO_W >= 3 Then

                Dim d1 As Integer
                Dim i As Integer
                Dim xi As Integer
                Dim yi As Integer
                Dim sk As Integer
                Dim Abstand As Double
                Dim dist_min As Double
                Dim D_Index_K As Integer
                Dim IDDistPunkt As Geometrie.Coord
                Dim ID1Punkt As Geometrie.Coord
                Dim ID2Punkt As Geometrie.Coord
                Dim PPNRID As Geometrie.Coord

                ' Fills ReVIndQIPX and ReVIndQIPY with d1 cell indices around the source point.
                VoxelUmPunktIndBest(PointObject(IndexPS).x1, PointObject(IndexPS).y1, d1, 1)
                ' Starting at AbstKantMin means only edges strictly closer than that threshold can
                ' be chosen.
                dist_min = AbstKantMin
                D_Index_K = -1

                For i = 0 To d1 - 1
                    xi = ReVIndQIPX(i)
                    yi = ReVIndQIPY(i)

                    For ck = 1 To VoxelInt(xi, yi, 0)
                        sk = VoxelInt(xi, yi, ck)
                        ' An edge whose stamp equals the current StrahlIDDz is skipped.
                        If KantenStrahlIDDz(sk) <> StrahlIDDz Then
                            If Kanten(sk).Art = 3 Or Kanten(sk).Art = 8 Then

                                ID1Punkt.X = Kanten(sk).x1
                                ID1Punkt.Y = Kanten(sk).y1
                                ID2Punkt.X = Kanten(sk).x2
                                ID2Punkt.Y = Kanten(sk).y2
                                PPNRID.X = PointObject(IndexPS).x1
                                PPNRID.Y = PointObject(IndexPS).y1

                                ' The distance is measured to the closest point on the segment,
                                ' not to the infinite line. A source beyond an endpoint is
                                ' therefore measured to that endpoint.
                                Geometrie.FindClosestPointOnLineSegment(PPNRID, ID1Punkt, ID2Punkt, IDDistPunkt)
                                Abstand = Geometrie.Dist(IDDistPunkt.X, IDDistPunkt.Y, PPNRID.X, PPNRID.Y)
                                If Abstand < dist_min Then
                                    D_Index_K = sk
                                    dist_min = Abstand
                                End If

                            End If
                        End If
                    Next

                    ' In this loop the counter advances after each cell; in the area loop below it
                    ' advances once per area.
                    StrahlIDDz = StrahlIDDz + 1
                Next

                If D_Index_K > -1 Then
                    PointObject(IndexPS).Kante = D_Index_K
                End If
            End If
        Next

        For PVAOb As Integer = 0 To VAQAnzahl - 1

            If VAreaObject(PVAOb).KO_W >= 3 Then

                Dim d1 As Integer
                Dim i As Integer
                Dim xi As Integer
                Dim yi As Integer
                Dim sk As Integer
                Dim Abstand As Double
                Dim dist_min As Double
                Dim D_Index_K As Integer
                Dim IDDistPunkt As Geometrie.Coord
                Dim ID1Punkt As Geometrie.Coord
                Dim ID2Punkt As Geometrie.Coord
                Dim PPNRID As Geometrie.Coord

                ' An area source is represented by the midpoint of its first side, between
                ' vertices 0 and 1. P11, P22 and P33 are class fields, so their values survive
                ' after this method returns.
                P11.X = VAreaObject(PVAOb).x1(0)
                P11.Y = VAreaObject(PVAOb).y1(0)
                P22.X = VAreaObject(PVAOb).x1(1)
                P22.Y = VAreaObject(PVAOb).y1(1)

                P33.X = Geometrie.MidLine(P11, P22).X
                P33.Y = Geometrie.MidLine(P11, P22).Y

                VoxelUmPunktIndBest(P33.X, P33.Y, d1, 1)
                dist_min = AbstKantMin
                D_Index_K = -1

                For i = 0 To d1 - 1
                    xi = ReVIndQIPX(i)
                    yi = ReVIndQIPY(i)

                    For ck = 1 To VoxelInt(xi, yi, 0)
                        sk = VoxelInt(xi, yi, ck)
                        If KantenStrahlIDDz(sk) <> StrahlIDDz Then
                            If Kanten(sk).Art = 3 Or Kanten(sk).Art = 8 Then
                                ID1Punkt.X = Kanten(sk).x1
                                ID1Punkt.Y = Kanten(sk).y1
                                ID2Punkt.X = Kanten(sk).x2
                                ID2Punkt.Y = Kanten(sk).y2
                                PPNRID.X = P33.X
                                PPNRID.Y = P33.Y
                                Geometrie.FindClosestPointOnLineSegment(PPNRID, ID1Punkt, ID2Punkt, IDDistPunkt)
                                Abstand = Geometrie.Dist(IDDistPunkt.X, IDDistPunkt.Y, PPNRID.X, PPNRID.Y)

                                ' For areas an edge also qualifies only if its absolute height
                                ' z1Abs is at least the area's zoAbs(0).
                                If Abstand < dist_min And Kanten(sk).z1Abs >= VAreaObject(PVAOb).zoAbs(0) Then
                                    D_Index_K = sk
                                    dist_min = Abstand
                                End If

                            End If
                        End If
                    Next
                Next
                StrahlIDDz = StrahlIDDz + 1

                ' Unlike point sources, an area source's Kante is not reset, so it keeps its
                ' earlier value when no edge qualifies.
                If D_Index_K > -1 Then
                    VAreaObject(PVAOb).Kante = D_Index_K
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' For point sources flagged AufGebaude, finds the tallest building whose outline contains the
    ''' source and raises the source heights by that building's heights. Candidate buildings come
    ''' from the edges that VoxelAbschirm collects into AbschKFeld along a path from the source to a
    ''' probe point.
    ''' </summary>
    Friend Sub QuelleAufGebaude()

        For IndexPS As Integer = 0 To PQAnzahl - 1

            Dim X_Pruf As Double
            Dim Y_Pruf As Double
            Dim fg As Boolean
            Dim i As Integer
            Dim GNummer As Integer
            Dim r_InsideH As Integer
            Dim D_Index_K As Integer
            Dim MaxHeight_Kante As Double
            Dim KNr As Integer

            If PointObject(IndexPS).AufGebaude Then

                ' KoordInAbstand derives the probe point X_Pruf, Y_Pruf from the source, the
                ' distance 500 and the model minimum. VoxelAbschirm then fills AbschKFeld with a
                ' count in slot 0 and edge indices in slots 1 to count.
                Geometrie.KoordInAbstand(500, PointObject(IndexPS).x1, PointObject(IndexPS).y1, Setup.ModelMinX, Setup.ModelMinY, X_Pruf, Y_Pruf, fg)

                VoxelAbschirm(PointObject(IndexPS).x1, PointObject(IndexPS).y1, X_Pruf, Y_Pruf)

                D_Index_K = -1
                MaxHeight_Kante = -99999

                ' One building has several edges, so the dictionary keeps each building number
                ' once.
                Dim BList As New Dictionary(Of Integer, Integer)
                For i = AbschKFeld(0) To 1 Step -1
                    If Kanten(AbschKFeld(i)).Art = 3 Then
                        KNr = Kanten(AbschKFeld(i)).No
                        If BList.ContainsKey(KNr) = False Then
                            BList.Add(Kanten(AbschKFeld(i)).No, Kanten(AbschKFeld(i)).No)
                        End If
                    End If
                Next

                For Each GNummer In BList.Values

                    Geometrie.INSIDE(BuildingObject(GNummer).x1, BuildingObject(GNummer).y1, BuildingObject(GNummer).StpZahl - 1, PointObject(IndexPS).x1, PointObject(IndexPS).y1, r_InsideH)
                    ' INSIDE returning 4 is taken as "point inside". Among the buildings that
                    ' contain the source, the one with the largest zRel(0) wins.
                    If r_InsideH = 4 AndAlso MaxHeight_Kante < BuildingObject(GNummer).zRel(0) Then
                        MaxHeight_Kante = BuildingObject(GNummer).zRel(0)
                        D_Index_K = GNummer
                    End If
                Next

                If D_Index_K > -1 Then
                    If BuildingObject(D_Index_K).Is_Abs Then
                        ' z1Abs is always computed from the old z1Rel plus the building's zAbs(0).
                        ' z1Rel is raised only for non-absolute buildings, after z1Abs. For
                        ' example, z1Rel 2, zAbs 110 and zRel 12 give z1Abs 112 and z1Rel 14.
                        PointObject(IndexPS).z1Abs = PointObject(IndexPS).z1Rel + BuildingObject(D_Index_K).zAbs(0)
                    Else
                        PointObject(IndexPS).z1Abs = PointObject(IndexPS).z1Rel + BuildingObject(D_Index_K).zAbs(0)
                        PointObject(IndexPS).z1Rel = PointObject(IndexPS).z1Rel + BuildingObject(D_Index_K).zRel(0)
                    End If
                End If

            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns zRel(0) of the first building other than GNo that contains the point. It scans the
    ''' edges that VoxelAbschirm collects between the point and the model minimum, from the last
    ''' entry back. If none contains the point, the result stays at the Double default of 0.
    ''' </summary>
    Friend Function AufGebaude_H(XPruf As Double, YPruf As Double, GNo As Integer) As Double

        VoxelAbschirm(XPruf, YPruf, Setup.ModelMinX, Setup.ModelMinY)
        Dim VRzahl As Integer
        Dim Gno1 As Integer
        Dim Rin As Integer

        For VRzahl = AbschKFeld(0) To 1 Step -1
            If Kanten(AbschKFeld(VRzahl)).Art = 3 Then
                Gno1 = Kanten(AbschKFeld(VRzahl)).No
                If GNo <> Gno1 Then
                    InsideDiesemGebaude(XPruf, YPruf, Gno1, Rin)
                    If Rin = 4 Then
                        AufGebaude_H = BuildingObject(Gno1).zRel(0)
                        Exit For
                    End If
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Converts operating times into level corrections in dB, relative to each period's reference
    ''' time times 60. For example, TD 120 with RefTime_Indu_D 16 gives 10*log10(120/960), about
    ''' -9.03 dB. Results above 0 are capped at 0, and a time of 0 gives -200, which practically
    ''' mutes that period. With Use_TE false, all three corrections are 0.
    ''' </summary>
    Friend Sub ZeitBewertungIndu(ByVal Use_TE As Boolean, ByVal TD As Double, ByVal TE As Double, ByVal TN As Double, ByRef TDdB As Double, ByRef TEdB As Double, ByRef TNdB As Double)

        If Use_TE = False Then
            TDdB = 0.0
            TEdB = 0.0
            TNdB = 0.0
        Else
            If TD <> 0 Then
                TDdB = 10 * System.Math.Log10(TD / (RefTime_Indu_D * 60))
                If TDdB > 0 Then TDdB = 0
            Else
                TDdB = -200
            End If
            If TE <> 0 Then
                TEdB = 10 * System.Math.Log10(TE / (RefTime_Indu_E * 60))
                If TEdB > 0 Then TEdB = 0
            Else
                TEdB = -200
            End If
            If TN <> 0 Then
                TNdB = 10 * System.Math.Log10(TN / (RefTime_Indu_N * 60))
                If TNdB > 0 Then TNdB = 0
            Else
                TNdB = -200
            End If

        End If


    End Sub

    ''' <summary>
    ''' Links each screen (edges of kind 8) to another screen whose start or end point lies within
    ''' 0.2 of one of its own. The edge index of the other screen is stored in Gekoppelt. When
    ''' several screens touch, the last one found in edge order wins.
    ''' </summary>
    Friend Sub SchirmGebaudeVerlinkung()

        Dim i As Integer
        Dim ix As Integer
        Dim SeitenZahl As Integer
        Dim SeitenPosition As Integer
        Dim k1 As Integer
        Dim k2 As Integer
        Dim x1 As Double
        Dim y1 As Double
        Dim x2 As Double
        Dim y2 As Double
        Dim x11 As Double
        Dim y11 As Double
        Dim x22 As Double
        Dim y22 As Double
        Dim GH1 As Integer
        Dim GH2 As Integer

        GH1 = -1
        GH2 = -1

        For HKI = 0 To KantenAbschZahl - 1
            ' GH2 holds the object number last handled. This skips the following consecutive edges
            ' of the same screen, so each screen is processed once from its first edge.
            If Kanten(HKI).No <> GH2 Then
                If Kanten(HKI).Art = 8 Then

                    SeitenPosition = Kanten(HKI).StpPos
                    SeitenZahl = Kanten(HKI).StpZahl
                    ' StpPos is the edge's position within its object, and an object with StpZahl
                    ' vertices has StpZahl - 1 edges. For example, StpPos 0 and StpZahl 5 give
                    ' edges HKI to HKI+3, with the start taken from the first edge and the end
                    ' from the last.
                    k1 = HKI - SeitenPosition
                    k2 = (HKI - SeitenPosition) + SeitenZahl - 2
                    x1 = Kanten(k1).x1
                    y1 = Kanten(k1).y1
                    x2 = Kanten(k2).x2
                    y2 = Kanten(k2).y2


                    i = 0
                    GH2 = -1

                    For ix = 0 To KantenAbschZahl - 1
                        ' The inner GH2 tracks the previous edge's object, so only the first edge
                        ' of each other screen is compared. It is then restored from HKI for the
                        ' outer skip.
                        If Kanten(ix).No <> GH2 Then
                            If Kanten(ix).Art = 8 AndAlso ix <> HKI Then

                                SeitenPosition = Kanten(ix).StpPos
                                SeitenZahl = Kanten(ix).StpZahl
                                k1 = ix - SeitenPosition
                                k2 = (ix - SeitenPosition) + SeitenZahl - 2
                                x11 = Kanten(k1).x1
                                y11 = Kanten(k1).y1
                                x22 = Kanten(k2).x2
                                y22 = Kanten(k2).y2
                                If Geometrie.Dist(x1, y1, x11, y11) < 0.2 Then
                                    Kanten(HKI).Gekoppelt = ix
                                End If
                                If Geometrie.Dist(x2, y2, x11, y11) < 0.2 Then
                                    Kanten(HKI).Gekoppelt = ix
                                End If
                                If Geometrie.Dist(x1, y1, x22, y22) < 0.2 Then
                                    Kanten(HKI).Gekoppelt = ix
                                End If
                                If Geometrie.Dist(x2, y2, x22, y22) < 0.2 Then
                                    Kanten(HKI).Gekoppelt = ix
                                End If
                            End If
                        End If
                        GH2 = Kanten(ix).No
                    Next
                    GH2 = Kanten(HKI).No
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Sets AusserhalbBer to 0 when the point held in the fields IP11X and IP11Y lies inside any
    ''' calculation area, and to 1 otherwise. With no areas it stays 1.
    ''' </summary>
    Friend Sub PrufRasterInBer(ByRef AusserhalbBer As Integer)

        Dim i As Integer
        Dim ZCBi As Integer

        AusserhalbBer = 1

        For CAI = 0 To CalcAreaAnzahl - 1

            ' The vertices are copied into arrays one element longer than StpZahl; the extra
            ' element stays 0.
            Dim IP11X1(CalcAreaObject(CAI).StpZahl) As Double
            Dim IP11Y1(CalcAreaObject(CAI).StpZahl) As Double

            For i = 0 To CalcAreaObject(CAI).StpZahl - 1
                IP11X1(i) = CalcAreaObject(CAI).x1(i)
                IP11Y1(i) = CalcAreaObject(CAI).y1(i)
            Next
            Geometrie.INSIDE(IP11X1, IP11Y1, CalcAreaObject(CAI).StpZahl, IP11X, IP11Y, ZCBi)

            If ZCBi = 4 Then
                AusserhalbBer = 0
                Exit For
            End If


        Next

    End Sub

    ''' <summary>
    ''' Sets up the ground grid. The lower-left corner is snapped to integers, and the extent is
    ''' rounded to whole multiples of GKartAufl. The results are published in the Ground_ fields,
    ''' and GArray is allocated. For example, xmin 100.4 and xmax 1237 with GKartAufl 10 give ix
    ''' 100, ColN = CInt(113.7) = 114, Ground_xmax 1240 and GArray upper bound 115.
    ''' </summary>
    Friend Sub MachGArray(ByVal xmin As Double, ByVal ymin As Double, ByVal xmax As Double, ByVal ymax As Double)
        Dim iColN As Integer
        Dim iRowN As Integer
        Dim xmin1 As Double
        Dim ymin1 As Double
        Dim xmax1 As Double
        Dim ymax1 As Double
        Dim ix As Integer
        Dim iy As Integer
        Dim id As Integer
        Dim ie As Integer

        ' CInt rounds to the nearest integer with ties to even, so the corner can move by up to
        ' half a unit in either direction.
        ix = CInt(xmin)
        iy = CInt(ymin)

        iColN = CInt(xmax - ix)
        iRowN = CInt(ymax - iy)

        Dim ColN As Integer
        Dim RowN As Integer

        ' The cell counts are rounded, so the grid may end slightly before or after the requested
        ' maximum.
        ColN = CInt(iColN / GKartAufl)
        RowN = CInt(iRowN / GKartAufl)

        xmax1 = ix + ColN * GKartAufl
        ymax1 = iy + RowN * GKartAufl
        xmin1 = ix
        ymin1 = iy

        GValidFlag = True

        Ground_xmin = ix
        Ground_xmax = ix + ColN * GKartAufl
        Ground_ymin = iy
        Ground_ymax = iy + RowN * GKartAufl
        Ground_gridw = GKartAufl
        Ground_col = ColN
        Ground_row = RowN

        ' id and ie equal ColN + 1 and RowN + 1 and are used as upper bounds. GArray therefore has
        ' ColN + 2 by RowN + 2 elements, and any previous contents are discarded.
        id = Int((xmax1 - xmin1) / GKartAufl) + 1
        ie = Int((ymax1 - ymin1) / GKartAufl) + 1

        ReDim GArray(id, ie)

    End Sub

End Class
