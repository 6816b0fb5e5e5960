''' <summary>
''' Setup: Öffnen mit den Projektwerten, Meteorologie (C0 je 10°-Sektor), Kacheln, Bezugszeiten,
''' Farbpaletten und die Zahlenfelder des Dialogs.
''' </summary>
Partial Class Setup

    ''' <summary>
    ''' Unterschied der Pegel bei Mit- und Gegenwind in dB: ohne jeden Mitwind wird C0 so groß.
    ''' </summary>
    Private Const AbstandGegenwind_dB As Double = 10.0
    ''' <summary>
    ''' Arbeitskopien der C0-Tabellen (0 = Tag, 1 = Abend, 2 = Nacht, je 36 Sektoren), erst OK
    ''' schreibt sie ins Projekt.
    ''' </summary>
    Private _C0Direkt()() As Double
    ''' <summary>
    ''' Working copies of the C0 values computed from the wind statistics. BtnCalcC0 fills them, and
    ''' only ÜbernehmeC0 copies them into _TempSetup.
    ''' </summary>
    Private _C0Wind()() As Double
    ''' <summary>
    ''' True while C0Grid holds the direct values. ZeigeC0 and ÜbernehmeC0 then read the grid back
    ''' into _C0Direkt before overwriting it, so edits made in the grid are kept.
    ''' </summary>
    Private _C0DirektGezeigt As Boolean
    ''' <summary>
    ''' Guards ÜbernehmeProjekt. On the first show both Load and VisibleChanged fire, and only the
    ''' first of them takes the project values. Hiding the dialog clears the flag so the next show
    ''' reloads.
    ''' </summary>
    Private _Geöffnet As Boolean

#Region "Öffnen"

    ''' <summary>
    ''' On the first show VisibleChanged calls ÜbernehmeProjekt as well. The _Geöffnet flag turns
    ''' the second call into a no-op.
    ''' </summary>
    Private Sub Setup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ÜbernehmeProjekt()
    End Sub

    ''' <summary>
    ''' ShowDialog zeigt dieselbe Instanz mehrfach; jedes Öffnen nimmt den Stand des Projekts.
    ''' </summary>
    Private Sub Setup_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Visible Then
            ÜbernehmeProjekt()
        Else
            ' Cleared on hide, so the next ShowDialog on this instance takes the project state
            ' again instead of showing stale edits.
            _Geöffnet = False
        End If
    End Sub

    Private Sub ÜbernehmeProjekt()
        If _Geöffnet Then Exit Sub
        _Geöffnet = True
        _TempSetup = Module1.ProjSetup

        ' Both lists are cleared first because the same instance is reopened, and adding again
        ' would duplicate the palette names.
        GebLK_Palette.Items.Clear()
        VGrid_Palette.Items.Clear()
        If Not IsNothing(Form1.FarbDefinitionLK) Then
            For Each Name As String In Form1.FarbDefinitionLK.myDef.Keys
                GebLK_Palette.Items.Add(Name)
                VGrid_Palette.Items.Add(Name)
            Next
        End If

        ' Set while the controls are filled, so the CheckedChanged and ValueChanged handlers
        ' ignore the events raised by these assignments. It must be cleared before SetzeFreigaben
        ' and the first user input.
        InitSetupFlag = True
        _TempSetup.RefreshSetupForm()
        ' Es gilt die Art, die MeteorologieClass.Item zuerst nimmt.
        With _TempSetup.Meteorologie
            If .C0_Konstant Then
                RBtnKonstant.Checked = True
            ElseIf .C0_direkt Then
                RBtnDirekt.Checked = True
            Else
                RBtnWindStatistik.Checked = True
            End If
            ' Clone gives the dialog its own arrays, so grid edits and BtnCalcC0 change only these
            ' copies until OK.
            _C0Direkt = New Double()() {.C0_10_D_direkt.Clone, .C0_10_E_direkt.Clone, .C0_10_N_direkt.Clone}
            _C0Wind = New Double()() {.C0_10_D.Clone, .C0_10_E.Clone, .C0_10_N.Clone}
        End With
        Label29.BackColor = ZeitFarbe(Times.DAY)
        Label30.BackColor = ZeitFarbe(Times.EVENING)
        Label31.BackColor = ZeitFarbe(Times.NIGHT)
        ' Reset before the first ZeigeC0, so the grid's old contents from an earlier opening are
        ' not read into the fresh copies.
        _C0DirektGezeigt = False
        ZeigeC0()
        InitSetupFlag = False

        ' Runs after the radio buttons and check boxes are set, so the enabled states match the
        ' loaded project.
        SetzeFreigaben()
        ZeigeKachelInfo()
    End Sub

    Private Sub SetzeFreigaben()
        AnzKachelnH.Enabled = UseTiles.Checked
        AnzKachelnV.Enabled = UseTiles.Checked
        ' Agr nach Gleichung (10) der ISO 9613-2 braucht keinen Bodenfaktor G.
        DefaultG.Enabled = Not Chk_GL10Flag.Checked
        ' Only the SCHALL03_12 entry enables this field. The check compares the combo text with
        ' the enum member's name.
        NumericUpDown3.Enabled = (CmbRailroad.Text = RailRoad.SCHALL03_12.ToString)
        GroupBox6.Enabled = UseCustomReferenceTimes.Checked
        C0_Konst_Val.Enabled = RBtnKonstant.Checked
        C0_Konst_Val_E.Enabled = RBtnKonstant.Checked
        C0_Konst_Val_N.Enabled = RBtnKonstant.Checked
        WindStatistic.Enabled = RBtnWindStatistik.Checked
        BtnCalcC0.Enabled = RBtnWindStatistik.Checked
        UseDayFactors.Enabled = RBtnWindStatistik.Checked
        ' Only the direct mode may be edited. In the other two modes the grid shows computed or
        ' constant values that would be overwritten anyway.
        C0Grid.ReadOnly = Not RBtnDirekt.Checked
    End Sub

    Private Sub Freigabe_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseTiles.CheckedChanged, Chk_GL10Flag.CheckedChanged, _
        CmbRailroad.SelectedIndexChanged, UseCustomReferenceTimes.CheckedChanged
        ' The tile info is refreshed too, because UseTiles also changes whether the tile fields
        ' are active.
        SetzeFreigaben()
        ZeigeKachelInfo()
    End Sub

    ''' <summary>
    ''' Wie in den Editoren: die Kommataste gibt den Dezimalpunkt.
    ''' </summary>
    Private Sub Zahl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AdditionGebLK.KeyDown, BasicH.KeyDown, _
        C0_Konst_Val.KeyDown, C0_Konst_Val_E.KeyDown, C0_Konst_Val_N.KeyDown, DbTolerance.KeyDown, DefaultG.KeyDown, Delta_l.KeyDown, _
        Distance.KeyDown, GridH.KeyDown, GridWidth.KeyDown, Interpolation_from.KeyDown, Interpolation_to.KeyDown, LminP.KeyDown, _
        OffsetX.KeyDown, OffsetY.KeyDown, RundenAb.KeyDown, TimePenalty_D.KeyDown, TimePenalty_E.KeyDown, TimePenalty_N.KeyDown, _
        hEG.KeyDown, hOG.KeyDown, minL.KeyDown
        ' Both the main comma key and the numpad decimal key are replaced. SuppressKeyPress drops
        ' the original character, and SendKeys types a point in its place.
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    Private Sub cmbView_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbView.SelectedIndexChanged
        If cmbView.SelectedIndex < 0 Then Exit Sub
        ' The view's extent is copied into the grid fields rounded to whole metres, and the tile
        ' info is recomputed for the new extent.
        Dim Ext As Extent_Struct = _TempSetup.ViewList.Item(cmbView.SelectedItem).Extent
        XMin.Text = Math.Round(Ext.XMin, 0)
        XMax.Text = Math.Round(Ext.XMax, 0)
        YMin.Text = Math.Round(Ext.YMin, 0)
        YMax.Text = Math.Round(Ext.YMax, 0)
        ZeigeKachelInfo()
    End Sub

#End Region

#Region "Kacheln"

    Private Sub AnzKacheln_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AnzKachelnH.ValueChanged, AnzKachelnV.ValueChanged
        ZeigeKachelInfo()
    End Sub

    ''' <summary>
    ''' Größe einer Kachel aus dem Raster der Seite "Grid" (SetupClass.SetKacheln teilt ebenso).
    ''' </summary>
    Private Sub ZeigeKachelInfo()
        ' Val reads the text fields, so non-numeric text counts as 0. For example, X from 0 to
        ' 1000 with 4 tiles and Y from 0 to 600 with 3 tiles gives 250 m x 200 m = 0.05 km².
        Dim Breite As Double = (Val(XMax.Text) - Val(XMin.Text)) / AnzKachelnH.Value
        Dim Höhe As Double = (Val(YMax.Text) - Val(YMin.Text)) / AnzKachelnV.Value
        Dim Größe As String = Math.Round(Breite, 1) & " m x " & Math.Round(Höhe, 1) & " m = " & Math.Round(Breite * Höhe / 1000000.0, 3) & " km²"
        If Module1.Sprache = Sprachen.deutsch Then
            TBoxInfo.Text = AnzKachelnH.Value * AnzKachelnV.Value & " Kacheln zu " & Größe
        Else
            TBoxInfo.Text = AnzKachelnH.Value * AnzKachelnV.Value & " tiles of " & Größe
        End If
    End Sub

#End Region

#Region "Meteorologie"

    Private Sub C0Art_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBtnDirekt.CheckedChanged, _
        RBtnKonstant.CheckedChanged, RBtnWindStatistik.CheckedChanged
        ' Beim Umschalten feuert der alte und der neue Knopf; gezeigt wird einmal, beim neuen.
        If InitSetupFlag OrElse IsNothing(_C0Direkt) OrElse Not CType(sender, RadioButton).Checked Then Exit Sub
        ZeigeC0()
        SetzeFreigaben()
    End Sub

    Private Sub C0_Konst_Val_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles C0_Konst_Val.ValueChanged, _
        C0_Konst_Val_E.ValueChanged, C0_Konst_Val_N.ValueChanged
        ' The constants appear in the grid only in constant mode. In the other modes a change
        ' waits until the mode is selected.
        If InitSetupFlag OrElse IsNothing(_C0Direkt) OrElse Not RBtnKonstant.Checked Then Exit Sub
        ZeigeC0()
    End Sub

    ''' <summary>
    ''' C0Grid zeigt die C0-Werte der gewählten Art: direkt (bearbeitbar), aus der Windstatistik
    ''' oder konstant. Vorher bearbeitete Direktwerte gehen in die Arbeitskopie.
    ''' </summary>
    Private Sub ZeigeC0()
        ' If the grid showed direct values, they are saved first. Otherwise switching to the wind
        ' or constant view would lose unsaved edits.
        If _C0DirektGezeigt Then LeseC0Grid(_C0Direkt)
        _C0DirektGezeigt = RBtnDirekt.Checked
        ' The grid needs a sector column plus one column each for day, evening and night. Rows
        ' beyond 36 are ignored, and missing rows are skipped.
        If C0Grid.Columns.Count < 4 Then Exit Sub
        ' Constant mode shows the same three values in every one of the 36 sectors.
        Dim Konstant() As Double = {C0_Konst_Val.Value, C0_Konst_Val_E.Value, C0_Konst_Val_N.Value}
        For i As Integer = 0 To Math.Min(36, C0Grid.Rows.Count) - 1
            For Zeit As Integer = 0 To 2
                If RBtnDirekt.Checked Then
                    C0Grid.Rows(i).Cells(Zeit + 1).Value = _C0Direkt(Zeit)(i)
                ElseIf RBtnKonstant.Checked Then
                    C0Grid.Rows(i).Cells(Zeit + 1).Value = Konstant(Zeit)
                Else
                    C0Grid.Rows(i).Cells(Zeit + 1).Value = _C0Wind(Zeit)(i)
                End If
            Next
        Next
        PictureBox1.Refresh()
    End Sub

    Private Sub LeseC0Grid(ByVal C0()() As Double)
        If C0Grid.Columns.Count < 4 Then Exit Sub
        For i As Integer = 0 To Math.Min(36, C0Grid.Rows.Count) - 1
            For Zeit As Integer = 0 To 2
                ' Val turns an empty or non-numeric cell into 0, so such cells store C0 = 0 for
                ' that sector and time.
                C0(Zeit)(i) = Val(C0Grid.Rows(i).Cells(Zeit + 1).Value)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Für OK (vor GetChangesInSetup, das C0Grid als Direktwerte liest): C0Grid bekommt die
    ''' Direktwerte zurück, die berechneten Werte der Windstatistik gehen ins Projekt.
    ''' </summary>
    Private Sub ÜbernehmeC0()
        ' Nothing has been loaded yet if the dialog never took the project, so there is nothing to
        ' transfer.
        If IsNothing(_C0Direkt) Then Exit Sub
        If _C0DirektGezeigt Then LeseC0Grid(_C0Direkt)
        For i As Integer = 0 To Math.Min(36, C0Grid.Rows.Count) - 1
            For Zeit As Integer = 0 To 2
                ' Whatever mode is shown, the grid gets the direct values back, because
                ' GetChangesInSetup reads C0Grid as the direct table.
                C0Grid.Rows(i).Cells(Zeit + 1).Value = _C0Direkt(Zeit)(i)
            Next
        Next
        ' Matches the flag to the grid, which now holds direct values.
        _C0DirektGezeigt = True
        ' CopyTo writes into the existing arrays of _TempSetup from index 0 instead of replacing
        ' them.
        _C0Wind(0).CopyTo(_TempSetup.Meteorologie.C0_10_D, 0)
        _C0Wind(1).CopyTo(_TempSetup.Meteorologie.C0_10_E, 0)
        _C0Wind(2).CopyTo(_TempSetup.Meteorologie.C0_10_N, 0)
    End Sub

    ''' <summary>
    ''' C0 je 10°-Sektor aus der Windstatistik (12 Sektoren zu 30°, Häufigkeiten Tag/Abend/Nacht,
    ''' dazu die Calme). Der Sektorwinkel ist wie im Rechenkern die Richtung vom Immissionsort zur
    ''' Quelle; Mitwind herrscht, wenn der Wind aus dieser Richtung ±45° kommt (ISO 9613-2), Calme
    ''' zählt als Mitwind. Mit dem Mitwindanteil p ist C0 = -10 lg(p + (1 - p) 10^(-ΔL/10)).
    ''' </summary>
    Private Sub BtnCalcC0_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnCalcC0.Click
        ' The wind table needs a direction column plus three frequency columns. Without the
        ' working copies there is nothing to fill.
        If IsNothing(_C0Wind) OrElse WindStatistic.Columns.Count < 4 Then Exit Sub
        Dim Calme() As Double = {_TempSetup.Meteorologie.Calme_D, _TempSetup.Meteorologie.Calme_E, _TempSetup.Meteorologie.Calme_N}
        For Zeit As Integer = 0 To 2
            ' With UseDayFactors checked, evening and night are also computed from the day column
            ' and the day calm.
            Dim Spalte As Integer = If(UseDayFactors.Checked, 0, Zeit)
            Dim Häufigkeit(11) As Double
            ' Calm counts in the total. Rows missing from a short table leave their frequency at
            ' 0.
            Dim Summe As Double = Calme(Spalte)
            For k As Integer = 0 To Math.Min(12, WindStatistic.Rows.Count) - 1
                Häufigkeit(k) = Val(WindStatistic.Rows(k).Cells(Spalte + 1).Value)
                Summe += Häufigkeit(k)
            Next
            For i As Integer = 0 To 35
                _C0Wind(Zeit)(i) = 0
                ' If all frequencies are zero, every C0 for this time stays 0.
                If Summe <= 0 Then Continue For
                Dim Mitwind As Double = Calme(Spalte)
                For k As Integer = 0 To 11
                    ' Überdeckung des Sektors k (30k ± 15°) mit der Sektormitte 10i + 5 ± 45°, als
                    ' Anteil des Sektors.
                    Dim Abstand As Double = Math.Abs(((30 * k - 10 * i - 5) Mod 360 + 540) Mod 360 - 180)
                    ' This is the overlap of the wind sector, at distance ±15, with the ±45
                    ' window, divided by 30. A distance of 5 gives 1 (full sector), 50 gives 1/3,
                    ' and 60 or more gives 0.
                    Mitwind += Häufigkeit(k) * Math.Max(0, Math.Min(Abstand + 15, 45) - Math.Max(Abstand - 15, -45)) / 30
                Next
                ' Capped at 1 so the logarithm never sees more than the full share.
                Dim p As Double = Math.Min(1, Mitwind / Summe)
                ' The result ranges from 0 to AbstandGegenwind_dB. For example, p = 1 gives 0, p =
                ' 0 gives 10, and p = 0.5 gives -10 lg 0.55 ≈ 2.6.
                _C0Wind(Zeit)(i) = Math.Round(-10 * Math.Log10(p + (1 - p) * 10 ^ (-AbstandGegenwind_dB / 10)), 2)
            Next
        Next
        ZeigeC0()
    End Sub

    Private Sub C0Grid_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles C0Grid.CellEnter
        ' The row just entered becomes the highlighted sector of the wind rose.
        C0CellFlag = e.RowIndex
        PictureBox1.Refresh()
    End Sub

    Private Sub Grid_RowLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles C0Grid.RowLeave, WindStatistic.RowLeave
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Strg+V oder Einfg fügt Zeilen mit Tabulatoren (etwa aus Excel) ab der aktuellen Zelle ein.
    ''' </summary>
    Private Sub Grid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles C0Grid.KeyDown, WindStatistic.KeyDown
        Dim dgv As DataGridView = sender
        ' And and Or evaluate both sides here. The condition holds for Ctrl+V or for Insert alone.
        If Not ((e.Control And e.KeyCode = Keys.V) Or e.KeyCode = Keys.Insert) Then Exit Sub
        If dgv.ReadOnly OrElse IsNothing(dgv.CurrentCell) Then Exit Sub
        ' Trim removes the trailing line break, so the split does not produce an empty last row.
        ' Removing CR leaves LF as the only row separator.
        Dim Zeilen() As String = Clipboard.GetText.Trim.Replace(vbCr, "").Split(vbLf)
        For z As Integer = 0 To Zeilen.Length - 1
            Dim Zeile As Integer = dgv.CurrentCell.RowIndex + z
            ' Rows and columns that would fall outside the grid are dropped, not appended.
            If Zeile >= dgv.Rows.Count Then Exit For
            Dim Zellen() As String = Zeilen(z).Split(vbTab)
            For s As Integer = 0 To Zellen.Length - 1
                Dim Spalte As Integer = dgv.CurrentCell.ColumnIndex + s
                If Spalte >= dgv.Columns.Count Then Exit For
                ' Commas become points so Val reads German decimals. Text that is not a number
                ' becomes 0, and read-only columns such as the sector column keep their values.
                If Not dgv.Columns(Spalte).ReadOnly Then dgv.Rows(Zeile).Cells(Spalte).Value = Val(Zellen(s).Replace(",", "."))
            Next
        Next
        ' Handled stops the grid from processing Insert or Ctrl+V itself after the paste.
        e.Handled = True
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Windrose: Häufigkeiten der Windstatistik als Sektoren, C0 aus C0Grid als Linien für
    ''' Tag/Abend/Nacht, der gewählte Sektor (C0CellFlag) markiert. Norden oben, im Uhrzeigersinn.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim g As Graphics = e.Graphics
        Dim cx As Single = PictureBox1.Width / 2, cy As Single = PictureBox1.Height / 2
        ' The 12-pixel margin leaves room for the "N" label above the circle.
        Dim r As Single = Math.Min(cx, cy) - 12
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.DrawEllipse(Pens.Gray, cx - r, cy - r, 2 * r, 2 * r)
        g.DrawString("N", Font, Brushes.Black, cx - 5, 0)

        If RBtnWindStatistik.Checked AndAlso WindStatistic.Columns.Count >= 4 Then
            Dim Max As Double = 0
            For Each Zeile As DataGridViewRow In WindStatistic.Rows
                ' Only the day column (cell 1) is drawn and used for scaling, so the longest day
                ' sector reaches the circle.
                Max = Math.Max(Max, Val(Zeile.Cells(1).Value))
            Next
            If Max > 0 Then
                For Each Zeile As DataGridViewRow In WindStatistic.Rows
                    Dim rs As Single = r * Val(Zeile.Cells(1).Value) / Max
                    ' GDI+ angles run clockwise from east. -105 + 30k centres sector k at 30k
                    ' degrees clockwise from north, so sector 0 covers north ±15 degrees.
                    If rs > 0 Then g.FillPie(Brushes.LightSteelBlue, cx - rs, cy - rs, 2 * rs, 2 * rs, CSng(-105 + 30 * Zeile.Index), 30)
                Next
            End If
        End If

        ' The C0 lines need all 36 sectors. With fewer rows only the circle and the wind sectors
        ' are drawn.
        If C0Grid.Columns.Count < 4 OrElse C0Grid.Rows.Count < 36 Then Exit Sub
        Dim MaxC0 As Double = 0
        For i As Integer = 0 To 35
            For Zeit As Integer = 1 To 3
                MaxC0 = Math.Max(MaxC0, Val(C0Grid.Rows(i).Cells(Zeit).Value))
            Next
        Next
        If C0CellFlag >= 0 AndAlso C0CellFlag < 36 Then
            ' Sector i starts at north plus 10i degrees and spans 10 degrees, matching the table's
            ' 10i + 5 centre.
            g.FillPie(Brushes.LightGray, cx - r, cy - r, 2 * r, 2 * r, CSng(-90 + 10 * C0CellFlag), 10)
        End If
        If MaxC0 <= 0 Then Exit Sub
        For Zeit As Integer = 0 To 2
            Dim Punkte(35) As PointF
            For i As Integer = 0 To 35
                Dim rc As Double = r * Val(C0Grid.Rows(i).Cells(Zeit + 1).Value) / MaxC0
                ' Each point sits at the sector centre (i + 0.5) × 10 degrees. Sine for x and
                ' negative cosine for y put north up and turn clockwise. The radius is C0 relative
                ' to the largest value of all three times.
                Punkte(i) = New PointF(cx + rc * Math.Sin((i + 0.5) * Math.PI / 18), cy - rc * Math.Cos((i + 0.5) * Math.PI / 18))
            Next
            Using Stift As New Pen(ZeitFarbe(Zeit), 2)
                g.DrawPolygon(Stift, Punkte)
            End Using
        Next
    End Sub

#End Region

#Region "Bezugszeit"

    ''' <summary>
    ''' TA Lärm: der Tag (6 bis 22 Uhr, 16 h) ohne die Ruhezeit.
    ''' </summary>
    Private Sub Time_TALaerm_RZ_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Time_TALaerm_RZ.ValueChanged
        ' Example: 3 h of rest time leaves a 13 h day. The value is never set below the control's
        ' minimum.
        Time_TALaerm_D.Value = Math.Max(Time_TALaerm_D.Minimum, 16 - Time_TALaerm_RZ.Value)
    End Sub

    Private Function ZeitFarbe(ByVal Zeit As Times) As Color
        Select Case Zeit
            Case Times.DAY : Return Color.Gold
            Case Times.EVENING : Return Color.DarkOrange
            Case Times.NIGHT : Return Color.SteelBlue
        End Select
        ' Any value other than day, evening and night is drawn white.
        Return Color.White
    End Function

    ''' <summary>
    ''' Stunde 0..23 unter dem Punkt, als 24-Stunden-Uhr (0 Uhr oben, im Uhrzeigersinn); -1
    ''' außerhalb des Kreises.
    ''' </summary>
    Private Function StundeBei(ByVal x As Integer, ByVal y As Integer) As Integer
        Dim dx As Double = x - PictureBox2.Width / 2, dy As Double = y - PictureBox2.Height / 2
        ' Uses the same radius as PictureBox2_Paint, so -1 is returned exactly outside the drawn
        ' clock.
        If Math.Sqrt(dx * dx + dy * dy) > Math.Min(PictureBox2.Width, PictureBox2.Height) / 2 - 10 Then Return -1
        ' Atan2(dx, -dy) measures clockwise from straight up. A point directly right of centre
        ' gives 90 degrees, which is hour 6, and 15 degrees make one hour.
        Dim Winkel As Double = Math.Atan2(dx, -dy) * 180 / Math.PI
        If Winkel < 0 Then Winkel += 360
        ' The Min keeps a rounding result of exactly 360 degrees from giving hour 24.
        Return Math.Min(23, Int(Winkel / 15))
    End Function

    ''' <summary>
    ''' Die Bezugszeit jeder Stunde (_TimeDef) als Uhr; die Stunde unter der Maus ist umrandet.
    ''' </summary>
    Private Sub PictureBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        If IsNothing(_TimeDef) Then Exit Sub
        Dim g As Graphics = e.Graphics
        Dim r As Single = Math.Min(PictureBox2.Width, PictureBox2.Height) / 2 - 10
        Dim cx As Single = PictureBox2.Width / 2, cy As Single = PictureBox2.Height / 2
        ' _mx and _my hold the last mouse position that changed the hovered hour. That hour is
        ' outlined in red.
        Dim Maus As Integer = StundeBei(_mx, _my)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' At most 24 entries are drawn, even if _TimeDef holds more.
        For h As Integer = 0 To Math.Min(24, _TimeDef.Count) - 1
            Using Pinsel As New SolidBrush(ZeitFarbe(_TimeDef(h)))
                g.FillPie(Pinsel, cx - r, cy - r, 2 * r, 2 * r, -90 + 15 * h, 15)
            End Using
            g.DrawPie(If(h = Maus, Pens.Red, Pens.Gray), cx - r, cy - r, 2 * r, 2 * r, -90 + 15 * h, 15)
            Dim w As Double = (h + 0.5) * Math.PI / 12
            g.DrawString(h.ToString, Font, Brushes.Black, CSng(cx + 0.8 * r * Math.Sin(w) - 7), CSng(cy - 0.8 * r * Math.Cos(w) - 6))
        Next
    End Sub

    Private Sub PictureBox2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseMove
        ' Repaints only when the hour under the pointer changes, not on every pixel of movement.
        If StundeBei(e.X, e.Y) = StundeBei(_mx, _my) Then Exit Sub
        _mx = e.X
        _my = e.Y
        PictureBox2.Refresh()
    End Sub

    ''' <summary>
    ''' Doppelklick auf eine Stunde schaltet sie weiter: Tag, Abend, Nacht, Tag.
    ''' </summary>
    Private Sub PictureBox2_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseDoubleClick
        Dim h As Integer = StundeBei(e.X, e.Y)
        If h < 0 OrElse IsNothing(_TimeDef) OrElse h >= _TimeDef.Count Then Exit Sub
        ' Mod 3 cycles the stored value through 0, 1 and 2 and back to 0.
        _TimeDef(h) = (_TimeDef(h) + 1) Mod 3
        PictureBox2.Refresh()
    End Sub

#End Region

#Region "Farbpaletten"

    Private Sub GebLK_Palette_Focus(ByVal sender As Object, ByVal e As System.EventArgs) Handles GebLK_Palette.GotFocus, GebLK_Palette.MouseEnter
        ' PictureBox3 paints the palette only while this flag is set, so the preview appears only
        ' while the list has focus or the mouse is over it.
        picFocus = True
        PictureBox3.Refresh()
    End Sub

    Private Sub GebLK_Palette_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GebLK_Palette.LostFocus, GebLK_Palette.MouseLeave
        picFocus = False
        PictureBox3.Refresh()
    End Sub

    Private Sub VGrid_Palette_Focus(ByVal sender As Object, ByVal e As System.EventArgs) Handles VGrid_Palette.GotFocus, VGrid_Palette.MouseEnter
        picFocus2 = True
        PictureBox4.Refresh()
    End Sub

    Private Sub VGrid_Palette_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles VGrid_Palette.LostFocus, VGrid_Palette.MouseLeave
        picFocus2 = False
        PictureBox4.Refresh()
    End Sub

    Private Sub Palette_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GebLK_Palette.SelectedIndexChanged, VGrid_Palette.SelectedIndexChanged
        PictureBox3.Refresh()
        ' Both lists share this handler, so both previews are redrawn. Each one paints only if its
        ' own flag is set.
        PictureBox4.Refresh()
    End Sub

    Private Sub PictureBox3_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox3.Paint
        If picFocus Then ZeichnePalette(e.Graphics, GebLK_Palette.Text)
    End Sub

    Private Sub PictureBox4_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox4.Paint
        If picFocus2 Then ZeichnePalette(e.Graphics, VGrid_Palette.Text)
    End Sub

    ''' <summary>
    ''' Malt die Farbpalette des Namens wie die Legende in Form1.
    ''' </summary>
    Private Sub ZeichnePalette(ByVal g As Graphics, ByVal Name As String)
        ' Unknown names, such as free text typed into the combo, and palettes without colours draw
        ' nothing.
        If IsNothing(Form1.FarbDefinitionLK) OrElse Not Form1.FarbDefinitionLK.myDef.ContainsKey(Name) Then Exit Sub
        If Form1.FarbDefinitionLK.myDef.Item(Name).ColorDef.Count = 0 Then Exit Sub
        ' Using disposes the bitmap after drawing, since a new one is fetched on every paint.
        Using Bild As Bitmap = Form1.FarbDefinitionLK.myDef.Item(Name).GetPaletteGraphik
            g.DrawImage(Bild, 1, 1)
        End Using
    End Sub

#End Region

End Class
