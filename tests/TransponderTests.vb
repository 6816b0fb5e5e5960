Imports System.Windows.Forms
Imports TatukGIS.NDK

Public Class TransponderTests

    ''' <summary>
    ''' Interface › Transponder › Open Com-Port: the tag read is shown, and the source whose
    ''' TRANSP_ID holds it is selected on the map, "Transponder found" in full on the status bar;
    ''' Close ends the polling. The icon that writes a new tag into the object lies in its panel, and
    ''' the Media/Status OK/Status Reset buttons lie in it beside the object grid.
    ''' </summary>
    <Fact>
    Public Sub OpenedReaderSelectsTheObjectHoldingTheTag()
        Dim TagDatei As String = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("BTREADER_TAG_FILE", TagDatei)
        File.WriteAllText(TagDatei, "0102030405")
        Dim F As Umgebungslärm.Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Transponder.MKS"))
        Assert.True(F.CreateNewLayer("Q", TGIS_ShapeType.Point, Umgebungslärm.Objektarten.Punktquelle, Umgebungslärm.LayerVerwaltung.dBFelder.Punktquelle, Umgebungslärm.LayerVerwaltung.dBFelder.PunktquelleErg))
        Dim Layer As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("Q")
        Dim Shapes As New List(Of TGIS_Shape)
        For Each Tag As String In {"1234", "550842146976;01.01.2026"}
            Dim Shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Point)
            Shp.AddPart()
            Shp.AddPoint(New TGIS_Point(Shapes.Count * 10, 0))
            Shp.SetField("TRANSP_ID", Tag)
            Shapes.Add(Shp)
        Next

        CType(F.MainMenuStrip.Items("InterfaceToolStripMenuItem"), ToolStripMenuItem).DropDownItems("TransponderToolStripMenuItem").PerformClick()
        Dim Leser As Form = Application.OpenForms("Transponder")
        Dim Ports As ComboBox = Steuerelement(Of ComboBox)(Leser, "ComboBox1")
        If Ports.Items.Count = 0 Then Ports.SelectedIndex = Ports.Items.Add("COM1:") ' a machine without serial ports
        Steuerelement(Of Button)(Leser, "Button1").PerformClick()
        Dim Bis As Date = Now.AddSeconds(10)
        Do Until Layer.GetShape(Shapes(1).Uid).IsSelected OrElse Now > Bis
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Dim Angezeigt As String = Steuerelement(Of Label)(Leser, "Label1").Text
        Dim Ausgewaehlt As Boolean() = Shapes.Select(Function(s) Layer.GetShape(s.Uid).IsSelected).ToArray()
        Dim Meldung As ToolStripItem = Steuerelement(Of StatusStrip)(F, "StatusStrip1").Items("NotifyLabel")
        Dim Meldungsplatz As Integer = Meldung.Owner.Width - Meldung.Bounds.Right
        Dim Symbol As Control = Steuerelement(Of Control)(F, "PictureBox5")
        Dim Symbolplatz As Boolean = Symbol.Parent.ClientRectangle.Contains(Symbol.Bounds)
        Dim Tabelle As Control = Steuerelement(Of Control)(F, "TabShpInfo")
        Dim Knoepfe As Control() = {"Button4", "Button5", "Button6"}.Select(Function(n) Steuerelement(Of Control)(F, n)).ToArray()
        Dim Knopfplatz As Boolean = Knoepfe.All(Function(k) k.Parent.ClientRectangle.Contains(k.Bounds) AndAlso Not k.Bounds.IntersectsWith(Tabelle.Bounds))
        Steuerelement(Of Button)(Leser, "Button4").PerformClick()
        Leser.Close()
        F.Close()
        File.Delete(TagDatei)

        Assert.Equal("550842146976", Angezeigt)
        Assert.Equal({False, True}, Ausgewaehlt)
        Assert.StartsWith("Transponder found", Meldung.Text)
        Assert.True(Meldungsplatz >= 0, "message cut by " & -Meldungsplatz & " px")
        Assert.True(Symbolplatz, "icon outside its panel")
        Assert.True(Knopfplatz, "Media/Status buttons outside their panel or under the object grid")
    End Sub

End Class
