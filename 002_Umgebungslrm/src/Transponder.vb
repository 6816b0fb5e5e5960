''' <summary>
''' Form for opening and closing a transponder reader on a serial port. The Trans variable holds the
''' reader state: Nothing means closed. The load handler enables either the open button (Button1) or
''' the close button (Button4) from that state and fills the port and reader-type lists. Opening
''' builds a TransponderVerwaltung from the chosen port and reader type. On success it shows
''' Form1.PictureBox5 and stores the port index in the settings.
''' </summary>
Public Class Transponder

    Private Sub Transponder_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' The form can be reopened while a reader is still open, so the buttons follow Trans
        ' rather than starting from a fixed state.
        If IsNothing(Trans) Then
            Button1.Enabled = True
            Button4.Enabled = False
        Else
            Button1.Enabled = False
            Button4.Enabled = True
        End If

        ComboBox2.Items.Clear()
        ComboBox2.Items.Add("USB-Reader")
        ComboBox2.Items.Add("BT-Reader")
        ComboBox2.SelectedItem = "BT-Reader"

        Dim names As String() = IO.Ports.SerialPort.GetPortNames
        ComboBox1.Items.Clear()
        For Each name As String In names
            ' A colon is appended to each port name, so "COM3" becomes "COM3:", and that text is
            ' what reaches TransponderVerwaltung.
            ComboBox1.Items.Add(name & ":")
        Next name
        Try
            ' The saved index is used only while it is still inside the current port list. For
            ' example, with 2 ports and a saved index of 3, the first port is chosen. With no
            ' ports, setting index 0 throws, and the Catch leaves nothing selected.
            If ComboBox1.Items.Count > My.Settings.TransponderComPort And ComboBox1.Items.Count > 0 Then
                ComboBox1.SelectedIndex = My.Settings.TransponderComPort
            Else
                ComboBox1.SelectedIndex = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        If ComboBox1.SelectedItem Is Nothing Then
            Label1.Text = "Transponder-Reader failed to open."
            Exit Sub
        End If
        Trans = New TransponderVerwaltung(ComboBox1.SelectedItem, ComboBox2.SelectedItem)
        Dim noerror As Boolean = Trans.OpenPort
        If noerror = True Then
            Form1.PictureBox5.Visible = True
            Button1.Enabled = False
            Button4.Enabled = True
            Label1.Text = "Transponder-Reader opened."
            ' The index is saved only after a successful open, so the next load preselects a port
            ' that worked.
            My.Settings.TransponderComPort = ComboBox1.SelectedIndex
            My.Settings.Save()
        Else
            ' A failed reader is discarded so that the close button and the next load still treat
            ' the reader as closed.
            Trans = Nothing
            Form1.PictureBox5.Visible = False
            Label1.Text = "Transponder-Reader failed to open."
        End If
    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Trans.ClosePort()
        Trans = Nothing
        Button1.Enabled = True
        Button4.Enabled = False
        Label1.Text = "Transponder-Reader closed."
    End Sub
End Class
