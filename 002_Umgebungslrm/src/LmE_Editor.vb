''' <summary>
''' Edits the attributes of one road noise source, a shape in a TatukGIS SHP layer, and computes its
''' emission levels. InitQuelle fetches the shape from the layer held by Umgebungslärm.Form1.GIS,
''' maps each logical key to the layer's field name through LayerV.LayerListe, fills the controls
''' and keeps the geometry as WKT; InitFlag stays True while it does this so that the change
''' handlers return early. After that, edits are checked through ErrorProvider1 and recalculated by
''' calcLmE, which passes the control values to RLS90_LmE or VBUS_LmE according to ProjSetup and
''' writes the resulting levels back into the text boxes. OK recalculates, then SaveChanges
''' registers an UndoItem and writes every mapped field back; Cancel and Escape restore the
''' load-time geometry instead. Callers read IsCancel and ashp once the dialog has closed.
''' </summary>
Public Class LmE_Editor

    ''' <summary>
    ''' UID of the shape passed to InitQuelle. SaveChanges uses it to fetch the shape from the layer
    ''' again instead of writing through ashp.
    ''' </summary>
    Dim AShapeUID As Integer
    ''' <summary>
    ''' Name of the layer passed to InitQuelle. SaveChanges uses it together with AShapeUID to
    ''' locate the shape and to look up the field mapping.
    ''' </summary>
    Dim ALayerName As String
    ''' <summary>
    ''' The multiple-reflection dialog, built in Button3_Click and reused on every click. Its child
    ''' controls are disposed after each run, but the form itself is kept.
    ''' </summary>
    Dim frmRefl As New Form
    ''' <summary>
    ''' True while InitQuelle fills the controls. Most TextChanged and SelectedIndexChanged handlers
    ''' check it and return early, so loading values does not trigger validation or recalculation.
    ''' </summary>
    Dim InitFlag As Boolean = False
    ''' <summary>
    ''' Shape loaded by InitQuelle, or Nothing if no shape was found. The cancel paths replace it
    ''' with the restored shape, and Button4 hands it to the geometry editor.
    ''' </summary>
    Public ashp As TatukGIS.NDK.TGIS_Shape
    ''' <summary>
    ''' WKT of the shape's geometry taken at load time. The cancel paths re-import it, and
    ''' SaveChanges stores it in the UndoItem.
    ''' </summary>
    Dim Undo_Geometrie As String = ""
    ''' <summary>
    ''' Value of the mapped UID field at load time, or empty if the layer has no UID mapping.
    ''' SaveChanges creates a new GUID only when this is blank, so existing identifiers are kept.
    ''' </summary>
    Dim UUID As String
    ''' <summary>
    ''' Starts as True, so closing the dialog in any way counts as a cancel. Only a successful
    ''' Button1_Click sets it to False.
    ''' </summary>
    Public IsCancel As Boolean = True

    ''' <summary>
    ''' Cancel undoes only geometry changes made through the geometry editor. Attribute edits need
    ''' no undo here because they reach the shape only in SaveChanges.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        ' If a shape was loaded: MakeEditable may return a different object, so ashp is reassigned.
        ' Reset empties the geometry before the WKT from load time is imported, and FixShape
        ' returns the repaired shape, which again replaces ashp.
        If Not IsNothing(ashp) Then
            ashp = ashp.MakeEditable
            ashp.Reset()
            ashp.ImportFromWKT(Undo_Geometrie)
            Dim mytop As New TatukGIS.NDK.TGIS_Topology
            ashp = mytop.FixShape(ashp)
        End If
        IsCancel = True
        Close()
    End Sub

    ''' <summary>
    ''' Escape does the same as the cancel button and also removes all error icons.
    ''' </summary>
    Private Sub LmE_Editor_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.Escape Then
            If Not IsNothing(ashp) Then
                ashp = ashp.MakeEditable
                ashp.Reset()
                ashp.ImportFromWKT(Undo_Geometrie)
                Dim mytop As New TatukGIS.NDK.TGIS_Topology
                ashp = mytop.FixShape(ashp)
            End If
            ErrorProvider1.Clear()
            IsCancel = True
            Close()
        End If
    End Sub

    ''' <summary>
    ''' Everything is initialized in InitQuelle, not here.
    ''' </summary>
    Private Sub LmE_Editor_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Loads shape shpUID of layer LayerName into the dialog. Each attribute goes through
    ''' setTextBox or a field-specific block: a key that is mapped fills and enables its control,
    ''' and a key that is not mapped disables the control and shows an error icon.
    ''' </summary>
    Sub InitQuelle(ByVal shpUID As Integer, ByVal LayerName As String)
        Dim shp As TatukGIS.NDK.TGIS_Shape
        Dim i As Integer
        Dim tgis As New TatukGIS.NDK.TGIS_Utils
        Dim feldN() As String
        Dim letztesFeld As Integer
        Dim _key As String
        Dim L As New TatukGIS.NDK.TGIS_LayerSHP
        Dim dstro_input2 As Double = CDbl(0)




        ' Kept so that SaveChanges can find the same shape again after the dialog has been edited.
        AShapeUID = shpUID
        ALayerName = LayerName
        ' Cleared first, so that if the lookup fails, the cancel paths and Button4 find Nothing
        ' and do nothing.
        ashp = Nothing
        ' Must be set before the controls are changed, because each assignment below would
        ' otherwise run its handler's validation or calcLmE.
        InitFlag = True
        'Initialisierung der DialogBox-Inhalte
        TxtB_Comment.Text = ""
        TxtB_NR.Text = ""
        TxtB_GROUP.Text = ""
        TxtB_Drefl.Text = ""
        TxtB_DTV.Text = ""
        TxtB_LmE_D.Text = ""
        TxtB_LmE_E.Text = ""
        TxtB_LmE_N.Text = ""
        TxtB_M_D.Text = ""
        TxtB_M_E.Text = ""
        TxtB_M_N.Text = ""
        TxtB_p_D.Text = ""
        TxtB_p_E.Text = ""
        TxtB_p_N.Text = ""
        TxtB_SCS.Text = ""
        TxtB_Slope.Text = ""
        TxtB_V_Car.Text = ""
        TxtB_V_Car_N.Text = ""
        TxtB_V_Truck.Text = ""
        TxtB_V_Truck_N.Text = ""
        TxtB_Z1Abs.Text = ""
        TxtB_Z1Rel.Text = ""
        TxtB_Z2Abs.Text = ""
        TxtB_Z2Rel.Text = ""
        ' Label24 shows the DSTRO maximum worked out for the chosen surface type.
        Label24.Text = ""


        'Auswahl der Combo-Listinhalte je nach Sprachauswahl initialisieren und Combo-Listen füllen
        initCombos()
        'Initialisieren des Fehlerproviders
        ErrorProvider1.Clear()


        'Auslesen der Sachdaten aus dem Layer
        If Umgebungslärm.Form1.GIS.Get(LayerName).GetType.Name = "TGIS_LayerSHP" Then
            ' Only SHP layers are read. For other layer types the dialog keeps the cleared fields
            ' and the default combo selections.
            L = Umgebungslärm.Form1.GIS.Get(LayerName)
            If L Is Nothing Then Exit Sub


            ' Shapes are fetched by UID through the vector-layer view of the layer.
            shp = CType(L, TatukGIS.NDK.TGIS_LayerVector).GetShape(shpUID)
            If shp Is Nothing Then Exit Sub
            ashp = shp

            ' Snapshot taken before any editing. Cancel and Escape restore this geometry.
            Undo_Geometrie = shp.ExportToWKT


            'Eingabefelder des Editors mit Attributen der SHP-Datei füllen

            'Kontrolle ob das Feld (Key) der Sprachdatei in der LayerZuordnung zugeordnet worden ist (layerverwaltung.LayerReader)
            feldN = LayerV.LayerListe(LayerName).GetBelegteFelder
            letztesFeld = feldN.Length
            i = letztesFeld - 1

            ' The UID field is read on its own so that SaveChanges can tell whether the shape
            ' already has an identifier.
            UUID = ""
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("UID") Then
                _key = LayerV.LayerListe(LayerName).FeldZuordnung("UID").Feldname
                UUID = CStr(shp.GetField(_key))
            End If


            ' The error provider was cleared just before this, so only keys that are missing in
            ' this layer get an error icon.
            setTextBox(TxtB_Comment, LayerName, shp, "NAME")
            setTextBox(TxtB_NR, LayerName, shp, "NR")
            setTextBox(TxtB_GROUP, LayerName, shp, "GROUP")
            setTextBox(TxtB_Z1Rel, LayerName, shp, "Z1_Rel")
            setTextBox(TxtB_Z1Abs, LayerName, shp, "Z1_Abs")
            setTextBox(TxtB_Z2Rel, LayerName, shp, "Z2_Rel")
            setTextBox(TxtB_Z2Abs, LayerName, shp, "Z2_Abs")
            setTextBox(TxtB_SCS, LayerName, shp, "SCS")


            ' EMI_TYPE picks the input mode: "1" for LmE entered directly, "2" for DTV counts, "3"
            ' for exact counts; any other value, such as "4" or empty, falls back to "1". Checking
            ' a radio button runs its CheckedChanged handler, which does not check InitFlag, so
            ' group enabling and calcLmE run here; the LmE, M and p boxes are loaded from the
            ' shape afterwards.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("EMI_TYPE") Then

                _key = LayerV.LayerListe(LayerName).FeldZuordnung("EMI_TYPE").Feldname
                RadioButton2.Enabled = True
                RadioButton3.Enabled = True
                Select Case shp.GetField(_key)
                    Case "1"
                        RadioButton1.Checked = True
                    Case "2"
                        RadioButton2.Checked = True
                    Case "3"
                        RadioButton3.Checked = True
                    Case Else
                        RadioButton1.Checked = True
                End Select
            Else
                ' Without the EMI_TYPE mapping, only direct LmE entry is offered.
                RadioButton1.Checked = True
                RadioButton2.Enabled = False
                RadioButton3.Enabled = False
                ErrorProvider1.SetError(RadioButton1, "Missing Field-Key EMI_TYPE")
            End If

            setTextBox(TxtB_LmE_D, LayerName, shp, "LME_D")
            setTextBox(TxtB_LmE_E, LayerName, shp, "LME_E")
            setTextBox(TxtB_LmE_N, LayerName, shp, "LME_N")
            setTextBox(TxtB_DTV, LayerName, shp, "DTV")
            ' ROAD_TYPE is stored 1-based while ComboBox1 is 0-based. For example, stored "3"
            ' selects index 2; "7" with four items, or text that is not numeric, selects index 0.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("ROAD_TYPE") Then
                _key = LayerV.LayerListe(LayerName).FeldZuordnung("ROAD_TYPE").Feldname
                Dim str As String = CStr(shp.GetField(_key))
                If IsNumeric(str) Then
                    Dim id As Integer
                    id = Convert.ToInt32(str) - 1
                    If id >= 0 And id < ComboBox1.Items.Count Then
                        ComboBox1.SelectedIndex = id
                    Else
                        ComboBox1.SelectedIndex = 0
                    End If

                Else
                    ComboBox1.SelectedIndex = 0
                End If
                ComboBox1.Enabled = True
            Else
                ' When ROAD_TYPE is unmapped, the combo stays at the index 0 that initCombos set.
                ComboBox1.Enabled = False

            End If


            setTextBox(TxtB_M_D, LayerName, shp, "M_D")
            setTextBox(TxtB_M_E, LayerName, shp, "M_E")
            setTextBox(TxtB_M_N, LayerName, shp, "M_N")
            setTextBox(TxtB_p_D, LayerName, shp, "P_D")
            setTextBox(TxtB_p_E, LayerName, shp, "P_E")
            setTextBox(TxtB_p_N, LayerName, shp, "P_N")
            setTextBox(TxtB_V_Car, LayerName, shp, "V_PKW")
            ' Speed limits are checked only for display: cars from 30 to 130, trucks from 30 to
            ' 80. A value out of range gets an error icon but is kept.
            CheckNumValue(TxtB_V_Car, 30, 130)
            setTextBox(TxtB_V_Truck, LayerName, shp, "V_LKW")
            CheckNumValue(TxtB_V_Truck, 30, 80)
            setTextBox(TxtB_V_Car_N, LayerName, shp, "V_PKW_N")
            CheckNumValue(TxtB_V_Car_N, 30, 130)
            setTextBox(TxtB_V_Truck_N, LayerName, shp, "V_LKW_N")
            CheckNumValue(TxtB_V_Truck_N, 30, 80)

            ' DSTRO_TYPE stores the ComboBox2 index directly, and index 0 means DSTRO is entered
            ' by hand. A positive numeric value selects that surface type, and the DSTRO maximum
            ' is computed from it, the road type and the highest speed. Zero, a negative value or
            ' text that is not numeric selects index 0.
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("DSTRO_TYPE") Then
                Dim val_str As String
                Dim v_max As Double
                Dim errex As Exception
                _key = LayerV.LayerListe(LayerName).FeldZuordnung("DSTRO_TYPE").Feldname
                val_str = CStr(shp.GetField(_key))
                If (IsNumeric(val_str) AndAlso val_str > 0) Then
                    ComboBox2.SelectedIndex = Convert.ToInt32(val_str)

                    'Anpassung Nud_DSTRO-Wert entsprechend Index der Komboliste und Vmax
                    v_max = CDbl(-9999)
                    ' Val turns empty or non-numeric text into 0 without throwing, so all four
                    ' speeds take part, as in ComboBox2_SelectedIndexChanged. Example: car 100,
                    ' car night empty, trucks 80 gives v_max = 100.
                    Try
                        v_max = Math.Max(v_max, Val(TxtB_V_Car.Text))
                        v_max = Math.Max(v_max, Val(TxtB_V_Car_N.Text))
                        v_max = Math.Max(v_max, Val(TxtB_V_Truck.Text))
                        v_max = Math.Max(v_max, Val(TxtB_V_Truck_N.Text))
                    Catch errex
                        'do nothing
                    End Try
                    ' Same computation as in ComboBox2_SelectedIndexChanged. The result is shown
                    ' in Label24 and applied to Nud_DSTRO further down.
                    dstro_input2 = LmE_Berechnung.RLS90_LmE.Get_DSTRO_Value(ComboBox2.SelectedIndex, ComboBox1.SelectedIndex, v_max)
                    Label24.Text = "DSTRO max: " & CStr(dstro_input2)

                Else
                    ComboBox2.SelectedIndex = 0
                End If
                ComboBox2.Enabled = True
            Else
                ComboBox2.Enabled = False
            End If
            ' Loads the stored DSTRO first. With _Auto_enable False this call never enables the
            ' control; that is decided just below.
            setNumBox(Nud_DSTRO, LayerName, shp, "DSTRO", False)
            ' When a surface type is chosen, the computed value replaces the stored DSTRO and the
            ' box is locked. In direct mode the stored value stays and can be edited.
            If ComboBox2.SelectedIndex > 0 Then
                Nud_DSTRO.Enabled = False
                'Setzen
                Nud_DSTRO.Value = CDec(dstro_input2)

            Else
                Nud_DSTRO.Enabled = True
            End If
            setTextBox(TxtB_Slope, LayerName, shp, "SLOPE_VALUE")
            ' The slope group follows the input mode, as in RadioButton1_CheckedChanged: it is
            ' disabled only when LmE is entered directly.
            If RadioButton1.Checked Then GroupBox6.Enabled = False Else GroupBox6.Enabled = True
            setTextBox(TxtB_Drefl, LayerName, shp, "DREFL")


            'Auslesen, Umrechnen und Setzen der Werte für Multiple Reflexion und SR
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("SR") Then
                Dim dummy As String

                dummy = LayerV.LayerListe(LayerName)("SR")
                Dim valSR As Double
                valSR = Val(shp.GetField(dummy))
                If valSR >= SR.Minimum And valSR <= SR.Maximum Then
                    SR.Value = CDec(valSR)
                Else
                    valSR = 0
                End If
                If valSR = -1 Then Label31.Text = "Source is Off! (SR = -1)"
                SR.Enabled = True
            End If


        End If

        ' From here on, user edits trigger validation and recalculation.
        InitFlag = False
    End Sub

    ''' <summary>
    ''' Writes the dialog values back to the shape. An UndoItem is registered before any field
    ''' changes, and the shape is then made editable and written field by field. Each field uses the
    ''' default indexer of the layer entry: an empty field name means the key is unmapped and the
    ''' write is skipped.
    ''' </summary>
    Sub SaveChanges()
        Dim tgis As New TatukGIS.NDK.TGIS_Utils
        Dim dummy As String
        Dim auswahl As Integer

        'Testen ob Shape gefunden werden kann
        If Umgebungslärm.Form1.GIS.Get(ALayerName).GetType.Name = "TGIS_LayerSHP" Then

            Dim undo As UndoItem
            Dim lay As New TatukGIS.NDK.TGIS_LayerSHP
            lay = Umgebungslärm.Form1.GIS.Get(ALayerName)
            If lay Is Nothing Then Exit Sub

            dummy = ""
            Dim shp As TatukGIS.NDK.TGIS_Shape
            shp = CType(lay, TatukGIS.NDK.TGIS_LayerVector).GetShape(AShapeUID)
            If shp Is Nothing Then Exit Sub

            ' The undo item holds a copy of the shape taken before the field writes, together with
            ' the load-time WKT. Geometry changes made in the geometry editor can therefore be
            ' undone as well.
            undo = New UndoItem
            undo.UndoArt = enmUndoArt.dBFields_Geometrie
            undo.shpUID = AShapeUID
            undo.LayerName = ALayerName
            undo.Shape = shp.CreateCopy
            undo.ShapeWTK = Undo_Geometrie

            Umgebungslärm.Form1.Undo.AddUndo = undo

            ' MakeEditable may return a different object, so every SetField below goes to the
            ' returned shape.
            shp = shp.MakeEditable
            'Kontrolle ob das Feld (Key) der Sprachdatei in der LayerZuordnung zugeordnet worden ist (layerverwaltung.LayerReader)

            saveVal(TxtB_NR, ALayerName, shp, "NR")
            saveVal(TxtB_Comment, ALayerName, shp, "NAME")
            saveVal(TxtB_GROUP, ALayerName, shp, "GROUP")
            saveVal(TxtB_Z1Rel, ALayerName, shp, "Z1_Rel")
            saveVal(TxtB_Z2Rel, ALayerName, shp, "Z2_Rel")
            saveVal(TxtB_Z1Abs, ALayerName, shp, "Z1_Abs")
            saveVal(TxtB_Z2Abs, ALayerName, shp, "Z2_Abs")
            saveVal(TxtB_SCS, ALayerName, shp, "SCS")
            ' The field is set to "1" first and then overwritten by the checked radio button, so
            ' it still ends up as "1" when no button is checked.
            dummy = LayerV.LayerListe(ALayerName)("EMI_TYPE")
            If dummy <> "" Then
                shp.SetField(dummy, "1")
                If RadioButton1.Checked Then shp.SetField(dummy, "1")
                If RadioButton2.Checked Then shp.SetField(dummy, "2")
                If RadioButton3.Checked Then shp.SetField(dummy, "3")

            End If
            saveVal(TxtB_LmE_D, ALayerName, shp, "LME_D")
            saveVal(TxtB_LmE_E, ALayerName, shp, "LME_E")
            saveVal(TxtB_LmE_N, ALayerName, shp, "LME_N")
            saveVal(TxtB_DTV, ALayerName, shp, "DTV")
            ' Back to the 1-based ROAD_TYPE code. For example, index 2 becomes 3; no selection
            ' (-1) becomes 0 and is clamped to 1.
            auswahl = ComboBox1.SelectedIndex() + 1
            dummy = LayerV.LayerListe(ALayerName)("ROAD_TYPE")
            If dummy <> "" Then
                If auswahl <= 0 Then auswahl = 1
                shp.SetField(dummy, auswahl)
            End If

            saveVal(TxtB_M_D, ALayerName, shp, "M_D")
            saveVal(TxtB_M_E, ALayerName, shp, "M_E")
            saveVal(TxtB_M_N, ALayerName, shp, "M_N")
            saveVal(TxtB_p_D, ALayerName, shp, "P_D")
            saveVal(TxtB_p_E, ALayerName, shp, "P_E")
            saveVal(TxtB_p_N, ALayerName, shp, "P_N")
            saveVal(TxtB_V_Car, ALayerName, shp, "V_PKW")
            saveVal(TxtB_V_Truck, ALayerName, shp, "V_LKW")
            saveVal(TxtB_V_Car_N, ALayerName, shp, "V_PKW_N")
            saveVal(TxtB_V_Truck_N, ALayerName, shp, "V_LKW_N")

            saveNumUD_Val(Nud_DSTRO, ALayerName, shp, "DSTRO")
            ' DSTRO_TYPE is stored as the combo index itself; no selection (-1) is stored as 0,
            ' the direct mode.
            auswahl = ComboBox2.SelectedIndex
            dummy = LayerV.LayerListe(ALayerName)("DSTRO_TYPE")
            If dummy <> "" Then
                If auswahl < 0 Then auswahl = 0
                shp.SetField(dummy, auswahl)
            End If

            saveVal(TxtB_Slope, ALayerName, shp, "SLOPE_VALUE")
            saveVal(TxtB_Drefl, ALayerName, shp, "DREFL")
            ' A new GUID is written only when the shape had no UID value at load time, so existing
            ' identifiers never change.
            dummy = LayerV.LayerListe(ALayerName)("UID")
            If dummy <> "" Then
                If UUID.Trim = "" Then
                    shp.SetField(dummy, Guid.NewGuid.ToString())
                End If
            End If
            dummy = LayerV.LayerListe(ALayerName)("SR")
            If dummy <> "" Then
                ' SR is stored as a number, so -1 keeps the source marked as switched off.
                shp.SetField(dummy, Val(SR.Value))
            End If

            Umgebungslärm.Form1.SetInfo(shp.Layer.Name, shp.Uid)
        End If
    End Sub
    ''' <summary>
    ''' Fills both combo lists in the language chosen in Sprache. The order of the items is part of
    ''' the stored data: ComboBox1 index + 1 is the ROAD_TYPE code, and the ComboBox2 index is the
    ''' DSTRO_TYPE code that Get_DSTRO_Value also receives. Both language lists therefore keep the
    ''' same count and order. Only the German branch sets captions; in English the designer texts
    ''' stay.
    ''' </summary>
    Sub initCombos()

        Label31.Text = ""
        'Einträge löschen
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()

        'Einträge einfügen
        Select Case Sprache
            Case Sprachen.deutsch
                Me.Text = "Editor Straße"
                ComboBox1.Items.Add("1. Autobahn")
                ComboBox1.Items.Add("2. Bundesstraße")
                ComboBox1.Items.Add("3. Landesstraße")
                ComboBox1.Items.Add("4. Gemeindestraße")
                ComboBox2.Items.Add("0. DSTRO direct")
                ComboBox2.Items.Add("1. nicht geriffelter Gußasphalt, Asphaltbetone oder Splittmastixasphalte")
                ComboBox2.Items.Add("2. Betone oder geriffelte Gußasphalte")
                ComboBox2.Items.Add("3. Pflaster mit ebener Oberfläche")
                ComboBox2.Items.Add("4. sonstige Pflaster")
                ComboBox2.Items.Add("5. Betone nach ZTV Beton 78  mit Stahlbesenstrich mit Längsglätter")
                ComboBox2.Items.Add("6. Betone nach ZTV Beton 78  ohne Stahlbesenstrich mit Längsglätter und Längstexturierung mit einem Jutetuch")
                ComboBox2.Items.Add("7. Asphaltbetone <= 0/11 und Splittmastixasphalte 0/8 und 0/11 ohne Absplittung")
                ComboBox2.Items.Add("8. offenporige Asphaltdeckschichten, mit Kornaufbau 0/11, die im Neuzustand einen Hohlraumgehalt >= 15% aufweisen")
                ComboBox2.Items.Add("9. offenporige Asphaltdeckschichten, mit Kornaufbau 0/8, die im Neuzustand einen Hohlraumgehalt >= 15% aufweisen")
                Label2.Text = "Tag:"
                Label3.Text = "RZ./Abend:"
                Label4.Text = "Nacht:"
                RadioButton2.Text = "Zähldaten, DTV"
                Label1.Text = "Str.gattung:"
                Label9.Text = "Stündl. Verkehrsstärke M:"

                Label10.Text = "Lkw Anteil p(%):"
                Label6.Text = "Tag:"
                Label7.Text = "RZ./Abend:"
                Label8.Text = "Nacht:"
                Label11.Text = "PKW: "
                Label12.Text = "LKW: "
                Label20.Text = "Tag"
                Label21.Text = "Nacht"
                Button3.Text = "Berechne"
                RadioButton3.Text = "Genaue Zähldaten"
                GroupBox4.Text = "Strassenoberfläche"
                GroupBox5.Text = "Zulässige Höchstgeschw. (km/h)"
                GroupBox6.Text = "Steigung (%)"
                GroupBox7.Text = "Mehrfachreflex.zuschlag"
                GroupBox8.Text = "Geometrie"
                GroupBox9.Text = "Minderung"
                Label17.Text = "Abst. äuß. Achs.(m):"
                Button4.Text = "Geometrie bearbeiten"

            Case Sprachen.english
                ComboBox1.Items.Add("Motorway")
                ComboBox1.Items.Add("Federal Road")
                ComboBox1.Items.Add("Ordinary Road")
                ComboBox1.Items.Add("Local Road")
                ComboBox2.Items.Add("0. DSTRO direkt")
                ComboBox2.Items.Add("1. Smooth mastix asphalt")
                ComboBox2.Items.Add("2. Concrete")
                ComboBox2.Items.Add("3. Smooth pavement")
                ComboBox2.Items.Add("4. Other pavement")
                ComboBox2.Items.Add("5. Concrete with steel broom line")
                ComboBox2.Items.Add("6. Concrete with jute cloth")
                ComboBox2.Items.Add("7. Asphalt concrete <= 0/11")
                ComboBox2.Items.Add("8. Porous asphalt 0/11")
                ComboBox2.Items.Add("9. Porous asphalt 0/8")
        End Select

        ' Called only from InitQuelle, where InitFlag is True, so these defaults do not trigger
        ' ComboBox2_SelectedIndexChanged's computation.
        ComboBox1.SelectedIndex = 0
        ComboBox2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Shows the shape's value for logical key Key, or disables the box with an error icon when the
    ''' layer does not map that key. A box that is mapped is enabled again, because an earlier shape
    ''' may have disabled it.
    ''' </summary>
    Sub setTextBox(ByVal _TextBox As TextBox, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)
        Dim _key As String
        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) Then
            _key = LayerV.LayerListe(LayerN).FeldZuordnung(Key).Feldname
            _TextBox.Text = CStr(Shp.GetField(_key))
            _TextBox.Enabled = True
        Else
            _TextBox.Enabled = False
            ErrorProvider1.SetError(_TextBox, "Missing Field-Key: " & Key)
        End If
    End Sub
    ''' <summary>
    ''' Numeric version of setTextBox. The field value is converted with CDec. Unlike setTextBox, a
    ''' mapped key enables the control only when _Auto_enable is True, so the caller decides about
    ''' enabling.
    ''' </summary>
    Sub setNumBox(ByVal _NumtBox As NumericUpDown, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String, Optional ByVal _Auto_enable As Boolean = False)
        Dim _key As String
        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) Then
            _key = LayerV.LayerListe(LayerN).FeldZuordnung(Key).Feldname
            _NumtBox.Value = CDec(Shp.GetField(_key))
            If _Auto_enable Then _NumtBox.Enabled = True
        Else
            _NumtBox.Enabled = False
            ErrorProvider1.SetError(_NumtBox, "Missing Field-Key: " & Key)
        End If
    End Sub


    ''' <summary>
    ''' Writes the box text unchanged to the mapped field. The default indexer returns the field
    ''' name, and an empty name means the key is unmapped.
    ''' </summary>
    Sub saveVal(ByVal _TextBox As TextBox, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)
        Dim dummy As String
        Name = LayerV.LayerListe(LayerN)(Key)
        'Exit if the value is empty
        If Name = "" Then Exit Sub

        dummy = ""
        Shp.SetField(Name, _TextBox.Text)
    End Sub
    ''' <summary>
    ''' Writes the Decimal value of the control to the mapped field; unmapped keys are skipped.
    ''' </summary>
    Sub saveNumUD_Val(ByVal _NumBox As NumericUpDown, ByVal LayerN As String, ByVal Shp As TatukGIS.NDK.TGIS_Shape, ByVal Key As String)
        Dim dummy As String
        Name = LayerV.LayerListe(LayerN)(Key)
        'Exit if the value is empty
        If Name = "" Then Exit Sub

        dummy = ""
        Shp.SetField(Name, _NumBox.Value)
    End Sub

    ''' <summary>
    ''' Sets or clears the error icon for an LmE level. The checks run in order and depend on
    ''' earlier results: "" gives 1; "abc" gives 2; "250" gives 3; "300x" gives 2, because IsNumeric
    ''' fails and the 200 check then keeps status 2; "65.5" gives 0, which clears the icon.
    ''' </summary>
    Public Sub CheckLmE(ByVal _TextBox As TextBox)
        Dim error_status As Integer = 0

        'Return Value (error_status)
        '0..ok
        '1..Feld nicht ausgefüllt
        '2..Wert Kein numerischer Wert
        '3..>200

        If String.IsNullOrEmpty(_TextBox.Text) Then error_status = 1
        If Not IsNumeric(_TextBox.Text) And error_status <> 1 Then error_status = 2
        If (Val(_TextBox.Text) > 200) And error_status <> 2 Then error_status = 3
        Select Case error_status
            Case 1
                ErrorProvider1.SetError(_TextBox, "n.a.")
            Case 2
                ErrorProvider1.SetError(_TextBox, "Not a numeric value.")
            Case 3
                ErrorProvider1.SetError(_TextBox, "Please check the value!")
            Case Else
                ErrorProvider1.SetError(_TextBox, "")
        End Select
    End Sub
    ''' <summary>
    ''' Like CheckLmE but with a caller-supplied upper bound and German or English messages. For
    ''' example, with max 100, "120" shows "(&lt;100)".
    ''' </summary>
    Public Sub CheckNumValue(ByVal _TextBox As TextBox, ByVal max As Double)
        Dim error_status As Integer = 0

        'Return Value (error_status)
        '0..ok
        '1..Feld nicht ausgefüllt
        '2..Wert Kein numerischer Wert
        '3..>max

        If String.IsNullOrEmpty(_TextBox.Text) Then error_status = 1
        If Not IsNumeric(_TextBox.Text) And error_status <> 1 Then error_status = 2
        If (Val(_TextBox.Text) > max) And error_status <> 2 Then error_status = 3
        Select Case error_status
            Case 1
                ErrorProvider1.SetError(_TextBox, "n.a.")
            Case 2
                If Sprache = Sprachen.deutsch Then
                    ErrorProvider1.SetError(_TextBox, "Bitte einen numerischen Wert  eingeben.")
                Else
                    ErrorProvider1.SetError(_TextBox, "Not a numeric value.")
                End If
            Case 3
                If Sprache = Sprachen.deutsch Then
                    ErrorProvider1.SetError(_TextBox, "Bitte überprüfen Sie den Wert (<" & max & ")")
                Else
                    ErrorProvider1.SetError(_TextBox, "Please check the value (<" & max & ")")
                End If
            Case Else
                ErrorProvider1.SetError(_TextBox, "")
        End Select
    End Sub
    ''' <summary>
    ''' Range check with German or English messages. Because Val("") is 0, an empty box gets status
    ''' 3 when min is above 0: with 30..130 it shows the range message instead of "n.a.", while with
    ''' 0..100 it stays at status 1.
    ''' </summary>
    Public Sub CheckNumValue(ByVal _TextBox As TextBox, ByVal min As Double, ByVal max As Double)
        Dim error_status As Integer = 0

        'Return Value (error_status)
        '0..ok
        '1..Feld nicht ausgefüllt
        '2..Wert Kein numerischer Wert
        '3..<min oder >max

        If String.IsNullOrEmpty(_TextBox.Text) Then error_status = 1
        If Not IsNumeric(_TextBox.Text) And error_status <> 1 Then error_status = 2
        If (Val(_TextBox.Text) < min Or Val(_TextBox.Text) > max) And error_status <> 2 Then error_status = 3
        Select Case error_status
            Case 1
                ErrorProvider1.SetError(_TextBox, "n.a.")
            Case 2
                If Sprache = Sprachen.deutsch Then
                    ErrorProvider1.SetError(_TextBox, "Bitte einen numerischen Wert  eingeben.")
                Else
                    ErrorProvider1.SetError(_TextBox, "Not a numeric value.")
                End If
            Case 3
                If Sprache = Sprachen.deutsch Then
                    ErrorProvider1.SetError(_TextBox, "Außerhalb des möglichen Wertebereiches (" & min & "..." & max & ")")
                Else
                    ErrorProvider1.SetError(_TextBox, "Please check the value (" & min & "..." & max & ")")
                End If
            Case Else
                ErrorProvider1.SetError(_TextBox, "")
        End Select
    End Sub
    ''' <summary>
    ''' Replaces text that is not numeric with the leading number Val can read: "12abc" becomes "12"
    ''' and "abc" becomes "0". Assigning Text raises TextChanged again, and that second call finds
    ''' numeric text. Val reads only a period as the decimal separator, which is why KommaToPoint
    ''' rewrites commas.
    ''' </summary>
    Public Sub Check_Is_Numeric(ByVal _TextBox As TextBox)

        'Exit if the value is empty
        If (String.IsNullOrEmpty(_TextBox.Text)) Then Exit Sub

        'convert to valid numeric value
        If Not IsNumeric(_TextBox.Text) Then _TextBox.Text = Val(_TextBox.Text)

    End Sub


    ''' <summary>
    ''' Computes the emission levels with the road regulation chosen in the project setup. Mode 1
    ''' (LmE entered) computes nothing. Mode 2 derives everything from DTV, speeds, surface, road
    ''' type, SCS and slope. Mode 3 also takes the hourly volumes M and truck shares p as inputs.
    ''' Results are rounded to two decimals and written into the LmE boxes.
    ''' </summary>
    Public Sub calcLmE()
        Select Case ProjSetup.General.Regulation_Road
            Case UmgebungsLärm.Road.RLS90
                Dim RLS As New LmE_Berechnung.RLS90_LmE

                If RadioButton1.Checked Then  'Abfrage LmE-Wert
                    Exit Sub
                ElseIf RadioButton2.Checked Then 'Verkehrszählung DTV
                    ' In DTV mode, RLS90 also returns M and p, which are written back below. Those
                    ' boxes' TextChanged handlers call calcLmE again, which stops once the text no
                    ' longer changes.
                    RLS.EMI_Type = 2
                    RLS.DTV = Val(TxtB_DTV.Text) 'DTV_D
                    RLS.DSTRO = CDbl(Nud_DSTRO.Value)
                    RLS.DSTRO_Type = ComboBox2.SelectedIndex
                    ' ComboBox1 is 0-based, and the calculation receives the 1-based road type.
                    RLS.ROAD_TYPE = ComboBox1.SelectedIndex + 1
                    RLS.V_LKW_D = Val(TxtB_V_Truck.Text)
                    RLS.V_PKW_D = Val(TxtB_V_Car.Text)
                    RLS.V_LKW_N = Val(TxtB_V_Truck_N.Text)
                    RLS.V_PKW_N = Val(TxtB_V_Car_N.Text)
                    RLS.SCS = Val(TxtB_SCS.Text)
                    RLS.SLOPE_VALUE = Val(TxtB_Slope.Text)   'Steigung
                    RLS.CalcLmE()

                    TxtB_LmE_D.Text = Math.Round(RLS.LME_D, 2)
                    TxtB_LmE_E.Text = Math.Round(RLS.LME_E, 2)
                    TxtB_LmE_N.Text = Math.Round(RLS.LME_N, 2)
                    TxtB_M_D.Text = Math.Round(RLS.M_D, 2)
                    TxtB_M_E.Text = Math.Round(RLS.M_E, 2)
                    TxtB_M_N.Text = Math.Round(RLS.M_N, 2)
                    TxtB_p_D.Text = Math.Round(RLS.P_D, 2)
                    TxtB_p_E.Text = Math.Round(RLS.P_E, 2)
                    TxtB_p_N.Text = Math.Round(RLS.P_N, 2)

                End If
                ' Not ElseIf: this branch is a separate check, but only one radio button can be
                ' checked at a time.
                If RadioButton3.Checked Then 'genaue Zählung
                    RLS.EMI_Type = 3
                    RLS.DSTRO_Type = ComboBox2.SelectedIndex
                    RLS.DSTRO = CDbl(Nud_DSTRO.Value)
                    RLS.ROAD_TYPE = ComboBox1.SelectedIndex + 1
                    RLS.V_LKW_D = Val(TxtB_V_Truck.Text)
                    RLS.V_PKW_D = Val(TxtB_V_Car.Text)
                    RLS.V_LKW_N = Val(TxtB_V_Truck_N.Text)
                    RLS.V_PKW_N = Val(TxtB_V_Car_N.Text)
                    RLS.SCS = Val(TxtB_SCS.Text)
                    RLS.SLOPE_VALUE = Val(TxtB_Slope.Text)
                    RLS.M_D = Val(TxtB_M_D.Text)
                    RLS.M_E = Val(TxtB_M_E.Text)
                    RLS.M_N = Val(TxtB_M_N.Text)
                    RLS.P_D = Val(TxtB_p_D.Text)
                    RLS.P_E = Val(TxtB_p_E.Text)
                    RLS.P_N = Val(TxtB_p_N.Text)

                    RLS.CalcLmE()

                    TxtB_LmE_D.Text = Math.Round(RLS.LME_D, 2)
                    TxtB_LmE_E.Text = Math.Round(RLS.LME_E, 2)
                    TxtB_LmE_N.Text = Math.Round(RLS.LME_N, 2)
                End If
                RLS.DSTRO_Type = Val(ComboBox1.SelectedIndex)
                RLS.DSTRO = CDbl(Nud_DSTRO.Value)
            ' In the VBUS branch, DTV mode writes only the LmE levels; the M and p boxes keep
            ' their values.
            Case UmgebungsLärm.Road.VBUS
                Dim vbus As New LmE_Berechnung.VBUS_LmE

                If RadioButton1.Checked Then  'Abfrage LmE-Wert
                    Exit Sub
                ElseIf RadioButton2.Checked Then 'Verkehrszählung DTV
                    vbus.EMI_Type = 2
                    vbus.DTV = Val(TxtB_DTV.Text) 'DTV_D
                    vbus.DSTRO = CDbl(Nud_DSTRO.Value)
                    vbus.DSTRO_Type = ComboBox2.SelectedIndex
                    vbus.ROAD_TYPE = ComboBox1.SelectedIndex + 1
                    vbus.V_LKW_D = Val(TxtB_V_Truck.Text)
                    vbus.V_PKW_D = Val(TxtB_V_Car.Text)
                    vbus.V_LKW_N = Val(TxtB_V_Truck_N.Text)
                    vbus.V_PKW_N = Val(TxtB_V_Car_N.Text)
                    vbus.SCS = Val(TxtB_SCS.Text)
                    vbus.SLOPE_VALUE = Val(TxtB_Slope.Text)   'Steigung
                    vbus.CalcLmE()

                    TxtB_LmE_D.Text = Math.Round(vbus.LME_D, 2)
                    TxtB_LmE_E.Text = Math.Round(vbus.LME_E, 2)
                    TxtB_LmE_N.Text = Math.Round(vbus.LME_N, 2)

                End If
                ' Exact-count mode takes the M and p values from the boxes as inputs, as in the
                ' RLS90 branch.
                If RadioButton3.Checked Then 'genaue Zählung
                    vbus.EMI_Type = 3
                    vbus.DSTRO = CDbl(Nud_DSTRO.Value)
                    vbus.DSTRO_Type = ComboBox2.SelectedIndex
                    vbus.ROAD_TYPE = ComboBox1.SelectedIndex + 1
                    vbus.V_LKW_D = Val(TxtB_V_Truck.Text)
                    vbus.V_PKW_D = Val(TxtB_V_Car.Text)
                    vbus.V_LKW_N = Val(TxtB_V_Truck_N.Text)
                    vbus.V_PKW_N = Val(TxtB_V_Car_N.Text)
                    vbus.SCS = Val(TxtB_SCS.Text)
                    vbus.SLOPE_VALUE = Val(TxtB_Slope.Text)
                    vbus.M_D = Val(TxtB_M_D.Text)
                    vbus.M_E = Val(TxtB_M_E.Text)
                    vbus.M_N = Val(TxtB_M_N.Text)
                    vbus.P_D = Val(TxtB_p_D.Text)
                    vbus.P_E = Val(TxtB_p_E.Text)
                    vbus.P_N = Val(TxtB_p_N.Text)

                    vbus.CalcLmE()

                    TxtB_LmE_D.Text = Math.Round(vbus.LME_D, 2)
                    TxtB_LmE_E.Text = Math.Round(vbus.LME_E, 2)
                    TxtB_LmE_N.Text = Math.Round(vbus.LME_N, 2)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' LmE is entered directly: only GroupBox1 is enabled, and surface (4), speed (5) and slope (6)
    ''' are disabled because nothing is computed.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton1.CheckedChanged
        'LME
        GroupBox1.Enabled = True
        GroupBox2.Enabled = False
        GroupBox3.Enabled = False
        GroupBox4.Enabled = False
        GroupBox5.Enabled = False
        GroupBox6.Enabled = False
        calcLmE()
    End Sub
    ''' <summary>
    ''' DTV mode: the count group, surface, speed and slope are enabled, and the levels are computed
    ''' at once.
    ''' </summary>
    Private Sub RadioButton2_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged
        'DTV
        GroupBox1.Enabled = False
        GroupBox2.Enabled = True
        GroupBox3.Enabled = False
        GroupBox4.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        calcLmE()
    End Sub
    ''' <summary>
    ''' Exact-count mode: GroupBox3 replaces GroupBox2, with surface, speed and slope enabled as in
    ''' DTV mode.
    ''' </summary>
    Private Sub RadioButton3_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton3.CheckedChanged
        'genaue Zählung
        GroupBox1.Enabled = False
        GroupBox2.Enabled = False
        GroupBox3.Enabled = True
        GroupBox4.Enabled = True
        GroupBox5.Enabled = True
        GroupBox6.Enabled = True
        calcLmE()
    End Sub
    ''' <summary>
    ''' OK recalculates before saving so that the stored levels match the current inputs. If
    ''' anything throws, the message is shown, the dialog stays open and IsCancel stays True.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        Try
            calcLmE()
            SaveChanges()
            IsCancel = False
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    Private Sub TxtB_LmE_D_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtB_LmE_D.KeyDown
        KommaToPoint(e)
    End Sub
    ''' <summary>
    ''' Swaps the comma and numeric-keypad decimal keys for a typed period, so that Val reads
    ''' decimals: typing "12,5" produces "12.5", which Val reads as 12.5, not 12. KeyData includes
    ''' modifiers, so Shift+comma passes through unchanged.
    ''' </summary>
    Private Sub KommaToPoint(_e As KeyEventArgs)
        If _e.KeyData = Keys.Oemcomma Or _e.KeyData = Keys.Decimal Then
            _e.SuppressKeyPress = True
            My.Computer.Keyboard.SendKeys(".")
        End If
    End Sub
    ''' <summary>
    ''' The LmE boxes are cleaned up and checked against 0..200, but they do not trigger calcLmE,
    ''' because in the computed modes they receive its output.
    ''' </summary>
    Private Sub TxtB_LmE_D_TextChanged(sender As Object, e As EventArgs) Handles TxtB_LmE_D.TextChanged
        If InitFlag Then Exit Sub

        Check_Is_Numeric(sender)
        CheckLmE(sender)
    End Sub

    Private Sub TxtB_LmE_E_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtB_LmE_E.KeyDown
        KommaToPoint(e)
    End Sub

    Private Sub TxtB_LmE_E_TextChanged(sender As Object, e As EventArgs) Handles TxtB_LmE_E.TextChanged
        If InitFlag Then Exit Sub

        Check_Is_Numeric(sender)
        CheckLmE(sender)
    End Sub

    Private Sub TxtB_LmE_N_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtB_LmE_N.KeyDown
        KommaToPoint(e)
    End Sub

    Private Sub TxtB_LmE_N_TextChanged(sender As Object, e As EventArgs) Handles TxtB_LmE_N.TextChanged
        If InitFlag Then Exit Sub

        Check_Is_Numeric(sender)
        CheckLmE(sender)
    End Sub

    Private Sub TxtB_DTV_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtB_DTV.KeyDown
        KommaToPoint(e)
    End Sub

    ''' <summary>
    ''' DTV has no range check; any numeric value is passed on to the calculation.
    ''' </summary>
    Private Sub TxtB_DTV_TextChanged(sender As Object, e As EventArgs) Handles TxtB_DTV.TextChanged
        If InitFlag Then Exit Sub

        Check_Is_Numeric(sender)
        calcLmE()
    End Sub

    Private Sub TxtB_p_D_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtB_p_D.KeyDown
        KommaToPoint(e)
    End Sub

    ''' <summary>
    ''' Truck shares are percentages and are checked against 0..100 before recalculation.
    ''' </summary>
    Private Sub TxtB_p_D_TextChanged(sender As Object, e As EventArgs) Handles TxtB_p_D.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 0, 100)
        calcLmE()
    End Sub

    Private Sub TxtB_p_E_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtB_p_E.KeyDown
        KommaToPoint(e)
    End Sub

    Private Sub TxtB_p_E_TextChanged(sender As Object, e As EventArgs) Handles TxtB_p_E.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 0, 100)
        calcLmE()
    End Sub

    Private Sub TxtB_p_N_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtB_p_N.KeyDown
        KommaToPoint(e)
    End Sub

    Private Sub TxtB_p_N_TextChanged(sender As Object, e As EventArgs) Handles TxtB_p_N.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 0, 100)
        calcLmE()
    End Sub

    ''' <summary>
    ''' The M boxes are inputs only in exact-count mode, but they recalculate in every mode; calcLmE
    ''' returns at once in LmE mode.
    ''' </summary>
    Private Sub TxtB_M_D_TextChanged(sender As Object, e As EventArgs) Handles TxtB_M_D.TextChanged

        If InitFlag Then Exit Sub

        Check_Is_Numeric(sender)
        calcLmE()
    End Sub

    Private Sub TxtB_M_E_TextChanged(sender As Object, e As EventArgs) Handles TxtB_M_E.TextChanged
        If InitFlag Then Exit Sub

        Check_Is_Numeric(sender)
        calcLmE()
    End Sub

    Private Sub TxtB_M_N_TextChanged(sender As Object, e As EventArgs) Handles TxtB_M_N.TextChanged
        If InitFlag Then Exit Sub

        Check_Is_Numeric(sender)
        calcLmE()
    End Sub

    ''' <summary>
    ''' When a surface type is selected, the DSTRO maximum depends on the highest speed, so
    ''' ComboBox2_SelectedIndexChanged is run to recompute it; that handler ends with calcLmE, so
    ''' both paths recalculate.
    ''' </summary>
    Private Sub TxtB_V_Car_TextChanged(sender As Object, e As EventArgs) Handles TxtB_V_Car.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 30, 130)
        If ComboBox2.SelectedIndex > 0 Then ComboBox2_SelectedIndexChanged(sender, e) Else calcLmE()
    End Sub

    Private Sub TxtB_V_Truck_TextChanged(sender As Object, e As EventArgs) Handles TxtB_V_Truck.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 30, 80)
        If ComboBox2.SelectedIndex > 0 Then ComboBox2_SelectedIndexChanged(sender, e) Else calcLmE()
    End Sub

    Private Sub TxtB_V_Car_N_TextChanged(sender As Object, e As EventArgs) Handles TxtB_V_Car_N.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 30, 130)
        If ComboBox2.SelectedIndex > 0 Then ComboBox2_SelectedIndexChanged(sender, e) Else calcLmE()
    End Sub

    Private Sub TxtB_V_Truck_N_TextChanged(sender As Object, e As EventArgs) Handles TxtB_V_Truck_N.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 30, 80)
        If ComboBox2.SelectedIndex > 0 Then ComboBox2_SelectedIndexChanged(sender, e) Else calcLmE()
    End Sub

    ''' <summary>
    ''' Heights are checked against 0..9000 only; they do not enter the level calculation.
    ''' </summary>
    Private Sub TxtB_Z1Rel_TextChanged(sender As Object, e As EventArgs) Handles TxtB_Z1Rel.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 0, 9000)
    End Sub

    Private Sub TxtB_Z2Rel_TextChanged(sender As Object, e As EventArgs) Handles TxtB_Z2Rel.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 0, 9000)
    End Sub

    Private Sub TxtB_Z1Abs_TextChanged(sender As Object, e As EventArgs) Handles TxtB_Z1Abs.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 0, 9000)
    End Sub

    Private Sub TxtB_Z2Abs_TextChanged(sender As Object, e As EventArgs) Handles TxtB_Z2Abs.TextChanged
        If InitFlag Then Exit Sub

        CheckNumValue(sender, 0, 9000)
    End Sub


    ''' <summary>
    ''' Road type also feeds the DSTRO maximum, so with a surface type selected the surface handler
    ''' recomputes it before calcLmE.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox1.SelectedIndexChanged
        If InitFlag Then Exit Sub

        If ComboBox2.SelectedIndex > 0 Then ComboBox2_SelectedIndexChanged(sender, e) Else calcLmE()
    End Sub


    'bei Wechsel auf nicht-direct DSTRO: Nud-DSTRO_Value auf entsprechend des Indexes ändern
    Private Sub ComboBox2_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox2.SelectedIndexChanged
        ' With both text boxes empty, every Val returns 0 and v_max becomes 0 rather than -9999.
        Dim dstro_input2, v_max As Double
        Dim errex As Exception
        If InitFlag Then Exit Sub

        If ComboBox2.SelectedIndex > 0 Then
            Nud_DSTRO.Enabled = False

            'anhand Index und v_max Nud_DSTRO_Value-Wert festsetzen
            v_max = CDbl(-9999)
            Try
                v_max = Math.Max(v_max, Val(TxtB_V_Car.Text))
                v_max = Math.Max(v_max, Val(TxtB_V_Car_N.Text))
                v_max = Math.Max(v_max, Val(TxtB_V_Truck.Text))
                v_max = Math.Max(v_max, Val(TxtB_V_Truck_N.Text))
            Catch errex
                'do nothing
            End Try
            ' Setting Nud_DSTRO.Value raises Nud_DSTRO_ValueChanged when the value changes, which
            ' already calls calcLmE; the call at the end covers the case where the value did not
            ' change.
            dstro_input2 = CDbl(0)
            dstro_input2 = LmE_Berechnung.RLS90_LmE.Get_DSTRO_Value(ComboBox2.SelectedIndex, ComboBox1.SelectedIndex, v_max)
            Label24.Text = "DSTRO max: " & CStr(dstro_input2)
            Nud_DSTRO.Value = CDec(dstro_input2)

        Else
            ' Switching back to direct mode unlocks the box and keeps the last value in it.
            Nud_DSTRO.Enabled = True
            Label24.Text = ""
        End If
        calcLmE()
    End Sub

    'Eingabeformular für Multipe Reflexion
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim btn1 As New System.Windows.Forms.Button
        Dim txb1, txb2 As New System.Windows.Forms.NumericUpDown
        Dim cmb1 As New System.Windows.Forms.ComboBox
        Dim lbl1, lbl2 As New System.Windows.Forms.Label
        Dim Titel, lblText1, lblText2, wert1, wert2, wert3 As String

        'getrennte Beschriftungen je nach Sprache
        If Sprache = Sprachen.deutsch Then 'deutsch
            Titel = "Berechnung Mehrfachreflexion"
            lblText1 = "Mittlere Höhe (m)"
            lblText2 = "Abstand (m):"
            wert1 = "reflektierend"
            wert2 = "absorbierend"
            wert3 = "hochabsorbierend"
        Else  'englisch
            Titel = "Calculate multiple reflection"
            lblText1 = "Average Height (m):"
            lblText2 = "Distance (m):"
            wert1 = "reflecting"
            wert2 = "absorbing"
            wert3 = "highly absorbing"
        End If

        'Eigenschaften des Eingabeformulars
        frmRefl.Text = Titel
        frmRefl.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        frmRefl.MaximizeBox = False
        frmRefl.MinimizeBox = False
        frmRefl.AcceptButton = btn1
        frmRefl.StartPosition = FormStartPosition.CenterScreen
        frmRefl.Width = 250
        frmRefl.Height = 180
        frmRefl.ShowInTaskbar = False

        'Button mit OK-beschriften
        btn1.Text = "OK"
        'Positionieren des Commandbutton
        btn1.Location = New Point(frmRefl.Width - btn1.Width - 10, frmRefl.Height - btn1.Height - 40)

        'Positionieren und Eigenschaften der Numericupdowns
        txb1.Location = New Point(10, 10)
        txb1.DecimalPlaces = 2
        txb1.Maximum = 10000
        txb1.Minimum = 0
        txb1.Increment = 0.1
        txb1.Width = 50
        txb1.Name = "txb1"

        'Positionieren des Labels
        lbl1.Location = New Point(65, 13)
        lbl1.Text = lblText1
        txb2.Location = New Point(10, 40)
        txb2.DecimalPlaces = 2
        txb2.Maximum = 10000
        txb2.Minimum = 0
        txb2.Increment = 0.1
        txb2.Width = 50
        txb2.Name = "txb2"

        'Positionieren des Labels
        lbl2.Location = New Point(65, 43)
        lbl2.Text = lblText2

        'Positionieren und Eigenschaften der ComboBox
        cmb1.Location = New Point(10, 70)
        cmb1.Width = 100
        cmb1.Name = "cmb1"
        'Einträge in Combolisten einfügen
        cmb1.Items.Add(wert1)  'reflektierend
        cmb1.Items.Add(wert2)  'absorbierend
        cmb1.Items.Add(wert3)  'hochabsorbierend
        'Standardeinstellung
        cmb1.SelectedIndex = 0

        'Hinzufügen aller Modalbox-Controls
        frmRefl.Controls.Add(btn1)
        frmRefl.Controls.Add(txb1)
        frmRefl.Controls.Add(txb2)
        frmRefl.Controls.Add(cmb1)
        frmRefl.Controls.Add(lbl1)
        frmRefl.Controls.Add(lbl2)

        'Eventhandler für Button-Click
        AddHandler btn1.Click, AddressOf btn1_Click

        'ausführen der Modalbox
        frmRefl.ShowDialog()

        RemoveHandler btn1.Click, AddressOf btn1_Click
        For Each c As Control In New Control() {btn1, txb1, txb2, cmb1, lbl1, lbl2}
            c.Dispose()
        Next


    End Sub

    ''' <summary>
    ''' Computes Drefl from the mean height, the distance and the facade type. For example,
    ''' reflecting with height 8 and distance 20 gives 4*8/20 = 1.6; height 20 and distance 10 gives
    ''' 8, capped at 3.2; absorbing with 8 and 20 gives 0.8, capped at 1.6. Distance 0 with positive
    ''' height gives Infinity, which the cap turns into 3.2 or 1.6; 0/0 gives NaN, which is replaced
    ''' by 0.
    ''' </summary>
    Private Sub btn1_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim reflectionHeight, distance As Double
        Dim Drefl As Double
        Dim btn As Button

        btn = CType(sender, Button)
        'abrufen der Werte von NumericUpDowns
        reflectionHeight = CType(frmRefl.Controls("txb1"), System.Windows.Forms.NumericUpDown).Value
        distance = CType(frmRefl.Controls("txb2"), System.Windows.Forms.NumericUpDown).Value
        Try
            Select Case CType(frmRefl.Controls("cmb1"), System.Windows.Forms.ComboBox).SelectedIndex
                Case 0  'réflexion
                    Drefl = 4 * reflectionHeight / distance       'Mehrfachreflexion aufgrund mittlerer Höhe einer Schallreflektierender Fläche (Gl. 12.2.2b) /RLS-90/
                    If Drefl > 3.2 Then Drefl = 3.2     'Begrenzung für Mehrfachreflexion Drefl=3.2 dB(A) falls Höhe>>Strße-Immissionsort (Gl. 12.2) /RLS-90/
                Case 1  'Absorption
                    Drefl = 2 * reflectionHeight / distance       'Mehrfachreflexion aufgrund mittlerer Höhe einer absorbierenden Schallreflektierender Fläche (Gl.12.3b) /RLS-90/
                    If Drefl > 1.6 Then Drefl = 1.6     'Begrenzung für Mehrfachreflexion Drefl=1.6 dB(A) falls Höhe>>Strße-Immissionsort (Gl. 12.3) /RLS-90/
                Case 2  'Absorption stark
                    Drefl = 0                 'keine Mehrfachreflexion aufgrund mittlerer Höhe für dickschichtig grün hochbewachsene Schallreflektierender Fläche (Abs. 12.2.1c) /RLS-90/
            End Select
            If Double.IsNaN(Drefl) Then
                Drefl = 0
            End If
        Catch ex As Exception
            Drefl = 0
        End Try

        'setzen des Texte aktuellen Dokumenttexte
        Me.TxtB_Drefl.Text = Drefl

        'schließen des ModalBox-Dialoges
        CType(btn.Parent, Form).Close()

    End Sub

    ''' <summary>
    ''' Hands the loaded shape to the geometry editor. Without a loaded shape the button does
    ''' nothing. Cancel and Escape later restore the geometry from Undo_Geometrie.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        If IsNothing(ashp) Then Exit Sub
        Geometrie_Editor.InitGeometrie(ashp)   'Übergabe Einzelkomponente
        Geometrie_Editor.ShowDialog()
    End Sub

    Private Sub TxtB_Slope_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtB_Slope.KeyDown
        KommaToPoint(e)
    End Sub

    ''' <summary>
    ''' Slope is cleaned up like the other numeric boxes and then triggers a recalculation.
    ''' </summary>
    Private Sub TxtB_Slope_TextChanged(sender As Object, e As EventArgs) Handles TxtB_Slope.TextChanged
        If InitFlag Then Exit Sub

        Check_Is_Numeric(sender)
        calcLmE()
    End Sub

    ''' <summary>
    ''' Also raised by the assignment in ComboBox2_SelectedIndexChanged, so a computed DSTRO
    ''' recalculates as well.
    ''' </summary>
    Private Sub Nud_DSTRO_ValueChanged(sender As Object, e As EventArgs) Handles Nud_DSTRO.ValueChanged
        If InitFlag Then Exit Sub
        calcLmE()
    End Sub

    ''' <summary>
    ''' Does not check InitFlag, so loading a shape with SR = -1 colours the form as well. -1 marks
    ''' the source as switched off; any other value restores the default appearance.
    ''' </summary>
    Private Sub SR_ValueChanged(sender As Object, e As EventArgs) Handles SR.ValueChanged
        If SR.Value = -1 Then
            Label31.Text = "Source is disabled! (SR = -1)"
            Me.BackColor = Color.Silver
        Else
            Label31.Text = ""
            Me.BackColor = DefaultBackColor
        End If
    End Sub

End Class
