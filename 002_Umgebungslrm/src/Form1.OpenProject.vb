' Opens a zipped project archive: it extracts the archive into a Temp folder beside it, then
' restores the setup, print templates, GIS project, layer management, spectra and emission tables
' from the extracted files. It then re-attaches layer files from disk, reports the ones it cannot
' find, and checks field assignments and pixel transparency. Finally it resets undo and updates
' two recently-used lists in the user settings. The other methods fill the calculation layer list,
' show short notifications, test layer names, open the calculation protocol, and record undo
' entries and generated IDs for new shapes. All of them work on shared form-level objects such as
' GIS, LayerV, ProjSetup and Undo.
Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem

Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Deklarationen"

#End Region

#Region "Umgebungslärm"

    ''' <summary>
    ''' The loading steps run only for a non-empty path. The module check, scale setup and
    ''' recently-used list update run either way. Any exception aborts the remaining steps and is
    ''' shown as a message box. The legend, wait cursor and viewer mode at the end are reset in
    ''' every case.
    ''' </summary>
    Public Sub OpenProject(ByVal ProjFilePath As String)
        Dim RKernApp As New Rechenkern.Application

        Dim AGisApp As New expliciet_und_implizit1.stapelberechnung
        ' A default extent, passed unchanged to AddSelectionLayer.
        Dim Extent As New TGIS_Extent
        Try


            ' Len of a Nothing string is 0 in Visual Basic, so a Nothing path also skips loading.
            If Len(ProjFilePath) > 0 Then
                GIS.UseWaitCursor = True
                ' Closing the 3D view has its own Try, so a failure there does not stop the
                ' project from opening.
                Try
                    If Ansicht3D_v6.Visible Then Ansicht3D_v6.Close()
                Catch ex As Exception

                End Try

                ' The previous project is closed, and selection, shape table and single-point
                ' result form are cleared, so nothing from the old project stays bound to the new
                ' one.
                Emission_Tabelle.Close()
                GIS.Close()

                DeselectAllShapes()
                ClearShpTab()
                If Not IsNothing(EinzelPunkt_Erg_Form) Then
                    EinzelPunkt_Erg_Form.Close()
                    EinzelPunkt_Erg_Form = Nothing
                End If

                GIS.Update()

                Dim F_Info As New FileInfo(ProjFilePath)
                Dim localFastZip As New FastZip
                ' Extraction target is a Temp subfolder next to the archive. Every file name read
                ' below is built from this folder and Projektname.
                Dim ExtractTo As String = F_Info.DirectoryName & "\Temp"
                ' Strips the extension from the archive name to get the prefix of the extracted
                ' files. For example, Werk.prj gives Werk, so the setup is read from
                ' Temp\Werk_Setup.XML and the GIS project from Temp\Werk.ttkgp.
                Dim Projektname As String = Replace(F_Info.Name, F_Info.Extension, "", 1)


                If Not System.IO.Directory.Exists(ExtractTo) Then
                    System.IO.Directory.CreateDirectory(ExtractTo)
                End If

                localFastZip.ExtractZip(F_Info.FullName, F_Info.DirectoryName & "\Temp", "")

                ProjSetup.General.ProjectPath = F_Info.DirectoryName
                ProjSetup.LoadAsXML(ExtractTo & "\" & Projektname & "_Setup.XML")


                ' Set again after loading, so the folder of the opened archive wins over whatever
                ' path the loaded setup carries. This matters because layer paths below are
                ' rebuilt from it.
                ProjSetup.General.ProjectPath = F_Info.DirectoryName

                Dim APP As String
                If Messkataster Then APP = "Messkataster    " Else APP = "MAPANDGIS    "
                Me.Text = APP & ProjSetup.General.ProjectPath & "\" & ProjSetup.General.ProjectName.ToString _
                                  & "   Telvilor Schalltechnik GmbH"


                'Templates für Bildexproter laden
                If System.IO.File.Exists(ProjSetup.General.PathToTempFolder & "\PrintTemplates.XML") Then
                    ' Existing templates are cleared before loading, so entries from the previous
                    ' project are not mixed in. An empty result falls back to the defaults.
                    PrintTemplates._Templates.Clear()
                    PrintTemplates.LoadXML(ProjSetup.General.PathToTempFolder & "\PrintTemplates.XML")
                    If PrintTemplates._Templates.Count = 0 Then
                        PrintTemplates.ResetTemplates()
                    End If
                    ' Both branches end by writing the template file, whether the templates were
                    ' loaded or reset.
                    PrintTemplates.CreateTamplateFile("Printtemplate")
                Else
                    PrintTemplates.ResetTemplates()
                    PrintTemplates.CreateTamplateFile("Printtemplate")
                End If


                'Projektdatei öffnen
                Try
                    ' Open errors are swallowed, so a missing or broken .ttkgp leaves the viewer
                    ' without its saved layers. Those layers are then loaded from their files in
                    ' the loop below.
                    GIS.Open(ExtractTo & "\" & Projektname & ".ttkgp")
                Catch ex As Exception
                End Try


                ' The hierarchy is always rebuilt with these four fixed groups, replacing any
                ' groups stored in the opened project.
                GIS.Hierarchy.ClearGroups()
                GIS.Hierarchy.AddGroup(New TatukGIS.NDK.TGIS_HierarchyGroup("Gebäude"))
                GIS.Hierarchy.AddGroup(New TatukGIS.NDK.TGIS_HierarchyGroup("Schirme"))
                GIS.Hierarchy.AddGroup(New TatukGIS.NDK.TGIS_HierarchyGroup("Punktquellen"))
                GIS.Hierarchy.AddGroup(New TatukGIS.NDK.TGIS_HierarchyGroup("Nicht Zugewiesen"))

                ' Added after GIS.Open, because opening a project replaces the viewer's layer set.
                AddSelectionLayer(Extent)

                'Layerverwaltung laden
                LayerV.LoadXML(ExtractTo & "\" & Projektname & "_LayerV.XML")
                GIS_Legend.GIS_Layer = GIS.Items.Item(0)

                'Spektren laden
                Spek_dB.LoadXML(ExtractTo & "\" & Projektname & "_Spektren_dB.XML")
                RSpek_dB.LoadXML(ExtractTo & "\" & Projektname & "_RSpektren_dB.XML")
                RWirk_dB.LoadXML(ExtractTo & "\" & Projektname & "_RWirkung_dB.XML")
                Zug_dB.LoadXML(ExtractTo & "\" & Projektname & "_ZugKlassen_dB.XML")
                Zug_dB_Schall_03_12.LoadXML(ExtractTo & "\" & Projektname & "_ZugKlassen_Schall_03_12_dB.XML")

                ' Runs after the spectra have been loaded, so it works on the freshly read Spek_dB
                ' data.
                Spek_dB.InitHashList()


                'Shapefiles laden

                Dim DateinamenListe As String = ""
                ' The message starts in English and is replaced entirely when the language is
                ' German.
                Dim NachrichtText As String = "Can´t find the listed file(s)!" & vbCrLf
                ' Counts layers that could not be attached. It also numbers their entries in the
                ' message list.
                Dim DateiAnz_650 As Integer = 0
                NachrichtText = NachrichtText & "Make sure that the file(s) are in the listed folder(s) and open the project again." & vbCrLf & vbCrLf

                If Sprache = Sprachen.deutsch Then
                    NachrichtText = "Die nachfolgenden Dateien konnten nicht geöffnet werden!" & vbCrLf
                    NachrichtText = NachrichtText & "Kopieren Sie die fehlenden Datei(en) in die entsprechenden Ordner und öffnen Sie das Projekt." & vbCrLf & vbCrLf

                End If


                Try
                    For Each kvp As KeyValuePair(Of String, Layer) In LayerV.LayerListe



                        ' Only layers that the opened GIS project does not already contain are
                        ' loaded from their files. Layers restored by GIS.Open are kept as they
                        ' are.
                        If IsNothing(GIS.Get(kvp.Key)) Then
                            Try
                                Dim DateiPath As New FileInfo(kvp.Value.LayerDateiname)
                                Dim AktPfad() As String = DateiPath.FullName.Split("\")

                                Dim DateinameKomplett As String
                                If AktPfad.Length > 0 Then
                                    ' Rebuilds the path from the project folder plus the longest
                                    ' tail of the stored path that exists there. For example, a
                                    ' stored "D:\Alt\Proj\Layer\strasse.shp" becomes ProjectPath &
                                    ' "\Layer\strasse.shp", so a moved project still finds layers
                                    ' kept in the project folder or in its subfolders.
                                    DateinameKomplett = ProjSetup.General.ProjectPath & "\" & AktPfad(AktPfad.Length - 2) & "\" & AktPfad(AktPfad.Length - 1)
                                    For i As Integer = 1 To AktPfad.Length - 1
                                        Dim Kandidat As String = ProjSetup.General.ProjectPath & "\" & String.Join("\", AktPfad, i, AktPfad.Length - i)
                                        If My.Computer.FileSystem.FileExists(Kandidat) Then
                                            DateinameKomplett = Kandidat
                                            Exit For
                                        End If
                                    Next
                                Else
                                    DateinameKomplett = kvp.Value.LayerDateiname
                                End If


                                ' If no tail of the stored path exists under the project folder,
                                ' the parent-folder-plus-name fallback is tested here. When that
                                ' fails too, the layer is listed as missing.
                                If My.Computer.FileSystem.FileExists(DateinameKomplett) Then

                                    ' The stored layer type decides which TatukGIS layer class
                                    ' opens the file. The name and path are set before Open.
                                    Select Case kvp.Value.TatukLayerType
                                        Case TatukLayerTypes.LayerGRD
                                            Dim pLayerGrd As New TatukGIS.NDK.TGIS_LayerGRD
                                            pLayerGrd.Name = kvp.Key
                                            pLayerGrd.Path = DateinameKomplett
                                            ' An exception from Open (for example, an unreadable
                                            ' file) goes to the Catch below, and the layer is
                                            ' listed as missing.
                                            pLayerGrd.Open()
                                            If IsNothing(pLayerGrd) Then
                                            Else
                                                GIS.Add(pLayerGrd)
                                            End If
                                            pLayerGrd = Nothing

                                        Case TatukLayerTypes.LayerSHP
                                            Dim pLayerShp As New TatukGIS.NDK.TGIS_LayerSHP
                                            pLayerShp.Name = kvp.Key
                                            pLayerShp.Path = DateinameKomplett
                                            pLayerShp.Open()
                                            If IsNothing(pLayerShp) Then
                                            Else
                                                GIS.Add(pLayerShp)
                                            End If
                                            pLayerShp = Nothing

                                        Case TatukLayerTypes.LayerDXF
                                            Dim pLayerDxf As New TatukGIS.NDK.TGIS_LayerDXF
                                            pLayerDxf.Name = kvp.Key
                                            pLayerDxf.Path = DateinameKomplett
                                            pLayerDxf.Open()
                                            If IsNothing(pLayerDxf) Then
                                            Else
                                                GIS.Add(pLayerDxf)
                                            End If
                                            pLayerDxf = Nothing

                                        Case TatukLayerTypes.LayerIMG
                                            Dim players As New TatukGIS.NDK.TGIS_LayerIMG
                                            players.Name = kvp.Key
                                            players.Path = DateinameKomplett
                                            players.Open()
                                            If IsNothing(players) Then
                                            Else
                                                GIS.Add(players)
                                            End If
                                            players = Nothing

                                        ' A file that exists but has an unhandled layer type is
                                        ' reported like a missing file.
                                        Case Else
                                            DateiAnz_650 = DateiAnz_650 + 1
                                            DateinamenListe = DateinamenListe & DateiAnz_650 & ": " & kvp.Key & " -> " & kvp.Value.LayerDateiname _
                                                & vbCrLf


                                    End Select

                                Else
                                    DateiAnz_650 = DateiAnz_650 + 1
                                    DateinamenListe = DateinamenListe & DateiAnz_650 & ": " & kvp.Key & " -> " & kvp.Value.LayerDateiname & vbCrLf
                                End If
                            Catch ex As Exception
                                ' Any other failure while rebuilding the path or opening the layer
                                ' is also counted and listed, so one bad layer does not stop the
                                ' others.
                                DateiAnz_650 = DateiAnz_650 + 1
                                DateinamenListe = DateinamenListe & DateiAnz_650 & ": " & kvp.Key & " -> " & kvp.Value.LayerDateiname & vbCrLf
                            End Try
                        End If
                    Next
                Finally

                End Try

                ' The note about saving is always appended, but the message box appears only when
                ' at least one layer was listed.
                If Sprache = Sprachen.deutsch Then
                    DateinamenListe = DateinamenListe & vbCrLf & "(Wenn Sie das Projekt speichern werden die Verweise auf die nicht gefundenen Dateien gelöscht.)"
                Else
                    DateinamenListe = DateinamenListe & vbCrLf & "(If you save the project now the missing file(s) will be deleted from the project.)"
                End If
                If DateiAnz_650 > 0 Then MsgBox(NachrichtText & DateinamenListe, MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)

                ' The view selector is refilled from the loaded setup's view list, then its width
                ' is adjusted to the new entries.
                ToolStripComboBox1.Items.Clear()
                Try
                    For Each kvp As KeyValuePair(Of String, ViewClass) In ProjSetup.ViewList
                        ToolStripComboBox1.Items.Add(kvp.Value.Name)
                    Next
                Finally

                End Try
                set_toolstripcombobaox_width()

                EmissionsTabellenListe.LoadXML(ExtractTo & "\" & Projektname & "_Emissions_Tabellen.XML")


                ToolStrip6.Enabled = True
                ' Empties the setup's temp folder after all extracted files have been read.
                ' Anything that reads from there must come before this line.
                Funktionen.DeleteAllFilesInFolder(ProjSetup.General.PathToTempFolder)

                LayerV.RemoveDeletedLayers()

                'Prüffunktionen für Projektdateien --------------------------------------------------------------------------------------------------------------------

                Try
                    ' Second pass over all managed layers. It runs after layer loading, so GIS.Get
                    ' now finds the attached layers.
                    For Each kvp As KeyValuePair(Of String, Layer) In LayerV.LayerListe
                        Dim pArray() As String

                        'Prüffunktion Shapedateien Feldzuordnung ----------------------------------------------------------------------------------------------------------------
                        pArray = kvp.Value.GetBelegteFelder
                        ' Matches the exact runtime class name, so only plain shapefile layers get
                        ' the field check.
                        If GIS.Get(kvp.Value.LayerName).GetType().Name = "TGIS_LayerSHP" Then

                            Dim layerShp As TGIS_LayerSHP = GIS.Get(kvp.Value.LayerName)
                            For Each elem In pArray
                                If kvp.Value.FeldZuordnung.ContainsKey(elem) Then
                                    ' FindField returns -1 when the shapefile has no such field.
                                    ' The assignment is then removed, so no assignment keeps
                                    ' pointing at a field missing from the file.
                                    If layerShp.FindField(kvp.Value.FeldZuordnung(elem).Feldname) = -1 Then kvp.Value.DeleteFeldZuordnung(elem)
                                End If
                            Next
                        End If

                        'Prüffunktion Transparenz bei pixel - Oberflächen      
                        If GIS.Get(kvp.Value.LayerName).GetType().BaseType().Name = "TGIS_LayerPixel" Then
                            Dim pLayerpixel As TGIS_LayerPixel = GIS.Get(kvp.Value.LayerName)

                            ' With the layer's white-is-transparent flag set, white is added as a
                            ' transparent zone. Otherwise all transparent zones are cleared.
                            If kvp.Value.WeissIstTransparent Then
                                pLayerpixel.Params.Pixel.TransparentZones.Add("White")
                            Else
                                pLayerpixel.Params.Pixel.TransparentZones.Clear()
                            End If
                        End If

                    Next
                Finally

                End Try
                ''---------------------------------------------------------------------------------------------------------------------------------------------------------------------

                Undo.ResetUndoList()
                ' Records the path in the four-slot recently-opened list, after undo has been
                ' reset for the new project.
                saveFileSettings(ProjFilePath)


            End If
            ModuleCheck()
            AktivesProjekt = True
            ' The scale control is bound to the viewer and set to metres by WKT unit name. This
            ' also happens when no path was given.
            TgiS_ControlScale1.GIS_Viewer = GIS

            Dim CsUnitList As TatukGIS.NDK.TGIS_CSUnitsList
            CsUnitList = New TatukGIS.NDK.TGIS_CSUnitsList
            TgiS_ControlScale1.Units = CsUnitList.ByWKT("meter")
            TgiS_ControlScale1.Update()

            'Zuletzt verwendete Projekte
            '-----------------------------------------------------------------------------------------------------------------------------
            Dim sArray As String() = My.Settings.Recently_Used.Split(";")
            Dim Dic As New Dictionary(Of String, String)
            For i As Integer = 0 To sArray.Length - 1

                If Not Dic.ContainsKey(sArray(i)) And sArray(i) <> "" Then
                    Dic.Add(sArray(i), sArray(i))

                End If
            Next

            ' A new path is appended at the end. A path already listed is removed and appended
            ' again, so the most recent project is always last. For example, opening B with A;B;C
            ' gives A;C;;B, and the empty middle entry is skipped on the next read.
            If Not Dic.ContainsKey(ProjFilePath) Then
                My.Settings.Recently_Used = My.Settings.Recently_Used & ";" & ProjFilePath
            Else
                Dic.Remove(ProjFilePath)
                My.Settings.Recently_Used = ""
                For Each kvp As KeyValuePair(Of String, String) In Dic
                    My.Settings.Recently_Used = My.Settings.Recently_Used & kvp.Value & ";"

                Next
                My.Settings.Recently_Used = My.Settings.Recently_Used & ";" & ProjFilePath
            End If


            ' The count excludes the current path. With more than 20 other entries, the first
            ' entry the dictionary enumerates is dropped and the list is rebuilt with the current
            ' path last.
            If Dic.Count > 20 Then
                Dim keyString As String = ""

                My.Settings.Recently_Used = ""
                For Each kvp As KeyValuePair(Of String, String) In Dic
                    keyString = kvp.Value

                    Exit For

                Next
                Dic.Remove(keyString)

                For Each kvp As KeyValuePair(Of String, String) In Dic
                    My.Settings.Recently_Used = My.Settings.Recently_Used & kvp.Value & ";"

                Next
                My.Settings.Recently_Used = My.Settings.Recently_Used & ProjFilePath

            End If
            ' Trimming removes the leading or trailing separators left by the concatenations
            ' above.
            My.Settings.Recently_Used = My.Settings.Recently_Used.TrimStart(";")
            My.Settings.Recently_Used = My.Settings.Recently_Used.TrimEnd(";")

            My.Settings.Save()


            ' Rebuilds the file menu after both recently-used lists have been saved.
            Add_File_Menu()

        Catch ex As Exception
            MsgBox(ex.Message)

        End Try
        ' These steps run after both success and failure, so the viewer never stays in the wait
        ' cursor and always returns to select mode.
        GIS_Legend.GIS_Viewer = GIS
        GIS_Legend.Update()

        GIS.UseWaitCursor = False
        GIS.Mode = TatukGIS.NDK.TGIS_ViewerMode.Select
    End Sub

    ''' <summary>
    ''' Keeps four slots with the newest path in slot 1. A new path shifts slots 1 to 3 down one
    ''' place and drops slot 4.
    ''' </summary>
    Public Sub saveFileSettings(ByVal ProjektFilePath As String)
        ' Reload reads the stored values first, so the comparison and the shift use what is saved,
        ' not stale in-memory values.
        My.Settings.Reload()
        ' One project, one entry: the path is written with the system's separator, as the open dialog
        ' gives it (under Mono "/", where File › New builds it with "\").
        ProjektFilePath = ProjektFilePath.Replace("\"c, IO.Path.DirectorySeparatorChar)
        With My.Settings
            If ProjektFilePath <> .OpendFile1 And
                    ProjektFilePath <> .OpendFile2 And ProjektFilePath <> .OpendFile3 And ProjektFilePath <> .OpendFile4 Then
                My.Settings.OpendFile4 = My.Settings.OpendFile3
                My.Settings.OpendFile3 = My.Settings.OpendFile2
                My.Settings.OpendFile2 = My.Settings.OpendFile1
                My.Settings.OpendFile1 = ProjektFilePath

            Else
                ' A path already in any slot leaves the order unchanged. It is not moved to slot
                ' 1.
                My.Settings.OpendFile4 = My.Settings.OpendFile4
                My.Settings.OpendFile3 = My.Settings.OpendFile3
                My.Settings.OpendFile2 = My.Settings.OpendFile2
                My.Settings.OpendFile1 = My.Settings.OpendFile1

            End If
        End With
        My.Settings.Save()


    End Sub

    ''' <summary>
    ''' Rebuilds ListView2 as a checkbox list of the layers, grouped by object type. Each row shows
    ''' its name, comment, scope and path, and its checkbox reflects whether the layer is used in
    ''' the calculation.
    ''' </summary>
    Public Sub ShowCalculationLayerList()
        ' Stays True for the whole rebuild, including the Checked assignments, and is cleared only
        ' after EndUpdate.
        initListView2 = True
        ' The order of this list sets the order of groups and rows in the view.
        Dim ObjZuordnung As New List(Of Objektarten)
        ObjZuordnung.Add(Objektarten.Immissionspunkte)
        ObjZuordnung.Add(Objektarten.Punktquelle)
        ObjZuordnung.Add(Objektarten.Linienquelle)
        ObjZuordnung.Add(Objektarten.Flächenquelle)
        ObjZuordnung.Add(Objektarten.SenkrechteFlächenquelle)
        ObjZuordnung.Add(Objektarten.Parkplatz)
        ObjZuordnung.Add(Objektarten.Strasse)
        ObjZuordnung.Add(Objektarten.Ampel)
        ObjZuordnung.Add(Objektarten.Schiene)
        ObjZuordnung.Add(Objektarten.Schall_03_2012)
        ObjZuordnung.Add(Objektarten.Gebäude)
        ObjZuordnung.Add(Objektarten.Schallschirme)
        ObjZuordnung.Add(Objektarten.Reflektor3D)
        ObjZuordnung.Add(Objektarten.Brücke)
        ObjZuordnung.Add(Objektarten.Bodeneigenschaften)
        ObjZuordnung.Add(Objektarten.Bewuchs)
        ObjZuordnung.Add(Objektarten.Nutzung)
        ObjZuordnung.Add(Objektarten.Berechnungsgebiet)
        ObjZuordnung.Add(Objektarten.Modul)
        ObjZuordnung.Add(Objektarten.Messpunkt)

        Dim LoadFileList As New List(Of String)
        ListView2.BeginUpdate()
        ListView2.Groups.Clear()
        ListView2.Columns.Clear()
        ListView2.Items.Clear()
        ListView2.CheckBoxes = True
        Dim LI_Item As ListViewItem
        Dim LI_SubItem As ListViewItem.ListViewSubItem
        Dim LayerName As String



        For Each ObjTyp As Objektarten In ObjZuordnung
            ' Each group uses the object name as both key and header. The group lookup below uses
            ' the same key.
            ListView2.Groups.Add(CmbObjTypen.GetObjName(ObjTyp), CmbObjTypen.GetObjName(ObjTyp))
        Next

        ListView2.Columns.Add("Layer", 200, HorizontalAlignment.Left)
        If Sprache = Sprachen.deutsch Then
            ListView2.Columns.Add("Beschreibung", 200, HorizontalAlignment.Left)
        Else
            ListView2.Columns.Add("Description", 500, HorizontalAlignment.Left)
        End If


        ListView2.Columns.Add("Scope", 200, HorizontalAlignment.Left)
        If Sprache = Sprachen.deutsch Then
            ListView2.Columns.Add("Pfad", 500, HorizontalAlignment.Left)
        Else
            ListView2.Columns.Add("Path", 500, HorizontalAlignment.Left)
        End If

        For Each ObjTyp As Objektarten In ObjZuordnung
            ' The count from the False variant decides whether a type is listed at all. The rows
            ' come from the call without the second argument.
            LoadFileList = LayerV.GetListofLayer(ObjTyp, False)

            If LoadFileList.Count > 0 Then
                For Each li_Layername As String In LayerV.GetListofLayer(ObjTyp)
                    LayerName = li_Layername
                    Try

                        ' When the caption differs from the layer name, both are shown. If GIS.Get
                        ' finds no layer, the exception is swallowed and the plain name is kept.
                        If li_Layername <> GIS.Get(li_Layername).Caption Then
                            LayerName = li_Layername & ", (" & GIS.Get(li_Layername).Caption & ")"
                        End If

                    Catch ex As Exception

                    End Try

                    LI_Item = ListView2.Items.Add(LayerName)

                    ' The checkbox mirrors the layer's flag for use in the calculation.
                    If LayerV.LayerListe.Item(li_Layername).VerwendeInBerechnung Then
                        LI_Item.Checked = True
                    Else
                        LI_Item.Checked = False
                    End If

                    LI_Item.Group = ListView2.Groups(CmbObjTypen.GetObjName(ObjTyp))
                    LI_SubItem = LI_Item.SubItems.Add(LayerV.LayerListe.Item(li_Layername).Kommentar)
                    LI_SubItem = LI_Item.SubItems.Add(CType(GIS.Get(li_Layername), TGIS_LayerVector).Scope)
                    LI_SubItem = LI_Item.SubItems.Add(CType(GIS.Get(li_Layername), TGIS_LayerVector).Path)

                    ' Adds a blank trailing sub-item after the four column values.
                    Dim lItem As New ListViewItem.ListViewSubItem
                    LI_SubItem = LI_Item.SubItems.Add(lItem)

                    ' The enum's numeric value is used as the image index, so the image list must
                    ' follow the order of the Objektarten values.
                    LI_Item.ImageIndex = ObjTyp
                Next
            End If

        Next
        ListView2.View = View.Details
        ListView2.EndUpdate()
        initListView2 = False

    End Sub

    ''' <summary>
    ''' Stopping the timer and zeroing the counter before restarting gives each new message a fresh
    ''' run, even while an earlier message is still shown.
    ''' </summary>
    Public Sub Notify(ByVal Message As String)
        NotifyTimer.Stop()
        NotifyAnz = 0
        NotifyLabel.Text = Message
        NotifyTimer.Enabled = True
        NotifyTimer.Start()
    End Sub

    ''' <summary>
    ''' True only when the viewer has a layer with this name.
    ''' </summary>
    Public Function GIS_Layer_Name_Exists(ByVal LayerName As String) As Boolean
        Dim pLayer As TatukGIS.NDK.TGIS_LayerAbstract
        pLayer = GIS.Get(LayerName)

        If IsNothing(pLayer) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Opens the protocol window for the current project. For project Werk it reads
    ''' Werk_Protokoll.XML in the results folder.
    ''' </summary>
    Private Sub ShowCalculationInfo()
        ' Only a Nothing project name counts as no project here.
        If Not IsNothing(ProjSetup.General.ProjectName) Then
            RKern_Protokoll.ShowMessages(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
            RKern_Protokoll.Show()
            RKern_Protokoll.Focus()
        Else
            Notify("No active project!")
        End If
    End Sub

    ''' <summary>
    ''' Records a clearShp undo entry for the new shape's UID on its layer. It then shows the shape
    ''' in the info panel and ID selector, deletes the editor's current shape and returns to select
    ''' mode.
    ''' </summary>
    Public Sub AddUndo(ByVal aLayer As TatukGIS.NDK.TGIS_LayerSHP, ByVal AddedShp As TatukGIS.NDK.TGIS_Shape)
        Dim aUndoItem As New UndoItem
        aUndoItem.UndoArt = enmUndoArt.clearShp
        ' UID and layer name are read from AddedShp before the editor's current shape is deleted.
        aUndoItem.shpUID = AddedShp.Uid
        aUndoItem.LayerName = AddedShp.Layer.Name


        Undo.AddUndo = aUndoItem

        SetInfo(aLayer.Name, AddedShp.Uid)
        Lbl_Sel_Shp_LayerName.Text = aLayer.Name
        cmbShpId.Items.Clear()
        cmbShpId.Items.Add(AddedShp.Uid)
        cmbShpId.SelectedIndex = 0

        CType(GIS.Editor.CurrentShape, TGIS_Shape).Delete()
        GIS.Update()
        GIS.Mode = TatukGIS.NDK.TGIS_ViewerMode.Select
        GIS_Legend.Enabled = True
    End Sub

    ''' <summary>
    ''' Fills generated fields on a newly added shape. Source layers get a new GUID string in their
    ''' mapped UID field, and industrial source layers get the ini default in their mapped Cd field.
    ''' </summary>
    Public Sub AddUID(ByVal AddedShp As TatukGIS.NDK.TGIS_Shape)
        ' Uses the form-level ALayerName, not the shape's own layer, so ALayerName must name the
        ' target layer before this call.
        If LayerV.LayerListe.ContainsKey(ALayerName) Then
            If LayerV.LayerListe(ALayerName).Get_ist_QuellenLayer Then
                Dim FeldName As String
                FeldName = LayerV.LayerListe(ALayerName).GetFeldName("UID")
                ' An empty name means the field is not mapped on this layer, and nothing is
                ' written.
                If FeldName <> "" Then


                    Try
                        ' A GUID failure is reported to the user.
                        AddedShp.SetField(FeldName, System.Guid.NewGuid().ToString())
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try


                End If
            End If

            ' Checked independently of the UID branch, so a layer that is both kinds of source
            ' gets both fields.
            If LayerV.LayerListe(ALayerName).Get_ist_Indu_QuellenLayer Then
                Dim FeldName As String
                FeldName = LayerV.LayerListe(ALayerName).GetFeldName("Cd")
                If FeldName <> "" Then


                    Try
                        ' Failures when setting Cd are ignored silently, unlike the UID case.
                        AddedShp.SetField(FeldName, Init_IniFile.Get_Indu_Cd)
                    Catch ex As Exception
                    End Try


                End If
            End If


        End If

    End Sub

#End Region

End Class
