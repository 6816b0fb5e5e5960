Imports TatukGIS.NDK

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Zeigt den ganzen Layer im Kartenfenster.
    ''' </summary>
    Public Sub ZoomToLayer(ByVal LayerName As String)
        Dim Lay As TGIS_LayerAbstract = GIS.Get(LayerName)
        If IsNothing(Lay) Then Exit Sub
        Lay.RecalcExtent()
        GIS.VisibleExtent = Lay.Extent
    End Sub

    ''' <summary>
    ''' Gibt jedem Objekt des Layers ohne Eintrag im zugeordneten UID-Feld eine neue UID, damit es in
    ''' den Rechendateien der Kacheln wiederzufinden ist. Die beiden Zahlen sind in allen Aufrufen 0
    ''' und werden nicht gebraucht.
    ''' </summary>
    Public Sub WriteUID(ByVal LayerName As String, ByVal Von As Integer, ByVal Bis As Integer)
        Dim Lay As TGIS_LayerVector = TryCast(GIS.Get(LayerName), TGIS_LayerVector)
        If IsNothing(Lay) OrElse Not LayerV.LayerListe.ContainsKey(LayerName) Then Exit Sub
        Dim Feld As String = LayerV.LayerListe(LayerName).GetFeldName("UID")
        If Feld = "" Then Exit Sub
        For Each Shp As TGIS_Shape In Lay.Loop()
            If CStr(Shp.GetField(Feld) & "").Trim = "" Then
                Shp.MakeEditable.SetField(Feld, System.Guid.NewGuid.ToString)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Schreibt den Layer als Shape-Datei in den Rechenordner und trägt ihn in die Layerliste der
    ''' Rechnung ein.
    ''' </summary>
    Public Sub CreateCalculationLayer(ByVal QuellLayer As Layer, ByVal Ziel As LayerVerwaltung2)
        Dim Pfad As String = ProjSetup.General.PathToCalculationFolder & "\" & QuellLayer.LayerName & ".shp"
        Dim Anzahl() As Integer = SchreibeRechenLayer(QuellLayer.LayerName, Pfad, Nothing)
        If IsNothing(Anzahl) Then Exit Sub
        Dim kalklayer As New Layer
        kalklayer.AnzahlObjekte = Anzahl(0)
        kalklayer.AnzahlKoordinaten = Anzahl(1)
        kalklayer.Objektart = QuellLayer.Objektart
        kalklayer.LayerName = QuellLayer.LayerName
        kalklayer.LayerDateiname = Pfad
        kalklayer.FeldZuordnung = QuellLayer.FeldZuordnung
        kalklayer.VerwendeInBerechnung = True
        Ziel.LayerListe.Add(kalklayer.LayerName, kalklayer)
    End Sub

    ''' <summary>
    ''' Schreibt für jede Kachel die Objekte des Layers, die in der um den Suchradius erweiterten
    ''' Kachel liegen, nach "Layer_n.shp" und zählt Objekte und Koordinaten je Kachel (Index = Kachel).
    ''' </summary>
    Public Sub CopyLayerWithBuffer(ByVal LayerName As String, ByRef AnzObjekt() As Integer, ByRef AnzKoord() As Integer)
        Dim Anz As Integer = ProjSetup.Kacheln.AnzahlKacheln
        ReDim AnzObjekt(Anz)
        ReDim AnzKoord(Anz)
        For j As Integer = 1 To Anz
            Dim Kachel As KachelClass.EineKachel = ProjSetup.Kacheln.KachelList(j.ToString)
            Dim Pfad As String = ProjSetup.General.PathToCalculationFolder & "\" & LayerName & "_" & j.ToString & ".shp"
            Dim Bereich As TGIS_Extent = TGIS_Utils.GisExtent(Kachel.Shp.XMin, Kachel.Shp.YMin, Kachel.Shp.XMax, Kachel.Shp.YMax)
            Dim Anzahl() As Integer = SchreibeRechenLayer(LayerName, Pfad, Bereich)
            If IsNothing(Anzahl) Then Continue For
            AnzObjekt(j) = Anzahl(0)
            AnzKoord(j) = Anzahl(1)
            Kachel.ListOfFiles.Add(Pfad)
        Next
    End Sub

    ''' <summary>
    ''' Wie CopyLayerWithBuffer für Linien (Straßen, Schienen, Linienquellen, Höhenlinien): jede
    ''' Kachel erhält die Linien, die ihre erweiterte Fläche berühren, ganz.
    ''' </summary>
    Public Sub ClipLayerWithBuffer(ByVal LayerName As String, ByRef AnzObjekt() As Integer, ByRef AnzKoord() As Integer)
        CopyLayerWithBuffer(LayerName, AnzObjekt, AnzKoord)
    End Sub

    ''' <summary>
    ''' Legt das Geländegrid für jede Kachel als "Layer_n.grd" in den Rechenordner.
    ''' </summary>
    Public Sub ClipGridWithBuffer(ByVal LayerName As String)
        Dim Lay As TGIS_LayerAbstract = GIS.Get(LayerName)
        If IsNothing(Lay) OrElse Not IO.File.Exists(Lay.Path) Then Exit Sub
        For j As Integer = 1 To ProjSetup.Kacheln.AnzahlKacheln
            Dim Pfad As String = ProjSetup.General.PathToCalculationFolder & "\" & LayerName & "_" & j.ToString & ".grd"
            IO.File.Copy(Lay.Path, Pfad, True)
            ProjSetup.Kacheln.KachelList(j.ToString).ListOfFiles.Add(Pfad)
        Next
    End Sub

    ''' <summary>
    ''' Schreibt die Objekte des Layers (nur die im Bereich, wenn einer angegeben ist) als
    ''' Shape-Datei. Gibt Anzahl der Objekte und der Koordinaten zurück, Nothing ohne Vektorlayer.
    ''' </summary>
    Private Function SchreibeRechenLayer(ByVal LayerName As String, ByVal Pfad As String, ByVal Bereich As TGIS_Extent) As Integer()
        Dim Quelle As TGIS_LayerVector = TryCast(GIS.Get(LayerName), TGIS_LayerVector)
        If IsNothing(Quelle) Then Return Nothing
        If IsNothing(Bereich) Then Bereich = Quelle.Extent
        Dim Ziel As New TGIS_LayerSHP
        Ziel.Path = Pfad
        Ziel.Name = IO.Path.GetFileNameWithoutExtension(Pfad)
        Ziel.ImportLayer(Quelle, Bereich, TGIS_ShapeType.Unknown, "", False)
        Ziel.SaveAll()
        Dim Anzahl(1) As Integer
        For Each Shp As TGIS_Shape In Ziel.Loop()
            Anzahl(0) += 1
            Anzahl(1) += Shp.GetNumPoints
        Next
        Return Anzahl
    End Function

    ''' <summary>
    ''' Zeigt neben dem Mauszeiger das Vorschaubild (_thumb.png im Bilderordner) des Projekts.
    ''' </summary>
    Public Sub ShowHoverProjektImage(ByVal ProjektDatei As String)
        If Not IsNothing(hovPic) Then
            hovPic.Close()
            hovPic = Nothing
        End If
        If ProjektDatei = "" OrElse Not IO.File.Exists(ProjektDatei) Then Exit Sub
        Dim Name As String = IO.Path.GetFileNameWithoutExtension(ProjektDatei)
        Dim Bild As String = IO.Path.GetDirectoryName(ProjektDatei) & "\" & Name & "_Pictures\_thumb.png"
        If Not IO.File.Exists(Bild) Then Exit Sub
        hovPic = New Form
        hovPic.FormBorderStyle = FormBorderStyle.None
        hovPic.ShowInTaskbar = False
        hovPic.StartPosition = FormStartPosition.Manual
        Dim Anzeige As New PictureBox
        Anzeige.Dock = DockStyle.Fill
        Anzeige.SizeMode = PictureBoxSizeMode.Zoom
        Using Datei As New IO.FileStream(Bild, IO.FileMode.Open, IO.FileAccess.Read)
            Anzeige.Image = Image.FromStream(Datei)
        End Using
        hovPic.Controls.Add(Anzeige)
        hovPic.Size = New Size(Anzeige.Image.Width, Anzeige.Image.Height)
        hovPic.Location = Cursor.Position + New Size(20, 10)
        hovPic.Show(Me)
    End Sub

    ''' <summary>
    ''' Kreis aus den Eingabefeldern Mittelpunkt X/Y und Radius; ohne Mittelpunkt um den bereits
    ''' digitalisierten Mittelpunkt.
    ''' </summary>
    Public Sub DigCirclebyTextInput()
        Dim Radius As Double = Val(TSTBx_Circle_Rad.Text.Replace(",", "."))
        If Not IsNumeric(TSTBx_Circle_Rad.Text.Replace(",", ".")) OrElse Radius <= 0 Then Exit Sub
        If IsNumeric(TSTBx_CircleX.Text.Replace(",", ".")) And IsNumeric(TSTBx_CircleY.Text.Replace(",", ".")) Then
            digitizeCircle(DigStatus.Start, TGIS_Utils.GisPoint(Val(TSTBx_CircleX.Text.Replace(",", ".")), Val(TSTBx_CircleY.Text.Replace(",", "."))))
        End If
        If IsNothing(PointList) OrElse PointList.Count = 0 OrElse Not DigAktiv Then Exit Sub
        digitizeCircle(DigStatus.MouseUP, PointList(0), Radius)
    End Sub

    ''' <summary>
    ''' Setzt die Form des bearbeiteten Objekts auf die bestätigten Punkte (PointList), ohne den
    ''' noch an der Maus hängenden Punkt.
    ''' </summary>
    Public Sub Add_Digi_Points()
        Dim Shp As TGIS_Shape = TryCast(GIS.Editor.CurrentShape, TGIS_Shape)
        If IsNothing(Shp) OrElse IsNothing(PointList) OrElse PointList.Count = 0 Then Exit Sub
        Shp.Lock(TGIS_Lock.Extent)
        Shp.Reset()
        Shp.AddPart()
        For Each Pkt As TGIS_Point In PointList
            Shp.AddPoint(Pkt)
        Next
        Shp.Unlock()
    End Sub

    ''' <summary>
    ''' Löscht nach Rückfrage die selektierten Objekte des aktiven Layers; ein Undo stellt sie wieder her.
    ''' </summary>
    Public Sub Prepare_Shape_Deleting()
        Dim Lay As TGIS_LayerVector = TryCast(GIS.Get(ALayerName), TGIS_LayerVector)
        If IsNothing(Lay) Then Exit Sub
        Dim Auswahl As New List(Of TGIS_Shape)
        For Each Shp As TGIS_Shape In Lay.Loop()
            If Shp.IsSelected Then Auswahl.Add(Shp)
        Next
        If Auswahl.Count = 0 Then Exit Sub
        Dim Frage As String = If(Sprache = Sprachen.deutsch, Auswahl.Count & " Objekt(e) löschen?", "Delete " & Auswahl.Count & " object(s)?")
        If MsgBox(Frage, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Exit Sub

        Delete_shapes(Lay.Name, Auswahl.Select(Function(Shp) Shp.Uid).ToList)
        ClearShpTab()
    End Sub

    ''' <summary>
    ''' Löscht die Objekte mit diesen UIDs aus dem Layer; sie lassen sich mit Rückgängig wiederherstellen.
    ''' </summary>
    Public Sub Delete_shapes(ByVal LayerName As String, ByVal UIDs As List(Of Integer))
        Dim Lay As TGIS_LayerVector = TryCast(GIS.Get(LayerName), TGIS_LayerVector)
        If IsNothing(Lay) Then Exit Sub
        Dim UndoEintrag As New UndoItem
        UndoEintrag.UndoArt = enmUndoArt.RestoreDeletedShps
        UndoEintrag.LayerName = Lay.Name
        For Each UID As Integer In UIDs
            Dim Shp As TGIS_Shape = Lay.GetShape(UID)
            If IsNothing(Shp) Then Continue For
            Dim Kopie As TGIS_Shape = Shp.CreateCopy
            Kopie.CopyFields(Shp)
            UndoEintrag.Shapes.Add(Kopie)
            Shp.MakeEditable.Delete()
        Next
        Undo.AddUndo = UndoEintrag
        GIS.Update()
    End Sub

    ''' <summary>
    ''' Selektiert im aktiven Layer alle Objekte, die ein selektiertes Objekt eines anderen Layers schneiden.
    ''' </summary>
    Public Sub SelectShapesWithSelectedShape()
        Dim Ziel As TGIS_LayerVector = TryCast(GIS.Get(ALayerName), TGIS_LayerVector)
        If IsNothing(Ziel) Then Exit Sub
        Dim Auswahl As New List(Of TGIS_Shape)
        For i As Integer = 0 To GIS.Items.Count - 1
            Dim Lay As TGIS_LayerVector = TryCast(GIS.Items(i), TGIS_LayerVector)
            If IsNothing(Lay) OrElse Lay Is Ziel Then Continue For
            For Each Shp As TGIS_Shape In Lay.Loop()
                If Shp.IsSelected Then Auswahl.Add(Shp)
            Next
        Next
        Ziel.DeselectAll()
        Dim Anzahl As Integer = 0
        For Each Form As TGIS_Shape In Auswahl
            For Each Shp As TGIS_Shape In Ziel.Loop(Form.Extent, "", Form, TGIS_Utils.GIS_RELATE_INTERSECT)
                If Not Shp.IsSelected Then
                    Shp.IsSelected = True
                    Anzahl += 1
                End If
            Next
        Next
        Notify(Anzahl & " objects selected.")
        GIS.Update()
    End Sub

    ''' <summary>
    ''' Gibt die Menüs der Module nur frei, wenn das Projekt einen Modul-Layer hat.
    ''' </summary>
    Public Sub ModuleCheck()
        Dim MitModulen As Boolean = LayerV.GetListofLayer(Objektarten.Modul, False).Count > 0
        ShowModulesToolStripMenuItem.Enabled = MitModulen
        ModuleCalculationToolStripMenuItem.Enabled = MitModulen
    End Sub

    ''' <summary>
    ''' Legt um den Mittelpunkt jedes Objekts des Layers einen Kreis mit dem Radius Abstand in
    ''' einen neuen Layer "Layer_Buffer".
    ''' </summary>
    Public Sub CreateBuffer_at_centroid(ByVal LayerName As String, ByVal Abstand As Double)
        Dim Quelle As TGIS_LayerVector = TryCast(GIS.Get(LayerName), TGIS_LayerVector)
        If IsNothing(Quelle) OrElse Abstand <= 0 Then Exit Sub
        Dim Ziel As New TGIS_LayerVector
        Ziel.Name = LayerName & "_Buffer"
        GIS.Add(Ziel)
        For Each Shp As TGIS_Shape In Quelle.Loop()
            Dim Mitte As TGIS_Point = If(Shp.ShapeType = TGIS_ShapeType.Point, Shp.GetFirstPoint, Shp.Centroid)
            If IsNothing(Mitte) Then Continue For
            Dim Kreis As TGIS_Shape = Ziel.CreateShape(TGIS_ShapeType.Polygon)
            Kreis.AddPart()
            Kreis.StrokeArc(TGIS_Utils.GisPoint3D(Mitte.X, Mitte.Y, 0, 0), Abstand, Abstand, 0, 2 * Math.PI, 0, 36)
        Next
        Ziel.RecalcExtent()
        GIS.Update()
    End Sub

    ''' <summary>
    ''' Höhenpunkte aus dem aktiven Grid: ein 3D-Punkt (Feld Z) je Zelle mit Wert in einem neuen Layer.
    ''' </summary>
    Public Sub ConvertToZPoints(ByVal LayerName As String)
        ConvertGridToPoints(LayerName)
    End Sub

    ''' <summary>
    ''' Zerlegt das aktive Grid in Punkte (Zellmitten, Feld Z) in einem neuen Layer; ohne Namen
    ''' heißt er "Grid_Points".
    ''' </summary>
    Public Sub ConvertGridToPoints(ByVal LayerName As String)
        Dim Grid As TGIS_LayerPixel = TryCast(GIS.Get(ALayerName), TGIS_LayerPixel)
        If IsNothing(Grid) OrElse Grid.BitWidth = 0 Then Exit Sub
        If LayerName = "" Then LayerName = ALayerName & "_Points"
        Dim Werte As Single()() = Nothing
        Grid.GetGrid(Grid.Extent, Werte)
        If IsNothing(Werte) Then Exit Sub
        Dim Ziel As New TGIS_LayerVector
        Ziel.Name = LayerName
        GIS.Add(Ziel)
        Ziel.AddField("Z", TGIS_FieldType.Float, 10, 3)
        Dim Zeilen As Integer = Werte.Length
        Dim Spalten As Integer = Werte(0).Length
        Dim dX As Double = (Grid.Extent.XMax - Grid.Extent.XMin) / Spalten
        Dim dY As Double = (Grid.Extent.YMax - Grid.Extent.YMin) / Zeilen
        For r As Integer = 0 To Zeilen - 1
            For c As Integer = 0 To Spalten - 1
                Dim z As Double = Werte(r)(c)
                If z = Grid.NoDataValue Then Continue For
                Dim Pkt As TGIS_Shape = Ziel.CreateShape(TGIS_ShapeType.Point, TGIS_DimensionType.XYZ)
                Pkt.AddPart()
                Pkt.AddPoint3D(TGIS_Utils.GisPoint3D(Grid.Extent.XMin + (c + 0.5) * dX, Grid.Extent.YMax - (r + 0.5) * dY, z, 0))
                Pkt.SetField("Z", z)
            Next
        Next
        Ziel.RecalcExtent()
        GIS.Update()
    End Sub

    ''' <summary>
    ''' Grid nur innerhalb der Berechnungsgebiete: Zellen außerhalb werden NoData; das Ergebnis steht
    ''' als "Layer_BerG.grd" im Grid-Ordner und wird als Layer geladen.
    ''' </summary>
    Public Sub Grid_inside_BerG(ByVal LayerName As String)
        Dim Gebiete As New List(Of TGIS_LayerVector)
        For Each Name As String In LayerV.GetListofLayer(Objektarten.Berechnungsgebiet, False)
            Dim Lay As TGIS_LayerVector = TryCast(GIS.Get(Name), TGIS_LayerVector)
            If Not IsNothing(Lay) Then Gebiete.Add(Lay)
        Next
        Maskiere_Grid(LayerName, LayerName & "_BerG", Function(p) Gebiete.Exists(Function(g) Not IsNothing(g.Locate(p, 0))))
    End Sub

    ''' <summary>
    ''' Der aktive Grid-Layer nur innerhalb der selektierten Fläche(n) anderer Layer, als
    ''' "Layer_Shape.grd" im Grid-Ordner.
    ''' </summary>
    Public Sub Pixel_Layer_Zeichne_in_Shape()
        Dim Flächen As New List(Of TGIS_Shape)
        For i As Integer = 0 To GIS.Items.Count - 1
            Dim Lay As TGIS_LayerVector = TryCast(GIS.Items(i), TGIS_LayerVector)
            If IsNothing(Lay) Then Continue For
            For Each Shp As TGIS_Shape In Lay.Loop()
                If Shp.IsSelected And Shp.ShapeType = TGIS_ShapeType.Polygon Then Flächen.Add(Shp)
            Next
        Next
        If Flächen.Count = 0 Then
            Notify("No polygon selected.")
            Exit Sub
        End If
        Maskiere_Grid(ALayerName, ALayerName & "_Shape", Function(p) Flächen.Exists(Function(f) f.Distance(p) = 0))
    End Sub

    ''' <summary>
    ''' Schreibt das Grid als ASCII-Grid, Zellen, deren Mitte Innen nicht erfüllt, als NoData, und lädt es.
    ''' </summary>
    Private Sub Maskiere_Grid(ByVal LayerName As String, ByVal NeuerName As String, ByVal Innen As Func(Of TGIS_Point, Boolean))
        Dim Grid As TGIS_LayerPixel = TryCast(GIS.Get(LayerName), TGIS_LayerPixel)
        If IsNothing(Grid) OrElse Grid.BitWidth = 0 Then Exit Sub
        Dim Werte As Single()() = Nothing
        Grid.GetGrid(Grid.Extent, Werte)
        If IsNothing(Werte) Then Exit Sub
        Dim Zeilen As Integer = Werte.Length
        Dim Spalten As Integer = Werte(0).Length
        Dim dX As Double = (Grid.Extent.XMax - Grid.Extent.XMin) / Spalten
        Dim dY As Double = (Grid.Extent.YMax - Grid.Extent.YMin) / Zeilen
        Dim Inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Dim Pfad As String = ProjSetup.General.PathToGridFolder & "" & NeuerName & ".grd"
        Using Datei As New IO.StreamWriter(Pfad)
            Datei.WriteLine("ncols " & Spalten)
            Datei.WriteLine("nrows " & Zeilen)
            Datei.WriteLine("xllcorner " & Grid.Extent.XMin.ToString(Inv))
            Datei.WriteLine("yllcorner " & Grid.Extent.YMin.ToString(Inv))
            Datei.WriteLine("cellsize " & dX.ToString(Inv))
            Datei.WriteLine("NODATA_value " & Grid.NoDataValue.ToString(Inv))
            For r As Integer = 0 To Zeilen - 1
                Dim Zeile(Spalten - 1) As String
                For c As Integer = 0 To Spalten - 1
                    Dim Mitte As TGIS_Point = TGIS_Utils.GisPoint(Grid.Extent.XMin + (c + 0.5) * dX, Grid.Extent.YMax - (r + 0.5) * dY)
                    Zeile(c) = If(Innen(Mitte), CDbl(Werte(r)(c)), Grid.NoDataValue).ToString(Inv)
                Next
                Datei.WriteLine(String.Join(" ", Zeile))
            Next
        End Using
        Dim Neu As New TGIS_LayerGRD
        Neu.Path = Pfad
        Neu.Name = NeuerName
        GIS.Add(Neu)
        GIS.Update()
    End Sub

End Class
