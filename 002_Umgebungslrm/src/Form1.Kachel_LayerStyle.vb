' Builds a grid of 100-unit square tiles on the "GKachel" vector layer and applies per-object-type
' layer styles; the rest are Form1 menu and control handlers. Tiles start at the raster's top-left
' corner (ProjSetup.Raster XMin/YMax) and are numbered row by row, top to bottom. GetCollNr turns
' a tile number into a neighbour's number using that same numbering. InitLayerStyles must run
' before SetLayerStyle, because SetLayerStyle reads the .ini files that InitLayerStyles writes
' into the per-user Styles folder. The handlers share the form's GIS viewer, the selected layer
' name ALayerName and the LayerV.LayerListe entries. ShowBNM_Table parses a building noise XML
' file under the invariant culture.
Imports System.IO
Imports System.Math
Imports System.Threading


Imports TatukGIS.NDK

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the number of a tile in the 3x3 block around tile _nr, in a grid numbered row by row
    ''' with _Cols tiles per row. Fall 1-3 is the row above (left, same, right), 4-6 the same row
    ''' and 9 is lower right; 5 returns _nr itself. Example: _Cols = 35, _nr = 40 gives 4 for Fall 1
    ''' and 76 for Fall 9. Grid edges are not checked: at the first or last column, the ±1 cases
    ''' fall into the neighbouring row, and near the top or bottom the result can be below 1.
    ''' </summary>
    Private Function GetCollNr(_nr As Integer, Fall As Integer, _Cols As Integer) As Integer
        ' Stays -1 when Fall is outside 1..9.
        Dim n As Integer = -1
        Select Case Fall
            Case 1
                n = _nr - _Cols - 1
            Case 2
                n = _nr - _Cols
            Case 3
                n = _nr - _Cols + 1
            Case 4
                n = _nr - 1
            Case 5
                n = _nr
            Case 6
                n = _nr + 1
            Case 7
                n = _nr + _Cols - 1
            Case 8
                n = _nr + _Cols
            Case 9
                n = _nr + _Cols + 1
        End Select

        Return n

    End Function

    ''' <summary>
    ''' Fills the existing "GKachel" layer with 30 rows × 35 columns of 100-unit squares through the
    ''' map editor, numbering them 1 to 1050.
    ''' </summary>
    Sub CreateK()

        Dim projutils As New TatukGIS.NDK.TGIS_Utils
        Dim _row As Integer = 30
        Dim _col As Integer = 35
        Dim _w As Double = 100.0#
        Dim vLayer_i As TatukGIS.NDK.TGIS_LayerSHP
        ' The grid origin is the top-left corner, so X grows with column j and Y falls with row i.
        Dim sPnt As TGIS_Point = New TGIS_Point(ProjSetup.Raster.XMin, ProjSetup.Raster.YMax)
        Dim _nr As Integer
        vLayer_i = GIS.Get("GKachel")
        _nr = 1
        For i = 1 To _row
            For j = 1 To _col

                ' The editor creates the shape as its current shape. Lock, Reset and AddPart then
                ' give it an empty first part, so the points below are its only geometry.
                GIS.Editor.CreateShape(vLayer_i, TatukGIS.NDK.TGIS_Utils.GisPoint(sPnt.X + (j - 1) * _w, sPnt.Y - (i - 1) * _w), TGIS_ShapeType.Polygon)
                CType(GIS.Editor.CurrentShape, TGIS_Shape).Lock(TGIS_Lock.Internal)
                CType(GIS.Editor.CurrentShape, TGIS_Shape).Reset()
                CType(GIS.Editor.CurrentShape, TGIS_Shape).AddPart()

                ' The ring runs top-left, top-right, bottom-right, bottom-left and back to
                ' top-left. For i = 2, j = 3 it spans X from XMin+200 to XMin+300 and Y from
                ' YMax-100 to YMax-200.
                GIS.Editor.CurrentShape.AddPoint(projutils.GisPoint(sPnt.X + (j - 1) * _w, sPnt.Y - (i - 1) * _w))
                GIS.Editor.CurrentShape.AddPoint(projutils.GisPoint(sPnt.X + j * _w, sPnt.Y - (i - 1) * _w))
                GIS.Editor.CurrentShape.AddPoint(projutils.GisPoint(sPnt.X + j * _w, sPnt.Y - (i) * _w))
                GIS.Editor.CurrentShape.AddPoint(projutils.GisPoint(sPnt.X + (j - 1) * _w, sPnt.Y - (i) * _w))
                GIS.Editor.CurrentShape.AddPoint(projutils.GisPoint(sPnt.X + (j - 1) * _w, sPnt.Y - (i - 1) * _w))

                GIS.Editor.CurrentShape.SetField("Name", "Kachel")
                GIS.Editor.CurrentShape.SetField("Nr", _nr.ToString)
                GIS.Editor.CurrentShape.SetField("Type", "Raster")
                ' Unlock ends the internal lock before the shape is handed to the layer.
                CType(GIS.Editor.CurrentShape, TGIS_Shape).Unlock()
                vLayer_i.AddShape(GIS.Editor.CurrentShape)

                ' Nr is (i-1)*35 + j, so i = 2, j = 3 gives 38, matching the numbering GetCollNr
                ' expects.
                _nr += 1
            Next
        Next


    End Sub

    ''' <summary>
    ''' Adds one 100-unit square to "GKachel" and sets only its Nr field. Here _i is the column (X)
    ''' and _j the row (Y), the reverse of the loop variables in CreateK. For example, _i = 3, _j =
    ''' 2 spans X XMin+200..XMin+300 and Y YMax-100..YMax-200.
    ''' </summary>
    Private Sub CreateMyShape(ByVal x As Double, ByVal y As Double, ByVal _nr As Integer, ByVal _i As Integer, ByVal _j As Integer)

        Dim utils As New TatukGIS.NDK.TGIS_Utils
        Dim _w As Double = 100.0#
        Dim sPnt As TGIS_Point = New TGIS_Point(ProjSetup.Raster.XMin, ProjSetup.Raster.YMax)
        ' Nothing is created while the viewer has no layers.
        If GIS.IsEmpty = True Then Exit Sub

        Dim shp As TGIS_Shape = CType(GIS.Get("GKachel"), TGIS_LayerVector).CreateShape(TGIS_ShapeType.Polygon)
        ' The extent lock keeps the shape's extent from being recalculated point by point until
        ' Unlock.
        shp.Lock(TGIS_Lock.Extent)
        shp.AddPart()
        shp.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(sPnt.X + (_i - 1) * _w, sPnt.Y - (_j - 1) * _w))
        shp.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(sPnt.X + (_i) * _w, sPnt.Y - (_j - 1) * _w))
        shp.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(sPnt.X + (_i) * _w, sPnt.Y - (_j) * _w))
        shp.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(sPnt.X + (_i - 1) * _w, sPnt.Y - _j * _w))
        shp.AddPoint(TatukGIS.NDK.TGIS_Utils.GisPoint(sPnt.X + (_i - 1) * _w, sPnt.Y - (_j - 1) * _w))

        shp.SetField("Nr", _nr.ToString)

        shp.Unlock()

    End Sub

    ''' <summary>
    ''' Rebuilds "GKachel" as a new vector layer with the same 30×35 grid. It gives each tile a
    ''' clear fill and then saves the layer.
    ''' </summary>
    Sub cTest()
        Dim _row As Integer = 30
        Dim _col As Integer = 35
        Dim _w As Double = 100.0#

        Dim projutils As New TatukGIS.NDK.TGIS_Utils
        Dim sPnt As TGIS_Point = New TGIS_Point(ProjSetup.Raster.XMin, ProjSetup.Raster.YMax)
        Dim _nr As Integer
        Dim layer1 As New TatukGIS.NDK.TGIS_LayerVector
        layer1.Name = "GKachel"
        layer1.AddField("Name", TatukGIS.NDK.TGIS_FieldType.String, 100, 0)
        layer1.AddField("Nr", TatukGIS.NDK.TGIS_FieldType.String, 100, 0)
        layer1.AddField("Type", TatukGIS.NDK.TGIS_FieldType.String, 100, 0)
        ' WArea and Einwohner are declared as float fields but left unset for every tile.
        layer1.AddField("WArea", TatukGIS.NDK.TGIS_FieldType.Float, 0, 0)
        layer1.AddField("Einwohner", TatukGIS.NDK.TGIS_FieldType.Float, 0, 0)
        ' The new layer takes the viewer's current extent.
        layer1.Extent = GIS.Extent
        ' Any layer already named "GKachel" is deleted before the new one is added, so the viewer
        ' holds only one layer with that name.
        If GIS.Get("GKachel") Is Nothing Then
            GIS.Add(layer1)
        Else
            GIS.Delete("GKachel")
            GIS.Add(layer1)
        End If
        Dim layer2 As TGIS_LayerVector = GIS.Get("GKachel")

        _nr = 1

        Dim shp As TatukGIS.NDK.TGIS_Shape


        For i = 1 To _row
            For j = 1 To _col


                ' Shapes are created directly on layer1, not through the editor as in CreateK.
                shp = layer1.CreateShape(TGIS_ShapeType.Polygon)
                shp.Lock(TGIS_Lock.Extent)

                shp.AddPart()

                shp.AddPoint(projutils.GisPoint(sPnt.X + (j - 1) * _w, sPnt.Y - (i - 1) * _w))
                shp.AddPoint(projutils.GisPoint(sPnt.X + j * _w, sPnt.Y - (i - 1) * _w))
                shp.AddPoint(projutils.GisPoint(sPnt.X + j * _w, sPnt.Y - (i) * _w))
                shp.AddPoint(projutils.GisPoint(sPnt.X + (j - 1) * _w, sPnt.Y - (i) * _w))
                shp.AddPoint(projutils.GisPoint(sPnt.X + (j - 1) * _w, sPnt.Y - (i - 1) * _w))


                shp.SetField("Name", "Kachel")
                shp.SetField("Nr", _nr.ToString)
                shp.SetField("Type", "Raster")

                ' The clear brush draws only the outlines, leaving layers underneath visible.
                shp.Params.Area.Pattern = TGIS_BrushStyle.Clear
                shp.Unlock()

                layer1.AddShape(shp)

                _nr += 1
            Next

        Next
        ' SaveAll is called once, after all 1050 tiles exist.
        layer1.SaveAll()

    End Sub

    ''' <summary>
    ''' Ensures each style .ini file exists in the per-user Styles folder, writing it from the
    ''' embedded resources only when it is missing.
    ''' </summary>
    Sub InitLayerStyles()
        'Kopiert die Layerstyledateien ins das User Setting Verzeichnis
        'Betriebssystem korrekt
        If Not My.Computer.FileSystem.DirectoryExists(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Styles") Then
            My.Computer.FileSystem.CreateDirectory(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Styles")
        End If
        Dim pfad As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Styles"

        ' Because existing files are skipped, a style file already on disk, including an edited
        ' one, is kept across starts.
        If Not My.Computer.FileSystem.FileExists(pfad & "\AreaSource.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\AreaSource.ini", My.Resources.AreaSource, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\Building.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\Building.ini", My.Resources.Building, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\Building_Points.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\Building_Points.ini", My.Resources.Building_Points, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\CalculationArea.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\CalculationArea.ini", My.Resources.CalculationArea, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\Foliage.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\Foliage.ini", My.Resources.Foliage, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\GroundProperty.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\GroundProperty.ini", My.Resources.GroundProperty, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\PointSource.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\PointSource.ini", My.Resources.PointSource, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\ReceiverPoints.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\ReceiverPoints.ini", My.Resources.ReceiverPoints, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\Road.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\Road.ini", My.Resources.Road, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\Screen.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\Screen.ini", My.Resources.Screen, False)
        End If
        ' ContourLines and LineSource are written with WriteAllText, while the other files use
        ' WriteAllBytes.
        If Not My.Computer.FileSystem.FileExists(pfad & "\ContourLines.ini") Then
            My.Computer.FileSystem.WriteAllText(pfad & "\ContourLines.ini", My.Resources.ContourLines, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\LineSource.ini") Then
            My.Computer.FileSystem.WriteAllText(pfad & "\LineSource.ini", My.Resources.LineSource, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\TerrainPoints.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\TerrainPoints.ini", My.Resources.TerrainPoints, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\VerticalAreaSource.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\VerticalAreaSource.ini", My.Resources.VerticalAreaSource, False)
        End If
        If Not My.Computer.FileSystem.FileExists(pfad & "\Modul.ini") Then
            My.Computer.FileSystem.WriteAllBytes(pfad & "\Modul.ini", My.Resources.Modul, False)
        End If

    End Sub
    '-----------------------------------------------------------------------
    Sub SetLayerStyle(_layerName As String, objtyp As Objektarten)
        'Setzt den namentlich angegebene Layerstyle
        Dim pfad As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Styles"
        ' Stays Nothing for object types without a style file, such as Ampel, Brücke or Schiene;
        ' those layers keep their current parameters.
        Dim IniStyle As TatukGIS.NDK.TGIS_Ini = Nothing
        Dim tLayer As TatukGIS.NDK.TGIS_LayerAbstract = GIS.Get(_layerName)

        Select Case objtyp
            Case Objektarten.Ampel
            Case Objektarten.Berechnungsgebiet
                IniStyle = New TGIS_Ini(tLayer, pfad & "\CalculationArea.ini")
            Case Objektarten.Bewuchs
                IniStyle = New TGIS_Ini(tLayer, pfad & "\Foliage.ini")
            Case Objektarten.Bodeneigenschaften
                IniStyle = New TGIS_Ini(tLayer, pfad & "\GroundProperty.ini")
            ' Böschung uses the same ContourLines.ini as Höhenlinien.
            Case Objektarten.Böschung
                IniStyle = New TGIS_Ini(tLayer, pfad & "\ContourLines.ini")
            Case Objektarten.Brücke
            Case Objektarten.Flächenquelle
                IniStyle = New TGIS_Ini(tLayer, pfad & "\AreaSource.ini")
            Case Objektarten.Gebäude
                IniStyle = New TGIS_Ini(tLayer, pfad & "\Building.ini")
            Case Objektarten.Gelände
            Case Objektarten.Hoehenpunkte
                IniStyle = New TGIS_Ini(tLayer, pfad & "\TerrainPoints.ini")
            Case Objektarten.Höhenlinien
                IniStyle = New TGIS_Ini(tLayer, pfad & "\ContourLines.ini")
            Case Objektarten.Immissionspunkte
                IniStyle = New TGIS_Ini(tLayer, pfad & "\ReceiverPoints.ini")
            Case Objektarten.Isolinien
            Case Objektarten.Lärmkarte
            Case Objektarten.Linienquelle
                IniStyle = New TGIS_Ini(tLayer, pfad & "\LineSource.ini")
            Case Objektarten.Nutzung
            Case Objektarten.Parkplatz
            Case Objektarten.Punktquelle
                IniStyle = New TGIS_Ini(tLayer, pfad & "\PointSource.ini")
            Case Objektarten.Schallschirme
                IniStyle = New TGIS_Ini(tLayer, pfad & "\Screen.ini")
            Case Objektarten.Schiene
            Case Objektarten.SenkrechteFlächenquelle
                IniStyle = New TGIS_Ini(tLayer, pfad & "\VerticalAreaSource.ini")
            Case Objektarten.Strasse
                IniStyle = New TGIS_Ini(tLayer, pfad & "\Road.ini")
        End Select
        ' Style parameters are loaded only when a style file was chosen for the object type.
        If Not IsNothing(IniStyle) Then
            tLayer.ParamsList.LoadFromIni(IniStyle)
        End If
        ' The viewer is redrawn in every case, even when no style was loaded.
        GIS.Update()
    End Sub
    ''' <summary>
    ''' Opens the calculation dialog modally.
    ''' </summary>
    Private Sub AvaibleToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AvaibleToolStripMenuItem.Click
        Calculation.ShowDialog()
    End Sub

    Private Sub ExportLayerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExportLayerToolStripMenuItem.Click
        ' Exports the currently selected layer, passing an empty string as the second argument.
        ExportLayer(ALayerName, "")
    End Sub

    Private Sub DToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DToolStripMenuItem1.Click
        'Ansicht 3D 
        Ansicht3D_v6.Show()
        ' Activate brings the 3D view to the front if it was already open.
        Ansicht3D_v6.Activate()
    End Sub


    Private Sub TextBox3_Validated(sender As System.Object, e As System.EventArgs) Handles LayerKomment.Validated
        'Kommentartext für Layer
        ' Mono validates every control when the window closes, also before any layer is chosen or
        ' after the chosen one was deleted.
        If ALayerName = "" OrElse Not LayerV.LayerListe.ContainsKey(ALayerName) Then Exit Sub
        ' Stores the text box content as the selected layer's comment in LayerV.LayerListe.
        LayerV.LayerListe.Item(ALayerName).Kommentar = LayerKomment.Text
    End Sub


    Private Sub CheckBox1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CheckBox1.CheckedChanged
        Try
            ' Acts only when the layer's direct base type is named TGIS_LayerPixel; the name is
            ' compared as a string, so other layer types are left unchanged.
            If GIS.Get(ALayerName).[GetType]().BaseType.Name = "TGIS_LayerPixel" Then


                Dim aLayer As New TGIS_LayerPixel()
                aLayer = GIS.Get(ALayerName)
                ' Checking adds a white-to-white transparent zone, but only when the layer has no
                ' zones yet, so repeated events do not stack entries.
                If CheckBox1.Checked = True And aLayer.Params.Pixel.TransparentZones.Count = 0 Then
                    aLayer.Params.Pixel.TransparentZones.Clear()
                    aLayer.Params.Pixel.TransparentZones.Add("WHITE,WHITE")
                    ' For grid layers it also sets the fixed NoDataValue and turns off grid
                    ' shadowing.
                    If GIS.Get(ALayerName).[GetType]().Name = "TGIS_LayerGRD" Then
                        aLayer.NoDataValue = -102.0F
                        aLayer.Params.Pixel.GridShadow = False
                    End If
                    ' The flag in LayerV.LayerListe mirrors the transparency state of the layer.
                    LayerV.LayerListe(ALayerName).WeissIstTransparent = True
                    GIS.Update()
                End If
                ' Unchecking removes every transparent zone, including zones set elsewhere, and
                ' clears the flag.
                If CheckBox1.Checked = False And aLayer.Params.Pixel.TransparentZones.Count > 0 Then
                    aLayer.Params.Pixel.TransparentZones.Clear()

                    LayerV.LayerListe(ALayerName).WeissIstTransparent = False
                    GIS.Update()
                End If
            End If
        Catch ex As Exception
            ' Any failure, for example when no layer is found under ALayerName, is shown in a
            ' message box instead of being raised.
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub CreateTerrainGridToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CreateTerrainGridToolStripMenuItem.Click
        ' Opens the terrain grid dialog modally.
        CreateTerrain.ShowDialog()
    End Sub


    Private Sub PictureBox1_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        'Malt die Farbpalette des gewählten Eintrags
        Dim mName As String = ComboBox2.SelectedItem
        ' Painting is skipped unless picFocus is set, an entry is selected and
        ' FarbDefinitionLK.myDef has a definition under that name.
        If Not picFocus Then Exit Sub

        If IsNothing(mName) Then Exit Sub
        If Not FarbDefinitionLK.myDef.ContainsKey(mName) Then Exit Sub
        ' The palette image is drawn one pixel in from the top-left corner.
        e.Graphics.DrawImage(FarbDefinitionLK.myDef.Item(mName).GetPaletteGraphik, 1, 1)
    End Sub

    Private Sub HandbookToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HandbookToolStripMenuItem.Click
        Try
            Dim _file As String
            ' The Messkataster flag decides which manual is opened. The file is expected in the
            ' application folder and is opened by the desktop's program for PDF (Mono's Process.Start
            ' of a document only tries to run it).
            If Messkataster = True Then
                _file = "\Messkataster_Handbuch.pdf"
            Else
                _file = "\MAPANDGIS_Handbuch.pdf"
            End If

            ' The chosen file name already begins with a backslash, so it is appended directly to
            ' the application folder path.
            OpenWinExplorer(My.Application.Info.DirectoryPath & _file)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick a .BNM file, starting in the project's results folder. It then loads the
    ''' file into the GLK_Erg_Tabelle result table and shows that form non-modally.
    ''' </summary>
    Private Sub BuildingToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BuildingToolStripMenuItem1.Click
        Dim openFile2 As New OpenFileDialog()
        openFile2.InitialDirectory = ProjSetup.General.PathToResultsFolder
        openFile2.Filter = ".BNM|*.BNM"

        If openFile2.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            GLK_Erg_Tabelle.Load_BNM_XML(openFile2.FileName)
            GLK_Erg_Tabelle.Show()
        End If

    End Sub

    ''' <summary>
    ''' Walks the BuildingNoiseMap XML of the current project under the invariant culture. It reads
    ''' each building's Name and, for each Facade Col, splits the LeqD_n, LeqE_n, LeqN_n, LeqDE_n
    ''' and LeqDEN_n values into arrays.
    ''' </summary>
    Public Sub ShowBNM_Table(Path As String)
        ' The current culture name is saved so the Finally block can restore it.
        Dim _ci As String = My.Application.Culture.Name
        Try
            ' An empty name selects the invariant culture, so number formats in the file do not
            ' depend on the user's locale.
            My.Application.ChangeCulture("")
            Dim nr As Integer = 0
            Dim pfad As String = ""
            ' The file is always <results folder>\<project name>_BNM.xml, built from ProjSetup;
            ' the Path argument is not used.
            pfad = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_BNM.xml"
            Dim i As Integer = 0
            Dim _nr As Integer = 0
            Dim _no As String = ""
            Dim xdoc = New System.Xml.XPath.XPathDocument(pfad)
            Dim xnav As System.Xml.XPath.XPathNavigator = xdoc.CreateNavigator  'Nun erzeugen wir ein Dokument-Navigator für im
            Dim _buildname As String = ""
            xnav.MoveToRoot()  'Stelle an dem des Navigator steht fällt in root stelle des Dokumentes
            Dim Nodes As System.Xml.XPath.XPathNodeIterator = xnav.Select("BuildingNoiseMap")   ' Liste ergänzender XPath Anweisungen akzeptiert
            While Nodes.MoveNext   'durch Knoten iterieren
                ' Each level that descends with MoveToFirstChild is paired with a MoveToParent
                ' after its loop, so MoveToNext continues among the siblings of the element that
                ' was entered.
                Dim nNodes As System.Xml.XPath.XPathNavigator = Nodes.Current.Clone()   'Nehmt den aktuellen Knoten im Navigator und durchsuch in Childknoten
                nNodes.MoveToFirstChild()
                Do
                    If nNodes.Name = "Building" Then
                        nNodes.MoveToFirstChild()
                        Do
                            Select Case nNodes.Name
                                Case "Name"
                                    _buildname = nNodes.Value
                                Case "Heights"

                                Case "Facade"
                                    nNodes.MoveToFirstChild()
                                    Do
                                        Select Case nNodes.Name
                                            Case "Direction"

                                            Case "Col"


                                                ' Each array starts as one empty string, so a
                                                ' missing Leq element leaves a one-element array
                                                ' rather than Nothing.
                                                Dim leqD_n() As String = {""}
                                                Dim leqE_n() As String = {""}
                                                Dim leqN_n() As String = {""}
                                                Dim leqDE_n() As String = {""}
                                                Dim leqDEN_n() As String = {""}
                                                nNodes.MoveToFirstChild()
                                                Do
                                                    Select Case nNodes.Name
                                                        Case "LeqD_n"
                                                            ' The values are semicolon-separated, one array
                                                            ' entry per value.
                                                            leqD_n = nNodes.Value.Split(";")
                                                        Case "LeqE_n"
                                                            leqE_n = nNodes.Value.Split(";")
                                                        Case "LeqN_n"
                                                            leqN_n = nNodes.Value.Split(";")
                                                        Case "LeqDE_n"
                                                            leqDE_n = nNodes.Value.Split(";")
                                                        Case "LeqDEN_n"
                                                            leqDEN_n = nNodes.Value.Split(";")
                                                    End Select
                                                Loop While nNodes.MoveToNext

                                                For h = 0 To leqD_n.Length - 1


                                                Next
                                                ' Returns from the Col's children to the Col, so the
                                                ' facade loop can go on to the next sibling.
                                                nNodes.MoveToParent()
                                        End Select
                                    Loop While nNodes.MoveToNext
                                    nNodes.MoveToParent()
                            End Select
                        Loop While nNodes.MoveToNext
                        ' Returns from the Building's children to the Building before moving to
                        ' the next building.
                        nNodes.MoveToParent()
                    End If
                Loop While nNodes.MoveToNext  'Die do Loop-Schleife beinhaltet  die Position move To des Eltern-Knotens
            End While
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally
            ' The original culture is restored even when reading or parsing fails.
            My.Application.ChangeCulture(_ci)
        End Try
    End Sub

    Public Sub windowNewMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Prints the control named "Table" on GebLK_Table_Form through PrintDGV.
        PrintDGV.Print_DataGridView(GebLK_Table_Form.Controls.Item("Table"))
    End Sub

    Private Sub GridOperationsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GridOperationsToolStripMenuItem.Click
        ' Shows the grid operations form non-modally.
        GridOperations.Show()
    End Sub


End Class
