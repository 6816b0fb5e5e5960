Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Rechenkern

''' <summary>
''' Klasse, welche Daten und Hilfsfunktionen zur Lärmberechnung kapselt und bereitstellt
''' </summary>
Partial Public Class LmE_Berechnung

#Region "Berechnungsdefinitionsklassen"

    ''' <summary>
    ''' Schallausbreitung nach Schall 03:2012
    ''' </summary>
    Partial Public Class Schall03_12_Lw
        '''Oktavspektrum tags
        Public Lw_D(3, 8) As Double
        '''Oktavspektrum nachts
        Public Lw_N(3, 8) As Double
        Public Lw_Fz_0m() As Double
        Public Lw_Fz_4m() As Double
        Public Lw_Fz_5m() As Double
        Public STB_Flag As Boolean

        Public CORR_c1 As String
        Public CORR_c2 As String
        Public CORR_BR As String
        Public CORR_KLM As Double
        Public CORR_KL As Double
        Public CORR_KLA As Double

        Public V_MAX As Double

        Public ZugListe As New List(Of Zug_Schall_03_12)

        ''' <summary>
        ''' Leaves the spectrum arrays Nothing and the train list empty.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Konstruktor für ein neues Objekt, welches alle benötigten Daten kapselt;
        ''' dabei wird es über die Zuordnung der einzulesenden Daten mit Werten gefüllt
        ''' </summary>
        ''' <param name="Shape">Geoobjekt, welches Daten zu diesem Schalltyp enthält</param>
        ''' <param name="_ZugListe">in diesem Streckenabschnitt verkehrender Zug</param>
        ''' <param name="FeldZuordnung">Zuordnung der Objektfeldnamen zu benötigten Datenfeldern 
        ''' (Daten, Feldname und Feldbezeichnung)</param>
        Sub New(ByVal Shape As TatukGIS.NDK.TGIS_Shape, ByVal _ZugListe As List(Of Zug_Schall_03_12), ByVal FeldZuordnung As Dictionary(Of String, dBFeld))
            ' The caller's list is stored by reference, so later changes to it also change this
            ' section's train list.
            ZugListe = _ZugListe
            ' An empty mapping leaves the correction factors at their defaults, STB_Flag False and
            ' the Lw_Fz arrays Nothing, because the ReDim at the end is skipped.
            If FeldZuordnung.Count = 0 Then Exit Sub
            If FeldZuordnung.ContainsKey("Lw_D") Then

            End If
            If FeldZuordnung.ContainsKey("LME_E") Then

            End If
            If FeldZuordnung.ContainsKey("LME_N") Then

            End If
            If FeldZuordnung.ContainsKey("EMI_TYPE") Then
                Dim EMI_TYPE As String = Shape.GetField(FeldZuordnung("EMI_TYPE").Feldname)
                ' Only the value "1" sets tram operation; any other or unexpected value counts as
                ' normal rail.
                Select Case EMI_TYPE
                    Case "0"
                        STB_Flag = False
                    Case "1" '1 = Straßenbahnbetrieb
                        STB_Flag = True
                    Case Else
                        STB_Flag = False
                End Select
            Else
                STB_Flag = False

            End If
            If FeldZuordnung.ContainsKey("CORR_c1") Then
                CORR_c1 = Shape.GetField(FeldZuordnung("CORR_c1").Feldname)
            End If
            If FeldZuordnung.ContainsKey("CORR_BR") Then
                CORR_BR = Shape.GetField(FeldZuordnung("CORR_BR").Feldname)
            End If
            If FeldZuordnung.ContainsKey("CORR_c2") Then
                CORR_c2 = Shape.GetField(FeldZuordnung("CORR_c2").Feldname)

            End If
            If FeldZuordnung.ContainsKey("CORR_KL") Then
                ' A key missing from the mapping leaves the factor at 0; a field value that cannot
                ' be converted throws.
                CORR_KL = Convert.ToDouble(Shape.GetField(FeldZuordnung("CORR_KL").Feldname))

            End If
            If FeldZuordnung.ContainsKey("CORR_KLM") Then
                CORR_KLM = Convert.ToDouble(Shape.GetField(FeldZuordnung("CORR_KLM").Feldname))
            End If
            If FeldZuordnung.ContainsKey("CORR_KLA") Then
                CORR_KLA = Convert.ToDouble(Shape.GetField(FeldZuordnung("CORR_KLA").Feldname))
            End If
            If FeldZuordnung.ContainsKey("V_MAX") Then
                V_MAX = Convert.ToDouble(Shape.GetField(FeldZuordnung("V_MAX").Feldname))

            End If
            ' ReDim (8) gives nine entries, indices 0 to 8, matching the second dimension of Lw_D
            ' and Lw_N.
            ReDim Lw_Fz_0m(8)
            ReDim Lw_Fz_4m(8)
            ReDim Lw_Fz_5m(8)
        End Sub
    End Class

#End Region ' Berechnungsdefinitionsklassen

End Class
