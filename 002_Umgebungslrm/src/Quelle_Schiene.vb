''' <summary>
''' Wraps one railway shape as a Quelle, copying its mapped attributes into private fields,
''' including any LME values already stored on the shape. Only shapes with EMI_TYPE 2 go further.
''' Under the SCHALL03 regulation from ProjSetup, the Schiene03_LmE calculator replaces the LmE
''' values; it is fed the trains that Module1.Zug_dB finds for EMIS_ID. The new values are written
''' back into the shape when _calcLme is True. For any other EMI_TYPE or regulation, the values read
''' from the shape remain the result. The properties return the stored values, with LmE rounded and
''' MaxZ taken over both heights.
''' </summary>
Public Class Quelle_Schiene
    Inherits Quelle


    Dim _NR As String
    Dim _NAME As String
    Dim _GROUP As String
    Dim Z1_Rel As Double
    Dim Z1_Abs As Double
    Dim Z2_Rel As Double
    Dim Z2_Abs As Double
    Dim EMI_TYPE As Integer
    Dim EMIS_ID As String
    Dim D_E_N As String
    ''' <summary>
    ''' Start as the shape's LME_D/E/N attributes and are overwritten only on the SCHALL03 path.
    ''' </summary>
    Dim _LME_D As Double
    Dim _LME_E As Double
    Dim _LME_N As Double
    Dim _SR As Double
    Dim _Picture As String
    Dim _UID As String
    Dim _STATUS As Double

    ''' <summary>
    ''' Here _calcLme only decides whether results are written to the shape; the SCHALL03
    ''' computation runs either way.
    ''' </summary>
    Sub New(ByVal Shape As TatukGIS.NDK.TGIS_Shape, Optional _calcLme As Boolean = True)

        Dim Feldname As String  'Temporäre Variable


        'Feldname muss geprüft werden, weil wenn die Feldzuordnung nicht eindeutig stattfindet, es zum Fehler kommt
        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("NR")
        ' The shape's layer name must be a key in LayerV.LayerListe; an attribute whose mapped
        ' name is empty keeps its default.
        If Feldname <> "" Then _NR = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("NAME")
        If Feldname <> "" Then _NAME = Shape.GetField(Feldname)
        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("GROUP")
        If Feldname <> "" Then _GROUP = Shape.GetField(Feldname)
        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("Z1_Rel")
        If Feldname <> "" Then Z1_Rel = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("Z1_Abs")
        If Feldname <> "" Then Z1_Abs = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("Z2_Rel")
        If Feldname <> "" Then Z2_Rel = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("Z2_Abs")
        If Feldname <> "" Then Z2_Abs = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("D_E_N")
        If Feldname <> "" Then D_E_N = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("EMIS_ID")
        If Feldname <> "" Then EMIS_ID = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_D")
        ' Read before the EMI_TYPE check, so that after an early exit these stored values are what
        ' Lw_Lme_D/E/N report.
        If Feldname <> "" Then _LME_D = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_E")
        If Feldname <> "" Then _LME_E = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_N")
        If Feldname <> "" Then _LME_N = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("SR")
        If Feldname <> "" Then _SR = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("UID")
        If Feldname <> "" Then _UID = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("STATUS")
        If Feldname <> "" Then _STATUS = Shape.GetField(Feldname)


        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("Picture")
        If Feldname <> "" Then _Picture = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("EMI_TYPE")
        If Feldname <> "" Then EMI_TYPE = Shape.GetField(Feldname)

        ' Any type other than 2, including 0 from an unmapped EMI_TYPE field, ends construction
        ' here, with no calculation and nothing written.
        If EMI_TYPE <> 2 Then Exit Sub

        Select Case ProjSetup.General.Regulation_Railroad       'Was ist die Grundlage der Berechnung

            Case RailRoad.SCHALL03

                ' The train set comes from Module1.Zug_dB by EMIS_ID, so the result depends on
                ' what that database holds under this ID; CalcLmE must run before LME_D/E/N are
                ' read.
                Dim LmE As New Umgebungslärm.LmE_Berechnung.Schiene03_LmE(Shape, Module1.Zug_dB.Find_all_Trains_with_ID(EMIS_ID), LayerV.LayerListe(Shape.Layer.Name).FeldZuordnung)
                LmE.CalcLmE()
                _LME_D = LmE.LME_D
                _LME_E = LmE.LME_E
                _LME_N = LmE.LME_N

                If _calcLme = True Then
                    ' Writes go to the shape MakeEditable returns; an LME field without a mapping
                    ' is skipped.
                    Shape = Shape.MakeEditable()
                    'Setzen der Lme in das Shape File
                    Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_D")
                    If Feldname <> "" Then Shape.SetField(Feldname, _LME_D)
                    Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_E")
                    If Feldname <> "" Then Shape.SetField(Feldname, _LME_E)
                    Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_N")
                    If Feldname <> "" Then Shape.SetField(Feldname, _LME_N)
                End If

            ' No calculation here: the LmE values read from the shape are kept and nothing is
            ' written.
            Case RailRoad.VBUSCH

        End Select

    End Sub

    ''' <summary>
    ''' Rounded to two decimals on read, so 71.234 gives 71.23; _LME_D itself keeps full precision.
    ''' </summary>
    Public Overrides ReadOnly Property Lw_Lme_D As Double
        Get
            Return Math.Round(_LME_D, 2)
        End Get
    End Property

    Public Overrides ReadOnly Property Lw_Lme_E As Double
        Get
            Return Math.Round(_LME_E, 2)
        End Get
    End Property

    Public Overrides ReadOnly Property Lw_Lme_N As Double
        Get
            Return Math.Round(_LME_N, 2)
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
    ''' A positive Z1_Abs selects the absolute pair, otherwise the relative pair, and the larger
    ''' value of that pair is returned. Z1_Abs 12.0 with Z2_Abs 14.5 gives 14.5, while Z1_Abs 0
    ''' gives Max(Z1_Rel, Z2_Rel) whatever Z2_Abs holds.
    ''' </summary>
    Public Overrides ReadOnly Property MaxZ As Double
        Get
            If Z1_Abs > 0.0# Then
                Return Math.Max(Z1_Abs, Z2_Abs)
            Else
                Return Math.Max(Z1_Rel, Z2_Rel)
            End If
        End Get
    End Property

End Class
