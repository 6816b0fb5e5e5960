Namespace Security
    ''' <summary>
    ''' Fingerprint of this machine for the licence: a hash of machine name, processor count, system
    ''' version and the network adapters' addresses, taken without WMI.
    ''' </summary>
    Public Class FingerPrint
        Public Shared Function Value() As String
            Dim teile As New List(Of String) From {Environment.MachineName, Environment.ProcessorCount.ToString, Environment.OSVersion.VersionString}
            For Each nic As Net.NetworkInformation.NetworkInterface In Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces()
                If nic.NetworkInterfaceType <> Net.NetworkInformation.NetworkInterfaceType.Loopback Then teile.Add(nic.GetPhysicalAddress().ToString)
            Next
            teile.Sort()
            Using sha As System.Security.Cryptography.SHA1 = System.Security.Cryptography.SHA1.Create()
                Dim hash As Byte() = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(String.Join("|", teile)))
                Return BitConverter.ToString(hash, 0, 8)
            End Using
        End Function
    End Class
End Namespace
