''' <summary>
''' Hilfsklasse zum Laden und Speichern der Anzeige- und Sortiereigenschaften des Datagridviews
''' </summary>
Public NotInheritable Class DataGridViewHelper

    ''' <summary>
    ''' The private constructor prevents instances; every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Blocks until the modal dialog closes, and Using disposes the form afterwards.
    ''' </summary>
    Public Shared Sub ShowConfigurationWindow(ByVal dataGridView As DataGridView)
        Using formColumnsConfig As FormColumnsConfig = New FormColumnsConfig(dataGridView)
            formColumnsConfig.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Eigenschaften der Spalten aus xml laden
    ''' </summary>
    Public Shared Sub LoadConfiguration(ByVal dataGridView As DataGridView, ByVal fileName As String)
        ' Any failure here, such as a missing file, malformed XML or an out-of-range DisplayIndex,
        ' is only traced, and the grid keeps whatever was applied before the error.
        Try
            Dim columnStates As List(Of DGVColumnState.ColumnInfo)

            Using streamreader As New System.IO.StreamReader(fileName)
                Dim deserializer As New System.Xml.Serialization.XmlSerializer(GetType(List(Of DGVColumnState.ColumnInfo)))
                Dim readerSettings As New System.Xml.XmlReaderSettings()
                ' DTDs are rejected and no resolver is set, so the file cannot pull in external
                ' entities.
                readerSettings.DtdProcessing = System.Xml.DtdProcessing.Prohibit
                readerSettings.XmlResolver = Nothing
                Using xmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(streamreader, readerSettings)
                    columnStates = DirectCast(deserializer.Deserialize(xmlReader), List(Of DGVColumnState.ColumnInfo))
                End Using
            End Using

            ' Entries are applied in file order. A saved column missing from the grid is skipped
            ' with a trace line, and grid columns missing from the file keep their current
            ' settings.
            For Each columnInfo As DGVColumnState.ColumnInfo In columnStates
                If dataGridView.Columns.Contains(columnInfo.Name) Then
                    dataGridView.Columns(columnInfo.Name).DisplayIndex = columnInfo.DisplayIndex
                    dataGridView.Columns(columnInfo.Name).Width = columnInfo.Width
                    dataGridView.Columns(columnInfo.Name).Visible = columnInfo.Visible
                Else
                    System.Diagnostics.Trace.WriteLine("Column not found: " & columnInfo.Name)
                End If
            Next
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Eigenschaften der Spalten in Xml Speichern
    ''' </summary>
    Public Shared Sub SaveConfiguration(ByVal dataGridView As DataGridView, ByVal fileName As String)
        ' Captures every column in collection order, hidden ones included, so LoadConfiguration
        ' can restore visibility as well as order and width.
        Dim columnStates As New List(Of DGVColumnState.ColumnInfo)

        For i As Integer = 0 To dataGridView.Columns.Count - 1
            Dim columnInfo As New DGVColumnState.ColumnInfo()
            columnInfo.Name = dataGridView.Columns(i).Name
            columnInfo.DisplayIndex = dataGridView.Columns(i).DisplayIndex
            columnInfo.Width = dataGridView.Columns(i).Width
            columnInfo.Visible = dataGridView.Columns(i).Visible
            columnStates.Add(columnInfo)
        Next

        ' StreamWriter overwrites an existing file, and unlike loading, exceptions here reach the
        ' caller.
        Using streamWriter As New System.IO.StreamWriter(fileName)
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(List(Of DGVColumnState.ColumnInfo)))
            serializer.Serialize(streamWriter, columnStates)
        End Using
    End Sub


End Class
