Imports System.Drawing
Imports System.Reflection
Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' Saved views of the map, and georeferencing an image by calibration.
''' </summary>
Public Class KarteTests

    ''' <summary>
    ''' A menu or tool bar item of the main window by its name.
    ''' </summary>
    Private Shared Function Eintrag(ByVal F As Form1, ByVal Name As String) As ToolStripItem
        Return CType(GetType(Form1).GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripItem)
    End Function

    ''' <summary>
    ''' Types Text into the next input box (VB's InputBox) and confirms it.
    ''' </summary>
    Friend Shared Sub Eingeben(ByVal Text As String)
        Bedienen(Of Form)(Sub(Box)
                              Box.Controls.OfType(Of TextBox).First().Text = Text
                              Box.AcceptButton.PerformClick()
                          End Sub)
    End Sub

    ''' <summary>
    ''' A view saved from the map is given another extent in Set_View; choosing it in the view list
    ''' shows that extent.
    ''' </summary>
    <Fact>
    Public Sub EditedSavedViewIsShownWhenChosen()
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Ansichten.MKS"))
        Eingeben("Hof")
        Eintrag(F, "ToolStripButton23").PerformClick()
        Dim Liste As ToolStripComboBox = Eintrag(F, "ToolStripComboBox1")
        Liste.SelectedItem = "Hof"
        Bedienen(Of Set_View)(Sub(D)
                                  Dim Werte As Decimal() = {1000, 2000, 1200, 2100}
                                  For i As Integer = 0 To 3
                                      Steuerelement(Of NumericUpDown)(D, "NumericUpDown" & (i + 1)).Value = Werte(i)
                                  Next
                                  Steuerelement(Of Button)(D, "Button1").PerformClick()
                              End Sub)
        Eintrag(F, "Edit_View").PerformClick()
        Liste.SelectedIndex = -1
        Liste.SelectedItem = "Hof"
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Dim Mitte As TGIS_Point = Karte.CenterPtg
        Dim Sicht As TGIS_Extent = Karte.VisibleExtent
        F.Close()

        Assert.Equal(1100.0, Mitte.X, 3)
        Assert.Equal(2050.0, Mitte.Y, 3)
        Assert.True(Sicht.XMin <= 1000.0001 And Sicht.XMax >= 1199.9999 And Sicht.YMin <= 2000.0001 And Sicht.YMax >= 2099.9999)
    End Sub

    ''' <summary>
    ''' Full extent with one layer in the map (no Selection layer), an imported plan of 200 × 100
    ''' pixels: the view shows the whole plan.
    ''' </summary>
    <Fact>
    Public Sub FullExtentWithOneLayerShowsItsExtent()
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Voll.MKS"))
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Karte.Delete("Selection")
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".png")
        Using Bild As New Bitmap(200, 100)
            Bild.Save(Datei, Imaging.ImageFormat.Png)
        End Using
        F.ImportImage(Datei)
        Dim Layer As Integer = Karte.Items.Count
        Karte.VisibleExtent = TGIS_Utils.GisExtent(1000, 1000, 1010, 1010)
        Eintrag(F, "ToolStripButton17").PerformClick()
        Dim Sicht As TGIS_Extent = Karte.VisibleExtent
        F.Close()

        Assert.Equal(1, Layer)
        Assert.True(Sicht.XMin <= 0.0001 And Sicht.XMax >= 199.9999 And Sicht.YMin <= 0.0001 And Sicht.YMax >= 99.9999)
    End Sub

    ''' <summary>
    ''' Tools › calibration by distance: two clicks on an imported plan of 200 × 100 pixels and the
    ''' true distance of the two points, twice the measured one, make the plan twice as large.
    ''' </summary>
    <Fact>
    Public Sub DistanceCalibrationScalesThePlan()
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Plan.MKS"))
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".png")
        Using Bild As New Bitmap(200, 100)
            Bild.Save(Datei, Imaging.ImageFormat.Png)
        End Using
        F.ImportImage(Datei)
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Dim Plan As TGIS_LayerPixel = Karte.Items.OfType(Of TGIS_LayerPixel).First()
        Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ControlLegend)(F, "GIS_Legend").GIS_Layer = Plan
        Eintrag(F, "ToolStripButton17").PerformClick()
        Eintrag(F, "SimpleGeoreferenceToolStripMenuItem").PerformClick()

        Dim Klick As MethodInfo = GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim Gemessen As Double = TGIS_Utils.GisLineLength(F.GetKoords(100, 100), F.GetKoords(300, 100))
        Eingeben((2 * Gemessen).ToString(Globalization.CultureInfo.InvariantCulture))
        Klick.Invoke(Karte, {New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0)})
        Klick.Invoke(Karte, {New MouseEventArgs(MouseButtons.Left, 1, 300, 100, 0)})
        Dim Ausdehnung As TGIS_Extent = Plan.Extent
        F.Close()

        Assert.Equal(400.0, Ausdehnung.XMax - Ausdehnung.XMin, 3)
        Assert.Equal(200.0, Ausdehnung.YMax - Ausdehnung.YMin, 3)
    End Sub

    ''' <summary>
    ''' Tools › georeference image: three clicks on an imported white plan of 200 × 100 pixels with a
    ''' small black square near a corner, their true coordinates entered in RefKoordinaten (the plan turned by 30°, 0.1 m
    ''' per pixel, moved to 1000/5000), place the plan there: the square lies at its true place.
    ''' </summary>
    <Fact>
    Public Sub ThreePointCalibrationPlacesTheRotatedPlan()
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Plan3.MKS"))
        Dim Datei As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() & ".png")
        Using Bild As New Bitmap(200, 100)
            Using g As Graphics = Graphics.FromImage(Bild)
                g.Clear(Color.White)
                g.FillRectangle(Brushes.Black, 180, 5, 10, 10)
            End Using
            Bild.Save(Datei, Imaging.ImageFormat.Png)
        End Using
        F.ImportImage(Datei)
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ControlLegend)(F, "GIS_Legend").GIS_Layer = Karte.Items.OfType(Of TGIS_LayerPixel).First()
        Eintrag(F, "ToolStripButton17").PerformClick()
        Eintrag(F, "GeoreferenceImageLayerToolStripMenuItem").PerformClick()

        ' True place of a point of the unplaced plan (map units = pixels, y up).
        Dim Wahr As Func(Of Double, Double, TGIS_Point) = Function(x, y) TGIS_Utils.GisPoint(1000 + 0.1 * (x * Math.Cos(Math.PI / 6) - y * Math.Sin(Math.PI / 6)), 5000 + 0.1 * (x * Math.Sin(Math.PI / 6) + y * Math.Cos(Math.PI / 6)))
        Dim Klick As MethodInfo = GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim Pixel As Point() = {New Point(100, 100), New Point(300, 100), New Point(200, 200)}
        Dim Punkte As TGIS_Point() = Pixel.Select(Function(p) F.GetKoords(p.X, p.Y)).ToArray
        Bedienen(Of RefKoordinaten)(Sub(D)
                                        For i As Integer = 0 To 2
                                            Steuerelement(Of DataGridView)(D, "DataGridView1").Item(1, i).Value = Wahr(Punkte(i).X, Punkte(i).Y).X
                                            Steuerelement(Of DataGridView)(D, "DataGridView1").Item(2, i).Value = Wahr(Punkte(i).X, Punkte(i).Y).Y
                                        Next
                                        Steuerelement(Of Button)(D, "Button1").PerformClick()
                                    End Sub)
        For Each p As Point In Pixel
            Klick.Invoke(Karte, {New MouseEventArgs(MouseButtons.Left, 1, p.X, p.Y, 0)})
        Next
        Dim Plan As TGIS_LayerPixel = Karte.Items.OfType(Of TGIS_LayerPixel).Single()
        Dim Farbe As Func(Of TGIS_Point, Double) = Function(Ort)
                                                       Dim Werte As Double() = Nothing
                                                       Plan.Locate(Ort, Nothing, Werte, False)
                                                       Return Werte(0)
                                                   End Function
        Dim Quadrat As Double = Farbe(Wahr(185, 90)), Daneben As Double = Farbe(Wahr(50, 70))
        F.Close()

        Assert.Equal({0.0, 255.0}, {Quadrat, Daneben})
    End Sub

End Class
