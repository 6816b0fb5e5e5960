' Dialog that lets the user pick one layer name from Form1.GIS, optionally filtered by layer kind.
' The caller calls InitLayer with a prompt and filter, shows the form, then reads LayerName after
' it closes. OK stores the selected name, and Cancel sets LayerName to an empty string.
Imports System.Windows.Forms
Public Class Layer_Select

    Public LayerName As String


    Private Sub Layer_Select_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Only German changes the title; other languages keep the designer caption.
        If Sprache = Sprachen.deutsch Then Me.Text = "Layer-Auswahl"

    End Sub
    Sub InitLayer(ByVal SelectMessage As String, Optional ByVal LayerTyp As TatukLayerTypes = TatukLayerTypes.Unknown)
        Dim i As Integer
        Dim I1 As Integer
        Dim I2 As Integer
        Dim I3 As Integer

        Dim UT As New TatukGIS.NDK.TGIS_Utils

        Label1.Text = SelectMessage
        ComboBox1.Items.Clear()

        ' A LayerTyp value not handled by any Case leaves the list empty.
        Select Case LayerTyp
            Case TatukLayerTypes.LayerVector
                For I1 = 0 To Form1.GIS.Items.Count - 1
                    ' Only the immediate base class name is tested, so a layer whose own class is
                    ' TGIS_LayerVector, or that derives from it through several levels, is not
                    ' listed.
                    If CType(Form1.GIS.Items.Items(I1), TatukGIS.NDK.TGIS_LayerAbstract).GetType().BaseType.Name = "TGIS_LayerVector" Then

                        ComboBox1.Items.Add(CType(Form1.GIS.Items.Items(I1), TatukGIS.NDK.TGIS_LayerAbstract).Name)
                    End If
                Next

            Case TatukLayerTypes.LayerGRD
                For I2 = 0 To Form1.GIS.Items.Count - 1
                    ' Here the layer's own class name must match exactly.
                    If CType(Form1.GIS.Items.Items(I2), TatukGIS.NDK.TGIS_LayerAbstract).GetType().Name = "TGIS_LayerGRD" Then
                        ComboBox1.Items.Add(CType(Form1.GIS.Items.Items(I2), TatukGIS.NDK.TGIS_LayerAbstract).Name)
                    End If
                Next

            Case TatukLayerTypes.Unknown
                For I3 = 0 To Form1.GIS.Items.Count - 1
                    ComboBox1.Items.Add(CType(Form1.GIS.Items.Items(I3), TatukGIS.NDK.TGIS_LayerAbstract).Name)
                Next
        End Select

        ' Preselecting the first entry means OK returns a name without the user touching the list.
        If ComboBox1.Items.Count > 0 Then
            ComboBox1.SelectedIndex = 0
        End If


    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' With an empty list, OK leaves LayerName at whatever it held before.
        If Not IsNothing(ComboBox1.SelectedItem) Then
            LayerName = CStr(ComboBox1.SelectedItem)
        End If
        Me.Close()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        LayerName = ""
        Me.Close()
    End Sub
End Class
