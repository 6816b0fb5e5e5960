' Collects side obstacles around the straight line from (QX, QY) to (IOX, IOY): entries of kind 3
' are read from BuildingObject, and entries of kind 8 or 12 from ScreenObject. It also provides
' helpers that order hull points and test a bridge. Each collector first gathers candidates from
' Kanten through VoxelAbschirm_oHL, both along the direct line and along the parallel lines from
' ThickLineN. It then keeps only obstacles with a vertex inside the rectangle from ThickLine, as
' tested by PunktInRechteck. Kept obstacles are measured separately on the left and right side of
' the line given by WhichSide, and obstacles whose distance range starts beyond the range reached
' from the line outward are dropped. The routines rely on shared RKern state: every
' VoxelAbschirm_oHL call overwrites AbschKFeld, and P11, P22, KStrahlIDSeit and StrahlIDSeit are
' written as side effects.
Imports System.Xml.Serialization
Imports System.Math
Imports System.Collections.Concurrent

Partial Public Class RKern

    ''' <summary>
    ''' Builds HLGes afresh, replacing the list the caller passed in, with one Tmp_ObjList per
    ''' distinct obstacle found near Q–IO. On return, Gultig is 1 only for entries that have a
    ''' vertex inside the ThickLine rectangle and that survive both the left-side and right-side gap
    ''' tests. MinD and MaxD in HLGes stay 0, because the distances are written only into the two
    ''' sorted copies.
    ''' </summary>
    Sub SammelSeitHindernisse_alt(RuLBreite As Double, QX As Double, QY As Double, IOX As Double, IOY As Double, ByRef HLGes As List(Of Tmp_ObjList))
        Dim p As Integer
        Dim axmin As Double
        Dim aymin As Double
        Dim bxmin As Double
        Dim cymax As Double
        Dim bymin As Double
        Dim cxmax As Double
        Dim dxmax As Double
        Dim dymax As Double
        Dim HinAbstand As Double
        Dim sortQ_IO_flag As Integer
        Dim sorted_pointsQ_HLGes As New List(Of Tmp_ObjList)
        Dim sorted_pointsIO_HLGes As New List(Of Tmp_ObjList)
        Dim AktuelleArt As Integer
        Dim KGflag As Boolean
        Dim Strahlbreite As Double
        Dim AnzStrahlen As Integer
        Dim by As Double
        Dim bx As Double
        Dim sortQIO As HinAb_Comparer_minD
        Dim dxStr As Double
        Dim dyStr As Double
        Dim No As Integer
        Dim Werte As Dictionary(Of String, Integer)
        Dim S1 As Boolean
        Dim HL2zG As Integer
        Dim hx As Double
        Dim hy As Double
        Dim StpZahl As Integer
        Dim KGHL2zG As Integer
        Dim pxr() As Double
        Dim pyr() As Double
        Dim sxr() As Double
        Dim syr() As Double
        Dim pxges() As Double
        Dim pyges() As Double
        Dim sx() As Double
        Dim sy() As Double

        sortQIO = New HinAb_Comparer_minD
        'breite tabelle ist doppelt so breit wie die RuLBreite-breite des strahls
        AnzStrahlen = CInt(RuLBreite * 2 / DGXY)
        pxr = New Double(AnzStrahlen) {}
        pxges = New Double(AnzStrahlen) {}
        pyr = New Double(AnzStrahlen) {}
        pyges = New Double(AnzStrahlen) {}
        sxr = New Double(AnzStrahlen) {}
        sx = New Double(AnzStrahlen) {}
        syr = New Double(AnzStrahlen) {}
        sy = New Double(AnzStrahlen) {}

        Strahlbreite = DGXY
        ' Werte is keyed on "No_Art", so an obstacle reached by several lines or through several
        ' Kanten entries is added only once. The stored Kanten index is not read again in this
        ' method.
        Werte = New Dictionary(Of String, Integer)
        HLGes = New List(Of Tmp_ObjList)

        ' Leaves its result in AbschKFeld: element 0 holds the count and elements 1..count index
        ' into Kanten. The loop below reads that result directly.
        VoxelAbschirm_oHL(QX, QY, IOX, IOY)
        For iK = 1 To AbschKFeld(0) 'Hindernisse in Linienstrahl und Querschnitt bearbeiten, Nr von Gesamt-HL-Liste übernehmen.
            AktuelleArt = Kanten(AbschKFeld(iK)).Art
            ' Only kinds 3, 8 and 12 are collected; every other kind found by the voxel search is
            ' ignored.
            If AktuelleArt = 3 Or AktuelleArt = 8 Or AktuelleArt = 12 Then
                If Not Werte.ContainsKey(CStr(Kanten(AbschKFeld(iK)).No) & "_" & CStr(Kanten(AbschKFeld(iK)).Art)) Then
                    Werte.Add(CStr(Kanten(AbschKFeld(iK)).No) & "_" & CStr(AktuelleArt), AbschKFeld(iK))
                    ' The last argument is HLGes.Count taken before the Add, so IndexHLGes equals
                    ' the entry's own position. Later this is what maps a sorted copy back to its
                    ' HLGes entry.
                    HLGes.Add(New Tmp_ObjList(AktuelleArt, Kanten(AbschKFeld(iK)).No, 0.0, 0.0, 0, HLGes.Count))
                End If
            End If
        Next

        ' Fills the eight arrays for AnzStrahlen lines around Q–IO. The pxr/pxges/pyr/pyges values
        ' are then handed to VoxelAbschirm_oHL, one line at a time.
        ThickLineN(AnzStrahlen, QX, QY, IOX, IOY, Strahlbreite, pxr, pxges, pyr, pyges, sxr, sx, syr, sy)

        'im foreach jeweiligen strahl HL abchecken
        For p1 = 1 To AnzStrahlen 'Hindernisse in Linienstrahl und Querschnitt bearbeiten, Nr von Gesamt-HL-Liste übernehmen.
            ' Each call overwrites AbschKFeld, so the candidates of one line must be consumed in
            ' the inner loop before the next line is searched.
            VoxelAbschirm_oHL(pxr(p1), pxges(p1), pyr(p1), pyges(p1))
            For iK = 1 To AbschKFeld(0)
                AktuelleArt = Kanten(AbschKFeld(iK)).Art
                If AktuelleArt = 3 Or AktuelleArt = 8 Or AktuelleArt = 12 Then
                    If Not Werte.ContainsKey(CStr(Kanten(AbschKFeld(iK)).No) & "_" & CStr(Kanten(AbschKFeld(iK)).Art)) Then
                        Werte.Add(CStr(Kanten(AbschKFeld(iK)).No) & "_" & CStr(AktuelleArt), AbschKFeld(iK))
                        HLGes.Add(New Tmp_ObjList(AktuelleArt, Kanten(AbschKFeld(iK)).No, 0.0, 0.0, 0, HLGes.Count))
                    End If
                End If
            Next
        Next

        ' Writes the eight rectangle bounds into its ByRef arguments for PunktInRechteck. The
        ' width here is the literal 50.0, while SammelSeitHindernisse3 passes RuLBreite.
        Call ThickLine(QX, QY, IOX, IOY, 50.0, axmin, bymin, aymin, cxmax, bxmin, dxmax, cymax, dymax)
        'Nun muss geprüft werden ob HL vom Polygonzug eingeschlossen ist
        'Mit Prozedur PunktInRechteck werden die HL dazu getestet

        For iHL = 0 To HLGes.Count - 1 'im foreach-schleifendurchlauf liegt nun ein Hindernis vor
            No = HLGes(iHL).No
            AktuelleArt = HLGes(iHL).Art

            ' Every entry starts invalid and becomes valid as soon as one of its vertices lies
            ' inside the rectangle.
            HLGes(iHL).Gultig = 0 ' set flag false at beginning
            If AktuelleArt = 3 Then
                StpZahl = BuildingObject(No).StpZahl

                ' Buildings test vertices 0..StpZahl-2. The screen loop below additionally tests
                ' the final vertex on its last pass.
                For iMy = 0 To StpZahl - 2
                    hx = BuildingObject(No).x1(iMy) 'define buildingpoint
                    hy = BuildingObject(No).y1(iMy) 'define buildingpoint
                    Call PunktInRechteck(hx, hy, axmin, bymin, aymin, cxmax, bxmin, dxmax, cymax, dymax, p)
                    If p = 1 Then ' set flag true if in polygonzug
                        HLGes(iHL).Gultig = 1
                        Exit For
                    End If
                Next
            End If
            ' ------------------------------------------------------------------------
            If AktuelleArt = 8 Or AktuelleArt = 12 Then
                StpZahl = ScreenObject(No).StpZahl

                For iMy = 0 To StpZahl - 2
                    hx = ScreenObject(No).x1(iMy) 'define buildingpoint
                    hy = ScreenObject(No).y1(iMy) 'define buildingpoint
                    Call PunktInRechteck(hx, hy, axmin, bymin, aymin, cxmax, bxmin, dxmax, cymax, dymax, p)
                    If p = 1 Then ' set flag true if in polygonzug
                        HLGes(iHL).Gultig = 1
                        Exit For
                    End If

                    ' punkte y2= y1(i+1)
                    If iMy = StpZahl - 2 Then
                        hx = ScreenObject(No).x1(iMy + 1) 'define buildingpoint
                        hy = ScreenObject(No).y1(iMy + 1) 'define buildingpoint
                        Call PunktInRechteck(hx, hy, axmin, bymin, aymin, cxmax, bxmin, dxmax, cymax, dymax, p)
                        If p = 1 Then ' set flag true if in polygonzug
                            HLGes(iHL).Gultig = 1
                            Exit For
                        End If

                    End If

                Next
            End If

        Next

        'set both lists
        For Each hl In HLGes
            ' The two lists hold separate objects, so each side can keep its own MinD, MaxD and
            ' Gultig. The Q copy receives the left-side (WhichSide −1) distances and the IO copy
            ' the right-side (WhichSide 1) distances.
            sorted_pointsQ_HLGes.Add(New Tmp_ObjList(hl.Art, hl.No, hl.MinD, hl.MaxD, hl.Gultig, hl.IndexHLGes))
            sorted_pointsIO_HLGes.Add(New Tmp_ObjList(hl.Art, hl.No, hl.MinD, hl.MaxD, hl.Gultig, hl.IndexHLGes))
        Next

        'now calculate minimum and maximum horizontal distance from IO, only for Buildings, Screens and Dams.    
        For iHL = 0 To HLGes.Count - 1 'im foreach-schleifendurchlauf liegt nun ein Hindernis vor

            No = HLGes(iHL).No
            AktuelleArt = HLGes(iHL).Art

            ' Only entries that passed the rectangle test are measured; the others keep MinD and
            ' MaxD at 0 in both copies.
            If AktuelleArt = 3 AndAlso HLGes(iHL).Gultig = 1 Then
                KGflag = False
                S1 = False
                by = 0.0
                bx = 0.0
                ' The huge value marks "no point on this side yet". The maxima start at 0 for the
                ' same reason.
                dxStr = 999999999999.0
                dyStr = 999999999999.0
                StpZahl = BuildingObject(No).StpZahl

                For KGHL2zG = 0 To StpZahl - 2

                    ' Berechnung HinAbstand zwischen QX und den HL-Linien
                    hx = BuildingObject(No).x1(KGHL2zG)
                    hy = BuildingObject(No).y1(KGHL2zG)
                    ' The distance is measured from the vertex to the line through Q and IO, as
                    ' computed by LINE_DISTANCE.
                    HinAbstand = LINE_DISTANCE(hx, hy, QX, QY, IOX, IOY)

                    ' Ermittlung der Strahlseiten (Links oder Rechts)
                    HL2zG = WhichSide(hx, hy, QX, QY, IOX, IOY)

                    ' Bestimmung der max. und min. Strahlabweichung
                    ' links der Linie
                    If HL2zG = -1 Then
                        If HinAbstand > by Then
                            by = HinAbstand
                        End If
                        If HinAbstand < dxStr Then
                            dxStr = HinAbstand
                        End If
                        KGflag = True
                    End If
                    ' rechts der Linie
                    If HL2zG = 1 Then
                        If HinAbstand > bx Then
                            bx = HinAbstand
                        End If
                        If HinAbstand < dyStr Then
                            dyStr = HinAbstand
                        End If
                        S1 = True
                    End If
                Next KGHL2zG

                ' Reaktion auf NULL-Werte
                If by > 0.0 And dxStr < 999999999999.0 Then
                    sorted_pointsQ_HLGes(iHL).MaxD = by
                    sorted_pointsQ_HLGes(iHL).MinD = dxStr
                Else
                    sorted_pointsQ_HLGes(iHL).Gultig = 0 'ungültig machen
                End If
                If bx > 0.0 And dyStr < 999999999999.0 Then
                    sorted_pointsIO_HLGes(iHL).MaxD = bx
                    sorted_pointsIO_HLGes(iHL).MinD = dyStr
                Else
                    sorted_pointsIO_HLGes(iHL).Gultig = 0 'ungültig machen
                End If

                ' Vertices on both sides mean the obstacle spans the line, so both minima become
                ' 0. Example: left distances 3 and 7 and right distance 2 give 0–7 in the Q copy
                ' and 0–2 in the IO copy.
                If KGflag And S1 Then
                    'HL durchquert die Linie QX, QY -> IOX, IOY
                    sorted_pointsQ_HLGes(iHL).MinD = 0.0
                    sorted_pointsIO_HLGes(iHL).MinD = 0.0


                End If
            End If
            ' ------------------------------------------------------------------------
            If (AktuelleArt = 8 Or AktuelleArt = 12) AndAlso HLGes(iHL).Gultig = 1 Then
                'punkten of the screen check from Q to IO for minimum and maximum
                KGflag = False
                S1 = False
                by = 0.0
                bx = 0.0
                dxStr = 999999999999.0
                dyStr = 999999999999.0
                StpZahl = ScreenObject(No).StpZahl

                For KGHL2zG = 0 To StpZahl - 1
                    ' Berechnung HinAbstand zwischen QX und den HL-Linien
                    hx = ScreenObject(No).x1(KGHL2zG)
                    hy = ScreenObject(No).y1(KGHL2zG)
                    HinAbstand = LINE_DISTANCE(hx, hy, QX, QY, IOX, IOY)

                    ' Ermittlung der Strahlseiten (Links oder Rechts)
                    HL2zG = WhichSide(hx, hy, QX, QY, IOX, IOY)

                    ' Bestimmung der max. und min. Strahlabweichung
                    ' links der Linie
                    If HL2zG = -1 Then
                        If HinAbstand > by Then
                            by = HinAbstand
                        End If
                        If HinAbstand < dxStr Then
                            dxStr = HinAbstand
                        End If
                        KGflag = True
                    End If
                    ' rechts der Linie
                    If HL2zG = 1 Then
                        If HinAbstand > bx Then
                            bx = HinAbstand
                        End If
                        If HinAbstand < dyStr Then
                            dyStr = HinAbstand
                        End If
                        S1 = True
                    End If

                Next KGHL2zG

                ' Reaktion auf NULL-Werte
                If by > 0.0 And dxStr < 999999999999.0 Then
                    sorted_pointsQ_HLGes(iHL).MaxD = by
                    sorted_pointsQ_HLGes(iHL).MinD = dxStr
                Else
                    sorted_pointsQ_HLGes(iHL).Gultig = 0 'ungültig machen
                End If

                If bx > 0.0 And dyStr < 999999999999.0 Then
                    sorted_pointsIO_HLGes(iHL).MaxD = bx
                    sorted_pointsIO_HLGes(iHL).MinD = dyStr
                Else
                    sorted_pointsIO_HLGes(iHL).Gultig = 0 'ungültig machen
                End If

                If KGflag And S1 Then 'sonderfall setze  mind distanz 0 setzen da jetzt HL vom strahl durchquert wird
                    sorted_pointsQ_HLGes(iHL).MinD = 0.0
                    sorted_pointsIO_HLGes(iHL).MinD = 0.0

                End If
            End If

            'sort ascending inclusive rule of abschattung for gebaude, screen damm
            ' --------------------------------------------------------------
        Next
        ' Sorting and the gap search act on the copies only; HLGes keeps its insertion order, and
        ' IndexHLGes links each sorted entry back to it.
        sorted_pointsQ_HLGes.Sort(sortQIO)
        sortQ_IO_flag = sorted_pointsQ_HLGes.Count
        Dim maxReachQ As Double = 0.0
        ' Finds the first valid entry at which the largest MaxD so far among valid entries falls
        ' short of the next entry's MinD; every entry
        ' after that gap is dropped. Example, in sorted order 0–6, 4–9, 12–15: 9 < 12, so the
        ' third entry is dropped. With no gap, the flag stays at Count and nothing is dropped.
        For index_left = 0 To sorted_pointsQ_HLGes.Count - 2
            'if Q could not be found in array(breaks loop when first hit)
            If sorted_pointsQ_HLGes(index_left).Gultig = 1 Then maxReachQ = Max(maxReachQ, sorted_pointsQ_HLGes(index_left).MaxD)
            If sorted_pointsQ_HLGes(index_left).Gultig = 1 AndAlso maxReachQ < sorted_pointsQ_HLGes(index_left + 1).MinD Then
                sortQ_IO_flag = index_left + 1  'if Q is found sortQ_IO-flag=numbers of elements to delete 
                Exit For
            End If

        Next

        ' This only ever clears Gultig, and it does so for every entry after the gap whatever its
        ' own flag. An entry cleared here therefore stays invalid even if the IO pass would keep
        ' it.
        For index_left = sortQ_IO_flag To sorted_pointsQ_HLGes.Count - 1
            HLGes(sorted_pointsQ_HLGes(index_left).IndexHLGes).Gultig = 0
        Next

        ' The same gap rule as for the Q copy is applied, now to the right-side distances.
        sorted_pointsIO_HLGes.Sort(sortQIO)
        sortQ_IO_flag = sorted_pointsIO_HLGes.Count
        Dim maxReachIO As Double = 0.0
        For index_left = 0 To sorted_pointsIO_HLGes.Count - 2
            'if Q could not be found in array(breaks loop when first hit)
            If sorted_pointsIO_HLGes(index_left).Gultig = 1 Then maxReachIO = Max(maxReachIO, sorted_pointsIO_HLGes(index_left).MaxD)
            If sorted_pointsIO_HLGes(index_left).Gultig = 1 AndAlso maxReachIO < sorted_pointsIO_HLGes(index_left + 1).MinD Then
                sortQ_IO_flag = index_left + 1  'if Q is found sortQ_IO-flag=numbers of elements to delete 
                Exit For
            End If

        Next

        For index_left = sortQ_IO_flag To sorted_pointsIO_HLGes.Count - 1
            HLGes(sorted_pointsIO_HLGes(index_left).IndexHLGes).Gultig = 0
        Next

    End Sub


    ''' <summary>
    ''' Appends obstacles near Q–IO to SeitGes from row OInd onward and leaves OInd at the number of
    ''' rows in use. The later loops also re-examine and may clear rows below the incoming OInd.
    ''' Column 0 holds the object number and column 1 its kind; columns 2 and 5 flag the left and
    ''' right side, while columns 3 and 4 are filled only in the two copies. SeitGes needs at least
    ''' MQ+1 rows and six columns.
    ''' </summary>
    Sub SammelSeitHindernisse3(HinSchnittMaxIndex As Integer, RuLBreite As Double, QX As Double, QY As Double, IOX As Double, IOY As Double, ByRef SeitGes(,) As Integer, ByRef OInd As Integer)
        Dim aufKante As Boolean
        Dim p As Integer
        Dim SNr As Integer
        Dim intersect_test As Boolean
        Dim axmin As Double
        Dim aymin As Double
        Dim bxmin As Double
        Dim cymax As Double
        Dim bymin As Double
        Dim cxmax As Double
        Dim dxmax As Double
        Dim dymax As Double
        Dim intersect_x As Double
        Dim intersect_y As Double
        Dim HinAbstand As Double
        Dim interval_array_r As New List(Of Interval)
        Dim AktuelleArt As Integer
        Dim No As Integer
        Dim KGflag As Boolean
        Dim Strahlbreite As Double
        Dim AnzStrahlen As Integer
        Dim y1r As Double
        Dim y2r As Double
        Dim solution As RKern.Solution
        Dim dxStr As Double
        Dim dyStr As Double
        Dim S1 As Boolean
        Dim hx As Double
        Dim hy As Double
        Dim StpZahl As Integer
        Dim KGHL2zG As Integer
        Dim HL2zG As Integer
        Dim pxr() As Double
        Dim pyr() As Double
        Dim sxr() As Double
        Dim syr() As Double
        Dim px() As Double
        Dim py() As Double
        Dim sx() As Double
        Dim sy() As Double

        solution = New RKern.Solution

        Dim MQ As Integer
        Dim MK As Integer
        ' MQ caps the row index written into SeitGes. MK is the row count below which the widened
        ' search along the offset lines is done.
        MQ = SeitPMax
        MK = 300
        If (Setup.DBTolerance > 0 And IPNr = -1) Then
            ' Select Case takes the first matching case, so 0.1 falls in the first band (50/100),
            ' 1 in the second (30/50) and 1.5 in the last (20/30). The override applies only when
            ' DBTolerance is positive and IPNr is -1.
            Select Case Setup.DBTolerance
                Case 0 To 0.1
                    MQ = 50
                    MK = 100
                Case 0.1 To 1
                    MQ = 30
                    MK = 50
                Case Is > 1
                    MQ = 20
                    MK = 30
            End Select
        End If

        ' These allocations are replaced further down by copies of SeitGes, so their size here
        ' does not limit them.
        Dim MQ_array(MQ, 5) As Integer
        Dim MK_array(MQ, 5) As Integer

        'breite tabelle ist doppelt so breit wie die RuLBreite-breite des strahls
        AnzStrahlen = CInt(RuLBreite * 2 / DGXY)
        pxr = New Double(AnzStrahlen) {}
        px = New Double(AnzStrahlen) {}
        pyr = New Double(AnzStrahlen) {}
        py = New Double(AnzStrahlen) {}
        sxr = New Double(AnzStrahlen) {}
        sx = New Double(AnzStrahlen) {}
        syr = New Double(AnzStrahlen) {}
        sy = New Double(AnzStrahlen) {}

        Strahlbreite = DGXY


        VoxelAbschirm_oHL(QX, QY, IOX, IOY)
        ' A new value per call marks buildings already taken for this ray in KStrahlIDSeit without
        ' clearing that array. Earlier marks simply stop matching.
        StrahlIDSeit += 1
        For iK = 1 To AbschKFeld(0) 'Hindernisse in Linienstrahl und Querschnitt bearbeiten, Nr von Gesamt-HL-Liste übernehmen.

            No = Kanten(AbschKFeld(iK)).No
            ' OrElse skips the mark check for non-buildings. Screens are therefore not
            ' deduplicated and can occupy several rows.
            If Kanten(AbschKFeld(iK)).Art <> 3 OrElse KStrahlIDSeit(No) <> StrahlIDSeit Then
                AktuelleArt = Kanten(AbschKFeld(iK)).Art

                If AktuelleArt = 3 Or AktuelleArt = 8 Or AktuelleArt = 12 Then

                    If AktuelleArt = 3 Then
                        KStrahlIDSeit(No) = StrahlIDSeit
                    End If

                    ' The row is written before the cap test. Once OInd reaches MQ it is no longer
                    ' advanced, so later hits overwrite row MQ, which lies outside the 0..OInd-1
                    ' range used below.
                    SeitGes(OInd, 0) = No
                    SeitGes(OInd, 1) = AktuelleArt

                    If OInd >= MQ Then
                        Exit For
                    Else
                        OInd = OInd + 1
                    End If

                End If
            End If
        Next


        ' OInd includes rows present before this call, so a long incoming table can skip the
        ' widened search.
        If OInd < MK Then

            ThickLineN(AnzStrahlen, QX, QY, IOX, IOY, Strahlbreite, pxr, px, pyr, py, sxr, sx, syr, sy)

            'im foreach jeweiligen strahl HL abchecken
            For p1 = 1 To AnzStrahlen 'Hindernisse in Linienstrahl und Querschnitt bearbeiten, Nr von Gesamt-HL-Liste übernehmen.
                ' Each offset line runs a fresh voxel search. Building marks persist across lines
                ' through StrahlIDSeit, so a building is added at most once per call.
                VoxelAbschirm_oHL(pxr(p1), px(p1), pyr(p1), py(p1))
                For iK = 1 To AbschKFeld(0)
                    No = Kanten(AbschKFeld(iK)).No
                    If Kanten(AbschKFeld(iK)).Art <> 3 OrElse KStrahlIDSeit(No) <> StrahlIDSeit Then
                        AktuelleArt = Kanten(AbschKFeld(iK)).Art
                        If AktuelleArt = 3 Or AktuelleArt = 8 Or AktuelleArt = 12 Then

                            If AktuelleArt = 3 Then
                                KStrahlIDSeit(No) = StrahlIDSeit
                            End If

                            SeitGes(OInd, 0) = No
                            SeitGes(OInd, 1) = AktuelleArt
                            ' Here Exit For leaves only the inner loop, so with OInd at MQ each
                            ' further line rewrites row MQ once more.
                            If OInd >= MQ Then
                                Exit For
                            Else
                                OInd = OInd + 1
                            End If

                        End If
                    End If
                Next
            Next
        End If

        ' The same rectangle is used for every row, including rows from earlier calls.
        Call ThickLine(QX, QY, IOX, IOY, RuLBreite, axmin, bymin, aymin, cxmax, bxmin, dxmax, cymax, dymax)
        'Nun muss geprüft werden ob HL vom Polygonzug eingeschlossen ist
        'Mit Prozedur PunktInRechteck werden die HL dazu getestet

        For iHL = 0 To OInd - 1
            'im foreach-schleifendurchlauf liegt nun ein Hindernis vor
            No = SeitGes(iHL, 0)
            AktuelleArt = SeitGes(iHL, 1)
            ' Any building vertex inside the rectangle flags both sides at once. A screen instead
            ' flags only the side on which its inside vertex lies.
            If AktuelleArt = 3 Then
                StpZahl = BuildingObject(No).StpZahl

                For iP = 0 To StpZahl - 2
                    hx = BuildingObject(No).x1(iP) 'define buildingpoint
                    hy = BuildingObject(No).y1(iP) 'define buildingpoint
                    Call PunktInRechteck(hx, hy, axmin, bymin, aymin, cxmax, bxmin, dxmax, cymax, dymax, p)
                    If p = 1 Then
                        'punkt liegt im abschattungs polygonzug
                        SeitGes(iHL, 2) = 1
                        SeitGes(iHL, 5) = 1
                        Exit For
                    End If
                Next
            End If
            ' ------------------------------------------------------------------------
            If AktuelleArt = 8 Or AktuelleArt = 12 Then
                StpZahl = ScreenObject(No).StpZahl

                For iP = 0 To StpZahl - 2
                    hx = ScreenObject(No).x1(iP) 'define buildingpoint
                    hy = ScreenObject(No).y1(iP) 'define buildingpoint
                    Call PunktInRechteck(hx, hy, axmin, bymin, aymin, cxmax, bxmin, dxmax, cymax, dymax, p)
                    If p = 1 Then
                        'punkt liegt im abschattungs polygonzug
                        SNr = WhichSide(hx, hy, QX, QY, IOX, IOY)
                        ' Every value other than −1 is treated as the right side.
                        If SNr = -1 Then 'punkt x1 ist links der strahl/linienverbingung IO und Q
                            SeitGes(iHL, 2) = 1
                        Else ' SNr = 1
                            SeitGes(iHL, 5) = 1
                        End If
                    End If

                    ' punkte y2= y1(i+1)
                    If iP = StpZahl - 2 Then
                        hx = ScreenObject(No).x1(iP + 1) 'define buildingpoint
                        hy = ScreenObject(No).y1(iP + 1) 'define buildingpoint
                        Call PunktInRechteck(hx, hy, axmin, bymin, aymin, cxmax, bxmin, dxmax, cymax, dymax, p)
                        If p = 1 Then
                            SNr = WhichSide(hx, hy, QX, QY, IOX, IOY)
                            If SNr = -1 Then 'punkt y2 ist links der strahl/linienverbingung IO und Q
                                SeitGes(iHL, 2) = 1
                            Else ' SNr = 1
                                SeitGes(iHL, 5) = 1
                            End If
                        End If
                    End If
                Next
            End If
        Next


        ' Array.Clone copies the Integer values, so the copies keep the flags as they are now.
        ' SeitGes flags can then be reset below without affecting the gating on MQ_array (left:
        ' flag 2, distances 3/4) or MK_array (right: flag 5, distances 3/4).
        MQ_array = SeitGes.Clone
        MK_array = SeitGes.Clone

        'Now handle Buildings, Screens and Dams, behind of Q to IO
        For iHL = 0 To OInd - 1 'FOR EACH HINDERNIS 

            ' Schleife durch alle Hindernisse
            No = SeitGes(iHL, 0)
            AktuelleArt = SeitGes(iHL, 1)
            ' The gate reads the current SeitGes flags, not the copies.
            If AktuelleArt = 3 AndAlso (SeitGes(iHL, 2) = 1 Or SeitGes(iHL, 5) = 1) Then
                KGflag = False
                ' punkten of the building check from Q to IO for minimum and maximum
                S1 = False
                y1r = 0.0
                y2r = 0.0
                dxStr = 999999999999.0
                dyStr = 999999999999.0
                StpZahl = BuildingObject(No).StpZahl

                For KGHL2zG = 0 To StpZahl - 2

                    ' Berechnung HinAbstand zwischen QX und den HL-Linien
                    hx = BuildingObject(No).x1(KGHL2zG)
                    hy = BuildingObject(No).y1(KGHL2zG)
                    'liegt punkt P auf einer KANTE?
                    HinAbstand = DistToSegmentAE(hx, hy, QX, QY, IOX, IOY, aufKante)
                    ' When aufKante is set, both flags are cleared and every edge of the object is
                    ' tested against Q–IO. Any crossing restores both flags and the vertex loop
                    ' continues. With no crossing the vertex loop ends, leaving the flags at 0 and
                    ' only the distances gathered so far.
                    If aufKante = True Then
                        ' kein abschattung - Weiter mit der nächsten Kante
                        SeitGes(iHL, 2) = 0
                        SeitGes(iHL, 5) = 0
                        For i_kante = 0 To StpZahl - 2
                            P11.X = BuildingObject(No).x1(i_kante)
                            P11.Y = BuildingObject(No).y1(i_kante)
                            P22.X = BuildingObject(No).x1(i_kante + 1)
                            P22.Y = BuildingObject(No).y1(i_kante + 1)
                            intersect_test = SegmentsIntersect(P11.X, P11.Y, P22.X, P22.Y, QX, QY, IOX, IOY, intersect_x, intersect_y)
                            If intersect_test = True Then
                                SeitGes(iHL, 2) = 1
                                SeitGes(iHL, 5) = 1
                                Exit For
                            End If
                        Next
                        If intersect_test = False Then
                            Exit For
                        End If
                    End If
                    ' Ermittlung der Strahlseiten (Links oder Rechts)
                    HL2zG = WhichSide(hx, hy, QX, QY, IOX, IOY)
                    ' Bestimmung der max. und min. Strahlabweichung
                    ' links der Linie
                    If HL2zG = -1 Then
                        ' A building vertex with aufKante set contributes neither a distance nor a
                        ' side mark. The screen branch has no such guard.
                        If aufKante = False Then
                            If HinAbstand > y1r Then
                                y1r = HinAbstand
                            End If
                            If HinAbstand < dxStr Then
                                dxStr = HinAbstand
                            End If
                            KGflag = True
                        End If
                    End If
                    ' rechts der Linie
                    If HL2zG = 1 Then
                        If aufKante = False Then
                            If HinAbstand > y2r Then
                                y2r = HinAbstand
                            End If
                            If HinAbstand < dyStr Then
                                dyStr = HinAbstand
                            End If
                            S1 = True
                        End If
                    End If
                Next KGHL2zG

                ' Reaktion auf NULL-Werte
                If MQ_array(iHL, 2) > 0 Then
                    If y1r > 0.0 And dxStr < 999999999999.0 Then
                        MQ_array(iHL, 4) = CInt(y1r)
                        MQ_array(iHL, 3) = CInt(dxStr)
                    Else
                        MQ_array(iHL, 2) = 0 'ungültig machen, ist nicht innerer signalstrahl vom hindernis wird nicht beachtet
                    End If
                End If
                If MK_array(iHL, 5) > 0 Then
                    If y2r > 0.0 And dyStr < 999999999999.0 Then
                        MK_array(iHL, 4) = CInt(y2r)
                        MK_array(iHL, 3) = CInt(dyStr)
                    Else
                        MK_array(iHL, 5) = 0 'ungültig machen
                    End If
                End If
                ' When the building lies on both sides of the line, the stored minimum becomes 0
                ' on each side that is still valid.
                If KGflag And S1 Then
                    'HL durchquert die Linie QX, QY -> IOX, IOY
                    If MQ_array(iHL, 2) > 0 Then
                        MQ_array(iHL, 3) = 0
                    End If
                    If MK_array(iHL, 5) > 0 Then
                        MK_array(iHL, 3) = 0
                    End If
                End If
            End If
            ' ------------------------------------------------------------------------
            If (AktuelleArt = 8 Or AktuelleArt = 12) AndAlso (SeitGes(iHL, 2) = 1 Or SeitGes(iHL, 5) = 1) Then
                'punkten of the screen check from Q to IO for minimum and maximum
                KGflag = False
                S1 = False
                y1r = 0.0
                y2r = 0.0
                dxStr = 999999999999.0
                dyStr = 999999999999.0
                StpZahl = ScreenObject(No).StpZahl

                ' All screen vertices are used here, including index StpZahl-1.
                For KGHL2zG = 0 To StpZahl - 1
                    ' Berechnung HinAbstand zwischen QX und den HL-Linien
                    hx = ScreenObject(No).x1(KGHL2zG)
                    hy = ScreenObject(No).y1(KGHL2zG)
                    HinAbstand = DistToSegmentAE(hx, hy, QX, QY, IOX, IOY, aufKante)
                    If aufKante = True Then
                        ' kein abschattung - Weiter mit der nächsten Kante
                        SeitGes(iHL, 2) = 0
                        SeitGes(iHL, 5) = 0
                        For i_kante = 0 To StpZahl - 2
                            P11.X = ScreenObject(No).x1(i_kante)
                            P11.Y = ScreenObject(No).y1(i_kante)
                            P22.X = ScreenObject(No).x1(i_kante + 1)
                            P22.Y = ScreenObject(No).y1(i_kante + 1)
                            intersect_test = SegmentsIntersect(P11.X, P11.Y, P22.X, P22.Y, QX, QY, IOX, IOY, intersect_x, intersect_y)
                            If intersect_test = True Then
                                SeitGes(iHL, 2) = 1
                                SeitGes(iHL, 5) = 1
                                Exit For
                            End If
                        Next
                        If intersect_test = False Then
                            Exit For
                        End If
                    End If
                    ' Ermittlung der Strahlseiten (Links oder Rechts)
                    HL2zG = WhichSide(hx, hy, QX, QY, IOX, IOY)

                    ' Bestimmung der max. und min. Strahlabweichung
                    ' links der Linie
                    If HL2zG = -1 Then
                        If HinAbstand > y1r Then
                            y1r = HinAbstand
                        End If
                        If HinAbstand < dxStr Then
                            dxStr = HinAbstand
                        End If
                        KGflag = True
                    End If
                    ' rechts der Linie
                    If HL2zG = 1 Then
                        If HinAbstand > y2r Then
                            y2r = HinAbstand
                        End If
                        If HinAbstand < dyStr Then
                            dyStr = HinAbstand
                        End If
                        S1 = True
                    End If

                Next KGHL2zG

                ' Reaktion auf NULL-Werte
                If y1r > 0.0 And dxStr < 999999999999.0 Then
                    MQ_array(iHL, 4) = CInt(y1r)
                    MQ_array(iHL, 3) = CInt(dxStr)
                Else
                    MQ_array(iHL, 2) = 0 'ungültig machen
                End If

                If y2r > 0.0 And dyStr < 999999999999.0 Then
                    MK_array(iHL, 4) = CInt(y2r)
                    MK_array(iHL, 3) = CInt(dyStr)
                Else
                    MK_array(iHL, 5) = 0 'ungültig machen
                End If

                If KGflag And S1 Then 'sonderfall setze  mind distanz 0 setzen da jetzt HL vom strahl durchquert wird
                    MQ_array(iHL, 3) = 0
                    MK_array(iHL, 3) = 0

                End If
            End If

        Next

        ' Only left-valid rows contribute their min–max pair to the interval list.
        For index_left = 0 To OInd - 1
            If MQ_array(index_left, 2) = 1 Then 'nur dann screen durchsuchen
                interval_array_r.Add(New Interval(MQ_array(index_left, 3), MQ_array(index_left, 4)))

            End If
        Next
        ' The first interval in the list returned by solution.merge that starts at 0 sets the
        ' reach. Every left-valid row whose minimum lies beyond that interval's end loses both
        ' SeitGes flags. Example: if the returned list contains 0–9, a row with minimum 12 is
        ' dropped and one with minimum 4 is kept. If no interval starts at 0, nothing is dropped.
        interval_array_r = solution.merge(interval_array_r)
        For Each inter In interval_array_r
            If inter.start = 0 Then
                For m = 0 To OInd - 1
                    If MQ_array(m, 2) = 1 Then
                        If MQ_array(m, 3) > inter.end Then
                            SeitGes(m, 2) = 0
                            SeitGes(m, 5) = 0
                        End If

                    End If
                Next
                Exit For
            End If
        Next

        ' The list is reused for the right side. This pass also clears both flags, so an obstacle
        ' beyond reach on either side disappears from both.
        interval_array_r.Clear()

        For index_left = 0 To OInd - 1
            If MK_array(index_left, 5) = 1 Then 'nur dann screen durchsuchen
                interval_array_r.Add(New Interval(MK_array(index_left, 3), MK_array(index_left, 4)))
            End If
        Next
        interval_array_r = solution.merge(interval_array_r)
        For Each inter In interval_array_r
            If inter.start = 0 Then
                For m = 0 To OInd - 1
                    If MK_array(m, 5) = 1 Then
                        If MK_array(m, 3) > inter.end Then
                            SeitGes(m, 5) = 0
                            SeitGes(m, 2) = 0
                        End If

                    End If
                Next
                Exit For
            End If
        Next

    End Sub


    ''' <summary>
    ''' Puts the X and Y of SeitP(1..HullPoints) into sortHP, which is re-dimensioned to indices
    ''' 0..HullPoints-1. The points are rotated so Q comes first and oriented so IO does not follow
    ''' Q directly. Example: A, Q, IO, B becomes Q, A, B, IO.
    ''' </summary>
    Sub SortQ_IO(HullPoints As Integer, QX As Double, QY As Double, IOX As Double, IOY As Double, ByRef SeitP() As Coord3D, ByRef sortHP() As Coord3D)
        Dim unsorted_points(HullPoints - 1) As Coord3D

        Dim p As Integer
        Dim flagTeilbar As Boolean

        For v_HullPoints = 1 To HullPoints
            unsorted_points(v_HullPoints - 1).X = SeitP(v_HullPoints).X
            unsorted_points(v_HullPoints - 1).Y = SeitP(v_HullPoints).Y
        Next
        flagTeilbar = False
        For i = 0 To HullPoints - 1
            ' The match uses exact floating-point equality. If Q is not found, p keeps its default
            ' 0 and no rotation happens.
            If unsorted_points(i).X = QX And unsorted_points(i).Y = QY Then
                p = i
                Exit For
            End If
        Next
        ' The neighbour is taken cyclically: when Q is the last point, the point after it is
        ' element 0.
        If p <= HullPoints - 2 Then
            If unsorted_points(p + 1).X = IOX And unsorted_points(p + 1).Y = IOY Then
                flagTeilbar = True
            End If
        Else
            If unsorted_points(0).X = IOX And unsorted_points(0).Y = IOY Then flagTeilbar = True
        End If
        If flagTeilbar Then
            ' After reversing, IO comes before Q instead of after it.
            Array.Reverse(unsorted_points)
        End If
        ' Reversal moved Q, so its index is searched again.
        For i = 0 To HullPoints - 1
            If unsorted_points(i).X = QX And unsorted_points(i).Y = QY Then
                p = i
                Exit For
            End If
        Next
        Dim n As Integer = 0
        ReDim sortHP(HullPoints - 1)
        ' Copies from Q to the end and then wraps to the start, so Q lands in sortHP(0).
        If p > 0 Then

            For v = p To HullPoints - 1
                sortHP(n).X = unsorted_points(v).X
                sortHP(n).Y = unsorted_points(v).Y
                n += 1
            Next
            For v = 0 To p - 1
                sortHP(n).X = unsorted_points(v).X
                sortHP(n).Y = unsorted_points(v).Y
                n += 1
            Next
        Else
            For v = 0 To HullPoints - 1
                sortHP(n).X = unsorted_points(v).X
                sortHP(n).Y = unsorted_points(v).Y
                n += 1
            Next
        End If
    End Sub 'SortQ_IO
    ''' <summary>
    ''' Sets BruckSchirmt to True when an edge of bridge BruckeID crosses Q–IO in plan, with Q above
    ''' and IO below the bridge height zAbs(0). The flag is never set to False here, so the caller's
    ''' initial value stands otherwise.
    ''' </summary>
    Friend Sub BruckeAbschirm(RefFlag As Boolean, BruckeID As Integer, sm2D1 As Double, sm3D1 As Double, QX As Double, QY As Double, QZ As Double, IOX As Double, IOY As Double, IOZ As Double, ByRef BruckSchirmt As Boolean)
        Dim stphb As Integer
        Dim jy As Integer
        Dim zmx As Integer
        Dim schneidet As Boolean
        Dim by As Double
        Dim bx As Double
        stphb = BridgeObject(BruckeID).StpZahl
        ' Both comparisons are strict, so a point exactly at zAbs(0) skips the test.
        If IOZ < BridgeObject(BruckeID).zAbs(0) Then 'IO liegt unter We der Brücke
            If QZ > BridgeObject(BruckeID).zAbs(0) Then 'Q liegt über We der Brücke
                ' -1 marks "not on bridge". The point passed to PointOnBridge is the RKern members
                ' IP11X and IP11Y, not Q or IO.
                zmx = -1 'OberGeländePunkt ermitteln
                Call PointOnBridge(BruckeID, IP11X, IP11Y, zmx)
                ' When a point on the bridge is reported, DzFeld(1..8) is set to 25 and the method
                ' returns without touching BruckSchirmt.
                If zmx > -1 Then
                    For jy = 1 To 8
                        DzFeld(jy) = 25
                    Next
                    Exit Sub
                Else
                    ' zmx is reused as the edge index over consecutive vertex pairs. Only the
                    ' Boolean from SegmentsIntersect is used; the crossing point it writes into bx
                    ' and by is not read.
                    For zmx = 0 To stphb - 2
                        P11.X = BridgeObject(BruckeID).x1(zmx)
                        P11.Y = BridgeObject(BruckeID).y1(zmx)
                        P22.X = BridgeObject(BruckeID).x1(zmx + 1)
                        P22.Y = BridgeObject(BruckeID).y1(zmx + 1)
                        schneidet = SegmentsIntersect(P11.X, P11.Y, P22.X, P22.Y, QX, QY, IOX, IOY, bx, by)
                        If schneidet Then
                            BruckSchirmt = True
                            Exit Sub
                        End If
                    Next
                End If
            End If
        End If
    End Sub
 
End Class
