Imports TatukGIS.NDK

Partial Public Class Funktionen

    ''' <summary>
    ''' Zwischenablage über System.Windows.Forms.Clipboard (unter Mono gibt es user32 nicht). Öffnen und
    ''' Schließen sind dabei nicht nötig.
    ''' </summary>
    Public Shared Function OpenClipboard(ByVal hWndNewOwner As IntPtr) As Boolean
        Return True
    End Function

    Public Shared Function CloseClipboard() As Boolean
        Return True
    End Function

    Public Shared Function IsClipboardFormatAvailable(ByVal format As UInteger) As Boolean
        ' Any format other than CF_ENHMETAFILE is looked up as MetafilePict, so only these two
        ' metafile kinds are ever checked.
        Return Clipboard.ContainsData(If(format = CF_ENHMETAFILE, DataFormats.EnhancedMetafile, DataFormats.MetafilePict))
    End Function

    ''' <summary>
    ''' Handle des Metafiles in der Zwischenablage, IntPtr.Zero ohne Metafile.
    ''' </summary>
    Public Shared Function GetClipboardData(ByVal format As UInteger) As IntPtr
        Dim Bild As System.Drawing.Imaging.Metafile = TryCast(Clipboard.GetData(If(format = CF_ENHMETAFILE, DataFormats.EnhancedMetafile, DataFormats.MetafilePict)), System.Drawing.Imaging.Metafile)
        ' A missing entry and data that is not a Metafile both end here with IntPtr.Zero, the "no
        ' picture" value of this method.
        If IsNothing(Bild) Then Return IntPtr.Zero
        Return Bild.GetHenhmetafile()
    End Function

    ''' <summary>
    ''' Geometrische Bearbeitung der Objekte eines Layers (alle oder nur die selektierten) und
    ''' Koordinatentransformation.
    ''' </summary>
    Partial Class TatukTransformation

        ''' <summary>
        ''' Die zu bearbeitenden Objekte des Layers: alle oder nur die selektierten.
        ''' </summary>
        Private Shared Function Objekte(ByVal LayerName As String, ByVal NurSelektierte As Boolean) As List(Of TGIS_Shape)
            ' An unknown name or a non-vector layer gives an empty list, so the caller then
            ' changes nothing; each listed shape is the editable form from MakeEditable, which the
            ' later edits write into.
            Dim Liste As New List(Of TGIS_Shape)
            Dim Lay As TGIS_LayerVector = TryCast(Form1.GIS.Get(LayerName), TGIS_LayerVector)
            If IsNothing(Lay) Then Return Liste
            For Each Shp As TGIS_Shape In Lay.Loop()
                ' With NurSelektierte False every shape passes; with True only those with
                ' IsSelected.
                If Not NurSelektierte OrElse Shp.IsSelected Then Liste.Add(Shp.MakeEditable)
            Next
            Return Liste
        End Function

        ''' <summary>
        ''' Ersetzt jeden Punkt der Objekte durch Abbildung(Punkt), Teil für Teil.
        ''' </summary>
        Private Shared Sub Abbilden(ByVal Liste As List(Of TGIS_Shape), ByVal Abbildung As Func(Of TGIS_Point3D, TGIS_Point3D))
            For Each Shp As TGIS_Shape In Liste
                ' All points of a shape are collected before Reset clears it, so the new geometry
                ' can be rebuilt with the same number and order of parts and points.
                Dim Teile As New List(Of List(Of TGIS_Point3D))
                For t As Integer = 0 To Shp.GetNumParts - 1
                    Dim Teil As New List(Of TGIS_Point3D)
                    For i As Integer = 0 To Shp.GetPartSize(t) - 1
                        ' The mapping gets the full point with Z and M, so each caller decides
                        ' which coordinates it changes.
                        Teil.Add(Abbildung(Shp.GetPoint3D(t, i)))
                    Next
                    Teile.Add(Teil)
                Next
                Shp.Reset()
                For Each Teil As List(Of TGIS_Point3D) In Teile
                    Shp.AddPart()
                    For Each Pkt As TGIS_Point3D In Teil
                        Shp.AddPoint3D(Pkt)
                    Next
                Next
            Next
            ' One Update after all shapes redraws the map once, also when the list was empty.
            Form1.GIS.Update()
        End Sub

        ''' <summary>
        ''' Mittelpunkt der Objekte, wenn kein Zentrum (PointD) übergeben ist.
        ''' </summary>
        Private Shared Function Zentrum(ByVal Liste As List(Of TGIS_Shape), ByVal Punkt As Object) As PointD
            ' Any argument that is not a PointD, Nothing included, falls through to the midpoint
            ' of the combined bounding box.
            If TypeOf Punkt Is PointD Then Return CType(Punkt, PointD)
            Dim Ext As TGIS_Extent = Nothing
            For Each Shp As TGIS_Shape In Liste
                ' Example: extents x 0–4 and x 6–10, both y 0–4, merged by GisMaxExtent give x
                ' 0–10, y 0–4 and the centre (5, 2).
                If IsNothing(Ext) Then Ext = Shp.Extent Else Ext = TGIS_Utils.GisMaxExtent(Ext, Shp.Extent)
            Next
            If IsNothing(Ext) Then Return New PointD(0, 0)
            Return New PointD((Ext.XMin + Ext.XMax) / 2, (Ext.YMin + Ext.YMax) / 2)
        End Function

        Public Shared Sub Verschieben(ByVal LayerName As String, ByVal NurSelektierte As Boolean, ByVal dx As Double, ByVal dy As Double)
            ' Only X and Y shift; Z and M pass through unchanged.
            Abbilden(Objekte(LayerName, NurSelektierte), Function(p) New TGIS_Point3D(p.X + dx, p.Y + dy, p.Z, p.M))
        End Sub

        ''' <summary>
        ''' Dreht um Winkel Grad (gegen den Uhrzeigersinn) um das Zentrum.
        ''' </summary>
        Public Shared Sub Drehen(ByVal LayerName As String, ByVal NurSelektierte As Boolean, ByVal Winkel As Double, ByVal Punkt As Object)
            Dim Liste As List(Of TGIS_Shape) = Objekte(LayerName, NurSelektierte)
            Dim c As PointD = Zentrum(Liste, Punkt)
            ' Rotation about c in radians: with Winkel 90, c (0,0) and p (1,0) the result is (cos
            ' 90°, sin 90°) = (0, 1), so positive angles turn counterclockwise.
            Dim w As Double = Winkel * Math.PI / 180
            Abbilden(Liste, Function(p) New TGIS_Point3D(c.X + (p.X - c.X) * Math.Cos(w) - (p.Y - c.Y) * Math.Sin(w),
                                                         c.Y + (p.X - c.X) * Math.Sin(w) + (p.Y - c.Y) * Math.Cos(w), p.Z, p.M))
        End Sub

        Public Shared Sub Skalieren(ByVal LayerName As String, ByVal NurSelektierte As Boolean, ByVal sx As Double, ByVal sy As Double, ByVal Punkt As Object)
            ' The centre comes from the same list that is then transformed, so without Punkt the
            ' objects scale about their own common midpoint.
            Dim Liste As List(Of TGIS_Shape) = Objekte(LayerName, NurSelektierte)
            Dim c As PointD = Zentrum(Liste, Punkt)
            ' Example: sx 2, c.X 10, p.X 12 gives 10 + 2·2 = 14; a factor of 1 leaves that axis
            ' unchanged and a negative one mirrors it about the centre.
            Abbilden(Liste, Function(p) New TGIS_Point3D(c.X + (p.X - c.X) * sx, c.Y + (p.Y - c.Y) * sy, p.Z, p.M))
        End Sub

        Public Shared Function CalcExtent_SelectedShapes(ByVal LayerName As String) As TGIS_Extent
            Dim Ext As TGIS_Extent = Nothing
            ' Only the selected shapes are used, and their extents are united with GisMaxExtent.
            For Each Shp As TGIS_Shape In Objekte(LayerName, True)
                If IsNothing(Ext) Then Ext = Shp.Extent Else Ext = TGIS_Utils.GisMaxExtent(Ext, Shp.Extent)
            Next
            Return Ext
        End Function

        ''' <summary>
        ''' Vereinfacht Linien und Flächen: Punkte, die weniger als Toleranz von der Verbindung ihrer
        ''' Nachbarn abweichen, entfallen.
        ''' </summary>
        Public Shared Sub Line_Polygon_Simplify(ByVal LayerName As String, ByVal NurSelektierte As Boolean, ByVal Toleranz As Double)
            For Each Shp As TGIS_Shape In Objekte(LayerName, NurSelektierte)
                ' Only lines and polygons are simplified; all other shape types stay unchanged.
                If Shp.ShapeType = TGIS_ShapeType.Arc Or Shp.ShapeType = TGIS_ShapeType.Polygon Then
                    Dim Einfach As TGIS_Shape = Shp.Simplify(Toleranz)
                    ' When Simplify returns Nothing the shape keeps its geometry; otherwise the
                    ' simplified geometry is copied into the editable shape.
                    If Not IsNothing(Einfach) Then Shp.CopyGeometry(Einfach)
                End If
            Next
            Form1.GIS.Update()
        End Sub

        ''' <summary>
        ''' Glättet Linien und Flächen durch Abschneiden der Ecken (je Durchgang wird jede Kante durch
        ''' ihre Punkte bei 1/4 und 3/4 ersetzt); Durchgänge = Wert, mindestens einer.
        ''' </summary>
        Public Shared Sub Line_Polygon_Smooth(ByVal LayerName As String, ByVal NurSelektierte As Boolean, ByVal Durchgänge As Double)
            For Each Shp As TGIS_Shape In Objekte(LayerName, NurSelektierte)
                If Shp.ShapeType <> TGIS_ShapeType.Arc And Shp.ShapeType <> TGIS_ShapeType.Polygon Then Continue For
                ' Polygon rings are smoothed as closed; lines keep their end points.
                Dim Geschlossen As Boolean = Shp.ShapeType = TGIS_ShapeType.Polygon
                Dim Teile As New List(Of List(Of TGIS_Point3D))
                For t As Integer = 0 To Shp.GetNumParts - 1
                    Dim Teil As New List(Of TGIS_Point3D)
                    For i As Integer = 0 To Shp.GetPartSize(t) - 1
                        Teil.Add(Shp.GetPoint3D(t, i))
                    Next
                    ' CInt rounds the pass count (2.5 becomes 2, to even), and Math.Max turns 0 or
                    ' negative values into one pass; each pass roughly doubles the point count.
                    For n As Integer = 1 To Math.Max(1, CInt(Durchgänge))
                        Teil = Ecken_Abschneiden(Teil, Geschlossen)
                    Next
                    Teile.Add(Teil)
                Next
                Shp.Reset()
                For Each Teil As List(Of TGIS_Point3D) In Teile
                    Shp.AddPart()
                    For Each Pkt As TGIS_Point3D In Teil
                        Shp.AddPoint3D(Pkt)
                    Next
                Next
            Next
            Form1.GIS.Update()
        End Sub

        Private Shared Function Ecken_Abschneiden(ByVal Teil As List(Of TGIS_Point3D), ByVal Geschlossen As Boolean) As List(Of TGIS_Point3D)
            ' With fewer than three points there is no corner to cut, so the part is returned as
            ' it is.
            If Teil.Count < 3 Then Return Teil
            Dim Neu As New List(Of TGIS_Point3D)
            ' An open line keeps its first and last points exactly, so its ends do not move.
            If Not Geschlossen Then Neu.Add(Teil(0))
            Dim Letzte As Integer = Teil.Count - 2
            ' Only edges between stored consecutive points are cut; for a ring whose last point
            ' repeats the first, the closing edge is among them.
            For i As Integer = 0 To Letzte
                Dim a As TGIS_Point3D = Teil(i), b As TGIS_Point3D = Teil(i + 1)
                ' Example: a (0,0) and b (4,0) give (1,0) and (3,0); Z is interpolated the same
                ' way, and M is taken from the nearer end point.
                Neu.Add(New TGIS_Point3D(0.75 * a.X + 0.25 * b.X, 0.75 * a.Y + 0.25 * b.Y, 0.75 * a.Z + 0.25 * b.Z, a.M))
                Neu.Add(New TGIS_Point3D(0.25 * a.X + 0.75 * b.X, 0.25 * a.Y + 0.75 * b.Y, 0.25 * a.Z + 0.75 * b.Z, b.M))
            Next
            ' A closed part ends by repeating its first new point, so the ring stays closed.
            If Geschlossen Then Neu.Add(Neu(0)) Else Neu.Add(Teil(Teil.Count - 1))
            Return Neu
        End Function

        ''' <summary>
        ''' Rechnet einen Punkt vom Koordinatensystem EPSG_Base in EPSG_Target um.
        ''' </summary>
        Public Shared Function Koordinaten_Transformation_Point(ByVal Punkt As TGIS_Point, ByVal EPSG_Base As Integer, ByVal EPSG_Target As Integer) As TGIS_Point
            ' Both coordinate systems are looked up by EPSG code on every call; the point must be
            ' given in EPSG_Base coordinates.
            Return TGIS_CSFactory.ByEPSG(EPSG_Base).ToCS(TGIS_CSFactory.ByEPSG(EPSG_Target), Punkt)
        End Function

        ''' <summary>
        ''' Fragt die EPSG-Codes (Quelle;Ziel) ab und rechnet alle Punkte der Objekte um.
        ''' </summary>
        Public Shared Sub Koordinaten_Transformation(ByVal LayerName As String, ByVal NurSelektierte As Boolean)
            Dim Eingabe As String = InputBox("EPSG_Base;EPSG_Target eingeben", "Koordinatentransformation", "EPSG_Base;EPSG_Target")
            Dim Para() As String = Eingabe.Split(";"c)
            ' Cancelling gives an empty string, which splits into one item, and the unchanged
            ' default text is not numeric; both end the method without changes. Items after the
            ' second are ignored.
            If Para.Length < 2 OrElse Not IsNumeric(Para(0)) OrElse Not IsNumeric(Para(1)) Then Exit Sub
            ' Both systems are built once here and then shared by the mapping for every point.
            Dim Quelle As TGIS_CSCoordinateSystem = TGIS_CSFactory.ByEPSG(CInt(Para(0)))
            Dim Ziel As TGIS_CSCoordinateSystem = TGIS_CSFactory.ByEPSG(CInt(Para(1)))
            Abbilden(Objekte(LayerName, NurSelektierte), Function(p)
                                                             ' Only X and Y are transformed; Z and M are copied
                                                             ' from the input point.
                                                             Dim q As TGIS_Point = Quelle.ToCS(Ziel, New TGIS_Point(p.X, p.Y))
                                                             Return New TGIS_Point3D(q.X, q.Y, p.Z, p.M)
                                                         End Function)
        End Sub

        ''' <summary>
        ''' Schreibt die Objekte des Layers als CSV-Datei (";"): UID, Sachdaten, Geometrie als WKT.
        ''' </summary>
        Public Shared Sub ExportLayer_to_csv(ByVal LayerName As String)
            ' Only vector layers can be exported; any other layer ends the method without a file.
            Dim Lay As TGIS_LayerVector = TryCast(Form1.GIS.Get(LayerName), TGIS_LayerVector)
            If IsNothing(Lay) Then Exit Sub
            Dim Dialog As New SaveFileDialog
            Dialog.Filter = "CSV (*.csv)|*.csv"
            Dialog.FileName = LayerName & ".csv"
            If Dialog.ShowDialog <> DialogResult.OK Then Exit Sub

            Dim Felder As New List(Of String)
            For Each Feld As TGIS_FieldInfo In Lay.Fields
                ' Deleted fields are left out, and the same list drives both the header and each
                ' row, so the columns line up.
                If Not Feld.Deleted Then Felder.Add(Feld.Name)
            Next
            Using Datei As New IO.StreamWriter(Dialog.FileName, False, System.Text.Encoding.UTF8)
                Datei.WriteLine("UID;" & String.Join(";", Felder) & ";WKT")
                ' Loop() walks every shape of the layer, whether selected or not.
                For Each Shp As TGIS_Shape In Lay.Loop()
                    Dim Zeile As New List(Of String)
                    Zeile.Add(Shp.Uid.ToString)
                    For Each Feld As String In Felder
                        ' Appending "" turns a missing value into an empty cell, and replacing ";"
                        ' by "," keeps a value from splitting into extra columns.
                        Zeile.Add(CStr(Shp.GetField(Feld) & "").Replace(";", ","))
                    Next
                    Zeile.Add(Shp.ExportToWKT)
                    Datei.WriteLine(String.Join(";", Zeile))
                Next
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' Schreibt die Tabelle als Word-Dokument (HTML-Tabelle, die Word als .doc öffnet); mit Anzeigen wird es danach geöffnet.
    ''' </summary>
    Public Shared Sub ExportToWord(ByVal _DataGridView As DataGridView, ByVal Path As String, ByVal Anzeigen As Boolean)
        Using Datei As New System.IO.StreamWriter(Path, False, System.Text.Encoding.UTF8)
            ' The meta tag declares UTF-8 to match the writer's encoding.
            Datei.WriteLine("<html><head><meta http-equiv=""content-type"" content=""text/html; charset=UTF-8""></head><body>")
            WriteHtml_Table(Datei, "", _DataGridView, False)
            Datei.WriteLine("</body></html>")
        End Using
        ' The file is handed to Process.Start only after the Using block has closed it.
        If Anzeigen Then Process.Start(Path)
    End Sub

End Class
