' Imports vector and raster files into the open GIS project on this form and registers each one.
' Each import checks for a layer name already in use, copies the source into the project's shape
' or map folder, opens a TatukGIS layer on the copy and adds it to the viewer. It then records a
' Layer entry in LayerV.LayerListe and refreshes the legend and viewer, so the viewer, the legend
' and that list stay in step. Shape and GML imports need a project path to be set first. Two
' helpers start a Calc XML import and check whether a form is open by name.
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports System.IO
Imports Eval3
Imports System.Windows.Forms
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot
Imports devDept.Geometry
Imports devDept.Data
Imports devDept.Serialization
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics

Imports TatukGIS.NDK.WinForms.TGIS_ControlLegend


Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Imports a shapefile and optionally tags it with an object type. The layer is always opened
    ''' from the project's shape folder, never from the source location.
    ''' </summary>
    Public Sub ImportShapeLayer(ByVal Path As String, Optional ObjArt As Objektarten = Objektarten.Nicht_Zugewiesen)
        If Len(Path) > 0 Then
            Dim filei As New IO.FileInfo(Path)
            ' Without a project path, the method returns before any name check or copy.
            If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub
            ' The name is the file name minus its last four characters, so "roads.shp" becomes
            ' "roads". This only matches a three-letter extension.
            Dim LayerName As String = (filei.Name.Remove(filei.Name.Length - 4))
            'Abfrage ob Name bereits existiert
            For i As Integer = 0 To GIS.Items.Count - 1
                ' Compares against the names of layers already in the viewer, not against
                ' LayerV.LayerListe.
                If GIS.Items.Items(i).name = LayerName Then
                    MsgBox("Layer " & LayerName & " exists, please remove layer from project!", MsgBoxStyle.Critical, "!")
                    Exit Sub
                End If
            Next

            ' Files that already sit in the shape folder skip copying and are opened in place.
            If filei.DirectoryName <> ProjSetup.General.PathToShpFolder Then
                If IO.File.Exists(ProjSetup.General.PathToShpFolder & "\" & filei.Name) = False Then
                    Dim copied As New List(Of String)
                    Try
                        File.Copy(Path, ProjSetup.General.PathToShpFolder & "\" & filei.Name)
                        copied.Add(ProjSetup.General.PathToShpFolder & "\" & filei.Name)
                        ' The .dbf and .shx files must sit beside the .shp with the same base
                        ' name, so they are copied after it. A failure removes the files copied
                        ' here, and the layer is not opened.
                        Dim path1 As String = Replace(filei.FullName, filei.Extension, ".dbf")
                        ' Each companion path swaps the extension of the source name, so
                        ' "D:\data\roads.shp" gives "D:\data\roads.dbf" as the source and
                        ' "roads.dbf" in the shape folder.
                        Dim path2 As String = ProjSetup.General.PathToShpFolder & "\" & Replace(filei.Name, filei.Extension, ".dbf")
                        File.Copy(path1, path2)
                        copied.Add(path2)
                        path1 = Replace(filei.FullName, filei.Extension, ".shx")
                        path2 = ProjSetup.General.PathToShpFolder & "\" & Replace(filei.Name, filei.Extension, ".shx")
                        File.Copy(path1, path2)
                    Catch ex As Exception
                        MsgBox(ex.Message)
                        For Each f As String In copied
                            Try
                                File.Delete(f)
                            Catch
                            End Try
                        Next
                        Exit Sub
                    End Try
                Else
                    Try
                        ' Answering No keeps the existing files in the shape folder, and the
                        ' method still opens them as the layer.
                        If MsgBox("Overwrite existing file?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            File.Copy(Path, ProjSetup.General.PathToShpFolder & "\" & filei.Name, True)
                            Dim path1 As String = Replace(filei.FullName, filei.Extension, ".dbf")
                            Dim path2 As String = ProjSetup.General.PathToShpFolder & "\" & Replace(filei.Name, filei.Extension, ".dbf")
                            File.Copy(path1, path2, True)
                            path1 = Replace(filei.FullName, filei.Extension, ".shx")
                            path2 = ProjSetup.General.PathToShpFolder & "\" & Replace(filei.Name, filei.Extension, ".shx")
                            File.Copy(path1, path2, True)
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message)
                        ' A failed overwrite stops the import, but files already overwritten
                        ' before the failure stay as they are.
                        Exit Sub
                    End Try
                End If

            End If
            Dim axtL As New TatukGIS.NDK.TGIS_LayerSHP
            axtL.Path = (ProjSetup.General.PathToShpFolder & "\" & filei.Name)
            ' Uses the same four-character trim as the duplicate check, so the viewer name matches
            ' the name that was checked.
            axtL.Name = filei.Name.Remove(filei.Name.Length - 4)
            Try
                axtL.Open()
                GIS.Add(axtL)
                ' The Layer entry is keyed by layer name. It records the copied path, so later
                ' code finds the file in the project folder.
                Dim l As New Layer
                l.LayerName = axtL.Name
                l.LayerDateiname = axtL.Path
                l.Objektart = ObjArt
                l.TatukLayerType = TatukLayerTypes.LayerSHP
                LayerV.LayerListe.Add(l.LayerName, l)
                ' Association and layer properties are only set up for typed imports. They run
                ' after the entry is added, so they can find it by name.
                If ObjArt <> Objektarten.Nicht_Zugewiesen Then
                    TryToAssociate(l.LayerName)
                    ErstelleLayerEigenschaften(l.LayerName)

                End If

                ' Rebinds the legend and scale bar to the viewer. The view then zooms to the new
                ' layer's extent, and the legend selects that layer.
                GIS_Legend.GIS_Viewer = GIS
                TgiS_ControlScale1.GIS_Viewer = GIS
                GIS_Legend.Update()
                GIS.VisibleExtent = axtL.Extent
                GIS_Legend.GIS_Layer = axtL
                GIS.Update()
                ' Styling comes last, after the layer is in the viewer and in LayerListe under the
                ' name passed here.
                SetLayerStyle(axtL.Name, ObjArt)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Imports a GML file the same way as a shapefile, but only the single file is copied, with no
    ''' companion files.
    ''' </summary>
    Public Sub ImportCityGMLLayer(ByVal Path As String, Optional ObjArt As Objektarten = Objektarten.Nicht_Zugewiesen)
        If Len(Path) > 0 Then
            Dim filei As New IO.FileInfo(Path)
            If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub
            Dim LayerName As String = (filei.Name.Remove(filei.Name.Length - 4))
            'Abfrage ob Name bereits existiert
            For i As Integer = 0 To GIS.Items.Count - 1
                If GIS.Items.Items(i).name = LayerName Then
                    MsgBox("Layer " & LayerName & " exists, please remove layer from project!", MsgBoxStyle.Critical, "!")
                    Exit Sub
                End If
            Next

            ' GML files are always copied into the shape folder, unlike shapefiles, which skip
            ' copying when already there.
            If IO.File.Exists(ProjSetup.General.PathToShpFolder & "\" & filei.Name) = False Then
                Try
                    File.Copy(Path, ProjSetup.General.PathToShpFolder & "\" & filei.Name)
                Catch ex As Exception
                    ' A failed copy only shows a message, so the code below still tries to open
                    ' the target path. If no file is there, Open raises and the second handler
                    ' reports it.
                    MsgBox(ex.Message)
                End Try
            Else
                Try
                    If MsgBox("Overwrite existing file?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        File.Copy(Path, ProjSetup.General.PathToShpFolder & "\" & filei.Name, True)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message)
                End Try
            End If

            Dim axtL As New TatukGIS.NDK.TGIS_LayerGML
            axtL.Path = (ProjSetup.General.PathToShpFolder & "\" & filei.Name)
            axtL.Name = filei.Name.Remove(filei.Name.Length - 4)
            Try
                axtL.Open()
                GIS.Add(axtL)
                Dim l As New Layer
                l.LayerName = axtL.Name
                l.LayerDateiname = axtL.Path
                l.Objektart = ObjArt
                l.TatukLayerType = TatukLayerTypes.LayerGML
                LayerV.LayerListe.Add(l.LayerName, l)
                If ObjArt <> Objektarten.Nicht_Zugewiesen Then
                    TryToAssociate(l.LayerName)
                    ErstelleLayerEigenschaften(l.LayerName)

                End If

                GIS_Legend.GIS_Viewer = GIS
                TgiS_ControlScale1.GIS_Viewer = GIS
                GIS_Legend.Update()
                GIS.VisibleExtent = axtL.Extent
                GIS_Legend.GIS_Layer = axtL
                GIS.Update()
                SetLayerStyle(axtL.Name, ObjArt)
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Imports a raster image by choosing a pixel layer class from the file extension. The image's
    ''' georeference files go into the map folder along with it.
    ''' </summary>
    Public Sub ImportImage(ByVal Path As String, Optional MoveDownInLegend As Boolean = False, Optional CopyImage As Boolean = True)
        If Len(Path) > 0 Then
            Try

                Dim type As TatukLayerTypes = TatukLayerTypes.Unknown
                Dim filei As New IO.FileInfo(Path)
                ' The layer always points into the map folder. With CopyImage False, the image
                ' must already be there.
                Dim PathNew As String = Module1.ProjSetup.General.PathToMapFolder & "\" & filei.Name
                Dim filer As New IO.FileInfo(PathNew)
                'Abfrage ob Name bereits existiert
                If Module1.LayerV.LayerListe.ContainsKey(filer.Name) Then
                    MsgBox("Layer exists, please remove layer from project!")
                    Exit Sub
                End If

                ' Creates the map folder on first use so the copy and the open below have a
                ' target.
                If IO.Directory.Exists(Module1.ProjSetup.General.PathToMapFolder) = False Then
                    IO.Directory.CreateDirectory(Module1.ProjSetup.General.PathToMapFolder)
                End If

                If CopyImage Then
                    ' Copies the image and its georeference files into the map folder.
                    Funktionen.CopyImageFile_with_Georef_Files(filei.FullName, ProjSetup.General.PathToMapFolder)
                End If

                Dim axtL As TatukGIS.NDK.TGIS_LayerPixel
                ' Matching ignores case, so ".TIF" and ".tif" both choose the TIFF layer.
                Select Case filer.Extension.ToLower
                    Case ".jpg"
                        axtL = New TatukGIS.NDK.TGIS_LayerJPG
                        type = TatukLayerTypes.LayerJPG
                    Case ".tif", ".tiff"
                        axtL = New TatukGIS.NDK.TGIS_LayerTIFF
                        type = TatukLayerTypes.LayerTIFF
                    Case ".bmp"
                        axtL = New TatukGIS.NDK.TGIS_LayerBMP
                        type = TatukLayerTypes.LayerBMP
                    Case ".png"
                        axtL = New TatukGIS.NDK.TGIS_LayerPNG
                        type = TatukLayerTypes.LayerPNG
                    Case ".bil"
                        axtL = New TatukGIS.NDK.TGIS_LayerBIL
                        type = TatukLayerTypes.LayerBIL
                    Case ".ecw"
                        axtL = New TatukGIS.NDK.TGIS_LayerECW
                        type = TatukLayerTypes.LayerECW
                    Case ".sid"
                        axtL = New TatukGIS.NDK.TGIS_LayerMrSID
                        type = TatukLayerTypes.LayerMrSID
                    Case ".gif"
                        axtL = New TatukGIS.NDK.TGIS_LayerGIF
                        type = TatukLayerTypes.LayerGIF
                    Case Else
                        ' An unsupported extension leaves the Try without a message, so no layer
                        ' is created. Any copy made above stays in the map folder.
                        Exit Try


                End Select

                axtL.Path = PathNew
                ' Unlike the vector imports, the layer name keeps its extension, for example
                ' "map.tif".
                axtL.Name = filer.Name
                axtL.Open()

                GIS.Add(axtL)

                Dim l As New Layer
                l.LayerName = axtL.Name
                l.LayerDateiname = axtL.Path
                l.Objektart = Objektarten.Nicht_Zugewiesen
                l.TatukLayerType = type
                LayerV.LayerListe.Add(l.LayerName, l)
                ' The move happens after the layer is added and registered, so it repositions a
                ' layer already in the viewer.
                If MoveDownInLegend Then
                    axtL.Move(100)
                End If

                ' Only images without a world file whose extent is still the default are given a
                ' pixel-based extent. Width and height come from the bitmap size.
                If SaosKalibrierung.WorldFileExists(axtL.Path) = False Then
                    If axtL.Extent.XMin = -0.5 And axtL.Extent.YMax = 0.5 Then 'Falls es kein World-File gibt wird die Extent auf -0.5 : 0.5 gesetzt
                        Set_Image_Extent(axtL.Name, 0, 0, axtL.BitWidth, axtL.BitHeight, True)
                    End If
                End If
                ' The legend selects the new layer before the legend and viewer redraw.
                GIS_Legend.GIS_Layer = axtL
                GIS_Legend.Update()
                GIS.Update()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try

        End If
    End Sub


    Public Sub ImportCalcXML(Path As String)
        ' Runs the New menu command's click handler before the Calc XML project is imported.
        Me.NewToolStripMenuItem.PerformClick()
        Import_Project_from_Calc_XML(Path)


    End Sub

    ''' <summary>
    ''' Returns True when any open form's Name equals sName, ignoring case. The loop stops at the
    ''' first match.
    ''' </summary>
    Public Function FormIsLoaded(ByVal sName As String) As Boolean
        Dim bLoaded As Boolean = False
        For Each F As Form In System.Windows.Forms.Application.OpenForms
            If F.Name.ToLower = sName.ToLower Then bLoaded = True : Exit For
        Next
        Return bLoaded
    End Function
End Class
