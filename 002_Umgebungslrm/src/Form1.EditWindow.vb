Imports TatukGIS.NDK

Partial Class Form1

    ''' <summary>
    ''' Opens the editor that fits the object type of layer LayerName for shape shpUID: industry
    ''' sources in QuellenEditor, roads in LmE_Editor (RLS-90, VBUS) or NMPB_Routes96 (NMPB), parking
    ''' lots in Parkplatz, rail in Schall03_Editor (Schall 03, 1990) or Schall03_12_Editor, all other
    ''' objects in Objekt_Editor. With ShowWindow False the editor is not shown: it reads the shape's
    ''' fields, recalculates the emission and writes it back (this is how a whole layer is
    ''' recalculated). RefreshView redraws the map and the info table of the shown shape afterwards.
    ''' Returns True when the edit was cancelled, False when it was taken.
    ''' </summary>
    Public Function Show_Edit_Window(ByVal LayerName As String, ByVal shpUID As Integer, ByVal ShowWindow As Boolean, ByVal RefreshView As Boolean) As Boolean
        Dim IsCancel As Boolean = True
        If Not LayerV.LayerListe.ContainsKey(LayerName) Then Return True
        Dim ObjArt As Objektarten = LayerV.LayerListe(LayerName).Objektart

        Select Case ObjArt
            Case Objektarten.Punktquelle, Objektarten.Linienquelle, Objektarten.Flächenquelle, Objektarten.SenkrechteFlächenquelle
                QuellenEditor.InitQuelle(shpUID, LayerName)
                IsCancel = Bearbeiten(QuellenEditor, ShowWindow, Nothing)

            Case Objektarten.Strasse
                If ProjSetup.General.Regulation_Road = Road.NMPB_Routes_96 Or ProjSetup.General.Regulation_Road = Road.NMPB_Interim Then
                    NMPB_Routes96.InitQuelle(shpUID, LayerName)
                    IsCancel = Bearbeiten(NMPB_Routes96, ShowWindow, AddressOf NMPB_Routes96.calcLmE)
                Else
                    LmE_Editor.InitQuelle(shpUID, LayerName)
                    IsCancel = Bearbeiten(LmE_Editor, ShowWindow, AddressOf LmE_Editor.calcLmE)
                End If

            Case Objektarten.Parkplatz
                Parkplatz.InitQuelle(shpUID, LayerName)
                IsCancel = Bearbeiten(Parkplatz, ShowWindow, AddressOf Parkplatz.calcLmE)

            Case Objektarten.Schiene
                Schall03_Editor.InitQuelle(shpUID, LayerName)
                IsCancel = Bearbeiten(Schall03_Editor, ShowWindow, AddressOf Schall03_Editor.calcLmE)

            Case Objektarten.Schall_03_2012
                Schall03_12_Editor.InitQuelle(shpUID, LayerName)
                IsCancel = Bearbeiten(Schall03_12_Editor, ShowWindow, AddressOf Schall03_12_Editor.calcLw_D_N)

            Case Else
                ' Other objects carry no emission: without a window there is nothing to recalculate.
                If ShowWindow Then
                    Objekt_Editor.InitObjekt(shpUID, LayerName, ObjArt)
                    Objekt_Editor.IsCancel = True
                    Objekt_Editor.ShowDialog()
                    IsCancel = Objekt_Editor.IsCancel
                Else
                    IsCancel = False
                End If
        End Select

        If RefreshView Then
            If Lbl_Sel_Shp_LayerName.Text = LayerName AndAlso cmbShpId.SelectedIndex > -1 AndAlso CStr(cmbShpId.SelectedItem) = CStr(shpUID) Then
                SetInfo(LayerName, shpUID)
            End If
            GIS.Update()
        End If

        Return IsCancel
    End Function

    ''' <summary>
    ''' Shows the editor Editor, already initialised with the shape, and returns its IsCancel; without
    ''' a window it recalculates the emission with Berechne (QuellenEditor's SaveChanges does it itself),
    ''' saves it and returns False.
    ''' </summary>
    Private Shared Function Bearbeiten(ByVal Editor As Object, ByVal ShowWindow As Boolean, ByVal Berechne As Action) As Boolean
        If ShowWindow Then
            Editor.IsCancel = True
            Editor.ShowDialog()
            Return Editor.IsCancel
        End If
        If Berechne IsNot Nothing Then Berechne()
        Editor.SaveChanges()
        Return False
    End Function

    ''' <summary>
    ''' Marks the position of a running GPS receiver (GPS_Setup) on the map after each redraw.
    ''' </summary>
    Private Sub GIS_AfterPaint_GPS(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GIS.AfterPaint
        Draw_GPS()
    End Sub

    ''' <summary>
    ''' Shows a folder in the file manager, or opens a file with its program: explorer.exe on
    ''' Windows, xdg-open elsewhere.
    ''' </summary>
    Public Sub OpenWinExplorer(ByVal Pfad As String)
        Try
            If Environment.OSVersion.Platform = PlatformID.Unix Or Environment.OSVersion.Platform = PlatformID.MacOSX Then
                System.Diagnostics.Process.Start("xdg-open", """" & Pfad.Replace("\", "/") & """")
            Else
                System.Diagnostics.Process.Start("explorer.exe", """" & Pfad & """")
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the shapes of vector layer LayerName into a new file: a shapefile, DXF or MapInfo
    ''' file by the extension of Pfad. An empty Pfad asks for the file.
    ''' </summary>
    Public Sub ExportLayer(ByVal LayerName As String, ByVal Pfad As String)
        Dim Quelle As TGIS_LayerVector = TryCast(GIS.Get(LayerName), TGIS_LayerVector)
        If IsNothing(Quelle) Then Exit Sub

        If Pfad = "" Then
            Dim SaveDlg As New SaveFileDialog
            SaveDlg.Filter = "Arcview Shape File (*.shp, *.shx, *.dbf)|*.SHP|Autocad (*.dxf)|*.DXF|Mapinfo Interchange (*.mif, *.mid)|*.MIF"
            SaveDlg.FileName = LayerName
            If SaveDlg.ShowDialog() <> DialogResult.OK Then Exit Sub
            Pfad = SaveDlg.FileName
        End If

        Dim Ziel As TGIS_LayerVector
        Select Case System.IO.Path.GetExtension(Pfad).ToLower
            Case ".dxf"
                Ziel = New TGIS_LayerDXF
            Case ".mif"
                Ziel = New TGIS_LayerMIF
            Case Else
                Ziel = New TGIS_LayerSHP
        End Select
        Try
            Ziel.Path = Pfad
            Ziel.CS = Quelle.CS
            Ziel.ImportLayer(Quelle, Quelle.Extent, TGIS_ShapeType.Unknown, "", False)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

End Class
