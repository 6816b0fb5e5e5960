' Builds a 3D terrain model in an Eyeshot viewport from the shared triangulation of
' RKern.SuperGrid_rk, and maps a numeric level onto fixed RGB color bands. The terrain routine
' reads shared state: the view chosen in Ansicht3D_v6.cmbView, ProjSetup.ViewList, the picture
' folder path, and the model origin RKern.Setup.ModelMinX/ModelMinY. Its steps run in order. It
' exports the GIS map image, picks the triangles, sets the clipping planes, and then adds either
' separate colored triangles or one textured mesh. All vertices are shifted by the model origin,
' so the viewport works in local coordinates, while Z stays absolute.
#Region "Imports"

Imports Umgebungslärm.Module1
Imports devDept.CadConvert
Imports devDept.DxfReader
Imports devDept.DxfReader.Objects
Imports devDept.CodeKit.ColorUtility
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml.Serialization
Imports System.Math
Imports TatukGIS.NDK
Imports System.Windows.Forms
Imports System.Type
Imports System.StringComparer
Imports System.StringComparison
Imports Umgebungslärm.CastUtility
Imports System.Drawing
Imports System.IO.Compression
Imports Umgebungslärm.Rechenkern.Math

#End Region

Partial Public Class Draw
    ''' <summary>
    ''' Adds terrain entities to control. _extent limits the triangles and the clipping box only
    ''' when all four of its bounds are nonzero. Otherwise the whole triangulation is drawn without
    ''' clipping.
    ''' </summary>
    Public Shared Sub MachGelande3DAusTriangulation(ByRef control As SingleViewportLayout, _extent As TatukGIS.NDK.TGIS_Extent)
        Dim i As Integer
        Dim j As Integer

        Dim extent2 As New Extent_Struct

        Dim extent3 As New TatukGIS.NDK.TGIS_Extent
        extent3 = New TatukGIS.NDK.TGIS_Extent

        ' extent3 is the selected named view, or the whole super grid when no view is chosen or
        ' the name is unknown. It sets the exported image area and the texture origin and range.
        If Ansicht3D_v6.cmbView.SelectedIndex > 0 Then
            If ProjSetup.ViewList.ContainsKey(CType(Ansicht3D_v6.cmbView.SelectedItem, String)) Then
                extent2 = ProjSetup.ViewList.Item(CType(Ansicht3D_v6.cmbView.SelectedItem, String)).Extent
                extent3 = TatukGIS.NDK.TGIS_Utils.GisExtent(extent2.XMin, extent2.YMin, extent2.XMax, extent2.YMax)
            Else
                extent3 = TatukGIS.NDK.TGIS_Utils.GisExtent(RKern.SuperGrid_rk.XMin, RKern.SuperGrid_rk.YMin, RKern.SuperGrid_rk.XMax, RKern.SuperGrid_rk.YMax)
            End If
        Else
            extent3 = TatukGIS.NDK.TGIS_Utils.GisExtent(RKern.SuperGrid_rk.XMin, RKern.SuperGrid_rk.YMin, RKern.SuperGrid_rk.XMax, RKern.SuperGrid_rk.YMax)
        End If


        Dim tex_exist As Boolean
        ' The checkbox decides between the textured mesh and plain triangles. When checked, the
        ' GIS map of extent3 is rendered to 3DPicture.png with a width of 2048, and that file is
        ' read back later in this method. The folder is created first so the export has a target.
        If Option3D.CheckBox1.Checked = True Then
            If Directory.Exists(ProjSetup.General.PathToPictureFolder) = False Then
                Directory.CreateDirectory(ProjSetup.General.PathToPictureFolder)
            End If
            Form1.GIS.ExportToImage(ProjSetup.General.PathToPictureFolder & "\3DPicture.png", extent3, 2048, 0, 100, 0, 96)
            tex_exist = True
        Else
            tex_exist = False
        End If

        Dim tlist As List(Of Rechenkern.Triangulation.Triangle)

        Dim ent As devDept.Eyeshot.Entities.Triangle

        Dim eXMin As Double
        Dim eYMin As Double
        Dim xRange As Double
        Dim yRange As Double

        If tex_exist Then

            control.Materials.Clear()
            ' Bitmap.FromFile keeps the file open until the image is disposed, so it is disposed
            ' right after it is registered.
            Dim _bm As Image = Bitmap.FromFile(ProjSetup.General.PathToPictureFolder & "\3DPicture.png")
            control.Materials.Add("test", _bm)
            _bm.Dispose()

        End If
        Dim rect As New RectangleF
        ' The four tests are all evaluated with And, and every bound must be nonzero. For example,
        ' XMin = 0 makes the whole extent count as absent, and the full t_list is used.
        If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
            rect = New RectangleF(_extent.XMin, _extent.YMin, _extent.XMax - _extent.XMin, _extent.YMax - _extent.YMin)

            tlist = RKern.SuperGrid_rk.Triangulation.Triangels_in_extent(rect)

            ' No triangle was found inside the rectangle, for instance when the rectangle lies
            ' within a single triangle. The code then collects the triangles stored in the grid
            ' cells under each of the four corners. A corner outside the grid gives -1 and is
            ' skipped. If two corners fall in the same cell, that cell's triangles are added once
            ' per corner.
            If tlist.Count = 0 Then
                Dim col As Integer
                Dim row As Integer
                col = RKern.SuperGrid_rk.Get_Col(_extent.XMin)
                row = RKern.SuperGrid_rk.Get_Row(_extent.YMin)
                If col > -1 And row > -1 Then
                    For i = 0 To RKern.SuperGrid_rk.Values(col, row).Triangles.Count - 1
                        tlist.Add(RKern.SuperGrid_rk.Triangulation.GetTriangle_p_index(RKern.SuperGrid_rk.Values(col, row).Triangles.Item(i)))
                    Next
                End If
                col = RKern.SuperGrid_rk.Get_Col(_extent.XMax)
                row = RKern.SuperGrid_rk.Get_Row(_extent.YMax)
                If col > -1 And row > -1 Then
                    For i = 0 To RKern.SuperGrid_rk.Values(col, row).Triangles.Count - 1
                        tlist.Add(RKern.SuperGrid_rk.Triangulation.GetTriangle_p_index(RKern.SuperGrid_rk.Values(col, row).Triangles.Item(i)))
                    Next
                End If
                col = RKern.SuperGrid_rk.Get_Col(_extent.XMin)
                row = RKern.SuperGrid_rk.Get_Row(_extent.YMax)
                If col > -1 And row > -1 Then
                    For i = 0 To RKern.SuperGrid_rk.Values(col, row).Triangles.Count - 1
                        tlist.Add(RKern.SuperGrid_rk.Triangulation.GetTriangle_p_index(RKern.SuperGrid_rk.Values(col, row).Triangles.Item(i)))
                    Next
                End If
                col = RKern.SuperGrid_rk.Get_Col(_extent.XMax)
                row = RKern.SuperGrid_rk.Get_Row(_extent.YMin)
                If col > -1 And row > -1 Then
                    For i = 0 To RKern.SuperGrid_rk.Values(col, row).Triangles.Count - 1
                        tlist.Add(RKern.SuperGrid_rk.Triangulation.GetTriangle_p_index(RKern.SuperGrid_rk.Values(col, row).Triangles.Item(i)))
                    Next
                End If

            End If
        Else
            tlist = RKern.SuperGrid_rk.Triangulation.t_list
        End If

        ' All four planes are switched off first, so clipping from a previous call does not remain
        ' when no extent is given.
        control.ClippingPlane1.Active = False
        control.ClippingPlane2.Active = False
        control.ClippingPlane3.Active = False
        control.ClippingPlane4.Active = False

        ' The planes bound the extent box in local coordinates. Take ModelMinX = 1000 and an
        ' extent XMin = 1200, XMax = 1500. Plane 1 (normal +X) gets distance 500, and plane 2
        ' (normal -X) gets distance -200. These match local x = 500 and x = 200. Planes 3 and 4 do
        ' the same for Y with ModelMinY.
        If _extent.XMax <> 0 And _extent.XMin <> 0 And _extent.YMax <> 0 And _extent.YMin <> 0 Then
            Dim norvec As New devDept.Geometry.Vector3D
            norvec.X = 1
            norvec.Y = 0
            norvec.Z = 0
            control.ClippingPlane1.Normal = norvec
            control.ClippingPlane1.Active = True
            control.ClippingPlane1.Distance = _extent.XMax - RKern.Setup.ModelMinX
            Dim norvec2 As New devDept.Geometry.Vector3D
            norvec2.X = -1
            norvec2.Y = 0
            norvec2.Z = 0
            control.ClippingPlane2.Normal = norvec2
            control.ClippingPlane2.Active = True
            control.ClippingPlane2.Distance = -(_extent.XMin - RKern.Setup.ModelMinX)

            Dim norvec3 As New devDept.Geometry.Vector3D
            norvec3.X = 0
            norvec3.Y = 1
            norvec3.Z = 0
            control.ClippingPlane3.Normal = norvec3
            control.ClippingPlane3.Active = True
            control.ClippingPlane3.Distance = _extent.YMax - RKern.Setup.ModelMinY

            Dim norvec4 As New devDept.Geometry.Vector3D
            norvec4.X = 0
            norvec4.Y = -1
            norvec4.Z = 0
            control.ClippingPlane4.Normal = norvec4
            control.ClippingPlane4.Active = True
            control.ClippingPlane4.Distance = -(_extent.YMin - RKern.Setup.ModelMinY)

        End If

        ' The untextured path adds one Eyeshot Triangle per source triangle. Each uses the color
        ' from the settings and is tagged as Höhenlinien. Any exception while reading a triangle's
        ' points skips that triangle only.
        If tex_exist = False Then
            For Each tri As Rechenkern.Triangulation.Triangle In tlist

                Try
                    Dim p1 As New Point3D, p2 As New Point3D, p3 As New Point3D
                    p1.X = RKern.SuperGrid_rk.Triangulation.p_list(tri.p1).x - RKern.Setup.ModelMinX
                    p1.Y = RKern.SuperGrid_rk.Triangulation.p_list(tri.p1).y - RKern.Setup.ModelMinY
                    p1.Z = RKern.SuperGrid_rk.Triangulation.p_list(tri.p1).z

                    p2.X = RKern.SuperGrid_rk.Triangulation.p_list(tri.p2).x - RKern.Setup.ModelMinX
                    p2.Y = RKern.SuperGrid_rk.Triangulation.p_list(tri.p2).y - RKern.Setup.ModelMinY
                    p2.Z = RKern.SuperGrid_rk.Triangulation.p_list(tri.p2).z

                    p3.X = RKern.SuperGrid_rk.Triangulation.p_list(tri.p3).x - RKern.Setup.ModelMinX
                    p3.Y = RKern.SuperGrid_rk.Triangulation.p_list(tri.p3).y - RKern.Setup.ModelMinY
                    p3.Z = RKern.SuperGrid_rk.Triangulation.p_list(tri.p3).z

                    ent = New devDept.Eyeshot.Entities.Triangle(p1.X, p1.Y, p1.Z, p2.X, p2.Y, p2.Z, p3.X, p3.Y, p3.Z)
                    ent.Color = My.Settings.Set_3D_Terrain_Color
                    ent.ColorMethod = colorMethodType.byEntity
                    ent.VisibleEdgeFlag = 0
                    ent.LineTypeMethod = colorMethodType.byParent
                    ent.Selectable = True
                    ent.EntityData = New CustomData(0, CStr(Objektarten.Höhenlinien))
                    control.Entities.Add(ent)

                Catch ex As Exception
                    i = i
                End Try

            Next

            ' Stores the control's total entity count after adding, so any entities that were
            ' present before are included.
            RKern.GelEntityNo = control.Entities.Count

        Else

            ' The textured path builds a single mesh with three vertices of its own per triangle,
            ' with no shared vertices. This lets every vertex carry its own texture coordinate.
            ' The vertex and texture arrays are both sized tlist.Count * 3.
            Dim indextriang() As IndexTriangle
            Dim GelText As New devDept.Eyeshot.Entities.Mesh(tlist.Count * 3, tlist.Count, meshNatureType.RichPlain)
            Dim texture((tlist.Count * 3) - 1) As Point2D
            GelText.TextureCoords = texture

            control.Materials.Clear()
            Dim _bm As Image = Bitmap.FromFile(ProjSetup.General.PathToPictureFolder & "\3DPicture.png")
            Dim _mat As New Material(_bm)

            control.Materials.Add("GelText", _mat)
            Dim texturewidth As Integer = _bm.Width
            Dim textureheight As Integer = _bm.Height
            _bm.Dispose()

            ' The texture spans extent3, the same area exported to the image, so map and terrain
            ' line up. If the range is zero, the inverse is infinity under Double arithmetic.
            xRange = extent3.XMax - extent3.XMin
            yRange = extent3.YMax - extent3.YMin

            Dim invxRange As Double
            Dim invyRange As Double
            invxRange = 1 / xRange
            invyRange = 1 / yRange


            ' The extent origin is moved into the same local frame as the vertices, so texture
            ' coordinates can be computed from local values.
            eXMin = extent3.XMin - RKern.Setup.ModelMinX
            eYMin = extent3.YMin - RKern.Setup.ModelMinY

            i = 0
            j = 0
            ReDim indextriang(RKern.SuperGrid_rk.Triangulation.t_list.Count)

            Dim lstri As New List(Of devDept.Eyeshot.RichTriangle)
            For Each tri As Rechenkern.Triangulation.Triangle In tlist

                Try
                    Dim p1 As New Point3D, p2 As New Point3D, p3 As New Point3D
                    p1 = New Point3D
                    p2 = New Point3D
                    p3 = New Point3D

                    p1.X = RKern.SuperGrid_rk.Triangulation.p_list(tri.p1).x - RKern.Setup.ModelMinX
                    p1.Y = RKern.SuperGrid_rk.Triangulation.p_list(tri.p1).y - RKern.Setup.ModelMinY
                    p1.Z = RKern.SuperGrid_rk.Triangulation.p_list(tri.p1).z

                    p2.X = RKern.SuperGrid_rk.Triangulation.p_list(tri.p2).x - RKern.Setup.ModelMinX
                    p2.Y = RKern.SuperGrid_rk.Triangulation.p_list(tri.p2).y - RKern.Setup.ModelMinY
                    p2.Z = RKern.SuperGrid_rk.Triangulation.p_list(tri.p2).z

                    p3.X = RKern.SuperGrid_rk.Triangulation.p_list(tri.p3).x - RKern.Setup.ModelMinX
                    p3.Y = RKern.SuperGrid_rk.Triangulation.p_list(tri.p3).y - RKern.Setup.ModelMinY
                    p3.Z = RKern.SuperGrid_rk.Triangulation.p_list(tri.p3).z


                    Dim te1 As New Point2D
                    Dim te2 As New Point2D
                    Dim te3 As New Point2D

                    ' Each texture coordinate is (local position − local extent minimum) / range.
                    ' Take ModelMinX = 1000, extent3 XMin = 1200, XMax = 1600, and a vertex at
                    ' world x = 1300. The local x is 300, eXMin is 200, and te.X = (300 − 200) /
                    ' 400 = 0.25. Points outside extent3 give values outside 0..1.
                    te1.X = (p1.X - eXMin) * invxRange
                    te1.Y = (p1.Y - eYMin) * invyRange

                    te2.X = (p2.X - eXMin) * invxRange
                    te2.Y = (p2.Y - eYMin) * invyRange

                    te3.X = (p3.X - eXMin) * invxRange
                    te3.Y = (p3.Y - eYMin) * invyRange


                    ' The vertex and its texture coordinate use the same index j, so they stay
                    ' paired.
                    GelText.Vertices.SetValue(p1, j)


                    GelText.TextureCoords.SetValue(te1, j)
                    j = j + 1


                    GelText.Vertices.SetValue(p2, j)
                    GelText.TextureCoords.SetValue(te2, j)
                    j = j + 1

                    GelText.Vertices.SetValue(p3, j)
                    GelText.TextureCoords.SetValue(te3, j)
                    ' The triangle refers to the three vertices just written, j − 2 to j. It is
                    ' only added once all three are set. If an exception occurs midway, j may
                    ' already have advanced, and the vertices written so far stay in the array
                    ' without a triangle.
                    lstri.Add(New devDept.Eyeshot.RichTriangle(j - 2, j - 1, j))

                    j = j + 1
                    i = i + 1
                Catch ex As Exception
                    i = i
                End Try

            Next


            GelText.Triangles = lstri.ToArray
            GelText.ColorMethod = colorMethodType.byEntity
            GelText.Color = My.Settings.Set_3D_Terrain_Color
            GelText.Selectable = True
            ' The mesh is tagged as Gelände. The plain triangles are tagged as Höhenlinien, so the
            ' two kinds of terrain entity can be told apart.
            GelText.EntityData = New CustomData(0, CStr(Objektarten.Gelände))
            GelText.EdgeStyle = meshEdgeStyleType.Hidden

            GelText.MaterialName = "GelText"

            ' Texture indices are handed out in steps of three in triangle order: the first
            ' triangle gets 0, 1, 2, the second 3, 4, 5, and so on. They match the vertex indices
            ' only when no triangle was skipped in the loop above.
            Dim tliindex As Integer = 0
            For Each richTri As devDept.Eyeshot.RichTriangle In GelText.Triangles
                If tex_exist = True Then
                    richTri.T1 = tliindex
                    richTri.T2 = tliindex + 1
                    richTri.T3 = tliindex + 2
                    tliindex = tliindex + 3
                End If
            Next
            control.Entities.Add(GelText)


        End If

    End Sub
    ''' <summary>
    ''' Select Case takes the first matching case, so a value on a boundary falls into the lower
    ''' band. For example, 35 gives 118/238/198, 40 gives 102/205/170, and -99 gives the grey of the
    ''' first case. A value of 52.3 gives 139/105/20. A NaN level matches no case, so the ByRef
    ''' arguments keep the values they came in with.
    ''' </summary>
    Public Shared Sub RGBAusPegel(ByVal Pegel As Double, ByRef red As Short, ByRef green As Short, ByRef blue As Short)

        Select Case Pegel

            Case Is <= -99
                red = 25
                green = 25
                blue = 25

            Case -99 To 35
                red = 118
                green = 238
                blue = 198

            Case 35 To 40
                red = 102
                green = 205
                blue = 170

            Case 40 To 45
                red = 69
                green = 139
                blue = 116

            Case 45 To 50
                red = 255
                green = 215
                blue = 0

            Case 50 To 55
                red = 139
                green = 105
                blue = 20


            Case 55 To 60
                red = 205
                green = 133
                blue = 0

            Case 60 To 65
                red = 205
                green = 55
                blue = 0

            Case 65 To 70
                red = 139
                green = 0
                blue = 0

            Case 70 To 75
                red = 139
                green = 0
                blue = 139

            Case 75 To 80
                red = 24
                green = 116
                blue = 205

            Case Is > 80
                red = 16
                green = 78
                blue = 139

        End Select

    End Sub
    Public Shared Sub MachHohenTrianglesTex(ByRef control As SingleViewportLayout)

    End Sub
End Class
