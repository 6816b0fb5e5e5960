' Edits the attributes of one road-source shape on a TatukGIS shape-file layer and recomputes its
' emission levels as the inputs change. InitQuelle must run first: it records the layer name and
' shape UID, fills the text boxes and combo boxes from the shape fields mapped in
' LayerV.LayerListe, and keeps the change handlers idle through InitFlag. Edits to speeds, traffic
' counts or combo selections call calcLmE, which copies the form values into an
' LmE_Berechnung.NMPB_Interim and writes the three rounded levels back into the LmE boxes. Button1
' pushes an undo item and writes the mapped fields back through SaveChanges, while Button2
' restores the geometry captured at load and closes.
Imports TatukGIS.NDK
Imports System.Windows.Forms

Public Class NMPB_Routes96
    Dim LmE_Calc As New LmE_Berechnung.NMPB_Interim
    ''' <summary>
    ''' UID and layer name recorded by InitQuelle; SaveChanges uses them to fetch the shape again
    ''' instead of relying on aShp.
    ''' </summary>
    Dim AShapeUID As Integer
    Dim ALayerName As String
    ''' <summary>
    ''' True while InitQuelle fills the controls, so every change handler below returns at once
    ''' instead of validating or recalculating half-loaded values.
    ''' </summary>
    Dim InitFlag As Boolean = False
    ''' <summary>
    ''' Shape loaded by InitQuelle, or Nothing if no shape was found; Button2 and Button3 do nothing
    ''' to the geometry while it is Nothing.
    ''' </summary>
    Public aShp As TGIS_Shape
    ''' <summary>
    ''' WKT of the geometry as it was at load; Button2 restores it and SaveChanges stores it in the
    ''' undo item.
    ''' </summary>
    Dim Undo_Geometrie As String = ""
    ''' <summary>
    ''' Starts True and only Button1 sets it False after a save, so closing by any other path reads
    ''' as cancelled.
    ''' </summary>
    Public IsCancel As Boolean = True
    Private Sub NMPB_Routes96_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub
    

    ''' <summary>
    ''' Val keeps only the leading number, so "12a" becomes "12" and "abc" becomes "0". Assigning
    ''' Text raises TextChanged again, which now passes IsNumeric and stops.
    ''' </summary>
    Sub CheckANumeric(ByVal _TextBox As System.Windows.Forms.TextBox)

        If String.IsNullOrEmpty(_TextBox.Text) Then Exit Sub
        If Not IsNumeric(_TextBox.Text) Then
            _TextBox.Text = Val(_TextBox.Text)
        End If
    End Sub

    ''' <summary>
    ''' With RadioButton1 nothing is computed and the LmE boxes keep whatever they hold. The other
    ''' two modes each build a fresh NMPB_Interim, so no input from an earlier run carries over.
    ''' </summary>
    Sub calcLmE()
        Dim LmECalc As New LmE_Berechnung.NMPB_Interim
        If Me.RadioButton1.Checked = True Then
            Exit Sub

        End If
        ' Count mode: uses DTV and the slope combo, and passes the selected surface enum item
        ' itself.
        If Me.RadioButton2.Checked = True Then
            LmECalc.EMI_Type = LmE_Berechnung.EMI_Type_NMPB.Counts_MDTD
            LmECalc.DTV = Val(Me.TxtB_DTV.Text)
            LmECalc.DSTRO_Type = Me.Cmb_RoadSurface.SelectedItem

            LmECalc.ROAD_TYPE = Me.Cmb_RoadType.SelectedItem
            LmECalc.SLOPE = Me.Cmb_Steigung.SelectedItem
            LmECalc.V_LKW_D = Val(Me.TxtB_V_Truck.Text)
            LmECalc.V_PKW_D = Val(Me.TxtB_V_Car.Text)
            LmECalc.V_LKW_E = Val(Me.TxtB_V_Truck_E.Text)
            LmECalc.V_PKW_E = Val(Me.TxtB_V_Car_E.Text)
            LmECalc.V_LKW_N = Val(Me.TxtB_V_Truck_N.Text)
            LmECalc.V_PKW_N = Val(Me.TxtB_V_Car_N.Text)
            LmECalc.SCS = Val(Me.TxtB_SCS.Text)
            LmECalc.SLOPE_VALUE = Val(Me.TxtB_Slope.Text)
            LmECalc.Calc()
            Me.TxtB_LmE_D.Text = CStr(Math.Round(LmECalc.LAw_D, 2))
            Me.TxtB_LmE_E.Text = CStr(Math.Round(LmECalc.LAw_E, 2))
            Me.TxtB_LmE_N.Text = CStr(Math.Round(LmECalc.LAw_N, 2))
        End If
        ' Exact-count mode: uses the M_ and P_ hourly values instead of DTV and the slope combo.
        ' The surface is passed as a 1-based index, so the first list entry (index 0) becomes 1.
        If Me.RadioButton3.Checked = True Then
            LmECalc.EMI_Type = LmE_Berechnung.EMI_Type_NMPB.ExactCountData
            LmECalc.DSTRO = Me.Cmb_RoadSurface.SelectedIndex + 1
            LmECalc.ROAD_TYPE = Me.Cmb_RoadType.SelectedItem
            LmECalc.V_LKW_D = Val(Me.TxtB_V_Truck.Text)
            LmECalc.V_PKW_D = Val(Me.TxtB_V_Car.Text)
            LmECalc.V_LKW_E = Val(Me.TxtB_V_Truck_E.Text)
            LmECalc.V_PKW_E = Val(Me.TxtB_V_Car_E.Text)
            LmECalc.V_LKW_N = Val(Me.TxtB_V_Truck_N.Text)
            LmECalc.V_PKW_N = Val(Me.TxtB_V_Car_N.Text)
            LmECalc.SCS = Val(Me.TxtB_SCS.Text)
            LmECalc.SLOPE_VALUE = Val(Me.TxtB_Slope.Text)
            LmECalc.M_D = Val(Me.TxtB_M_D.Text)
            LmECalc.M_E = Val(Me.TxtB_M_E.Text)
            LmECalc.M_N = Val(Me.TxtB_M_N.Text)
            LmECalc.P_D = Val(Me.TxtB_p_D.Text)
            LmECalc.P_E = Val(Me.TxtB_p_E.Text)
            LmECalc.P_N = Val(Me.TxtB_p_N.Text)
            LmECalc.Calc()
            ' Results are rounded to two decimals, so 63.456 shows as 63.46.
            Me.TxtB_LmE_D.Text = CStr(Math.Round(LmECalc.LAw_D, 2))
            Me.TxtB_LmE_E.Text = CStr(Math.Round(LmECalc.LAw_E, 2))
            Me.TxtB_LmE_N.Text = CStr(Math.Round(LmECalc.LAw_N, 2))
        End If
        LmECalc.DSTRO = Val(Me.Cmb_RoadType.SelectedIndex)
    End Sub
    ''' <summary>
    ''' Überprüfung Numerischer Werte und minimaler und maximaler Werte; ggf. Fehlermeldungen ausgeben
    ''' </summary>
    ''' <param name="_TextBox"></param>
    ''' <param name="min"></param>
    ''' <param name="max"></param>
    ''' <remarks></remarks>
    Sub CheckNumValue(ByVal _TextBox As System.Windows.Forms.TextBox, ByVal min As Double, ByVal max As Double)
        ' Codes: 0 valid, 1 empty, 2 not numeric, 3 out of range; the last code set decides the
        ' message.
        Dim errcode As Integer = 0
        If String.IsNullOrEmpty(_TextBox.Text) Then errcode = 1
        If (Not IsNumeric(_TextBox.Text)) And (Not errcode = 1) = True Then
            errcode = 2
        End If
        ' And binds tighter than Or, so a value below min sets code 3 even after code 1 or 2,
        ' because Val gives 0 for empty or non-numeric text. With min 20 and max 130, "150" gives
        ' code 3 and "Please check the value (20...130)", while "75" stays 0 and clears the error.
        If (Val(_TextBox.Text) < min Or Val(_TextBox.Text) > max And Not errcode = 2) = True Then
            errcode = 3
        End If

        Select Case errcode
            Case 0 : ErrorProvider1.SetError(_TextBox, "")
            Case 1 : ErrorProvider1.SetError(_TextBox, "n.a.")
            Case 2 : ErrorProvider1.SetError(_TextBox, "Not a numeric value.")
            Case 3 : ErrorProvider1.SetError(_TextBox, "Please check the value (" & min & "..." & max & ")")
        End Select
    End Sub


    ''' <summary>
    ''' Key is the logical field name; FeldZuordnung maps it to the real column. When it is unmapped
    ''' the box is disabled, so the user cannot enter a value that SaveChanges would have nowhere to
    ''' write.
    ''' </summary>
    Sub setTextBox(ByVal _TextBox As System.Windows.Forms.TextBox, ByVal LayerN As String, ByVal Shp As TGIS_Shape, ByVal Key As String)
        
        'Key = Name des Feldes
        If LayerV.LayerListe(LayerN).FeldZuordnung.ContainsKey(Key) Then
            Dim FName As String = LayerV.LayerListe(LayerN).FeldZuordnung(Key).Feldname
            ' The error is not cleared on this path; InitQuelle clears the whole ErrorProvider
            ' before the boxes are filled.
            _TextBox.Text = CType(Shp.GetField(FName), String)
            _TextBox.Enabled = True
        Else
            _TextBox.Enabled = False
            ErrorProvider1.SetError(_TextBox, "Missing Field-Key: " & Key)
        End If

    End Sub

    Sub InitQuelle(ByVal shpUID As Integer, ByVal LayerName As String)
        Dim myLayer As New TGIS_LayerSHP

        Dim u As New TGIS_Utils
        ' Set before the boxes are cleared and the combo DataSources are assigned, since both
        ' raise the change events that would otherwise call calcLmE.
        InitFlag = True
        AShapeUID = shpUID
        ALayerName = LayerName
        aShp = Nothing
        Dim TB As String = GetType(System.Windows.Forms.TextBox).ToString

        ' Clears top-level text boxes and those one level down inside a GroupBox; boxes nested any
        ' deeper keep their old text.
        For Each ctl As Control In Me.Controls
            If ctl.GetType.ToString = GetType(GroupBox).ToString Then
                For Each _ctl As Control In ctl.Controls
                    If _ctl.GetType.ToString = TB Then
                        CType(_ctl, TextBox).Text = ""
                    End If
                Next _ctl
            End If

            If ctl.GetType.ToString = TB Then CType(ctl, TextBox).Text = ""
        Next ctl
        ' Rebinding the combo boxes restores their full enum lists before the shape values are
        ' selected in them.
        initComboBoxes()
        ErrorProvider1.Clear()


        If Form1.GIS.Get(LayerName).GetType.Name = "TGIS_LayerSHP" Then
            myLayer = CType(Form1.GIS.Get(LayerName), TGIS_LayerSHP)

            If myLayer Is Nothing Then Exit Sub

            Dim NMPB_Shape As TGIS_Shape = myLayer.GetShape(shpUID)

            If NMPB_Shape Is Nothing Then Exit Sub
            Me.aShp = NMPB_Shape
            ' Captured before any edit, so both the undo item and the cancel path can return to
            ' this geometry.
            Me.Undo_Geometrie = NMPB_Shape.ExportToWKT()

            Dim feldnamen() As String = LayerV.LayerListe(LayerName).GetBelegteFelder
            Dim fCount As Integer = feldnamen.Length
            Dim end_ As Integer = fCount - 1

            setTextBox(Me.TxtB_Comment, LayerName, NMPB_Shape, "NAME")
            setTextBox(Me.TxtB_Z1Rel, LayerName, NMPB_Shape, "Z1_Rel")
            setTextBox(Me.TxtB_Z1Abs, LayerName, NMPB_Shape, "Z1_Abs")
            setTextBox(Me.TxtB_Z2Rel, LayerName, NMPB_Shape, "Z2_Rel")
            setTextBox(Me.TxtB_Z2Abs, LayerName, NMPB_Shape, "Z2_Abs")
            setTextBox(Me.TxtB_SCS, LayerName, NMPB_Shape, "SCS")

            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("EMI_TYPE") Then
                Dim FName As String = LayerV.LayerListe(LayerName).FeldZuordnung("EMI_TYPE").Feldname
                Me.RadioButton2.Enabled = True
                Me.RadioButton3.Enabled = True

                ' Stored values "1", "2" and "3" select the matching mode; any other value falls
                ' back to RadioButton1, the mode that does no calculation.
                Select Case NMPB_Shape.GetField(FName)
                    Case "1" : RadioButton1.Checked = True
                    Case "2" : RadioButton2.Checked = True
                    Case "3" : RadioButton3.Checked = True
                    Case Else : RadioButton1.Checked = True

                End Select
            Else
                ' Without an EMI_TYPE field only mode 1 can be chosen, because SaveChanges would
                ' have no column for the mode.
                RadioButton1.Checked = True
                Me.RadioButton2.Enabled = False
                Me.RadioButton3.Enabled = False
                ErrorProvider1.SetError(Me.RadioButton1, "Missing Field-Key EMI_TYPE")
            End If
            setTextBox(Me.TxtB_LmE_D, LayerName, NMPB_Shape, "LME_D")
            setTextBox(Me.TxtB_LmE_E, LayerName, NMPB_Shape, "LME_E")
            setTextBox(Me.TxtB_LmE_N, LayerName, NMPB_Shape, "LME_N")
            setTextBox(Me.TxtB_DTV, LayerName, NMPB_Shape, "DTV")

            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("ROAD_TYPE") Then
                Dim FName As String = LayerV.LayerListe(LayerName).FeldZuordnung("ROAD_TYPE").Feldname
                Dim Wert As String = CType(NMPB_Shape.GetField(FName), String)
                If IsNumeric(Wert) Then
                    ' Enum.Parse accepts a numeric string as the underlying value, so "2" selects
                    ' the RoadType member whose value is 2. Non-numeric text selects the first
                    ' entry.
                    Me.Cmb_RoadType.SelectedItem = [Enum].Parse(GetType(LmE_Berechnung.RoadType), Wert)
                Else
                    Me.Cmb_RoadType.SelectedIndex = 0
                End If
                Me.Cmb_RoadType.Enabled = True
            Else
                Me.Cmb_RoadType.Enabled = False
            End If
            setTextBox(Me.TxtB_M_D, LayerName, NMPB_Shape, "M_D")
            setTextBox(Me.TxtB_M_E, LayerName, NMPB_Shape, "M_E")
            setTextBox(Me.TxtB_M_N, LayerName, NMPB_Shape, "M_N")
            setTextBox(Me.TxtB_p_D, LayerName, NMPB_Shape, "P_D")
            setTextBox(Me.TxtB_p_E, LayerName, NMPB_Shape, "P_E")
            setTextBox(Me.TxtB_p_N, LayerName, NMPB_Shape, "P_N")
            setTextBox(Me.TxtB_V_Car, LayerName, NMPB_Shape, "V_PKW")
            setTextBox(Me.TxtB_V_Truck, LayerName, NMPB_Shape, "V_LKW")
            setTextBox(Me.TxtB_V_Car_N, LayerName, NMPB_Shape, "V_PKW_N")
            setTextBox(Me.TxtB_V_Truck_N, LayerName, NMPB_Shape, "V_LKW_N")
            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey("DSTRO") Then
                Dim FName As String = LayerV.LayerListe(LayerName).FeldZuordnung("DSTRO").Feldname
                Dim Wert As String = CType(NMPB_Shape.GetField(FName), String)
                If IsNumeric(Wert) Then
                    ' Same numeric lookup as ROAD_TYPE, against the DSTRO_NMPB enum for the road
                    ' surface.
                    Me.Cmb_RoadSurface.SelectedItem = [Enum].Parse(GetType(LmE_Berechnung.DSTRO_NMPB), Wert)
                Else
                    Me.Cmb_RoadSurface.SelectedIndex = 0
                End If
                Me.Cmb_RoadSurface.Enabled = True
            Else
                Me.Cmb_RoadSurface.Enabled = False
            End If

            setTextBox(Me.TxtB_Slope, LayerName, NMPB_Shape, "SLOPE_VALUE")

        End If
        ' Reset only here, at the end; after this line user edits trigger validation and calcLmE
        ' again.
        InitFlag = False
    End Sub

    Sub initComboBoxes()


        Me.Cmb_RoadType.DataSource = System.Enum.GetValues(GetType(LmE_Berechnung.RoadType))
        Me.Cmb_RoadSurface.DataSource = System.Enum.GetValues(GetType(LmE_Berechnung.DSTRO_NMPB))
        Me.Cmb_Steigung.DataSource = System.Enum.GetValues(GetType(LmE_Berechnung.RoadGradient_NMPB))
        Me.CmbTrafficFlow.DataSource = System.Enum.GetValues(GetType(LmE_Berechnung.TrafficFlow_NMPB))
    End Sub

    ''' <summary>
    ''' The shape is fetched again by the stored UID and layer name. The undo item is added before
    ''' any field changes, so it holds the pre-save attributes (via CreateCopy) together with the
    ''' WKT captured at load.
    ''' </summary>
    Sub SaveChanges()
        Dim u As New TGIS_Utils

        If Form1.GIS.Get(ALayerName).GetType.Name = "TGIS_LayerSHP" Then
            Dim myLayer As New TGIS_LayerSHP
            myLayer = CType(Form1.GIS.Get(ALayerName), TGIS_LayerSHP)
            If myLayer Is Nothing Then Exit Sub

            Dim NMPB_Type As String = ""
            Dim NMPB_Shape As TGIS_Shape = myLayer.GetShape(AShapeUID)


            If NMPB_Shape Is Nothing Then Exit Sub

            Dim UndoItem As New UndoItem
            UndoItem.UndoArt = enmUndoArt.dBFields_Geometrie
            UndoItem.shpUID = AShapeUID
            UndoItem.LayerName = ALayerName
            UndoItem.Shape = NMPB_Shape.CreateCopy()
            UndoItem.ShapeWTK = Me.Undo_Geometrie
            Form1.Undo.AddUndo = UndoItem


            ' The fields are written through the shape returned by MakeEditable, which replaces
            ' the local reference.
            NMPB_Shape = NMPB_Shape.MakeEditable
            saveVal(Me.TxtB_Comment, ALayerName, NMPB_Shape, "NAME")
            saveVal(Me.TxtB_Z1Rel, ALayerName, NMPB_Shape, "Z1_Rel")
            saveVal(Me.TxtB_Z2Rel, ALayerName, NMPB_Shape, "Z2_Rel")
            saveVal(Me.TxtB_Z1Abs, ALayerName, NMPB_Shape, "Z1_Abs")
            saveVal(Me.TxtB_Z2Abs, ALayerName, NMPB_Shape, "Z2_Abs")
            saveVal(Me.TxtB_SCS, ALayerName, NMPB_Shape, "SCS")
            NMPB_Type = LayerV.LayerListe(ALayerName).GetFeldName("EMI_TYPE")
            If NMPB_Type <> "" Then
                ' Writes "1" first so the field still gets a value when no radio button is
                ' checked; a checked button then overwrites it.
                NMPB_Shape.SetField(NMPB_Type, "1")
                If Me.RadioButton1.Checked = True Then NMPB_Shape.SetField(NMPB_Type, "1")
                If Me.RadioButton2.Checked = True Then NMPB_Shape.SetField(NMPB_Type, "2")
                If Me.RadioButton3.Checked = True Then NMPB_Shape.SetField(NMPB_Type, "3")
            End If

            saveVal(Me.TxtB_LmE_D, ALayerName, NMPB_Shape, "LME_D")
            saveVal(Me.TxtB_LmE_E, ALayerName, NMPB_Shape, "LME_E")
            saveVal(Me.TxtB_LmE_N, ALayerName, NMPB_Shape, "LME_N")
            saveVal(Me.TxtB_DTV, ALayerName, NMPB_Shape, "DTV")
            NMPB_Type = LayerV.LayerListe(ALayerName).GetFeldName("ROAD_TYPE")
            If NMPB_Type <> "" Then
                ' Stores the selected enum member itself rather than its list index.
                NMPB_Shape.SetField(NMPB_Type, Me.Cmb_RoadType.SelectedItem)
            End If
            saveVal(Me.TxtB_M_D, ALayerName, NMPB_Shape, "M_D")
            saveVal(Me.TxtB_M_E, ALayerName, NMPB_Shape, "M_E")
            saveVal(Me.TxtB_M_N, ALayerName, NMPB_Shape, "M_N")
            saveVal(Me.TxtB_p_D, ALayerName, NMPB_Shape, "P_D")
            saveVal(Me.TxtB_p_E, ALayerName, NMPB_Shape, "P_E")
            saveVal(Me.TxtB_p_N, ALayerName, NMPB_Shape, "P_N")
            saveVal(Me.TxtB_V_Car, ALayerName, NMPB_Shape, "V_PKW")
            saveVal(Me.TxtB_V_Truck, ALayerName, NMPB_Shape, "V_LKW")
            saveVal(Me.TxtB_V_Car_N, ALayerName, NMPB_Shape, "V_PKW_N")
            saveVal(Me.TxtB_V_Truck_N, ALayerName, NMPB_Shape, "V_LKW_N")

            NMPB_Type = LayerV.LayerListe(ALayerName).GetFeldName("DSTRO")
            If NMPB_Type <> "" Then
                NMPB_Shape.SetField(NMPB_Type, Me.Cmb_RoadSurface.SelectedItem)
            End If

            saveVal(Me.TxtB_Slope, ALayerName, NMPB_Shape, "SLOPE_VALUE")


            ' Passes the edited shape's layer name and UID to Form1.SetInfo once all fields are
            ' written.
            Form1.SetInfo(NMPB_Shape.Layer.Name, NMPB_Shape.Uid)
        End If
    End Sub

    ''' <summary>
    ''' GetFeldName returns "" for an unmapped key, and that field is skipped. The text is written
    ''' as entered, so any range errors shown by CheckNumValue do not block saving.
    ''' </summary>
    Sub saveVal(ByVal _TextBox As System.Windows.Forms.TextBox, ByVal LayerN As String, ByVal Shp As TGIS_Shape, ByVal Key As String)
        Dim FieldName As String
        FieldName = LayerV.LayerListe(LayerN).GetFeldName(Key)
        If Not FieldName = "" Then
            Shp.SetField(FieldName, _TextBox.Text)
        End If
    End Sub
    ''' <summary>
    ''' DTV is only made numeric, with no range check; the rewrite in CheckANumeric raises this
    ''' event a second time, so calcLmE runs twice for a corrected entry.
    ''' </summary>
    Private Sub TxtB_DTV_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtB_DTV.TextChanged
        If InitFlag = True Then Exit Sub
        CheckANumeric(CType(sender, TextBox))
        calcLmE()
    End Sub
    Private Sub Cmb_RoadType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_RoadType.SelectedIndexChanged
        If InitFlag = True Then Exit Sub
        calcLmE()
    End Sub
    Private Sub Cmb_RoadSurface_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_RoadSurface.SelectedIndexChanged
        If InitFlag = True Then Exit Sub
        calcLmE()
    End Sub
    Private Sub Cmb_Steigung_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cmb_Steigung.SelectedIndexChanged
        If InitFlag = True Then Exit Sub
        calcLmE()
    End Sub
    Private Sub CmbTrafficFlow_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmbTrafficFlow.SelectedIndexChanged
        If InitFlag = True Then Exit Sub
        calcLmE()
    End Sub
    '' is called as well on TextChange Event
    Private Sub TxtB_V_Car_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtB_V_Car.TextChanged
        If InitFlag = True Then Exit Sub
        ' Car speeds are accepted from 20 to 130; calcLmE still runs when the value is flagged as
        ' out of range.
        CheckNumValue(CType(sender, TextBox), 20, 130)
        calcLmE()
    End Sub

    Private Sub TxtB_V_Car_E_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtB_V_Car_E.TextChanged
        If InitFlag = True Then Exit Sub
        CheckNumValue(CType(sender, TextBox), 20, 130)
        calcLmE()
    End Sub

    Private Sub TxtB_V_Car_N_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtB_V_Car_N.TextChanged
        If InitFlag = True Then Exit Sub
        CheckNumValue(CType(sender, TextBox), 20, 130)
        calcLmE()
    End Sub

    Private Sub TxtB_V_Truck_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtB_V_Truck.TextChanged
        If InitFlag = True Then Exit Sub
        ' Truck speeds use the narrower range of 20 to 100.
        CheckNumValue(CType(sender, TextBox), 20, 100)
        calcLmE()
    End Sub

    Private Sub TxtB_V_Truck_E_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtB_V_Truck_E.TextChanged
        If InitFlag = True Then Exit Sub
        CheckNumValue(CType(sender, TextBox), 20, 100)
        calcLmE()
    End Sub

    Private Sub TxtB_V_Truck_N_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtB_V_Truck_N.TextChanged
        If InitFlag = True Then Exit Sub
        CheckNumValue(CType(sender, TextBox), 20, 100)
        calcLmE()
    End Sub

    ''' <summary>
    ''' If SaveChanges throws, the exception is swallowed and the form stays open with IsCancel
    ''' still True.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            SaveChanges()
            Me.IsCancel = False
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Opens the geometry editor modally on the loaded shape; Button2 can later undo its changes
    ''' through Undo_Geometrie.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsNothing(aShp) Then Exit Sub
        Geometrie_Editor.InitGeometrie(aShp)
        Geometrie_Editor.ShowDialog()

    End Sub

    ''' <summary>
    ''' Only the geometry needs reverting here, if a shape was loaded, because attribute fields are
    ''' written only in SaveChanges. The shape is reset before importing the WKT captured at load, so
    ''' the old points replace the current ones rather than being added to them.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not IsNothing(aShp) Then
            Me.aShp = aShp.MakeEditable

            Me.aShp.Reset()
            Me.aShp.ImportFromWKT(Me.Undo_Geometrie)
            Dim UndoTop As New TGIS_Topology()
            ' The shape returned by FixShape replaces the aShp reference.
            Me.aShp = UndoTop.FixShape(Me.aShp)
        End If


        ' Set on every path, whether or not a shape was loaded and reverted.
        Me.IsCancel = True
        Me.Close()
    End Sub

End Class
