''' <summary>
''' Wraps one road shape as a Quelle and computes its day, evening and night LmE values during
''' construction. The constructor copies the mapped attributes into private fields, then picks the
''' calculator from ProjSetup.General.Regulation_Road. RLS90_LmE and VBUS_LmE each receive the shape
''' and the layer's FeldZuordnung; their results are stored and, when _calcLme is True, written back
''' into the shape's LME fields. Under NMPB_Interim nothing is computed. The properties return the
''' stored values, with LmE rounded to two decimals and MaxZ chosen from the absolute or relative
''' heights.
''' </summary>
Public Class Quelle_Strasse
    Inherits Quelle


    Dim _NR As String
    Dim _NAME As String
    Dim _GROUP As String

    Dim SCS As Double
    Dim Slope_Value As Double
    Dim Z1_Rel As Double
    Dim Z1_Abs As Double
    Dim Z2_Rel As Double
    Dim Z2_Abs As Double
    Dim EMI_TYPE As Integer
    Dim D_E_N As String
    Dim _SR As Double
    ''' <summary>
    ''' Never read from the shape; they hold 0 unless RLS90 or VBUS computes them, so under
    ''' NMPB_Interim all three stay 0.
    ''' </summary>
    Dim _LME_D As Double
    Dim _LME_E As Double
    Dim _LME_N As Double
    Dim _Picture As String
    Dim _UID As String
    Dim _Status As Double


    ''' <summary>
    ''' _calcLme does not stop the calculation, only the write-back into the shape. The calculation
    ''' runs for every shape whatever its EMI_TYPE.
    ''' </summary>
    Sub New(ByVal Shape As TatukGIS.NDK.TGIS_Shape, Optional _calcLme As Boolean = True)

        Dim Feldname As String  'Temporäre Variable


        'Feldname muss geprüft werden, weil wenn die Feldzuordnung nicht eindeutig stattfindet, es zum Fehler kommt
        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("NR")
        ' Each lookup needs the shape's layer name as a key in LayerV.LayerListe; an attribute
        ' whose mapped name is empty keeps its default of Nothing or 0.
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

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("SCS")
        If Feldname <> "" Then SCS = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("SLOPE_VALUE")
        If Feldname <> "" Then Slope_Value = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("EMI_TYPE")
        If Feldname <> "" Then EMI_TYPE = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("D_E_N")
        If Feldname <> "" Then D_E_N = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("Picture")
        If Feldname <> "" Then _Picture = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("SR")
        If Feldname <> "" Then _SR = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("UID")
        If Feldname <> "" Then _UID = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("STATUS")
        If Feldname <> "" Then _Status = Shape.GetField(Feldname)

        ' The regulation is a project-wide setting, so every road shape built under the same setup
        ' goes through the same branch.
        Select Case ProjSetup.General.Regulation_Road
            Case Road.RLS90
                'Liste der noetigen Parameter setzen
                Dim LmE As New Umgebungslärm.LmE_Berechnung.RLS90_LmE(Shape, LayerV.LayerListe(Shape.Layer.Name).FeldZuordnung)
                LmE.CalcLmE()
                _LME_D = LmE.LME_D
                _LME_E = LmE.LME_E
                _LME_N = LmE.LME_N


                If _calcLme = True Then
                    ' SetField must act on the shape MakeEditable returns; the reassignment stays
                    ' local because the parameter is ByVal. LME fields without a mapping are
                    ' skipped.
                    Shape = Shape.MakeEditable()
                    'Setzen der Lme in das Shape File
                    Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_D")
                    If Feldname <> "" Then Shape.SetField(Feldname, _LME_D)
                    Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_E")
                    If Feldname <> "" Then Shape.SetField(Feldname, _LME_E)
                    Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_N")
                    If Feldname <> "" Then Shape.SetField(Feldname, _LME_N)
                End If

            ' Same sequence as RLS90 with the VBUS calculator: compute, store, then write back
            ' only when _calcLme is True.
            Case Road.VBUS
                'Liste der noetigen Parameter setzen
                Dim LmE As New Umgebungslärm.LmE_Berechnung.VBUS_LmE(Shape, LayerV.LayerListe(Shape.Layer.Name).FeldZuordnung)
                LmE.CalcLmE()
                _LME_D = LmE.LME_D
                _LME_E = LmE.LME_E
                _LME_N = LmE.LME_N


                If _calcLme = True Then
                    Shape = Shape.MakeEditable()
                    'Setzen der Lme in das Shape File
                    Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_D")
                    If Feldname <> "" Then Shape.SetField(Feldname, _LME_D)
                    Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_E")
                    If Feldname <> "" Then Shape.SetField(Feldname, _LME_E)
                    Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_N")
                    If Feldname <> "" Then Shape.SetField(Feldname, _LME_N)
                End If

            ' No calculator here: the LmE fields stay 0 and nothing is written to the shape.
            Case Road.NMPB_Interim

                'Nicht unterstützt
        End Select

    End Sub

    ''' <summary>
    ''' Rounded to two decimals on read, so 58.349 gives 58.35; the unrounded value is what was
    ''' passed to SetField.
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
    Public Overrides ReadOnly Property SR As Double
        Get
            Return _SR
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
    ''' A strictly positive Z1_Abs selects the absolute pair, otherwise the relative pair, and the
    ''' larger value wins. Z1_Abs 3.0 with Z2_Abs 4.2 gives 4.2; Z1_Abs 0 with Z1_Rel 0.5 and Z2_Rel
    ''' 1.0 gives 1.0.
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
