' Writes project data from this form to files: a text dump of calculation layers, and
' comma-separated result tables. The text export writes each calculation layer's shapes as a
' height label plus EWKT geometry, then optionally the terrain triangles. The full CSV export asks
' for sort and group options, then writes emission, source-type, train-category and spectrum
' tables, sum, per-receiver and group tables, and protocol info into a CSV subfolder of the
' results folder. The quick variant skips the dialog and the emission-side tables and writes to
' CSV_q instead. Both depend on show_EP_Table preparing EinzelPunkt_Erg_Form, rebuild the shared
' result-form fields, and finally open a macro workbook template copied next to the files.
Option Strict Off
Option Explicit On

Imports TatukGIS.NDK
Imports Rechenkern

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Form Events"


    ''' <summary>
    ''' Exportiert die Emissions, Immissions und Terrain Koordinaten sowie dazugehörige Werte in einem Textfile (für Diplomarbeit)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Export_Koordinaten_als_Text(Pfad As String)

        ' Any exception ends the export with a message, and every layer after it and the
        ' terrain section stay unwritten.
        Try

            ' Passing False overwrites any existing file at Pfad, and the Unicode encoding makes
            ' the text UTF-16.
            Using Writer As New System.IO.StreamWriter(Pfad, False, System.Text.Encoding.Unicode)
            ' Holds the EWKT text of the current shape and is overwritten for every shape.
            Dim unbekannt As String = ""


            ' Emissionsquellen
            For Each emlayer As String In LayerV.GetListOfCalculationLayer

                Dim TempLayer As TGIS_LayerVector
                TempLayer = GIS.Get(emlayer)

                ' A layer name from the calculation list for which GIS.Get returns Nothing is
                ' skipped and produces no section at all.
                If Not IsNothing(TempLayer) Then

                    'Abfrage ob Quelle aktiviert ist. ansonsten nicht darstellen!

                    Dim Layer_Name As String = LayerV.LayerListe(emlayer)("NAME")
                    ' Each LayerListe entry holds the name of an attribute field of this layer. An
                    ' empty NR or NAME entry suppresses that output line, and empty entries for
                    ' both absolute heights select the relative-only branch below.
                    Dim Layer_NR As String = LayerV.LayerListe(emlayer)("NR")
                    Dim Layer_UsePointZ As String = LayerV.LayerListe(emlayer)("USE_POINT_Z")
                    Dim Layer_Z1_R As String = LayerV.LayerListe(emlayer)("Z1_Rel")
                    Dim Layer_Z2_R As String = LayerV.LayerListe(emlayer)("Z2_Rel")
                    Dim Layer_Z1_A As String = LayerV.LayerListe(emlayer)("Z1_Abs")
                    Dim Layer_Z2_A As String = LayerV.LayerListe(emlayer)("Z2_Abs")
                    Dim Layer_Z_A As String = LayerV.LayerListe(emlayer)("Z_Abs")

                    ' The layer name framed by dashes starts each layer's section, and a blank
                    ' line ends it.
                    Writer.WriteLine("-------------------------------------------------")
                    Writer.WriteLine(TempLayer.Name)
                    Writer.WriteLine("-------------------------------------------------")

                    ' Looping over the layer's own extent visits every shape in the layer.
                    For Each Shape As TGIS_Shape In TempLayer.Loop(TempLayer.Extent)

                        If Not Layer_NR = "" Then Writer.WriteLine("NR:" & Shape.GetField(Layer_NR))
                        If Not Layer_Name = "" Then Writer.WriteLine("Name:" & Shape.GetField(Layer_Name))

                        ' A USE_POINT_Z value of 1 means the shape's own point Z values are used,
                        ' so no height fields are read. A non-numeric value makes CInt throw, and
                        ' the Catch then ends the whole export with a message.
                        Dim _usepoint As Integer = CInt(Shape.GetField(Layer_UsePointZ))
                        Dim z_Text As String
                        If _usepoint = 1 Then
                            z_Text = "Use PointZ"
                        Else
                            Dim ok2 As Boolean = False
                            Dim abs As Boolean = False

                            ' With no absolute fields configured, only relative heights are read,
                            ' and a nonzero Z2 wins over Z1. For example, Z1_Rel 3.24 and Z2_Rel 0
                            ' give "Z = 3.2", while Z2_Rel 5 gives "Z = 5.0 A".
                            If Layer_Z1_A = "" And Layer_Z2_A = "" Then
                                '----------------neu-------------------------------------------
                                Dim _z1r As Double = CDbl(Shape.GetField(Layer_Z1_R))
                                Dim _z2r As Double = CDbl(Shape.GetField(Layer_Z2_R))
                                If _z2r = 0 Then
                                    z_Text = "Z = " & Math.Round(_z1r, 1).ToString("0.0")
                                Else
                                    z_Text = "Z = " & Math.Round(_z2r, 1).ToString("0.0") & " A"
                                End If
                            Else
                                '--------------------------------------------------------------

                                Dim _z1r As Double = CDbl(Shape.GetField(Layer_Z1_R))
                                Dim _z1a As Double = CDbl(Shape.GetField(Layer_Z1_A))

                                Dim _z2r As Double = CDbl(Shape.GetField(Layer_Z2_R))
                                Dim _z2a As Double = CDbl(Shape.GetField(Layer_Z2_A))

                                ' Here each pair is reduced to its larger value: relative (z1_max)
                                ' and absolute (z2_max). The absolute maximum wins unless it is 0,
                                ' and it is marked "A" with no space. For example, relatives 2 and
                                ' 4 with absolutes 0 and 0 give "Z = 4.0", while an absolute
                                ' 310.27 gives "Z = 310.3A".
                                Dim z1_max As Double = Math.Max(_z1r, _z2r)
                                Dim z2_max As Double = Math.Max(_z1a, _z2a)

                                If z2_max = 0 Then
                                    z_Text = "Z = " & Math.Round(z1_max, 1).ToString("0.0")
                                Else
                                    z_Text = "Z = " & Math.Round(z2_max, 1).ToString("0.0") & "A"
                                End If
                            End If
                        End If
                        Writer.WriteLine(z_Text)

                        ' The geometry follows the height line, so every shape takes NR, Name (if
                        ' configured), Z and EWKT lines in that order.
                        unbekannt = Shape.ExportToEWKT

                        Writer.WriteLine(unbekannt)

                    Next

                    ' Blank separator after each layer's shapes.
                    Writer.WriteLine("")


                End If
            Next


            ' The terrain section is written only when terrain use is enabled and the terrain file
            ' opens. If open returns False, the section is left out without a message.
            If ProjSetup.Terrain.UseTerrain Then
                Dim GridLauncher As New Super_Grid
                If GridLauncher.open(ProjSetup.General.PathToTerrainFile, 1) Then
                    Writer.WriteLine("-------------------------------------------------")
                    Writer.WriteLine("Triangulated Terrain")
                    Writer.WriteLine("-------------------------------------------------")
                    Dim ID As Integer = 0

                    ' Triangles are numbered from 1 in list order. Each vertex index p1 to p3 is
                    ' looked up in p_list, and the coordinates are concatenated as Doubles, so the
                    ' current culture's decimal separator appears inside the comma-separated
                    ' values.
                    For Each _Triangle As Triangulation.Triangle In GridLauncher.Triangulation.t_list
                        ID += 1
                        Writer.WriteLine("Triangle: " & ID.ToString)
                        Writer.WriteLine("P1: " & GridLauncher.Triangulation.p_list(_Triangle.p1).x & ", " & GridLauncher.Triangulation.p_list(_Triangle.p1).y & ", " & GridLauncher.Triangulation.p_list(_Triangle.p1).z)
                        Writer.WriteLine("P2: " & GridLauncher.Triangulation.p_list(_Triangle.p2).x & ", " & GridLauncher.Triangulation.p_list(_Triangle.p2).y & ", " & GridLauncher.Triangulation.p_list(_Triangle.p2).z)
                        Writer.WriteLine("P3: " & GridLauncher.Triangulation.p_list(_Triangle.p3).x & ", " & GridLauncher.Triangulation.p_list(_Triangle.p3).y & ", " & GridLauncher.Triangulation.p_list(_Triangle.p3).z)

                    Next
                End If
            End If

            ' Close is called explicitly, although the Using block also disposes the writer when
            ' it ends.
            Writer.Close()
            End Using


        Catch ex As Exception
            ' Only the exception message is shown, and whatever was written before the failure
            ' stays in the file.
            MessageBox.Show(ex.Message)
        End Try



    End Sub

    ''' <summary>
    ''' Writes every CSV table of a finished calculation into the CSV folder of the results folder.
    ''' The order is: user options, emission and source tables, category and spectrum tables, sum
    ''' table, per-receiver tables, group day/night tables, protocol info, then the template
    ''' workbook.
    ''' </summary>
    Public Sub Export_CalTablesTo_CSV()
        ' Every file of this export is written into this subfolder, which is created on first use.
        If Not System.IO.Directory.Exists(ProjSetup.General.PathToResultsFolder & "\" & "CSV") Then
            System.IO.Directory.CreateDirectory(ProjSetup.General.PathToResultsFolder & "\" & "CSV")
        End If
        ' The emission form is closed before reuse, and CSV_Flag is set before Show so its loading
        ' code can already see it. It is then hidden and kept out of the taskbar, so its grid
        ' exists but never appears.
        If Not Emission_Alle_Quellen.IsDisposed Then
            Emission_Alle_Quellen.Close()
        End If
        Emission_Alle_Quellen.CSV_Flag = True
        Emission_Alle_Quellen.Show()
        Emission_Alle_Quellen.ShowInTaskbar = False
        Emission_Alle_Quellen.Visible = False

        ' Prepares EinzelPunkt_Erg_Form, which supplies the sort list, group names and receiver
        ' tables used below.
        show_EP_Table(False, "")

        '----------- Settings
        Dim ok As Boolean
        Dim ok_small As Boolean
        Dim ipabfrage As String
        Dim _sort As String
        Dim _groupneu As String

        Dim List_of_all_Params As New List(Of String)
        ' The empty first entry lets the user choose no emission sort.
        List_of_all_Params.Add("")
        List_of_all_Params.AddRange(Emission_Alle_Quellen.List_of_used_Keys)
        FormComboSelection.initCom1(Of String)(List_of_all_Params, "Emission sortieren nach:")

        FormComboSelection.initCom2(Of String)(EinzelPunkt_Erg_Form.GetSortList(), "Immission sortieren nach:")
        FormComboSelection.initCom3(Of String)(EinzelPunkt_Erg_Form.GetGroup_Names(), "Beschränken auf Gruppe:")

        ' The dialog result is not checked, so the export continues with whatever the controls
        ' hold, however the dialog was closed.
        FormComboSelection.ShowDialog()

        ' SelectedItem is Nothing when nothing was picked. Combo 1 (emission sort) feeds
        ' initCSV_Export, while combo 2 (immission sort) and combo 3 (group) feed the per-receiver
        ' tables.
        _groupneu = FormComboSelection.ComboBox1.SelectedItem
        _sort = FormComboSelection.ComboBox2.SelectedItem
        ipabfrage = FormComboSelection.ComboBox3.SelectedItem
        ok = FormComboSelection.CheckBox1.Checked
        ok_small = FormComboSelection.CheckBox2.Checked


        Emission_Alle_Quellen.initCSV_Export(_groupneu, ok)
        ' The emission grid is filled by initCSV_Export first, so the file reflects the chosen
        ' sort and the first checkbox.
        RKern.ExportDGVToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\emission.csv", Emission_Alle_Quellen.DataGridView1, True, ",")

        Dim Datatemp As DataGridView

        Dim oknormal As Boolean = False
        Dim oksmall As Boolean = False
        ' Both flags test one regulation value, so at most one train-category export runs below.
        If ProjSetup.General.Regulation_Railroad = RailRoad.SCHALL03 Then
            oknormal = True
        End If
        If ProjSetup.General.Regulation_Railroad = RailRoad.SCHALL03_12 Then
            oksmall = True
        End If

        Dim Listpark As New List(Of String)
        Dim ListSchiene03_12 As New List(Of String)
        Dim ListSchiene03 As New List(Of String)
        Dim ListStrasse As New List(Of String)

        ' Source layers are sorted into four lists by object type. Layers of any other type are
        ' ignored, and a list that stays empty writes no file.
        For Each layername As String In LayerV.GetListofQuellenLayer(True)
            Dim twerte As Objektarten
            twerte = LayerV.LayerListe(layername).Objektart

            If twerte = Objektarten.Parkplatz OrElse twerte = Objektarten.Strasse OrElse twerte = Objektarten.Schiene OrElse twerte = Objektarten.Schall_03_2012 Then
                Select Case LayerV.LayerListe(layername).Objektart
                    Case Objektarten.Parkplatz
                        Listpark.Add(layername)
                    Case Objektarten.Strasse
                        ListStrasse.Add(layername)
                    Case Objektarten.Schiene
                        ListSchiene03.Add(layername)
                    Case Objektarten.Schall_03_2012
                        ListSchiene03_12.Add(layername)

                End Select

            End If


        Next

        If Listpark.Count > 0 Then
            Datatemp = ErstelleVectorLayerTable(Listpark, True)
            RKern.ExportDGVToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\park_.csv", Datatemp, True, ",")
        End If
        If ListStrasse.Count > 0 Then
            Datatemp = ErstelleVectorLayerTable(ListStrasse, True)
            RKern.ExportDGVToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\road_.csv", Datatemp, True, ",")
        End If
        If ListSchiene03.Count > 0 Then
            Datatemp = ErstelleVectorLayerTable(ListSchiene03, True)
            RKern.ExportDGVToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\rail_.csv", Datatemp, True, ",")
        End If
        If ListSchiene03_12.Count > 0 Then
            Datatemp = ErstelleVectorLayerTable(ListSchiene03_12, True)
            ' 2012 rail layers take the name rail_.csv when no older rail layers exist. Otherwise
            ' they go to rail_2012_.csv, so the two never share a file.
            RKern.ExportDGVToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & If(ListSchiene03.Count > 0, "\rail_2012_.csv", "\rail_.csv"), Datatemp, True, ",")
        End If

        If oknormal Then
            Zug_Kategorie_Tabelle.Visible = False
            Zug_Kategorie_Tabelle.Show()
            ' Both category branches write rail_category.csv, which is safe because only one of
            ' them can run. Each form is shown while invisible for the export, then made visible
            ' again before it is closed.
            Zug_Kategorie_Tabelle.ExportDGVToCSV_only_SelectedRows(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\rail_category.csv", True, ",")
            Zug_Kategorie_Tabelle.Visible = True
            Zug_Kategorie_Tabelle.Close()
        End If

        If oksmall Then
            Zug_Kategorie_Tabelle_Schall03_12.Visible = False
            Zug_Kategorie_Tabelle_Schall03_12.Show()
            Zug_Kategorie_Tabelle_Schall03_12.ExportDGVToCSV_only_SelectedRows(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\rail_category.csv", True, ",")
            Zug_Kategorie_Tabelle_Schall03_12.Visible = True
            Zug_Kategorie_Tabelle_Schall03_12.Close()
        End If

        ' Both spectrum tables are always exported. They contain only the spectra listed as used
        ' by the emission form.
        SpektrenForm.Visible = False
        SpektrenForm.Show()
        SpektrenForm.SelectUsedSpektrum_ReplaceUUID(Emission_Alle_Quellen.List_Spektren)
        SpektrenForm.ExportDGVToCSV_only_SelectedRows(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\spec.csv", Emission_Alle_Quellen.List_Spektren, True, ",")
        SpektrenForm.Visible = True
        SpektrenForm.Close()


        RSpektrenForm.Visible = False
        RSpektrenForm.Show()
        RSpektrenForm.SelectUsedSpektrum_ReplaceUUID(Emission_Alle_Quellen.List_RSpektren)
        RSpektrenForm.ExportDGVToCSV_only_SelectedRows(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\spec_rw.csv", Emission_Alle_Quellen.List_RSpektren, True, ",")
        RSpektrenForm.Visible = True
        RSpektrenForm.Close()

        '------------------------------------------

        If IsNothing(EinzelPunkt_Erg_Form) Then Exit Sub
        ' Only reached when the single-point form exists; otherwise every later step, including
        ' the template, is skipped.
        Dim _list As List(Of String) = EinzelPunkt_Erg_Form.GetIP_Names
        ' Any open sum form is closed and cleared first, so the check that follows depends only on
        ' ProjectName being set.
        If Not IsNothing(Gesammt_Erg_Form) Then
            Gesammt_Erg_Form.Close()
            Gesammt_Erg_Form = Nothing
        End If
        If IsNothing(Gesammt_Erg_Form) AndAlso Not IsNothing(ProjSetup.General.ProjectName) Then

            Gesammt_Erg_Form = New Gesammt_Erg
            If Sprache = Sprachen.english Then
                Gesammt_Erg_Form.Anzeigesprache = Gesammt_Erg.Sprachen.English
            Else
                Gesammt_Erg_Form.Anzeigesprache = Gesammt_Erg.Sprachen.German
            End If
            ' The sum form reads ProjectName_Results.xml, while the group form below reads
            ' ProjectName_Res.xml.
            Gesammt_Erg_Form.PathTOResults = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Results.xml"

            ' Show runs before GetSumTab, and a Nothing result writes no sum.csv.
            Gesammt_Erg_Form.Show()

            Datatemp = Gesammt_Erg_Form.GetSumTab()
            If Not IsNothing(Datatemp) Then
                RKern.ExportDGVToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\sum.csv", Datatemp, True, ",")
            End If

            Gesammt_Erg_Form.Close()
            Gesammt_Erg_Form = Nothing
        End If


        ' Einzelergebnisse exportieren
        Dim ieinzel As Integer = 1
        ' One file per receiver name: the name is cleaned for use as a file name, and receivers
        ' whose table comes back Nothing get no file.
        For Each iName As String In _list
            ' Ergebnisobjekt abfragen ob vorhanden

            Datatemp = EinzelPunkt_Erg_Form.GetErgebnissTab(iName, _sort, ipabfrage, ok_small, False, 0)
            If Not IsNothing(Datatemp) Then
                RKern.ExportDGVToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\recv_" & Funktionen.CleanFilename(iName, "") & ".csv", Datatemp, True, ",")
            End If
            ieinzel += 1
        Next

        ' Both forms are closed here, so a later export relies on show_EP_Table and a fresh
        ' emission setup again.
        EinzelPunkt_Erg_Form.Close()

        Emission_Alle_Quellen.Close()

        If Not IsNothing(Group_Erg_Form) Then
            Group_Erg_Form.Close()
            Group_Erg_Form = Nothing
        End If


        ' A fresh group form loads its results each time. GetErgebnissTab(True) gives the day
        ' table and False gives the night table, and both are written with header text.
        Group_Erg_Form = New Group_Results
        Group_Erg_Form.PathTOResults = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Res.xml"
        Group_Erg_Form.LoadResults()
        Datatemp = Nothing
        Datatemp = Group_Erg_Form.GetErgebnissTab(True)
        If Not IsNothing(Datatemp) Then
            RKern.ExportDGVToCSV_with_HeaderText(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\group_day.csv", Datatemp, True, ",")
        End If

        Datatemp = Nothing
        Datatemp = Group_Erg_Form.GetErgebnissTab(False)
        If Not IsNothing(Datatemp) Then
            RKern.ExportDGVToCSV_with_HeaderText(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\group_night.csv", Datatemp, True, ",")
        End If


        ' Protokolldaten
        Dim _Messages As Dictionary(Of String, String) = RKern_Protokoll.Get_Protokoll_Info_Messages(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")

        ' Writes the info messages from the project's protocol XML as calculation_info.csv.
        RKern_Protokoll.ExportDictionaryToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\calculation_info.csv", _Messages, ",")

        ' The template is written from the embedded resource into the user's application-data
        ' folder only if it is missing there. It is then copied into the CSV folder only if
        ' missing, so existing copies are never replaced.
        Dim Userpath As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        ' copy Template to User Folder
        If Not My.Computer.FileSystem.FileExists(Userpath & "\" & "LANDALIO_Results_Template.xlsm") Then
            My.Computer.FileSystem.WriteAllBytes(Userpath & "\" & "LANDALIO_Results_Template.xlsm", My.Resources.LANDALIO_Results_Template, False)
        End If
        ' copy Template to CSV Folder 
        If Not My.Computer.FileSystem.FileExists(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\LANDALIO_Results_Template.xlsm") Then
            My.Computer.FileSystem.CopyFile(Userpath & "\" & "LANDALIO_Results_Template.xlsm", ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\LANDALIO_Results_Template.xlsm")
        End If

        Try
            ' Opens the workbook with its associated program. Any failure is ignored, so the
            ' export still ends without a message.
            System.Diagnostics.Process.Start(ProjSetup.General.PathToResultsFolder & "\" & "CSV" & "\" & "LANDALIO_Results_Template.xlsm")
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Quick variant of the CSV export. It shows no dialog, so the sort and group are empty and the
    ''' small flag is False, and it passes True with _anz_quellen to each receiver table. Output
    ''' goes to CSV_q, and there are no emission, source, category or spectrum files.
    ''' </summary>
    Public Sub Export_CalTablesTo_CSV_quick(_anz_quellen As Integer)

        If Not System.IO.Directory.Exists(ProjSetup.General.PathToResultsFolder & "\" & "CSV_q") Then
            System.IO.Directory.CreateDirectory(ProjSetup.General.PathToResultsFolder & "\" & "CSV_q")
        End If
        show_EP_Table(False, "")

        ' Without the single-point form nothing is written, not even the template.
        If IsNothing(EinzelPunkt_Erg_Form) Then Exit Sub

        Dim _list As List(Of String) = EinzelPunkt_Erg_Form.GetIP_Names()
        If Not IsNothing(Gesammt_Erg_Form) Then
            Gesammt_Erg_Form.Close()
            Gesammt_Erg_Form = Nothing
        End If
        Dim Datatemp As DataGridView

        If IsNothing(Gesammt_Erg_Form) AndAlso Not IsNothing(ProjSetup.General.ProjectName) Then

            Gesammt_Erg_Form = New Gesammt_Erg
            If Sprache = Sprachen.english Then
                Gesammt_Erg_Form.Anzeigesprache = Gesammt_Erg.Sprachen.English
            Else
                Gesammt_Erg_Form.Anzeigesprache = Gesammt_Erg.Sprachen.German
            End If
            Gesammt_Erg_Form.PathTOResults = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Results.xml"
            Gesammt_Erg_Form.Show()
            Datatemp = Gesammt_Erg_Form.GetSumTab()
            If Not IsNothing(Datatemp) Then
                RKern.ExportDGVToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV_q" & "\sum.csv", Datatemp, True, ",")
            End If
            Gesammt_Erg_Form.Close()
            Gesammt_Erg_Form = Nothing

        End If

        ' Einzelergebnisse exportieren
        Dim ieinzel As Integer = 1
        For Each iName As String In _list
            ' Ergebnisobjekt abfragen ob vorhanden
            Datatemp = EinzelPunkt_Erg_Form.GetErgebnissTab(iName, "", "", False, True, _anz_quellen)
            If Not IsNothing(Datatemp) Then
                RKern.ExportDGVToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV_q" & "\recv_" & Funktionen.CleanFilename(iName, "") & ".csv", Datatemp, True, ",")
            End If
            ieinzel += 1
        Next

        EinzelPunkt_Erg_Form.Close()
        ' The emission form is closed here even though this variant never showed it.
        Emission_Alle_Quellen.Close()

        If Not IsNothing(Group_Erg_Form) Then
            Group_Erg_Form.Close()
            Group_Erg_Form = Nothing
        End If


        Group_Erg_Form = New Group_Results
        Group_Erg_Form.PathTOResults = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Res.xml"
        Group_Erg_Form.LoadResults()
        Datatemp = Nothing
        Datatemp = Group_Erg_Form.GetErgebnissTab(True)
        If Not IsNothing(Datatemp) Then
            RKern.ExportDGVToCSV_with_HeaderText(ProjSetup.General.PathToResultsFolder & "\" & "CSV_q" & "\group_day.csv", Datatemp, True, ",")
        End If

        Datatemp = Nothing
        Datatemp = Group_Erg_Form.GetErgebnissTab(False)
        If Not IsNothing(Datatemp) Then
            RKern.ExportDGVToCSV_with_HeaderText(ProjSetup.General.PathToResultsFolder & "\" & "CSV_q" & "\group_night.csv", Datatemp, True, ",")
        End If
        '---------------- Protokoll

        ' Protokolldaten
        Dim _Messages As Dictionary(Of String, String) = RKern_Protokoll.Get_Protokoll_Info_Messages(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")

        RKern_Protokoll.ExportDictionaryToCSV(ProjSetup.General.PathToResultsFolder & "\" & "CSV_q" & "\calculation_info.csv", _Messages, ",")


        Dim Userpath As String = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        ' copy Template to User Folder
        If Not My.Computer.FileSystem.FileExists(Userpath & "\" & "LANDALIO_Results_Quick_Template.xlsm") Then
            My.Computer.FileSystem.WriteAllBytes(Userpath & "\" & "LANDALIO_Results_Quick_Template.xlsm", My.Resources.LANDALIO_Results_Quick_Template, False)
        End If
        ' copy Template to CSV Folder 
        If Not My.Computer.FileSystem.FileExists(ProjSetup.General.PathToResultsFolder & "\" & "CSV_q" & "\LANDALIO_Results_Quick_Template.xlsm") Then
            My.Computer.FileSystem.CopyFile(Userpath & "\" & "LANDALIO_Results_Quick_Template.xlsm", ProjSetup.General.PathToResultsFolder & "\" & "CSV_q" & "\LANDALIO_Results_Quick_Template.xlsm")
        End If

        Try
            ' Any failure to open the workbook is ignored.
            System.Diagnostics.Process.Start(ProjSetup.General.PathToResultsFolder & "\" & "CSV_q" & "\" & "LANDALIO_Results_Quick_Template.xlsm")
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Opens the calculation info view from the menu.
    ''' </summary>
    Private Sub CalculationInfoToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CalculationInfoToolStripMenuItem.Click
        ShowCalculationInfo()
    End Sub
    ''' <summary>
    ''' Starts rectangle selection. After Escape, a Selection layer covering the view is added if
    ''' missing. The viewer is switched to user-defined mode with a cross cursor and DigRect set,
    ''' and the selection extent is reset to the current view.
    ''' </summary>
    Private Sub ToolStripButton27_Click(sender As Object, e As System.EventArgs) Handles ToolStripButton27.Click
        Escape()
        If IsNothing(GIS.[Get]("Selection")) Then
            AddSelectionLayer(GIS.Extent)
        End If
        BtnRectangle.Checked = True
        GIS.Mode = TGIS_ViewerMode.UserDefined
        GIS.Cursor = Cursors.Cross
        DigRect = True
        Auswahl.ViewAuswahl = True
        GIS.[Get]("Selection").Extent = GIS.Extent
        ' After its extent is set to the view, the layer recalculates its extent.
        GIS.[Get]("Selection").RecalcExtent()
    End Sub


    ''' <summary>
    ''' Takes a single string and returns a single Double. Any value CDbl rejects, such as Nothing,
    ''' an empty string or "abc", yields 0. CDbl follows the current culture, so "1,5" and "1.5" can
    ''' parse differently.
    ''' </summary>
    Friend Shared Function StringArrayToDblArray(s As String) As Double
        ' Nothing assigned to a Double is 0, and every path below overwrites it anyway.
        Dim w As Double = Nothing
        Try
            w = CDbl(s)
        Catch ex As Exception
            w = 0
        End Try
        Return w
    End Function

#End Region

End Class
