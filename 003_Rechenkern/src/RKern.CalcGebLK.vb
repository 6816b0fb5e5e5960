Imports System.Xml
Imports System.Data.Odbc
Imports System.IO
Imports System.Threading
Imports System.Globalization
Partial Public Class RKern
#Region "GebLK Calculation"

    ''' <summary>
    ''' Builds a facade noise map for every building whose GLK flag is set and writes it as an XML
    ''' file to SetupBNM.Path. For each such building it generates facade receiver columns and floor
    ''' heights, runs IPCalc at every column and floor, and writes per-column levels and per-floor
    ''' facade maxima. Progress and time estimates are reported per facade. Exceptions are logged to
    ''' MessageList rather than rethrown, and KalkEnde always runs at the end.
    ''' </summary>
    Public Sub CalcGebLK()
        ' The caller's culture name is saved so the Finally block can restore it after the
        ' invariant culture is forced below.
        Dim AltCulture As String = System.Threading.Thread.CurrentThread.CurrentCulture.Name
        Dim xd As XmlWriter = Nothing
        Try
            Dim MaxStock As Integer = -1
            Dim CurrentFacadeDirection As String = ""
            Dim GebLKHelpList As New List(Of GebLKHelp)
            ' RundenAb is the fractional threshold for rounding up, and Addition is a constant
            ' offset added to every level, both before the optional rounding below.
            Dim RundenAb As Double = SetupBNM.RundenAb
            Dim Addition As Double = SetupBNM.Addition
            Dim BerechnungUhr As New HighSpeedTimeGauge
            Dim CalcNr As Integer
            Dim TempStr As String
            Dim Nord, Ost, West, Sued As String
            ' The direction labels written to the XML follow the setup language: "de" gives German
            ' names, and any other value gives English.
            TempStr = Setup.Language
            Select Case TempStr
                Case Is = "de"
                    Nord = "Nord"
                    Ost = "Ost"
                    West = "West"
                    Sued = "Süd"
                Case Else
                    Nord = "North"
                    Ost = "East"
                    West = "West"
                    Sued = "South"
            End Select

            Dim ObjektCount As Integer = 0
            Dim ElapsedTime As Double
            Dim BuildingNumber As Integer = 0

            Dim Fi, di, EG, OG As Double
            Dim ni, no, nz As Integer

            ' An empty name gives the invariant culture, so implicit Double-to-String conversions
            ' and CStr in the XML use "." as the decimal separator whatever the user's locale is.
            ' The Finally block undoes this.
            System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("")

            CalcNr = 0

            Dim Einstellungen As New Xml.XmlWriterSettings
            Einstellungen.Indent = True
            BerechnungUhr.Start()
            ' Creating the writer overwrites any existing file at SetupBNM.Path, and it must exist
            ' before the Try can reach the Finally close.
            xd = Xml.XmlWriter.Create(SetupBNM.Path, Einstellungen)
            xd.WriteStartDocument()

            ' Counts the flagged buildings first because the progress formula divides by this
            ' total. The second loop only runs its body for the same flagged buildings, so
            ' ObjektCount is never zero where it is used.
            For i As Integer = 0 To BuildingAnzahl - 1
                If BuildingObject(i).GLK Then
                    ObjektCount = ObjektCount + 1
                End If
            Next

            xd.WriteStartElement("BuildingNoiseMap")

            ' Output nesting is BuildingNoiseMap, then Building, then Facade, then Col. Each
            ' WriteEndElement further down closes exactly one of these levels.
            For j As Integer = 0 To BuildingAnzahl - 1
                If BuildingObject(j).GLK Then
                    ' CalcNr is the 1-based position of this building among the flagged ones and
                    ' is used only for progress.
                    CalcNr = CalcNr + 1

                    Dim x(BuildingObject(j).StpZahl) As Double
                    Dim y(BuildingObject(j).StpZahl) As Double
                    ' Fi is the first vertex's zRel and is passed to GenGebKartPunkte. di is zAbs
                    ' minus zRel at that vertex, is written as Terrain_Z, and is added to each
                    ' floor height to get the absolute receiver height.
                    Fi = BuildingObject(j).zRel(0)
                    di = BuildingObject(j).zAbs(0) - BuildingObject(j).zRel(0)
                    For i As Integer = 0 To BuildingObject(j).StpZahl - 1
                        x(i) = BuildingObject(j).x1(i)
                        y(i) = BuildingObject(j).y1(i)
                    Next i

                    Dim GebBNM As New GebäudeBNM
                    ' Setup floor heights are the defaults. A building's own hEG or hOG replaces
                    ' them only when it is greater than zero, so zero or negative values fall back
                    ' to the setup.
                    EG = SetupBNM.HEGStock
                    OG = SetupBNM.DeltaHStock
                    If BuildingObject(j).hEG > 0 Then EG = BuildingObject(j).hEG
                    If BuildingObject(j).hOG > 0 Then OG = BuildingObject(j).hOG
                    ' Fills GebBNM with facades, their receiver columns and StockwerkHöhen, and
                    ' returns counts in ni, no and nz. Everything written for this building comes
                    ' from GebBNM afterwards.
                    GenGebKartPunkte(x, y, Fi, BuildingObject(j).StpZahl, SetupBNM.DeltaIP, SetupBNM.MindLFassade, SetupBNM.AbstVonFassade, SetupBNM.BalkenB, SetupBNM.StockJa, SetupBNM.EinIP, EG, OG, GebBNM, ni, no, nz)
                    Dim max As Integer = GebBNM.Fassaden.Count
                    Dim Counter As Integer = 0
                    Dim TempI As Integer = 1

                    MaxStock = Math.Max(MaxStock, ni)
                    xd.WriteStartElement("Building")
                    xd.WriteElementString("Name", BuildingObject(j).Komment)
                    xd.WriteElementString("Street_No", BuildingObject(j).StreetNo)
                    xd.WriteElementString("Terrain_Z", di)
                    xd.WriteElementString("Heights", GebBNM.GetHeights)

                    For Each vFassade As GebäudeBNM.Fassade In GebBNM.Fassaden
                        Counter += 1
                        ' Overall percent is finished buildings plus this building's share times
                        ' facade progress. Example: 4 flagged buildings, CalcNr 2, facade 3 of 6
                        ' gives (3/6)*25 + (1/4)*100 = 37.5.
                        ElapsedTime = (Counter / max) * (100 / ObjektCount)
                        If CalcNr > 1 Then
                            ElapsedTime += ((CalcNr - 1) / ObjektCount) * 100
                        End If
                        If ElapsedTime > 100 Then ElapsedTime = 100
                        SendEventProgress(ElapsedTime)
                        SendEventMessage("Elapsed Time (s): " & BerechnungUhr.ElapsedTimeInSeconds.ToString)
                        ' Projects total runtime linearly from the elapsed time. For example, 15 s
                        ' at 37.5 % gives Math.Round(15/37.5*100) = 40 s.
                        If ElapsedTime > 0 Then SendEventMessage("Estimated Time (s): " & Math.Round((BerechnungUhr.ElapsedTimeInSeconds / ElapsedTime) * 100).ToString)

                        xd.WriteStartElement("Facade")
                        ' Select Case takes the first matching range, so boundary values go to the
                        ' earlier case: 45 is North, 135 East, 225 South and 315 West. An angle
                        ' outside 0 to 360 matches nothing and keeps the previous facade's label,
                        ' or "" for the first facade.
                        Select Case vFassade.FassadeRichtung
                            Case 0 To 45
                                CurrentFacadeDirection = Nord
                            Case 45 To 135
                                CurrentFacadeDirection = Ost
                            Case 135 To 225
                                CurrentFacadeDirection = Sued
                            Case 225 To 315
                                CurrentFacadeDirection = West
                            Case 315 To 360
                                CurrentFacadeDirection = Nord
                        End Select
                        ' These arrays hold one slot per floor, for the facade-wide maximum of
                        ' each level type and the column index where it occurs. They start at 0
                        ' value and column 0 for every facade.
                        Dim vIPMaxDL(GebBNM.StockwerkHöhen.Count - 1) As Double
                        Dim vIPMaxDSL(GebBNM.StockwerkHöhen.Count - 1) As Integer
                        Dim vIPMaxEL(GebBNM.StockwerkHöhen.Count - 1) As Double
                        Dim vIPMaxESL(GebBNM.StockwerkHöhen.Count - 1) As Integer
                        Dim vIPMaxNL(GebBNM.StockwerkHöhen.Count - 1) As Double
                        Dim vIPMaxNSL(GebBNM.StockwerkHöhen.Count - 1) As Integer
                        Dim vIPMaxDEL(GebBNM.StockwerkHöhen.Count - 1) As Double
                        Dim vIPMaxDESL(GebBNM.StockwerkHöhen.Count - 1) As Integer
                        Dim vIPMaxDENL(GebBNM.StockwerkHöhen.Count - 1) As Double
                        Dim vIPMaxDENSL(GebBNM.StockwerkHöhen.Count - 1) As Integer
                        xd.WriteElementString("Direction", CurrentFacadeDirection)
                        ' Columns are the outer loop and floors the inner one, so each column's
                        ' ColErgList gets exactly one entry per floor, in StockwerkHöhen order.
                        ' GetLeq and the LandUse lookup depend on that alignment.
                        For k As Integer = 0 To vFassade.Col.Count - 1
                            For m As Integer = 0 To GebBNM.StockwerkHöhen.Count - 1
                                ' A receiver point that lies inside any building is not
                                ' propagated. It gets an empty result instead, which keeps the
                                ' per-floor positions intact.
                                If Not InsideIrgendEinGebaude(vFassade.Col(k).x, vFassade.Col(k).y, di + GebBNM.StockwerkHöhen(m)) Then
                                    Dim Erg As IPCalcResults
                                    ' Schallausbreitungsberechnung:

                                    Erg = IPCalc(vFassade.Col(k).x, vFassade.Col(k).y, di + GebBNM.StockwerkHöhen(m), True, False)

                                    ' Each raw level is first rounded to one decimal. The Addition
                                    ' and optional integer rounding then work on that one-decimal
                                    ' value.
                                    Erg.LeqDEGes = Math.Round(Erg.LeqDEGes, 1)
                                    Erg.LeqDENGes = Math.Round(Erg.LeqDENGes, 1)
                                    Erg.LeqDGes = Math.Round(Erg.LeqDGes, 1)
                                    Erg.LeqEGes = Math.Round(Erg.LeqEGes, 1)
                                    Erg.LeqGes = Math.Round(Erg.LeqGes, 1)
                                    Erg.LeqNGes = Math.Round(Erg.LeqNGes, 1)

                                    ' Example with Addition 0 and RundenAb 0.5: 55.46 rounds to
                                    ' 55.5, whose fraction of 0.5 is at least the threshold, so
                                    ' Math.Ceiling gives 56. 55.44 becomes 55.4, and Int gives 55.
                                    ' Rounding the fraction to one decimal avoids floating-point
                                    ' residue such as 0.4999.
                                    Erg.LeqDGes = Erg.LeqDGes + Addition
                                    If SetupBNM.Runden = True Then
                                        If Math.Round(Erg.LeqDGes - Int(Erg.LeqDGes), 1) >= RundenAb Then
                                            Erg.LeqDGes = Math.Ceiling(Erg.LeqDGes)
                                        Else
                                            Erg.LeqDGes = Int(Erg.LeqDGes)
                                        End If
                                    End If
                                    ' The same add-then-threshold rounding is repeated for the
                                    ' evening, night, DE and DEN levels. LeqGes gets only the
                                    ' one-decimal rounding and no Addition.
                                    Erg.LeqEGes = Erg.LeqEGes + Addition
                                    If SetupBNM.Runden = True Then
                                        If Math.Round(Erg.LeqEGes - Int(Erg.LeqEGes), 1) >= RundenAb Then
                                            Erg.LeqEGes = Math.Ceiling(Erg.LeqEGes)
                                        Else
                                            Erg.LeqEGes = Int(Erg.LeqEGes)
                                        End If
                                    End If
                                    Erg.LeqNGes = Erg.LeqNGes + Addition
                                    If SetupBNM.Runden = True Then
                                        If Math.Round(Erg.LeqNGes - Int(Erg.LeqNGes), 1) >= RundenAb Then
                                            Erg.LeqNGes = Math.Ceiling(Erg.LeqNGes)
                                        Else
                                            Erg.LeqNGes = Int(Erg.LeqNGes)
                                        End If
                                    End If
                                    Erg.LeqDEGes = Erg.LeqDEGes + Addition
                                    If SetupBNM.Runden = True Then
                                        If Math.Round(Erg.LeqDEGes - Int(Erg.LeqDEGes), 1) >= RundenAb Then
                                            Erg.LeqDEGes = Math.Ceiling(Erg.LeqDEGes)
                                        Else
                                            Erg.LeqDEGes = Int(Erg.LeqDEGes)
                                        End If
                                    End If
                                    Erg.LeqDENGes = Erg.LeqDENGes + Addition
                                    If SetupBNM.Runden = True Then
                                        If Math.Round(Erg.LeqDENGes - Int(Erg.LeqDENGes), 1) >= RundenAb Then
                                            Erg.LeqDENGes = Math.Ceiling(Erg.LeqDENGes)
                                        Else
                                            Erg.LeqDENGes = Int(Erg.LeqDENGes)
                                        End If
                                    End If

                                    ' The stored result is the adjusted one, so the per-column
                                    ' strings from GetLeq reflect Addition and rounding.
                                    vFassade.Col(k).ColErgList.Add(Erg)
                                    ' The strict comparison means ties keep the earlier column.
                                    ' Because the maxima start at 0, a floor whose levels are all
                                    ' zero or below, or whose points all lie inside buildings,
                                    ' reports column 0 with value 0.
                                    If vIPMaxDL(m) < Erg.LeqDGes Then vIPMaxDL(m) = Erg.LeqDGes : vIPMaxDSL(m) = k
                                    If vIPMaxEL(m) < Erg.LeqEGes Then vIPMaxEL(m) = Erg.LeqEGes : vIPMaxESL(m) = k
                                    If vIPMaxNL(m) < Erg.LeqNGes Then vIPMaxNL(m) = Erg.LeqNGes : vIPMaxNSL(m) = k
                                    If vIPMaxDEL(m) < Erg.LeqDEGes Then vIPMaxDEL(m) = Erg.LeqDEGes : vIPMaxDESL(m) = k
                                    If vIPMaxDENL(m) < Erg.LeqDENGes Then vIPMaxDENL(m) = Erg.LeqDENGes : vIPMaxDENSL(m) = k
                                Else
                                    ' The placeholder result is added for a point inside a
                                    ' building. It does not take part in the maximum search.
                                    Dim Erg As New IPCalcResults
                                    vFassade.Col(k).ColErgList.Add(Erg)
                                End If
                            Next
                        Next
                        For k As Integer = 0 To vFassade.Col.Count - 1

                            xd.WriteStartElement("Col")

                            ' LandUse comes from the last entry, which belongs to the topmost
                            ' floor. That entry may be the empty placeholder when that point lies
                            ' inside a building.
                            If vFassade.Col(k).ColErgList.Count - 1 >= 0 Then xd.WriteElementString("LandUse", vFassade.Col(k).ColErgList(vFassade.Col(k).ColErgList.Count - 1).LandUse)

                            ' GetLeq returns one semicolon-terminated list per level type in the
                            ' order D, E, N, DE, DEN, as the element names below show. TrimEnd
                            ' removes the trailing separator.
                            Dim Tempvar() As String = vFassade.Col(k).GetLeq()
                            xd.WriteElementString("LeqD_n", Tempvar(0).TrimEnd(";"))
                            xd.WriteElementString("LeqE_n", Tempvar(1).TrimEnd(";"))
                            xd.WriteElementString("LeqN_n", Tempvar(2).TrimEnd(";"))
                            xd.WriteElementString("LeqDE_n", Tempvar(3).TrimEnd(";"))
                            xd.WriteElementString("LeqDEN_n", Tempvar(4).TrimEnd(";"))

                            xd.WriteElementString("XY", vFassade.Col(k).x.ToString & " " & vFassade.Col(k).y.ToString)
                            ' The column's four rectangle corners are written as "x y" pairs
                            ' separated by commas.
                            xd.WriteElementString("rect", CStr(vFassade.Col(k).r1x) & " " & CStr(vFassade.Col(k).r1y) & "," & CStr(vFassade.Col(k).r2x) & " " & CStr(vFassade.Col(k).r2y) & "," & CStr(vFassade.Col(k).r3x) & " " & CStr(vFassade.Col(k).r3y) & "," & CStr(vFassade.Col(k).r4x) & " " & CStr(vFassade.Col(k).r4y) & "")
                            Dim MaxDL As String = ""
                            Dim MaxEL As String = ""
                            Dim MaxNL As String = ""
                            Dim MaxDEL As String = ""
                            Dim MaxDENL As String = ""

                            Dim MaxDL_V As String = ""
                            Dim MaxEL_V As String = ""
                            Dim MaxNL_V As String = ""
                            Dim MaxDEL_V As String = ""
                            Dim MaxDENL_V As String = ""

                            ' Builds one entry per floor. The flag is "1" when this column holds
                            ' that floor's facade maximum, and the value string repeats that
                            ' facade maximum in every column. Example with three floors and column
                            ' 2 holding the maxima on floors 0 and 2 gives MaxD_n "1;0;1".
                            For m As Integer = 0 To GebBNM.StockwerkHöhen.Count - 1
                                If vIPMaxDSL(m) = k Then MaxDL = MaxDL & "1" Else MaxDL = MaxDL & "0"
                                MaxDL_V = MaxDL_V & vIPMaxDL(m)
                                MaxDL = MaxDL & ";"
                                MaxDL_V = MaxDL_V & ";"
                                If vIPMaxESL(m) = k Then MaxEL = MaxEL & "1" Else MaxEL = MaxEL & "0"
                                MaxEL = MaxEL & ";"
                                MaxEL_V = MaxEL_V & vIPMaxEL(m)
                                MaxEL_V = MaxEL_V & ";"
                                If vIPMaxNSL(m) = k Then MaxNL = MaxNL & "1" Else MaxNL = MaxNL & "0"
                                MaxNL = MaxNL & ";"
                                MaxNL_V = MaxNL_V & vIPMaxNL(m)
                                MaxNL_V = MaxNL_V & ";"
                                If vIPMaxDESL(m) = k Then MaxDEL = MaxDEL & "1" Else MaxDEL = MaxDEL & "0"
                                MaxDEL = MaxDEL & ";"
                                MaxDEL_V = MaxDEL_V & vIPMaxDEL(m)
                                MaxDEL_V = MaxDEL_V & ";"
                                If vIPMaxDENSL(m) = k Then MaxDENL = MaxDENL & "1" Else MaxDENL = MaxDENL & "0"
                                MaxDENL = MaxDENL & ";"
                                MaxDENL_V = MaxDENL_V & vIPMaxDENL(m)
                                MaxDENL_V = MaxDENL_V & ";"
                            Next
                            xd.WriteElementString("MaxD_n", MaxDL.TrimEnd(";"))
                            xd.WriteElementString("MaxD_V_n", MaxDL_V.TrimEnd(";"))
                            xd.WriteElementString("MaxE_n", MaxEL.TrimEnd(";"))
                            xd.WriteElementString("MaxE_V_n", MaxEL_V.TrimEnd(";"))
                            xd.WriteElementString("MaxN_n", MaxNL.TrimEnd(";"))
                            xd.WriteElementString("MaxN_V_n", MaxNL_V.TrimEnd(";"))
                            xd.WriteElementString("MaxDE_n", MaxDEL.TrimEnd(";"))
                            xd.WriteElementString("MaxDE_V_n", MaxDEL_V.TrimEnd(";"))
                            xd.WriteElementString("MaxDEN_n", MaxDENL.TrimEnd(";"))
                            xd.WriteElementString("MaxDEN_V_n", MaxDENL_V.TrimEnd(";"))

                            ' Each Col repeats its building's UID, so a column can be mapped back
                            ' without walking up to its Building element.
                            xd.WriteElementString("Building_ID", BuildingObject(j).UID)

                            xd.WriteEndElement()
                        Next
                        xd.WriteEndElement()
                    Next
                    xd.WriteEndElement()
                End If
            Next
            ' Closes BuildingNoiseMap once all flagged buildings are written.
            xd.WriteEndElement()
            xd.WriteEndDocument()
            xd.Close()
            SendEventProgress(100)
            BerechnungUhr.Stop()
            ' The measured duration is kept in milliseconds in BerechnungsZeit, while the message
            ' reports rounded seconds.
            BerechnungsZeit = BerechnungUhr.DurationInMilliSeconds
            RaiseEvent Message(Nothing, "Calculation time: " & Math.Round(BerechnungUhr.DurationInSeconds) & " s") ' Ausgabe

        Catch ex As Exception
            ' Any failure, including a partly written file, ends the run here. The exception is
            ' recorded in MessageList and is not rethrown to the caller.
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))
        Finally
            ' KalkEnde runs on both success and failure, before the culture is restored.
            KalkEnde()

            System.Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo(AltCulture)
            ' Releases the output file when an exception skipped the Close on the success path.
            If xd IsNot Nothing Then xd.Close()
        End Try
    End Sub
#End Region

End Class
