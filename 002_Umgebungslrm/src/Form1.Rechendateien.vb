' Builds the input files for a per-tile calculation and two rasters from polygon attributes.
' MakeCalkFiles2 empties the calculation folder and walks the layer registry LayerV. Each layer
' goes to a copy, clip or grid-clip helper chosen by its object kind, and one derived layer entry
' is recorded for every tile. The new registry and the project setup are then written as XML
' beside those files. CopyLayer copies a shapefile with its .dbf and .shx companions into the same
' folder. CreateGridFromSHP looks up a polygon layer through GIS and samples its IRW_D and IRW_N
' fields onto two 10-unit grids in the grid folder.
Imports TatukGIS.NDK
Imports System.Math
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports devDept.Eyeshot
Imports devDept.Graphics
Imports devDept.Eyeshot.Entities
Imports Rechenkern


Partial Public Class Form1
    Inherits Form

    ''' <summary>
    ''' Rebuilds the calculation folder from scratch and collects the per-tile layer descriptions in
    ''' a fresh LayerVerwaltung2, leaving LayerV itself as the source. Each source layer yields
    ''' NofKacheln entries, so 4 layers and 3 tiles give 12 entries. The run ends with a message box
    ''' showing the elapsed milliseconds.
    ''' </summary>
    Public Sub MakeCalkFiles2()
        ' LayerV is pruned before the loop below enumerates it, so the pruned layers get no
        ' calculation files or entries.
        LayerV.RemoveDeletedLayers()
        Dim NofKacheln As Integer
        Dim KalkLayers As New LayerVerwaltung2
        ' Tiles are looked up by the string keys "1" to NofKacheln, so the tile collection must
        ' use exactly those keys or the Item call fails.
        NofKacheln = ProjSetup.Kacheln.AnzahlKacheln
        For i = 1 To NofKacheln
            ' Every tile's file list starts empty for this run, which keeps entries from an
            ' earlier run out of it.
            ProjSetup.Kacheln.KachelList.Item(i.ToString).ListOfFiles.Clear()
        Next
        ' The folder is emptied before anything is written, so files from an earlier run with
        ' other layers or more tiles do not remain beside the new ones.
        Funktionen.DeleteAllFilesInFolder(ProjSetup.General.PathToCalculationFolder)
        ' Measures only the layer processing and XML saving, not the deletion above.
        Dim dasisteinextratimer As New HighSpeedTimeGauge
        dasisteinextratimer.Start()
        ' Lay is a key/value entry of the registry. Only its Value, the layer description, is
        ' used.
        For Each Lay In LayerV.LayerListe


            Select Case Lay.Value.Objektart
                ' Immission point layers fall through with no helper call and no registry entry,
                ' so they get no files in the calculation folder.
                Case Objektarten.Immissionspunkte
                Case Objektarten.Punktquelle

                    ' Each vector case calls WriteUID with both numeric arguments zero before its
                    ' copy or clip helper runs. Only the terrain grid case skips this.
                    WriteUID(Lay.Value.LayerName, 0, 0)
                    ' The helper fills these arrays with counts per tile, which are read below at
                    ' indices 1 to NofKacheln. After the call, the arrays must reach at least
                    ' index NofKacheln.
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    ' Point, area, vertical area, parking, embankment, building and the later
                    ' attribute-only kinds use CopyLayerWithBuffer. Line, street, rail, contour
                    ' and screen kinds use ClipLayerWithBuffer instead.
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)
                    ' Creates one entry per tile, carrying over the object kind and field mapping
                    ' unchanged and taking that tile's object and coordinate counts from the
                    ' arrays.
                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        ' Example: source layer "Strasse" and tile 3 give the name "Strasse_3".
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        ' For the same example the file is "<calculation folder>\Strasse_3.shp".
                        ' The file name and the entry name follow the same name_tile pattern.
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        ' Entries are keyed by the tile-suffixed name, so two source layers named
                        ' alike would produce the same key.
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                ' Line sources are clipped rather than copied. The entry-building loop is the same
                ' as for point sources.
                Case Objektarten.Linienquelle

                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    ClipLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)
                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                Case Objektarten.Flächenquelle

                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)

                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                Case Objektarten.SenkrechteFlächenquelle

                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)

                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                ' Streets use the clipping helper like line sources.
                Case Objektarten.Strasse

                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    ClipLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)

                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next
                Case Objektarten.Parkplatz

                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)

                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                ' Rail layers are clipped as well.
                Case Objektarten.Schiene

                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    ClipLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)

                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                ' Contour lines are clipped, with no blank line before the UID call, but otherwise
                ' follow the same steps.
                Case Objektarten.Höhenlinien
                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    ClipLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)

                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                ' Terrain is the one raster case: no WriteUID call, no count arrays, and the
                ' entries point to .grd files instead of .shp.
                Case Objektarten.Gelände

                    ' Produces the terrain data for the tiles through the grid helper. No counts
                    ' come back, so AnzahlObjekte and AnzahlKoordinaten keep their defaults on
                    ' these entries.
                    ClipGridWithBuffer(Lay.Value.LayerName)

                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        ' Example: terrain layer "DGM" on tile 2 yields "<calculation
                        ' folder>\DGM_2.grd".
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".grd"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                ' Embankments are copied, not clipped.
                Case Objektarten.Böschung

                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)

                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next


                ' Buildings are copied with the buffer helper.
                Case Objektarten.Gebäude

                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)

                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                ' Screens are clipped like other linear features.
                Case Objektarten.Schallschirme

                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    ClipLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)

                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.AnzahlObjekte = AnzObjekt(j)
                        kalklayer.AnzahlKoordinaten = AnzKoord(j)
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next
                ' From this case on, the count arrays are filled by the helper but never read.
                ' AnzahlObjekte and AnzahlKoordinaten stay at their defaults on these entries.
                Case Objektarten.Bodeneigenschaften
                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)
                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.Objektart = Lay.Value.Objektart
                        ' This plain name is replaced two lines below by the tile-suffixed name,
                        ' which is the one used as key and in the file name.
                        kalklayer.LayerName = Lay.Value.LayerName
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                ' Vegetation follows the same steps as soil properties: copy, then entries without
                ' counts.
                Case Objektarten.Bewuchs

                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)
                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next


                ' Bridges are handled exactly like soil properties.
                Case Objektarten.Brücke
                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)
                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                ' Land use layers are handled exactly like soil properties.
                Case Objektarten.Nutzung
                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)
                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next

                ' Traffic signal layers are handled exactly like soil properties.
                Case Objektarten.Ampel
                    WriteUID(Lay.Value.LayerName, 0, 0)
                    Dim AnzObjekt(1) As Integer
                    Dim AnzKoord(1) As Integer
                    CopyLayerWithBuffer(Lay.Value.LayerName, AnzObjekt, AnzKoord)
                    For j = 1 To NofKacheln
                        Dim kalklayer As New Layer
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName
                        kalklayer.Objektart = Lay.Value.Objektart
                        kalklayer.LayerName = Lay.Value.LayerName & "_" & j.ToString
                        kalklayer.LayerDateiname = ProjSetup.General.PathToCalculationFolder & "\" & Lay.Value.LayerName & "_" & j.ToString & ".shp"
                        kalklayer.FeldZuordnung = Lay.Value.FeldZuordnung
                        KalkLayers.LayerListe.Add(kalklayer.LayerName, kalklayer)
                    Next
            End Select
        Next
        ' Saved only after every layer is processed, so the XML lists all tile entries. It is
        ' named after the project and lies in the folder that was just filled.
        KalkLayers.SaveAsXML(ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_LayerV.XML")
        ' The setup is saved after the tile file lists were cleared and the helpers ran, so it
        ' reflects the state of this run.
        ProjSetup.SaveAsXML(ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_Setup.XML")
        dasisteinextratimer.Stop()
        ' Shows the elapsed time in a blocking dialog, so the method returns only after the user
        ' closes it.
        MsgBox(dasisteinextratimer.DurationInMilliSeconds)
    End Sub

    ''' <summary>
    ''' Copies a shapefile's main file and its .dbf and .shx companions into the calculation folder
    ''' under their original file names. The layer is looked up by name through GIS and treated as a
    ''' vector layer.
    ''' </summary>
    Public Sub CopyLayer(ByVal LayerName As String)
        Dim GisUtils As New TGIS_Utils
        Dim OldFileName As String = ""
        Dim NewFileName As String
        Dim templayer As TatukGIS.NDK.TGIS_LayerVector = GIS.Get(LayerName)
        Dim Fileinf As FileInfo = New FileInfo(templayer.Path)

        ' If the main file is absent, nothing is copied and the call returns silently.
        If File.Exists(templayer.Path) Then
            File.Copy(templayer.Path, ProjSetup.General.PathToCalculationFolder & "\" & Fileinf.Name)
            ' Companion paths come from swapping the main file's extension. Example:
            ' "C:\Daten\Wege.shp" gives "C:\Daten\Wege.dbf".
            OldFileName = Replace(Fileinf.FullName, Fileinf.Extension, ".dbf")
            NewFileName = ProjSetup.General.PathToCalculationFolder & "\" & Replace(Fileinf.Name, Fileinf.Extension, ".dbf")
            ' File.Copy without the overwrite flag throws if the target already exists or the
            ' source companion is absent. So the folder must not yet hold these names, and both
            ' companions must exist beside the main file.
            File.Copy(OldFileName, NewFileName)

            OldFileName = Replace(Fileinf.FullName, Fileinf.Extension, ".shx")
            NewFileName = ProjSetup.General.PathToCalculationFolder & "\" & Replace(Fileinf.Name, Fileinf.Extension, ".shx")
            File.Copy(OldFileName, NewFileName)

        End If
    End Sub

    ''' <summary>
    ''' Rasterizes the polygon fields IRW_D and IRW_N of a layer onto two grids with 10-unit cells
    ''' covering the layer's extent. Each cell takes the values of the polygons containing its
    ''' sample point, or the no-data value -99 if none does.
    ''' </summary>
    Public Sub CreateGridFromSHP(ByVal LayerName As String)

        Dim Sourcelayer As New TGIS_LayerSHP
        Dim shpenm As TGIS_LayerVectorEnumerator
        Dim shp As TGIS_Shape
        Dim GridSize As Double = 10
        ' The object created in the declaration is replaced by the layer looked up from GIS, so
        ' the grid is sized from that layer's extent.
        Sourcelayer = GIS.Get(LayerName)

        ' Int truncates, so a partial cell at the east or north edge is dropped. Example: an
        ' extent 1234 wide gives 123 columns, and the last 4 units are not covered.
        Dim Cols As Integer = Int((Sourcelayer.Extent.XMax - Sourcelayer.Extent.XMin) / GridSize)
        Dim Rows As Integer = Int((Sourcelayer.Extent.YMax - Sourcelayer.Extent.YMin) / GridSize)
        ' Both grids share columns, rows, lower-left origin, cell size and the no-data value -99.
        ' They differ only in the output file they save to.
        Dim IRWG As EsriGrid = New EsriGrid(Cols, Rows, Sourcelayer.Extent.XMin, Sourcelayer.Extent.YMin, GridSize, -99.0F, ProjSetup.General.PathToGridFolder & "\IRW_D_Grid.grd")
        Dim IRWN As EsriGrid = New EsriGrid(Cols, Rows, Sourcelayer.Extent.XMin, Sourcelayer.Extent.YMin, GridSize, -99.0F, ProjSetup.General.PathToGridFolder & "\IRW_N_Grid.grd")
        Dim dasisteinextratimer As New HighSpeedTimeGauge
        Dim shplist As New List(Of TGIS_Shape)
        dasisteinextratimer.Start()
        ' Shapes within the extent are copied together with their fields into a list. The cell
        ' loop can then test them again for every cell without enumerating the layer once more.
        shpenm = Sourcelayer.Loop(Sourcelayer.Extent)
        For Each shp In shpenm
            Dim _shp As TGIS_Shape = shp.CreateCopy
            _shp.CopyFields(shp)
            shplist.Add(_shp)
        Next
        Dim utils As New TGIS_Utils
        Dim Coord As TatukGIS.NDK.TGIS_Point = New TGIS_Point()

        ' Sampling starts from the grid's lower-left centre values, so row 0 and column 0 are the
        ' south-west cell.
        Dim west As Double = IRWG.XLLCENTER
        Dim south As Double = IRWG.YLLCENTER

        Sourcelayer.UseRTree = True
        For row = 0 To Rows - 1
            ' The step is the literal 10, which equals GridSize here. Sample points stay aligned
            ' with the cells only while the two values agree.
            Coord.Y = south + row * 10

            For col = 0 To Cols - 1
                Coord.X = west + col * 10

                ' Each cell starts as no-data, so a point outside every polygon keeps -99 in both
                ' grids.
                IRWG.GridValue(col, row) = IRWG.NODATA_VALUE
                IRWN.GridValue(col, row) = IRWN.NODATA_VALUE

                ' Every shape is tested for every cell, so 100 by 100 cells with 50 polygons make
                ' 500,000 point-in-polygon tests. Where polygons overlap, the last matching shape
                ' in the list sets the cell.
                For Each shp In shplist
                    If utils.GisIsPointInsidePolygon(Coord, shp) Then
                        ' The field values are converted to Single, so each matching polygon must
                        ' carry both IRW_D and IRW_N with numeric content.
                        Dim vald As Single = CSng(shp.GetField("IRW_D"))
                        Dim valn As Single = CSng(shp.GetField("IRW_N"))
                        IRWG.GridValue(col, row) = vald
                        IRWN.GridValue(col, row) = valn
                    End If
                Next

            Next
        Next

        ' Both grids are written to their files only after every cell is filled.
        IRWG.Save()
        IRWN.Save()
        dasisteinextratimer.Stop()

    End Sub

End Class
