Imports System.Reflection
Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' A click on the map digitises a point source; the industry source editor writes
''' spectrum, operating time and height to the source's fields.
''' </summary>
Public Class QuellenEditorTests

    ''' <summary>
    ''' A global of the program's Module1.
    ''' </summary>
    Private Shared Function Modul(ByVal Name As String) As Object
        Return GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetField(Name).GetValue(Nothing)
    End Function

    ''' <summary>
    ''' A new project with a point source layer; the point tool is chosen and the map clicked in its
    ''' middle.
    ''' </summary>
    Private Shared Function Projekt_mit_Punkt(ByRef Layer As TGIS_LayerVector) As Form1
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Test.MKS"))
        Assert.True(F.CreateNewLayer("PQ", TGIS_ShapeType.Point, Objektarten.Punktquelle, LayerVerwaltung.dBFelder.Punktquelle, LayerVerwaltung.dBFelder.PunktquelleErg))
        F.ALayerName = "PQ"
        Steuerelement(Of ToolStrip)(F, "ToolStrip1").Items("BtnPoint").PerformClick()
        Dim Karte As Control = Steuerelement(Of Control)(F, "GIS")
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Karte, {New MouseEventArgs(MouseButtons.Left, 1, Karte.Width \ 2, Karte.Height \ 2, 0)})
        Layer = CType(CType(Karte, TatukGIS.NDK.WinForms.TGIS_ViewerWnd).Get("PQ"), TGIS_LayerVector)
        Return F
    End Function

    ''' <summary>
    ''' Eight bands of 80 dB give Lw = 80 + 10·lg 8 = 89.03 dB, written to LW_D on OK.
    ''' </summary>
    <Fact>
    Public Sub SourceEditorOkWritesSpectrumOperatingTimeAndHeight()
        Dim Layer As TGIS_LayerVector = Nothing
        Dim F As Form1 = Projekt_mit_Punkt(Layer)
        Dim Shp As TGIS_Shape = Layer.FindFirst(Layer.Extent, "", Nothing, "", True)
        Dim Spek As New SpekternClass.Spektrum("Pumpe", "SP1", 80, 80, 80, 80, 80, 80, 80, 80, "", 0, 0, 0, "")
        Modul("Spek_dB").AddSpektrum(Spek)

        Using Q As New QuellenEditor
            Q.Show()
            Q.InitQuelle(Shp.Uid, "PQ")
            Q.GetNewSpektrum_from_Spekten_dB(Spek)
            Steuerelement(Of NumericUpDown)(Q, "NudZ1Rel").Value = 4.5D
            Steuerelement(Of CheckBox)(Q, "ChkB_USE_TE").Checked = True
            Steuerelement(Of TextBox)(Q, "TBx_Min_D").Text = "120"
            Steuerelement(Of Button)(Q, "Button1").PerformClick()
            Assert.False(Q.IsCancel)
        End Using
        F.Close()

        Shp = Layer.GetShape(Shp.Uid)
        Dim Feld As Func(Of String, Object) = Function(Key) Shp.GetField(Modul("LayerV").LayerListe("PQ")(Key))
        Assert.Equal("SP1", CStr(Feld("SPECT_ID")))
        Assert.Equal(4.5, CDbl(Feld("Z1_Rel")), 6)
        Assert.Equal(1.0, CDbl(Feld("USE_TE")), 6)
        Assert.Equal(120.0, CDbl(Feld("TE_D")), 6)
        Assert.Equal(89.03, CDbl(Feld("LW_D")), 2)
    End Sub

End Class
