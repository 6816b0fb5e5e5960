' Converts a pair of Esri grids (a day and a night grid) into one fixed-column text file, and
' fills the attribute fields of GIS shapes from the parsed fields of industrial and road source
' records. ExportGrid_to_Ert builds its header and cell lines with Sechsstellig, which shortens
' large coordinates, and DFormat, which pads numbers into fixed widths. BestRasterBreite reads a
' mesh width from fixed-column header lines. AddInduSource and AddRoadSource each take a shape, a
' string array of record fields and lookup dictionaries keyed by integer IDs, write the fields
' onto the shape and turn any exception into a False result. AddInduSource also adds entries to
' the stores Spek_dB, RSpek_dB and RWirk_dB, but only when a lookup by UID finds none.
Option Strict Off
Option Explicit On
Imports System.IO
Imports TatukGIS.NDK

Partial Public Class Funktionen

    ''' <summary>
    ''' Each output line pairs a day value with the night value of the same cell, so both grids must
    ''' share their geometry; the file is created only after that check passes. Errors anywhere are
    ''' shown in a message box instead of being raised to the caller.
    ''' </summary>
    Public Shared Sub ExportGrid_to_Ert(ByVal ERTDateiOEXT As String, ByVal Path_LK_Tag As String, ByVal Path_LK_Nacht As String)
        Try
            Dim GRDDat As New Rechenkern.EsriGrid
            Dim GRDDatNacht As New Rechenkern.EsriGrid
            GRDDat.Path = Path_LK_Tag
            GRDDatNacht.Path = Path_LK_Nacht
            ' Both grids must open; otherwise nothing is written, and the message shows the grid
            ' folder setting rather than either path.
            If GRDDat.Open = True And GRDDatNacht.Open = True Then
                ' YMin, XLLCENTER, NROWS, NCOLS and CELLSIZE are compared before both grids are read cell by
                ' cell.
                If GRDDat.YMin = GRDDatNacht.YMin And GRDDat.XLLCENTER = GRDDatNacht.XLLCENTER And GRDDat.NROWS = GRDDatNacht.NROWS And GRDDat.NCOLS = GRDDatNacht.NCOLS And GRDDat.CELLSIZE = GRDDatNacht.CELLSIZE Then
                Else
                    ' On a mismatch the method leaves before the output file is created.
                    MsgBox("Unterschiedliche Lärmkarten!" & ProjSetup.General.PathToGridFolder, MsgBoxStyle.Critical)
                    Exit Sub
                End If

                Dim strOutFile As StreamWriter
                Dim x As Long
                Dim y As Long
                Dim Text As String
                Dim Rastw As Single
                Dim NROWS As Long
                Dim NCOLS As Long
                Dim CellSIZE As Double

                Dim xtyp As Double
                Dim ytyp As Double

                Dim ts As String
                Dim l1 As Double
                Dim l2 As Double

                strOutFile = New StreamWriter(ERTDateiOEXT)
                ' The inner Try/Finally closes the writer even if reading a cell throws; the
                ' exception then reaches the outer Catch and its message box.
                Try
                NROWS = GRDDat.NROWS
                NCOLS = GRDDat.NCOLS

                Rastw = GRDDat.CELLSIZE
                CellSIZE = GRDDat.CELLSIZE

                Dim vNCOLS As Double
                Dim vNROWS As Double

                Dim xeck As Double
                Dim yeck As Double

                vNCOLS = GRDDat.NCOLS
                vNROWS = GRDDat.NROWS
                ' Lower-left corner of the grid: the centre of the lower-left cell minus half a
                ' cell. Example: XLLCENTER 3500005 with CELLSIZE 10 gives xeck 3500000.
                xeck = GRDDat.XLLCENTER - (GRDDat.CELLSIZE / 2)
                yeck = GRDDat.YLLCENTER - (GRDDat.CELLSIZE / 2)

                GRDDat.CalcXYExtent()

                ' Sechsstellig removes the millions, so the example corner 3500000 becomes 500000,
                ' which is written as 500.0 after the division by 1000 below.
                xtyp = Sechsstellig(xeck)
                ytyp = Sechsstellig(yeck)

                ' The upper bound is the corner plus (count minus one) cells, which is the corner
                ' of the last cell and not the outer edge. With 200 columns of 10 and corner
                ' 500000, this gives 501990.
                l1 = Sechsstellig(xeck + ((vNCOLS - 1) * Rastw)) 'Maximalprojektwerte
                l2 = Sechsstellig(yeck + ((vNROWS - 1) * Rastw)) 'Maximalprojektwerte


                ' The first header line repeats the output path.
                strOutFile.WriteLine(ERTDateiOEXT)
                ' Extent line: minimum X, minimum Y, maximum X and maximum Y in thousands, each
                ' formatted with DFormat(3,3). Example: 500000 gives Str " 500", which becomes
                ' "500.0  ".
                ts = DFormat(3, 3, Str(xtyp / 1000)) & DFormat(3, 3, Str(ytyp / 1000)) & DFormat(3, 3, Str(l1 / 1000)) & DFormat(3, 3, Str(l2 / 1000))
                strOutFile.WriteLine(ts)
                ' Third line: 21 spaces, then the row count, column count and cell size, each
                ' formatted with DFormat(4,2).
                strOutFile.WriteLine(Space(21) & DFormat(4, 2, Str(vNROWS)) & DFormat(4, 2, Str(vNCOLS)) & DFormat(4, 2, Str(CellSIZE)))
                strOutFile.WriteLine("    Y         X       IPT    IPN     Z   MAPANDGIS exportxyzGrid" & Str("1"))
                ' Columns form the outer loop, so the file lists one whole column from bottom to
                ' top before moving to the next column.
                For x = 0 To NCOLS - 1
                    For y = 0 To NROWS - 1
                        ' Coordinates step from the shortened corner by whole cells and are
                        ' divided by 1000. CStr follows the current culture and may produce a
                        ' comma decimal, which DFormat turns back into a point.
                        Text = CStr((ytyp + y * Rastw) / 1000)
                        ts = CStr((xtyp + x * Rastw) / 1000)
                        ' y counts upward from the lower corner, so the row index is mirrored:
                        ' with 100 rows, y 0 reads row 99 and y 99 reads row 0.
                        Dim slrtag As String = GRDDat.GridValue(x, NROWS - y - 1) 'Y-Richtung gespiegelt
                        Dim slrnyt As String = GRDDatNacht.GridValue(x, NROWS - y - 1) 'Y-Richtung gespiegelt

                        ' Cell line: Y and X as DFormat(4,4), the day and night values as
                        ' DFormat(3,2), then a constant zero. Decimals are cut off, not rounded,
                        ' so a value of 55.678 is written as 55.67.
                        strOutFile.WriteLine(DFormat(4, 4, Str(Text)) & " " & DFormat(4, 4, Str(ts)) & " " & DFormat(3, 2, Str(slrtag)) & " " & DFormat(3, 2, Str(slrnyt)) & DFormat(4, 2, Str("0")))

                    Next
                Next
                Finally
                strOutFile.Close()
                End Try
                ' The Sprache setting chooses which message text is shown.
                If Sprache = Sprachen.deutsch Then
                    MsgBox("Die Lärmkarten (LK_Tag.grd und LK_Nacht.grd) wurden im folgendem Ordner erstellt: " & ProjSetup.General.PathToGridFolder, MsgBoxStyle.Information)
                Else
                    MsgBox("The noise maps (LK_Tag.grd und LK_Nacht.grd) were created in the following folder:  " & ProjSetup.General.PathToGridFolder, MsgBoxStyle.Information)
                End If
            Else
                MsgBox("Datei konnte nicht geöffnet werden:  " & ProjSetup.General.PathToGridFolder, MsgBoxStyle.Critical)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the mesh width read from fixed-column header lines. The incoming Maschenw1 is never
    ''' used, because both branches overwrite it.
    ''' </summary>
    Public Shared Function BestRasterBreite(ByVal Ze2 As String, ByVal Ze3 As String, ByVal YLU As Single, ByVal YRO As Single, ByVal RastNYGL As Long, ByVal VersErt As Single, ByVal Maschenw1 As Single) As Double


        ' From version 2004 on, the width comes from characters 43 to 49 of Ze3 and is returned as
        ' read, even when it is 0; the fallback below applies only to older files.
        If VersErt >= 2004 Then
            Maschenw1 = Val(Mid(Ze3, 43, 7)) ' Weite eines Bezugsrechtecks 2. Normierungsniveau
            Return Maschenw1
        Else
            ' Older files hold the width at characters 93 to 99 of Ze2. Val reads the leading
            ' number and returns 0 for a blank field.
            Maschenw1 = Val(Mid(Ze2, 93, 7)) ' Weite eines Bezugsrechtecks 2. Normierungsniveau
        End If

        ' Fallback: the Y span times 1000, divided by the number of intervals. Example: YLU 5.0,
        ' YRO 5.5 and RastNYGL 51 give 0.5*1000/50 = 10. RastNYGL must be greater than 1.
        If Maschenw1 = 0 Then Maschenw1 = Math.Abs(YLU - YRO) * 1000 / (RastNYGL - 1)

        Return Maschenw1

    End Function

    ''' <summary>
    ''' Formats a numeric string into a fixed-width field: LDigit places right-aligned before the
    ''' point and RDigit places after it, padded with spaces. Decimals are cut off, not rounded. An
    ''' integer part longer than LDigit is kept whole and widens the field. Examples:
    ''' DFormat(4,2,"12.345") gives "  12.34", and DFormat(3,3,"7") gives "  7.0  ".
    ''' </summary>
    Public Shared Function DFormat(ByVal LDigit As Integer, ByVal RDigit As Integer, ByVal SingWert As String) As String
        Dim sDouts As String
        Dim sGanz As String
        Dim sRest As String
        Dim liGanz As Integer
        Dim liRest As Integer
        Dim liLenA As Integer
        Dim liPos As Integer

        SingWert = Trim(SingWert)
        ' An empty input is treated as "0.0"; DFormat(4,2,"") gives "   0.0 ".
        If SingWert = "" Then SingWert = "0.0"
        ' The length is taken before the replacement. Replacing a comma with a point keeps the
        ' length, so the value still fits the string split below.
        liLenA = Len(SingWert) 'Origialwerte
        'kopie einlesen und in Punktformat wandeln
        SingWert = Replace(SingWert, ",", ".")
        'ganzzahlige und nachkommastelle des originalwertes trennen
        liPos = InStr(SingWert, ".")
        If liPos <> 0 Then
            sGanz = Left(SingWert, liPos - 1)
            If sGanz = "" Then sGanz = "0"
            ' Everything after the first point becomes the fraction. A leading point, as in ".5",
            ' gets the integer part "0".
            sRest = Right(SingWert, liLenA - liPos)
            'Nachkommastellen abschneiden
            If Len(sRest) > RDigit Then
                sRest = Left(sRest, RDigit)
            End If
            'ganzzahligen und nachkommastellige stellen zählen
            liGanz = Len(sGanz)
            If liGanz > LDigit Then liGanz = LDigit
            liRest = Len(sRest)
            If liRest > RDigit Then liRest = RDigit
        Else
            sGanz = SingWert
            ' Without a point, the fraction is a single 0 padded to RDigit places. RDigit must be
            ' at least 1, because Space with a negative count throws.
            sRest = "0" + Space(RDigit - 1)
            'ganzzahligen und nachkommastellige stellen zählen
            liGanz = Len(sGanz)
            If liGanz > LDigit Then liGanz = LDigit
            liRest = Len(sRest)
            If liRest > RDigit Then liRest = RDigit
        End If
        ' The width is LDigit + 1 + RDigit whenever the integer part fits.
        sDouts = Space(LDigit - liGanz) + sGanz + "." + sRest + Space(RDigit - liRest)
        Return sDouts
    End Function

    ''' <summary>
    ''' Keeps the last six integer digits of a value whose magnitude reaches a million, by
    ''' subtracting the whole millions. Fix truncates toward zero, so the sign is kept: 5432100.5
    ''' gives 432100.5, and -3500000 gives -500000. The result is a Single, which holds about seven
    ''' significant digits, so large values lose fractional precision.
    ''' </summary>
    Public Shared Function Sechsstellig(ByVal SiebenZahl As Double) As Single
        On Error Resume Next
        If Math.Abs(SiebenZahl) > 999999.9 Then
            Sechsstellig = SiebenZahl - Fix(SiebenZahl / 1000000#) * 1000000#
        Else
            Sechsstellig = SiebenZahl
        End If
    End Function

    ''' <summary>
    ''' Fills the attribute fields of shape aQuelle from one industrial source record in txt.
    ''' Heights come from Umrisse, keyed by UZeile, and spectra, scattering and directivity come
    ''' from Spektren. Returns False for the Err type or when any step throws, for example when
    ''' txt(2) is not a key of Spektren.
    ''' </summary>
    Public Shared Function AddInduSource(ByVal QArt As SAOS_Quellen_Art, ByRef qlayer As TGIS_LayerSHP, ByRef aQuelle As TGIS_Shape, ByVal txt() As String, ByVal UZeile As Integer, ByRef Umrisse As Dictionary(Of Integer, String()), ByRef Spektren As Dictionary(Of Integer, Spek_Help)) As Boolean
        If QArt = SAOS_Quellen_Art.Err Then Return False
        Try
            Dim neueQuelle As Quelle
            Dim _spekstatus As Boolean
            Dim aktspekID As Integer
            Dim chr2 As String
            ' txt is passed ByVal, so ReDim Preserve gives a local array of 31 entries and leaves
            ' the caller's array unchanged. Short records get Nothing in the missing slots, which
            ' the <> "" tests below treat as empty.
            ReDim Preserve txt(30)
            Select Case QArt
                Case SAOS_Quellen_Art.Punktquelle
                    ' The second character of field 27 chooses the source type. A missing or short
                    ' field means type 0, and any other character sets no type.
                    If Len(txt(27)) >= 2 Then
                        chr2 = Mid(txt(27), 2, 1)
                    Else
                        chr2 = "0"
                    End If

                    Select Case chr2
                        Case "0"
                            aQuelle.SetField("SOURCE_TYP", "0")
                        Case "1" 'Kreissektor
                            aQuelle.SetField("SOURCE_TYP", "1")
                            aQuelle.SetField("KO_W", "3")
                        Case "2"
                            aQuelle.SetField("SOURCE_TYP", "2")
                    End Select
                    ' Val reads only a point as the decimal separator and stops at the first
                    ' character it cannot read, so commas are replaced first; without this, "1,5"
                    ' would become 1.
                    aQuelle.SetField("Z1_Rel", Val(txt(12).Replace(",", ".")))

                Case SAOS_Quellen_Art.Linienquelle
                    If Umrisse.ContainsKey(UZeile) Then
                        ' Heights come from the third entry of the outline record for UZeile.
                        ' Without such a record, the height fields are left unchanged.
                        Dim HLstr As New SAOS_Höhen(Umrisse(UZeile)(2))
                        If HLstr.Absolut Then
                            aQuelle.SetField("Z1_Abs", Val(HLstr.Z1))
                            If HLstr.Z2 <> "" Then
                                aQuelle.SetField("Z2_Abs", Val(HLstr.Z2))
                            End If
                        Else
                            aQuelle.SetField("Z1_Rel", Val(HLstr.Z1))
                            If HLstr.Z2 <> "" Then
                                aQuelle.SetField("Z2_rel", Val(HLstr.Z2))
                            End If
                        End If
                    End If
                Case SAOS_Quellen_Art.Flächenquelle
                    If Umrisse.ContainsKey(UZeile) Then
                        Dim HLstr As New SAOS_Höhen(Umrisse(UZeile)(2))
                        If HLstr.Absolut Then
                            aQuelle.SetField("Z1_Abs", Val(HLstr.Z1))
                        Else
                            aQuelle.SetField("Z1_Rel", Val(HLstr.Z1))
                        End If
                    End If
                Case SAOS_Quellen_Art.SenkrechteFlächenquelle
                    If Umrisse.ContainsKey(UZeile) Then
                        Dim HLstr As New SAOS_Höhen(Umrisse(UZeile)(2))
                        If HLstr.Absolut Then
                            aQuelle.SetField("Z1_Abs", Val(HLstr.Z1))
                            If HLstr.Z2 <> "" Then
                                aQuelle.SetField("Z2_Abs", Val(HLstr.Z2))
                            Else
                                ' When only one height is given, a vertical area source takes it
                                ' as the top edge, with the bottom at 0.
                                aQuelle.SetField("Z1_Abs", 0)
                                aQuelle.SetField("Z2_Abs", Val(HLstr.Z1))
                            End If
                        Else
                            aQuelle.SetField("Z1_Rel", Val(HLstr.Z1))
                            If HLstr.Z2 <> "" Then
                                aQuelle.SetField("Z2_Rel", Val(HLstr.Z2))
                            Else
                                aQuelle.SetField("Z1_Rel", 0)
                                aQuelle.SetField("Z2_Rel", Val(HLstr.Z1))
                            End If
                        End If
                    End If
            End Select

            If txt(0) <> "" Then aQuelle.SetField("NR", txt(0))
            If txt(1) <> "" Then aQuelle.SetField("NAME", txt(1))

            _spekstatus = False
            ' Industrial sources get EMI_TYPE 2; AddRoadSource writes 1.
            aQuelle.SetField("EMI_TYPE", 2.0F)
            ' The emission spectrum ID comes from txt(2). The spectrum is added to Spek_dB only
            ' when the ID is not 0 and no entry with its UID exists. SPECT_ID is set in both
            ' branches, so an ID that is not a key of Spektren throws and the record is rejected.
            aktspekID = Val(txt(2))
            If Spektren.ContainsKey(aktspekID) Then
                If IsNothing(Spek_dB.FindSpektrumByID(Spektren(aktspekID).UID)) And aktspekID <> 0 Then
                    _spekstatus = True
                End If
            End If
            If _spekstatus Then
                Add_Spektrum(Spektren(aktspekID).Values, Spektren(aktspekID).UID)
                aQuelle.SetField("SPECT_ID", Spektren(aktspekID).UID)
            Else
                aQuelle.SetField("SPECT_ID", Spektren(aktspekID).UID)
            End If
            '################################################
            'Spektriumprüfung
            aktspekID = Val(txt(7))
            ' The second spectrum, from txt(7), goes to RSpek_dB and R_ID in the same way. A
            ' missing key here just skips the step, and ID 0 leaves R_ID unset.
            _spekstatus = False
            If Spektren.ContainsKey(aktspekID) Then
                If IsNothing(RSpek_dB.FindSpektrumByID(Spektren(aktspekID).UID)) And aktspekID <> 0 Then
                    _spekstatus = True
                End If
                If _spekstatus Then
                    Add_RSpektrum(Spektren(aktspekID).Values, Spektren(aktspekID).UID)
                    aQuelle.SetField("R_ID", Spektren(aktspekID).UID)
                Else
                    If aktspekID > 0 Then
                        aQuelle.SetField("R_ID", Spektren(aktspekID).UID)
                    End If
                End If
                ' Entry 9 of the same spectrum record chooses Cd: "-1" gives 0, "-3" gives 3, "-5"
                ' gives 5, and any other text gives 6. The match is on the exact text, so "-1.0"
                ' gives 6.
                If aktspekID <> 0 Then
                    Dim streuung As String = Spektren(aktspekID).Values(9)
                    Select Case streuung
                        Case "-1" '90°
                            aQuelle.SetField("Cd", 0.0F)
                        Case "-3"
                            aQuelle.SetField("Cd", 3.0F)
                        Case "-5"
                            aQuelle.SetField("Cd", 5.0F)
                        Case Else
                            aQuelle.SetField("Cd", 6.0F)
                    End Select
                End If
            End If
            '################################################
            'Richtwirkungsprüfung
            aktspekID = Val(txt(15))
            ' Directivity applies only to point sources with a positive ID in txt(15), and that ID
            ' must be a key of Spektren or the lookup throws. Entry 9 of the record is read as an
            ' angle and sets the rotation in 30-degree steps.
            If aktspekID > 0 And (QArt = SAOS_Quellen_Art.Punktquelle) Then
                Dim pos As Double
                pos = Val(Spektren(aktspekID).Values(9).Replace(",", "."))
                ' Math.Round rounds halves to even, so 45 gives 2 steps and 15 gives 0. VB Mod
                ' keeps the sign of the dividend, so adding 12 moves negative shifts into 0 to 11:
                ' -90 gives -3, then 9.
                Dim verschiebung As Integer = Math.Round(pos / 30)
                verschiebung = ((verschiebung Mod 12) + 12) Mod 12

                Dim neuerrwirk As New RichtWirkungClass.RWirkung
                Dim oldwerte(11) As Double
                ' Seven stored values fill sectors 0 to 6. Sectors 7 to 11 repeat sectors 4 down
                ' to 0.
                oldwerte(0) = Val(Spektren(aktspekID).Values(1).Replace(",", "."))
                oldwerte(1) = Val(Spektren(aktspekID).Values(2).Replace(",", "."))
                oldwerte(2) = Val(Spektren(aktspekID).Values(3).Replace(",", "."))
                oldwerte(3) = Val(Spektren(aktspekID).Values(4).Replace(",", "."))
                oldwerte(4) = Val(Spektren(aktspekID).Values(5).Replace(",", "."))
                oldwerte(5) = Val(Spektren(aktspekID).Values(6).Replace(",", "."))
                oldwerte(6) = Val(Spektren(aktspekID).Values(7).Replace(",", "."))
                oldwerte(7) = oldwerte(4)
                oldwerte(8) = oldwerte(3)
                oldwerte(9) = oldwerte(2)
                oldwerte(10) = oldwerte(1)
                oldwerte(11) = oldwerte(0)
                Dim newwerte(11) As Double
                ' Rotates the 12 sectors by verschiebung steps: newwerte(i) = oldwerte((i +
                ' verschiebung) mod 12). The shift is reduced to 0 to 11 above, so one wrap
                ' suffices. Example: pos 90 gives
                ' shift 3, so D30 takes oldwerte(3).
                For i As Integer = 0 To 11
                    Dim tpos As Integer = i + verschiebung
                    If tpos > 11 Then
                        tpos = tpos - 12
                    End If
                    newwerte(i) = oldwerte(tpos)
                Next
                neuerrwirk.Kommentar = Spektren(aktspekID).Values(0)
                neuerrwirk.D30 = newwerte(0)
                neuerrwirk.D60 = newwerte(1)
                neuerrwirk.D90 = newwerte(2)
                neuerrwirk.D120 = newwerte(3)
                neuerrwirk.D150 = newwerte(4)
                neuerrwirk.D180 = newwerte(5)
                neuerrwirk.D210 = newwerte(6)
                neuerrwirk.D240 = newwerte(7)
                neuerrwirk.D270 = newwerte(8)
                neuerrwirk.D300 = newwerte(9)
                neuerrwirk.D330 = newwerte(10)
                neuerrwirk.D360 = newwerte(11)
                neuerrwirk.UID = Spektren(aktspekID).UID

                ' The directivity is stored only when RWirk_dB has no entry with this UID; in both
                ' cases the source refers to that UID.
                If IsNothing(RWirk_dB.FindRichtwirkungByID(Spektren(aktspekID).UID)) And aktspekID <> 0 Then
                    RWirk_dB.AddSpektrum(neuerrwirk)
                    aQuelle.SetField("Directivity", Spektren(aktspekID).UID)
                Else
                    If aktspekID > 0 Then
                        aQuelle.SetField("Directivity", Spektren(aktspekID).UID)
                    End If
                End If
            End If
            If txt(4) <> "" Then aQuelle.SetField("DISTANCE", Val(txt(4).Replace(",", ".")))
            ' One value fills Num_Add_D, Num_Add_E and Num_Add_N alike.
            If txt(5) <> "" Then
                aQuelle.SetField("Num_Add_D", Val(txt(5).Replace(",", ".")))
                aQuelle.SetField("Num_Add_E", Val(txt(5).Replace(",", ".")))
                aQuelle.SetField("Num_Add_N", Val(txt(5).Replace(",", ".")))
            End If
            If txt(6) <> "" Then aQuelle.SetField("NR_AREA", Val(txt(6).Replace(",", ".")))
            If txt(9) <> "" Then aQuelle.SetField("SR", Val(txt(9).Replace(",", ".")))

            Dim soSR As Boolean = False
            ' When fields 17, 18 and 19 are all present and all zero, SR is set to -1, replacing
            ' any value taken from field 9.
            If txt(18) <> "" And txt(17) <> "" And txt(19) <> "" Then
                If Val(txt(18).Replace(",", ".")) = 0 And Val(txt(17).Replace(",", ".")) = 0 And Val(txt(19).Replace(",", ".")) = 0 Then
                    aQuelle.SetField("SR", Val(-1))
                    soSR = True
                End If
            End If
            ' Field 18 gives the Day time, field 17 the Night time and field 19 the evening time.
            ' Each present value is converted by Calc_Saos_Time with the same reference setting,
            ' and each one turns USE_TE on.
            If txt(18) <> "" Then
                Dim tlaerm As Double = Val(txt(18).Replace(",", "."))
                aQuelle.SetField("TE_D", Calc_Saos_Time(tlaerm, Tageszeit.Day, ProjSetup.RefTime.Time_TALaerm_N))
                aQuelle.SetField("USE_TE", 1)
            End If
            If txt(17) <> "" Then
                Dim tlaerm As Double = Val(txt(17).Replace(",", "."))
                aQuelle.SetField("TE_N", Calc_Saos_Time(tlaerm, Tageszeit.Night, ProjSetup.RefTime.Time_TALaerm_N))
                aQuelle.SetField("USE_TE", 1)
            End If
            If txt(19) <> "" Then
                Dim tlaerm As Double = Val(txt(19).Replace(",", "."))
                aQuelle.SetField("TE_E", Calc_Saos_Time(tlaerm, Tageszeit.Evening_RecreationTime, ProjSetup.RefTime.Time_TALaerm_N))
                aQuelle.SetField("USE_TE", 1)
            End If

            ' For line sources, field 11 fills V and also turns USE_TE on.
            If QArt = SAOS_Quellen_Art.Linienquelle And txt(11) <> "" Then
                aQuelle.SetField("V", Val(txt(11).Replace(",", ".")))
                aQuelle.SetField("USE_TE", 1)
            End If

            If txt(23) <> "" Then aQuelle.SetField("TRANSP_ID", txt(23))
            ' #######################
            ' # Array Größe Prüfen ##
            ' #######################
            If txt.Length > 28 Then
                ' Field 28 is stored with its CR/LF pairs removed.
                If txt(28) <> "" Then
                    aQuelle.SetField("Picture", txt(28).Replace(vbCrLf, ""))
                End If
            End If
            ' The shape is passed to a new Quelle_Industrie only after all fields are set. The
            ' reference is not kept here, so what happens next depends on that constructor.
            neueQuelle = New Quelle_Industrie(aQuelle, True)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Road version of AddInduSource: heights are set only for line sources, and the road data come
    ''' from the Strasse record whose ID is in txt(2), with each entry index written to a fixed
    ''' attribute name. Returns False for the Err type or for any exception.
    ''' </summary>
    Public Shared Function AddRoadSource(ByVal QArt As SAOS_Quellen_Art, ByRef qlayer As TGIS_LayerSHP, ByRef aQuelle As TGIS_Shape, ByVal txt() As String, ByVal UZeile As Integer, ByRef Umrisse As Dictionary(Of Integer, String()), ByRef Strasse As Dictionary(Of Integer, String())) As Boolean
        If QArt = SAOS_Quellen_Art.Err Then Return False
        Try
            ' As in AddInduSource, this makes txt(28) below readable for short records without
            ' changing the caller's array.
            ReDim Preserve txt(30)
            Select Case QArt
                Case SAOS_Quellen_Art.Linienquelle
                    If Umrisse.ContainsKey(UZeile) Then
                        Dim HLstr As New SAOS_Höhen(Umrisse(UZeile)(2))
                        If HLstr.Absolut Then
                            aQuelle.SetField("Z1_Abs", Val(HLstr.Z1))
                            If HLstr.Z2 <> "" Then
                                aQuelle.SetField("Z2_Abs", Val(HLstr.Z2))
                            End If
                        Else
                            aQuelle.SetField("Z1_Rel", Val(HLstr.Z1))
                            If HLstr.Z2 <> "" Then
                                aQuelle.SetField("Z2_rel", Val(HLstr.Z2))
                            End If
                        End If
                    End If
            End Select

            If txt(0) <> "" Then aQuelle.SetField("NR", txt(0))
            If txt(1) <> "" Then aQuelle.SetField("NAME", txt(1))

            ' Road sources get EMI_TYPE 1 and set no spectrum fields.
            aQuelle.SetField("EMI_TYPE", 1.0F)
            Dim aktspekID As Integer = Val(txt(2))
            ' Strasse(aktspekID) is read only for an ID other than 0 that is a key. Such an entry
            ' must have at least 16 entries; otherwise the lookup throws and the source is
            ' rejected.
            If aktspekID <> 0 AndAlso Strasse.ContainsKey(aktspekID) Then
            If Strasse(aktspekID)(1) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("SCS", Val(Strasse(aktspekID)(1).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(2) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("LME_D", Val(Strasse(aktspekID)(2).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(3) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("LME_N", Val(Strasse(aktspekID)(3).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(4) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("ROAD_TYPE", Val(Strasse(aktspekID)(4).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(5) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("DSTRO", Val(Strasse(aktspekID)(5).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(6) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("SLOPE_VALUE", Val(Strasse(aktspekID)(6).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(7) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("DTV", Val(Strasse(aktspekID)(7).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(8) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("M_D", Val(Strasse(aktspekID)(8).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(9) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("P_D", Val(Strasse(aktspekID)(9).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(10) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("V_LKW", Val(Strasse(aktspekID)(10).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(11) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("V_PKW", Val(Strasse(aktspekID)(11).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(12) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("M_N", Val(Strasse(aktspekID)(12).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(13) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("P_N", Val(Strasse(aktspekID)(13).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(14) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("V_LKW_N", Val(Strasse(aktspekID)(14).Replace(",", ".")))
            End If
            If Strasse(aktspekID)(15) <> "" And aktspekID <> 0 Then
                aQuelle.SetField("V_PKW_N", Val(Strasse(aktspekID)(15).Replace(",", ".")))
            End If
            ' Entry 16 is optional; a record with 16 entries leaves DREFL unset.
            If Strasse(aktspekID).Length > 16 Then
                If Strasse(aktspekID)(16) <> "" And aktspekID <> 0 Then
                    aQuelle.SetField("DREFL", Val(Strasse(aktspekID)(16).Replace(",", ".")))
                End If
            End If
            End If
            ' SR and Picture come from fields 9 and 28, as for industrial sources.
            If txt(9) <> "" Then aQuelle.SetField("SR", Val(txt(9).Replace(",", ".")))
            If txt(28) <> "" Then
                aQuelle.SetField("Picture", txt(28).Replace(vbCrLf, ""))
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
