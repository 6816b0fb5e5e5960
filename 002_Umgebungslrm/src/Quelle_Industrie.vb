' Turns one industrial noise source shape from a TatukGIS layer into a source object. The
' constructor reads the shape's attributes through the per-layer key-to-column map in
' LayerV.LayerListe and looks up an emission spectrum (SPECT_ID) and a second spectrum (R_ID) in
' their databases. The three period levels Lw_Lme_D/E/N are derived on each read by loading this
' object's distance, area count and per-period counts into the shared Spekt object and calling
' calcLw. When _calcLw is True, the constructor ends by writing those levels back into the shape's
' LW_D/LW_E/LW_N columns. Everything the level getters use must already be loaded when that
' write-back runs.
Imports TatukGIS.NDK

Public Class Quelle_Industrie
    Inherits Quelle

    ''' <summary>
    ''' Returns the raw attribute value for a logical key, with no conversion. The key is resolved
    ''' to the layer's actual column name through the mapping registered under the shape's layer
    ''' name.
    ''' </summary>
    Public Function GetFieldValue(ByVal _shape As TGIS_Shape, ByVal FeldKey As String) As Object
        Dim Feldname As String

        Feldname = LayerV.LayerListe(_shape.Layer.Name).GetFeldName(FeldKey)
        ' An empty column name means this layer maps no column to the key, so the result is
        ' Nothing instead of a field read.
        If Not Feldname = "" Then
            Return _shape.GetField(Feldname)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Every attribute block below follows the same pattern. When the layer maps no column for a
    ''' key, the backing field keeps its default: Nothing for strings, 0 for numbers and False for
    ''' the flag.
    ''' </summary>
    Public Sub New(ByVal Shape As TGIS_Shape, Optional ByVal _calcLw As Boolean = True)
        Dim Spalten_Name As String


        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("NR")
        ' Text fields take the value returned by GetField through implicit conversion, without
        ' Val.
        If Not Spalten_Name = "" Then _NR = Shape.GetField(Spalten_Name)

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("NAME")
        If Not Spalten_Name = "" Then _NAME = Shape.GetField(Spalten_Name)

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("GROUP")
        If Not Spalten_Name = "" Then _Group = Shape.GetField(Spalten_Name)

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("SOURCE_TYP")
        If Not Spalten_Name = "" Then SOURCE_TYP = Shape.GetField(Spalten_Name)

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("Z1_Rel")
        ' Val parses the leading numeric part of the value's text with "." as the decimal point,
        ' whatever the culture. For example "12.5 m" gives 12.5, and "abc" or an empty value gives
        ' 0.
        If Not Spalten_Name = "" Then _Z1_Rel = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("Z1_Abs")
        If Not Spalten_Name = "" Then _Z1_Abs = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("Z2_Rel")
        If Not Spalten_Name = "" Then _Z2_Rel = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("Z2_Abs")
        If Not Spalten_Name = "" Then _Z2_Abs = Val(Shape.GetField(Spalten_Name))


        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("EMI_TYPE")
        ' Stored as Integer by implicit conversion rather than through Val as the numeric fields
        ' below are.
        If Not Spalten_Name = "" Then _EMI_TYPE = Shape.GetField(Spalten_Name)

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("KO_W")
        If Not Spalten_Name = "" Then _KO_W = Shape.GetField(Spalten_Name)

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("K_T")
        If Not Spalten_Name = "" Then _K_T = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("K_I")
        If Not Spalten_Name = "" Then _K_I = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("Cd")
        If Not Spalten_Name = "" Then _Cd = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("Num_Add_D")
        If Not Spalten_Name = "" Then _Num_Add_D = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("Num_Add_E")
        If Not Spalten_Name = "" Then _Num_Add_E = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("Num_Add_N")
        If Not Spalten_Name = "" Then _Num_Add_N = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("DISTANCE")
        If Not Spalten_Name = "" Then _DISTANCE = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("NR_AREA")
        If Not Spalten_Name = "" Then _NR_AREA = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("NUMBER_D")
        If Not Spalten_Name = "" Then _Number_D = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("NUMBER_E")
        If Not Spalten_Name = "" Then _Number_E = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("NUMBER_N")
        If Not Spalten_Name = "" Then _Number_N = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("SR")
        If Not Spalten_Name = "" Then _SR = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("V")
        If Not Spalten_Name = "" Then _V = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("USE_TE")
        ' Any numeric value other than zero turns the flag on. "1" or "2" gives True; "0", an
        ' empty value or non-numeric text gives False.
        If Not Spalten_Name = "" Then _useTE = Val(Shape.GetField(Spalten_Name)) <> 0


        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("TE_D")
        If Not Spalten_Name = "" Then _TE_D = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("TE_E")
        If Not Spalten_Name = "" Then _TE_E = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("TE_N")
        If Not Spalten_Name = "" Then _TE_N = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("MEANFREQ")
        If Not Spalten_Name = "" Then _MEANFREQ = Val(Shape.GetField(Spalten_Name))

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("SPECT_ID")
        ' When no spectrum matches the ID, Spekt stays Nothing. Then Lw_Lme_D/E/N return -200,
        ' Emission returns -99 and R_CD returns 0.
        If Not Spalten_Name = "" Then
            _SPECT_ID = Shape.GetField(Spalten_Name)
            Spekt = Spek_dB.FindSpektrumByID(_SPECT_ID)
            If Not IsNothing(Spekt) Then Spekt_Vorhanden = True
        End If

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("R_ID")
        ' RSpek is only used by R_CD, which needs both this spectrum and Spekt to be present.
        If Not Spalten_Name = "" Then
            _R_ID = Shape.GetField(Spalten_Name)
            RSpek = RSpek_dB.FindSpektrumByID(_R_ID)
            If Not IsNothing(RSpek) Then RSpek_Vorhanden = True
        End If


        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("Directivity")
        If Not Spalten_Name = "" Then _Directivity = Shape.GetField(Spalten_Name)

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("Picture")
        If Not Spalten_Name = "" Then _Picture = Shape.GetField(Spalten_Name)

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("TRANSP_ID")
        If Not Spalten_Name = "" Then _TRANSP_ID = Shape.GetField(Spalten_Name)

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("UID")
        If Not Spalten_Name = "" Then _UID = Shape.GetField(Spalten_Name)

        Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("STATUS")
        If Not Spalten_Name = "" Then _Status = Shape.GetField(Spalten_Name)

        ' This block must stay after every read above, because the Lw getters depend on Spekt,
        ' RSpek, _DISTANCE, _NR_AREA, _Cd and the per-period counts.
        If _calcLw Then
            ' SetField goes to the instance returned by MakeEditable, so the parameter is
            ' reassigned to point at that instance.
            Shape = Shape.MakeEditable()

            Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("LW_D")
            ' Each of these reads runs a full calcLw for its period. Without a spectrum the value
            ' written is -200.
            If Not Spalten_Name = "" Then Shape.SetField(Spalten_Name, Lw_Lme_D)

            Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("LW_E")
            If Not Spalten_Name = "" Then Shape.SetField(Spalten_Name, Lw_Lme_E)

            Spalten_Name = LayerV.LayerListe(Shape.Layer.Name).GetFeldName("LW_N")
            If Not Spalten_Name = "" Then Shape.SetField(Spalten_Name, Lw_Lme_N)


        End If
    End Sub


    Private _NR As String
    Public Overrides ReadOnly Property NR As String
        Get
            Return _NR
        End Get
    End Property
    Private _NAME As String
    Public Overrides ReadOnly Property NAME As String
        Get
            Return _NAME
        End Get
    End Property
    Private _Group As String
    Public Overrides ReadOnly Property GROUP As String
        Get
            Return _Group
        End Get
    End Property

    ''' <summary>
    ''' Raw attribute values as read by the constructor. Several of these are exposed only through
    ''' the plain accessors further down.
    ''' </summary>
    Private SOURCE_TYP As String
    Private _Z1_Rel As Double
    Private _Z1_Abs As Double
    Private _Z2_Rel As Double
    Private _Z2_Abs As Double
    Private _EMI_TYPE As Integer
    Private _KO_W As Double
    Private _K_T As Double
    Private _K_I As Double
    Private _Cd As Double

    ''' <summary>
    ''' The _D, _E and _N suffixes hold one value per period. The getter for each period feeds only
    ''' its own pair of NumAdd and Number into Spekt.
    ''' </summary>
    Private _Num_Add_D As Double
    Private _Num_Add_E As Double
    Private _Num_Add_N As Double
    Private _DISTANCE As Double
    Private _NR_AREA As Double

    Private _Number_D As Double
    Private _Number_E As Double
    Private _Number_N As Double
    Private _SR As Double
    Private _V As Double
    Private _TE_D As Double
    Private _TE_E As Double
    Private _TE_N As Double
    Private _useTE As Boolean
    Private _MEANFREQ As Double
    Private _SPECT_ID As String
    Private _R_ID As String
    Private _Directivity As String

    Private _Picture As String
    Private _TRANSP_ID As String
    Private _UID As String
    Private _Status As Double

    ''' <summary>
    ''' Spekt is shared by all three Lw getters and is mutated by them. Each getter overwrites every
    ''' input it uses before calling calcLw, so the order of the D, E and N reads does not change
    ''' their results.
    ''' </summary>
    Private Spekt As SpekternClass.Spektrum
    Private Spekt_Vorhanden As Boolean = False
    Private RSpek As RSpekternClass.RSpektrum
    Private RSpek_Vorhanden As Boolean = False

    ''' <summary>
    ''' Returns the day level. It loads the distance, area count and day counts plus the R_CD
    ''' correction into Spekt, runs calcLw and returns Spekt.Lw. Every read recomputes the value and
    ''' leaves Spekt holding the day inputs.
    ''' </summary>
    Public Overrides ReadOnly Property Lw_Lme_D As Double
        Get
            If Not IsNothing(Spekt) Then
                Spekt.BezAbstand = _DISTANCE 'Wie berechne [dB] ohne Richtwirkung
                Spekt.Anz_Area = _NR_AREA
                Spekt.NumAdd = _Num_Add_D
                Spekt.Number = _Number_D
                ' R_CD builds new Spektrum objects on each call, so this assignment costs a
                ' spectrum subtraction every time a level is read.
                Spekt.cd_R = R_CD()

                Spekt.calcLw()


                Lw_Lme_D = Spekt.Lw
            Else
                Lw_Lme_D = -200
            End If

        End Get
    End Property

    ''' <summary>
    ''' Same steps as Lw_Lme_D, but with _Num_Add_E and _Number_E. It returns -200 when no spectrum
    ''' was found.
    ''' </summary>
    Public Overrides ReadOnly Property Lw_Lme_E As Double
        Get
            If Not IsNothing(Spekt) Then
                Spekt.BezAbstand = _DISTANCE
                Spekt.Anz_Area = _NR_AREA
                Spekt.NumAdd = _Num_Add_E
                Spekt.Number = _Number_E
                Spekt.cd_R = R_CD()

                Spekt.calcLw()

                Lw_Lme_E = Spekt.Lw
            Else
                Lw_Lme_E = -200
            End If

        End Get
    End Property
    ''' <summary>
    ''' Same steps as Lw_Lme_D, but with _Num_Add_N and _Number_N. It returns -200 when no spectrum
    ''' was found.
    ''' </summary>
    Public Overrides ReadOnly Property Lw_Lme_N As Double
        Get
            If Not IsNothing(Spekt) Then
                Spekt.BezAbstand = _DISTANCE
                Spekt.Anz_Area = _NR_AREA
                Spekt.NumAdd = _Num_Add_N
                Spekt.Number = _Number_N
                Spekt.cd_R = R_CD()

                Spekt.calcLw()

                Lw_Lme_N = Spekt.Lw
            Else
                Lw_Lme_N = -200
            End If

        End Get
    End Property

    Public Overrides ReadOnly Property Picture As String
        Get
            Return _Picture
        End Get
    End Property

    Public Overrides ReadOnly Property UID As String
        Get
            Return _UID
        End Get
    End Property

    Public Overrides ReadOnly Property STATUS As Double
        Get
            Return _Status
        End Get
    End Property

    ''' <summary>
    ''' The absolute heights are used only when _Z1_Abs is positive; _Z2_Abs alone does not decide.
    ''' For example, with Z1_Abs = 0, Z2_Abs = 10, Z1_Rel = 3 and Z2_Rel = 5, the result is 5.
    ''' </summary>
    Public Overrides ReadOnly Property MaxZ As Double
        Get
            If _Z1_Abs > 0 Then
                Return Math.Max(_Z1_Abs, _Z2_Abs)
            Else
                Return Math.Max(_Z1_Rel, _Z2_Rel)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Passes through Spekt.Emission. It returns -99 when no spectrum was found, which is a
    ''' different fallback from the -200 of the Lw getters.
    ''' </summary>
    Public ReadOnly Property Emission() As Double
        Get
            If Not IsNothing(Spekt) Then
                Emission = Spekt.Emission
            Else
                Emission = -99
            End If
        End Get
    End Property

    ''' <summary>
    ''' Computes a correction from both spectra. The correction is Spekt.Emission minus the Emission
    ''' of (Spekt minus the R spectrum), plus _Cd. For example, 100 - 92 + 2 = 10.
    ''' </summary>
    Public ReadOnly Property R_CD() As Double
        Get
            Dim Spekt_R As New SpekternClass.Spektrum
            Dim Q_Spek_L As New SpekternClass.Spektrum

            ' When either spectrum is missing, the result is 0 and _Cd is not added either.
            If Not IsNothing(Spekt) And Not IsNothing(RSpek) Then

                ' The eight octave bands from 63 to 8000 are copied one by one, because RSpek is a
                ' different type from the Spektrum needed for the subtraction.
                Spekt_R.S63 = RSpek.S63
                Spekt_R.S125 = RSpek.S125
                Spekt_R.S250 = RSpek.S250
                Spekt_R.S500 = RSpek.S500
                Spekt_R.S1000 = RSpek.S1000
                Spekt_R.S2000 = RSpek.S2000
                Spekt_R.S4000 = RSpek.S4000
                Spekt_R.S8000 = RSpek.S8000


                ' Uses the subtraction operator defined on SpekternClass.Spektrum, which makes the
                ' result a new spectrum for the Emission comparison.
                Q_Spek_L = Spekt - Spekt_R


                R_CD = Spekt.Emission - Q_Spek_L.Emission + _Cd

            Else
                R_CD = 0

            End If

        End Get
    End Property

    ''' <summary>
    ''' The read-only accessors from here on return the stored attribute values unchanged. A value
    ''' is 0 or Nothing when the layer maps no column for its key.
    ''' </summary>
    Public ReadOnly Property Z1_Rel() As Double
        Get
            Z1_Rel = _Z1_Rel
        End Get
    End Property

    Public ReadOnly Property Z2_Rel() As Double
        Get
            Z2_Rel = _Z2_Rel
        End Get
    End Property

    Public ReadOnly Property Z1_Abs() As Double
        Get
            Z1_Abs = _Z1_Abs
        End Get
    End Property

    Public ReadOnly Property Z2_Abs() As Double
        Get
            Z2_Abs = _Z2_Abs
        End Get
    End Property

    Public ReadOnly Property EMI_TYPE() As Integer
        Get
            EMI_TYPE = _EMI_TYPE
        End Get
    End Property

    Public ReadOnly Property KO_W() As Double
        Get
            KO_W = _KO_W
        End Get
    End Property

    Public ReadOnly Property K_T() As Double
        Get
            K_T = _K_T
        End Get
    End Property

    Public ReadOnly Property K_I() As Double
        Get
            K_I = _K_I
        End Get
    End Property

    Public ReadOnly Property Num_Add_D() As Double
        Get
            Num_Add_D = _Num_Add_D
        End Get
    End Property

    Public ReadOnly Property Num_Add_E() As Double
        Get
            Num_Add_E = _Num_Add_E
        End Get
    End Property

    Public ReadOnly Property Num_Add_N() As Double
        Get
            Num_Add_N = _Num_Add_N
        End Get
    End Property

    Public ReadOnly Property DISTANCE() As Double
        Get
            DISTANCE = _DISTANCE
        End Get
    End Property

    Public ReadOnly Property NR_AREA() As Double
        Get
            NR_AREA = _NR_AREA
        End Get
    End Property

    Public ReadOnly Property NUMBER_D() As Double
        Get
            NUMBER_D = _Number_D
        End Get
    End Property

    Public ReadOnly Property NUMBER_E() As Double
        Get
            NUMBER_E = _Number_E
        End Get
    End Property

    Public ReadOnly Property NUMBER_N() As Double
        Get
            NUMBER_N = _Number_N
        End Get
    End Property

    ''' <summary>
    ''' This is the only accessor in this group that overrides a member of Quelle.
    ''' </summary>
    Public Overrides ReadOnly Property SR() As Double
        Get
            SR = _SR
        End Get
    End Property

    Public ReadOnly Property V() As Double
        Get
            V = _V
        End Get
    End Property

    ''' <summary>
    ''' True only when the USE_TE attribute was non-zero. The TE_D/E/N values are stored regardless
    ''' of this flag.
    ''' </summary>
    Public ReadOnly Property USE_TE() As Boolean
        Get
            USE_TE = _useTE
        End Get
    End Property

    Public ReadOnly Property TE_D() As Double
        Get
            TE_D = _TE_D
        End Get
    End Property

    Public ReadOnly Property TE_E() As Double
        Get
            TE_E = _TE_E
        End Get
    End Property

    Public ReadOnly Property TE_N() As Double
        Get
            TE_N = _TE_N
        End Get
    End Property

    Public ReadOnly Property MEANFREQ() As Double
        Get
            MEANFREQ = _MEANFREQ
        End Get
    End Property

    Public ReadOnly Property SPECT_ID() As String
        Get
            SPECT_ID = _SPECT_ID
        End Get
    End Property

    Public ReadOnly Property R_ID() As String
        Get
            R_ID = _R_ID
        End Get
    End Property

    ''' <summary>
    ''' Exposes the Directivity attribute under a different property name.
    ''' </summary>
    Public ReadOnly Property DIRECTIVITY_ID() As String
        Get
            DIRECTIVITY_ID = _Directivity
        End Get
    End Property

    ''' <summary>
    ''' Returns the raw Cd attribute, not the combined correction that R_CD computes and feeds into
    ''' the levels.
    ''' </summary>
    Public ReadOnly Property CD() As Double
        Get
            CD = _Cd
        End Get
    End Property

    Public ReadOnly Property TRANSP_ID() As String
        Get
            TRANSP_ID = _TRANSP_ID
        End Get
    End Property
End Class
