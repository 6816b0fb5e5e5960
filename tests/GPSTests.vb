Imports System.Reflection
Imports System.Windows.Forms
Imports Umgebungslärm

''' <summary>
''' The GPS set-up opens from the Interface menu; no receiver is attached here.
''' </summary>
Public Class GPSTests

    ''' <summary>
    ''' Interface › GPS shows the set-up with the coordinate systems to convert to, UTM 32N chosen;
    ''' without a port Start leaves the receiver off.
    ''' </summary>
    <Fact>
    Public Sub GpsSetupOpensWithReceiverOff()
        Dim F As Form1 = Hauptfenster()
        CType(GetType(Form1).GetProperty("GPSToolStripMenuItem1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripItem).PerformClick()
        Dim Dialog As GPS_Setup = Application.OpenForms.OfType(Of GPS_Setup).First()
        Steuerelement(Of ComboBox)(Dialog, "ComboBox1").Text = ""
        Steuerelement(Of Button)(Dialog, "Button1").PerformClick()
        Dim Ziel As Object = Steuerelement(Of ComboBox)(Dialog, "ComboBox2").SelectedItem
        Dim Zustand As String = Steuerelement(Of Label)(Dialog, "Label3").Text
        Dialog.Hide()
        F.Close()

        Assert.Equal(GPSVerwaltung.GPS_Transform.UTM_32N, Ziel)
        Assert.Equal("GPS aus", Zustand)
    End Sub

End Class
