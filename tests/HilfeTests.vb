Imports System.Configuration
Imports System.Reflection
Imports System.Windows.Forms
Imports Umgebungslärm

''' <summary>
''' Help and settings.
''' </summary>
Public Class HilfeTests

    Private Shared Function Eintrag(ByVal F As Form1, ByVal Name As String) As ToolStripItem
        Return CType(GetType(Form1).GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripItem)
    End Function

    ''' <summary>
    ''' Help › Language: the language chosen in the dialog is stored in the user settings for the
    ''' next start.
    ''' </summary>
    <Fact>
    Public Sub ChosenLanguageIsStoredForNextStart()
        Dim Einstellungen As ApplicationSettingsBase = GetType(Form1).Assembly.GetType("Umgebungslärm.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim Vorher As Integer = Einstellungen("Sprache")
        Dim F As Form1 = Hauptfenster()
        Bedienen(Of Form)(Sub(Dialog)
                              Dim Auswahl As ComboBox = Steuerelement(Of ComboBox)(Dialog, "CBox")
                              Auswahl.SelectedItem = If(Vorher = Sprachen.deutsch, "english", "deutsch")
                              Dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                          End Sub)
        Eintrag(F, "LanguageToolStripMenuItem").PerformClick()
        Dim Gespeichert As Integer = Einstellungen("Sprache")
        F.Close()
        Einstellungen("Sprache") = Vorher
        Einstellungen.Save()

        Assert.Equal(If(Vorher = Sprachen.deutsch, Sprachen.english, Sprachen.deutsch), CType(Gespeichert, Sprachen))
    End Sub

    ''' <summary>
    ''' Help › Licence shows the licence state: without a licence file the licence is not valid and
    ''' the program runs as demo version.
    ''' </summary>
    <Fact>
    Public Sub LicenceViewerShowsNoValidLicence()
        Dim F As Form1 = Hauptfenster()
        Dim Text As String = ""
        Bedienen(Of Rechenkern.LicenceViewer)(Sub(Dialog) Text = Dialog.Controls.OfType(Of TextBox).First().Text)
        Eintrag(F, "LizenzToolStripMenuItem").PerformClick()
        F.Close()

        Assert.Contains("Licence valid: False", Text)
        Assert.Contains("Demo version: True", Text)
    End Sub

    ''' <summary>
    ''' Help › About shows the program's title, product and version from the assembly information.
    ''' </summary>
    <Fact>
    Public Sub AboutShowsTitleProductAndVersion()
        Dim F As Form1 = Hauptfenster()
        Dim Angezeigt As String = ""
        Bedienen(Of AboutBox1)(Sub(Dialog) Angezeigt = Dialog.Text & "|" & Steuerelement(Of Label)(Dialog, "LabelProductName").Text & "|" & Steuerelement(Of Label)(Dialog, "LabelVersion").Text)
        Eintrag(F, "AboutMAPANDGISToolStripMenuItem").PerformClick()
        F.Close()

        Assert.Equal("Info Umgebungslärm|Umgebungslärm|Version 1.0.0.0", Angezeigt)
    End Sub

End Class
