''' <summary>
''' Edits the extent of a saved view (ProjSetup.ViewList).
''' </summary>
Public Class Set_View

    ''' <summary>
    ''' The view being edited. It stays Nothing until Init_View runs, and until then Button1 exits
    ''' without storing anything.
    ''' </summary>
    Private Ansicht As ViewClass

    Public Sub Init_View(ByVal _Ansicht As ViewClass)
        Ansicht = _Ansicht
        Label2.Text = Ansicht.Name
        Zeige_Extent(Ansicht.Extent.XMin, Ansicht.Extent.YMin, Ansicht.Extent.XMax, Ansicht.Extent.YMax)
    End Sub

    Private Sub Zeige_Extent(ByVal XMin As Double, ByVal YMin As Double, ByVal XMax As Double, ByVal YMax As Double)
        NumericUpDown1.Value = CDec(XMin)
        NumericUpDown2.Value = CDec(YMin)
        NumericUpDown3.Value = CDec(XMax)
        NumericUpDown4.Value = CDec(YMax)
    End Sub

    ''' <summary>
    ''' This only fills the four fields from the visible map extent. The view keeps its old extent
    ''' until Button1 is pressed.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim Ausschnitt As TatukGIS.NDK.TGIS_Extent = Form1.GIS.VisibleExtent
        Zeige_Extent(Ausschnitt.XMin, Ausschnitt.YMin, Ausschnitt.XMax, Ausschnitt.YMax)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If IsNothing(Ansicht) Then Exit Sub
        Dim Extent As Extent_Struct
        ' The fields are read back in the order XMin, YMin, XMax, YMax, the same order in which
        ' Zeige_Extent writes them.
        Extent.Prepare(CDbl(NumericUpDown1.Value), CDbl(NumericUpDown2.Value), CDbl(NumericUpDown3.Value), CDbl(NumericUpDown4.Value))
        Ansicht.Extent = Extent
    End Sub

End Class
