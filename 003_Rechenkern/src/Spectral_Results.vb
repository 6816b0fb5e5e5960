''' <summary>
''' Octave band levels (63 Hz to 8 kHz) of every source at the receiver IP_Name, read from the
''' single point result file at PathTOResults (the I63 to I8000 columns of its rows).
''' </summary>
Public Class Spectral_Results
    Inherits Form

    Public PathTOResults As String
    Public IP_Name As String

    Private DataGridView1 As New DataGridView
    Private Shared ReadOnly Baender As String() = {"I63", "I125", "I250", "I500", "I1000", "I2000", "I4000", "I8000"}

    Public Sub New()
        Me.Size = New Size(800, 400)
        DataGridView1.Dock = DockStyle.Fill
        DataGridView1.AllowUserToAddRows = False
        DataGridView1.ReadOnly = True
        DataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
        Me.Controls.Add(DataGridView1)
    End Sub

    Private Sub Spectral_Results_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Me.Text = "Spectra: " & IP_Name
        DataGridView1.Columns.Add("SourceName", "Source Name")
        DataGridView1.Columns.Add("Group", "Group")
        For Each band As String In Baender
            DataGridView1.Columns.Add(band, band.Substring(1) & " Hz")
        Next
        If Not IO.File.Exists(PathTOResults) Then Return
        Dim doc As XDocument = XDocument.Load(PathTOResults)
        For Each r As XElement In doc.Root.Element("Results").Elements("R")
            If CStr(r.Element("IPName")) <> IP_Name Then Continue For
            Dim zeile As New List(Of Object) From {CStr(r.Element("SourceName")), CStr(r.Element("Group"))}
            For Each band As String In Baender
                zeile.Add(CStr(r.Element(band)))
            Next
            DataGridView1.Rows.Add(zeile.ToArray)
        Next
    End Sub
End Class
