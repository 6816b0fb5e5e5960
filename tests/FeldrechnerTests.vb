Imports System.Windows.Forms
Imports TatukGIS.NDK
Imports Umgebungslärm

''' <summary>
''' Layer › Calculations: the field calculator computes a formula of a layer's fields into a field
''' of every shape, with each of its evaluators.
''' </summary>
Public Class FeldrechnerTests

    ''' <summary>
    ''' [A] * 2 + [B] into C for both shapes of a layer: 3, 4 give 10 and 5, 1 give 11. Button7 is
    ''' Eval3, Eval2 mXparser, Button1 the script control, Button6 the EvalProvider (Test_Eval).
    ''' </summary>
    <Theory>
    <InlineData("Button7")>
    <InlineData("Eval2")>
    <InlineData("Button1")>
    <InlineData("Button6")>
    Public Sub EvaluatorComputesFormulaForEveryShape(ByVal Knopf As String)
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Rechner.MKS"))
        Dim Erg As New Dictionary(Of String, dBErgenzung)
        For Each Feld As String In {"A", "B", "C"}
            Erg.Add(Feld, New dBErgenzung(Feld, TGIS_FieldType.Float, 10, 2))
        Next
        Assert.True(F.CreateNewLayer("L", TGIS_ShapeType.Point, Objektarten.Nicht_Zugewiesen, {"A", "B", "C"}, Erg))
        Dim Layer As TGIS_LayerVector = Steuerelement(Of TatukGIS.NDK.WinForms.TGIS_ViewerWnd)(F, "GIS").Get("L")
        Dim Shapes As New List(Of TGIS_Shape)
        For Each Werte As Double() In {New Double() {3, 4}, New Double() {5, 1}}
            Dim Shp As TGIS_Shape = Layer.CreateShape(TGIS_ShapeType.Point)
            Shp.AddPart()
            Shp.AddPoint(New TGIS_Point(Werte(0), Werte(1)))
            Shp.SetField("A", Werte(0))
            Shp.SetField("B", Werte(1))
            Shapes.Add(Shp)
        Next

        F.ALayerName = "L"
        Bedienen(Of Layer_Calculations)(Sub(D)
                                            Steuerelement(Of RichTextBox)(D, "RichTextBox1").Text = "[A] * 2 + [B]"
                                            Steuerelement(Of ComboBox)(D, "ResultField").SelectedItem = "C"
                                            Antworten(MsgBoxResult.No)
                                            If Knopf = "Button6" Then
                                                D.Test_Eval() ' the button only shows with the maker's licence
                                            Else
                                                Steuerelement(Of Button)(D, Knopf).PerformClick()
                                            End If
                                        End Sub)
        CType(F.MainMenuStrip.Items("LayerToolStripMenuItem"), ToolStripMenuItem).DropDownItems("CalculationsToolStripMenuItem").PerformClick()
        Dim Ergebnis As Double() = Shapes.Select(Function(s) CDbl(Layer.GetShape(s.Uid).GetField("C"))).ToArray()
        F.Close()

        Assert.Equal({10.0, 11.0}, Ergebnis)
    End Sub

End Class
