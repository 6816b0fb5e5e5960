Imports TatukGIS.NDK

Namespace Viewer

    ''' <summary>
    ''' Settings of a layer export (Form1.actFileExportExecute): source layer, extent, shape type
    ''' and query. CS is the coordinate system of the chosen layer.
    ''' </summary>
    Public Class ExportForm

        Public mainForm As Form1

        ''' <summary>
        ''' 0 = whole layer, 1 = visible extent, 2 = visible extent keeping the fields.
        ''' </summary>
        Public ReadOnly Property SelectedExtent As Integer
            Get
                If RadioButton2.Checked Then Return 1
                If RadioButton3.Checked Then Return 2
                Return 0
            End Get
        End Property

        Public ReadOnly Property CS As TGIS_CSCoordinateSystem
            Get
                Dim aLayer As TGIS_LayerAbstract = Nothing
                If Not IsNothing(mainForm) Then aLayer = mainForm.GIS.Get(cmbLayersList.Text)
                If IsNothing(aLayer) Then Return New TGIS_CSUnknownCoordinateSystem
                Return aLayer.CS
            End Get
        End Property

        Private Sub ExportForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            If IsNothing(mainForm) Then mainForm = Form1
            cmbLayersList.Items.Clear()
            For i As Integer = 0 To mainForm.GIS.Items.Count - 1
                If TypeOf mainForm.GIS.Items(i) Is TGIS_LayerVector Then cmbLayersList.Items.Add(CType(mainForm.GIS.Items(i), TGIS_LayerAbstract).Name)
            Next
            If cmbLayersList.Items.Contains(mainForm.ALayerName) Then
                cmbLayersList.SelectedItem = mainForm.ALayerName
            ElseIf cmbLayersList.Items.Count > 0 Then
                cmbLayersList.SelectedIndex = 0
            End If
            ' The order must match the shape type selection in actFileExportExecute.
            cmbShapeType.Items.Clear()
            cmbShapeType.Items.AddRange(New Object() {"Alle", "Linien", "Flächen", "Punkte", "Multipunkte", "Multipatch"})
            cmbShapeType.SelectedIndex = 0
        End Sub

    End Class

End Namespace
