' Manages map layers and the shape information shown beside the map: painting grid row numbers,
' creating, deleting and naming shapefile layers, and mapping a layer's dBase fields to keys. It
' also fills the attribute grid for one shape, selects shapes by rectangle, polygon or whole
' layer, and opens project files. Most methods share the GIS viewer and the LayerV.LayerListe
' registry, keyed by layer name. CreateNewLayer and TryToAssociate build a layer's FeldZuordnung.
' SetInfo reads that mapping when the associated view is checked. The selection methods list every
' found Uid in cmbShpId, after an "All" entry.
Imports System.Math
Imports Rechenkern
Imports System.IO
Imports TatukGIS.Controls
Imports TatukGIS.NDK
Imports System.ComponentModel

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a 1-based row number into the row header of TabView, 15 pixels in and 4 down from the
    ''' row's top-left corner, in the header fore colour. When the measured text plus a 15-pixel
    ''' margin is wider than the header, the number is cut to the digits that fit. Example: "1234"
    ''' measures 28, so 43 against a header of 40 gives anz = CInt(40 / (43 / 4) - 2) = 2, and "12"
    ''' is drawn. When anz is 0 or less, the first digit plus "." is drawn.
    ''' </summary>
    Private Sub DataGridView1_RowPostPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs)
        Dim strRowNumber As String
        Dim sizeRowNumber As SizeF = New SizeF()
        Dim sizeAvailable As SizeF = New SizeF()
        Dim StringFormat_1 As StringFormat
        Dim brush As SolidBrush

        Dim fitChars, linesFilled As Integer
        Dim textWidth As Integer = TabView.Rows(e.RowIndex).HeaderCell.Size.Width

        strRowNumber = (e.RowIndex + 1)
        sizeRowNumber = New SizeF()
        sizeAvailable = New SizeF()
        StringFormat_1 = New StringFormat()
        brush = New SolidBrush(Color.White)

        StringFormat_1.FormatFlags = StringFormatFlags.DirectionRightToLeft
        sizeRowNumber = e.Graphics.MeasureString(strRowNumber, TabView.DefaultCellStyle.Font, sizeAvailable, StringFormat_1, fitChars, linesFilled)
        If sizeRowNumber.Width + 15 > textWidth Then
            Dim anz As Integer = CInt((textWidth / ((sizeRowNumber.Width + 15) / strRowNumber.Length)) - 2)
            If anz > 0 Then
                strRowNumber = strRowNumber.Substring(0, anz)
            Else
                strRowNumber = strRowNumber.Substring(0, 1) & "."
            End If
        End If

        Using brushForString As New SolidBrush(TabView.RowHeadersDefaultCellStyle.ForeColor)
            e.Graphics.DrawString(strRowNumber, TabView.DefaultCellStyle.Font, brushForString, e.RowBounds.Location.X + 15, e.RowBounds.Location.Y + 4)
        End Using
        StringFormat_1.Dispose()
        brush.Dispose()

    End Sub
    ''' <summary>
    ''' Rebuilds the field mapping of a registered layer by matching the names of its shapefile
    ''' fields against every field name the layer definition expects. Nothing happens for a Nothing
    ''' name, for a layer whose object type is Nicht_Zugewiesen, or for a name the viewer does not
    ''' hold.
    ''' </summary>
    Public Sub TryToAssociate(ByVal LayerName As String)
        Dim FeldCount As Integer
        Dim FeldBezeichner() As String
        Dim RaumlageFelder() As String
        Dim i As Integer
        Dim j As Integer
        Dim aktFeldName As String
        Dim aktdBFeld As dBFeld
        Dim Layer As TGIS_LayerSHP

        If IsNothing(LayerName) Then
            Exit Sub
        End If

        If LayerV.LayerListe(LayerName).Objektart <> Objektarten.Nicht_Zugewiesen Then

            ' CType throws if the viewer holds a layer of another type under this name; only
            ' Nothing reaches the check below.
            Layer = CType(GIS.Get(LayerName), TGIS_LayerSHP)
            If Layer Is Nothing Then
                Exit Sub
            End If

            FeldCount = Layer.Fields.Count
            ' ReDim takes an upper bound, so the array has FeldCount + 1 slots and the last one
            ' stays unused.
            ReDim FeldBezeichner(FeldCount)
            RaumlageFelder = LayerV.LayerListe(LayerName).GetAlleFelder
            ' The old mapping is emptied first, so keys that no longer match any field drop out
            ' instead of keeping stale indexes.
            LayerV.LayerListe(LayerName).FeldZuordnung.Clear()

            For i = 0 To FeldCount - 1
                FeldBezeichner(i) = Layer.FieldInfo(i).NewName
            Next

            For i = 0 To FeldCount - 1
                For Each aktFeldName In RaumlageFelder
                    ' Matching ignores case and takes a key cut to dBase's 10 characters (USE_POINT_Z
                    ' is USE_POINT_ in a .dbf); the stored name keeps the layer's spelling, and Index
                    ' is the position in FieldInfo, valid only while the field list is unchanged.
                    If UCase(FeldBezeichner(i)) = UCase(aktFeldName) Or UCase(FeldBezeichner(i)) = UCase(Mid(aktFeldName, 1, 10)) Then
                        aktdBFeld = New dBFeld
                        aktdBFeld.Feldname = FeldBezeichner(i)
                        aktdBFeld.Index = i
                        LayerV.LayerListe(LayerName).FeldZuordnung.Add(aktFeldName, aktdBFeld)
                        aktFeldName = ""
                    End If
                Next
            Next
        End If
    End Sub
    ''' <summary>
    ''' Keeps asking until the trimmed input names no layer in the viewer, and returns that name.
    ''' Each new prompt is prefilled with the rejected name so it can be edited.
    ''' </summary>
    Public Function EnterLayerName() As String
        Dim ret As String = ""
        Dim IsOk As Boolean = False

        Do Until IsOk
            If Sprache = Sprachen.deutsch Then
                ret = InputBox("Bitte neuen Layer-Name eingeben", "", ret)
            Else
                ret = InputBox("Please enter a new Layer-Name", "", ret)
            End If
            ' Only trailing spaces are removed, so "Roads " is checked and returned as "Roads".
            ret = ret.TrimEnd()
            If GIS.Get(ret) Is Nothing Then
                IsOk = True
            Else
                If Sprache = Sprachen.deutsch Then
                    MsgBox("Dieser Layer-Name existert bereits!", MsgBoxStyle.Critical)
                Else
                    MsgBox("Layer name exists! Please try again.", MsgBoxStyle.Critical)
                End If
            End If
        Loop

        Return ret
    End Function
    ''' <summary>
    ''' Asks whether to save and then remove the layer named by ALayerName. On removal the layer
    ''' leaves the LayerV registry and the viewer, the map extent is recomputed, and the legend
    ''' moves to the first remaining layer. Any exception is shown in a message box.
    ''' </summary>
    Public Sub DeleteLayer()
        Dim LayerName As String = ""
        Dim PathLayer As String = ""
        Dim TMP_Layer As TGIS_LayerAbstract = GIS.Get(ALayerName)
        Try
            Dim Errormessage_save, Errormessage_remove As String
            Errormessage_save = ""
            Errormessage_remove = ""
            Select Case Sprache
                Case Sprachen.deutsch
                    Errormessage_save = "Änderungen speichern?"
                    Errormessage_remove = "Layer aus dem Projekt entfernen?"
                Case Sprachen.english
                    Errormessage_save = "Save changes?"
                    Errormessage_remove = "Remove Layer from Project?"
            End Select

            If TMP_Layer IsNot Nothing Then

                Dim Validation As New Modul_Validation("/MAPANDGIS")
                ' The save prompt appears only for a layer with unsaved edits and only outside the
                ' demo version.
                If TMP_Layer.MustSave And Not Validation.IS_Demo_Version Then
                    If MsgBox(Errormessage_save, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        TMP_Layer.SaveAll()
                    End If
                End If

                If MsgBox(Errormessage_remove, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    LayerName = TMP_Layer.Name
                    PathLayer = TMP_Layer.Path
                    ' The registry entry is removed before the viewer deletes the layer, using the
                    ' name read from the layer object.
                    If LayerV.LayerListe.ContainsKey(LayerName) Then
                        LayerV.LayerListe.Remove(LayerName)
                    End If
                    GIS.Delete(LayerName)

                    GIS.RecalcExtent()
                    GIS.Update()

                    ' With no layers left the legend keeps its previous layer and is only
                    ' refreshed.
                    If GIS.Items.Count > 0 Then
                        GIS_Legend.GIS_Layer = GIS.Items(0)
                    End If
                    GIS_Legend.Refresh()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub
    ''' <summary>
    ''' Appends one entry per field to AuswahlMenu, all wired to ContextMenu_Click, with the field's
    ''' attribute text as tooltip when AttributListe has one. The menu is not emptied here, so
    ''' earlier items remain.
    ''' </summary>
    Private Sub InitContextMenu(ByVal FeldListe() As String, ByVal AttributListe As Dictionary(Of String, dBErgenzung))
        Dim ToolStripItem As ToolStripMenuItem
        For Each Feld As String In FeldListe
            ToolStripItem = New ToolStripMenuItem(Feld)
            AddHandler ToolStripItem.Click, New EventHandler(AddressOf ContextMenu_Click)
            If AttributListe.ContainsKey(Feld) Then
                ToolStripItem.ToolTipText = AttributListe(Feld).Attribut
            End If
            AuswahlMenu.Items.Add(ToolStripItem)
        Next
    End Sub
    ''' <summary>
    ''' Converts a mouse position in control pixels to a map point through the viewer's ScreenToMap.
    ''' </summary>
    Public Function GetKoords(ByVal X As Integer, ByVal Y As Integer) As TGIS_Point
        '******************************
        ' X: X- Koordinate der Maus
        ' Y: Y- Koordinate der Maus
        '******************************
        Dim pt As Point = New Point(X, Y)
        Return GIS.ScreenToMap(pt)
    End Function
    ''' <summary>
    ''' Replaces the editor's current shape with a single part holding every point of PointList in
    ''' order. The viewer lock around the rebuild holds back redrawing until Unlock. Tracking is
    ''' then switched on and the map redrawn. Errors are shown, not rethrown.
    ''' </summary>
    Public Sub RedrawCurrentShp()
        Try
            GIS.Editor.CurrentShape.Lock(TGIS_Lock.Viewer)
            GIS.Editor.CurrentShape.Reset()
            GIS.Editor.CurrentShape.AddPart()
            For Each ActPoint As TGIS_Point In PointList
                GIS.Editor.CurrentShape.AddPoint(ActPoint)
            Next
            GIS.Editor.CurrentShape.Unlock()
            GIS.Editor.ShowTracking = True
            GIS.Update()
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Passes the last two stored points and the candidate point, in that order, to
    ''' Geometrie.GetAngle123 and returns its result. With fewer than two stored points the function
    ''' ends without Return and yields the Double default 0.
    ''' </summary>
    Public Function Winkel(ByVal LastPoint As TGIS_Point) As Double
        Dim PL1 As TGIS_Point
        Dim PL2 As TGIS_Point
        Dim PL2_Position As Integer

        If PointList.Count >= 2 Then
            PL2_Position = PointList.Count - 1
            PL1 = PointList(PL2_Position - 1)
            PL2 = PointList(PL2_Position)
            Return Geometrie.GetAngle123(PL1.X, PL1.Y, PL2.X, PL2.Y, LastPoint.X, LastPoint.Y)
        End If
    End Function
    ''' <summary>
    ''' Fills TabShpInfo with field names, and for a real shape its values, of the named layer. It
    ''' also sets the layer icon, the length and area label, the status label and the spectrum
    ''' label. ShpUID -1 shows only the field names. Nothing happens when the viewer has no such
    ''' layer or the layer has no fields.
    ''' </summary>
    Public Sub SetInfo(ByVal LayerName As String, ByVal ShpUID As Integer)
        Dim FeldCount As Integer
        Dim Shape As TGIS_Shape
        Dim Layer As TGIS_LayerVector

        FeldCount = 0
        Layer = New TGIS_LayerSHP
        If IsNothing(GIS.Get(LayerName)) Then
            Exit Sub
        End If
        Layer = CType(GIS.Get(LayerName), TGIS_LayerVector)
        If IsNothing(Layer) Then
            Exit Sub
        End If

        Lbl_Sel_Shp_LayerName.Text = LayerName

        For i As Integer = 0 To Layer.Fields.Count - 1
            If Layer.FieldInfo(i).Deleted = False Then
                FeldCount = FeldCount + 1
            End If
        Next

        ' The grid gets one row per field, deleted or not, since the row count below is FeldCount
        ' + 1 = Fields.Count.
        FeldCount = Layer.Fields.Count - 1

        If FeldCount < 0 Then
            Exit Sub
        End If

        ' TabFill stays True while the grid is rebuilt, and every normal exit after this point
        ' sets it back to False.
        TabFill = True
        ' A value the grid refused is still in edit; it is dropped (as Escape does), as Mono's grid cannot clear under it.
        TabShpInfo.CancelEdit()
        TabShpInfo.Columns.Clear()
        TabShpInfo.Rows.Clear()

        TabShpInfo.ColumnCount = 2
        TabShpInfo.Columns(0).HeaderText = "Name"
        TabShpInfo.Columns(0).Width = 100
        TabShpInfo.Columns(1).HeaderText = "Value"
        ' The value column takes the panel width less the 100-pixel name column, and 20 more when
        ' a vertical scroll bar is shown.
        If TabShpInfo.ScrollBars = ScrollBars.Vertical Then
            TabShpInfo.Columns(1).Width = Panel2.Width - 100 - 20
        Else
            TabShpInfo.Columns(1).Width = Panel2.Width - 100
        End If

        TabShpInfo.Columns(0).Frozen = True
        TabShpInfo.Columns(0).DefaultCellStyle.BackColor = Color.LightGray
        TabShpInfo.Columns(0).ReadOnly = True
        TabShpInfo.Columns(1).ValueType = GetType(Object)
        TabShpInfo.Rows.Add(FeldCount + 1)
        TabShpInfo.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

        Dim fn() As String
        ReDim fn(FeldCount)
        Select Case ShpUID
            ' Rows of deleted fields stay empty in this case; other rows get the field name at the
            ' field's own index.
            Case Is = -1 'Shape nicht definiert
                Dim Feldname As String
                For i As Integer = 0 To Layer.Fields.Count - 1
                    If Layer.FieldInfo(i).Deleted = False Then
                        Feldname = Layer.FieldInfo(i).NewName
                        TabShpInfo.Item(0, i).Value = Feldname
                    End If
                Next
                If LayerV.LayerListe.ContainsKey(LayerName) Then
                    ' The icon index is the numeric value of the layer's object type; unregistered
                    ' layers use image 0.
                    PictureBox6.Image = ImageList2.Images(CInt(LayerV.LayerListe(LayerName).Objektart))
                Else
                    PictureBox6.Image = ImageList2.Images(0)
                End If
                TabFill = False
                Label2.Visible = False
                Label3.Visible = False
                Label11.Visible = False
            Case Else
                Shape = Layer.GetShape(ShpUID)
                If Shape Is Nothing Then
                    TabFill = False
                    Exit Sub
                End If

                If LayerV.LayerListe.ContainsKey(LayerName) Then

                    Dim Felder() As String = LayerV.LayerListe(LayerName).GetBelegteFelder
                    Dim FeldCount_k As Integer = Felder.Length

                    ' In the associated view, rows follow the order of GetBelegteFelder. A key
                    ' without a mapped field leaves its row blank. Each mapped row shows the
                    ' stored field name and value, with the key and its attribute as tooltips.
                    If btn_ShowAssociated_dB.Checked Then
                        FeldCount = FeldCount_k - 1
                    End If

                    If btn_ShowAssociated_dB.Checked Then
                        For i As Integer = 0 To FeldCount_k - 1
                            Dim Feldname As String = ""

                            If LayerV.LayerListe(LayerName).FeldZuordnung.ContainsKey(Felder(i)) Then
                                Feldname = LayerV.LayerListe(LayerName).FeldZuordnung(Felder(i)).Feldname
                                TabShpInfo.Item(0, i).Value = Feldname
                                TabShpInfo.Item(1, i).Value = Shape.GetField(Feldname)

                                TabShpInfo.Item(0, i).ToolTipText = "Key: " & Felder(i)
                                TabShpInfo.Item(1, i).ToolTipText = LayerV.LayerListe(LayerName).GetAttribut(Felder(i))

                            End If
                        Next
                    End If
                    If Not btn_ShowAssociated_dB.Checked Then
                        ' The unassociated view shows every field of the layer by index. It looks
                        ' up the key mapped to each field name for the tooltips and uses 15-pixel
                        ' rows.
                        For i As Integer = 0 To FeldCount

                            Dim Feldname As String = Shape.Layer.FieldInfo(i).NewName
                            Dim Feldkey As String = LayerV.LayerListe(LayerName).FindKey_by_dBFieldName(Feldname)
                            TabShpInfo.Item(0, i).Value = Feldname
                            TabShpInfo.Item(1, i).Value = Shape.GetField(Feldname)

                            TabShpInfo.Item(0, i).ToolTipText = "Key: " & Feldkey
                            TabShpInfo.Item(1, i).ToolTipText = LayerV.LayerListe(LayerName).GetAttribut(Feldkey)
                            TabShpInfo.Rows(i).Height = 15

                        Next
                    End If

                    Dim STATUS As String
                    ' The registry's default indexer yields the field name behind the STATUS key;
                    ' an empty result hides nothing and shows nothing.
                    STATUS = LayerV.LayerListe(LayerName)("STATUS")
                    If STATUS <> "" Then
                        PictureBox8.Visible = True
                        Label11.Visible = True
                        Label11.Text = "Status:" & Shape.GetField(STATUS)
                        ' A negative status value turns the label red; zero or more uses the same
                        ' background as Label2.
                        If Shape.GetField(STATUS) >= 0 Then
                            Label11.BackColor = Label2.BackColor
                        Else
                            Label11.BackColor = Color.Red
                        End If
                    End If

                    PictureBox6.Image = ImageList2.Images(CInt(LayerV.LayerListe(LayerName).Objektart))
                    ' Length and area are rounded to one decimal, so 123.456 is shown as 123.5.
                    Label3.Text = " (L:" & Math.Round(Shape.Length(), 1) & " | A:" & Math.Round(Shape.Area(), 1) & ")"
                    Label3.Visible = True
                    If LayerV.LayerListe(LayerName).Get_ist_Indu_QuellenLayer Then
                        ' The field mapped to the SPECT_ID key holds the value that selects
                        ' the spectrum comment and summed level.
                        Dim Feldkey As String = LayerV.LayerListe(LayerName)("SPECT_ID")
                        Label2.Text = Spek_dB.GetKommentFromHashlist(CStr(Shape.GetField(Feldkey))) & " (" & Spek_dB.GetSumFromHashlist(CStr(Shape.GetField(Feldkey))) & " dB)"
                        PictureBox7.Visible = True
                        Label2.Visible = True
                    Else
                        Label2.Text = ""
                        PictureBox7.Visible = False
                        Label2.Visible = False
                    End If
                    TabFill = False
                Else

                    ' A layer missing from the registry gets a plain dump of all its fields, with
                    ' no tooltips and no icon change.
                    For i As Integer = 0 To Shape.Layer.Fields.Count - 1

                        Dim Feldname As String = Shape.Layer.FieldInfo(i).NewName
                        TabShpInfo.Item(0, i).Value = Feldname
                        TabShpInfo.Item(1, i).Value = Shape.GetField(Feldname)

                    Next
                    TabFill = False

                    If LayerName = "Building_Noise_Map" Or LayerName = "Building_Points" Then
                        TabFill = False
                        Exit Sub
                    End If
                End If
        End Select

    End Sub
    ''' <summary>
    ''' Builds an XYZM shapefile named after the layer in the project shape folder and registers it
    ''' in LayerV. Returns False for an empty name, a refused overwrite or any exception, whose
    ''' message is shown.
    ''' </summary>
    Public Function CreateNewLayer(ByVal LayerName As String, ByVal ShapeType As TGIS_ShapeType, ByVal ObjektArt As Objektarten, ByVal dBFeld() As String, ByVal dBErg As Dictionary(Of String, dBErgenzung)) As Boolean
        ' The shapefile path joins the project shape folder, "\", the layer name and ".shp", so
        ' the name must be usable as a file name.
        Dim Message As String
        Dim ShpName_v As String
        Dim NewLayerName As String = LayerName
        Dim NewLayer As New TGIS_LayerSHP
        Dim TMP_Layer As Layer

        Try
            If LayerName <> "" Then
                ShpName_v = ProjSetup.General.PathToShpFolder & "\" & NewLayerName & ".shp"

                ' The shape folder is created on demand, so Build below does not fail on a new
                ' project.
                If My.Computer.FileSystem.DirectoryExists(ProjSetup.General.PathToShpFolder) = False Then
                    My.Computer.FileSystem.CreateDirectory(ProjSetup.General.PathToShpFolder)
                End If

                If File.Exists(ShpName_v) Then
                    If Sprache = Sprachen.deutsch Then
                        Message = "Ein Layer mit diesem Namen existiert bereits. Soll der Layer überschrieben werden?"
                    Else
                        Message = "Layer with this name allready exists. Delete layer?"
                    End If
                    ' Yes deletes the existing shapefile before the new one is built at the same
                    ' path; No leaves the files alone and returns False.
                    If MsgBox(Message, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Funktionen.DeleteShapeFile(ShpName_v)
                    Else
                        Return False
                    End If
                End If
                CType(NewLayer, TGIS_LayerVector).DefaultShapeType = ShapeType
                CType(NewLayer, TGIS_LayerVector).DefaultDimension = TGIS_DimensionType.XYZM
                NewLayer.Build(ShpName_v, GIS.Extent, ShapeType, TGIS_DimensionType.XYZM)
                NewLayer.Path = ShpName_v
                NewLayer.Name = NewLayerName
                NewLayer.Extent = GIS.Extent

                ' Any older registry entry under this name is dropped here, so the Add at the end
                ' cannot collide.
                If LayerV.LayerListe.ContainsKey(NewLayer.Name) = True Then
                    LayerV.LayerListe.Remove(NewLayer.Name)
                End If

                TMP_Layer = New Layer
                TMP_Layer.LayerName = NewLayer.Name
                TMP_Layer.LayerDateiname = NewLayer.Path
                TMP_Layer.Objektart = ObjektArt
                TMP_Layer.VerwendeInBerechnung = True
                TMP_Layer.TatukLayerType = TatukLayerTypes.LayerSHP

                GIS.Add(NewLayer)
                NewLayer.RecalcExtent()

                ' A field named _DUMMY, if the layer has one, is removed before the requested
                ' fields are added.
                If NewLayer.FindField("_DUMMY") <> -1 Then NewLayer.DeleteField("_DUMMY")

                ' Entries "<-" and empty strings are skipped. Every other name must be a key of
                ' dBErg, or the Dictionary lookup throws and the Catch below runs.
                For Each Feldname As String In dBFeld
                    If Feldname = "<-" Or Feldname = "" Then Continue For
                    NewLayer.AddField(Feldname, dBErg(Feldname).FeldTyp, dBErg(Feldname).Width, dBErg(Feldname).Stellen)
                Next

                Dim dBF As dBFeld
                For Each Feldname As String In dBFeld
                    If Feldname = "<-" Or Feldname = "" Then Continue For
                    ' Each key maps to its upper-cased name and to the index FindField returns
                    ' after all fields have been added.
                    dBF = New dBFeld(UCase(Feldname), NewLayer.FindField(Feldname))
                    TMP_Layer.FeldZuordnung.Add(Feldname, dBF)
                Next

                SetLayerStyle(TMP_Layer.LayerName, TMP_Layer.Objektart)

                ' The layer is saved before it is registered, so a failed save never leaves a
                ' registry entry for it.
                NewLayer.SaveAll()
                LayerV.LayerListe.Add(TMP_Layer.LayerName, TMP_Layer)
                GIS_Legend.GIS_Layer = NewLayer

                TgiS_ControlScale1.Update()
                GIS_Legend.Update()
                GIS.Update()
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            ' Only the viewer layer that is this very object is deleted, so another layer already
            ' holding the name is kept.
            If GIS.Get(NewLayer.Name) Is NewLayer Then GIS.Delete(NewLayer.Name)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Selects the shapes of the legend's current layer that lie in the visible extent and relate
    ''' to AuswahlSHP under the "T" test. Each one is made editable and selected, and its Uid is
    ''' listed in cmbShpId after "All". This path accepts the layer only when its direct base class
    ''' is named TGIS_LayerVector.
    ''' </summary>
    Private Sub AuswahlAusRechteck()
        If GIS_Legend.GIS_Layer Is Nothing Then
            Exit Sub
        End If

        Lbl_Sel_Shp_LayerName.Text = GIS_Legend.GIS_Layer.Name

        Dim ActLayer As TGIS_LayerVector
        Dim TGIS_Shape As TGIS_Shape
        Dim Utils As TGIS_Utils

        Utils = New TGIS_Utils
        If GIS_Legend.GIS_Layer.GetType.BaseType.Name = "TGIS_LayerVector" Then
            ActLayer = CType(GIS_Legend.GIS_Layer, TGIS_LayerVector)

            cmbShpId.Items.Clear()
            cmbShpId.Items.Add("All")

            TGIS_Shape = ActLayer.FindFirst(GIS.VisibleExtent, "", AuswahlSHP, "T", True)

            Do Until IsNothing(TGIS_Shape)
                TGIS_Shape = TGIS_Shape.MakeEditable
                TGIS_Shape.IsSelected = True
                cmbShpId.Items.Add(TGIS_Shape.Uid)
                TGIS_Shape = ActLayer.FindNext()
            Loop

            GIS.Update()

            ' With one hit "All" is removed, so the single Uid sits at index 0. Example: one shape
            ' gives two items, then one, and "1 Item Selected!". Three shapes give four items and
            ' "3 Items Selected!". No hits clears the shape tab.
            If cmbShpId.Items.Count > 1 Then
                If cmbShpId.Items.Count = 2 Then
                    cmbShpId.Items.RemoveAt(0)
                End If
                cmbShpId.SelectedIndex = 0
                If cmbShpId.Items.Count = 1 Then
                    Notify(cmbShpId.Items.Count & " Item Selected!")
                Else
                    Notify(cmbShpId.Items.Count - 1 & " Items Selected!")
                End If
            Else
                Notify("No Items Selected!")
                ClearShpTab()               'bereinigen
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works like AuswahlAusRechteck, but tests against the given polygon and accepts any layer
    ''' that is a TGIS_LayerVector or derives from it.
    ''' </summary>
    Private Sub AuswahlAusPolygon(Selection_Polygon As TGIS_Shape)
        If GIS_Legend.GIS_Layer Is Nothing Then
            Exit Sub
        End If

        Lbl_Sel_Shp_LayerName.Text = GIS_Legend.GIS_Layer.Name


        Dim ActLayer As TGIS_LayerVector
        Dim TGIS_Shape As TGIS_Shape
        Dim Utils As TGIS_Utils

        Utils = New TGIS_Utils
        If TypeOf GIS_Legend.GIS_Layer Is TGIS_LayerVector Then
            ActLayer = CType(GIS_Legend.GIS_Layer, TGIS_LayerVector)

            cmbShpId.Items.Clear()
            cmbShpId.Items.Add("All")

            TGIS_Shape = ActLayer.FindFirst(GIS.VisibleExtent, "", Selection_Polygon, "T", True)

            Do Until IsNothing(TGIS_Shape)
                TGIS_Shape = TGIS_Shape.MakeEditable
                TGIS_Shape.IsSelected = True
                cmbShpId.Items.Add(TGIS_Shape.Uid)
                TGIS_Shape = ActLayer.FindNext()
            Loop

            GIS.Update()

            If cmbShpId.Items.Count > 1 Then
                If cmbShpId.Items.Count = 2 Then
                    cmbShpId.Items.RemoveAt(0)
                End If
                cmbShpId.SelectedIndex = 0
                If cmbShpId.Items.Count = 1 Then
                    Notify(cmbShpId.Items.Count & " Item Selected!")
                Else
                    Notify(cmbShpId.Items.Count - 1 & " Items Selected!")
                End If
            Else
                Notify("No Items Selected!")
                ClearShpTab()               'bereinigen
            End If
        End If
    End Sub
    ''' <summary>
    ''' Selects every shape of a vector layer across its projected extent, with no filter shape.
    ''' Unlike the other selection methods, "All" stays in the list even for a single shape. When
    ''' nothing is found the list is emptied completely.
    ''' </summary>
    Private Sub AuswahlAlles()
        If GIS_Legend.GIS_Layer Is Nothing Then
            Exit Sub
        End If

        Lbl_Sel_Shp_LayerName.Text = GIS_Legend.GIS_Layer.Name

        Dim ActLayer As TGIS_LayerVector
        Dim TGIS_Shape As TGIS_Shape
        Dim Utils As TGIS_Utils

        Utils = New TGIS_Utils
        If TypeOf GIS_Legend.GIS_Layer Is TGIS_LayerVector Then
            ActLayer = CType(GIS_Legend.GIS_Layer, TGIS_LayerVector)

            cmbShpId.Items.Clear()
            cmbShpId.Items.Add("All")
            TGIS_Shape = ActLayer.FindFirst(ActLayer.ProjectedExtent, "", Nothing, "", True)
            Do Until IsNothing(TGIS_Shape)
                TGIS_Shape = TGIS_Shape.MakeEditable
                TGIS_Shape.IsSelected = True
                cmbShpId.Items.Add(TGIS_Shape.Uid)
                TGIS_Shape = ActLayer.FindNext()
            Loop

            GIS.Update()

            If cmbShpId.Items.Count = 1 Then
                Notify("No Items Selected!")
                cmbShpId.Items.Clear()
            Else
                Notify("Selected: " & cmbShpId.Items.Count - 1 & " Items!")
                cmbShpId.SelectedIndex = 0
            End If
        Else
            ' A layer that is not vector only gets this message, and the combo box is left as it
            ' was.
            MsgBox("Please select a Vector-Layer", MsgBoxStyle.Critical)

        End If
    End Sub
    ''' <summary>
    ''' Shows a file dialog limited to .MKS files, labelled by Messkataster, and opens the chosen
    ''' project. Cancelling leaves FileName empty, so File.Exists fails and nothing is opened.
    ''' </summary>
    Public Sub OpenFile()
        Dim DateiTyp As String
        If Messkataster Then
            DateiTyp = "Messkataster"
        Else
            DateiTyp = "MAPANDGIS"
        End If

        OpenFileDialog1.Filter = DateiTyp & " (.MKS)|*.MKS"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.ShowDialog()
        If File.Exists(OpenFileDialog1.FileName) Then
            OpenProject(OpenFileDialog1.FileName)
        End If
    End Sub
    ''' <summary>
    ''' The sender's ToString is taken as the project path, and it opens only if that file exists.
    ''' Any exception is caught and dropped without a message.
    ''' </summary>
    Public Sub RecentFile_click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            If File.Exists(sender.ToString) Then
                OpenProject(sender.ToString)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shows a hover preview for the entry under the mouse, except for the "Recently used
    ''' documents" header.
    ''' </summary>
    Public Sub RecentFile_Image(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.ToString <> "Recently used documents" Then
            ShowHoverProjektImage(sender.ToString)
        End If
    End Sub
    ''' <summary>
    ''' Closes the hover preview and clears hovPic, so the next hover starts a new one. The header
    ''' entry is skipped here as well.
    ''' </summary>
    Public Sub RecentFile_Image_off(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.ToString <> "Recently used documents" Then
            If Not IsNothing(hovPic) Then
                hovPic.Close()
                hovPic = Nothing
            End If
        End If
    End Sub

End Class
