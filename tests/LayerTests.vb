Imports System.Reflection
Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' Layer jobs as a user runs them: new layer, classification, attribute table, layer management.
''' </summary>
Public Class LayerTests

    ''' <summary>
    ''' A menu item (or other component) of the main window by its name.
    ''' </summary>
    Private Shared Function Element(Of T)(ByVal F As Form, ByVal Name As String) As T
        Return CType(F.GetType.GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(F), T)
    End Function

    ''' <summary>
    ''' Works the next modal dialog that opens (input box, message box, a form's ShowDialog) as a
    ''' user would, from a timer while the dialog blocks.
    ''' </summary>
    Private Shared Sub Bediene(ByVal Aktion As Action(Of Form))
        Dim Uhr As New Timer With {.Interval = 200}
        AddHandler Uhr.Tick, Sub()
                                 Dim Dialog As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(D) D.Modal)
                                 If Dialog Is Nothing Then Exit Sub
                                 Uhr.Stop()
                                 Aktion(Dialog)
                             End Sub
        Uhr.Start()
    End Sub

    ''' <summary>
    ''' Types the text into the next input box and presses OK.
    ''' </summary>
    Private Shared Sub Antworte(ByVal Text As String)
        Bediene(Sub(Dialog)
                    Dialog.Controls.OfType(Of TextBox).First.Text = Text
                    Dialog.AcceptButton.PerformClick()
                End Sub)
    End Sub

    Private Shared Function Projekt() As Form1
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Layer.MKS"))
        Return F
    End Function

    ''' <summary>
    ''' Layer › New › Road: the name typed in gives a line shapefile of road type with the road fields.
    ''' </summary>
    <Fact>
    Public Sub NewRoadLayerFromMenu()
        Dim F As Form1 = Projekt()
        Antworte("Strassen")
        Element(Of ToolStripMenuItem)(F, "RoadToolStripMenuItem").PerformClick()
        Dim Layer As TGIS_LayerVector = CType(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Strassen"), TGIS_LayerVector)
        Dim Art As Objektarten = LayerListe()("Strassen").Objektart
        F.Close()

        Assert.Equal(Objektarten.Strasse, Art)
        Assert.Equal(TGIS_ShapeType.Arc, Layer.DefaultShapeType)
        Assert.True(File.Exists(Layer.Path))
        Assert.NotEqual(-1, Layer.FindField("M_D"))
    End Sub

    ''' <summary>
    ''' Layer info tab: an unclassified layer chosen in the legend is given the building type, and
    ''' "find assignment" joins its fields to the building keys of the same name.
    ''' </summary>
    <Fact>
    Public Sub ClassifiedLayerGetsItsFieldsAssigned()
        Dim F As Form1 = Projekt()
        Assert.True(F.CreateNewLayer("Import", TGIS_ShapeType.Polygon, Objektarten.Nicht_Zugewiesen, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg))
        Dim Eintrag As Layer = LayerListe()("Import")
        Eintrag.FeldZuordnung.Clear()
        Steuerelement(Of TabControl)(F, "TabControl1").SelectedTab = Steuerelement(Of TabPage)(F, "TabPage2")
        Dim Legende As ListBox = Steuerelement(Of Control)(F, "GIS_Legend").Controls.OfType(Of ListBox).First
        Legende.SelectedIndex = Legende.FindStringExact("Import")
        Dim Arten As ComboBox = Steuerelement(Of ComboBox)(F, "CmbObjektarten")
        Arten.SelectedItem = New ObjektTypListe(Sprachen.english).GetObjName(Objektarten.Gebäude)
        Steuerelement(Of Button)(F, "Button2").PerformClick()
        Dim Zuordnung As DataGridView = Steuerelement(Of DataGridView)(F, "DataGridView1")
        Dim Zeile As DataGridViewRow = Zuordnung.Rows.Cast(Of DataGridViewRow).First(Function(z) CStr(z.Cells(0).Value) = "GLK")
        F.Close()

        Assert.Equal(Objektarten.Gebäude, Eintrag.Objektart)
        Assert.Equal("GLK", Eintrag.FeldZuordnung("GLK").Feldname)
        Assert.Equal("GLK", CStr(Zeile.Cells(1).Value))
    End Sub

    ''' <summary>
    ''' Layer › table › add column, then show all objects: the table has the new column, and a
    ''' value typed into it is written to the object.
    ''' </summary>
    <Fact>
    Public Sub AttributeTableShowsAddedColumnAndWritesEdits()
        Dim F As Form1 = Projekt()
        Assert.True(F.CreateNewLayer("Punkte", TGIS_ShapeType.Point, Objektarten.Immissionspunkte, LayerVerwaltung.dBFelder.Immissionspunkt, LayerVerwaltung.dBFelder.ImmissionspunktErg))
        Dim Layer As TGIS_LayerVector = CType(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Punkte"), TGIS_LayerVector)
        Dim shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Point)
        shp.AddPart()
        shp.AddPoint(New TGIS_Point(1, 2))
        Bediene(Sub(Dialog)
                    Steuerelement(Of TextBox)(Dialog, "TextBox1").Text = "NOTIZ"
                    Steuerelement(Of ComboBox)(Dialog, "ComboBox1").SelectedItem = TGIS_FieldType.String
                    Steuerelement(Of NumericUpDown)(Dialog, "NumericUpDown1").Value = 20
                    Dialog.AcceptButton.PerformClick()
                End Sub)
        Element(Of ToolStripMenuItem)(F, "AddColumnToolStripMenuItem").PerformClick()
        Element(Of ToolStripMenuItem)(F, "AllShapesToolStripMenuItem").PerformClick()
        Dim Tabelle As DataGridView = Steuerelement(Of TabControl)(F, "TabControl1").TabPages("Tabelle").Controls.OfType(Of DataGridView).First
        Tabelle.CurrentCell = Tabelle("NOTIZ", 0)
        Tabelle.BeginEdit(True)
        Tabelle.EditingControl.Text = "laut"
        Tabelle.EndEdit()
        Dim Uid As Integer = CInt(Tabelle(0, 0).Value)
        F.Close()

        Assert.Equal(shp.Uid, Uid)
        Assert.Equal("laut", CStr(Layer.GetShape(shp.Uid).GetField("NOTIZ")))
    End Sub

    ''' <summary>
    ''' Attribute table: the letter V pressed in a cell pastes nothing; Ctrl+V pastes the clipboard
    ''' text into the cell and the object.
    ''' </summary>
    <Fact>
    Public Sub AttributeTablePastesOnCtrlVNotOnV()
        Dim F As Form1 = Projekt()
        Assert.True(F.CreateNewLayer("Punkte", TGIS_ShapeType.Point, Objektarten.Immissionspunkte, LayerVerwaltung.dBFelder.Immissionspunkt, LayerVerwaltung.dBFelder.ImmissionspunktErg))
        Dim Layer As TGIS_LayerVector = CType(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Punkte"), TGIS_LayerVector)
        Dim shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Point)
        shp.AddPart()
        shp.AddPoint(New TGIS_Point(1, 2))
        shp.SetField("NAME", "alt")
        Element(Of ToolStripMenuItem)(F, "AllShapesToolStripMenuItem").PerformClick()
        Dim Tabelle As DataGridView = Steuerelement(Of TabControl)(F, "TabControl1").TabPages("Tabelle").Controls.OfType(Of DataGridView).First
        Tabelle.CurrentCell = Tabelle("NAME", 0)
        Clipboard.SetText("neu")
        Druecken(Tabelle, Keys.V)
        Dim NachV As String = CStr(Layer.GetShape(shp.Uid).GetField("NAME"))
        F.TabKey(Tabelle, New KeyEventArgs(Keys.Control Or Keys.V))
        Dim NachStrgV As String = CStr(Layer.GetShape(shp.Uid).GetField("NAME"))
        F.Close()

        Assert.Equal("alt", NachV)
        Assert.Equal("neu", NachStrgV)
    End Sub

    ''' <summary>
    ''' Layer › table › delete column, then show all objects: the table has the columns left, and a
    ''' date field never set stays empty; a date typed into it is written to the object.
    ''' </summary>
    <Fact>
    Public Sub AttributeTableAfterDeletedColumn()
        Dim F As Form1 = Projekt()
        Assert.True(F.CreateNewLayer("Punkte", TGIS_ShapeType.Point, Objektarten.Immissionspunkte, LayerVerwaltung.dBFelder.Immissionspunkt, LayerVerwaltung.dBFelder.ImmissionspunktErg))
        Dim Layer As TGIS_LayerVector = CType(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Punkte"), TGIS_LayerVector)
        Layer.AddField("DATUM", TGIS_FieldType.Date, 8, 0)
        Dim shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Point)
        shp.AddPart()
        shp.AddPoint(New TGIS_Point(1, 2))
        Dim Felder As List(Of String) = Enumerable.Range(0, Layer.Fields.Count).Select(Function(i) Layer.FieldInfo(i).NewName).ToList
        Bediene(Sub(Dialog) Dialog.AcceptButton.PerformClick())
        Element(Of ToolStripMenuItem)(F, "DeleteColumnToolStripMenuItem").PerformClick()
        Element(Of ToolStripMenuItem)(F, "AllShapesToolStripMenuItem").PerformClick()
        Dim Tabelle As DataGridView = Steuerelement(Of TabControl)(F, "TabControl1").TabPages("Tabelle").Controls.OfType(Of DataGridView).First
        Dim Spalten As List(Of String) = Tabelle.Columns.Cast(Of DataGridViewColumn).Select(Function(c) c.Name).ToList
        Dim Datum As Object = Tabelle(Tabelle.ColumnCount - 1, 0).Value
        Tabelle.CurrentCell = Tabelle("DATUM", 0)
        Tabelle.BeginEdit(True)
        Tabelle.EditingControl.Text = New Date(2024, 5, 17).ToString("d")
        Tabelle.EndEdit()
        F.Close()

        Assert.Equal(Felder.Skip(1).Prepend("UID_Index_Spalte"), Spalten)
        Assert.True(IsDBNull(Datum))
        Assert.Equal(Of Object)(New Date(2024, 5, 17), Layer.GetShape(shp.Uid).GetField("DATUM"))
    End Sub

    ''' <summary>
    ''' Legend context menu › Delete layer, answered Yes: the active layer leaves map and layer list.
    ''' </summary>
    <Fact>
    Public Sub LegendDeletesActiveLayer()
        Dim F As Form1 = Projekt()
        Assert.True(F.CreateNewLayer("Weg", TGIS_ShapeType.Polygon, Objektarten.Gebäude, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg))
        Bediene(Sub(Dialog) Dialog.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Yes").PerformClick())
        Element(Of ContextMenuStrip)(F, "ContextMenuStrip1_GisLegend").Items("Delete_Layer").PerformClick()
        Dim Karte As TGIS_LayerAbstract = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Weg")
        F.Close()

        Assert.Null(Karte)
        Assert.False(LayerListe().ContainsKey("Weg"))
    End Sub

    ''' <summary>
    ''' Test › Lux › Bus CMT, run twice: a link with BUS_Exist 1 that has a bus stop point within 30
    ''' of its centre gets 2, one without stays 1; the second run leaves them so.
    ''' </summary>
    <Fact>
    Public Sub BusCmtRunsAgainAndMarksLinksNearStops()
        Dim F As Form1 = Projekt()
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Dim Links As New TGIS_LayerVector With {.Name = "Analyse_2016_TJM-JO_link"}
        Links.AddField("BUS_Exist", TGIS_FieldType.Number, 1, 0)
        Dim Stopps As New TGIS_LayerVector With {.Name = "Data_RESAVL_VV"}
        Karte.Add(Links)
        Karte.Add(Stopps)
        For Each x As Double In {0, 1000}
            Dim Link As TGIS_Shape = Links.CreateShape(TGIS_ShapeType.Arc)
            Link.AddPart()
            Link.AddPoint(New TGIS_Point(x, 0))
            Link.AddPoint(New TGIS_Point(x + 100, 0))
            Link.SetField("BUS_Exist", 1)
        Next
        Dim Stopp As TGIS_Shape = Stopps.CreateShape(TGIS_ShapeType.Point)
        Stopp.AddPart()
        Stopp.AddPoint(New TGIS_Point(50, 10))
        Element(Of ToolStripMenuItem)(F, "BusCMTToolStripMenuItem").PerformClick()
        Element(Of ToolStripMenuItem)(F, "BusCMTToolStripMenuItem").PerformClick()
        Dim Werte As List(Of Integer) = Links.Loop().Cast(Of TGIS_Shape).Select(Function(s) CInt(s.GetField("BUS_Exist"))).ToList
        F.Close()

        Assert.Equal({2, 1}, Werte)
    End Sub

    ''' <summary>
    ''' Test › Lux › building attributes (best choice): a building whose touching parts cover 90% of
    ''' it passes its roof height on; one whose part covers three times its area gets touched 2.
    ''' </summary>
    <Fact>
    Public Sub BuildingAttributesOnlyForPartsOfAboutItsArea()
        Dim F As Form1 = Projekt()
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Dim Flächen As New TGIS_LayerVector With {.Name = "bldg3"}
        Flächen.AddField("S_LAYER", TGIS_FieldType.String, 20, 0)
        For Each Feld As String In {"Z_ROOF", "NATURE", "OBJECTID", "touched"}
            Flächen.AddField(Feld, TGIS_FieldType.Number, 10, 0)
        Next
        Karte.Add(Flächen)
        For Each Fläche As Double() In {New Double() {0, 10, 1}, New Double() {0, 9, 0}, New Double() {100, 110, 1}, New Double() {100, 130, 0}}
            Dim Shp As TGIS_Shape = Flächen.CreateShape(TGIS_ShapeType.Polygon)
            Shp.AddPart()
            For Each P As Double() In {New Double() {Fläche(0), 0}, New Double() {Fläche(1), 0}, New Double() {Fläche(1), 10}, New Double() {Fläche(0), 10}}
                Shp.AddPoint(New TGIS_Point(P(0), P(1)))
            Next
            Shp.SetField("S_LAYER", If(Fläche(2) = 1, "batiment_any", "bat_s_any"))
            Shp.SetField("Z_ROOF", 7 * Fläche(2))
            Shp.SetField("NATURE", 1)
            Shp.SetField("OBJECTID", Fläche(0))
        Next
        Element(Of ToolStripMenuItem)(F, "GebattrübertragenbestchoiseToolStripMenuItem").PerformClick()
        Dim Werte As List(Of String) = Flächen.Loop().Cast(Of TGIS_Shape).Select(Function(s) CStr(s.GetField("touched")) & "/" & CStr(s.GetField("Z_ROOF"))).ToList
        F.Close()

        Assert.Equal({"-1/7", "1/7", "2/7", "0/0"}, Werte)
    End Sub

    ''' <summary>
    ''' Test › Lux › Osm VMAX: a road beside an OSM road whose maxspeed is the text "none" gets 0,
    ''' and the assignment goes on, so the next road beside one with maxspeed 30 gets 30.
    ''' </summary>
    <Fact>
    Public Sub OsmVmaxGoesOnPastTextualSpeed()
        Dim F As Form1 = Projekt()
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Dim Osm As New TGIS_LayerVector With {.Name = "roads_osm"}
        Osm.AddField("maxspeed", TGIS_FieldType.String, 20, 0)
        Dim Strassen As New TGIS_LayerVector With {.Name = "road2"}
        Strassen.AddField("V_MAX_OSM", TGIS_FieldType.Number, 10, 0)
        Karte.Add(Osm)
        Karte.Add(Strassen)
        For Each Zeile As Object() In {New Object() {0, "none"}, New Object() {1000, "30"}}
            For Each L As TGIS_LayerVector In {Strassen, Osm}
                Dim Linie As TGIS_Shape = L.CreateShape(TGIS_ShapeType.Arc)
                Linie.AddPart()
                Linie.AddPoint(New TGIS_Point(0, Zeile(0) + If(L Is Osm, 5, 0)))
                Linie.AddPoint(New TGIS_Point(100, Zeile(0) + If(L Is Osm, 5, 0)))
                If L Is Osm Then Linie.SetField("maxspeed", Zeile(1))
            Next
        Next
        ' The job logs to E:\, which Mono takes as the folder E: in the working folder.
        Dim Vorher As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Directory.CreateDirectory("E:")
        Try
            Element(Of ToolStripMenuItem)(F, "OsmVMAXToolStripMenuItem").PerformClick()
        Finally
            Environment.CurrentDirectory = Vorher
        End Try
        Dim Werte As List(Of Double) = Strassen.Loop().Cast(Of TGIS_Shape).Select(Function(s) CDbl(s.GetField("V_MAX_OSM"))).ToList
        F.Close()

        Assert.Equal({0.0, 30.0}, Werte)
    End Sub

    Private Shared Function LayerListe() As Dictionary(Of String, Layer)
        Return CType(GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetField("LayerV").GetValue(Nothing), LayerVerwaltung).LayerListe
    End Function

End Class
