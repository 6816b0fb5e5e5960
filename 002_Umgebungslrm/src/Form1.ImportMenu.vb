' Menu handlers that bring outside data into the map control GIS and record each new layer in
' LayerV.LayerListe. A QSI manifest is read line by line and each shapefile key in its [Files]
' section is passed to ImportShapeLayer with an object type. Grid, ADF and GRD noise maps are
' first copied into ProjSetup.General.PathToGridFolder, then opened from there. Their extent is
' set, they are added to GIS, and then registered. DGM text files become a new point layer built
' shape by shape. OpenFileDialog1 is shared by several handlers, so a Filter, DefaultExt or
' Multiselect value set by one handler stays in place for the next one that does not reset it.
#Region "Imports"

Imports System.IO
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports Umgebungslärm.Funktionen

#End Region

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Eigenschaften"

#End Region ' Eigenschaften

#Region "Shape-Import Properties"

    ''' <summary>
    ''' Only lines inside the [Files] section are used. A header line switches ImportOK on for
    ''' [Files] and off for any other section, and key=value lines are then dispatched by key. The
    ''' reader is closed only when ReadLine returns Nothing, so an exception thrown inside the loop
    ''' leaves the method with the file still open.
    ''' </summary>
    Private Sub QSIToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles QSIToolStripMenuItem.Click
        Dim ImportOK As Boolean = False
        Dim Zeile As String


        OpenFileDialog1.Filter = "QSI (.qsi)|*.qsi"
        OpenFileDialog1.DefaultExt = "qsi"
        OpenFileDialog1.FilterIndex = 1

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim sReader As StreamReader
            Dim Teile() As String
            sReader = New StreamReader(Me.OpenFileDialog1.FileName)

            Do
                Zeile = sReader.ReadLine()
                ' End of file is the only way out of the Do loop, which has no exit condition of
                ' its own.
                If IsNothing(Zeile) Then
                    sReader.Close()
                    Exit Sub
                Else

                    ' The pattern [[]* matches any line starting with "[". A later section such as
                    ' [Other] turns ImportOK off again, so entries after it are skipped.
                    If Zeile Like "[[]*" Then
                        If Zeile.Contains("[Files]") Then ImportOK = True Else ImportOK = False
                    End If
                    Teile = Zeile.Split("="c)
                    ' The line must split into exactly two parts. A value that itself contains "="
                    ' gives three parts and is ignored. Lines without "=" are ignored too.
                    If Teile.Length = 2 And ImportOK = True Then
                        Dim InputShapefileQSI As FileInfo = New FileInfo(OpenFileDialog1.FileName)
                        Dim InputShapefileInfo As FileInfo
                        ' A value with a backslash is taken as a path without extension. Otherwise
                        ' it is resolved against the QSI's folder. Example: "road=streets" in
                        ' C:\p\a.qsi gives C:\p\streets.shp, and "road=D:\x\streets" gives
                        ' D:\x\streets.shp. In both cases ".shp" is appended.
                        If Teile(1).ToString.Contains("\") Then InputShapefileInfo = New FileInfo(Teile(1) & ".shp") Else InputShapefileInfo = New FileInfo(InputShapefileQSI.DirectoryName & "\" & Teile(1) & ".shp")
                        Dim ShapefileExist As Boolean = My.Computer.FileSystem.FileExists(InputShapefileInfo.FullName)
                        Select Case Teile(0)
                            Case "srcp" ' PunktQuellen
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Punktquelle)
                            Case "srcl" 'LinienQuelle
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Linienquelle)
                            Case "srca" 'FlächenQuelle
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Flächenquelle)
                            Case "road" 'Strasse
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Strasse)
                            Case "rail" 'Schiene
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Schiene)
                            Case "park" 'Parkplatz
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Parkplatz)
                            Case "recv" 'Immissionspunkte
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Immissionspunkte)
                            Case "cros" 'Ampel
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Ampel)
                            Case "bldg" 'Gebaeude
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Gebäude)
                            Case "barr" 'Schallschirme
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Schallschirme)
                            Case "hlin" 'Böschung
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Böschung)
                            Case "hgpt" 'HoehenPunkte
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Hoehenpunkte)
                            Case "gabs" 'Bodeneigenschaften/Festigkeit
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Bodeneigenschaften)
                            Case "area" 'Bewuchs-Fläche
                                ImportShapeLayer(InputShapefileInfo.FullName, Objektarten.Bewuchs)
                            ' The keys "trcl" and "dipa" are recognised but do nothing, and any
                            ' key not listed here is skipped silently.
                            Case "trcl" 'tunnel
                            Case "spec" 'Spektren-Dateiname
                                ' The spectrum table is always looked up in the QSI's own folder
                                ' with a .dbf extension. The backslash rule used for shapefiles is
                                ' not applied here.
                                Import_Spek_dB(InputShapefileQSI.DirectoryName & "\" & Teile(1) & ".dbf")
                            Case "dipa"
                        End Select

                    End If
                End If

            Loop

        End If
    End Sub
    ''' <summary>
    ''' Nothing happens without a project path. Every selected image is handed to ImportImage with
    ''' the same two flags.
    ''' </summary>
    Private Sub ImageToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ImageToolStripMenuItem.Click
        If IsNothing(ProjSetup.General.ProjectPath) = True Then Exit Sub
        OpenFileDialog1.Filter = "(*.jpg,*.tif,*.bmp,*.png,*.bil,*.ecw,*.sid,*gif)|*.jpg;*.tif;*.bmp;*.png;*.bil;*.ecw;*.sid;*gif"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = True

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each ImageFile As String In OpenFileDialog1.FileNames
                ImportImage(ImageFile, False, True)
            Next
        End If


    End Sub
    ''' <summary>
    ''' Sets Multiselect to True, and it stays that way for later dialogs. Each chosen file is
    ''' imported on its own through Import_Gridfile.
    ''' </summary>
    Private Sub GridFileToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles GridFileToolStripMenuItem.Click
        If IsNothing(ProjSetup.General.ProjectPath) = True Then Exit Sub
        OpenFileDialog1.Filter = "Grid File (.grd)|*.grd|*.*)|*.*"
        OpenFileDialog1.DefaultExt = "grd"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.Multiselect = True

        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For Each Gridfile As String In OpenFileDialog1.FileNames
                Import_Gridfile(Gridfile)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies a grid into the project grid folder and opens it from there as a GRD layer. It then
    ''' sets the extent from GridInfo, adds the layer to GIS and zooms to it. An exception anywhere
    ''' ends the import with no message.
    ''' </summary>
    Public Sub Import_Gridfile(ByVal Pfad As String)
        If IsNothing(ProjSetup.General.ProjectPath) = True Then Exit Sub
        Try
            If Len(Pfad) > 0 Then
                Dim GridFileNameInput As FileInfo = New FileInfo(Pfad)

                Dim GridFileName As String = ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name

                Dim GridFileOutput As FileInfo = New FileInfo(GridFileName)
                ' The layer name is the file name with its extension. A second import of the same
                ' name stops here, before anything is copied.
                If Not IsNothing(GIS.Get(GridFileOutput.Name)) Then MsgBox("Layer exists, please remove layer from project!") : Exit Sub
                If Not System.IO.Directory.Exists(ProjSetup.General.PathToGridFolder) Then
                    System.IO.Directory.CreateDirectory(ProjSetup.General.PathToGridFolder)
                End If


                ' A file already sitting in the grid folder is opened in place. Otherwise it is
                ' copied. If a copy already exists, the user decides whether to overwrite it.
                ' Answering No keeps and opens the older file in the grid folder.
                If GridFileNameInput.DirectoryName = ProjSetup.General.PathToGridFolder Then
                Else
                    If Not System.IO.File.Exists(ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name) Then
                        System.IO.File.Copy(Pfad, ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name)
                    Else
                        If MsgBox("Overwrite Existing File?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            System.IO.File.Copy(Pfad, ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name, True)
                        End If
                    End If
                End If

                Dim Ausdehnung As New TGIS_Extent
                Dim GridLayer As New TGIS_LayerGRD

                GridLayer.Path = GridFileName

                GridLayer.Name = GridFileOutput.Name
                GridLayer.Open()

                ' GridInfo reads the copied file, and its XY bounds are set as the layer extent
                ' before RecalcExtent and before the layer is added.
                Dim gridtest As New GridInfo(GridLayer.Path)

                Dim Ausdehnung2 As New TGIS_Extent

                gridtest.CalcXYExtent()

                Ausdehnung2.XMin = gridtest.XMin
                Ausdehnung2.XMax = gridtest.XMax
                Ausdehnung2.YMin = gridtest.YMin
                Ausdehnung2.YMax = gridtest.YMax
                GridLayer.Extent = Ausdehnung2

                GridLayer.RecalcExtent()
                GIS.Add(GridLayer)
                GIS.VisibleExtent = GridLayer.Extent
                GIS.Update()

                ' The bookkeeping entry is keyed by layer name and left as Nicht_Zugewiesen. It is
                ' added only after GIS.Add has succeeded.
                Dim NewLayer As New Layer
                NewLayer.LayerName = GridLayer.Name
                NewLayer.LayerDateiname = GridLayer.Path
                NewLayer.Objektart = Objektarten.Nicht_Zugewiesen
                NewLayer.TatukLayerType = TatukLayerTypes.LayerGRD
                LayerV.LayerListe.Add(NewLayer.LayerName, NewLayer)

                ' Clears only the local reference; GIS still holds the layer it was given.
                GridLayer = Nothing

            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Reads a DGM text file into a new height-point layer, one 3D point shape per line after the
    ''' first. The first line is skipped. Each later line is trimmed and split on commas and spaces,
    ''' with empty tokens removed. Token 1 is X, token 2 is Y (both read with invariant culture) and
    ''' token 4 is Z. Example: "7,3456789.50,5432100.25,0,112.30" gives X=3456789.5, Y=5432100.25
    ''' and Z=112.3.
    ''' </summary>
    Private Sub DGMToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles DGMToolStripMenuItem.Click
        Dim TR As StreamReader = Nothing
        Try
            Dim DGMFileInfo As FileInfo2
            Dim lines As Integer
            Dim ProgressCounter As Double
            Dim Zeile As String
            Dim OpenFileDGM As OpenFileDialog = New OpenFileDialog
            Dim shpDGMLayer As TGIS_LayerSHP

            OpenFileDGM.InitialDirectory = ProjSetup.General.ProjectPath
            OpenFileDGM.Filter = "*.DGM (ATKIS)|*.DGM|All files (*.*)|*.*"
            OpenFileDGM.FilterIndex = 1
            OpenFileDGM.RestoreDirectory = True

            If OpenFileDGM.ShowDialog() = Windows.Forms.DialogResult.OK Then DGMFileInfo = New FileInfo2(OpenFileDGM.FileName) Else Exit Sub

            Dim ShpLayerName As String = DGMFileInfo.NameOExtention

            ' The layer is created first and then fetched back by the same name, so CreateNewLayer
            ' must register it in GIS under ShpLayerName.
            Call CreateNewLayer(ShpLayerName, CType(4, TGIS_ShapeType), Objektarten.Hoehenpunkte, LayerVerwaltung.dBFelder.Hoehenpunkte, LayerVerwaltung.dBFelder.HoehenpunkteErg)
            shpDGMLayer = CType(GIS.Get(ShpLayerName), TGIS_LayerSHP)


            TR = New StreamReader(DGMFileInfo.FullName)
            Dim TeileZeile() As String ' Used to split Lines up to strings


            Dim ZVal As String = ""
            lines = 0
            ToolStripProgressBar1.Value = 0
            Do While True
                Zeile = TR.ReadLine
                If IsNothing(Zeile) Then Exit Do
                ' Progress is each line's length as a share of the file's byte length. Example: a
                ' 50-character line in a 10,000-byte file adds 0.5. Line breaks are not counted,
                ' so the sum stays somewhat below 100 until it is set to 100 at the end.
                ProgressCounter = ProgressCounter + (Zeile.Length / (TR.BaseStream.Length)) * 100
                If ToolStripProgressBar1.Value <= 100 Then ToolStripProgressBar1.Value = CInt(ProgressCounter)

                ' lines counts every line read, so this condition is false only for the first
                ' line.
                If lines > 0 Then
                    Zeile = Zeile.Trim
                    Dim StrArr() As Char = {","c, " "c}
                    TeileZeile = Zeile.Split(StrArr, StringSplitOptions.RemoveEmptyEntries)

                    Dim S3 As TGIS_Shape
                    S3 = shpDGMLayer.CreateShape(CType(4, TGIS_ShapeType), CType(1, TGIS_DimensionType))
                    ' Lock and Unlock bracket the edits to the new shape.
                    S3.Lock(CType(1, TGIS_Lock))
                    S3.AddPart()
                    ' Val reads a leading number with "." as the decimal mark and gives 0 for
                    ' non-numeric text. The resulting string is used both for the point's Z and
                    ' for the Z_Abs field. A line with fewer than five tokens throws, which ends
                    ' the import; points already added stay in the layer.
                    ZVal = CStr(Val(TeileZeile(4)))
                    S3.AddPoint3D(TGIS_Utils.GisPoint3D(Double.Parse(TeileZeile(1), Globalization.CultureInfo.InvariantCulture), Double.Parse(TeileZeile(2), Globalization.CultureInfo.InvariantCulture), CDbl(ZVal), 0))
                    S3.SetField("Z_Abs", ZVal)
                    S3.Unlock()
                End If
                lines = lines + 1
            Loop
            ' The extent is recalculated after all points exist, so the zoom covers them all.
            shpDGMLayer.RecalcExtent()
            ZoomToLayer(shpDGMLayer.Name)
            ToolStripProgressBar1.Value = 100

            TR.Close()
            TR.Dispose()

        Catch ex As Exception
            ' Releases the file if reading failed partway, before the message is shown.
            If TR IsNot Nothing Then TR.Dispose()
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Checks the results path, but copies into PathToGridFolder, which this handler does not
    ''' create, so that folder must already exist. The ADF file is registered as a Lärmkarte and
    ''' shown in the legend.
    ''' </summary>
    Private Sub ADFToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ADFToolStripMenuItem.Click
        If IsNothing(ProjSetup.General.PathToResultsFolder) = True Then Exit Sub
        OpenFileDialog1.Filter = "Grid File (.adf)|*.adf"
        OpenFileDialog1.DefaultExt = "adf"
        OpenFileDialog1.FilterIndex = 1


        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If Len(OpenFileDialog1.FileName) > 0 Then
                Dim GridFileNameInput As FileInfo = New FileInfo(OpenFileDialog1.FileName)

                If Not IsNothing(GIS.Get(GridFileNameInput.Name)) Then MsgBox("Layer exists, please remove layer from project!", MsgBoxStyle.Critical) : Exit Sub

                ' If no copy exists, the file is copied. If a copy exists and the source is a
                ' different path, the copy is replaced. If the user picked the file inside the
                ' grid folder itself, it is used as is.
                If Not System.IO.File.Exists(ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name) Then
                    System.IO.File.Copy(OpenFileDialog1.FileName, ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name)
                ElseIf OpenFileDialog1.FileName <> ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name Then
                    System.IO.File.Delete(ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name)
                    System.IO.File.Copy(OpenFileDialog1.FileName, ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name, True)

                End If
                Dim Ausdehnung As New TGIS_Extent
                Dim NoiseMapLayer As New TGIS_LayerADF
                NoiseMapLayer.Path = ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name
                Dim pathname As New FileInfo(NoiseMapLayer.Path)
                NoiseMapLayer.Name = pathname.Name
                NoiseMapLayer.Open()
                NoiseMapLayer.RecalcExtent()
                GIS.Add(NoiseMapLayer)

                Dim NewLayer As New Layer
                NewLayer.LayerName = NoiseMapLayer.Name
                NewLayer.LayerDateiname = NoiseMapLayer.Path
                NewLayer.Objektart = Objektarten.Lärmkarte
                NewLayer.TatukLayerType = TatukLayerTypes.LayerADF
                LayerV.LayerListe.Add(NewLayer.LayerName, NewLayer)

                ' Zooms to the new layer only after it has been added and registered.
                GIS.VisibleExtent = NoiseMapLayer.Extent

                GIS.Update()
                GIS_Legend.GIS_Layer = NoiseMapLayer
                GIS_Legend.Update()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Imports a GRD noise map. The dialog opens in the results folder. The file is copied into the
    ''' grid folder, created if missing, using the same replace rules as the ADF import. It then
    ''' gets its extent from GridInfo and a standard palette.
    ''' </summary>
    Private Sub NoiseMapToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NoiseMapToolStripMenuItem.Click
        Try
            If IsNothing(ProjSetup.General.PathToResultsFolder) = True Then Exit Sub

            OpenFileDialog1.InitialDirectory = ProjSetup.General.PathToResultsFolder
            OpenFileDialog1.Filter = "Grid File (.grd)|*.grd"
            OpenFileDialog1.DefaultExt = "grd"
            OpenFileDialog1.FilterIndex = 1


            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If Len(OpenFileDialog1.FileName) > 0 Then
                    Dim GridFileNameInput As FileInfo = New FileInfo(OpenFileDialog1.FileName)

                    If Not IsNothing(GIS.Get(GridFileNameInput.Name)) Then MsgBox("Layer exists, please remove layer from project!", MsgBoxStyle.Critical) : Exit Sub

                    If Not System.IO.Directory.Exists(ProjSetup.General.PathToGridFolder) Then
                        System.IO.Directory.CreateDirectory(ProjSetup.General.PathToGridFolder)
                    End If
                    If GridFileNameInput.DirectoryName = ProjSetup.General.PathToGridFolder Then
                    Else
                        If Not System.IO.File.Exists(ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name) Then
                            System.IO.File.Copy(OpenFileDialog1.FileName, ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name)
                        ElseIf OpenFileDialog1.FileName <> ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name Then
                            System.IO.File.Delete(ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name)
                            System.IO.File.Copy(OpenFileDialog1.FileName, ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name, True)

                        End If
                    End If

                    Dim Ausdehnung As New TGIS_Extent
                    Dim NoiseMapLayer As New TGIS_LayerGRD
                    NoiseMapLayer.Path = ProjSetup.General.PathToGridFolder & "\" & GridFileNameInput.Name

                    Dim pathname As New FileInfo(NoiseMapLayer.Path)

                    NoiseMapLayer.Name = pathname.Name
                    NoiseMapLayer.Open()

                    ' CorrectGridFile runs on the copied file after the layer has been opened.
                    Dim Grddat As New GridInfo(NoiseMapLayer.Path)

                    Grddat.CorrectGridFile()

                    Dim Ausdehnung2 As New TGIS_Extent

                    ' A new GridInfo is built from the same path, so CalcXYExtent reads the file
                    ' as it stands after CorrectGridFile.
                    Grddat = New GridInfo(NoiseMapLayer.Path)

                    Grddat.CalcXYExtent()

                    Ausdehnung2.XMin = Grddat.XMin
                    Ausdehnung2.XMax = Grddat.XMax
                    Ausdehnung2.YMin = Grddat.YMin
                    Ausdehnung2.YMax = Grddat.YMax
                    NoiseMapLayer.Extent = Ausdehnung2
                    NoiseMapLayer.RecalcExtent()

                    GIS.Add(NoiseMapLayer)

                    Dim NewLayer As New Layer
                    NewLayer.LayerName = NoiseMapLayer.Name
                    NewLayer.LayerDateiname = NoiseMapLayer.Path
                    NewLayer.Objektart = Objektarten.Lärmkarte
                    NewLayer.TatukLayerType = TatukLayerTypes.LayerGRD
                    LayerV.LayerListe.Add(NewLayer.LayerName, NewLayer)


                    GIS.VisibleExtent = NoiseMapLayer.Extent
                    ' The palette is applied to the GIS layer and stored on the LayerListe entry,
                    ' so both hold the same colours.
                    SetNewPalette(NewLayer.LayerName, FarbDefinitionLK.StandartPalette)
                    LayerV.LayerListe.Item(NewLayer.LayerName).Farbpalette = FarbDefinitionLK.StandartPalette
                    GIS.Update()
                    GIS_Legend.GIS_Layer = NoiseMapLayer
                    GIS_Legend.Update()


                End If
            End If
        Catch ex As Exception
            ' Any error in the import is shown to the user; steps already completed are not rolled
            ' back.
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Passes one SAOS-NP .xew export to ImportFromSAOS. If Multiselect is still set from an
    ''' earlier handler, only the first chosen file is used.
    ''' </summary>
    Private Sub SAOSNPToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SAOSNPToolStripMenuItem.Click
        If IsNothing(ProjSetup.General.ProjectPath) = True Then Exit Sub
        OpenFileDialog1.Filter = "SAOS-NP Export (.xew)|*.xew"
        OpenFileDialog1.FilterIndex = 1
        Dim Result As DialogResult = OpenFileDialog1.ShowDialog()
        If Result = Windows.Forms.DialogResult.OK Then
            ImportFromSAOS(OpenFileDialog1.FileName)
        End If
    End Sub

#End Region ' ImportMenu

End Class
