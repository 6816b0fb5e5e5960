' Provides RKern helpers for propagation paths and building facades. BestimmeHm finds a mean ray
' height above ground, AgrKalkGL10 turns it into one value copied into eight bands, and AatmKalk
' fills AatmFeld with a distance-scaled term. Other routines convert view angles, interpolate
' heights along a segment, sample terrain profiles and sort five-column rows. GenGebKartPunkte
' turns a building outline into facade points, each with an offset position and a four-corner
' section, and records storey heights on the GebäudeBNM object. KalkEnde releases the GArray grid
' that GroundValLesen reads, raises the completion event and, for two application names, exports
' result tables to CSV. BestimmeHm and BestimmeHmStpNMPB share the hmSchritt field and overwrite
' it only for paths longer than 50, so a short path reuses the step left by an earlier call.
Option Strict Off
Option Explicit On
Imports System
Imports System.Math
Imports System.IO
Imports System.Xml
Imports Rechenkern.Geometrie
Imports Rechenkern.Trassieren
Imports Rechenkern.GebäudeBNM

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

#Disable Warning BC42105 ' Function doesn't return a value on all code paths

#Disable Warning BC42105 ' Function doesn't return a value on all code paths

Partial Public Class RKern
    '==============================================================================================================================================================================
    'Deklaration RKern Klasse und Funktion
    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------

    '=============================================================================================================================================================================

    Friend Sub AgrKalkGL10(ByVal Qu11X As Double, ByVal Qu11Y As Double, ByVal hQAbs As Double, ByVal smWert As Double, ByVal sm3DWert As Double, ByRef Agr() As Double)
        Dim Abstand1 As Double
        Dim Ints1 As Double
        Try
            ' The path runs from the given source point to the current IP11 point, and the mean
            ' height comes back in Ints1.
            Call BestimmeHm(smWert, sm3DWert, Qu11X, Qu11Y, hQAbs, Me.IP11X, Me.IP11Y, Me.IP11hAbs, Ints1)
            ' Computes 4.8 - (2*hm/d)*(17 + 300/d) with d as the 3D length. For hm = 2 and d =
            ' 100: 0.04 * 20 = 0.8, so the result is 4.0.
            Abstand1 = 4.8 - ((2 * Ints1 / sm3DWert) * (17 + (300 / sm3DWert)))
            ' High rays over short paths give negative values, which are clamped to zero. For hm =
            ' 10 and d = 20: 1 * 32 = 32, so 4.8 - 32 = -27.2 becomes 0.
            If Abstand1 < 0 Then Abstand1 = 0

            ' Bands are indexed 1 to 8, so Agr needs at least nine elements. Element 0 is left
            ' untouched. If anything above throws, Agr keeps its previous contents.
            For vi1 As Integer = 1 To 8
                Agr(vi1) = Abstand1
            Next vi1
        Catch ex As Exception

        End Try
    End Sub
    '______________________________________________________________________________________

    Friend Sub AatmKalk(ByVal sm3D1 As Double)
        Dim i1 As Integer
        For i1 = 1 To 8
            ' Each band's coefficient is multiplied by the path length. For AlphaL(3) = 0.002 and
            ' sm3D1 = 500 the entry is 1.0.
            AatmFeld(i1) = AlphaL(i1) * sm3D1
            ' This setup flag overrides the product, so every band ends up zero.
            If Setup.Agr_Aatm_Cmet_0 = True Then AatmFeld(i1) = 0
        Next i1

    End Sub

    '##################################################################################################################################

    Friend Function C0MetWinkel(ByVal HorZw3P As Double, ByVal Betay As Double) As Double
        Dim Pry0_2 As Double
        ' Negative angles from Degrees are shifted into 0 to 360 first, so the following
        ' difference starts from a non-negative angle.
        Pry0_2 = Degrees(HorZw3P)
        Select Case Pry0_2
            Case Is < 0
                Pry0_2 = 360 + Pry0_2
        End Select
        ' Measures the angle against Betay. For an angle of 30 and Betay = 90 the result is 360 -
        ' 60 = 300. For Betay = 10 it is 380, which the next step reduces to 20.
        Pry0_2 = (360 - (Betay - Pry0_2))      'Umrechnung auf Mittelsichtwinkel

        ' Up to two subtractions of 360 follow, so results up to 1080 end at or below 360. Nothing
        ' raises values below zero.
        Select Case Pry0_2
            Case Is > 360
                Pry0_2 = Pry0_2 - 360
        End Select
        Select Case Pry0_2
            Case Is > 360
                Pry0_2 = Pry0_2 - 360
        End Select
        Return (Pry0_2)
    End Function
    '______________________________________________________________________________________

    Friend Sub hAufAbschnitt_anKoord(ByVal smGes As Double, ByVal StrahlAX As Double, ByVal StrahlAY As Double, ByVal ha1 As Double, ByVal StrahlBX As Double, ByVal StrahlBY As Double, ByVal hb1 As Double, ByVal pX As Double, ByVal pY As Double, ByRef HP As Double)
        Dim sm3d_AP As Double
        Dim hAnf As Double

        ' A zero or negative segment length returns the start height directly, which also avoids
        ' dividing by zero below.
        If (smGes <= 0) Then HP = ha1 : Exit Sub
        Try
            If hb1 = ha1 Then HP = hb1 : Exit Sub
            ' The distance is always measured from the lower end, so the slope term is added to
            ' the lower height.
            If hb1 > ha1 Then
                hAnf = ha1
                sm3d_AP = Dist(StrahlAX, StrahlAY, pX, pY)
            Else                                'if hb1 < ha1 then
                hAnf = hb1
                sm3d_AP = Dist(StrahlBX, StrahlBY, pX, pY)
            End If
            ' Linear interpolation. For ha1 = 10, hb1 = 20, smGes = 100 and p 25 from A: 0.1 * 25
            ' + 10 = 12.5. With the heights swapped, p must lie 25 from B for the same 12.5. An
            ' exception leaves HP unchanged.
            HP = (System.Math.Abs(hb1 - ha1) / smGes) * sm3d_AP + hAnf
        Catch ex As Exception

        End Try
    End Sub

    '##################################################################################################################################
    'shellsort #Nach Beispiel von MS: Suchen#
    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Friend Sub ShellSortNumbers4D(ByRef vArray(,) As Double, ByRef SchnittZ As Integer)
        Dim TeileinN As Integer      '25.08.2020
        Dim i, j As Integer
        Dim D1, D2, D3, D4, D5 As Double

        ' The gap sequence grows from the first-dimension lower bound as 3g+1. With a lower bound
        ' of 0 this gives 1, 4, 13, 40 and so on.
        TeileinN = LBound(vArray)                             '25.08.2020
        ' Grows until the gap exceeds SchnittZ. For SchnittZ = 20 it stops at 40, and the sort
        ' passes then use 13, 4, 1 and finally 0.
        Do
            TeileinN = 3 * TeileinN + 1
        Loop Until TeileinN > (SchnittZ)
        ' Each pass is a gapped insertion sort on column 0 over rows from the lower bound to
        ' SchnittZ. The gap-0 pass compares each row with itself and changes nothing; it only lets
        ' the loop reach its exit condition.
        Do
            TeileinN = Int(TeileinN / 3)
            For i = TeileinN + LBound(vArray) To SchnittZ

                D1 = vArray(i, 0) : D2 = vArray(i, 1) : D3 = vArray(i, 2) : D4 = vArray(i, 3) : D5 = vArray(i, 4)
                j = i
                ' All five columns move together, so each row keeps its values. Rows with equal
                ' keys may change their relative order.
                While vArray(j - TeileinN, 0) > D1
                    vArray(j, 0) = vArray(j - TeileinN, 0) : vArray(j, 1) = vArray(j - TeileinN, 1) _
                      : vArray(j, 2) = vArray(j - TeileinN, 2) : vArray(j, 3) = vArray(j - TeileinN, 3) : vArray(j, 4) = vArray(j - TeileinN, 4)
                    j = j - TeileinN
                    ' Stops before j - TeileinN would fall below the lower bound of 0.
                    If j < TeileinN Then Exit While
                End While
                vArray(j, 0) = D1 : vArray(j, 1) = D2 : vArray(j, 2) = D3 : vArray(j, 3) = D4 : vArray(j, 4) = D5
            Next i
        Loop Until TeileinN = LBound(vArray)

    End Sub

    '# BestimmeHm
    '##################################################################################################################################
    Friend Sub BestimmeHm(ByVal sm2d_1 As Double, ByVal sm3d_1 As Double, PX1 As Double, PY1 As Double, ByVal Ph1Abs As Double _
        , ByVal PX2 As Double, PY2 As Double, ByVal PZ2Abs As Double, ByRef hmMittel1 As Double)
        'Geländekante nicht berücksichtigt.
        'Bestimmung der gemittelten Höhe hm über dem Boden

        Dim hm_gel, Ai, hmSchritt2, Ghm_1, Ghm_2, Ghm_S, PYS, PXS, Pri0 As Double
        Dim b1 As Boolean
        Dim hm_ges As Double
        Dim pX, pY, Pz, Hi As Double
        Dim vi1, ip1 As Integer

        ' For paths of 50 or less the step keeps whatever value hmSchritt already holds.
        If sm2d_1 > 50 Then hmSchritt = (sm2d_1 / AnzhmStp)                '24.08.2020 zuvor keine klammer

        hmSchritt2 = hmSchritt / 2
        ' Area under the straight ray between the two absolute heights, as a trapezoid over the
        ' horizontal length.
        Ai = (Ph1Abs + PZ2Abs) * 0.5 * sm2d_1
        If Setup.GelFlag = False Then                                              '24.08.2020 zuvor GlnDaten.GelFlag
            ' Without terrain the area divided by the 3D length is the mean height. For heights 4
            ' and 2 over 100: 300 / 100 = 3.
            hmMittel1 = Ai / sm3d_1
            If hmMittel1 < 0 Then hmMittel1 = 0

        Else                                                             'hier mit Geländedaten an Anfangs- und Endpunkt des Immissionsstrahles
            ' Ray height change per horizontal metre, used to get the ray height at each step.
            Pz = (PZ2Abs - Ph1Abs) / sm2d_1           'Höhendifferenz zwischen Punkt 1 und 2 je Meter (ansteigend oder fallend)
            Ghm_1 = 0

            ' Ground height at the start point opens the first trapezoid slice of the terrain
            ' profile.
            Call GelandeHohe(False, PX1, PY1, -1, Ghm_1)
            PXS = PX1
            PYS = PY1
            hm_ges = 0
            Pri0 = hmSchritt

            Do
                ' Samples the ground at distance Pri0 along the line. b1 from KoordInAbstand
                ' decides between a normal slice and the closing slice.
                vi1 = KoordInAbstand(Pri0, PX1, PY1, PX2, PY2, pX, pY, b1)
                Call GelandeHohe(False, pX, pY, -1, Ghm_2)
                If b1 = False Then
                    ' A normal slice has the full step width: (previous + current ground height) *
                    ' step / 2. The current sample then becomes the previous one.
                    Ghm_S = Ghm_1 + Ghm_2
                    Ghm_S = Ghm_S * hmSchritt2
                    Hi = Ph1Abs + (Pz * Pri0)
                    hm_gel = Hi - Ghm_2
                    Ghm_1 = Ghm_2 : PXS = pX : PYS = pY
                    Pri0 = Pri0 + hmSchritt
                Else
                    Hi = PZ2Abs
                    ' The closing slice's width is sm2d_1 - Pri0 + hmSchritt, the distance from
                    ' the last full step to the line's end.
                    Ghm_S = ((Ghm_1 + Ghm_2) * ((sm2d_1) - Pri0 + hmSchritt)) / 2
                    hm_gel = Hi - Ghm_2
                    ' If the ray ends below the ground, the closing slice is left out of the
                    ' ground area.
                    If hm_gel < 0 Then Ghm_S = 0
                End If
                hm_ges = hm_ges + Ghm_S

            Loop While b1 = False And Pri0 <= 10000   '11.07.2018 bis Pri0 <= 10000
            '24.08.2020 bis Pri0 <= 10000 Zahl vergrößert sollte nicht mehr vorkommen
            hmMittel1 = (Ai - hm_ges) / sm3d_1

            ' Ray area minus ground area, divided by the 3D length. For a flat ray at 5 over flat
            ' ground at 1 on 100: (500 - 100) / 100 = 4. The stepping also stops once Pri0 passes
            ' 10000. Negative results become 0.
            If hmMittel1 < 0 Then hmMittel1 = 0

        End If
    End Sub
    '##################################################################################################################################

    '# BestimmeHmStp
    '##################################################################################################################################
    Friend Sub BestimmeHmStpNMPB(ByVal sm2d_1 As Double, ByVal PX1 As Double, ByVal PY1 As Double _
        , ByVal PX2 As Double, PY2 As Double, ByRef PTs() As Double, ByRef PTh() As Double, ByRef Index As Integer)

        'Geländekante nicht berücksichtigt.

        Dim Ghm_2, pX, pY, hmSchritt2, xMesaHmStp As Double
        Dim vi1, ip1, iKoord As Integer
        Dim IP10 As Boolean

        ' Uses the same hmSchritt rule as BestimmeHm and writes the shared field.
        If sm2d_1 > 50 Then hmSchritt = (sm2d_1 / AnzhmStp)                '24.08.2020 zuvor keine klammer

        hmSchritt2 = hmSchritt / 2
        xMesaHmStp = hmSchritt

        ip1 = 0                                                   '29.01.2016

        ' The start point's ground height becomes entry 0 at distance 0.
        Call GelandeHohe(False, PX1, PY1, -1, Ghm_2)

        ' Fills PTs with distances and PTh with ground heights at each step, and returns with
        ' Index on the last filled position. Both arrays need at least AnzhmStp + 2 entries.
        Index = 0
        PTs(Index) = 0            'Entfernung
        PTh(Index) = Ghm_2        'Höhe
        Index += 1
        For vi1 = ip1 To AnzhmStp                        '29.01.2016
            ' Each further entry lies one step further along the line.
            iKoord = KoordInAbstand(xMesaHmStp, PX1, PY1, PX2, PY2, pX, pY, IP10)
            ' When KoordInAbstand sets IP10, the height is read at the end point itself, but the
            ' stored distance is the stepped value xMesaHmStp.
            If IP10 = True Then
                Call GelandeHohe(False, PX2, PY2, -1, Ghm_2)
                PTs(Index) = xMesaHmStp
                PTh(Index) = Ghm_2
                Index += 1
                Exit For

            Else
                Call GelandeHohe(False, pX, pY, -1, Ghm_2)
                PTs(Index) = xMesaHmStp
                PTh(Index) = Ghm_2
                Index += 1
                xMesaHmStp += hmSchritt
            End If
        Next vi1
        Index -= 1

    End Sub

    Friend Sub PrufRastInGebaude(ByVal i1R As Integer, ByVal j1R As Integer, ByVal RRast As Double, ByRef Ingeb As Integer)

    End Sub

    '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Friend Sub ZErgAusg(ByVal PrintT As String, ByVal ll As Integer)
        Dim i1 As Integer
        Dim PrintT2 As String

        ' Right-aligns the text in a field of ll characters. For "12.5" and ll = 8, four spaces
        ' are written before it.
        PrintT2 = Space(Math.Max(0, ll - Len(PrintT)))
        If Len(PrintT2 & PrintT) <= ll Then
            ' Print writes to file number 1 without a line break, so that file must already be
            ' open.
            Print(1, PrintT2 & PrintT)
        Else
            ' Text longer than the field is not written. Instead ll spaces and a line break go
            ' out, so following columns stay aligned.
            PrintLine(1, Space(ll))
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------------------------------------------------------------------------
    Public Sub KalkEnde()
        ' Releases the ground grid. Later GroundValLesen calls inside the grid bounds then return
        ' 0 through their exception handler.
        GArray = Nothing

        ' Any collected message marks the run as finished with errors.
        If MessageList.Messages.Count > 0 Then
            RaiseEvent FehlerMeldung(Nothing, FehlerMeldungEventArgs.States.Abgeschlossen_mit_Fehler)
        Else
            RaiseEvent FehlerMeldung(Nothing, FehlerMeldungEventArgs.States.Abgeschlossen)
        End If

        Dim dgv As System.Windows.Forms.DataGridView
        ' The forms below are created only to read their tables. Each form is closed again after
        ' its export.
        If (Setup.Application_Name = "Noise3D" Or Setup.Application_Name = "Sketchup") And IPNr >= 0 Then

            Dim ges As New Gesammt_Erg
            ges.PathTOResults = Setup.ResultNameOext & "_Results.xml"
            ges.Show()
            dgv = ges.GetSumTab
            ' The summary table goes to CSV\<project>\sum.csv under the project folder, with comma
            ' separators.
            If Not IsNothing(dgv) Then ExportDGVToCSV(Setup.ProjNurPfadName & "\CSV\" & Setup.ProjectName & "\sum.csv", dgv, True, ",")
            ges.Close() : ges = Nothing

            Dim exi As New EP_Ergebnisse : exi.TabPath = Setup.ResultNameOext & "_Res.xml" : exi.Show()
            Dim lst As List(Of String) = exi.GetIP_Names
            ' Sorting fixes the order in which the per-point files are written.
            lst.Sort()
            Dim ip As String
            For Each ip In lst
                dgv = exi.GetErgebnissTab(ip, "", "", False, False, 0)
                ' Point names can hold characters that are invalid in paths, so CleanFilename
                ' strips them before building recv_<name>.csv.
                If Not IsNothing(dgv) Then ExportDGVToCSV(Setup.ProjNurPfadName & "\CSV\" & Setup.ProjectName & "\recv_" & CleanFilename(ip) & ".csv", dgv, True, ",")
            Next

            exi.Close()

        End If


    End Sub
    '-------------------------------------------------------------------------------------------------------------------------
    Public Shared Function CleanFilename(ByVal sFilename As String, Optional ByVal sChar As String = "") As String
        ' Removes or replaces backslash, slash, colon, question mark, asterisk, caret, quote,
        ' angle brackets and pipe. "A:B/1" becomes "AB1" with the default empty replacement.
        Return System.Text.RegularExpressions.Regex.Replace(sFilename, "[\\/:?*^""<>|]", sChar)
    End Function

    Friend Sub GenGebKartPunkte( _
    ByRef XAPED() As Double, ByRef YAPED() As Double, _
    ByVal hGebaude As Double, ByVal StpZahl As Integer, _
    ByVal DeltaIP As Double, ByVal MindLFassade As Double, _
    ByVal AbstVonFass As Double, ByVal BalkenB As Double, ByVal StockJa As Boolean, ByVal EinIO As Boolean, ByVal HEGStock As Double, ByVal HStock As Double, _
    ByRef Geb As GebäudeBNM, _
    ByRef StockGesZahl As Integer, ByRef FassadenGesZahl As Integer, ByRef PunktGesZahl As Integer)


        ' Geb.Fassaden der Gebäudestruktur

        Dim FDX As Double                               'Fassadenrichtung in Grad
        Dim Laenge1 As Double
        Dim PunkteProFass As Integer, PktZie As Integer
        Dim b1 As Boolean
        Dim FassadenZAhl As Integer
        Dim Lfass As Double
        Dim XA As Double, YA As Double, XE As Double, YE As Double
        Dim XAS As Double, YAS As Double, PXS As Double, PYS As Double
        Dim Hstck As Integer
        Dim stk1 As Double, Richtung As Double
        Dim ili1 As Integer, BeMitInO As Integer
        Dim L1Pz0, L1xAnfE, XSE, XR4, XTag As Double
        Dim L1Py0, L1yAnfE, YSe, YR4, YTag As Double
        Dim PysAnf As Integer, PysEnd As Integer
        Dim PLPoly As Double
        Dim Is1 As Integer, Stockg1 As Integer, Stki As Integer, iStocl As Integer, vxa As Integer
        Dim PL1, PL0, PL1t, PL2 As Double
        Dim GFlA As Boolean
        Dim Ok As Integer, FR2 As Integer
        Dim LSeg As Double
        Dim XPoly As Double, YPoly As Double

        'Fassadenlinie im Abstand BalkenB
        Dim XAP, YAP, XEP, YEP, XAPS, YAPS, XEPS, YEPS As Double
        'Fassadenlinie im Abstand AbstVonFass
        Dim XAPE, YAPE, XEPE, YEPE, XAPES, YAPES, XEPES, YEPES As Double
        'gewählte Seite
        Dim XAA, YAA, XEA, YEA As Double
        Dim XAB, YAB, XEB, YEB As Double

        Hstck = 0
        If DeltaIP <= 0 Then DeltaIP = 1
        ' A zero or negative storey height falls back to 2.8.
        If HStock <= 0 Then HStock = 2.8

        ' Heights above 300 make the storey height equal to the building height, so at most one
        ' storey is recorded.
        If hGebaude > 300 Then HStock = hGebaude                          'falls Höhe bei BlgBoxen in mm
        FassadenZAhl = 0


        ' A zero or negative minimum facade length falls back to 5.
        If MindLFassade <= 0 Then MindLFassade = 5 : GFlA = False
        If GFlA = True Then MindLFassade = 5     '12.12.2019
        '-----------------------------------------------------------------------------------------------------------------------------
        'Stockwerke
        Stockg1 = 0
        stk1 = HEGStock
        iStocl = 0
        ' Records storey heights from HEGStock upward in steps of HStock while they stay at or
        ' below the building height. For 2, 2.8 and 9 this gives 2, 4.8 and 7.6.
        Do
            If StockJa = False Then Exit Do
            If stk1 > hGebaude Then Exit Do
            Geb.StockwerkHöhen.Add(stk1)
            stk1 = stk1 + HStock
            iStocl += 1
            Stockg1 = Stockg1 + 1
        Loop
        ' From here Stockg1 counts point-storey combinations over all facades, starting at 1.
        Stockg1 = 1
        PL1 = 0
        ' Edge Ok runs from vertex Ok-1 to vertex Ok, so the outline needs StpZahl vertices.
        For Ok = 1 To StpZahl - 1     'Fassade

            XA = XAPED(Ok - 1) : YA = YAPED(Ok - 1)
            XE = XAPED(Ok) : YE = YAPED(Ok)
            Lfass = Dist(XA, YA, XE, YE)
            ' Builds offset lines on both sides of the edge, at distance BalkenB and at distance
            ' AbstVonFass.
            ThickLine(XA, YA, XE, YE, BalkenB, XAP, YAP, XEP, YEP, XAPS, YAPS, XEPS, YEPS)
            ThickLine(XA, YA, XE, YE, AbstVonFass, XAPE, YAPE, XEPE, YEPE, XAPES, YAPES, XEPES, YEPES)
            P11.X = XAPE : P11.Y = YAPE : P22.X = XEPE : P22.Y = YEPE
            P33.X = MidLine(P11, P22).X : P33.Y = MidLine(P11, P22).Y
            ' The Is1 result for the midpoint of the first AbstVonFass offset picks the side. The
            ' other side is taken with its start and end swapped.
            INSIDE(XAPED, YAPED, StpZahl - 1, P33.X, P33.Y, Is1)
            If Is1 = 1 Then PktZie = 1 Else PktZie = 0
            If PktZie = 1 Then
                XAA = XAPE : YAA = YAPE : XEA = XEPE : YEA = YEPE
                XAB = XAP : YAB = YAP : XEB = XEP : YEB = YEP
                ' The direction uses the edge vector reversed to match the chosen side. It is then
                ' turned into degrees, mirrored by 360 - FDX and wrapped into 0 to 360.
                Richtung = ATan22((YA - YE), (XA - XE))
            Else
                XAA = XEPES : YAA = YEPES : XEA = XAPES : YEA = YAPES
                XAB = XEPS : YAB = YEPS : XEB = XAPS : YEB = YAPS
                Richtung = ATan22((YE - YA), (XE - XA))
            End If

            FDX = Degrees(Richtung)
            FDX = 360 - FDX
            If FDX < 0 Then FDX = 360 + FDX
            If FDX > 360 Then FDX = FDX - 360

            Dim Fass As New GebäudeBNM.Fassade
            Fass.FassadeRichtung = FDX
            '-----------------------------------------------------------------------------
            If Lfass >= MindLFassade Then
                ' Number of points for a long edge. The small epsilon keeps exact multiples from
                ' gaining a point. For 12 and 5 the count is 3 with spacing 4; for 10 it is 2 with
                ' spacing 5.
                PunkteProFass = Int((Lfass - 0.00000001) / MindLFassade) + 1
                Laenge1 = Lfass / PunkteProFass
            Else
                ' Edges longer than half the minimum, but shorter than the minimum, get one point
                ' covering the whole edge.
                If Lfass > MindLFassade / 2 Then
                    Laenge1 = Lfass : PunkteProFass = 1
                End If
            End If
            '-----------------------------------------------------------------------------

            If Lfass < MindLFassade / 2 Then
                'kurze Fassadenstücke sammeln
                PXS = XE : PYS = YE
                ' Short edges are merged into a run: PysAnf holds the first edge, PysEnd the
                ' latest, and PL1 the run's total length.
                PysEnd = Ok
                If PL1 = 0 Then
                    XAS = XA : YAS = YA : PysAnf = Ok
                Else
                    PXS = XE : PYS = YE : PysEnd = Ok
                End If

                PL1 = PL1 + Lfass
                PunkteProFass = 0
            Else
                If PL1 > 0 Then
                    ' A long edge closes the run. The run's total length is split into points by
                    ' the same rule as a single edge.
                    PunkteProFass = Int((PL1 - 0.00000001) / MindLFassade) + 1
                    Laenge1 = PL1 / PunkteProFass

                    ' Stepping Ok back makes the loop visit this long edge again. On that visit
                    ' PL1 is 0, so the edge gets its own points then.
                    Ok = Ok - 1
                    If Ok < 1 Then Ok = 1
                    ' The run's points sit at half a spacing, then one and a half, and so on,
                    ' along the run's vertices.
                    PLPoly = Laenge1 / 2
                    For FR2 = 1 To PunkteProFass
                        ' Finds the run vertex ili1 whose segment holds the point. Offsets and
                        ' direction are then rebuilt for that segment alone.
                        KoordInAbstPolyline(PLPoly, XAPED, YAPED, PysAnf - 1, PysEnd - 1, ili1, XPoly, YPoly)
                        XAS = XAPED(ili1) : YAS = YAPED(ili1)
                        PXS = XAPED(ili1 + 1) : PYS = YAPED(ili1 + 1)
                        LSeg = Dist(XAS, YAS, PXS, PYS)
                        PL0 = 0
                        PL1t = LSeg
                        ThickLine(XAS, YAS, PXS, PYS, BalkenB, XAP, YAP, XEP, YEP, XAPS, YAPS, XEPS, YEPS)
                        ThickLine(XAS, YAS, PXS, PYS, AbstVonFass, XAPE, YAPE, XEPE, YEPE, XAPES, YAPES, XEPES, YEPES)
                        P11.X = XAPE : P11.Y = YAPE : P22.X = XEPE : P22.Y = YEPE
                        P33.X = MidLine(P11, P22).X : P33.Y = MidLine(P11, P22).Y
                        INSIDE(XAPED, YAPED, StpZahl - 1, P33.X, P33.Y, Is1)
                        ' The side choice reuses PktZie from the long edge that closed the run.
                        If PktZie = 1 Then
                            XAA = XAPE : YAA = YAPE : XEA = XEPE : YEA = YEPE
                            XAB = XAP : YAB = YAP : XEB = XEP : YEB = YEP
                            Richtung = ATan22((YAS - PYS), (XAS - PXS))
                        Else
                            XAA = XEPES : YAA = YEPES : XEA = XAPES : YEA = YAPES
                            XAB = XEPS : YAB = YEPS : XEB = XAPS : YEB = YAPS
                            Richtung = ATan22((PYS - YAS), (PXS - XAS))
                        End If

                        FDX = Degrees(Richtung)
                        FDX = 360 - FDX
                        If FDX < 0 Then FDX = 360 + FDX
                        If FDX > 360 Then FDX = FDX - 360

                        ' The point lies half a segment along the chosen offset line. The section
                        ' corners span the whole segment, from PL0 = 0 to PL1t = LSeg.
                        Stki = KoordInAbstand(LSeg / 2, XAA, YAA, XEA, YEA, XTag, YTag, b1)
                        Stki = KoordInAbstand(PL0, XAB, YAB, XEB, YEB, L1Pz0, L1Py0, b1)
                        Stki = KoordInAbstand(PL1t, XAB, YAB, XEB, YEB, L1xAnfE, L1yAnfE, b1)
                        Stki = KoordInAbstand(PL1t, XAS, YAS, PXS, PYS, XSE, YSe, b1)
                        Stki = KoordInAbstand(PL0, XAS, YAS, PXS, PYS, XR4, YR4, b1)

                        '-----------------------------------------------------------------------------
                        Dim FPkt As New GebäudeBNM.FassadenPoints
                        FPkt.x = XTag
                        FPkt.y = YTag
                        FPkt.r1x = L1Pz0
                        FPkt.r1y = L1Py0
                        FPkt.r2x = L1xAnfE
                        FPkt.r2y = L1yAnfE
                        FPkt.r3x = XSE
                        FPkt.r3y = YSe
                        FPkt.r4x = XR4
                        FPkt.r4y = YR4
                        Fass.Col.Add(FPkt)

                        ' Counts the storeys for this point, as in the storey loop above. Each
                        ' iteration adds one point-storey to Stockg1.
                        stk1 = HEGStock
                        iStocl = 0
                        FassadenZAhl = FassadenZAhl + 1
                        Do
                            iStocl = iStocl + 1
                            Stockg1 = Stockg1 + 1
                            stk1 = stk1 + HStock
                            If StockJa = False Then Exit Do
                            If stk1 > hGebaude Then Exit Do
                        Loop
                        '-----------------------------------------------------------------------------
                        PLPoly = PLPoly + Laenge1
                        BeMitInO = BeMitInO + 1
                    Next FR2
                    PL1 = 0
                    PunkteProFass = 0

                End If

                ' The first point's section runs from 0 to one spacing, with the point at its
                ' middle.
                PL2 = Laenge1 / 2
                PL0 = 0
                PL1t = PL2 + (Laenge1 / 2)
                BeMitInO = 0
                '---------------------------------------------------------------------
                If EinIO = False Then
                    Hstck = Hstck + 1

                    For FR2 = 1 To PunkteProFass
                        ' The point lies on the AbstVonFass line. Corners r1 and r2 lie on the
                        ' BalkenB line and r3 and r4 on the facade, all between PL0 and PL1t. For
                        ' spacing 4 the points sit at 2, 6 and 10.
                        Stki = KoordInAbstand(PL2, XAA, YAA, XEA, YEA, XTag, YTag, b1)
                        Stki = KoordInAbstand(PL0, XAB, YAB, XEB, YEB, L1Pz0, L1Py0, b1)
                        Stki = KoordInAbstand(PL1t, XAB, YAB, XEB, YEB, L1xAnfE, L1yAnfE, b1)
                        Stki = KoordInAbstand(PL1t, XA, YA, XE, YE, XSE, YSe, b1)
                        Stki = KoordInAbstand(PL0, XA, YA, XE, YE, XR4, YR4, b1)

                        Dim FPkt As New GebäudeBNM.FassadenPoints
                        FPkt.x = XTag
                        FPkt.y = YTag
                        FPkt.r1x = L1Pz0
                        FPkt.r1y = L1Py0
                        FPkt.r2x = L1xAnfE
                        FPkt.r2y = L1yAnfE
                        FPkt.r3x = XSE
                        FPkt.r3y = YSe
                        FPkt.r4x = XR4
                        FPkt.r4y = YR4
                        Fass.Col.Add(FPkt)

                        stk1 = HEGStock
                        iStocl = 0
                        FassadenZAhl = FassadenZAhl + 1
                        ' Counts storeys starting above HEGStock. For 2, 2.8 and 9 the loop runs
                        ' three times, matching the three recorded heights.
                        Do
                            iStocl = iStocl + 1
                            Stockg1 = Stockg1 + 1
                            stk1 = stk1 + HStock
                            If StockJa = False Then Exit Do
                            If stk1 > hGebaude Then Exit Do
                        Loop

                        '-----------------------------------------------------------------------------
                        BeMitInO = BeMitInO + 1
                        ' Moves the point and both section limits on by one spacing, so
                        ' neighbouring sections meet.
                        PL2 = PL2 + Laenge1
                        PL0 = PL2 - Laenge1 / 2
                        PL1t = PL2 + Laenge1 / 2
                    Next FR2
                End If
                '-----------------------------------------------------------------------------------------------------------------------------
                If BeMitInO = 0 And EinIO = True Then
                    ' After a collected run PunkteProFass is 0: the facade gets its midpoint when
                    ' the loop visits it again.
                    If Lfass > MindLFassade And PunkteProFass > 0 Then
                        Hstck = Hstck + 1
                        ' In this mode a facade gets a single point at the middle of the offset
                        ' line. Its section is the whole edge and its storeys are not counted.
                        P11.X = XAA : P11.Y = YAA : P22.X = XEA : P22.Y = YEA
                        P33.X = MidLine(P11, P22).X : P33.Y = MidLine(P11, P22).Y
                        XTag = P33.X : YTag = P33.Y
                        L1Pz0 = XAB : L1Py0 = YAB
                        L1xAnfE = XEB : L1yAnfE = YEB
                        XSE = XE : YSe = YE
                        XR4 = XA : YR4 = YA

                        stk1 = HEGStock : vxa = 0

                        iStocl = 0
                        FassadenZAhl = FassadenZAhl + 1

                        Dim FPkt As New GebäudeBNM.FassadenPoints
                        FPkt.x = XTag
                        FPkt.y = YTag
                        FPkt.r1x = L1Pz0
                        FPkt.r1y = L1Py0
                        FPkt.r2x = L1xAnfE
                        FPkt.r2y = L1yAnfE
                        FPkt.r3x = XSE
                        FPkt.r3y = YSe
                        FPkt.r4x = XR4
                        FPkt.r4y = YR4
                        Fass.Col.Add(FPkt)

                    End If
                    BeMitInO = 1
                End If

                ' The run's points land in the Fass of the current edge, with that edge's
                ' FassadeRichtung. Facades without points are not added.
                If Fass.Col.Count > 0 Then Geb.Fassaden.Add(Fass)
            End If

        Next Ok          'Fassade

        ' Taken from the most recent storey loop, minus one.
        StockGesZahl = iStocl - 1
        ' Counts every point added, not facades.
        FassadenGesZahl = FassadenZAhl
        ' Total point-storey combinations. For example, 2 points with 3 storeys each give 6.
        PunktGesZahl = Stockg1 - 1

    End Sub

    '_____________________________________________________________________________________________________
    Public Property SetErgTabPath() As String
        Get
            Return ErgTabPfad
        End Get
        Set(value As String)
            ErgTabPfad = value
        End Set
    End Property
    ''' <summary>
    ''' The form stays open after a successful Show. False means creating or showing it threw.
    ''' </summary>
    Public Function Show_Ep_Erg(ByVal Path As String) As Boolean
        Try
            Dim exi As New EP_Ergebnisse
            exi.TabPath = Path
            exi.Show()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same as Show_Ep_Erg, except the display language can be switched to German first.
    ''' </summary>
    Public Function Show_Sum_Erg(ByVal Path As String, ByVal _deutsch As Boolean) As Boolean
        Try
            Dim ges As New Gesammt_Erg
            ges.PathTOResults = Path
            If _deutsch Then ges.Anzeigesprache = Rechenkern.Gesammt_Erg.Sprachen.German
            ges.Show()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Friend Function GroundValLesen(ByVal x As Double, ByVal y As Double) As Double

        '_____________________________________________________________________________________________________
        '16.10.2019 Rasterlärmkarte
        Dim ies As Integer
        Dim jes As Integer

        ' liegt im Gelände
        If x < Ground_xmin Then Return -1
        ' Coordinates outside the grid extent return -1.
        If x > Ground_xmax Then Return -1
        If y < Ground_ymin Then Return -1
        If y > Ground_ymax Then Return -1

        ' Cell index by truncation. With xmin = 0 and width 10, x = 25 gives column 2.
        ies = Convert.ToInt32(Fix(((x - Ground_xmin) / Ground_gridw)))
        jes = Convert.ToInt32(Fix(((y - Ground_ymin) / Ground_gridw)))

        ' The upper checks allow an index equal to Ground_col or Ground_row. An access that then
        ' fails inside the array is caught below.
        If ies < 0 Or ies > Ground_col Then Return -1
        If jes < 0 Or jes > Ground_row Then Return -1

        Try
            GroundValLesen = GArray(ies, jes)
            ' Grid values are stored times 100, so a cell of 250 returns 2.5. A failed read
            ' returns 0, which looks the same as a cell holding 0.
            GroundValLesen = GroundValLesen / 100
        Catch ex As Exception
            GroundValLesen = 0
        End Try
        Return GroundValLesen

    End Function


End Class

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths

#Enable Warning BC42105 ' Function doesn't return a value on all code paths

#Enable Warning BC42105 ' Function doesn't return a value on all code paths
