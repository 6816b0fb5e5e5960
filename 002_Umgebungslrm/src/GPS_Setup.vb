Imports System.IO.Ports

''' <summary>
''' Starts and stops the GPS receiver on a serial port (NMEA 0183, 4800 baud). Each GGA sentence
''' with a fix becomes the position of the receiver in the chosen coordinate system; from the
''' first fix on it is Module1.GPS, which the map marks. Closing the window keeps the receiver
''' running; Stop ends it and removes the mark.
''' </summary>
Public Class GPS_Setup

    Private WithEvents Port As SerialPort
    Private Empfänger As GPSVerwaltung

    Private Sub GPS_Setup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ComboBox1.Items.Clear()
        ComboBox1.Items.AddRange(SerialPort.GetPortNames())
        If ComboBox1.Items.Count > 0 Then ComboBox1.SelectedIndex = 0
        ComboBox2.Items.Clear()
        For Each Ziel As GPSVerwaltung.GPS_Transform In [Enum].GetValues(GetType(GPSVerwaltung.GPS_Transform))
            ComboBox2.Items.Add(Ziel)
        Next
        ComboBox2.SelectedItem = GPSVerwaltung.GPS_Transform.UTM_32N
        Label3.Text = If(IsNothing(Empfänger), "GPS aus", "GPS läuft")
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If ComboBox1.Text = "" Or IsNothing(ComboBox2.SelectedItem) Then Exit Sub
        Stop_GPS()
        Try
            Port = New SerialPort(ComboBox1.Text, 4800)
            Port.NewLine = vbCrLf
            Port.Open()
            ' ComPort keeps the number of the port name (COM3 gives 3).
            Empfänger = New GPSVerwaltung(CType(ComboBox2.SelectedItem, GPSVerwaltung.GPS_Transform), CInt(Val(New String(ComboBox1.Text.Where(Function(c) Char.IsDigit(c)).ToArray()))))
            Empfänger.Mittelung = CheckBox1.Checked
            Empfänger.GPS_IsRunning = True
            Label3.Text = "GPS läuft"
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Stop_GPS()
        Label3.Text = "GPS aus"
    End Sub

    Private Sub Stop_GPS()
        If Not IsNothing(Port) Then
            If Port.IsOpen Then Port.Close()
            Port = Nothing
        End If
        If Not IsNothing(Empfänger) Then Empfänger.GPS_IsRunning = False
        Empfänger = Nothing
        GPS = Nothing
        Form1.GIS.Update()
    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox1.CheckedChanged
        If Not IsNothing(Empfänger) Then Empfänger.Mittelung = CheckBox1.Checked
    End Sub

    Private Sub Port_DataReceived(sender As Object, e As SerialDataReceivedEventArgs) Handles Port.DataReceived
        Try
            Dim Satz As String = CType(sender, SerialPort).ReadLine()
            Me.BeginInvoke(New Action(Of String)(AddressOf Position_Lesen), Satz)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' $xxGGA,hhmmss,Breite ddmm.mmmm,N/S,Länge dddmm.mmmm,E/W,Fix,...: only sentences with a fix
    ''' (Fix &gt; 0) set the position.
    ''' </summary>
    Public Sub Position_Lesen(ByVal Satz As String)
        If IsNothing(Empfänger) OrElse Satz.Length < 6 OrElse Satz.Substring(3, 3) <> "GGA" Then Exit Sub
        Dim f() As String = Satz.Split(","c)
        If f.Length < 7 OrElse Val(f(6)) = 0 OrElse f(2) = "" OrElse f(4) = "" Then Exit Sub
        Dim Breite As Double = Int(Val(f(2)) / 100) + (Val(f(2)) Mod 100) / 60
        Dim Länge As Double = Int(Val(f(4)) / 100) + (Val(f(4)) Mod 100) / 60
        If f(3) = "S" Then Breite = -Breite
        If f(5) = "W" Then Länge = -Länge

        Dim Position As TatukGIS.NDK.TGIS_Point = Empfänger.KoordTransform(New TatukGIS.NDK.TGIS_Point(Länge, Breite))
        Empfänger.GPS_Time = DateTime.Now
        If Empfänger.Mittelung Then
            Empfänger.AddPosition(Position)
            Empfänger.GPS_Position = Empfänger.AktuellerMittelwert
        Else
            Empfänger.GPS_Position = Position
        End If
        GPS = Empfänger
        Label3.Text = String.Format("{0:0.00} / {1:0.00}", GPS.GPS_Position.X, GPS.GPS_Position.Y)
        Form1.GIS.Update()
    End Sub

    Private Sub GPS_Setup_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

End Class
