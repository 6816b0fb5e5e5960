''' <summary>
''' Wraps one parking-lot shape from a TatukGIS layer as a Quelle. It copies the shape's attributes
''' into private fields through the layer's field mapping in LayerV.LayerListe. All the work happens
''' in the constructor: it reads the attributes, and when _calcLME is True and CALC_TYPE is 1 or 2,
''' Parkplatz_LmE computes day, evening and night LmE values, which are stored and written back into
''' the shape's mapped LME fields. The overridden properties only return the stored values; the LmE
''' ones are rounded and MaxZ picks one height.
''' </summary>
Public Class Quelle_Parkplatz
	Inherits Quelle

	Dim _NR As String
	    Dim _NAME As String
		Dim _GROUP As String
	    Dim Z1_Rel As Double
	    Dim Z1_Abs As Double
	    Dim EMI_TYPE As Integer
	    Dim D_E_N As String
	    ''' <summary>
	    ''' Stay 0 unless computed below, because LME values already stored on the shape are never
	    ''' read here.
	    ''' </summary>
	    Dim _LME_D As Double
	    Dim _LME_E As Double
	    Dim _LME_N As Double
    Dim _Picture As String
    Dim _SR As Double
    Dim _UID As String
    Dim _Status As Double
    ''' <summary>
    ''' Read from CALC_TYPE; only 1 or 2 start the LmE computation, and any other value, including 0
    ''' from an unmapped field, leaves all three LmE values at 0.
    ''' </summary>
    Dim _calctype As Integer
    

    ''' <summary>
    ''' With _calcLME False nothing is computed or written, so the object only mirrors the shape's
    ''' attributes and its LmE properties return 0.
    ''' </summary>
    Sub New(ByVal Shape As TatukGIS.NDK.TGIS_Shape, Optional _calcLME As Boolean = True)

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

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("EMI_TYPE")
		If Feldname <> "" Then EMI_TYPE = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("D_E_N")
		If Feldname <> "" Then D_E_N = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("SR")
        If Feldname <> "" Then _SR = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("Picture")
        If Feldname <> "" Then _Picture = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("UID")
        If Feldname <> "" Then _UID = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("STATUS")
        If Feldname <> "" Then _Status = Shape.GetField(Feldname)

        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("CALC_TYPE")
        If Feldname <> "" Then _calctype = Shape.GetField(Feldname)


        If _calcLME Then

            Select Case _calctype
                Case 1, 2
                    ' The calculator receives the shape and the layer's FeldZuordnung, not the
                    ' fields read above; CalcLmE must run before LME_D/E/N are read.
                    Dim Laerm As New Umgebungslärm.LmE_Berechnung.Parkplatz_LmE(Shape, LayerV.LayerListe(Shape.Layer.Name).FeldZuordnung)
                    Laerm.CalcLmE()
                    _LME_D = Laerm.LME_D
                    _LME_E = Laerm.LME_E
                    _LME_N = Laerm.LME_N

                    If _calcLME = True Then
                        ' SetField acts on the shape MakeEditable returns; reassigning the ByVal
                        ' parameter does not change the caller's reference. An LME field without a
                        ' mapping is skipped, so its value then lives only in this object.
                        Shape = Shape.MakeEditable()
                        'Setzen der Lme in das Shape File
                        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_D")
                        If Feldname <> "" Then Shape.SetField(Feldname, _LME_D)
                        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_E")
                        If Feldname <> "" Then Shape.SetField(Feldname, _LME_E)
                        Feldname = LayerV.LayerListe.Item(Shape.Layer.Name).GetFeldName("LME_N")
                        If Feldname <> "" Then Shape.SetField(Feldname, _LME_N)
                    End If
            End Select
        End If


    End Sub

    ''' <summary>
    ''' Rounded to two decimals on every read, so 63.456 becomes 63.46; the unrounded _LME_D is what
    ''' was passed to SetField.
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
    ''' Z1_Abs is used only when it is strictly positive; with Z1_Abs 0 and Z1_Rel 2.5 the result is
    ''' 2.5.
    ''' </summary>
    Public Overrides ReadOnly Property MaxZ As Double
        Get
            If Z1_Abs > 0.0# Then
                Return Z1_Abs
            Else
                Return Z1_Rel
            End If
        End Get
    End Property
End Class
