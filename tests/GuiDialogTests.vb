Imports System.Windows.Forms
Imports TatukGIS.NDK

Public Class GuiDialogTests

    ''' <summary>
    ''' Calculation › results › building noise map: one row per building and floor with the highest
    ''' level of its facades.
    ''' </summary>
    <Fact>
    Public Sub BuildingNoiseMapTableShowsHighestFacadeLevelPerFloor()
        Dim Datei As String = Path.GetTempFileName()
        File.WriteAllText(Datei, "<BuildingNoiseMap><Building><Name>Haus</Name><Street_No>Weg 1</Street_No><Heights>2.8;5.6</Heights>" &
            "<Facade><Col><MaxD_V_n>55;57</MaxD_V_n><MaxN_V_n>45;46</MaxN_V_n><Building_ID>B1</Building_ID></Col></Facade>" &
            "<Facade><Col><MaxD_V_n>60.04;52</MaxD_V_n><MaxN_V_n>47;44</MaxN_V_n><Building_ID>B1</Building_ID></Col></Facade>" &
            "</Building></BuildingNoiseMap>")
        Using Tabelle As New Umgebungslärm.GLK_Erg_Tabelle
            Tabelle.Load_BNM_XML(Datei)
            Dim Zeilen As DataGridView = Steuerelement(Of DataGridView)(Tabelle, "DataGridView1")
            Assert.Equal(2, Zeilen.Rows.Count)
            Assert.Equal({60.0, 47.0}, {CDbl(Zeilen("LeqD", 0).Value), CDbl(Zeilen("LeqN", 0).Value)})
            Assert.Equal({57.0, 46.0}, {CDbl(Zeilen("LeqD", 1).Value), CDbl(Zeilen("LeqN", 1).Value)})
        End Using
        File.Delete(Datei)
    End Sub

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
