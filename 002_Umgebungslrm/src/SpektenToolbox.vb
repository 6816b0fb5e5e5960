''' <summary>
''' Converts sound level spectra between the A, B, C and Z frequency weightings, folds third-octave
''' spectra into octave spectra and forms energetic level sums. A caller first passes a Spektrum
''' through SetSpektrum1; every getter then reads that shared Spektrum1, so calling one before it is
''' set raises a NullReferenceException. The nested Spektrum keeps one SpekValue per band, keyed by
''' Frequenz, and the correction tables filled in the constructor give the dB offset of each
''' weighting per third-octave band. Weighting is changed band by band as level minus source
''' correction plus target correction, with Z counted as 0 dB. Octave output for a third-octave
''' input goes through TerzToOktav, which rewrites Spektrum1.SOkt in place, and GetSpektrum packs
''' the A-weighted octaves from 63 Hz to 8 kHz into a SpekternClass.Spektrum.
''' </summary>
Public Class SpektenToolbox
    '<summary>
    'Enum Einteilung
    Enum SpekTyp
        ''' <summary>
        ''' Selects which dictionary a Spektrum fills: Oktavspektrum fills SOkt, Terzspektrum fills
        ''' STerz, and Einzahlwert fills neither, so both stay empty.
        ''' </summary>
        Einzahlwert = 0
        Oktavspektrum = 1
        Terzspektrum = 2
    End Enum
    'A,B,C Frequenzbewertung
    Enum FreqBewertung
        ''' <summary>
        ''' Z has no table of its own; the conversions treat it as a correction of 0 dB.
        ''' </summary>
        A = 0
        B = 1
        C = 2
        Z = 3
    End Enum

    'Frequenzen Enumtypen (Terzmittenfrequenzen)
    Enum Frequenz
        ''' <summary>
        ''' Values are centre frequencies in whole Hz, e.g. 32 for the band named 31_5, and they
        ''' ascend in declaration order across all 36 members.
        ''' </summary>
        N08F6_3 = 6
        N09F8 = 8
        N10F10 = 10
        N11F12_5 = 12
        N12F16 = 16
        N13F20 = 20
        N14F25 = 25
        N15F31_5 = 32
        N16F40 = 40
        N17F50 = 50
        N18F63 = 63
        N19F80 = 80
        N20F100 = 100
        N21F125 = 125
        N22F160 = 160
        N23F200 = 200
        N24F250 = 250
        N25F315 = 315
        N26F400 = 400
        N27F500 = 500
        N28F630 = 630
        N29F800 = 800
        N30F1000 = 1000
        N31F1250 = 1250
        N32F1600 = 1600
        N33F2000 = 2000
        N34F2500 = 2500
        N35F3150 = 3150
        N36F4000 = 4000
        N37F5000 = 5000
        N38F6300 = 6300
        N39F8000 = 8000
        N40F10000 = 10000
        N41F12500 = 12500
        N42F16000 = 16000
        N43F20000 = 20000
    End Enum

    '<summary>
    'Bewertungen A,B,C,Z für All Frequenzen
    Public ABewertung As New Dictionary(Of Frequenz, Double)
    ''' <summary>
    ''' B and C tables are private, unlike ABewertung. Each table holds the dB added to an
    ''' unweighted level for all 36 third-octave bands, so a lookup with any Frequenz key succeeds
    ''' in octave and third-octave spectra alike; all three are 0 at 1000 Hz.
    ''' </summary>
    Dim BBewertung As New Dictionary(Of Frequenz, Double)
    Dim CBewertung As New Dictionary(Of Frequenz, Double)
    ''' <summary>
    ''' Twelve octave centres in ascending order, each the middle of three consecutive third-octave
    ''' bands, e.g. N12F16 between N11F12_5 and N13F20. TerzToOktav writes the z-th group of three
    ''' into entry z, so this order must stay aligned with TerzEnumList.
    ''' </summary>
    Private OktavEnumList As New List(Of Frequenz)
    Private TerzEnumList As Array

    'Constructor
    Public Sub New()
        OktavEnumList.Add(Frequenz.N09F8)
        OktavEnumList.Add(Frequenz.N12F16)
        OktavEnumList.Add(Frequenz.N15F31_5)
        OktavEnumList.Add(Frequenz.N18F63)
        OktavEnumList.Add(Frequenz.N21F125)
        OktavEnumList.Add(Frequenz.N24F250)
        OktavEnumList.Add(Frequenz.N27F500)
        OktavEnumList.Add(Frequenz.N30F1000)
        OktavEnumList.Add(Frequenz.N33F2000)
        OktavEnumList.Add(Frequenz.N36F4000)
        OktavEnumList.Add(Frequenz.N39F8000)
        OktavEnumList.Add(Frequenz.N42F16000)

        'Initiallisiert mit Terzeinteilung für ABCZ Bewertung
        Dim TerzEnumPairsList As Type = GetType(Frequenz)

        ' Enum.GetValues yields the 36 Frequenz values sorted ascending, which is the band order
        ' TerzToOktav relies on when it walks this array by index.
        TerzEnumList = [Enum].GetValues(TerzEnumPairsList)
        ABewertung.Add(Frequenz.N08F6_3, -85.4)
        ABewertung.Add(Frequenz.N09F8, -77.8)
        ABewertung.Add(Frequenz.N10F10, -70.4)
        ABewertung.Add(Frequenz.N11F12_5, -63.4)
        ABewertung.Add(Frequenz.N12F16, -56.7)
        ABewertung.Add(Frequenz.N13F20, -50.5)
        ABewertung.Add(Frequenz.N14F25, -44.7)
        ABewertung.Add(Frequenz.N15F31_5, -39.4)
        ABewertung.Add(Frequenz.N16F40, -34.6)
        ABewertung.Add(Frequenz.N17F50, -30.2)
        ABewertung.Add(Frequenz.N18F63, -26.2)
        ABewertung.Add(Frequenz.N19F80, -22.5)
        ABewertung.Add(Frequenz.N20F100, -19.1)
        ABewertung.Add(Frequenz.N21F125, -16.1)
        ABewertung.Add(Frequenz.N22F160, -13.4)
        ABewertung.Add(Frequenz.N23F200, -10.9)
        ABewertung.Add(Frequenz.N24F250, -8.6)
        ABewertung.Add(Frequenz.N25F315, -6.6)
        ABewertung.Add(Frequenz.N26F400, -4.8)
        ABewertung.Add(Frequenz.N27F500, -3.2)
        ABewertung.Add(Frequenz.N28F630, -1.9)
        ABewertung.Add(Frequenz.N29F800, -0.8)
        ABewertung.Add(Frequenz.N30F1000, 0)
        ABewertung.Add(Frequenz.N31F1250, 0.6)
        ABewertung.Add(Frequenz.N32F1600, 1)
        ABewertung.Add(Frequenz.N33F2000, 1.2)
        ABewertung.Add(Frequenz.N34F2500, 1.3)
        ABewertung.Add(Frequenz.N35F3150, 1.2)
        ABewertung.Add(Frequenz.N36F4000, 1)
        ABewertung.Add(Frequenz.N37F5000, 0.5)
        ABewertung.Add(Frequenz.N38F6300, -0.1)
        ABewertung.Add(Frequenz.N39F8000, -1.1)
        ABewertung.Add(Frequenz.N40F10000, -2.5)
        ABewertung.Add(Frequenz.N41F12500, -4.3)
        ABewertung.Add(Frequenz.N42F16000, -6.6)
        ABewertung.Add(Frequenz.N43F20000, -9.3)
        BBewertung.Add(Frequenz.N08F6_3, -38.2)
        BBewertung.Add(Frequenz.N09F8, -38.2)
        BBewertung.Add(Frequenz.N10F10, -38.2)
        BBewertung.Add(Frequenz.N11F12_5, -33.2)
        BBewertung.Add(Frequenz.N12F16, -28.5)
        BBewertung.Add(Frequenz.N13F20, -24.2)
        BBewertung.Add(Frequenz.N14F25, -20.4)
        BBewertung.Add(Frequenz.N15F31_5, -17.1)
        BBewertung.Add(Frequenz.N16F40, -14.2)
        BBewertung.Add(Frequenz.N17F50, -11.6)
        BBewertung.Add(Frequenz.N18F63, -9.3)
        BBewertung.Add(Frequenz.N19F80, -7.4)
        BBewertung.Add(Frequenz.N20F100, -5.6)
        BBewertung.Add(Frequenz.N21F125, -4.2)
        BBewertung.Add(Frequenz.N22F160, -3)
        BBewertung.Add(Frequenz.N23F200, -2)
        BBewertung.Add(Frequenz.N24F250, -1.3)
        BBewertung.Add(Frequenz.N25F315, -0.8)
        BBewertung.Add(Frequenz.N26F400, -0.5)
        BBewertung.Add(Frequenz.N27F500, -0.3)
        BBewertung.Add(Frequenz.N28F630, -0.1)
        BBewertung.Add(Frequenz.N29F800, 0)
        BBewertung.Add(Frequenz.N30F1000, 0)
        BBewertung.Add(Frequenz.N31F1250, 0)
        BBewertung.Add(Frequenz.N32F1600, 0)
        BBewertung.Add(Frequenz.N33F2000, -0.1)
        BBewertung.Add(Frequenz.N34F2500, -0.2)
        BBewertung.Add(Frequenz.N35F3150, -0.4)
        BBewertung.Add(Frequenz.N36F4000, -0.7)
        BBewertung.Add(Frequenz.N37F5000, -1.2)
        BBewertung.Add(Frequenz.N38F6300, -1.9)
        BBewertung.Add(Frequenz.N39F8000, -2.9)
        BBewertung.Add(Frequenz.N40F10000, -4.3)
        BBewertung.Add(Frequenz.N41F12500, -6.1)
        BBewertung.Add(Frequenz.N42F16000, -8.4)
        BBewertung.Add(Frequenz.N43F20000, -11.1)
        CBewertung.Add(Frequenz.N08F6_3, -21.3)
        CBewertung.Add(Frequenz.N09F8, -17.7)
        CBewertung.Add(Frequenz.N10F10, -14.3)
        CBewertung.Add(Frequenz.N11F12_5, -11.2)
        CBewertung.Add(Frequenz.N12F16, -8.5)
        CBewertung.Add(Frequenz.N13F20, -6.2)
        CBewertung.Add(Frequenz.N14F25, -4.4)
        CBewertung.Add(Frequenz.N15F31_5, -3)
        CBewertung.Add(Frequenz.N16F40, -2)
        CBewertung.Add(Frequenz.N17F50, -1.3)
        CBewertung.Add(Frequenz.N18F63, -0.8)
        CBewertung.Add(Frequenz.N19F80, -0.5)
        CBewertung.Add(Frequenz.N20F100, -0.3)
        CBewertung.Add(Frequenz.N21F125, -0.2)
        CBewertung.Add(Frequenz.N22F160, -0.1)
        CBewertung.Add(Frequenz.N23F200, 0)
        CBewertung.Add(Frequenz.N24F250, 0)
        CBewertung.Add(Frequenz.N25F315, 0)
        CBewertung.Add(Frequenz.N26F400, 0)
        CBewertung.Add(Frequenz.N27F500, 0)
        CBewertung.Add(Frequenz.N28F630, 0)
        CBewertung.Add(Frequenz.N29F800, 0)
        CBewertung.Add(Frequenz.N30F1000, 0)
        CBewertung.Add(Frequenz.N31F1250, 0)
        CBewertung.Add(Frequenz.N32F1600, -0.1)
        CBewertung.Add(Frequenz.N33F2000, -0.2)
        CBewertung.Add(Frequenz.N34F2500, -0.3)
        CBewertung.Add(Frequenz.N35F3150, -0.5)
        CBewertung.Add(Frequenz.N36F4000, -0.8)
        CBewertung.Add(Frequenz.N37F5000, -1.3)
        CBewertung.Add(Frequenz.N38F6300, -2.0)
        CBewertung.Add(Frequenz.N39F8000, -3)
        CBewertung.Add(Frequenz.N40F10000, -4.4)
        CBewertung.Add(Frequenz.N41F12500, -6.2)
        CBewertung.Add(Frequenz.N42F16000, -8.5)
        CBewertung.Add(Frequenz.N43F20000, -11.2)
    End Sub

    '<summary>
    'A-bewertetes Oktavspektrum
    ReadOnly Property getFreq_Okt_A() As Dictionary(Of Frequenz, SpekValue)
        Get
            ' A third-octave spectrum is converted as in getFreq_Okt. Otherwise reads only
            ' Spektrum1.SOkt; if that dictionary is empty, every band keeps its initial -200.
            Dim rValue As Spektrum = New Spektrum(SpekTyp.Oktavspektrum, FreqBewertung.A)

            Select Case Spektrum1.SpektrenTyp
                Case SpekTyp.Terzspektrum
                    TerzToOktav(FreqBewertung.A)
                    Return Spektrum1.SOkt
            End Select

            ' Same band-wise change as the A branch of getFreq_Okt. Example at 63 Hz with a
            ' C-weighted 70 dB: 70 - (-0.8) + (-26.2) = 44.6 dB(A).
            Select Case Spektrum1.Frequenzbewertung
                Case FreqBewertung.A
                    For Each x In Spektrum1.SOkt
                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel
                    Next
                Case FreqBewertung.B
                    For Each x In Spektrum1.SOkt
                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.BBewertung(x.Key) + Me.ABewertung(x.Key)
                    Next
                Case FreqBewertung.C
                    For Each x In Spektrum1.SOkt
                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.CBewertung(x.Key) + Me.ABewertung(x.Key)
                    Next
                Case FreqBewertung.Z
                    For Each x In Spektrum1.SOkt
                        ' Z carries no correction, so only the A offset is added, e.g. 60 dB at
                        ' 125 Hz becomes 60 + (-16.1) = 43.9 dB(A).
                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel + Me.ABewertung(x.Key)
                    Next
            End Select

            Return rValue.SOkt
        End Get
    End Property

    '<summary>
    'Bewertetet Spektrum (Oktav)
    Default ReadOnly Property getFreq_Okt(ByVal Bewertung As FreqBewertung) As Dictionary(Of Frequenz, SpekValue)
        Get
            ' Default property, so Me(FreqBewertung.A) calls it. For octave or single-value input
            ' it returns a new dictionary of twelve octave bands, holding the levels of
            ' Spektrum1.SOkt shifted from Spektrum1's own weighting to Bewertung; any band absent
            ' from Spektrum1.SOkt stays at -200.
            Dim rValue As Spektrum = New Spektrum(SpekTyp.Oktavspektrum, Bewertung)

            Select Case Spektrum1.SpektrenTyp
                Case SpekTyp.Terzspektrum
                    ' The returned dictionary is Spektrum1.SOkt itself, not rValue, so a later
                    ' call with another weighting overwrites the levels a caller still holds.
                    TerzToOktav(Bewertung)
                    Return Spektrum1.SOkt

                Case Else
                    ' Outer choice is the target weighting, inner the weighting Spektrum1 carries.
                    ' Each branch applies level - source correction + target correction, drops a
                    ' term where it is Z and copies the level where both agree. Example at 4000
                    ' Hz, A-weighted 55 dB to B: 55 - 1 + (-0.7) = 53.3 dB.
                    Select Case Bewertung
                        Case FreqBewertung.A
                            Select Case Spektrum1.Frequenzbewertung
                                Case FreqBewertung.A
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel
                                    Next
                                Case FreqBewertung.B
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.BBewertung(x.Key) + Me.ABewertung(x.Key)
                                    Next
                                Case FreqBewertung.C
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.CBewertung(x.Key) + Me.ABewertung(x.Key)
                                    Next
                                Case FreqBewertung.Z
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel + Me.ABewertung(x.Key)
                                    Next
                            End Select
                        Case FreqBewertung.B
                            Select Case Spektrum1.Frequenzbewertung
                                Case FreqBewertung.A
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.ABewertung(x.Key) + Me.BBewertung(x.Key)
                                    Next
                                Case FreqBewertung.B
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel
                                    Next
                                Case FreqBewertung.C
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.CBewertung(x.Key) + Me.BBewertung(x.Key)
                                    Next
                                Case FreqBewertung.Z
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel + Me.BBewertung(x.Key)
                                    Next
                            End Select

                        Case FreqBewertung.C
                            Select Case Spektrum1.Frequenzbewertung
                                Case FreqBewertung.A
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.ABewertung(x.Key) + Me.CBewertung(x.Key)
                                    Next
                                Case FreqBewertung.B
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.BBewertung(x.Key) + Me.CBewertung(x.Key)
                                    Next
                                Case FreqBewertung.C
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel
                                    Next
                                Case FreqBewertung.Z
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel + Me.CBewertung(x.Key)
                                    Next
                            End Select

                        ' Removing a weighting subtracts its correction, e.g. an A-weighted 40 dB
                        ' at 63 Hz becomes 40 - (-26.2) = 66.2 dB unweighted.
                        Case FreqBewertung.Z
                            Select Case Spektrum1.Frequenzbewertung
                                Case FreqBewertung.A
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.ABewertung(x.Key)
                                    Next
                                Case FreqBewertung.B
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.BBewertung(x.Key)
                                    Next
                                Case FreqBewertung.C
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel - Me.CBewertung(x.Key)
                                    Next
                                Case FreqBewertung.Z
                                    For Each x In Spektrum1.SOkt
                                        rValue.SOkt(x.Key).Pegel = x.Value.Pegel
                                    Next
                            End Select
                    End Select
            End Select


            Return rValue.SOkt
        End Get

    End Property
    '<summary>
    'Bewertetes Spektrum Terz
    ReadOnly Property getFreq_Terz(ByVal Bewertung As FreqBewertung) As Dictionary(Of Frequenz, SpekValue)
        Get
            ' Same conversion as getFreq_Okt, but over Spektrum1.STerz and with no check of the
            ' spectrum type, so an octave or single-value Spektrum1, whose STerz is empty, yields
            ' all 36 bands at -200. This path never changes Spektrum1.
            Dim rValue As Spektrum = New Spektrum(SpekTyp.Terzspektrum, Bewertung)

            Select Case Bewertung
                Case FreqBewertung.A
                    Select Case Spektrum1.Frequenzbewertung
                        Case FreqBewertung.A
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel
                            Next
                        Case FreqBewertung.B
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel - Me.BBewertung(x.Key) + Me.ABewertung(x.Key)
                            Next
                        Case FreqBewertung.C
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel - Me.CBewertung(x.Key) + Me.ABewertung(x.Key)
                            Next
                        Case FreqBewertung.Z
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel + Me.ABewertung(x.Key)
                            Next
                    End Select
                Case FreqBewertung.B
                    Select Case Spektrum1.Frequenzbewertung
                        Case FreqBewertung.A
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel - Me.ABewertung(x.Key) + Me.BBewertung(x.Key)
                            Next
                        Case FreqBewertung.B
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel
                            Next
                        Case FreqBewertung.C
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel - Me.CBewertung(x.Key) + Me.BBewertung(x.Key)
                            Next
                        Case FreqBewertung.Z
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel + Me.BBewertung(x.Key)
                            Next
                    End Select

                Case FreqBewertung.C
                    Select Case Spektrum1.Frequenzbewertung
                        Case FreqBewertung.A
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel - Me.ABewertung(x.Key) + Me.CBewertung(x.Key)
                            Next
                        Case FreqBewertung.B
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel - Me.BBewertung(x.Key) + Me.CBewertung(x.Key)
                            Next
                        Case FreqBewertung.C
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel
                            Next
                        Case FreqBewertung.Z
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel + Me.CBewertung(x.Key)
                            Next
                    End Select

                Case FreqBewertung.Z
                    Select Case Spektrum1.Frequenzbewertung
                        Case FreqBewertung.A
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel - Me.ABewertung(x.Key)
                            Next
                        Case FreqBewertung.B
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel - Me.BBewertung(x.Key)
                            Next
                        Case FreqBewertung.C
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel - Me.CBewertung(x.Key)
                            Next
                        Case FreqBewertung.Z
                            For Each x In Spektrum1.STerz
                                rValue.STerz(x.Key).Pegel = x.Value.Pegel
                            Next
                    End Select

            End Select

            Return rValue.STerz
        End Get
    End Property

    ''' <summary>
    ''' Spectrum read by every getter and rewritten by TerzToOktav; Nothing until SetSpektrum1 is
    ''' assigned.
    ''' </summary>
    Private Spektrum1 As Spektrum
    WriteOnly Property SetSpektrum1 As Spektrum
        Set(value As Spektrum)
            ' Only the reference is stored, so later edits to the caller's object show up in every
            ' getter, and TerzToOktav's rewrite of SOkt shows up in the caller's object.
            Spektrum1 = value
        End Set
    End Property



    '<summary>
    'A-bewertetes Oktavspektrum als SpekternClass.Spektrum
    ReadOnly Property GetSpektrum As SpekternClass.Spektrum
        Get
            ' For a third-octave Spektrum1, the Me(FreqBewertung.A) call below runs TerzToOktav
            ' and so replaces Spektrum1.SOkt.
            Dim rValue As New SpekternClass.Spektrum
          
            Dim Dic = Me(FreqBewertung.A)

            ' Only the eight octaves from 63 Hz to 8 kHz are taken; the N09F8, N12F16, N15F31_5
            ' and N42F16000 bands are left out. GetValue rounds each level to one decimal.
            rValue.S63 = Dic(Frequenz.N18F63).GetValue
            rValue.S125 = Dic(Frequenz.N21F125).GetValue
            rValue.S250 = Dic(Frequenz.N24F250).GetValue
            rValue.S500 = Dic(Frequenz.N27F500).GetValue
            rValue.S1000 = Dic(Frequenz.N30F1000).GetValue
            rValue.S2000 = Dic(Frequenz.N33F2000).GetValue
            rValue.S4000 = Dic(Frequenz.N36F4000).GetValue
            rValue.S8000 = Dic(Frequenz.N39F8000).GetValue

            ' The cap works from above only; a band still at -200 passes through unchanged.
            If rValue.S63 > 200 Then rValue.S63 = 200
            If rValue.S125 > 200 Then rValue.S125 = 200
            If rValue.S250 > 200 Then rValue.S250 = 200
            If rValue.S500 > 200 Then rValue.S500 = 200
            If rValue.S1000 > 200 Then rValue.S1000 = 200
            If rValue.S2000 > 200 Then rValue.S2000 = 200
            If rValue.S4000 > 200 Then rValue.S4000 = 200
            If rValue.S8000 > 200 Then rValue.S8000 = 200
          

            ' Kommentar and OrgMesswert are copied from Spektrum1 as stored, independent of the
            ' weighting change.
            rValue.Kommentar = Me.Spektrum1.Kommentar
            rValue.OrginalSpektrum = Me.Spektrum1.OrgMesswert

            ' Both calls run after all bands and texts are set, so they see the capped A-weighted
            ' levels.
            rValue.calcEmission()
            rValue.calcLw()
            Return rValue
        End Get
    End Property

    '<summary>
    'Gesamtsumme des Spektrums

    ReadOnly Property GetSumme() As Double
        Get
            ' Energetic sum of the levels as stored, in Spektrum1's own weighting: 10*log10 of the
            ' sum of 10^(L/10). Example: two bands of 60 dB give 10*log10(2*10^6) ≈ 63.0 dB. A
            ' band at -200 adds 10^-20 and leaves the result unchanged; an empty dictionary gives
            ' Log10(0), i.e. negative infinity. Einzahlwert returns 0.
            Select Case Spektrum1.SpektrenTyp
                Case SpekTyp.Oktavspektrum 'Oktavspektrum

                    Dim summe As Double = 0
                    Dim Gesamtsumme As Double = 0
                    For Each x In Me.Spektrum1.SOkt
                        summe = summe + 10 ^ (0.1 * x.Value.Pegel)
                    Next
                        Gesamtsumme = 10 * Math.Log10(summe)
                    Return Gesamtsumme

                Case SpekTyp.Terzspektrum 'Terzspektrum
                    Dim Terzsumme As Double = 0
                    For Each x In Me.Spektrum1.STerz
                        Terzsumme = Terzsumme + 10 ^ (0.1 * x.Value.Pegel)
                    Next
                        Terzsumme = 10 * Math.Log10(Terzsumme)
                    Return Terzsumme
                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Same energetic sum, taken after converting to Bewertung. Octave spectra go through the
    ''' default property and third-octave spectra through getFreq_Terz, so a third-octave Spektrum1
    ''' is summed over its 36 bands and its SOkt is left untouched.
    ''' </summary>
    ReadOnly Property GetSumme(ByVal Bewertung As FreqBewertung) As Double
        Get
            Select Case Spektrum1.SpektrenTyp
                Case SpekTyp.Oktavspektrum 'Oktavspektrum
                    Dim summe As Double = 0
                    Dim Gesamtsumme As Double = 0
                    Dim Dic_Spektrum As New Dictionary(Of Frequenz, SpekValue)
                    Dic_Spektrum = Me(Bewertung)
                    For Each x In Dic_Spektrum
                        summe = summe + 10 ^ (0.1 * x.Value.Pegel)

                    Next
                    Gesamtsumme = 10 * Math.Log10(summe)
                    Return Gesamtsumme

                Case SpekTyp.Terzspektrum 'Terzspektrum
                    Dim Terzsumme As Double = 0
                    Dim TerzGesamtsumme As Double = 0
                    Dim Dic_Spektrum As New Dictionary(Of Frequenz, SpekValue)
                    Dic_Spektrum = getFreq_Terz(Bewertung)

                  
                    For Each x In Dic_Spektrum
                        Terzsumme = Terzsumme + 10 ^ (0.1 * x.Value.Pegel)

                    Next
                    TerzGesamtsumme = 10 * Math.Log10(Terzsumme)
                    Return TerzGesamtsumme

                Case Else
                    Return 0
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Recomputes Spektrum1.SOkt from the third-octave levels converted to _Bewertung, giving each
    ''' octave the energetic sum of its three third-octave bands. The result is kept in Spektrum1
    ''' rather than returned, which is why the getters return Spektrum1.SOkt after calling this.
    ''' </summary>
    Sub TerzToOktav(ByVal _Bewertung As FreqBewertung)
        Dim z As Integer
        Dim oktav As New Spektrum(SpekTyp.Oktavspektrum, _Bewertung)
        Dim terz As New Dictionary(Of Frequenz, SpekValue)
        Dim i As Integer
        ' Weighting is applied per third-octave band before summing, so each octave level already
        ' carries _Bewertung.
        terz = getFreq_Terz(_Bewertung)

        ' Clearing and re-adding resets every octave to -200 first, so no level from an earlier
        ' call or weighting survives.
        Spektrum1.SOkt.Clear()
        For Each Oktave In OktavEnumList
            Spektrum1.SOkt.Add(Oktave, New SpekValue(Oktave))
        Next
        i = 0
        z = 0
        '<summary>
        '<remarks> Dreierschritte  ,ausser die N36_16000 Frequenz -> Keine Dreiergruppe
        Do
            ' The group starts at i = 3z. For z = 0 it takes indices 0, 1, 2 (6, 8, 10 Hz) for
            ' N09F8; for z = 10 it takes 30, 31, 32 (6300, 8000, 10000 Hz) for N39F8000. Example:
            ' 50, 50 and 50 dB give 10*log10(3*10^5) ≈ 54.8 dB.
            Dim rechnung As Double = 10 ^ (0.1 * terz(TerzEnumList(i)).Pegel) _
            + 10 ^ (0.1 * terz(TerzEnumList(i + 1)).Pegel) _
            + 10 ^ (0.1 * terz(TerzEnumList(i + 2)).Pegel)

            Spektrum1.SOkt(OktavEnumList(z)).Pegel = 10 * Math.Log10(rechnung)

            z = z + 1
            i = i + 3
            ' The z test ends the loop first, after eleven groups, when z is 11 and i is 33.
            ' Indices 33 to 35 (12500, 16000, 20000 Hz) are never summed, so N42F16000 stays at
            ' -200.
            If (i >= 36) Or (z >= 11) Then
                Exit Do
            End If

        Loop
    End Sub

    '<summmary>
    'Spektrum
    Public Class Spektrum
        ''' <summary>
        ''' Holds one measured spectrum. Its type and weighting are fixed at construction, and the
        ''' dictionary that matches the type is pre-filled with every band at -200, so AddValue and
        ''' AddValues can write by key.
        ''' </summary>
        Private _SpektrenTyp As SpekTyp

        ''' <summary>
        ''' Public and mutable: TerzToOktav clears and refills SOkt of a third-octave spectrum,
        ''' which the constructor leaves empty.
        ''' </summary>
        Public SOkt As New Dictionary(Of Frequenz, SpekValue)
        Public STerz As New Dictionary(Of Frequenz, SpekValue)
        Private _Frequenzbewertung As FreqBewertung
        ''' <summary>
        ''' Same band lists and order as in SpektenToolbox, so the positions AddValues uses match
        ''' the grouping in TerzToOktav.
        ''' </summary>
        Private OktavEnumList As New List(Of Frequenz)
        Private TerzEnumList As Array

        Public Kommentar As String = ""
        Public OrgMesswert As String

        ''' <summary>
        ''' The weighting is only stored as a label here; no level is adjusted when it is set.
        ''' </summary>
        Public Sub New(ByVal SpektrenTyp As SpekTyp, ByVal _FBewertung As FreqBewertung)
            _Frequenzbewertung = _FBewertung
            _SpektrenTyp = SpektrenTyp
            OktavEnumList.Add(Frequenz.N09F8)
            OktavEnumList.Add(Frequenz.N12F16)
            OktavEnumList.Add(Frequenz.N15F31_5)
            OktavEnumList.Add(Frequenz.N18F63)
            OktavEnumList.Add(Frequenz.N21F125)
            OktavEnumList.Add(Frequenz.N24F250)
            OktavEnumList.Add(Frequenz.N27F500)
            OktavEnumList.Add(Frequenz.N30F1000)
            OktavEnumList.Add(Frequenz.N33F2000)
            OktavEnumList.Add(Frequenz.N36F4000)
            OktavEnumList.Add(Frequenz.N39F8000)
            OktavEnumList.Add(Frequenz.N42F16000)

            Dim TerzEnumPairsList As Type = GetType(Frequenz)

            TerzEnumList = [Enum].GetValues(TerzEnumPairsList)
            ' Einzahlwert matches no case and leaves both dictionaries empty, so AddValue and
            ' AddValues write nothing for it.
            Select Case _SpektrenTyp
                Case SpekTyp.Oktavspektrum


                    For Each e In OktavEnumList
                        SOkt.Add(e, New SpekValue(e))
                    Next
                Case SpekTyp.Terzspektrum

                    For Each e In TerzEnumList
                        STerz.Add(e, New SpekValue(e))
                    Next
            End Select
        End Sub


        ReadOnly Property Frequenzbewertung() As FreqBewertung
            Get
                Return _Frequenzbewertung
            End Get
        End Property
        ReadOnly Property SpektrenTyp() As SpekTyp
            Get
                Return _SpektrenTyp
            End Get
        End Property

        ''' <summary>
        ''' Writes value.Pegel into the existing band value.Mfreq. The key must be one the
        ''' constructor added (an octave centre for an octave spectrum), or the Dictionary indexer
        ''' throws KeyNotFoundException. Only the level is copied; the passed SpekValue object is
        ''' not stored.
        ''' </summary>
        WriteOnly Property AddValue As SpekValue
            Set(ByVal value As SpekValue)
                Select Case _SpektrenTyp
                    Case SpekTyp.Oktavspektrum
                        SOkt(value.Mfreq).Pegel = value.Pegel
                    Case SpekTyp.Terzspektrum
                        STerz(value.Mfreq).Pegel = value.Pegel
                End Select
            End Set

        End Property
        ''' <summary>
        ''' Writes levels by position: element i goes to the i-th octave or third-octave band in
        ''' ascending frequency, so {"55", "60"} on an octave spectrum sets 8 Hz to 55 and 16 Hz to
        ''' 60. Each string is converted to Single with the current culture, and a non-numeric entry
        ''' throws InvalidCastException.
        ''' </summary>
        WriteOnly Property AddValues As String()
            Set(ByVal value As String())
                Select Case _SpektrenTyp
                    Case SpekTyp.Oktavspektrum
                        Dim i As Integer = 0
                        Do
                            SOkt(OktavEnumList(i)).Pegel = value(i)
                            i = i + 1
                            ' The write comes before this test, so at least one element is
                            ' required. Entries beyond 12 (or 36 for third-octaves) are ignored,
                            ' and bands without an entry keep -200.
                            If i >= 12 Or i >= value.Length Then
                                Exit Do
                            End If
                        Loop

                    Case SpekTyp.Terzspektrum
                        Dim i As Integer = 0
                        Do
                            STerz(TerzEnumList(i)).Pegel = value(i)
                            i = i + 1
                            If i >= 36 Or i >= value.Length Then
                                Exit Do
                            End If
                        Loop
                End Select

            End Set
        End Property


    End Class

    '<summary>
    'Speicherstruktur zum Einbinden eines Spektrums
    'Aufbau Oktav / Terz-Spektrum mit dem entsprechenden Pegelwert
    Public Class SpekValue
        'Mittenfrequenz
        Public Mfreq As Frequenz
        ''' <summary>
        ''' Single precision, so the Double values assigned by the second constructor and by all
        ''' conversions are narrowed. A band holds -200 until a level is written.
        ''' </summary>
        Public Pegel As Single

        Public Sub New(ByVal _Oktave As Frequenz)

            Mfreq = _Oktave
            Pegel = -200

        End Sub
        Public Sub New(ByVal _Oktave As Frequenz, ByVal _Pegel As Double)

            Mfreq = _Oktave
            Pegel = _Pegel
        End Sub

        ''' <summary>
        ''' Rounds the stored level to Digits decimals, one by default; GetSpektrum reads its band
        ''' values through this.
        ''' </summary>
        ReadOnly Property GetValue(Optional ByVal Digits As Integer = 1) As Double
            Get
                Return Math.Round(Pegel, Digits)
            End Get
        End Property



    End Class
    Shared Function N_to_Frequenz(ByVal _n As Integer) As Single
        Return 0
    End Function
End Class
