Imports System.Reflection
Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' Selecting objects by query, inverting the selection, and the data base search box.
''' </summary>
Public Class AuswahlTests

    Private Shared Function Eintrag(ByVal F As Form1, ByVal Name As String) As Object
        Return GetType(Form1).GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)
    End Function

    ''' <summary>
    ''' A project with a receiver layer "IO" of three points named A, B and C, the layer active in
    ''' the legend.
    ''' </summary>
    Private Shared Function Projekt_mit_Punkten(ByRef Layer As TGIS_LayerVector) As Form1
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Auswahl.MKS"))
        Assert.True(F.CreateNewLayer("IO", TGIS_ShapeType.Point, Objektarten.Immissionspunkte, LayerVerwaltung.dBFelder.Immissionspunkt, LayerVerwaltung.dBFelder.ImmissionspunktErg))
        Layer = CType(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("IO"), TGIS_LayerVector)
        For Each Name As String In {"A", "B", "C"}
            Dim Shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Point)
            Shp.AddPart()
            Shp.AddPoint(New TGIS_Point(Asc(Name), 0))
            Shp.SetField("NAME", Name)
        Next
        F.ALayerName = "IO"
        Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ControlLegend)(F, "GIS_Legend").GIS_Layer = Layer
        Return F
    End Function

    Private Shared Function Ausgewählt(ByVal Layer As TGIS_LayerVector) As String
        Return String.Join("", Layer.Loop(Layer.Extent, "", Nothing, "", True).Cast(Of TGIS_Shape).Where(Function(s) s.IsSelected).Select(Function(s) CStr(s.GetField("NAME"))))
    End Function

    ''' <summary>
    ''' The query tool bar selects the shapes its query finds; invert selection then selects the
    ''' others.
    ''' </summary>
    <Fact>
    Public Sub QuerySelectsAndInvertSelectsTheOthers()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Projekt_mit_Punkten(Layer)
        CType(Eintrag(F, "SelectionQuery"), ToolStripTextBox).Text = "NAME = 'B'"
        CType(Eintrag(F, "BtnSelectOK"), ToolStripItem).PerformClick()
        Dim Abfrage As String = Ausgewählt(Layer)
        CType(Eintrag(F, "btn_Invert_Selection"), ToolStripItem).PerformClick()
        Dim Umgekehrt As String = Ausgewählt(Layer)
        F.Close()

        Assert.Equal("B", Abfrage)
        Assert.Equal("AC", Umgekehrt)
    End Sub

    ''' <summary>
    ''' A scope set from the query tool bar limits the layer: select all takes only the shapes it
    ''' holds; after Layer › Delete scope, select all takes all shapes again.
    ''' </summary>
    <Fact>
    Public Sub ScopeLimitsSelectAllUntilDeleted()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Projekt_mit_Punkten(Layer)
        CType(Eintrag(F, "ToolStripSplitButton2"), ToolStripSplitButton).DropDownItems("ScopeToolStripMenuItem1").PerformClick()
        CType(Eintrag(F, "SelectionQuery"), ToolStripTextBox).Text = "NAME <> 'B'"
        CType(Eintrag(F, "BtnSelectOK"), ToolStripItem).PerformClick()
        CType(Eintrag(F, "SelectAllShapesActiveLayerToolStripMenuItem"), ToolStripItem).PerformClick()
        Dim Bereich As String = Ausgewählt(Layer)
        CType(Eintrag(F, "DeleteScopeToolStripMenuItem"), ToolStripItem).PerformClick()
        CType(Eintrag(F, "SelectAllShapesActiveLayerToolStripMenuItem"), ToolStripItem).PerformClick()
        Dim Alle As String = Ausgewählt(Layer)
        F.Close()

        Assert.Equal("AC", Bereich)
        Assert.Equal("ABC", Alle)
    End Sub

    ''' <summary>
    ''' The data base search box finds the shapes of all layers that fit its text; Next shows the
    ''' first hit selected.
    ''' </summary>
    <Fact>
    Public Sub SearchBoxNextShowsFirstHit()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Projekt_mit_Punkten(Layer)
        CType(Eintrag(F, "ToolStripTextBox1"), ToolStripTextBox).Text = "NAME = 'C'"
        GetType(Form1).GetMethod("ToolStripTextBox1_KeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(F, {Nothing, New KeyEventArgs(Keys.Enter)})
        CType(Eintrag(F, "ToolStripButton29"), ToolStripItem).PerformClick()
        Dim Treffer As String = Ausgewählt(Layer)
        Dim Angezeigt As String = Eintrag(F, "Lbl_Sel_Shp_LayerName").Text
        F.Close()

        Assert.Equal("C", Treffer)
        Assert.Equal("IO", Angezeigt)
    End Sub

End Class
