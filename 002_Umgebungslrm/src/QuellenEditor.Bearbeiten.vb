Imports TatukGIS.NDK

Partial Public Class QuellenEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While True (during InitQuelle) the ValueChanged handlers do not recalculate the levels.
    ''' </summary>
    Private InitFlag As Boolean = False

    ''' <summary>
    ''' For any other language the controls keep their existing texts.
    ''' </summary>
    Private Sub QuellenEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Sprache = Sprachen.deutsch Then InitQuellenEditorDeutsch()
    End Sub

    ''' <summary>
    ''' Loads shape shpUID of layer LayerName (industry point, line or area source) into the
    ''' dialog. Controls whose key the layer does not map are disabled and marked.
    ''' </summary>
    Public Sub InitQuelle(ByVal shpUID As Integer, ByVal LayerName As String)
        ' SaveChanges and Button8 look the shape up again by these two values.
        Me.AShapeUID = shpUID
        Me.ALayerName = LayerName

        ' InitFlag makes Zeige_Lw return at once. This stops the many ValueChanged events fired
        ' during loading from computing levels from a half-loaded source.
        InitFlag = True
        ErrorProvider1.Clear()
        Label31.Text = ""
        TbxNR.Text = "" : TbxKommentar.Text = "" : TxbGROUP.Text = "" : TextBox1.Text = ""
        For Each Nud As NumericUpDown In New NumericUpDown() {NudZ1Rel, NumZ1Abs, NumZ2Rel, NumZ2Abs, Num_KO_W, Num_K_T, Num_K_I, _
                                                              NumAdd_D, NumAdd_E, NumAdd_N, Bez_Abst, Anz_Fleache, Number_D, Number_E, Number_N, _
                                                              SR, NumSTATUS, Geschwindigkeit, Offset_Axis}
            ' Every box is reset to 0 first. A box whose key is unmapped, or whose stored value
            ' lies outside its range, then shows 0 instead of the previous source's value.
            Nud.Value = 0
        Next
        ' A fresh spectrum is created, so a source without a known SPECT_ID does not inherit the
        ' bands of the last one.
        aSpekt = New SpekternClass.Spektrum
        LblSpec_ID.Text = "" : Label13.Text = ""
        LblRSpec_ID.Text = "" : Label14.Text = ""
        LblRwSpec_ID.Text = "" : lblRw.Text = "-"
        paths = New List(Of String)
        UUID = ""

        ' If no vector layer of that name or no shape with that UID is found, aShp is Nothing and
        ' loading stops with the cleared controls. InitFlag is reset first so that later edits
        ' still recompute the levels.
        Dim Lay As TGIS_LayerVector = TryCast(Form1.GIS.Get(LayerName), TGIS_LayerVector)
        If Not IsNothing(Lay) Then aShp = Lay.GetShape(shpUID) Else aShp = Nothing
        If IsNothing(aShp) Then
            InitFlag = False
            Exit Sub
        End If
        ' The geometry is taken as WKT at load time; Abbrechen restores it and SaveChanges stores
        ' it in the undo entry.
        Undo_Geometrie = aShp.ExportToWKT
        ' The length feeds Button9's pass-time estimate; Button4 reads it again after a geometry
        ' edit.
        Laenge_Linienquelle = aShp.Length

        setTextBox(TbxNR, "NR")
        setTextBox(TbxKommentar, "NAME")
        setTextBox(TxbGROUP, "GROUP")
        setTextBox(TextBox1, "INFO")

        setNumericUp_Down(NudZ1Rel, "Z1_Rel")
        setNumericUp_Down(NumZ1Abs, "Z1_Abs")
        setNumericUp_Down(NumZ2Rel, "Z2_Rel")
        setNumericUp_Down(NumZ2Abs, "Z2_Abs")
        setNumericUp_Down(Num_KO_W, "KO_W")
        setNumericUp_Down(Num_K_T, "K_T")
        setNumericUp_Down(Num_K_I, "K_I")
        setNumericUp_Down(NumAdd_D, "Num_Add_D")
        setNumericUp_Down(NumAdd_E, "Num_Add_E")
        setNumericUp_Down(NumAdd_N, "Num_Add_N")
        setNumericUp_Down(Bez_Abst, "DISTANCE")
        setNumericUp_Down(Anz_Fleache, "NR_AREA")
        setNumericUp_Down(Number_D, "NUMBER_D")
        setNumericUp_Down(Number_E, "NUMBER_E")
        setNumericUp_Down(Number_N, "NUMBER_N")
        setNumericUp_Down(SR, "SR")
        setNumericUp_Down(NumSTATUS, "STATUS")
        setNumericUp_Down(Geschwindigkeit, "V")
        setNumericUp_Down(Offset_Axis, "OFFSET_AXIS")

        ' EMI_TYPE: 1 = single band (mean frequency), 2 = spectrum; anything else counts as spectrum.
        Cmb_EMI_TYPE.SelectedIndex = If(Val(Feldwert("EMI_TYPE")) = 1, 0, 1)
        ' The mean frequency is loaded even for a spectrum source; the box is only disabled in
        ' that case.
        Cmb_MEANFREQ.Text = Feldwert("MEANFREQ")
        ' SOURCE_TYP: 0 = free point source, 2 = point source above a roof.
        RBtnAboveRoof.Checked = (Val(Feldwert("SOURCE_TYP")) = 2)
        RBtnFree.Checked = Not RBtnAboveRoof.Checked
        ' USE_POINT_Z is on only for a stored 1; an empty field gives Val 0.
        USE_POINT_Z.Checked = (Val(Feldwert("USE_POINT_Z")) = 1)
        ' The stored Cd is normalised through Val before the lookup, so "3.0" becomes "3". A value
        ' that is not in the list gives IndexOf -1, which clears the selection.
        Cmb_Cd.SelectedIndex = Cmb_Cd.Items.IndexOf(CStr(Val(Feldwert("Cd"))))

        ' Operating times, as in Parkplatz: only a stored USE_TE of 1 switches them on.
        ChkB_USE_TE.Checked = (Val(Feldwert("USE_TE")) = 1)
        ' The checkbox can be changed only if the layer maps USE_TE, and the time group follows
        ' its checked state.
        ChkB_USE_TE.Enabled = LayerV.LayerListe(ALayerName).FeldZuordnung.ContainsKey("USE_TE")
        GroupBox_OpTime.Enabled = ChkB_USE_TE.Checked
        ' Each minutes box is enabled only if its key is mapped, but its text is filled from
        ' Feldwert either way.
        For Each Zeit As KeyValuePair(Of TextBox, String) In New Dictionary(Of TextBox, String) From {{TBx_Min_D, "TE_D"}, {TBx_Min_E, "TE_E"}, {TBx_Min_N, "TE_N"}}
            Zeit.Key.Enabled = LayerV.LayerListe(ALayerName).FeldZuordnung.ContainsKey(Zeit.Value)
            Zeit.Key.Text = Feldwert(Zeit.Value)
        Next
        ' The time pickers follow the enabled state of their minutes boxes.
        DtpTime_D.Enabled = TBx_Min_D.Enabled : DtpTime_E.Enabled = TBx_Min_E.Enabled : DtpTime_N.Enabled = TBx_Min_N.Enabled

        ' LblSpec_ID shows the stored ID even when Spek_dB has no such spectrum; in that case
        ' aSpekt keeps the empty bands from above.
        Dim Spek As SpekternClass.Spektrum = Spek_dB.FindSpektrumByID(Feldwert("SPECT_ID"))
        LblSpec_ID.Text = Feldwert("SPECT_ID")
        If Not IsNothing(Spek) Then GetNewSpektrum_from_Spekten_dB(Spek)

        LblRSpec_ID.Text = Feldwert("R_ID")
        Dim RSpek As RSpekternClass.RSpektrum = RSpek_dB.FindSpektrumByID(LblRSpec_ID.Text)
        If Not IsNothing(RSpek) Then Label14.Text = RSpek.Kommentar
        ' The checkbox depends only on whether an R_ID is stored, not on whether it was found;
        ' R_Cd gives 0 for an ID that is not in RSpek_dB.
        CheckBox2.Checked = (LblRSpec_ID.Text <> "")

        LblRwSpec_ID.Text = Feldwert("Directivity")
        Dim Rw As RichtWirkungClass.RWirkung = RWirk_dB.FindRichtwirkungByID(LblRwSpec_ID.Text)
        If Not IsNothing(Rw) Then lblRw.Text = Rw.Kommentar
        ' The same holds for the directivity; an unknown ID draws nothing in PictureBox2.
        CheckBox3.Checked = (LblRwSpec_ID.Text <> "")

        ' Pictures are stored in one field separated by ";". Blank entries are dropped, so "a.jpg;
        ' ;b.png" gives a.jpg and b.png.
        For Each Bild As String In Feldwert("Picture").Split(";"c)
            If Bild.Trim <> "" Then paths.Add(Bild.Trim)
        Next
        Zeige_Bilder()
        ' The loaded UID decides in SaveChanges whether a new GUID is written.
        UUID = Feldwert("UID")

        InitFlag = False
        ' With InitFlag off, the dependent controls and labels are brought into line explicitly.
        ' CheckedChanged and SelectedIndexChanged do not fire when a loaded value equals the
        ' previous one.
        CheckBox2_CheckedChanged(Nothing, Nothing)
        CheckBox3_CheckedChanged(Nothing, Nothing)
        Cmb_EMI_TYPE_SelectedIndexChanged(Nothing, Nothing)
        setQ_Status()
        Zeige_Lw()
    End Sub

    ''' <summary>
    ''' Writes the dialog back to the shape's mapped fields; the levels LW_D/E/N are then
    ''' recalculated by Quelle_Industrie from the stored fields. An undo entry holds the shape as
    ''' it was and the geometry from load time.
    ''' </summary>
    Public Sub SaveChanges()
        ' The shape is fetched again by layer name and UID instead of using aShp.
        Dim Lay As TGIS_LayerVector = TryCast(Form1.GIS.Get(ALayerName), TGIS_LayerVector)
        If IsNothing(Lay) Then Exit Sub
        Dim sh As TGIS_Shape = Lay.GetShape(AShapeUID)
        If IsNothing(sh) Then Exit Sub

        ' The undo entry is added before any field is written, so its shape copy still holds the
        ' old values.
        Dim nUndo As New UndoItem
        nUndo.UndoArt = enmUndoArt.dBFields_Geometrie
        nUndo.shpUID = AShapeUID
        nUndo.LayerName = ALayerName
        nUndo.Shape = sh.CreateCopy
        nUndo.ShapeWTK = Undo_Geometrie
        Form1.Undo.AddUndo = nUndo

        ' Field writes go to the shape that MakeEditable returns, so the variable is replaced with
        ' it.
        sh = sh.MakeEditable()

        saveVal(sh, "NR", TbxNR.Text)
        saveVal(sh, "NAME", TbxKommentar.Text)
        saveVal(sh, "GROUP", TxbGROUP.Text)
        saveVal(sh, "INFO", TextBox1.Text)
        saveVal(sh, "Z1_Rel", NudZ1Rel.Value)
        saveVal(sh, "Z1_Abs", NumZ1Abs.Value)
        saveVal(sh, "Z2_Rel", NumZ2Rel.Value)
        saveVal(sh, "Z2_Abs", NumZ2Abs.Value)
        saveVal(sh, "KO_W", Num_KO_W.Value)
        saveVal(sh, "K_T", Num_K_T.Value)
        saveVal(sh, "K_I", Num_K_I.Value)
        saveVal(sh, "Num_Add_D", NumAdd_D.Value)
        saveVal(sh, "Num_Add_E", NumAdd_E.Value)
        saveVal(sh, "Num_Add_N", NumAdd_N.Value)
        saveVal(sh, "DISTANCE", Bez_Abst.Value)
        saveVal(sh, "NR_AREA", Anz_Fleache.Value)
        saveVal(sh, "NUMBER_D", Number_D.Value)
        saveVal(sh, "NUMBER_E", Number_E.Value)
        saveVal(sh, "NUMBER_N", Number_N.Value)
        saveVal(sh, "SR", SR.Value)
        saveVal(sh, "STATUS", NumSTATUS.Value)
        saveVal(sh, "V", Geschwindigkeit.Value)
        saveVal(sh, "OFFSET_AXIS", Offset_Axis.Value)
        ' Index 0 is stored as 1 (single band) and index 1 as 2 (spectrum), the reverse of what
        ' InitQuelle reads.
        saveVal(sh, "EMI_TYPE", Cmb_EMI_TYPE.SelectedIndex + 1)
        saveVal(sh, "MEANFREQ", Cmb_MEANFREQ.Text)
        ' SOURCE_TYP is written as the text "2" or "0"; InitQuelle reads it back through Val.
        saveVal(sh, "SOURCE_TYP", If(RBtnAboveRoof.Checked, "2", "0"))
        saveVal(sh, "USE_POINT_Z", If(USE_POINT_Z.Checked, 1, 0))
        saveVal(sh, "Cd", Val(Cmb_Cd.Text))
        saveVal(sh, "USE_TE", If(ChkB_USE_TE.Checked, 1, 0))
        ' Val reads the minutes with a point as the decimal sign, so "450.5" gives 450.5 and empty
        ' text gives 0.
        saveVal(sh, "TE_D", Val(TBx_Min_D.Text))
        saveVal(sh, "TE_E", Val(TBx_Min_E.Text))
        saveVal(sh, "TE_N", Val(TBx_Min_N.Text))
        saveVal(sh, "SPECT_ID", LblSpec_ID.Text)
        ' An unchecked box clears the stored ID, so the next InitQuelle leaves the box unchecked.
        saveVal(sh, "R_ID", If(CheckBox2.Checked, LblRSpec_ID.Text, ""))
        saveVal(sh, "Directivity", If(CheckBox3.Checked, LblRwSpec_ID.Text, ""))
        saveVal(sh, "Picture", String.Join(";", paths))
        ' A GUID is only created for a source that had no ID when loaded; existing IDs are kept.
        If UUID.Trim = "" Then saveVal(sh, "UID", Guid.NewGuid.ToString())

        ' Only the construction is needed here; the object is not used afterwards.
        Dim Quelle As New Quelle_Industrie(sh)

        Form1.SetInfo(sh.Layer.Name, sh.Uid)
    End Sub

    ''' <summary>
    ''' Takes the spectrum chosen in SpektrenForm (or found for the shape's SPECT_ID): its bands,
    ''' comment and ID.
    ''' </summary>
    Public Sub GetNewSpektrum_from_Spekten_dB(ByVal _Spektrum As SpekternClass.Spektrum)
        ' The bands are copied field by field into aSpekt instead of replacing it, so the cd_R set
        ' on aSpekt by Zeige_Lw stays on the same object.
        aSpekt.S63 = _Spektrum.S63
        aSpekt.S125 = _Spektrum.S125
        aSpekt.S250 = _Spektrum.S250
        aSpekt.S500 = _Spektrum.S500
        aSpekt.S1000 = _Spektrum.S1000
        aSpekt.S2000 = _Spektrum.S2000
        aSpekt.S4000 = _Spektrum.S4000
        aSpekt.S8000 = _Spektrum.S8000
        aSpekt.Kommentar = _Spektrum.Kommentar
        aSpekt.UID = _Spektrum.UID
        ' This label holds the ID that SaveChanges writes as SPECT_ID.
        LblSpec_ID.Text = _Spektrum.UID
        Label13.Text = _Spektrum.Kommentar
        Zeige_Lw()
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' R+Cd as Quelle_Industrie.R_CD computes it: the drop of the emission when the R-spectrum is
    ''' taken off, plus Cd; 0 without spectrum or R-spectrum.
    ''' </summary>
    Private Function R_Cd() As Double
        If Not CheckBox2.Checked Then Return 0
        Dim RSpek As RSpekternClass.RSpektrum = RSpek_dB.FindSpektrumByID(LblRSpec_ID.Text)
        ' Without an R-spectrum in RSpek_dB, or without a chosen source spectrum, there is nothing
        ' to take off.
        If IsNothing(RSpek) Or LblSpec_ID.Text = "" Then Return 0
        Dim Spekt_R As New SpekternClass.Spektrum
        ' The R-spectrum's bands are copied into a Spektrum so that the Spektrum subtraction can
        ' be applied.
        Spekt_R.S63 = RSpek.S63 : Spekt_R.S125 = RSpek.S125 : Spekt_R.S250 = RSpek.S250 : Spekt_R.S500 = RSpek.S500
        Spekt_R.S1000 = RSpek.S1000 : Spekt_R.S2000 = RSpek.S2000 : Spekt_R.S4000 = RSpek.S4000 : Spekt_R.S8000 = RSpek.S8000
        Dim Q_Spek_L As SpekternClass.Spektrum = aSpekt - Spekt_R
        ' For example, an aSpekt sum of 90 dB(A), 85 dB(A) after the subtraction and a Cd of 3
        ' give 90 − 85 + 3 = 8.
        Return aSpekt.Emission - Q_Spek_L.Emission + Val(Cmb_Cd.Text)
    End Function

    ''' <summary>
    ''' Shows R+Cd and the day, evening and night sound power levels of the current inputs.
    ''' </summary>
    Private Sub Zeige_Lw()
        ' This is skipped while InitQuelle loads; InitQuelle calls Zeige_Lw itself at the end.
        If InitFlag Then Exit Sub
        ' cd_R is set on aSpekt before Lw_D, Lw_E and Lw_N are read below.
        aSpekt.cd_R = R_Cd()
        Label21.Text = CStr(Math.Round(aSpekt.cd_R, 2))
        Label9.Text = "Lw_D: " & Lw_D
        Label10.Text = "Lw_E: " & Lw_E
        Label11.Text = "Lw_N: " & Lw_N
    End Sub

    ''' <summary>
    ''' The key is translated through the layer's field mapping; an empty field name yields ""
    ''' without touching the shape.
    ''' </summary>
    Private Function Feldwert(ByVal Key As String) As String
        Dim Feld As String = LayerV.LayerListe(ALayerName)(Key)
        If Feld = "" Then Return ""
        Return CStr(aShp.GetField(Feld))
    End Function

    ''' <summary>
    ''' An unmapped key leaves the box disabled, keeps the text that InitQuelle cleared, and sets an
    ''' error mark naming the key.
    ''' </summary>
    Private Sub setTextBox(ByVal _TextBox As TextBox, ByVal Key As String)
        If LayerV.LayerListe(ALayerName).FeldZuordnung.ContainsKey(Key) Then
            _TextBox.Text = Feldwert(Key)
            _TextBox.Enabled = True
        Else
            _TextBox.Enabled = False
            ErrorProvider1.SetError(_TextBox, "Missing Field-Key: " & Key)
        End If
    End Sub

    Private Sub setNumericUp_Down(ByVal _Numeric_UP_Down As NumericUpDown, ByVal Key As String)
        If LayerV.LayerListe(ALayerName).FeldZuordnung.ContainsKey(Key) Then
            Dim Value As Double = Val(Feldwert(Key))
            ' A value outside the control's range is not applied, so the box keeps the 0 set by
            ' InitQuelle. Val also takes the leading number of text such as "12.5m".
            If Value >= _Numeric_UP_Down.Minimum And Value <= _Numeric_UP_Down.Maximum Then _Numeric_UP_Down.Value = Value
            _Numeric_UP_Down.Enabled = True
        Else
            _Numeric_UP_Down.Enabled = False
            ErrorProvider1.SetError(_Numeric_UP_Down, "Missing Field-Key: " & Key)
        End If
    End Sub

    ''' <summary>
    ''' A key whose mapped field name is empty is not written.
    ''' </summary>
    Private Sub saveVal(ByVal Shp As TGIS_Shape, ByVal Key As String, ByVal Wert As Object)
        Dim Feld As String = LayerV.LayerListe(ALayerName)(Key)
        If Feld <> "" Then Shp.SetField(Feld, Wert)
    End Sub

    ''' <summary>
    ''' The label and colour are reset first, so clearing a status removes an earlier note or grey
    ''' background.
    ''' </summary>
    Private Sub setQ_Status()
        Label31.Text = ""
        Me.BackColor = Me.DefaultBackColor
        If NumSTATUS.Value = 1 Then Label31.Text = If(Sprache = Sprachen.deutsch, "Nur Spitzenpegel!", "Only peak value!")
        ' A value of -1 in SR or STATUS marks the source as switched off, and that note replaces
        ' the peak-value note.
        If SR.Value = -1 Or NumSTATUS.Value = -1 Then
            Label31.Text = If(Sprache = Sprachen.deutsch, "Quelle ist ausgeschaltet!", "Source is disabled!")
            Me.BackColor = Color.Silver
        End If
    End Sub

    Private Sub Zeige_Bilder()
        ' "-" is shown when no picture is assigned.
        Label4.Text = If(paths.Count = 0, "-", String.Join("; ", paths))
    End Sub

    ''' <summary>
    ''' Restores the geometry from load time; the fields are only written by OK.
    ''' </summary>
    Private Sub Abbrechen()
        ' The geometry is cleared and rebuilt from the WKT taken at load time, then passed through
        ' FixShape, and the result is kept in aShp.
        If Not IsNothing(aShp) Then
            aShp = aShp.MakeEditable
            aShp.Reset()
            aShp.ImportFromWKT(Undo_Geometrie)
            Dim Topo As New TGIS_Topology
            aShp = Topo.FixShape(aShp)
        End If
        ErrorProvider1.Clear()
        ' IsCancel is set True here and False by the OK button.
        IsCancel = True
        Me.Close()
    End Sub

#Region "Buttons"

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The fields are written before the form closes.
        SaveChanges()
        IsCancel = False
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Abbrechen()
    End Sub

    Private Sub QuellenEditor_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then Abbrechen()
    End Sub

    Private Sub BtnRSpek_dB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnRSpek_dB.Click
        ' The row of the current R-spectrum is preselected. IndexOf gives -1 for an unknown ID,
        ' and Math.Max turns that into row 0.
        My.Forms.RSpektrenForm.SelRow = Math.Max(0, RSpek_dB.RSpektrenBL.IndexOf(RSpek_dB.FindSpektrumByID(LblRSpec_ID.Text)))
        My.Forms.RSpektrenForm.CopyRowFlag = True
        My.Forms.RSpektrenForm.ShowDialog()
        ' Zeige_Lw runs after the modal dialog closes.
        Zeige_Lw()
    End Sub

    ''' <summary>
    ''' "Rw-dBase": picks the directivity from RichtWirkungForm.
    ''' </summary>
    Private Sub Button3_Rw_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' As with the R-spectrum, an unknown directivity preselects row 0, and PictureBox2 is
        ' redrawn after the dialog.
        My.Forms.RichtWirkungForm.SelRow = Math.Max(0, RWirk_dB.RWirkungBL.IndexOf(RWirk_dB.FindRichtwirkungByID(LblRwSpec_ID.Text)))
        My.Forms.RichtWirkungForm.CopyRowFlag = True
        My.Forms.RichtWirkungForm.ShowDialog()
        PictureBox2.Refresh()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' After the modal geometry edit, the line length is read again for Button9.
        Geometrie_Editor.InitGeometrie(aShp)
        Geometrie_Editor.ShowDialog()
        Laenge_Linienquelle = aShp.Length
    End Sub

    ''' <summary>
    ''' "?" beside the spectrum: shows the bands of the chosen spectrum.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Entries 0 to 7 of the array are the octave bands from 63 Hz to 8 kHz, listed here with
        ' aSpekt.Emission as the sum.
        Dim Werte() As Double = aSpekt.GetSpektrumArray()
        Dim Baender() As String = {"63", "125", "250", "500", "1000", "2000", "4000", "8000"}
        Dim Meldung As String = aSpekt.Kommentar & vbCrLf & "ID: " & LblSpec_ID.Text & vbCrLf
        For i As Integer = 0 To 7
            Meldung &= Baender(i) & " Hz: " & Werte(i) & " dB" & vbCrLf
        Next
        MsgBox(Meldung & "Sum: " & aSpekt.Emission & " dB(A)", MsgBoxStyle.Information, "Spectrum")
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        OpenFileDialog1.Filter = "Pictures (*.jpg;*.jpeg;*.png;*.bmp;*.gif)|*.jpg;*.jpeg;*.png;*.bmp;*.gif"
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        ' Pictures are copied into the project's picture folder and stored by name.
        Dim Ordner As String = ProjSetup.General.PathToPictureFolder
        If Not IO.Directory.Exists(Ordner) Then IO.Directory.CreateDirectory(Ordner)
        Dim Bildname As String = IO.Path.GetFileName(OpenFileDialog1.FileName)
        ' An existing file of the same name is kept, not overwritten; picking another a.jpg only
        ' adds the name a.jpg.
        If Not IO.File.Exists(IO.Path.Combine(Ordner, Bildname)) Then IO.File.Copy(OpenFileDialog1.FileName, IO.Path.Combine(Ordner, Bildname))
        ' Each name appears only once in paths; SaveChanges writes the list as the Picture field.
        If Not paths.Contains(Bildname) Then paths.Add(Bildname)
        Zeige_Bilder()
    End Sub

    ''' <summary>
    ''' Removes the last assigned picture from the source; the file stays in the picture folder.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If paths.Count > 0 Then paths.RemoveAt(paths.Count - 1)
        Zeige_Bilder()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click, TabPage1.Click
        ' Button8 and a click on the tab page both show the pictures that Form1 finds for this
        ' shape's UID and layer.
        Dim Pics As List(Of String) = Form1.CreatePicPaths(AShapeUID, ALayerName)
        If Pics.Count > 0 Then
            Funktionen.ShowPicForm(Pics.ToArray)
        Else
            Form1.Notify(If(Sprache = Sprachen.deutsch, "Keine Bilder gefunden!", "No Picture(s) found!"))
        End If
    End Sub

    ''' <summary>
    ''' Operating time of one pass from the source length and the speed V: t = L / (V / 3.6) s,
    ''' entered in minutes for day, evening and night.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        ' A speed of 0 or less leaves the boxes unchanged.
        If Geschwindigkeit.Value <= 0 Then Exit Sub
        ' For example, a length of 500 at V = 50 gives 500 / 13.889 = 36 s, entered as 0.6; only
        ' enabled boxes are filled.
        Dim Minuten As Double = Math.Round(Laenge_Linienquelle / (Geschwindigkeit.Value / 3.6) / 60, 4)
        If TBx_Min_D.Enabled Then TBx_Min_D.Text = CStr(Minuten)
        If TBx_Min_E.Enabled Then TBx_Min_E.Text = CStr(Minuten)
        If TBx_Min_N.Enabled Then TBx_Min_N.Text = CStr(Minuten)
    End Sub

#End Region

#Region "Auswahl und Anzeige"

    ''' <summary>
    ''' Unchecking disables the R-spectrum choice and Cd, and R_Cd then returns 0, so the levels are
    ''' recomputed.
    ''' </summary>
    Private Sub CheckBox2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox2.CheckedChanged
        BtnRSpek_dB.Enabled = CheckBox2.Checked
        Cmb_Cd.Enabled = CheckBox2.Checked
        Zeige_Lw()
    End Sub

    ''' <summary>
    ''' The axis offset only turns the directivity, so it is disabled along with it; PictureBox2
    ''' then redraws or clears.
    ''' </summary>
    Private Sub CheckBox3_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox3.CheckedChanged
        Button3.Enabled = CheckBox3.Checked
        Offset_Axis.Enabled = CheckBox3.Checked
        PictureBox2.Refresh()
    End Sub

    Private Sub ChkB_USE_TE_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkB_USE_TE.CheckedChanged
        GroupBox_OpTime.Enabled = ChkB_USE_TE.Checked
    End Sub

    Private Sub Cmb_Cd_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_Cd.SelectedIndexChanged
        Zeige_Lw()
    End Sub

    ''' <summary>
    ''' The mean frequency is only asked for a single-band emission.
    ''' </summary>
    Private Sub Cmb_EMI_TYPE_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_EMI_TYPE.SelectedIndexChanged
        Cmb_MEANFREQ.Enabled = (Cmb_EMI_TYPE.SelectedIndex = 0)
        Label27.Enabled = Cmb_MEANFREQ.Enabled
    End Sub

    ''' <summary>
    ''' These inputs recompute the shown levels; Bez_Abst does so on KeyUp as well.
    ''' </summary>
    Private Sub Lw_Eingabe_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Anz_Fleache.ValueChanged, Bez_Abst.ValueChanged, _
            NumAdd_D.ValueChanged, NumAdd_E.ValueChanged, NumAdd_N.ValueChanged, Number_D.ValueChanged, Number_E.ValueChanged, Number_N.ValueChanged, Bez_Abst.KeyUp
        Zeige_Lw()
    End Sub

    Private Sub Status_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumSTATUS.ValueChanged, SR.ValueChanged
        setQ_Status()
    End Sub

    ''' <summary>
    ''' Both diagrams are redrawn when the offset changes or another tab is shown.
    ''' </summary>
    Private Sub Offset_Axis_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Offset_Axis.ValueChanged, TabControl1.SelectedIndexChanged
        PictureBox1.Refresh()
        PictureBox2.Refresh()
    End Sub

    Private Sub TabPage1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage1.Enter, TabPage1.GotFocus
        Zeige_Bilder()
    End Sub

    ''' <summary>
    ''' Number boxes: the whole value is selected on entry so typing replaces it.
    ''' </summary>
    Private Sub Zahl_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Anz_Fleache.GotFocus, Bez_Abst.GotFocus, NudZ1Rel.GotFocus, _
            NumAdd_D.GotFocus, NumAdd_E.GotFocus, NumAdd_N.GotFocus, NumSTATUS.GotFocus, NumZ1Abs.GotFocus, NumZ2Abs.GotFocus, NumZ2Rel.GotFocus, _
            Num_KO_W.GotFocus, Num_K_I.GotFocus, Num_K_T.GotFocus, Number_D.GotFocus, Number_E.GotFocus, Number_N.GotFocus, SR.GotFocus
        Dim Nud As NumericUpDown = CType(sender, NumericUpDown)
        Nud.Select(0, Nud.Text.Length)
    End Sub

    ''' <summary>
    ''' Number boxes: a comma or the keypad decimal key types a point, as in Parkplatz.
    ''' </summary>
    Private Sub Zahl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Anz_Fleache.KeyDown, Bez_Abst.KeyDown, NudZ1Rel.KeyDown, _
            NumAdd_D.KeyDown, NumAdd_E.KeyDown, NumAdd_N.KeyDown, NumSTATUS.KeyDown, NumZ1Abs.KeyDown, NumZ2Abs.KeyDown, NumZ2Rel.KeyDown, _
            Num_KO_W.KeyDown, Num_K_I.KeyDown, Num_K_T.KeyDown, Number_D.KeyDown, Number_E.KeyDown, Number_N.KeyDown, Offset_Axis.KeyDown, SR.KeyDown
        ' KeyData must match exactly, so the key pressed with Shift or Ctrl is left alone.
        ' Otherwise the original key is suppressed and a point is sent instead.
        If e.KeyData = Keys.Oemcomma Or e.KeyData = Keys.Decimal Then
            e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub

    ''' <summary>
    ''' Number boxes: typed text that is no number keeps the focus and is marked.
    ''' </summary>
    Private Sub Zahl_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Anz_Fleache.Validating, Bez_Abst.Validating, _
            NudZ1Rel.Validating, NumAdd_D.Validating, NumAdd_E.Validating, NumAdd_N.Validating, NumZ1Abs.Validating, NumZ2Abs.Validating, NumZ2Rel.Validating, _
            Num_KO_W.Validating, Num_K_I.Validating, Num_K_T.Validating, SR.Validating, Geschwindigkeit.Validating
        Dim Nud As NumericUpDown = CType(sender, NumericUpDown)
        If Not IsNumeric(Nud.Text) Then
            e.Cancel = True
            Nud.Select(0, Nud.Text.Length)
            ErrorProvider1.SetError(Nud, "Not a number.")
        Else
            ' A valid number clears whatever mark the box had.
            ErrorProvider1.SetError(Nud, "")
        End If
    End Sub

#End Region

#Region "Einwirkzeiten (wie Parkplatz)"

    ''' <summary>
    ''' A picker change writes minutes to the box, and the box's TextChanged then updates the picker
    ''' in turn.
    ''' </summary>
    Private Sub DtpTime_D_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DtpTime_D.ValueChanged
        ' Minutes since midnight, seconds as a fraction: 07:30:30 gives 450.5.
        TBx_Min_D.Text = DtpTime_D.Value.Hour * 60 + DtpTime_D.Value.Minute + (DtpTime_D.Value.Second / 60)
    End Sub

    Private Sub DtpTime_E_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DtpTime_E.ValueChanged
        TBx_Min_E.Text = DtpTime_E.Value.Hour * 60 + DtpTime_E.Value.Minute + (DtpTime_E.Value.Second / 60)
    End Sub

    Private Sub DtpTime_N_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DtpTime_N.ValueChanged
        TBx_Min_N.Text = DtpTime_N.Value.Hour * 60 + DtpTime_N.Value.Minute + (DtpTime_N.Value.Second / 60)
    End Sub

    ''' <summary>
    ''' Keeps the picker in line with typed minutes; the box that raised the event selects its
    ''' matching picker by reference.
    ''' </summary>
    Private Sub TBx_Min_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TBx_Min_D.TextChanged, TBx_Min_E.TextChanged, TBx_Min_N.TextChanged
        Dim Tbx As TextBox = CType(sender, TextBox)
        Dim Dtp As DateTimePicker = If(Tbx Is TBx_Min_D, DtpTime_D, If(Tbx Is TBx_Min_E, DtpTime_E, DtpTime_N))
        ' Empty text sets the picker to 00:00; -1 is not mirrored to the picker.
        If Tbx.Text = "" Then
            Dtp.Value = Funktionen.ConvertTime(0)
        ElseIf Val(Tbx.Text) <> -1 Then
            Dtp.Value = Funktionen.ConvertTime(Val(Tbx.Text))
        End If
    End Sub

    ''' <summary>
    ''' Once a time passes validation, its mark is removed.
    ''' </summary>
    Private Sub TBx_Min_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBx_Min_D.Validated, TBx_Min_E.Validated, TBx_Min_N.Validated
        ErrorProvider1.SetError(CType(sender, TextBox), "")
    End Sub

    ''' <summary>
    ''' For example, "1500" and "abc" are refused, while "" and "-1" pass.
    ''' </summary>
    Private Sub TBx_Min_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBx_Min_D.Validating, TBx_Min_E.Validating, TBx_Min_N.Validating
        Dim Tbx As TextBox = CType(sender, TextBox)
        ' 1440 minutes (24 h) or more, and text that is not a number, are refused.
        If Val(Tbx.Text) >= 1440 Or ((Not IsNumeric(Tbx.Text)) And (Tbx.Text <> "")) Then
            e.Cancel = True
            Tbx.Select(0, Tbx.Text.Length)
            ErrorProvider1.SetError(Tbx, "Not a valid time.")
        End If
    End Sub

#End Region

#Region "Grafik"

    ''' <summary>
    ''' The mouse position chooses the highlighted bar in PictureBox1_Paint.
    ''' </summary>
    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        _mx = e.X
        _my = e.Y
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Bars of the source spectrum as SpektrenForm draws them: bar i at x = 26 + 20·i (8 = sum),
    ''' height level/2 in a 70 px box; the bar under the mouse is named in the box on the right.
    ''' </summary>
    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim grfx As Graphics = e.Graphics
        Dim barwidth As Single = 20
        ' calcEmission runs before the array is read; the array holds the eight bands and the sum.
        aSpekt.calcEmission()
        Dim Werte() As Double = aSpekt.GetSpektrumArray()
        Dim Namen() As String = {"63 Hz", "125 Hz", "250 Hz", "500 Hz", "1000 Hz", "2000 Hz", "4000 Hz", "8000 Hz", "Sum"}
        ' To find the bar under the mouse, x = 75 gives (75 − 26) / 20 = 2.45, which is bar 2 (250
        ' Hz). An x left of 26 gives 0, and an x beyond the sum bar gives 8.
        Dim centX As Integer = Math.Min(8, Math.Max(0, CInt(Math.Truncate((_mx - 26) / barwidth))))

        For i As Integer = 0 To 8
            ' The bar height is half the level in pixels, drawn up from the bottom of the 70 px
            ' box; 80 dB(A) gives a 40 px bar starting at y = 30.
            Dim Level As Single = CSng(Werte(i) / 2)
            Dim SpalteY As Single = 70 - Level
            ' Negative levels, and levels above 140 that would start above the box, are drawn as a
            ' 1 px bar at the top.
            If Level < 0 Or SpalteY < 0 Then
                Level = 1
                SpalteY = 1
            End If
            ' The highlighted bar is drawn darker, with alpha 99 instead of 60.
            Using Pinsel As New SolidBrush(Color.FromArgb(If(i = centX, 99, 60), 10, 10, 10))
                grfx.FillRectangle(Pinsel, i * barwidth + 26, SpalteY, barwidth, Level)
            End Using
            grfx.DrawRectangle(Pens.Black, i * barwidth + 27, SpalteY, barwidth - 2, Level - 1)
        Next

        Dim format As New StringFormat()
        format.LineAlignment = StringAlignment.Center
        format.Alignment = StringAlignment.Near
        Using Schrift As New Font("Arial", 9)
            ' The white box on the right is cleared on each paint before the name and value are
            ' written.
            grfx.FillRectangle(Brushes.White, 230, 0, 80, 70)
            grfx.DrawString(Namen(centX), Schrift, Brushes.Black, 233, 20, format)
            grfx.DrawString(Werte(centX) & "dB(A)", Schrift, Brushes.Black, 233, 35, format)
        End Using
    End Sub

    ''' <summary>
    ''' The chosen directivity, turned by the offset to north, drawn as RichtWirkungForm draws it.
    ''' </summary>
    Private Sub PictureBox2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox2.Paint
        ' Nothing is drawn when the directivity is off or its ID is not in RWirk_dB.
        If Not CheckBox3.Checked Then Exit Sub
        Dim Rw As RichtWirkungClass.RWirkung = RWirk_dB.FindRichtwirkungByID(LblRwSpec_ID.Text)
        If IsNothing(Rw) Then Exit Sub
        ' Twelve values at 30° steps, from D30 to D360, are passed together with the axis offset.
        My.Forms.RichtWirkungForm.Draw_RW_Image(e.Graphics, New Double() {Rw.D30, Rw.D60, Rw.D90, Rw.D120, Rw.D150, Rw.D180, Rw.D210, Rw.D240, Rw.D270, Rw.D300, Rw.D330, Rw.D360}, Offset_Axis.Value)
    End Sub

#End Region

End Class
