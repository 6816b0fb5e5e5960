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

End Class
