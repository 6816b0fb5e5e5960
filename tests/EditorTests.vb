Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' The object editors open from a layer's object through Show_Edit_Window, take input, and
''' OK writes the shape's fields.
''' </summary>
Public Class EditorTests

    ''' <summary>
    ''' A new project with one layer "L" of the given object type holding one shape (0,0 100,0 100,100).
    ''' </summary>
    Private Shared Function Projekt_mit_Objekt(ByVal Art As Objektarten, ByVal Typ As TGIS_ShapeType, ByVal Felder As String(), ByVal Erg As Dictionary(Of String, dBErgenzung), ByRef Shp As TGIS_Shape) As Form1
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Editor.MKS"))
        Assert.True(F.CreateNewLayer("L", Typ, Art, Felder, Erg))
        Shp = CType(Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("L"), TGIS_LayerVector).CreateShape(Typ)
        Shp.AddPart()
        Shp.AddPoint(New TGIS_Point(0, 0))
        Shp.AddPoint(New TGIS_Point(100, 0))
        Shp.AddPoint(New TGIS_Point(100, 100))
        Return F
    End Function

    ''' <summary>
    ''' The field of key Key in the layer's field assignment, read from the shape as stored.
    ''' </summary>
    Private Shared Function Feld(ByVal Shp As TGIS_Shape, ByVal Key As String) As Object
        Dim LayerV As LayerVerwaltung = GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetField("LayerV").GetValue(Nothing)
        Return Shp.Layer.GetShape(Shp.Uid).GetField(LayerV.LayerListe(Shp.Layer.Name)(Key))
    End Function

    ''' <summary>
    ''' The road editor takes a direct level and, through its geometry button, a moved vertex in the
    ''' vertex table; OK writes both to the road. Before, the vertex table was left by Return on a
    ''' refused coordinate ("abc", the cell still in edit): it opens again with the road's vertices.
    ''' </summary>
    <Fact>
    Public Sub RoadEditorOkWritesLevelAndMovedVertex()
        Dim Shp As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Strasse, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Strasse, LayerVerwaltung.dBFelder.StrasseErg, Shp)
        Bedienen(Of LmE_Editor)(Sub(E)
                                    Bedienen(Of Geometrie_Editor)(Sub(G)
                                                                      Dim Tabelle As DataGridView = Steuerelement(Of DataGridView)(G, "DGV_Geometrie")
                                                                      Tabelle.CurrentCell = Tabelle.Rows(1).Cells("X")
                                                                      Tabelle.BeginEdit(True)
                                                                      Tabelle.EditingControl.Text = "abc"
                                                                      Druecken(Tabelle.EditingControl, Keys.Return)
                                                                  End Sub)
                                    Steuerelement(Of Button)(E, "Button4").PerformClick()
                                    Bedienen(Of Geometrie_Editor)(Sub(G)
                                                                      Steuerelement(Of DataGridView)(G, "DGV_Geometrie").Rows(1).Cells("X").Value = 50.0
                                                                      Steuerelement(Of Button)(G, "Button1").PerformClick()
                                                                  End Sub)
                                    Steuerelement(Of RadioButton)(E, "RadioButton1").Checked = True
                                    Steuerelement(Of TextBox)(E, "TxtB_LmE_D").Text = "65.5"
                                    Steuerelement(Of Button)(E, "Button4").PerformClick()
                                    Steuerelement(Of Button)(E, "Button1").PerformClick()
                                End Sub)
        Dim Abgebrochen As Boolean = F.Show_Edit_Window("L", Shp.Uid, True, True)
        Dim LmE As Object = Feld(Shp, "LME_D")
        Dim X As Double = Shp.Layer.GetShape(Shp.Uid).GetPoint(0, 1).X
        F.Close()

        Assert.False(Abgebrochen)
        Assert.Equal(65.5, CDbl(LmE), 2)
        Assert.Equal(50.0, X, 6)
    End Sub

    ''' <summary>
    ''' Road editor with DTV counts (RLS-90): a gradient of 8 % adds 0.6·8 − 3 = 1.8 dB, downhill (-8) as well as uphill.
    ''' </summary>
    <Fact>
    Public Sub RoadEditorGradientSurchargeAlsoDownhill()
        Dim Shp As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Strasse, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Strasse, LayerVerwaltung.dBFelder.StrasseErg, Shp)
        Dim Pegel As New List(Of Double)
        Bedienen(Of LmE_Editor)(Sub(E)
                                    Steuerelement(Of RadioButton)(E, "RadioButton2").Checked = True
                                    Steuerelement(Of TextBox)(E, "TxtB_DTV").Text = "10000"
                                    For Each Steigung As String In {"0", "8", "-8"}
                                        Steuerelement(Of TextBox)(E, "TxtB_Slope").Text = Steigung
                                        Pegel.Add(CDbl(Steuerelement(Of TextBox)(E, "TxtB_LmE_D").Text))
                                    Next
                                    Steuerelement(Of Button)(E, "Button2").PerformClick()
                                End Sub)
        F.Show_Edit_Window("L", Shp.Uid, True, True)
        F.Close()

        Assert.Equal(Pegel(0) + 1.8, Pegel(1), 2)
        Assert.Equal(Pegel(1), Pegel(2), 2)
    End Sub

    ''' <summary>
    ''' Road editor under VBUS: the night surface correction follows the night car speed. Other
    ''' paving (code 4) adds 6 dB by day at 50 km/h and 3 dB by night at 35 km/h.
    ''' </summary>
    <Fact>
    Public Sub RoadEditorVbusNightSurfaceByNightSpeed()
        Dim Shp As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Strasse, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Strasse, LayerVerwaltung.dBFelder.StrasseErg, Shp)
        BerechnungTests.Modul("ProjSetup").General.Regulation_Road = Road.VBUS
        Dim Pegel As New List(Of Double)
        Bedienen(Of LmE_Editor)(Sub(E)
                                    Steuerelement(Of RadioButton)(E, "RadioButton2").Checked = True
                                    Steuerelement(Of TextBox)(E, "TxtB_DTV").Text = "10000"
                                    Steuerelement(Of TextBox)(E, "TxtB_V_Car").Text = "50"
                                    Steuerelement(Of TextBox)(E, "TxtB_V_Car_N").Text = "35"
                                    For Each Oberflaeche As Integer In {1, 4}
                                        Steuerelement(Of ComboBox)(E, "ComboBox2").SelectedIndex = Oberflaeche
                                        Pegel.Add(CDbl(Steuerelement(Of TextBox)(E, "TxtB_LmE_D").Text))
                                        Pegel.Add(CDbl(Steuerelement(Of TextBox)(E, "TxtB_LmE_N").Text))
                                    Next
                                    Steuerelement(Of Button)(E, "Button2").PerformClick()
                                End Sub)
        F.Show_Edit_Window("L", Shp.Uid, True, True)
        F.Close()

        Assert.Equal(Pegel(0) + 6, Pegel(2), 2)
        Assert.Equal(Pegel(1) + 3, Pegel(3), 2)
    End Sub

    ''' <summary>
    ''' A new Schall 03-2012 track has no stored correction classes: the editor keeps the first
    ''' ones, so a changed speed recalculates, and OK writes height, speed and an Emission ID that
    ''' has no trains yet.
    ''' </summary>
    <Fact>
    Public Sub Rail2012EditorOkWritesHeightAndSpeed()
        Dim Shp As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Schall_03_2012, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Schall03_12, LayerVerwaltung.dBFelder.Schall03_12Erg, Shp)
        Bedienen(Of Schall03_12_Editor)(Sub(E)
                                            Steuerelement(Of TextBox)(E, "TxtB_ID").Text = "ICE"
                                            Steuerelement(Of TextBox)(E, "TxtB_Z1Rel").Text = "2.5"
                                            Steuerelement(Of NumericUpDown)(E, "N_VMAX").Value = 120
                                            Steuerelement(Of Button)(E, "Button3").PerformClick()
                                        End Sub)
        Dim Abgebrochen As Boolean = F.Show_Edit_Window("L", Shp.Uid, True, True)
        Dim Hoehe As Object = Feld(Shp, "Z1_Rel")
        Dim V As Object = Feld(Shp, "V_MAX")
        Dim ID As Object = Feld(Shp, "EMIS_ID")
        F.Close()

        Assert.False(Abgebrochen)
        Assert.Equal(2.5, CDbl(Hoehe), 2)
        Assert.Equal(120.0, CDbl(V), 2)
        Assert.Equal("ICE", CStr(ID))
    End Sub

    ''' <summary>
    ''' A Schall 03-2012 track whose Emission ID differs from the one shown before: opening it and
    ''' pressing OK writes the Lw_D and Lw_N sums of its own stored bridge correction and speed cap.
    ''' </summary>
    <Fact>
    Public Sub Rail2012EditorOkKeepsSumsOfStoredCorrections()
        Dim Shp As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Schall_03_2012, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Schall03_12, LayerVerwaltung.dBFelder.Schall03_12Erg, Shp)
        Dim Zug As New Zug_Schall_03_12("IC", "IC14", "1. HGV_TK", 32, 8, 160, 4, 0, 0)
        BerechnungTests.Modul("Zug_dB_Schall_03_12").AddZug(Zug)
        Dim Zuordnung = BerechnungTests.Modul("LayerV").LayerListe("L")
        For Each Wert As KeyValuePair(Of String, Object) In New Dictionary(Of String, Object) From {{"EMIS_ID", "IC14"}, {"CORR_c1", "0. Schwellengleis im Schotterbett"}, {"CORR_c2", "0. Keine "}, {"CORR_BR", "0. Keine(Brücke)"}, {"CORR_KLM", -3}, {"V_MAX", 100}}
            Shp.SetField(Zuordnung(Wert.Key), Wert.Value)
        Next
        Dim Lw As New LmE_Berechnung.Schall03_12_Lw(Shp, BerechnungTests.Modul("Zug_dB_Schall_03_12").Find_all_Trains_with_ID("IC14"), Zuordnung.FeldZuordnung)
        Lw.CalcLw_D_N()
        Bedienen(Of Schall03_12_Editor)(Sub(E) Steuerelement(Of Button)(E, "Button3").PerformClick())
        Dim Abgebrochen As Boolean = F.Show_Edit_Window("L", Shp.Uid, True, True)
        Dim Summen As Double() = {CDbl(Feld(Shp, "Lw_D")), CDbl(Feld(Shp, "Lw_N"))}
        BerechnungTests.Modul("Zug_dB_Schall_03_12").ZugBL.Remove(Zug)
        F.Close()

        Assert.False(Abgebrochen)
        Assert.Equal({Lw.Lw_D_Sum, Lw.Lw_N_Sum}, Summen)
    End Sub

    ''' <summary>
    ''' Objects without emission (here a building) open in the attribute editor; Save writes the
    ''' changed value.
    ''' </summary>
    <Fact>
    Public Sub ObjectEditorSaveWritesAttribute()
        Dim Shp As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Gebäude, TGIS_ShapeType.Polygon, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg, Shp)
        Dim Key As String = ""
        Bedienen(Of Objekt_Editor)(Sub(E)
                                       Dim Tabelle As DataGridView = Steuerelement(Of DataGridView)(E, "DataGridView1")
                                       Key = CStr(Tabelle.Rows(0).Cells(0).Value)
                                       Tabelle.Rows(0).Cells(1).Value = "7"
                                       Steuerelement(Of Button)(E, "Button2").PerformClick()
                                   End Sub)
        Dim Abgebrochen As Boolean = F.Show_Edit_Window("L", Shp.Uid, True, True)
        Dim Wert As Object = Feld(Shp, Key)
        F.Close()

        Assert.False(Abgebrochen)
        Assert.Equal("7", CStr(Wert))
    End Sub

    ''' <summary>
    ''' The attribute editor opened for an object that is not there, after a building whose vertex
    ''' was moved in its geometry editor and saved: Cancel and Escape close it as cancelled and leave
    ''' the building as saved.
    ''' </summary>
    <Fact>
    Public Sub ObjectEditorCancelWithoutObjectKeepsSavedGeometry()
        Dim Shp As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Gebäude, TGIS_ShapeType.Polygon, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg, Shp)
        Bedienen(Of Objekt_Editor)(Sub(E)
                                       Bedienen(Of Geometrie_Editor)(Sub(G)
                                                                         Steuerelement(Of DataGridView)(G, "DGV_Geometrie").Rows(1).Cells("X").Value = 50.0
                                                                         Steuerelement(Of Button)(G, "Button1").PerformClick()
                                                                     End Sub)
                                       Steuerelement(Of Button)(E, "Button1").PerformClick()
                                       Steuerelement(Of Button)(E, "Button2").PerformClick()
                                   End Sub)
        F.Show_Edit_Window("L", Shp.Uid, True, True)
        Dim Abgebrochen As New List(Of Boolean)
        For Each Escape As Boolean In {False, True}
            Bedienen(Of Objekt_Editor)(Sub(E)
                                           If Escape Then Druecken(E, Keys.Escape) Else Steuerelement(Of Button)(E, "Button3").PerformClick()
                                       End Sub)
            Abgebrochen.Add(F.Show_Edit_Window("L", Shp.Uid + 100, True, True))
        Next
        Dim X As Double = Shp.Layer.GetShape(Shp.Uid).GetPoint(0, 1).X
        F.Close()

        Assert.Equal({True, True}, Abgebrochen)
        Assert.Equal(50.0, X, 6)
    End Sub

    ''' <summary>
    ''' The object grid beside the map: values typed there for the object clicked on the map,
    ''' one ended with Enter and one with Tab, are written to it; the grid's 15 px rows show the text.
    ''' A value the grid refuses ("abc" in a number field, left open by Return) is dropped when the empty
    ''' map, another object on the map or another object in the list is chosen; no object takes it.
    ''' </summary>
    <Fact>
    Public Sub InfoGridWritesValuesEndedByEnterAndTab()
        Dim Shp As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Gebäude, TGIS_ShapeType.Polygon, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg, Shp)
        Dim Karte As TatukGIS.NDK.WinForms.TGIS_ViewerWnd = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS")
        Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ControlLegend)(F, "GIS_Legend").GIS_Layer = Shp.Layer
        Karte.Mode = TGIS_ViewerMode.Select
        Dim Punkt As Drawing.Point = Karte.MapToScreen(New TGIS_Point(80, 20))
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Karte, {New MouseEventArgs(MouseButtons.Left, 1, Punkt.X, Punkt.Y, 0)})
        Dim Tabelle As DataGridView = Steuerelement(Of DataGridView)(F, "TabShpInfo")
        Dim Felder As New List(Of String)
        For Each Taste As Keys In {Keys.Return, Keys.Tab}
            Tabelle.CurrentCell = Tabelle(1, Felder.Count + 1)
            Felder.Add(CStr(Tabelle(0, Felder.Count + 1).Value))
            Tabelle.BeginEdit(True)
            Tabelle.EditingControl.Text = "7"
            Druecken(Tabelle.EditingControl, Taste)
            Application.DoEvents()
        Next
        Dim Werte As String() = Felder.Select(Function(n) CStr(Shp.Layer.GetShape(Shp.Uid).GetField(n))).ToArray()
        Dim Zeile As Drawing.Rectangle = Tabelle.GetCellDisplayRectangle(1, 1, False)
        Dim Schrift As Integer = 0
        Using Bild As New Drawing.Bitmap(Tabelle.Width, Tabelle.Height)
            Tabelle.DrawToBitmap(Bild, New Drawing.Rectangle(Drawing.Point.Empty, Bild.Size))
            For X As Integer = Zeile.Left To Zeile.Right - 1
                For Y As Integer = Zeile.Top To Zeile.Bottom - 1
                    If Bild.GetPixel(X, Y).GetBrightness() < 0.5 Then Schrift += 1
                Next
            Next
        End Using
        Dim Zweiter As TGIS_Shape = Shp.Layer.CreateShape(TGIS_ShapeType.Polygon)
        Zweiter.AddPart()
        For Each P As TGIS_Point In {New TGIS_Point(200, 0), New TGIS_Point(300, 0), New TGIS_Point(300, 100)}
            Zweiter.AddPoint(P)
        Next
        Dim Klick As Action(Of Double) = Sub(X)
                                             Punkt = Karte.MapToScreen(New TGIS_Point(X, 20))
                                             GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Karte, {New MouseEventArgs(MouseButtons.Left, 1, Punkt.X, Punkt.Y, 0)})
                                         End Sub
        Dim Abc As Action = Sub()
                                Tabelle.CurrentCell = Tabelle(1, 3)
                                Tabelle.BeginEdit(True)
                                Tabelle.EditingControl.Text = "abc"
                                Druecken(Tabelle.EditingControl, Keys.Return)
                            End Sub
        Dim Liste As ToolStripComboBox = CType(GetType(Form1).GetProperty("cmbShpId", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F), ToolStripComboBox)
        Abc()
        Dim Offen As Boolean = Tabelle.IsCurrentCellInEditMode
        Klick(150)
        Dim Leer As Boolean = Tabelle.EditingControl Is Nothing
        Klick(280)
        Dim Gezeigt As Object = Liste.SelectedItem
        Abc()
        Liste.Items.Add(Shp.Uid)
        Liste.SelectedIndex = 1
        Dim Feld3 As String = CStr(Tabelle(0, 3).Value)
        Dim Alt As String() = {CStr(Shp.Layer.GetShape(Shp.Uid).GetField(Feld3)), CStr(Zweiter.GetField(Feld3)), CStr(Tabelle(1, 3).Value)}
        F.Close()

        Assert.True(Offen)
        Assert.True(Leer)
        Assert.Equal(Zweiter.Uid, Gezeigt)
        Assert.Equal({"0", "0", "0"}, Alt)
        Assert.Equal({"7", "7"}, Werte)
        Assert.Equal(15, Zeile.Height)
        Assert.True(Schrift > 0, "no text in the value cell")
    End Sub

    ''' <summary>
    ''' Layer › recalculate emission: every parking lot of the layer gets its RLS-90 level from
    ''' its own inputs, 37 + 10·lg(N·M) + DP: 10 bays at 1 and at 2 movements give 47.0 and 50.0 dB(A).
    ''' </summary>
    <Fact>
    Public Sub RecalculateEmissionReachesEveryParkingLot()
        Dim Erster As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Parkplatz, TGIS_ShapeType.Polygon, LayerVerwaltung.dBFelder.Parkplatz, LayerVerwaltung.dBFelder.ParkplatzErg, Erster)
        Dim Zweiter As TGIS_Shape = Erster.Layer.AddShape(Erster)
        Dim LayerV As LayerVerwaltung = GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetField("LayerV").GetValue(Nothing)
        For Each Shp As TGIS_Shape In {Erster, Zweiter}
            For Each Wert As KeyValuePair(Of String, Double) In New Dictionary(Of String, Double) From {{"EMI_TYPE", 2}, {"CALC_TYPE", 1}, {"P_TYPE", 0}, {"DP", 0}, {"N", 10}, {"M_D", If(Shp Is Erster, 1, 2)}}
                Shp.SetField(LayerV.LayerListe("L")(Wert.Key), Wert.Value)
            Next
        Next
        F.ALayerName = "L"
        CType(F.MainMenuStrip.Items("LayerToolStripMenuItem"), ToolStripMenuItem).DropDownItems("RecalcEmissionToolStripMenuItem").PerformClick()
        Dim Pegel As Double() = {CDbl(Feld(Erster, "LME_D")), CDbl(Feld(Zweiter, "LME_D"))}
        F.Close()

        Assert.Equal(47.0, Pegel(0), 2)
        Assert.Equal(50.01, Pegel(1), 2)
    End Sub

    ''' <summary>
    ''' A parking lot whose TYPE field is a text field left empty (as in an imported layer) opens
    ''' in the parking editor with the first type, "Public (RLS)".
    ''' </summary>
    <Fact>
    Public Sub ParkingEditorOpensWithEmptyTextType()
        Dim Erg As New Dictionary(Of String, dBErgenzung)(LayerVerwaltung.dBFelder.ParkplatzErg)
        Erg("TYPE") = New dBErgenzung("TYPE", TGIS_FieldType.String, 16, 0)
        Dim Shp As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Parkplatz, TGIS_ShapeType.Polygon, LayerVerwaltung.dBFelder.Parkplatz, Erg, Shp)
        Dim Typ As Integer = -1
        Bedienen(Of Parkplatz)(Sub(P)
                                   Typ = Steuerelement(Of ComboBox)(P, "Cmb_Type").SelectedIndex
                                   Steuerelement(Of Button)(P, "Button2").PerformClick()
                               End Sub)
        Dim Abgebrochen As Boolean = F.Show_Edit_Window("L", Shp.Uid, True, True)
        F.Close()

        Assert.True(Abgebrochen)
        Assert.Equal(0, Typ)
    End Sub

    ''' <summary>
    ''' A Schall 03-2012 track whose EMI_TYPE field is a text field left empty (as in an imported layer)
    ''' opens in its editor as a railway, not as a tram.
    ''' </summary>
    <Fact>
    Public Sub Rail2012EditorOpensWithEmptyTextType()
        Dim Erg As New Dictionary(Of String, dBErgenzung)(LayerVerwaltung.dBFelder.Schall03_12Erg)
        Erg("EMI_TYPE") = New dBErgenzung("EMI_TYPE", TGIS_FieldType.String, 16, 0)
        Dim Shp As TGIS_Shape = Nothing
        Dim F As Form1 = Projekt_mit_Objekt(Objektarten.Schall_03_2012, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Schall03_12, Erg, Shp)
        Dim Tram As Boolean = True
        Bedienen(Of Schall03_12_Editor)(Sub(E)
                                            Tram = Steuerelement(Of CheckBox)(E, "CheckBox1").Checked
                                            Steuerelement(Of Button)(E, "Button5").PerformClick()
                                        End Sub)
        Dim Abgebrochen As Boolean = F.Show_Edit_Window("L", Shp.Uid, True, True)
        F.Close()

        Assert.True(Abgebrochen)
        Assert.False(Tram)
    End Sub

    ''' <summary>
    ''' The parking, road (RLS-90 and NMPB) and rail editors opened for an object that is not there,
    ''' after an object that was opened and cancelled and then got a vertex more on the map: Cancel
    ''' (and Escape where the editor takes it) closes them as cancelled and leaves the object as it is.
    ''' </summary>
    <Fact>
    Public Sub EmissionEditorsCancelWithoutObjectKeepAddedVertex()
        Dim Faelle As Object(,) = {{Objektarten.Parkplatz, TGIS_ShapeType.Polygon, LayerVerwaltung.dBFelder.Parkplatz, LayerVerwaltung.dBFelder.ParkplatzErg, Road.RLS90, "Button2"},
                                   {Objektarten.Strasse, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Strasse, LayerVerwaltung.dBFelder.StrasseErg, Road.RLS90, "Button2"},
                                   {Objektarten.Strasse, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Strasse, LayerVerwaltung.dBFelder.StrasseErg, Road.RLS90, "Escape"},
                                   {Objektarten.Strasse, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Strasse, LayerVerwaltung.dBFelder.StrasseErg, Road.NMPB_Routes_96, "Button2"},
                                   {Objektarten.Schiene, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Schiene, LayerVerwaltung.dBFelder.SchieneErg, Road.RLS90, "Button5"},
                                   {Objektarten.Schall_03_2012, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Schall03_12, LayerVerwaltung.dBFelder.Schall03_12Erg, Road.RLS90, "Button5"},
                                   {Objektarten.Schall_03_2012, TGIS_ShapeType.Arc, LayerVerwaltung.dBFelder.Schall03_12, LayerVerwaltung.dBFelder.Schall03_12Erg, Road.RLS90, "Escape"}}
        Dim Abgebrochen As New List(Of Boolean)
        Dim Geaendert As New List(Of String)
        Dim Geblieben As New List(Of String)
        For Fall As Integer = 0 To Faelle.GetLength(0) - 1
            Dim Shp As TGIS_Shape = Nothing
            Dim F As Form1 = Projekt_mit_Objekt(Faelle(Fall, 0), Faelle(Fall, 1), Faelle(Fall, 2), Faelle(Fall, 3), Shp)
            BerechnungTests.Modul("ProjSetup").General.Regulation_Road = Faelle(Fall, 4)
            Dim Abbrechen As String = Faelle(Fall, 5)
            For Each Uid As Integer In {Shp.Uid, Shp.Uid + 100}
                Bedienen(Of Form)(Sub(E)
                                      If Abbrechen = "Escape" Then Druecken(E, Keys.Escape) Else Steuerelement(Of Button)(E, Abbrechen).PerformClick()
                                  End Sub)
                Abgebrochen.Add(F.Show_Edit_Window("L", Uid, True, True))
                If Uid = Shp.Uid Then
                    Shp.Layer.GetShape(Shp.Uid).MakeEditable.AddPoint(New TGIS_Point(0, 100))
                    Geaendert.Add(Shp.Layer.GetShape(Shp.Uid).ExportToWKT)
                End If
            Next
            Geblieben.Add(Shp.Layer.GetShape(Shp.Uid).ExportToWKT)
            F.Close()
        Next

        Assert.Equal(Enumerable.Repeat(True, 14), Abgebrochen)
        Assert.Equal(Geaendert, Geblieben)
    End Sub

End Class
