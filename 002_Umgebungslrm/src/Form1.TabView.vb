' Builds attribute tables for the vector layers of the map control GIS, and writes edits made in
' those tables back to the shapes. ErstelleTabelle puts a DataTable-bound grid (TabView) on its
' own tab for the layer ALayerName, with the shape Uid in column 0. The other three functions
' return standalone, unbound grids built from a list of field names. TabView's Name holds the
' layer name, and the cell-parsing, selection and paste handlers use it to find the layer.
' Flag_Paste_Tabelle and Tabelle_Fehler are shared between PasteData and TabError, so grid data
' errors during a paste are counted rather than shown.
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports TatukGIS
Imports TatukGIS.RTL
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Graphics
Imports devDept.Eyeshot
Imports TatukGisProjection
Imports System.Data.OleDb

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the "Tabelle" tab for ALayerName. When Selected_Shapes is True, only the currently
    ''' selected shapes are listed; otherwise every shape in the layer's projected extent is listed.
    ''' If the layer is not a vector layer, the method returns before the tab is touched.
    ''' </summary>
    Public Sub ErstelleTabelle(ByVal Selected_Shapes As Boolean)
        Dim LV As New TatukGIS.NDK.TGIS_LayerVector
        LV = TryCast(GIS.Get(ALayerName), TatukGIS.NDK.TGIS_LayerVector)
        If IsNothing(LV) Then
            Exit Sub
        End If
        Dim Counter As Integer = 0

        ' An existing table tab is removed first, so at most one tab with this key exists and
        ' TabView refers to the grid on the new tab.
        If TabControl1.TabPages.ContainsKey("Tabelle") Then
            TabControl1.TabPages.RemoveByKey("Tabelle")
            TabControl1.Update()
        End If

        Dim TabPage As New TabPage
        ' A new grid and table are created on each call; the handlers declared with Handles
        ' TabView follow the field to its new value.
        TabView = New DataGridView
        Tabelle = New DataTable
        TabView.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        TabPage.Text = "Tabelle: " & Me.LblLayerName.Text
        TabPage.Name = "Tabelle"
        TabView.Dock = DockStyle.Fill
        TabView.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        TabView.AllowUserToAddRows = False
        TabPage.Controls.Add(TabView)
        TabControl1.TabPages.Add(TabPage)

        ' Spaltenname(0 … Counter-1) holds the fields not marked deleted, in their order;
        ' columns and rows are built from these.
        Dim Spaltenname(LV.Fields.Count - 1) As String
        ' Example: fields A, B (deleted) and C give Spaltenname = {A, C, Nothing} and Counter = 2.
        ' The trailing slots stay Nothing and are never read.
        For i As Integer = 0 To LV.Fields.Count - 1
            If LV.FieldInfo(i).Deleted = False Then
                Spaltenname(Counter) = LV.FieldInfo(i).NewName
                Counter = Counter + 1
            End If
        Next
        Dim GaugeTimer As New HighSpeedTimeGauge()
        GaugeTimer.Start()
        Dim col As Object = New Object         'Spaltencontainer innerhalb einer Zeile
        Dim row() As Object = New Object(Counter - 1) {}   'einzelne Zeilen
        Dim i1 As Integer = 0
        Dim j As Integer
        Dim k As Integer
        'Spaltennamen fixieren und Datentyp festlegen
        Tabelle.Columns.Add("UID_Index_Spalte", GetType(Integer))
        For i = 0 To Counter - 1
            ' The field is looked up again by its new name to choose the column type. Float and
            ' Number both become Double; field types other than these five add no column.
            Select Case LV.FieldInfo(LV.FindField(Spaltenname(i))).FieldType
                Case TGIS_FieldType.Boolean              'boolean
                    Tabelle.Columns.Add(Spaltenname(i), GetType(Boolean))
                Case TGIS_FieldType.Date              'date
                    Tabelle.Columns.Add(Spaltenname(i), GetType(DateTime))
                Case TGIS_FieldType.Float              'Float
                    Tabelle.Columns.Add(Spaltenname(i), GetType(Double))
                Case TGIS_FieldType.Number              'Number
                    Tabelle.Columns.Add(Spaltenname(i), GetType(Double))
                Case TGIS_FieldType.String              'String
                    Tabelle.Columns.Add(Spaltenname(i), GetType(String))
            End Select
        Next
        'Spaltennamen fixieren und Datentyp festlegen

        'CmbShapes
        If cmbShpId.Items.Count = 1 Then
            If cmbShpId.Items(0).ToString = "All" Then
                cmbShpId.Items.Clear()
            End If
        End If
        'CmbeShapes

        If Selected_Shapes Then 'Selektierte Shapes einfügen
            'CmbShapes auslesen
            If cmbShpId.Items.Count > 0 And Lbl_Sel_Shp_LayerName.Text = ALayerName Then
                Dim tmpshp As TGIS_Shape
                ' FindFirst with an empty query and FindNext walk every shape in the projected
                ' extent; the loop ends when FindNext returns Nothing.
                tmpshp = LV.FindFirst(LV.ProjectedExtent, "", Nothing, "", True)
                While Not tmpshp Is Nothing
                    If tmpshp.IsSelected Then
                        ' ReDim row(Counter) gives Counter + 1 slots: slot 0 for the Uid and slots
                        ' 1..Counter for the fields in Spaltenname order, matching the DataTable
                        ' columns one to one.
                        ReDim row(Counter)
                        row(0) = tmpshp.Uid
                        For j = 1 To Counter
                            col = tmpshp.GetField(Spaltenname(j - 1))
                            If Not col Is Nothing Then
                                row(j) = col
                            Else
                                ' A field without a value becomes DBNull, which any typed
                                ' DataTable column accepts.
                                row(j) = DBNull.Value
                            End If
                        Next
                        Tabelle.Rows.Add(row)
                    End If
                    tmpshp = LV.FindNext()
                End While
            End If
        Else    'alle Shapes einfügen
            ' Same row layout as the selected branch, but for every shape in the extent.
            Dim tmpshp As TGIS_Shape
            tmpshp = LV.FindFirst(LV.ProjectedExtent, "", Nothing, "", True)
            While Not tmpshp Is Nothing
                ReDim row(Counter)
                row(0) = tmpshp.Uid
                For k = 1 To Counter
                    col = tmpshp.GetField(Spaltenname(k - 1))
                    If Not col Is Nothing Then
                        row(k) = col
                    Else
                        row(k) = DBNull.Value
                    End If
                Next
                Tabelle.Rows.Add(row)
                tmpshp = LV.FindNext
            End While
        End If
        ToolStripProgressBar1.Value = 90
        TabView.Name = ALayerName
        ' Binding creates the grid columns from Tabelle. The Name set just before is the layer
        ' name that the edit, selection and paste handlers look up.
        TabView.DataSource = Tabelle
        TabView.Columns(0).Visible = True
        TabView.Columns(0).ReadOnly = True
        TabView.Columns(0).DefaultCellStyle.BackColor = System.Drawing.Color.LightGray
        TabView.Columns(0).AutoSizeMode = (System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells)
        TabView.Columns(0).HeaderText = "Shape UID"
        ' From here on, copying excludes header text, replacing the setting made when the grid was
        ' created.
        TabView.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText
        ToolStripProgressBar1.Value = 100
        GaugeTimer.Stop()

        ' Shows the time taken to build the table, in milliseconds.
        Me.StatusLabel2.Text = GaugeTimer.DurationInMilliSeconds
    End Sub

    ''' <summary>
    ''' Returns an unbound grid with one row per shape in the layer's extent. With
    ''' NurZugeordneteSpalten, the columns are the names GetFeldName returns for each entry of
    ''' GetBelegteFelder. Otherwise, the columns are every field's Name, including fields marked
    ''' deleted. Returns Nothing when LayerName is not a vector layer.
    ''' </summary>
    Public Function ErstelleVectorLayerTable(ByVal LayerName As String, ByVal NurZugeordneteSpalten As Boolean) As DataGridView
        Dim GridView As New DataGridView
        LayerV.LayerListe(LayerName).FeldAnzahlbestimmen(GIS)
        Dim util As TGIS_Utils = New TGIS_Utils()
        If TryCast(GIS.Get(LayerName), TatukGIS.NDK.TGIS_LayerVector) Is Nothing Then
            Return Nothing
        End If
        Dim LV As New TatukGIS.NDK.TGIS_LayerVector
        LV = TryCast(GIS.Get(LayerName), TatukGIS.NDK.TGIS_LayerVector)
        Dim Anzahl_Felder As Integer = 0
        Dim Spaltennamen() As String

        Dim AlleFelder() As String

        If NurZugeordneteSpalten Then
            AlleFelder = LayerV.LayerListe(LayerName).GetBelegteFelder()
            ' Anzahl_Felder is the last index, not a count: with 3 fields it is 2, and the loops
            ' run from 0 to 2. An empty field list gives -1, so no columns or cells are added.
            Anzahl_Felder = AlleFelder.Length - 1
            ReDim Spaltennamen(AlleFelder.Length - 1)
            For i As Integer = 0 To Anzahl_Felder
                Spaltennamen(i) = LayerV.LayerListe(LayerName).GetFeldName(AlleFelder(i))
            Next
        Else
            ReDim Spaltennamen(LV.Fields.Count - 1)
            Anzahl_Felder = LV.Fields.Count - 1
            For i As Integer = 0 To LV.Fields.Count - 1
                Spaltennamen(i) = LV.FieldInfo(i).Name
            Next
        End If

        Dim col As Object = New Object         'Spaltencontainer innerhalb einer Zeile
        ' This preallocation is replaced for every shape by ReDim row(Anzahl_Felder) inside the
        ' loop.
        Dim row() As Object = New Object(Anzahl_Felder - 1) {}   'einzelne Zeilen       
        Dim R As Integer = 0

        For i = 0 To Anzahl_Felder
            GridView.Columns.Add(Spaltennamen(i), Spaltennamen(i))
        Next

        Dim tmpshp As TGIS_Shape
        ' Walks LV.Extent, not the ProjectedExtent that ErstelleTabelle uses.
        tmpshp = LV.FindFirst(LV.Extent, "", Nothing, "", True)

        While Not tmpshp Is Nothing
            ReDim row(Anzahl_Felder)
            For i = 0 To Anzahl_Felder
                col = tmpshp.GetField(Spaltennamen(i))
                If Not col Is Nothing Then
                    row(i) = col
                Else
                    ' Missing values become "", because the grid's columns are untyped.
                    row(i) = ""
                End If
            Next
            GridView.Rows.Add(row)
            tmpshp = LV.FindNext
        End While
        Return GridView
    End Function

    ''' <summary>
    ''' Datagridview der Shapes eines Vektor-Layers erstellen. Zeiten eines Layers entsprechend umrechnen
    ''' </summary>
    ''' <param name="LayerName"></param>
    ''' <param name="NurZugeordneteSpalten"></param>
    ''' <param name="Bezugs_Zeit_Tag">Bezzugszeit für Tag  1 oder 16</param>
    ''' <param name="Bezugs_Zeit__RZ">Bezzugszeit für RZ 22 oder 6</param>
    ''' <param name="Bezugs_Zeit_N">Bezugszeit für Nacht 0 oder 23</param>
    ''' <returns></returns>
    Public Function ErstelleQuellenLayerTable(ByVal LayerName As String, ByVal NurZugeordneteSpalten As Boolean,
    ByVal Bezugs_Zeit_Tag As Integer, ByVal Bezugs_Zeit__RZ As Integer, ByVal Bezugs_Zeit_N As Integer) As DataGridView
        ' Builds the same kind of grid as ErstelleVectorLayerTable. The exception is the three
        ' time fields, which are replaced by the project's reference times for shapes whose USE_TE
        ' field is 0.
        Dim GridView As New DataGridView
        Dim util As TGIS_Utils = New TGIS_Utils()
        If TryCast(GIS.Get(LayerName), TatukGIS.NDK.TGIS_LayerVector) Is Nothing Then
            Return Nothing
        End If
        Dim LV As New TatukGIS.NDK.TGIS_LayerVector
        LV = TryCast(GIS.Get(LayerName), TatukGIS.NDK.TGIS_LayerVector)
        Dim Anzahl_Felder As Integer = 0
        Dim Spaltennamen() As String

        Dim AlleFelder() As String

        If NurZugeordneteSpalten Then
            AlleFelder = LayerV.LayerListe(LayerName).GetBelegteFelder()
            Anzahl_Felder = AlleFelder.Length - 1
            ReDim Spaltennamen(AlleFelder.Length - 1)
            For i As Integer = 0 To Anzahl_Felder
                Spaltennamen(i) = LayerV.LayerListe(LayerName).GetFeldName(AlleFelder(i))
            Next
        Else
            ReDim Spaltennamen(LV.Fields.Count - 1)
            Anzahl_Felder = LV.Fields.Count - 1
            For i As Integer = 0 To LV.Fields.Count - 1
                Spaltennamen(i) = LV.FieldInfo(i).Name
            Next
        End If
        ' Look up which layer field names LayerV maps to the keys USE_TE, TE_D, TE_E and TE_N for
        ' this layer.
        Dim USTE As String = LayerV.LayerListe(LayerName)("USE_TE")
        Dim TE_D As String = LayerV.LayerListe(LayerName)("TE_D")
        Dim TE_E As String = LayerV.LayerListe(LayerName)("TE_E")
        Dim TE_N As String = LayerV.LayerListe(LayerName)("TE_N")

        Dim col As Object = New Object         'Spaltencontainer innerhalb einer Zeile
        Dim row() As Object = New Object(Anzahl_Felder - 1) {}   'einzelne Zeilen       
        Dim R As Integer = 0

        For i = 0 To Anzahl_Felder
            GridView.Columns.Add(Spaltennamen(i), Spaltennamen(i))
        Next

        Dim tmpshp As TGIS_Shape
        tmpshp = LV.FindFirst(LV.Extent, "", Nothing, "", True)
        While Not tmpshp Is Nothing
            ReDim row(Anzahl_Felder)
            ' CInt reads the shape's USE_TE field once per shape; the value decides the time
            ' handling for every column of that row.
            Dim USE As Integer = CInt(tmpshp.GetField(USTE))

            For i = 0 To Anzahl_Felder
                col = tmpshp.GetField(Spaltennamen(i))
                If Not col Is Nothing Then
                    ' Example: a shape with USE_TE = 0 shows ProjSetup.RefTime.Time_TALaerm_D in
                    ' its TE_D column instead of the stored value, while any nonzero value shows
                    ' the stored field. A missing stored value still gives "".
                    If USE = 0 Then
                        Select Case Spaltennamen(i)
                            Case TE_D
                                row(i) = ProjSetup.RefTime.Time_TALaerm_D
                            Case TE_N
                                row(i) = ProjSetup.RefTime.Time_TALaerm_N
                            Case TE_E
                                row(i) = ProjSetup.RefTime.Time_TALaerm_RZ
                            Case Else
                                row(i) = col
                        End Select
                    Else
                        row(i) = col
                    End If
                Else
                    row(i) = ""
                End If
            Next
            GridView.Rows.Add(row)
            tmpshp = LV.FindNext
        End While
        Return GridView
    End Function

    ''' <summary>
    ''' Overload for several layers. The columns come from the first layer only, and the rows of
    ''' each listed layer are appended in list order by reading those same field names. An empty
    ''' list gives an empty grid; a first name that is not a vector layer gives Nothing.
    ''' </summary>
    Public Function ErstelleVectorLayerTable(ByVal LayerNames As List(Of String), ByVal NurZugeordneteSpalten As Boolean) As DataGridView
        Dim GridView As New DataGridView
        If LayerNames.Count = 0 Then
            Return GridView
        End If
        Dim util As TGIS_Utils = New TGIS_Utils()
        Dim LV As TatukGIS.NDK.TGIS_LayerVector
        If TryCast(GIS.Get(LayerNames(0)), TatukGIS.NDK.TGIS_LayerVector) Is Nothing Then
            Return Nothing
        End If

        LV = New TatukGIS.NDK.TGIS_LayerVector
        LV = TryCast(GIS.Get(LayerNames(0)), TatukGIS.NDK.TGIS_LayerVector)
        Dim Anzahl_Felder As Integer = 0
        Dim Spaltennamen() As String

        If NurZugeordneteSpalten Then
            Dim AlleFelder() As String = LayerV.LayerListe(LayerNames(0)).GetBelegteFelder()
            Anzahl_Felder = AlleFelder.Length - 1
            ReDim Spaltennamen(AlleFelder.Length - 1)
            For i As Integer = 0 To Anzahl_Felder
                Spaltennamen(i) = LayerV.LayerListe(LayerNames(0)).GetFeldName(AlleFelder(i))
            Next
        Else
            ReDim Spaltennamen(LV.Fields.Count - 1)
            Anzahl_Felder = LV.Fields.Count - 1
            For i As Integer = 0 To LV.Fields.Count - 1
                Spaltennamen(i) = LV.FieldInfo(i).Name
            Next
        End If

        Dim col As Object = New Object         'Spaltencontainer innerhalb einer Zeile
        Dim row() As Object = New Object(Anzahl_Felder - 1) {}   'einzelne Zeilen       
        Dim R As Integer = 0

        For i = 0 To Anzahl_Felder
            GridView.Columns.Add(Spaltennamen(i), Spaltennamen(i))
        Next

        For Each s As String In LayerNames
            ' Each later layer is read using the first layer's field list.
            LV = TryCast(GIS.Get(s), TatukGIS.NDK.TGIS_LayerVector)
            Dim tmpshp As TGIS_Shape
            tmpshp = LV.FindFirst(LV.Extent, "", Nothing, "", True)

            While Not tmpshp Is Nothing
                ReDim row(Anzahl_Felder)
                For i = 0 To Anzahl_Felder
                    col = tmpshp.GetField(Spaltennamen(i))
                    If Not col Is Nothing Then
                        ' NR values go in as their string form; all other values keep their field
                        ' type.
                        If Spaltennamen(i) = "NR" Then
                            row(i) = col.ToString()
                        Else
                            row(i) = col
                        End If
                    Else
                        row(i) = ""
                    End If
                Next
                GridView.Rows.Add(row)
                tmpshp = LV.FindNext
            End While
        Next
        Return GridView
    End Function

    ''' <summary>
    ''' Writes an edited cell back to its shape. In a Double cell, a comma becomes a point and Val
    ''' parses the text. Val stops at the first character it cannot read: "12,5" and "12,5 dB" both
    ''' give 12.5, and "abc" gives 0. ParsingApplied stops the grid's own parsing of the text.
    ''' </summary>
    Private Sub TabView_CellParsing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellParsingEventArgs) Handles TabView.CellParsing
        Try
            ' The test uses the cell's current value, so a cell holding DBNull is not treated as
            ' Double and its text is not normalized.
            If TabView(e.ColumnIndex, e.RowIndex).Value.GetType Is GetType(Double) Then
                e.Value = Val(e.Value.ToString.Replace(",", "."))
                e.ParsingApplied = True
            End If

            ' Column 0 holds the Uid and is never written to a shape.
            If e.ColumnIndex > 0 Then
                Dim Undo As New UndoItem

                ' An unchanged value creates no undo entry and no write to the shape.
                ' An empty cell (DBNull, which <> cannot compare) counts as Nothing.
                If e.Value <> If(IsDBNull(TabView(e.ColumnIndex, e.RowIndex).Value), Nothing, TabView(e.ColumnIndex, e.RowIndex).Value) Then
                    Dim LV As TatukGIS.NDK.TGIS_LayerVector
                    LV = TryCast(GIS.Get(TabView.Name), TatukGIS.NDK.TGIS_LayerVector)
                    Dim ShpUid As Integer
                    Dim shp As TGIS_Shape
                    ' The shape is found through the Uid in the same row, and the layer through
                    ' TabView.Name.
                    ShpUid = TabView.Item("UID_Index_Spalte", e.RowIndex).Value
                    shp = LV.GetShape(ShpUid)
                    shp = shp.MakeEditable

                    Dim Feldname As String
                    Feldname = TabView.Columns(e.ColumnIndex).Name
                    Undo.UndoArt = enmUndoArt.dBField
                    Undo.LayerName = LV.Name
                    Undo.FeldName = Feldname
                    Undo.shpUID = ShpUid
                    ' The undo entry records the field value read before SetField below, so
                    ' undoing restores the previous value.
                    Undo.FeldValue = LV.GetShape(ShpUid).GetField(Feldname)
                    Me.Undo.AddUndo = Undo
                    shp.SetField(Feldname, e.Value)

                    Dim FieldDB As String
                    Dim FeldKey As String
                    'Anpassen der Schallleistung
                    FieldDB = TabView.Columns(e.ColumnIndex).Name
                    ' After the direct write, some mapped keys trigger recalculation. A
                    ' Quelle_Industrie is built from the edited shape, and its Lw_Lme result is
                    ' written both to the grid cell and to the shape field mapped to LW_D, LW_E or
                    ' LW_N. Num_Add_D, Num_Add_E and Num_Add_N update one period each; the keys on
                    ' the later Case update all three. A mapping of "" is skipped.
                    If LayerV.LayerListe.ContainsKey(TabView.Name) Then
                        FeldKey = LayerV.LayerListe(TabView.Name).FindKey_by_dBFieldName(FieldDB)

                        If FeldKey <> "" Then
                            Select Case FeldKey
                                Case "Num_Add_D"                    'Anzahl Schiffe [1/Tag]
                                    Dim Quelle As New Quelle_Industrie(shp, True)
                                    Dim FeldName_LW_D As String = LayerV.LayerListe(TabView.Name)("LW_D")
                                    If FeldName_LW_D <> "" Then
                                        Dim lw_lme As Double
                                        lw_lme = Quelle.Lw_Lme_D
                                        TabView(FeldName_LW_D, e.RowIndex).Value = lw_lme
                                        shp.SetField(FeldName_LW_D, lw_lme)
                                    End If
                                Case "Num_Add_E"                    'Anzahl Schiffe [1/Tag]
                                    Dim Quelle As New Quelle_Industrie(shp, True)
                                    Dim FeldName_LW_E As String = LayerV.LayerListe(TabView.Name)("LW_E")
                                    If FeldName_LW_E <> "" Then
                                        Dim lw_lme As Double
                                        lw_lme = Quelle.Lw_Lme_E
                                        TabView(FeldName_LW_E, e.RowIndex).Value = lw_lme
                                        shp.SetField(FeldName_LW_E, lw_lme)
                                    End If
                                Case "Num_Add_N"                    'Anzahl Schiffe [1/Tag]
                                    Dim Quelle As New Quelle_Industrie(shp, True)
                                    Dim FeldName_LW_N As String = LayerV.LayerListe(TabView.Name)("LW_N")
                                    If FeldName_LW_N <> "" Then
                                        Dim lw_lme As Double
                                        lw_lme = Quelle.Lw_Lme_N
                                        TabView(FeldName_LW_N, e.RowIndex).Value = lw_lme
                                        shp.SetField(FeldName_LW_N, lw_lme)
                                    End If

                                ' Each of these fields affects all three periods, so all three LW
                                ' fields that are mapped are refreshed from one Quelle_Industrie.
                                Case "Cd", "DISTANCE", "NR_AREA", "SPECT_ID", "R_ID" 'alle Emissions-relevanten Werte

                                    Dim Quelle As New Quelle_Industrie(shp, True)
                                    Dim FeldName_LW As String
                                    FeldName_LW = LayerV.LayerListe(TabView.Name)("LW_D")
                                    If FeldName_LW <> "" Then
                                        Dim lw_lme As Double
                                        lw_lme = Quelle.Lw_Lme_D
                                        TabView(FeldName_LW, e.RowIndex).Value = lw_lme
                                        shp.SetField(FeldName_LW, lw_lme)
                                    End If

                                    FeldName_LW = LayerV.LayerListe(TabView.Name)("LW_E")
                                    If FeldName_LW <> "" Then
                                        Dim lw_lme As Double
                                        lw_lme = Quelle.Lw_Lme_E
                                        TabView(FeldName_LW, e.RowIndex).Value = lw_lme
                                        shp.SetField(FeldName_LW, lw_lme)
                                    End If

                                    FeldName_LW = LayerV.LayerListe(TabView.Name)("LW_N")
                                    If FeldName_LW <> "" Then
                                        Dim lw_lme As Double
                                        lw_lme = Quelle.Lw_Lme_N
                                        TabView(FeldName_LW, e.RowIndex).Value = lw_lme
                                        shp.SetField(FeldName_LW, lw_lme)
                                    End If

                            End Select
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception raised while parsing, looking up or writing is reported through Notify
            ' instead of being thrown to the grid.
            Notify(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mono's grid raises no CellParsing; there the edited value goes to TabView_CellParsing while
    ''' the grid validates it, before it is stored in the cell.
    ''' </summary>
    Private Sub TabView_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles TabView.CellValidating
        ' Exits on runtimes without Mono.Runtime, where CellParsing is raised by the grid itself.
        ' Also exits when the cell is not in edit mode, so merely moving focus causes no write.
        If Type.GetType("Mono.Runtime") Is Nothing Or Not TabView.IsCurrentCellInEditMode Then Exit Sub
        ' The parse arguments are built from the formatted value, the cell's ValueType and its
        ' inherited style. A value the handler sets on these arguments is not passed back to the
        ' grid; only the shape write and the undo entry take effect.
        TabView_CellParsing(sender, New DataGridViewCellParsingEventArgs(e.RowIndex, e.ColumnIndex, e.FormattedValue, TabView(e.ColumnIndex, e.RowIndex).ValueType, TabView(e.ColumnIndex, e.RowIndex).InheritedStyle))
    End Sub

    ''' <summary>
    ''' Mirrors the grid's row selection onto the map. All shapes of the layer are deselected, then
    ''' the shape for each fully selected row is selected by the Uid in cell 0. Those Uids are
    ''' listed in cmbShpId after an "All" entry, which ErstelleTabelle(True) later relies on.
    ''' </summary>
    Public Sub TabE(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabView.SelectionChanged
        Me.Lbl_Sel_Shp_LayerName.Text = TabView.Name
        cmbShpId.Items.Clear()
        cmbShpId.Items.Add("All")
        Dim LV As TatukGIS.NDK.TGIS_LayerVector
        ' CType throws if the layer exists but is not a vector layer; the IsNothing check only
        ' covers a missing layer.
        LV = CType(GIS.Get(TabView.Name), TatukGIS.NDK.TGIS_LayerVector)
        If IsNothing(LV) Then
            Exit Sub
        End If
        LV.DeselectAll()

        Dim ShpUid As Integer
        For Each datarow As DataGridViewRow In TabView.SelectedRows
            ShpUid = datarow.Cells.Item(0).Value
            Dim shp As TGIS_Shape
            shp = LV.GetShape(ShpUid)
            If Not IsNothing(shp) Then
                cmbShpId.Items.Add(ShpUid)
                shp.IsSelected = True
            End If
        Next
        If cmbShpId.Items.Count > 1 Then
            ' Index 1 is the first Uid, because index 0 is "All".
            cmbShpId.SelectedIndex = 1
        End If
    End Sub

    Public Sub TabError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles TabView.DataError
        ' During a paste, each grid data error only increments Tabelle_Fehler for the single
        ' summary message in PasteData; otherwise, each error is shown at once.
        If Flag_Paste_Tabelle = False Then
            MsgBox(e.Exception.Message, MsgBoxStyle.Critical)
        Else
            Tabelle_Fehler = Tabelle_Fehler + 1
        End If
    End Sub

    Public Sub TabKey(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TabView.KeyDown
        ' Ctrl+V or Shift+Insert pastes; V or Insert alone does not.
        If TabView.Visible And ((e.Control And e.KeyCode = Keys.V) Or (e.Shift And e.KeyCode = Keys.Insert)) Then
            PasteData(TabView)
        End If
    End Sub

    ''' <summary>
    ''' Pastes tab- and line-separated clipboard text, starting at the current cell and filling rows
    ''' and columns to the right and down. Each cell and the matching shape field are written. One
    ''' undo item holds a copy of every touched shape, taken before it is edited. A paste that
    ''' starts in the UID column is refused.
    ''' </summary>
    Public Sub PasteData(ByRef dgv As DataGridView)
        Dim Undo As New UndoItem
        Tabelle_Fehler = 0
        Dim LV As TatukGIS.NDK.TGIS_LayerVector
        LV = CType(GIS.Get(dgv.Name), TatukGIS.NDK.TGIS_LayerVector)
        If IsNothing(LV) Then
            Exit Sub
        End If
        Flag_Paste_Tabelle = True
        ' Trim removes leading and trailing line breaks, so a final newline does not produce an
        ' empty last line.
        Dim s() As String = Clipboard.GetText().Trim.Split(Environment.NewLine)
        Dim sr As Integer = dgv.CurrentCellAddress.Y
        Dim sc As Integer = dgv.CurrentCellAddress.X
        Dim stmp() As String
        Dim ShpUid As Integer
        Dim shp As TGIS_Shape
        'check columns
        If sc = 0 Then
            If Sprache = Sprachen.deutsch Then
                MsgBox("Spalte UID ist schreibgeschützt")
            Else
                MsgBox("Column UID is read only")
            End If

            Flag_Paste_Tabelle = False
            Exit Sub
        End If
        '--------------
        Dim iRows As Integer = s.Length
        If iRows > (dgv.Rows.Count - sr) Then
            iRows = (dgv.Rows.Count - sr)
        End If
        Undo.UndoArt = enmUndoArt.dBFieldsOfShapes
        Undo.LayerName = LV.Name

        For i As Integer = 0 To iRows - 1
            ' A blank line is skipped without advancing sr, so the next non-blank line goes to the
            ' same grid row.
            If s(i) <> "" Then
                stmp = s(i).Split(CChar(vbTab))
                Dim sc_actual As Integer = sc
                ShpUid = dgv(0, sr).Value
                shp = LV.GetShape(ShpUid)
                ' The copy is taken before MakeEditable and any SetField, so the undo item holds
                ' the unpasted state. The whole paste becomes a single undo step.
                Undo.Shapes.Add(shp.CreateCopy)

                shp = shp.MakeEditable
                For j As Integer = 0 To stmp.Length - 1

                    ' Values beyond the last grid column are dropped for this line.
                    If sc_actual > dgv.ColumnCount - 1 Then
                        Exit For
                    End If
                    If sr > dgv.Rows.Count - 1 Then
                        Exit Sub
                    End If

                    With dgv(sc_actual, sr)
                        Try
                            ' Same comma handling as in cell editing, for example "3,75" becomes
                            ' "3.75". The text is then trimmed and assigned to the cell.
                            If dgv(sc_actual, sr).Value.GetType Is GetType(Double) Then
                                stmp(j) = CStr(Val(stmp(j).ToString.Replace(",", ".")))

                            End If
                            .Value = stmp(j).TrimStart
                            ' The shape field is named by the column Name, which for the
                            ' DataTable-bound grid is the field's name.
                            shp.SetField(.OwningColumn.Name, .Value)
                        Catch ex As Exception

                        End Try
                    End With
                    sc_actual = sc_actual + 1
                Next
                sr = sr + 1
            End If
        Next
        ' The undo item is added once, after all lines, even when some cells failed.
        Me.Undo.AddUndo = Undo
        If Tabelle_Fehler > 0 Then
            MsgBox(Tabelle_Fehler & " Paste-Error(s) occured.", MsgBoxStyle.Critical)
        End If
        ' Clearing the flag makes later data errors show immediately again.
        Flag_Paste_Tabelle = False
    End Sub


End Class
