Imports System.Windows.Forms
Imports TatukGIS.NDK

Public Class GuiDialogTests

    ''' <summary>
    ''' Layer › table › rename column: the column of the active layer gets the new name and keeps
    ''' its values.
    ''' </summary>
    <Fact>
    Public Sub RenamedColumnKeepsItsValues()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Dim Layer As New TGIS_LayerVector With {.Name = "Spaltentest"}
        Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(Form1, "GIS").Add(Layer)
        Layer.AddField("ALT", TGIS_FieldType.String, 20, 0)
        Dim shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Point)
        shp.AddPart()
        shp.AddPoint(New TGIS_Point(1, 2))
        shp.SetField("ALT", "Wert")
        Form1.ALayerName = Layer.Name

        Using Dialog As New Umgebungslärm.TableColAdd
            Dialog.Show()
            Dialog.SetFeldAction = Umgebungslärm.TableColAdd.FieldOption.Rename
            Steuerelement(Of ComboBox)(Dialog, "ComboBox2").Items.Add("ALT")
            Steuerelement(Of ComboBox)(Dialog, "ComboBox2").SelectedIndex = 0
            Steuerelement(Of TextBox)(Dialog, "RenameFeldName").Text = "NEU"
            Steuerelement(Of Button)(Dialog, "Button1").PerformClick()
        End Using

        ' The test layer is no project layer: nothing may store a comment for it on closing.
        Form1.ALayerName = ""
        Form1.Close()
        Assert.Equal(-1, Layer.FindField("ALT"))
        Assert.Equal("Wert", CStr(Layer.GetShape(shp.Uid).GetField("NEU")))
    End Sub

    ''' <summary>
    ''' Layer › recalculate emission: the road editor, not shown, reads the counts of a road and
    ''' writes back its RLS-90 level: 1000 vehicles/h with 10 % trucks at 100/80 km/h give
    ''' 37.3 + 10·lg(1000·1.82) - 0.06 = 69.8 dB(A).
    ''' </summary>
    <Fact>
    Public Sub RecalculatedRoadGetsItsEmissionLevel()
        Dim Form1 As Umgebungslärm.Form1 = Hauptfenster()
        Form1.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Strassen.MKS"))
        Assert.True(Form1.CreateNewLayer("Strasse", TGIS_ShapeType.Arc, Umgebungslärm.Objektarten.Strasse, Umgebungslärm.LayerVerwaltung.dBFelder.Strasse, Umgebungslärm.LayerVerwaltung.dBFelder.StrasseErg))
        Dim Layer As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(Form1, "GIS").Get("Strasse")
        Dim shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Arc)
        shp.AddPart()
        shp.AddPoint(New TGIS_Point(0, 0))
        shp.AddPoint(New TGIS_Point(100, 0))
        Dim Werte As New Dictionary(Of String, Double) From {{"EMI_TYPE", 3}, {"M_D", 1000}, {"M_E", 1000}, {"M_N", 1000}, {"P_D", 10}, {"P_E", 10}, {"P_N", 10},
            {"V_PKW", 100}, {"V_LKW", 80}, {"V_PKW_N", 100}, {"V_LKW_N", 80}}
        For Each Feld As KeyValuePair(Of String, Double) In Werte
            shp.SetField(Feld.Key, Feld.Value)
        Next

        Dim Abgebrochen As Boolean = Form1.Show_Edit_Window("Strasse", shp.Uid, False, True)
        Form1.Close()

        Assert.False(Abgebrochen)
        Assert.Equal(69.8, CDbl(Layer.GetShape(shp.Uid).GetField("LME_D")), 1)
    End Sub

End Class
