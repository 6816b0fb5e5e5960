''' <summary>
''' Die Projekteinstellungen des Programms (Module1.ProjSetup): SetupClass und der Abgleich mit dem
''' Dialog Setup. RefreshSetupForm trägt die Werte in den Dialog ein, GetChangesInSetup übernimmt
''' die Eingaben des Dialogs.
''' </summary>
Public Class SetupClass2
    Inherits SetupClass

    ''' <summary>
    ''' Copies every settings section (General, Raster, Kacheln, Meteorologie, RefTime, GebLK,
    ''' Terrain, Misc) into the controls of the Setup dialog, and GetChangesInSetup reads them back
    ''' the same way. Numeric values go through Setze, so a stored value outside a control's range
    ''' is shown at the nearest limit instead of raising an exception. That clamped value is what
    ''' GetChangesInSetup later writes back.
    ''' </summary>
    Public Sub RefreshSetupForm()
        With Setup
            .ProjektName.Text = General.ProjectName
            .ProjDate.Text = General.ProjDate
            .Comments.Text = General.Comments
            ' Example: a stored radius of 5000 in a control with Maximum 3000 is shown as 3000.
            Setze(.Radius, General.Radius)
            Setze(.Temperatur, General.Temperature)
            Setze(.Humidity, General.Humidity)
            Setze(.NumericUpDown1, General.RefZahl)
            Setze(.NumericUpDown3, General.RefZahl_Schall03_12)
            Setze(.NumericUpDown4, General.Lateral_Diffraction_Radius)
            Setze(.RefRadius, General.ReflRadius)
            Setze(.DbTolerance, General.DBTolerance)
            Setze(.DefaultG, General.DefaultG)
            Setze(.LminP, General.LminP)
            Setze(.Interpolation_from, General.Intepolation_From)
            Setze(.Interpolation_to, General.Intepolation_To)
            Setze(.OffsetX, General.OffsetX)
            Setze(.OffsetY, General.OffsetY)
            Setze(.BasicH, General.BasicH)
            .Minderung.Checked = General.NoiseReduction
            .Chk_GL10Flag.Checked = General.GL10Flag
            .Agr_Aatm_Cmet_0.Checked = General.Agr_Aatm_Cmet_0
            ' The combo boxes are refilled with the enum's member names, so each one lists exactly
            ' the members of Industry, Road or RailRoad, and GetChangesInSetup can parse the
            ' chosen text back.
            SetzeAuswahl(.CmbIndustry, GetType(Industry), General.Regulation_Industry)
            SetzeAuswahl(.CmbRoad, GetType(Road), General.Regulation_Road)
            SetzeAuswahl(.CmbRailroad, GetType(RailRoad), General.Regulation_Railroad)

            'Raster
            .XMin.Text = Raster.XMin
            .XMax.Text = Raster.XMax
            .YMin.Text = Raster.YMin
            .YMax.Text = Raster.YMax
            Setze(.GridH, Raster.GridH)
            Setze(.GridWidth, Raster.GridWidth)
            Setze(.NumericUpDown2, Raster.VGrid_Raster_Width)
            .VGrid_Palette.Text = Raster.VGrid_Farbpalette
            ' The list is cleared first so that calling RefreshSetupForm again does not add the
            ' view names a second time.
            .cmbView.Items.Clear()
            For Each Name As String In ViewList.Keys
                .cmbView.Items.Add(Name)
            Next

            'Kacheln
            .UseTiles.Checked = Kacheln.UseTiles
            Setze(.AnzKachelnH, Kacheln.AnzH)
            Setze(.AnzKachelnV, Kacheln.AnzV)

            'Meteorologie
            .UseDayFactors.Checked = Meteorologie.UseDayFactors
            .RBtnKonstant.Checked = Meteorologie.C0_Konstant
            .RBtnDirekt.Checked = Meteorologie.C0_direkt
            .RBtnWindStatistik.Checked = Meteorologie.C0_Windstatistik
            Setze(.C0_Konst_Val, Meteorologie.C0_KonstantFactor_D)
            Setze(.C0_Konst_Val_E, Meteorologie.C0_KonstantFactor_E)
            Setze(.C0_Konst_Val_N, Meteorologie.C0_KonstantFactor_N)
            ' Wind statistic rows are labelled in 30° steps: with 12 values per array the sectors
            ' run 0, 30, …, 330.
            FülleTabelle(.WindStatistic, 30, Meteorologie.Heuf_Verteilung_D, Meteorologie.Heuf_Verteilung_E, Meteorologie.Heuf_Verteilung_N)
            ' The same table layout with 10° steps, e.g. 36 values give sectors 0 to 350.
            FülleTabelle(.C0Grid, 10, Meteorologie.C0_10_D_direkt, Meteorologie.C0_10_E_direkt, Meteorologie.C0_10_N_direkt)

            'Beurteilungszeit
            .UseCustomReferenceTimes.Checked = RefTime.UseCustomReferenceTimes
            ' The dialog edits a copy of the list. RefTime.TimeDef only changes when
            ' GetChangesInSetup copies the dialog's list back.
            ._TimeDef = New List(Of Times)(RefTime.TimeDef)
            Setze(.TimePenalty_D, RefTime.TimePenalty_D)
            Setze(.TimePenalty_E, RefTime.TimePenalty_E)
            Setze(.TimePenalty_N, RefTime.TimePenalty_N)
            Setze(.Time_TALaerm_D, RefTime.Time_TALaerm_D)
            Setze(.Time_TALaerm_RZ, RefTime.Time_TALaerm_RZ)
            Setze(.Time_TALaerm_N, RefTime.Time_TALaerm_N)

            'Gebäudelärmkarte
            Setze(.Distance, GebLK.Abstand)
            Setze(.Delta_l, GebLK.Delta_l)
            Setze(.minL, GebLK.MinL)
            Setze(.hEG, GebLK.hEG)
            Setze(.hOG, GebLK.hOG)
            Setze(.RundenAb, GebLK.RundenAb)
            Setze(.AdditionGebLK, GebLK.Addition)
            Setze(.BalkenBreite, GebLK.BalkenBreite)
            .Ein_IP_Fassade.Checked = GebLK.Ein_IP_pro_Fassade
            .Stockwerke.Checked = GebLK.Stockwerke
            .Runden_Aktiv.Checked = GebLK.Runden
            .GebLK_Palette.Text = GebLK.Farbpalette

            'Gelände, Sonstiges
            .UseTerrain.Checked = Terrain.UseTerrain
            .AlternativPicturePath.Text = Misc.Alternativ_Path_to_Pictures
        End With
    End Sub

    ''' <summary>
    ''' Writes the dialog's inputs back into the settings. It expects the dialog to have been filled
    ''' by RefreshSetupForm first, because the combo boxes and tables it reads are only built there.
    ''' The NumericUpDown Decimal values are converted implicitly to the types of the settings
    ''' fields.
    ''' </summary>
    Public Sub GetChangesInSetup()
        With Setup
            General.ProjectName = .ProjektName.Text
            General.ProjDate = .ProjDate.Text
            General.Comments = .Comments.Text
            General.Radius = .Radius.Value
            General.Temperature = .Temperatur.Value
            General.Humidity = .Humidity.Value
            General.RefZahl = .NumericUpDown1.Value
            General.RefZahl_Schall03_12 = .NumericUpDown3.Value
            General.Lateral_Diffraction_Radius = .NumericUpDown4.Value
            General.ReflRadius = .RefRadius.Value
            General.DBTolerance = .DbTolerance.Value
            General.DefaultG = .DefaultG.Value
            General.LminP = .LminP.Value
            General.Intepolation_From = .Interpolation_from.Value
            General.Intepolation_To = .Interpolation_to.Value
            General.OffsetX = .OffsetX.Value
            General.OffsetY = .OffsetY.Value
            General.BasicH = .BasicH.Value
            General.NoiseReduction = .Minderung.Checked
            General.GL10Flag = .Chk_GL10Flag.Checked
            General.Agr_Aatm_Cmet_0 = .Agr_Aatm_Cmet_0.Checked
            ' With no selection (index -1) the previous regulation is kept. Otherwise the text is
            ' a name from Enum.GetNames, so Enum.Parse finds the matching member.
            If .CmbIndustry.SelectedIndex >= 0 Then General.Regulation_Industry = [Enum].Parse(GetType(Industry), .CmbIndustry.Text)
            If .CmbRoad.SelectedIndex >= 0 Then General.Regulation_Road = [Enum].Parse(GetType(Road), .CmbRoad.Text)
            If .CmbRailroad.SelectedIndex >= 0 Then General.Regulation_Railroad = [Enum].Parse(GetType(RailRoad), .CmbRailroad.Text)

            'Raster
            Raster.XMin = Val(.XMin.Text)
            Raster.XMax = Val(.XMax.Text)
            Raster.YMin = Val(.YMin.Text)
            Raster.YMax = Val(.YMax.Text)
            Raster.GridH = .GridH.Value
            Raster.GridWidth = .GridWidth.Value
            Raster.VGrid_Raster_Width = .NumericUpDown2.Value
            Raster.VGrid_Farbpalette = .VGrid_Palette.Text

            'Kacheln
            Kacheln.UseTiles = .UseTiles.Checked
            Kacheln.AnzH = .AnzKachelnH.Value
            Kacheln.AnzV = .AnzKachelnV.Value
            ' The tile layout is only passed to SetKacheln while tiling is switched on; with
            ' tiling off, AnzH and AnzV are just stored.
            If Kacheln.UseTiles Then SetKacheln(Kacheln.AnzH, Kacheln.AnzV)

            'Meteorologie
            Meteorologie.UseDayFactors = .UseDayFactors.Checked
            Meteorologie.C0_Konstant = .RBtnKonstant.Checked
            Meteorologie.C0_direkt = .RBtnDirekt.Checked
            Meteorologie.C0_Windstatistik = .RBtnWindStatistik.Checked
            Meteorologie.C0_KonstantFactor_D = .C0_Konst_Val.Value
            Meteorologie.C0_KonstantFactor_E = .C0_Konst_Val_E.Value
            Meteorologie.C0_KonstantFactor_N = .C0_Konst_Val_N.Value
            ' The values are written into the existing arrays in place, so their lengths never
            ' change here.
            LeseTabelle(.WindStatistic, Meteorologie.Heuf_Verteilung_D, Meteorologie.Heuf_Verteilung_E, Meteorologie.Heuf_Verteilung_N)
            LeseTabelle(.C0Grid, Meteorologie.C0_10_D_direkt, Meteorologie.C0_10_E_direkt, Meteorologie.C0_10_N_direkt)

            'Beurteilungszeit
            RefTime.UseCustomReferenceTimes = .UseCustomReferenceTimes.Checked
            ' A copy is taken again, so later edits in the dialog do not reach RefTime.TimeDef. If
            ' the dialog holds no list, the stored one is left as it is.
            If Not IsNothing(._TimeDef) Then RefTime.TimeDef = New List(Of Times)(._TimeDef)
            RefTime.TimePenalty_D = .TimePenalty_D.Value
            RefTime.TimePenalty_E = .TimePenalty_E.Value
            RefTime.TimePenalty_N = .TimePenalty_N.Value
            RefTime.Time_TALaerm_D = .Time_TALaerm_D.Value
            RefTime.Time_TALaerm_RZ = .Time_TALaerm_RZ.Value
            RefTime.Time_TALaerm_N = .Time_TALaerm_N.Value

            'Gebäudelärmkarte
            GebLK.Abstand = .Distance.Value
            GebLK.Delta_l = .Delta_l.Value
            GebLK.MinL = .minL.Value
            GebLK.hEG = .hEG.Value
            GebLK.hOG = .hOG.Value
            GebLK.RundenAb = .RundenAb.Value
            GebLK.Addition = .AdditionGebLK.Value
            GebLK.BalkenBreite = .BalkenBreite.Value
            GebLK.Ein_IP_pro_Fassade = .Ein_IP_Fassade.Checked
            GebLK.Stockwerke = .Stockwerke.Checked
            GebLK.Runden = .Runden_Aktiv.Checked
            GebLK.Farbpalette = .GebLK_Palette.Text

            'Gelände, Sonstiges
            Terrain.UseTerrain = .UseTerrain.Checked
            Misc.Alternativ_Path_to_Pictures = .AlternativPicturePath.Text
        End With
    End Sub

    ''' <summary>
    ''' Setzt den Wert, begrenzt auf Minimum und Maximum des Feldes.
    ''' </summary>
    Private Shared Sub Setze(ByVal Feld As NumericUpDown, ByVal Wert As Double)
        ' Limits the Double to ±Decimal range/10 before CDec, so CDec cannot overflow. Then it
        ' limits the result to the control's Minimum..Maximum, because NumericUpDown.Value throws
        ' outside that range. Example: 1E+40 becomes about 7.9E+27 and is then lowered to Maximum.
        Dim d As Decimal = CDec(Math.Max(Math.Min(Wert, CDbl(Decimal.MaxValue) / 10), CDbl(Decimal.MinValue) / 10))
        Feld.Value = Math.Min(Math.Max(d, Feld.Minimum), Feld.Maximum)
    End Sub

    ''' <summary>
    ''' Rebuilds the list from the enum names on every call and selects the name of Wert.
    ''' </summary>
    Private Shared Sub SetzeAuswahl(ByVal Liste As ComboBox, ByVal Art As Type, ByVal Wert As Object)
        Liste.Items.Clear()
        Liste.Items.AddRange([Enum].GetNames(Art))
        ' If Wert is not a defined member, GetName returns Nothing and nothing is selected.
        ' GetChangesInSetup then leaves that regulation unchanged.
        Liste.SelectedItem = [Enum].GetName(Art, Wert)
    End Sub

    ''' <summary>
    ''' Eine Zeile je Sektor (Sektor = 0°, Schritt, ...), Spalten Tag/Abend/Nacht.
    ''' </summary>
    Private Shared Sub FülleTabelle(ByVal Tabelle As DataGridView, ByVal Schritt As Integer, ByVal D() As Double, ByVal E() As Double, ByVal N() As Double)
        ' Only the rows are cleared. The columns are created once on the first call and kept for
        ' later refreshes.
        Tabelle.Rows.Clear()
        If Tabelle.Columns.Count = 0 Then
            Tabelle.Columns.Add("Sektor", "°")
            Tabelle.Columns.Add("D", "D")
            Tabelle.Columns.Add("E", "E")
            Tabelle.Columns.Add("N", "N")
            ' The sector angle column is read-only, and LeseTabelle skips it, reading only columns
            ' 1 to 3.
            Tabelle.Columns(0).ReadOnly = True
        End If
        ' The row count follows D. E and N must hold at least as many values, or the index goes
        ' out of range.
        For i As Integer = 0 To D.Length - 1
            Tabelle.Rows.Add(i * Schritt, D(i), E(i), N(i))
        Next
    End Sub

    Private Shared Sub LeseTabelle(ByVal Tabelle As DataGridView, ByVal D() As Double, ByVal E() As Double, ByVal N() As Double)
        ' A grid that was never filled has no columns. In that case the arrays keep their values.
        If Tabelle.Columns.Count < 4 Then Exit Sub
        ' Reads at most as many rows as the shorter of the array and the grid, so extra rows or
        ' extra array slots are left alone.
        For i As Integer = 0 To Math.Min(D.Length, Tabelle.Rows.Count) - 1
            ' Stops at the grid's blank new-entry row, which holds no data.
            If Tabelle.Rows(i).IsNewRow Then Exit For
            ' Val turns each cell into a Double, and text that does not start with a number gives
            ' 0.
            D(i) = Val(Tabelle.Rows(i).Cells(1).Value)
            E(i) = Val(Tabelle.Rows(i).Cells(2).Value)
            N(i) = Val(Tabelle.Rows(i).Cells(3).Value)
        Next
    End Sub
End Class
