' Provides a dialog for editing the attribute fields of one parking-area shape on a TatukGIS
' shapefile layer, with an optional calculation of the three LmE values from the parking inputs.
' InitQuelle must run before the dialog is shown. It reads each field through the layer's
' key-to-field mapping in LayerV.LayerListe, and it disables and flags any control whose key has
' no mapping. While InitFlag is set, the input handlers skip calcLmE; afterwards, each edited
' input reruns the calculation. OK calls calcLmE and then SaveChanges, which records an undo item
' and writes the mapped fields back. Cancel restores the geometry from the WKT captured at load,
' and IsCancel tells the caller which button closed the form.
Imports System.math

Public Class Parkplatz

    ''' <summary>
    ''' The UID and layer name of the shape passed to InitQuelle. SaveChanges uses them to fetch the
    ''' shape from the layer again instead of using ashp.
    ''' </summary>
    Private AShapeUID As Integer
    Private ALayerName As String
    ''' <summary>
    ''' True only while InitQuelle fills the controls. The ValueChanged handlers that call calcLmE
    ''' return early while it is set, so loading one input at a time does not trigger recalculations
    ''' on partly loaded values or replace the LmE values read from the shape.
    ''' </summary>
    Private InitFlag As Boolean = False
    ''' <summary>
    ''' The shape loaded by InitQuelle. It stays Nothing when the layer is not a TGIS_LayerSHP or
    ''' the UID is not found, and in that case the geometry editor button and the Cancel rollback do
    ''' nothing.
    ''' </summary>
    Public ashp As TatukGIS.NDK.TGIS_Shape

    ''' <summary>
    ''' WKT of the shape's geometry when it was loaded. SaveChanges stores it in the undo item, and
    ''' Cancel reimports it to discard geometry edits.
    ''' </summary>
    Private Undo_Geometrie As String = ""
    ''' <summary>
    ''' Read by the caller after the form closes. It starts True and becomes False only after
    ''' calcLmE and SaveChanges both finish without an exception on OK.
    ''' </summary>
    Public IsCancel As Boolean = True

    ''' <summary>
    ''' Only the German setting replaces captions here. For any other language, the captions set in
    ''' the designer stay as they are.
    ''' </summary>
    Private Sub Parkplatz_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Sprache = Sprachen.deutsch Then
            Me.Text = "Parkplatz"
            Label5.Text = "Kommentar:"
            Label1.Text = "Ber. Art:"
            Label17.Text = "P-Typ:"

            RadioButton1.Text = "LmE dB(A) Direkt:"
            RadioButton2.Text = "LmE Berechnung:"

            GroupBox8.Text = "Geometrie"
            Button4.Text = "Bearbeite Geometrie"
            ChkB_USE_TE.Text = "Verwende Einwirkzeiten"
        End If
    End Sub

    ''' <summary>
    ''' calcLmE runs before SaveChanges, so in calculated mode the stored LmE fields match the
    ''' current inputs. If either call throws, the Catch keeps the dialog open and IsCancel stays
    ''' True. One example is a result outside an LmE control's Minimum..Maximum, since assigning
    ''' such a value to NumericUpDown.Value throws.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Try
            calcLmE()
            SaveChanges()
            IsCancel = False
            Me.Close()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Loads one shape into the form. It first resets the controls and the combo lists. Then, only
    ''' for a TGIS_LayerSHP layer, it copies each mapped field into its control. InitFlag is raised
    ''' for the whole load, so the handlers that recalculate stay quiet until the user edits.
    ''' </summary>
    Public Sub InitQuelle(ByVal shpUID As Integer, ByVal LayerName As String)
        Dim LayerShp As New TatukGIS.NDK.TGIS_LayerSHP
        Dim Selected As Integer
        Dim sh As TatukGIS.NDK.TGIS_Shape
        Dim gu As New TatukGIS.NDK.TGIS_Utils

        Me.AShapeUID = shpUID
        Me.ALayerName = LayerName
        ashp = Nothing

        InitFlag = True

        TxtB_Comment.Text = ""
        TextBox2.Text = ""
        TextBox3.Text = ""

        N_UD_LmE_D.Value = 0
        N_UD_LmE_D.Value = 0
        N_UD_LmE_E.Value = 0
        N_UD_LmE_N.Value = 0

        NumUP_D_Z1Abs.Value = 0
        NumUP_D_Z1Rel.Value = 0

        NumSTATUS.Value = 0

        ' initCombos sets Cmb_Regulation to index 1, and its SelectedIndexChanged handler fills
        ' Cmb_PType. The P_TYPE index is assigned further down, and this must happen first so that
        ' index exists in the list.
        initCombos()
        ' Clears the missing-key markers left by a previously loaded shape before new ones are
        ' set.
        ErrorProvider1.Clear()

        ' The layer type is checked by class name. For any other layer kind, the loading block
        ' below is skipped and the controls keep the defaults set above.
        If Form1.GIS.Get(LayerName).GetType.Name = "TGIS_LayerSHP" Then

            LayerShp = (CType(Form1.GIS.Get(LayerName), TatukGIS.NDK.TGIS_LayerSHP))
            If LayerShp Is Nothing Then Exit Sub

            Dim sh1 As TatukGIS.NDK.TGIS_Shape = LayerShp.GetShape(shpUID)
            If sh1 Is Nothing Then Exit Sub

            ashp = sh1
            ' The geometry is captured here, before any edit, for both the undo record and the
            ' Cancel rollback.
            Undo_Geometrie = sh1.ExportToWKT

            Dim ABelegterFelder() As String = LayerV.LayerListe(LayerName).GetBelegteFelder
            Dim FeldAnz As Integer = ABelegterFelder.Length
            Dim I As Integer = FeldAnz - 1

            ' Each helper disables its control and sets an ErrorProvider message when the layer
            ' has no mapping for the key.
            setTextBox(TextBox2, LayerName, sh1, "NR")
            setTextBox(TxtB_Comment, LayerName, sh1, "NAME")
            setTextBox(TextBox3, LayerName, sh1, "GROUP")
            setTextBox(TextBox4, LayerName, sh1, "INFO")

            ' A numeric field outside a control's Minimum..Maximum is ignored, so the control
            ' keeps its reset or designer value.
            setNumericUp_Down(NumUP_D_Z1Rel, LayerName, sh1, "Z1_Rel")
            setNumericUp_Down(NumUP_D_Z1Abs, LayerName, sh1, "Z1_Abs")
            setNumericUp_Down(N_UpD_N, LayerName, sh1, "N")
            setNumericUp_Down(N_UpD_f, LayerName, sh1, "F")
            setNumericUp_Down(N_UpD_DP, LayerName, sh1, "DP")
            setNumericUp_Down(N_UpD_KStrO, LayerName, sh1, "KStrO")

            Dim Str_EMI_Type, Str_CALC_TYPE, Str_TYPE As String
            ' "1" selects direct entry and "2" selects calculation; any other value falls back to
            ' direct entry. Setting Checked fires the radio handlers, so the group boxes follow
            ' the loaded mode. Without the key, the calculation mode cannot be chosen.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("EMI_TYPE") Then
                Str_EMI_Type = LayerV.LayerListe(LayerName).FeldZuordnung("EMI_TYPE").Feldname
                RadioButton2.Enabled = True
                Select Case sh1.GetField(Str_EMI_Type)
                    Case "1"
                        RadioButton1.Checked = True
                    Case "2"
                        RadioButton2.Checked = True
                    Case Else
                        RadioButton1.Checked = True
                End Select
            Else
                RadioButton1.Checked = True
                RadioButton2.Enabled = False
                ErrorProvider1.SetError(RadioButton1, "Missing Field-Key EMI_TYPE")
            End If

            ' CALC_TYPE is stored 1-based, so a stored n selects index n-1 ("2" gives index 1). A
            ' stored 0 first gives -1 and is then corrected to index 1, and non-numeric text gives
            ' index 0. Each change of index also rebuilds the Cmb_PType list through its handler.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("CALC_TYPE") Then

                Str_CALC_TYPE = LayerV.LayerListe(LayerName).FeldZuordnung("CALC_TYPE").Feldname

                Dim Stmp As String = sh1.GetField(Str_CALC_TYPE)
                If IsNumeric(Stmp) Then
                    Cmb_Regulation.SelectedIndex = CInt(Stmp) - 1
                    If Stmp = 0 Then
                        Cmb_Regulation.SelectedIndex = 1
                    End If
                Else
                    Cmb_Regulation.SelectedIndex = 0
                End If

                ' Index 0 disables the f input. Any other index enables both f and KStrO, which
                ' matches Cmb_Regulation_SelectedIndexChanged.
                If Cmb_Regulation.SelectedIndex = 0 Then
                    N_UpD_f.Enabled = False
                Else
                    N_UpD_f.Enabled = True
                    N_UpD_KStrO.Enabled = True
                End If

                Cmb_Regulation.Enabled = True
            Else
                Cmb_Regulation.Enabled = False
            End If

            ' TYPE is also 1-based, but a numeric value of 0 or less is first replaced by 2. So
            ' "0" or "-3" selects index 1, "1" selects index 0, and non-numeric text selects index
            ' 0.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("TYPE") Then

                Str_TYPE = LayerV.LayerListe(LayerName).FeldZuordnung("TYPE").Feldname
                Dim Stmp As String = sh1.GetField(Str_TYPE)
                If IsNumeric(Stmp) AndAlso Stmp <= 0 Then Stmp = 2
                If IsNumeric(Stmp) Then
                    Cmb_Type.SelectedIndex = CInt(Stmp) - 1
                Else
                    Cmb_Type.SelectedIndex = 0
                End If

                ' Check_TYPE is called directly because SelectedIndexChanged does not fire when
                ' the index is unchanged, for example when it stays at 0 as set by initCombos.
                If Cmb_Type.SelectedIndex = 0 Then
                    Check_TYPE()
                Else
                    Check_TYPE()
                End If

                Cmb_Type.Enabled = True
            Else
                Cmb_Type.Enabled = False
            End If

            ' The M inputs are loaded before the stored LmE values. Because InitFlag is set, their
            ' ValueChanged handlers skip calcLmE, and the LmE values shown are the ones read from
            ' the shape.
            setNumericUp_Down(N_UpD_B_Bh_D, LayerName, sh1, "M_D")
            setNumericUp_Down(N_UpD_B_Bh_E, LayerName, sh1, "M_E")
            setNumericUp_Down(N_UpD_B_Bh_N, LayerName, sh1, "M_N")

            setNumericUp_Down(N_UD_LmE_D, LayerName, sh1, "LME_D")
            setNumericUp_Down(N_UD_LmE_E, LayerName, sh1, "LME_E")
            setNumericUp_Down(N_UD_LmE_N, LayerName, sh1, "LME_N")

            Dim Str_P_TYPE, Str_USE_TE, Str_TE_D, Str_TE_E, Str_TE_N As String

            ' Unlike CALC_TYPE and TYPE, P_TYPE is stored as the raw list index: 0 is the
            ' direct-DP item and n selects item n. Non-numeric text selects 1. The list depends on
            ' the regulation chosen above, so this block has to follow the CALC_TYPE block.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("P_TYPE") Then
                Str_P_TYPE = LayerV.LayerListe(LayerName).FeldZuordnung("P_TYPE").Feldname
                Dim Stmp As String = sh1.GetField(Str_P_TYPE)
                If IsNumeric(Stmp) Then
                    Cmb_PType.SelectedIndex = CInt(Stmp)
                Else
                    Cmb_PType.SelectedIndex = 1
                End If
                Cmb_PType.Enabled = True
            Else
                Cmb_PType.Enabled = False
            End If

            ' DP is editable only for the direct entry. This repeats the rule in
            ' Cmb_PType_SelectedIndexChanged because that handler returns early while InitFlag is
            ' set.
            If Cmb_PType.SelectedIndex = 0 Then
                N_UpD_DP.Enabled = True
            Else
                N_UpD_DP.Enabled = False
            End If

            ' The operating-time group is enabled only when the stored USE_TE value equals 1.
            ' Without the key, the checkbox is cleared and locked.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("USE_TE") Then
                Str_USE_TE = LayerV.LayerListe(LayerName).FeldZuordnung("USE_TE").Feldname

                If sh1.GetField(Str_USE_TE) = 1 Then
                    GroupBox_OpTime.Enabled = True
                    ChkB_USE_TE.Checked = True
                Else
                    GroupBox_OpTime.Enabled = False
                    ChkB_USE_TE.Checked = False
                End If

                ChkB_USE_TE.Enabled = True

            Else
                GroupBox_OpTime.Enabled = False
                ChkB_USE_TE.Checked = False
                ChkB_USE_TE.Enabled = False
            End If

            ' Setting the minutes text fires TextChanged, which moves DtpTime_D to the matching
            ' time. In the unmapped branch, the picker is set first because its ValueChanged
            ' handler rewrites the text box, and clearing the text afterwards leaves the box
            ' empty. The same pattern repeats for the evening and night fields.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("TE_D") Then
                Str_TE_D = LayerV.LayerListe(LayerName).FeldZuordnung("TE_D").Feldname
                DtpTime_D.Enabled = True : TBx_Min_D.Enabled = True
                TBx_Min_D.Text = sh1.GetField(Str_TE_D)
            Else
                DtpTime_D.Value = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
                TBx_Min_D.Text = ""
                DtpTime_D.Enabled = False : TBx_Min_D.Enabled = False
            End If

            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("TE_E") Then
                Str_TE_E = LayerV.LayerListe(LayerName).FeldZuordnung("TE_E").Feldname
                DtpTime_E.Enabled = True : TBx_Min_E.Enabled = True
                TBx_Min_E.Text = sh1.GetField(Str_TE_E)
            Else
                DtpTime_E.Value = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
                TBx_Min_E.Text = ""
                DtpTime_E.Enabled = False : TBx_Min_E.Enabled = False
            End If

            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("TE_N") Then
                Str_TE_N = LayerV.LayerListe(LayerName).FeldZuordnung("TE_N").Feldname
                DtpTime_N.Enabled = True : TBx_Min_N.Enabled = True
                TBx_Min_N.Text = sh1.GetField(Str_TE_N)
            Else
                DtpTime_N.Value = New Date(Now.Year, Now.Month, Now.Day, 0, 0, 0)
                TBx_Min_N.Text = ""
                DtpTime_N.Enabled = False : TBx_Min_N.Enabled = False
            End If

            Dim SRKey, STATUSKEY As String
            Dim SrValue As Double


            ' The field name comes from the layer's default indexer. An in-range value is assigned
            ' to SR, which fires its ValueChanged handler. An out-of-range value leaves SR
            ' unchanged and zeroes SrValue, so the "Off" label appears only for an in-range -1.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("SR") Then

                SRKey = LayerV.LayerListe(LayerName)("SR")
                SrValue = Val(sh1.GetField(SRKey))

                If SrValue >= CDbl(SR.Minimum) And SrValue <= CDbl(SR.Maximum) Then
                    SR.Value = SrValue
                Else
                    SrValue = 0
                End If
                If SrValue = -1 Then Label31.Text = "Source is Off! (SR = -1)"

                SR.Enabled = True
            End If

            ' SrValue is reused for STATUS. Changing NumSTATUS also runs setQ_Status, and the
            ' label lines below then set the message for -1 or 1 again according to the language.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("STATUS") Then

                STATUSKEY = LayerV.LayerListe(LayerName)("STATUS")
                SrValue = Val(sh1.GetField(STATUSKEY))

                If SrValue >= CDbl(NumSTATUS.Minimum) And SrValue <= CDbl(NumSTATUS.Maximum) Then
                    NumSTATUS.Value = SrValue
                Else
                    SrValue = 0
                End If
                If Sprache = Sprachen.deutsch Then
                    If SrValue = -1 Then Label31.Text = "Quelle ist ausgeschaltet!"
                    If SrValue = 1 Then Label31.Text = "Nur Spitzenpegel!"
                Else
                    If SrValue = -1 Then Label31.Text = "Source is Off!"
                    If SrValue = 1 Then Label31.Text = "Only peak value!"
                End If
                NumSTATUS.Enabled = True
            End If

        End If

        ' From here on, user edits to the inputs trigger calcLmE.
        InitFlag = False

    End Sub

    ''' <summary>
    ''' Writes the form back to the shape. The shape is fetched again by UID, and an undo item is
    ''' queued before any field changes, holding a copy of the shape plus the WKT captured at load.
    ''' Each key whose mapped field name is "" is skipped, and the result is passed to Form1.SetInfo
    ''' at the end.
    ''' </summary>
    Public Sub SaveChanges()

        Dim gu As New TatukGIS.NDK.TGIS_Utils

        If Form1.GIS.Get(ALayerName).GetType.Name = "TGIS_LayerSHP" Then

            Dim LayerShp As New TatukGIS.NDK.TGIS_LayerSHP
            LayerShp = (CType(Form1.GIS.Get(ALayerName), TatukGIS.NDK.TGIS_LayerSHP))
            If LayerShp Is Nothing Then Exit Sub

            Dim FeldNr As Integer
            Dim Key As String = ""
            Dim sh As TatukGIS.NDK.TGIS_Shape = LayerShp.GetShape(Me.AShapeUID)
            If sh Is Nothing Then Exit Sub

            Dim nUndo As New UndoItem
            nUndo.UndoArt = enmUndoArt.dBFields_Geometrie
            nUndo.shpUID = AShapeUID
            nUndo.LayerName = ALayerName
            ' The copy is taken before MakeEditable and before any SetField call, so the undo item
            ' holds the old field values.
            nUndo.Shape = sh.CreateCopy
            nUndo.ShapeWTK = Undo_Geometrie
            Form1.Undo.AddUndo = nUndo

            ' All later writes go to the shape returned by MakeEditable, not to the one fetched
            ' above.
            sh = sh.MakeEditable()

            saveVal(TextBox2, ALayerName, sh, "NR")
            saveVal(TxtB_Comment, ALayerName, sh, "NAME")
            saveVal(TextBox3, ALayerName, sh, "GROUP")
            saveVal(TextBox4, ALayerName, sh, "INFO")

            saveVal(NumUP_D_Z1Rel, ALayerName, sh, "Z1_Rel")
            saveVal(NumUP_D_Z1Abs, ALayerName, sh, "Z1_Abs")

            ' "1" is written as the default. It becomes "2" only when calculation mode is checked,
            ' which matches how InitQuelle reads the field.
            Key = LayerV.LayerListe(ALayerName)("EMI_TYPE")
            If Key <> "" Then
                sh.SetField(Key, "1")
                If RadioButton1.Checked = True Then
                    sh.SetField(Key, "1")
                End If
                If RadioButton2.Checked = True Then
                    sh.SetField(Key, "2")
                End If
            End If

            saveVal(N_UD_LmE_D, ALayerName, sh, "LME_D")
            saveVal(N_UD_LmE_E, ALayerName, sh, "LME_E")
            saveVal(N_UD_LmE_N, ALayerName, sh, "LME_N")

            saveVal(N_UpD_B_Bh_D, ALayerName, sh, "M_D")
            saveVal(N_UpD_B_Bh_E, ALayerName, sh, "M_E")
            saveVal(N_UpD_B_Bh_N, ALayerName, sh, "M_N")

            saveVal(N_UpD_N, ALayerName, sh, "N")
            saveVal(N_UpD_f, ALayerName, sh, "F")
            saveVal(N_UpD_DP, ALayerName, sh, "DP")
            saveVal(N_UpD_KStrO, ALayerName, sh, "KStrO")

            ' CALC_TYPE and TYPE are saved 1-based: index 1 is stored as 2. With no selection, the
            ' index is -1, which gives 0 and is stored as 1.
            FeldNr = Cmb_Regulation.SelectedIndex + 1

            Key = LayerV.LayerListe(ALayerName)("CALC_TYPE")
            If Key <> "" Then
                If FeldNr <= 0 Then FeldNr = 1
                sh.SetField(Key, FeldNr)
            End If

            FeldNr = Cmb_Type.SelectedIndex + 1
            Key = LayerV.LayerListe(ALayerName)("TYPE")
            If Key <> "" Then
                If FeldNr <= 0 Then FeldNr = 1
                sh.SetField(Key, FeldNr)
            End If

            ' P_TYPE is saved as the raw index, matching InitQuelle, so the direct-DP item is
            ' stored as 0. Only a missing selection (-1) is replaced by 1.
            FeldNr = Cmb_PType.SelectedIndex
            Key = LayerV.LayerListe(ALayerName)("P_TYPE")
            If Key <> "" Then
                If FeldNr < 0 Then FeldNr = 1
                sh.SetField(Key, FeldNr)
            End If

            'Quellen-Bewertung ---------------------------------------------

            Key = LayerV.LayerListe(ALayerName)("SR")
            If Key <> "" Then
                sh.SetField(Key, Val(SR.Value))
            End If

            ' The checkbox state is written even when Check_TYPE has hidden it, because saving
            ' does not depend on visibility.
            Key = LayerV.LayerListe(ALayerName)("USE_TE")
            If Key <> "" Then
                If ChkB_USE_TE.Checked Then
                    sh.SetField(Key, 1)
                Else
                    sh.SetField(Key, 0)
                End If
            End If

            ' Val keeps only the leading number in the minutes text, so an empty box is saved as 0
            ' and "90x" as 90.
            Key = LayerV.LayerListe(ALayerName)("TE_D")
            If Key <> "" Then
                sh.SetField(Key, Val(TBx_Min_D.Text))
            End If


            Key = LayerV.LayerListe(ALayerName)("TE_E")
            If Key <> "" Then
                sh.SetField(Key, Val(TBx_Min_E.Text))
            End If

            Key = LayerV.LayerListe(ALayerName)("TE_N")
            If Key <> "" Then
                sh.SetField(Key, Val(TBx_Min_N.Text))
            End If

            Key = LayerV.LayerListe(ALayerName)("STATUS")
            If Key <> "" Then
                sh.SetField(Key, Val(NumSTATUS.Value))
            End If

            Form1.SetInfo(sh.Layer.Name, sh.Uid)
        End If
    End Sub

    ''' <summary>
    ''' Recalculates LmE only in calculation mode; in direct mode, the typed LmE values are left
    ''' alone. The inputs are copied into a Parkplatz_LmE, and its CalcLmE result is rounded to two
    ''' places (47.4567 shows as 47.46). The DP it used is then written back so the user sees it.
    ''' </summary>
    Public Sub calcLmE()
        Dim p As New LmE_Berechnung.Parkplatz_LmE
        If RadioButton1.Checked Then Exit Sub

        If RadioButton2.Checked Then
            ' The regulation is passed 1-based, the same way SaveChanges stores CALC_TYPE.
            p.CALC_TYPE = Cmb_Regulation.SelectedIndex + 1
            p.EMI_Type = 2

            p.P_Type = Cmb_PType.SelectedIndex
            ' The direct item (index 0) uses the DP typed by the user. Any other item lets
            ' set_DP_by_ParkplatzArt derive DP from the P-type index.
            If Cmb_PType.SelectedIndex = 0 Then
                p.DP = N_UpD_DP.Value
            Else
                p.set_DP_by_ParkplatzArt(p.P_Type)
            End If

            p.N = N_UpD_N.Value
            p.f = N_UpD_f.Value
            p.KStrO = N_UpD_KStrO.Value

            p.M_D = N_UpD_B_Bh_D.Value
            p.M_E = N_UpD_B_Bh_E.Value
            p.M_N = N_UpD_B_Bh_N.Value
            p.CalcLmE()

            N_UD_LmE_D.Value = Math.Round(p.LME_D, 2)
            N_UD_LmE_E.Value = Math.Round(p.LME_E, 2)
            N_UD_LmE_N.Value = Math.Round(p.LME_N, 2)

            ' If this DP differs from the value shown, N_UpD_DP_ValueChanged fires and runs
            ' calcLmE once more with the new DP.
            N_UpD_DP.Value = p.DP

        End If
    End Sub


    ''' <summary>
    ''' Copies a mapped text field into a text box and enables it. When the key has no mapping, the
    ''' box is disabled and marked with an ErrorProvider message.
    ''' </summary>
    Public Sub setTextBox(ByVal _TextBox As TextBox, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)
        Dim SH As TatukGIS.NDK.TGIS_Shape = Shp
        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) Then
            Dim LayerTextKey As String = LayerV.LayerListe(LayerN).FeldZuordnung(Key).Feldname
            _TextBox.Text = SH.GetField(LayerTextKey)
            _TextBox.Enabled = True
        Else
            _TextBox.Enabled = False
            ErrorProvider1.SetError(_TextBox, "Missing Field-Key: " & Key)
        End If
    End Sub
    ''' <summary>
    ''' Val parses the leading number of the field text, so an empty or non-numeric field gives 0. A
    ''' value outside Minimum..Maximum is skipped rather than clamped. For example, with Minimum 0,
    ''' a stored "-5" leaves the current value in place, and the control is still enabled.
    ''' </summary>
    Public Sub setNumericUp_Down(ByVal _Numeric_UP_Down As NumericUpDown, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)

        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) Then

            Dim SH As TatukGIS.NDK.TGIS_Shape = Shp
            Dim Value As Double
            Dim FeldKey As String

            FeldKey = LayerV.LayerListe(LayerN).FeldZuordnung(Key).Feldname
            Value = Val(SH.GetField(FeldKey))

            If Value >= _Numeric_UP_Down.Minimum And Value <= _Numeric_UP_Down.Maximum Then
                _Numeric_UP_Down.Value = Value
            End If
            _Numeric_UP_Down.Enabled = True
        Else
            _Numeric_UP_Down.Enabled = False
            ErrorProvider1.SetError(_Numeric_UP_Down, "Missing Field-Key: " & Key)
        End If

    End Sub
    ''' <summary>
    ''' Writes one control back to its mapped field. An empty field name means the key is unmapped,
    ''' and nothing is written. NumericUpDown controls write their Decimal Value and TextBox
    ''' controls write their Text; any other control type is ignored.
    ''' </summary>
    Public Sub saveVal(ByVal _Item As Object, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)

        Name = LayerV.LayerListe(LayerN)(Key)
        If Name <> "" Then
            Dim TargetShp As TatukGIS.NDK.TGIS_Shape = Shp
            Dim s As String = ""
            Select Case True
                Case TypeOf _Item Is NumericUpDown
                    TargetShp.SetField(Name, CType(_Item, NumericUpDown).Value)
                Case TypeOf _Item Is TextBox
                    TargetShp.SetField(Name, CType(_Item, TextBox).Text)
            End Select
        End If
    End Sub


    ''' <summary>
    ''' Fills the two fixed lists. Selecting index 1 of Cmb_Regulation fires its handler, which
    ''' builds the thirteen-item P-type list.
    ''' </summary>
    Public Sub initCombos()

        Cmb_Regulation.Items.Clear()
        Cmb_Regulation.Items.Add("RLS 90")
        Cmb_Regulation.Items.Add("Lfu Study 2007")
        Cmb_Regulation.SelectedIndex = 1

        Cmb_Type.Items.Clear()
        Cmb_Type.Items.Add("Public (RLS)")
        Cmb_Type.Items.Add("Private (Industry)")
        Cmb_Type.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Rebuilds the P-type list for the chosen regulation and selects item 1 each time, so a
    ''' regulation change discards the previous P-type choice. Index 0 gets four items. Index 1 gets
    ''' thirteen items, whose labels show the same number as their list index; that index is what
    ''' SaveChanges stores as P_TYPE. When the index is -1, neither case runs.
    ''' </summary>
    Private Sub Cmb_Regulation_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_Regulation.SelectedIndexChanged

        Select Case Cmb_Regulation.SelectedIndex
            Case 0 'RLS 90 Festlegungen
                N_UpD_f.Enabled = False

                Cmb_PType.Items.Clear()
                Select Case Sprache
                    Case Sprachen.deutsch
                        Cmb_PType.Items.Add("DP direkt")
                        Cmb_PType.Items.Add("Park + Ride")
                        Cmb_PType.Items.Add("Motorrad Parkplätze")
                        Cmb_PType.Items.Add("Lkw- und Omnibus-Parkplätze")

                    Case Else
                        Cmb_PType.Items.Add("DP direct")
                        Cmb_PType.Items.Add("Park + Ride")
                        Cmb_PType.Items.Add("Parking Motorcycle")
                        Cmb_PType.Items.Add("Parking Trucks")
                End Select
                ' Selecting item 1 fires Cmb_PType_SelectedIndexChanged, which recalculates unless
                ' InitFlag is set.
                Cmb_PType.SelectedIndex = 1 'Parken und Reisen

            Case 1 'Lfu Study 2007
                N_UpD_f.Enabled = True
                N_UpD_KStrO.Enabled = True

                Select Case Sprache
                    Case Sprachen.deutsch
                        Cmb_PType.Items.Clear()
                        Cmb_PType.Items.Add("DP direkt")
                        Cmb_PType.Items.Add("PR_Parkplaetze = 1")
                        Cmb_PType.Items.Add("PP_an_Ekz_Einkaufswagen_auf_Asphalt = 2")
                        Cmb_PType.Items.Add("PP_Ekz_Einkaufswagen_auf_Pflaster = 3")
                        Cmb_PType.Items.Add("PP_PP_an_Disko = 4")
                        Cmb_PType.Items.Add("zentrale_Bushaltestelle = 5")
                        Cmb_PType.Items.Add("zentrale_Bushaltestelle_Erdgas = 6")
                        Cmb_PType.Items.Add("Autohöfe_für_Lkw = 7")
                        Cmb_PType.Items.Add("Motorradparkplätze = 8")
                        Cmb_PType.Items.Add("Parkplatz_Einkaufszentrum_lärmarm_Asphalt = 9")
                        Cmb_PType.Items.Add("Parkplatz_Einkaufszentrum_lärmarm_Pflaster = 10")
                        Cmb_PType.Items.Add("Gaststätten = 11")
                        Cmb_PType.Items.Add("Schnell_Gaststätten = 12")
                    Case Else
                        Cmb_PType.Items.Clear()
                        Cmb_PType.Items.Add("DP direct")
                        Cmb_PType.Items.Add("Park + Ride = 1")
                        Cmb_PType.Items.Add("Shopping Center (asphalt) = 2")
                        Cmb_PType.Items.Add("Shopping Center (pavement) = 3")
                        Cmb_PType.Items.Add("Night Club = 4")
                        Cmb_PType.Items.Add("Central Bus Terminal = 5")
                        Cmb_PType.Items.Add("Central Bus Terminal (natural gas) = 6")
                        Cmb_PType.Items.Add("Parking Trucks = 7")
                        Cmb_PType.Items.Add("Parking Motorcycle = 8")
                        Cmb_PType.Items.Add("Shopping Center= 9")
                        Cmb_PType.Items.Add("Shopping Center (Plaster)= 10")
                        Cmb_PType.Items.Add("Restaurant = 11")
                        Cmb_PType.Items.Add("Fast Food Restaurant = 12")
                End Select
                Cmb_PType.SelectedIndex = 1
        End Select

    End Sub

    ''' <summary>
    ''' Opens the geometry editor modally on the loaded shape. Any geometry change made there is
    ''' undone by Cancel through Undo_Geometrie.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        If IsNothing(ashp) Then Exit Sub
        Geometrie_Editor.InitGeometrie(ashp)
        Geometrie_Editor.ShowDialog()


    End Sub

    ''' <summary>
    ''' Each GotFocus handler shows help for the focused input in TextBox1, in German or English.
    ''' </summary>
    Private Sub N_UpD_B_Bh_D_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles N_UpD_B_Bh_D.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "Anzahl der Kfz-Bewegungen pro Bezugseinheit (z.B. Stellplatz) und pro Stunde (Tag)"
        Else
            Me.TextBox1.Text = "Events per h and Parking Space (Day)"
        End If
    End Sub

    ''' <summary>
    ''' The comma key and the keypad decimal key are swallowed and a "." keystroke is sent instead.
    ''' This way both keys enter a period. The same handler is repeated for every numeric input
    ''' below.
    ''' </summary>
    Private Sub N_UpD_B_Bh_D_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N_UpD_B_Bh_D.KeyDown

        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub
    ''' <summary>
    ''' Each calculation input recomputes LmE on change, except while InitQuelle is loading.
    ''' </summary>
    Private Sub N_UpD_B_Bh_D_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_UpD_B_Bh_D.ValueChanged
        If InitFlag Then Exit Sub
        calcLmE()
    End Sub

    Private Sub N_UpD_B_Bh_E_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles N_UpD_B_Bh_E.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "Anzahl der Kfz-Bewegungen pro Bezugseinheit (z.B. Stellplatz) und pro Stunde (Abend)"
        Else
            Me.TextBox1.Text = "Events per h and Parking Space (Evening)"
        End If
    End Sub

    Private Sub N_UpD_B_Bh_E_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N_UpD_B_Bh_E.KeyDown

        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    Private Sub N_UpD_B_Bh_E_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_UpD_B_Bh_E.ValueChanged
        If InitFlag Then Exit Sub
        calcLmE()
    End Sub


    Private Sub N_UpD_B_Bh_N_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles N_UpD_B_Bh_N.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "Anzahl der Kfz-Bewegungen pro Bezugseinheit (z.B. Stellplatz) und pro Stunde (Nacht)"
        Else
            Me.TextBox1.Text = "Events per h and Parking Space (Night)"
        End If
    End Sub

    Private Sub N_UpD_B_Bh_N_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N_UpD_B_Bh_N.KeyDown
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    Private Sub N_UpD_B_Bh_N_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_UpD_B_Bh_N.ValueChanged
        If InitFlag Then Exit Sub
        calcLmE()
    End Sub

    Private Sub N_UpD_B_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles N_UpD_N.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "Bezugsgröße (z.B. Anzahl der Stellplätze)"
        Else
            Me.TextBox1.Text = "No. of Parking Spaces"
        End If
    End Sub

    Private Sub N_UpD_N_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N_UpD_N.KeyDown
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    Private Sub N_UpD_B_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_UpD_N.ValueChanged
        If InitFlag Then Exit Sub
        calcLmE()
    End Sub

    Private Sub N_UpD_f_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles N_UpD_f.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "Stellplätze je Einheit der Bezugsgröße (s. 8.2.1 Studie - z.B. =1 bei P+R)"
        Else
            Me.TextBox1.Text = "Please enter 1 here"
        End If
    End Sub

    Private Sub N_UpD_f_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N_UpD_f.KeyDown
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    Private Sub N_UpD_f_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_UpD_f.ValueChanged
        If InitFlag Then Exit Sub
        calcLmE()
    End Sub

    ''' <summary>
    ''' Only the German help text depends on the regulation; English always shows the second text.
    ''' </summary>
    Private Sub N_UpD_KStrO_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_UpD_KStrO.GotFocus

        If Sprache = Sprachen.deutsch Then
            If Cmb_Regulation.SelectedIndex = 0 Then
                Me.TextBox1.Text = "Zuschlag Oberfläche bis 30 km/h (nicht geriffelte Gußasphalte, Asphaltbetone oder Splittmastixasphalte = 0 / Betone oder geriffelte Gußasphalte = 1 / Pflaster mit ebener Oberfläche = 2 / sonstiges Pflaster = 3)"
            Else
                Me.TextBox1.Text = "Zuschlag Oberfläche (Betonsteinpfl.=0.5 mit Fugen=1, wassergeb. Decken=2.5, Natursteinpflaster=3)"
            End If
        Else
            Me.TextBox1.Text = "Surface Correction (Betonsteinpfl.=0.5 mit Fugen=1, wassergeb. Decken=2.5, Natursteinpflaster=3)"
        End If
    End Sub

    Private Sub N_UpD_KStrO_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N_UpD_KStrO.KeyDown
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    Private Sub N_UpD_KStrO_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_UpD_KStrO.ValueChanged
        If InitFlag Then Exit Sub
        calcLmE()
    End Sub

    ''' <summary>
    ''' The Checked assignments in InitQuelle also run these handlers, so the enabled group box
    ''' follows the loaded EMI_TYPE.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged
        GroupBox1.Enabled = True
        GroupBox2.Enabled = False

    End Sub

    Private Sub RadioButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton2.CheckedChanged
        GroupBox1.Enabled = False
        GroupBox2.Enabled = True
    End Sub

    Private Sub Cmb_PType_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cmb_PType.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "Auswahl des Zuschlags für die Parkplatzart"
        Else
            Me.TextBox1.Text = "P_TYPE Correction"
        End If
    End Sub
    ''' <summary>
    ''' DP is editable only for the direct item (index 0). Otherwise DP is derived during calcLmE.
    ''' The early return keeps the initial index assignments during loading from recalculating.
    ''' </summary>
    Private Sub Cmb_PType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_PType.SelectedIndexChanged
        If InitFlag Then Exit Sub
        If Cmb_PType.SelectedIndex = 0 Then
            N_UpD_DP.Enabled = True
        Else
            N_UpD_DP.Enabled = False
        End If
        calcLmE()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Cancel restores the geometry from the WKT taken at load, if a shape was loaded, so
        ' geometry changes made to ashp while the dialog was open are reverted. FixShape is run on
        ' the reimported shape, and its result replaces ashp. Attribute fields need no rollback
        ' because they are only written by SaveChanges on OK.
        If Not IsNothing(ashp) Then
            ashp = ashp.MakeEditable
            ashp.Reset()
            ashp.ImportFromWKT(Undo_Geometrie)

            Dim top As New TatukGIS.NDK.TGIS_Topology
            ashp = top.FixShape(ashp)
        End If

        IsCancel = True
        Me.Close()
    End Sub

    Private Sub N_UpD_DP_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_UpD_DP.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "Zuschlag für K_I und K_PA (Eingabe nur bei der Auswahl DP direkt)"
        Else
            Me.TextBox1.Text = "K_I and K_PA correction (only when DP direct is selected)"
        End If
    End Sub

    Private Sub N_UpD_DP_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N_UpD_DP.KeyDown
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    Private Sub N_UpD_DP_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_UpD_DP.ValueChanged
        If InitFlag Then Exit Sub
        calcLmE()
    End Sub

    Private Sub SR_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SR.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "Minderung in dB(A) (-1 = Quelle ausschalten)"
        Else
            Me.TextBox1.Text = "Sound Reduction dB(A)(-1 = disable Source)"
        End If
    End Sub

    Private Sub SR_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SR.KeyDown
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    ''' <summary>
    ''' Only SR is checked here. setQ_Status instead combines SR with STATUS and decides which
    ''' message wins.
    ''' </summary>
    Private Sub NumericUpDown1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SR.ValueChanged
        If SR.Value = -1 Then
            Label31.Text = "Source is disabled! (SR = -1)"
            Me.BackColor = Color.Silver
        Else
            Label31.Text = ""
            Me.BackColor = Me.DefaultBackColor
        End If
    End Sub
    Private Sub NumUP_D_Z1Rel_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUP_D_Z1Rel.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "Relative Höhe"
        Else
            Me.TextBox1.Text = "Relative Height"
        End If
    End Sub
    Private Sub NumUP_D_Z1Abs_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumUP_D_Z1Abs.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "Absolute Höhe"
        Else
            Me.TextBox1.Text = "Absolute Height"
        End If
    End Sub

    ''' <summary>
    ''' The layer type controls whether the operating-time inputs are shown.
    ''' </summary>
    Private Sub Cmb_Type_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_Type.SelectedIndexChanged
        Check_TYPE()
    End Sub
    ''' <summary>
    ''' Only index 1 shows the operating-time group and its checkbox; every other index, including
    ''' -1, hides them.
    ''' </summary>
    Sub Check_TYPE()
        Dim borderWidth As Integer = (Width - ClientSize.Width) / 2
        Dim titlebarHeight As Integer = Height - ClientSize.Height - 2 * borderWidth

        If Cmb_Type.SelectedIndex = 1 Then
            GroupBox_OpTime.Visible = True
            ChkB_USE_TE.Visible = True

        Else
            GroupBox_OpTime.Visible = False
            ChkB_USE_TE.Visible = False

        End If
    End Sub
    ''' <summary>
    ''' Converts the picked time to minutes after midnight: 07:30:30 gives 7·60 + 30 + 30/60 =
    ''' 450.5. Writing the text fires TBx_Min_D_TextChanged, which converts it back into the picker.
    ''' </summary>
    Private Sub DtpTime_D_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DtpTime_D.ValueChanged
        Dim A As Double = DtpTime_D.Value.Hour * 60 + DtpTime_D.Value.Minute + (DtpTime_D.Value.Second / 60)
        TBx_Min_D.Text = A
    End Sub
    ''' <summary>
    ''' An empty box moves the picker to ConvertTime(0). A value of -1 leaves the picker unchanged,
    ''' and every other number is converted through Funktionen.ConvertTime.
    ''' </summary>
    Private Sub TBx_Min_D_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBx_Min_D.TextChanged

        If TBx_Min_D.Text = "" Then
            DtpTime_D.Value = (Funktionen.ConvertTime(0))
        Else
            If Val(TBx_Min_D.Text) <> -1 Then DtpTime_D.Value = (Funktionen.ConvertTime(Val(TBx_Min_D.Text)))
        End If
    End Sub

    ''' <summary>
    ''' Runs only after Validating accepted the text, so it removes the error set by a previous
    ''' rejected entry.
    ''' </summary>
    Private Sub TBx_Min_D_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBx_Min_D.Validated
        ErrorProvider1.SetError(TBx_Min_D, "")
    End Sub
    ''' <summary>
    ''' Rejects 1440 or more (a full day in minutes) and any non-empty text that is not numeric;
    ''' "1439.5", "-1" and "" pass. Cancelling keeps focus in the box, with the text selected for
    ''' retyping.
    ''' </summary>
    Private Sub TBx_Min_D_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBx_Min_D.Validating
        Dim errorMsg As String = "Not a valid time."

        If Val(TBx_Min_D.Text) >= 1440 Or ((Not IsNumeric(TBx_Min_D.Text)) And (TBx_Min_D.Text <> "")) Then
            e.Cancel = True
            TBx_Min_D.Select(0, TBx_Min_D.Text.Length)
            ErrorProvider1.SetError(TBx_Min_D, errorMsg)
        End If

    End Sub

    ''' <summary>
    ''' Evening counterpart of the day conversion: hours·60 + minutes + seconds/60.
    ''' </summary>
    Private Sub DtpTime_E_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DtpTime_E.ValueChanged
        Dim A As Double = DtpTime_E.Value.Hour * 60 + DtpTime_E.Value.Minute + (DtpTime_E.Value.Second / 60)
        TBx_Min_E.Text = A
    End Sub
    ''' <summary>
    ''' Same rule as the day box: empty gives ConvertTime(0), and -1 is not pushed into the picker.
    ''' </summary>
    Private Sub TBx_Min_E_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBx_Min_E.TextChanged

        If TBx_Min_E.Text = "" Then
            DtpTime_E.Value = (Funktionen.ConvertTime(0))
        Else
            If Val(TBx_Min_E.Text) <> -1 Then DtpTime_E.Value = (Funktionen.ConvertTime(Val(TBx_Min_E.Text)))
        End If
    End Sub

    Private Sub TBx_Min_E_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBx_Min_E.Validated

        ErrorProvider1.SetError(TBx_Min_E, "")
    End Sub
    ''' <summary>
    ''' Same limit as the day box: values from 1440 up and non-numeric text are refused.
    ''' </summary>
    Private Sub TBx_Min_E_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBx_Min_E.Validating
        Dim errorMsg As String = "Not a valid time."

        If Val(TBx_Min_E.Text) >= 1440 Or ((Not IsNumeric(TBx_Min_E.Text)) And (TBx_Min_E.Text <> "")) Then
            e.Cancel = True
            TBx_Min_E.Select(0, TBx_Min_E.Text.Length)
            ErrorProvider1.SetError(TBx_Min_E, errorMsg)
        End If
    End Sub
    ''' <summary>
    ''' Night counterpart of the minutes conversion.
    ''' </summary>
    Private Sub DtpTime_N_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DtpTime_N.ValueChanged

        Dim A As Double = DtpTime_N.Value.Hour * 60 + DtpTime_N.Value.Minute + (DtpTime_N.Value.Second / 60)
        TBx_Min_N.Text = A
    End Sub

    ''' <summary>
    ''' Keeps the night picker in step with its minutes box, using the same rules as the day and
    ''' evening boxes.
    ''' </summary>
    Private Sub TBx_Min_N_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBx_Min_N.TextChanged

        If TBx_Min_N.Text = "" Then
            DtpTime_N.Value = (Funktionen.ConvertTime(0))
        Else
            If Val(TBx_Min_N.Text) <> -1 Then DtpTime_N.Value = (Funktionen.ConvertTime(Val(TBx_Min_N.Text)))
        End If
    End Sub
    Private Sub TBx_Min_N_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBx_Min_N.Validated
        ErrorProvider1.SetError(TBx_Min_N, "")
    End Sub
    ''' <summary>
    ''' Same validation as the other two periods.
    ''' </summary>
    Private Sub TBx_Min_N_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBx_Min_N.Validating
        Dim errorMsg As String = "Not a valid time."

        If Val(TBx_Min_N.Text) >= 1440 Or ((Not IsNumeric(TBx_Min_N.Text)) And (TBx_Min_N.Text <> "")) Then
            e.Cancel = True
            TBx_Min_N.Select(0, TBx_Min_N.Text.Length)
            ErrorProvider1.SetError(TBx_Min_N, errorMsg)
        End If
    End Sub

    ''' <summary>
    ''' The operating-time inputs are editable only while the checkbox is ticked; their values are
    ''' still saved when it is cleared.
    ''' </summary>
    Private Sub ChkB_USE_TE_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkB_USE_TE.CheckedChanged
        If ChkB_USE_TE.Checked Then
            GroupBox_OpTime.Enabled = True
        Else
            GroupBox_OpTime.Enabled = False
        End If
    End Sub


    Private Sub NumSTATUS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumSTATUS.GotFocus

        If Sprache = Sprachen.deutsch Then
            Me.TextBox1.Text = "0 = keine Funktion" & vbCrLf & "1 = Spitzenpegel" & vbCrLf & "-1 = Quelle ausschalten"
        Else
            Me.TextBox1.Text = "0 = no function" & vbCrLf & "1 = Use as peak value" & vbCrLf & "-1 = disable source"
        End If
    End Sub

    ''' <summary>
    ''' Changing STATUS recomputes the label and the background from both STATUS and SR.
    ''' </summary>
    Private Sub NumSTATUS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumSTATUS.ValueChanged

        setQ_Status()
    End Sub

    ''' <summary>
    ''' Clears the indicator first, then sets the peak message for STATUS 1. SR -1 or STATUS -1 then
    ''' overrides it with the disabled message and a silver background. For example, STATUS 1
    ''' together with SR -1 ends with the disabled message.
    ''' </summary>
    Public Sub setQ_Status()
        Label31.Text = ""
        Me.BackColor = Me.DefaultBackColor
        If NumSTATUS.Value = 1 Then
            If Sprache = Sprachen.deutsch Then
                Label31.Text = "Nur Spitzenpegel!"
            Else
                Label31.Text = "Only peak value!"
            End If
        End If

        If SR.Value = -1 Or NumSTATUS.Value = -1 Then
            If Sprache = Sprachen.deutsch Then
                Label31.Text = "Quelle ist ausgeschaltet!"
            Else
                Label31.Text = "Source is disabled!"
            End If
            Me.BackColor = Color.Silver
        End If

    End Sub

    ''' <summary>
    ''' The stored LmE inputs only get the period substitution; changing them does not trigger a
    ''' recalculation.
    ''' </summary>
    Private Sub N_UD_LmE_D_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N_UD_LmE_D.KeyDown

        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If

    End Sub

    Private Sub N_UD_LmE_E_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N_UD_LmE_E.KeyDown
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub
    Private Sub N_UD_LmE_N_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles N_UD_LmE_N.KeyDown
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    ''' <summary>
    ''' Heights get the same key handling. calcLmE does not read them, so their ValueChanged
    ''' handlers do not recalculate.
    ''' </summary>
    Private Sub NumUP_D_Z1Rel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumUP_D_Z1Rel.KeyDown
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub
    Private Sub NumUP_D_Z1Rel_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumUP_D_Z1Rel.ValueChanged

    End Sub

    Private Sub NumUP_D_Z1Abs_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumUP_D_Z1Abs.KeyDown
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    Private Sub NumUP_D_Z1Abs_ValueChanged(sender As Object, e As EventArgs) Handles NumUP_D_Z1Abs.ValueChanged

    End Sub
End Class
