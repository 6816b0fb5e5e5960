' Exports the open project's source layers and spectra in three ways, each started from a menu of
' the main form: as tab-separated text on the clipboard plus two CSV files, as Word documents, or
' as a single HTML page with a contents list. All three go through the layers returned by
' LayerV.GetListofQuellenLayer(True) and then through the spectrum and insulation spectrum tables.
' The Word and HTML exports also add the single-point results. The clipboard export makes a first
' pass over all shapes that gives each distinct spectrum name a number, and the layer tables
' written afterwards show those numbers instead of the names. The Word and HTML exports read their
' data from the grids of SpektrenForm, RSpektrenForm and EinzelPunkt_Erg_Form, and they close
' those forms again afterwards.
#Region "Imports"

Imports System
Imports System.IO
Imports System.Collections.Generic

Imports System.Drawing
Imports System.Windows.Forms

Imports System.Xml.Serialization

Imports TatukGIS.NDK

Imports Rechenkern
Imports System.Text
Imports System.Diagnostics

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Ergebnistabelle kopieren"

    Private Sub ExportCalcTabelsToClipboardToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportCalcTabelsToClipboardToolStripMenuItem.Click
        ' Without a project name nothing is exported, not even the CSV files in the results
        ' folder.
        If IsNothing(ProjSetup.General.ProjectName) Then Exit Sub

        Dim Line As String

        Dim myList As List(Of String)
        Dim InlayerV As TGIS_LayerVector

        ' Maps each distinct spectrum name to a running number stored as a string, and
        ' RSpektrenList does the same for insulation spectra. Both passes below must see the same
        ' layers and shapes, because the second pass looks names up here.
        Dim SpektrenList As New Dictionary(Of String, String)
        Dim RSpektrenList As New Dictionary(Of String, String)

        myList = New List(Of String)
        myList = LayerV.GetListofQuellenLayer(True)

        Dim spektrId As String = ""
        Dim rSpektrId As String = ""
        ' The first pass collects every spectrum and insulation name used by any shape in any
        ' source layer.
        For Each QuellenLayer As String In myList
            InlayerV = GIS.Get(QuellenLayer)

            If IsNothing(InlayerV) Then Continue For
            ' GetFeldName turns the logical keys into the layer's real column names, and an empty
            ' result means the layer has no such column.
            spektrId = LayerV.LayerListe(QuellenLayer).GetFeldName("SPECT_ID")
            rSpektrId = LayerV.LayerListe(QuellenLayer).GetFeldName("R_ID")
            ' A layer with neither a spectrum nor an insulation field adds nothing here, but it
            ' still gets its own table in the loop below.
            If spektrId = "" AndAlso rSpektrId = "" Then Continue For

            ' Numbering carries on across layers because it starts from the current dictionary
            ' size. If the first layer yields A and B (1, 2), a second layer holding B and C only
            ' adds C, as 3.
            Dim SpektID As Integer = SpektrenList.Count + 1
            Dim RSpektID As Integer = RSpektrenList.Count + 1

            ' Searching the whole extent with no filter visits every shape, and FindNext continues
            ' that search until it returns Nothing.
            Dim shp As TGIS_Shape = InlayerV.FindFirst(InlayerV.Extent, "", Nothing, "", True)
            Dim SpektName As String

            While Not (shp Is Nothing)

                SpektName = shp.GetField(spektrId)
                ' An empty spectrum field is skipped like an empty insulation field below.
                If SpektName <> "" Then
                    If Not SpektrenList.ContainsKey(SpektName) Then
                        SpektrenList.Add(SpektName, SpektID.ToString)
                        SpektID += 1
                    End If
                End If


                Dim RSpektName As String
                RSpektName = shp.GetField(rSpektrId)
                If RSpektName <> "" Then
                    If Not RSpektrenList.ContainsKey(RSpektName) Then
                        RSpektrenList.Add(RSpektName, RSpektID.ToString)
                        RSpektID += 1
                    End If
                End If


                shp = InlayerV.FindNext()
            End While

        Next

        ' sb builds the whole clipboard text: both spectrum tables with titles, then one table per
        ' layer. The CSV files get the same rows without the titles.
        Dim sb As StringBuilder = New StringBuilder()

        Dim HashlistID As Integer = 1
        ' The file is overwritten on each export. Despite its extension its columns are
        ' tab-separated: band values 63 to 8000, the summed emission and the UID.
        Using Spektrum As New System.IO.StreamWriter(ProjSetup.General.PathToResultsFolder & "\Spektren.csv")

            sb.Append(Environment.NewLine)
            sb.Append("Spektren:")
            sb.Append(Environment.NewLine)
            Line = "Zeile" & vbTab & "Kommentar" & vbTab & "63" & vbTab & "125" & vbTab & "250" & vbTab & "500" & vbTab & "1000" & vbTab & "2000" & vbTab & "4000" & vbTab & "8000" & vbTab & "Sum" & vbTab & "UID"
            sb.Append(Line)
            sb.Append(Environment.NewLine)
            Spektrum.WriteLine(Line)
            ' Only this file has an empty line after its header, and the clipboard text has none.
            Spektrum.WriteLine()

            ' The hash list turns a spectrum name into its index in SpektrenBL. It is built before
            ' the lookups and cleared once the file is closed.
            Spek_dB.InitHashList()
            ' Zeile counts rows in the dictionary's enumeration order, while the layer tables
            ' refer to spectra by the numbers stored as dictionary values.
            For Each ListItem As KeyValuePair(Of String, String) In SpektrenList
                Dim spek As SpekternClass.Spektrum = Spek_dB.SpektrenBL(Spek_dB.Hashlist(ListItem.Key))
                ' The Sum column reads Emission, so calcEmission runs first on each spectrum. The
                ' insulation table has no sum and skips this step.
                spek.calcEmission()

                Line = HashlistID.ToString & vbTab & spek.Kommentar & vbTab & spek.S63 & vbTab & spek.S125 & vbTab &
                       spek.S250 & vbTab & spek.S500 & vbTab & spek.S1000 & vbTab & spek.S2000 & vbTab & spek.S4000 & vbTab &
                       spek.S8000 & vbTab & spek.Emission & vbTab & spek.UID

                sb.Append(Line)
                sb.Append(Environment.NewLine)


                Spektrum.WriteLine(Line)
                HashlistID += 1
            Next
        End Using
        Spek_dB.ClearHashlist()


        ' The insulation spectra go into a second file with the same layout minus the Sum column.
        Using rSpektrum As New System.IO.StreamWriter(ProjSetup.General.PathToResultsFolder & "\Schalldämmspektren.csv")
            sb.Append(Environment.NewLine)
            sb.Append("Schalldämmspektren:")
            sb.Append(Environment.NewLine)
            Line = "Zeile" &
                vbTab & "Kommentar" &
                vbTab & "63" &
                vbTab & "125" &
                vbTab & "250" &
                vbTab & "500" &
                vbTab & "1000" &
                vbTab & "2000" &
                vbTab & "4000" &
                vbTab & "8000" &
                vbTab & "UID"
            sb.Append(Line)
            sb.Append(Environment.NewLine)
            rSpektrum.WriteLine(Line)

            RSpek_dB.InitHashList()
            ' Row numbers restart at 1 here, just as RSpektrenList numbers its names separately
            ' from SpektrenList.
            HashlistID = 1
            For Each ListItem As KeyValuePair(Of String, String) In RSpektrenList
                Dim Rspek As RSpekternClass.RSpektrum = RSpek_dB.RSpektrenBL(RSpek_dB.Hashlist(ListItem.Key))

                Line = HashlistID.ToString() &
                       vbTab & Rspek.Kommentar &
                       vbTab & Rspek.S63 &
                       vbTab & Rspek.S125 &
                       vbTab & Rspek.S250 &
                       vbTab & Rspek.S500 &
                       vbTab & Rspek.S1000 &
                       vbTab & Rspek.S2000 &
                       vbTab & Rspek.S4000 &
                       vbTab & Rspek.S8000 &
                       vbTab & Rspek.UID

                sb.Append(Line)
                sb.Append(Environment.NewLine)

                rSpektrum.WriteLine(Line)
                HashlistID += 1
            Next
        End Using


        ' The second pass writes one block per source layer, including layers skipped above for
        ' having neither field. Each block is a header of all column names, then one line per
        ' shape, with every cell followed by a tab.
        For Each QuellenLayer As String In myList
            InlayerV = GIS.Get(QuellenLayer)

            If IsNothing(InlayerV) Then Continue For

            sb.Append(Environment.NewLine)
            sb.Append("Layer: " & InlayerV.Name)
            sb.Append(Environment.NewLine)
            For k As Integer = 0 To InlayerV.Fields.Count - 1
                sb.Append(InlayerV.FieldInfo(k).NewName)
                sb.Append(vbTab)
            Next
            sb.Append(Environment.NewLine)

            spektrId = LayerV.LayerListe(QuellenLayer).GetFeldName("SPECT_ID")
            rSpektrId = LayerV.LayerListe(QuellenLayer).GetFeldName("R_ID")

            Dim shp As TGIS_Shape = InlayerV.FindFirst(InlayerV.Extent, "", Nothing, "", True)
            While Not (shp Is Nothing)

                For j As Integer = 0 To InlayerV.Fields.Count - 1

                    ' The spectrum column shows the first-pass number instead of the name, and an
                    ' empty name gives an empty cell. Item throws for an unknown name, but the
                    ' first pass read this same field on these same shapes.
                    If spektrId = InlayerV.FieldInfo(j).NewName Then
                        Dim id As String = If(shp.GetField(spektrId) <> "", SpektrenList.Item(shp.GetField(spektrId)), "")
                        sb.Append(id)

                        sb.Append(vbTab)
                    ElseIf rSpektrId = InlayerV.FieldInfo(j).NewName Then
                        Dim rSpektName As String
                        rSpektName = shp.GetField(rSpektrId)
                        If rSpektName <> "" Then
                            Dim id As String = RSpektrenList.Item(rSpektName)
                            sb.Append(id)
                        End If

                        sb.Append(vbTab)
                    Else
                        ' Every other column is copied as the shape's field value.
                        sb.Append(shp.GetField(InlayerV.FieldInfo(j).NewName))
                        sb.Append(vbTab)
                    End If
                Next

                sb.Append(Environment.NewLine)

                shp = InlayerV.FindNext()
            End While
        Next

        ' The text is placed as plain text, so tab-separated tables can be pasted from it.
        Clipboard.SetData(DataFormats.Text, sb.ToString)

    End Sub

#End Region

#Region "Calculation-Tables exportieren"

    ''' <summary>
    ''' Writes one .doc per source layer, one each for the used spectra and insulation spectra, and
    ''' one per single point, all into the results folder. Any exception ends the export silently,
    ''' and files already written stay.
    ''' </summary>
    Private Sub ExportCalcTabelsToWordToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportCalcTabelsToWordToolStripMenuItem.Click
        Try
            Dim wordFolderPath As String
            For Each QuellenLayer As String In LayerV.GetListofQuellenLayer(True)
                ' A layer for which ErstelleVectorLayerTable returns Nothing gets no file.
                Dim tab As DataGridView = ErstelleVectorLayerTable(QuellenLayer, True)
                If Not IsNothing(tab) Then

                    wordFolderPath = ProjSetup.General.PathToResultsFolder & "\" & QuellenLayer & ".doc"
                    Funktionen.ExportToWord(tab, wordFolderPath, False)
                End If
            Next

            ' The spectrum form is the data source here: it is shown, made to select only the
            ' spectra in use, its grid exported, then closed.
            SpektrenForm.Visible = False
            SpektrenForm.Show()
            SpektrenForm.SelectAllUsedSpektrums()
            wordFolderPath = ProjSetup.General.PathToResultsFolder & "\Spektren.doc"
            Funktionen.ExportToWord(SpektrenForm.DataGridView1, wordFolderPath, False)
            SpektrenForm.Visible = True
            SpektrenForm.Close()

            RSpektrenForm.Visible = False
            RSpektrenForm.Show()
            RSpektrenForm.SelectAllUsedRSpektrums()
            wordFolderPath = ProjSetup.General.PathToResultsFolder & "\RSpektren.doc"
            Funktionen.ExportToWord(RSpektrenForm.DataGridView1, wordFolderPath, False)
            RSpektrenForm.Visible = True
            RSpektrenForm.Close()

            show_EP_Table(False, "")
            ' If EinzelPunkt_Erg_Form is still Nothing after show_EP_Table, the export ends with
            ' only the layer and spectrum files written.
            If IsNothing(EinzelPunkt_Erg_Form) Then Exit Sub

            Dim IP_List As List(Of String) = EinzelPunkt_Erg_Form.GetIP_Names()
            IP_List.Sort()

            ' The modal dialog asks once for a sort order (ComboBox1) and a group restriction
            ' (ComboBox2), and the same choices apply to every point.
            FormComboSelection.initCom1(Of String)(EinzelPunkt_Erg_Form.GetSortList(), "Sortieren nach:")
            FormComboSelection.initCom2(Of String)(EinzelPunkt_Erg_Form.GetGroup_Names(), "Beschränken auf Gruppe:")

            FormComboSelection.ShowDialog()

            ' Selection_2 holds the sort choice and Selection_1 the group choice. A combo box left
            ' without a selection yields Nothing, which is passed on as it is.
            Dim Selection_2 As String = FormComboSelection.ComboBox1.SelectedItem
            Dim Selection_1 As String = FormComboSelection.ComboBox2.SelectedItem

            For Each IP_Name As String In IP_List
                Dim tab As DataGridView = EinzelPunkt_Erg_Form.GetErgebnissTab(IP_Name, Selection_2, Selection_1, False, False, 0)
                If Not IsNothing(tab) Then

                    wordFolderPath = ProjSetup.General.PathToResultsFolder & "\" & IP_Name & ".doc"
                    Funktionen.ExportToWord(tab, wordFolderPath, False)
                End If
            Next
            EinzelPunkt_Erg_Form.Close()
        Catch ex As System.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds one HTML page at a location the user picks: a contents list of links, a section per
    ''' source layer, the two spectrum tables and, when point results exist, a section per point.
    ''' The page is then opened.
    ''' </summary>
    Private Sub ExportCalTablesToHtmlToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportCalTablesToHtmlToolStripMenuItem.Click
        Dim DialogSave As New System.Windows.Forms.SaveFileDialog

        ' Without a project path the dialog keeps its default start folder.
        If Not IsNothing(ProjSetup.General.ProjectPath) Then
            DialogSave.InitialDirectory = ProjSetup.General.ProjectPath
        End If

        DialogSave.Filter = "*.html|*.html"
        DialogSave.FilterIndex = 1
        DialogSave.RestoreDirectory = True

        If DialogSave.ShowDialog() = DialogResult.OK Then
            Dim MyStream As System.IO.StreamWriter
            Dim MyStreamPath As String
            MyStreamPath = DialogSave.FileName
            ' The chosen file is created or overwritten.
            MyStream = New System.IO.StreamWriter(MyStreamPath)

            MyStream.WriteLine("<html>")
            MyStream.WriteLine("<head>")
            MyStream.WriteLine("<meta http-equiv=""content-type""content=""text/html; charset=UTF-8"">")
            MyStream.WriteLine("<title>Export</title>")
            MyStream.WriteLine("</head>")
            MyStream.WriteLine("<body>")

            ' This heading is written with no content of its own.
            MyStream.WriteLine("<h2>Berechnungs-Info:</h2>")

            MyStream.WriteLine("<h2>Quellen Layer:</h2>")

            ' Each link targets "#" plus the layer name, and the section heading below uses the
            ' same name as its id.
            For Each QuellenLayer As String In LayerV.GetListofQuellenLayer(True)
                MyStream.WriteLine("<a href=""#" & QuellenLayer & """ ><h3>" & QuellenLayer & "</h3></a>")
            Next

            MyStream.WriteLine("<h2>Spektren:</h2>")
            MyStream.Write("<a href=""#Spektren"" ><h3>Spektren</h3></a>")

            MyStream.WriteLine("<h2>Schalldämm-Spektren:</h2>")
            MyStream.Write("<a href=""#RSpektren"" ><h3>Schalldämm-Spektren</h3></a>")

            ' This link's target heading is written only when point results exist.
            MyStream.Write("<a href=""#Results"" ><h2>Ergebnisse</h2></a>")

            Dim tab As DataGridView

            ' When no table is returned, the layer still gets its separator and heading, and only
            ' the table is left out.
            For Each QuellenLayer As String In LayerV.GetListofQuellenLayer(True)
                tab = ErstelleVectorLayerTable(QuellenLayer, True)
                MyStream.WriteLine("<hr>")
                MyStream.WriteLine("<h3 id=""" & QuellenLayer & """>" & QuellenLayer & "</h3>")
                If Not IsNothing(tab) Then
                    RKern.WriteHtml_Table(MyStream, "", tab, False)
                End If
                MyStream.WriteLine("<br>")
            Next

            ' As in the Word export, each spectrum form is opened to select the used spectra and
            ' closed after its grid is written. Only these two tables pass True to
            ' WriteHtml_Table.
            SpektrenForm.Visible = False
            SpektrenForm.Show()
            SpektrenForm.SelectAllUsedSpektrums()
            MyStream.WriteLine("<hr>")
            MyStream.WriteLine("<h3 id=""Spektren"">Spektren</h3>")
            RKern.WriteHtml_Table(MyStream, "", SpektrenForm.DataGridView1, True)
            SpektrenForm.Visible = True
            SpektrenForm.Close()

            RSpektrenForm.Visible = False
            RSpektrenForm.Show()
            RSpektrenForm.SelectAllUsedRSpektrums()
            MyStream.WriteLine("<hr>")
            MyStream.WriteLine("<h3 id=""RSpektren"">Schalldämm-Spektren</h3>")
            RKern.WriteHtml_Table(MyStream, "", RSpektrenForm.DataGridView1, True)
            RSpektrenForm.Visible = True
            RSpektrenForm.Close()

            show_EP_Table(False, "")
            ' Without point results the file is closed here, without the closing body and html
            ' tags, and it is not opened.
            If IsNothing(EinzelPunkt_Erg_Form) Then
                MyStream.Close()
                Exit Sub
            End If

            Dim IP_List As List(Of String) = EinzelPunkt_Erg_Form.GetIP_Names()
            Dim tab2 As DataGridView

            IP_List.Sort()

            ' The contents list of points sits here, before their sections, not at the top of the
            ' page.
            MyStream.WriteLine("<h2 id=""Results"">Immissionsorte:</h2>")
            For Each IP_Name As String In IP_List
                MyStream.Write("<a href=""#" & IP_Name & """ ><h3>" & IP_Name & "</h3></a>")
            Next

            FormComboSelection.initCom1(Of String)(EinzelPunkt_Erg_Form.GetSortList(), "Sortieren nach:")
            FormComboSelection.initCom2(Of String)(EinzelPunkt_Erg_Form.GetGroup_Names(), "Beschränken auf Gruppe:")

            FormComboSelection.ShowDialog()

            Dim Selection_2 As String = FormComboSelection.ComboBox1.SelectedItem
            Dim Selection_1 As String = FormComboSelection.ComboBox2.SelectedItem

            ' Points are written in sorted name order, and each heading's id equals the point name
            ' used by the links above.
            For Each IP_Name As String In IP_List
                tab2 = EinzelPunkt_Erg_Form.GetErgebnissTab(IP_Name, Selection_2, Selection_1, False, False, 0)
                MyStream.WriteLine("<hr>")
                MyStream.WriteLine("<h3 id=""" & IP_Name & """>" & IP_Name & "</h3>")
                If Not IsNothing(tab2) Then

                    RKern.WriteHtml_Table(MyStream, "", tab2, False)
                End If
                MyStream.WriteLine("<br>")
            Next
            EinzelPunkt_Erg_Form.Close()

            MyStream.WriteLine("</body>")
            MyStream.WriteLine("</html>")

            ' The stream is closed before the page is opened so that all text has reached the
            ' file.
            MyStream.Close()
            Try
                ' Starting a file path opens it in the program associated with .html, and a failed
                ' launch is ignored because the file is already complete.
                System.Diagnostics.Process.Start(MyStreamPath)
            Catch ex As Exception
            End Try
        End If
    End Sub

#End Region


End Class
