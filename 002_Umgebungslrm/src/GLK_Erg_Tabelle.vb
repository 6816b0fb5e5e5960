Imports System.Xml

''' <summary>
''' Results of a building noise map (.BNM file written by the kernel): one row per building and
''' floor with the highest level of its facades for day, evening, night, Lde and Lden.
''' </summary>
Public Class GLK_Erg_Tabelle

    Public Sub Load_BNM_XML(ByVal Pfad As String)
        ' Columns are cleared along with rows, so loading a second file rebuilds the same ten
        ' columns.
        Me.Text = "Gebäudelärmkarte - " & System.IO.Path.GetFileName(Pfad)
        DataGridView1.Rows.Clear()
        DataGridView1.Columns.Clear()
        For Each Spalte As String In {"Name", "Street_No", "Building_ID", "Geschoss", "Höhe", "LeqD", "LeqE", "LeqN", "LeqDE", "LeqDEN"}
            DataGridView1.Columns.Add(Spalte, Spalte)
        Next

        ' The order matches the columns LeqD to LeqDEN, so level p goes into cell 5 + p.
        Dim Pegelnamen() As String = {"MaxD_V_n", "MaxE_V_n", "MaxN_V_n", "MaxDE_V_n", "MaxDEN_V_n"}
        Dim doc As New XmlDocument
        doc.Load(Pfad)
        For Each Gebäude As XmlNode In doc.SelectNodes("/BuildingNoiseMap/Building")
            ' There is one table row per ";"-separated height; a building without Heights still
            ' gets one row with an empty height.
            Dim Höhen() As String = Text_of(Gebäude, "Heights").Split(";"c)
            ' Per floor and level kind: the highest value over all facades.
            Dim Max(Höhen.Length - 1, Pegelnamen.Length - 1) As Double
            For s As Integer = 0 To Höhen.Length - 1
                For p As Integer = 0 To Pegelnamen.Length - 1
                    ' NaN marks "no value yet", so the first parsed value is always taken, and a
                    ' floor with no value at all stays empty.
                    Max(s, p) = Double.NaN
                Next
            Next
            Dim BuildingID As String = ""
            For Each Col As XmlNode In Gebäude.SelectNodes("Facade/Col")
                ' Building_ID is taken from each facade column in turn, so the last one stands for
                ' the building.
                BuildingID = Text_of(Col, "Building_ID")
                For p As Integer = 0 To Pegelnamen.Length - 1
                    Dim Werte() As String = Text_of(Col, Pegelnamen(p)).Split(";"c)
                    ' Values beyond the number of heights are ignored, and missing ones leave that
                    ' floor unchanged.
                    For s As Integer = 0 To Math.Min(Werte.Length, Höhen.Length) - 1
                        Dim Wert As Double
                        ' InvariantCulture reads "55.3" the same on any system locale; entries
                        ' that cannot be parsed are skipped.
                        If Double.TryParse(Werte(s), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Wert) Then
                            If Double.IsNaN(Max(s, p)) OrElse Wert > Max(s, p) Then Max(s, p) = Wert
                        End If
                    Next
                Next
            Next
            For s As Integer = 0 To Höhen.Length - 1
                ' The floor number s counts from 0.
                Dim Zeile As Integer = DataGridView1.Rows.Add(Text_of(Gebäude, "Name"), Text_of(Gebäude, "Street_No"), BuildingID, s, Höhen(s))
                For p As Integer = 0 To Pegelnamen.Length - 1
                    If Not Double.IsNaN(Max(s, p)) Then DataGridView1.Rows(Zeile).Cells(5 + p).Value = Math.Round(Max(s, p), 1)
                Next
            Next
        Next
    End Sub

    Private Function Text_of(ByVal Knoten As XmlNode, ByVal Name As String) As String
        Dim Kind As XmlNode = Knoten.SelectSingleNode(Name)
        ' A missing child gives "", so callers need no null checks.
        If IsNothing(Kind) Then Return ""
        Return Kind.InnerText
    End Function

End Class
