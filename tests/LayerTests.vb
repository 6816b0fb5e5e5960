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
    ''' Answers the next modal dialog (input box, message box) that opens: writes the text into its
    ''' text box and presses its accept button.
    ''' </summary>
    Private Shared Sub Antworte(ByVal Text As String)
        Dim Uhr As New Timer With {.Interval = 200}
        AddHandler Uhr.Tick, Sub()
                                 For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToList
                                     If Dialog.Modal AndAlso Dialog.AcceptButton IsNot Nothing Then
                                         Uhr.Stop()
                                         For Each Feld As TextBox In Dialog.Controls.OfType(Of TextBox)()
                                             Feld.Text = Text
                                         Next
                                         Dialog.AcceptButton.PerformClick()
                                         Exit For
                                     End If
                                 Next
                             End Sub
        Uhr.Start()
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

    Private Shared Function LayerListe() As Dictionary(Of String, Layer)
        Return CType(GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetField("LayerV").GetValue(Nothing), LayerVerwaltung).LayerListe
    End Function

End Class
