' Supplies G values from the ground-property layers, either by testing a point against polygons or
' by reading a raster. GPolyMinMax scans the same layers in LayerV_rk to get their combined
' bounding box. GroundWert tests the point against the polygons in RKern.GroundObject.
' MakeGroundImage draws every ground shape grey with brightness G×100, exports that as a bitmap
' and loads its pixels into TGGrid. GroundValAusImage then reads TGGrid back, so MakeGroundImage
' must run first, and the RKern.Ground_* bounds and cell size must describe that same grid.
Imports System.Runtime.InteropServices
Imports System.IO
Imports Umgebungslärm.my.Math
Imports System.Data.SqlClient
Imports TatukGIS.NDK
Imports TatukGIS.NDK.WinForms
Imports System.Threading.Thread
Imports Rechenkern.Geometrie
Imports Rechenkern.GPUtils
Imports System.IO.File
Module RKern_Start
#Region "Deklarationen"
    ''' <summary>
    ''' Indexed as [row][column], with row 0 at the top of the image. Each pixel holds G×100 from
    ''' MakeGroundImage.
    ''' </summary>
    Public TGGrid As Single()()
    ''' <summary>
    ''' Both layer scans read this registry and use only entries whose Objektart is
    ''' Bodeneigenschaften.
    ''' </summary>
    Public LayerV_rk As New LayerVerwaltung
#End Region
    Sub ModellLesen3()

    End Sub
#Region "Bodeneigenschaften"
    ''' <summary>
    ''' The bounds start at opposite extremes so the first layer's extent replaces them. If there is
    ''' no ground layer, xmin stays greater than xmax.
    ''' </summary>
    Public Sub GPolyMinMax(ByRef xmin As Double, ByRef ymin As Double, ByRef xmax As Double, ByRef ymax As Double)
        Dim GLayer As TGIS_LayerSHP
        Dim tgOpened As TGIS_Shape
        Dim Sval As String = ""

        xmin = Double.MaxValue
        ymin = Double.MaxValue
        xmax = Double.MinValue
        ymax = Double.MinValue

        For Each pair As KeyValuePair(Of String, Layer) In LayerV_rk.LayerListe
            If (pair.Value.Objektart = Objektarten.Bodeneigenschaften) Then
                GLayer = New TGIS_LayerSHP
                GLayer.Path = pair.Value.LayerDateiname
                GLayer.Name = pair.Value.LayerName
                GLayer.Open()

                Sval = pair.Value.GetFeldName("G")
                ' A layer without a G field ends the whole scan rather than skipping just that
                ' layer, so the bounds cover only the layers read before it.
                If Len(Sval) = 0 Then GLayer.Dispose() : Exit Sub
                If xmin > GLayer.Extent.XMin Then xmin = GLayer.Extent.XMin
                If ymin > GLayer.Extent.YMin Then ymin = GLayer.Extent.YMin
                If xmax < GLayer.Extent.XMax Then xmax = GLayer.Extent.XMax
                If ymax < GLayer.Extent.YMax Then ymax = GLayer.Extent.YMax

                tgOpened = GLayer.FindFirst(GLayer.Extent, "", Nothing, "", True)
                While tgOpened IsNot Nothing
                    tgOpened = GLayer.FindNext()
                End While
                GLayer.Dispose()
            End If
        Next
    End Sub
    ''' <summary>
    ''' The result is the smallest G below 2 among all polygons that contain the point. For example,
    ''' a point inside polygons with G 0.5 and 0.8 gives 0.5. If no containing polygon is below 2,
    ''' the last containing polygon's G is kept, and a point outside all polygons gets
    ''' Setup.DefaultG.
    ''' </summary>
    Public Sub GroundWert(ByVal GroundX As Double, ByVal GroundY As Double, ByRef GWert As Double)
        Dim wmin As Double
        Dim InGround As Boolean
        Dim Ground_nd As Double()
        Dim Ground_xd As Double()
        Dim Status As Integer

        GWert = 0
        ' Because wmin starts at 2, only G values below 2 take part in the minimum.
        wmin = 2
        InGround = False

        For i As Integer = 0 To RKern.GroundAnzahl - 1
            ' ReDim sets the upper bound, so each array has StpZahl+1 slots and only the first
            ' StpZahl are filled.
            ReDim Ground_nd(RKern.GroundObject(i).StpZahl)
            ReDim Ground_xd(RKern.GroundObject(i).StpZahl)

            For j As Integer = 0 To RKern.GroundObject(i).StpZahl - 1
                Ground_nd(j) = RKern.GroundObject(i).x1(j)
                Ground_xd(j) = RKern.GroundObject(i).y1(j)
            Next

            'Status 4 InGround
            Rechenkern.Geometrie.INSIDE(Ground_nd, Ground_xd, RKern.GroundObject(i).StpZahl, GroundX, GroundY, Status)

            If Status = 4 Then
                GWert = RKern.GroundObject(i).G
                InGround = True
                If GWert < wmin Then wmin = GWert
            End If
        Next

        If wmin < 2 Then GWert = wmin
        If Not InGround Then GWert = RKern.Setup.DefaultG
    End Sub
    ''' <summary>
    ''' Returns pixel/100. Any point outside the Ground_* bounds or the grid, and any failed read,
    ''' gives 0.0, so 0.0 means both "no value" and G = 0.
    ''' </summary>
    Public Function GroundValAusImage(ByVal x As Double, ByVal y As Double) As Double
        Dim wx, wy As Int32
        Dim G As Double = 0.0
        With RKern
            'Außerhalb des Bildausschnitt
            If x < .Ground_xmin Then Return 0.0
            If x > .Ground_xmax Then Return 0.0
            If y < .Ground_ymin Then Return 0.0
            If y > .Ground_ymax Then Return 0.0

            'Position im Bild bestimmen
            wx = CInt(Int(Math.Abs(.Ground_xmin - x) / .Ground_gridw))
            ' Image rows count from the top, so the row is taken from the bottom row upward.
            ' Example: ymin 0, gridw 10, Ground_row 100, y 25 gives row 98. The column is
            ' truncated to the cell index.
            wy = CInt(.Ground_row - Int((Math.Abs(.Ground_ymin - y) / .Ground_gridw)))
            'ist punkt im Object ?
            If wx < 0 Or wx > .Ground_col Then Return 0.0
            ' An index equal to Ground_col or Ground_row passes this check; if it lies beyond
            ' TGGrid, the Catch below returns 0.0.
            If wy < 0 Or wy > .Ground_row Then Return 0.0

            'Grund aus Bild entnehmen
            Try
                G = TGGrid(wy)(wx)
                If G = 255 Then G = 0
                ' Example: a pixel of 60 gives G 0.6; a pixel of 255 was already set to 0 and
                ' gives 0.
                G = G / 100
            Catch ex As Exception
                G = 0.0
            End Try
            Return G
        End With
    End Function
#End Region

#Region "Bodeneigenschaften"
    <Obsolete()> _
      Public Sub MakeGroundImage(ByVal path As String)
        Dim GLayer As TGIS_LayerSHP
        Dim tgOpened As TGIS_Shape
        Dim Sval As String = ""
        Dim tgViewer As New TGIS_ViewerWnd
        Dim xmin, ymin, xmax, ymax As Double
        Dim GrdX, GrdY As Int32
        Dim tExt As TGIS_Extent
        With RKern
            tExt = New TGIS_Extent()

            Dim outputfilename As String = path

            ' Uncovered areas are painted DefaultG×100, so after division by 100 they read back as
            ' DefaultG.
            tgViewer.BackColor = Color.FromArgb(CInt(.Setup.DefaultG * 100), CInt(.Setup.DefaultG * 100), CInt(.Setup.DefaultG * 100))

            xmin = Double.MaxValue
            ymin = Double.MaxValue
            xmax = Double.MinValue
            ymax = Double.MinValue

            For Each pair As KeyValuePair(Of String, Layer) In LayerV_rk.LayerListe
                If (pair.Value.Objektart = Objektarten.Bodeneigenschaften) Then
                    GLayer = New TGIS_LayerSHP
                    GLayer.Path = pair.Value.LayerDateiname
                    GLayer.Name = pair.Value.LayerName
                    GLayer.Open()

                    Sval = pair.Value.GetFeldName("G")
                    ' This early exit also closes the viewer, so no image is written and TGGrid
                    ' keeps its earlier contents.
                    If Len(Sval) = 0 Then GLayer.Dispose() : tgViewer.Close() : Exit Sub
                    If xmin > GLayer.Extent.XMin Then xmin = GLayer.Extent.XMin
                    If ymin > GLayer.Extent.YMin Then ymin = GLayer.Extent.YMin
                    If xmax < GLayer.Extent.XMax Then xmax = GLayer.Extent.XMax
                    If ymax < GLayer.Extent.YMax Then ymax = GLayer.Extent.YMax

                    GLayer.IgnoreShapeParams = False
                    Dim tempG As Int32

                    tgOpened = GLayer.FindFirst(GLayer.Extent, "", Nothing, "", True)
                    While tgOpened IsNot Nothing
                        ' Example: G "0.35" gives 35, so the shape is filled 35,35,35. The
                        ' assignment to Int32 rounds away the single decimal.
                        tempG = Math.Round(Conversion.Val(tgOpened.GetField("G")) * 100, 1)
                        tgOpened = tgOpened.MakeEditable()
                        tgOpened.Params.Area.Color = Color.FromArgb(tempG, tempG, tempG)
                        tgOpened.Params.Area.OutlineColor = Color.FromArgb(CInt(.Setup.DefaultG * 100), CInt(.Setup.DefaultG * 100), CInt(.Setup.DefaultG * 100))
                        tgOpened = GLayer.FindNext()
                    End While
                    tgViewer.Add(GLayer)
                End If
            Next


            'Bandbreite ermitteln
            Dim tempy, tempx, Px, Py As Int32
            ' The origin is cut to whole units. Example: xmin 100.7 and xmax 350.2 give tempx 100
            ' and Px 250; with GKartAufl 10 that makes GrdX 25 pixels.
            tempx = Int(xmin)
            tempy = Int(ymin)
            Px = xmax - tempx
            Py = ymax - tempy

            'in bild orientierung
            GrdX = CInt(Int(Px / .GKartAufl))
            GrdY = CInt(Int(Py / .GKartAufl))
            ' The extent is exactly GrdX×GKartAufl wide, so each pixel covers one GKartAufl cell
            ' and any part beyond the last whole cell is dropped.
            tExt = TGIS_Utils.GisExtent(tempx, tempy, tempx + (GrdX * .GKartAufl), tempy + (GrdY * .GKartAufl))

            If System.IO.File.Exists(outputfilename) Then
                System.IO.File.Delete(outputfilename)
            End If

            ' The image is GrdX by GrdY pixels, one pixel for each cell of tExt.
            tgViewer.ExportToImage(outputfilename, tExt, GrdX, GrdY, 100, 0, 100)

            Dim GLayer2 As TGIS_LayerBMP

            GLayer2 = New TGIS_LayerBMP

            GLayer2.Path = outputfilename
            GLayer2.Name = "Test"
            GLayer2.Open()

            GLayer2.NoDataValue = 0
            ' The pixels are copied into TGGrid here, so later GroundValAusImage calls do not
            ' depend on the viewer, which is closed next.
            GLayer2.GetGrid(GLayer2.Extent, TGGrid)

            tgViewer.Add(GLayer2)

            tgViewer.Close()
        End With
    End Sub
#End Region

End Module
