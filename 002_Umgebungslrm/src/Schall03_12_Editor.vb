''' <summary>
''' Edits the attribute fields of one shape in a TatukGIS SHP layer, together with the train list
''' and the day and night sound power levels computed from them. InitQuelle finds each layer field
''' through the FeldZuordnung mapping of LayerV and loads the shape's values into the controls, with
''' InitFlag set to hold back recalculation. Changing the emission ID, a correction or the speed
''' rebuilds the train grid through initZugtabelle, which then calls calcLw_D_N to refresh the level
''' labels and text boxes. Button3 runs SaveChanges, which registers an undo item and writes the
''' controls back into the shape. Escape and Button5 restore the geometry from the WKT taken at load
''' time. IsCancel tells the caller which of these closed the form, and InitQuelle must run before
''' SaveChanges because it sets the layer name and shape UID that SaveChanges uses to find the shape
''' again.
''' </summary>
Public Class Schall03_12_Editor


    ''' <summary>
    ''' Set by InitQuelle. SaveChanges uses it to fetch the shape again, so the saved shape is found
    ''' by UID and not taken from ashp.
    ''' </summary>
    Private AShapeUID As Integer
    Private ALayerName As String
    Private frmRefl As New Form
    ''' <summary>
    ''' True only while InitQuelle runs. Most ValueChanged and SelectedIndexChanged handlers check
    ''' it, so each loaded field does not start a table rebuild and recalculation.
    ''' </summary>
    Private InitFlag As Boolean = False
    ''' <summary>
    ''' The shape as loaded, or Nothing when loading stopped early. Button4 passes it to the
    ''' geometry editor, and the restore paths replace it with an editable, topology-fixed shape.
    ''' </summary>
    Public ashp As TatukGIS.NDK.TGIS_Shape
    ''' <summary>
    ''' WKT of the geometry as it was when InitQuelle read the shape. Both restore paths import it,
    ''' and SaveChanges stores it in the undo item, so an undo returns to the geometry from before
    ''' any geometry editing in this session.
    ''' </summary>
    Private Undo_Geometrie As String = ""
    ''' <summary>
    ''' Starts True, and SaveChanges followed by Button3 is the only path that sets it False. A
    ''' caller that never reaches a save therefore sees a cancel.
    ''' </summary>
    Public IsCancel As Boolean = True
    ''' <summary>
    ''' The UID field value read at load time, or an empty string when the layer has no UID mapping.
    ''' SaveChanges writes a new GUID only when this is blank, so an existing identifier is never
    ''' replaced.
    ''' </summary>
    Dim UUID As String

    ''' <summary>
    ''' KeyPreview is set on the form, so Escape reaches this handler whichever control has focus.
    ''' Without a shape loaded by InitQuelle it only closes the window.
    ''' </summary>
    Private Sub Schall03_12_Editor_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Escape Then
            ' The shape, if one was loaded, must be made editable before Reset and ImportFromWKT.
            ' The result of FixShape is kept because it returns the shape to use from then on.
            If Not IsNothing(Me.ashp) Then
                Me.ashp = Me.ashp.MakeEditable
                Me.ashp.Reset()
                Me.ashp.ImportFromWKT(Undo_Geometrie)
                Dim Aopo As New TatukGIS.NDK.TGIS_Topology
                Me.ashp = Aopo.FixShape(Me.ashp)
            End If
            ' Clears the missing-field markers that setTextBox, SetNumeric_U_D and SetComboBox
            ' set, so they do not show when the form is next opened.
            ErrorProvider1.Clear()
            Me.IsCancel = True
            Me.Close()
        End If
    End Sub
    Private Sub Schall03_Editor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The tooltips are set on every load in every language; only the captions below depend on
        ' Sprache.
        ToolTip1.SetToolTip(Me.N_CORR_KL, "Korrektur KL nach Tabelle 11, Spalte C")
        ToolTip1.SetToolTip(Me.N_CORR_KLA, "Korrektur KLA nach Tabelle 11, Spalte D")
        ToolTip1.SetToolTip(Me.N_CORR_KLM, "Minderung Brücke nach Tabelle 9 bzw. Tabelle 16")
        ' German captions are applied only when Sprache is deutsch; for any other value the
        ' captions set in the designer stay.
        If Sprache = Sprachen.deutsch Then
            Me.Text = "Editor Schall 03 - 2012"
            Me.Button1.Text = "Zugklassen"
            Me.Label5.Text = "NAME:"
            Me.GroupBox8.Text = "Geometrie:"
            Me.Button4.Text = "Bearbeiten"
        End If
    End Sub

    Public Sub InitQuelle(ByVal shpUID As Integer, ByVal LayerName As String)
        Dim Shp As New TatukGIS.NDK.TGIS_LayerSHP
        Dim i As Integer
        Dim Ut As New TatukGIS.NDK.TGIS_Utils
        Me.AShapeUID = shpUID
        Me.ALayerName = LayerName
        ' Cleared first so that an early exit below leaves no shape from an earlier call, which
        ' Button4 and the restore paths would otherwise use.
        Me.ashp = Nothing
        ' Set before the combo boxes and numeric fields are reset. Their SelectedIndex and Value
        ' changes would otherwise rebuild the train table for each control.
        Me.InitFlag = True
        Me.TxtB_NR.Text = ""
        Me.TxtB_NAME.Text = ""
        Me.TxtB_GROUP.Text = ""
        ' Index 0 is the first entry of whichever list InitComboBox_STB_ZUG last filled.
        ' SetComboBox below replaces it only when the stored text matches an item.
        Me.C_CORR_c1.SelectedIndex = 0
        Me.C_CORR_C2.SelectedIndex = 0
        Me.C_CORR_BR.SelectedIndex = 0
        Me.N_CORR_KL.Value = 0
        Me.N_CORR_KLA.Value = 0
        Me.N_CORR_KLM.Value = 0
        Me.Label_LwD.Text = ""
        Me.Label_LwN.Text = ""
        ' Controls are re-enabled here because the setter helpers disable any control whose field
        ' key is missing, and that state would otherwise carry over to the next shape.
        Me.TxtB_ID.Enabled = True
        Me.C_CORR_c1.Enabled = True
        Me.C_CORR_C2.Enabled = True
        Me.C_CORR_BR.Enabled = True
        Me.N_CORR_KL.Enabled = True
        Me.N_CORR_KLA.Enabled = True
        Me.N_CORR_KLM.Enabled = True
        Me.TxtB_Z1Abs.Text = ""
        Me.TxtB_Z1Rel.Text = ""
        Me.TxtB_Z2Abs.Text = ""
        Me.TxtB_Z2Rel.Text = ""
        ErrorProvider1.Clear()
        ' Only SHP layers are handled. For any other layer type the form keeps the reset values
        ' from above, and ashp stays Nothing.
        If Form1.GIS.Get(LayerName).GetType.Name = "TGIS_LayerSHP" Then
            Shp = Form1.GIS.Get(LayerName)
            If Shp Is Nothing Then
                Exit Sub
            End If
            Dim Ashape As TatukGIS.NDK.TGIS_Shape
            Ashape = Shp.GetShape(shpUID)
            If Ashape Is Nothing Then
                Exit Sub
            End If
            Me.ashp = Ashape
            ' Captured before any editing, so the restore paths and the undo item both refer to
            ' the geometry as it was when the form opened.
            Undo_Geometrie = Ashape.ExportToWKT
            Dim Feld() As String
            Feld = LayerV.LayerListe(LayerName).GetBelegteFelder
            Dim Anzahl As Integer
            Anzahl = Feld.Length
            i = Anzahl - 1
            Me.UUID = ""
            Dim UID_Key As String
            ' Without a UID mapping, UUID stays empty. SaveChanges then also finds no UID field
            ' name and writes nothing.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("UID") = True Then
                UID_Key = LayerV.LayerListe(LayerName).FeldZuordnung.Item("UID").Feldname
                Me.UUID = Ashape.GetField(UID_Key)
            End If
            setTextBox(TxtB_NR, LayerName, Ashape, "NR")
            setTextBox(TxtB_NAME, LayerName, Ashape, "NAME")
            setTextBox(TxtB_GROUP, LayerName, Ashape, "GROUP")
            setTextBox(Me.TxtB_Z1Rel, LayerName, Ashape, "Z1_Rel")
            setTextBox(Me.TxtB_Z1Abs, LayerName, Ashape, "Z1_Abs")
            setTextBox(Me.TxtB_Z2Rel, LayerName, Ashape, "Z2_Rel")
            setTextBox(Me.TxtB_Z2Abs, LayerName, Ashape, "Z2_Abs")

            Dim EMI_TYP_key As String
            ' CheckBox1 is set before the combo boxes are filled. Its CheckedChanged handler
            ' refills C_CORR_c1 and C_CORR_BR with the table 9 or table 16 items, and SetComboBox
            ' below can only match a stored text against the list that is in place. For example, a
            ' stored "4. Mit massiver Platte, Schotter (Tab. 16, Z. 4)" is found only after a
            ' value of "1" has switched to the second list.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("EMI_TYPE") = True Then
                EMI_TYP_key = LayerV.LayerListe(LayerName).FeldZuordnung.Item("EMI_TYPE").Feldname
                Dim V As Object
                V = Ashape.GetField(EMI_TYP_key)
                ' Only "1" checks the box. "0", an empty value and any other text all leave it
                ' unchecked.
                If V = "0" Then
                    Me.CheckBox1.Checked = False
                ElseIf V = "1" Then
                    Me.CheckBox1.Checked = True
                Else
                    Me.CheckBox1.Checked = False
                End If
            Else
                Me.CheckBox1.Checked = False
                ' With no EMI_TYPE mapping, the box is flagged with an error marker, and the block
                ' below also disables it.
                Me.ErrorProvider1.SetError(Me.CheckBox1, "Missing Field-Key EMI_TYPE")
            End If

            setLabel(Me.Label_LwD, LayerName, Ashape, "Lw_D")
            setLabel(Me.Label_LwN, LayerName, Ashape, "Lw_N")
            setTextBox(TextBox1, LayerName, Ashape, "Lw_D_0")
            setTextBox(TextBox2, LayerName, Ashape, "Lw_D_4")
            setTextBox(TextBox3, LayerName, Ashape, "Lw_D_5")

            setTextBox(TextBox4, LayerName, Ashape, "Lw_N_0")
            setTextBox(TextBox5, LayerName, Ashape, "Lw_N_4")
            setTextBox(TextBox6, LayerName, Ashape, "Lw_N_5")

            ' The key for C_CORR_C2 is "CORR_c2" in lower case, which must match the FeldZuordnung
            ' key exactly, as it does in SaveChanges.
            SetComboBox(C_CORR_c1, LayerName, Ashape, "CORR_c1")
            SetComboBox(C_CORR_C2, LayerName, Ashape, "CORR_c2")
            SetComboBox(C_CORR_BR, LayerName, Ashape, "CORR_BR")
            SetNumeric_U_D(Me.N_CORR_KL, LayerName, Ashape, "CORR_KL")
            SetNumeric_U_D(Me.N_CORR_KLM, LayerName, Ashape, "CORR_KLM")
            SetNumeric_U_D(Me.N_CORR_KLA, LayerName, Ashape, "CORR_KLA")
            ' N_VMAX was not reset above, so with no V_MAX mapping it keeps the speed of the
            ' previously loaded shape while being disabled.
            SetNumeric_U_D(Me.N_VMAX, LayerName, Ashape, "V_MAX")
            ' The same EMI_TYPE test is run again, this time with a numeric comparison. When the
            ' key exists, the box always ends up enabled, and it is checked only for the value 1.
            ' When the key is missing, the box ends up unchecked and disabled.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("EMI_TYPE") = True Then
                EMI_TYP_key = LayerV.LayerListe(LayerName).FeldZuordnung.Item("EMI_TYPE").Feldname
                If IsNumeric(Ashape.GetField(EMI_TYP_key)) AndAlso Ashape.GetField(EMI_TYP_key) = 1 Then
                    Me.CheckBox1.Enabled = True
                    Me.CheckBox1.Checked = True
                Else
                    Me.CheckBox1.Enabled = False
                    Me.CheckBox1.Checked = False
                End If
                Me.CheckBox1.Enabled = True
            Else
                Me.CheckBox1.Enabled = False
                Me.CheckBox1.Checked = False
                Me.CheckBox1.Enabled = False
            End If
            ' Changing TxtB_ID fires TxtB_ID_TextChanged even while InitFlag is set. That rebuilds
            ' the train table and overwrites Label_LwD, Label_LwN and TextBox1 to TextBox6 with
            ' values computed from the corrections and speed loaded above. With the same ID as
            ' before, the stored values stay.
            setTextBox(TxtB_ID, LayerName, Ashape, "EMIS_ID")
        End If
        ' Cleared even after an early exit for a non-SHP layer. Later user changes then
        ' recalculate as normal.
        Me.InitFlag = False

    End Sub
    Public Sub SaveChanges()
        Dim ut As New TatukGIS.NDK.TGIS_Utils
        If Form1.GIS.Get(Me.ALayerName).GetType.Name = "TGIS_LayerSHP" Then
            Dim Undo As UndoItem
            Dim Shp As New TatukGIS.NDK.TGIS_LayerSHP
            Shp = Form1.GIS.Get(Me.ALayerName)
            If Shp Is Nothing Then
                Exit Sub
            End If
            Dim key As String = ""
            Dim AshpLayer As TatukGIS.NDK.TGIS_LayerVector = Shp
            Dim Ashape As TatukGIS.NDK.TGIS_Shape
            ' The shape is looked up again by the UID saved at load time, so the fields are
            ' written into the layer's current shape object.
            Ashape = Shp.GetShape(Me.AShapeUID)
            If Ashape Is Nothing Then
                Exit Sub
            End If
            ' The undo item is built before MakeEditable and before any field is written. Its copy
            ' therefore holds the field values before the save, and its WKT holds the geometry as
            ' it was when the form opened.
            Undo = New UndoItem
            Undo.UndoArt = enmUndoArt.dBFields_Geometrie
            Undo.shpUID = Me.AShapeUID
            Undo.LayerName = Me.ALayerName
            Undo.Shape = Ashape.CreateCopy
            Undo.ShapeWTK = Undo_Geometrie
            Form1.Undo.AddUndo = Undo


            ' The editable shape returned here is the one that receives every SetField below.
            ' Writing to the shape from before the call might not reach the layer.
            Ashape = Ashape.MakeEditable

            saveVal(TxtB_NR, Me.ALayerName, Ashape, "NR")

            saveVal(TxtB_NAME, Me.ALayerName, Ashape, "NAME")
            saveVal(TxtB_GROUP, Me.ALayerName, Ashape, "GROUP")

            saveVal(Me.TextBox1, Me.ALayerName, Ashape, "Lw_D_0")
            saveVal(Me.TextBox2, Me.ALayerName, Ashape, "Lw_D_4")
            saveVal(Me.TextBox3, Me.ALayerName, Ashape, "Lw_D_5")

            saveVal(Me.TextBox4, Me.ALayerName, Ashape, "Lw_N_0")
            saveVal(Me.TextBox5, Me.ALayerName, Ashape, "Lw_N_4")
            saveVal(Me.TextBox6, Me.ALayerName, Ashape, "Lw_N_5")


            saveVal(Me.TxtB_Z1Rel, Me.ALayerName, Ashape, "Z1_Rel")
            saveVal(Me.TxtB_Z2Rel, Me.ALayerName, Ashape, "Z2_Rel")
            saveVal(Me.TxtB_Z1Abs, Me.ALayerName, Ashape, "Z1_Abs")
            saveVal(Me.TxtB_Z2Abs, Me.ALayerName, Ashape, "Z2_Abs")
            Dim EMSI_TYPE As String
            EMSI_TYPE = LayerV.LayerListe(Me.ALayerName).GetFeldName("EMI_TYPE")
            ' EMIS_ID and the computed level labels are saved as shown. Label_LwD and Label_LwN
            ' hold the one-decimal text from calcLw_D_N, so the rounded value is what gets stored.
            saveVal(Me.TxtB_ID, Me.ALayerName, Ashape, "EMIS_ID")
            saveVal(Me.Label_LwD, Me.ALayerName, Ashape, "Lw_D")
            saveVal(Me.Label_LwN, Me.ALayerName, Ashape, "Lw_N")
            ' Combo boxes store the full item text, including the number prefix, such as "2. Feste
            ' Fahrbahn mit Absorber". SetComboBox needs that exact text to select the item again.
            saveVal(Me.C_CORR_c1, Me.ALayerName, Ashape, "CORR_c1")
            saveVal(Me.C_CORR_C2, Me.ALayerName, Ashape, "CORR_c2")
            saveVal(Me.N_CORR_KL, Me.ALayerName, Ashape, "CORR_KL")
            saveVal(Me.C_CORR_BR, Me.ALayerName, Ashape, "CORR_BR")
            saveVal(Me.N_CORR_KLM, Me.ALayerName, Ashape, "CORR_KLM")
            saveVal(Me.N_CORR_KLA, Me.ALayerName, Ashape, "CORR_KLA")
            saveVal(Me.N_VMAX, Me.ALayerName, Ashape, "V_MAX")

            EMSI_TYPE = LayerV.LayerListe(Me.ALayerName).GetFeldName("EMI_TYPE")
            ' An empty field name means the layer has no EMI_TYPE mapping, and then no type is
            ' written. Otherwise the checkbox is stored as 1 for checked and 0 for unchecked.
            If EMSI_TYPE <> "" Then
                If Me.CheckBox1.Checked = True Then
                    Ashape.SetField(EMSI_TYPE, 1)

                Else
                    Ashape.SetField(EMSI_TYPE, 0)
                End If
            End If
            '''''''''''''UUID setzen '''''''''''''''''
            key = LayerV.LayerListe(ALayerName).GetFeldName("UID")
            If key <> "" Then
                ' A new GUID string is generated only when the loaded UID was blank, so each shape
                ' keeps the first identifier it was given.
                If Me.UUID.Trim = "" Then
                    Ashape.SetField(key, System.Guid.NewGuid.ToString)
                End If
            End If
            ' Refreshes the main form's information display for the saved shape.
            Form1.SetInfo(Ashape.Layer.Name, Ashape.Uid)
        End If
    End Sub
    ''' <summary>
    ''' Fills the track-type and bridge lists for the two cases. STB False gives the four track
    ''' types and five bridge rows of table 9. STB True gives the four track bed types and six
    ''' bridge rows of table 16. C_CORR_C2 is not touched.
    ''' </summary>
    Public Sub InitComboBox_STB_ZUG(ByVal STB As Boolean)
        ' Clearing the items drops the selection, and the SelectedIndex = 0 below selects again.
        ' Both changes fire the SelectedIndexChanged handlers, which rebuild the train table when
        ' InitFlag is False.
        Me.C_CORR_c1.Items.Clear()
        Me.C_CORR_BR.Items.Clear()
        If STB = False Then
            ' The item texts are what SaveChanges stores and what SetComboBox matches. Rewording
            ' an item stops older stored values from being selected again.
            Me.C_CORR_c1.Items.Add("0. Schwellengleis im Schotterbett")
            Me.C_CORR_c1.Items.Add("1. Feste Fahrbahn")
            Me.C_CORR_c1.Items.Add("2. Feste Fahrbahn mit Absorber")
            Me.C_CORR_c1.Items.Add("3. Bahnübergang")

            Me.C_CORR_BR.Items.Add("0. Keine(Brücke)")
            Me.C_CORR_BR.Items.Add("1. Mit stählernem Überbau (Tab. 9, Z. 1)")
            Me.C_CORR_BR.Items.Add("2. Mit stählernem Überbau, Schotter (Tab. 9, Z. 2)")
            Me.C_CORR_BR.Items.Add("3. Mit massiver Platte, Schotter (Tab. 9, Z. 3)")
            Me.C_CORR_BR.Items.Add("4. Feste Fahrbahn (Tab. 9, Z. 4)")
            Me.C_CORR_c1.SelectedIndex = 0
            Me.C_CORR_BR.SelectedIndex = 0
        Else
            Me.C_CORR_c1.Items.Add("0. Schwellengleis im Schotterbett")
            Me.C_CORR_c1.Items.Add("1. Straßenbündiger Bahnkörper")
            Me.C_CORR_c1.Items.Add("2. Begrünter Bahnkörper (tief)")
            Me.C_CORR_c1.Items.Add("3. Begrünter Bahnkörper (hoch)")

            Me.C_CORR_BR.Items.Add("0. Keine(Brücke)")
            Me.C_CORR_BR.Items.Add("1. Mit stählernem Überbau (Tab. 16, Z. 1)")
            Me.C_CORR_BR.Items.Add("2. Mit stählernem Überbau, Schotter (Tab. 16, Z. 2)")
            Me.C_CORR_BR.Items.Add("3. Mit massiver Platte, Rillenschiene (Tab. 16, Z. 3)")
            Me.C_CORR_BR.Items.Add("4. Mit massiver Platte, Schotter (Tab. 16, Z. 4)")
            Me.C_CORR_BR.Items.Add("5. Mit massiver Platte, feste Fahrbahn (Tab. 16, Z. 5)")
            Me.C_CORR_c1.SelectedIndex = 0
            Me.C_CORR_BR.SelectedIndex = 0
        End If

    End Sub
    ''' <summary>
    ''' Copies the checkbox, the selected correction texts, the numeric corrections and the speed
    ''' into a Schall03_12_Lw instance, together with all trains whose ID matches TxtB_ID, and runs
    ''' its calculation. The results are written back into the form, where SaveChanges picks them
    ''' up.
    ''' </summary>
    Public Sub calcLw_D_N()
        Dim Lw As New LmE_Berechnung.Schall03_12_Lw
        Lw.STB_Flag = Me.CheckBox1.Checked
        Lw.CORR_c1 = Me.C_CORR_c1.SelectedItem
        Lw.CORR_c2 = Me.C_CORR_C2.SelectedItem
        Lw.CORR_BR = Me.C_CORR_BR.SelectedItem
        Lw.CORR_KLM = Me.N_CORR_KLM.Value
        Lw.CORR_KL = Me.N_CORR_KL.Value
        Lw.CORR_KLA = Me.N_CORR_KLA.Value
        Lw.V_MAX = Me.N_VMAX.Value
        Lw.ZugListe = Zug_dB_Schall_03_12.Find_all_Trains_with_ID(Me.TxtB_ID.Text)
        Lw.CalcLw_D_N()
        ' The sums are rounded to one decimal for display and storage, so 78.46 becomes "78.5".
        ' The per-height texts are shown as the calculator formats them.
        Me.Label_LwD.Text = Math.Round(Lw.Lw_D_Sum, 1)
        Me.Label_LwN.Text = Math.Round(Lw.Lw_N_Sum, 1)
        Me.TextBox1.Text = Lw.Lw_D_Fz_0m_as_String
        Me.TextBox2.Text = Lw.Lw_D_Fz_4m_as_String
        Me.TextBox3.Text = Lw.Lw_D_Fz_5m_as_String

        Me.TextBox4.Text = Lw.Lw_N_Fz_0m_as_String
        Me.TextBox5.Text = Lw.Lw_N_Fz_4m_as_String
        Me.TextBox6.Text = Lw.Lw_N_Fz_5m_as_String
    End Sub
    ''' <summary>
    ''' Looks up the real field name for a logical key through FeldZuordnung and shows that field's
    ''' value. A missing key disables the box and sets an error marker, and the box keeps the text
    ''' it had before, which InitQuelle clears beforehand.
    ''' </summary>
    Public Sub setTextBox(ByVal _TextBox As TextBox, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)
        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) = True Then
            Dim FNamekey As String = LayerV.LayerListe(LayerN).FeldZuordnung.Item(Key).Feldname
            _TextBox.Text = Shp.GetField(FNamekey)
            _TextBox.Enabled = True
        Else
            _TextBox.Enabled = False
            Me.ErrorProvider1.SetError(_TextBox, "Missing Field-Key: " & Key)
        End If
    End Sub

    ''' <summary>
    ''' Works like setTextBox, but a missing key only disables the label and sets no error marker.
    ''' </summary>
    Public Sub setLabel(ByVal _Label As Label, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)
        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) = True Then
            Dim FNamekey As String = LayerV.LayerListe(LayerN).FeldZuordnung.Item(Key).Feldname
            _Label.Text = Shp.GetField(FNamekey)
            _Label.Enabled = True
        Else
            _Label.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Writes one control's value into the shape field mapped to Key. An empty field name from
    ''' GetFeldName skips the write. The control type decides what is written: a NumericUpDown gives
    ''' its decimal Value, a ComboBox its SelectedItem, and a TextBox or Label its Text. Controls of
    ''' any other type are ignored.
    ''' </summary>
    Public Sub saveVal(ByVal _Item As Object, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)
        Name = LayerV.LayerListe(LayerN).GetFeldName(Key)
        If Name <> "" Then
            Dim Value As String = ""
            Select Case True
                Case GetType(NumericUpDown).IsInstanceOfType(_Item)
                    Shp.SetField(Name, CType(_Item, NumericUpDown).Value)
                Case GetType(TextBox).IsInstanceOfType(_Item)
                    Shp.SetField(Name, CType(_Item, TextBox).Text)
                Case GetType(ComboBox).IsInstanceOfType(_Item)
                    Shp.SetField(Name, CType(_Item, ComboBox).SelectedItem)
                Case GetType(Label).IsInstanceOfType(_Item)
                    Shp.SetField(Name, CType(_Item, Label).Text)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' A field value that is not numeric, including an empty one, sets the control to 0. A numeric
    ''' value is assigned directly, so it must lie within the control's Minimum and Maximum, because
    ''' the NumericUpDown Value setter throws for values outside them.
    ''' </summary>
    Public Sub SetNumeric_U_D(ByVal _NumericUpDown As NumericUpDown, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)
        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) = True Then
            Dim FNamekey As String = LayerV.LayerListe(LayerN).FeldZuordnung.Item(Key).Feldname
            If IsNumeric(Shp.GetField(FNamekey)) = True Then
                _NumericUpDown.Value = Shp.GetField(FNamekey)
            Else
                _NumericUpDown.Value = 0
            End If
        Else
            _NumericUpDown.Enabled = False
            Me.ErrorProvider1.SetError(_NumericUpDown, "Missing Field-Key: " & Key)
        End If
    End Sub
    ''' <summary>
    ''' The selection is restored by item text. A Nothing value falls back to the first entry; a
    ''' text that is not in the list keeps the current entry (as .NET does; Mono would clear it).
    ''' </summary>
    Public Sub SetComboBox(ByVal _ComboBox As ComboBox, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)
        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) = True Then
            Dim FNamekey As String = LayerV.LayerListe(LayerN).FeldZuordnung.Item(Key).Feldname
            'Feldname holen , z.B. EMI_Shp => CB_STB , Item = CB_STB
            If IsNothing(Shp.GetField(FNamekey)) = False Then
                ' Items.Contains compares the field value with the item objects. The stored text
                ' must therefore equal an item exactly, including its number prefix.
                If _ComboBox.Items.Contains(Shp.GetField(FNamekey)) Then _ComboBox.SelectedItem = Shp.GetField(FNamekey)
            Else
                _ComboBox.SelectedIndex = 0
            End If
        Else
            _ComboBox.Enabled = False
            Me.ErrorProvider1.SetError(_ComboBox, "Missing Field-Key: " & Key)
        End If
    End Sub

    ''' <summary>
    ''' Without a loaded shape, the geometry editor is not opened. Otherwise it edits ashp in a
    ''' modal dialog, and Escape or Button5 can later restore the geometry from Undo_Geometrie.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If IsNothing(Me.ashp) Then Exit Sub
        Geometrie_Editor.InitGeometrie(Me.ashp)
        Geometrie_Editor.ShowDialog()
    End Sub
    ''' <summary>
    ''' The flag works in reverse: True disables TxtB_ID and GroupBox2, and False enables them.
    ''' </summary>
    Public Sub Disable_Enable_Elements(ByVal _enabled As Boolean)
        If _enabled = True Then
            Me.TxtB_ID.Enabled = False
            Me.GroupBox2.Enabled = False
        Else
            Me.TxtB_ID.Enabled = True
            Me.GroupBox2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Unlike the other handlers, this one does not check InitFlag, so loading EMIS_ID in
    ''' InitQuelle also rebuilds the table and recalculates the levels.
    ''' </summary>
    Private Sub TxtB_ID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtB_ID.TextChanged
        ' Hier die aktuelle Zugtabelle füllen
        initZugtabelle()

    End Sub
    Public Sub initZugtabelle()
        Dim Tab As DataTable
        ' The table holds only the trains for the current ID text. An empty result with no columns
        ' exits below, before any formatting and before the levels are recalculated.
        Tab = Zug_dB_Schall_03_12.ConvertToDataTable(Me.TxtB_ID.Text)
        Me.DataGridView1.DataSource = Tab
        If Me.DataGridView1.Columns.Count = 0 Then Exit Sub
        Me.DataGridView1.ColumnHeadersHeight = 25
        Me.DataGridView1.RowHeadersVisible = False
        ' Every column named below must exist in the returned table. The named column indexer
        ' gives no column for an unknown name, and setting its properties then fails.
        Me.DataGridView1.Columns("Name").DisplayIndex = 0
        Me.DataGridView1.Columns("Name").Width = 80
        Me.DataGridView1.Columns("ID").DisplayIndex = 1
        Me.DataGridView1.Columns("ID").HeaderText = "ID"
        Me.DataGridView1.Columns("ID").Width = 40
        Me.DataGridView1.Columns("Fahrzeugarten").DisplayIndex = 2
        Me.DataGridView1.Columns("Fahrzeugarten").HeaderText = "Fahrzeugarten"
        Me.DataGridView1.Columns("Fahrzeugarten").Width = 150

        Me.DataGridView1.Columns("Anz_Tag_h").DisplayIndex = 3
        Me.DataGridView1.Columns("Anz_Tag_h").HeaderText = "Anz. Fahrzeuge" & vbNewLine & "Tag"
        Me.DataGridView1.Columns("Anz_Tag_h").Width = 45

        Me.DataGridView1.Columns("Anz_Nacht_h").DisplayIndex = 4
        Me.DataGridView1.Columns("Anz_Nacht_h").HeaderText = "Anz. Fahrzeuge" & vbNewLine & "Nacht"
        Me.DataGridView1.Columns("Anz_Nacht_h").Width = 45
        Me.DataGridView1.Columns("V").DisplayIndex = 5
        Me.DataGridView1.Columns("V").HeaderText = "v" & vbNewLine & "km/h"
        Me.DataGridView1.Columns("V").Width = 45

        Me.DataGridView1.Columns("nAchs").DisplayIndex = 6
        Me.DataGridView1.Columns("nAchs").HeaderText = "Anzahl" & vbNewLine & "Achsen"
        Me.DataGridView1.Columns("nAchs").Width = 45


        Me.DataGridView1.Columns("Lw_D").DisplayIndex = 7
        Me.DataGridView1.Columns("Lw_D").HeaderText = "Lw',i dB(A)" & vbNewLine & "Tag"
        Me.DataGridView1.Columns("Lw_D").Width = 45

        Me.DataGridView1.Columns("Lw_N").DisplayIndex = 8
        Me.DataGridView1.Columns("Lw_N").HeaderText = "Lw',i dB(A)" & vbNewLine & "Nacht"
        Me.DataGridView1.Columns("Lw_N").Width = 45

        ' UID stays in the table but is hidden, because the double-click handler reads it to find
        ' the train row.
        Me.DataGridView1.Columns("UID").Visible = False
        Me.DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToAddRows = False
        If Tab.Rows.Count > 0 Then Me.DataGridView1.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders)
        Me.DataGridView1.ReadOnly = True
        ' Every rebuild ends with a recalculation, so the handlers that call initZugtabelle
        ' refresh both the grid and the level fields.
        Me.calcLw_D_N()
    End Sub

    ''' <summary>
    ''' This handler is wired to N_CORR_KL only. It recalculates the levels without rebuilding the
    ''' table, unlike the KLA and KLM handlers.
    ''' </summary>
    Private Sub N_CORR_CU_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_CORR_KL.ValueChanged
        If Me.InitFlag = False Then
            Me.calcLw_D_N()
        End If
    End Sub

    Private Sub N_CORR_CR_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.InitFlag = False Then
            Me.calcLw_D_N()
        End If
    End Sub

    Private Sub N_CORR_BA_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.InitFlag = False Then
            Me.calcLw_D_N()
        End If
    End Sub

    Private Sub N_CORR_BR_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.InitFlag = False Then
            Me.calcLw_D_N()
        End If
    End Sub
    Private Sub N_Bonus_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.InitFlag = False Then
            Me.calcLw_D_N()
        End If
    End Sub

    Private Sub N_MehrfachRefl_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.InitFlag = False Then
            Me.calcLw_D_N()
        End If
    End Sub
    ''' <summary>
    ''' Saves first and only then marks the form as not cancelled, so IsCancel is False only after
    ''' SaveChanges has run.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.SaveChanges()
        Me.IsCancel = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' Restores the geometry as at opening, if a shape was loaded. Field values need no restoring
    ''' because SaveChanges is not called.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If Not IsNothing(Me.ashp) Then
            Me.ashp = Me.ashp.MakeEditable
            Me.ashp.Reset()
            Me.ashp.ImportFromWKT(Undo_Geometrie)
            Dim Aopo As New TatukGIS.NDK.TGIS_Topology
            Me.ashp = Aopo.FixShape(Me.ashp)
        End If
        Me.IsCancel = True
        Me.Close()
    End Sub

    Private Sub DataGridView1_CellMouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDoubleClick
        ' A row index below 0 is the header row, which has no UID cell.
        If e.RowIndex < 0 Then Exit Sub
        ' The hidden UID column finds the train row in Zug_dB. That row is handed to the category
        ' dialog as the row to select before it is shown modally.
        Dim UID As String = DataGridView1.Rows(e.RowIndex).Cells("UID").Value
        Zug_Kategorie_Tabelle_Schall03_12.SelRow = Zug_dB.Find_Tarain_By_UID(UID)
        Zug_Kategorie_Tabelle_Schall03_12.ShowDialog()
        ' The table is rebuilt after the dialog closes, so the grid and levels match the train
        ' data as it is now.
        initZugtabelle()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Opens the category dialog without preselecting a row, then rebuilds the table and levels
        ' when it closes.
        Zug_Kategorie_Tabelle_Schall03_12.ShowDialog()
        initZugtabelle()
    End Sub

    ''' <summary>
    ''' A change of track type, and likewise the bridge, C2, KLA, KLM and speed handlers below,
    ''' rebuilds the whole train table. Through initZugtabelle this also recalculates the levels.
    ''' During InitQuelle these changes are skipped.
    ''' </summary>
    Private Sub C_CORR_c1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C_CORR_c1.SelectedIndexChanged
        If Me.InitFlag = False Then
            initZugtabelle()
        End If
    End Sub

    Private Sub C_CORR_BR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C_CORR_BR.SelectedIndexChanged
        If Me.InitFlag = False Then
            initZugtabelle()
        End If
    End Sub

    Private Sub C_CORR_C2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles C_CORR_C2.SelectedIndexChanged
        If Me.InitFlag = False Then
            initZugtabelle()
        End If
    End Sub

    Private Sub N_CORR_KLA_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_CORR_KLA.ValueChanged
        If Me.InitFlag = False Then
            initZugtabelle()
        End If
    End Sub

    Private Sub N_CORR_KLM_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_CORR_KLM.ValueChanged
        If Me.InitFlag = False Then
            initZugtabelle()
        End If
    End Sub

    Private Sub N_VMAX_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles N_VMAX.ValueChanged
        If Me.InitFlag = False Then
            initZugtabelle()
        End If
    End Sub

    ''' <summary>
    ''' Toggling swaps the track-type and bridge lists between the two tables and resets both
    ''' selections to the first entry. This handler does not check InitFlag, so InitQuelle must set
    ''' the checkbox before SetComboBox restores the stored items.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If Me.CheckBox1.Checked = True Then
            InitComboBox_STB_ZUG(True)
        Else
            InitComboBox_STB_ZUG(False)
        End If
    End Sub

    Private Sub N_Lw_D_sum_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
End Class
