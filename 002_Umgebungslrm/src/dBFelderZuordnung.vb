' Builds, once per instance, the catalogue of field keys that may be assigned to each kind of map
' object, and pairs every key with a dBErgenzung that holds a descriptive text, a TatukGIS field
' type and two numeric settings. For each kind the constructor fills two members. An ordered
' String array, exposed through a read-only property, gives the display order. A dictionary keyed
' by the same strings gives each key's definition. Most kinds are assembled from a temporary
' Key_Def_Help list, while the air-dispersion source kind is built from three parallel arrays
' matched by index. GetKeysByObjektart then picks the key array for an Objektarten value, and
' falls back to a single empty string for kinds that have no assignable fields.
Imports TatukGIS.NDK

''' <summary>
''' Each object kind uses the same three members: a private String array with the keys in display
''' order, a ReadOnly property that returns that array, and a public dictionary with an Erg suffix
''' that maps each key to its dBErgenzung. The property hands out the field itself, not a copy, so a
''' caller that writes into an element changes what every later caller sees. The dictionaries are
''' writable public fields. Adding or removing an entry there leaves the matching array unchanged,
''' so the two agree only while both are edited together.
''' </summary>
Public Class dBFelderZuordnung

    ''' <summary>
    ''' Set in the constructor to a one-element array holding an empty string. No key list is built
    ''' for this kind, so it has no "&lt;-" entry, unlike every other array here.
    ''' </summary>
    Private _NichtZugeordnet As String()
    Public ReadOnly Property NichtZugeordnet As String()
        Get
            Return _NichtZugeordnet
        End Get
    End Property

    ''' <summary>
    ''' Nothing is ever added to this dictionary, so it stays empty. Looking up the empty key with
    ''' the indexer therefore throws KeyNotFoundException, while TryGetValue returns False.
    ''' </summary>
    Public NichtZugeordnetErg As New Dictionary(Of String, dBErgenzung)
    Private _Gebäude As String()
    Public ReadOnly Property Gebäude As String()
        Get
            Return _Gebäude
        End Get
    End Property

    ''' <summary>
    ''' Receives the 17 Gebäude entries. Its keys equal the elements of _Gebäude, and they are added
    ''' in the same order.
    ''' </summary>
    Public GebäudeErg As New Dictionary(Of String, dBErgenzung)
    Private _Schallschirm As String()
    Public ReadOnly Property Schallschirm As String()
        Get
            Return _Schallschirm
        End Get
    End Property

    ''' <summary>
    ''' Holds the 16 noise-barrier keys. RL_L and RL_R are String entries here, not Float.
    ''' </summary>
    Public SchallschirmErg As New Dictionary(Of String, dBErgenzung)
    Private _Reflektor3D As String()
    Public ReadOnly Property Reflektor3D As String()
        Get
            Return _Reflektor3D
        End Get
    End Property

    ''' <summary>
    ''' Holds ten entries. Unlike most kinds it has no Z1 or Z2 height keys.
    ''' </summary>
    Public Reflektor3DErg As New Dictionary(Of String, dBErgenzung)
    Private _Höhenlinie As String()
    Public ReadOnly Property Höhenlinie As String()
        Get
            Return _Höhenlinie
        End Get
    End Property

    ''' <summary>
    ''' Holds seven entries. Z1_Abs is its only height key.
    ''' </summary>
    Public HöhenlinieErg As New Dictionary(Of String, dBErgenzung)
    Private myBodeneigenschaften As String()
    Public ReadOnly Property Bodeneigenschaften As String()
        Get
            Return myBodeneigenschaften
        End Get
    End Property

    ''' <summary>
    ''' Holds six entries, including the single ground key G.
    ''' </summary>
    Public BodeneigenschaftenErg As New Dictionary(Of String, dBErgenzung)
    Private myNutzung As String()
    Public ReadOnly Property Nutzung As String()
        Get
            Return myNutzung
        End Get
    End Property

    ''' <summary>
    ''' Holds eight entries, including the land-use abbreviation and the day and night limit values.
    ''' </summary>
    Public NutzungErg As New Dictionary(Of String, dBErgenzung)
    Private myBerechnungsgebiet As String()
    Public ReadOnly Property Berechnungsgebiet As String()
        Get
            Return myBerechnungsgebiet
        End Get
    End Property

    ''' <summary>
    ''' Holds five entries, none of them geometric or acoustic.
    ''' </summary>
    Public BerechnungsgebietErg As New Dictionary(Of String, dBErgenzung)
    Private myBewuchs As String()
    Public ReadOnly Property Bewuchs As String()
        Get
            Return myBewuchs
        End Get
    End Property

    ''' <summary>
    ''' Holds seven entries. Z1_Rel is its only height key.
    ''' </summary>
    Public BewuchsErg As New Dictionary(Of String, dBErgenzung)
    Private myBrücke As String()
    Public ReadOnly Property Brücke As String()
        Get
            Return myBrücke
        End Get
    End Property

    ''' <summary>
    ''' Holds ten entries. RL_L is Float here, whereas the noise-barrier dictionary defines the same
    ''' key as String.
    ''' </summary>
    Public BrückeErg As New Dictionary(Of String, dBErgenzung)
    Private myBöschung As String()
    Public ReadOnly Property Böschung As String()
        Get
            Return myBöschung
        End Get
    End Property

    ''' <summary>
    ''' Holds eight entries, with absolute start and end heights only.
    ''' </summary>
    Public BöschungErg As New Dictionary(Of String, dBErgenzung)
    Private myImmissionspunkt As String()
    Public ReadOnly Property Immissionspunkt As String()
        Get
            Return myImmissionspunkt
        End Get
    End Property

    ''' <summary>
    ''' Holds nine entries with relative and absolute heights plus Picture.
    ''' </summary>
    Public ImmissionspunktErg As New Dictionary(Of String, dBErgenzung)
    Private myPunktquelle As String()
    Public ReadOnly Property Punktquelle As String()
        Get
            Return myPunktquelle
        End Get
    End Property

    ''' <summary>
    ''' Holds forty entries. The first key is NR rather than ID, as in every source kind.
    ''' </summary>
    Public PunktquelleErg As New Dictionary(Of String, dBErgenzung)
    Private myLinienquelle As String()
    Public ReadOnly Property Linienquelle As String()
        Get
            Return myLinienquelle
        End Get
    End Property

    ''' <summary>
    ''' Holds forty entries. MEANFREQ here is Float, unlike in the point-source dictionary.
    ''' </summary>
    Public LinienquelleErg As New Dictionary(Of String, dBErgenzung)
    Private myFlächenquelle As String()
    Public ReadOnly Property Flächenquelle As String()
        Get
            Return myFlächenquelle
        End Get
    End Property

    ''' <summary>
    ''' Holds 37 entries. Only Z1 heights are included.
    ''' </summary>
    Public FlächenquelleErg As New Dictionary(Of String, dBErgenzung)
    Private mySenkrechteFlächenquelle As String()
    Public ReadOnly Property SenkrechteFlächenquelle As String()
        Get
            Return mySenkrechteFlächenquelle
        End Get
    End Property

    ''' <summary>
    ''' Holds forty entries. SR comes right after the LW keys, so in the array it sits before the
    ''' Num_Add keys.
    ''' </summary>
    Public SenkrechteFlächenquelleErg As New Dictionary(Of String, dBErgenzung)
    Private myStrasse As String()
    Public ReadOnly Property Strasse As String()
        Get
            Return myStrasse
        End Get
    End Property

    ''' <summary>
    ''' Holds 38 traffic-related entries for roads.
    ''' </summary>
    Public StrasseErg As New Dictionary(Of String, dBErgenzung)
    Private myParkplatz As String()
    Public ReadOnly Property Parkplatz As String()
        Get
            Return myParkplatz
        End Get
    End Property

    ''' <summary>
    ''' Holds 32 entries, including the single-letter keys N and F.
    ''' </summary>
    Public ParkplatzErg As New Dictionary(Of String, dBErgenzung)
    Private mySchiene As String()
    Public ReadOnly Property Schiene As String()
        Get
            Return mySchiene
        End Get
    End Property

    ''' <summary>
    ''' Holds thirty entries. EMIS_ID is declared with 30 as its third argument.
    ''' </summary>
    Public SchieneErg As New Dictionary(Of String, dBErgenzung)
    Private mySchall03_12 As String()
    Public ReadOnly Property Schall03_12 As String()
        Get
            Return mySchall03_12
        End Get
    End Property

    ''' <summary>
    ''' Holds 32 entries. Some keys use the lower-case spelling Lw_.
    ''' </summary>
    Public Schall03_12Erg As New Dictionary(Of String, dBErgenzung)
    Private myAmpel As String()
    Public ReadOnly Property Ampel As String()
        Get
            Return myAmpel
        End Get
    End Property

    ''' <summary>
    ''' Holds six entries. OP_TIME is stored as a String.
    ''' </summary>
    Public AmpelErg As New Dictionary(Of String, dBErgenzung)
    ''' <summary>
    ''' Unlike the other arrays, this one is assigned directly from a literal instead of being sized
    ''' with ReDim from a key list. It also supplies the keys for AUSTAL_Pq_Erg, so its order
    ''' decides which heading and type row each key receives.
    ''' </summary>
    Private myAUSTAL_Pq As String()
    Public ReadOnly Property AUSTAL_Pq As String()
        Get
            Return myAUSTAL_Pq
        End Get
    End Property

    ''' <summary>
    ''' Built in the constructor's last block. Descriptions and numeric values come from two local
    ''' arrays read at the same index as the key.
    ''' </summary>
    Public AUSTAL_Pq_Erg As New Dictionary(Of String, dBErgenzung)
    Private myIsolinien As String()
    Public ReadOnly Property Isolinien As String()
        Get
            Return myIsolinien
        End Get
    End Property

    ''' <summary>
    ''' Holds three entries: ID, VALUE and "&lt;-".
    ''' </summary>
    Public IsolinienErg As New Dictionary(Of String, dBErgenzung)
    Private myHoehenpunkte As String()
    Public ReadOnly Property Hoehenpunkte As String()
        Get
            Return myHoehenpunkte
        End Get
    End Property

    ''' <summary>
    ''' Holds six entries. The height key is spelled Z_Abs, not Z1_Abs.
    ''' </summary>
    Public HoehenpunkteErg As New Dictionary(Of String, dBErgenzung)
    Private myVGrid As String()
    Public ReadOnly Property VGrid As String()
        Get
            Return myVGrid
        End Get
    End Property

    ''' <summary>
    ''' Holds six entries with one relative height.
    ''' </summary>
    Public VGridErg As New Dictionary(Of String, dBErgenzung)
    Private myModul As String()
    Public ReadOnly Property Modul As String()
        Get
            Return myModul
        End Get
    End Property

    ''' <summary>
    ''' Holds seven entries. It has no VALUES_3D key.
    ''' </summary>
    Public ModulErg As New Dictionary(Of String, dBErgenzung)
    Private myMesspunkte As String()
    Public ReadOnly Property Messpunkte As String()
        Get
            Return myMesspunkte
        End Get
    End Property

    ''' <summary>
    ''' The name is singular while the property is Messpunkte. The dictionary holds five entries and
    ''' has no STATUS key.
    ''' </summary>
    Public MesspunktErg As New Dictionary(Of String, dBErgenzung)

    ''' <summary>
    ''' Runs a fixed sequence of blocks. Each block starts a new Keylist, adds Key_Def_Help pairs,
    ''' sizes its array from the list count, and copies every key into both the array and the Erg
    ''' dictionary. Dictionary.Add throws ArgumentException when a key already exists, so a key
    ''' listed twice in one block stops construction. The same key in different blocks is harmless
    ''' because each block writes to its own dictionary. Keys use the default case-sensitive string
    ''' comparison, so LW_D and Lw_D are different keys.
    ''' </summary>
    Public Sub New()

        ' One write index is shared by all copy loops. Each block sets it back to 0, because after
        ' a loop it still holds the previous block's count. For example, it is 17 after the
        ' Gebäude loop. Without the reset, the next loop would write past the end of its freshly
        ' sized array and throw IndexOutOfRangeException.
        Dim Zeile As Integer = 0
        ' Reassigned with New at the start of every block. If a block kept adding to the previous
        ' list, common keys such as ID or NAME would appear twice in that list. The dictionary Add
        ' in the copy loop would then throw on the repeat.
        Dim Keylist As List(Of Key_Def_Help)

        'Bis Objekt Gelände oder Nicht Zugeordnet sind immer in der Pos. 0 zu verwenden
        'Nicht Zugeordnet
        _NichtZugeordnet = {""}

        'Objekt Gebäude
        Keylist = New List(Of Key_Def_Help)
        ' Every Key_Def_Help pairs the key stored in the data table with a dBErgenzung. Throughout
        ' the Key_Def_Help blocks, String entries pass a nonzero third argument (255, 18, 16, 6 or
        ' 30) and 0 as the fourth. Float entries always pass 0 and 1.
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Street_No", New dBErgenzung("Haus-Nr.", TGIS_FieldType.String, 255, 0)))
        ' Buildings carry both a relative and an absolute height. USE_POINT_Z, two lines below,
        ' chooses between the database height and the vertex height; the meaning of its values
        ' lives only in its description text.
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Höhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Höhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DELTA_Z", New dBErgenzung("Vertikale Ausdehnung des Gebäudes", TGIS_FieldType.Float, 0, 1)))
        ' Flag-like settings such as USE_POINT_Z and STATUS are declared Float, not String. Code
        ' reading them therefore gets numeric values, and the allowed codes exist only in the
        ' description text, with nothing here checking them.
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("RL", New dBErgenzung("Refl.-Verlust", TGIS_FieldType.Float, 0, 1)))
        ' GLK is a String entry with 18 as its third argument, even though its text describes a
        ' yes or no choice. It is the only String in this block that does not use 255.
        Keylist.Add(New Key_Def_Help("GLK", New dBErgenzung("Gebäudelärmkarte rechnen j/n", TGIS_FieldType.String, 18, 0)))
        Keylist.Add(New Key_Def_Help("min_l", New dBErgenzung("Mindestlänge der Fassade", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("hEG", New dBErgenzung("Höhe Erdgeschoss", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("hOG", New dBErgenzung("Höhe Obergeschoss", TGIS_FieldType.Float, 0, 1)))
        ' Several images may be separated by semicolons. This description text is repeated in
        ' every block that has a Picture key, except Messpunkt.
        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("EZ", New dBErgenzung("Einwohnerzahl pro Gebäude", TGIS_FieldType.Float, 0, 1)))
        ' Only the building STATUS text adds the value 1 for an inner courtyard. Source kinds use
        ' 1 for "peak level only", and the remaining kinds describe only 0 and -1.
        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv; 1=Innenhof vgl. ISO 17534", TGIS_FieldType.Float, 0, 1)))

        ' VALUES_3D carries 3D display properties as free text, such as a colour assignment. It
        ' appears in every Key_Def_Help block except Isolinien, Modul and Messpunkt.
        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        ' The "<-" entry closes the key list of every kind except the empty NichtZugeordnet one,
        ' so it is always the last array element. Here its third argument is 255, while the later
        ' blocks use 6 or 16.
        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 255, 0)))

        ' Keylist holds 17 entries here, so ReDim _Gebäude(16) creates indices 0 to 16. The bound
        ' is Count - 1 because ReDim takes the upper index, not the length. An empty list would
        ' give ReDim(-1), which in Visual Basic creates an empty array, and the loop below would
        ' then do nothing.
        ReDim _Gebäude(Keylist.Count - 1)
        Zeile = 0

        ' Writes each key to the dictionary and to the array at the same position, so _Gebäude(i)
        ' is always a key of GebäudeErg. The dictionary Add runs first, so on a duplicate key the
        ' exception is thrown before the array slot is filled.
        For Each it As Key_Def_Help In Keylist
            GebäudeErg.Add(it.Key, it.dB_F_Def)
            _Gebäude(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Schallschirme
        Keylist = New List(Of Key_Def_Help)
        ' Noise barriers have start and end heights (Z1 and Z2), each relative and absolute, plus
        ' three crown settings. Sixteen keys in total.
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Anfangshöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Rel", New dBErgenzung("Endhöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Anfangshöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Abs", New dBErgenzung("Endhöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        ' RL_L and RL_R are String entries of width 255, not Float. As their texts say, they
        ' accept either one dB value or semicolon-separated octave absorption values. A caller
        ' must therefore not assume numeric content.
        Keylist.Add(New Key_Def_Help("RL_L", New dBErgenzung("Absorption links in dB, oder Spektral als Alpha (Oktavwerte mit Semikolon getrennt)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("RL_R", New dBErgenzung("Absorption rechts in dB, oder Spektral als Alpha (Oktavwerte mit Semikolon getrennt)", TGIS_FieldType.String, 255, 0)))
        ' Crown_Type is a Float whose text lists the codes 0 to 3. Crown_Vert and Crown_Hor below
        ' give the distances. No code here restricts the value range.
        Keylist.Add(New Key_Def_Help("Crown_Type", New dBErgenzung("0 = aus, 1 = rechts, 2 = links, 3 = T-Stück ", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Crown_Vert", New dBErgenzung("Vertikaler Abstand", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Crown_Hor", New dBErgenzung("Horizontaler Abstand", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        ' From this block on, the "<-" entry carries 6 as its third argument instead of the 255
        ' used for buildings.
        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Sixteen entries, so the array spans indices 0 to 15. Zeile still holds 17 from the
        ' building loop until the next line resets it.
        ReDim _Schallschirm(Keylist.Count - 1)
        Zeile = 0
        ' Same copy pattern as for buildings. The array index and the dictionary stay aligned
        ' because both are written in a single pass over Keylist.
        For Each it As Key_Def_Help In Keylist
            SchallschirmErg.Add(it.Key, it.dB_F_Def)
            _Schallschirm(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Reflektor3D
        Keylist = New List(Of Key_Def_Help)
        ' The 3D reflector has no Z1 or Z2 height keys. Z_IS_ABS chooses relative or absolute
        ' vertex heights, and AS_BUILDING chooses whether it counts as a building; both are Float
        ' 0/1 codes.
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z_IS_ABS", New dBErgenzung("0 = Relative Stützpunkthöhe  (Default), 1 = Absolute Stützpunkthöhe", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("AS_BUILDING", New dBErgenzung("0 = Nur Reflektor  (Default), 1 = Als Gebäude", TGIS_FieldType.Float, 0, 1)))
        ' Absorption is split into top and bottom values, RL_TOP and RL_DOWN. Both are plain
        ' Float, not the String form used for the noise-barrier sides.
        Keylist.Add(New Key_Def_Help("RL_TOP", New dBErgenzung("Absorption oben in dB", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("RL_DOWN", New dBErgenzung("Absorption unten in dB", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Ten keys give ReDim _Reflektor3D(9). Zeile is 16 from the barrier loop until the reset
        ' that follows.
        ReDim _Reflektor3D(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            Reflektor3DErg.Add(it.Key, it.dB_F_Def)
            _Reflektor3D(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Höhenlinie
        Keylist = New List(Of Key_Def_Help)
        ' Contour lines carry only the absolute height Z1_Abs, plus ID, NAME, USE_POINT_Z, STATUS,
        ' VALUES_3D and "<-". Seven entries.
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Höhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Seven entries, so indices run from 0 to 6.
        ReDim _Höhenlinie(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            HöhenlinieErg.Add(it.Key, it.dB_F_Def)
            _Höhenlinie(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Bodeneigenschaften
        Keylist = New List(Of Key_Def_Help)
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        ' NAME gets 18 as its third argument here. In every other block NAME uses 255.
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 18, 0)))
        ' G is one Float that holds either a ground factor between 0 and 1, or the code 2 for
        ' water surfaces described in its text. The range exists only in that text.
        Keylist.Add(New Key_Def_Help("G", New dBErgenzung("Bodeneigenschaften (0-1), 2 = Wasserfläche (nur Schall03 [12])", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Six entries give ReDim myBodeneigenschaften(5).
        ReDim myBodeneigenschaften(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            BodeneigenschaftenErg.Add(it.Key, it.dB_F_Def)
            myBodeneigenschaften(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Nutzung
        Keylist = New List(Of Key_Def_Help)
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        ' Use is a String of width 18 that takes a land-use abbreviation from the list in its
        ' text. The limit values IRW_D and IRW_N for day and night are separate Float keys.
        Keylist.Add(New Key_Def_Help("Use", New dBErgenzung("Nutzung: WR, WA, MI, MD, MK, MU, GE, GI", TGIS_FieldType.String, 18, 0)))
        Keylist.Add(New Key_Def_Help("IRW_D", New dBErgenzung("Immissionsrichtwert Tag", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("IRW_N", New dBErgenzung("Immissionsrichtwert Nacht", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Eight entries, so the array spans indices 0 to 7.
        ReDim myNutzung(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            NutzungErg.Add(it.Key, it.dB_F_Def)
            myNutzung(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Berechnungsgebiet
        Keylist = New List(Of Key_Def_Help)
        ' The calculation-area kind has only identification, STATUS, VALUES_3D and "<-". Five
        ' keys, none of them geometric.
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Five entries give ReDim myBerechnungsgebiet(4).
        ReDim myBerechnungsgebiet(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            BerechnungsgebietErg.Add(it.Key, it.dB_F_Def)
            myBerechnungsgebiet(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Bewuchs
        Keylist = New List(Of Key_Def_Help)
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        ' Vegetation has a relative height only, yet still offers USE_POINT_Z to take heights from
        ' the vertices instead.
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Höhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Seven entries, so indices run from 0 to 6.
        ReDim myBewuchs(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            BewuchsErg.Add(it.Key, it.dB_F_Def)
            myBewuchs(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Brücke
        Keylist = New List(Of Key_Def_Help)
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Höhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Höhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        ' RL_L is Float here, while the noise-barrier block defines the same key as String. The
        ' type of a key must always be read from the dictionary of the object kind at hand, never
        ' inferred from another kind.
        Keylist.Add(New Key_Def_Help("RL_L", New dBErgenzung("Absorption links in dB", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Ten entries give ReDim myBrücke(9).
        ReDim myBrücke(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            BrückeErg.Add(it.Key, it.dB_F_Def)
            myBrücke(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Böschung
        Keylist = New List(Of Key_Def_Help)
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        ' Embankments carry absolute start and end heights (Z1_Abs, Z2_Abs) and no relative ones.
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Höhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Abs", New dBErgenzung("Endhöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Eight entries, so the array spans indices 0 to 7.
        ReDim myBöschung(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            BöschungErg.Add(it.Key, it.dB_F_Def)
            myBöschung(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Immissionspunkt
        Keylist = New List(Of Key_Def_Help)
        ' Receiver points combine relative and absolute heights with a Picture key. Nine keys in
        ' total.
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Höhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Höhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Nine entries give ReDim myImmissionspunkt(8).
        ReDim myImmissionspunkt(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            ImmissionspunktErg.Add(it.Key, it.dB_F_Def)
            myImmissionspunkt(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Punktquelle
        Keylist = New List(Of Key_Def_Help)

        ' Source kinds start with NR instead of ID. A lookup of ID in any source dictionary
        ' therefore finds nothing.
        Keylist.Add(New Key_Def_Help("NR", New dBErgenzung("Nr.", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("GROUP", New dBErgenzung("Quellen-Gruppe", TGIS_FieldType.String, 255, 0)))
        ' SOURCE_TYP is a String even though its text lists numeric codes, so the codes arrive as
        ' text.
        Keylist.Add(New Key_Def_Help("SOURCE_TYP", New dBErgenzung("Quellen-Art: 0 = freie Punktquelle, 2 = Punktquelle über Dach", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Anfangshöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Anfangshöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        ' EMI_TYPE means something different in each kind. Point, line and area sources use 1 or 2
        ' for centre frequency or spectrum. Roads use 1 to 3. Parking and rail each use 1 or 2
        ' with their own meanings. Schall03_12 uses 0 or 1.
        Keylist.Add(New Key_Def_Help("EMI_TYPE", New dBErgenzung("1 = Mittenfrequenz, 2 = Spektrum", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("KO_W", New dBErgenzung("Zuschlag K_Omega Wand", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("K_T", New dBErgenzung("Zuschlag Einzelton", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("K_I", New dBErgenzung("Zuschlag Impuls", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Cd", New dBErgenzung("Diffusionsterm Cd (0,3,5,6)", TGIS_FieldType.Float, 0, 1)))
        ' Sound power is split into day, evening and night keys. The Num_Add and NUMBER keys that
        ' follow use the same three-period split.
        Keylist.Add(New Key_Def_Help("LW_D", New dBErgenzung("LW Day", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_E", New dBErgenzung("LW Evening", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_N", New dBErgenzung("LW Night", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_D", New dBErgenzung("Numerische Addition Tag", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_E", New dBErgenzung("Numerische Addition Abend", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_N", New dBErgenzung("Numerische Addition Nacht", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DISTANCE", New dBErgenzung("Bezugsabstand", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NR_AREA", New dBErgenzung("Anzahl oder Messfläche", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_D", New dBErgenzung("Anzahl Tag", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_E", New dBErgenzung("Anzahl Abend", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_N", New dBErgenzung("Anzahl Nacht", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SR", New dBErgenzung("Minderung in dB(A)", TGIS_FieldType.Float, 0, 1)))

        ' USE_TE chooses between continuous operation and the exposure times TE_D, TE_E and TE_N.
        ' According to the texts, those times are given in minutes.
        Keylist.Add(New Key_Def_Help("USE_TE", New dBErgenzung("Verwende Einwirkzeiten: 0=Kontinuirlicher Betrieb, 1=Eingegebene Einwirkzeiten (TE_D, TE_E, TE_N)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_D", New dBErgenzung("Einw.-T. Day (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_E", New dBErgenzung("Einw.-T. Evening (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_N", New dBErgenzung("Einw.-T. Night (min)", TGIS_FieldType.Float, 0, 1)))
        ' MEANFREQ is a String of width 16 in this block but a Float in the line, area and
        ' vertical-area source blocks. Code that writes this field must take its type from
        ' PunktquelleErg, not assume one type for all sources.
        Keylist.Add(New Key_Def_Help("MEANFREQ", New dBErgenzung("Hauptfrequenz", TGIS_FieldType.String, 16, 0)))
        Keylist.Add(New Key_Def_Help("SPECT_ID", New dBErgenzung("Unique Spectrum-dBase-ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("R_ID", New dBErgenzung("Unique R-ID", TGIS_FieldType.String, 255, 0)))
        ' Directivity is a String of width 16 and exists only for point sources. OFFSET_AXIS on
        ' the next line gives its rotation from north as a Float.
        Keylist.Add(New Key_Def_Help("Directivity", New dBErgenzung("Richtwirkung dBase-ID", TGIS_FieldType.String, 16, 0)))
        Keylist.Add(New Key_Def_Help("OFFSET_AXIS", New dBErgenzung("Offset-Winkel der Richtwirkung von der Nordachse", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("TRANSP_ID", New dBErgenzung("TransponderID", TGIS_FieldType.String, 255, 0)))
        ' The UID text asks for alphanumeric content. Nothing in this class checks it.
        Keylist.Add(New Key_Def_Help("UID", New dBErgenzung("Unique ID (must be alphanumeric)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv; 1= Nur Spitzenpegel", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))
        ' INFO appears only in the source, road, parking and rail blocks, and always directly
        ' before "<-".
        Keylist.Add(New Key_Def_Help("INFO", New dBErgenzung("INFO", TGIS_FieldType.String, 255, 0)))

        ' Point, line, area, vertical-area, road and parking sources give the "<-" entry 16 as its
        ' third argument. Rail and Schall03_12 keep 6.
        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 16, 0)))

        ' Forty entries give ReDim myPunktquelle(39), so "<-" lands at index 39.
        ReDim myPunktquelle(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            PunktquelleErg.Add(it.Key, it.dB_F_Def)
            myPunktquelle(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Linienquelle
        Keylist = New List(Of Key_Def_Help)
        ' Same layout as point sources, but without SOURCE_TYP, Directivity or OFFSET_AXIS, and
        ' with Z2 end heights and a speed V. Cd moves near the end, which changes the array order
        ' but not dictionary lookups.
        Keylist.Add(New Key_Def_Help("NR", New dBErgenzung("Nr.", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("GROUP", New dBErgenzung("Quellen-Gruppe", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Anfangshöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Rel", New dBErgenzung("Endhöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Anfangshöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Abs", New dBErgenzung("Endhöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("EMI_TYPE", New dBErgenzung("1 = Mittenfrequenz, 2 = Spektrum", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("KO_W", New dBErgenzung("Zuschlag K_Omega Wand", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("K_T", New dBErgenzung("Zuschlag Einzelton", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("K_I", New dBErgenzung("Zuschlag Impuls", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_D", New dBErgenzung("LW Day", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_E", New dBErgenzung("LW Evening", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_N", New dBErgenzung("LW Night", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_D", New dBErgenzung("Numerische Addition Tag", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_E", New dBErgenzung("Numerische Addition Abend", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_N", New dBErgenzung("Numerische Addition Nacht", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DISTANCE", New dBErgenzung("Bezugsabstand", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NR_AREA", New dBErgenzung("Anzahl oder Messfläche", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_D", New dBErgenzung("Anzahl Tag", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_E", New dBErgenzung("Anzahl Abend", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_N", New dBErgenzung("Anzahl Nacht", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SR", New dBErgenzung("Minderung in dB(A)", TGIS_FieldType.Float, 0, 1)))
        ' V is a speed in km/h. Among the source kinds only line sources have it.
        Keylist.Add(New Key_Def_Help("V", New dBErgenzung("Geschwindigkeit (km/h)", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("USE_TE", New dBErgenzung("Verwende Einwirkzeiten: 0=Kontinuirlicher Betrieb, 1=Eingegebene Einwirkzeiten (TE_D, TE_E, TE_N)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_D", New dBErgenzung("Einw.-T. Day (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_E", New dBErgenzung("Einw.-T. Evening (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_N", New dBErgenzung("Einw.-T. Night (min)", TGIS_FieldType.Float, 0, 1)))
        ' MEANFREQ is Float here, unlike the String entry for point sources.
        Keylist.Add(New Key_Def_Help("MEANFREQ", New dBErgenzung("Hauptfrequenz", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SPECT_ID", New dBErgenzung("Unique Spectrum-dBase-ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("R_ID", New dBErgenzung("Unique R-ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Cd", New dBErgenzung("Diffusionsterm Cd (0,3,5,6)", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("TRANSP_ID", New dBErgenzung("TransponderID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("UID", New dBErgenzung("Unique ID (must be alphanumeric)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv; 1= Nur Spitzenpegel", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("INFO", New dBErgenzung("INFO", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 16, 0)))

        ' Forty entries, so indices run from 0 to 39.
        ReDim myLinienquelle(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            LinienquelleErg.Add(it.Key, it.dB_F_Def)
            myLinienquelle(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Flächenquelle
        Keylist = New List(Of Key_Def_Help)
        ' Area sources keep only Z1 heights and have none of SOURCE_TYP, Directivity, OFFSET_AXIS
        ' or V. Thirty-seven keys.
        Keylist.Add(New Key_Def_Help("NR", New dBErgenzung("Nr.", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("GROUP", New dBErgenzung("Quellen-Gruppe", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Anfangshöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Anfangshöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("EMI_TYPE", New dBErgenzung("1 = Mittenfrequenz, 2 = Spektrum", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("KO_W", New dBErgenzung("Zuschlag K_Omega Wand", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("K_T", New dBErgenzung("Zuschlag Einzelton", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("K_I", New dBErgenzung("Zuschlag Impuls", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Cd", New dBErgenzung("Diffusionsterm Cd (0,3,5,6)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_D", New dBErgenzung("LW Day", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_E", New dBErgenzung("LW Evening", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_N", New dBErgenzung("LW Night", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_D", New dBErgenzung("Numerische Addition Tag", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_E", New dBErgenzung("Numerische Addition Abend", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_N", New dBErgenzung("Numerische Addition Nacht", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DISTANCE", New dBErgenzung("Bezugsabstand", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NR_AREA", New dBErgenzung("Anzahl oder Messfläche", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_D", New dBErgenzung("Anzahl Tag", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_E", New dBErgenzung("Anzahl Abend", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_N", New dBErgenzung("Anzahl Nacht", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SR", New dBErgenzung("Minderung in dB(A)", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("USE_TE", New dBErgenzung("Verwende Einwirkzeiten: 0=Kontinuirlicher Betrieb, 1=Eingegebene Einwirkzeiten (TE_D, TE_E, TE_N)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_D", New dBErgenzung("Einw.-T. Day (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_E", New dBErgenzung("Einw.-T. Evening (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_N", New dBErgenzung("Einw.-T. Night (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("MEANFREQ", New dBErgenzung("Hauptfrequenz", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SPECT_ID", New dBErgenzung("Unique Spectrum-dBase-ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("R_ID", New dBErgenzung("Unique R-ID", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("TRANSP_ID", New dBErgenzung("TransponderID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("UID", New dBErgenzung("Unique ID (must be alphanumeric)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv; 1= Nur Spitzenpegel", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("INFO", New dBErgenzung("INFO", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 16, 0)))

        ' Thirty-seven entries give ReDim myFlächenquelle(36).
        ReDim myFlächenquelle(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            FlächenquelleErg.Add(it.Key, it.dB_F_Def)
            myFlächenquelle(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt senkrechte Flächenquelle
        Keylist = New List(Of Key_Def_Help)
        ' Vertical area sources bring back SOURCE_TYP, whose text marks it as currently unused,
        ' and carry both Z1 and Z2 heights.
        Keylist.Add(New Key_Def_Help("NR", New dBErgenzung("Nr.", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("GROUP", New dBErgenzung("Quellen-Gruppe", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("SOURCE_TYP", New dBErgenzung("Quellen-Art. (wird zurzeit nicht verwendet)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Anfangshöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Rel", New dBErgenzung("Endhöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Anfangshöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Abs", New dBErgenzung("Endhöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("EMI_TYPE", New dBErgenzung("1 = Mittenfrequenz, 2 = Spektrum", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("KO_W", New dBErgenzung("Zuschlag K_Omega Wand", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("K_T", New dBErgenzung("Zuschlag Einzelton", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("K_I", New dBErgenzung("Zuschlag Impuls", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Cd", New dBErgenzung("Diffusionsterm Cd (0,3,5,6)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_D", New dBErgenzung("LW Day", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_E", New dBErgenzung("LW Evening", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LW_N", New dBErgenzung("LW Night", TGIS_FieldType.Float, 0, 1)))
        ' SR follows the LW keys directly in this block. In the other source blocks it comes after
        ' NUMBER_N, so the array positions differ between kinds.
        Keylist.Add(New Key_Def_Help("SR", New dBErgenzung("Minderung in dB(A)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_D", New dBErgenzung("Numerische Addition Tag", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_E", New dBErgenzung("Numerische Addition Abend", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Num_Add_N", New dBErgenzung("Numerische Addition Nacht", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DISTANCE", New dBErgenzung("Bezugsabstand", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NR_AREA", New dBErgenzung("Anzahl oder Messfläche", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_D", New dBErgenzung("Anzahl Tag", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_E", New dBErgenzung("Anzahl Abend", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("NUMBER_N", New dBErgenzung("Anzahl Nacht", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("USE_TE", New dBErgenzung("Verwende Einwirkzeiten: 0=Kontinuirlicher Betrieb, 1=Eingegebene Einwirkzeiten (TE_D, TE_E, TE_N)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_D", New dBErgenzung("Einw.-T. Day (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_E", New dBErgenzung("Einw.-T. Evening (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_N", New dBErgenzung("Einw.-T. Night (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("MEANFREQ", New dBErgenzung("Hauptfrequenz", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SPECT_ID", New dBErgenzung("Unique Spectrum-dBase-ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("R_ID", New dBErgenzung("Unique R-ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("TRANSP_ID", New dBErgenzung("TransponderID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("UID", New dBErgenzung("Unique ID (must be alphanumeric)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv; 1= Nur Spitzenpegel", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("INFO", New dBErgenzung("INFO", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 16, 0)))

        ' Forty entries, so indices run from 0 to 39.
        ReDim mySenkrechteFlächenquelle(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            SenkrechteFlächenquelleErg.Add(it.Key, it.dB_F_Def)
            mySenkrechteFlächenquelle(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Strasse
        Keylist = New List(Of Key_Def_Help)
        ' Road keys describe traffic. EMI_TYPE chooses a direct LmE, a DTV value, or hourly
        ' volumes M with heavy-vehicle shares P. All the matching inputs (LME_*, DTV, M_*, P_*,
        ' V_*) sit in this single list.
        Keylist.Add(New Key_Def_Help("NR", New dBErgenzung("Nr.", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("GROUP", New dBErgenzung("Quellen-Gruppe", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Anfangshöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Rel", New dBErgenzung("Endhöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Anfangshöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Abs", New dBErgenzung("Endhöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SCS", New dBErgenzung("Abstand der äußeren Fahrspuren", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("EMI_TYPE", New dBErgenzung("1 = Lme direkt, 2 = DTV, 3 = M,p", TGIS_FieldType.Float, 0, 1)))
        ' D_E_N is a String of width 16 in the road, parking and rail blocks, although its text
        ' describes whether the evening period is considered.
        Keylist.Add(New Key_Def_Help("D_E_N", New dBErgenzung("Zeitbereich Abend wird berücksichtigt", TGIS_FieldType.String, 16, 0)))
        Keylist.Add(New Key_Def_Help("LME_D", New dBErgenzung("LmE Day", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LME_E", New dBErgenzung("LmE Evening", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LME_N", New dBErgenzung("LmE Night", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SR", New dBErgenzung("Minderung in dB(A)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DTV", New dBErgenzung("DTV", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("ROAD_TYPE", New dBErgenzung("Straßen-Typ", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("M_D", New dBErgenzung("Stündliche Verkehrsmenge tag", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("M_E", New dBErgenzung("Stündliche Verkehrsmenge abends", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("M_N", New dBErgenzung("Stündliche Verkehrsmenge nachts", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("P_D", New dBErgenzung("LKW-Anteil tags", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("P_E", New dBErgenzung("LKW-Anteil abends", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("P_N", New dBErgenzung("LKW-Anteil nachts", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("V_PKW", New dBErgenzung("V PKW (km/h)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("V_LKW", New dBErgenzung("V LKW (km/h)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("V_PKW_N", New dBErgenzung("V PKW nachts (km/h)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("V_LKW_N", New dBErgenzung("V LKW nachts (km/h)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DSTRO_TYPE", New dBErgenzung("Typ der Straßenoberfläche", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DSTRO", New dBErgenzung("Zuschlag Straßenoberfläche", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SLOPE_VALUE", New dBErgenzung("Steigung (%)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DREFL", New dBErgenzung("Mehrfachreflexionszuschlag (dB)", TGIS_FieldType.Float, 0, 1)))
        ' TRAFFIC_F, DREFL and SLOPE_VALUE are plain Float corrections. Roads have a UID but no
        ' TRANSP_ID, unlike point, line and area sources.
        Keylist.Add(New Key_Def_Help("TRAFFIC_F", New dBErgenzung("Vekehrsfluss", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("UID", New dBErgenzung("Unique ID (must be alphanumeric)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv; 1= Nur Spitzenpegel", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("INFO", New dBErgenzung("INFO", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 16, 0)))

        ' Thirty-eight entries give ReDim myStrasse(37).
        ReDim myStrasse(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            StrasseErg.Add(it.Key, it.dB_F_Def)
            myStrasse(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Parkplatz
        Keylist = New List(Of Key_Def_Help)
        ' Parking lots combine a calculation method (CALC_TYPE), a public or private TYPE, and
        ' period-wise vehicle movements M_D, M_E and M_N. P_TYPE and DP give the lot type and its
        ' surcharge.
        Keylist.Add(New Key_Def_Help("NR", New dBErgenzung("Nr.", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("GROUP", New dBErgenzung("Quellen-Gruppe", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Anfangshöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Anfangshöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("EMI_TYPE", New dBErgenzung("1 = Lme direkt, 2 = Lme berechnen", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("CALC_TYPE", New dBErgenzung("1 = Rls 90, 2 = Study of Parking Lots No.6 (2007)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TYPE", New dBErgenzung("1 = Public (RLS), 2 = Private (Industry)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("D_E_N", New dBErgenzung("Zeitbereich Abend wird berücksichtigt", TGIS_FieldType.String, 16, 0)))
        Keylist.Add(New Key_Def_Help("LME_D", New dBErgenzung("LmE Day", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LME_E", New dBErgenzung("LmE Evening", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LME_N", New dBErgenzung("LmE Night", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SR", New dBErgenzung("Minderung in dB(A)", TGIS_FieldType.Float, 0, 1)))
        ' The single-letter keys N and F are stored as written. F also appears in the AUSTAL list,
        ' but the two live in different dictionaries and cannot collide.
        Keylist.Add(New Key_Def_Help("N", New dBErgenzung("Anzahl Stellplätze bzw. Bezugsgröße (z.B. Anzahl der Stellplätze)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("M_D", New dBErgenzung("Fahrbewegungen /h: tags", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("M_E", New dBErgenzung("Fahrbewegungen /h: abends", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("M_N", New dBErgenzung("Fahrbewegungen /h: nachts", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("P_TYPE", New dBErgenzung("Parkplatzart abhängig von der Berechnungsart", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DP", New dBErgenzung("Zuschlag Parkplatzart", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("F", New dBErgenzung("Stellplätze je Einheit der Bezugsgröße (s. 8.2.1 Studie - z.B. 1 bei P+R)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("KStrO", New dBErgenzung("Zuschlag Oberfläche", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_TE", New dBErgenzung("Verwende Einwirkzeiten: 0=Kontinuirlicher Betrieb, 1=Eingegebene Einwirkzeiten (TE_D, TE_E, TE_N)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_D", New dBErgenzung("Einw.-T. Day (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_E", New dBErgenzung("Einw.-T. Evening (min)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("TE_N", New dBErgenzung("Einw.-T. Night (min)", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("UID", New dBErgenzung("Unique ID (must be alphanumeric)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv; 1= Nur Spitzenpegel", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("INFO", New dBErgenzung("INFO", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 16, 0)))

        ' Thirty-two entries, so indices run from 0 to 31.
        ReDim myParkplatz(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            ParkplatzErg.Add(it.Key, it.dB_F_Def)
            myParkplatz(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Schiene
        Keylist = New List(Of Key_Def_Help)
        ' Rail sources have direct LmE values per period, separate aerodynamic levels LMEAe_*, and
        ' several correction keys (CORR_*, DR2K, BONUS), all Float.
        Keylist.Add(New Key_Def_Help("NR", New dBErgenzung("Nr.", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("GROUP", New dBErgenzung("Quellen-Gruppe", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Anfangshöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Rel", New dBErgenzung("Endhöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Anfangshöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Abs", New dBErgenzung("Endhöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("EMI_TYPE", New dBErgenzung("1 = Lme direkt, 2 = Eingabe von Zugdaten", TGIS_FieldType.Float, 0, 1)))
        ' EMIS_ID is the only entry anywhere in this class with 30 as its third argument.
        Keylist.Add(New Key_Def_Help("EMIS_ID", New dBErgenzung("ID auf Zugdatenbank. Ausgewertet wenn EMI_TYPE = 2", TGIS_FieldType.String, 30, 0)))
        Keylist.Add(New Key_Def_Help("D_E_N", New dBErgenzung("Zeitbereich Abend wird berücksichtigt", TGIS_FieldType.String, 16, 0)))
        Keylist.Add(New Key_Def_Help("LME_D", New dBErgenzung("LmE Day", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LME_E", New dBErgenzung("LmE Evening", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LME_N", New dBErgenzung("LmE Night", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("SR", New dBErgenzung("Minderung in dB(A)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LMEAe_D", New dBErgenzung("LmEAe Day (aerodyn. Geräusche)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LMEAe_E", New dBErgenzung("LmEAe Evening (aerodyn. Geräusche)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("LMEAe_N", New dBErgenzung("LmEAe Night (aerodyn. Geräusche)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("CORR_CU", New dBErgenzung("Zuschlag Radius", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("CORR_BA", New dBErgenzung("Zuschlag Fahrbahn", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("CORR_CR", New dBErgenzung("Zuschlag Bahnübergang", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("CORR_BR", New dBErgenzung("Zuschlag Brücke", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("DR2K", New dBErgenzung("Zuschlag Mehrfachreflexion", TGIS_FieldType.Float, 0, 1)))
        ' BONUS uses 0 for no bonus and a positive value for a dB bonus, as its text says. The
        ' value is stored as a Float.
        Keylist.Add(New Key_Def_Help("BONUS", New dBErgenzung("Schienenbonus: 0=kein Bonus, >0=%dB Bonus", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("UID", New dBErgenzung("Unique ID (must be alphanumeric)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv; 1= Nur Spitzenpegel", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("INFO", New dBErgenzung("INFO", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Thirty entries give ReDim mySchiene(29).
        ReDim mySchiene(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            SchieneErg.Add(it.Key, it.dB_F_Def)
            mySchiene(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Schien_03_2012
        Keylist = New List(Of Key_Def_Help)
        ' This second rail kind shares NR, NAME, GROUP and the height keys with Schiene, but
        ' otherwise uses its own key set.
        Keylist.Add(New Key_Def_Help("NR", New dBErgenzung("Nr.", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("GROUP", New dBErgenzung("Quellen-Gruppe", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Anfangshöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Rel", New dBErgenzung("Endhöhe rel.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z1_Abs", New dBErgenzung("Anfangshöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Z2_Abs", New dBErgenzung("Endhöhe abs.", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("EMI_TYPE", New dBErgenzung("0 = Zug, 1 = Straßenbahn", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("EMIS_ID", New dBErgenzung("ID auf Zugdatenbank. Ausgewertet wenn EMI_TYPE = 2", TGIS_FieldType.String, 30, 0)))
        ' Lw_D, Lw_N and the Lw_*_0/4/5 keys use a lower-case w, unlike LW_D in the source blocks.
        ' Dictionary keys are case-sensitive, so callers must use exactly this spelling for this
        ' kind.
        Keylist.Add(New Key_Def_Help("Lw_D", New dBErgenzung("Lw' Day (Tag) pro Meter", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Lw_N", New dBErgenzung("Lw' Night (Nacht) pro Meter", TGIS_FieldType.Float, 0, 1)))
        ' Octave-band levels for each source height (0, 4 and 5 m) are stored as
        ' semicolon-separated String values. The single-number Lw_D and Lw_N above are Float.
        Keylist.Add(New Key_Def_Help("Lw_D_0", New dBErgenzung("Lw' (Tag) pro Meter, Quellenhöhe 0 m, die Oktavpegel sind mit Semikolon getrennt", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Lw_D_4", New dBErgenzung("Lw' (Tag) pro Meter, Quellenhöhe 4 m, die Oktavpegel sind mit Semikolon getrennt", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Lw_D_5", New dBErgenzung("Lw' (Tag) pro Meter, Quellenhöhe 5 m, die Oktavpegel sind mit Semikolon getrennt", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Lw_N_0", New dBErgenzung("Lw' (Nacht) pro Meter, Quellenhöhe 0 m, die Oktavpegel sind mit Semikolon getrennt", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Lw_N_4", New dBErgenzung("Lw' (Nacht) pro Meter, Quellenhöhe 4 m, die Oktavpegel sind mit Semikolon getrennt", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Lw_N_5", New dBErgenzung("Lw' (Nacht) pro Meter, Quellenhöhe 5 m, die Oktavpegel sind mit Semikolon getrennt", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("SR", New dBErgenzung("Minderung in dB(A)", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("CORR_c1", New dBErgenzung("Pegelkorrekturen c1 für Fahrbahnarten (Tabelle 7)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("CORR_c2", New dBErgenzung("Sachallminderung am Gleis, Pegelkorrekturen c2 (Tabelle 8)", TGIS_FieldType.String, 255, 0)))
        ' CORR_BR is a String here, while the Schiene block defines it as Float. CORR_c1 and
        ' CORR_c2 are also String entries.
        Keylist.Add(New Key_Def_Help("CORR_BR", New dBErgenzung("Zuschlag Brücke nach Tabelle 9 bzw. Tabelle 16", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("CORR_KLM", New dBErgenzung("Minderung Brücke nach Tabelle 9 bzw. Tabelle 16", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("CORR_KL", New dBErgenzung("Korrektur KL nach Tabelle 11, Spalte C", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("CORR_KLA", New dBErgenzung("Korrektur KLA nach Tabelle 11, Spalte D", TGIS_FieldType.Float, 0, 1)))
        ' V_MAX is a Float. According to its text, 0 means the speeds of the individual trains are
        ' used instead.
        Keylist.Add(New Key_Def_Help("V_MAX", New dBErgenzung("Höchstgeschwindigkeit auf dem Streckenabschnitt in km/h. 0 => Es werden die Zuggeschwindigkeiten verwendet.", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("UID", New dBErgenzung("Unique ID (must be alphanumeric)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv; 1= Nur Spitzenpegel", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("INFO", New dBErgenzung("INFO", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Thirty-two entries, so indices run from 0 to 31.
        ReDim mySchall03_12(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            Schall03_12Erg.Add(it.Key, it.dB_F_Def)
            mySchall03_12(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Ampel
        Keylist = New List(Of Key_Def_Help)
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        ' OP_TIME packs the operating periods into codes 1 to 7 with 1 = day, 2 = night and 4 =
        ' evening, and sums combine them. For example, 5 = day plus evening and 7 = all three. The
        ' code is stored as a String with 18 as its third argument.
        Keylist.Add(New Key_Def_Help("OP_TIME", New dBErgenzung("1=tags 2=nachts 3=tags+nachts 4=abends 5=tags+abends 6=abends+nachts 7=durchgehend", TGIS_FieldType.String, 18, 0)))

        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Six entries give ReDim myAmpel(5).
        ReDim myAmpel(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            AmpelErg.Add(it.Key, it.dB_F_Def)
            myAmpel(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Isolinien
        Keylist = New List(Of Key_Def_Help)
        ' Isolines have only an ID, a Float VALUE and "<-", with no NAME or STATUS.
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("VALUE", New dBErgenzung("Wert", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Three entries, so ReDim myIsolinien(2) creates indices 0 to 2.
        ReDim myIsolinien(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            IsolinienErg.Add(it.Key, it.dB_F_Def)
            myIsolinien(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Höhenpunkte
        Keylist = New List(Of Key_Def_Help)
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        ' Height points use the key Z_Abs, not Z1_Abs, so shared code that reads Z1_Abs finds no
        ' such key in HoehenpunkteErg.
        Keylist.Add(New Key_Def_Help("Z_Abs", New dBErgenzung("Höhe", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("USE_POINT_Z", New dBErgenzung("0 = verwende Höhe aus Datenbank (Default), 1 = Abs. Höhe vom Stützpunkt", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Six entries give ReDim myHoehenpunkte(5).
        ReDim myHoehenpunkte(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            HoehenpunkteErg.Add(it.Key, it.dB_F_Def)
            myHoehenpunkte(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Visibility-Grid
        Keylist = New List(Of Key_Def_Help)
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        ' The visibility grid carries only a relative height, Z1_Rel, described as the height of
        ' the grid.
        Keylist.Add(New Key_Def_Help("Z1_Rel", New dBErgenzung("Relative Höhe des VGrids", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))

        Keylist.Add(New Key_Def_Help("VALUES_3D", New dBErgenzung("Eigenschaften 3D z.B.(COLOR=red)", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Six entries, so indices run from 0 to 5.
        ReDim myVGrid(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            VGridErg.Add(it.Key, it.dB_F_Def)
            myVGrid(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Modul
        Keylist = New List(Of Key_Def_Help)
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        ' Modules have a Float rotation ANGLE and a String file path MOD_PATH of width 255. This
        ' block has no VALUES_3D entry.
        Keylist.Add(New Key_Def_Help("ANGLE", New dBErgenzung("Drehwinkel für das Modul", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("MOD_PATH", New dBErgenzung("Dateipfad zum ausgewähltem Modul", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Bild zuordnen: mehrere Bilder mit ; trennen, Bildname wenn im Picture-Ordner oder absoluter Pfad", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("STATUS", New dBErgenzung("0=Aktiv; -1=Inaktiv", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Seven entries give ReDim myModul(6).
        ReDim myModul(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            ModulErg.Add(it.Key, it.dB_F_Def)
            myModul(Zeile) = it.Key
            Zeile += 1
        Next

        'Objekt Messpunkt
        Keylist = New List(Of Key_Def_Help)
        Keylist.Add(New Key_Def_Help("ID", New dBErgenzung("ID", TGIS_FieldType.String, 255, 0)))
        Keylist.Add(New Key_Def_Help("NAME", New dBErgenzung("Kommentar", TGIS_FieldType.String, 255, 0)))
        ' Measurement points have a Float VALUE and a Picture entry whose text is just Picture.
        ' There is no STATUS or VALUES_3D.
        Keylist.Add(New Key_Def_Help("VALUE", New dBErgenzung("Messwert", TGIS_FieldType.Float, 0, 1)))
        Keylist.Add(New Key_Def_Help("Picture", New dBErgenzung("Picture", TGIS_FieldType.String, 255, 0)))

        Keylist.Add(New Key_Def_Help("<-", New dBErgenzung("Zuordnung Löschen", TGIS_FieldType.String, 6, 0)))

        ' Five entries, so indices run from 0 to 4.
        ReDim myMesspunkte(Keylist.Count - 1)
        Zeile = 0
        For Each it As Key_Def_Help In Keylist
            MesspunktErg.Add(it.Key, it.dB_F_Def)
            myMesspunkte(Zeile) = it.Key
            Zeile += 1
        Next

        '-------------Ausbreitungsmodell ausbreitung Luft
        '-------------von Austal
        'Welche Datenbankfelder in der Spalte gewählt werden können
        myAUSTAL_Pq = {"Nr", "Name", "Aktiv", "Bemerkung", "Hq", "Qq", "Vq", "Dq", "Tq", "Rq", "Lq", "SQ", "SO2", "NO", "NO2", "NOx", "Bzl", "Tce", "F", "NH3", "Hg", "PM_1", "PM_2", "PM_3", "PM_4", "PM_u", "As_1", "As_2", "As_3", "As_4", "As_u", "Hg_1", "Hg_2", "Hg_3", "Hg_4", "Hg_u", "Pb_1", "Pb_2", "Pb_3", "Pb_4", "Pb_u", "Cd_1", "Cd_2", "Cd_3", "Cd_4", "Cd_u", "Ni_1", "Ni_2", "Ni_3", "Ni_4", "Ni_u", "Tl_1", "Tl_2", "Tl_3", "Tl_4", "Tl_u", "XX", "XX_1", "XX_2", "XX_3", "XX_4", "XX_u", "ODOR", "<-"}

        'Für Spaltenüberschrift
        Dim myList_Pq As String() = {"Nr", "Name", "Aktiv", "Bemerkung", "Höhe rel.", "Wärmestrom (MW)", "Ausströmgeschwindigkeit (m/s)", "Durchmesser (m)", "Abgastemperatur (°C)", "Relative Feuchte (%)", "Flüssigwassergehalt (kg/kg)", "Zeitskala", "SO2", "NO", "NO2", "NOx", "Bzl", "Tce", "F", "NH3", "Hg", "PM_1", "PM_2", "PM_3", "PM_4", "PM_u", "As_1", "As_2", "As_3", "As_4", "As_u", "Hg_1", "Hg_2", "Hg_3", "Hg_4", "Hg_u", "Pb_1", "Pb_2", "Pb_3", "Pb_4", "Pb_u", "Cd_1", "Cd_2", "Cd_3", "Cd_4", "Cd_u", "Ni_1", "Ni_2", "Ni_3", "Ni_4", "Ni_u", "Tl_1", "Tl_2", "Tl_3", "Tl_4", "Tl_u", "XX", "XX_1", "XX_2", "XX_3", "XX_4", "XX_u", "ODOR", "Zuordnung Löschen"}

        'Für zulässige Datentypen
        'Leerzeilen müssen mit Null besetzt werden
        Dim myList_Pq_Types As Integer(,) = {{0, 255, 0}, _
                                             {0, 255, 0}, _
                                             {0, 255, 0}, _
                                             {0, 255, 0}, _
                                             {0, 16, 0}, _
                                             {0, 255, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 16, 0}, _
                                             {0, 6, 0}, _
                                             {0, 6, 0}}

        ' Walks myAUSTAL_Pq and uses Zeile to read the same row from myList_Pq and
        ' myList_Pq_Types. At Zeile = 4 it stores key Hq with heading Höhe rel. and row {0, 16,
        ' 0}. At Zeile = 5 it stores key Qq with Wärmestrom (MW) and row {0, 255, 0}. All three
        ' sources have 64 entries, and the last two rows, for ODOR and "<-", carry 6 in the middle
        ' column.
        Zeile = 0
        For Each it As String In myAUSTAL_Pq
            ' The type column is passed as a plain Integer, whereas the other blocks pass a
            ' TGIS_FieldType member, so every row's first value 0 reaches the constructor by
            ' implicit conversion. Inserting a key into myAUSTAL_Pq without a matching heading and
            ' type row shifts every later pairing, or throws IndexOutOfRangeException at the end.
            AUSTAL_Pq_Erg.Add(it, New dBErgenzung(myList_Pq(Zeile), myList_Pq_Types(Zeile, 0), myList_Pq_Types(Zeile, 1), myList_Pq_Types(Zeile, 2)))
            Zeile += 1
        Next
        '-------------Ausbreitungsmodell ausbreitung Luft
    End Sub

    ''' <summary>
    ''' Enthält alle Keys zu allen Feldnamen, welche im Form "frmfeldzuordnung" zugeordnet werden können abhängig von der Objektart
    ''' </summary>
    ''' <param name="ObjektArt"></param>
    ''' <remarks></remarks>
    Public Function GetKeysByObjektart(ByVal ObjektArt As Objektarten) As String()

        ' Maps an object kind to the key array the constructor built for it. Each call returns the
        ' same array instance that the corresponding property exposes. Only the keys come back; a
        ' caller that needs a field definition must look the key up in the matching Erg dictionary
        ' itself.
        Select Case ObjektArt
            Case Objektarten.Ampel
                Return Ampel
            Case Objektarten.Berechnungsgebiet
                Return Berechnungsgebiet
            Case Objektarten.Bewuchs
                Return Bewuchs
            Case Objektarten.Bodeneigenschaften
                Return Bodeneigenschaften
            Case Objektarten.Böschung
                Return Böschung
            Case Objektarten.Brücke
                Return Brücke
            Case Objektarten.Flächenquelle
                Return Flächenquelle
            Case Objektarten.Gebäude
                Return Gebäude
            ' Terrain returns a new one-element array with an empty string on every call, not the
            ' NichtZugeordnet field. Callers therefore always receive at least one entry and never
            ' Nothing.
            Case Objektarten.Gelände
                Return New String() {""}
            ' Enum names and property names do not always match: Höhenlinien maps to Höhenlinie,
            ' Immissionspunkte to Immissionspunkt, Schallschirme to Schallschirm and
            ' Schall_03_2012 to Schall03_12. A kind added to the constructor needs its own Case
            ' here, or it falls through to Else.
            Case Objektarten.Höhenlinien
                Return Höhenlinie
            Case Objektarten.Immissionspunkte
                Return Immissionspunkt
            Case Objektarten.Linienquelle
                Return Linienquelle
            Case Objektarten.Nutzung
                Return Nutzung
            ' Like terrain, an unassigned kind gets a fresh one-element array containing an empty
            ' string.
            Case Objektarten.Nicht_Zugewiesen
                Return New String() {""}
            Case Objektarten.Punktquelle
                Return Punktquelle
            Case Objektarten.Schallschirme
                Return Schallschirm
            Case Objektarten.Reflektor3D
                Return Reflektor3D
            Case Objektarten.Schiene
                Return Schiene
            Case Objektarten.Schall_03_2012
                Return Schall03_12
            Case Objektarten.SenkrechteFlächenquelle
                Return SenkrechteFlächenquelle
            Case Objektarten.Strasse
                Return Strasse
            ' Returns the literal AUSTAL key array, whose order matches the insertion order of
            ' AUSTAL_Pq_Erg.
            Case Objektarten.AUSTAL_Pq
                Return AUSTAL_Pq
            Case Objektarten.Isolinien
                Return Isolinien
            Case Objektarten.Hoehenpunkte
                Return Hoehenpunkte
            Case Objektarten.VGrid
                Return VGrid
            Case Objektarten.Modul
                Return Modul
            ' Any Objektarten value not listed above also falls back to a single empty string. No
            ' Erg dictionary contains the empty key, so a caller that passes it straight to a
            ' dictionary indexer gets KeyNotFoundException.
            Case Else
                Return New String() {""}
        End Select

    End Function
End Class
