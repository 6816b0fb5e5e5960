' Saves and creates projects for the form, and fills the layer panels from layer data. SaveProject
' writes each in-memory data store as XML and the GIS project file into the temp folder. ZipFiles
' then packs them into one .MKS archive in the project folder, and the previous archive is kept as
' .BAK. CreateNewProject tears down the current state, builds a new setup and folder, and calls
' SaveProject to write the first archive. The other routines work through the same form-level GIS
' viewer, ProjSetup and LayerV: a text import of contour lines, grid palette zones, and the layer
' property views.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core

Imports TatukGIS.NDK

Imports TatukGIS.VRT
Imports System.Threading
Imports TatukGIS.NDK.WinForms

Partial Public Class Form1
    Inherits System.Windows.Forms.Form


    Public Sub SaveProject()

        Try

            ' Without a project path there is no target folder, so nothing is written and the form
            ' stays enabled.
            If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub

            ' The form is disabled for the whole save to block input; it is re-enabled at the end
            ' of the Try and again in the Catch.
            Me.Enabled = False

            Dim DateiPfad As String
            Dim temp As String

            Dim Dateiname As String


            temp = ""


            Dim FileList As New List(Of String)

            DateiPfad = ProjSetup.General.ProjectPath

            ' The temp folder is the staging area: every XML file and the .ttkgp are written here
            ' first, zipped, then deleted.
            If Not System.IO.Directory.Exists(ProjSetup.General.PathToTempFolder) Then
                System.IO.Directory.CreateDirectory(ProjSetup.General.PathToTempFolder)
            End If

            'BackupFile
            Try
                ' The current archive is copied to .BAK, overwriting any older backup. A failing
                ' copy is ignored so the save still goes ahead.
                If File.Exists(DateiPfad & "\" & ProjSetup.General.ProjectName & ".MKS") Then File.Copy(DateiPfad & "\" & ProjSetup.General.ProjectName & ".MKS", DateiPfad & "\" & ProjSetup.General.ProjectName & ".BAK", True)
            Catch ex As Exception

            End Try

            ' This runs before the layer list is serialised, so the XML reflects the list as this
            ' call leaves it.
            LayerV.RemoveDeletedLayers()

            'Save LayerVerwaltung
            LayerV.SaveAsXML(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_LayerV.XML")
            ProjSetup.SaveAsXML(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_Setup.XML")
            Spek_dB.SaveAsXML(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_Spektren_dB.XML")
            RSpek_dB.SaveAsXML(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_RSpektren_dB.XML")
            RWirk_dB.SaveAsXML(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_RWirkung_dB.XML")
            Zug_dB.SaveAsXML(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_ZugKlassen_dB.XML")
            Zug_dB_Schall_03_12.SaveAsXML(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_ZugKlassen_Schall_03_12_dB.XML")

            ' This runs before EmissionsTabellenListe is written, so the list's XML includes
            ' whatever this call stores into it.
            Emission_Tabelle.Save_Actual_DataTable_to_Tables()
            EmissionsTabellenListe.SaveAsXML(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_Emissions_Tabellen.XML")

            ' Unlike the other files, this name has no project prefix, so it has the same entry
            ' name in every archive.
            PrintTemplates.SaveAsXML(ProjSetup.General.PathToTempFolder & "\" & "PrintTemplates.XML")

            'Temporäre Datei
            temp = ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & ".ttkgp"
            ' Any earlier .ttkgp is removed so SaveProjectAs starts from a fresh file.
            If File.Exists(temp) Then
                File.Delete(temp)
            End If

            GIS.SaveProjectAs(temp)
            Try
                ' The "Selection" layer is deleted before saving so it is not stored with the
                ' project; AddSelectionLayer puts it back after the archive is written.
                If Not IsNothing(GIS.Get("Selection")) Then GIS.Delete("Selection")
                GIS.SaveAll()
            Catch ex As Exception
                ' This is the fallback when SaveAll throws. Each layer is saved on its own, a
                ' failing layer only shows its message, and the project file is then saved.
                For SLayer As Integer = 0 To GIS.Items.Count - 1
                    Try
                        GIS.Items(SLayer).SaveAll()
                    Catch ex_1 As Exception
                        MsgBox(ex_1.Message)
                    End Try
                Next
                GIS.SaveProject()
            End Try


            ' These names must match the files written above. ZipFiles skips paths that do not
            ' exist, so a file that failed to write is simply missing from the archive.
            FileList.Add(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_LayerV.XML")
            FileList.Add(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_Setup.XML")
            FileList.Add(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & ".ttkgp")
            FileList.Add(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_Spektren_dB.XML")
            FileList.Add(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_RSpektren_dB.XML")
            FileList.Add(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_RWirkung_dB.XML")
            FileList.Add(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_ZugKlassen_dB.XML")
            FileList.Add(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_Emissions_Tabellen.XML")
            FileList.Add(ProjSetup.General.PathToTempFolder & "\" & ProjSetup.General.ProjectName & "_ZugKlassen_Schall_03_12_dB.XML")

            FileList.Add(ProjSetup.General.PathToTempFolder & "\" & "PrintTemplates.XML")


            Dateiname = ProjSetup.General.ProjectName

            'Zip-File nach ProjName Speichern
            If File.Exists(DateiPfad & "\" & Dateiname & ".MKS") Then File.Delete(DateiPfad & "\" & Dateiname & ".MKS")
            ' The old .MKS was deleted just before, and its content survives only in the .BAK
            ' copy.
            Me.ZipFiles(DateiPfad & "\" & Dateiname & ".MKS", FileList.ToArray)

            System.Threading.Thread.Sleep(300)
            'Lösche alle Dateien aus TEMP
            Funktionen.DeleteAllFilesInFolder(ProjSetup.General.PathToTempFolder)

            ' The undo history is cleared after each save, so earlier steps cannot be undone past
            ' it.
            Undo.ResetUndoList()

            ' The thumbnail of the current visible extent goes to the picture folder. Errors are
            ' swallowed so an export problem does not fail the save.
            Try
                'Save Thumbnail
                GIS.ExportToImage(ProjSetup.General.PathToPictureFolder & "\_thumb.png", GIS.VisibleExtent, 200, 0, 100, 0, 96)
            Catch ex As Exception

            End Try

            ' This restores the working state after the save: the shape table is cleared and the
            ' selection layer removed at the GIS save step is recreated.
            Call ClearShpTab()
            Call AddSelectionLayer()

            Me.Enabled = True

            If Sprache = Sprachen.deutsch Then
                Me.Notify("Projekt gespeichert")
            Else
                Me.Notify("Project Saved")
            End If


        Catch ex As Exception
            ' On any failure the form is re-enabled and the message is shown. Finally returns
            ' focus to the form in every case.
            Me.Enabled = True

            MsgBox(ex.Message)
        Finally
            Me.Focus()
        End Try
    End Sub


    ''' <summary>
    ''' Each existing path becomes one entry named by its file name only, with no folders, at
    ''' compression level 5, stamped with the current time. For example, "C:\T\P_Setup.XML" becomes
    ''' the entry "P_Setup.XML". Paths that do not exist are skipped without notice.
    ''' </summary>
    Public Sub ZipFiles(ByVal DestinationPath As String, ByVal _Paths As String())

        Dim outPutStream As ZipOutputStream
        outPutStream = New ZipOutputStream(File.Create(DestinationPath))
        outPutStream.SetLevel(5)
        ' In VB the bound is the upper index, so this buffer holds 4097 bytes; it is reused for
        ' every file.
        Dim btBuffer As Byte() = New Byte(4096) {}

        For Each _Path As String In _Paths
            If System.IO.File.Exists(_Path) Then

                Dim zipEntry As ZipEntry = New ZipEntry(System.IO.Path.GetFileName(_Path))
                zipEntry.DateTime = DateTime.Now
                outPutStream.PutNextEntry(zipEntry)
                Dim oFileStream As FileStream = File.OpenRead(_Path)
                Dim iStreamSize As Integer = 1
                ' The size starts at 1 so the loop is entered. It ends when Read returns 0 at end
                ' of file, and that last Write of 0 bytes adds nothing.
                Do While iStreamSize > 0
                    iStreamSize = oFileStream.Read(btBuffer, 0, btBuffer.Length)
                    outPutStream.Write(btBuffer, 0, iStreamSize)
                Loop
                oFileStream.Close()

            End If
        Next
        ' Finish writes the archive's central directory; without it the .MKS would not be a
        ' readable zip. Close also closes the file stream from File.Create.
        outPutStream.Finish()
        outPutStream.Close()
    End Sub

    ''' <summary>
    ''' Path is the chosen archive file, for example "C:\Data\Road.MKS". The project folder becomes
    ''' that name without its extension in the same directory: "C:\Data\Road". An empty path does
    ''' nothing.
    ''' </summary>
    Public Sub CreateNewProject(ByVal Path As String)

        If Len(Path) > 0 Then
            'Name aus der Form holen.

            Dim FI As New IO.FileInfo(Path)

            Dim ProjectPath As String

            ' A root directory such as "C:\" already ends with a backslash, so none is added;
            ' otherwise "\" joins directory and name.
            If FI.DirectoryName.EndsWith("\") Then
                ProjectPath = FI.DirectoryName & FI.Name.Substring(0, FI.Name.Length - FI.Extension.Length)
            Else
                ProjectPath = FI.DirectoryName & "\" & FI.Name.Substring(0, FI.Name.Length - FI.Extension.Length)
            End If

            'Ordner einrichten
            Dim FilePath As String
            ' A new project is only set up when the folder does not exist yet. Otherwise an error
            ' box is shown and the open project is left untouched.
            If Not My.Computer.FileSystem.DirectoryExists(ProjectPath) Then
                My.Computer.FileSystem.CreateDirectory(ProjectPath)

                'File setzen
                FilePath = ProjectPath & "\" & FI.Name

                ' The open project is closed and every store and view is emptied. Exceptions are
                ' swallowed, so a partial teardown still goes on to the new setup.
                Try
                    GIS.Close()
                    EmissionsTabellenListe.Tabellen.Clear()

                    Emission_Tabelle.Close()
                    Call DeselectAllShapes()
                    Call ClearShpTab()

                    Spek_dB.SpektrenBL.Clear()
                    RSpek_dB.RSpektrenBL.Clear()
                    RWirk_dB.RWirkungBL.Clear()
                    Zug_dB.ZugBL.Clear()

                    If Not IsNothing(EinzelPunkt_Erg_Form) Then EinzelPunkt_Erg_Form.Close() : EinzelPunkt_Erg_Form = Nothing

                    LayerV.LayerListe.Clear()
                    Me.ToolStripComboBox1.Items.Clear()

                    If FormIsLoaded("Ansicht3D_v6") Then Ansicht3D_v6.Close()
                Catch ex As Exception
                End Try

                ' A fresh setup replaces the old one; everything below writes into this new
                ' object.
                ProjSetup = New SetupClass2

                Dim ProgName As String
                If Messkataster Then
                    ProgName = "Messkataster    "
                Else
                    ProgName = "MAPANDGIS    "
                End If


                ' The last four characters are dropped, so "Road.MKS" gives "Road". This matches
                ' the folder name only for a dot plus three-letter extension.
                ProjSetup.General.ProjectName = FI.Name.Substring(0, FI.Name.Length - 4)

                SetupClass.CreateProjectFolder(ProjectPath, ProjSetup.General.ProjectName)

                'Pfad dem Setup beifügen
                ProjSetup.General.ProjectPath = ProjectPath


                ' The window title joins the program prefix chosen above with the project path and
                ' name.
                Me.Text = ProgName & ProjSetup.General.ProjectPath & "\" & ProjSetup.General.ProjectName.ToString & "   Telvilor Schalltechnik GmbH"

                ' The starting view covers 1000 to 2000 on both axes. It is applied only after the
                ' save and the selection layer are in place.
                Dim Extent As TGIS_Extent = New TGIS_Extent
                Extent = TGIS_Utils.GisExtent(1000, 1000, 2000, 2000)
                ' ProjectPath must be set before this call, because SaveProject returns at once
                ' while it is Nothing; this writes the first .MKS.
                Call SaveProject()


                ' SaveProject has already added a selection layer without an extent; this call
                ' passes the initial extent.
                Call AddSelectionLayer(Extent)

                'Templates
                PrintTemplates.ResetTemplates()

                GIS_Legend.GIS_Viewer = GIS

                Call saveFileSettings(ProjSetup.General.ProjectPath & "\" & ProjSetup.General.ProjectName & ".MKS")

                GIS.VisibleExtent = Extent
                GIS.Update()
                Me.Notify("New Project Created")
            Else
                MsgBox("Project name already exist!", MsgBoxStyle.Critical)
                Exit Sub
            End If

        End If

    End Sub


    ''' <summary>
    ''' Each text line becomes one arc shape in a new layer named after the file without its
    ''' extension. Tokens split on ";" and then on a space; tokens with fewer than two parts are
    ''' ignored. The first usable token's second part is the level, and later tokens are X and Y. So
    ''' "H 55.5;100 200;110 205" gives level 55.5 and points (100,200) and (110,205). Object kinds
    ''' other than these two return False.
    ''' </summary>
    Public Function TransformConurLineToShapeFile(ByVal Pfad As String, ByVal ObjArt As Objektarten) As Boolean

        Dim LayerOriginal As New TGIS_LayerSHP

        Dim DelimiterChar As String

        DelimiterChar = ";"

        Dim PfadO As String
        Dim Trennzeichenlist() As String

        Dim Wert As String

        PfadO = Pfad

        Dim fi As IO.FileInfo = New System.IO.FileInfo(Pfad)

        Dim LayerName As String = fi.Name.Replace(fi.Extension, "")

        Select Case ObjArt
            Case Objektarten.Höhenlinien
                Call CreateNewLayer(LayerName, TGIS_ShapeType.Arc, Objektarten.Höhenlinien, LayerVerwaltung.dBFelder.Höhenlinie, LayerVerwaltung.dBFelder.HöhenlinieErg)
            Case Objektarten.Isolinien
                Call CreateNewLayer(LayerName, TGIS_ShapeType.Arc, Objektarten.Isolinien, LayerVerwaltung.dBFelder.Isolinien, LayerVerwaltung.dBFelder.IsolinienErg)
            Case Else
                Exit Function
        End Select

        ' The layer just created by CreateNewLayer is fetched by its name to receive the shapes.
        LayerOriginal = GIS.Get(LayerName)

        Dim r As New System.IO.StreamReader(Pfad)

        Dim Z As String = ""
        Dim zaehler As Integer = 0

        Dim Trennzeichenlist1() As String

        Dim PoA As TGIS_Point
        PoA = New TGIS_Point

        Dim IL As Double

        Dim FirstStrang As Boolean
        Dim ShpTEMP As TGIS_Shape


        Do
            Z = r.ReadLine()
            zaehler = zaehler + 1
            ' ReadLine returns Nothing at end of file, which ends the loop; zaehler only counts
            ' lines.
            If IsNothing(Z) Then Exit Do

            Trennzeichenlist = Z.Split(";")

            FirstStrang = True

            ' A shape is created for every line, even one with no usable coordinates. The extent
            ' lock is held while points are added and released by Unlock below.
            ShpTEMP = CType(LayerOriginal.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Arc), TatukGIS.NDK.TGIS_Shape)
            ShpTEMP.Lock(TGIS_Lock.Extent)
            ShpTEMP.AddPart()

            For Each Wert In Trennzeichenlist

                Trennzeichenlist1 = Wert.Split(" ")

                If Trennzeichenlist1.Length > 1 Then

                    If FirstStrang Then
                        ' Val reads the leading numeric text and yields 0 for non-numeric input,
                        ' so a bad level or coordinate becomes 0, not an error.
                        IL = Val(Trennzeichenlist1(1))

                        Select Case ObjArt
                            Case Objektarten.Höhenlinien
                                ShpTEMP.SetField("Z1_Abs", IL)
                            Case Objektarten.Isolinien
                                ShpTEMP.SetField("VALUE", IL)
                        End Select

                        FirstStrang = False
                    Else
                        PoA.X = CDbl(Val(Trennzeichenlist1(0)))
                        PoA.Y = CDbl(Val(Trennzeichenlist1(1)))
                        ShpTEMP.AddPoint(PoA)
                    End If
                End If
            Next
            ShpTEMP.Unlock()
        Loop
        r.Close()
        r.Dispose()

        ' The layer extent is recalculated once after all shapes are added, not per shape.
        LayerOriginal.RecalcExtent()
        GIS.Update()

        Return True

    End Function

    ''' <summary>
    ''' All of the layer's pixel parameters are replaced: fixed defaults, then altitude zones. Zone
    ''' 1 is fixed, and palette entries are numbered from 2 in dictionary order. An entry with low
    ''' 40, high 45, colour 123 and text "A" becomes "Pixel.AltitudeMapZone2=40, 45, 123, A"; the
    ''' text part is omitted when empty.
    ''' </summary>
    Public Sub SetNewPalette(ByVal LayerName As String, ByVal Palette As String)


        Dim l2 As TGIS_LayerAbstract
        Dim i As Integer
        Dim strl As New TGIS_Strings

        l2 = GIS.Get(LayerName)
        ' Clearing first ensures zones from an earlier palette do not remain when the new one has
        ' fewer entries.
        l2.ParamsList.Clear()
        i = 2

        strl.Add("Pixel.Page = 0")
        strl.Add("Pixel.RedBand = 0 ")
        strl.Add("Pixel.GreenBand = 0 ")
        strl.Add("Pixel.BlueBand = 0 ")
        strl.Add("Pixel.GridBand = 0 ")
        strl.Add("Pixel.GridNoValue = -1 ")
        strl.Add("Pixel.GridShadow = NO")
        strl.Add("Pixel.Red = 0 ")
        strl.Add("Pixel.Green = 0 ")
        strl.Add("Pixel.Blue = 0 ")
        strl.Add("Pixel.Brightness = 0 ")
        strl.Add("Pixel.Contrast = 0 ")
        strl.Add("Pixel.Inversion = NO ")
        strl.Add("Pixel.GrayScale = NO ")
        strl.Add("Pixel.Histogram = NO ")
        strl.Add("Pixel.HistogramPath= ")
        strl.Add("Pixel.AltitudeMapZone1=-99, -99, 16777215")
        Dim s As String
        Dim a As KeyValuePair(Of Integer, FarbDefinitionLärmkarte.FarbDefinition.ColDef)


        For Each a In FarbDefinitionLK.myDef(Palette).ColorDef
            s = ""
            s = s & "=" & a.Value.LowValue
            s = s & ", " & a.Value.HighValue
            s = s & ", " & a.Value.LowColor(1)
            If a.Value.Text <> "" Then s = s & ", " & a.Value.Text
            strl.Add("Pixel.AltitudeMapZone" & i & s)
            i = i + 1
        Next
        l2.ParamsList.LoadFromStrings(strl)

        GIS.Update()

    End Sub

    ''' <summary>
    ''' The list shows one item per field from GetAlleFelder, skipping "&lt;-" and empty names.
    ''' Image 1 marks a field that has an entry in FeldZuordnung, and image 0 one that has none. The
    ''' tooltip is the field's attribute text, or empty when the lookup throws.
    ''' </summary>
    Public Sub InitListView1(ByVal _layerName As String)
        ListView1.Clear()
        Select Case Sprache
            Case Sprachen.deutsch
                ListView1.Columns.Add("Verfügbare Schlüssel", 115)
            Case Sprachen.english
                ListView1.Columns.Add("Recommendet Keys", 115)
            Case Else
                ListView1.Columns.Add("Recomendet Keys", 115)
        End Select

        Dim AlleDBFelder As String()
        Dim AlleFelder As String()


        AlleDBFelder = LayerV.LayerListe(_layerName).GetBelegteFelder

        AlleFelder = LayerV.LayerListe(_layerName).GetAlleFelder

        For Each a As String In AlleFelder
            If a <> "<-" And a <> "" Then
                Dim ll As New ListViewItem
                If LayerV.LayerListe(_layerName).FeldZuordnung.ContainsKey(a) Then
                    ll.ImageIndex = 1
                Else
                    ll.ImageIndex = 0
                End If
                ll.Text = a
                Try
                    ll.ToolTipText = LayerV.LayerListe(_layerName).GetAttribute(a).Attribut
                Catch ex As Exception
                    ll.ToolTipText = ""
                End Try

                ListView1.Items.Add(ll)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Only vector layers are handled; for any other layer TryCast gives Nothing and the panels are
    ''' left as they were. The grid gets one row per field index, and rows of deleted fields stay
    ''' empty. The classification column and ListView1 are only filled when LayerV knows the layer.
    ''' </summary>
    Public Sub ErstelleLayerEigenschaften(ByVal LayerName As String)

        Dim Layer2 As New TGIS_LayerVector

        Dim SelectedLayer As TGIS_LayerVector

        Layer2 = TryCast(GIS.Get(LayerName), TGIS_LayerVector)
        SelectedLayer = Layer2

        If Not IsNothing(SelectedLayer) Then

            Dim Extent As TGIS_Extent

            Dim i As Integer
            Dim b As Integer


            TextBox1.Text = SelectedLayer.FileInfo & vbCrLf
            TextBox1.Text = TextBox1.Text & SelectedLayer.SupportedShapes.ToString & vbCrLf

            Extent = SelectedLayer.Extent
            ' The extent is shown as "XMin, YMin / XMax, YMax", rounded to two decimals.
            TextBox1.Text = TextBox1.Text & "Extent: " & Math.Round(Extent.XMin, 2) & ", " & Math.Round(Extent.YMin, 2) & " / " & Math.Round(Extent.XMax, 2) & ", " & Math.Round(Extent.YMax, 2)


            i = SelectedLayer.Fields.Count

            Me.DataGridView1.Rows.Clear()
            Me.DataGridView1.Columns.Clear()

            Me.DataGridView1.ColumnCount = 2
            Me.Selection_dB_List.DropDownItems.Clear()
            Me.Query_Layer_List.DropDownItems.Clear()
            Me.SelectionQuery.AutoCompleteCustomSource.Clear()
            ListView1.Clear()

            If i > 0 Then


                Me.DataGridView1.Rows.Add(i)
                DataGridView1.ColumnHeadersVisible = True
                Me.DataGridView1.Columns(0).Name = "DB"
                Me.DataGridView1.Columns(1).Name = "Classification"
                Dim S As String


                If LayerV.LayerListe.ContainsKey(LayerName) Then
                    If Not IsNothing(LayerV.LayerListe(LayerName).QueryList) Then
                        For Each S In LayerV.LayerListe(LayerName).QueryList
                            Me.Query_Layer_List.DropDownItems.Add(S)
                        Next
                    End If
                End If
                ' These three built-in fields are listed first, so GIS_UID becomes the preselected
                ' item below.
                Me.Selection_dB_List.DropDownItems.Add("GIS_UID")
                Me.Selection_dB_List.DropDownItems.Add("GIS_AREA")
                Me.Selection_dB_List.DropDownItems.Add("GIS_LENGTH")

                Dim namen As String
                Dim namen2 As String
                Dim tempKEY As String

                ' This maps a key to its grid row. Because b indexes both FieldInfo and
                ' DataGridView1.Rows, a row lines up with its field. Add throws if two fields
                ' resolve to the same key.
                Dim FieldOnDataBaseIndex As New Dictionary(Of String, Integer)

                For b = 0 To i - 1
                    If Not SelectedLayer.FieldInfo(b).Deleted Then
                        namen = SelectedLayer.FieldInfo(b).NewName
                        namen2 = ""

                        Me.Selection_dB_List.DropDownItems.Add(namen)
                        Me.SelectionQuery.AutoCompleteCustomSource.Add(namen)

                        Me.DataGridView1.Rows(b).Cells(0).Value = namen


                        If LayerV.LayerListe.ContainsKey(LayerName) Then

                            If (SelectedLayer.FindField(namen)) > -1 Then

                                Select Case SelectedLayer.FieldInfo(SelectedLayer.FindField(namen)).FieldType
                                    Case TGIS_FieldType.Boolean
                                        Me.DataGridView1.Rows(b).Cells(0).ToolTipText = "Fieldtype: Boolean"
                                    Case TGIS_FieldType.Date
                                        Me.DataGridView1.Rows(b).Cells(0).ToolTipText = "Fieldtype: Date"
                                    Case TGIS_FieldType.Float
                                        Me.DataGridView1.Rows(b).Cells(0).ToolTipText = "Fieldtype: Float"
                                    Case TGIS_FieldType.Number
                                        Me.DataGridView1.Rows(b).Cells(0).ToolTipText = "Fieldtype: Number"
                                    Case TGIS_FieldType.String
                                        Me.DataGridView1.Rows(b).Cells(0).ToolTipText = "Fieldtype: String"
                                End Select

                                tempKEY = LayerV.LayerListe(LayerName).FindKey_by_dBFieldName(namen)

                                ' A field with no assigned key gets no mapping, so its
                                ' Classification cell stays empty.
                                If Len(tempKEY) <> 0 Then
                                    FieldOnDataBaseIndex.Add(tempKEY, b)
                                End If

                            End If
                        End If
                    End If

                Next

                If Selection_dB_List.DropDownItems.Count > 0 Then Selection_dB_List.DropDownItems(0).Select()

                Dim AlleFelder As String()
                Dim Zielfeld As Integer

                If LayerV.LayerListe.ContainsKey(LayerName) Then

                    ' Each key from GetAlleFelder that has a mapped field is written into that
                    ' field's row with its attribute as tooltip. For example, a key mapped to
                    ' field 3 fills row 3's Classification cell.
                    If LayerV.LayerListe(LayerName).FeldZuordnung.Count > 0 Then
                        AlleFelder = LayerV.LayerListe(LayerName).GetAlleFelder
                        For Each c As String In AlleFelder
                            Zielfeld = -1
                            If FieldOnDataBaseIndex.ContainsKey(c) Then Zielfeld = FieldOnDataBaseIndex(c)
                            If Zielfeld >= 0 Then
                                Me.DataGridView1.Rows(Zielfeld).Cells(1).Value = c
                                Me.DataGridView1.Rows(Zielfeld).Cells(1).ToolTipText = LayerV.LayerListe(LayerName).GetAttribute(c).Attribut
                            End If
                        Next
                    End If

                    ' ListView1 is refilled only on this path, when the layer has fields and is
                    ' known to LayerV.
                    Call InitListView1(LayerName)

                End If

            End If

        End If
    End Sub



End Class
