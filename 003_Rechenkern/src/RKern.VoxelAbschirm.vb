Option Strict Off
Option Explicit On

Imports System.Math

Partial Public Class RKern


    'Variablen, die für Voxel-Modell benötigt werden

    '27.04.2018, Bugfix, ZUFlag war nicht deklariert

    ''' <summary>
    ''' Energy average of day and evening over their summed reference times. Penalty_E is ByVal, so
    ''' zeroing it below affects only this call. Example: RefT_D=13, RefT_E=3, LDay=LEvening=50,
    ''' Penalty_D=0 and Penalty_E=6 give 10*log10((13*10^5+3*10^5.6)/16) = 51.9 dB.
    ''' </summary>
    Friend Function LeqDayPlusEvening(ByVal Status1 As Integer, ByVal RefT_D As Double, ByVal RefT_E As Double,
ByVal Penalty_D As Double, ByVal Penalty_E As Double, ByVal LDay As Double, ByVal LEvening As Double,
ByRef EWD As Double, ByRef EWE As Double, ByRef Zeit_dB_DE As Double, ByRef RZZuschlag As Double) As Double

        Dim Term1 As Double
        Dim Term2 As Double
        Dim Term3 As Double
        Dim TermEWD As Double
        Dim TermEWE As Double
        Dim LademEWE As Double
        Dim LademEWD As Double
        Dim Lafeier As Double
        Dim Lfeier As Double


        Term1 = RefT_D + RefT_E
        ' This reads the class field ZUFlag, so the zoning result must already be stored there; 0
        ' drops the evening penalty.
        If ZUFlag = 0 Then Penalty_E = 0

        If Status1 = 1 Then Penalty_E = 0

        Term2 = RefT_D * 10 ^ (0.1 * (LDay + Penalty_D)) + RefT_E * 10 ^ (0.1 * (LEvening + Penalty_E))
        LeqDayPlusEvening = 10 * Log10(1 / Term1 * Term2)



        ' Outside the two TA Lärm regulations RZZuschlag stays 0 and Zeit_dB_DE keeps the value
        ' passed in.
        RZZuschlag = 0

        '+++++++++++++ 07. Nov 2017, TALearm E+V+F +++++++++++++++++++++++++++
        If Setup.RegIndu = Industry.TALaerm_ISO9613 Or Setup.RegIndu = Industry.TALearm_VDI2714 Then
            If EWD > 0 Then
                ' EWD is divided by 60 and by RefT_D, so EWD = 60*RefT_D changes nothing; EWD=30
                ' with RefT_D=1 raises LDay by 3.01 dB.
                LademEWD = LDay - 10 * Log10(EWD / 60 / RefT_D) '28.09.2016 Lademw Dämmerung(5)
            End If
            If EWE > 0 Then
                LademEWE = LEvening - 10 * Log10(EWE / 60 / RefT_E)
            End If
            ' A missing period borrows the other period's level. If EWD and EWE are both 0 or
            ' less, both levels stay 0 and Lafeier is built from 0 dB.
            If EWD <= 0 Then LademEWD = LademEWE
            If EWE <= 0 Then LademEWE = LademEWD

            TermEWD = RefT_D * 10 ^ (0.1 * LademEWD)
            TermEWE = RefT_E * 10 ^ (0.1 * LademEWE)
            Lafeier = 10 * Log10(1 / Term1 * (TermEWD + TermEWE))        '12.03.2018, Dämmerung & Abend ohne Feiertagszuschlag
            Term3 = RefT_D * 10 ^ (0.1 * LDay) + RefT_E * 10 ^ (0.1 * LEvening)  '15.01.2019, V1.0.9.1, wird belegt, wenn UBF lang ist 
            ' Term3 is the same average as Term2 without penalties; Lfeier stays 0 if Term3 is not
            ' positive.
            If Term3 > 0 Then Lfeier = 10 * Log10(1 / Term1 * Term3)     'wird an Rechenkern-Modul übergeben.
            Zeit_dB_DE = Lafeier - Lfeier
            Dim LeqD As Double
            LeqD = 10 * Log10(1 / Term1 * Term2)
            ' This is the part of the result caused only by the penalties, e.g. 51.9 - 50.0 = 1.9
            ' dB in the example above.
            RZZuschlag = LeqD - Lfeier

        End If

    End Function
    ''' <summary>
    ''' Energy average over three periods; the reference times must not sum to 0.
    ''' </summary>
    Friend Function LeqDayPlusEveningPlusNight(ByVal RefT_D As Double, ByVal RefT_E As Double, ByVal RefT_N As Double,
ByVal Penalty_D As Double, ByVal Penalty_E As Double, ByVal Penalty_N As Double, ByVal LDay As Double,
ByVal LEvening As Double, ByVal LNight As Double) As Double
        Dim Term1 As Double
        Dim Term2 As Double

        Term1 = RefT_D + RefT_E + RefT_N
        Term2 = RefT_D * 10 ^ (0.1 * (LDay + Penalty_D)) + RefT_E * 10 ^ (0.1 * (LEvening + Penalty_E)) + RefT_N * 10 ^ (0.1 * (LNight + Penalty_N))

        LeqDayPlusEveningPlusNight = 10 * Log10(1 / Term1 * Term2)
    End Function

    ''' <summary>
    ''' Resets slots 1 to 8. Slot 0 is reset only for DzUmLFeld, so slot 0 of the other fields keeps
    ''' its value. The arrays need at least 9 elements.
    ''' </summary>
    Friend Sub InitDz()
        'Verwaltungsfelder für Beugung
        Dim I As Integer
        For I = 1 To 8
            DzUmRFeld(I) = 50
            DzUmLFeld(I) = 50
            DzUmLFeld(0) = 0
            DzFeld(I) = 0
            DzBrFeld(I) = 0
            DzRef3DFeld(I) = 0      '28.01.2019, Reflexionen werden auch als Beugung gerechnet
            BewuchsFeld(I) = 0
        Next I
    End Sub
    ''' <summary>
    ''' Unlike InitDz, this also resets slot 0.
    ''' </summary>
    Friend Sub InitRefDz()
        Dim i As Integer
        For i = 0 To 8
            DzRFeld(i) = 0
            DzUmR_RFeld(i) = 50             '04.02.2019, Bugfix, von REF weg
            DzUmR_LFeld(i) = 50
            DzBrRFeld(i) = 0
            DzRFeld(i) = 0
            AgrRFeld(i) = 0
        Next i
    End Sub
    ''' <summary>
    ''' Resets only the side-diffraction fields; DzFeld, DzBrFeld, DzRef3DFeld and BewuchsFeld keep
    ''' their values.
    ''' </summary>
    Friend Sub InitDzSeit()

        'Verwaltungsfelder für Seitenbeugung
        Dim I As Integer
        For I = 1 To 8
            DzUmRFeld(I) = 50
            DzUmLFeld(I) = 50
            DzUmLFeld(0) = 0
        Next I


    End Sub
    ''' <summary>
    ''' Marks cells inside a building as 1. Only cells still at -1 are tested, so the caller must
    ''' preset RastGebIntFeld to -1; a marked cell is never cleared or retested. The field must
    ''' cover indices 0..RNX1 and 0..RNY1.
    ''' </summary>
    Friend Sub GebaudeRasterNeu(ByVal WGrid As Double, ByRef RNX1 As Integer, ByRef RNY1 As Integer, ByRef IP11XAnf1 As Double, ByRef IP11YAnf1 As Double, ByVal ZGrid As Double)
        'setzt für jedes Immissionsgrid-Punkt-Quadrat im Arbeitsspeicher fest, ob der Quadrat-Mittelpunkt im Gebäude liegt (dann wird er aus der Berechnung gelassen, 03.11.2009

        Dim IP11Xq As Double                'X-Koordinate des Immissionspunktes im Rasterfeld
        Dim IP11Yq As Double                'Y-Koordinate des Immissionspunktes im Rasterfeld
        Dim WGridw As Double                '1/2 Rasterbreite als Randunterstützung
        Dim RI As Integer                   'Laufindex GebäudeNummer

        Dim StpZahl As Integer              'Stützpunkte-Anzahl erstrückwärts von StpMax
        Dim x11K() As Double                 'Feld der X-Stützpunkte im System11für die Kante
        Dim y11K() As Double                 'Feld der Y-Stützpunkte im System11für die Kante
        Dim TXR As Integer                  'X-Rasterindex links
        Dim TYR As Integer                  'Y-Rasterindex unten
        Dim TXRLU As Integer                'X-Rasterindex rechts
        Dim TYRRO As Integer                'Y-Rasterindex oben

        Dim TXF As Integer                  'X-Rasterindex vom Datenfluss
        Dim TYF As Integer                  'Y-Rasterindex vom Datenfluss

        WGridw = WGrid / 2

        For RI = 0 To BuildingAnzahl - 1

            ' Buildings whose zRel(0) is not above ZGrid are skipped and mark no cells.
            If Me.BuildingObject(RI).zRel(0) > ZGrid Then
                'Initialisierung der Suchbereichsgebäudeeckpunktefelder
                Dim IP11XMax As Double = -99999999999.0
                Dim IP11YMax As Double = -99999999999.0
                Dim IP11XMin As Double = 99999999999.0
                Dim IP11YMin As Double = 99999999999.0
                ReDim x11K(Me.BuildingObject(RI).StpZahl)
                ReDim y11K(Me.BuildingObject(RI).StpZahl)
                For StpZahl = 0 To Me.BuildingObject(RI).StpZahl - 1
                    x11K(StpZahl) = Me.BuildingObject(RI).x1(StpZahl)
                    y11K(StpZahl) = Me.BuildingObject(RI).y1(StpZahl)
                    If (x11K(StpZahl) < IP11XMin) Then IP11XMin = x11K(StpZahl)
                    If (y11K(StpZahl) < IP11YMin) Then IP11YMin = y11K(StpZahl)
                    If (x11K(StpZahl) > IP11XMax) Then IP11XMax = x11K(StpZahl)
                    If (y11K(StpZahl) > IP11YMax) Then IP11YMax = y11K(StpZahl)
                Next StpZahl

                ' Converts the bounding box to cell indices with one extra cell on each side.
                ' Example: WGrid=10, IP11XAnf1=100, IP11XMin=105 and IP11XMax=137 give
                ' Ceiling(0)-1 = -1, clamped to 0, and Ceiling(3.2)+1 = 5.
                TXR = CInt(Int(Ceiling(IP11XMin / WGrid - IP11XAnf1 / WGrid - 0.5) - 1))
                TYR = CInt(Int(Ceiling(IP11YMin / WGrid - IP11YAnf1 / WGrid - 0.5) - 1))
                TXRLU = CInt(Int(Ceiling(IP11XMax / WGrid - IP11XAnf1 / WGrid - 0.5) + 1))
                TYRRO = CInt(Int(Ceiling(IP11YMax / WGrid - IP11YAnf1 / WGrid - 0.5) + 1))
                If TXR < 0 Then TXR = 0
                If TYR < 0 Then TYR = 0
                If TXRLU > RNX1 Then TXRLU = RNX1
                If TYRRO > RNY1 Then TYRRO = RNY1

                For TXF = TXR To TXRLU
                    For TYF = TYR To TYRRO
                        If (RastGebIntFeld(TXF, TYF) = -1) Then
                            ' The tested point is origin + index*WGrid, with no half-cell offset.
                            IP11Xq = IP11XAnf1 + WGrid * TXF 'Rasterpunkt links oben + Schritt
                            IP11Yq = IP11YAnf1 + WGrid * TYF 'Rasterpunkt links oben + Schritt
                            Dim InOut As Integer
                            Geometrie.INSIDE(x11K, y11K, BuildingObject(RI).StpZahl - 1, IP11Xq, IP11Yq, InOut)
                            ' Only InOut = 4 marks the cell; every other result leaves it at -1.
                            If InOut = 4 Then
                                RastGebIntFeld(TXF, TYF) = 1
                            End If
                        End If
                    Next TYF
                Next TXF
            End If
        Next RI
    End Sub

    Friend Sub GebaudeRaster(ByVal WGrid As Double, ByRef RNX1 As Integer, ByRef RNY1 As Integer, ByRef IP11XAnf1 As Double, ByRef IP11YAnf1 As Double, ByVal ZGrid As Double)
    End Sub

    ''' <summary>
    ''' Example: sm2dl=100, hsW=2 and hrW=4 give 10*log10(1 + 10004/10036) = 3.0 dB; equal non-zero
    ''' heights with sm2dl = 0 give 0 dB. The parameter sm2dl hides the field of the same name, and
    ''' any exception leaves DoWert unchanged.
    ''' </summary>
    Friend Sub DOmega(ByVal sm2dl As Double, ByVal hsW As Double, ByVal hrW As Double, ByRef DoWert As Double)

        'alte Funktion aus FunktionenGDI, GetfDo(). Für Winkeldämpfung 05.07.2016 V4.2
        Try
            'Quelle Lage Kessel-Bericht 2.4.3.3
            Dim AbstandQuadrat As Double
            Dim HDiffQuadrat As Double
            Dim HSummeQuadrat As Double

            AbstandQuadrat = sm2dl * sm2dl
            HDiffQuadrat = (hsW - hrW) * (hsW - hrW)
            HSummeQuadrat = (hsW + hrW) * (hsW + hrW)

            DoWert = 10 * Log10(1 + (AbstandQuadrat + HDiffQuadrat) / (AbstandQuadrat + HSummeQuadrat))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Linear interpolation in a table of 12 sectors of 30 degrees: Direct_Feld(k) applies at 30*k
    ''' degrees and index 11 wraps to 0. Alpha1 must lie from 0 to 360, since a negative value gives
    ''' index -1. Example: Alpha1=45 gives the mean of entries 1 and 2, and Alpha1=350 mixes entries
    ''' 11 and 0 with weight 2/3 on entry 0.
    ''' </summary>
    Friend Sub DIBestimmung(ByVal Alpha1 As Double, ByVal Direct_Feld() As Double, ByRef DIMw1 As Double)
        Dim w1 As Double
        Dim DIV1 As Double
        Dim WinktF As Integer
        Dim Mult As Double
        Dim DIV2 As Double
        Dim DIV3 As Double
        Dim DInt As Integer

        DInt = Int(Alpha1 / 30)
        ' 360 degrees gives 12, which maps to entry 0 with w1 = 0.
        If DInt > 11 Then DInt = 0
        DIV1 = Direct_Feld(DInt)
        w1 = (Alpha1 / 30) - CInt(Int(Alpha1 / 30))
        WinktF = DInt + 1
        If WinktF < 0 Then WinktF = 11
        If WinktF > 11 Then WinktF = 0
        DIV2 = Direct_Feld(WinktF)
        Mult = DIV2 - DIV1
        DIV3 = (Mult * w1) + DIV1
        DIMw1 = DIV3
    End Sub

    ''' <summary>
    ''' Inside this Sub, ZUFlag is the ByRef parameter, which hides the class field; the caller's
    ''' variable receives the result. The first land-use polygon containing (IP11X, IP11Y) decides.
    ''' If no polygon contains it, Gebietsausweisung is cleared and ZUFlag is unchanged.
    ''' </summary>
    Friend Sub PrufZuschlag(ByRef ZUFlag As Integer, ByRef Gebietsausweisung As String)
        '21.03.2018, 29.11.2016, Bugfix, ZUFlag muss bei Gebietseingabe gesetzt werden, sonst bei Bef. Und TAlarm LeqDPE falsch.

        'ZuFlag wechselt zu 2 bei Gewerbegebiet im Non Blocked Area im Sindu. (kids area inside)
        '05.02.09, V2.2, ZuFlag738 statt ZuFlag
        'set industrial flag not urban flag
        '10.11.2010 call changed
        '30.04.2014 TA Lärm
        '13.11.2014 MI
        Dim Use As String
        Dim Alpha0 As Integer
        Dim x1d() As Double
        Dim y1d() As Double
        Dim i As Integer

        Try
            Use = ""
            Gebietsausweisung = ""
            For i = 0 To LanduseAnzahl - 1
                ReDim x1d(LandUseObject(i).StpZahl)
                ReDim y1d(LandUseObject(i).StpZahl)
                Dim l As Integer
                For l = 0 To LandUseObject(i).StpZahl - 1
                    x1d(l) = LandUseObject(i).x1(l)
                    y1d(l) = LandUseObject(i).y1(l)
                Next l
                Geometrie.INSIDE(x1d, y1d, LandUseObject(i).StpZahl, IP11X, IP11Y, Alpha0)

                If (Alpha0 = 4) Then
                    Use = LandUseObject(i).Use
                    Gebietsausweisung = LandUseObject(i).Use

                    ' Codes are compared trimmed and upper-cased. WR, WA and WS set 1, while GI,
                    ' GE, MI, MD, MK and MU set 0. Any other code leaves ZUFlag unchanged, but
                    ' Gebietsausweisung still takes the code.
                    Select Case Trim(Use).ToUpper
                        Case "WR"
                            ZUFlag = 1
                        Case "WA", "WS"
                            ZUFlag = 1
                        Case "GI"
                            ZUFlag = 0
                        Case "GE"
                            ZUFlag = 0
                        Case "MI", "MD", "MK", "MU" 'V2.3.0
                            ZUFlag = 0
                        Case Else
                    End Select
                    ' Stops at the first match, so with overlapping polygons the one earlier in
                    ' LandUseObject wins.
                    Exit Sub

                End If

            Next i

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Collects the edge indices of every voxel column crossed by the path from (x1,y1) to (x2,y2).
    ''' Slot 0 gets the count and slots 1..count get the indices. An edge stored in several crossed
    ''' cells is listed once per cell.
    ''' </summary>
    Friend Sub VoxelAbschirm(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        Dim IndexK As Integer      'Index für Kantenzuordnung beginnt bei 1 in Feld
        Dim IndexF As Integer      'Index des Kantenfeldes Voxel
        Dim AChsX As Integer

        Dim Length As Double
        Dim Ex As Double
        Dim Ey As Double
        Dim xmax, ymax, zmax As Integer
        Dim first_x_i As Integer  'Start-X-Wert für Kantensuche
        Dim second_y_i As Integer  'Start-Y-Wert für Kantensuche

        Try
            ' On these early exits, including Length = 0, AbschKFeld keeps its previous contents,
            ' slot 0 included.
            If x1 < Setup.ModelMinX Then Exit Sub
            If y1 < Setup.ModelMinY Then Exit Sub

            IndexK = 1
            Length = Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1))
            If Length = 0 Then Exit Sub
            Ex = (x2 - x1) / Length
            Ey = (y2 - y1) / Length

            ' Cell indices are 1-based: with DGXY=10, a point 25 past ModelMinX lies in cell 3.
            first_x_i = CInt(Int((x1 - Setup.ModelMinX) / DGXY)) + 1  'kann wichtig sein das so zubestimmen.

            second_y_i = CInt(Int((y1 - Setup.ModelMinY) / DGXY)) + 1   'kann wichtig sein das so zubestimmen.

            xmax = CInt(Int((x2 - Setup.ModelMinX) / DGXY)) + 1         'berechnung des x- Werts, in dem P2 enthalten ist
            ymax = CInt(Int((y2 - Setup.ModelMinY) / DGXY)) + 1

            'Abfrage ob Quell- und Empfängerposition in gleiche Voxel
            If (first_x_i = xmax And second_y_i = ymax) Then       'Quelle und Empfänger verlaufen in gleichem VOXEL
                For AChsX = 1 To VoxelInt(first_x_i, second_y_i, 0)    'Lauf von 1 bis Voxelanzahl
                    AbschKFeld(IndexK) = VoxelInt(first_x_i, second_y_i, AChsX)
                    IndexK = IndexK + 1
                Next AChsX
                AbschKFeld(0) = IndexK - 1
                Exit Sub
            End If


            'Anfangswerte
            zmax = CInt(Int((x1 - Setup.ModelMinX) / DGXY)) + 1        ' Schritt 3 in Theorie

            'Werte für x, y
            Dim tx_x As Double      'Differenz x-Richtung Entfernung zwischen zwei Gittepunkten
            Dim x_i As Integer
            Dim SX_i As Double
            Dim x_sef_c As Integer   'für Richtung, Endpunkte bei Ey>0 Ymax; Ey<0 Endpunkte sind ymax
            If (Math.Abs(Ex) < 1.0E-24) Then
                ' A path parallel to the Y axis never reaches an X boundary, so every step is
                ' taken in Y; x_i = xmax equals the start column and stops X stepping at once.
                SX_i = 1.0E+20
                tx_x = 0
                x_sef_c = 0    'anfangs immer zu
                x_i = xmax   'Endpunkt xmax festlegen '36
            Else
                If (Ex < 0) Then
                    ' For Ex < 0 the first boundary is the left edge of the start cell.
                    SX_i = (Setup.ModelMinX + (DGXY * (zmax - 1)) - x1) / Ex
                    tx_x = DGXY / (-Ex)   'muss immer positiv sein
                    x_sef_c = -1 'Richtung in der gezählt wird
                    x_i = xmax   'Endpunkt xmax festlegen'42
                Else
                    ' SX_i is the path length to the first vertical boundary and tx_x the length
                    ' between boundaries. Example: ModelMinX=0, DGXY=10, x1=25 and Ex=0.6 give
                    ' boundary 30, SX_i = 5/0.6 = 8.33 and tx_x = 16.67.
                    SX_i = (Setup.ModelMinX + (DGXY * zmax) - x1) / Ex   'nächster Schnittpunkt '40
                    tx_x = DGXY / Ex
                    x_sef_c = 1
                    x_i = xmax
                End If
            End If


            'Anfangswerte
            second_y_i = CInt(Int((y1 - Setup.ModelMinY) / DGXY)) + 1   'Schritt 3 in Theorie, aber x jetzt y!!!

            Dim tx_y As Double
            Dim y_i As Integer
            Dim SY_i As Double
            Dim y_sef_c As Integer   'für Richtung, Endpunkte bei Ey>0 Ymax; Ey<0 Endpunkte sind ymax

            If (Math.Abs(Ey) < 1.0E-24) Then
                SY_i = 1.0E+20
                tx_y = 0
                y_sef_c = 0    'anfangs immer zu
                ' With Ey near 0, y_i is the start row, so Y stepping is off from the start.
                y_i = second_y_i
            Else
                If (Ey < 0) Then
                    SY_i = (Setup.ModelMinY + (DGXY * (second_y_i - 1)) - y1) / Ey
                    tx_y = DGXY / (-Ey)   'muss immer positiv sein
                    y_sef_c = -1    'Richtung in der gezählt wird
                    y_i = ymax  'Endpunkt ymax festlegen
                Else
                    SY_i = (Setup.ModelMinY + (DGXY * second_y_i) - y1) / Ey   'nächster Schnittpunkt
                    tx_y = DGXY / Ey
                    y_sef_c = 1
                    y_i = ymax
                End If
            End If


            'Kantensuche , Anfangswerte          'Schnittpunkt inkrementieren
            For IndexF = 1 To VoxelInt(first_x_i, second_y_i, 0)   'Durchlaufe Anzahl Voxel stets (IndexF= Index Voxelinhalt, VoxelInt(x,y,0)=Anzahl Voxel in Feld x,y)
                AbschKFeld(IndexK) = VoxelInt(first_x_i, second_y_i, IndexF)
                IndexK = IndexK + 1
            Next IndexF

            Dim x_an_c As Integer     'nötig für Abbruchkriterium, anfangs ist Anzeiger aktiv --> x_an_c =1
            Dim y_ab_c As Integer     '.   '12.04.2016 Bugfix
            x_an_c = 1
            y_ab_c = 1

            If (first_x_i = xmax) Then       'Abhilfe viertes Feld nicht betrachten
                x_an_c = 0
            End If
            If (second_y_i = y_i) Then
                y_ab_c = 0
            End If

            'kein doppelte Abfrage übrig, da nur Zellenbetrachtung, kein Seitenzellenbetrachtung
            Do
                ' The axis whose next boundary is nearer is stepped. On a tie the Y axis is
                ' stepped, so at an exact corner only one of the two side cells is visited.
                If (SX_i < SY_i And x_an_c = 1) Then
                    first_x_i = first_x_i + x_sef_c
                    If (first_x_i = x_i) Then       'Abhilfe viertes Feld nicht betrachten, da ab (alte Bedingung) großer als Anzahl Spalten xmax
                        x_an_c = 0
                    End If
                    SX_i = SX_i + tx_x
                    For IndexF = 1 To VoxelInt(first_x_i, second_y_i, 0)
                        AbschKFeld(IndexK) = VoxelInt(first_x_i, second_y_i, IndexF)
                        IndexK = IndexK + 1
                    Next IndexF
                ElseIf (y_ab_c = 1) Then
                    second_y_i = second_y_i + y_sef_c
                    ' Each axis stops once it reaches the column or row of the end point; the loop
                    ' ends when both have stopped.
                    If (second_y_i = y_i) Then
                        y_ab_c = 0
                    End If
                    SY_i = SY_i + tx_y

                    'Bestimmung Kantenanzahl, anschauend im Ausbreitungsvoxalmodell in die X-Richtung
                    For IndexF = 1 To VoxelInt(first_x_i, second_y_i, 0)
                        AbschKFeld(IndexK) = VoxelInt(first_x_i, second_y_i, IndexF)
                        IndexK = IndexK + 1
                    Next IndexF
                Else
                    Exit Do
                End If

            Loop While (x_an_c <> 0 Or y_ab_c <> 0)


            AbschKFeld(0) = IndexK - 1
        Catch exc As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same traversal as VoxelAbschirm, except that edges whose Kanten entry has Art = 5 are left
    ''' out; the count in slot 0 includes only the edges kept.
    ''' </summary>
    Friend Sub VoxelAbschirm_oHL(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double)
        'übertragbar auf LWnachRls90 und Klaeren bei Seitenbeugung. Bei Hindernis Art 5 (Luftschallabgewandte Seite), keine Berechnung L>=8-0.19
        Dim IndexK As Integer      'Index für Kantenzuordnung beginnt bei 1 in Feld
        Dim IndexF As Integer      'Index des Kantenfeldes Voxel
        Dim AChsX As Integer

        Dim Length As Double
        Dim Ex As Double
        Dim Ey As Double
        Dim xmax, ymax, zmax As Integer
        Dim first_x_i As Integer  'Start-X-Wert für Kantensuche
        Dim second_y_i As Integer  'Start-Y-Wert für Kantensuche

        Try
            If x1 < Setup.ModelMinX Then Exit Sub
            If y1 < Setup.ModelMinY Then Exit Sub

            IndexK = 1
            Length = Math.Sqrt((x2 - x1) * (x2 - x1) + (y2 - y1) * (y2 - y1))
            If Length = 0 Then Exit Sub
            Ex = (x2 - x1) / Length
            Ey = (y2 - y1) / Length

            first_x_i = CInt(Int((x1 - Setup.ModelMinX) / DGXY)) + 1  'kann wichtig sein das so zubestimmen.

            second_y_i = CInt(Int((y1 - Setup.ModelMinY) / DGXY)) + 1   'kann wichtig sein das so zubestimmen.

            xmax = CInt(Int((x2 - Setup.ModelMinX) / DGXY)) + 1         'berechnung des x- Werts, in dem P2 enthalten ist
            ymax = CInt(Int((y2 - Setup.ModelMinY) / DGXY)) + 1

            'Abfrage ob Quell- und Empfängerposition in gleiche Voxel
            If (first_x_i = xmax And second_y_i = ymax) Then       'Quelle und Empfänger verlaufen in gleichem VOXEL
                For AChsX = 1 To VoxelInt(first_x_i, second_y_i, 0)    'Lauf von 1 bis Voxelanzahl
                    If Me.Kanten(VoxelInt(first_x_i, second_y_i, AChsX)).Art <> 5 Then 'Für Kanten der Art 5 keine Rückrechnung.
                        AbschKFeld(IndexK) = VoxelInt(first_x_i, second_y_i, AChsX)
                        IndexK = IndexK + 1
                    End If
                Next AChsX
                AbschKFeld(0) = IndexK - 1
                Exit Sub
            End If


            'Anfangswerte
            zmax = CInt(Int((x1 - Setup.ModelMinX) / DGXY)) + 1        ' Schritt 3 in Theorie

            'Werte für x, y
            Dim tx_x As Double      'Differenz x-Richtung Entfernung zwischen zwei Gittepunkten
            Dim x_i As Integer
            Dim SX_i As Double
            Dim x_sef_c As Integer   'für Richtung, Endpunkte bei Ey>0 Ymax; Ey<0 Endpunkte sind ymax
            If (Math.Abs(Ex) < 1.0E-24) Then
                SX_i = 1.0E+20
                tx_x = 0
                x_sef_c = 0    'anfangs immer zu
                x_i = xmax   'Endpunkt xmax festlegen '36
            Else
                If (Ex < 0) Then
                    SX_i = (Setup.ModelMinX + (DGXY * (zmax - 1)) - x1) / Ex
                    tx_x = DGXY / (-Ex)   'muss immer positiv sein
                    x_sef_c = -1 'Richtung in der gezählt wird
                    x_i = xmax   'Endpunkt xmax festlegen'42
                Else
                    SX_i = (Setup.ModelMinX + (DGXY * zmax) - x1) / Ex   'nächster Schnittpunkt '40
                    tx_x = DGXY / Ex
                    x_sef_c = 1
                    x_i = xmax
                End If
            End If


            'Anfangswerte
            second_y_i = CInt(Int((y1 - Setup.ModelMinY) / DGXY)) + 1   'Schritt 3 in Theorie, aber x jetzt y!!!

            Dim tx_y As Double
            Dim y_i As Integer
            Dim SY_i As Double
            Dim y_sef_c As Integer   'für Richtung, Endpunkte bei Ey>0 Ymax; Ey<0 Endpunkte sind ymax

            If (Math.Abs(Ey) < 1.0E-24) Then
                SY_i = 1.0E+20
                tx_y = 0
                y_sef_c = 0    'anfangs immer zu
                y_i = second_y_i
            Else
                If (Ey < 0) Then
                    SY_i = (Setup.ModelMinY + (DGXY * (second_y_i - 1)) - y1) / Ey
                    tx_y = DGXY / (-Ey)   'muss immer positiv sein
                    y_sef_c = -1    'Richtung in der gezählt wird
                    y_i = ymax  'Endpunkt ymax festlegen
                Else
                    SY_i = (Setup.ModelMinY + (DGXY * second_y_i) - y1) / Ey   'nächster Schnittpunkt
                    tx_y = DGXY / Ey
                    y_sef_c = 1
                    y_i = ymax
                End If
            End If


            'Kantensuche , Anfangswerte          'Schnittpunkt inkrementieren
            For IndexF = 1 To VoxelInt(first_x_i, second_y_i, 0)   'Durchlaufe Anzahl Voxel stets (IndexF= Index Voxelinhalt, VoxelInt(x,y,0)=Anzahl Voxel in Feld x,y)
                If Me.Kanten(VoxelInt(first_x_i, second_y_i, IndexF)).Art <> 5 Then
                    AbschKFeld(IndexK) = VoxelInt(first_x_i, second_y_i, IndexF)
                    IndexK = IndexK + 1
                End If
            Next IndexF

            Dim x_an_c As Integer     'nötig für Abbruchkriterium, anfangs ist Anzeiger aktiv --> x_an_c =1
            Dim y_ab_c As Integer     '.   '12.04.2016 Bugfix
            x_an_c = 1
            y_ab_c = 1

            If (first_x_i = xmax) Then       'Abhilfe viertes Feld nicht betrachten
                x_an_c = 0
            End If
            If (second_y_i = y_i) Then
                y_ab_c = 0
            End If

            'kein doppelte Abfrage übrig, da nur Zellenbetrachtung, kein Seitenzellenbetrachtung
            Do
                If (SX_i < SY_i And x_an_c = 1) Then
                    first_x_i = first_x_i + x_sef_c
                    If (first_x_i = x_i) Then       'Abhilfe viertes Feld nicht betrachten, da ab (alte Bedingung) großer als Anzahl Spalten xmax
                        x_an_c = 0
                    End If
                    SX_i = SX_i + tx_x
                    For IndexF = 1 To VoxelInt(first_x_i, second_y_i, 0)
                        If Me.Kanten(VoxelInt(first_x_i, second_y_i, IndexF)).Art <> 5 Then
                            AbschKFeld(IndexK) = VoxelInt(first_x_i, second_y_i, IndexF)
                            IndexK = IndexK + 1
                        End If
                    Next IndexF
                ElseIf (y_ab_c = 1) Then
                    second_y_i = second_y_i + y_sef_c
                    If (second_y_i = y_i) Then
                        y_ab_c = 0
                    End If
                    SY_i = SY_i + tx_y

                    'Bestimmung Kantenanzahl, anschauend im Ausbreitungsvoxalmodell in die X-Richtung
                    For IndexF = 1 To VoxelInt(first_x_i, second_y_i, 0)
                        If Me.Kanten(VoxelInt(first_x_i, second_y_i, IndexF)).Art <> 5 Then
                            AbschKFeld(IndexK) = VoxelInt(first_x_i, second_y_i, IndexF)
                            IndexK = IndexK + 1
                        End If
                    Next IndexF
                Else
                    Exit Do
                End If

            Loop While (x_an_c <> 0 Or y_ab_c <> 0)


            AbschKFeld(0) = IndexK - 1
        Catch exc As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Meteorological correction C0*(1 - 10*(hs+hr)/dp), set to 0 when dp is at most 10*(hs+hr).
    ''' Example: Qu11hRel=2, IP11hRel=4 and sm2D1=200 give Mult = 0.7, so a C0 of 2 dB yields 1.4
    ''' dB.
    ''' </summary>
    Friend Sub CmetKalk(ByVal Alpha1 As Double, ByVal sm2D1 As Double, ByVal Qu11hRel As Double, ByVal IP11hRel As Double, ByRef CmetDay1 As Double, ByRef CmetEvening1 As Double, ByRef CmetNight1 As Double)

        Try
            ' With Iso9613 = 0 all three results are 0.
            If Setup.Iso9613 = 0 Then
                CmetDay1 = 0
                CmetEvening1 = 0
                CmetNight1 = 0
                Exit Sub  '07.12.2010
            End If
            'Bestimmung Dämpfungsmaß Meteorologie
            Dim Winkel_F As Integer
            Dim Mult As Double
            Dim CMETDivW1 As Double
            Dim CMETDivE1 As Double
            Dim CMETDivN1 As Double

            ' 36 sectors of 10 degrees; WittC0Day, WittC0Evening and WittC0Night need entries 0 to
            ' 35.
            Winkel_F = Int(Alpha1 / 10.0)
            If Winkel_F > 35 Then Winkel_F = 0
            If Winkel_F < 0 Then Winkel_F = 0
            CMETDivW1 = WittC0Day(Winkel_F)
            CMETDivE1 = WittC0Evening(Winkel_F)
            CMETDivN1 = WittC0Night(Winkel_F)

            ' Mult is computed before the check. With sm2D1 = 0 the Double division gives infinity
            ' or NaN without an exception, and the check below then zeroes the results when the
            ' heights are not negative.
            Mult = 1 - (10 * (IP11hRel + Qu11hRel) / sm2D1)
            If sm2D1 <= 10 * (IP11hRel + Qu11hRel) Then
                CmetDay1 = 0
                CmetEvening1 = 0
                CmetNight1 = 0
            Else
                CmetDay1 = CMETDivW1 * Mult
                CmetEvening1 = CMETDivE1 * Mult
                CmetNight1 = CMETDivN1 * Mult
            End If
            ' This switch overrides every result above with 0.
            If Setup.Agr_Aatm_Cmet_0 Then
                CmetDay1 = 0
                CmetEvening1 = 0
                CmetNight1 = 0
            End If


        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' DIMw1 is 0 for a source without a Directivity table.
    ''' </summary>
    Friend Sub Richtwirkung(ByVal QX As Double, ByVal QY As Double, ByVal RI As Integer, ByRef DIMw1 As Double)
        Dim Winkel_A As Double      'Winkel
        Dim DIV1 As Double
        DIMw1 = 0
        If Not IsNothing(Me.PointObject(RI).Directivity) Then
            ' The reference point lies 10 units in +Y from the source.
            Winkel_A = Geometrie.GetAngle123(IP11X, IP11Y, QX, QY, QX, QY + 10)
            ' After subtracting 15 degrees, table entry k applies at 30*k + 15 + OFFSET_AXIS
            ' degrees of the measured angle.
            DIV1 = Geometrie.Degrees(Winkel_A) - 15 - Me.PointObject(RI).OFFSET_AXIS
            ' The two additions cover results down to -720 degrees; 360 itself is passed on, and
            ' DIBestimmung maps it to entry 0.
            If DIV1 < 0 Then DIV1 = 360 + DIV1 'Winkel muss von 0 bis 360 Grad gehen
            If DIV1 < 0 Then DIV1 = 360 + DIV1
            If DIV1 > 360 Then DIV1 -= 360

            Call DIBestimmung(DIV1, Me.PointObject(RI).Directivity, DIMw1)

        End If

    End Sub


End Class
