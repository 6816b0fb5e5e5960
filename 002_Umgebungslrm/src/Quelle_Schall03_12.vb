' Builds a rail noise source from one shape on a GIS layer and exposes its day and night sound
' power levels to the Quelle base. The constructor copies attributes into fields through the
' layer's field mapping in LayerV.LayerListe. It then collects the trains that match the EMIS_ID
' and hands them to a Schall03_12_Lw calculation, keeping the day and night sums. When asked to,
' it also writes the sums and the per-height values back into the shape. The overriding properties
' only return what the constructor stored, and MaxZ decides which pair of heights counts.
Imports TatukGIS.NDK

Public Class Quelle_Schall03_12
    Inherits Quelle

    ' WERTE aus Eingabe-Layer
    Private _NR As String                         ' unique ID Number
    Private _NAME As String                       ' name of Station
    Private _GROUP As String

    Private Z1_Rel As Double                   ' Höhe (relativ) Quelle
    Private Z1_Abs As Double                   ' Höhe (absolut) Quelle

    ' Höhe Eisenbahnstrecke
    Private Z2_Rel As Double         ' Höhe Eisenbahnstrecke (relativ)
    Private Z2_Abs As Double         ' Höhe Eisenbahnstrecke (absolut)

    Private EMIS_ID As String                     ' ID der Quellen
    Private _CORR_BA As Double                     ' Korrekturwert
    Private _CORR_BR As String                     ' Bremsen Korrektur
    Private _CORR_c2 As String
    Private _CORR_KL As Double                  ' Klima Korrektur

    Private Lw_D As Double
    Private Lw_N As Double

    Private Lw_N_Fz_ges() As Double
    Private Lw_T_Fz_ges() As Double

    Private _SR As Double                          ' Richtwirkungsmaß der Quelle
    Private _Picture As String                    ' Pfad zum Bild
    Private _UID As String                        ' Verlinkung
    Private _STATUS As Double                     ' Status der Quelle, z.B. nur Lm, oder Lme wird berechnet

    ''' <summary>
    ''' _calcLme controls only the write-back of results into the shape. The day and night levels
    ''' are computed and stored either way, as long as EMIS_ID is not empty.
    ''' </summary>
    Public Sub New(Shape As TatukGIS.NDK.TGIS_Shape, Optional ByVal _calcLme As Boolean = True)

        Dim _Feldname As String

        ' Each lookup maps a logical attribute name to the layer's real field name. An empty
        ' result means the layer has no such field, so the read is skipped and the field keeps its
        ' default of Nothing or 0.
        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("NR")
        If _Feldname <> "" Then _NR = CStr(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("NAME")
        If _Feldname <> "" Then _NAME = CStr(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("GROUP")
        If _Feldname <> "" Then _GROUP = CStr(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Z1_Rel")
        If _Feldname <> "" Then Z1_Rel = CDbl(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Z1_Abs")
        If _Feldname <> "" Then Z1_Abs = CDbl(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Z2_Rel")
        If _Feldname <> "" Then Z2_Rel = CDbl(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Z2_Abs")
        If _Feldname <> "" Then Z2_Abs = CDbl(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("EMIS_ID")
        If _Feldname <> "" Then EMIS_ID = CStr(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("CORR_BA")
        If _Feldname <> "" Then _CORR_BA = CDbl(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("CORR_BR")
        If _Feldname <> "" Then _CORR_BR = CStr((Shape.GetField(_Feldname)))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("CORR_c2")
        If _Feldname <> "" Then _CORR_c2 = CStr((Shape.GetField(_Feldname)))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("CORR_KL")
        If _Feldname <> "" Then _CORR_KL = CDbl(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("SR")
        If _Feldname <> "" Then _SR = CDbl(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("UID")
        If _Feldname <> "" Then _UID = CStr(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("STATUS")
        If _Feldname <> "" Then _STATUS = CDbl(Shape.GetField(_Feldname))

        _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Picture")
        If _Feldname <> "" Then _Picture = CStr(Shape.GetField(_Feldname))

        Dim LmE_Schall03 As LmE_Berechnung.Schall03_12_Lw

        ' The calculation object gets the shape, every train found for EMIS_ID and the layer's
        ' field mapping. It is created before the empty-ID check below, so the train lookup runs
        ' with whatever EMIS_ID holds, even an empty one.
        LmE_Schall03 = New LmE_Berechnung.Schall03_12_Lw(Shape, Zug_dB_Schall_03_12.Find_all_Trains_with_ID(EMIS_ID), LayerV.LayerListe(Shape.Layer.Name).FeldZuordnung)
        ' Aufruf und
        ' "Merken" der Berechnungen

        If EMIS_ID = "" Then Exit Sub

        ' Reached only when EMIS_ID is non-empty. Without an ID, Lw_D and Lw_N stay 0 and the
        ' shape is not modified.
        LmE_Schall03.CalcLw_D_N()

        ' Only the summed levels are kept on this object. The per-height breakdown lives in the
        ' calculation object and reaches only the shape fields.
        Lw_D = LmE_Schall03.Lw_D_Sum
        Lw_N = LmE_Schall03.Lw_N_Sum

        If _calcLme Then

            ' MakeEditable returns the shape to edit, and the local reference is replaced with it
            ' so that the following SetField calls and Layer lookups act on that shape.
            Shape = Shape.MakeEditable

            _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Lw_D")
            If _Feldname <> "" Then Shape.SetField(_Feldname, LmE_Schall03.Lw_D_Sum)

            _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Lw_N")
            If _Feldname <> "" Then Shape.SetField(_Feldname, LmE_Schall03.Lw_N_Sum)

            _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Lw_D_0")
            ' The 0 m, 4 m and 5 m values are written as strings built by the calculation object,
            ' not as numbers. Each one is written only if the layer maps the matching field.
            If _Feldname <> "" Then Shape.SetField(_Feldname, LmE_Schall03.Lw_D_Fz_0m_as_String)

            _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Lw_D_4")
            If _Feldname <> "" Then Shape.SetField(_Feldname, LmE_Schall03.Lw_D_Fz_4m_as_String)

            _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Lw_D_5")
            If _Feldname <> "" Then Shape.SetField(_Feldname, LmE_Schall03.Lw_D_Fz_5m_as_String)

            ' Called again before the night fields, and the returned shape again replaces the
            ' local reference.
            Shape = Shape.MakeEditable

            _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Lw_N_0")
            If _Feldname <> "" Then Shape.SetField(_Feldname, LmE_Schall03.Lw_N_Fz_0m_as_String)

            _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Lw_N_4")
            If _Feldname <> "" Then Shape.SetField(_Feldname, LmE_Schall03.Lw_N_Fz_4m_as_String)

            _Feldname = LayerV.LayerListe(Shape.Layer.Name)("Lw_N_5")
            If _Feldname <> "" Then Shape.SetField(_Feldname, LmE_Schall03.Lw_N_Fz_5m_as_String)

        End If

    End Sub

    Public Overrides ReadOnly Property Lw_Lme_D As Double
        Get
            Return Lw_D
        End Get
    End Property
    ''' <summary>
    ''' The evening period is always 0 for this source; only day and night levels are computed.
    ''' </summary>
    Public Overrides ReadOnly Property Lw_Lme_E As Double
        Get
            Return 0
        End Get
    End Property
    Public Overrides ReadOnly Property Lw_Lme_N As Double
        Get
            Return Lw_N
        End Get
    End Property

    Public ReadOnly Property Lw_D_0m As String
        Get

        End Get
    End Property

    Public Overrides ReadOnly Property NAME As String
        Get
            Return _NAME
        End Get
    End Property

    Public Overrides ReadOnly Property GROUP As String
        Get
            Return _GROUP
        End Get
    End Property

    Public Overrides ReadOnly Property NR As String
        Get
            Return _NR
        End Get
    End Property

    Public Overrides ReadOnly Property Picture As String
        Get
            Return _Picture
        End Get
    End Property

    Public Overrides ReadOnly Property SR As Double
        Get
            Return _SR
        End Get
    End Property

    Public Overrides ReadOnly Property UID As String
        Get
            Return _UID
        End Get
    End Property

    Public Overrides ReadOnly Property STATUS As Double
        Get
            Return _STATUS
        End Get
    End Property

    ''' <summary>
    ''' A positive Z1_Abs selects the absolute heights, otherwise the relative ones, and the larger
    ''' of source and track height is returned. For example, with Z1_Abs = 0, Z1_Rel = 1.5 and
    ''' Z2_Rel = 0.5, the result is 1.5, and any Z2_Abs value is ignored.
    ''' </summary>
    Public Overrides ReadOnly Property MaxZ As Double
        Get
            ' Höhen
            If Z1_Abs > 0 Then
                Return Math.Max(Z1_Abs, Z2_Abs)
            Else
                Return Math.Max(Z1_Rel, Z2_Rel)
            End If
        End Get
    End Property

End Class
