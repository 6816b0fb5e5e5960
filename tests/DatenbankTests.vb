Imports System.Reflection
Imports System.Windows.Forms
Imports Umgebungslärm

''' <summary>
''' Reference data bases as a user keeps them: edited in their form, saved with the project and
''' read back when it is opened.
''' </summary>
Public Class DatenbankTests

    ''' <summary>
    ''' View › Spectra: a new row with eight bands of 60 dB gets the sum level 60 + 10·lg 8 =
    ''' 69.03 dB, is saved with the project and is there again after the project is opened.
    ''' </summary>
    <Fact>
    Public Sub SpectrumEditedInItsFormLoadsBackWithTheProject()
        Dim F As Form1 = Hauptfenster()
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        F.CreateNewProject(Path.Combine(Ordner, "Spektren.MKS"))
        Dim Spek_dB As SpekternClass.SpektrenListe = CType(GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetField("Spek_dB").GetValue(Nothing), SpekternClass.SpektrenListe)
        Dim Uhr As New Timer With {.Interval = 200}
        AddHandler Uhr.Tick, Sub()
                                 Dim Formular As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(D) D.Modal)
                                 If Formular Is Nothing Then Exit Sub
                                 Uhr.Stop()
                                 CType(Formular.GetType.GetProperty("MS_AddRow", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Formular), ToolStripMenuItem).PerformClick()
                                 Dim Tabelle As DataGridView = Steuerelement(Of DataGridView)(Formular, "DataGridView1")
                                 For Each Spalte As String In {"Kommentar", "S63", "S125", "S250", "S500", "S1000", "S2000", "S4000", "S8000"}
                                     Tabelle.CurrentCell = Tabelle(Spalte, Spek_dB.SpektrenBL.Count - 1)
                                     Tabelle.BeginEdit(True)
                                     Tabelle.EditingControl.Text = If(Spalte = "Kommentar", "Lüfter", "60")
                                     Tabelle.EndEdit()
                                 Next
                                 Steuerelement(Of Button)(Formular, "Button2").PerformClick()
                             End Sub
        Uhr.Start()
        CType(F.GetType.GetProperty("SpectrumDBaseToolStripMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripMenuItem).PerformClick()
        F.SaveProject()
        Spek_dB.SpektrenBL.Clear()
        F.OpenProject(Path.Combine(Ordner, "Spektren", "Spektren.MKS"))
        F.Close()

        Dim Spektrum As SpekternClass.Spektrum = Spek_dB.SpektrenBL.Single(Function(S) S.Kommentar = "Lüfter")
        Assert.Equal(60.0, Spektrum.S2000)
        Assert.Equal(69.03, Spektrum.Emission, 2)
    End Sub

End Class
