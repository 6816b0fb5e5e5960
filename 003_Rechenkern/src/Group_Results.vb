''' <summary>
''' Levels per source group and receiver: the energetic sum of the Lde (day, as the single point table's
''' "Day" ranking) or Ln (night) values of the group's sources, read from the single point result file at
''' PathTOResults. Ld stays empty for all regulations but VBUI.
''' </summary>
Public Class Group_Results
    Inherits Form

    Public Enum Sprachen
        English = 0
        German = 1
    End Enum

    Public PathTOResults As String
    Public Anzeigesprache As Sprachen

    Private _erg As EinzelPunktErg
    Private Tabs As New TabControl

    Public Sub New()
        Me.Size = New Size(800, 400)
        Tabs.Dock = DockStyle.Fill
        Me.Controls.Add(Tabs)
    End Sub

    Public Sub LoadResults()
        _erg = New EinzelPunktErg
        _erg.LoadResults(PathTOResults)
    End Sub

    ''' <summary>
    ''' One row per receiver, one column per group; Tag True gives Lde, False Ln.
    ''' </summary>
    Public Function GetErgebnissTab(ByVal Tag As Boolean) As DataGridView
        If IsNothing(_erg) Then LoadResults()
        Dim feld As String = If(Tag, "Lde", "Ln")
        Dim dgv As New DataGridView
        dgv.AllowUserToAddRows = False
        dgv.ReadOnly = True
        dgv.Columns.Add("IPName", If(Anzeigesprache = Sprachen.German, "Immissionsort", "Receiver"))
        For Each gruppe As String In _erg.List_Off_Group_Names
            dgv.Columns.Add(gruppe, gruppe)
        Next
        For Each ip As String In _erg.List_Off_IP_Names
            Dim zeile As New List(Of Object) From {ip}
            For Each gruppe As String In _erg.List_Off_Group_Names
                Dim summe As Double = 0
                For Each row As DataRow In _erg.ds.Ergebnisse.Select("Group = '" & Replace(gruppe, "'", "''") & "' and IPName = '" & Replace(ip, "'", "''") & "'")
                    Dim wert As Double = Val(row.Item(feld))
                    If wert > -300 Then summe += 10 ^ (0.1 * wert)
                Next
                zeile.Add(If(summe > 0, CObj(Math.Round(10 * Math.Log10(summe), 1)), ""))
            Next
            dgv.Rows.Add(zeile.ToArray)
        Next
        Return dgv
    End Function

    Private Sub Group_Results_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Dim deutsch As Boolean = (Anzeigesprache = Sprachen.German)
        Me.Text = If(deutsch, "Gruppenergebnisse", "Group results")
        For Each tag As Boolean In {True, False}
            Dim seite As New TabPage(If(tag, If(deutsch, "Tag", "Day"), If(deutsch, "Nacht", "Night")))
            Dim dgv As DataGridView = GetErgebnissTab(tag)
            dgv.Dock = DockStyle.Fill
            dgv.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            seite.Controls.Add(dgv)
            Tabs.TabPages.Add(seite)
        Next
    End Sub
End Class
