''' <summary>
''' Opens an RFID transponder reader through a port path and polls it once a second on a
''' BackgroundWorker, raising NewTranspID when a read yields an ID different from the stored one.
''' OpenPort opens and checks the device, then starts the worker. ClosePort requests cancellation,
''' then closes the handle under ReadLock, which DoWork also holds around each read of the shared
''' hDev. Decoded IDs travel through ReportProgress to the ProgressChanged handler, which stores
''' them in _TranspID.
''' </summary>
Public Class TransponderVerwaltung

    Public btSetting As BTReaderInterface.BTReaderSetting
    Public hDev As IntPtr
    ''' <summary>
    ''' An upper bound of 64 gives 65 elements, and the copy loop fills at most 63, so the buffer
    ''' always ends in zero bytes.
    ''' </summary>
    Private nPort(64) As SByte
    Private _TranspID As String = ""

    Private WithEvents BGW As New System.ComponentModel.BackgroundWorker()
    Private TransponderReaderIsRunning As Boolean = False
    Private ReadLock As New Object

    ' Signale senden und empfangen
    Public Enum ReaderTypes
        USB_Reader = 1
        BT_Reader = 2

    End Enum
    Public Reader As ReaderTypes
    Public Sub New(Port As String, ReaderType As String)
        Dim bo1 As Boolean = True
        Dim bo2 As Boolean = True
        Dim RFID As Integer = 0
        Dim bTransID As Integer = -1, eTransID As Integer = -1
        Dim COMPort As String = ""
        Dim I As Integer = 0


        ' Any other string leaves Reader at 0, which matches neither member, so OpenPort and
        ' DoWork take their USB branches.
        Select Case ReaderType
            Case "USB-Reader"
                Reader = ReaderTypes.USB_Reader
            Case "BT-Reader"
                Reader = ReaderTypes.BT_Reader
        End Select

        btSetting = New BTReaderInterface.BTReaderSetting

        btSetting.Port = Port

        If btSetting.Port.Length > 0 Then
            ' The last character of Port is dropped and the device prefix is added, e.g. "COM3:"
            ' becomes "\\.\COM3". An empty Port leaves nPort all zeros.
            COMPort = "\\.\" & btSetting.Port.Substring(0, btSetting.Port.Length - 1)
        End If


        While (I < COMPort.Length AndAlso I < nPort.Length - 1) 'Ugly, but MC++ 
            nPort(I) = Convert.ToSByte(COMPort(I))
            I += 1
        End While

    End Sub

    Public Event NewTranspID(obj As Object, ByVal data As String)

    Public Function OpenPort() As Boolean
        Try

            Dim lnResult As Integer
            Dim pnID(256) As SByte
            hDev = AE_BTReader.BT_Interface.BI_Open(nPort, btSetting.Baudrate, btSetting.Parity, btSetting.StopBits, btSetting.ByteSize)

            'Test ob Reader verbunden
            If Reader = ReaderTypes.BT_Reader Then
                lnResult = AE_BTReader.BT_Interface.BI_IsDeviceConnected(hDev) '1 = connected, 0 Nicht
            Else
                ' For the USB reader, a trial ID read serves as the connection check.
                lnResult = AE_BTReader.TE_MT00_125KHzReader.TE_UniqueReadID(hDev, pnID, 256, 0)
            End If
            ' Both a nonzero handle and a positive check result are needed; otherwise the handle
            ' is closed and False is returned.
            If hDev <> 0 And lnResult > 0 Then

                BGW.WorkerReportsProgress = True
                BGW.WorkerSupportsCancellation = True

                BGW.RunWorkerAsync()

                TransponderReaderIsRunning = True
                Return True
            Else
                ClosePort()
                Return False
            End If


        Catch ex As Exception
            ClosePort()

            Return False

        End Try
    End Function
    Public Function ClosePort() As Boolean
        Try

            ' This only requests cancellation. The close waits for a read in progress to return,
            ' and the worker stops before starting another read.
            StopReading()

            Dim lnResult As Integer
            SyncLock ReadLock
                lnResult = AE_BTReader.BT_Interface.BI_Close(hDev)
            End SyncLock
            If lnResult <> 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception


            Return False

        End Try
    End Function
    Public Sub StopReading()
        Try

            ' Only the first call after a successful OpenPort requests cancellation; later calls
            ' do nothing.
            If TransponderReaderIsRunning Then
                TransponderReaderIsRunning = False
                BGW.CancelAsync()
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BGW.DoWork

        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)

        Dim pnID(256) As SByte
        Dim lnResult As Integer
        Dim st, str, rfid As String

        st = ""
        str = ""
        ' Polls once a second until cancelled. Cancellation is checked before and after each read,
        ' so no read follows a close.
        While 1
            pnID = New SByte(256) {}

            SyncLock ReadLock
                If (worker.CancellationPending = True) Then
                    e.Cancel = True

                    Exit Sub
                End If
                If Reader = ReaderTypes.BT_Reader Then
                    lnResult = AE_BTReader.AC_MT03_125KHzReader.AC_ReadID(hDev, pnID, 256)
                Else
                    lnResult = AE_BTReader.TE_MT00_125KHzReader.TE_UniqueReadID(hDev, pnID, 256, 0)
                End If
            End SyncLock

            If (worker.CancellationPending = True) Then
                e.Cancel = True

                Exit Sub
            Else


                If lnResult >= 0 Then
                    Dim I As Integer
                    If Reader = ReaderTypes.BT_Reader Then
                        st = ""
                        I = 0
                        ' Characters are collected up to the first zero byte, at most 100 of them.
                        While I < 100 AndAlso pnID(I) <> 0
                            st += Convert.ToChar(pnID(I))
                            I = I + 1
                        End While
                        ' The first ten characters are read as five hex bytes. Each byte is
                        ' bit-reversed by BitShift and written back in hex without padding, and
                        ' the whole string is then read as hex and turned into a decimal string;
                        ' e.g. "01" becomes 128 and contributes "80".
                        If st.Length > 0 Then

                            'Datafield umstellen
                            str = Hex(BitShift(CInt("&H" & Mid(st, 1, 2))))
                            str += Hex(BitShift(CInt("&H" & Mid(st, 3, 2))))
                            str += Hex(BitShift(CInt("&H" & Mid(st, 5, 2))))
                            str += Hex(BitShift(CInt("&H" & Mid(st, 7, 2))))
                            str += Hex(BitShift(CInt("&H" & Mid(st, 9, 2))))
                            rfid = CDec("&H" & str)
                            ' Only a change from the stored ID is reported, so a tag left at the
                            ' reader raises one event until ClearTransponderID resets the stored
                            ' value.
                            If rfid <> Threading.Volatile.Read(TransponderID) Then
                                worker.ReportProgress(I, rfid)
                            End If

                        End If
                    Else
                        st = ""
                        I = 0
                        While I < 100 AndAlso pnID(I) <> 0
                            st += Convert.ToChar(pnID(I))
                            I = I + 1
                        End While
                        If st.Length > 0 Then

                            ' The USB reader's text is read as hex from its second character on
                            ' and turned into a decimal string.
                            rfid = CDec("&H" & Mid(st, 2))

                            If rfid <> Threading.Volatile.Read(TransponderID) Then
                                worker.ReportProgress(I, rfid)
                            End If
                        End If
                    End If

                End If
            End If

            If lnResult = -100 Or lnResult = -102 Then
                e.Result = ""

            End If


            ' The pause sits outside ReadLock, so ClosePort can take the lock between reads.
            System.Threading.Thread.Sleep(1000)
        End While
    End Sub

    ''' <summary>
    ''' Reverses the bit order of the low byte, e.g. 1 gives 128 and 6 (00000110) gives 96
    ''' (01100000); higher bits are ignored.
    ''' </summary>
    Private Function BitShift(ByVal b As Integer) As Integer
        Dim k As Integer = 0
        If (b And 1) = 1 Then k = k + 128
        If (b And 2) = 2 Then k = k + 64
        If (b And 4) = 4 Then k = k + 32
        If (b And 8) = 8 Then k = k + 16
        If (b And 16) = 16 Then k = k + 8
        If (b And 32) = 32 Then k = k + 4
        If (b And 64) = 64 Then k = k + 2
        If (b And 128) = 128 Then k = k + 1

        Return k
    End Function
    ''' <summary>
    ''' BackgroundWorker raises this on the context that called RunWorkerAsync, so _TranspID is
    ''' written there and NewTranspID subscribers run there too.
    ''' </summary>
    Private Sub backgroundWorker1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BGW.ProgressChanged
        _TranspID = e.UserState
        RaiseEvent NewTranspID(Me, e.UserState)
    End Sub

    Public ReadOnly Property TransponderID As String
        Get
            Return _TranspID

        End Get
    End Property
    ''' <summary>
    ''' After this, the next read of any tag, even the same one, differs from the stored value and
    ''' is reported again.
    ''' </summary>
    Public Sub ClearTransponderID()

        _TranspID = ""

    End Sub

    Public ReadOnly Property GetTransponderID As String
        Get
            Return Threading.Volatile.Read(_TranspID)

        End Get
    End Property
End Class
