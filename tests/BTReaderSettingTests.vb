Imports BTReaderInterface

Public Class BTReaderSettingTests

    <Fact>
    Public Sub WrittenSettingsAreReadBack()
        Dim written As New BTReaderSetting()
        written.Port = "/dev/ttyS7"
        written.Baudrate = 57600
        written.ReaderTyp = 2
        ' Checking the write result first stops the test here, so a failed write does not show up
        ' as mismatched values further down.
        Assert.True(written.WriteBTReaderSettings())

        ' A separate, fresh instance does the reading, so the asserted values can only come from
        ' what WriteBTReaderSettings stored, not from the first object.
        Dim read As New BTReaderSetting()
        read.ReadBTReaderSettings()
        Assert.Equal("/dev/ttyS7", read.Port)
        Assert.Equal(57600UI, read.Baudrate)
        Assert.Equal(2UI, read.ReaderTyp)
    End Sub

End Class
