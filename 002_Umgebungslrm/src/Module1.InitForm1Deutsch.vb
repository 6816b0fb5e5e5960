' Switches the visible texts of the main window and the palette window to German by assigning
' fixed strings to menu items, toolbar buttons, labels, group boxes, tabs and tooltips. Both
' methods work on the default form instances reached through the names Form1 and PalForm. They
' change only Text and ToolTipText properties, so they read no state, return nothing and can be
' called again without side effects. Each assignment overwrites whatever caption was there before,
' and where a control is assigned twice the later string is the one that remains.
Partial Module Module1

#Region "Init. Form. Deutsch and English"

    ''' <summary>
    ''' Walks the main window in roughly menu-strip order (file, layer, table, edit, view,
    ''' calculation, scale, help) and then the panels, toolbars, transform buttons and tabs, setting
    ''' one fixed German string per control. Order matters only for controls that appear twice,
    ''' because the last assignment wins.
    ''' </summary>
    Public Sub InitForm1Deutsch()
        With Form1
            .FileToolStripMenuItem.Text = "Datei"
            .NewToolStripMenuItem.Text = "Neu..."
            .OpenToolStripMenuItem.Text = "Öffnen..."
            ' The key hint in brackets is plain caption text; this method binds no shortcut, so
            ' changing the text does not change the key.
            .SaveToolStripMenuItem.Text = "Speichern (Alt + S)"
            .RecentlyUsedDocumentsToolStripMenuItem.Text = "Zuletzt verwendet"
            .VectorDataToolStripMenuItem.Text = "Vektor-Daten..."
            .NoiseMapToolStripMenuItem.Text = "Lärmkarte..."
            .CreateProjectCopyToolStripMenuItem.Text = "Erstelle Projekt-Kopie..."
            .PrintToolStripMenuItem.Text = "Drucken..."
            .ExitToolStripMenuItem.Text = "Beenden"

            ' Layer menu; the entries under NewToolStripMenuItem1 are one per object kind a new
            ' layer can hold, from receivers and sources to terrain, land use and measuring
            ' points.
            .LayerToolStripMenuItem.Text = "Layer"
            .NewToolStripMenuItem1.Text = "Neu"
            .ReceiverToolStripMenuItem.Text = "Immissionspunkt..."
            .PointSourceToolStripMenuItem.Text = "Punktquelle..."
            .LineSourceToolStripMenuItem.Text = "Linienquelle..."
            .AreaSourceToolStripMenuItem.Text = "Flächenquelle..."
            .VerticalAreaSourceToolStripMenuItem.Text = "Senkrechte Flächenquelle..."
            .RoadToolStripMenuItem.Text = "Straße..."
            .ParkingLotToolStripMenuItem.Text = "Parkplatz..."
            .CrossingToolStripMenuItem.Text = "Ampel..."
            .RailwayToolStripMenuItem.Text = "Schiene..."
            .BuildingToolStripMenuItem.Text = "Gebäude..."
            .ScreenToolStripMenuItem.Text = "Schallschirm..."
            .BridgeToolStripMenuItem.Text = "Brücke..."
            .FoliageToolStripMenuItem.Text = "Bewuchs..."
            .TerrainToolStripMenuItem.Text = "Höhenlinien..."
            .TerrainPointsToolStripMenuItem.Text = "Höhenpunkte..."
            .EmbankmentToolStripMenuItem.Text = "Böschung..."
            .GroundPropertyToolStripMenuItem.Text = "Bodeneigenschaft..."
            .DesignatedLandUseToolStripMenuItem.Text = "Nutzung..."
            .CalculaToolStripMenuItem.Text = "Berechnungsgebiet..."
            .ToolStripMenuItem3.Text = "Messpunkte..."

            ' Submenu for the attribute table of a layer, with column operations, table printing
            ' and display of all or only selected objects, followed by layer copy, delete and
            ' extent commands.
            .DBTableToolStripMenuItem.Text = "dBase Tabelle"
            .AddColumnToolStripMenuItem.Text = "Spalte hinzufügen"
            .RenameColumnToolStripMenuItem1.Text = "Spalte umbennenen"
            .DeleteColumnToolStripMenuItem.Text = "Spalte löschen"
            .PrintTableToolStripMenuItem.Text = "Tabelle drucken..."
            .ShowTableToolStripMenuItem.Text = "Zeige Tabelle"
            .AllShapesToolStripMenuItem.Text = "Alle Objekte..."
            .SelectedShapesToolStripMenuItem.Text = "Ausgewählte Objekte..."
            .DuplicateLayerToolStripMenuItem.Text = "Kopiere Layer"
            .DeleteScopeToolStripMenuItem.Text = "Lösche Scope"
            .DeleteLayerToolStripMenuItem.Text = "Lösche Layer"
            .RecalcExtentToolStripMenuItem.Text = "Layer Ausdehnung neu berechnen"

            .CalculationsToolStripMenuItem.Text = "Berechnungen..."

            .RecalcEmissionToolStripMenuItem.Text = "Emission neu berechnen"
            .ImportMissingDBaseEntraysToolStripMenuItem.Text = "Fehlende Spektren importieren..."
            .ExportMetadataToolStripMenuItem.Text = "Metadaten exportieren..."
            .MoveLayerToolStripMenuItem.Text = "Layer verschieben"
            .MoveLayeronlySelectedShapesToolStripMenuItem.Text = "Layer verschieben (nur ausgewählte Objekte)"
            .ToolStripMenuItem6.Text = "Layer exportieren..."

            .EditToolStripMenuItem.Text = "Bearbeiten"
            .CopyToolStripMenuItem.Text = "Kopieren"
            .PasteToolStripMenuItem.Text = "Einfügen"
            .PastecopyAllFieldsToolStripMenuItem.Text = "Einfügen (alle Attribute)"
            .PasteAsPolygonToolStripMenuItem.Text = "Einfügen (als geschl. Polygon)"
            .SelectWithShapeToolStripMenuItem1.Text = "Auswahl mit Shape"
            .SelectAllShapesActiveLayerToolStripMenuItem.Text = "Alle Shapes auswählen"
            .DeselectAllShapesToolStripMenuItem.Text = "Auswahl aufheben"

            .ViewToolStripMenuItem.Text = "Ansicht"
            .PalFormToolStripMenuItem.Text = "Farbdefinition..."
            .ToolbarToolStripMenuItem.Text = "Symbolleisten"
            .StandardToolStripMenuItem.Text = "Standard"
            ' Gets the same caption as BuildingNoiseMapToolStripMenuItem in the calculation menu,
            ' so users see two entries named alike in different menus.
            .BuildingNoiseMapToolStripMenuItem1.Text = "Gebäude-Lärmkarte"
            .TransformToolStripMenuItem1.Text = "Transform"
            .SelectToolStripMenuItem1.Text = "Auswahl"
            .SpectrumDBaseToolStripMenuItem.Text = "Spektren..."
            .RWDBaseToolStripMenuItem.Text = "Schalldämmspektren..."
            .DirectivityDBaseToolStripMenuItem.Text = "Richtwirkung..."

            .ZugkategorieDBaseToolStripMenuItem.Text = "Zugklassen..."
            .TrainClassesSchall032012ToolStripMenuItem.Text = "Zugklassen (Schall 03 - 2012)..."

            .CalculationToolStripMenuItem.Text = "Berechnung"
            .PreparationToolStripMenuItem.Text = "Vorbereitung..."
            .CreateToolStripMenuItem.Text = "Erzeuge Berechnungsdateien"
            .SinglePointToolStripMenuItem.Text = "Einzelpunkt"
            .RasterToolStripMenuItem.Text = "Lärmkarte"
            .VerticalGridToolStripMenuItem.Text = "Vertikale Lärmkarte"
            .BuildingNoiseMapToolStripMenuItem.Text = "Gebäude-Lärmkarte"
            .EmissionTableToolStripMenuItem.Text = "Emissions-Tabelle..."
            .ResultTableToolStripMenuItem.Text = "Immissions-Tabelle..."

            .ResultTablesToolStripMenuItem.Text = "Ergebnis-Tabellen"
            .GroupLevelToolStripMenuItem.Text = "Gruppenergebnisse..."
            .PartialToolStripMenuItem.Text = "Immissions-Tabelle (Teilpegel)..."
            .SumLevelToolStripMenuItem.Text = "Summenpegel..."

            .ShowBuildingNoiseMapToolStripMenuItem.Text = "Gebäudelärmkarte öffnen..."
            .BulidingNoiseMapCalculationsToolStripMenuItem.Text = "Überlagerung von Schallimmissionen (DIN 4109)..."
            .BuildingToolStripMenuItem1.Text = "Gebäude-Pegel..."
            .CreateTerrainGridToolStripMenuItem.Text = "Erstelle Gelände..."

            .AvaibleToolStripMenuItem.Text = "Verfügbare Clients..."
            .GridOperationsToolStripMenuItem.Text = "Grid-Operationen..."
            .VariantsToolStripMenuItem.Text = "Varianten..."
            .CreateModuleToolStripMenuItem.Text = "Erstelle Modul..."
            .ShowModulesToolStripMenuItem.Text = "Zeige zugeordnete Module..."
            .ModuleCalculationToolStripMenuItem.Text = "Modul Berechnung..."
            .MInderungToolStripMenuItem1.Text = "Minderungs-Optimierung..."

            ' ScaleToolStripMenuItem and ScaleToolStripMenuItem1 both receive the caption Maßstab;
            ' the two items are told apart only by where they sit, not by their text.
            .ScaleToolStripMenuItem.Text = "Maßstab"

            .ScaleToolStripMenuItem1.Text = "Maßstab"

            .OffToolStripMenuItem.Text = "Ausblenden"

            .MeterToolStripMenuItem.Text = "Einblenden"

            .HelpToolStripMenuItem.Text = "Hilfe"

            .HandbookToolStripMenuItem.Text = "Handbuch"

            .AboutMAPANDGISToolStripMenuItem.Text = "Info"

            .CalculationInfoToolStripMenuItem.Text = "Berechnungs-Info..."

            .ApplicationFolderToolStripMenuItem.Text = "Anwendungs-Ordner"

            .ProjectFolderToolStripMenuItem.Text = "Projekt-Ordner"

            .CheckUpdateToolStripMenuItem.Text = "Überprüfung auf Update..."

            ' From here the method leaves the menus and sets captions of labels, a checkbox-style
            ' option and a button on the form's panels, which use Text as their visible caption.
            .Label1.Text = "Objekt Typ"
            .Label4.Text = "Farb-Palette"
            .Label5.Text = "Kommentar"
            .UseInCalculation.Text = "Verwende in Berechnung"
            .Button2.Text = "Suche Zuordnung"
            .CreateContoursToolStripMenuItem1.Text = "Erstelle Konturlinien..."

            .CreateRasterToolStripMenuItem.Text = "Erstelle Hilfsraster..."
            .ReferencePointsToolStripMenuItem.Text = "Erstelle Referenz-Punkte"
            .DelReferencePointsToolStripMenuItem.Text = "Lösche Referenz-Punkte"
            .SimpleGeoreferenceToolStripMenuItem.Text = "Kalibrierung über Abstand"
            .GeoreferenceImageLayerToolStripMenuItem.Text = "3-Punkt-Kalibrierung"

            .CenterPointToolStripMenuItem.Text = "Drehpunkt"
            .SetCenterPointToolStripMenuItem1.Text = "Drehpunkt definieren"
            .DeleteCenterPointToolStripMenuItem.Text = "Drehpunkt löschen"
            .ShowCenterPointToolStripMenuItem.Text = "Drehpunkt anzeigen"

            .ExportCalcTabelsToClipboardToolStripMenuItem.Text = "Export: Ergebnisse in die Zwischenablage"
            .ExportCalTablesToHtmlToolStripMenuItem.Text = "Export: Ergebnisse als html-Datei..."
            .XportCalcTablesToCSVToolStripMenuItem.Text = "Export Ergebnisse als csv-Datei..."

            .ExportImageToolStripMenuItem1.Text = "Exportiere Plan-Ansicht..."
            .CenterToPointToolStripMenuItem.Text = "Plan auf Punkt zentrieren..."

            ' For toolbar buttons only ToolTipText is set, so their Text and images stay as they
            ' are and the German wording appears on hover.
            .ToolStripButton6.ToolTipText = "Projekt Öffnen"
            .ToolStripButton7.ToolTipText = "Speichern"
            .ToolStripButton9.ToolTipText = "Aktuelle Ansicht in Zwischenablage"
            .ToolStripButton18.ToolTipText = "Druck-Vorschau"
            .BtnUndo.ToolTipText = "Undo"
            .ToolStripButton13.ToolTipText = "Einzelpunkt-Berechnung (Alt + B)"
            .TBtnFlash.ToolTipText = "Aufblinken"
            .TBtnCenter.ToolTipText = "Zentrieren"
            .TBtnZoom.ToolTipText = "Zoom auf Shape"
            .ToolStripButton12.ToolTipText = "Zeige Foto"
            ' This tooltip is assigned again further down with slightly different wording, and
            ' because that later line runs after this one, the later text is what users see.
            .btn_ShowAssociated_dB.ToolTipText = "Zeige nur zugeordnete Felder"

            ' StatusLabel3 gets only the prefix with a trailing space; the scale value itself is
            ' not set here.
            .StatusLabel3.Text = "Maßstab: "
            .ToolStripButton1.ToolTipText = "Zoom Rechteck (Z)"
            .ToolStripButton2.ToolTipText = "Zoom (+/-)"
            .ToolStripButton4.ToolTipText = "Verschieben (M)"
            .ToolStripButton3.ToolTipText = "Auswahl (S)"
            .BtnRectangle.ToolTipText = "Auswahl Rechteck"
            .ToolStripButton28.ToolTipText = "Auswahl Polygon"
            .ToolStripButton5.ToolTipText = "Zoom Layer (L)"
            .ToolStripButton17.ToolTipText = "Zoom Alles"
            .BtnPoint.ToolTipText = "Digitalisiere Punkt (D)"
            .BtnLine.ToolTipText = "Digitalisiere Linie (D)"
            .BtnPolygon.ToolTipText = "Digitalisiere Polygon (D)"
            .BtnCircle.ToolTipText = "Digitalisiere Kreis"
            .ToolStripButton14.ToolTipText = "Entfernung"
            .ToolStripButton26.ToolTipText = "Teile Shape mit Linie"

            ' Captions for the image-position group; the units in brackets tell the user that
            ' width and height are entered in metres.
            .GroupBox1.Text = "Bildposition"
            .Label6.Text = "Linke untere Ecke"
            .Label9.Text = "Bildbreite (m)"
            .Label10.Text = "Bildhöhe (m)"
            .CheckBox1.Text = "Setze Weiß auf transparent"

            ' Built as one string with Environment.NewLine between the parts so the tooltip shows
            ' on several lines; it explains the filter syntax of the search box, with % as
            ' wildcard, like, comparison operators, and/or, and text values in single quotes, and
            ' notes that the field name must be the same on every searched layer.
            Dim HelpText As String = "Datenbank-Suche (alle sichtbaren Layer)" + Environment.NewLine + _
                     "z.B.: Feldname like '%Typ%' => Findet alle Objekte mit dem Feldinhalt Typ" + Environment.NewLine + _
                     "z.B.: SR>0 and NAME like 'Ventilator%'" + Environment.NewLine + _
                     "Feldname muss auf allen Layern gleich sein." + Environment.NewLine + _
                     "Mögliche Schlüsselwörter:" + Environment.NewLine + _
                     "%=Platzhalter, like, <, >, =, and, or, bei Textsuche muss der Text in 'Text'"

            ' Only the tooltip of the search text box is set, so any query the user has already
            ' typed into it is left untouched.
            .ToolStripTextBox1.ToolTipText = HelpText
            .ToolStripButton23.ToolTipText = "Erzeuge View aus aktueller Ansicht"
            .ToolStripButton27.ToolTipText = "Erzeuge View aus Auswahrechteck"
            .ToolStripButton24.ToolTipText = "Erzeuge View aus aktueller Layer-Ausdehnung"
            .ToolStripButton25.ToolTipText = "Lösche View"

            .btnEditShp.ToolTipText = "Geometrie Bearbeiten"
            ' Second assignment to this button's tooltip; since it runs last, its wording replaces
            ' the earlier one. ToolStripButton12 on the next line gets the same text it was
            ' already given above, and ToolStripButton19 below shares the caption of btnEditShp.
            .btn_ShowAssociated_dB.ToolTipText = "Zeige nur zugewiesene Felder"
            .ToolStripButton12.ToolTipText = "Zeige Foto"
            .btn_Invert_Selection.ToolTipText = "Invertiere Auswahl"
            .ToolStripButton19.ToolTipText = "Geometrie Bearbeiten"
            .btn_show_Edit_Window.ToolTipText = "Editor"
            .btn_delete_shape.ToolTipText = "Objekt löschen"

            ' The split button's own caption is set to the same text as its Move entry, so before
            ' any other transformation is chosen it reads as the move command.
            .TransformationFunctionsBtn.Text = "Verschieben"
            .TransformMove.Text = "Verschieben"
            .TransformRotate.Text = "Drehen"
            .TransformScale.Text = "Skalieren"
            .TransformTransformationMatrix.Text = "Transformations-Matrix"
            .TransformSmooth.Text = "Glätten"
            .TransformSimplify.Text = "Vereinfachen"

            ' ToolStripSplitButton1 gets the same text as the SelectedShapes entry, matching the
            ' choice of applying an operation to selected shapes rather than all shapes.
            .SelectedShapes.Text = "Ausgewählte Shapes"
            .AllShapes.Text = "Alle Shapes"
            .ToolStripSplitButton1.Text = "Ausgewählte Shapes"

            ' Tab captions are set last; nothing else in the method depends on them, so they can
            ' be reordered freely.
            .TabPage1.Text = "Plan"
            .TabPage3.Text = "Berechnungs-Info"

        End With
    End Sub

    ''' <summary>
    ''' Only three controls of the palette form receive German text here; all other captions of
    ''' PalForm keep whatever they already show.
    ''' </summary>
    Public Sub InitPalFormDeutsch()
        With PalForm
            .FileToolStripMenuItem.Text = "Datei"
            .Label3.Text = "Schritt" 'Step is a tricky word, because it has a special meaning in VB
            ' Button5 gets the German word for cancel; like the other assignments it changes only
            ' the caption and not what the button does.
            .Button5.Text = "Abbrechen"
        End With
    End Sub

#End Region

End Module
