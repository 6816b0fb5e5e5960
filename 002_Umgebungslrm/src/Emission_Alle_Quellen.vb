' Shows every shape of all source layers returned by LayerV in one editable grid and writes cell
' edits back to the shape fields. Load_Table_Data builds the grid columns in the same order as
' List_of_used_Keys. It maps each key to a field name of the layer and adds one row per shape.
' RowLeave rebuilds a single row the same way after editing. CellValueChanged and PasteData write
' values into the shapes and push undo items onto Form1.Undo, while TabFill blocks that write-back
' whenever the code itself fills cells. Group filtering, a logarithmic sum of selected cells and
' jumping from a row to its shape in the map complete the grid.
Imports TatukGIS.NDK

Public Class Emission_Alle_Quellen

    ''' <summary>
    ''' Image for the object type of the current row's layer, set in RowEnter and drawn by
    ''' RowPostPaint; while it is Nothing nothing is drawn.
    ''' </summary>
    Private LayerImage As Image 'Punkt / Linie / Fläche / Linienquelle als Bild
    ''' <summary>
    ''' Keys in exactly the order of the grid columns that follow LAYER and TYPE. Load_Table_Data
    ''' and RowLeave fill row arrays by position from these keys, so adding, removing or moving a
    ''' key needs the same change to the grid columns.
    ''' </summary>
    Public List_of_used_Keys As New List(Of String) 'Liste der Keys die angezeigt werden sollen
    ''' <summary>
    ''' Load_Table_Data resets this table and gives it columns, but the rows built there are written
    ''' only to DataGridView1.
    ''' </summary>
    Public DTable As New DataTable
    ''' <summary>
    ''' Maps each spectrum value found in SPECT_ID to a running number starting at 1, in order of
    ''' first appearance. It is cleared on every full load, so the numbers depend on the shape order
    ''' of that load.
    ''' </summary>
    Public List_Spektren As New Dictionary(Of String, Integer) 'Beinhaltet alle in Quellen verwendeten Spektren
    ''' <summary>
    ''' Same running numbering as List_Spektren, but kept separately for the R_ID field values.
    ''' </summary>
    Public List_RSpektren As New Dictionary(Of String, Integer) 'Beinhaltet alle in Quellen verwendeten Spektren
    ''' <summary>
    ''' Distinct non-empty GROUP values, stored with key and value identical; after a load it fills
    ''' ToolStripComboBox1.
    ''' </summary>
    Public List_Group As New Dictionary(Of String, String) 'Beinhaltet alle in Quellen verwendeten Gruppen
    Private _IFormat_pr As IFormatProvider
    ''' <summary>
    ''' When True, SPECT_ID and R_ID cells receive the running numbers from List_Spektren and
    ''' List_RSpektren instead of the field text.
    ''' </summary>
    Public CSV_Flag As Boolean
    ''' <summary>
    ''' True while the code itself writes into the grid (full load, row refresh in RowLeave).
    ''' CellValueChanged ignores changes during that time, so filling the grid neither writes back
    ''' to the shapes nor creates undo items.
    ''' </summary>
    Private TabFill As Boolean = False

    ''' <summary>
    ''' Refills the key list from scratch, so every load starts from this fixed order. Each key is
    ''' later passed through the layer's GetFeldName to find the real field name in that layer.
    ''' </summary>
    Public Sub Init_List_of_used_keys()
        List_of_used_Keys.Clear()
        List_of_used_Keys.Add("NR")
        List_of_used_Keys.Add("NAME")
        List_of_used_Keys.Add("GROUP")
        List_of_used_Keys.Add("Z1_Rel")
        List_of_used_Keys.Add("Z2_Rel")
        List_of_used_Keys.Add("Z1_Abs")
        List_of_used_Keys.Add("Z2_Abs")
        List_of_used_Keys.Add("X")
        List_of_used_Keys.Add("Y")
        List_of_used_Keys.Add("Z")
        List_of_used_Keys.Add("USE_POINT_Z")
        'Allgemein
        List_of_used_Keys.Add("EMI_TYPE")
        List_of_used_Keys.Add("KO_W")
        List_of_used_Keys.Add("K_T")
        List_of_used_Keys.Add("K_I")
        List_of_used_Keys.Add("LW_D")
        List_of_used_Keys.Add("LW_E")
        List_of_used_Keys.Add("LW_N")
        List_of_used_Keys.Add("Num_Add_D")
        List_of_used_Keys.Add("Num_Add_E")
        List_of_used_Keys.Add("Num_Add_N")
        List_of_used_Keys.Add("DISTANCE")
        List_of_used_Keys.Add("NR_AREA")
        List_of_used_Keys.Add("NUMBER_D")
        List_of_used_Keys.Add("NUMBER_E")
        List_of_used_Keys.Add("NUMBER_N")
        List_of_used_Keys.Add("SR")
        List_of_used_Keys.Add("USE_TE")
        List_of_used_Keys.Add("TE_D")
        List_of_used_Keys.Add("TE_E")
        List_of_used_Keys.Add("TE_N")
        List_of_used_Keys.Add("SPECT_ID")
        List_of_used_Keys.Add("R_ID")
        List_of_used_Keys.Add("Cd")
        List_of_used_Keys.Add("Picture")
        List_of_used_Keys.Add("TRANSP_ID")
        'Systemgröße
        List_of_used_Keys.Add("UID")
        List_of_used_Keys.Add("STATUS")
        List_of_used_Keys.Add("VALUES_3D")
        List_of_used_Keys.Add("SHP_UID")


    End Sub

    ''' <summary>
    ''' Rebuilds the whole view. It clears the spectrum and group maps, resets DTable and recreates
    ''' the grid columns. It then walks every shape of every vector source layer and adds one row
    ''' per shape, locks and colours cells by source type, and finally refills the group combo box.
    ''' The Load event and the refresh button both call it.
    ''' </summary>
    Public Sub Load_Table_Data()

        Dim Tabellenname As String
        If Sprache = Sprachen.deutsch Then
            Text = "Fenster Emission"
        Else
            Text = "Emission"
        End If
        ' TabFill must be set before the grid is touched, because Rows.Add raises CellValueChanged
        ' for each filled cell; it stays True until all rows are in.
        TabFill = True 'Sperre von Verärberung von Daten
        List_Spektren.Clear() 'Beinhaltet alle in Quellen verwendeten Spektren und Vergibt beim CXSV die ID
        List_RSpektren.Clear() 'Beinhaltet alle in Quellen verwendeten Spektren und Vergibt beim CXSV die ID
        List_Group.Clear() 'Beinhaltet alle in Quellen verwendeten Spektren und Vergibt beim CXSV die ID
        ' Rows are removed first and then columns, so the Columns.Add calls below can run again on
        ' a reload without hitting duplicate column names.
        DTable.Clear() 'Bereinigt Datatable von vorherigen Daten
        DTable.Columns.Clear() 'Bereinigt Datatable von vorherigen Daten
        DTable.Rows.Clear() 'Bereinigt Datatable von vorherigen Daten

        'Jetzt die Meta Felder eintragen
        DTable.Columns.Add("LAYER")
        DTable.Columns.Add("TYPE")
        DTable.Columns.Add("NR")
        DTable.Columns.Add("NAME")
        DTable.Columns.Add("GROUP")
        DTable.Columns.Add("Z1_Rel")
        DTable.Columns.Add("Z2_Rel")
        DTable.Columns.Add("Z1_Abs")
        DTable.Columns.Add("Z2_Abs")
        DTable.Columns.Add("X")
        DTable.Columns.Add("Y")
        DTable.Columns.Add("USE_POINT_Z")
        'Allgemein
        DTable.Columns.Add("EMI_TYPE")
        DTable.Columns.Add("KO_W")
        DTable.Columns.Add("K_T")
        DTable.Columns.Add("K_I")
        DTable.Columns.Add("LW_D")
        DTable.Columns.Add("LW_E")
        DTable.Columns.Add("LW_N")
        DTable.Columns.Add("Num_Add_D")
        DTable.Columns.Add("Num_Add_E")
        DTable.Columns.Add("Num_Add_N")
        DTable.Columns.Add("DISTANCE")
        DTable.Columns.Add("NR_AREA")
        DTable.Columns.Add("NUMBER_D")
        DTable.Columns.Add("NUMBER_E")
        DTable.Columns.Add("NUMBER_N")
        DTable.Columns.Add("SR")
        DTable.Columns.Add("USE_TE")
        DTable.Columns.Add("TE_D")
        DTable.Columns.Add("TE_E")
        DTable.Columns.Add("TE_N")
        DTable.Columns.Add("SPECT_ID")
        DTable.Columns.Add("R_ID")
        DTable.Columns.Add("Cd")
        DTable.Columns.Add("Picture")
        DTable.Columns.Add("TRANSP")
        'Systemgröße
        DTable.Columns.Add("UID")
        DTable.Columns.Add("STATUS")
        DTable.Columns.Add("VALUES_3D")
        DTable.Columns.Add("SHP_UID")

        '1 Cell Editor
        Init_List_of_used_keys()


        '3. Grid komplett leeren
        With Me.DataGridView1
            ' Layout stays suspended until the ResumeLayout call at the end of this method, after
            ' all rows have been added.
            .SuspendLayout()
            .Rows.Clear()
            .Columns.Clear()
            ' Rows come only from shapes, and each row must point to an existing shape through
            ' LAYER and SHP_UID, so users can neither add nor delete rows here.
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            ' LAYER, TYPE, NR, NAME and GROUP are frozen so they stay visible while the user
            ' scrolls across the many value columns.
            .Columns.Add("LAYER", "LAYER")
            .Columns("LAYER").Frozen = True
            .Columns.Add("TYPE", "TYPE")
            .Columns("TYPE").Frozen = True
            .Columns.Add("NR", "NR")
            .Columns("NR").Frozen = True
            .Columns.Add("NAME", "NAME")
            .Columns("NAME").Frozen = True
            .Columns.Add("GROUP", "GROUP")
            .Columns("GROUP").Frozen = True
            .Columns.Add("Z1_Rel", "Z1_Rel")
            .Columns("Z1_Rel").DefaultCellStyle.Format = "N1"
            .Columns("Z1_Rel").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("Z2_Rel", "Z2_Rel")
            .Columns("Z2_Rel").DefaultCellStyle.Format = "N1"
            .Columns("Z2_Rel").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("Z1_Abs", "Z1_Abs")
            .Columns("Z1_Abs").DefaultCellStyle.Format = "N1"
            .Columns("Z1_Abs").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("Z2_Abs", "Z2_Abs")
            .Columns("Z2_Abs").DefaultCellStyle.Format = "N1"
            .Columns("Z2_Abs").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("X", "X")
            .Columns("X").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns("X").DefaultCellStyle.Format = "N1"
            .Columns.Add("Y", "Y")
            .Columns("Y").DefaultCellStyle.Format = "N1"
            .Columns("Y").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' The Z cells receive strings such as "5.0 A", so the N1 format has no effect on them;
            ' their rounding is done in code.
            .Columns.Add("Z", "Z")
            .Columns("Z").DefaultCellStyle.Format = "N1"
            .Columns("Z").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("USE_POINT_Z", "USE_POINT_Z")
            'Allgemein
            .Columns.Add("EMI_TYPE", "EMI_TYPE")
            .Columns.Add("KO_W", "KO_W")
            .Columns("KO_W").DefaultCellStyle.Format = "N1"
            .Columns("KO_W").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("K_T", "K_T")
            .Columns("K_T").DefaultCellStyle.Format = "N1"
            .Columns("K_T").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("K_I", "K_I")
            .Columns("K_I").DefaultCellStyle.Format = "N1"
            .Columns("K_I").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("LW_D", "LW_D")
            .Columns("LW_D").DefaultCellStyle.Format = "N1"
            .Columns("LW_D").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("LW_E", "LW_E")
            .Columns("LW_E").DefaultCellStyle.Format = "N1"
            .Columns("LW_E").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("LW_N", "LW_N")
            .Columns("LW_N").DefaultCellStyle.Format = "N1"
            .Columns("LW_N").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("Num_Add_D", "Num_Add_D")
            .Columns("Num_Add_D").DefaultCellStyle.Format = "N1"
            .Columns("Num_Add_D").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("Num_Add_E", "Num_Add_E")
            .Columns("Num_Add_E").DefaultCellStyle.Format = "N1"
            .Columns("Num_Add_E").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("Num_Add_N", "Num_Add_N")
            .Columns("Num_Add_N").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("DISTANCE", "DISTANCE")
            .Columns("DISTANCE").DefaultCellStyle.Format = "N1"
            .Columns("DISTANCE").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("NR_AREA", "NR_AREA")
            .Columns("NR_AREA").DefaultCellStyle.Format = "N1"
            .Columns("NR_AREA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("NUMBER_D", "NUMBER_D")
            .Columns("NUMBER_D").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("NUMBER_E", "NUMBER_E")
            .Columns("NUMBER_E").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("NUMBER_N", "NUMBER_N")
            .Columns("NUMBER_N").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("SR", "SR")
            .Columns("SR").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("USE_TE", "USE_TE")
            .Columns.Add("TE_D", "TE_D")
            .Columns("TE_D").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("TE_E", "TE_E")
            .Columns("TE_E").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("TE_N", "TE_N")
            .Columns("TE_N").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns.Add("SPECT_ID", "SPECT_ID")
            .Columns.Add("R_ID", "R_ID")
            .Columns.Add("Cd", "Cd")
            .Columns.Add("Picture", "Picture")
            .Columns.Add("TRANSP_ID", "TRANSP_ID")
            'Systemgröße
            .Columns.Add("UID", "UID")
            .Columns.Add("STATUS", "STATUS")
            .Columns.Add("VALUES_3D", "VALUES_3D")
            .Columns.Add("SHP_UID", "SHP_UID")
            ' Every cell is autosized while loading; after the rows are in, the mode is switched
            ' to displayed cells.
            .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        End With

        ' Source layer names come from LayerV; any layer that is not a TGIS_LayerVector is skipped
        ' by the type check below.
        Dim Qellenlayer = LayerV.GetListofQuellenLayer(True)
        For Each aLayer In Qellenlayer

            Dim Tat_util As New TGIS_Utils
            Dim aVLayer As TGIS_LayerVector
            If TypeOf (Form1.GIS.Get(aLayer)) Is TGIS_LayerVector Then
                aVLayer = New TGIS_LayerVector

                aVLayer = Form1.GIS.Get(aLayer)

                ' The source type string decides the field name mapping below and the row
                ' colouring; "Indu", "Park", "Road" and "Rail" are the values handled later.
                Dim nTyp As String = LayerV.LayerListe(aLayer).Get_Quellen_Typ

                Dim nObjekt As Objektarten = LayerV.LayerListe(aLayer).Objektart

                Dim nspekt As String = "" 'Relevant für punktquellen
                ' Grid key to field name in this layer, built once per layer and reused for each
                ' of its shapes.
                Dim aListDic As New Dictionary(Of String, String)
                For Each akey In List_of_used_Keys
                    ' "Indu" layers look up every key under its own name. Other types remap the
                    ' level keys: a Schall_03_2012 layer looks up "LW_D" as "Lw_D" and "LW_N" as
                    ' "Lw_N", while "LW_E" keeps its own name. Any other object type looks up
                    ' "LW_D", "LW_E" and "LW_N" as "LME_D", "LME_E" and "LME_N".
                    If nTyp <> "Indu" Then
                        If nObjekt = Objektarten.Schall_03_2012 Then
                            Select Case akey
                                Case "LW_D"
                                    aListDic.Add(akey, LayerV.LayerListe(aLayer).GetFeldName("Lw_D"))
                                Case "LW_N"
                                    aListDic.Add(akey, LayerV.LayerListe(aLayer).GetFeldName("Lw_N"))
                                Case Else
                                    aListDic.Add(akey, LayerV.LayerListe(aLayer).GetFeldName("" & akey & ""))
                            End Select

                        Else
                            Select Case akey
                                Case "LW_D"
                                    aListDic.Add(akey, LayerV.LayerListe(aLayer).GetFeldName("LME_D"))
                                Case "LW_E"
                                    aListDic.Add(akey, LayerV.LayerListe(aLayer).GetFeldName("LME_E"))
                                Case "LW_N"
                                    aListDic.Add(akey, LayerV.LayerListe(aLayer).GetFeldName("LME_N"))
                                Case Else
                                    aListDic.Add(akey, LayerV.LayerListe(aLayer).GetFeldName("" & akey & ""))
                            End Select
                        End If
                    Else
                        aListDic.Add(akey, LayerV.LayerListe(aLayer).GetFeldName("" & akey & ""))
                    End If


                Next

                ' Only point source layers get the SOURCE_TYP field name; for all others nspekt
                ' stays empty, and the " D" marker in the Z cell is never added.
                If nObjekt = Objektarten.Punktquelle Then
                    nspekt = LayerV.LayerListe(aLayer).GetFeldName("SOURCE_TYP")
                End If


                Dim nKeys As Integer = aListDic.Count


                Dim nValues3D As Object
                Dim nValue As Object

                nValues3D = New Object


                '-----------------------------
                'JETZT KOMMT DIE SCHLEIFE
                Dim aShape As TGIS_Shape

                ' FindFirst over the layer's full extent with an empty query, followed by
                ' FindNext, walks the layer's shapes; the loop ends when FindNext returns Nothing.
                aShape = aVLayer.FindFirst(aVLayer.Extent, "", Nothing, "", True)
                Do While aShape IsNot Nothing
                    ' One slot per grid column. Slots 0 and 1 hold LAYER and TYPE, and zaehler
                    ' starts at 2 to take the key values in dictionary order. This relies on the
                    ' dictionary returning its keys in the order they were added, which must match
                    ' the grid column order.
                    Dim inhalt(DataGridView1.Columns.Count - 1) As Object
                    Dim zaehler As Integer = 2
                    inhalt(0) = aLayer
                    inhalt(1) = nTyp

                    For Each nWert As KeyValuePair(Of String, String) In aListDic
                        Select Case nWert.Key
                            Case "X"
                                inhalt(zaehler) = ""
                                ' X and Y come from the shape's first point and are rounded to one
                                ' decimal; for lines and areas this is only the first vertex.
                                inhalt(zaehler) = Math.Round(aShape.GetFirstPoint.X, 1)
                            Case "Y"
                                inhalt(zaehler) = ""
                                inhalt(zaehler) = Math.Round(aShape.GetFirstPoint.Y, 1)
                            ' The Z cell is display text built from the geometry or from the
                            ' height fields, not a stored field value. That is why the column is
                            ' read-only and why RowLeave recomputes it.
                            Case "Z"
                                inhalt(zaehler) = ""
                                ' A USE_POINT_Z field value of 1 takes the height from the 3D
                                ' coordinate of the first point instead of the height fields.
                                Dim nFlag As Integer = aShape.GetField(aListDic("USE_POINT_Z"))
                                If nFlag = 1 Then
                                    inhalt(zaehler) = Math.Round(aShape.GetFirstPoint3D.Z, 1).ToString("0.0")
                                Else
                                    Dim BorderFlag, Pflag As Boolean
                                    BorderFlag = False : Pflag = False
                                    ' This compares the mapped field names, not their values: the
                                    ' single-height branch runs when the layer has neither Z2
                                    ' field. The height values themselves are read under the
                                    ' literal names Z1_Rel, Z1_Abs and so on.
                                    If aListDic("Z2_Abs") = "" And aListDic("Z2_Rel") = "" Then
                                        Dim Z1r, Z1a, Z2r, Z2a, Z3r, Z3a As Double
                                        Z1r = aShape.GetField("Z1_Rel")
                                        Z1a = aShape.GetField("Z1_Abs")

                                        ' An absolute height of 0 means the relative height is
                                        ' shown. Example: Z1_Rel 4 with Z1_Abs 0 gives "4.0";
                                        ' Z1_Abs 101.2 gives "101.2 A".
                                        If Z1a = 0 Then
                                            inhalt(zaehler) = Math.Round(Z1r, 1).ToString("0.0")
                                        Else
                                            inhalt(zaehler) = Math.Round(Z1a, 1).ToString("0.0") & " A"
                                        End If
                                    Else
                                        Dim Z1r, Z1a, Z2r, Z2a, Z3r, Z3a As Double

                                        Z1r = aShape.GetField("Z1_Rel")
                                        Z1a = aShape.GetField("Z1_Abs")
                                        Z2r = aShape.GetField("Z2_Rel")
                                        Z2a = aShape.GetField("Z2_Abs")

                                        ' The larger value of each pair is used. Example: Z1_Rel
                                        ' 2, Z2_Rel 6 and both absolute heights 0 give "6.0". If
                                        ' Z2_Abs is 103.5 the result is "103.5A", with no space,
                                        ' unlike the single-height branch.
                                        Z3r = Math.Max(Z1r, Z2r)
                                        Z3a = Math.Max(Z1a, Z2a)
                                        If Z3a = 0 Then
                                            inhalt(zaehler) = Math.Round(Z3r, 1).ToString("0.0")
                                        Else
                                            inhalt(zaehler) = Math.Round(Z3a, 1).ToString("0.0") & "A"
                                        End If
                                    End If

                                    ' " D" is appended when the SOURCE_TYP value equals
                                    ' enmDir_Nonlamb.Cosin. Val turns the field into a number, and
                                    ' text that is not numeric counts as 0.
                                    If nspekt.Length > 0 Then
                                        If Val(aShape.GetField(nspekt)) = enmDir_Nonlamb.Cosin Then
                                            inhalt(zaehler) = inhalt(zaehler) & " D"
                                        End If
                                    End If
                                End If

                            Case "SHP_UID"
                                ' The shape Uid is what double-click, paste, CellValueChanged and
                                ' RowLeave later use to find the shape again.
                                inhalt(zaehler) = aShape.Uid
                            ' With a USE_TE value of 1, the field value is shown rounded to two
                            ' decimals, and a missing value gives an empty cell. Otherwise the
                            ' project reference time times 60 is shown: the custom time when
                            ' UseCustomReferenceTimes is set, else the default. Example: a
                            ' reference time of 16 gives 960.
                            Case "TE_D"
                                Dim nFlag As Integer = aShape.GetField(aListDic("USE_TE"))
                                If nFlag = 1 Then
                                    nValue = aShape.GetField(nWert.Value)
                                    If Not (nValue Is Nothing) Then
                                        inhalt(zaehler) = System.Math.Round(CDbl(nValue), 2)
                                    Else
                                        inhalt(zaehler) = ""
                                    End If
                                Else
                                    If ProjSetup.RefTime.UseCustomReferenceTimes = False Then
                                        inhalt(zaehler) = ProjSetup.RefTime.Time_TALaerm_D * 60
                                    Else
                                        inhalt(zaehler) = ProjSetup.RefTime.ReferenceTime_D * 60
                                    End If
                                End If
                            ' Same rule as TE_D, but the default case takes Time_TALaerm_RZ and
                            ' the custom case ReferenceTime_E.
                            Case "TE_E"
                                Dim nFlag As Integer = aShape.GetField(aListDic("USE_TE"))
                                If nFlag = 1 Then
                                    nValue = aShape.GetField(nWert.Value)
                                    If Not (nValue Is Nothing) Then
                                        inhalt(zaehler) = System.Math.Round(CDbl(nValue), 2)
                                    Else
                                        inhalt(zaehler) = ""
                                    End If
                                Else
                                    If ProjSetup.RefTime.UseCustomReferenceTimes = False Then
                                        inhalt(zaehler) = ProjSetup.RefTime.Time_TALaerm_RZ * 60
                                    Else
                                        inhalt(zaehler) = ProjSetup.RefTime.ReferenceTime_E * 60
                                    End If
                                End If
                            ' Same rule as TE_D, using the night times Time_TALaerm_N and
                            ' ReferenceTime_N.
                            Case "TE_N"
                                Dim nFlag As Integer = aShape.GetField(aListDic("USE_TE"))
                                If nFlag = 1 Then
                                    nValue = aShape.GetField(nWert.Value)
                                    If Not (nValue Is Nothing) Then
                                        inhalt(zaehler) = System.Math.Round(CDbl(nValue), 2)
                                    Else
                                        inhalt(zaehler) = ""
                                    End If
                                Else
                                    If ProjSetup.RefTime.UseCustomReferenceTimes = False Then
                                        inhalt(zaehler) = ProjSetup.RefTime.Time_TALaerm_N * 60
                                    Else
                                        inhalt(zaehler) = ProjSetup.RefTime.ReferenceTime_N * 60
                                    End If
                                End If
                            ' Each non-empty group value is also collected in List_Group, so the
                            ' filter combo box offers only groups that occur in the loaded shapes.
                            Case "GROUP"
                                nValue = aShape.GetField(aListDic("GROUP"))
                                If Not IsNothing(nValue) And nValue <> "" Then
                                    inhalt(zaehler) = nValue
                                    If Not List_Group.ContainsKey(nValue) Then List_Group.Add(nValue.ToString, nValue.ToString)
                                Else
                                    inhalt(zaehler) = ""
                                End If
                            ' Each new spectrum value gets the next number. Example: shapes with
                            ' spectra "A", "B", "A" get 1, 2, 1, and these numbers replace the
                            ' text only when CSV_Flag is True.
                            Case "SPECT_ID"
                                nValue = aShape.GetField(aListDic("SPECT_ID"))
                                If Not IsNothing(nValue) And nValue <> "" Then
                                    inhalt(zaehler) = nValue
                                    If Not List_Spektren.ContainsKey(nValue) Then List_Spektren.Add(nValue, List_Spektren.Count + 1)
                                    If CSV_Flag = True Then inhalt(zaehler) = List_Spektren.Item(nValue)
                                Else
                                    inhalt(zaehler) = ""
                                End If
                            ' Same numbering as SPECT_ID, but with its own counter in
                            ' List_RSpektren, so both number sequences start at 1.
                            Case "R_ID"
                                nValue = aShape.GetField(aListDic("R_ID"))
                                If Not IsNothing(nValue) And nValue <> "" Then
                                    inhalt(zaehler) = nValue
                                    If Not List_RSpektren.ContainsKey(nValue) Then List_RSpektren.Add(nValue, List_RSpektren.Count + 1)
                                    If CSV_Flag = True Then inhalt(zaehler) = List_RSpektren.Item(nValue)
                                Else
                                    inhalt(zaehler) = ""
                                End If
                            ' NR is always stored as text, so numeric NR values are not turned
                            ' into Double as they would be in Case Else; a missing value becomes a
                            ' single space.
                            Case "NR"
                                nValue = aShape.GetField(nWert.Value)
                                If Not (IsNothing(nValue)) Then
                                    inhalt(zaehler) = nValue.ToString
                                Else
                                    inhalt(zaehler) = " "
                                End If
                            ' Numeric values are stored as Double so the N1 format and numeric
                            ' display apply; any other value is stored as text, and a missing
                            ' value becomes a single space.
                            Case Else
                                nValue = aShape.GetField(nWert.Value)
                                If Not (IsNothing(nValue)) Then
                                    If IsNumeric(nValue) Then
                                        inhalt(zaehler) = CDbl(nValue)
                                    Else
                                        inhalt(zaehler) = nValue.ToString
                                    End If
                                Else
                                    inhalt(zaehler) = " "
                                End If
                        End Select

                        zaehler += 1
                    Next
                    ' Rows.Add places the array values into the columns in order and returns the
                    ' new row index used for the styling below.
                    Dim nzeile As Integer = Me.DataGridView1.Rows.Add(inhalt)
                    ' LAYER and SHP_UID identify the shape for every write-back, and X, Y and Z
                    ' are derived from the geometry, so these cells are locked on every row.
                    Me.DataGridView1.Item("LAYER", nzeile).ReadOnly = True
                    Me.DataGridView1.Item("LAYER", nzeile).Style.BackColor = Color.LightGray
                    Me.DataGridView1.Item("TYPE", nzeile).ReadOnly = True
                    Me.DataGridView1.Item("X", nzeile).ReadOnly = True
                    Me.DataGridView1.Item("X", nzeile).Style.BackColor = Color.LightGray
                    Me.DataGridView1.Item("Y", nzeile).ReadOnly = True
                    Me.DataGridView1.Item("Y", nzeile).Style.BackColor = Color.LightGray
                    Me.DataGridView1.Item("Z", nzeile).ReadOnly = True
                    Me.DataGridView1.Item("Z", nzeile).Style.BackColor = Color.LightGray
                    Me.DataGridView1.Item("SHP_UID", nzeile).ReadOnly = True
                    Me.DataGridView1.Item("SHP_UID", nzeile).Style.BackColor = Color.LightGray
                    ' TYPE is coloured by source type. Road and rail rows also get the shared set
                    ' of locked columns, and "Indu" line sources get their Z2 columns locked.
                    Select Case nTyp
                        Case "Indu"
                            Me.DataGridView1.Item("TYPE", nzeile).Style.BackColor = Color.LightGray
                            Select Case nObjekt
                                Case Objektarten.Punktquelle

                                Case Objektarten.Linienquelle
                                    Me.DataGridView1.Item("Z2_Rel", nzeile).ReadOnly = True
                                    Me.DataGridView1.Item("Z2_Rel", nzeile).Style.BackColor = Color.LightGray
                                    Me.DataGridView1.Item("Z2_Abs", nzeile).ReadOnly = True
                                    Me.DataGridView1.Item("Z2_Abs", nzeile).Style.BackColor = Color.LightGray
                                Case Objektarten.Flächenquelle
                                    '    Flächenquellen
                            End Select
                        Case "Park"
                            Me.DataGridView1.Item("TYPE", nzeile).Style.BackColor = Color.Orange
                        Case "Road"
                            Me.DataGridView1.Item("TYPE", nzeile).Style.BackColor = Color.Red
                            ' Road and rail rows share the same locked columns through
                            ' GemeinsameFelder_Rail_Road.
                            GemeinsameFelder_Rail_Road(nzeile)
                        Case "Rail"
                            Me.DataGridView1.Item("TYPE", nzeile).Style.BackColor = Color.LightBlue
                            GemeinsameFelder_Rail_Road(nzeile)
                    End Select
                    aShape = aVLayer.FindNext
                Loop
            End If
        Next

        ' Once the rows are in, autosizing is limited to displayed cells and the header height is
        ' fixed at 30 pixels.
        DataGridView1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        DataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridView1.ColumnHeadersHeight = 30
        DataGridView1.ResumeLayout()
        ' TabFill is released only here, after all rows and cell styles are in place, so later
        ' user edits write back again.
        TabFill = False

        ' GROUPEN Eintragen:
        ToolStripComboBox1.Items.Clear()
        ToolStripComboBox1.Items.Add("")
        For Each aWert In List_Group
            ToolStripComboBox1.Items.Add(aWert.Value)
        Next


    End Sub

    ''' <summary>
    ''' Builds the grid for the first time when the form loads.
    ''' </summary>
    Private Sub Emission_Alle_Quellen_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        '1. Mal crid fertig machen
        Load_Table_Data()
    End Sub

    ''' <summary>
    ''' Locks and greys 16 columns of the road or rail row at the given index; the index must be a
    ''' valid grid row.
    ''' </summary>
    Public Sub GemeinsameFelder_Rail_Road(azeile As Integer)
        Me.DataGridView1.Item("KO_W", azeile).ReadOnly = True
        Me.DataGridView1.Item("KO_W", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("K_T", azeile).ReadOnly = True
        Me.DataGridView1.Item("K_T", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("K_I", azeile).ReadOnly = True
        Me.DataGridView1.Item("K_I", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("Num_Add_D", azeile).ReadOnly = True
        Me.DataGridView1.Item("Num_Add_D", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("Num_Add_E", azeile).ReadOnly = True
        Me.DataGridView1.Item("Num_Add_E", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("Num_Add_N", azeile).ReadOnly = True
        Me.DataGridView1.Item("Num_Add_N", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("DISTANCE", azeile).ReadOnly = True
        Me.DataGridView1.Item("DISTANCE", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("NR_AREA", azeile).ReadOnly = True
        Me.DataGridView1.Item("NR_AREA", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("USE_TE", azeile).ReadOnly = True
        Me.DataGridView1.Item("USE_TE", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("TE_D", azeile).ReadOnly = True
        Me.DataGridView1.Item("TE_D", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("TE_E", azeile).ReadOnly = True
        Me.DataGridView1.Item("TE_E", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("TE_N", azeile).ReadOnly = True
        Me.DataGridView1.Item("TE_N", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("SPECT_ID", azeile).ReadOnly = True
        Me.DataGridView1.Item("SPECT_ID", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("R_ID", azeile).ReadOnly = True
        Me.DataGridView1.Item("R_ID", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("Cd", azeile).ReadOnly = True
        Me.DataGridView1.Item("Cd", azeile).Style.BackColor = Color.LightGray
        Me.DataGridView1.Item("TRANSP_ID", azeile).ReadOnly = True
        Me.DataGridView1.Item("TRANSP_ID", azeile).Style.BackColor = Color.LightGray

    End Sub

    ''' <summary>
    ''' Sorts the grid by the named column in the given direction; a Nothing or unknown column name
    ''' leaves the row order unchanged.
    ''' </summary>
    Public Sub initCSV_Export(ByVal SortName As String, ByVal _ascending As Boolean)
        If Not IsNothing(SortName) Then
            If DataGridView1.Columns.Contains(SortName) Then
                If _ascending = True Then
                    DataGridView1.Sort(DataGridView1.Columns(SortName), System.ComponentModel.ListSortDirection.Ascending)
                Else
                    DataGridView1.Sort(DataGridView1.Columns(SortName), System.ComponentModel.ListSortDirection.Descending)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selects the shape behind the double-clicked row in the map, fills Form1's shape panel and
    ''' opens the edit window. Any exception, such as one from a header double-click with row index
    ''' -1, is caught and ends the handler silently.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        Try
            Dim Layername As String = DataGridView1.Rows(e.RowIndex).Cells("LAYER").Value
            Dim aShape As TGIS_Shape

            Dim nUID As String = DataGridView1.Rows(e.RowIndex).Cells("SHP_UID").Value
            Dim aVLayer As TGIS_LayerVector

            aVLayer = Form1.GIS.Get(Layername)
            ' If the layer named in the row no longer exists, nothing happens.
            If IsNothing(aVLayer) = True Then Exit Sub

            If nUID <> "" Then

                aShape = aVLayer.GetShape(nUID)
                If Not IsNothing(aShape) Then
                    ' All other shapes of the layer are deselected first, so only this shape ends
                    ' up selected.
                    aShape.Layer.DeselectAll()
                Else
                    Exit Sub
                End If

                ' Selection and the following calls work on the shape returned by MakeEditable,
                ' not on the looked-up instance.
                aShape = aShape.MakeEditable

                aShape.IsSelected = True

                ' The shape panel is cleared and then gets this one Uid as its only entry at index
                ' 0; GIS.Update redraws the map before the edit button is clicked in code.
                Form1.ClearShpTab()
                Form1.Lbl_Sel_Shp_LayerName.Text = Layername
                Form1.cmbShpId.Items.Add(aShape.Uid)
                Form1.cmbShpId.SelectedIndex = 0
                Form1.SetInfo(Layername, aShape.Uid)
                Form1.GIS.Update()
                Form1.btn_show_Edit_Window.PerformClick()
            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Pastes clipboard text as a block starting at the current cell. Each line goes to one row and
    ''' each tab-separated value to the next column. Every written cell also sets the shape field
    ''' and records an undo item holding the old field value.
    ''' </summary>
    Public Sub PasteData(ByRef dgv As DataGridView)
        Dim rowStart, columnStart, i, j As Integer
        Dim UndoItem As New UndoItem
        Dim AddUndo As Boolean = False
        ' Trim drops a trailing line break, so a copied block does not end with an extra empty
        ' line.
        Dim clipboardData As String = Clipboard.GetText().Trim()
        Dim aLayername As String
        Dim aDatenfeld As String

        ' split into lines
        Dim values As String() = clipboardData.Split(System.Environment.NewLine)
        ' Target row, starting at the current row and moving down one row per pasted line.
        Dim umsetzung = dgv.CurrentCellAddress.Y
        columnStart = dgv.CurrentCellAddress.X
        ' Pasting that starts in the first column is refused with a message, in German or English
        ' depending on Sprache.
        If columnStart = 0 Then
            If Sprache = Sprachen.deutsch Then
                MsgBox("Spalte UID ist schreibgeschützt")
            Else
                MsgBox("Column UID is read only")
            End If
            Exit Sub
        End If
        ' The number of lines used is capped at the rows left from the current row. Example: 5
        ' lines, 10 rows and current row 7 give 3 rows.
        rowStart = values.Length
        If rowStart > dgv.Rows.Count - umsetzung Then rowStart = dgv.Rows.Count - umsetzung


        For i = 0 To rowStart - 1
            ' Empty lines are skipped and do not move the target row down.
            If values(i) <> "" Then
                Dim cellValues As String() = values(i).Split(vbTab)
                ' move across cells
                j = columnStart
                ' The shape for each target row is found through its LAYER and SHP_UID cells.
                aLayername = dgv.Item("LAYER", umsetzung).Value
                Dim aVLayer As TGIS_LayerVector = Form1.GIS.Get(aLayername)
                Dim ashpUid As Integer = dgv.Item("SHP_UID", umsetzung).Value
                Dim ashape As TGIS_Shape = aVLayer.GetShape(ashpUid)
                ashape = ashape.MakeEditable
                ' Values go into consecutive columns from the start column; values beyond the last
                ' column are dropped.
                For k = 0 To cellValues.Length - 1
                    If j > dgv.ColumnCount - 1 Then Exit For
                    If Not umsetzung > dgv.Rows.Count - 1 Then
                        Dim aCell As DataGridViewCell = dgv.Item(j, umsetzung)
                        Try
                            UndoItem = New UndoItem
                            UndoItem.UndoArt = enmUndoArt.dBField
                            UndoItem.LayerName = aVLayer.Name
                            UndoItem.shpUID = ashpUid
                            aDatenfeld = LayerV.LayerListe(aLayername).GetFeldName(aCell.OwningColumn.Name)
                            ' When the existing cell holds a Double, a decimal comma is changed to
                            ' a period before Val reads it, so "12,5" is taken as 12.5.
                            If dgv.Item(j, umsetzung).Value.GetType Is GetType(Double) Then
                                cellValues(k) = Val(cellValues(k).ToString.Replace(",", "."))
                            End If
                            UndoItem.FeldName = aDatenfeld
                            ' The old field value is read before the cell and field are
                            ' overwritten, so the undo item can restore it.
                            UndoItem.FeldValue = ashape.GetField(aDatenfeld)
                            ' TabFill is False here, so assigning aCell.Value also raises
                            ' CellValueChanged, which runs its own write-back and undo step for
                            ' the same field.
                            aCell.Value = cellValues(k).TrimStart
                            Form1.Undo.AddUndo = UndoItem
                            ashape.SetField(aDatenfeld, aCell.Value)
                        Catch ex As Exception
                        End Try
                        ' An error on one cell only skips that cell; the remaining values of the
                        ' line are still pasted.
                        aCell = Nothing
                    End If
                    j += 1
                Next
                ' After each line the next row is targeted, and pasting stops after the last grid
                ' row.
                umsetzung += 1
                If umsetzung > dgv.Rows.Count - 1 Then Exit For
            End If

        Next
    End Sub


    ''' <summary>
    ''' Writes an edited cell to the matching field of its shape and records the old value as an
    ''' undo item; nothing happens while TabFill is True.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged
        'Schreibverhalten in Datatabel

        If e.RowIndex >= 0 And TabFill = False Then
            Dim Feldname As String = ""
            Dim aLayerName As String
            Dim nUIDshp As Integer = -1
            Dim aVLayer As New TGIS_LayerVector

            ' The column name is turned into the layer's field name through GetFeldName, and the
            ' row's LAYER and SHP_UID cells identify the shape.
            Feldname = DataGridView1.Columns(e.ColumnIndex).Name
            aLayerName = DataGridView1("LAYER", e.RowIndex).Value
            If IsNothing(aLayerName) = False Then
                Feldname = LayerV.LayerListe(aLayerName).GetFeldName(Feldname)
                nUIDshp = DataGridView1("SHP_UID", e.RowIndex).Value
                ' Only layers of type TGIS_LayerSHP are written to; for all other layers the edit
                ' stays in the grid.
                If Not (Form1.GIS.Get(aLayerName).GetType.Name = "TGIS_LayerSHP") Then Exit Sub
                Dim nUndoItem As New UndoItem
                aVLayer = Form1.GIS.Get(aLayerName)
                ' Nothing is written when the layer has no such field or the shape is gone, so
                ' derived columns such as Z, which have no field, remain grid-only.
                If aVLayer.FindField(Feldname) = -1 Or IsNothing(aVLayer.GetShape(nUIDshp)) Then Exit Sub
                nUndoItem.UndoArt = enmUndoArt.dBField
                nUndoItem.LayerName = aVLayer.Name
                nUndoItem.FeldName = Feldname
                nUndoItem.shpUID = nUIDshp
                ' The old value is read before SetField, so the undo item can restore it.
                nUndoItem.FeldValue = aVLayer.GetShape(nUIDshp).GetField(Feldname)

                Try
                    Dim aShape As TGIS_Shape = aVLayer.GetShape(nUIDshp)

                    If Not IsNothing(aShape) Then
                        aShape = aShape.MakeEditable
                        ' The cell value is written as the grid holds it; the undo item is added
                        ' only after SetField succeeds.
                        aShape.SetField(Feldname, DataGridView1.Item(e.ColumnIndex, e.RowIndex).Value)
                        Form1.Undo.AddUndo = nUndoItem
                    End If
                Catch ex As Exception
                    ' Errors from writing the field are shown in a message box, and no undo item
                    ' is added.
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Paste runs when Ctrl+V or Shift+Insert is released; V or Insert alone does not paste.
    ''' </summary>
    Private Sub DataGridView1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyUp
        '''' Copy Paste Clipboard
        If (e.Control And e.KeyCode = Keys.V) Or (e.Shift And e.KeyCode = Keys.Insert) Then

            PasteData(DataGridView1)
        End If
    End Sub

    ''' <summary>
    ''' Looks up the image for the entered row's layer by using its Objektart as an index into
    ''' Form1.ImageList2; rows whose layer is not a valid source layer clear the image.
    ''' </summary>
    Private Sub DataGridView1_RowEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowEnter
        Dim aLayername As String

        If IsDBNull(DataGridView1.Rows(e.RowIndex).Cells("LAYER").Value) = False Then
            aLayername = DataGridView1.Rows(e.RowIndex).Cells("LAYER").Value

            If LayerV.Is_Valid_Quellen_Layer(aLayername) Then
                LayerImage = Form1.ImageList2.Images(LayerV.LayerListe(aLayername).Objektart)
            Else
                LayerImage = Nothing
            End If

        Else
            LayerImage = Nothing
        End If

        ' Only the top-left corner area, sized by the row header width and the column header
        ' height, is invalidated, so the image is redrawn there.
        DataGridView1.Invalidate(New Rectangle(0, 0, DataGridView1.RowHeadersWidth, DataGridView1.ColumnHeadersHeight))
    End Sub

    ''' <summary>
    ''' Re-reads the left row's shape and rewrites every cell, so derived cells (Z text, default TE
    ''' values, spectrum numbers) follow the stored values after an edit. TabFill is held True so
    ''' the rewrite does not trigger write-back.
    ''' </summary>
    Private Sub DataGridView1_RowLeave(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.RowLeave
        '2. Schreiben
        'Emis_Updaten
        TabFill = True
        Dim aLayername As String = DataGridView1("LAYER", e.RowIndex).Value
        Dim Tabellenname As String
        Dim nUID As Integer = DataGridView1("SHP_UID", e.RowIndex).Value
        Dim aShape As TGIS_Shape
        Dim nValue As Object
        nValue = New Object

        Dim aVLayer As TGIS_LayerVector

        aVLayer = Form1.GIS.Get(aLayername)
        If Not IsNothing(aVLayer) Then
            aShape = aVLayer.GetShape(nUID)
            If Not IsNothing(aShape) Then
                Tabellenname = LayerV.LayerListe(aLayername).Get_Quellen_Typ
                Dim aListDic As New Dictionary(Of String, String)

                Dim nObjekt As Objektarten = LayerV.LayerListe(aLayername).Objektart

                Dim nSpektFeld As String = ""
                ' This mapping repeats the one in Load_Table_Data and must stay identical to it,
                ' or the refreshed row will differ from a freshly loaded one.
                For Each akey In List_of_used_Keys
                    If Tabellenname <> "Indu" Then
                        If nObjekt = Objektarten.Schall_03_2012 Then
                            Select Case akey
                                Case "LW_D"
                                    aListDic.Add(akey, LayerV.LayerListe(aLayername).GetFeldName("Lw_D"))
                                Case "LW_N"
                                    aListDic.Add(akey, LayerV.LayerListe(aLayername).GetFeldName("Lw_N"))
                                Case Else
                                    aListDic.Add(akey, LayerV.LayerListe(aLayername).GetFeldName("" & akey & ""))
                            End Select

                        Else
                            Select Case akey
                                Case "LW_D"
                                    aListDic.Add(akey, LayerV.LayerListe(aLayername).GetFeldName("LME_D"))
                                Case "LW_E"
                                    aListDic.Add(akey, LayerV.LayerListe(aLayername).GetFeldName("LME_E"))
                                Case "LW_N"
                                    aListDic.Add(akey, LayerV.LayerListe(aLayername).GetFeldName("LME_N"))
                                Case Else
                                    aListDic.Add(akey, LayerV.LayerListe(aLayername).GetFeldName("" & akey & ""))
                            End Select
                        End If
                    Else
                        aListDic.Add(akey, LayerV.LayerListe(aLayername).GetFeldName("" & akey & ""))
                    End If

                Next

                If nObjekt = Objektarten.Punktquelle Then
                    nSpektFeld = LayerV.LayerListe(aLayername).GetFeldName("SOURCE_TYP")
                End If

                ' The row is filled by position exactly as in Load_Table_Data; TYPE is taken over
                ' from the grid, not read again from the layer.
                Dim inhalt(Me.DataGridView1.Columns.Count - 1) As Object

                Dim zaehler As Integer = 2
                inhalt(0) = aLayername
                inhalt(1) = DataGridView1.Item("TYPE", e.RowIndex).Value
                For Each nWert As KeyValuePair(Of String, String) In aListDic
                    Select Case nWert.Key
                        Case "X"
                            inhalt(zaehler) = ""
                            inhalt(zaehler) = Math.Round(aShape.GetFirstPoint.X, 1)
                        Case "Y"
                            inhalt(zaehler) = ""
                            inhalt(zaehler) = Math.Round(aShape.GetFirstPoint.Y, 1)
                        Case "Z"
                            inhalt(zaehler) = ""
                            Dim nFlag As Integer = aShape.GetField(aListDic("USE_POINT_Z"))
                            If nFlag = 1 Then
                                inhalt(zaehler) = Math.Round(aShape.GetFirstPoint3D.Z, 1).ToString("0.0")
                            Else
                                Dim BorderFlag, Pflag As Boolean
                                BorderFlag = False : Pflag = False
                                If aListDic("Z2_Abs") = "" And aListDic("Z2_Rel") = "" Then
                                    Dim Z1r, Z1a, Z2r, Z2a, Z3r, Z3a As Double
                                    Z1r = aShape.GetField("Z1_Rel")
                                    Z1a = aShape.GetField("Z1_Abs")

                                    If Z1a = 0 Then
                                        inhalt(zaehler) = Math.Round(Z1r, 1).ToString("0.0")
                                    Else
                                        inhalt(zaehler) = Math.Round(Z1a, 1).ToString("0.0") & " A"
                                    End If
                                Else


                                    Dim Z1r, Z1a, Z2r, Z2a, Z3r, Z3a As Double

                                    Z1r = aShape.GetField("Z1_Rel")
                                    Z1a = aShape.GetField("Z1_Abs")
                                    Z2r = aShape.GetField("Z2_Rel")
                                    Z2a = aShape.GetField("Z2_Abs")

                                    Z3r = Math.Max(Z1r, Z2r)
                                    Z3a = Math.Max(Z1a, Z2a)
                                    If Z3a = 0 Then
                                        inhalt(zaehler) = Math.Round(Z3r, 1).ToString("0.0")
                                    Else
                                        inhalt(zaehler) = Math.Round(Z3a, 1).ToString("0.0") & "A"
                                    End If
                                End If

                                If nSpektFeld.Length > 0 Then
                                    If Val(aShape.GetField(nSpektFeld)) = enmDir_Nonlamb.Cosin Then
                                        inhalt(zaehler) = inhalt(zaehler) & " D"
                                    End If
                                End If

                            End If

                        Case "SHP_UID"
                            inhalt(zaehler) = aShape.Uid

                        Case "TE_D"
                            Dim nFlag As Integer = aShape.GetField(aListDic("USE_TE"))
                            If nFlag = 1 Then
                                nValue = aShape.GetField(nWert.Value)
                                If Not (nValue Is Nothing) Then
                                    inhalt(zaehler) = System.Math.Round(CDbl(nValue), 2)
                                Else
                                    inhalt(zaehler) = ""
                                End If
                            Else
                                ' The condition is written the other way round than in
                                ' Load_Table_Data but picks the same time: the custom one when
                                ' UseCustomReferenceTimes is set.
                                If ProjSetup.RefTime.UseCustomReferenceTimes Then
                                    inhalt(zaehler) = ProjSetup.RefTime.ReferenceTime_D * 60
                                Else
                                    inhalt(zaehler) = ProjSetup.RefTime.Time_TALaerm_D * 60
                                End If

                            End If
                        Case "TE_E"
                            Dim nFlag As Integer = aShape.GetField(aListDic("USE_TE"))
                            If nFlag = 1 Then
                                nValue = aShape.GetField(nWert.Value)
                                If Not (nValue Is Nothing) Then
                                    inhalt(zaehler) = System.Math.Round(CDbl(nValue), 2)
                                Else
                                    inhalt(zaehler) = ""
                                End If

                            Else
                                If ProjSetup.RefTime.UseCustomReferenceTimes Then
                                    inhalt(zaehler) = ProjSetup.RefTime.ReferenceTime_E * 60
                                Else
                                    inhalt(zaehler) = ProjSetup.RefTime.Time_TALaerm_RZ * 60
                                End If
                            End If
                        Case "TE_N"
                            Dim nFlag As Integer = aShape.GetField(aListDic("USE_TE"))
                            If nFlag = 1 Then
                                nValue = aShape.GetField(nWert.Value)
                                If Not (nValue Is Nothing) Then
                                    inhalt(zaehler) = System.Math.Round(CDbl(nValue), 2)
                                Else
                                    inhalt(zaehler) = ""
                                End If
                            Else
                                If ProjSetup.RefTime.UseCustomReferenceTimes Then
                                    inhalt(zaehler) = ProjSetup.RefTime.ReferenceTime_N * 60
                                Else
                                    inhalt(zaehler) = ProjSetup.RefTime.Time_TALaerm_N * 60
                                End If
                            End If

                        Case "SPECT_ID"
                            nValue = aShape.GetField(nWert.Value)
                            If Not IsNothing(nValue) And nValue <> "" Then
                                inhalt(zaehler) = nValue
                                If Not List_Spektren.ContainsKey(nValue) Then List_Spektren.Add(nValue, List_Spektren.Count + 1)
                                If CSV_Flag = True Then inhalt(zaehler) = List_Spektren.Item(nValue)
                            Else
                                inhalt(zaehler) = ""
                            End If
                        Case "R_ID"
                            nValue = aShape.GetField(nWert.Value)
                            If Not IsNothing(nValue) And nValue <> "" Then
                                inhalt(zaehler) = nValue
                                If Not List_RSpektren.ContainsKey(nValue) Then List_RSpektren.Add(nValue, List_RSpektren.Count + 1)
                                If CSV_Flag = True Then inhalt(zaehler) = List_RSpektren.Item(nValue)
                            Else
                                inhalt(zaehler) = ""
                            End If
                        Case "NR"
                            nValue = aShape.GetField(nWert.Value)
                            If Not (IsNothing(nValue)) Then
                                inhalt(zaehler) = nValue.ToString
                            Else
                                inhalt(zaehler) = " "
                            End If
                        Case Else
                            nValue = aShape.GetField(nWert.Value)
                            If Not (IsNothing(nValue)) Then
                                If IsNumeric(nValue) Then
                                    inhalt(zaehler) = CDbl(nValue)
                                Else
                                    inhalt(zaehler) = nValue.ToString
                                End If
                            Else
                                inhalt(zaehler) = " "
                            End If
                    End Select

                    zaehler += 1
                Next


                ' SetValues writes the array into the row's cells in column order.
                DataGridView1.Rows(e.RowIndex).SetValues(inhalt)

            End If
        End If
        ' TabFill is released after the rewrite, so later user edits write back again.
        TabFill = False
    End Sub


    ''' <summary>
    ''' Draws LayerImage at (10, 10) in the grid's coordinates after each row paints, which places
    ''' it in the top-left header corner whatever row is being painted.
    ''' </summary>
    Private Sub DataGridView1_RowPostPaint(sender As System.Object, e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DataGridView1.RowPostPaint
        If Not IsNothing(LayerImage) Then
            e.Graphics.DrawImage(LayerImage, 10, 10)
        End If
    End Sub

    ''' <summary>
    ''' Reloads everything and then restores the previous current cell if that row still exists.
    ''' Example: a cell in row 12 is not restored when the reload yields only 10 rows.
    ''' </summary>
    Private Sub ToolStripButton1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton1.Click
        Dim nSpalte As Integer = -1
        Dim nZeile As Integer = -1
        If IsNothing(DataGridView1.CurrentCell) = False Then
            nSpalte = DataGridView1.CurrentCell.ColumnIndex
            nZeile = DataGridView1.CurrentCell.RowIndex
        End If
        Load_Table_Data()
        If nSpalte > -1 And nZeile > -1 And nZeile < DataGridView1.Rows.Count Then
            DataGridView1.CurrentCell = DataGridView1(nSpalte, nZeile)
        End If

    End Sub


    ''' <summary>
    ''' The empty entry shows all rows; otherwise only rows whose GROUP text equals the chosen entry
    ''' exactly stay visible.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Dim nselect As String = ToolStripComboBox1.SelectedItem.ToString
        Group_Filter(nselect)

        DataGridView1.SuspendLayout()
        If nselect = "" Then
            For Each arow As DataGridViewRow In DataGridView1.Rows
                arow.Visible = True
            Next
        Else
            For Each arow As DataGridViewRow In DataGridView1.Rows
                Dim nvalue As String = arow.Cells("GROUP").Value.ToString
                If nvalue <> nselect Then
                    arow.Visible = False
                Else
                    arow.Visible = True
                End If
            Next
        End If
        DataGridView1.ResumeLayout()

    End Sub

    ''' <summary>
    ''' Shows only rows whose GROUP text equals Filtername exactly, case included; an empty
    ''' Filtername makes every row visible again.
    ''' </summary>
    Public Sub Group_Filter(ByVal Filtername As String)
        DataGridView1.SuspendLayout()
        If Filtername = "" Then
            For Each arow As DataGridViewRow In DataGridView1.Rows
                arow.Visible = True
            Next
        Else
            For Each arow As DataGridViewRow In DataGridView1.Rows
                Dim nvalue As String = arow.Cells("GROUP").Value.ToString
                If nvalue <> Filtername Then
                    arow.Visible = False
                Else
                    arow.Visible = True
                End If
            Next
        End If
        DataGridView1.ResumeLayout()
    End Sub

    ''' <summary>
    ''' When more than one cell is selected, it adds numeric values as levels:
    ''' 10·log10(Σ10^(0.1·L)). Example: two cells of 60 give 10·log10(2·10^6) ≈ 63.01. A single
    ''' selected cell leaves the label unchanged.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged(sender As System.Object, e As System.EventArgs) Handles DataGridView1.SelectionChanged
        ' Markierte Zellen

        If DataGridView1.SelectedCells.Count > 1 Then
            Dim nResult As Double
            Dim Summe As Double = 0
            Dim nRes As Double = 0
            For Each aZelle In DataGridView1.SelectedCells
                If IsNumeric(aZelle.value) Then
                    nResult = Convert.ToDouble(aZelle.value, _IFormat_pr)
                    ' Numeric values at or beyond -300 and 300 are left out of the sum.
                    If nResult > -300 And nResult < 300 Then
                        Summe = Summe + 10 ^ (0.1 * nResult)
                    End If
                End If
            Next
            ' With no usable numeric cell the sum stays 0, and the label shows just "Sum".
            If Summe = 0 Then
                ToolStripLabel2.Text = "Sum"
            Else
                nRes = Math.Round(10 * Math.Log10(Summe), 2)
                ToolStripLabel2.Text = "Sum: " & nRes
            End If
        End If


    End Sub

    Private Sub ToolStripComboBox1_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripComboBox1.Click

    End Sub

    ''' <summary>
    ''' The handler leaves e.Handled unset, so the grid's default comparison decides the sort order.
    ''' </summary>
    Private Sub DataGridView1_SortCompare(sender As System.Object, e As System.Windows.Forms.DataGridViewSortCompareEventArgs) Handles DataGridView1.SortCompare

    End Sub


End Class
