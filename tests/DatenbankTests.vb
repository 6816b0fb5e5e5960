Imports System.Reflection
Imports System.Windows.Forms
Imports Umgebungslärm

''' <summary>
''' Reference data bases as a user keeps them: edited in their form, saved with the project and
''' read back when it is opened.
''' </summary>
Public Class DatenbankTests

    ''' <summary>
    ''' View › Spectra and View › Sound Insulation Spectra, after Tools › Export: Results to Word: a
    ''' new row with eight bands of 60.5 dB, typed as "60,5" on a German system, gets the sum level
    ''' 60.5 + 10·lg 8 = 69.53 dB, keeps its name
    ''' when a row inserted above it is deleted from the menu of a right-click on that row's name, is
    ''' saved with the project and is there again after the project is opened.
    ''' </summary>
    <Fact>
    Public Sub SpectrumEditedInItsFormLoadsBackWithTheProject()
        Dim F As Form1 = Hauptfenster()
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        F.CreateNewProject(Path.Combine(Ordner, "Spektren.MKS"))
        Dim Spek_dB As SpekternClass.SpektrenListe = CType(GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetField("Spek_dB").GetValue(Nothing), SpekternClass.SpektrenListe)
        Dim RSpek_dB As RSpekternClass.RSpektrenListe = CType(GetType(Form1).Assembly.GetType("Umgebungslärm.Module1").GetField("RSpek_dB").GetValue(Nothing), RSpekternClass.RSpektrenListe)
        Dim Liste As IList = Nothing
        Dim Uhr As New Timer With {.Interval = 200}
        AddHandler Uhr.Tick, Sub()
                                 Dim Formular As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(D) D.Modal)
                                 If Formular Is Nothing Then Exit Sub
                                 Uhr.Stop()
                                 CType(Formular.GetType.GetProperty("MS_AddRow", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Formular), ToolStripMenuItem).PerformClick()
                                 Dim Tabelle As DataGridView = Steuerelement(Of DataGridView)(Formular, "DataGridView1")
                                 Dim Kultur As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                                 Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                                 Try
                                     For Each Spalte As String In {"Kommentar", "S63", "S125", "S250", "S500", "S1000", "S2000", "S4000", "S8000"}
                                         Tabelle.CurrentCell = Tabelle(Spalte, Liste.Count - 1)
                                         Tabelle.BeginEdit(True)
                                         Tabelle.EditingControl.Text = If(Spalte = "Kommentar", "Lüfter", "60,5")
                                         Tabelle.EndEdit()
                                     Next
                                     Tabelle.CancelEdit() ' a refused value is dropped, not left open
                                 Finally
                                     Threading.Thread.CurrentThread.CurrentCulture = Kultur
                                 End Try
                                 CType(Formular.GetType.GetProperty("MS_InsertRow", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Formular), ToolStripMenuItem).PerformClick()
                                 Tabelle.CurrentCell = Tabelle("Kommentar", Liste.Count - 2)
                                 Rechtsklick(Tabelle, "Kommentar", Liste.Count - 2)
                                 CType(Formular.GetType.GetProperty("MS_DelRow", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Formular), ToolStripMenuItem).PerformClick()
                                 Steuerelement(Of Button)(Formular, "Button2").PerformClick()
                             End Sub
        Antworten(MsgBoxResult.Ok)
        Bedienen(Of FormComboSelection)(Sub(Auswahl) Auswahl.Close())
        CType(F.GetType.GetProperty("ExportCalcTabelsToWordToolStripMenuItem", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripMenuItem).PerformClick()
        For Each Liste In {Spek_dB.SpektrenBL, RSpek_dB.RSpektrenBL}
            Uhr.Start()
            CType(F.GetType.GetProperty(If(Liste Is Spek_dB.SpektrenBL, "SpectrumDBaseToolStripMenuItem", "RWDBaseToolStripMenuItem"), BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F), ToolStripMenuItem).PerformClick()
        Next
        F.SaveProject()
        Spek_dB.SpektrenBL.Clear()
        RSpek_dB.RSpektrenBL.Clear()
        F.OpenProject(Path.Combine(Ordner, "Spektren", "Spektren.MKS"))
        F.Close()

        Dim Spektrum As SpekternClass.Spektrum = Spek_dB.SpektrenBL.Single(Function(S) S.Kommentar = "Lüfter")
        Assert.Equal(60.5, Spektrum.S2000)
        Assert.Equal(69.53, Spektrum.Emission, 2)
        Assert.Equal(60.5, RSpek_dB.RSpektrenBL.Single(Function(S) S.Kommentar = "Lüfter").S2000)
    End Sub

    ''' <summary>
    ''' View › Directivity: "Insert new row" on the empty list and "Add new row" each add a row, and values
    ''' typed into the first reach the data base, on a German system
    ''' also 150,5 and 1,5 (below the limit of 200); View › Train
    ''' classes 2012: the vehicle "1. HGV-Triebkopf" chosen from the menu of a right-click on the
    ''' third train's vehicle cell, the current cell, sets that train's type and 4 axles.
    ''' </summary>
    <Fact>
    Public Sub DirectivityRowAndTrainVehicleEnteredInTheirForms()
        Dim F As Form1 = Hauptfenster()
        F.CreateNewProject(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), "Datenbanken.MKS"))
        Dim Modul As Type = GetType(Form1).Assembly.GetType("Umgebungslärm.Module1")
        Dim Ansicht As ToolStripMenuItem = CType(F.MainMenuStrip.Items("ViewToolStripMenuItem"), ToolStripMenuItem)
        Dim Menue As Func(Of Form, String, ToolStripMenuItem) = Function(D, Name) CType(D.GetType.GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(D), ToolStripMenuItem)
        Bedienen(Of RichtWirkungForm)(Sub(R)
                                          Menue(R, "MS_InsertRow").PerformClick()
                                          Menue(R, "MS_AddRow").PerformClick()
                                          Dim Tabelle As DataGridView = Steuerelement(Of DataGridView)(R, "DataGridView1")
                                          Tabelle.CurrentCell = Tabelle("D30", 0)
                                          Tabelle.BeginEdit(True)
                                          Tabelle.EditingControl.Text = "3"
                                          Tabelle.EndEdit()
                                          Dim Kultur As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                                          Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
                                          Try
                                              For Each Eingabe As String() In {({"D60", "150,5"}), ({"D90", "1,5"})}
                                                  Tabelle.CurrentCell = Tabelle(Eingabe(0), 0)
                                                  Tabelle.BeginEdit(True)
                                                  Tabelle.EditingControl.Text = Eingabe(1)
                                                  Tabelle.EndEdit()
                                              Next
                                          Finally
                                              Threading.Thread.CurrentThread.CurrentCulture = Kultur
                                          End Try
                                      End Sub)
        Ansicht.DropDownItems("DirectivityDBaseToolStripMenuItem").PerformClick()
        Bedienen(Of Zug_Kategorie_Tabelle_Schall03_12)(Sub(Z)
                                                            Menue(Z, "ICE1ZugToolStripMenuItem").PerformClick()
                                                            Dim Tabelle As DataGridView = Steuerelement(Of DataGridView)(Z, "DataGridView1")
                                                            Tabelle.CurrentCell = Tabelle("Fahrzeugarten", 2)
                                                            Rechtsklick(Tabelle, "Fahrzeugarten", 2)
                                                            Menue(Z, "HGVTriebkopfToolStripMenuItem").PerformClick()
                                                        End Sub)
        Ansicht.DropDownItems("TrainClassesSchall032012ToolStripMenuItem").PerformClick()
        F.Close()

        Assert.Equal(2, Modul.GetField("RWirk_dB").GetValue(Nothing).RWirkungBL.Count)
        Dim Rw As RichtWirkungClass.RWirkung = Modul.GetField("RWirk_dB").GetValue(Nothing).RWirkungBL(0)
        Assert.Equal(3.0, Rw.D30)
        Assert.Equal(150.5, Rw.D60)
        Assert.Equal(1.5, Rw.D90)
        Dim Zug As Zug_Schall_03_12 = Modul.GetField("Zug_dB_Schall_03_12").GetValue(Nothing).ZugBL(2)
        Assert.Equal("1. HGV_TK", Zug.Fahrzeugarten)
        Assert.Equal(4, Zug.nAchs)
    End Sub

End Class
