Imports System.Windows.Forms
Imports TatukGIS.NDK

''' <summary>
''' Drives the transponder reader dialog through the main form: a tag file named by an environment
''' variable supplies the reader's tag, and two point sources carry TRANSP_ID values. The test pumps
''' the UI loop until reading the first tag selects only the source whose TRANSP_ID starts with the
''' shown value. It then changes the file, selects the other source on the map, clicks the
''' transponder icon and checks that the new tag was written into it. All values are captured before
''' the forms close and asserted afterwards.
''' </summary>
Public Class TransponderTests

    ''' <summary>
    ''' Interface › Transponder › Open Com-Port: the tag read is shown, and the source whose
    ''' TRANSP_ID holds it is selected on the map, "Transponder found" on the status bar. A new tag
    ''' read, the other source selected on the map and the transponder icon clicked (its old tag
    ''' overwritten): the new tag is written into that source. Close ends the polling.
    ''' </summary>
    <Fact>
    Public Sub ReaderSelectsTaggedObjectAndIconWritesNewTag()
        Dim TagDatei As String = Path.GetTempFileName()
        ' Set before the dialog opens, so the reader takes its tag text from this file.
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
            ' Shapes.Count gives x = 0 and x = 10, so the two points lie apart and the later
            ' mouse-down hits only the first.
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
        ' DoEvents lets the reader's polling run on this UI thread; the loop ends once the second
        ' shape is selected, or after 10 seconds.
        Do Until Layer.GetShape(Shapes(1).Uid).IsSelected OrElse Now > Bis
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Dim Angezeigt As String = Steuerelement(Of Label)(Leser, "Label1").Text
        Dim Ausgewaehlt As Boolean() = Shapes.Select(Function(s) Layer.GetShape(s.Uid).IsSelected).ToArray()
        Dim Meldung As String = Steuerelement(Of StatusStrip)(F, "StatusStrip1").Items("NotifyLabel").Text

        ' The next loop waits until the label shows something other than the first read.
        File.WriteAllText(TagDatei, "0A0B0C0D0E")
        Bis = Now.AddSeconds(10)
        Do While Steuerelement(Of Label)(Leser, "Label1").Text = Angezeigt AndAlso Now < Bis
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Steuerelement(Of ToolStrip)(F, "ToolStrip1").Items("ToolStripButton3").PerformClick()
        Dim Punkt As Drawing.Point = Karte.MapToScreen(Shapes(0).GetPoint(0, 0))
        ' OnMouseDown and OnClick are protected, so reflection raises them; the point is the first
        ' shape's screen position.
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Karte, {New MouseEventArgs(MouseButtons.Left, 1, Punkt.X, Punkt.Y, 0)})
        Antworten(MsgBoxResult.Yes)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Steuerelement(Of Control)(F, "PictureBox5"), {EventArgs.Empty})
        Dim Geschrieben As String = Layer.GetShape(Shapes(0).Uid).GetField("TRANSP_ID")
        Steuerelement(Of Button)(Leser, "Button4").PerformClick()
        Leser.Close()
        F.Close()
        File.Delete(TagDatei)

        ' Asserted only after the forms are closed and the file deleted, so a failing check leaves
        ' no open window or temp file.
        Assert.Equal("550842146976", Angezeigt)
        Assert.Equal({False, True}, Ausgewaehlt)
        Assert.StartsWith("Transponder found", Meldung)
        Assert.StartsWith("347090235504;", Geschrieben)
    End Sub

End Class
