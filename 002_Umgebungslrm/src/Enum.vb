' Holds three start-up helpers. ObjektTypListe keeps a two-way map between display names in one
' language and Objektarten values. It also builds the name lists offered for shape and grid data,
' and it filters the shape list by module status from Rechenkern.Modul_Validation.
' Upgrade_Projekt_Settings runs once while CallUpgrade is set: it copies user files from the
' previous application folder into the current user's application data folder, then calls
' My.Settings.Upgrade and clears the flag. Ini_Initialisieren writes an ini file with default
' values into that same folder when none exists, then reads back one stored value.
Option Explicit On
Option Infer Off

Imports System.Xml
Imports System.IO

''' <summary>
''' The constructor fills both tables and TypListe for a single language, and nothing changes them
''' afterwards. To switch language, create a new instance.
''' </summary>
Public Class ObjektTypListe

    Private _Sprache As Sprachen
    ''' <summary>
    ''' Maps a display name to its Objektarten value for the default property. Keys are the exact
    ''' strings added in the constructor.
    ''' </summary>
    Private _HashT As New Hashtable
    ''' <summary>
    ''' Maps an Objektarten value back to its display name, the inverse of _HashT. GetObjName and
    ''' both list properties read from this table.
    ''' </summary>
    Private _HashT_rev As New Hashtable
    ''' <summary>
    ''' Holds every display name of the chosen language in insertion order, grid types included.
    ''' Unlike GetShpTypList, it is not filtered by module status.
    ''' </summary>
    Public TypListe As New List(Of String)

    ''' <summary>
    ''' Each entry is added to all three collections together, so the two tables stay exact
    ''' inverses. Hashtable.Add throws ArgumentException on a duplicate key, so within one branch
    ''' each display name must be unique and each Objektarten value may appear only once.
    ''' </summary>
    Sub New(ByVal Sprache As Sprachen)

        _Sprache = Sprache

        ' A language other than deutsch or english matches no case, so all three collections stay
        ' empty. GetObjTyp then returns Nicht_Zugewiesen for every name. GetObjName finds no
        ' fallback entry, gets Nothing from the Hashtable and throws on ToString.
        Select Case Sprache

            Case Sprachen.deutsch

                ' GetObjName falls back to this German name for any value missing from the table.
                TypListe.Add("Nicht Zugeordnet")
                _HashT.Add("Nicht Zugeordnet", Objektarten.Nicht_Zugewiesen)
                _HashT_rev.Add(Objektarten.Nicht_Zugewiesen, "Nicht Zugeordnet")

                TypListe.Add("Immissionspunkte")
                _HashT.Add("Immissionspunkte", Objektarten.Immissionspunkte)
                _HashT_rev.Add(Objektarten.Immissionspunkte, "Immissionspunkte")

                TypListe.Add("Punktquellen")
                _HashT.Add("Punktquellen", Objektarten.Punktquelle)
                _HashT_rev.Add(Objektarten.Punktquelle, "Punktquellen")

                TypListe.Add("Linienquellen")
                _HashT.Add("Linienquellen", Objektarten.Linienquelle)
                _HashT_rev.Add(Objektarten.Linienquelle, "Linienquellen")

                TypListe.Add("Flächenquellen")
                _HashT.Add("Flächenquellen", Objektarten.Flächenquelle)
                _HashT_rev.Add(Objektarten.Flächenquelle, "Flächenquellen")

                TypListe.Add("Senkrechte Flächenquellen")
                _HashT.Add("Senkrechte Flächenquellen", Objektarten.SenkrechteFlächenquelle)
                _HashT_rev.Add(Objektarten.SenkrechteFlächenquelle, "Senkrechte Flächenquellen")

                TypListe.Add("Straßen")
                _HashT.Add("Straßen", Objektarten.Strasse)
                _HashT_rev.Add(Objektarten.Strasse, "Straßen")

                TypListe.Add("Parkplatz")
                _HashT.Add("Parkplatz", Objektarten.Parkplatz)
                _HashT_rev.Add(Objektarten.Parkplatz, "Parkplatz")

                TypListe.Add("Ampel")
                _HashT.Add("Ampel", Objektarten.Ampel)
                _HashT_rev.Add(Objektarten.Ampel, "Ampel")

                TypListe.Add("Schiene")
                _HashT.Add("Schiene", Objektarten.Schiene)
                _HashT_rev.Add(Objektarten.Schiene, "Schiene")

                ' This text is the same in both languages, so it maps to the same value whichever
                ' language is active; VGrid behaves the same way.
                TypListe.Add("Schall_03_2012")
                _HashT.Add("Schall_03_2012", Objektarten.Schall_03_2012)
                _HashT_rev.Add(Objektarten.Schall_03_2012, "Schall_03_2012")

                TypListe.Add("Gebäude")
                _HashT.Add("Gebäude", Objektarten.Gebäude)
                _HashT_rev.Add(Objektarten.Gebäude, "Gebäude")

                TypListe.Add("Schirme")
                _HashT.Add("Schirme", Objektarten.Schallschirme)
                _HashT_rev.Add(Objektarten.Schallschirme, "Schirme")

                TypListe.Add("Reflektor3D")
                _HashT.Add("Reflektor3D", Objektarten.Reflektor3D)
                _HashT_rev.Add(Objektarten.Reflektor3D, "Reflektor3D")

                TypListe.Add("Brücken")
                _HashT.Add("Brücken", Objektarten.Brücke)
                _HashT_rev.Add(Objektarten.Brücke, "Brücken")

                TypListe.Add("Bewuchs")
                _HashT.Add("Bewuchs", Objektarten.Bewuchs)
                _HashT_rev.Add(Objektarten.Bewuchs, "Bewuchs")

                TypListe.Add("Höhenlinien")
                _HashT.Add("Höhenlinien", Objektarten.Höhenlinien)
                _HashT_rev.Add(Objektarten.Höhenlinien, "Höhenlinien")

                TypListe.Add("Höhenpunkte")
                _HashT.Add("Höhenpunkte", Objektarten.Hoehenpunkte)
                _HashT_rev.Add(Objektarten.Hoehenpunkte, "Höhenpunkte")

                TypListe.Add("Böschung")
                _HashT.Add("Böschung", Objektarten.Böschung)
                _HashT_rev.Add(Objektarten.Böschung, "Böschung")

                TypListe.Add("Bodeneigenschaften")
                _HashT.Add("Bodeneigenschaften", Objektarten.Bodeneigenschaften)
                _HashT_rev.Add(Objektarten.Bodeneigenschaften, "Bodeneigenschaften")

                TypListe.Add("Nutzung")
                _HashT.Add("Nutzung", Objektarten.Nutzung)
                _HashT_rev.Add(Objektarten.Nutzung, "Nutzung")

                TypListe.Add("Berechnungsgebiet")
                _HashT.Add("Berechnungsgebiet", Objektarten.Berechnungsgebiet)
                _HashT_rev.Add(Objektarten.Berechnungsgebiet, "Berechnungsgebiet")

                ' Gelände and Lärmkarte, the next entry, are the grid types. They stay in TypListe
                ' but are left out of GetShpTypList, and ObjIsShpType reports false for them.
                TypListe.Add("Gelände-Grid")
                _HashT.Add("Gelände-Grid", Objektarten.Gelände)
                _HashT_rev.Add(Objektarten.Gelände, "Gelände-Grid")

                TypListe.Add("Lärmkarte")
                _HashT.Add("Lärmkarte", Objektarten.Lärmkarte)
                _HashT_rev.Add(Objektarten.Lärmkarte, "Lärmkarte")

                TypListe.Add("Isolinien")
                _HashT.Add("Isolinien", Objektarten.Isolinien)
                _HashT_rev.Add(Objektarten.Isolinien, "Isolinien")

                ' The German branch adds this type before VGrid, while the English branch adds
                ' VGrid first. As a result, TypListe positions 25 and 26 swap between the two
                ' languages, so compare by name rather than by index.
                TypListe.Add("AUSTAL Punktquelle")
                _HashT.Add("AUSTAL Punktquelle", Objektarten.AUSTAL_Pq)
                _HashT_rev.Add(Objektarten.AUSTAL_Pq, "AUSTAL Punktquelle")

                TypListe.Add("VGrid")
                _HashT.Add("VGrid", Objektarten.VGrid)
                _HashT_rev.Add(Objektarten.VGrid, "VGrid")

                TypListe.Add("Modul")
                _HashT.Add("Modul", Objektarten.Modul)
                _HashT_rev.Add(Objektarten.Modul, "Modul")

                TypListe.Add("Messpunkt")
                _HashT.Add("Messpunkt", Objektarten.Messpunkt)
                _HashT_rev.Add(Objektarten.Messpunkt, "Messpunkt")

            Case Sprachen.english

                ' GetObjName falls back to this English name for any value missing from the table.
                TypListe.Add("Not Classifyed")
                _HashT.Add("Not Classifyed", Objektarten.Nicht_Zugewiesen)
                _HashT_rev.Add(Objektarten.Nicht_Zugewiesen, "Not Classifyed")

                TypListe.Add("Receiver Points")
                _HashT.Add("Receiver Points", Objektarten.Immissionspunkte)
                _HashT_rev.Add(Objektarten.Immissionspunkte, "Receiver Points")

                TypListe.Add("Point Source")
                _HashT.Add("Point Source", Objektarten.Punktquelle)
                _HashT_rev.Add(Objektarten.Punktquelle, "Point Source")

                TypListe.Add("Line Source")
                _HashT.Add("Line Source", Objektarten.Linienquelle)
                _HashT_rev.Add(Objektarten.Linienquelle, "Line Source")

                TypListe.Add("Area Source")
                _HashT.Add("Area Source", Objektarten.Flächenquelle)
                _HashT_rev.Add(Objektarten.Flächenquelle, "Area Source")

                TypListe.Add("Vertical Area Source")
                _HashT.Add("Vertical Area Source", Objektarten.SenkrechteFlächenquelle)
                _HashT_rev.Add(Objektarten.SenkrechteFlächenquelle, "Vertical Area Source")

                TypListe.Add("Road")
                _HashT.Add("Road", Objektarten.Strasse)
                _HashT_rev.Add(Objektarten.Strasse, "Road")

                TypListe.Add("Parking Lot")
                _HashT.Add("Parking Lot", Objektarten.Parkplatz)
                _HashT_rev.Add(Objektarten.Parkplatz, "Parking Lot")

                TypListe.Add("Crossing")
                _HashT.Add("Crossing", Objektarten.Ampel)
                _HashT_rev.Add(Objektarten.Ampel, "Crossing")

                TypListe.Add("Rail")
                _HashT.Add("Rail", Objektarten.Schiene)
                _HashT_rev.Add(Objektarten.Schiene, "Rail")

                TypListe.Add("Schall_03_2012")
                _HashT.Add("Schall_03_2012", Objektarten.Schall_03_2012)
                _HashT_rev.Add(Objektarten.Schall_03_2012, "Schall_03_2012")

                TypListe.Add("Building")
                _HashT.Add("Building", Objektarten.Gebäude)
                _HashT_rev.Add(Objektarten.Gebäude, "Building")

                TypListe.Add("Screen")
                _HashT.Add("Screen", Objektarten.Schallschirme)
                _HashT_rev.Add(Objektarten.Schallschirme, "Screen")

                TypListe.Add("Reflector3D")
                _HashT.Add("Reflector3D", Objektarten.Reflektor3D)
                _HashT_rev.Add(Objektarten.Reflektor3D, "Reflector3D")

                TypListe.Add("Bridge")
                _HashT.Add("Bridge", Objektarten.Brücke)
                _HashT_rev.Add(Objektarten.Brücke, "Bridge")

                TypListe.Add("Foliage")
                _HashT.Add("Foliage", Objektarten.Bewuchs)
                _HashT_rev.Add(Objektarten.Bewuchs, "Foliage")

                TypListe.Add("Contour Lines")
                _HashT.Add("Contour Lines", Objektarten.Höhenlinien)
                _HashT_rev.Add(Objektarten.Höhenlinien, "Contour Lines")

                TypListe.Add("Height Points")
                _HashT.Add("Height Points", Objektarten.Hoehenpunkte)
                _HashT_rev.Add(Objektarten.Hoehenpunkte, "Height Points")

                TypListe.Add("Enbankment")
                _HashT.Add("Enbankment", Objektarten.Böschung)
                _HashT_rev.Add(Objektarten.Böschung, "Enbankment")

                TypListe.Add("Ground Property")
                _HashT.Add("Ground Property", Objektarten.Bodeneigenschaften)
                _HashT_rev.Add(Objektarten.Bodeneigenschaften, "Ground Property")

                TypListe.Add("Designated Land Use")
                _HashT.Add("Designated Land Use", Objektarten.Nutzung)
                _HashT_rev.Add(Objektarten.Nutzung, "Designated Land Use")

                TypListe.Add("Calculation Area")
                _HashT.Add("Calculation Area", Objektarten.Berechnungsgebiet)
                _HashT_rev.Add(Objektarten.Berechnungsgebiet, "Calculation Area")

                TypListe.Add("Terrain Grid")
                _HashT.Add("Terrain Grid", Objektarten.Gelände)
                _HashT_rev.Add(Objektarten.Gelände, "Terrain Grid")

                TypListe.Add("Noise Map")
                _HashT.Add("Noise Map", Objektarten.Lärmkarte)
                _HashT_rev.Add(Objektarten.Lärmkarte, "Noise Map")

                TypListe.Add("Isolines")
                _HashT.Add("Isolines", Objektarten.Isolinien)
                _HashT_rev.Add(Objektarten.Isolinien, "Isolines")

                ' This English entry comes before the AUSTAL point source, the reverse of the
                ' German order.
                TypListe.Add("VGrid")
                _HashT.Add("VGrid", Objektarten.VGrid)
                _HashT_rev.Add(Objektarten.VGrid, "VGrid")

                TypListe.Add("AUSTAL Point Source")
                _HashT.Add("AUSTAL Point Source", Objektarten.AUSTAL_Pq)
                _HashT_rev.Add(Objektarten.AUSTAL_Pq, "AUSTAL Point Source")

                TypListe.Add("Module")
                _HashT.Add("Module", Objektarten.Modul)
                _HashT_rev.Add(Objektarten.Modul, "Module")

                TypListe.Add("Measuring point")
                _HashT.Add("Measuring point", Objektarten.Messpunkt)
                _HashT_rev.Add(Objektarten.Messpunkt, "Measuring point")

        End Select

    End Sub

    ''' <summary>
    ''' Because this is a default property, an instance can be indexed directly with a display name;
    ''' for example, a German instance given "Straßen" returns Strasse. The name must belong to the
    ''' active language, so "Road" on a German instance returns Nicht_Zugewiesen. A Nothing name
    ''' makes ContainsKey throw ArgumentNullException.
    ''' </summary>
    Default Public ReadOnly Property GetObjTyp(ByVal Name As String) As Objektarten
        Get
            If _HashT.ContainsKey(Name) = False Then Return Objektarten.Nicht_Zugewiesen
            ' CType unboxes the stored enum value; the check above guarantees the key exists.
            Return CType(_HashT.Item(Name), Objektarten)
        End Get
    End Property

    ''' <summary>
    ''' Returns the display name in the active language. An unregistered value, such as an integer
    ''' cast to Objektarten that names no member, falls back to the Nicht_Zugewiesen name: "Nicht
    ''' Zugeordnet" or "Not Classifyed".
    ''' </summary>
    Public ReadOnly Property GetObjName(ByVal ObjektTyp As Objektarten) As String
        Get
            If _HashT_rev.ContainsKey(ObjektTyp) = False Then Return _HashT_rev(Objektarten.Nicht_Zugewiesen).ToString
            Return _HashT_rev(ObjektTyp).ToString
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh list on every read, in a fixed order that does not follow TypListe. It omits
    ''' the grid types Gelände and Lärmkarte, and it adds license-dependent entries only when their
    ''' module check passes. For example, without full status for the road module, the list goes
    ''' straight from the vertical area source to Parkplatz.
    ''' </summary>
    Public ReadOnly Property GetShpTypList() As List(Of String)
        Get

            ' A new validator is created on every read of this property, so module status is
            ' queried again each time rather than kept.
            Dim MyModul As New Rechenkern.Modul_Validation("/MAPANDGIS")

            Dim TypListe As New List(Of String)

            ' Every name goes through GetObjName, so the list is in the active language and its
            ' order is the order of these calls.
            TypListe.Add(GetObjName(Objektarten.Nicht_Zugewiesen))
            TypListe.Add(GetObjName(Objektarten.Immissionspunkte))
            TypListe.Add(GetObjName(Objektarten.Punktquelle))
            TypListe.Add(GetObjName(Objektarten.Linienquelle))
            TypListe.Add(GetObjName(Objektarten.Flächenquelle))
            TypListe.Add(GetObjName(Objektarten.SenkrechteFlächenquelle))
            ' Only Voll_Version adds the entry; any other status leaves Strasse out of the list.
            ' ObjIsShpType still reports Strasse as a shape type.
            If MyModul.get_Modul_Status("RLS 90") = Rechenkern.Modul.Status.Voll_Version Then
                TypListe.Add(GetObjName(Objektarten.Strasse))
            End If
            TypListe.Add(GetObjName(Objektarten.Parkplatz))
            TypListe.Add(GetObjName(Objektarten.Ampel))
            ' Both rail types depend on this single module check, so they appear or vanish
            ' together.
            If MyModul.get_Modul_Status("Schall 03") = Rechenkern.Modul.Status.Voll_Version Then
                TypListe.Add(GetObjName(Objektarten.Schiene))
                TypListe.Add(GetObjName(Objektarten.Schall_03_2012))
            End If
            TypListe.Add(GetObjName(Objektarten.Gebäude))
            TypListe.Add(GetObjName(Objektarten.Schallschirme))
            TypListe.Add(GetObjName(Objektarten.Reflektor3D))
            TypListe.Add(GetObjName(Objektarten.Brücke))
            TypListe.Add(GetObjName(Objektarten.Bewuchs))
            TypListe.Add(GetObjName(Objektarten.Höhenlinien))
            TypListe.Add(GetObjName(Objektarten.Hoehenpunkte))
            TypListe.Add(GetObjName(Objektarten.Böschung))
            TypListe.Add(GetObjName(Objektarten.Bodeneigenschaften))
            TypListe.Add(GetObjName(Objektarten.Nutzung))
            TypListe.Add(GetObjName(Objektarten.Berechnungsgebiet))
            TypListe.Add(GetObjName(Objektarten.Isolinien))
            TypListe.Add(GetObjName(Objektarten.VGrid))
            TypListe.Add(GetObjName(Objektarten.Modul))
            TypListe.Add(GetObjName(Objektarten.Messpunkt))

            ' The AUSTAL point source is offered only when the validator's Company value equals
            ' this literal. It is appended after Messpunkt, so when present it is always the last
            ' entry.
            If MyModul.Company = "Telvilor-Schalltechnik GmbH" Then
                TypListe.Add(GetObjName(Objektarten.AUSTAL_Pq))
            End If

            Return TypListe

        End Get
    End Property

    ''' <summary>
    ''' Returns Nicht_Zugewiesen followed by the terrain grid and the noise map, in the active
    ''' language, with no module filtering.
    ''' </summary>
    Public ReadOnly Property GetGrdTypList() As List(Of String)
        Get

            Dim TypListe As New List(Of String)

            TypListe.Add(GetObjName(Objektarten.Nicht_Zugewiesen))
            TypListe.Add(GetObjName(Objektarten.Gelände))
            TypListe.Add(GetObjName(Objektarten.Lärmkarte))

            Return TypListe

        End Get
    End Property

    ''' <summary>
    ''' Classifies a value without regard to licensing. It is true for Nicht_Zugewiesen and for
    ''' every type that GetShpTypList can ever offer. It is false for Gelände, Lärmkarte and any
    ''' value not listed.
    ''' </summary>
    Public ReadOnly Property ObjIsShpType(ByVal ObjektTyp As Objektarten) As Boolean
        Get
            Select Case ObjektTyp

                Case Objektarten.Nicht_Zugewiesen
                    Return True

                Case Objektarten.Immissionspunkte
                    Return True

                Case Objektarten.Punktquelle
                    Return True

                Case Objektarten.Linienquelle
                    Return True

                Case Objektarten.Flächenquelle
                    Return True

                Case Objektarten.SenkrechteFlächenquelle
                    Return True

                Case Objektarten.Strasse
                    Return True

                Case Objektarten.Parkplatz
                    Return True

                Case Objektarten.Ampel
                    Return True

                Case Objektarten.Schiene
                    Return True

                Case Objektarten.Schall_03_2012
                    Return True

                Case Objektarten.Gebäude
                    Return True

                Case Objektarten.Schallschirme
                    Return True

                Case Objektarten.Reflektor3D
                    Return True

                Case Objektarten.Brücke
                    Return True

                Case Objektarten.Bewuchs
                    Return True

                Case Objektarten.Höhenlinien
                    Return True

                Case Objektarten.Böschung
                    Return True

                Case Objektarten.Bodeneigenschaften
                    Return True

                Case Objektarten.Nutzung
                    Return True

                Case Objektarten.Berechnungsgebiet
                    Return True

                Case Objektarten.AUSTAL_Pq
                    Return True

                Case Objektarten.Isolinien
                    Return True

                Case Objektarten.Hoehenpunkte
                    Return True

                Case Objektarten.VGrid
                    Return True

                Case Objektarten.Modul
                    Return True

                Case Objektarten.Messpunkt
                    Return True

                ' Reached by Gelände, Lärmkarte and any integer cast to Objektarten that matches
                ' none of the cases above.
                Case Else
                    Return False

            End Select
        End Get
    End Property

    ''' <summary>
    ''' Nicht_Zugewiesen is true here, as it is in ObjIsShpType, so these two checks alone cannot
    ''' tell which kind an unassigned object belongs to.
    ''' </summary>
    Public ReadOnly Property ObjIsGrdType(ByVal ObjektTyp As Objektarten) As Boolean
        Get
            Select Case ObjektTyp

                Case Objektarten.Nicht_Zugewiesen
                    Return True

                Case Objektarten.Gelände
                    Return True

                Case Objektarten.Lärmkarte
                    Return True

                Case Else
                    Return False

            End Select
        End Get
    End Property

End Class

Public Class Upgrade_Projekt_Settings

    ''' <summary>
    ''' All work happens in this constructor. Once it finishes, CallUpgrade is saved as False, so
    ''' later constructions do nothing.
    ''' </summary>
    Sub New()

        ' The empty Catch swallows every exception. If any step fails, all later steps are
        ' skipped, including Upgrade and the clearing of CallUpgrade. The flag then stays True,
        ' and the whole sequence runs again on the next construction.
        Try

            ' Nothing is copied or upgraded while the flag is False.
            If My.Settings.CallUpgrade Then

                'Upgrade Einstellungen
                Dim PreviousAppFolder As String = CStr(My.Settings.GetPreviousVersion("CurrAppFolder"))
                ' GetPreviousVersion reads CurrAppFolder as the previous version stored it. If
                ' there is no earlier value or that folder no longer exists, every copy is
                ' skipped, but Upgrade and the flag reset still run.
                If My.Computer.FileSystem.DirectoryExists(PreviousAppFolder) Then
                    'Styles kopieren
                    If My.Computer.FileSystem.DirectoryExists(PreviousAppFolder & "\Styles") Then
                        ' CopyDirectory copies the contents of Styles straight into the
                        ' application data folder, not into a Styles subfolder. The True argument
                        ' overwrites files of the same name.
                        My.Computer.FileSystem.CopyDirectory(PreviousAppFolder & "\Styles", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, True)
                    End If
                    'Printtemplates kopieren
                    If My.Computer.FileSystem.DirectoryExists(PreviousAppFolder & "\Printtemplates") Then
                        ' The template files also land directly in the application data folder,
                        ' overwriting files of the same name, so they share that folder with the
                        ' copied style files.
                        My.Computer.FileSystem.CopyDirectory(PreviousAppFolder & "\Printtemplates", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData, True)
                    End If
                    'Programm Pfade kopieren
                    If My.Computer.FileSystem.FileExists(PreviousAppFolder & "\ExternAppsList.XML") Then
                        ' CopyFile with the overwrite flag replaces an existing target, so
                        ' the remaining copies, Upgrade and the reset of CallUpgrade still
                        ' run.
                        My.Computer.FileSystem.CopyFile(PreviousAppFolder & "\ExternAppsList.XML", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\ExternAppsList.XML", True)
                    End If
                    'Pal kopieren
                    If My.Computer.FileSystem.FileExists(PreviousAppFolder & "\Pal.XML") Then
                        ' Each file copy is guarded by FileExists, so a file missing from the
                        ' previous folder is simply skipped. The True argument replaces any file
                        ' already at the target.
                        My.Computer.FileSystem.CopyFile(PreviousAppFolder & "\Pal.XML", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Pal.XML", True)
                    End If
                    'ini-Datei kopieren (lic-File muss auch hier liegen)
                    If My.Computer.FileSystem.FileExists(PreviousAppFolder & "\MAPANDGIS.lic") Then
                        ' Unlike the other copies, this one passes no overwrite argument. If a
                        ' license file already exists at the target, CopyFile throws and control
                        ' jumps to the Catch, skipping the remaining copies and the settings
                        ' upgrade.
                        My.Computer.FileSystem.CopyFile(PreviousAppFolder & "\MAPANDGIS.lic", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\MAPANDGIS.lic")
                    End If
                    If My.Computer.FileSystem.FileExists(PreviousAppFolder & "\MAPANDGIS.ini") Then
                        ' The copied ini replaces any ini already present. If Ini_Initialisieren
                        ' runs afterwards, it finds this file and keeps its values instead of
                        ' writing defaults.
                        My.Computer.FileSystem.CopyFile(PreviousAppFolder & "\MAPANDGIS.ini", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\MAPANDGIS.ini", True)
                    End If
                    'ggf WMS_Server_List kopieren
                    If My.Computer.FileSystem.FileExists(PreviousAppFolder & "\WMS_Server_List.xml") Then
                        My.Computer.FileSystem.CopyFile(PreviousAppFolder & "\WMS_Server_List.xml", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\WMS_Server_List.xml", True)
                    End If
                    'ggf Emission_Table_Settings-Emission kopieren
                    If My.Computer.FileSystem.FileExists(PreviousAppFolder & "\Emission_Table_Settings-Emission.xml") Then
                        ' The three table-setting files are copied independently, so any subset of
                        ' them may exist in the previous folder.
                        My.Computer.FileSystem.CopyFile(PreviousAppFolder & "\Emission_Table_Settings-Emission.xml", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Emission.xml", True)
                    End If
                    'ggf Emission_Table_Settings-Immission kopieren
                    If My.Computer.FileSystem.FileExists(PreviousAppFolder & "\Emission_Table_Settings-Immission.xml") Then
                        My.Computer.FileSystem.CopyFile(PreviousAppFolder & "\Emission_Table_Settings-Immission.xml", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Immission.xml", True)
                    End If
                    'ggf Emission_Table_Settings-Sum kopieren
                    If My.Computer.FileSystem.FileExists(PreviousAppFolder & "\Emission_Table_Settings-Sum.xml") Then
                        My.Computer.FileSystem.CopyFile(PreviousAppFolder & "\Emission_Table_Settings-Sum.xml", My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\Emission_Table_Settings-Sum.xml", True)
                    End If

                End If

                'Update durchführen (WICHTIG !!!)
                My.Settings.Upgrade()
                'Ändern und Änderungen speichern
                My.Settings.CallUpgrade = False
                ' Upgrade copies the previous version's values into the current settings, so it
                ' must run before the flag is cleared. Assigning False afterwards ensures the
                ' saved value is False whatever Upgrade brought over. Save persists it, and the
                ' next start skips this block.
                My.Settings.Save()

            End If
        Catch ex As Exception
        End Try

    End Sub

End Class

''' <summary>
''' Legt beim ersten Start die ini-Datei im Anwenderverzeichnis an
''' </summary>
Public Class Ini_Initialisieren

    ''' <summary>
    ''' Holds the InduSourceEditor Cd value. The read at the end of the constructor sets it whether
    ''' or not defaults were written.
    ''' </summary>
    Private _Indu_Cd As Integer

    ''' <summary>
    ''' Writes defaults only when no file exists at the ini path, so values in an existing ini are
    ''' never overwritten here. The Cd value is read afterwards on both paths.
    ''' </summary>
    Sub New()

        ' The path points to the current user's application data folder, the same target into
        ' which Upgrade_Projekt_Settings copies a previous ini.
        Dim NewIni As New INIDatei(My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData & "\MAPANDGIS.ini")

        If IO.File.Exists(NewIni.Pfad) = False Then
            'Default Einstellungen

            'Genearal
            NewIni.WertSchreiben("Genaral", "Radius", "2000")
            ' Readers of these keys must use the section name exactly as written here. Every value
            ' is stored as a string and must be converted when read.
            NewIni.WertSchreiben("Genaral", "Temperature", "10")
            NewIni.WertSchreiben("Genaral", "Humidity", "70")
            NewIni.WertSchreiben("Genaral", "RefZahl", "1")
            NewIni.WertSchreiben("Genaral", "ReflRadius", "30")
            NewIni.WertSchreiben("Genaral", "DBTolerance", "0")
            NewIni.WertSchreiben("Genaral", "DefaultG", "0")
            NewIni.WertSchreiben("Genaral", "LminP", "1")
            NewIni.WertSchreiben("Genaral", "Lateral_Diffraction_Radius", "1000")
            ' Decimal values are written with a point, as in "0.5". Val, used for the read at the
            ' end of the constructor, always parses a point as the decimal separator whatever the
            ' culture.
            NewIni.WertSchreiben("Genaral", "Interpolation_From", "0.5")
            NewIni.WertSchreiben("Genaral", "Interpolation_To", "3")
            NewIni.WertSchreiben("Genaral", "GL10Flag", "False")
            NewIni.WertSchreiben("Genaral", "Agr_Aatm_Cmet_0", "False")
            NewIni.WertSchreiben("Genaral", "Refl_IP_ignore_own_facede", "False")

            'Beurteilungszeit
            NewIni.WertSchreiben("Beurteilungszeit", "Time_TALaerm_D", "13")
            ' The three Beurteilungszeit defaults are 13, 3 and 1, one per suffix D, RZ and N.
            NewIni.WertSchreiben("Beurteilungszeit", "Time_TALaerm_RZ", "3")
            NewIni.WertSchreiben("Beurteilungszeit", "Time_TALaerm_N", "1")

            'Bezugszeiten
            NewIni.WertSchreiben("Reference_Time", "TimePenalty_D", "0")
            ' One value per period letter D, E and N: 0, 6 and 10. These letters are the same ones
            ' assigned to the Ref_Time entries below.
            NewIni.WertSchreiben("Reference_Time", "TimePenalty_E", "6")
            NewIni.WertSchreiben("Reference_Time", "TimePenalty_N", "10")

            ' Ref_Time_0 to Ref_Time_23 give each index from 0 to 23 a period letter. Indices 0 to
            ' 5 and 22 to 23 get N, 6 to 17 get D, and 18 to 21 get E, so the defaults count 8 N,
            ' 12 D and 4 E entries.
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_0", "N")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_1", "N")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_2", "N")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_3", "N")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_4", "N")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_5", "N")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_6", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_7", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_8", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_9", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_10", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_11", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_12", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_13", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_14", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_15", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_16", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_17", "D")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_18", "E")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_19", "E")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_20", "E")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_21", "E")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_22", "N")
            NewIni.WertSchreiben("Reference_Time", "Ref_Time_23", "N")

            'Meteorologisches Dämpfungsmaß
            NewIni.WertSchreiben("Meteorologie", "C0_Constant", "True")
            ' C0_Constant is True, while C0_Direct and C0_Statistic are False, so by default only
            ' one of the three options is set. The constant factors give one value per period: 2
            ' for D, 1 for E and 0 for N.
            NewIni.WertSchreiben("Meteorologie", "C0_Constant_Factor_D", "2")
            NewIni.WertSchreiben("Meteorologie", "C0_Constant_Factor_E", "1")
            NewIni.WertSchreiben("Meteorologie", "C0_Constant_Factor_N", "0")
            NewIni.WertSchreiben("Meteorologie", "C0_Direct", "False")
            NewIni.WertSchreiben("Meteorologie", "C0_Statistic", "False")

            'Raster
            NewIni.WertSchreiben("Raster", "GridH", "4")
            ' The Raster section receives only these two keys.
            NewIni.WertSchreiben("Raster", "GridWidth", "10")

            'Fassadenlärmkarte
            NewIni.WertSchreiben("Building_Noise_Map", "Abstand", "0.5")
            NewIni.WertSchreiben("Building_Noise_Map", "Delta_l", "0")
            NewIni.WertSchreiben("Building_Noise_Map", "Ein_IP_pro_Fassade", "False")
            ' The two height keys share the default 2.8, and the other decimal entries in this
            ' section also use a point.
            NewIni.WertSchreiben("Building_Noise_Map", "hEG", "2.8")
            NewIni.WertSchreiben("Building_Noise_Map", "hOG", "2.8")
            NewIni.WertSchreiben("Building_Noise_Map", "MinL", "2")
            NewIni.WertSchreiben("Building_Noise_Map", "Stockwerke", "True")
            NewIni.WertSchreiben("Building_Noise_Map", "RundenAb", "0.1")
            NewIni.WertSchreiben("Building_Noise_Map", "Runden_Aktiv", "True")
            NewIni.WertSchreiben("Building_Noise_Map", "Addition", "0.0")
            NewIni.WertSchreiben("Building_Noise_Map", "Breite_Farbbalken", "2")

            'Quellenliste
            NewIni.WertSchreiben("InduSourceEditor", "Cd", "0")
            ' This assignment is replaced by the read that follows, which runs whether or not the
            ' file existed.
            _Indu_Cd = 0

        End If

        ' WertLesen gets "0" as its default. Val parses the leading numeric characters and returns
        ' 0 when there are none. CInt then rounds to the nearest integer, with ties to even, and
        ' throws OverflowException for values outside the Integer range. For example, "3.7" gives
        ' 4, "2.5" gives 2 and "abc" gives 0.
        _Indu_Cd = CInt(Val(NewIni.WertLesen("InduSourceEditor", "Cd", "0", 1024)))

    End Sub

    ''' <summary>
    ''' Returns the value captured at construction. Later changes to the ini are not seen until a
    ''' new instance is created.
    ''' </summary>
    Public ReadOnly Property Get_Indu_Cd As Integer
        Get
            Return _Indu_Cd
        End Get
    End Property

End Class
