Imports TatukGIS.NDK
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System
Imports System.Drawing
Imports System.Data

Imports System.Convert
Imports System.Exception
Imports System.math
Imports devDept.Graphics
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities

Partial Module Module1


    'gobale Funktions bibliothek zur Berechnung von Umgebungs und Wohngebäude Schalleistungen  (Application Notes Schall03)
    'Variablen deklarieren  

    Public Proj_Upgrade As New Upgrade_Projekt_Settings

    Public Init_IniFile As New Ini_Initialisieren()

    Public WithEvents RKern As Rechenkern.RKern

    Public enumObjektarten As Objektarten


    Public LayerV As New LayerVerwaltung2
    Public ProjSetup As New SetupClass2
    Public Spek_dB As New SpekternClass.SpektrenListe     'Spektrenliste initallisieren
    Public RSpek_dB As New RSpekternClass.RSpektrenListe   'RSpektrenliste (Raumnutzungsverteilung) initallisieren
    Public RWirk_dB As New RichtWirkungClass.RWirkungListe

    Public Zug_dB As New Zug_Class
    Public Zug_dB_Schall_03_12 As New Zug_Class_Schall_03_12

    ''' <summary>
    ''' Selects the language of user messages. English is the default until it is changed.
    ''' </summary>
    Public Sprache As Sprachen = Sprachen.english
    Public PrintTemplates As New PrintTempleteEditor

    Public StandardKamera As New devDept.Eyeshot.Camera
    Public KameraPosFlag As Boolean
    Public WithEvents Trans As TransponderVerwaltung
    Public GPS As GPSVerwaltung

    Public WithEvents GridInterpolation As New Rechenkern.Grid_Interpolation

    Public EmissionsTabellenListe As New EmissionsTabellen

    Public WithEvents Picform As Form

    Public KoordinatenSeparator As String = ","

    Public ShellExecuteList As New ShellExecuteHelpClass

    Public Sub FoundTransponder(ByVal obj As Object, ByVal data As String) Handles Trans.NewTranspID

        ' Empty transponder IDs are ignored completely.
        If data.Length > 0 Then
            Transponder.Label1.Text = data ' aktuelle Transponder ID anzeigen
            'Shape mit diesem Transponder ID suchen
            ' auf aktuellem Transponder Prüfen ob Shape Editierbar ist


            Dim Shp As TGIS_Shape = Funktionen.FindTransponderID(data)
            If Not IsNothing(Shp) Then ' Punkt mit entsprechendem Transponder gefunden
                ' MakeEditable returns the shape to work on, so Shp is replaced by that result
                ' before SetField is called on it.
                Shp = Shp.MakeEditable()
                Shp.SetField("TRANSP_ID", data)

                ' FindField returns -1 when the layer has no TIME_STEMP field, so the time stamp
                ' is only written on layers that have it.
                If Shp.Layer.FindField("TIME_STEMP") > -1 Then
                    Shp.SetField("TIME_STEMP", Now.ToString)
                End If

                'Layer der SHp.Points
                Form1.GIS_Legend.GIS_Layer = Shp.Layer
                'DeselectAllShapes

                Form1.DeselectAllShapes()


                ' The list is emptied so that index 0 below is the found shape.
                Form1.cmbShpId.Items.Clear()

                ' geänderten Darstellungsparameter übernehmen
                Form1.cmbShpId.Items.Add(Shp.Uid)
                Form1.cmbShpId.SelectedIndex = 0


                'Shape Select
                Shp = Shp.MakeEditable
                Shp.IsSelected = True
                Form1.Lbl_Sel_Shp_LayerName.Text = Shp.Layer.Name


                Form1.SetInfo(Shp.Layer.Name, Shp.Uid)


                ' Centers the map on the selection through the toolbar button's own click handler.
                Form1.TBtnCenter.PerformClick()

                Form1.Notify("Transponder found (" & data & ")")
                Form1.GIS.Update()
                If Emission_Tabelle.Visible Then

                    For i As Integer = 0 To Emission_Tabelle.DataGridView1.Rows.Count - 1
                        ' Only rows of a visible emission table are searched. The first row with a
                        ' matching UID is selected and scrolled into view, and the loop then
                        ' stops.
                        If Emission_Tabelle.DataGridView1.Item("UID", i).Value = Shp.GetField("UID") Then
                            Emission_Tabelle.DataGridView1.ClearSelection()
                            Emission_Tabelle.DataGridView1.Rows(i).Selected = True
                            Emission_Tabelle.DataGridView1.FirstDisplayedScrollingRowIndex = i
                            Exit For
                        End If
                    Next


                End If

            Else 'Transponder ID nicht gefunden
                ' An unknown transponder selects no shape. It only produces a message and switches
                ' the picture box to the transponder icon.
                Form1.Notify("New Transponder (" & data & ")")
                Form1.PictureBox5.Image = My.Resources.Transponder
                Form1.PictureBox5.Update()
            End If

        End If




    End Sub
    Public Sub Berechnungs_Fortschritt(obj As Object, data As Integer) Handles SuperGrid.Fortschritt
        ' There is no Try here, so a value outside the bar's Minimum to Maximum range throws to
        ' the caller of the event.
        CreateTerrain.ProgressBar1.Value = data
        ' DoEvents lets the progress bar repaint while the grid calculation is still running.
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Schreibt die Meldung im RKern in das Arbeitshinweis fenster
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Private Sub RKern_Message(obj As Object, data As String) Handles RKern.Message
        If Not IsNothing(data) Then
            Form1.Notify(data)
        End If


    End Sub
    ''' <summary>
    ''' werte aus dem RKern über extra Infobutton weiter geben
    ''' </summary>
    ''' <param name="obj">kein Wert</param>
    ''' <param name="data">Fehler 1 : kritischer Fehler aufgetreten --> daher zeigt Rkern_Fehler_an</param>
    ''' <remarks></remarks>
    Public Sub Fehler_RKern(obj As Object, data As Integer) Handles RKern.FehlerMeldung

        If Not IsNothing(data) Then

            ' Only error code 1 shows the Info menu item. Any other code hides it again.
            Select Case data
                Case Rechenkern.FehlerMeldungEventArgs.States.Abgeschlossen_mit_Fehler
                    Form1.InfoToolStripMenuItem.Visible = True

                Case Else
                    Form1.InfoToolStripMenuItem.Visible = False

            End Select
        Else
            Form1.InfoToolStripMenuItem.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' Fortschritt anzeige in der Progressbar bei er EP berechnung
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Sub EP_Berechnungs_Fortschritt(obj As Object, data As Integer) Handles RKern.Progress
        Try
            ' ToolStripProgressBar throws when Value is outside Minimum to Maximum. Such values
            ' are dropped here, and the bar keeps its old value.
            Form1.ToolStripProgressBar1.Value = data
            Application.DoEvents()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Bei Berechnungsende wird der Gesamt-Ergebnis tabulator Angezeigt wenn hierzu der daten reiter gewählt wurde
    ''' </summary>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Sub Zeige_Erg_Tab_wenn_Berechnung_zu_ende(data As Boolean) Handles RKern.BerechnungEnde

        If data Then
            Form1.Show_Sum_Tab()
        End If

    End Sub
    ''' <summary>
    ''' Setzt alle Objekte in der kartenansicht welche als Quelle in der Ergebnis Tabelle vorhanden sind auf selected (nur für linien in Karitendarstellung)
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Sub Sync_Quelle_aus_EP_Tabelle(obj As Object, ByVal data As Rechenkern.EP_Ergebnisse.Shape_Data) Handles EinzelPunkt_Erg_Form.Sync_Table_with_2D

        Dim TGIS_Layer As TGIS_LayerVector = form1.GIS.Get(data.LayerName)


        If IsNothing(TGIS_Layer) Then
            Exit Sub
        End If
        Dim FoundedShape As TGIS_Shape
        Dim FelWert = data.UID
        If FelWert <> "" Then
            ' Searches the whole layer extent and returns the first shape whose UID field equals
            ' FelWert. An empty UID skips the search entirely.
            FoundedShape = TGIS_Layer.FindFirst(TGIS_Layer.Extent, LayerV.LayerListe(data.LayerName).GetFeldName("UID") & " ='" & FelWert & "'", Nothing, "", True)

            If Not IsNothing(FoundedShape) Then


                ' Deselects every shape on the layer first, so only the found shape stays
                ' selected.
                FoundedShape.Layer.DeselectAll()

                'selcetierten shape suchen
                FoundedShape = FoundedShape.MakeEditable
                FoundedShape.IsSelected = True

                ' deselecktieren alle anderen Shapes (falls vorhanden)

                Form1.ClearShpTab()

                ' geänderten Darstellungsparameter übernehmen
                Form1.Lbl_Sel_Shp_LayerName.Text = data.LayerName
                ' SelectedIndex 0 selects this UID only if the combo list was empty before the
                ' Add.
                Form1.cmbShpId.Items.Add(FoundedShape.Uid)
                Form1.cmbShpId.SelectedIndex = 0
                Form1.SetInfo(data.LayerName, FoundedShape.Uid)

                Form1.GIS.Update()


            Else

                Form1.ClearShpTab()
                ' Only German gets a German message. All other languages get the English one.
                If Sprache = Sprachen.deutsch Then
                    Form1.Notify("Objekt nicht gefunden -> UID: " & FelWert)
                Else
                    Form1.Notify("Objekt not found -> UID: " & FelWert)
                End If


            End If
        End If

    End Sub
    ''' <summary>
    ''' Akzeptierter Wert in EPErgebnisse in Quellen feld übertragen und AttributTabelle updaten
    ''' </summary>
    ''' <param name="data"></param>
    ''' <remarks></remarks>
    Public Sub QuellenWert_aus_EP_Tabelle_Schreiben(obj As Object, ByVal data As Rechenkern.EP_Ergebnisse.Shape_Data) Handles EinzelPunkt_Erg_Form.SetValueOnQuellenShape

        ' neue Werte auf der Karte Schreiben
        If Not form1.Set_Quellen_Wert(data.LayerName, data.UID, data.FeldNAme, data.Value) Then
            ' A False result from Set_Quellen_Wert means the value was not written. The message is
            ' given in the current language.
            If Sprache = Sprachen.deutsch Then
                form1.Notify("Fehler beim schreiben der Minderung")
            Else
                form1.Notify("Error while writing SR")
            End If

        End If
    End Sub
    ''' <summary>
    ''' Shape in EP-Warte tabelle Editieren (schubkaraenke befüllen für editieren)
    ''' </summary>
    ''' <param name="data">shapopointer data type</param>
    ''' <remarks></remarks>
    Public Sub Edit_Shape_from_EPTab(obj As Object, ByVal data As Rechenkern.EP_Ergebnisse.Shape_Data) Handles EinzelPunkt_Erg_Form.Edit_Shape_form_EPErg

        Form1.btn_show_Edit_Window.PerformClick()

    End Sub
    ''' <summary>
    ''' -1 means no row of the EP table has been reported yet.
    ''' </summary>
    Public LastEPTabRowIndex As Integer = -1
    Public Sub GetLastCurrentRow(obj As Object, ByVal data As Integer) Handles EinzelPunkt_Erg_Form.LastCurrentRow
        Umgebungslärm.LastEPTabRowIndex = data
    End Sub

    Public Sub Sync_IP_aus_Ges_Tabelle(obj As Object, ByVal data As Rechenkern.Gesammt_Erg.Shape_Data) Handles Gesammt_Erg_Form.Sync_Sum_Table_with_2D

        Dim TGIS_Layer As TGIS_LayerVector = form1.GIS.Get(data.LayerName)


        If IsNothing(TGIS_Layer) Then
            Exit Sub
        End If

        Dim FoundedShape As TGIS_Shape

        Dim FelWert = data.UID

        If FelWert <> "" Then

            ' Here the UID is used as the shape number for GetShape, not as a UID field filter as
            ' in the EP table sync. CInt throws if the UID text is not numeric.
            FoundedShape = TGIS_Layer.GetShape(CInt(data.UID))


            ' If no shape has this number, nothing is selected and no message is shown.
            If Not IsNothing(FoundedShape) Then

                FoundedShape.Layer.DeselectAll()

                'selcetierten shape suchen
                FoundedShape = FoundedShape.MakeEditable
                FoundedShape.IsSelected = True

                ' deselecktieren alle anderen Shapes (falls vorhanden)

                Form1.ClearShpTab()

                ' geänderten Darstellungsparameter übernehmen
                Form1.Lbl_Sel_Shp_LayerName.Text = data.LayerName
                Form1.cmbShpId.Items.Add(FoundedShape.Uid)
                Form1.cmbShpId.SelectedIndex = 0
                Form1.SetInfo(data.LayerName, FoundedShape.Uid)


                Form1.GIS.Update()


            End If
        End If

    End Sub
    Public WithEvents Gesammt_Erg_Form As Rechenkern.Gesammt_Erg

    Public Sub Show_EP_Table(obj As Object, ByVal IPName As String) Handles Gesammt_Erg_Form.Show_EPTable_Event
        Form1.show_EP_Table(True, IPName)
    End Sub
    Public WithEvents Group_Erg_Form As Rechenkern.Group_Results
    Public WithEvents SuperGrid As New Rechenkern.Super_Grid

    Public WithEvents EinzelPunkt_Erg_Form As Rechenkern.EP_Ergebnisse


End Module
