''' <summary>
''' Holds the settings of one map layer: its kind (Objektart), its name in the viewer, its file
''' name, a set of public flags, and a mapping from catalogue keys to database columns held as
''' dBFeld objects, each pairing a column name with a column index. The kind drives the rest. It
''' picks the key catalogue in dBFelder used by the three field-list functions, and the dBErgenzung
''' dictionary used by the attribute lookups. Changing the kind empties the mapping and refreshes
''' the cached source flag. Callers fill the mapping and then call FeldAnzahlbestimmen against a
''' TatukGIS viewer, so that GetFeldIndex reports positions in the live vector layer.
''' </summary>
Public Class Layer
    ''' <summary>
    ''' Backing field for Objektart. Only the property setter also keeps FeldZuordnung and
    ''' _is_QuellenLayer consistent with it, so code inside the class should assign through the
    ''' property.
    ''' </summary>
    Private myObjektart As Objektarten
    Private myLayerName As String
    Private myLayerDateiname As String
    Public ZeigeTabelle As Boolean
    Public VerwendeInBerechnung As Boolean
    Public AnzahlObjekte As Integer
    Public AnzahlKoordinaten As Integer
    Public Farbpalette As String
    ''' <summary>
    ''' Cached result of is_Quellen_Layer. It is refreshed only in the Objektart setter, so it stays
    ''' False on a new instance until Objektart is assigned at least once.
    ''' </summary>
    Private _is_QuellenLayer As Boolean
    ''' <summary>
    ''' Key is a name from the kind's catalogue in dBFelder, and the value gives the mapped column
    ''' name and its index. The field is public, so entries written here directly skip the replace
    ''' logic of SetFeldZuordnung.
    ''' </summary>
    Public FeldZuordnung As New Dictionary(Of String, dBFeld)
    Public TatukLayerType As TatukLayerTypes
    Public Print_Field_Names As New List(Of String)
    Public QueryList As New List(Of String)
    Public Kommentar As String
    Public WeissIstTransparent As Boolean

    Public Property Objektart() As Objektarten
        Get
            Return myObjektart
        End Get
        Set(ByVal value As Objektarten)
            ' Keys come from a catalogue that depends on the kind, so mappings made for the old
            ' kind are dropped. Assigning the same kind again keeps the mapping.
            If Not myObjektart = value Then FeldZuordnung.Clear()
            myObjektart = value
            ' Must run after myObjektart is stored, because is_Quellen_Layer reads the field
            ' rather than the incoming value.
            _is_QuellenLayer = is_Quellen_Layer()
        End Set
    End Property

    Public ReadOnly Property Get_ist_QuellenLayer() As Boolean
        Get
            Return _is_QuellenLayer
        End Get
    End Property

    ''' <summary>
    ''' Returns a non-empty tag for exactly the eight kinds that is_Quellen_Layer accepts, and an
    ''' empty string for every other kind. Both rail kinds share the tag "Rail", so the tag alone
    ''' cannot tell them apart.
    ''' </summary>
    Public ReadOnly Property Get_Quellen_Typ() As String
        Get
            Select Case Objektart
                Case Objektarten.Punktquelle, Objektarten.Linienquelle, Objektarten.Flächenquelle, Objektarten.SenkrechteFlächenquelle
                    Return "Indu"
                Case Objektarten.Strasse
                    Return "Road"
                Case Objektarten.Parkplatz
                    Return "Park"
                Case Objektarten.Schiene
                    Return "Rail"
                Case Objektarten.Schall_03_2012
                    Return "Rail"
                Case Else
                    Return ""
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Unlike Get_ist_QuellenLayer, this is computed from the current kind on each read instead of
    ''' from the cached field.
    ''' </summary>
    Public ReadOnly Property Get_ist_Indu_QuellenLayer() As Boolean
        Get
            Return is_Indu_Quellen_Layer()
        End Get
    End Property


    ''' <summary>
    ''' Default property, so layer("Key") returns the mapped column name. An unmapped key gives an
    ''' empty string, and no exception is raised.
    ''' </summary>
    Default Public ReadOnly Property GetFeldName(Key As String) As String
        Get
            If FeldZuordnung.ContainsKey(Key) Then
                Return FeldZuordnung(Key).Feldname
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the index stored in the dBFeld. That is whatever the constructor or the last
    ''' FeldAnzahlbestimmen call set, and it can be -1 when the column was not found in the viewer
    ''' layer. An unmapped key also gives -1.
    ''' </summary>
    Public ReadOnly Property GetFeldIndex(Key As String) As Integer
        Get
            If FeldZuordnung.ContainsKey(Key) Then
                Return FeldZuordnung(Key).Index
            Else
                Return -1
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reverse lookup that compares column names case-insensitively by upper-casing both sides, so
    ''' "Hoehe" matches a mapping to "HOEHE". It returns the first key met in dictionary enumeration
    ''' order, or an empty string when no mapping uses that column.
    ''' </summary>
    Public Function FindKey_by_dBFieldName(dBFieldName As String) As String
        For Each akt_Eintrag As KeyValuePair(Of String, dBFeld) In FeldZuordnung
            If UCase(akt_Eintrag.Value.Feldname) = UCase(dBFieldName) Then Return akt_Eintrag.Key
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Write-only indexed property that inserts the entry or replaces an existing one. Afterwards
    ''' Key maps to value either way, and a repeated key never raises the duplicate-key error of
    ''' Add.
    ''' </summary>
    Public WriteOnly Property SetFeldZuordnung(Key As String) As dBFeld
        Set(value As dBFeld)
            If FeldZuordnung.ContainsKey(Key) Then
                FeldZuordnung.Remove(Key)
                FeldZuordnung.Add(Key, value)
            Else
                FeldZuordnung.Add(Key, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Removing an unmapped key does nothing, so callers need not check first.
    ''' </summary>
    Public Sub DeleteFeldZuordnung(Key As String)
        If FeldZuordnung.ContainsKey(Key) Then
            FeldZuordnung.Remove(Key)
        End If
    End Sub
    Public Property LayerName() As String
        Get
            Return myLayerName
        End Get
        Set(ByVal value As String)
            myLayerName = value
        End Set
    End Property
    Public Property LayerDateiname() As String
        Get
            Return myLayerDateiname
        End Get
        Set(ByVal value As String)
            myLayerDateiname = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the catalogue keys of the current kind that are not yet mapped, in catalogue order.
    ''' For example, with a catalogue of A, B, C and B mapped, the result is A, C.
    ''' </summary>
    Public Function GetVerfügbareFelder() As String()
        Dim Felder() As String
        ' This Select repeats the one in GetBelegteFelder and GetAlleFelder, so a new kind must be
        ' added to all three, and to GetAttribute, or it falls to NichtZugeordnet.
        Select Case myObjektart
            Case Objektarten.Nicht_Zugewiesen
                Felder = dBFelder.NichtZugeordnet
            Case Objektarten.Immissionspunkte
                Felder = dBFelder.Immissionspunkt
            Case Objektarten.Gebäude
                Felder = dBFelder.Gebäude
            Case Objektarten.Schallschirme
                Felder = dBFelder.Schallschirm
            Case Objektarten.Reflektor3D
                Felder = dBFelder.Reflektor3D
            Case Objektarten.Höhenlinien
                Felder = dBFelder.Höhenlinie
            Case Objektarten.Bodeneigenschaften
                Felder = dBFelder.Bodeneigenschaften
            Case Objektarten.Nutzung
                Felder = dBFelder.Nutzung
            Case Objektarten.Berechnungsgebiet
                Felder = dBFelder.Berechnungsgebiet
            Case Objektarten.Bewuchs
                Felder = dBFelder.Bewuchs
            Case Objektarten.Brücke
                Felder = dBFelder.Brücke
            Case Objektarten.Böschung
                Felder = dBFelder.Böschung
            Case Objektarten.Punktquelle
                Felder = dBFelder.Punktquelle
            Case Objektarten.Linienquelle
                Felder = dBFelder.Linienquelle
            Case Objektarten.Flächenquelle
                Felder = dBFelder.Flächenquelle
            Case Objektarten.SenkrechteFlächenquelle
                Felder = dBFelder.SenkrechteFlächenquelle
            Case Objektarten.Strasse
                Felder = dBFelder.Strasse
            Case Objektarten.Parkplatz
                Felder = dBFelder.Parkplatz
            Case Objektarten.Schiene
                Felder = dBFelder.Schiene
            Case Objektarten.Schall_03_2012
                Felder = dBFelder.Schall03_12
            Case Objektarten.Ampel
                Felder = dBFelder.Ampel
            Case Objektarten.AUSTAL_Pq
                Felder = dBFelder.AUSTAL_Pq
            Case Objektarten.Isolinien
                Felder = dBFelder.Isolinien
            Case Objektarten.Hoehenpunkte
                Felder = dBFelder.Hoehenpunkte
            Case Objektarten.VGrid
                Felder = dBFelder.VGrid
            Case Objektarten.Modul
                Felder = dBFelder.Modul
            Case Objektarten.Messpunkt
                Felder = dBFelder.Messpunkte
            Case Else
                Felder = dBFelder.NichtZugeordnet
        End Select

        Dim NeuFelder As New List(Of String)

        For Each akt_Feld As String In Felder
            If Not FeldZuordnung.ContainsKey(akt_Feld) Then NeuFelder.Add(akt_Feld)
        Next
        ' When every key is mapped, the caller gets a one-element array holding an empty string,
        ' never a zero-length array, so list controls bound to it always have one entry.
        If NeuFelder.Count = 0 Then NeuFelder.Add("")
        ' A VB array declared with upper bound Count - 1 has Count elements. For three names the
        ' bound is 2, giving slots 0 to 2.
        Dim NeuFelderArray(NeuFelder.Count - 1) As String
        NeuFelder.CopyTo(NeuFelderArray)
        Return NeuFelderArray

    End Function
    ''' <summary>
    ''' Returns the catalogue keys of the current kind that are already mapped, in catalogue order
    ''' rather than mapping order. A mapped key that is not in the current catalogue is left out.
    ''' </summary>
    Public Function GetBelegteFelder() As String()
        Dim Felder() As String
        Select Case myObjektart
            Case Objektarten.Nicht_Zugewiesen
                Felder = dBFelder.NichtZugeordnet
            Case Objektarten.Immissionspunkte
                Felder = dBFelder.Immissionspunkt
            Case Objektarten.Gebäude
                Felder = dBFelder.Gebäude
            Case Objektarten.Schallschirme
                Felder = dBFelder.Schallschirm
            Case Objektarten.Reflektor3D
                Felder = dBFelder.Reflektor3D
            Case Objektarten.Höhenlinien
                Felder = dBFelder.Höhenlinie
            Case Objektarten.Bodeneigenschaften
                Felder = dBFelder.Bodeneigenschaften
            Case Objektarten.Nutzung
                Felder = dBFelder.Nutzung
            Case Objektarten.Berechnungsgebiet
                Felder = dBFelder.Berechnungsgebiet
            Case Objektarten.Bewuchs
                Felder = dBFelder.Bewuchs
            Case Objektarten.Brücke
                Felder = dBFelder.Brücke
            Case Objektarten.Böschung
                Felder = dBFelder.Böschung
            Case Objektarten.Punktquelle
                Felder = dBFelder.Punktquelle
            Case Objektarten.Linienquelle
                Felder = dBFelder.Linienquelle
            Case Objektarten.Flächenquelle
                Felder = dBFelder.Flächenquelle
            Case Objektarten.SenkrechteFlächenquelle
                Felder = dBFelder.SenkrechteFlächenquelle
            Case Objektarten.Strasse
                Felder = dBFelder.Strasse
            Case Objektarten.Parkplatz
                Felder = dBFelder.Parkplatz
            Case Objektarten.Schiene
                Felder = dBFelder.Schiene
            Case Objektarten.Schall_03_2012
                Felder = dBFelder.Schall03_12
            Case Objektarten.Ampel
                Felder = dBFelder.Ampel
            Case Objektarten.AUSTAL_Pq
                Felder = dBFelder.AUSTAL_Pq
            Case Objektarten.Isolinien
                Felder = dBFelder.Isolinien
            Case Objektarten.Hoehenpunkte
                Felder = dBFelder.Hoehenpunkte
            Case Objektarten.VGrid
                Felder = dBFelder.VGrid
            Case Objektarten.Modul
                Felder = dBFelder.Modul
            Case Objektarten.Messpunkt
                Felder = dBFelder.Messpunkte
            Case Else
                Felder = dBFelder.NichtZugeordnet
        End Select

        Dim NeuFelder As New List(Of String)

        For Each akt_Feld As String In Felder
            If FeldZuordnung.ContainsKey(akt_Feld) Then NeuFelder.Add(akt_Feld)
        Next
        ' Same placeholder rule as GetVerfügbareFelder: nothing mapped yields a single empty
        ' string.
        If NeuFelder.Count = 0 Then NeuFelder.Add("")
        Dim NeuFelderArray(NeuFelder.Count - 1) As String
        NeuFelder.CopyTo(NeuFelderArray)
        Return NeuFelderArray

    End Function

    ''' <summary>
    ''' Returns the whole catalogue for the current kind, with no filtering by the mapping. The
    ''' list-to-array step gives the caller a new array, so changing it does not alter the array
    ''' held in dBFelder.
    ''' </summary>
    Public Function GetAlleFelder() As String()
        Dim Felder() As String
        Select Case myObjektart
            Case Objektarten.Nicht_Zugewiesen
                Felder = dBFelder.NichtZugeordnet
            Case Objektarten.Immissionspunkte
                Felder = dBFelder.Immissionspunkt
            Case Objektarten.Gebäude
                Felder = dBFelder.Gebäude
            Case Objektarten.Schallschirme
                Felder = dBFelder.Schallschirm
            Case Objektarten.Reflektor3D
                Felder = dBFelder.Reflektor3D
            Case Objektarten.Höhenlinien
                Felder = dBFelder.Höhenlinie
            Case Objektarten.Bodeneigenschaften
                Felder = dBFelder.Bodeneigenschaften
            Case Objektarten.Nutzung
                Felder = dBFelder.Nutzung
            Case Objektarten.Berechnungsgebiet
                Felder = dBFelder.Berechnungsgebiet
            Case Objektarten.Bewuchs
                Felder = dBFelder.Bewuchs
            Case Objektarten.Brücke
                Felder = dBFelder.Brücke
            Case Objektarten.Böschung
                Felder = dBFelder.Böschung
            Case Objektarten.Punktquelle
                Felder = dBFelder.Punktquelle
            Case Objektarten.Linienquelle
                Felder = dBFelder.Linienquelle
            Case Objektarten.Flächenquelle
                Felder = dBFelder.Flächenquelle
            Case Objektarten.SenkrechteFlächenquelle
                Felder = dBFelder.SenkrechteFlächenquelle
            Case Objektarten.Strasse
                Felder = dBFelder.Strasse
            Case Objektarten.Parkplatz
                Felder = dBFelder.Parkplatz
            Case Objektarten.Schiene
                Felder = dBFelder.Schiene
            Case Objektarten.Schall_03_2012
                Felder = dBFelder.Schall03_12
            Case Objektarten.Ampel
                Felder = dBFelder.Ampel
            Case Objektarten.AUSTAL_Pq
                Felder = dBFelder.AUSTAL_Pq
            Case Objektarten.Isolinien
                Felder = dBFelder.Isolinien
            Case Objektarten.Hoehenpunkte
                Felder = dBFelder.Hoehenpunkte
            Case Objektarten.VGrid
                Felder = dBFelder.VGrid
            Case Objektarten.Modul
                Felder = dBFelder.Modul
            Case Objektarten.Messpunkt
                Felder = dBFelder.Messpunkte
            Case Else
                Felder = dBFelder.NichtZugeordnet
        End Select

        Dim NeuFelder As New List(Of String)

        For Each akt_Feld As String In Felder
            NeuFelder.Add(akt_Feld)
        Next
        ' An empty catalogue also yields a single empty string here, keeping all three field-list
        ' functions alike.
        If NeuFelder.Count = 0 Then NeuFelder.Add("")
        Dim NeuFelderArray(NeuFelder.Count - 1) As String
        NeuFelder.CopyTo(NeuFelderArray)
        Return NeuFelderArray

    End Function


    ''' <summary>
    ''' Looks up the Attribut text of one entry in the kind's dBErgenzung dictionary from
    ''' GetAttribute, and returns an empty string in both failure cases rather than raising.
    ''' </summary>
    Public ReadOnly Property GetAttribut(Key As String) As String
        Get
            Dim Attribute As Dictionary(Of String, dBErgenzung)

            Attribute = GetAttribute()
            If Not IsNothing(Attribute) Then
                If Attribute.ContainsKey(Key) Then
                    Return Attribute(Key).Attribut
                Else
                    Return "" 'Kein Wert bis zu dem Key vorhanden. Passiert normalerweise nicht.
                End If
            Else
                Return "" 'Kein Attribute. Die Funktion sollte nicht aufgerufen werden
            End If
        End Get
    End Property

    ''' <summary>
    ''' Same lookup as GetAttribut, but returns the whole dBErgenzung entry, and Nothing where
    ''' GetAttribut returns an empty string, so callers must test the result for Nothing.
    ''' </summary>
    Public ReadOnly Property Get_db_Erg(Key As String) As dBErgenzung
        Get
            Dim Attribute As Dictionary(Of String, dBErgenzung)

            Attribute = GetAttribute()
            If Not IsNothing(Attribute) Then
                If Attribute.ContainsKey(Key) Then
                    Return Attribute(Key)
                Else
                    Return Nothing 'Kein Wert bis zu dem Key vorhanden. Passiert normalerweise nicht.
                End If
            Else
                Return Nothing 'Kein Attribute. Die Funktion sollte nicht aufgerufen werden
            End If
        End Get
    End Property

    ''' <summary>
    ''' Maps the kind to its attribute dictionary in dBFelder. It gives Nothing for Nicht_Zugewiesen
    ''' and for any kind not listed, which is why GetAttribut and Get_db_Erg check for Nothing
    ''' first.
    ''' </summary>
    Public Function GetAttribute() As Dictionary(Of String, dBErgenzung)
        Select Case myObjektart
            Case Objektarten.Nicht_Zugewiesen
                Return Nothing
            Case Objektarten.Immissionspunkte
                Return dBFelder.ImmissionspunktErg
            Case Objektarten.Gebäude
                Return dBFelder.GebäudeErg
            Case Objektarten.Schallschirme
                Return dBFelder.SchallschirmErg
            Case Objektarten.Reflektor3D
                Return dBFelder.Reflektor3DErg
            Case Objektarten.Höhenlinien
                Return dBFelder.HöhenlinieErg
            Case Objektarten.Bodeneigenschaften
                Return dBFelder.BodeneigenschaftenErg
            Case Objektarten.Nutzung
                Return dBFelder.NutzungErg
            Case Objektarten.Berechnungsgebiet
                Return dBFelder.BerechnungsgebietErg
            Case Objektarten.Bewuchs
                Return dBFelder.BewuchsErg
            Case Objektarten.Brücke
                Return dBFelder.BrückeErg
            Case Objektarten.Böschung
                Return dBFelder.BöschungErg
            Case Objektarten.Punktquelle
                Return dBFelder.PunktquelleErg
            Case Objektarten.Linienquelle
                Return dBFelder.LinienquelleErg
            Case Objektarten.Flächenquelle
                Return dBFelder.FlächenquelleErg
            Case Objektarten.SenkrechteFlächenquelle
                Return dBFelder.SenkrechteFlächenquelleErg
            Case Objektarten.Strasse
                Return dBFelder.StrasseErg
            Case Objektarten.Parkplatz
                Return dBFelder.ParkplatzErg
            Case Objektarten.Schiene
                Return dBFelder.SchieneErg
            Case Objektarten.Schall_03_2012
                Return dBFelder.Schall03_12Erg
            Case Objektarten.Ampel
                Return dBFelder.AmpelErg
            Case Objektarten.AUSTAL_Pq
                Return dBFelder.AUSTAL_Pq_Erg
            Case Objektarten.Isolinien
                Return dBFelder.IsolinienErg
            Case Objektarten.Hoehenpunkte
                Return dBFelder.HoehenpunkteErg
            Case Objektarten.VGrid
                Return dBFelder.VGridErg
            Case Objektarten.Modul
                Return dBFelder.ModulErg
            Case Objektarten.Messpunkt
                Return dBFelder.MesspunktErg
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' The eight kinds accepted here are the same ones for which Get_Quellen_Typ returns a tag. Its
    ''' result is stored in _is_QuellenLayer by the Objektart setter.
    ''' </summary>
    Private Function is_Quellen_Layer() As Boolean
        Select Case myObjektart
            Case Objektarten.Punktquelle, Objektarten.Linienquelle, Objektarten.Flächenquelle, Objektarten.SenkrechteFlächenquelle, Objektarten.Strasse, Objektarten.Parkplatz, Objektarten.Schiene, Objektarten.Schall_03_2012
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' A subset of is_Quellen_Layer: the four kinds that Get_Quellen_Typ tags "Indu".
    ''' </summary>
    Private Function is_Indu_Quellen_Layer() As Boolean
        Select Case myObjektart
            Case Objektarten.Punktquelle, Objektarten.Linienquelle, Objektarten.Flächenquelle, Objektarten.SenkrechteFlächenquelle
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Stellt die Spaltenindizes der zugeordneten Felder nach den aktuellen Feldern des Layers im Viewer ein (-1: Feld fehlt).
    ''' </summary>
    Public Sub FeldAnzahlbestimmen(ByVal GIS As TatukGIS.NDK.WinForms.TGIS_ViewerWnd)
        ' Finds the layer by LayerName in the viewer. TryCast yields Nothing when the name is
        ' unknown or the layer is not a vector layer, and then every stored index stays as it was.
        Dim LV As TatukGIS.NDK.TGIS_LayerVector = TryCast(GIS.Get(myLayerName), TatukGIS.NDK.TGIS_LayerVector)
        If IsNothing(LV) Then Exit Sub
        ' Writes into the dBFeld objects held in the mapping, so any other reference to the same
        ' dBFeld instance sees the new index too.
        For Each Feld As dBFeld In FeldZuordnung.Values
            Feld.Index = LV.FindField(Feld.Feldname)
        Next
    End Sub

End Class

''' <summary>
''' Pairs a database column name with its position in a vector layer. Index is filled by
''' FeldAnzahlbestimmen, which sets it to -1 when the column is missing.
''' </summary>
Public Class dBFeld
    Public Feldname As String
    Public Index As Integer

    ''' <summary>
    ''' Leaves Feldname as Nothing and Index as 0, so the fields must be set before the object is
    ''' used in a lookup.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Stores both values unchecked. The index given here holds until FeldAnzahlbestimmen
    ''' overwrites it.
    ''' </summary>
    Public Sub New(ByVal _Feldname As String, ByVal _Index As Integer)
        Feldname = _Feldname
        Index = _Index
    End Sub
End Class
