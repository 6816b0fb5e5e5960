' Edits the attribute fields of one rail noise source shape in a TatukGIS SHP layer and computes
' its day, evening and night emission levels from a train list. InitQuelle must run before the
' form is shown: it stores the layer name and shape UID, resets every control, then fills each
' control through the layer's key-to-field mapping in LayerV, with InitFlag holding back
' recalculation while values load. In computed mode the train ID box and correction group are
' active, and changes to them rerun calcLmE, which writes the results into the level boxes.
' Button3 writes back through SaveChanges, which first queues an undo item; Button5 restores the
' geometry from WKT captured at load. IsCancel tells the caller which button closed the form.
Imports TatukGIS.NDK
Public Class Schall03_Editor
    ''' <summary>
    ''' Set by InitQuelle and read by SaveChanges, which fetches the shape again by these two values
    ''' instead of using ashp.
    ''' </summary>
    Private AShapeUID As Integer
    Private ALayerName As String
    Private frmRefl As New Form
    ''' <summary>
    ''' True only while InitQuelle fills controls, so the correction ValueChanged handlers do not
    ''' call calcLmE once per loaded value.
    ''' </summary>
    Private InitFlag As Boolean = False
    ''' <summary>
    ''' Shape loaded by InitQuelle; it stays Nothing when the layer is not SHP or the UID is not
    ''' found, which Button4 and Button5 check.
    ''' </summary>
    Public ashp As TGIS_Shape
    ''' <summary>
    ''' Geometry as WKT at load time; SaveChanges puts it in the undo item and Button5 rebuilds the
    ''' shape from it.
    ''' </summary>
    Private Undo_Geometrie As String = ""
    ''' <summary>
    ''' Stays True unless Button3 saved; the caller reads it after the form closes.
    ''' </summary>
    Public IsCancel As Boolean = True
    ''' <summary>
    ''' UID field value read at load, or empty when the layer has no UID mapping; SaveChanges
    ''' creates a GUID only when this is blank.
    ''' </summary>
    Private UUID As String
    Private Sub Schall03_Editor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' German captions are set only for Sprachen.deutsch; otherwise the designer texts stay.
        If Sprache = Sprachen.deutsch Then
            Me.Text = "Editor Schiene"
            Me.Button1.Text = "Zugklassen"
            Me.Label5.Text = "Kommentar:"
            Me.GroupBox8.Text = "Geometrie:"
            Me.Button4.Text = "Bearbeiten"
        End If


    End Sub
    ''' <summary>
    ''' Resets every control before loading, so nothing from an earlier call remains when the layer
    ''' or shape cannot be found. N_Bonus defaults to 5, the other numbers to 0.
    ''' </summary>
    Public Sub InitQuelle(ByVal shpUID As Integer, ByVal LayerName As String)


        Dim _Layer As New TGIS_LayerSHP
        Dim utils As New TGIS_Utils
        AShapeUID = shpUID
        ALayerName = LayerName
        ashp = Nothing
        InitFlag = True
        Me.TxtB_Comment.Text = ""
        N_CORR_BA.Value = 0
        N_CORR_BR.Value = 0
        N_CORR_CR.Value = 0
        N_CORR_CU.Value = 0
        N_MehrfachRefl.Value = 0
        N_Lme_D.Value = 0
        N_Lme_E.Value = 0
        N_LmE_N.Value = 0
        N_Bonus.Value = 5
        N_Lme_D.Enabled = True
        N_Lme_E.Enabled = True
        N_LmE_N.Enabled = True
        ' Starts disabled; setTextBox enables it when EMIS_ID is mapped, and direct-input mode
        ' disables it again below.
        TxtB_ID.Enabled = False
        N_CORR_BA.Enabled = True
        N_CORR_BR.Enabled = True
        N_CORR_CR.Enabled = True
        N_CORR_CU.Enabled = True
        N_MehrfachRefl.Enabled = True
        N_Bonus.Enabled = True
        RadioButton2.Enabled = True
        TxtB_Z1Abs.Text = ""
        TxtB_Z1Rel.Text = ""
        TxtB_Z2Abs.Text = ""
        TxtB_Z2Rel.Text = ""
        ErrorProvider1.Clear()

        ' Only SHP layers are handled; for any other layer type the controls stay reset and ashp
        ' stays Nothing.
        If Form1.GIS.Get(LayerName).GetType.Name = "TGIS_LayerSHP" Then
            _Layer = Form1.GIS.Get(LayerName)
            If _Layer Is Nothing Then Exit Sub


            Dim shp As TGIS_Shape = _Layer.GetShape(shpUID)
            If shp Is Nothing Then Exit Sub

            ashp = shp

            Undo_Geometrie = shp.ExportToWKT

            Dim belfeld() As String = LayerV.LayerListe(LayerName).GetBelegteFelder
            Dim x As Integer = belfeld.Length
            Dim i As Integer = x - 1

            UUID = ""
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("UID") = True Then
                Dim feld As String = LayerV.LayerListe(LayerName).FeldZuordnung("UID").Feldname
                UUID = shp.GetField(feld)
            End If


            Call setTextBox(TxtB_Comment, LayerName, shp, "NAME")
            Call setTextBox(TxtB_Z1Rel, LayerName, shp, "Z1_Rel")
            Call setTextBox(TxtB_Z1Abs, LayerName, shp, "Z1_Abs")
            Call setTextBox(TxtB_Z2Rel, LayerName, shp, "Z2_Rel")
            Call setTextBox(TxtB_Z2Abs, LayerName, shp, "Z2_Abs")

            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("EMI_TYPE") = True Then
                Dim feld As String = LayerV.LayerListe(LayerName).FeldZuordnung("EMI_TYPE").Feldname
                Dim _val As Object = shp.GetField(feld)

                ' Compares the field value with "1" and "2"; any other value, including empty,
                ' falls back to RadioButton1 (direct input).
                Select Case _val
                    Case "1"
                        RadioButton1.Checked = True
                    Case "2"
                        RadioButton2.Checked = True
                    Case Else
                        RadioButton1.Checked = True
                End Select

                ' Called directly because setting Checked to the value it already has raises no
                ' CheckedChanged, so the enabling would otherwise not match the loaded mode.
                Call Disable_Enable_Elements(RadioButton1.Checked)

            Else
                ' Without an EMI_TYPE mapping only direct input is possible, and the error marker
                ' flags the missing key.
                RadioButton1.Checked = True
                RadioButton2.Enabled = False
                ErrorProvider1.SetError(RadioButton1, "Missing Field-Key EMI_TYPE")
            End If

            ' Setting the ID text raises TextChanged regardless of InitFlag, which rebuilds the
            ' train table and runs calcLmE at this point.
            Call setTextBox(TxtB_ID, LayerName, shp, "EMIS_ID")
            If RadioButton1.Checked = True Then
                TxtB_ID.Enabled = False
            End If
            ' The stored levels load after EMIS_ID and overwrite the values calcLmE just put in
            ' these boxes; only computed mode recomputes them again below.
            Call SetNumeric_U_D(N_Lme_D, LayerName, shp, "LME_D")
            Call SetNumeric_U_D(N_Lme_E, LayerName, shp, "LME_E")
            Call SetNumeric_U_D(N_LmE_N, LayerName, shp, "LME_N")

            Call SetNumeric_U_D(N_CORR_CU, LayerName, shp, "CORR_CU")
            Call SetNumeric_U_D(N_CORR_BA, LayerName, shp, "CORR_BA")
            Call SetNumeric_U_D(N_CORR_CR, LayerName, shp, "CORR_CR")
            Call SetNumeric_U_D(N_CORR_BR, LayerName, shp, "CORR_BR")
            Call SetNumeric_U_D(N_Bonus, LayerName, shp, "BONUS")
            Call SetNumeric_U_D(N_MehrfachRefl, LayerName, shp, "DR2K")


            If RadioButton2.Checked = True Then
                Call calcLmE()
            End If


        End If

        ' From here on, edits to the corrections recompute the levels.
        InitFlag = False
    End Sub
    ''' <summary>
    ''' Fetches the shape again by the stored layer and UID. Before any field is written, it queues
    ''' an undo item with a copy of the shape and the load-time WKT, so geometry edits made through
    ''' Button4 can also be reverted.
    ''' </summary>
    Public Sub SaveChanges()


        Dim utils As New TGIS_Utils

        If Form1.GIS.Get(ALayerName).GetType.Name = "TGIS_LayerSHP" Then

            Dim _Layer As New TGIS_LayerSHP
            _Layer = Form1.GIS.Get(ALayerName)
            If _Layer Is Nothing Then Exit Sub

            Dim feld As String = ""

            Dim shp As TGIS_Shape = _Layer.GetShape(AShapeUID)
            If shp Is Nothing Then Exit Sub
            Dim und As New UndoItem
            und.UndoArt = enmUndoArt.dBFields_Geometrie
            und.shpUID = AShapeUID
            und.LayerName = ALayerName
            und.Shape = shp.CreateCopy
            und.ShapeWTK = Undo_Geometrie
            Form1.Undo.AddUndo = und

            ' Fields are written to the object MakeEditable returns, not to the one read above.
            shp = shp.MakeEditable

            Call saveVal(TxtB_Comment, ALayerName, shp, "NAME")

            Call saveVal(TxtB_Z1Rel, ALayerName, shp, "Z1_Rel")
            Call saveVal(TxtB_Z2Rel, ALayerName, shp, "Z2_Rel")
            Call saveVal(TxtB_Z1Abs, ALayerName, shp, "Z1_Abs")
            Call saveVal(TxtB_Z2Abs, ALayerName, shp, "Z2_Abs")

            ' An empty field name from the layer's indexer counts as unmapped, and the write is
            ' skipped.
            feld = LayerV.LayerListe(ALayerName)("EMI_TYPE")
            If feld <> "" Then
                ' Writes 1 first, then 2 when RadioButton2 is checked, so the field ends as 2 in
                ' computed mode and 1 otherwise.
                shp.SetField(feld, 1)
                If RadioButton1.Checked = True Then
                    shp.SetField(feld, 1)
                End If


                If RadioButton2.Checked = True Then
                    shp.SetField(feld, 2)
                End If
            End If


            Call saveVal(TxtB_ID, ALayerName, shp, "EMIS_ID")
            Call saveVal(N_Lme_D, ALayerName, shp, "LME_D")
            Call saveVal(N_Lme_E, ALayerName, shp, "LME_E")
            Call saveVal(N_LmE_N, ALayerName, shp, "LME_N")


            Call saveVal(N_CORR_BA, ALayerName, shp, "CORR_BA")
            Call saveVal(N_CORR_BR, ALayerName, shp, "CORR_BR")
            Call saveVal(N_CORR_CR, ALayerName, shp, "CORR_CR")
            Call saveVal(N_CORR_CU, ALayerName, shp, "CORR_CU")

            Call saveVal(N_MehrfachRefl, ALayerName, shp, "DR2K")
            Call saveVal(N_Bonus, ALayerName, shp, "BONUS")

            ' A new GUID is written only when a UID field is mapped and the shape had no UID at
            ' load; an existing UID is kept.
            feld = LayerV.LayerListe(ALayerName)("UID")
            If feld <> "" Then
                If UUID.Trim = "" Then
                    shp.SetField(feld, System.Guid.NewGuid.ToString)
                End If
            End If

            Form1.SetInfo(shp.Layer.Name, shp.Uid)

        End If


    End Sub
    ''' <summary>
    ''' Copies bonus, the four corrections and DR2K from the controls, takes the trains matching the
    ''' current ID text from Zug_dB, and writes the three computed levels into the level boxes.
    ''' Those boxes have no ValueChanged handler here, so writing them does not loop back.
    ''' </summary>
    Public Sub calcLmE()


        Dim _schiene03 As New LmE_Berechnung.Schiene03_LmE
        _schiene03.Bonus = N_Bonus.Value
        _schiene03.CORR_BA = N_CORR_BA.Value
        _schiene03.CORR_BR = N_CORR_BR.Value
        _schiene03.CORR_CR = N_CORR_CR.Value
        _schiene03.CORR_CU = N_CORR_CU.Value
        _schiene03.DR2K = N_MehrfachRefl.Value
        _schiene03.ZugListe = Zug_dB.Find_all_Trains_with_ID(TxtB_ID.Text)
        _schiene03.CalcLmE()
        N_Lme_D.Value = _schiene03.LME_D
        N_Lme_E.Value = _schiene03.LME_E
        N_LmE_N.Value = _schiene03.LME_N
    End Sub


    ''' <summary>
    ''' A mapped key puts the shape's field value into the box and enables it; an unmapped key
    ''' disables the box and flags the key. The existing text is not cleared here.
    ''' </summary>
    Public Sub setTextBox(ByVal _TextBox As TextBox, ByVal LayerN As String, ByVal Shp As TGIS_Shape, ByVal Key As String)

        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) = True Then
            Dim feld As String = LayerV.LayerListe(LayerN).FeldZuordnung(Key).Feldname
            _TextBox.Text = Shp.GetField(feld)
            _TextBox.Enabled = True
        Else
            _TextBox.Enabled = False
            ErrorProvider1.SetError(_TextBox, "Missing Field-Key: " & Key)
        End If

    End Sub

    ''' <summary>
    ''' Resolves the field name for Key and writes NumericUpDown.Value or TextBox.Text to it. Other
    ''' control types and unmapped keys write nothing.
    ''' </summary>
    Public Sub saveVal(ByVal _Item As Object, ByVal LayerN As String, ByVal Shp As TGIS_Shape, ByVal Key As String)

        Me.Name = LayerV.LayerListe(LayerN)(Key)
        If Me.Name <> "" Then

            Dim feld As String = ""

            Select Case True
                Case TypeOf (_Item) Is NumericUpDown
                    Shp.SetField(Me.Name, CType(_Item, NumericUpDown).Value)
                Case TypeOf (_Item) Is TextBox
                    Shp.SetField(Me.Name, CType(_Item, TextBox).Text)
            End Select
        End If

    End Sub
    ''' <summary>
    ''' A non-numeric or empty field gives 0; for example "12.5" gives 12.5 and "" gives 0. The
    ''' value must lie within the control's Minimum..Maximum, which NumericUpDown requires. An
    ''' unmapped key disables the control and leaves the value set by InitQuelle.
    ''' </summary>
    Public Sub SetNumeric_U_D(ByVal _NumericUpDown As NumericUpDown, ByVal LayerN As String, ByVal Shp As TGIS_Shape, ByVal Key As String)

        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) = True Then
            Dim feld As String = LayerV.LayerListe(LayerN).FeldZuordnung(Key).Feldname

            If IsNumeric(Shp.GetField(feld)) = True Then
                _NumericUpDown.Value = CDec(Shp.GetField(feld))
            Else
                _NumericUpDown.Value = 0
            End If


        Else
            _NumericUpDown.Enabled = False
            ErrorProvider1.SetError(_NumericUpDown, "Missing Field-Key: " & Key)
        End If

    End Sub

    ''' <summary>
    ''' The geometry editor works on ashp itself, which is why Button5 can rebuild it from
    ''' Undo_Geometrie.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If IsNothing(ashp) Then Exit Sub
        Geometrie_Editor.InitGeometrie(ashp)
        Geometrie_Editor.ShowDialog()
    End Sub


    ''' <summary>
    ''' Fires when RadioButton1 is both checked and unchecked, so this one handler also covers
    ''' switching to RadioButton2.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        Call Disable_Enable_Elements(RadioButton1.Checked)
    End Sub

    ''' <summary>
    ''' True means direct input: the level boxes are editable and the train ID and GroupBox2 are
    ''' locked. False reverses this for computed levels.
    ''' </summary>
    Public Sub Disable_Enable_Elements(ByVal _enabled As Boolean)
        If _enabled = True Then
            N_Lme_D.Enabled = True
            N_Lme_E.Enabled = True
            N_LmE_N.Enabled = True
            TxtB_ID.Enabled = False
            GroupBox2.Enabled = False
        Else
            N_Lme_D.Enabled = False
            N_Lme_E.Enabled = False
            N_LmE_N.Enabled = False
            TxtB_ID.Enabled = True
            GroupBox2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Each change of the ID text rebuilds the train table and recomputes the levels.
    ''' </summary>
    Private Sub TxtB_ID_TextChanged(sender As Object, e As EventArgs) Handles TxtB_ID.TextChanged
        Call initZugtabelle()
    End Sub

    Public Sub initZugtabelle()
        Dim dt As DataTable = Zug_dB.ConvertToDataTable(Me.TxtB_ID.Text)
        Me.DataGridView1.DataSource = dt
        ' An empty train data base gives a table without columns: nothing to lay out, no trains.
        If dt.Columns.Count = 0 Then Call calcLmE() : Exit Sub
        ' Assumes the table from Zug_dB has all of these named columns once it has any columns.
        Me.DataGridView1.Columns("Name").DisplayIndex = 0
        Me.DataGridView1.Columns("ID").DisplayIndex = 1
        Me.DataGridView1.Columns("ID").HeaderText = "ID"
        Me.DataGridView1.Columns("TRC_CORR").DisplayIndex = 2
        Me.DataGridView1.Columns("TRC_CORR").HeaderText = "DFz" & vbCrLf & "dB"
        Me.DataGridView1.Columns("TRC_P").DisplayIndex = 3
        Me.DataGridView1.Columns("TRC_P").HeaderText = "p" & vbCrLf & "%"
        Me.DataGridView1.Columns("TRC_L").DisplayIndex = 4
        Me.DataGridView1.Columns("TRC_L").HeaderText = "l/Zug" & vbCrLf & "m"
        Me.DataGridView1.Columns("TRC_V").DisplayIndex = 5
        Me.DataGridView1.Columns("TRC_V").HeaderText = "v" & vbCrLf & "km/h"
        Me.DataGridView1.Columns("TRC_ND").DisplayIndex = 6
        Me.DataGridView1.Columns("TRC_ND").HeaderText = "Zahl" & vbCrLf & "Tag"
        Me.DataGridView1.Columns("TRC_NE").DisplayIndex = 7
        Me.DataGridView1.Columns("TRC_NE").HeaderText = "Zahl" & vbCrLf & "Abend"
        Me.DataGridView1.Columns("TRC_NN").DisplayIndex = 8
        Me.DataGridView1.Columns("TRC_NN").HeaderText = "Zahl" & vbCrLf & "Nacht"
        Me.DataGridView1.Columns("UID").Visible = False
        Me.DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToAddRows = False
        If dt.Rows.Count > 0 Then Me.DataGridView1.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders)
        Me.DataGridView1.ReadOnly = True
        Call calcLmE()
    End Sub

    ''' <summary>
    ''' The six correction handlers share one rule: recompute only outside InitQuelle.
    ''' </summary>
    Private Sub N_CORR_CU_ValueChanged(sender As Object, e As EventArgs) Handles N_CORR_CU.ValueChanged
        If InitFlag = False Then
            Call calcLmE()
        End If
    End Sub

    Private Sub N_CORR_CR_ValueChanged(sender As Object, e As EventArgs) Handles N_CORR_CR.ValueChanged
        If InitFlag = False Then
            Call calcLmE()
        End If
    End Sub

    Private Sub N_CORR_BA_ValueChanged(sender As Object, e As EventArgs) Handles N_CORR_BA.ValueChanged
        If InitFlag = False Then
            Call calcLmE()
        End If
    End Sub

    Private Sub N_CORR_BR_ValueChanged(sender As Object, e As EventArgs) Handles N_CORR_BR.ValueChanged
        If InitFlag = False Then
            Call calcLmE()
        End If
    End Sub

    Private Sub N_Bonus_ValueChanged(sender As Object, e As EventArgs) Handles N_Bonus.ValueChanged
        If InitFlag = False Then
            Call calcLmE()
        End If
    End Sub


    Private Sub N_MehrfachRefl_ValueChanged(sender As Object, e As EventArgs) Handles N_MehrfachRefl.ValueChanged
        If InitFlag = False Then
            Call calcLmE()
        End If
    End Sub

    ''' <summary>
    ''' Saves and marks the result as not cancelled before closing.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Call SaveChanges()
        IsCancel = False
        Me.Close()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click


        ' Drops edits made through the geometry editor, if a shape was loaded, by rebuilding the
        ' shape from the WKT captured at load.
        If Not IsNothing(ashp) Then
            ashp = ashp.MakeEditable
            ashp.Reset()
            ashp.ImportFromWKT(Undo_Geometrie)
            ' Repairs the reimported geometry; the repaired shape replaces ashp.
            Dim _Reparatie As New TGIS_Topology
            ashp = _Reparatie.FixShape(ashp)
        End If

        IsCancel = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Double-clicks on the header row have a negative index and are ignored. Opens the train
    ''' category dialog on the clicked train, then rebuilds the table and levels, since the train
    ''' data may have changed.
    ''' </summary>
    Private Sub DataGridView1_CellMouseDoubleClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        Dim uid As String = DataGridView1.Rows(e.RowIndex).Cells("UID").Value
        Zug_Kategorie_Tabelle.SelRow = Zug_dB.Find_Tarain_By_UID(uid)
        Zug_Kategorie_Tabelle.ShowDialog()
        Call initZugtabelle()
    End Sub

    ''' <summary>
    ''' Opens the train category dialog without a preselected train, then refreshes the table and
    ''' levels in the same way.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Zug_Kategorie_Tabelle.ShowDialog()
        Call initZugtabelle()
    End Sub
End Class
