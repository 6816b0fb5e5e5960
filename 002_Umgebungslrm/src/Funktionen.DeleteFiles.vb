' Helpers for tabular and file-system chores: copying a grid selection to the clipboard as text,
' deleting files that share a base name, clearing folders, looking up a layer's type, and thinning
' the vertices of a shape. The deletion helpers take a full path, build a "<base name>.*" pattern
' from it and search only the top level of its folder. Most of them swallow exceptions, so failed
' deletions pass silently. LineSimplify edits the shape it is given and returns the result, which
' the caller should use.
Imports TatukGIS.NDK
Imports devDept.Geometry
Imports devDept.Graphics

Partial Public Class Funktionen
    'Copy the DataGridView data to the Clipboard 
    Public Shared Sub CopyDGVToClipboard(ByVal DGV As DataGridView)
        ' Produces tab-separated text: one header line of the visible column headers, then one
        ' line per selected row, each cell followed by a tab, so every line ends in a tab.
        Dim sb As New System.Text.StringBuilder
        ' Keyed by column name so that row cells are read in the same order as the header.
        Dim sColumns As New Generic.Dictionary(Of String, String)
        For Each col As DataGridViewColumn In DGV.Columns
            If col.Visible = True Then
                sColumns.Add(col.Name, col.HeaderText)
                sb.Append(col.HeaderText)
                sb.Append(vbTab)
            End If
        Next
        sb.Append(System.Environment.NewLine)
        For Each row As DataGridViewRow In DGV.SelectedRows
            For Each col As KeyValuePair(Of String, String) In sColumns
                sb.Append(row.Cells(col.Key).Value)
                sb.Append(vbTab)
            Next
            sb.Append(System.Environment.NewLine)
        Next
        Clipboard.SetData(DataFormats.Text, sb.ToString)
    End Sub
    'Löscht alle Dateien mit der Endung Path +.* unter Verwendung von File.Exists 
    Public Shared Sub DeleteFiles_AllExtentions(ByVal Path As String)
        If Len(Path) = 0 Then Exit Sub
        Dim f As System.IO.FileInfo = New IO.FileInfo(Path)
        ' For "C:\data\road.shp" this gives "road.*", which matches road.shp, road.dbf, road.shx
        ' and so on.
        Dim Filter As String = f.Name.Replace(f.Extension, "") & ".*"

        ' Funktioniert nicht für Win XP
        For Each F_Name As String In My.Computer.FileSystem.GetFiles(f.DirectoryName, FileIO.SearchOption.SearchTopLevelOnly, Filter)
            Dim fPath As System.IO.FileInfo = New IO.FileInfo(F_Name)
            Try
                ' Each deletion has its own Try, so a locked file does not stop the loop.
                My.Computer.FileSystem.DeleteFile(F_Name)
            Catch ex As Exception
            End Try
        Next
    End Sub
    'Löscht Alle Dateien aus dem Ordner ohne Check, ob Datei im Projekt verwendet wird
    Public Sub DeleteAllFilesInDir(ByVal d As System.IO.DirectoryInfo)
        ' die Dateien im Verzeichnis durchlaufen
        For Each Datei As System.IO.FileInfo In d.GetFiles
            ' Only files directly in d are deleted; subfolders are left alone, and failures are
            ' ignored file by file.
            Try
                ' Datei löschen
                Datei.Delete()
            Catch ex As Exception
                ' Datei konnte nicht gelöscht werden, eventuell ist sie geöffnet
            End Try
        Next Datei
    End Sub
    'Löscht alle Dateien aus dem Ordner, die gleichen Dateinamen wie die Projektdatei haben ohne Check, ob Datei im Projekt verwendet wird
    Public Shared Sub DeleteFiles(ByVal Path As String)
        If Len(Path) = 0 Then Exit Sub
        Dim f As System.IO.FileInfo = New IO.FileInfo(Path)
        Dim Filter As String = f.Name.Replace(f.Extension, "") & ".*"
        Dim Klartext As String = ""
        ' Takes characters 0, 1 and 3 of the extension and adds "w": ".tif" gives ".tfw". An
        ' extension shorter than four characters, dot included, raises an exception here before
        ' anything is deleted.
        Klartext = CStr(f.Extension.Chars(0)) & CStr(f.Extension.Chars(1)) & CStr(f.Extension.Chars(3)) & "w"
        Klartext = Klartext.ToLower
        ' Funktioniert nicht für Win XP
        For Each F_Name As String In My.Computer.FileSystem.GetFiles(f.DirectoryName, FileIO.SearchOption.SearchTopLevelOnly, Filter)
            Dim fPath As System.IO.FileInfo = New IO.FileInfo(F_Name)

            Try
                ' Only matching files with ".shp", the input's own extension or the derived
                ' extension are deleted. Other "<base>.*" files stay, and ".shp" is tested first,
                ' so it takes that branch even when it is the input's extension.
                Select Case fPath.Extension.ToLower
                    Case ".shp"
                        ' Datei löschen
                        My.Computer.FileSystem.DeleteFile(F_Name)
                        ' den Rest löschen
                        If Not (IO.File.Exists(Replace(f.FullName, f.Extension, ".dbf"))) = False Then IO.File.Delete(Replace(f.FullName, f.Extension, ".dbf"))
                        If Not (IO.File.Exists(Replace(f.FullName, f.Extension, ".shx"))) = False Then IO.File.Delete(Replace(f.FullName, f.Extension, ".shx"))
                        If Not (IO.File.Exists(Replace(f.FullName, f.Extension, ".~shp"))) = False Then IO.File.Delete(Replace(f.FullName, f.Extension, ".~shp"))
                        If Not (IO.File.Exists(Replace(f.FullName, f.Extension, ".~dbf"))) = False Then IO.File.Delete(Replace(f.FullName, f.Extension, ".~dbf"))
                        If Not (IO.File.Exists(Replace(f.FullName, f.Extension, ".~shx"))) = False Then IO.File.Delete(Replace(f.FullName, f.Extension, ".~shx"))
                    Case f.Extension.ToLower
                        ' Datei löschen
                        My.Computer.FileSystem.DeleteFile(F_Name)
                    Case Klartext
                        ' Datei löschen
                        My.Computer.FileSystem.DeleteFile(F_Name)
                End Select
            Catch ex As Exception
            End Try
        Next
    End Sub
    ' Gibt den LayerTyp bei Tatuk zurück 
    Public Shared Function GetTatukLayerType(ByVal LayerName As String) As String
        ' Returns the runtime type name of the layer, or an empty string when no layer has that
        ' name.
        GetTatukLayerType = ""
        Dim s As TGIS_LayerAbstract = Form1.GIS.Get(LayerName)
        If IsNothing(s) = False Then
            GetTatukLayerType = s.GetType.Name
        End If
    End Function
    'Löscht alle Dateien und Ordner in einem Verzeichnis
    Public Shared Sub DeleteAllFilesInFolder(ByVal PathToFolder As String)
        ' A single Try covers everything, so the first failed deletion ends the whole clean-up.
        Try
            'delete all files in folder
            Dim strFiles() As String = System.IO.Directory.GetFiles(PathToFolder)
            For Each strFile As String In strFiles
                System.IO.File.Delete(strFile)
            Next

            'delete all directories (and their files)
            Dim strDirectories() As String = System.IO.Directory.GetDirectories(PathToFolder)
            For Each strDirectory As String In strDirectories
                strFiles = System.IO.Directory.GetFiles(strDirectory)
                For Each strFile As String In strFiles
                    System.IO.File.Delete(strFile)
                Next
                ' Recursive delete also removes nested subfolders that the loop above did not
                ' empty.
                System.IO.Directory.Delete(strDirectory, True)
            Next
        Catch ex As Exception

        End Try
    End Sub
    ' Vereinfacht eine Linie oder Fläche durch Entfernen von Knickpunkten. Wird nur bei einem geringen Winkel- und Längenunterschied zwischen 3 benachbarten Knickpunkten angewendet 
    Public Shared Function LineSimplify(Shp As TGIS_Shape, Tolleranz As Double, Winkel As Double) As TGIS_Shape
        Dim i As Integer = 0

        ' Index of the last vertex. The loop below looks at triples (i, i+1, i+2) of part 0, so
        ' every inner vertex is tested once.
        Dim j As Integer = Shp.GetNumPoints - 1
        Dim Laenge As Double

        Dim Topo As New TGIS_Topology
        Dim PtList As New List(Of TGIS_Point)
        ' Once a vertex is dropped, the next vertex is always kept, so no two neighbouring
        ' vertices are removed.
        Dim ReDo As Boolean = False
        Dim Abs As TGIS_Point
        Dim Abs_next As TGIS_Point
        Dim Abs_next_next As TGIS_Point
        PtList.Add(Shp.GetFirstPoint)
        For i = 0 To j - 2
            Abs = New TGIS_Point()
            Abs_next = New TGIS_Point()
            Abs_next_next = New TGIS_Point()
            Abs = Shp.GetPoint(0, i)
            Abs_next = Shp.GetPoint(0, i + 1)
            Abs_next_next = Shp.GetPoint(0, i + 2)

            Laenge = TGIS_Utils.GisLineLength(Abs, Abs_next)
            If ReDo = False Then
                ' A vertex is dropped only when the segment before it is shorter than Tolleranz
                ' and the angle is not above Winkel. Example with five points: if point 1 is
                ' dropped, point 2 is kept and point 3 is tested normally, giving four points.
                If Laenge < Tolleranz Then
                    If Rechenkern.Geometrie.GetAngle123(Abs.X, Abs.Y, Abs_next.X, Abs_next.Y, Abs_next_next.X, Abs_next_next.Y) > Winkel Then
                        PtList.Add(Abs_next)
                    Else
                        ReDo = True
                    End If
                Else
                    PtList.Add(Abs_next)
                End If
            Else
                ReDo = False
                PtList.Add(Abs_next)
            End If
        Next
        PtList.Add(Shp.GetLastPoint)
        ' The shape is rebuilt only if a vertex was dropped. Reset clears it to a single part, so
        ' only part 0 is kept.
        If PtList.Count <> Shp.GetNumPoints Then
            Shp.Reset()
            Shp.AddPart()
            For Each Item In PtList
                Shp.AddPoint(Item)
            Next
            ' ClearShape may return a different object than the one passed in.
            Shp = Topo.ClearShape(Shp, False)
            LineSimplify = Shp
        Else
            LineSimplify = Shp
        End If

    End Function
    ' Wandelt Winkel in Radianten um 
    Public Shared Function DegToRad(ByVal Degrees As Double) As Double
        ' Example: 180 degrees gives π (about 3.1416).
        Return Degrees * Math.PI / 180
    End Function
End Class
