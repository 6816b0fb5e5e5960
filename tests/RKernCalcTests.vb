Imports Rechenkern

Public Class RKernCalcTests

    ' Runs the single-point calculation the way the GUI does (ParaEinstellung, Load_Calc_XML,
    ' SAOSBerechnung) on data/CalcXML_Punktquelle.xml, each text replaced by the one after it,
    ' and returns Ld per receiver and Ln per layer and receiver ("Ln Layer IP").
    Private Shared Function Rechne(ByVal ParamArray Ersetzungen() As String) As Dictionary(Of String, Double)
        Dim Ordner As String = Path.Combine(Path.GetTempPath, "rk_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Ordner)
        Dim Text As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "CalcXML_Punktquelle.xml"))
        Text = Text.Replace("ERGEBNISORDNER", Ordner)
        For i As Integer = 0 To Ersetzungen.Length - 2 Step 2
            If Ersetzungen(i) <> "" Then Text = Text.Replace(Ersetzungen(i), Ersetzungen(i + 1))
        Next
        Dim Datei As String = Path.Combine(Ordner, "CalcXML.xml")
        File.WriteAllText(Datei, Text)

        Dim rk As New RKern(Nothing)
        rk.ParaEinstellung()
        Assert.True(rk.Load_Calc_XML(Datei, False, Nothing))
        Assert.Equal(3, rk.ReceiverAnzahl)
        Assert.Equal(1, rk.PQAnzahl)
        Assert.Equal(1, rk.BuildingAnzahl)
        rk.SAOSBerechnung()

        Dim Ld As New Dictionary(Of String, Double)
        For Each Zeile As System.Data.DataRow In rk.ErgTab.ds.Ergebnisse.Rows
            Ld(CStr(Zeile("IPName"))) = CDbl(Zeile("Ld"))
            Ld("Ln " & CStr(Zeile("LayerName")) & " " & CStr(Zeile("IPName"))) = CDbl(Zeile("Ln"))
        Next
        Return Ld
    End Function

    ' Point source Lw 100 dB(A), spectrum 80/85/90/93/95/93/88/80 (63 Hz..8 kHz), 2 m high;
    ' receivers 4 m high at 50, 100 and 200 m; G = 0.5, 10 °C / 70 %, C0 = 2 dB (VBUI).
    ' By hand per octave (DIN ISO 9613-2): Lw,i - (20 lg d + 11) - alpha_i d - (As + Ar + Am) - Cmet
    ' with Cmet = 2 (1 - 60/dp): Adiv 44.99 / 51.00 / 57.02 dB, Cmet 0 / 0.8 / 1.4 dB,
    ' Agr at 500 Hz 1.04 / 1.97 / 2.30 dB; energetic sums 55.77, 48.52, 41.46 dB(A).
    <Fact>
    Public Sub Punktquelle_Freifeld_wie_von_Hand()
        Dim Ld As Dictionary(Of String, Double) = Rechne("", "")

        Assert.Equal(55.77, Ld("IP1"), 0.5)
        Assert.Equal(48.52, Ld("IP2"), 0.5)
        Assert.Equal(41.46, Ld("IP3"), 0.5)
        Assert.True(Ld("IP1") > Ld("IP2") And Ld("IP2") > Ld("IP3"))
    End Sub

    ' The same receiver at 100 m, now behind the 10 m high building (y 1040..1060).
    <Fact>
    Public Sub Gebaeude_schirmt_Empfaenger_ab()
        Dim Ld As Dictionary(Of String, Double) = Rechne("<k>1100 1000</k>", "<k>1000 1100</k>")

        Assert.True(Ld("IP2") < 48.52 - 5, "Ld hinter dem Gebäude: " & Ld("IP2"))
        Assert.Equal(55.77, Ld("IP1"), 0.5)
    End Sub

    ' A setup flag that is no boolean makes the load fail; the caller's culture must come back.
    <Fact>
    Public Sub Ladefehler_stellt_Kultur_wieder_her()
        Dim Alt As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Dim Datei As String = Path.GetTempFileName()
        File.WriteAllText(Datei, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "CalcXML_Punktquelle.xml")) _
                          .Replace("<NoiseReduction>False</NoiseReduction>", "<NoiseReduction>Ja</NoiseReduction>"))
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
        Try
            Dim rk As New RKern(Nothing)
            rk.ParaEinstellung()
            Assert.False(rk.Load_Calc_XML(Datei, False, Nothing))
            Assert.Equal("de-DE", Threading.Thread.CurrentThread.CurrentCulture.Name)
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Alt
        End Try
    End Sub

    ' Under Schall 03 (2014) the corners of a water area (ground with status 2) join the edge
    ' corners of their strips.
    <Fact>
    Public Sub Wasserecken_in_Kantenstreifen()
        Dim Datei As String = Path.GetTempFileName()
        File.WriteAllText(Datei, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "CalcXML_Punktquelle.xml")) _
                          .Replace("<Regulation_Railroad>0<", "<Regulation_Railroad>3<") _
                          .Replace("<Ground_Objects />", "<Ground_Objects><Ground><NAME>See</NAME><Layer>Wasser</Layer><G>0</G>" &
                                   "<k>1300 900,1350 900,1350 950,1300 950,1300 900</k><UID>9</UID><STATUS>2</STATUS></Ground></Ground_Objects>"))
        Dim rk As New RKern(Nothing)
        rk.ParaEinstellung()
        Assert.True(rk.Load_Calc_XML(Datei, False, Nothing))
        File.Delete(Datei)
        Dim Ecken = rk.KantenEck.SelectMany(Function(s) s.KantenEckX)
        Assert.Contains(1300.0, Ecken)
        Assert.Contains(1350.0, Ecken)
    End Sub

    ' Building noise map of a house whose south side starts with two 1 m facades, shorter than half
    ' of MinL 5: their strip, like every other, reaches from the facade to the bar width (1 m).
    <Fact>
    Public Sub Gebaeudelaermkarte_Streifen_kurzer_Fassaden()
        Dim Datei As String = Path.GetTempFileName(), BNM As String = Datei & ".BNM"
        File.WriteAllText(Datei, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "CalcXML_Punktquelle.xml")) _
                          .Replace("<MinL>1<", "<MinL>5<").Replace("<Path />", "<Path>" & BNM & "</Path>").Replace("<EZ>0</EZ>", "<EZ>0</EZ><GLK>1</GLK>") _
                          .Replace("980 1040,1020 1040,", "980 1040,981 1040,982 1040,1020 1040,"))
        Dim rk As New RKern(Nothing)
        rk.ParaEinstellung()
        Assert.True(rk.Load_Calc_XML(Datei, False, Nothing))
        rk.CalcGebLK()
        Dim Karte = System.Xml.Linq.XElement.Load(BNM)
        File.Delete(Datei) : File.Delete(BNM)
        Dim Ecken = Karte.Descendants("rect").SelectMany(Function(r) r.Value.Split(","c)).Select(Function(p) p.Split(" "c).Select(Function(z) Val(z)).ToArray)
        Assert.All(Ecken, Sub(e) Assert.True(e(0) >= 979 And e(0) <= 1021 And e(1) >= 1039 And e(1) <= 1061, e(0) & " " & e(1)))
        ' The run's own point (the first) lies on the run, not on the long facade after it.
        Assert.InRange(Val(Karte.Descendants("XY").First.Value), 980, 982)
    End Sub

    ' The same house with one receiver per facade: the long facade after the run of short ones
    ' gets its midpoint once, not also in the pass that places the run.
    <Fact>
    Public Sub Gebaeudelaermkarte_ein_Punkt_je_Fassade_nach_kurzen_Fassaden()
        Dim Datei As String = Path.GetTempFileName(), BNM As String = Datei & ".BNM"
        File.WriteAllText(Datei, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "CalcXML_Punktquelle.xml")) _
                          .Replace("<MinL>1<", "<MinL>5<").Replace("<Path />", "<Path>" & BNM & "</Path>").Replace("<EZ>0</EZ>", "<EZ>0</EZ><GLK>1</GLK>") _
                          .Replace("<One_Point_per_Facade>False<", "<One_Point_per_Facade>True<").Replace("980 1040,1020 1040,", "980 1040,981 1040,982 1040,1020 1040,"))
        Dim rk As New RKern(Nothing)
        rk.ParaEinstellung()
        Assert.True(rk.Load_Calc_XML(Datei, False, Nothing))
        rk.CalcGebLK()
        Dim Punkte = System.Xml.Linq.XElement.Load(BNM).Descendants("XY").Select(Function(p) p.Value).ToList
        File.Delete(Datei) : File.Delete(BNM)
        Assert.Equal(Punkte.Distinct.Count, Punkte.Count)
    End Sub

    ' The ground profile of an NMPB path starts at the source (distance 0) and goes on in tenths
    ' of the path to the receiver.
    <Fact>
    Public Sub NMPB_Gelaendeprofil_beginnt_an_der_Quelle()
        Dim rk As New RKern(Nothing)
        rk.ParaEinstellung()
        Dim Werte() As Object = {200.0, 1000.0, 1000.0, 1200.0, 1000.0, New Double(11) {}, New Double(11) {}, 0}
        GetType(RKern).GetMethod("BestimmeHmStpNMPB", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(rk, Werte)
        Dim Abstand() As Double = Werte(5)
        Assert.Equal(10, Werte(7))
        Assert.Equal({0.0, 20.0, 40.0, 200.0}, {Abstand(0), Abstand(1), Abstand(2), Abstand(10)})
    End Sub

    ' A rail track beside a 3D reflector wall: the same house, outlined from another corner, leaves
    ' the track's levels as they are (the reflection was turned at the house's first edge).
    <Fact>
    Public Sub Schiene_Reflexion_an_3D_Reflektor_unabhaengig_vom_Haus()
        Dim Gleis As String = "<RailS><Comment>Gleis</Comment><GROUP>Gruppe</GROUP><Layer>Schiene</Layer><UID>2</UID><STATUS>0</STATUS>" &
            "<Z1_Rel>0</Z1_Rel><LME_D>70</LME_D><LME_E>70</LME_E><LME_N>70</LME_N><k>1050 960,1250 960</k></RailS></Source_Objects>"
        Dim Wand As String = "<Reflector3D_Objects><Reflector3D><NAME>Wand</NAME><Layer>Reflektoren</Layer><Z_IS_ABS>0</Z_IS_ABS><RL_TOP>1</RL_TOP><RL_DOWN>1</RL_DOWN>" &
            "<k>1080 950 0,1220 950 0,1220 950 6,1080 950 6</k><UID>5</UID><STATUS>0</STATUS></Reflector3D></Reflector3D_Objects>"
        Dim Ln = {"980 1040,1020 1040,1020 1060,980 1060,980 1040", "1020 1040,1020 1060,980 1060,980 1040,1020 1040"}.Select(
            Function(Haus) Rechne("<RefZahl>0<", "<RefZahl>1<", "</Source_Objects>", Gleis, "<Reflector3D_Objects />", Wand,
                                  "980 1040,1020 1040,1020 1060,980 1060,980 1040", Haus)).ToArray
        For Each IP As String In {"IP1", "IP2", "IP3"}
            Assert.Equal(Ln(0)("Ln Schiene " & IP), Ln(1)("Ln Schiene " & IP), 3)
        Next
    End Sub

    ' A road under the crown of a tree row (a screen with a crown) gets the same levels whether the
    ' tree row is the first or the third screen.
    <Fact>
    Public Sub Strasse_unter_Baumkrone_unabhaengig_von_Schirmreihenfolge()
        Dim Strasse As String = "<RoadS><Comment>Strasse</Comment><GROUP>Gruppe</GROUP><Layer>Strasse</Layer><UID>2</UID><STATUS>0</STATUS>" &
            "<SCS>0</SCS><Z1_Rel>0</Z1_Rel><LME_D>70</LME_D><LME_E>70</LME_E><LME_N>70</LME_N><k>1050 1090,1200 1090</k></RoadS></Source_Objects>"
        Dim Baeume As String = "<Screen><NAME>Baumreihe</NAME><Layer>Schirme</Layer><RL_L>1</RL_L><RL_R>1</RL_R><Crown_Type>1</Crown_Type><Crown_Vert>4</Crown_Vert>" &
            "<Crown_Hor>45</Crown_Hor><Z1_Rel>12</Z1_Rel><k>1300 1050,1000 1050</k><UID>7</UID><STATUS>0</STATUS></Screen>"
        Dim Wand As String = "<Screen><NAME>Wand</NAME><Layer>Schirme</Layer><RL_L>1</RL_L><RL_R>1</RL_R><Z1_Rel>3</Z1_Rel><k>1500 1500,1510 1500</k><UID>8</UID><STATUS>0</STATUS></Screen>"
        Dim Ln = {Baeume & Wand & Wand, Wand & Wand & Baeume}.Select(
            Function(Schirme) Rechne("</Source_Objects>", Strasse, "<ScreenObjects />", "<ScreenObjects>" & Schirme & "</ScreenObjects>")).ToArray
        For Each IP As String In {"IP1", "IP2", "IP3"}
            Assert.Equal(Ln(0)("Ln Strasse " & IP), Ln(1)("Ln Strasse " & IP), 3)
        Next
    End Sub

End Class
