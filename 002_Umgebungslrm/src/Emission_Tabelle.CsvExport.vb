' Exports the active emission variant to CSV. It first stores the grid's data, then builds one
' temporary grid each for parking, road, rail and Schall 03-2012 sources, with columns from the
' dBFelder field lists. Each grid is filled from the GIS shape whose UID matches the stored
' source. The emission, source, rail category, receiver and spectrum tables are then written as
' CSV files into one folder. The rail category and spectrum files come from other forms, which are
' opened hidden, export only their selected rows and are closed again. A toolbar handler copies
' the grid of the selected tab to the clipboard.
Imports TatukGIS.NDK
Partial Public Class Emission_Tabelle
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enumerates all View Modes of the Browser 
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ViewMode As Integer
        Min = 0
        Half = 1
        Max = 2
    End Enum
    ''' <summary>
    ''' Enumerates all Style Types in the spreadsheet 
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum StyleType As Integer
        ZS = 0 'Zeit Sporadisch
        GS = 1 'Grenzwerte Sporadisch
        Quelle = 2
        Quelle_nich_gueltig = 3
        Leer = 4
        Quelle_aus = 5
    End Enum
    ''' <summary>
    ''' Writes the active variant's tables as comma-separated files into CSV_ plus the cleaned
    ''' variant name under the results folder, creating that folder when missing. Does nothing when
    ''' no variant is active. The variant's sources are stored first, so the source files list them
    ''' as the grid shows them.
    ''' </summary>
    Public Sub Export_Variant_TablesTo_CSV()
        If activTabName = "" Then Exit Sub
        Save_Actual_DataTable_to_Tables()

        Dim Variantname As String = ""

        ' Each flag is set as soon as a source of that layer type is met, even if its row is
        ' removed again later. The flags decide whether the rail files are written.
        Dim Schall_2012 As Boolean = False
        Dim Schall03_12 As Boolean = False

        ' The cleaned variant name forms the folder name, so a variant name with characters not
        ' allowed in paths still yields a usable folder.
        Dim VariantenName_clean As String = Funktionen.CleanFilename(activTabName, "")

        If Not IO.Directory.Exists(ProjSetup.General.PathToResultsFolder & "\" & "CSV_" & VariantenName_clean) Then
            IO.Directory.CreateDirectory(ProjSetup.General.PathToResultsFolder & "\" & "CSV_" & VariantenName_clean)
        End If
        Variantname = ProjSetup.General.PathToResultsFolder & "\" & "CSV_" & VariantenName_clean


        Dim DGV_park As New DataGridView
        ' Length - 3 leaves the last two names of each field list out of the columns; a list of 10
        ' names gives columns for indexes 0 to 7, so 8 columns.
        For ispalte As Integer = 0 To LayerVerwaltung.dBFelder.Parkplatz.Length - 3
            DGV_park.Columns.Add(LayerVerwaltung.dBFelder.Parkplatz(ispalte), LayerVerwaltung.dBFelder.Parkplatz(ispalte))
        Next

        Dim DGV_strasse As New DataGridView
        For ispalte As Integer = 0 To LayerVerwaltung.dBFelder.Strasse.Length - 3
            DGV_strasse.Columns.Add(LayerVerwaltung.dBFelder.Strasse(ispalte), LayerVerwaltung.dBFelder.Strasse(ispalte))
        Next

        Dim DGV_schiene As New DataGridView
        For ispalte As Integer = 0 To LayerVerwaltung.dBFelder.Schiene.Length - 3
            DGV_schiene.Columns.Add(LayerVerwaltung.dBFelder.Schiene(ispalte), LayerVerwaltung.dBFelder.Schiene(ispalte))
        Next

        Dim DGV_s03 As New DataGridView
        For ispalte As Integer = 0 To LayerVerwaltung.dBFelder.Schall03_12.Length - 3
            DGV_s03.Columns.Add(LayerVerwaltung.dBFelder.Schall03_12(ispalte), LayerVerwaltung.dBFelder.Schall03_12(ispalte))
        Next

        ' The sources come back in their stored order, which is the order the grid shows after the
        ' save above.
        Dim EmissTabListe As List(Of EmissionsTabellen.QuellenID) = EmissionsTabellenListe.GetList(activTabName)
        For irow As Integer = 0 To EmissTabListe.Count - 1
            Dim Layername As String = EmissTabListe.Item(irow).LayerName

            ' LayerV maps the layer name to its object type; sources on layers of any other type
            ' are not exported.
            Select Case LayerV(Layername)
                Case Objektarten.Parkplatz
                    Dim shp As TGIS_LayerSHP = CType(Form1.GIS.Get(Layername), TGIS_LayerSHP)
                    ' FindFirst searches the whole layer extent with an SQL-style filter; with a
                    ' UID field named UID and a stored UID of 17, the filter reads UID='17' and
                    ' the first matching shape is used.
                    Dim lshape As TGIS_Shape = CType(shp, TGIS_LayerVector).FindFirst(CType(shp, TGIS_LayerAbstract).Extent, LayerV.LayerListe.Item(Layername).GetFeldName("UID") & "='" & EmissTabListe.Item(irow).Shp_UID & "'")
                    LayerV.LayerListe.Item(Layername).GetAttribute()
                    ' The row is added before the copy; a source whose shape is not found or
                    ' whose fields fail to read has its row removed again.
                    Dim current_row As Integer = DGV_park.Rows.Add()
                    Try
                        ' FeldZuordnung maps column keys to layer field names; only keys that
                        ' exist as columns in this grid are copied, others are ignored.
                        For Each item As KeyValuePair(Of String, dBFeld) In LayerV.LayerListe.Item(Layername).FeldZuordnung
                            If DGV_park.Columns.Contains(item.Key) Then
                                DGV_park.Item(item.Key, current_row).Value = lshape.GetField(item.Value.Feldname)
                            End If
                        Next
                    Catch ex As Exception
                        DGV_park.Rows.RemoveAt(current_row)

                    End Try

                Case Objektarten.Strasse
                    ' Road sources take the same steps as parking sources, into DGV_strasse.
                    Dim shp As TGIS_LayerSHP = CType(Form1.GIS.Get(Layername), TGIS_LayerSHP)
                    Dim lshape As TGIS_Shape = CType(shp, TGIS_LayerVector).FindFirst(CType(shp, TGIS_LayerAbstract).Extent, LayerV.LayerListe.Item(Layername).GetFeldName("UID") & "='" & EmissTabListe.Item(irow).Shp_UID & "'")
                    LayerV.LayerListe.Item(Layername).GetAttribute()
                    Dim current_row As Integer = DGV_strasse.Rows.Add()
                    Try
                        For Each item As KeyValuePair(Of String, dBFeld) In LayerV.LayerListe.Item(Layername).FeldZuordnung
                            If DGV_strasse.Columns.Contains(item.Key) Then
                                DGV_strasse.Item(item.Key, current_row).Value = lshape.GetField(item.Value.Feldname)
                            End If
                        Next
                    Catch ex As Exception
                        DGV_strasse.Rows.RemoveAt(current_row)

                    End Try

                Case Objektarten.Schiene
                    ' Rail sources take the same steps and also set Schall_2012.
                    Dim shp As TGIS_LayerSHP = CType(Form1.GIS.Get(Layername), TGIS_LayerSHP)
                    Dim lshape As TGIS_Shape = CType(shp, TGIS_LayerVector).FindFirst(CType(shp, TGIS_LayerAbstract).Extent, LayerV.LayerListe.Item(Layername).GetFeldName("UID") & "='" & EmissTabListe.Item(irow).Shp_UID & "'")
                    LayerV.LayerListe.Item(Layername).GetAttribute()
                    Dim current_row As Integer = DGV_schiene.Rows.Add()
                    Schall_2012 = True
                    Try
                        For Each item As KeyValuePair(Of String, dBFeld) In LayerV.LayerListe.Item(Layername).FeldZuordnung
                            If DGV_schiene.Columns.Contains(item.Key) Then
                                DGV_schiene.Item(item.Key, current_row).Value = lshape.GetField(item.Value.Feldname)
                            End If
                        Next
                    Catch ex As Exception
                        DGV_schiene.Rows.RemoveAt(current_row)

                    End Try
                Case Objektarten.Schall_03_2012

                    ' Schall 03-2012 sources take the same steps into DGV_s03 and set Schall03_12.
                    Dim shp As TGIS_LayerSHP = CType(Form1.GIS.Get(Layername), TGIS_LayerSHP)
                    Dim lshape As TGIS_Shape = CType(shp, TGIS_LayerVector).FindFirst(CType(shp, TGIS_LayerAbstract).Extent, LayerV.LayerListe.Item(Layername).GetFeldName("UID") & "='" & EmissTabListe.Item(irow).Shp_UID & "'")
                    LayerV.LayerListe.Item(Layername).GetAttribute()
                    Dim current_row As Integer = DGV_s03.Rows.Add()
                    Schall03_12 = True
                    Try
                        For Each item As KeyValuePair(Of String, dBFeld) In LayerV.LayerListe.Item(Layername).FeldZuordnung
                            If DGV_s03.Columns.Contains(item.Key) Then
                                DGV_s03.Item(item.Key, current_row).Value = lshape.GetField(item.Value.Feldname)
                            End If
                        Next
                    Catch ex As Exception
                        DGV_s03.Rows.RemoveAt(current_row)

                    End Try
            End Select

        Next
        ' The emission file is the visible grid DataGridView1 as shown, with a header row and
        ' commas as separators, like every file written here.
        Rechenkern.RKern.ExportDGVToCSV(Variantname & "\" & "emission" & ".csv", DataGridView1, True, ",")
        Rechenkern.RKern.ExportDGVToCSV(Variantname & "\" & "park_" & ".csv", DGV_park, True, ",")
        Rechenkern.RKern.ExportDGVToCSV(Variantname & "\" & "road_" & ".csv", DGV_strasse, True, ",")
        ' Park and road files are written even when no source of that type exists, rail files only
        ' when at least one rail source was found. Schall 03-2012 sources beside Schall 03 ones get
        ' their own names rail_2012_category.csv and rail_2012_.csv.
        If Schall_2012 = True Then
            ' The category form is made invisible before Show, so it loads without appearing; it
            ' then exports only its selected rows and is closed.
            Zug_Kategorie_Tabelle.Visible = False
            Zug_Kategorie_Tabelle.Show()
            Zug_Kategorie_Tabelle.ExportDGVToCSV_only_SelectedRows(Variantname & "\" & "rail_category" & ".csv", True, ",")
            Zug_Kategorie_Tabelle.Visible = True
            Zug_Kategorie_Tabelle.Close()
            Rechenkern.RKern.ExportDGVToCSV(Variantname & "\" & "rail_" & ".csv", DGV_schiene, True, ",")
        End If
        If Schall03_12 = True Then
            ' When only Schall 03-2012 sources exist, Rail is rail_ and the files take the plain
            ' names rail_category.csv and rail_.csv.
            Dim Rail As String = If(Schall_2012, "rail_2012_", "rail_")
            Zug_Kategorie_Tabelle_Schall03_12.Visible = False
            Zug_Kategorie_Tabelle_Schall03_12.Show()
            Zug_Kategorie_Tabelle_Schall03_12.ExportDGVToCSV_only_SelectedRows(Variantname & "\" & Rail & "category" & ".csv", True, ",")
            Zug_Kategorie_Tabelle_Schall03_12.Visible = True
            Zug_Kategorie_Tabelle_Schall03_12.Close()
            Rechenkern.RKern.ExportDGVToCSV(Variantname & "\" & Rail & ".csv", DGV_s03, True, ",")
        End If

        ' Each receiver entry is selected in turn and DataGridView2 is written once per entry,
        ' into recv_ plus the cleaned entry text; three entries give three files.
        For index As Integer = 0 To Cmb_IPs.Items.Count - 1
            Cmb_IPs.SelectedIndex = index
            If Not IsNothing(DataGridView2) Then
                Rechenkern.RKern.ExportDGVToCSV(Variantname & "\" & "recv_" & (Funktionen.CleanFilename(Cmb_IPs.Items(index).ToString, "")) & ".csv", DataGridView2, True, ",")
            End If
        Next

        '' -----------------------------------------------------------------------'
        '' Emission Spek and Reflexion SPEK
        '' -----------------------------------------------------------------------'
        Dim used_Emis_Spek As Dictionary(Of String, String) = New Dictionary(Of String, String)
        Dim used_R_Emis_Spek As Dictionary(Of String, String) = New Dictionary(Of String, String)
        ' The dictionaries act as sets of the spectrum IDs used in the emission grid. DBNull and
        ' Nothing cell values are skipped.
        For Each reihe As DataGridViewRow In DataGridView1.Rows
            If Not IsDBNull(reihe.Cells("EmissID").Value) Then
                Dim s As String = CStr(reihe.Cells("EmissID").Value)
                If Not IsNothing(s) Then
                    ' Duplicates are added once; rows with EmissID A, A, B give the keys A and B.
                    If Not used_Emis_Spek.ContainsKey(s) Then
                        used_Emis_Spek.Add(s, s)
                    End If
                End If
            End If
            If Not IsDBNull(reihe.Cells("R_ID").Value) Then
                Dim s As String = CStr(reihe.Cells("R_ID").Value)
                If Not IsNothing(s) Then
                    If Not used_R_Emis_Spek.ContainsKey(s) Then
                        used_R_Emis_Spek.Add(s, s)
                    End If
                End If
            End If
        Next
        SpektrenForm.Visible = False

        SpektrenForm.Show()

        ' Only the spectra used by the exported sources are selected, so spec.csv holds just those
        ' rows. spec_rw.csv is built the same way from the R_ID values.
        SpektrenForm.SelectAllUsedSpektrums(used_Emis_Spek)
        SpektrenForm.ExportDGVToCSV_only_SelectedRows(Variantname & "\" & "spec" & ".csv", True, ",")

        SpektrenForm.Visible = True
        SpektrenForm.Close()

        used_Emis_Spek = Nothing

        RSpektrenForm.Visible = False

        RSpektrenForm.Show()

        RSpektrenForm.SelectAllUsedSpektrums(used_R_Emis_Spek)
        RSpektrenForm.ExportDGVToCSV_only_SelectedRows(Variantname & "\" & "spec_rw" & ".csv", True, ",")

        RSpektrenForm.Visible = True
        RSpektrenForm.Close()

        used_R_Emis_Spek = Nothing

    End Sub

    Private Sub ToolStripButton10_Click(sender As System.Object, e As System.EventArgs) Handles ToolStripButton10.Click
        ' The grid is chosen by the name of the selected tab page; any tab other than these three
        ' copies nothing.
        Dim tabname As String = TabControl1.SelectedTab.Name
        If tabname = "TabPage1" Then
            Rechenkern.RKern.CopyDGVToClipboard(DataGridView1, False)
        ElseIf tabname = "TabPage2" Then
            Rechenkern.RKern.CopyDGVToClipboard(DataGridView2, False)
        ElseIf tabname = "TabPage3" Then
            Rechenkern.RKern.CopyDGVToClipboard(DataGridView3, False)
        End If
    End Sub

End Class
