' Keeps an emission table of noise sources taken from GIS vector layers, held in ETable and shown
' in DataGridView1. initTabelle builds the column schema with blank rows and binds it to the grid.
' InsertShapeData then reads one shape by GIS id or by UID, builds a source object for the layer's
' object kind, fills a row and either inserts it or overwrites a row at the given index.
' UID_Hash_List holds hash codes of "Layer;UID" keys and is used to refuse duplicates; initTabelle
' clears it and a user row deletion removes that row's entry. Ignore_Event_Flag is set around bulk
' changes, and the other handlers place the window, print the active grid, number the rows of
' DataGridView2 and copy a table's source list under a new name.
Imports Umgebungslärm_Untermodule.Modul_Gerätedatenbank
Imports umweltFunktionen

Partial Public Class Emission_Tabelle
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Row index that InsertSelectedSourcesToolStripMenuItem_Click uses as the insert position for
    ''' every selected shape.
    ''' </summary>
    Private ContextMenu_RowIndex As Integer
    ''' <summary>
    ''' Reset to -1 whenever the mouse is released over DataGridView1.
    ''' </summary>
    Private SourceRowIndex As Integer
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage

#Region "Zeichnen"

#End Region

#Region "Quellen"
    ''' <summary>
    ''' Looks the shape up by UID when FindWithUID is not empty, otherwise by ShpID. It returns True
    ''' only when a row was written for a supported object kind. RowIndex must already exist in
    ''' ETable: with CheckRow False the new row is inserted there and later rows shift down; with
    ''' True the row there is overwritten and an already known key is accepted.
    ''' </summary>
    Public Function InsertShapeData(ByVal LayerName As String, ByVal ShpID As Integer, ByVal RowIndex As Integer, Optional ByVal CheckRow As Boolean = False, Optional FindWithUID As String = "") As Boolean
        Dim LayerIn As TatukGIS.NDK.TGIS_LayerVector = Form1.GIS.Get(LayerName)
        If IsNothing(LayerIn) Then Return False

        Dim Shape As TatukGIS.NDK.TGIS_Shape

        If FindWithUID <> "" Then
            ' Single quotes in the UID are doubled so they stay inside the quoted filter value,
            ' e.g. ab'c becomes 'ab''c'.
            Shape = LayerIn.FindFirst(LayerIn.Extent, LayerV.LayerListe(LayerName).GetFeldName("UID") & " ='" & FindWithUID.Replace("'", "''") & "'", Nothing, "", True)
            If Not (IsNothing(Shape)) Then
                ' A row found by UID is blanked first, so it holds no values from its earlier
                ' contents while it is refilled.
                ETable.Rows(RowIndex).ItemArray = ETable.NewRow.ItemArray
            End If
        Else
            Shape = LayerIn.GetShape(ShpID)
        End If

        ' A shape that cannot be found leaves a placeholder row with the layer, the UID that was
        ' sought and a note, so the entry stays visible in the table. For a lookup by ShpID,
        ' FindWithUID is empty and so is the UID cell.
        If IsNothing(Shape) = True Then
            ETable.Rows(RowIndex).ItemArray = ETable.NewRow.ItemArray
            ETable.Rows(RowIndex).Item("Layer") = LayerName
            ETable.Rows(RowIndex).Item("UID") = FindWithUID 'Key
            ETable.Rows(RowIndex).Item("Kommentar") = "Source not found!"
            Return False
        End If

        Dim UID_feld As String = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("UID")
        Dim UID As String = CStr(Shape.GetField(UID_feld))
        ' A shape without a UID gets a new GUID, written into the layer after the shape is made
        ' editable. This means inserting a source can change the layer's data.
        If UID = "" Then
            Shape = Shape.MakeEditable
            UID = System.Guid.NewGuid.ToString
            Shape.SetField(UID_feld, UID)
        End If
        Dim UID_S As String = LayerName & ";" & UID

        ' A source is identified by the hash of "Layer;UID". A key that is already present is
        ' refused with a notice unless CheckRow is True, which allows an existing row to be
        ' refreshed.
        Dim UID_Hash As Integer = UID_S.GetHashCode
        If Not UID_Hash_List.ContainsKey(UID_Hash) Then
            UID_Hash_List.Add(UID_Hash, UID_S)
        Else
            If CheckRow = False Then
                Form1.Notify("Source already exists!")
                Return False
            End If
        End If

        Dim Shape_Layername As String = Shape.Layer.Name
        ' The object kind comes from the layer settings of the shape's own layer.
        Dim Objektart As Objektarten = LayerV.LayerListe(Shape_Layername).Objektart
        Dim row As System.Data.DataRow
        Dim Quelle As Quelle

        row = Me.ETable.NewRow

        ' The object kind chooses the source class. Only the industrial kinds fill the extended
        ' columns; the other kinds leave those cells empty.
        Select Case Objektart
            Case Objektarten.Punktquelle, Objektarten.Linienquelle, Objektarten.Flächenquelle, Objektarten.SenkrechteFlächenquelle
                Quelle = New Quelle_Industrie(Shape, True)
                row("EmissID") = CType(Quelle, Quelle_Industrie).SPECT_ID
                row("Num_Add_D") = CType(Quelle, Quelle_Industrie).Num_Add_D
                row("Num_Add_E") = CType(Quelle, Quelle_Industrie).Num_Add_E
                row("Num_Add_N") = CType(Quelle, Quelle_Industrie).Num_Add_N
                row("DISTANCE") = CType(Quelle, Quelle_Industrie).DISTANCE
                row("NR_AREA") = CType(Quelle, Quelle_Industrie).NR_AREA
                row("NUMBER_D") = CType(Quelle, Quelle_Industrie).NUMBER_D
                row("NUMBER_E") = CType(Quelle, Quelle_Industrie).NUMBER_E
                row("NUMBER_N") = CType(Quelle, Quelle_Industrie).NUMBER_N
                row("R_ID") = CType(Quelle, Quelle_Industrie).R_ID
                row("R_CD") = CType(Quelle, Quelle_Industrie).R_CD
                row("V") = CType(Quelle, Quelle_Industrie).V
                row("Directivity") = CType(Quelle, Quelle_Industrie).DIRECTIVITY_ID
                ' Exposure times come from the source when it uses its own values. Otherwise they
                ' come from the project reference times multiplied by 60, e.g. 16 becomes 960.
                If CType(Quelle, Quelle_Industrie).USE_TE Then
                    row("TE_D") = CType(Quelle, Quelle_Industrie).TE_D
                    row("TE_E") = CType(Quelle, Quelle_Industrie).TE_E
                    row("TE_N") = CType(Quelle, Quelle_Industrie).TE_N
                Else
                    If ProjSetup.RefTime.UseCustomReferenceTimes Then
                        row("TE_D") = ProjSetup.RefTime.ReferenceTime_D * 60
                        row("TE_E") = ProjSetup.RefTime.ReferenceTime_E * 60
                        row("TE_N") = ProjSetup.RefTime.ReferenceTime_N * 60
                    Else
                        row("TE_D") = ProjSetup.RefTime.Time_TALaerm_D * 60
                        row("TE_E") = ProjSetup.RefTime.Time_TALaerm_RZ * 60
                        row("TE_N") = ProjSetup.RefTime.Time_TALaerm_N * 60
                    End If
                End If
                row("KO_W") = CType(Quelle, Quelle_Industrie).KO_W
                row("K_T") = CType(Quelle, Quelle_Industrie).K_T
                row("K_I") = CType(Quelle, Quelle_Industrie).K_I

            Case Objektarten.Strasse
                Quelle = New Quelle_Strasse(Shape, True)

            Case Objektarten.Parkplatz
                Quelle = New Quelle_Parkplatz(Shape, True)

            Case Objektarten.Schiene
                Quelle = New Quelle_Schiene(Shape, True)

            Case Objektarten.Schall_03_2012
                Quelle = New Quelle_Schall03_12(Shape, True)

            ' Any other object kind writes no row at all.
            Case Else
                Return False
        End Select

        row("Layer") = Shape.Layer.Name
        row("NR") = Quelle.NR
        row("Kommentar") = Quelle.NAME
        ' "Group" reaches the GROUP column because DataTable column lookup ignores case when only
        ' one column matches.
        row("Group") = Quelle.GROUP
        ' Levels are rounded to one decimal, e.g. 87.46 is stored as 87.5.
        row("Lw_LmE_D") = Math.Round(Quelle.Lw_Lme_D, 1)
        row("Lw_LmE_E") = Math.Round(Quelle.Lw_Lme_E, 1)
        row("Lw_LmE_N") = Math.Round(Quelle.Lw_Lme_N, 1)
        row("SR") = Quelle.SR
        ' The hQ cell takes the source's MaxZ value.
        row("hQ") = Quelle.MaxZ
        row("STATUS") = Quelle.STATUS
        row("Picture") = Quelle.Picture
        row("UID") = Quelle.UID

        ' With CheckRow True, the whole ItemArray is copied onto the existing row, so its position
        ' in the table stays the same.
        If CheckRow = False Then
            ETable.Rows.InsertAt(row, RowIndex)
        Else
            ETable.Rows(RowIndex).ItemArray = row.ItemArray
        End If

        ' An SR value of -1 marks a switched-off source, and its row gets the Quelle_aus style
        ' instead of the normal one.
        If Quelle.SR = -1 Then
            Set_Quellen_Style(RowIndex, Objektart, StyleType.Quelle_aus)
        Else
            Set_Quellen_Style(RowIndex, Objektart, StyleType.Quelle)
        End If

        Return True
    End Function

#End Region

#Region "Sonstiges"

    ''' <summary>
    ''' Places the form over Form1's tab area, with the same left edge and width. Without an owner
    ''' form it does nothing.
    ''' </summary>
    Public Sub SetView(ByVal Mode As ViewMode)
        If IsNothing(Me.Owner) Then Exit Sub
        With Me
            .Left = Form1.TabControl1.PointToScreen(Form1.ToolStripContainer1.Location).X
            .Width = Form1.TabControl1.Width

            Select Case Mode
                Case ViewMode.Min
                    ' Rand is one side border, half the gap between outer and client width, e.g.
                    ' (816 - 800) / 2 = 8. toch is the remaining title height, e.g. 400 - 361 - 16
                    ' = 23.
                    Dim Rand As Integer = CInt((.Width - .ClientSize.Width) / 2)
                    Dim toch As Integer = .Height - .ClientSize.Height - 2 * Rand
                    ' Only the toolbar stays visible. With the numbers above and a 25 px toolbar,
                    ' the height is 25 + 23 + 2*8 = 64.
                    .Height = ToolStrip1.Height + toch + 2 * Rand
                    ' The bottom edge of the collapsed form lines up with the bottom of Form1's
                    ' TabPage1.
                    .Top = Form1.ToolStrip1.PointToScreen(Form1.ToolStripContainer1.Location).Y + Form1.TabPage1.Height - .Height

                Case ViewMode.Half
                    ' Half mode covers the lower half of the tab page. CInt rounds the halved
                    ' heights to whole pixels.
                    .Top = CInt(Form1.ToolStrip1.PointToScreen(Form1.ToolStripContainer1.Location).Y + Form1.TabPage1.Height / 2)
                    .Height = CInt(Form1.TabPage1.Height / 2)

                Case ViewMode.Max
                    ' Max mode covers the whole tab page height.
                    .Top = Form1.ToolStrip1.PointToScreen(Form1.ToolStripContainer1.Location).Y
                    .Height = Form1.TabPage1.Height

            End Select
        End With
    End Sub

    ''' <summary>
    ''' Returns the GIS shape id for a UID string, or -1 when the layer or UID is empty, the layer
    ''' is not loaded or no shape matches.
    ''' </summary>
    Public Function FindShape(Layer As String, UID As String) As Integer
        If Layer = "" Then Return -1
        If UID = "" Then Return -1

        Dim Layervektor As TatukGIS.NDK.TGIS_LayerVector = Form1.GIS.Get(Layer)

        If IsNothing(Layervektor) Then Return -1

        Dim Spalte As String = LayerV.LayerListe(Layer).GetFeldName("UID")
        Dim Shape As TatukGIS.NDK.TGIS_Shape = Layervektor.FindFirst(Layervektor.Extent, Spalte & "='" & UID.Replace("'", "''") & "'", Nothing, "", True)
        If IsNothing(Shape) Then Return -1

        Return Shape.Uid
    End Function

    ''' <summary>
    ''' Checks that the layer has a UID field name configured, that this field exists and that it is
    ''' of String type. Each failure shows its own message box and returns False.
    ''' </summary>
    Public Function Check_UID_Field(ByVal _layer As TatukGIS.NDK.TGIS_LayerVector) As Boolean
        If IsNothing(_layer) Then Return False
        Dim UID As String = LayerV.LayerListe(_layer.Name).GetFeldName("UID")
        If UID = "" Then
            MsgBox("Missing Key UID!")
            Return False
        End If
        Dim fieldnum As Integer = _layer.FindField(UID)
        If fieldnum = -1 Then
            MsgBox("Missing Field!")
            Return False
        End If
        If _layer.FieldInfo(fieldnum).FieldType <> TatukGIS.NDK.TGIS_FieldType.String Then
            MsgBox("Field " & UID & " must be from Field-Type  String!")
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Linear search over the grid rows that compares the text of each UID cell. The loop stops
    ''' before the last grid row, which a grid that allows adding rows uses for new entries.
    ''' </summary>
    Public Function Find_Row(UID As String) As Integer
        If IsNothing(UID) = True Then Return -1
        If IsNothing(DataGridView1) = True Then Return -1

        For R As Integer = 0 To DataGridView1.Rows.Count - 2
            If DataGridView1.Rows(R).Cells("UID").Value.ToString = UID Then Return R
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Each column is looked up by name, so this method must run after ETable has been bound with
    ''' every one of these columns.
    ''' </summary>
    Public Sub Set_DataGridView_Style()

        Me.DataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        DataGridView1.Columns("Layer").HeaderText = "Layer"
        ' The first four columns are frozen so that Layer, UID, NR and Kommentar stay visible
        ' while scrolling sideways.
        DataGridView1.Columns("Layer").Frozen = True

        DataGridView1.Columns("UID").HeaderText = "UID"
        DataGridView1.Columns("UID").Frozen = True
        DataGridView1.Columns("UID").Width = 68

        DataGridView1.Columns("NR").HeaderText = "NR."
        DataGridView1.Columns("NR").Frozen = True
        DataGridView1.Columns("NR").Width = 50

        DataGridView1.Columns("Kommentar").HeaderText = "Kommentar"
        DataGridView1.Columns("Kommentar").Frozen = True

        DataGridView1.Columns("GROUP").HeaderText = "Group"
        DataGridView1.Columns("GROUP").Width = 50

        DataGridView1.Columns("EmissID").HeaderText = "Emis-" + vbCrLf + "sion ID"
        DataGridView1.Columns("EmissID").Width = 40

        DataGridView1.Columns("Lw_LmE_D").HeaderText = "Lw/LmE" + vbCrLf + "Tag"
        DataGridView1.Columns("Lw_LmE_D").Width = 50
        DataGridView1.Columns("Lw_LmE_D").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("Lw_LmE_E").HeaderText = "Lw/LmE" + vbCrLf + "R.Zeit"
        DataGridView1.Columns("Lw_LmE_E").Width = 50
        DataGridView1.Columns("Lw_LmE_E").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("Lw_LmE_N").HeaderText = "Lw/LmE" + vbCrLf + "Nacht"
        DataGridView1.Columns("Lw_LmE_N").Width = 50
        DataGridView1.Columns("Lw_LmE_N").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("Num_Add_D").HeaderText = "Num." + vbCrLf + "Add. D" + vbCrLf + "dB"
        DataGridView1.Columns("Num_Add_D").Width = 50
        DataGridView1.Columns("Num_Add_D").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("Num_Add_E").HeaderText = "Num." + vbCrLf + "Add. E" + vbCrLf + "dB"
        DataGridView1.Columns("Num_Add_E").Width = 50
        DataGridView1.Columns("Num_Add_E").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("Num_Add_N").HeaderText = "Num." + vbCrLf + "Add. N" + vbCrLf + "dB"
        DataGridView1.Columns("Num_Add_N").Width = 50
        DataGridView1.Columns("Num_Add_N").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("DISTANCE").HeaderText = "Bez." + vbCrLf + "Abst m"
        DataGridView1.Columns("DISTANCE").Width = 40
        DataGridView1.Columns("DISTANCE").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("NR_AREA").HeaderText = "Messfl." + vbCrLf + "(m2) Anzahl"
        DataGridView1.Columns("NR_AREA").Width = 50
        DataGridView1.Columns("NR_AREA").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("NUMBER_D").HeaderText = "Anzahl D"
        DataGridView1.Columns("NUMBER_D").Width = 40
        DataGridView1.Columns("NUMBER_D").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("NUMBER_E").HeaderText = "Anzahl E"
        DataGridView1.Columns("NUMBER_E").Width = 40
        DataGridView1.Columns("NUMBER_E").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("NUMBER_N").HeaderText = "Anzahl N"
        DataGridView1.Columns("NUMBER_N").Width = 40
        DataGridView1.Columns("NUMBER_N").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("R_ID").HeaderText = "R'" + vbCrLf + "ID"
        DataGridView1.Columns("R_ID").Width = 40

        DataGridView1.Columns("R_CD").HeaderText = "R+Cd" + vbCrLf + "Mw" + vbCrLf + "dB"
        DataGridView1.Columns("R_CD").Width = 50
        DataGridView1.Columns("R_CD").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("SR").HeaderText = "SR"
        DataGridView1.Columns("SR").Width = 40

        DataGridView1.Columns("V").HeaderText = "Km/h"
        DataGridView1.Columns("V").Width = 40

        DataGridView1.Columns("hQ").HeaderText = "hQ" + vbCrLf + "m"
        DataGridView1.Columns("hQ").Width = 40
        DataGridView1.Columns("hQ").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("Directivity").HeaderText = "Richt-" + vbCrLf + "wirk." + vbCrLf + "ID."
        DataGridView1.Columns("Directivity").Width = 45

        DataGridView1.Columns("TE_D").HeaderText = "Einw.T" + vbCrLf + "Tag"
        DataGridView1.Columns("TE_D").Width = 45
        DataGridView1.Columns("TE_D").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("TE_E").HeaderText = "Einw.T" + vbCrLf + "R.Zeit"
        DataGridView1.Columns("TE_E").Width = 45
        DataGridView1.Columns("TE_E").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("TE_N").HeaderText = "Einw.T" + vbCrLf + "Nacht"
        DataGridView1.Columns("TE_N").Width = 45
        DataGridView1.Columns("TE_N").DefaultCellStyle.Format = "N1"

        DataGridView1.Columns("KO_W").Width = 40
        DataGridView1.Columns("K_T").Width = 40
        DataGridView1.Columns("K_I").Width = 40

        DataGridView1.Columns("TRANSP_ID").HeaderText = "Transp." + vbCrLf + "ID"
        DataGridView1.Columns("TRANSP_ID").Width = 40

        DataGridView1.Columns("STATUS").HeaderText = "Status"
        DataGridView1.Columns("STATUS").Width = 40

        DataGridView1.ColumnHeadersDefaultCellStyle.BackColor = Color.DarkRed
        DataGridView1.RowHeadersDefaultCellStyle.BackColor = Color.Aquamarine
        DataGridView1.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.None
        ' The 65 px header height leaves room for the three-line headers built with vbCrLf.
        DataGridView1.ColumnHeadersHeight = 65

        ' Turning off sorting keeps grid rows in ETable order. InsertShapeData addresses rows in
        ' ETable by index, while Find_Row returns grid indices.
        For Each column As DataGridViewColumn In Me.DataGridView1.Columns
            column.SortMode = DataGridViewColumnSortMode.NotSortable
        Next
    End Sub

    ''' <summary>
    ''' Replaces ETable with a new empty schema, so all earlier rows are dropped.
    ''' </summary>
    Public Sub initTabelle()
        ETable = New DataTable

        ETable.Columns.Add("Layer", GetType(String), " ")
        ETable.Columns.Add("UID", GetType(String), " ")
        ETable.Columns.Add("NR", GetType(String), " ")
        ETable.Columns.Add("Kommentar", GetType(String), " ")
        ETable.Columns.Add("GROUP", GetType(String), " ")
        ETable.Columns.Add("EmissID", GetType(String), " ")
        ETable.Columns.Add("Lw_LmE_D", GetType(Double), " ")
        ETable.Columns.Add("Lw_LmE_E", GetType(Double), " ")
        ETable.Columns.Add("Lw_LmE_N", GetType(Double), " ")
        ETable.Columns.Add("Num_Add_D", GetType(Double), " ")
        ETable.Columns.Add("Num_Add_E", GetType(Double), " ")
        ETable.Columns.Add("Num_Add_N", GetType(Double), " ")
        ETable.Columns.Add("DISTANCE", GetType(Double), " ")
        ETable.Columns.Add("NR_AREA", GetType(Double), " ")
        ETable.Columns.Add("NUMBER_D", GetType(Double), " ")
        ETable.Columns.Add("NUMBER_E", GetType(Double), " ")
        ETable.Columns.Add("NUMBER_N", GetType(Double), " ")
        ETable.Columns.Add("R_ID", GetType(String), " ")
        ETable.Columns.Add("R_CD", GetType(Double), " ")
        ETable.Columns.Add("SR", GetType(Double), " ")
        ETable.Columns.Add("V", GetType(Double), " ")
        ETable.Columns.Add("hQ", GetType(Double), " ")
        ETable.Columns.Add("Directivity", GetType(String), " ")
        ETable.Columns.Add("TE_D", GetType(Double), " ")
        ETable.Columns.Add("TE_E", GetType(Double), " ")
        ETable.Columns.Add("TE_N", GetType(Double), " ")
        ETable.Columns.Add("KO_W", GetType(Double), " ")
        ETable.Columns.Add("K_T", GetType(Double), " ")
        ETable.Columns.Add("K_I", GetType(Double), " ")
        ETable.Columns.Add("STATUS", GetType(Double), " ")
        ETable.Columns.Add("TRANSP_ID", GetType(String), " ")
        ETable.Columns.Add("Picture", GetType(String), " ")


        Dim row As System.Data.DataRow
        ' Adds eleven blank rows (0 to 10) so there are rows to insert at and overwrite.
        For i As Integer = 0 To 10
            row = ETable.NewRow
            ETable.Rows.Add(row)
        Next
        ' The flag stays set while the grid is rebound and restyled, so that event handlers which
        ' check it can skip the changes made here.
        Me.Ignore_Event_Flag = True
        DataGridView1.DataSource = ETable
        Me.Set_DataGridView_Style()
        ' The new table holds no sources, so no key may count as already present.
        UID_Hash_List.Clear()
        DataGridView2.Rows.Clear() 'Alle Ergebnisse in der DGV löschen

        Me.Ignore_Event_Flag = False
    End Sub

    ''' <summary>
    ''' Inserts every numeric id listed in Form1.cmbShpId from the layer named in
    ''' Lbl_Sel_Shp_LayerName. Nothing is inserted when the list is empty or the layer fails the UID
    ''' field check.
    ''' </summary>
    Private Sub InsertSelectedSourcesToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles InsertSelectedSourcesToolStripMenuItem.Click
        Dim cnt As Integer = Form1.cmbShpId.Items.Count - 1
        If cnt < 0 Then Exit Sub

        Dim LayerIn As TatukGIS.NDK.TGIS_LayerVector = Form1.GIS.Get(Form1.Lbl_Sel_Shp_LayerName.Text)

        Me.Ignore_Event_Flag = True

        If Me.Check_UID_Field(LayerIn) = True Then

            Dim Value
            For ListItem As Integer = 0 To cnt
                Value = Form1.cmbShpId.Items.Item(ListItem)
                If IsNumeric(Value) Then
                    Dim shape As TatukGIS.NDK.TGIS_Shape = LayerIn.GetShape(CInt(Value))
                    If IsNothing(shape) = False Then
                        ' Every shape is inserted at the same index, so later shapes end up above
                        ' earlier ones. For example, ids 5 and 7 inserted at row 3 leave 7 in row
                        ' 3 and 5 in row 4. Duplicates are refused inside InsertShapeData.
                        InsertShapeData(LayerIn.Name, shape.Uid, Me.ContextMenu_RowIndex)
                    End If
                End If
            Next ListItem
        End If
        Me.Ignore_Event_Flag = False
    End Sub

    ''' <summary>
    ''' Rebuilds the results view whenever another entry is chosen in Cmb_IPs.
    ''' </summary>
    Private Sub Cmb_IPs_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles Cmb_IPs.SelectedIndexChanged
        ShowErgTab()
    End Sub

    Private Sub DataGridView1_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles DataGridView1.Scroll
    End Sub

    ''' <summary>
    ''' Draws a 1-based row number into each row header of DataGridView2, using DataGridView1's font
    ''' and header fore colour. The text is offset 15 px right and 4 px down, and the brush is
    ''' disposed after each row.
    ''' </summary>
    Private Sub DataGridView2_RowPostPaint(sender As Object, e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DataGridView2.RowPostPaint

        Using b As SolidBrush = New SolidBrush(DataGridView1.RowHeadersDefaultCellStyle.ForeColor)

            e.Graphics.DrawString(CStr(e.RowIndex + 1), DataGridView1.DefaultCellStyle.Font, b, e.RowBounds.Location.X + 15, e.RowBounds.Location.Y + 4)
        End Using

    End Sub

    Private Sub DataGridView2_Scroll(sender As System.Object, e As System.Windows.Forms.ScrollEventArgs) Handles DataGridView2.Scroll
    End Sub

    ''' <summary>
    ''' Prints the grid on the selected tab; any other tab prints nothing.
    ''' </summary>
    Private Sub Btn_Print_Click(sender As System.Object, e As System.EventArgs) Handles Btn_Print.Click
        Select Case TabControl1.SelectedTab.Name
            Case TabPage1.Name
                PrintDGV.Print_DataGridView(DataGridView1)
            Case TabPage2.Name
                PrintDGV.Print_DataGridView(DataGridView2)
            Case TabPage3.Name
                PrintDGV.Print_DataGridView(DataGridView3)
        End Select
    End Sub


    ''' <summary>
    ''' Removes the hash of the deleted row's "Layer;UID" key, built the same way as in
    ''' InsertShapeData, so the source can be inserted again. Any exception is ignored so the
    ''' deletion goes ahead.
    ''' </summary>
    Private Sub DataGridView1_UserDeletingRow(sender As System.Object, e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DataGridView1.UserDeletingRow
        Try
            UID_Hash_List.Remove((e.Row.Cells("Layer").Value & ";" & e.Row.Cells("UID").Value).ToString.GetHashCode)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' An empty name, which InputBox also returns on Cancel, aborts the copy. A name that is
    ''' already used is refused.
    ''' </summary>
    Private Sub btn_duplicate_Click(sender As System.Object, e As System.EventArgs) Handles btn_duplicate.Click
        Dim text As String = InputBox("Geben Sie den Namen der Tabelle ein:")

        If text = "" Then Exit Sub

        If EmissionsTabellenListe.Tabellen.ContainsKey(text) Then
            MsgBox("Eine Tabelle mit diesem Namen existiert bereits!", MsgBoxStyle.Critical)
            Exit Sub
        End If

        ' The active table name is read before InitNewTab runs, so the source list of the table
        ' shown until now is the one that gets copied.
        Dim oldkey As String = activTabName

        InitNewTab(text)

        ' The target list is emptied first, so it ends up holding exactly the copied QuellenID
        ' entries before LoadDataTable shows it.
        EmissionsTabellenListe.Tabellen(text).Clear()
        For Each ID As EmissionsTabellen.QuellenID In EmissionsTabellenListe.Tabellen(oldkey)
            EmissionsTabellenListe.Tabellen(text).Add(ID)
        Next

        LoadDataTable(text)
    End Sub

    ''' <summary>
    ''' Any mouse release over the grid clears the source row index back to -1.
    ''' </summary>
    Private Sub DataGridView1_MouseUp(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseUp
        SourceRowIndex = -1
    End Sub

#End Region


End Class
