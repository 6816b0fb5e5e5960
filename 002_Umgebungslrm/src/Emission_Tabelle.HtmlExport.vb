' Event handlers for the form that holds an emission table: HTML export, bulk insertion of
' sources, calculation start, tooltips and saving or loading grid layouts. The HTML export builds
' one page from several parts: the emission grid, three temporary grids filled from shapefile
' attributes for each source type, the spectrum grids of two helper forms, the summary grid and
' one table per receiver point. The insert handlers walk the shapes of source layers and pass each
' UID to InsertShapeData while Ignore_Event_Flag is set. Both calculation handlers check the main
' licence, refresh and save the active table and create a new RKern before the single-point or
' grid run starts. The layout buttons store and restore the column setup of DataGridView1,
' DataGridView2 and DataGridView3 as XML through DataGridViewHelper.
Imports TatukGIS.NDK

Partial Public Class Emission_Tabelle
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The page is written in a fixed order: emission grid, attribute tables by type, spectra,
    ''' sound-insulation spectra, summary, then one section per receiver. The links written near the
    ''' top point to the ids Spektren, RSpektren and Results, which are set further down, so a
    ''' renamed id needs its link renamed as well.
    ''' </summary>
    Private Sub ExportToHtmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportToHtmlToolStripMenuItem.Click
        Dim SaveFileDialog As New SaveFileDialog()
        ' Before a project is loaded, ProjectPath can be Nothing, and the dialog then opens in its
        ' own default folder.
        If Not IsNothing(ProjSetup.General.ProjectPath) Then
            SaveFileDialog.InitialDirectory = ProjSetup.General.ProjectPath
        End If
        SaveFileDialog.Filter = "*.html|*.html"
        SaveFileDialog.FilterIndex = 1
        SaveFileDialog.RestoreDirectory = True

        If SaveFileDialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Dim Pfad As String = SaveFileDialog.FileName
            Dim DataGridView_ADD_P As DataGridView
            Dim DataGridView_ADD_L As DataGridView
            Dim DataGridView_ADD_S As DataGridView
            ' The StreamWriter replaces any existing file at that path, and Using disposes it even
            ' when a later step throws.
            Using Datei As New System.IO.StreamWriter(Pfad)
            Datei.WriteLine("<html>")
            Datei.WriteLine("<head>")
            Datei.WriteLine("<meta http-equiv=""content-type""content=""text/html; charset=UTF-8"">")
            Datei.WriteLine("<title>Export</title>")
            Datei.WriteLine("</head>")
            Datei.WriteLine("<body>")

            ' activTabName is also the key used below to fetch the source list, so the heading and
            ' the table contents refer to the same table.
            Datei.WriteLine("<h2>Berechnungsergebnisse: " & activTabName & "</h2>")

            Datei.Write("<a href=""#Spektren"" ><h3>" & "Spektren" & "</h3></a>")
            Datei.Write("<a href=""#RSpektren"" ><h3>" & "Schalldämm-Spektren" & "</h3></a>")
            Datei.Write("<a href=""#Results"" ><h2>" & "Ergebnisse" & "</h2></a>")

            Datei.WriteLine("<h2>Emission:</h2>")
            Funktionen.WriteHtml_Table(Datei, "", DataGridView1, False)

            Dim Nr As Integer

            DataGridView_ADD_P = New DataGridView()
            ' Each loop stops at Length - 3, so the last two names of each field array get no
            ' column. For example, a 10-entry array gives columns for entries 0 through 7. Mapped
            ' fields without a column are skipped when the rows are filled.
            For Nr = 0 To LayerVerwaltung.dBFelder.Parkplatz.Length - 3
                DataGridView_ADD_P.Columns.Add(LayerVerwaltung.dBFelder.Parkplatz(Nr), LayerVerwaltung.dBFelder.Parkplatz(Nr))
            Next

            DataGridView_ADD_L = New DataGridView()
            For Nr = 0 To LayerVerwaltung.dBFelder.Strasse.Length - 3
                DataGridView_ADD_L.Columns.Add(LayerVerwaltung.dBFelder.Strasse(Nr), LayerVerwaltung.dBFelder.Strasse(Nr))
            Next

            DataGridView_ADD_S = New DataGridView()
            For Nr = 0 To LayerVerwaltung.dBFelder.Schiene.Length - 3
                DataGridView_ADD_S.Columns.Add(LayerVerwaltung.dBFelder.Schiene(Nr), LayerVerwaltung.dBFelder.Schiene(Nr))
            Next


            ' Each entry gives the layer name and shape UID of one source in the active table, and
            ' the loop below adds one row per entry to the grid for its object type.
            Dim EmissList As List(Of EmissionsTabellen.QuellenID) = EmissionsTabellenListe(activTabName)

            For i = 0 To EmissList.Count - 1
                Dim LayerName As String = EmissList(i).LayerName
                Dim Shp As TGIS_Shape

                ' Entries whose layer has another object type fall through every case and add no
                ' row to any grid.
                Select Case LayerV(LayerName)
                    Case Objektarten.Parkplatz
                        Dim Layer As TGIS_LayerSHP = Form1.GIS.Get(LayerName)
                        ' The shape is searched for over the whole layer extent with a filter of
                        ' the form UIDfield='uid', and the first match is used.
                        Shp = Layer.FindFirst(Layer.Extent, LayerV.LayerListe(LayerName).GetFeldName("UID") & "='" & EmissList(i).Shp_UID & "'")

                        LayerV.LayerListe(LayerName).GetAttribute()

                        ' The row is added before any value is read. If Shp is Nothing or a field
                        ' read throws, the empty Catch keeps the row with only the cells filled so
                        ' far.
                        Dim NewRowIndex As Integer = DataGridView_ADD_P.Rows.Add()

                        Try
                            For Each Spalte In LayerV.LayerListe(LayerName).FeldZuordnung
                                If DataGridView_ADD_P.Columns.Contains(Spalte.Key) Then
                                    DataGridView_ADD_P(Spalte.Key, NewRowIndex).Value = Shp.GetField(Spalte.Value.Feldname)
                                End If
                            Next
                        Catch ex As Exception
                        End Try

                    ' Same steps as the parking branch, but the row goes into the street grid.
                    Case Objektarten.Strasse
                        Dim Layer As TGIS_LayerSHP = Form1.GIS.Get(LayerName)
                        Shp = Layer.FindFirst(Layer.Extent, LayerV.LayerListe(LayerName).GetFeldName("UID") & "='" & EmissList(i).Shp_UID & "'")

                        LayerV.LayerListe(LayerName).GetAttribute()

                        Dim NewRowIndex As Integer = DataGridView_ADD_L.Rows.Add()

                        Try
                            For Each Spalte In LayerV.LayerListe(LayerName).FeldZuordnung
                                If DataGridView_ADD_L.Columns.Contains(Spalte.Key) Then
                                    DataGridView_ADD_L(Spalte.Key, NewRowIndex).Value = Shp.GetField(Spalte.Value.Feldname)
                                End If
                            Next
                        Catch ex As Exception
                        End Try

                    ' Same steps as the parking branch, but the row goes into the rail grid.
                    Case Objektarten.Schiene

                        Dim Layer As TGIS_LayerSHP = Form1.GIS.Get(LayerName)
                        Shp = Layer.FindFirst(Layer.Extent, LayerV.LayerListe(LayerName).GetFeldName("UID") & "='" & EmissList(i).Shp_UID & "'")

                        LayerV.LayerListe(LayerName).GetAttribute()

                        Dim NewRowIndex As Integer = DataGridView_ADD_S.Rows.Add()

                        Try
                            For Each Spalte In LayerV.LayerListe(LayerName).FeldZuordnung
                                If DataGridView_ADD_S.Columns.Contains(Spalte.Key) Then
                                    DataGridView_ADD_S(Spalte.Key, NewRowIndex).Value = Shp.GetField(Spalte.Value.Feldname)
                                End If
                            Next
                        Catch ex As Exception
                        End Try

                End Select
            Next
            Datei.WriteLine("<br>")
            ' A heading and a table are written only for a type that received rows, while the
            ' separators after it are always written.
            If DataGridView_ADD_P.Rows.Count > 0 Then
                Datei.WriteLine("<h2>Emission Parkplatz:</h2>")
                Funktionen.WriteHtml_Table(Datei, "", DataGridView_ADD_P, False)
            End If
            Datei.WriteLine("<hr>")
            Datei.WriteLine("<br>")
            If DataGridView_ADD_L.Rows.Count > 0 Then
                Datei.WriteLine("<h2>Emission Strasse:</h2>")
                Funktionen.WriteHtml_Table(Datei, "", DataGridView_ADD_L, False)
            End If
            Datei.WriteLine("<hr>")
            Datei.WriteLine("<br>")
            If DataGridView_ADD_S.Rows.Count > 0 Then
                Datei.WriteLine("<h2>Emission Schiene:</h2>")
                Funktionen.WriteHtml_Table(Datei, "", DataGridView_ADD_S, False)
            End If


            Datei.WriteLine("<hr>")
            Datei.WriteLine("<br>")

            ' The spectrum form is shown and SelectAllUsedSpektrums is called before its
            ' DataGridView1 is written, and the form is closed once the table is in the file.
            SpektrenForm.Visible = False
            SpektrenForm.Show()
            SpektrenForm.SelectAllUsedSpektrums()
            Datei.WriteLine("<hr>")
            Datei.WriteLine("<h3 id=""Spektren"">Spektren</h3>")
            Funktionen.WriteHtml_Table(Datei, "", SpektrenForm.DataGridView1, True)
            SpektrenForm.Visible = True
            SpektrenForm.Close()
            Datei.WriteLine("<br>")

            ' The sound-insulation spectra are exported the same way, through RSpektrenForm and
            ' its own grid.
            RSpektrenForm.Visible = False
            RSpektrenForm.Show()
            RSpektrenForm.SelectAllUsedRSpektrums()
            Datei.WriteLine("<hr>")
            Datei.WriteLine("<h3 id=""RSpektren"">Schalldämm-Spektren</h3>")

            Funktionen.WriteHtml_Table(Datei, "", RSpektrenForm.DataGridView1, True)
            RSpektrenForm.Visible = True
            RSpektrenForm.Close()

            ' The receiver names are copied from the combo box and sorted with the default string
            ' comparison, so the link list and the sections appear in the same order.
            Dim IPs As New List(Of String)
            For i = 0 To Cmb_IPs.Items.Count - 1
                IPs.Add(Cmb_IPs.Items(i))
            Next

            IPs.Sort()
            Datei.WriteLine("<h2 id=""Results"">Immissionsorte:</h2>")

            Funktionen.WriteHtml_Table(Datei, "", DataGridView3, False)
            Datei.WriteLine("<br>")

            For Each Ip In IPs
                ' Each name serves both as link text and as the target id of its section below, so
                ' the link and the section heading must stay in step.
                Datei.Write("<a href=""#" & Ip & """ ><h3>" & Ip & "</h3></a>")
            Next

            For Each IP In IPs
                ' The table written for each receiver is DataGridView2 as it stands after
                ' SelectedItem is set, so every section depends on that selection updating the
                ' grid.
                Cmb_IPs.SelectedItem = IP
                Dim DgView As DataGridView = DataGridView2
                Datei.WriteLine("<hr>")
                Datei.WriteLine("<h3 id=""" & IP & """>" & IP & "</h3>")
                If Not IsNothing(DgView) Then
                    Funktionen.WriteHtml_Table(Datei, "", DgView, False)
                End If
                Datei.WriteLine("<br>")
            Next

            Datei.WriteLine("</body>")
            Datei.WriteLine("</html>")
            Datei.Close()
            End Using
            ' The finished page is opened with the program the system assigns to .html files, and
            ' a failure to start one is ignored because the file is already written.
            Try
                System.Diagnostics.Process.Start(Pfad)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Inserts every shape of the active map layer at ContextMenu_RowIndex, but only when
    ''' Check_UID_Field passes and the layer is marked as a source layer. An error shows a message,
    ''' and Finally clears the flag in every case.
    ''' </summary>
    Private Sub InsertAllSourcesFromActiveLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertAllSourcesFromActiveLayerToolStripMenuItem.Click
        Dim vectorLayer As TGIS_LayerVector
        Try
            vectorLayer = Form1.GIS.Get(Form1.ALayerName)
            Ignore_Event_Flag = True
            If Check_UID_Field(vectorLayer) Then
                If LayerV.LayerListe(Form1.ALayerName).Get_ist_QuellenLayer Then
                    ' An empty filter over the full extent means the loop visits every shape of
                    ' the layer.
                    For Each shape As TGIS_Shape In vectorLayer.Loop(vectorLayer.Extent, "", Nothing, "", True)
                        InsertShapeData(vectorLayer.Name, shape.Uid, ContextMenu_RowIndex, False, "")
                    Next
                End If
            End If
            Ignore_Event_Flag = False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
            Ignore_Event_Flag = False
        End Try
    End Sub

    Private Sub InsertAllSourcesToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertAllSourcesToolStripMenuItem.Click
        Dim vectorLayer As TGIS_LayerVector
        ' Runs the same insert for every source layer, setting and clearing the flag once per
        ' layer. There is no Catch here, so an exception from one layer ends the whole loop.
        Try
        ' Each layer name returned here is checked again below with Check_UID_Field and
        ' Get_ist_QuellenLayer before its shapes are inserted.
        For Each LayerName As String In LayerV.GetListofQuellenLayer(True)
            vectorLayer = Form1.GIS.Get(LayerName)
            Ignore_Event_Flag = True
            If Check_UID_Field(vectorLayer) Then
                If LayerV.LayerListe(LayerName).Get_ist_QuellenLayer Then
                    For Each shape As TGIS_Shape In vectorLayer.Loop(vectorLayer.Extent, "", Nothing, "", True)
                        InsertShapeData(vectorLayer.Name, shape.Uid, ContextMenu_RowIndex, False, "")
                    Next
                End If
            End If
            Ignore_Event_Flag = False
        Next
        Finally
            Ignore_Event_Flag = False
        End Try
    End Sub

    ''' <summary>
    ''' Supplies tooltips for the EmissID and R_ID columns by looking the cell value up in Spek_dB
    ''' or RSpek_dB. Header cells carry index -1 and are excluded.
    ''' </summary>
    Private Sub DataGridView1_CellToolTipTextNeeded(sender As Object, e As DataGridViewCellToolTipTextNeededEventArgs) Handles DataGridView1.CellToolTipTextNeeded
        If e.ColumnIndex > -1 And e.RowIndex > -1 Then
            Dim ColName As String = DataGridView1.Columns(e.ColumnIndex).Name
            Select Case ColName
                Case "EmissID"
                    ' Only DBNull is screened out here, and an ID with no matching spectrum leaves
                    ' the tooltip empty.
                    If Not IsDBNull(DataGridView1.Rows(e.RowIndex).Cells("EmissID").Value) Then
                        Dim Spek_ID As String = DataGridView1.Rows(e.RowIndex).Cells("EmissID").Value
                        Dim Spek As SpekternClass.Spektrum = Spek_dB.FindSpektrumByID(Spek_ID)
                        If Not IsNothing(Spek) Then
                            ' For example, a spectrum with the comment "Pump" and an emission of
                            ' 85 shows "Name: Pump / Sum: 85".
                            e.ToolTipText = "Name: " & Spek.Kommentar & " / Sum: " & Spek.Emission
                        End If
                    End If
                Case "R_ID"
                    If Not IsDBNull(DataGridView1.Rows(e.RowIndex).Cells("R_ID").Value) Then
                        Dim Spek_ID As String = DataGridView1.Rows(e.RowIndex).Cells("R_ID").Value
                        Dim Spek As RSpekternClass.RSpektrum = RSpek_dB.FindSpektrumByID(Spek_ID)
                        If Not IsNothing(Spek) Then
                            e.ToolTipText = "Name: " & Spek.Kommentar
                        End If
                    End If
            End Select
        End If
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' When the second tab is opened, DataGridView2 scrolls to the row shown first in
        ' DataGridView1. For example, if row 12 is first and DataGridView2 has 40 rows, it scrolls
        ' to 12. With 10 rows, or with fewer than two, nothing changes.
        If TabControl1.SelectedIndex = 1 AndAlso DataGridView2.RowCount > 1 AndAlso DataGridView1.FirstDisplayedScrollingRowIndex >= 0 AndAlso DataGridView1.FirstDisplayedScrollingRowIndex < DataGridView2.RowCount Then
            DataGridView2.FirstDisplayedScrollingRowIndex = DataGridView1.FirstDisplayedScrollingRowIndex
        End If
    End Sub

    Private Sub TabControl1_TabIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.TabIndexChanged

    End Sub

    Private Sub ToolStripButton9_ButtonClick(sender As Object, e As EventArgs) Handles ToolStripButton9.ButtonClick

    End Sub

    ''' <summary>
    ''' Single-point run: it checks the licence, writes CalcXML.xml from DataGridView1, then lets
    ''' RKern load and compute it, write its message log and return result files that are loaded and
    ''' shown here. With tiles turned on, nothing happens after the setup steps.
    ''' </summary>
    Private Sub SinglePointToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SinglePointToolStripMenuItem.Click
        Dim msg As String

        Dim Lizenze As New Rechenkern.Modul_Validation("/MAPANDGIS")
        If Lizenze.get_Modul_Status("Hauptlizenz") = Rechenkern.Modul.Status.Voll_Version Then

            refresh_Table()

            ProjSetup.General.CalcArt = "1/Einzelpunkt"

            Save_Actual_DataTable_to_Tables()


            RKern = New Rechenkern.RKern(Nothing)

            Dim Rect As TGIS_Extent

            ' The result file names below are built from this grid name, so it must equal the
            ' active table name before they are composed.
            DataGridView1.Name = activTabName  'To be sure...

            ' These two suffixes complete the result paths. For example, project "P1" and table
            ' "T" give P1_T.xml and P1_T_Sum.xml in the results folder.
            ProjSetup.General.ResultsTableName = ".xml"
            ProjSetup.General.SumResultsTableName = "_Sum.xml"

            My.Application.DoEvents()


            If ProjSetup.Kacheln.UseTiles = False Then
                ' Any previous result window is closed and released before a new run starts.
                If Not IsNothing(EinzelPunkt_Erg_Form) Then
                    EinzelPunkt_Erg_Form.Close()
                    EinzelPunkt_Erg_Form = Nothing
                End If
                ' Kachel stays Nothing because this branch runs only when tiles are off.
                Dim Kachel As Rechenkern.RKern.Kachel = Nothing
                Call Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Me.DataGridView1, Rect, False, Kachel)

                Call RKern.ParaEinstellung()
                ' If loading fails, the receiver list is cleared and ErgTab is reset so that no
                ' earlier results remain on display, and the method returns before any results are
                ' loaded.
                If RKern.Load_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", False, Nothing) = True Then
                    Call RKern.SAOSBerechnung()
                    Call RKern.KalkEnde()
                    Call RKern.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
                Else
                    MsgBox("Error in the calculation-file Calc_XML.xml!", MsgBoxStyle.Critical)
                    Me.Cmb_IPs.Items.Clear()
                    ErgTab = Nothing
                    Exit Sub
                End If

                msg = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_" & DataGridView1.Name & ProjSetup.General.ResultsTableName
                LoadResults(msg)
                msg = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_" & DataGridView1.Name & ProjSetup.General.SumResultsTableName

                LoadSumResults(msg)

                ShowErgTab()

            End If

        Else
            MsgBox("Invalid Lizenze!", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Grid run: it uses the same licence check and setup as the single-point run with CalcArt
    ''' "3/Raster", but hands the calculation to the BerechnungsInfo form and loads no results
    ''' itself.
    ''' </summary>
    Private Sub GridToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GridToolStripMenuItem.Click

        Dim Lizenze As New Rechenkern.Modul_Validation("/MAPANDGIS")
        If Lizenze.get_Modul_Status("Hauptlizenz") = Rechenkern.Modul.Status.Voll_Version Then

            refresh_Table()

            ProjSetup.General.CalcArt = "3/Raster"

            Save_Actual_DataTable_to_Tables()

            RKern = New Rechenkern.RKern(Nothing)

            My.Application.DoEvents()

            If ProjSetup.Kacheln.UseTiles = False Then
                DataGridView1.Name = activTabName

                BerechnungsInfo.Show()
                BerechnungsInfo.initCalculation_Emiss_Tab("3/Raster", Me.DataGridView1)

            End If
        Else
            MsgBox("Invalid Lizenze!", MsgBoxStyle.Critical)
        End If


    End Sub

    ''' <summary>
    ''' This handler has no Handles clause, and Button1's clicks go to Button1_Click_1.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs)

    End Sub


    ''' <summary>
    ''' Buttons 2, 3 and 4 load, save and edit the column layout of DataGridView1, Buttons 6, 7 and
    ''' 5 do the same for DataGridView2, and Buttons 8, 9 and 1 do it for DataGridView3. Each file
    ''' dialog starts in the user's application data folder with a default file name for its grid.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim loadSourceFile As New OpenFileDialog()

        loadSourceFile.Filter = "XML|*.xml"

        loadSourceFile.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        loadSourceFile.FileName = "Emission_Table_Settings-Emission.xml"

        If (loadSourceFile.ShowDialog = System.Windows.Forms.DialogResult.OK) Then

            DataGridViewHelper.LoadConfiguration(Me.DataGridView1, loadSourceFile.FileName)

        End If

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        DataGridViewHelper.ShowConfigurationWindow(Me.DataGridView1)
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim saveSourceFile As New SaveFileDialog()

        saveSourceFile.Filter = "XML|*.xml"

        saveSourceFile.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        saveSourceFile.FileName = "Emission_Table_Settings-Emission.xml"

        If (saveSourceFile.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            DataGridViewHelper.SaveConfiguration(Me.DataGridView1, saveSourceFile.FileName)

        End If
    End Sub


    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        DataGridViewHelper.ShowConfigurationWindow(Me.DataGridView2)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim loadSourceFile As New OpenFileDialog()

        loadSourceFile.Filter = "XML|*.xml"

        loadSourceFile.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData

        loadSourceFile.FileName = "Emission_Table_Settings-Immission.xml"
        If (loadSourceFile.ShowDialog = System.Windows.Forms.DialogResult.OK) Then


            DataGridViewHelper.LoadConfiguration(Me.DataGridView2, loadSourceFile.FileName)


        End If
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim saveSourceFile As New SaveFileDialog()

        saveSourceFile.Filter = "XML|*.xml"

        saveSourceFile.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        saveSourceFile.FileName = "Emission_Table_Settings-Immission.xml"

        If (saveSourceFile.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            DataGridViewHelper.SaveConfiguration(Me.DataGridView2, saveSourceFile.FileName)

        End If
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        DataGridViewHelper.ShowConfigurationWindow(Me.DataGridView3)
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim loadSourceFile As New OpenFileDialog()

        loadSourceFile.Filter = "XML|*.xml"

        loadSourceFile.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        loadSourceFile.FileName = "Emission_Table_Settings-Sum.xml"

        If (loadSourceFile.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            DataGridViewHelper.LoadConfiguration(Me.DataGridView3, loadSourceFile.FileName)
        End If
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Dim saveSourceFile As New SaveFileDialog()

        saveSourceFile.Filter = "XML|*.xml"

        saveSourceFile.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        saveSourceFile.FileName = "Emission_Table_Settings-Sum.xml"

        If (saveSourceFile.ShowDialog = System.Windows.Forms.DialogResult.OK) Then
            DataGridViewHelper.SaveConfiguration(Me.DataGridView3, saveSourceFile.FileName)
        End If
    End Sub


    ''' <summary>
    ''' The CSV export is handed to Export_Variant_TablesTo_CSV, which writes the variant tables.
    ''' </summary>
    Private Sub CsvExportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CsvExportToolStripMenuItem.Click
        Export_Variant_TablesTo_CSV()
    End Sub

End Class
