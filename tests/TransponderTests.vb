Imports System.Collections.Concurrent
Imports System.Threading

Public Class TransponderTests

    ' The reader stand-in (stubs/BTReaderNative) reads the tag from the file named by BTREADER_TAG_FILE on each poll.
    <Fact>
    Public Sub ReaderReportsEachNewTagDecoded()
        Dim tagFile As String = Path.GetTempFileName()
        Environment.SetEnvironmentVariable("BTREADER_TAG_FILE", tagFile)
        File.WriteAllText(tagFile, "0102030405")
        SynchronizationContext.SetSynchronizationContext(Nothing)
        Dim ids As New BlockingCollection(Of String)
        Dim reader As New Umgebungslärm.TransponderVerwaltung("COM1:", "BT-Reader")
        AddHandler reader.NewTranspID, Sub(sender, id) ids.Add(id)
        Assert.True(reader.OpenPort())
        Try
            Dim id As String = Nothing
            Assert.True(ids.TryTake(id, 5000))
            Assert.Equal("550842146976", id)
            File.WriteAllText(tagFile & ".neu", "A1B2C3D4E5")
            File.Replace(tagFile & ".neu", tagFile, Nothing) ' whole, so no poll sees half a tag
            Assert.True(ids.TryTake(id, 5000))
            Assert.Equal("572535286695", id)
            Assert.Equal("572535286695", reader.GetTransponderID)
        Finally
            reader.ClosePort()
            File.Delete(tagFile)
        End Try
    End Sub

End Class
