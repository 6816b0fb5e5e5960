' Handles two groups of toolbar actions on the main form: saving, deleting and drawing named map
' views, and styling the building noise map. A view is a name plus a rectangle taken from the
' visible map or from the layer named by ALayerName. It is stored through ProjSetup and mirrored
' in ToolStripComboBox1, whose selected text is later used as the key into ProjSetup.ViewList.
' Noise map styling depends on the single checked level item in ToolStripSplitButton3, the floor
' combo index and two check boxes. The check boxes and the closing level menu call
' RefreshGebLK_Legende to rebuild the colour classes first, then RefreshGebLK_Scope to filter the
' noise map and the Building_Points labels to the floor; the floor combo only refreshes the scope.
Option Explicit On
Option Strict On

Imports System.Collections.Generic


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Variables"

#End Region

    ''' <summary>
    ''' Saves the currently visible map rectangle as a new named view. InputBox returns an empty
    ''' string both for a blank entry and for Cancel, so either ends the handler before anything is
    ''' stored. The combo box entry is added only after ProjSetup.AddView returns True. On False the
    ''' localized name-in-use message is shown and nothing else changes, so the list and the setup
    ''' stay in step.
    ''' </summary>
    Private Sub ToolStripButton23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton23.Click
        'Eine neue Ansicht speichern
        Dim ANewView As New ViewClass
        Dim Prompt As String
        Dim Errormessage As String
        ' Any language other than German falls back to the English texts.
        Select Case Sprache
            Case Sprachen.deutsch
                Prompt = "Bitte einen Namen für die Ansicht eingeben:"
                Errormessage = "Dieser Name wird schon verwendet."
            Case Sprachen.english
                Prompt = "Enter View Name:"
                Errormessage = "View-Name exists, please enter another name."
            Case Else
                Prompt = "Enter View Name:"
                Errormessage = "View-Name exists, please enter another name."
        End Select
        ANewView.Name = InputBox(Prompt)
        If ANewView.Name = "" Then Exit Sub
        ' The four corner values are read from GIS.VisibleExtent now, so the view keeps the
        ' rectangle shown at the moment of saving.
        ANewView.Extent.Prepare(GIS.VisibleExtent.XMin, GIS.VisibleExtent.YMin, GIS.VisibleExtent.XMax, GIS.VisibleExtent.YMax)
        'Hinzufügen und Combobaox auffüllen
        If Not ProjSetup.AddView(ANewView) Then MsgBox(Errormessage, MsgBoxStyle.Critical) : Exit Sub
        ToolStripComboBox1.Items.Add(ANewView.Name)
        set_toolstripcombobaox_width()

    End Sub

    ''' <summary>
    ''' Same flow as ToolStripButton23, but the view rectangle is the full extent of the layer named
    ''' by ALayerName, and that layer name is offered as the default view name.
    ''' </summary>
    Private Sub ToolStripButton24_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton24.Click
        'Eine neue Ansicht speichern
        Dim ANewView As New ViewClass
        Dim Prompt As String
        Dim Errormessage As String
        Select Case Sprache
            Case Sprachen.deutsch
                Prompt = "Bitte einen Namen für die Ansicht eingeben:"
                Errormessage = "Dieser Name wird schon verwendet."
            Case Sprachen.english
                Prompt = "Enter View Name:"
                Errormessage = "View-Name exists, please enter another name."
            Case Else
                Prompt = "Enter View Name:"
                Errormessage = "View-Name exists, please enter another name."
        End Select
        ANewView.Name = InputBox(Prompt, "View", ALayerName)
        If ANewView.Name = "" Then Exit Sub
        ' Uses the layer's whole data extent, not what is currently on screen.
        ANewView.Extent.Prepare(GIS.Get(ALayerName).Extent.XMin, GIS.Get(ALayerName).Extent.YMin, GIS.Get(ALayerName).Extent.XMax, GIS.Get(ALayerName).Extent.YMax)
        'Hinzufügen und Combobaox auffüllen
        If Not ProjSetup.AddView(ANewView) Then MsgBox(Errormessage, MsgBoxStyle.Critical) : Exit Sub

        ToolStripComboBox1.Items.Add(ANewView.Name)
        set_toolstripcombobaox_width()
    End Sub

    ''' <summary>
    ''' Removes the view selected in the combo box from both ProjSetup and the combo box; with
    ''' nothing selected it does nothing. The name is the text of the selected item, which is the
    ''' same string used as the key when the view was added. Resetting SelectedIndex to -1 leaves no
    ''' item selected, so an immediate second click does nothing.
    ''' </summary>
    Private Sub ToolStripButton25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton25.Click
        'Löschen einer Ansicht
        Dim ViewName As String = ""
        If IsNothing(ToolStripComboBox1.SelectedItem) Then Exit Sub
        ViewName = ToolStripComboBox1.SelectedItem.ToString 'Name der zu löschenden Ansicht
        'Ansicht aus dem Setup löschen
        ProjSetup.DeleteView(ViewName)
        'In der Toolstripcombobox löschen
        ToolStripComboBox1.Items.Remove(ViewName)
        'Auswahl löschen
        ToolStripComboBox1.SelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Draws the rectangle of the selected view as a new polygon in the layer named by ALayerName.
    ''' It fills that polygon's name attribute with the view name when the layer provides a matching
    ''' field.
    ''' </summary>
    Private Sub ToolStripButton31_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton31.Click
        'Erstellt ein neues Ansichtsobjekt auf "Projektpolygon"-Layer
        'Projektpolygon-Layer auslesen

        Dim Viewextent As Extent_Struct
        Dim ALayer As New TatukGIS.NDK.TGIS_LayerVector 'Das Viewlayer
        'Variablen
        Dim AString As String = ""
        Dim DragStarted As Boolean = False
        Dim OriginalCursor As Cursor
        Dim OverCursor As Cursor
        Dim Messagestring As String 'Variable zur Spracheinstellung
        Dim Messagestring2 As String 'Variable zur Spracheinstellung

        'Editor ausschalten
        GIS.Editor.SnapLayer = Nothing
        ' Snapping is cleared first so the corner points stay exactly at the stored extent instead
        ' of being pulled to nearby features.
        GIS.Editor.SnapMargin = 0

        If Sprache = Sprachen.deutsch Then
            Messagestring = "layertyp wird nicht unterstützt."
            Messagestring2 = "Bitte ein View auswählen."
        Else
            Messagestring = "Layertyp not supported."
            Messagestring2 = "Please select a view."
        End If


        ALayer = CType(GIS.Get(ALayerName), TatukGIS.NDK.TGIS_LayerVector)

        ' A missing layer and a layer that does not hold areas both lead to the same
        ' unsupported-layer message.
        If Not IsNothing(ALayer) Then
            If ALayer.SupportedShapes = TatukGIS.NDK.TGIS_ShapeType.Area Then
                'Nur neue View einfügen, wenn Objekt = Area
                Try
                    'Add new Shape if no view exists
                    If Not IsNothing(ProjSetup.ViewList.Item(CType(ToolStripComboBox1.SelectedItem, String))) Then
                        ' The stored extent of the selected view supplies the four corners.
                        Viewextent = ProjSetup.ViewList.Item(CType(ToolStripComboBox1.SelectedItem, String)).Extent
                        ' The editor starts the shape at the top-left corner. Reset then empties
                        ' it, so the ring below is built from scratch with exactly four points.
                        GIS.Editor.CreateShape(ALayer, New TatukGIS.NDK.TGIS_Point(Viewextent.XMin, Viewextent.YMax), TatukGIS.NDK.TGIS_ShapeType.Area)
                        CType(GIS.Editor.CurrentShape, TatukGIS.NDK.TGIS_Shape).Reset()
                        CType(GIS.Editor.CurrentShape, TatukGIS.NDK.TGIS_Shape).AddPart()
                        ' Corners are added clockwise with Y pointing up, starting top-left. For
                        ' XMin=0, YMin=0, XMax=100, YMax=50 the ring is (0,50), (100,50), (100,0),
                        ' (0,0).
                        CType(GIS.Editor.CurrentShape, TatukGIS.NDK.TGIS_Shape).AddPoint(New TatukGIS.NDK.TGIS_Point(Viewextent.XMin, Viewextent.YMax))
                        CType(GIS.Editor.CurrentShape, TatukGIS.NDK.TGIS_Shape).AddPoint(New TatukGIS.NDK.TGIS_Point(Viewextent.XMax, Viewextent.YMax))
                        CType(GIS.Editor.CurrentShape, TatukGIS.NDK.TGIS_Shape).AddPoint(New TatukGIS.NDK.TGIS_Point(Viewextent.XMax, Viewextent.YMin))
                        CType(GIS.Editor.CurrentShape, TatukGIS.NDK.TGIS_Shape).AddPoint(New TatukGIS.NDK.TGIS_Point(Viewextent.XMin, Viewextent.YMin))

                        'Attribute füllen
                        AString = LayerV.LayerListe.Item(ALayerName).GetFeldName("NAME")
                        ' GetFeldName supplies the layer's column for the logical field NAME. An
                        ' empty result skips the attribute, so the shape is stored without the
                        ' view name.
                        If AString <> "" Then CType(GIS.Editor.CurrentShape, TatukGIS.NDK.TGIS_Shape).SetField(AString, ToolStripComboBox1.SelectedItem.ToString)

                        ' The layer receives the shape and the map is redrawn before the editor's
                        ' working shape is deleted, so the editor is left with no pending shape.
                        ALayer.AddShape(CType(GIS.Editor.CurrentShape, TatukGIS.NDK.TGIS_Shape))
                        Call GIS.Update()
                        GIS.Editor.DeleteShape()
                    Else
                        MsgBox(Messagestring2)
                    End If
                Catch ex As Exception
                    ' Any failure inside the Try ends here. With no view selected the
                    ' select-a-view prompt is shown; otherwise the exception text is shown.
                    If IsNothing(ToolStripComboBox1.SelectedItem) Then
                        MsgBox(Messagestring2)
                    Else
                        MsgBox(ex.Message, MsgBoxStyle.Critical)
                    End If
                End Try

            Else
                MsgBox(Messagestring)
            End If
        Else
            MsgBox(Messagestring)
        End If

    End Sub

    ''' <summary>
    ''' Selecting a floor filters the noise map to features whose Floor attribute equals the combo
    ''' box index; for example, index 2 gives the scope Floor=2. An index of -1 or a missing layer
    ''' leaves the map unchanged. The legend is not rebuilt here because its queries do not depend
    ''' on the floor; RefreshGebLK_Scope then applies the same floor to the building points.
    ''' </summary>
    Private Sub TStripCmb_Floor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TStripCmb_Floor.SelectedIndexChanged
        Dim GebLK As TatukGIS.NDK.TGIS_LayerVector

        'Prüfen, ob Lärmkarte bereits angezeigt wird, andernfalls bricht die Routine ab
        GebLK = CType(GIS.Get("Building_Noise_Map"), TatukGIS.NDK.TGIS_LayerVector)
        If IsNothing(GebLK) Or TStripCmb_Floor.SelectedIndex = -1 Then Exit Sub

        GebLK.Scope = "Floor=" + TStripCmb_Floor.SelectedIndex.ToString

        Call RefreshGebLK_Scope(TStripCmb_Floor.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Toggling max facade values switches the legend queries between the LeqX and LeqX_M columns.
    ''' The legend is therefore rebuilt before the scope and labels are reapplied.
    ''' </summary>
    Private Sub ShowMaxFacadeValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowMaxFacadeValues.Click
        Call RefreshGebLK_Legende()
        Call RefreshGebLK_Scope(TStripCmb_Floor.SelectedIndex)

    End Sub

    ''' <summary>
    ''' The point label field and the point filter depend on this check box, so both legend and
    ''' scope are refreshed.
    ''' </summary>
    Private Sub ShowLabelsBNM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowLabelsBNM.CheckedChanged
        Call RefreshGebLK_Legende()
        Call RefreshGebLK_Scope(TStripCmb_Floor.SelectedIndex)

    End Sub

#Region "Privat"

    ''' <summary>
    ''' Rebuilds the colour classes of Building_Noise_Map for the checked noise level. It does
    ''' nothing when that layer is not loaded or no floor is selected.
    ''' </summary>
    Public Sub RefreshGebLK_Legende()
        'Lärmkarte und Gebäudepunkte setzen
        Dim GebLK As TatukGIS.NDK.TGIS_LayerVector
        Dim GebP As TatukGIS.NDK.TGIS_LayerVector
        Dim Colordef As String
        'Prüfen, ob Lärmkarte bereits angezeigt wird, andernfalls bricht die Routine ab
        GebLK = CType(GIS.Get("Building_Noise_Map"), TatukGIS.NDK.TGIS_LayerVector)
        If IsNothing(GebLK) Or TStripCmb_Floor.SelectedIndex = -1 Then Exit Sub

        ' The project palette name is used only if myDef has an entry with that name. A Nothing or
        ' unknown name falls back to StandartPalette, so the lookups below use either a known
        ' palette name or the default.
        Colordef = ProjSetup.GebLK.Farbpalette
        If IsNothing(Colordef) Then
            Colordef = FarbDefinitionLK.StandartPalette
        Else
            If Not FarbDefinitionLK.myDef.ContainsKey(Colordef) Then Colordef = FarbDefinitionLK.StandartPalette
        End If


        'D_Pegel
        If LeqDToolStripMenuItem.Checked = True Then
            Dim AColor As KeyValuePair(Of Integer, FarbDefinitionLärmkarte.FarbDefinition.ColDef)
            'Clear Params
            GebLK.ParamsList.Clear()

            'Änderungen rückgängig machen (Flächen-Design)
            GebLK.Params.Area.Pattern = TatukGIS.NDK.TGIS_BrushStyle.Clear

            'Legende generieren
            For Each AColor In FarbDefinitionLK.myDef.Item(Colordef).ColorDef
                'Es können bis zu 2 Paramsections durchgegangen werden.
                GebLK.ParamsList.Add()

                'Afrag für Gebäudelärmkarte setzen
                If ShowMaxFacadeValues.Checked = True Then
                    ' ParamsList.Add makes the new section current, so GebLK.Params here
                    ' configures that section. Each colour class becomes one section whose query
                    ' runs from LowValue exclusive to HighValue inclusive. With LowValue 55 and
                    ' HighValue 60 this gives LeqD>55 AND LeqD<=60, or LeqD_M with max facade
                    ' values, so classes sharing a bound do not overlap.
                    GebLK.Params.Query = "LeqD_M>" & AColor.Value.LowValue & " AND LeqD_M<=" & AColor.Value.HighValue
                Else
                    GebLK.Params.Query = "LeqD>" & AColor.Value.LowValue & " AND LeqD<=" & AColor.Value.HighValue
                End If

                'Legende setzen
                CType(GebLK.Params, TatukGIS.NDK.TGIS_ParamsSection).Legend = AColor.Value.Text
                GebLK.Params.Area.Pattern = TatukGIS.NDK.TGIS_BrushStyle.Solid
                ' Only LowColor is used for the solid fill. The outline is off, and the section
                ' appears in the legend with the class text.
                GebLK.Params.Area.Color = AColor.Value.LowColor
                GebLK.Params.Area.OutlineStyle = TatukGIS.NDK.TGIS_PenStyle.Clear
                GebLK.Params.Area.ShowLegend = True

            Next
            ' The map is redrawn once per level block, after all its sections are built.
            GIS.Update()

        End If

        'E_Pegel
        If LeqEToolStripMenuItem.Checked = True Then

            ' Same construction as the LeqD block, with queries on LeqE or LeqE_M.
            Dim AColor As KeyValuePair(Of Integer, FarbDefinitionLärmkarte.FarbDefinition.ColDef)
            'Clear Params
            GebLK.ParamsList.Clear()

            'Legende generieren
            For Each AColor In FarbDefinitionLK.myDef.Item(Colordef).ColorDef
                'Es können bis zu 2 Paramsections durchgegangen werden.
                GebLK.ParamsList.Add()

                'Afrag für Gebäudelärmkarte setzen
                If ShowMaxFacadeValues.Checked = True Then
                    GebLK.Params.Query = "LeqE_M>" & AColor.Value.LowValue & " AND LeqE_M<=" & AColor.Value.HighValue
                Else
                    GebLK.Params.Query = "LeqE>" & AColor.Value.LowValue & " AND LeqE<=" & AColor.Value.HighValue
                End If

                'Legende setzen
                CType(GebLK.Params, TatukGIS.NDK.TGIS_ParamsSection).Legend = AColor.Value.Text
                GebLK.Params.Area.Pattern = TatukGIS.NDK.TGIS_BrushStyle.Solid
                GebLK.Params.Area.Color = AColor.Value.LowColor
                GebLK.Params.Area.OutlineStyle = TatukGIS.NDK.TGIS_PenStyle.Clear
                GebLK.Params.Area.ShowLegend = True

            Next
            GIS.Update()

        End If

        'N_Pegel
        If LeqNToolStripMenuItem.Checked = True Then

            ' Same construction, with queries on LeqN or LeqN_M.
            Dim AColor As KeyValuePair(Of Integer, FarbDefinitionLärmkarte.FarbDefinition.ColDef)
            'Clear Params
            GebLK.ParamsList.Clear()

            'Legende generieren
            For Each AColor In FarbDefinitionLK.myDef.Item(Colordef).ColorDef
                'Es können bis zu 2 Paramsections durchgegangen werden.
                GebLK.ParamsList.Add()

                'Afrag für Gebäudelärmkarte setzen
                If ShowMaxFacadeValues.Checked = True Then
                    GebLK.Params.Query = "LeqN_M>" & AColor.Value.LowValue & " AND LeqN_M<=" & AColor.Value.HighValue
                Else
                    GebLK.Params.Query = "LeqN>" & AColor.Value.LowValue & " AND LeqN<=" & AColor.Value.HighValue
                End If

                'Legende setzen
                CType(GebLK.Params, TatukGIS.NDK.TGIS_ParamsSection).Legend = AColor.Value.Text
                GebLK.Params.Area.Pattern = TatukGIS.NDK.TGIS_BrushStyle.Solid
                GebLK.Params.Area.Color = AColor.Value.LowColor
                GebLK.Params.Area.OutlineStyle = TatukGIS.NDK.TGIS_PenStyle.Clear
                GebLK.Params.Area.ShowLegend = True

            Next
            GIS.Update()
        End If

        'DE_Pegel
        If LeqDEToolStripMenuItem.Checked = True Then
            ' Same construction, with queries on LeqDE or LeqDE_M.
            Dim AColor As KeyValuePair(Of Integer, FarbDefinitionLärmkarte.FarbDefinition.ColDef)
            'Clear Params
            GebLK.ParamsList.Clear()

            'Legende generieren
            For Each AColor In FarbDefinitionLK.myDef.Item(Colordef).ColorDef
                'Es können bis zu 2 Paramsections durchgegangen werden.
                GebLK.ParamsList.Add()

                'Afrag für Gebäudelärmkarte setzen
                If ShowMaxFacadeValues.Checked = True Then
                    GebLK.Params.Query = "LeqDE_M>" & AColor.Value.LowValue & " AND LeqDE_M<=" & AColor.Value.HighValue
                Else
                    GebLK.Params.Query = "LeqDE>" & AColor.Value.LowValue & " AND LeqDE<=" & AColor.Value.HighValue
                End If

                'Legende setzen
                CType(GebLK.Params, TatukGIS.NDK.TGIS_ParamsSection).Legend = AColor.Value.Text
                GebLK.Params.Area.Pattern = TatukGIS.NDK.TGIS_BrushStyle.Solid
                GebLK.Params.Area.Color = AColor.Value.LowColor
                GebLK.Params.Area.OutlineStyle = TatukGIS.NDK.TGIS_PenStyle.Clear
                GebLK.Params.Area.ShowLegend = True

            Next
            GIS.Update()

        End If

        'DEN_Pegel
        If LeqDENToolStripMenuItem.Checked = True Then
            ' Same construction, with queries on LeqDEN or LeqDEN_M.
            Dim AColor As KeyValuePair(Of Integer, FarbDefinitionLärmkarte.FarbDefinition.ColDef)
            'Clear Params
            GebLK.ParamsList.Clear()

            'Legende generieren
            For Each AColor In FarbDefinitionLK.myDef.Item(Colordef).ColorDef
                'Es können bis zu 2 Paramsections durchgegangen werden.
                GebLK.ParamsList.Add()

                'Afrag für Gebäudelärmkarte setzen
                If ShowMaxFacadeValues.Checked = True Then
                    GebLK.Params.Query = "LeqDEN_M>" & AColor.Value.LowValue & " AND LeqDEN_M<=" & AColor.Value.HighValue
                Else
                    GebLK.Params.Query = "LeqDEN>" & AColor.Value.LowValue & " AND LeqDEN<=" & AColor.Value.HighValue
                End If

                'Legende setzen
                CType(GebLK.Params, TatukGIS.NDK.TGIS_ParamsSection).Legend = AColor.Value.Text
                GebLK.Params.Area.Pattern = TatukGIS.NDK.TGIS_BrushStyle.Solid
                GebLK.Params.Area.Color = AColor.Value.LowColor
                GebLK.Params.Area.OutlineStyle = TatukGIS.NDK.TGIS_PenStyle.Clear
                GebLK.Params.Area.ShowLegend = True

            Next
            GIS.Update()

        End If


    End Sub


    ''' <summary>
    ''' Filters the noise map and the building points to one floor and sets the point labels for the
    ''' checked level. Floor is the combo box index, and -1 means no floor is selected. It returns
    ''' without changes when Floor is -1 or the noise map is missing. If only Building_Points is
    ''' missing, the noise map scope has already been set before the return.
    ''' </summary>
    Public Sub RefreshGebLK_Scope(ByVal Floor As Integer)
        'Lärmkarte und Gebäudepunkte setzen
        Dim GebLK As TatukGIS.NDK.TGIS_LayerVector
        Dim GebP As TatukGIS.NDK.TGIS_LayerVector
        Dim Column As String = ""
        Dim LegendColum As String = ""


        GebLK = CType(GIS.Get("Building_Noise_Map"), TatukGIS.NDK.TGIS_LayerVector)
        If IsNothing(GebLK) Or Floor = -1 Then Exit Sub

        GebLK.Scope = "Floor=" + Floor.ToString


        GebP = CType(GIS.Get("Building_Points"), TatukGIS.NDK.TGIS_LayerVector)
        If IsNothing(GebP) Or Floor = -1 Then Exit Sub

        ' Column becomes the suffix of the checked level: D, E, N, DE or DEN. If none is checked
        ' it stays empty; if several were checked, the last one in menu order would be used.
        For Each index As ToolStripMenuItem In Me.ToolStripSplitButton3.DropDownItems
            If index.Checked Then
                Select Case index.Name
                    Case LeqDToolStripMenuItem.Name
                        Column = "D"
                    Case LeqEToolStripMenuItem.Name
                        Column = "E"
                    Case LeqNToolStripMenuItem.Name
                        Column = "N"
                    Case LeqDEToolStripMenuItem.Name
                        Column = "DE"
                    Case LeqDENToolStripMenuItem.Name
                        Column = "DEN"
                End Select

            End If
        Next

        If ShowLabelsBNM.Checked Then
            If Not ShowMaxFacadeValues.Checked Then

                ' Without max facade values, all points of the floor are shown and labelled with
                ' the level column, for example LeqDEN.
                GebP.Scope = "Floor=" & Floor.ToString
                If Column = "DEN_" Then
                    GebP.Params.Labels.Field = ":D=<:LeqD>\nE=<:LeqE>\nN=<:LeqN>"
                Else
                    GebP.Params.Labels.Field = "Leq" & Column
                End If

            Else
                ' With max facade values, only points flagged MAX_P_<level>=1 remain. For floor 1
                ' and DEN the scope is Floor=1 AND MAX_P_DEN=1.
                GebP.Scope = "Floor=" & Floor.ToString & " AND MAX_P_" & Column & "=1"
                GebP.Params.Labels.Field = "Leq" & Column
            End If

        Else
            ' With labels off, only the label field is cleared; the points keep whatever scope was
            ' set before.
            GebP.Params.Labels.Field = ""
        End If
        ' A single redraw applies both the noise map scope and the point settings.
        GIS.Update()


    End Sub


#End Region

#Region "Menüleisten-Designer"




    ''' <summary>
    ''' Closing the level menu rebuilds the legend and scope for the newly checked item.
    ''' </summary>
    Private Sub ToolStripSplitButton3_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripSplitButton3.DropDownClosed
        Call RefreshGebLK_Legende()
        Call RefreshGebLK_Scope(TStripCmb_Floor.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Refreshes only the floor scope and point labels; the legend sections stay as they are.
    ''' </summary>
    Private Sub ToolStripSplitButton4_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs)
        Call RefreshGebLK_Scope(TStripCmb_Floor.SelectedIndex)

    End Sub

    ''' <summary>
    ''' Makes the five level items act like radio buttons: the clicked one is checked, the others
    ''' are unchecked, and its text is shown on the split button. RefreshGebLK_Legende and
    ''' RefreshGebLK_Scope rely on this single checked item. A clicked item that is none of the five
    ''' only changes the button text.
    ''' </summary>
    Private Sub ToolStripSplitButton3_DropDownItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ToolStripSplitButton3.DropDownItemClicked
        ToolStripSplitButton3.Text = e.ClickedItem.Text

        Select Case e.ClickedItem.Name
            Case LeqDToolStripMenuItem.Name
                LeqDToolStripMenuItem.Checked = True
                LeqEToolStripMenuItem.Checked = False
                LeqNToolStripMenuItem.Checked = False
                LeqDEToolStripMenuItem.Checked = False
                LeqDENToolStripMenuItem.Checked = False
            Case LeqEToolStripMenuItem.Name
                LeqDToolStripMenuItem.Checked = False
                LeqEToolStripMenuItem.Checked = True
                LeqNToolStripMenuItem.Checked = False
                LeqDEToolStripMenuItem.Checked = False
                LeqDENToolStripMenuItem.Checked = False
            Case LeqNToolStripMenuItem.Name
                LeqDToolStripMenuItem.Checked = False
                LeqEToolStripMenuItem.Checked = False
                LeqNToolStripMenuItem.Checked = True
                LeqDEToolStripMenuItem.Checked = False
                LeqDENToolStripMenuItem.Checked = False
            Case LeqDEToolStripMenuItem.Name
                LeqDToolStripMenuItem.Checked = False
                LeqEToolStripMenuItem.Checked = False
                LeqNToolStripMenuItem.Checked = False
                LeqDEToolStripMenuItem.Checked = True
                LeqDENToolStripMenuItem.Checked = False
            Case LeqDENToolStripMenuItem.Name
                LeqDToolStripMenuItem.Checked = False
                LeqEToolStripMenuItem.Checked = False
                LeqNToolStripMenuItem.Checked = False
                LeqDEToolStripMenuItem.Checked = False
                LeqDENToolStripMenuItem.Checked = True
        End Select
    End Sub


#End Region

End Class
