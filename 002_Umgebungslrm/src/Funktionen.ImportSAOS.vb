' Reads a project stored as XML under the root element Telvilor-Schalltechnik into the project
' setup and the open GIS map, all within one shared method that works through the XML one section
' at a time. Setting sections overwrite fields of ProjSetup. The calibration and plan sections
' georeference raster plans. The outline section creates map shapes directly and keeps rows of
' types 1, 2 and 4 for later use. Road, parking, rail and spectrum rows are also buffered by row
' number, so that the final EMISSION pass can build source shapes through the Add*Source helpers
' and collect an emission table registered under the file name. Each step appends its progress and
' counts to SAOS_IMPORT.log in the results folder.
Imports TatukGIS.NDK
Imports Rechenkern
Imports System.Xml.XPath

Partial Public Class Funktionen


#Region "Import data"

    ''' <summary>
    ''' Path is the XML file to import. Its folder is also searched for plan images, and its file
    ''' name becomes the key of the emission table. A project must already be open, because the
    ''' method writes into ProjSetup, creates layers through Form1 and reads the map and results
    ''' folders from ProjSetup.General. An exception outside the inner Try blocks ends the import
    ''' part-way. Layers and shapes created up to that point stay in place, and only the culture is
    ''' restored.
    ''' </summary>
    Public Shared Sub ImportFromSAOS(ByVal Path As String)
        ' The log is rebuilt on every run. It is deleted if present and then appended to by every
        ' step below with WriteAllText(..., True).
        Dim Logpath As String = ProjSetup.General.PathToResultsFolder & "\SAOS_IMPORT.log"
        ' These are per-type counters for the outline objects, written to the log after the
        ' UMRISSE pass. The names do not follow the log labels: B15 counts buildings, Z1 counts
        ' type-8 screens and Tri1 counts type-12 screens.
        Dim B1, B2, B3, B4, B5, B12, B15, B16, Z1, Tri1 As Integer
        Dim File As IO.FileInfo = Nothing
        Dim BuildPoints As List(Of TGIS_Point)
        Dim ImmissionPoints As List(Of TGIS_Point)
        Dim EmissionsList As List(Of EmissionsTabellen.QuellenID)

        'Create Logfile
        If My.Computer.FileSystem.FileExists(Logpath) Then
            My.Computer.FileSystem.DeleteFile(Logpath)
        End If
        My.Computer.FileSystem.WriteAllText(Logpath, "SAOS-NP Import" & vbNewLine, True)

        Dim CopyFolder As String
        File = New IO.FileInfo(Path)
        CopyFolder = File.DirectoryName

        Dim oldProjSetup As New SetupClass
        oldProjSetup.LoadAsXML(Path)

        ' These buffers are keyed by the row number taken from the element name. DataDict holds
        ' UMRISSE rows of types 1, 2 and 4, FZDict holds road rows, ZGDict holds parking rows,
        ' SCHDict holds SCHIENE1 rows and SpektrumDict holds spectra. All of them are complete
        ' before the EMISSION pass reads them. Dictionary.Add throws on a repeated row number,
        ' which stops the import.
        Dim DataDict As New Dictionary(Of Integer, String())
        Dim SpektrumDict As New Dictionary(Of Integer, Spek_Help)
        Dim FZDict As New Dictionary(Of Integer, String())
        Dim ZGDict As New Dictionary(Of Integer, String())
        Dim SCHDict As New Dictionary(Of Integer, String())
        Dim ImportCulture As String = My.Application.Culture.Name
        ' The culture is saved and switched to the invariant culture, so that CInt and CType
        ' conversions of strings (pixel positions, row numbers) do not depend on the user's
        ' locale. The Finally block at the end restores it even when the import throws. Val
        ' ignores the culture in any case, which is why decimal commas are replaced by dots before
        ' Val in several places below.
        My.Application.ChangeCulture("")
        Try

        'Load XML Data
        Dim XmlSettings As New Xml.XmlReaderSettings
        ' DTDs inside the file are parsed, but with no resolver set, no external DTD or entity is
        ' fetched.
        XmlSettings.DtdProcessing = Xml.DtdProcessing.Parse
        XmlSettings.XmlResolver = Nothing
        Dim Doc As Xml.XPath.XPathDocument
        Using XmlRead As Xml.XmlReader = Xml.XmlReader.Create(Path, XmlSettings)
            Doc = New Xml.XPath.XPathDocument(XmlRead)
        End Using
        Dim Nav As XPathNavigator = Doc.CreateNavigator
        Nav.MoveToRoot()
        Dim xiter As XPathNodeIterator
        Dim xnav_child As XPathNavigator
        'Höhendaten
        Dim GOKBase As Double = 0
        ' Every section below follows the same pattern: return to the root, select the section
        ' element, then visit its children one after another and dispatch on the element name.
        ' Most settings are written only when the value is positive (or non-negative), so a
        ' missing, zero or non-numeric value keeps the current project setting.
        xiter = Nav.Select("Telvilor-Schalltechnik/VORBEREITUNG")
        While xiter.MoveNext()
            ' The clone walks the children without moving the iterator's current node, so
            ' xiter.MoveNext still advances from the section element.
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                Select Case xnav_child.Name
                    Case "GOK"
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.General.BasicH = Val(xnav_child.Value)
                        End If
                    Case "Nord-Winkel"
                        If Val(xnav_child.Value) > 0 Then
                            ' Despite its name, GOKBase receives the Nord-Winkel value. It is used
                            ' only further down, to rotate the C0 sector values.
                            GOKBase = Val(xnav_child.Value)
                        End If
                    Case "GOK-Ergänzen"
                        ' Only the exact value 1 switches terrain extrusion on. Any other value,
                        ' including a missing number, switches it off.
                        If Val(xnav_child.Value) = 1 Then
                            ProjSetup.General.ExtrudeTarrain = True
                        Else
                            ProjSetup.General.ExtrudeTarrain = False
                        End If
                    Case "Interpol.-von"
                        If Val(xnav_child.Value) >= 0 Then
                            ProjSetup.General.Intepolation_From = Val(xnav_child.Value)
                        End If
                    Case "Interpol.-bis"
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.General.Intepolation_To = Val(xnav_child.Value)
                        End If
                    Case "Temperatur"
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.General.Temperature = Val(xnav_child.Value)
                        End If
                    Case "Feuchte"
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.General.Humidity = Val(xnav_child.Value)
                        End If
                    Case "Refl.-Radius"
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.General.ReflRadius = Val(xnav_child.Value)
                        End If
                    Case "Anzahl-Reflexionen"
                        If Val(xnav_child.Value) >= 0 Then
                            ' CInt rounds half to even, so 2.5 becomes 2 and 3.5 becomes 4.
                            ProjSetup.General.RefZahl = CInt(Val(xnav_child.Value))
                        End If
                        'Bereich - > Übergabe für Koordinaten
                    Case "XMin"
                        ' The raster bounds are written only when positive, so a file that lacks
                        ' them keeps the current grid area.
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.Raster.XMin = Val(xnav_child.Value)
                        End If
                    Case "XMax"
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.Raster.XMax = Val(xnav_child.Value)
                        End If
                    Case "YMin"
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.Raster.YMin = Val(xnav_child.Value)
                        End If
                    Case "YMax"
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.Raster.YMax = Val(xnav_child.Value)
                        End If
                    Case "Höhe"
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.Raster.GridH = Val(xnav_child.Value)
                        End If
                    Case "Raster"
                        If Val(xnav_child.Value) > 0 Then
                            ProjSetup.Raster.GridH = Val(xnav_child.Value)
                        End If
                End Select
            Loop While xnav_child.MoveToNext
        End While
        'Gausß-K-Daten
        Dim GaußX As Double = 0
        Dim GaußY As Double = 0
        Nav.MoveToRoot()
        xiter = Nav.Select("Telvilor-Schalltechnik/Parameter")
        While xiter.MoveNext()
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                Select Case xnav_child.Name
                    Case "Gauß7X"
                        If Val(xnav_child.Value) > 0 Then
                            ' The Gauß values are given in millions and scaled to full
                            ' coordinates, so 3.5 becomes 3,500,000. The offset is added to every
                            ' calibration coordinate and passed to SaosKoords for all imported
                            ' geometry. A zero or missing value leaves the offset at 0.
                            GaußX = Val(xnav_child.Value) * 1000000
                        End If
                    Case "Gauß7Y"
                        If Val(xnav_child.Value) > 0 Then
                            GaußY = Val(xnav_child.Value) * 1000000
                        End If
                End Select
            Loop While xnav_child.MoveToNext
        End While

        'C0-Nord
        Try
            ' C0n starts as a one-element array, so the length checks below fail without error
            ' when no Zeile10 row exists. The row is a single string whose fields are separated by
            ' double-quote characters.
            Dim C0n() As String = New String() {""}
            Nav.MoveToRoot()
            xiter = Nav.Select("Telvilor-Schalltechnik/C0")
            While xiter.MoveNext()
                xnav_child = xiter.Current.Clone
                xnav_child.MoveToFirstChild()
                Do
                    Select Case xnav_child.Name
                        Case "Zeile10"
                            C0n = xnav_child.Value.Split(New Char() {""""c})
                    End Select
                Loop While xnav_child.MoveToNext
            End While

            Dim C0List As New List(Of Double)
            Dim C0sorted(35) As Double
            ' Only a row with at least 38 fields is used. Shorter rows leave the meteorology
            ' values untouched.
            If C0n.Length > 37 Then
                ' Fields 2 to 37 are the 36 C0 values. Decimal commas become dots so that Val
                ' reads the fractional part.
                For i As Integer = 2 To 37
                    C0List.Add(Val(C0n(i).Replace(",", ".")))
                Next
            End If

            If GOKBase > 0 Then
                'Werte nach Nord-Winkel drehen
                Dim diff As Integer = CInt(GOKBase / 10)
                For i As Integer = 0 To C0List.Count - 1
                    Dim pointer As Integer = i + diff
                    If pointer > C0List.Count - 1 Then
                        C0sorted(pointer - C0List.Count) = C0List(i)
                    Else : C0sorted(pointer) = C0List(i)
                    End If
                Next
            End If


            If C0n.Length > 37 Then
                If GOKBase > 0 Then
                    For i As Integer = 0 To 35
                        ' The same 36 values go into the D, E and N arrays. The rotated copy is
                        ' used only when a positive angle was read; otherwise the values are taken
                        ' in file order.
                        ProjSetup.Meteorologie.C0_10_D_direkt(i) = C0sorted(i)
                        ProjSetup.Meteorologie.C0_10_E_direkt(i) = C0sorted(i)
                        ProjSetup.Meteorologie.C0_10_N_direkt(i) = C0sorted(i)
                    Next
                Else
                    For i As Integer = 0 To 35
                        ProjSetup.Meteorologie.C0_10_D_direkt(i) = C0List(i)
                        ProjSetup.Meteorologie.C0_10_E_direkt(i) = C0List(i)
                        ProjSetup.Meteorologie.C0_10_N_direkt(i) = C0List(i)
                    Next
                End If

            End If

            If C0n.Length > 38 Then
                ' Field 38, when present, is one calme value that is applied to all three periods.
                ProjSetup.Meteorologie.Calme_D = Val(C0n(38).Replace(",", "."))
                ProjSetup.Meteorologie.Calme_E = ProjSetup.Meteorologie.Calme_D
                ProjSetup.Meteorologie.Calme_N = ProjSetup.Meteorologie.Calme_D
            End If

            ' C0_direkt is set whenever nothing above threw, even when no C0 row was found.
            ProjSetup.Meteorologie.C0_direkt = True
        Catch ex As Exception
            ' A failure in the C0 block is logged by its message only, with no line break, and the
            ' import continues with layer creation.
            My.Computer.FileSystem.WriteAllText(Logpath, ex.Message, True)
        End Try

        'Create the MapDirectory
        Form1.CreateNewLayer("Höhenlinien", TGIS_ShapeType.Arc, Objektarten.Höhenlinien, LayerVerwaltung.dBFelder.Höhenlinie, LayerVerwaltung.dBFelder.HöhenlinieErg)
        Form1.CreateNewLayer("Böschung", TGIS_ShapeType.Arc, Objektarten.Böschung, LayerVerwaltung.dBFelder.Böschung, LayerVerwaltung.dBFelder.BöschungErg)
        Form1.CreateNewLayer("Bewuchs", TGIS_ShapeType.Polygon, Objektarten.Bewuchs, LayerVerwaltung.dBFelder.Bewuchs, LayerVerwaltung.dBFelder.BewuchsErg)
        Form1.CreateNewLayer("Berechnungsgebiet", TGIS_ShapeType.Polygon, Objektarten.Berechnungsgebiet, LayerVerwaltung.dBFelder.Berechnungsgebiet, LayerVerwaltung.dBFelder.BerechnungsgebietErg)
        Form1.CreateNewLayer("Bodeneigenschaften", TGIS_ShapeType.Polygon, Objektarten.Bodeneigenschaften, LayerVerwaltung.dBFelder.Bodeneigenschaften, LayerVerwaltung.dBFelder.BodeneigenschaftenErg)
        Form1.CreateNewLayer("Nutzung", TGIS_ShapeType.Polygon, Objektarten.Nutzung, LayerVerwaltung.dBFelder.Nutzung, LayerVerwaltung.dBFelder.NutzungErg)
        Form1.CreateNewLayer("Gebäude", TGIS_ShapeType.Polygon, Objektarten.Gebäude, LayerVerwaltung.dBFelder.Gebäude, LayerVerwaltung.dBFelder.GebäudeErg)
        Form1.CreateNewLayer("Brücke", TGIS_ShapeType.Polygon, Objektarten.Brücke, LayerVerwaltung.dBFelder.Brücke, LayerVerwaltung.dBFelder.BrückeErg)
        Form1.CreateNewLayer("Schirme", TGIS_ShapeType.Arc, Objektarten.Schallschirme, LayerVerwaltung.dBFelder.Schallschirm, LayerVerwaltung.dBFelder.SchallschirmErg)
        Form1.CreateNewLayer("Park", TGIS_ShapeType.Polygon, Objektarten.Parkplatz, LayerVerwaltung.dBFelder.Parkplatz, LayerVerwaltung.dBFelder.ParkplatzErg)
        Form1.CreateNewLayer("Road", TGIS_ShapeType.Arc, Objektarten.Strasse, LayerVerwaltung.dBFelder.Strasse, LayerVerwaltung.dBFelder.StrasseErg)
        Form1.CreateNewLayer("Rail", TGIS_ShapeType.Arc, Objektarten.Schiene, LayerVerwaltung.dBFelder.Schiene, LayerVerwaltung.dBFelder.SchieneErg)
        Form1.CreateNewLayer("Indu_Fq", TGIS_ShapeType.Polygon, Objektarten.Flächenquelle, LayerVerwaltung.dBFelder.Flächenquelle, LayerVerwaltung.dBFelder.FlächenquelleErg)
        Form1.CreateNewLayer("Indu_Lq", TGIS_ShapeType.Arc, Objektarten.Linienquelle, LayerVerwaltung.dBFelder.Linienquelle, LayerVerwaltung.dBFelder.LinienquelleErg)
        Form1.CreateNewLayer("Indu_sFq", TGIS_ShapeType.Arc, Objektarten.SenkrechteFlächenquelle, LayerVerwaltung.dBFelder.SenkrechteFlächenquelle, LayerVerwaltung.dBFelder.SenkrechteFlächenquelleErg)
        Form1.CreateNewLayer("Indu_Pq", TGIS_ShapeType.Point, Objektarten.Punktquelle, LayerVerwaltung.dBFelder.Punktquelle, LayerVerwaltung.dBFelder.PunktquelleErg)

        ' The seven source layers each get seven extra 255-character string fields, which the
        ' EMISSION pass fills. SAOS_VAR takes the three VAR fields, and ZS_L_D to ZS_4 take fields
        ' 29 to 34 of each source row. The layers must exist before these calls, because Get is
        ' cast and used directly.
        CType(Form1.GIS.Get("Indu_Fq"), TGIS_LayerVector).AddField("SAOS_VAR", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Fq"), TGIS_LayerVector).AddField("ZS_L_D", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Fq"), TGIS_LayerVector).AddField("ZS_B", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Fq"), TGIS_LayerVector).AddField("ZS_1", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Fq"), TGIS_LayerVector).AddField("ZS_2", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Fq"), TGIS_LayerVector).AddField("ZS_3", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Fq"), TGIS_LayerVector).AddField("ZS_4", TGIS_FieldType.String, 255, 0)

        CType(Form1.GIS.Get("Indu_Lq"), TGIS_LayerVector).AddField("SAOS_VAR", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Lq"), TGIS_LayerVector).AddField("ZS_L_D", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Lq"), TGIS_LayerVector).AddField("ZS_B", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Lq"), TGIS_LayerVector).AddField("ZS_1", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Lq"), TGIS_LayerVector).AddField("ZS_2", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Lq"), TGIS_LayerVector).AddField("ZS_3", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Lq"), TGIS_LayerVector).AddField("ZS_4", TGIS_FieldType.String, 255, 0)

        CType(Form1.GIS.Get("Indu_sFq"), TGIS_LayerVector).AddField("SAOS_VAR", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_sFq"), TGIS_LayerVector).AddField("ZS_L_D", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_sFq"), TGIS_LayerVector).AddField("ZS_B", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_sFq"), TGIS_LayerVector).AddField("ZS_1", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_sFq"), TGIS_LayerVector).AddField("ZS_2", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_sFq"), TGIS_LayerVector).AddField("ZS_3", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_sFq"), TGIS_LayerVector).AddField("ZS_4", TGIS_FieldType.String, 255, 0)

        CType(Form1.GIS.Get("Indu_Pq"), TGIS_LayerVector).AddField("SAOS_VAR", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Pq"), TGIS_LayerVector).AddField("ZS_L_D", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Pq"), TGIS_LayerVector).AddField("ZS_B", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Pq"), TGIS_LayerVector).AddField("ZS_1", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Pq"), TGIS_LayerVector).AddField("ZS_2", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Pq"), TGIS_LayerVector).AddField("ZS_3", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Indu_Pq"), TGIS_LayerVector).AddField("ZS_4", TGIS_FieldType.String, 255, 0)

        CType(Form1.GIS.Get("Park"), TGIS_LayerVector).AddField("SAOS_VAR", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Park"), TGIS_LayerVector).AddField("ZS_L_D", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Park"), TGIS_LayerVector).AddField("ZS_B", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Park"), TGIS_LayerVector).AddField("ZS_1", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Park"), TGIS_LayerVector).AddField("ZS_2", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Park"), TGIS_LayerVector).AddField("ZS_3", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Park"), TGIS_LayerVector).AddField("ZS_4", TGIS_FieldType.String, 255, 0)

        CType(Form1.GIS.Get("Road"), TGIS_LayerVector).AddField("SAOS_VAR", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Road"), TGIS_LayerVector).AddField("ZS_L_D", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Road"), TGIS_LayerVector).AddField("ZS_B", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Road"), TGIS_LayerVector).AddField("ZS_1", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Road"), TGIS_LayerVector).AddField("ZS_2", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Road"), TGIS_LayerVector).AddField("ZS_3", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Road"), TGIS_LayerVector).AddField("ZS_4", TGIS_FieldType.String, 255, 0)

        CType(Form1.GIS.Get("Rail"), TGIS_LayerVector).AddField("SAOS_VAR", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Rail"), TGIS_LayerVector).AddField("ZS_L_D", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Rail"), TGIS_LayerVector).AddField("ZS_B", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Rail"), TGIS_LayerVector).AddField("ZS_1", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Rail"), TGIS_LayerVector).AddField("ZS_2", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Rail"), TGIS_LayerVector).AddField("ZS_3", TGIS_FieldType.String, 255, 0)
        CType(Form1.GIS.Get("Rail"), TGIS_LayerVector).AddField("ZS_4", TGIS_FieldType.String, 255, 0)

        ' Receiver points get their own point layer, which the ERGEBNISSE pass fills.
        Form1.CreateNewLayer("Immissionsorte", TGIS_ShapeType.Point, Objektarten.Immissionspunkte, LayerVerwaltung.dBFelder.Immissionspunkt, LayerVerwaltung.dBFelder.ImmissionspunktErg)

        'Kalibrierung parsen
        Dim PAr(3), PAc(3), PAg(3) As System.Drawing.Point
        Dim PArD(3), PAcD(3), PAgD(3) As PointD

        Nav.MoveToRoot()
        xiter = Nav.Select("Telvilor-Schalltechnik/Kalibrierung")
        While xiter.MoveNext()
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                ' The last character of each element name is the plan slot 0 to 3; for example,
                ' KoordX21 gives slot 1. The digit before it picks the set: 1 fills PAr/PArD, 2
                ' fills PAc/PAcD and 3 fills PAg/PAgD. MapNo is computed for every child, and Val
                ' turns a non-digit last character into 0.
                Dim MapNo As Integer = CInt(Val(xnav_child.Name.Substring(xnav_child.Name.Length - 1)))
                Select Case xnav_child.Name
                    Case "PasspunktX20", "PasspunktX21", "PasspunktX22", "PasspunktX23"
                        ' Pixel positions are converted to Integer with CType, while map
                        ' coordinates are read with Val and shifted by the Gauß offset.
                        PAc(MapNo).X = CType(xnav_child.Value, Integer)
                    Case "PasspunktY20", "PasspunktY21", "PasspunktY22", "PasspunktY23"
                        PAc(MapNo).Y = CType(xnav_child.Value, Integer)
                    Case "KoordX20", "KoordX21", "KoordX22", "KoordX23"
                        PAcD(MapNo).X = Val(xnav_child.Value) + GaußX
                    Case "KoordY20", "KoordY21", "KoordY22", "KoordY23"
                        PAcD(MapNo).Y = Val(xnav_child.Value) + GaußY

                    Case "PasspunktX10", "PasspunktX11", "PasspunktX12", "PasspunktX13"
                        PAr(MapNo).X = CType(xnav_child.Value, Integer)
                    Case "PasspunktY10", "PasspunktY11", "PasspunktY12", "PasspunktY13"
                        PAr(MapNo).Y = CType(xnav_child.Value, Integer)
                    Case "KoordX10", "KoordX11", "KoordX12", "KoordX13"
                        PArD(MapNo).X = Val(xnav_child.Value) + GaußX
                    Case "KoordY10", "KoordY11", "KoordY12", "KoordY13"
                        PArD(MapNo).Y = Val(xnav_child.Value) + GaußY


                    Case "PasspunktX30", "PasspunktX31", "PasspunktX32", "PasspunktX33"
                        PAg(MapNo).X = CType(xnav_child.Value, Integer)
                    Case "PasspunktY30", "PasspunktY31", "PasspunktY32", "PasspunktY33"
                        PAg(MapNo).Y = CType(xnav_child.Value, Integer)
                    Case "KoordX30", "KoordX31", "KoordX32", "KoordX33"
                        PAgD(MapNo).X = Val(xnav_child.Value) + GaußX
                    Case "KoordY30", "KoordY31", "KoordY32", "KoordY33"
                        PAgD(MapNo).Y = Val(xnav_child.Value) + GaußY
                End Select
            Loop While xnav_child.MoveToNext
        End While

        'Planverzeichnis
        Dim PlanNameList As New Generic.Dictionary(Of Integer, String)
        Dim PlanName As String = ""
        Nav.MoveToRoot()
        xiter = Nav.Select("Telvilor-Schalltechnik/Planverzeichnis")
        While xiter.MoveNext()

            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                Select Case xnav_child.Name
                    Case "Plan1"
                        PlanNameList.Add(0, xnav_child.Value)
                    Case "Plan2"
                        PlanNameList.Add(1, xnav_child.Value)
                    Case "Plan3"
                        PlanNameList.Add(2, xnav_child.Value)
                    Case "Plan4"
                        PlanNameList.Add(3, xnav_child.Value)
                End Select
            Loop While xnav_child.MoveToNext
        End While


        For Each kvp As KeyValuePair(Of Integer, String) In PlanNameList
            Dim PlanFound As String = ""
            ' An existing stored path is taken first, but a file of the same name next to the
            ' imported XML overrides it, so plans moved along with the XML are still found. An
            ' empty entry is skipped.
            If kvp.Value <> "" Then
                If My.Computer.FileSystem.FileExists(kvp.Value) Then
                    PlanFound = kvp.Value
                End If
                If My.Computer.FileSystem.FileExists(File.DirectoryName & "\" & My.Computer.FileSystem.GetFileInfo(kvp.Value).Name) Then
                    PlanFound = File.DirectoryName & "\" & My.Computer.FileSystem.GetFileInfo(kvp.Value).Name
                End If
            End If
            If PlanFound <> "" Then
                ' The plan is copied, with every file of the same base name, into the map folder.
                ' From here on PlanName refers to that copy.
                CopyFilesAllExtentions(PlanFound, ProjSetup.General.PathToMapFolder)
                PlanName = ProjSetup.General.PathToMapFolder & "\" & My.Computer.FileSystem.GetFileInfo(PlanFound).Name
                My.Computer.FileSystem.WriteAllText(Logpath, "Import Plan: " & PlanName & vbNewLine, True)

                Try
                    If My.Computer.FileSystem.FileExists(PlanName) Then
                        My.Computer.FileSystem.WriteAllText(Logpath, "Kalibriere Plan" & vbNewLine, True)
                        ' The bitmap is opened only to read its size and is disposed right away,
                        ' so the file is no longer held open when Georef_Map works on it.
                        Dim BMP As Drawing.Bitmap = New Drawing.Bitmap(PlanName)
                        Dim W As Integer = BMP.Width
                        Dim H As Integer = BMP.Height
                        BMP.Dispose()
                        ' SaosKalibrierung gets the three pixel/coordinate pairs of this plan's
                        ' slot plus the image height and width. Georef_Map returns the path of the
                        ' georeferenced image, or an empty string. In the empty case, Exit Try
                        ' skips the plan without a log entry.
                        Dim newcal As New SaosKalibrierung(PAr(kvp.Key), PAc(kvp.Key), PAg(kvp.Key), PArD(kvp.Key), PAcD(kvp.Key), PAgD(kvp.Key), H, W)
                        PlanName = newcal.Georef_Map(PlanName)
                        If PlanName = "" Then
                            Exit Try
                        End If
                        Form1.ImportImage(PlanName, True, False)
                    Else
                        My.Computer.FileSystem.WriteAllText(Logpath, "Plan nicht gefunden!" & vbNewLine, True)
                    End If
                Catch ex As Exception
                    ' A failing plan shows a message box and a log line, and the loop goes on with
                    ' the next plan.
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                    My.Computer.FileSystem.WriteAllText(Logpath, "Fehler Plan importieren!" & vbNewLine, True)
                End Try
            End If


        Next

        Nav.MoveToRoot()
        xiter = Nav.Select("Telvilor-Schalltechnik/UMRISSE")

        While xiter.MoveNext()
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                ' The condition reads (Name = "Zeilenzahl") = False, so every child except the row
                ' count is treated as a data row.
                If xnav_child.Name = "Zeilenzahl" = False Then

                    ' Row element names carry a five-character prefix before the number, so
                    ' Remove(0, 5) turns Zeile12 into 12.
                    Dim ZNr As Integer = CInt(xnav_child.Name.Remove(0, 5))
                    Dim StrUmriss() As String = xnav_child.Value.Split(New Char() {""""c})
                    ' ReDim Preserve fixes the array at 21 fields (indices 0 to 20). Short rows
                    ' are padded with Nothing and longer rows are cut, so indices up to 20 never
                    ' go out of range. It also means the Length checks below always pass.
                    ReDim Preserve StrUmriss(20)
                    'Prüfung Darstellung aus
                    If StrUmriss.Length > 3 Then
                        If StrUmriss(3).Length > 0 Then
                            ' Field 3 is the object type code and picks the target layer. Codes
                            ' that are not listed here create nothing. In every case, field 0 is
                            ' the name, field 1 the coordinate string and field 2 the height
                            ' specification.
                            Select Case CType(Val(StrUmriss(3)), Integer)
                                ' Types 18 to 21 are skipped. Types 1, 2 and 4 are not drawn here;
                                ' their rows go into DataDict under their row number. An EMISSION
                                ' row that refers to that number takes the outline as the geometry
                                ' of an area, line or vertical area source.
                                Case 18, 19, 20, 21
                                    'Straße auussortieren
                                Case 1, 2, 4
                                    'Höhendaten
                                    DataDict.Add(ZNr, StrUmriss)

                                Case 3
                                    'Gebäude
                                    Dim K_Layer As TGIS_LayerVector = Form1.GIS.Get("Gebäude")
                                    Dim Geb As TGIS_Shape = K_Layer.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)

                                    ' SaosKoords turns the coordinate string into points shifted
                                    ' by the Gauß offset. False marks a multi-point outline, as
                                    ' opposed to the single x;y point read for receivers and point
                                    ' sources. When it returns Nothing, the new building is
                                    ' deleted and Continue Do moves on to the next row.
                                    BuildPoints = SaosKoords(StrUmriss(1), GaußX, GaußY, False)
                                    If IsNothing(BuildPoints) Then
                                        Geb.Delete()
                                        Continue Do
                                    End If
                                    Geb.SetField("NAME", StrUmriss(0))

                                    'Höhen bestimmen 
                                    Dim FeldH As New SAOS_Höhen(StrUmriss(2))
                                    ' SAOS_Höhen splits the height field. Absolut decides whether
                                    ' Z1 is stored as an absolute or a relative height; only one
                                    ' of the two fields is set.
                                    If FeldH.Absolut Then
                                        Geb.SetField("Z1_Abs", Val(FeldH.Z1))
                                    Else : Geb.SetField("Z1_Rel", Val(FeldH.Z1))
                                    End If
                                    If StrUmriss.Length > 4 Then
                                        Geb.SetField("RL", Val(StrUmriss(4)))
                                    End If
                                    If StrUmriss.Length > 6 Then
                                        Geb.SetField("GLK", Val(StrUmriss(6)))
                                    End If
                                    'Gebäude ergänzende Felder EP-Hoch
                                    If StrUmriss.Length > 12 Then
                                        ' Fields 11 to 13 fill the extra building fields hEG, hOG
                                        ' and min_l.
                                        Geb.SetField("min_l", Val(StrUmriss(13)))
                                        Geb.SetField("hEG", Val(StrUmriss(11)))
                                        Geb.SetField("hOG", Val(StrUmriss(12)))
                                    End If

                                    ' AddPart must come before the points. The points are then
                                    ' added in file order to form the shape's single part.
                                    Geb.AddPart()
                                    For Each Punkt As TGIS_Point In BuildPoints
                                        Geb.AddPoint(Punkt)
                                    Next
                                    ' Each case counts a shape only after its points are added.
                                    ' Rows whose coordinates failed leave the counter unchanged.
                                    B15 += 1

                                Case 5
                                    'Höhenlinien
                                    Dim K_Layer As TGIS_LayerSHP = Form1.GIS.Get("Höhenlinien")
                                    Dim Geb As TGIS_Shape = K_Layer.CreateShape(TGIS_ShapeType.Arc, TGIS_DimensionType.XYZM)
                                    BuildPoints = SaosKoords(StrUmriss(1), GaußX, GaußY, False)
                                    If IsNothing(BuildPoints) Then
                                        Continue Do
                                    End If
                                    Geb.SetField("NAME", StrUmriss(0))

                                    Dim FeldH As New SAOS_Höhen(StrUmriss(2))
                                    ' Contour lines always store Z1 as absolute, whatever the
                                    ' height specification says.
                                    Geb.SetField("Z1_Abs", Val(FeldH.Z1))

                                    Geb.AddPart()
                                    For Each Punkt As TGIS_Point In BuildPoints
                                        Geb.AddPoint(Punkt)
                                    Next
                                    B12 += 1

                                Case 6
                                    Dim K_Layer As TGIS_LayerSHP = Form1.GIS.Get("Bewuchs")
                                    Dim Geb As TGIS_Shape = K_Layer.CreateShape(TGIS_ShapeType.Polygon, TGIS_DimensionType.XYZM)
                                    BuildPoints = SaosKoords(StrUmriss(1), GaußX, GaußY, False)
                                    If IsNothing(BuildPoints) Then
                                        Continue Do
                                    End If
                                    Geb.SetField("NAME", StrUmriss(0))

                                    Dim FeldH As New SAOS_Höhen(StrUmriss(2))
                                    If FeldH.Absolut Then
                                        Geb.SetField("Z1_Abs", Val(FeldH.Z1))
                                    Else : Geb.SetField("Z1_Rel", Val(FeldH.Z1))
                                    End If

                                    Geb.AddPart()
                                    For Each Punkt As TGIS_Point In BuildPoints
                                        Geb.AddPoint(Punkt)
                                    Next
                                    B3 += 1

                                Case 8
                                    'Schirm
                                    Dim K_Layer As TGIS_LayerSHP = Form1.GIS.Get("Schirme")
                                    Dim Geb As TGIS_Shape = K_Layer.CreateShape(TGIS_ShapeType.Arc, TGIS_DimensionType.XYZM)
                                    BuildPoints = SaosKoords(StrUmriss(1), GaußX, GaußY, False)
                                    If IsNothing(BuildPoints) Then
                                        Continue Do
                                    End If

                                    Geb.SetField("NAME", StrUmriss(0))

                                    Dim FeldH As New SAOS_Höhen(StrUmriss(2))
                                    If FeldH.Absolut Then
                                        Geb.SetField("Z1_Abs", Val(FeldH.Z1))
                                        If FeldH.Z2 <> "" Then
                                            Geb.SetField("Z2_Abs", Val(FeldH.Z2))
                                        End If
                                    Else
                                        Geb.SetField("Z1_Rel", Val(FeldH.Z1))
                                        If FeldH.Z2 <> "" Then
                                            Geb.SetField("Z2_rel", Val(FeldH.Z2))
                                        End If
                                    End If

                                    ' Type-8 screens use field 4 for both RL_L and RL_R, while
                                    ' type-12 screens further down set only RL_L. In both cases Z2
                                    ' is written only when the height field supplies a second
                                    ' value.
                                    Geb.SetField("RL_L", Val(StrUmriss(4)))
                                    Geb.SetField("RL_R", Val(StrUmriss(4)))

                                    Geb.AddPart()
                                    For Each Punkt As TGIS_Point In BuildPoints
                                        Geb.AddPoint(Punkt)
                                    Next
                                    Z1 += 1

                                Case 10
                                    'Böschung
                                    Dim K_Layer As TGIS_LayerSHP = Form1.GIS.Get("Böschung")
                                    Dim Geb As TGIS_Shape = K_Layer.CreateShape(TGIS_ShapeType.Arc, TGIS_DimensionType.XYZM)
                                    BuildPoints = SaosKoords(StrUmriss(1), GaußX, GaußY, False)
                                    If IsNothing(BuildPoints) Then
                                        Continue Do
                                    End If
                                    Geb.SetField("NAME", StrUmriss(0))

                                    Dim FeldH As New SAOS_Höhen(StrUmriss(2))
                                    ' Embankments always store both heights as absolute values.
                                    Geb.SetField("Z1_Abs", Val(FeldH.Z1))
                                    Geb.SetField("Z2_Abs", Val(FeldH.Z2))

                                    Geb.AddPart()
                                    For Each Punkt As TGIS_Point In BuildPoints
                                        Geb.AddPoint(Punkt)
                                    Next
                                    B5 += 1

                                Case 12
                                    'Schirm
                                    Dim K_Layer As TGIS_LayerSHP = Form1.GIS.Get("Schirme")
                                    Dim Geb As TGIS_Shape = K_Layer.CreateShape(TGIS_ShapeType.Arc, TGIS_DimensionType.XYZM)
                                    BuildPoints = SaosKoords(StrUmriss(1), GaußX, GaußY, False)
                                    If IsNothing(BuildPoints) Then
                                        Continue Do
                                    End If
                                    Geb.SetField("NAME", StrUmriss(0))

                                    Dim FeldH As New SAOS_Höhen(StrUmriss(2))
                                    If FeldH.Absolut Then
                                        Geb.SetField("Z1_Abs", Val(FeldH.Z1))
                                        If FeldH.Z2 <> "" Then
                                            Geb.SetField("Z2_Abs", Val(FeldH.Z2))
                                        End If
                                    Else
                                        Geb.SetField("Z1_Rel", Val(FeldH.Z1))
                                        If FeldH.Z2 <> "" Then
                                            Geb.SetField("Z2_rel", Val(FeldH.Z2))
                                        End If
                                    End If
                                    Geb.SetField("RL_L", Val(StrUmriss(4)))

                                    Geb.AddPart()
                                    For Each Punkt As TGIS_Point In BuildPoints
                                        Geb.AddPoint(Punkt)
                                    Next
                                    ' Type-12 objects also go into the Schirme layer. They are
                                    ' counted separately and logged as Tribünen.
                                    Tri1 += 1

                                Case 13
                                    'Brücken
                                    Dim K_Layer As TGIS_LayerVector = Form1.GIS.Get("Brücke")
                                    Dim Geb As TGIS_Shape = K_Layer.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                    BuildPoints = SaosKoords(StrUmriss(1), GaußX, GaußY, False)
                                    If IsNothing(BuildPoints) Then
                                        Continue Do
                                    End If
                                    Geb.SetField("NAME", StrUmriss(0))

                                    Dim FeldH As New SAOS_Höhen(StrUmriss(2))
                                    If FeldH.Absolut Then
                                        Geb.SetField("Z1_Abs", Val(FeldH.Z1))
                                    Else : Geb.SetField("Z1_Rel", Val(FeldH.Z1))
                                    End If


                                    If StrUmriss.Length > 4 Then
                                        Geb.SetField("RL_L", Val(StrUmriss(4)))
                                    End If

                                    Geb.AddPart()
                                    For Each Punkt As TGIS_Point In BuildPoints
                                        Geb.AddPoint(Punkt)
                                    Next
                                    B4 += 1

                                Case 15
                                    'Berechnungsgebiet
                                    Dim K_Layer As TGIS_LayerVector = Form1.GIS.Get("Berechnungsgebiet")
                                    Dim Geb As TGIS_Shape = K_Layer.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                    BuildPoints = SaosKoords(StrUmriss(1), GaußX, GaußY, False)
                                    If IsNothing(BuildPoints) Then
                                        Continue Do
                                    End If
                                    Geb.SetField("NAME", StrUmriss(0))

                                    Geb.AddPart()
                                    For Each Punkt As TGIS_Point In BuildPoints
                                        Geb.AddPoint(Punkt)
                                    Next
                                    B1 += 1

                                Case 16
                                    'Geländetyp = Poly
                                    Dim K_Layer As TGIS_LayerVector = Form1.GIS.Get("Bodeneigenschaften")
                                    Dim Geb As TGIS_Shape = K_Layer.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                    BuildPoints = SaosKoords(StrUmriss(1), GaußX, GaußY, False)
                                    If IsNothing(BuildPoints) Then
                                        Continue Do
                                    End If
                                    Geb.SetField("NAME", StrUmriss(0))
                                    ' The ground property G is stored as a number, while the usage
                                    ' value in field 4 of type 17 is stored as text.
                                    Geb.SetField("G", Val(StrUmriss(4)))

                                    Geb.AddPart()
                                    For Each Punkt As TGIS_Point In BuildPoints
                                        Geb.AddPoint(Punkt)
                                    Next
                                    B2 += 1

                                Case 17
                                    'Nutzung
                                    Dim K_Layer As TGIS_LayerVector = Form1.GIS.Get("Nutzung")
                                    Dim Geb As TGIS_Shape = K_Layer.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                    BuildPoints = SaosKoords(StrUmriss(1), GaußX, GaußY, False)
                                    If IsNothing(BuildPoints) Then
                                        Continue Do
                                    End If
                                    Geb.SetField("NAME", StrUmriss(0))
                                    Geb.SetField("Use", StrUmriss(4))

                                    Geb.AddPart()
                                    For Each Punkt As TGIS_Point In BuildPoints
                                        Geb.AddPoint(Punkt)
                                    Next
                                    B16 += 1

                            End Select
                        End If
                    End If
                End If
            Loop While xnav_child.MoveToNext
        End While
        ' Logs one count per outline type. Types 1, 2 and 4 kept in DataDict are not counted.
        My.Computer.FileSystem.WriteAllText(Logpath, "Import Umrissobjekte:      " & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Gebäude:            " & B15 & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Schirme:            " & Z1 & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Höhenlinien:        " & B12 & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Böschungslinien:    " & B5 & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Gebietsausweisung:  " & B16 & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Bewuchs:            " & B3 & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Tribünen:           " & Tri1 & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Brücken:            " & B4 & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Berechnungsgebiete: " & B1 & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Bodeneigenschaften: " & B2 & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "-------------------------------------------------" & vbNewLine, True)
        'LME Straße
        Nav.MoveToRoot()
        ' Road, parking and SCHIENE1 rows are only split and stored by row number here.
        ' AddRoadSource, AddParkSource and AddRailSource look them up when an EMISSION row needs
        ' them.
        xiter = Nav.Select("Telvilor-Schalltechnik/LmEStaße")
        While xiter.MoveNext()
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                If xnav_child.Name = "Zeilenzahl" = False Then
                    Dim ZNr As Integer = CInt(xnav_child.Name.Remove(0, 5))
                    FZDict.Add(ZNr, xnav_child.Value.Split(New Char() {""""c}))
                End If
            Loop While xnav_child.MoveToNext
        End While
        'LME Parkplatz
        Nav.MoveToRoot()
        xiter = Nav.Select("Telvilor-Schalltechnik/PARKPLATZ")
        While xiter.MoveNext()
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                If xnav_child.Name = "Zeilenzahl" = False Then
                    Dim ZNr As Integer = CInt(xnav_child.Name.Remove(0, 5))
                    ZGDict.Add(ZNr, xnav_child.Value.Split(New Char() {""""c}))
                End If
            Loop While xnav_child.MoveToNext
        End While
        'LME Schiene 1
        Nav.MoveToRoot()
        xiter = Nav.Select("Telvilor-Schalltechnik/SCHIENE1")
        While xiter.MoveNext()
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                If xnav_child.Name = "Zeilenzahl" = False Then
                    Dim ZNr As Integer = CInt(xnav_child.Name.Remove(0, 5))
                    SCHDict.Add(ZNr, xnav_child.Value.Split(New Char() {""""c}))
                End If
            Loop While xnav_child.MoveToNext
        End While
        'LME Schiene 2
        Nav.MoveToRoot()
        xiter = Nav.Select("Telvilor-Schalltechnik/SCHIENE2")
        While xiter.MoveNext()
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                If xnav_child.Name = "Zeilenzahl" = False Then
                    Dim ZNr As Integer = CInt(xnav_child.Name.Remove(0, 5))
                    Dim SCHD As String() = xnav_child.Value.Split(New Char() {""""c})
                    Dim Z As New Zug
                    ' Rows 1 to 10 get ID 1. Beyond that the ID is CInt(ZNr / 10) + 1, where CInt
                    ' rounds to the nearest integer rather than truncating: row 14 gives 1.4,
                    ' rounded to 1, so ID 2; row 16 gives 1.6, rounded to 2, so ID 3.
                    Z.ID = CStr(CInt(IIf(ZNr <= 10, 1, CInt(ZNr / 10) + 1)))
                    Z.Name = SCHD(0)
                    ' Fields 0 to 5 must be present, because they are read without a length check.
                    ' Field 6, the correction, is optional.
                    Z.TRC_P = Val(SCHD(1))
                    Z.TRC_ND = CInt(Val(SCHD(2)))
                    Z.TRC_NN = CInt(Val(SCHD(3)))
                    Z.TRC_L = Val(SCHD(4))
                    Z.TRC_V = Val(SCHD(5))
                    If SCHD.Length > 6 Then
                        Z.TRC_CORR = Val(SCHD(6))
                    End If
                    ' Unlike the other row sections, SCHIENE2 rows become Zug entries in Zug_dB
                    ' right away, not via a buffer.
                    Zug_dB.AddZug(Z)
                End If
            Loop While xnav_child.MoveToNext
        End While
        'LME IMP_SPEKTREN
        Nav.MoveToRoot()
        xiter = Nav.Select("Telvilor-Schalltechnik/SPEKTREN")
        While xiter.MoveNext()
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                If xnav_child.Name = "Zeilenzahl" = False Then
                    Dim ZNr As Integer = CInt(xnav_child.Name.Remove(0, 5))
                    ' Each spectrum row is wrapped in a Spek_Help together with a fresh GUID
                    ' string and kept by row number for AddInduSource.
                    SpektrumDict.Add(ZNr, New Spek_Help(Guid.NewGuid.ToString, xnav_child.Value.Split(New Char() {""""c})))
                End If
            Loop While xnav_child.MoveToNext
        End While
        'Import Immissionsorte
        Nav.MoveToRoot()
        xiter = Nav.Select("Telvilor-Schalltechnik/ERGEBNISSE")
        While xiter.MoveNext()
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                If xnav_child.Name = "Zeilenzahl" = False Then
                    Dim ZNr As Integer = CInt(xnav_child.Name.Remove(0, 5))
                    ' A row with an empty name creates nothing. Field 2 is the relative height
                    ' with its decimal comma converted. Fields 3 and 4 are joined as x;y and read
                    ' as a single point (True) with the Gauß offset.
                    Dim I_Array() As String = xnav_child.Value.Split(New Char() {""""c})
                    If I_Array(0).Length > 0 Then
                        Dim I_Layer As TGIS_LayerVector = Form1.GIS.Get("Immissionsorte")
                        Dim Immissionsort As TGIS_Shape = I_Layer.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                        If I_Array(0) <> "" Then
                            Immissionsort.SetField("NAME", I_Array(0))
                        End If
                        If I_Array(2) <> "" Then
                            Immissionsort.SetField("Z1_Rel", Val(I_Array(2).Replace(",", ".")))
                        End If
                        ImmissionPoints = SaosKoords(I_Array(3) & ";" & I_Array(4), GaußX, GaußY, True)
                        ' When no point results, the receiver shape is deleted again.
                        If Not IsNothing(ImmissionPoints) Then
                            Immissionsort.AddPart()
                            Immissionsort.AddPoint(ImmissionPoints(0))
                        Else : Immissionsort.Delete()
                        End If
                    End If
                End If
            Loop While xnav_child.MoveToNext
        End While

        'Emissionsquellen Suchen
        My.Computer.FileSystem.WriteAllText(Logpath, "Import Quellen:" & vbNewLine, True)
        ' These counters are per source family. They are incremented when the helper succeeds,
        ' before the geometry check below.
        Dim CountIQ, CountPQ, CountRLS, CountSCH As Integer
        EmissionsList = New List(Of EmissionsTabellen.QuellenID)

        Nav.MoveToRoot()
        xiter = Nav.Select("Telvilor-Schalltechnik/EMISSION")
        While xiter.MoveNext()
            xnav_child = xiter.Current.Clone
            xnav_child.MoveToFirstChild()
            Do
                If xnav_child.Name = "Zeilenzahl" = False Then
                    ' Every data row yields one QuellenID for the emission table, whether or not a
                    ' shape survives. Field 0 is the number, field 1 the comment, and field 2
                    ' decides whether any geometry is looked up. Q_UID links the shape to its
                    ' table entry.
                    Dim Quelle_ID As New EmissionsTabellen.QuellenID
                    Dim Q_UID As String = Guid.NewGuid.ToString
                    Dim StrQuelle() As String = xnav_child.Value.Split(New Char() {""""c})
                    Dim Quelle_Objekt_Art As SAOS_Quellen_Art = SAOS_Quellen_Art.Err
                    Dim Z_Nr As Integer = CInt(xnav_child.Name.Remove(0, 5))
                    If StrQuelle(2) <> "" Then
                        ' Geometrie suchen
                        Dim GeometrieOne As Integer = 0
                        Dim Layercoords As New List(Of TGIS_Point)
                        ' Fields 13 and 14 describe the geometry. When only field 13 is set, it is
                        ' an UMRISSE row number, and that outline's type code (1, 2 or 4) selects
                        ' an area, line or vertical area source. For example, field 13 = 7 with
                        ' UMRISSE row 7 of type 2 gives a line source along row 7's points. In
                        ' other cases the list stays empty and the kind stays Err.
                        If StrQuelle(13) <> "" And StrQuelle(14) = "" Then
                            GeometrieOne = CType(Val(StrQuelle(13).Replace(",", ".")), Integer)
                            If DataDict.ContainsKey(GeometrieOne) Then
                                Layercoords = SaosKoords(DataDict(GeometrieOne)(1), GaußX, GaußY, False)
                                Select Case Val(DataDict(GeometrieOne)(3))
                                    Case 1
                                        Quelle_Objekt_Art = SAOS_Quellen_Art.Flächenquelle
                                    Case 2
                                        Quelle_Objekt_Art = SAOS_Quellen_Art.Linienquelle
                                    Case 4
                                        Quelle_Objekt_Art = SAOS_Quellen_Art.SenkrechteFlächenquelle
                                End Select
                            End If
                        End If
                        If StrQuelle(13) <> "" And StrQuelle(14) <> "" Then
                            ' When both fields are set, they are the x and y of a point source,
                            ' with decimal commas converted before SaosKoords parses them.
                            Layercoords = SaosKoords(StrQuelle(13).Replace(",", ".") & ";" & StrQuelle(14).Replace(",", "."), GaußX, GaußY, True)
                            Quelle_Objekt_Art = SAOS_Quellen_Art.Punktquelle
                        End If

                        ' Field 26, lower-cased, selects the source family. Any row with field 2
                        ' set must have at least 27 fields; otherwise the index access throws and
                        ' the import stops.
                        Dim EP_Type As String = StrQuelle(26).ToLower
                        Dim Shape_LayerVec As TGIS_LayerSHP
                        Dim Quelle_LayerS As TGIS_Shape
                        ' Road, park and rail rows go to their own layers regardless of geometry
                        ' kind. All other rows go to an industrial layer chosen by geometry kind,
                        ' with Err falling back to Indu_Pq. Each helper fills the shape's fields
                        ' and reports success. On failure the shape is deleted and the row number
                        ' is logged.
                        Select Case StrQuelle(26).ToLower
                            Case "road"
                                Shape_LayerVec = Form1.GIS.Get("Road")
                                Quelle_LayerS = Shape_LayerVec.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                If Not AddRoadSource(Quelle_Objekt_Art, Shape_LayerVec, Quelle_LayerS, StrQuelle, GeometrieOne, DataDict, FZDict) Then
                                    Quelle_LayerS.Delete()
                                    My.Computer.FileSystem.WriteAllText(Logpath, "Err. Emission Zeile: " & Z_Nr & vbNewLine, True)
                                Else
                                    CountRLS += 1
                                End If
                            Case "park"
                                Shape_LayerVec = Form1.GIS.Get("Park")
                                Quelle_LayerS = Shape_LayerVec.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                If Not AddParkSource(Quelle_Objekt_Art, Shape_LayerVec, Quelle_LayerS, StrQuelle, GeometrieOne, DataDict, ZGDict) Then

                                    Quelle_LayerS.Delete()
                                    My.Computer.FileSystem.WriteAllText(Logpath, "Err. Emission Zeile: " & Z_Nr & vbNewLine, True)
                                Else
                                    CountPQ += 1
                                End If
                            Case "rail"
                                Shape_LayerVec = Form1.GIS.Get("Rail")
                                Quelle_LayerS = Shape_LayerVec.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                If Not AddRailSource(Quelle_Objekt_Art, Shape_LayerVec, Quelle_LayerS, StrQuelle, GeometrieOne, DataDict, SCHDict) Then
                                    Quelle_LayerS.Delete()
                                    My.Computer.FileSystem.WriteAllText(Logpath, "Err. Emission Zeile: " & Z_Nr & vbNewLine, True)
                                Else
                                    CountSCH += 1
                                End If
                            Case Else

                                Select Case Quelle_Objekt_Art
                                    Case SAOS_Quellen_Art.Punktquelle
                                        Shape_LayerVec = Form1.GIS.Get("Indu_Pq")
                                        Quelle_LayerS = Shape_LayerVec.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                    Case SAOS_Quellen_Art.Linienquelle
                                        Shape_LayerVec = Form1.GIS.Get("Indu_Lq")
                                        Quelle_LayerS = Shape_LayerVec.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                    Case SAOS_Quellen_Art.Flächenquelle
                                        Shape_LayerVec = Form1.GIS.Get("Indu_Fq")
                                        Quelle_LayerS = Shape_LayerVec.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                    Case SAOS_Quellen_Art.SenkrechteFlächenquelle
                                        Shape_LayerVec = Form1.GIS.Get("Indu_sFq")
                                        Quelle_LayerS = Shape_LayerVec.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                    Case Else
                                        Shape_LayerVec = Form1.GIS.Get("Indu_Pq")
                                        Quelle_LayerS = Shape_LayerVec.CreateShape(TGIS_ShapeType.Unknown, TGIS_DimensionType.XYZM)
                                End Select
                                If Not AddInduSource(Quelle_Objekt_Art, Shape_LayerVec, Quelle_LayerS, StrQuelle, GeometrieOne, DataDict, SpektrumDict) Then
                                    My.Computer.FileSystem.WriteAllText(Logpath, "Err. Emission Zeile: " & Z_Nr & vbNewLine, True)
                                    Quelle_LayerS.Delete()
                                Else
                                    CountIQ += 1
                                End If
                        End Select
                        ' Geometry is attached only after the helper has filled the fields. If
                        ' SaosKoords returned Nothing, or the list is empty, the shape is deleted,
                        ' even when the helper accepted it and the counter was already raised.
                        If Not IsNothing(Layercoords) Then
                            If Layercoords.Count = 0 Then
                                Quelle_LayerS.Delete()

                            Else
                                Quelle_LayerS.AddPart()
                                For Each Punkt As TGIS_Point In Layercoords
                                    Quelle_LayerS.AddPoint(Punkt)
                                Next
                            End If
                        Else : Quelle_LayerS.Delete()
                        End If
                        ' Only surviving shapes get the UID field and a table entry with LayerName
                        ' and Shp_UID. Deleted shapes still enter the table, but with number and
                        ' comment only.
                        If Not Quelle_LayerS.IsDeleted Then
                            Quelle_LayerS.SetField("UID", Q_UID)
                            Dim Addi_Var As String = ""
                            ' Fields 20 to 22 are combined into one text such as
                            ' VAR1=a;VAR2=;VAR3=c.
                            Addi_Var = "VAR1=" & StrQuelle(20) & ";VAR2=" & StrQuelle(21) & ";VAR3=" & StrQuelle(22)
                            Quelle_LayerS.SetField("SAOS_VAR", Addi_Var)
                            Quelle_ID.Kommentar = StrQuelle(1)
                            Quelle_ID.LayerName = Quelle_LayerS.Layer.Name
                            Quelle_ID.Nr = StrQuelle(0)
                            Quelle_ID.Shp_UID = Q_UID
                            'New Field
                            Try
                                ' Fields 29 to 34 may be missing on shorter rows. The resulting
                                ' exception is swallowed, so fields set before the missing index
                                ' keep their values. Field 34 has line breaks removed because it
                                ' can carry the row's trailing line break.
                                Quelle_LayerS.SetField("ZS_L_D", StrQuelle(29))
                                Quelle_LayerS.SetField("ZS_B", StrQuelle(30))
                                Quelle_LayerS.SetField("ZS_1", StrQuelle(31))
                                Quelle_LayerS.SetField("ZS_2", StrQuelle(32))
                                Quelle_LayerS.SetField("ZS_3", StrQuelle(33))
                                Quelle_LayerS.SetField("ZS_4", Replace(StrQuelle(34), vbNewLine, ""))
                            Catch ex As Exception

                            End Try


                        Else
                            Quelle_ID.Kommentar = StrQuelle(1)
                            Quelle_ID.Nr = StrQuelle(0)
                        End If
                    Else

                        Quelle_ID.Kommentar = StrQuelle(1)
                        Quelle_ID.Nr = StrQuelle(0)
                    End If
                    ' Rows without field 2 also enter the table, so the table has one entry per
                    ' data row of the EMISSION section.
                    EmissionsList.Add(Quelle_ID)
                End If
            Loop While xnav_child.MoveToNext
        End While

        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Industriequellen:     " & CountIQ & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Parkplatzquellen:     " & CountPQ & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl RLS90-Quellen:        " & CountRLS & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "Anzahl Schall03-Quellen:     " & CountSCH & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, "-------------------------------------------------" & vbNewLine, True)
        My.Computer.FileSystem.WriteAllText(Logpath, vbNewLine, True)

        'Test Point in House
        My.Computer.FileSystem.WriteAllText(Logpath, "Punktquellen vor Gebäude:" & vbNewLine, True)
        ' Empty layers are collected first and removed afterwards, because deleting them while
        ' walking Items by index would skip entries. Removal covers the map, LayerV's list and the
        ' layer files; a layer missing from LayerV.LayerListe stays on the map.
        Dim Liste As New List(Of String)
        For i As Integer = 0 To Form1.GIS.Items.Count - 1
            ' Only layers whose class derives directly from TGIS_LayerVector are checked.
            ' RecalcExtent runs first so the layer's state is current before its item count is
            ' read.
            If Form1.GIS.Items(i).GetType.BaseType.Name = "TGIS_LayerVector" Then
                Dim LVect As TGIS_LayerVector = Form1.GIS.Items(i)
                LVect.RecalcExtent()
                If LVect.Items.Count = 0 Then
                    Liste.Add(LVect.Name)
                End If
            End If
        Next
        For Each Str As String In Liste
            If LayerV.LayerListe.ContainsKey(Str) Then
                Dim Dateiname As String = LayerV.LayerListe(Str).LayerDateiname
                Form1.GIS.Delete(Str)
                LayerV.LayerListe.Remove(Str)
                DeleteFiles_AllExtentions(Dateiname)
            End If
        Next


        ' The Gebäude and Indu_Pq layers may have been removed above as empty, and the checks for
        ' Nothing then skip this step.
        Dim Geblayer As TGIS_LayerVector = Form1.GIS.Get("Gebäude")
        If IsNothing(Geblayer) = False Then
            Dim IndLayer As TGIS_LayerVector = Form1.GIS.Get("Indu_Pq")
            If IsNothing(IndLayer) = False Then
                ' Every point source with KO_W=3 is visited through FindFirst/FindNext over the
                ' full layer extent.
                Dim CTG As TGIS_Shape = IndLayer.FindFirst(IndLayer.Extent, "KO_W=3")
                While IsNothing(CTG) = False
                    Dim findedBuild As TGIS_Shape = Nothing
                    Dim FoundUID As Integer = -1
                    ' Locate with tolerance 0.1 finds a building at the source point. Its Uid, or
                    ' -1 if none is found, is passed on to LocateEx.
                    findedBuild = Geblayer.Locate(CTG.GetFirstPoint, 0.1)
                    If IsNothing(findedBuild) = False Then
                        FoundUID = findedBuild.Uid
                    End If

                    findedBuild = Nothing
                    Dim F As Integer = 0
                    Dim P3 As TGIS_Point
                    ' LocateEx searches within 30 and returns a building together with the point
                    ' P3 on it. The source is then moved to the coordinates that KoordInAbstand1
                    ' computes from P3, the source point and the distance 0.1, and both Uids are
                    ' logged.
                    findedBuild = Geblayer.LocateEx(CTG.GetFirstPoint, 30, FoundUID, 30, F, P3)
                    If IsNothing(findedBuild) = False Then
                        Dim Newx As Double
                        Dim Newy As Double
                        Rechenkern.Geometrie.KoordInAbstand1(0.1, P3.X, P3.Y, CTG.GetFirstPoint.X, CTG.GetFirstPoint.Y, Newx, Newy)
                        ' MakeEditable returns the editable instance, which SetPosition moves.
                        ' FindNext then continues the search that FindFirst started on this layer.
                        CTG = CTG.MakeEditable
                        CTG.SetPosition(TatukGIS.NDK.TGIS_Utils.GisPoint(Newx, Newy), Nothing, 0.1)
                        My.Computer.FileSystem.WriteAllText(Logpath, "pq= " & CTG.Uid & "/ geb= " & findedBuild.Uid & vbNewLine, True)
                    End If
                    CTG = IndLayer.FindNext()
                End While
            End If
        End If


        ' Recalculates the map extent and zooms to everything imported.
        Form1.GIS.RecalcExtent()
        Form1.GIS.VisibleExtent = Form1.GIS.Extent
        Form1.GIS.Update()
        ' The table is stored under the XML file's name without its folder. An earlier import of a
        ' file with the same name is replaced, so the entry always holds the latest import.
        If EmissionsTabellenListe.Tabellen.ContainsKey(File.Name) Then
            EmissionsTabellenListe.Tabellen.Remove(File.Name)
            EmissionsTabellenListe.Tabellen.Add(File.Name, EmissionsList)
        Else
            EmissionsTabellenListe.Tabellen.Add(File.Name, EmissionsList)
        End If
        Finally
            ' Runs on success and on every exception that escapes the steps above, so the user's
            ' culture is always restored.
            My.Application.ChangeCulture(ImportCulture)
        End Try
    End Sub

#End Region


End Class
