' Switches the user interface to German by writing captions and tooltip texts into controls of
' several forms, and declares a structure of string fields. Each of the four routines only assigns
' Text, ToolTipText or SetToolTip values. None of them reads state or returns anything, so they
' can run in any order and repeated calls give the same result. The forms are reached through
' their type names, which in Visual Basic means their default form instances, so a form created
' separately with New keeps its designer texts. Within one routine, a later assignment to the same
' property overwrites an earlier one.
Imports IWshRuntimeLibrary
Imports System.Runtime.InteropServices
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry
Imports devDept.Eyeshot
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports System.Object
Imports ICSharpCode.SharpZipLib.Zip
Imports TatukGIS.NDK


Partial Module Module1
    ''' <summary>
    ''' Fills the Setup dialog tab by tab: general settings, grid, meteorology, reference times,
    ''' tiling and the building noise map. Only captions change, while entered values and checked
    ''' states stay as they are.
    ''' </summary>
    Public Sub InitSetupDeutsch()
        Setup.Text = "Vorbereitung"
        Setup.TabPage1.Text = "Allgemein"
        Setup.Label7.Text = "Projekt-Name:"
        Setup.Label8.Text = "Datum:"
        Setup.Label9.Text = "Kommentar:"
        Setup.GroupBox5.Text = "Richtlinien"
        Setup.Label20.Text = "Industrie:"
        Setup.Label21.Text = "Straße:"
        Setup.Label22.Text = "Schiene:"
        Setup.Label15.Text = "Geländehöhe (m)"
        Setup.Label23.Text = "Anzahl Reflexionen:"
        Setup.Label24.Text = "Radius Reflexionen (m):"
        Setup.Label52.Text = "Seitenbeugung bis Abstand (m):"
        ' Label51 receives the same caption as Label23, so the two reflection-count labels cannot
        ' be told apart by their text alone.
        Setup.Label51.Text = "Anzahl Reflexionen:"

        Setup.Label16.Text = "Temperatur (°C):"
        Setup.Label17.Text = "Feuchte (%):"

        Setup.Label41.Text = "LMinP (%):"
        Setup.Label42.Text = "Max. Fehler in (dB):"
        Setup.Label43.Text = "Bodenabsorption G:"
        Setup.Label44.Text = "Interpolation von:"
        ' Label44 and Label45 are meant to read together as one from–to caption, "Interpolation
        ' von: ... bis".
        Setup.Label45.Text = "bis"

        Setup.Minderung.Text = "Berechnung mit Minderung"

        Setup.TabPage2.Text = "Raster"
        Setup.Label1.Text = "Höhe (m)"
        Setup.Label2.Text = "Raster (m)"
        Setup.Label49.Text = "Übernehme aus View"
        Setup.GroupBox4.Text = "Einstellungen Lärmkarte"
        Setup.GroupBox3.Text = "Einstellungen Vertikale Lärmkarte"
        Setup.Label14.Text = "Raster (m)"
        Setup.Label18.Text = "Farbpalette"

        Setup.TabPage3.Text = "Meteorologie"
        ' The three radio-button captions name alternative ways to get C0: constant values for
        ' day, evening and night, direct entry, or wind statistics. BtnCalcC0 is captioned as the
        ' calculation trigger.
        Setup.RBtnKonstant.Text = "C0 konstant D/E/N:"
        Setup.RBtnDirekt.Text = "C0 direkt"
        Setup.RBtnWindStatistik.Text = "C0 aus Windstatistik"
        Setup.BtnCalcC0.Text = "Berechne C0"
        Setup.Label13.Text = "C0-Faktoren:"

        Setup.TabPage4.Text = "Bezugszeit"
        Setup.Label28.Text = "Bezugszeiten:"
        Setup.Label25.Text = "Zuschlag Tag (dB):"
        Setup.Label26.Text = "Zuschlag Abend / Ruhezeit (dB):"
        Setup.Label27.Text = "Zuschlag Nacht:"
        Setup.Label29.Text = "Tag:"
        Setup.Label30.Text = "Abend / Ruhezeit:"
        Setup.Label31.Text = "Nacht:"

        ' The TA-Lärm reference hours for industry have their own group, separate from the general
        ' reference-time and surcharge labels set just above.
        Setup.GroupBox2.Text = "Bezugszeit Industrie (TA-Lärm)"
        Setup.Label46.Text = "Tag (h)"
        Setup.Label47.Text = "Ruhezeit (h)"
        Setup.Label48.Text = "Nacht (h)"
        Setup.UseCustomReferenceTimes.Text = "Bezugszeit:"

        Setup.TabPage5.Text = "Kachelung"
        Setup.UseTiles.Text = "Verwende Kacheln"
        Setup.Label11.Text = "Anzahl Horizontal"
        Setup.Label12.Text = "Anzahl Vertikal"

        Setup.TabPage6.Text = "Gebäude-Lärmkarte"
        Setup.Label32.Text = "Höhe EG (m):"
        Setup.Label33.Text = "Höhe OG (m):"
        Setup.Label34.Text = "Min. l (m):"
        Setup.Label35.Text = "Delta l (m):"
        Setup.Label36.Text = "Abstand (m):"
        Setup.Label37.Text = "Farbpalette:"

        Setup.Runden_Aktiv.Text = "Runden ab:"

        Setup.Label39.Text = "Addition (dB):"
        Setup.Label40.Text = "Breite Farbbalken:"

        Setup.Ein_IP_Fassade.Text = "Ein IO pro Fassade"

        Setup.Stockwerke.Text = "Stockwerke"
        Setup.UseTerrain.Text = "Berechnung mit Gelände"
    End Sub


    Public Sub InitAnsicht3DDeutsch()
        ' Ansicht3D_v6 here and Option3D below are referenced by type name, so these texts land on
        ' their default instances.
        With Ansicht3D_v6
            .ToolStripMenuItem1.Text = "Erstelle 3D"
            .PropertiesToolStripMenuItem.Text = "Ansicht"
            .DrawEdToolStripMenuItem.Text = "Optionen"
            .ToolStripSplitButton1.Text = "Sichtbarkeit"

            .ReceiverToolStripMenuItem.Text = "Immissionspunkt"
            .PointSourceToolStripMenuItem.Text = "Punktquelle"
            .LineSourceToolStripMenuItem.Text = "Linienquelle"
            .AreaSourceToolStripMenuItem1.Text = "Waag. Flächenquelle"
            .VerticalAreaSourceToolStripMenuItem.Text = "Senk. Flächenquelle"

            .RoadToolStripMenuItem.Text = "Straße"
            .ParkingLotToolStripMenuItem.Text = "Parkplatz"
            .CrossingToolStripMenuItem.Text = "Ampel"
            .RailwayToolStripMenuItem.Text = "Zug"
            .BuildingToolStripMenuItem.Text = "Gebäude"
            .ScreenToolStripMenuItem.Text = "Schallschirm"
            .BridgeToolStripMenuItem.Text = "Brücke"

            .TerrainToolStripMenuItem.Text = "Gelände"
            .GroundPropertyToolStripMenuItem.Text = "Bodeneigenschaft"
            .DesignatedLandUseToolStripMenuItem.Text = "Nutzung"
            .CalcAreaToolStripMenuItem.Text = "Berechnungsgebiet"

            .ToolStripButton15.Text = "Erstelle 3D"

            .FileToolStripMenuItem.Text = "Datei"
            .OpenToolStripMenuItem.Text = "Öffnen..."
            .SaveToolStripMenuItem.Text = "Speichern"
            .PrintPreviewToolStripMenuItem.Text = "Druckvorschau..."
            .PageSetupToolStripMenuItem.Text = "Seite einrichten..."
            .PrintToolStripMenuItem.Text = "Drucken..."
            .AnimationToolStripMenuItem.Text = "Animation"
            .RetriveViewToolStripMenuItem.Text = "Letzter View"
            .SetCameraRotationToolStripMenuItem.Text = "Setze Kamera-Position"
            .CopyToolStripMenuItem.Text = "Kopie"
            .SaveBitmapToolStripMenuItem.Text = "Bitmap speichern"
            ' PropertiesToolStripMenuItem and DrawEdToolStripMenuItem already got these same texts
            ' at the top of this block, so assigning them again leaves them as they were.
            .PropertiesToolStripMenuItem.Text = "Ansicht"

            .DrawEdToolStripMenuItem.Text = "Optionen"

            .BuildToolStripMenuItem.Text = "Szene"
            ' ToolStripMenuItem1 was set to "Erstelle 3D" earlier in this block. This later
            ' assignment wins, so the menu item finally shows "Erstellen", while ToolStripButton15
            ' keeps "Erstelle 3D".
            .ToolStripMenuItem1.Text = "Erstellen"

            ' Toolbar buttons get ToolTipText rather than Text, so only their hover hints are
            ' translated.
            .ToolStripButton2.ToolTipText = "Zoom-Gesamt"
            .ToolStripButton3.ToolTipText = "Zoom-Fenster"
            .ToolStripButton4.ToolTipText = "Verschieben"
            .ToolStripButton5.ToolTipText = "Drehen"
            .ToolStripButton6.ToolTipText = "Selektieren"
            .ToolStripButton7.ToolTipText = "Kopie"
            .ToolStripButton8.ToolTipText = "Frontansicht"
            .ToolStripButton9.ToolTipText = "Seitenansicht"
            .ToolStripButton10.ToolTipText = "Draufsicht"

            .ToolStripButton12.ToolTipText = "Zeige Bild"
            .ToolStripButton13.ToolTipText = "Lösche Objekt"
            .ToolStripButton14.ToolTipText = "Selektiere in 2D"

        End With

        ' Captions for the 3D options dialog. CheckBox9 gets no text here and keeps whatever it
        ' already had.
        With Option3D
            .Text = "Optionen"
            .Label1.Text = "Ansicht"
            .Label2.Text = "Erstelle"
            .Label3.Text = "Flughöhe"
            .CheckBox1.Text = "Layer-Textur"
            .CheckBox2.Text = "Gelände"
            .CheckBox3.Text = "Kanten"
            .CheckBox4.Text = "Text Gebäude"
            .CheckBox5.Text = "Text Quelle"
            .CheckBox6.Text = "Text IO"
            .CheckBox7.Text = "Vertikale Lärmkarte"
            .CheckBox8.Text = "Gebäude-Lärmkarte"
            .CheckBox10.Text = "Text Schirm"
        End With
    End Sub

    ''' <summary>
    ''' ToolStripButton1 and Button6 both read "Drucken", one in the toolbar and one as a regular
    ''' button.
    ''' </summary>
    Public Sub InitPrintPreviewDeutsch()
        With PrintPreview
            .Text = "Druck-Vorschau"
            .ToolStripButton1.Text = "Drucken"
            .Button6.Text = "Drucken"
            .CheckBox1.Text = "Als Bitmap Drucken"
            .CheckBox2.Text = "Mit Maßstab Drucken"

            .Label1.Text = "Drehen:"
            .Button1.Text = "Vorlagen Zurücksetzen"
            .ToolStripButton3.Text = "auffrischen"
        End With
    End Sub


    ''' <summary>
    ''' For the industrial source editor, tab captions and labels are set first, then tooltips on
    ''' the numeric input controls.
    ''' </summary>
    Public Sub InitQuellenEditorDeutsch()
        With QuellenEditor
            .Text = "Quellen-Editor (Industrie)"
            .GroupBox1.Text = "Lw Berechnung:"
            .Label24.Text = "Bezugsabstand"
            .Label25.Text = "Anz. / Fläche"
            .BtnSpek_DB.Text = "Spektrum-dBase"
            .Label38.Text = "Anzahl"
            .TabPage2.Text = "Einwirkzeiten"
            .ChkB_USE_TE.Text = "Verwende Einwirkzeiten"
            .Lbl_Day.Text = "Tag"
            .Lbl_Evening.Text = "Ruhezeit"
            .Lbl_Night.Text = "Nacht"
            .Button9.Text = "Berechne aus V (km/h):"
            .TabPage4.Text = "R-Spektrum"
            .CheckBox2.Text = "Verwende R-Spek."
            .BtnRSpek_dB.Text = "R-Spek.-dBase"
            .TabPage5.Text = "Richtwirkung"
            .CheckBox3.Text = "Verwende Richtwirkung"
            .TabPage6.Text = "Geometrie"

            .USE_POINT_Z.Text = "Verwende Point_Z"
            .RBtnFree.Text = "Frei"
            .RBtnAboveRoof.Text = "Über Dach"


            ' Tooltips are attached through the form's ToolTip1 component. SetToolTip replaces any
            ' text already registered for the same control.
            .ToolTip1.SetToolTip(.Bez_Abst, "Bezugsabstand in m")

            ' The hint tells users that -1 in SR switches the source off rather than acting as an
            ' ordinary reduction. Code that reads SR has to keep the meaning this text promises.
            .ToolTip1.SetToolTip(.SR, "Minderung in dB (-1 Quelle ausschalten)")
            .ToolTip1.SetToolTip(.NumAdd_D, "Numerische Addition Tag")
            .ToolTip1.SetToolTip(.NumAdd_E, "Numerische Addition Ruhezeit/Abends")
            .ToolTip1.SetToolTip(.NumAdd_N, "Numerische Addition Nacht")
            .ToolTip1.SetToolTip(.Num_K_I, "Impulszuschlag")
            .ToolTip1.SetToolTip(.Num_K_T, "Tonzuschlag")
            .ToolTip1.SetToolTip(.Num_KO_W, "Zuschlag K_Omega Wand")
            .ToolTip1.SetToolTip(.Anz_Fleache, "Anzahl oder Messfläche")
            .ToolTip1.SetToolTip(.Number_D, "Anzahl Tag")
            .ToolTip1.SetToolTip(.Number_E, "Anzahl Ruhezeit/Abends")
            .ToolTip1.SetToolTip(.Number_N, "Anzahl Nacht")

            ' The NumSTATUS hint lists three codes: -1, 0 and 1. The following SetToolTip on
            ' Anz_Fleache repeats the earlier call with identical text, so the displayed hint does
            ' not change.
            .ToolTip1.SetToolTip(.NumSTATUS, "-1 = Quelle aus, 0 = Normal, 1 = Spitzenpegel")
            .ToolTip1.SetToolTip(.Anz_Fleache, "Anzahl oder Messfläche")

        End With

    End Sub

    ''' <summary>
    ''' Groups one source record as String members only. Dim inside a Structure declares them
    ''' Public. Unassigned members stay Nothing, and any numbers or flags stored here must be parsed
    ''' by whatever code uses them. Being a value type, each copy of the structure carries its own
    ''' set of member references.
    ''' </summary>
    Public Structure Quellen_F_Name

        Dim NR As String
        Dim Name As String

        ''' <summary>
        ''' Z1 and Z2 each come as an absolute and a relative pair.
        ''' </summary>
        Dim Z1_Abs As String
        Dim Z1_Rel As String

        Dim Z2_Abs As String
        Dim Z2_Rel As String

        ''' <summary>
        ''' The _d, _e and _n suffixes follow the same day, evening and night split as the Tag,
        ''' Ruhezeit and Nacht fields in the editor texts above.
        ''' </summary>
        Dim lw_d As String
        Dim lw_e As String
        Dim lw_n As String

        Dim use_te As String
        Dim te_d As String
        Dim te_e As String
        Dim te_n As String

        Dim ko_w As String

        Dim k_t As String
        Dim k_i As String


        Dim spec_id As String

        Dim rspec_id As String
        Dim rw_id As String

        Dim s_typ As String

        Dim sr As String
        Dim scs As String
        Dim slope_value As String
        Dim dstro_type As String
        Dim DREFL As String

        Dim lme_d As String
        Dim lme_e As String
        Dim lme_n As String

        Dim TYPE As String
        Dim LMEAe_D As String
        Dim LMEAe_E As String
        Dim LMEAe_N As String

        ''' <summary>
        ''' Lw_D_* and Lw_N_* cover only day and night, with suffixes 0, 4 and 5, unlike the
        ''' three-period groups above.
        ''' </summary>
        Dim Lw_D_0 As String
        Dim Lw_D_4 As String
        Dim Lw_D_5 As String
        Dim Lw_N_0 As String
        Dim Lw_N_4 As String
        Dim Lw_N_5 As String

        Dim UID As String
        Dim Gruppe As String

        Dim EMI_TYPE As String
        Dim MEANFREQ As String
        Dim USE_POINT_Z As String

        Dim OFFSET_AXIS As String

        ''' <summary>
        ''' STATUS shares its name with the NumSTATUS control, whose hint lists the codes -1, 0 and
        ''' 1.
        ''' </summary>
        Dim STATUS As String

        Dim VALUES_3D As String
    End Structure


End Module
