' Estimates how many residents are exposed to each noise band and averages the ground factor along
' source–receiver lines. CalcBelastetenzahlen_VBEB gets day-evening-night and night levels at
' facade points, either by calling IPCalc or by reading two temporary grid files. It sorts each
' point into a band, shares each building's EZ value out over its counted points, and writes an
' xyz point list and an HTML summary table. SumIPegelIndu turns octave energy sums into levels and
' either writes them for an immission point or adds them to running energy totals. GroundWert,
' BestimmeG_NMPB, BestimmeG and GCalc read G values from ground polygons or a ground grid, and
' fall back to Setup.DefaultG.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Object
Imports System.Math

Partial Public Class RKern


    Public Sub CalcBelastetenzahlen_VBEB(ByVal CalcIP As Boolean)
        ' The culture name is kept so the outer Finally can restore it, even after an exception or
        ' the early Exit Sub.
        Dim cultstr As String = My.Application.Culture.Name
        Try
            Dim IPCalc As RKern.IPCalcResults
            Dim ih As Integer
            Dim GebrObject As GebäudeBNM
            Dim GebrFassade As GebäudeBNM.Fassade
            Dim GCount As Integer
            Dim FCount As Integer
            Dim PCount As Integer
            Dim u As Integer
            Dim w As Double
            Dim DiffK As Double
            Dim SchrittweiteP As Double
            Dim GrenzeP As Double
            Dim RmaxP As Double
            Dim DiffK1 As Double
            Dim Prg As Double
            Dim kmp As Integer
            Dim j1 As Integer
            Dim hp As Integer
            Dim ObjectCounter As Integer
            Dim BuildingsFound As Integer
            Dim BuildingCount As Integer
            Dim ievent As Integer
            Dim StopWatch As HighSpeedTimeGauge
            Dim OutputFile As String
            Dim Based As String
            Dim denfile As String
            Dim nfile As String
            Dim LdenStr As Double
            Dim Val30, Val35, Val40, Val45, Val50, Val55, Val60, Val65, Val70, Val75, Val80 As Double
            Dim anz30 As Integer
            Dim anz35 As Integer
            Dim anz40 As Integer
            Dim anz45 As Integer
            Dim anz50 As Integer
            Dim anz55 As Integer
            Dim anz60 As Integer
            Dim anz65 As Integer
            Dim anz70 As Integer
            Dim anz75 As Integer
            Dim anz80 As Integer
            Dim DenLeq As Double
            Dim NLeq As Double
            Dim Meldung As RKern_Messages.Exception_Info

            Try
                ' The xyz file is deleted first because every point below is appended to it, so
                ' each run starts with an empty file.
                OutputFile = Setup.ProjNurPfadName & "\VBEB_output.xyz"
                If My.Computer.FileSystem.FileExists(OutputFile) Then
                    My.Computer.FileSystem.DeleteFile(OutputFile)
                End If
                Dim maxnr As Integer = -1
                Dim ValText As String = ""
                Dim GebLKList As New System.Collections.Generic.List(Of GebLKHelp)
                SchrittweiteP = SetupBNM.RundenAb
                DiffK = SetupBNM.Addition
                StopWatch = New HighSpeedTimeGauge
                Dim DenData As New EsriGrid
                Dim Ndata As New EsriGrid
                ' When CalcIP is False, the levels come from the VBEB_DEN.grd and VBEB_N.grd grids
                ' in the user's application-data temp folder instead of from IPCalc. These grids
                ' must already exist there.
                If CalcIP = False Then
                    Based = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
                    denfile = Based & "\temp\VBEB_DEN.grd"
                    nfile = Based & "\temp\VBEB_N.grd"
                    If denfile <> "" And nfile <> "" Then
                        DenData.Path = denfile
                        DenData.Open()
                        Ndata.Path = nfile
                        Ndata.Open()
                    Else
                        Exit Sub
                    End If
                End If
                ievent = 0
                ' Switches to the invariant culture so that the numbers written to the
                ' comma-separated xyz file use a point as the decimal sign.
                My.Application.ChangeCulture("")
                ObjectCounter = 0
                StopWatch.Start()
                'Hauptprogramm Berechnung Leq Verkehrslaerm
                BuildingsFound = 0
                ' BuildingsFound counts only buildings with EZ > 0, because only those are
                ' processed. The progress formula below divides by this count.
                For hp = 0 To BuildingAnzahl - 1
                    If BuildingObject(hp).EZ > 0 Then
                        BuildingsFound += 1
                    End If
                Next
                For hp = 0 To BuildingAnzahl - 1

                    If BuildingObject(hp).EZ > 0 Then
                        ObjectCounter += 1
                        BuildingCount = 0
                        anz30 = 0 : anz35 = 0 : anz40 = 0 : anz45 = 0 : anz50 = 0 : anz55 = 0
                        anz60 = 0 : anz65 = 0 : anz70 = 0 : anz75 = 0 : anz80 = 0
                        ' Copies the footprint vertices of the building into temporary arrays,
                        ' which GenGebKartPunkte uses to place points along the facades.
                        Dim tempAList(BuildingObject(hp).StpZahl - 1) As Double
                        Dim tempGlist(BuildingObject(hp).StpZahl - 1) As Double
                        GrenzeP = BuildingObject(hp).zAbs(0)
                        RmaxP = BuildingObject(hp).zRel(0)
                        ' DiffK1 is zAbs(0) minus zRel(0). The receiver height used below is this
                        ' value plus 4.
                        DiffK1 = BuildingObject(hp).zAbs(0) - BuildingObject(hp).zRel(0)
                        For j1 = 0 To BuildingObject(hp).StpZahl - 1
                            tempAList(j1) = BuildingObject(hp).x1(j1)
                            tempGlist(j1) = BuildingObject(hp).y1(j1)
                        Next j1
                        GebrObject = New GebäudeBNM
                        GenGebKartPunkte(tempAList, tempGlist, RmaxP, _
                                            BuildingObject(hp).StpZahl, 0, 0, _
                                            0.1, 1, False, False, 4, _
                                            4, GebrObject, GCount, u, w)
                        FCount = GebrObject.Fassaden.Count
                        PCount = 0
                        ih = 1
                        ' maxnr keeps the largest GCount seen over all buildings.
                        maxnr = Max(maxnr, GCount)


                        For Each GebrFassade In GebrObject.Fassaden
                            PCount += 1
                            ' Overall progress is the share of the current building done plus the
                            ' buildings already finished. For example, with BuildingsFound = 4,
                            ' ObjectCounter = 2, FCount = 5 and PCount = 3: (3/5)*(100/4) = 15,
                            ' plus (1/4)*100 = 25, which gives 40 %.
                            Prg = (PCount / FCount) * (100 / (BuildingsFound))
                            If ObjectCounter > 1 Then Prg += ((ObjectCounter - 1) / BuildingsFound) * 100
                            If Prg > 100 Then Prg = 100
                            SendEventProgress(CInt(Prg))
                            SendEventMessage("Elapsed Time (s): " & StopWatch.ElapsedTimeInSeconds.ToString)
                            If Prg > 0 Then
                                ' The estimate scales elapsed time up to 100 %. For example, 20 s
                                ' elapsed at 40 % gives 20/40*100 = 50 s.
                                SendEventMessage("Estimated Time (s): " & Math.Round(StopWatch.ElapsedTimeInSeconds / Prg * 100).ToString)
                            End If
                            If ExitCalculation = True Then Exit For
                            For kmp = 0 To GebrFassade.Col.Count - 1
                                ' Facade points that fall inside any building at the receiver
                                ' height are skipped. They are neither written nor counted, so
                                ' they do not dilute the per-point share of residents.
                                If InsideIrgendEinGebaude(GebrFassade.Col.Item(kmp).x, GebrFassade.Col.Item(kmp).y, DiffK1 + 4) = False Then
                                    If CalcIP = True Then
                                        IPCalc = Me.IPCalc(GebrFassade.Col.Item(kmp).x, GebrFassade.Col.Item(kmp).y, DiffK1 + 4, True, False)
                                    Else
                                        ' In grid mode only the two level fields of IPCalc are
                                        ' filled. Val converts the returned grid value to a
                                        ' number.
                                        IPCalc.LeqDENGes = Val(DenData.GridValueXY(GebrFassade.Col.Item(kmp).x, GebrFassade.Col.Item(kmp).y))
                                        IPCalc.LeqNGes = Val(Ndata.GridValueXY(GebrFassade.Col.Item(kmp).x, GebrFassade.Col.Item(kmp).y))
                                    End If
                                    ' Appends one line of x, y, night level and DEN level, each
                                    ' level rounded to one decimal, to the xyz file.
                                    My.Computer.FileSystem.WriteAllText(OutputFile, GebrFassade.Col.Item(kmp).x.ToString & "," & GebrFassade.Col.Item(kmp).y.ToString & "," & Math.Round(IPCalc.LeqNGes, 1) & "," & Math.Round(IPCalc.LeqDENGes, 1) & vbCrLf, True)
                                    BuildingCount += 1
                                    ' Night levels are rounded to one decimal before banding, so
                                    ' 49.96 becomes 50.0 and lands in the 50–54 band. The bands
                                    ' are 45–49, 50–54, 55–59, 60–64, 65–69 and 70 and above,
                                    ' counted in anz30 to anz55. Values below 45 are not counted.
                                    LdenStr = Math.Round(IPCalc.LeqNGes, 1)
                                    If LdenStr >= 45 And LdenStr <= 49.99 Then
                                        anz30 += 1
                                    ElseIf LdenStr >= 50 And LdenStr <= 54.99 Then
                                        anz35 += 1
                                    ElseIf LdenStr >= 55 And LdenStr <= 59.99 Then
                                        anz40 += 1
                                    ElseIf LdenStr >= 60 And LdenStr <= 64.99 Then
                                        anz45 += 1
                                    ElseIf LdenStr >= 65 And LdenStr <= 69.99 Then
                                        anz50 += 1
                                    ElseIf LdenStr >= 70 Then
                                        anz55 += 1
                                    End If
                                    ' The DEN level goes into bands 55–59, 60–64, 65–69, 70–74 and
                                    ' 75 and above, counted in anz60 to anz80. Values below 55 are
                                    ' ignored, but the point still counts in BuildingCount.
                                    LdenStr = Math.Round(IPCalc.LeqDENGes, 1)
                                    If LdenStr >= 55 And LdenStr <= 59.99 Then
                                        anz60 += 1
                                    ElseIf LdenStr >= 60 And LdenStr <= 64.99 Then
                                        anz65 += 1
                                    ElseIf LdenStr >= 65 And LdenStr <= 69.99 Then
                                        anz70 += 1
                                    ElseIf LdenStr >= 70 And LdenStr <= 74.99 Then
                                        anz75 += 1
                                    ElseIf LdenStr >= 75 Then
                                        anz80 += 1
                                    End If
                                End If
                                If ExitCalculation Then Exit For

                            Next

                        Next

                        Dim ff As Double = 0
                        ' ff is the EZ value of the building per counted facade point. For
                        ' example, EZ = 12 over BuildingCount = 8 gives ff = 1.5, so 3 points in
                        ' the DEN 55–59 band add 4.5 to Val60. With no counted points, ff stays 0
                        ' and the building adds nothing.
                        If BuildingCount > 0 Then ff = BuildingObject(hp).EZ / BuildingCount
                        Val30 += anz30 * ff
                        Val35 += anz35 * ff
                        Val40 += anz40 * ff
                        Val45 += anz45 * ff
                        Val50 += anz50 * ff
                        Val55 += anz55 * ff
                        Val60 += anz60 * ff
                        Val65 += anz65 * ff
                        Val70 += anz70 * ff
                        Val75 += anz75 * ff
                        Val80 += anz80 * ff


                    End If
                Next
                Try

                    ' The HTML table puts DEN bands on the left (Val60 to Val80) and night bands
                    ' on the right (Val30 to Val55). The first two rows and the last row leave one
                    ' side empty because the two band sets are offset.
                    Using writer = New StreamWriter(Setup.ProjNurPfadName & "\VBEB.html")
                    writer.WriteLine("<html>")

                    writer.WriteLine("<table border=""1"">")

                    writer.WriteLine("<caption align=""left"">Belastetenzahlen nach VBEB</caption><hr>")

                    writer.Write("<tr>")
                    writer.Write("<th>Pegelbereich</th>")
                    writer.Write("<th>Belastete (Einwohner)</th>")
                    writer.Write("<th>Pegelbereich</th>")
                    writer.Write("<th>Belastete (Einwohner)</th>")
                    writer.Write("</tr>")
                    writer.Write("<tr>")
                    writer.Write("<th>(dB)</th>")
                    writer.Write("<th>L<sub>DEN</sub></th>")
                    writer.Write("<th>(dB)</th>")
                    writer.Write("<th>L<sub>Night</sub></th>")
                    writer.Write("</tr>")
                    Dim anz7580 As String = ""
                    writer.WriteLine("<tr><th>&nbsp;</th><th>&nbsp;</th><th>(45 - 49)</th><th>" & Math.Round(Val30, 2) & "</th></tr>")
                    writer.WriteLine("<tr><th>&nbsp;</th><th>&nbsp;</th><th>50 - 54</th><th>" & Math.Round(Val35, 2) & "</th></tr>")
                    writer.WriteLine("<tr><th>55 - 59</th><th>" & Math.Round(Val60, 2) & "</th><th>55 - 59</th><th>" & Math.Round(Val40, 2) & "</th></tr>")
                    writer.WriteLine("<tr><th>60 - 64</th><th>" & Math.Round(Val65, 2) & "</th><th>60 - 64</th><th>" & Math.Round(Val45, 2) & "</th></tr>")
                    writer.WriteLine("<tr><th>65 - 69</th><th>" & Math.Round(Val70, 2) & "</th><th>65 - 69</th><th>" & Math.Round(Val50, 2) & "</th></tr>")
                    writer.WriteLine("<tr><th>70 - 74</th><th>" & Math.Round(Val75, 2) & "</th><th>&gt;70</th><th>" & Math.Round(Val55, 2) & "</th></tr>")
                    writer.WriteLine("<tr><th>&gt;75</th><th>" & Math.Round(Val80, 2) & "</th><th>&nbsp;</th><th>&nbsp;</th></tr>")
                    ' The totals add the band sums of each side. Points below the lowest band of a
                    ' side are not part of either total.
                    DenLeq = Val60 + Val65 + Val70 + Val75 + Val80
                    NLeq = Val30 + Val35 + Val40 + Val45 + Val50 + Val55
                    writer.WriteLine("<tr><th>Insgesamt:</th><th>" & Math.Round(DenLeq, 2) & "</th><th>Insgesamt:</th><th>" & Math.Round(NLeq, 2) & "</th></tr>")

                    writer.WriteLine("</table>")
                    writer.WriteLine("</html>")

                    writer.Close()
                    End Using

                Catch ex1 As Exception
                    ' A failure while writing the HTML is recorded in MessageList, and processing
                    ' still continues to the final progress and timing steps.
                    Meldung = New RKern_Messages.Exception_Info(ex1)
                    MessageList.AddMessage(Meldung)
                End Try

                SendEventProgress(100)

                StopWatch.Stop()
                ' The measured duration is stored in BerechnungsZeit and also reported, rounded to
                ' whole seconds, through the Message event.
                BerechnungsZeit = StopWatch.DurationInMilliSeconds
                RaiseEvent Message(Nothing, "Calculation time: " & Math.Round(StopWatch.DurationInSeconds) & " s")

            Catch ex As Exception
                ' Any other exception is recorded as a message and not rethrown to the caller.
                Meldung = New RKern_Messages.Exception_Info(ex)
                MessageList.AddMessage(Meldung)
            End Try
        Finally
            ' Runs on every exit path, so the invariant culture set above never stays active.
            My.Application.ChangeCulture(cultstr)
        End Try
    End Sub


    ''' <summary>
    ''' Octave energy sums of the two index-1-to-8 arrays for each period become levels, corrected
    ''' by the period's Norm value and reduced by 10*log10(LAbschnittGes).
    ''' </summary>
    Friend Sub SumIPegelIndu(ByVal Status As Integer, ByVal RI As Integer, ByVal QuellArt As QArt_Enum, _
                            ByVal NormD As Double, ByVal NormE As Double, ByVal NormN As Double)

        Dim LResult As Double
        ' LResult stays 0 when LAbschnittGes is 0 or negative, so no length correction is applied
        ' then.
        If Me.LAbschnittGes > 0 Then
            LResult = 10 * Log10(Me.LAbschnittGes)
        End If
        Const AnzahlOktav As Integer = 8
        Dim IndLogSumD, IndLogSumE, IndLogSumN As Double
        IndLogSumD = 0
        IndLogSumE = 0
        IndLogSumN = 0
        For i As Integer = 1 To AnzahlOktav
            IndLogSumD = IndLogSumD + Me.LogaRInd_1Q_Okt_AlleAb_D(i) + Me.LALogaInd_1Q_Okt_AlleAb_D(i)
            IndLogSumE = IndLogSumE + Me.LogaRInd_1Q_Okt_AlleAb_E(i) + Me.LALogaInd_1Q_Okt_AlleAb_E(i)
            IndLogSumN = IndLogSumN + Me.LogaRInd_1Q_Okt_AlleAb_N(i) + Me.LALogaInd_1Q_Okt_AlleAb_N(i)
        Next
        Dim OutP_D, OutP_E, OutP_N As Double
        ' A level is formed only from a positive energy sum. For example, a sum of 1e6 gives 60
        ' dB, and with Norm = 0 and LAbschnittGes = 10 the result is 60 - 10 = 50 dB. A zero sum
        ' leaves the level at 0.
        If IndLogSumD > 0 Then OutP_D = 10 * Log10(IndLogSumD) + NormD - LResult
        If IndLogSumE > 0 Then OutP_E = 10 * Log10(IndLogSumE) + NormE - LResult
        If IndLogSumN > 0 Then OutP_N = 10 * Log10(IndLogSumN) + NormN - LResult
        ' With a valid IPNr, the three levels, rounded to four decimals, are handed to
        ' SchreibErgTable together with LResult.
        If Me.IPNr <> -1 Then
            'Schreiben Daten
            If Me.IPNr <> -1 Then Me.SchreibErgTable(Status, True, LArt_Enum.Indu, QuellArt, Math.Round(OutP_D, 4), Math.Round(OutP_E, 4), Math.Round(OutP_N, 4), RI, LResult)
        Else
            ' Without an IPNr and with Status other than 1, the levels are turned back into
            ' energies and added to the running industrial totals. This equals the energy sum
            ' times 10^(Norm/10) divided by LAbschnittGes.
            If Status <> 1 Then
                If IndLogSumD > 0 Then Me.LAIsoLogaGesAlleInduQD = Me.LAIsoLogaGesAlleInduQD + (10 ^ (0.1 * OutP_D))
                If IndLogSumE > 0 Then Me.LAIsoLogaGesAlleInduQE = Me.LAIsoLogaGesAlleInduQE + (10 ^ (0.1 * OutP_E))
                If IndLogSumN > 0 Then Me.LAIsoLogaGesAlleInduQN = Me.LAIsoLogaGesAlleInduQN + (10 ^ (0.1 * OutP_N))
            End If
        End If
    End Sub
    Public Sub SendEventMessage(ByVal Text As String)
        RaiseEvent Message(Me, Text)
    End Sub
    Public Sub SendEventProgress(ByVal Val As Integer)
        RaiseEvent Progress(Me, Val)
    End Sub
    ''' <summary>
    ''' The first ground polygon whose INSIDE test returns Lage = 4 supplies G, so when polygons
    ''' overlap, their order in GroundObject decides the result. If no polygon matches,
    ''' Setup.DefaultG is used.
    ''' </summary>
    Friend Sub GroundWert(ByVal GroundX As Double, ByVal GroundY As Double, ByRef GWert As Double)
        GWert = 0
        Dim Relevant As Boolean = False
        Dim PNr, LaV, Lage As Integer
        For PNr = 0 To Me.GroundAnzahl - 1
            ' The arrays hold StpZahl + 1 elements, while only the first StpZahl are filled with
            ' vertices.
            Dim x(Me.GroundObject(PNr).StpZahl) As Double
            Dim y(Me.GroundObject(PNr).StpZahl) As Double
            For LaV = 0 To Me.GroundObject(PNr).StpZahl - 1
                x(LaV) = Me.GroundObject(PNr).x1(LaV)
                y(LaV) = Me.GroundObject(PNr).y1(LaV)
            Next
            'Punkt innerhalb Groundcenter
            Geometrie.INSIDE(x, y, Me.GroundObject(PNr).StpZahl, GroundX, GroundY, Lage)
            If Lage = 4 Then
                GWert = Me.GroundObject(PNr).G
                Relevant = True
                Exit For
            End If
        Next
        If Relevant = False Then GWert = Me.Setup.DefaultG
    End Sub

    ''' <summary>
    ''' Splits the 2D source–receiver line of length sm2DL1 into a source zone (30 times QuPh1), a
    ''' receiver zone (30 times IPPh2) and the rest. It averages ground values in each zone and
    ''' returns their length-weighted mean in Gtrajet.
    ''' </summary>
    Friend Sub BestimmeG_NMPB(ByVal QuPX1 As Double, ByVal QuPY1 As Double, ByVal QuPh1 As Double, ByVal IPPX2 As Double, ByVal IPPY2 As Double, ByVal IPPh2 As Double, ByVal sm2DL1 As Double, ByRef BMGr1 As Double, ByRef BMGs1 As Double, ByRef BMGm1 As Double, ByRef Gtrajet As Double)

        'IPPX2,IPPY2= Koordinaten IP Immissionpunkt
        'QuPX1,QuPY1 Koordinaten QP Quellpunkt Schallquelle 1


        On Error Resume Next

        Dim a As Double, sx As Double, Endp As Boolean, aa As Double
        Dim QLow As Double, ILow As Double, MLow As Double
        Dim QXL As Double, ERfolg As Integer
        Dim LastX As Double, LastY As Double
        Dim IXL As Double, IYL As Double, sm30 As Double

        Dim L As Integer


        BMGm1 = 0
        BMGr1 = 0    ' mittlerer Bodenfaktor Empfänger-Reflexionsbereich
        BMGs1 = 0    ' mittlerer Bodenfaktor Quelle-Trajektbereich

        L = 1
        ' Each zone length is capped at the full line length, so a tall source cannot sample
        ' beyond the receiver.
        aa = 30 * QuPh1                      ' Strahldistanz= 30-fache Höhe der Quelle

        If aa > sm2DL1 Then aa = sm2DL1
        sx = QuPX1
        QXL = QuPY1
        If Me.GValidFlag = True Then
            ' Ground values come from GroundValLesen only when GValidFlag is set. Negative
            ' readings are replaced by Setup.DefaultG throughout.
            QLow = Me.GroundValLesen(sx, QXL)
        Else
            QLow = Me.Setup.DefaultG
        End If

        If QLow < 0 Then QLow = Me.Setup.DefaultG
        ILow = QLow
        a = 0

        ' Samples start at the source, then step by GSchrittW toward the receiver until the
        ' distance reaches aa. The Do loop always takes at least one step. For example, aa = 3 and
        ' a step of 1 sample at 0, 1, 2 and 3, so L = 4 and BMGs1 is their mean.
        Do
            a = a + Me.GSchrittW

            ERfolg = Geometrie.KoordInAbstand(a, QuPX1, QuPY1, IPPX2, IPPY2, sx, QXL, Endp)

            If Me.GValidFlag = True Then
                QLow = Me.GroundValLesen(sx, QXL)
            Else
                QLow = Me.Setup.DefaultG
            End If

            If QLow < 0 Then QLow = Me.Setup.DefaultG
            ILow = ILow + QLow
            L = L + 1
        Loop Until a >= (aa)
        ' After this loop, sx and QXL hold the last sampled point, which becomes the start of the
        ' middle zone.
        BMGs1 = ILow / (L)                        ' mittlerer Bodenfaktor bis Strahldistanz

        'Bereich Empfänger - Reflexionsbereich BMGr1
        L = 1

        sm30 = 30 * IPPh2      '30-fache Höhe des Empfängers
        If sm30 > sm2DL1 Then sm30 = sm2DL1
        IXL = IPPX2
        IYL = IPPY2

        If Me.GValidFlag = True Then
            QLow = Me.GroundValLesen(IXL, IYL) 'Bodenwert am Empfänger
        Else
            QLow = Me.Setup.DefaultG
        End If

        If QLow < 0 Then QLow = Me.Setup.DefaultG
        ILow = QLow
        a = 0
        ' Samples the receiver zone in the same way, starting at the receiver and stepping toward
        ' the source. IXL and IYL end on the last sampled point.
        Do  'Schleife für Bodenfaktor Empfängerbereich
            a = a + Me.GSchrittW

            ERfolg = Geometrie.KoordInAbstand(a, IPPX2, IPPY2, QuPX1, QuPY1, IXL, IYL, Endp)

            If Me.GValidFlag = True Then
                QLow = Me.GroundValLesen(IXL, IYL) 'Bodenwert am Empfänger
            Else
                QLow = Me.Setup.DefaultG
            End If

            If QLow < 0 Then QLow = Me.Setup.DefaultG
            ILow = ILow + QLow

            L = L + 1
        Loop Until a >= (sm30)
        BMGr1 = ILow / L

        ' MITTELWERT  Mittelbereich BMGm1   vergl. auch Rechenkern.GCalc

        L = 1  'Zählvariable
        If Me.GValidFlag = True Then
            QLow = Me.GroundValLesen(sx, QXL)
        Else
            QLow = Me.Setup.DefaultG
        End If
        If QLow < 0 Then QLow = Me.Setup.DefaultG
        ILow = QLow
        a = 0
        ' The middle zone is sampled from the end of the source zone to the end of the receiver
        ' zone only when the line is longer than both zones plus one step. Otherwise BMGm1 stays
        ' 0.
        If sm2DL1 > (aa + sm30 + Me.GSchrittW) Then
            Do
                a = a + Me.GSchrittW
                ERfolg = Geometrie.KoordInAbstand(a, sx, QXL, IXL, IYL, LastX, LastY, Endp)

                ' The middle loop has no distance limit and ends only when KoordInAbstand reports
                ' the end point through Endp.
                If Endp = True Then Exit Do

                If Me.GValidFlag = True Then
                    QLow = Me.GroundValLesen(LastX, LastY)
                Else
                    QLow = Me.Setup.DefaultG
                End If

                If QLow < 0 Then QLow = Me.Setup.DefaultG
                ILow = ILow + QLow

                L = L + 1
            Loop
            BMGm1 = ILow / L
        End If                      ' mittlerer Bodenfaktor  Mittelteil

        ' MLow is the length left for the middle zone, held at zero or more. When the two zones
        ' together exceed the line, each is set to half the line instead.
        MLow = sm2DL1 - aa - sm30
        If MLow < 0 Then MLow = 0
        If (aa + sm30 > sm2DL1) Then
            aa = sm2DL1 / 2
            sm30 = aa
        End If
        ' Length-weighted mean. For example, sm2DL1 = 100, aa = 30, sm30 = 60 and MLow = 10 with
        ' Gs = 1, Gr = 0 and Gm = 0.5 give (30 + 0 + 5)/100 = 0.35. With sm2DL1 = 50, aa = 30 and
        ' sm30 = 50, MLow becomes 0 and each zone weighs 25.
        Gtrajet = (BMGs1 * aa + BMGr1 * sm30 + MLow * BMGm1) / sm2DL1

    End Sub

    ''' <summary>
    ''' Same three-zone ground averaging as BestimmeG_NMPB, but each zone is averaged by GCalc, and
    ''' no overall weighted value is returned. Any exception is swallowed, leaving the ByRef outputs
    ''' as they were at that point.
    ''' </summary>
    Friend Sub BestimmeG(ByVal QuPX1 As Double, ByVal QuPY1 As Double, ByVal QuRel As Double, ByVal IPPX2 As Double, ByVal IPPY2 As Double, _
                         ByVal IPRel As Double, ByVal sm2DL1 As Double, ByRef BMGr1 As Double, ByRef BMGs1 As Double, ByRef BMGm1 As Double)
        '««««««««« BESTIMMUNG BODENFAKTOR G  BER. INDU. SCHALL  '««««««««««««
        'QuPX1,QuPY1 Koordinaten Quellpunkt X1 , Y1
        'IPPX2,IPPY2 Koordinaten Immissionspunkt X2,Y2
        'Sm2Dl1 Länge der Verbindungslinie zw. Schallquelle und Empfänger


        Try
            Dim Zahler As Integer, GWertL As Double, RWert As Double, QRWert As Double
            Dim XL As Double, YL As Double, EndP As Boolean, sm301 As Double, sm302 As Double
            Dim IXL As Double, IYL As Double, RL As Double, RH As Double

            'Faktorisierung des Chiffres 30 für a=30*LQ und a=30*LI

            sm301 = 30 * QuRel   'a = sm301 muss < 'sm2DL1' sein )
            ' The source zone runs from the source toward the receiver over 30 times QuRel. XL and
            ' YL return the last point sampled there.
            Me.GCalc(sm301, QuPX1, QuPY1, IPPX2, IPPY2, XL, YL, EndP, Zahler, GWertL)
            BMGs1 = GWertL  ' mittlerer Bodenfaktor bis Strahldistanz
            sm302 = 30 * IPRel   'b = sm302 muss < 'sm2DL1' sein )
            Me.GCalc(sm302, IPPX2, IPPY2, QuPX1, QuPY1, IXL, IYL, EndP, Zahler, QRWert)
            BMGr1 = QRWert 'mittlerer Bodenfaktor  Reflexionsbereich
            ' The middle zone is only evaluated when the line exceeds both zones plus one step.
            ' Otherwise BMGm1 keeps the value the caller passed in.
            If sm2DL1 > sm301 + sm302 + Me.GSchrittW Then
                ' A limit of 10000 lets GCalc walk from the end of the source zone to the end of
                ' the receiver zone until it reaches the end point.
                Me.GCalc(10000, XL, YL, IXL, IYL, RL, RH, EndP, Zahler, RWert)
                BMGm1 = RWert 'mittlerer Bodenfaktor  Mittelbereich
            End If

        Catch ex As Exception
        End Try
    End Sub





    ''' <summary>
    ''' Averages ground values at the midpoints of GSchrittW-long steps from X1,Y1 toward X2,Y2, up
    ''' to the distance S30. It returns the mean in GWert, the number of samples in Zahler and the
    ''' stopping point in LastX and LastY.
    ''' </summary>
    Friend Sub GCalc(ByVal S30 As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, _
                  ByRef LastX As Double, ByRef LastY As Double, ByRef EndP As Boolean, ByRef Zahler As Integer, ByRef GWert As Double)

        Dim Strecke As Double, Summe As Double, LX As Double, LY As Double
        LX = X1
        LY = Y1
        ' The first sample lies half a step from the start, so each sample stands for the middle
        ' of one step.
        Strecke = (Me.GSchrittW / 2.0#)

        Zahler = 0

        Do
            Dim istrecke As Integer = Geometrie.KoordInAbstand(Strecke, X1, Y1, X2, Y2, LX, LY, EndP)
            ' On reaching the end of the line, the stopping point is X2,Y2 and no sample is taken
            ' at that position.
            If EndP = True Then
                LastX = X2
                LastY = Y2
                Exit Do
            End If


            If Me.GValidFlag = True Then
                GWert = Me.GroundValLesen(LX, LY)
                If GWert < 0 Then GWert = Me.Setup.DefaultG
            Else
                GWert = Me.Setup.DefaultG
            End If

            Summe = Summe + GWert
            Zahler = Zahler + 1

            Strecke = Strecke + Me.GSchrittW
            ' The limit is checked after sampling, so a sample exactly at S30 still counts. For
            ' example, a step of 2 and S30 = 5 sample at 1, 3 and 5, so Zahler = 3.
            If Strecke > S30 Then Exit Do
        Loop
        LastX = LX
        LastY = LY
        ' With no samples, for example when the line is shorter than half a step, GWert falls back
        ' to Setup.DefaultG instead of dividing by zero.
        If Zahler > 0 Then
            GWert = (Summe / Zahler)
        Else
            GWert = Me.Setup.DefaultG
        End If
    End Sub

End Class
