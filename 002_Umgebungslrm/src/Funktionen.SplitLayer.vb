' Splits vector shapes along a cutting line and also holds assorted helpers: layer-name and shape
' lookups, shape counts, minute-to-time and filename conversion, a generic minimum, and an import
' of missing spectrum and directivity records from an MKS archive. The split routines share one
' pattern. They find the shapes the arc crosses and collect the SplitByArc pieces. They delete the
' originals only after the search, then add the pieces to the same layer. Only the first split
' overload registers undo entries with Form1.Undo and redraws the map, and the lookups and the
' import read column names through LayerV.LayerListe(...).GetFeldName, so each layer can store the
' same logical field under its own column.
Imports System.IO
Imports TatukGIS.NDK
Imports System.Math
Imports System.Text.RegularExpressions

Imports Rechenkern

Partial Public Class Funktionen

    ''' <summary>
    ''' Splits every shape of the active layer (Form1.ALayerName) whose interior crosses the
    ''' interior of Shape, searching the whole layer extent. Two undo items are pushed in order: one
    ''' holding copies of the originals with their fields (RestoreDeletedShps), then one listing the
    ''' UIDs of the added pieces (clearShp).
    ''' </summary>
    Public Shared Sub SplitLayerWithShape(ByVal Shape As TGIS_Shape)
        ' Compares the name of the layer's direct base class, so a layer passes only if its class
        ' derives immediately from TGIS_LayerVector; otherwise nothing is split and nothing is
        ' pushed to undo.
        If Form1.GIS.Get(Form1.ALayerName).GetType().BaseType.Name = "TGIS_LayerVector" Then
            Dim lqv As TGIS_LayerVector = DirectCast(Form1.GIS.Get(Form1.ALayerName), TatukGIS.NDK.TGIS_LayerVector)
            Dim ShpTmp As TGIS_Shape = Nothing
            Dim ShpResultList As New ArrayList
            Dim topo As New TGIS_Topology
            Dim shpSplitLList As New List(Of ArrayList)
            Dim shpA As TGIS_Shape = Shape.AsArc()
            Dim unReturnShps_ As New UndoItem
            Dim Undo_IDList_ As New List(Of Integer)
            Dim shp_ As TGIS_Shape
            unReturnShps_.UndoArt = Umgebungslärm.enmUndoArt.RestoreDeletedShps

            shpTmp = lqv.FindFirst(lqv.Extent(), "", shpA, TGIS_Utils.GIS_RELATE_INTERSECT_INTERIOR_INTERIOR())
            Do While Not shpTmp Is Nothing

                ' SplitByArc returns the pieces as a list; an empty list means the arc did not cut
                ' this shape, so it stays in place and is not recorded.
                shpResultList = topo.SplitByArc(shpTmp, shpA)
                If shpResultList.Count > 0 Then
                    shpSplitLList.Add(shpResultList)
                    ' The copy keeps the geometry and attribute values of the original so it can
                    ' be restored after the original is deleted below.
                    shp_ = shpTmp.CreateCopy()
                    shp_.CopyFields(shpTmp)
                    unReturnShps_.Shapes.Add(shp_)
                    Undo_IDList_.Add(shpTmp.Uid)
                End If
                shpTmp = lqv.FindNext
            Loop


            ' The undo item for the originals is registered before anything is deleted; if no
            ' shape was cut it is still pushed, with an empty shape list.
            unReturnShps_.LayerName = lqv.Name
            Form1.Undo.AddUndo = unReturnShps_

            ' Deletion waits until the FindFirst/FindNext search has finished, so the search never
            ' walks a layer that is being changed; originals are removed by UID.
            For Each idx In Undo_IDList_
                lqv.Delete(idx)
            Next

            Dim UndoItem As New UndoItem
            UndoItem.UndoArt = Umgebungslärm.enmUndoArt.clearShp

            ' ShpResultList is reused as the loop variable; AddShape returns the shape as stored
            ' in the layer, and its Uid is what the clearShp item records.
            For Each shpResultList In shpSplitLList
                For i As Integer = 0 To shpResultList.Count - 1
                    ShpTmp = lqv.AddShape(shpResultList(i))
                    UndoItem.shpUIDList.Add(ShpTmp.Uid)
                Next
            Next

            UndoItem.LayerName = lqv.Name
            Form1.Undo.AddUndo = UndoItem

            Form1.GIS.Update()
        End If
    End Sub

    ''' <summary>
    ''' Same split on a named layer, but the search is limited to Shape's extent, and no undo
    ''' entries or map redraw happen here.
    ''' </summary>
    Public Shared Sub SplitLayerWithShape(ByVal Shape As TGIS_Shape, ByVal LayerName As String)
        If Form1.GIS.Get(LayerName).GetType().BaseType.Name = "TGIS_LayerVector" Then
            Dim lqv As TGIS_LayerVector = DirectCast(Form1.GIS.Get(LayerName), TatukGIS.NDK.TGIS_LayerVector)
            Dim ShpTmp, shpCopy As TGIS_Shape
            Dim ShpResultList As New ArrayList
            Dim topo As New TGIS_Topology
            Dim shpSplitLList As New List(Of ArrayList)
            Dim shpA As TGIS_Shape = Shape.AsArc()
            Dim shpSplitList As New List(Of Integer)
            ' Shape.Extent only narrows the candidates; the interior-intersects relation still
            ' decides which shapes are returned.
            ShpTmp = lqv.FindFirst(Shape.Extent, "", shpA, TGIS_Utils.GIS_RELATE_INTERSECT_INTERIOR_INTERIOR())

            Do While Not ShpTmp Is Nothing
                ShpResultList = topo.SplitByArc(ShpTmp, shpA)
                If ShpResultList.Count > 0 Then
                    shpSplitLList.Add(ShpResultList)
                    shpCopy = ShpTmp.CreateCopy
                    shpCopy.CopyFields(shpTmp)
                    shpSplitList.Add(ShpTmp.Uid)
                End If
                ShpTmp = lqv.FindNext()
            Loop

            ' As in the first overload, deletion and re-adding happen only after the search loop
            ' has ended.
            For Each idx In shpSplitList
                lqv.Delete(idx)
            Next

            For Each shpResultList In shpSplitLList
                For i As Integer = 0 To shpResultList.Count - 1
                    ShpTmp = lqv.AddShape(shpResultList(i))
                Next
            Next

        End If
    End Sub

    ''' <summary>
    ''' Splits one given shape without searching. The target layer is looked up by the shape's layer
    ''' name before the shape is deleted, and the pieces go there. If the arc does not cut the
    ''' shape, nothing changes; no undo entry or redraw happens.
    ''' </summary>
    Public Shared Sub SplitShapeWithShape(ByVal Shape As TGIS_Shape, ByVal Shp_to_Split As TGIS_Shape)
        Dim lqv As TGIS_LayerVector = DirectCast(Form1.GIS.Get(Shp_to_Split.Layer.Name), TatukGIS.NDK.TGIS_LayerVector)
        Dim shpCopy, ShpTmp As TGIS_Shape
        Dim ShpResultList As New ArrayList
        Dim topo As New TGIS_Topology()
        Dim shpSplitLList As New List(Of ArrayList)
        Dim shpSplitList As New List(Of Integer)
        ShpResultList = topo.SplitByArc(Shp_to_Split, Shape.AsArc())
        If ShpResultList.Count > 0 Then
            shpSplitLList.Add(ShpResultList)
            shpCopy = Shp_to_Split.CreateCopy
            shpCopy.CopyFields(Shp_to_Split)
            shpSplitList.Add(Shp_to_Split.Uid)
            ' The original is removed through the shape itself rather than by UID on the layer.
            Shp_to_Split.Delete()
        End If

        For Each ShpResultList In shpSplitLList
            For i As Integer = 0 To ShpResultList.Count - 1
                ShpTmp = lqv.AddShape(ShpResultList(i))
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the layer's own name if it has no parent, the parent's name if that parent has none,
    ''' and an empty string when two or more levels of parents exist.
    ''' </summary>
    Public Shared Function GetTopLayerName(ByVal Layer As TGIS_LayerAbstract) As String
        If IsNothing(Layer.ParentLayer) Then
            Return Layer.Name
        ElseIf IsNothing(Layer.ParentLayer.ParentLayer) Then
            Return Layer.ParentLayer.Name
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' VB array sizes are upper bounds, so the outer array has _num_row + 1 slots and each created
    ''' row holds _num_col + 1 values; the loop creates rows 0 to _num_row - 1, and ByRef hands the
    ''' new array back to the caller's variable.
    ''' </summary>
    Public Shared Sub InitTatukGrid(ByRef _grid As Single()(), ByVal _num_row As Integer, ByVal _num_col As Integer)
        _grid = New Single(_num_row)() {}
        For i As Integer = 0 To _num_row - 1
            _grid(i) = New Single(_num_col) {}
        Next i
    End Sub

    ''' <summary>
    ''' Turns a minute count into today's date at that time of day. The sign is dropped, and a full
    ''' day or more is clamped to 1439.9833, which yields 23:59:59. Example: 90.5 gives hh = 1, mm =
    ''' 30 and seconds 0.5 * 60 = 30, so 01:30:30.
    ''' </summary>
    Public Shared Function ConvertTime(ByVal Minuten As Double) As Date
        Dim m As Double = Abs(Minuten)
        If m >= 1440 Then m = 1439.9833
        Dim hh, mm, jj As Integer
        If Int(m) >= 60 Then
            hh = Int(m / 60)
            mm = Int(m) - hh * 60
            ' Assigning the Double to an Integer rounds rather than truncates; for example, 10.995
            ' minutes gives 0.995 * 60 = 59.7, stored as 60.
            jj = (m - Int(m)) * 60
        Else
            ' Below one hour the hour is zero, and minutes and seconds follow the same arithmetic
            ' as above.
            hh = 0
            mm = Int(m)
            jj = (m - Int(m)) * 60
        End If
        ' Clamps that rounded 60 down to 59, because the Date constructor rejects a seconds value
        ' of 60.
        If jj > 59 Then jj = 59
        Return New Date(Now.Year, Now.Month, Now.Day, hh, mm, jj)
    End Function 'in Minuten bis Mitternacht

    ''' <summary>
    ''' Counts shapes over the layer's full extent, either all of them or only the selected ones; a
    ''' missing layer counts as 0.
    ''' </summary>
    Public Shared Function Count_Shapes(ByVal Layer As TGIS_LayerVector, ByVal BIsSelected As Boolean) As Integer
        Dim i As Integer = 0
        If IsNothing(Layer) Then
            Return 0
        Else
            If BIsSelected Then
                For Each s As TGIS_Shape In Layer.Loop(Layer.Extent)
                    If s.IsSelected Then
                        i = i + 1
                    End If
                Next
            Else
                For Each s As TGIS_Shape In Layer.Loop(Layer.Extent)
                    i = i + 1
                Next
            End If
            Return i
        End If
    End Function

    ''' <summary>
    ''' Replaces each of \ / : ? * ^ " &lt; &gt; | with sChar; with the default sChar these
    ''' characters are dropped, so a:b?.txt becomes ab.txt.
    ''' </summary>
    Public Shared Function CleanFilename(ByVal sFilename As String, Optional ByVal sChar As String = "") As String
        CleanFilename = Regex.Replace(sFilename, "[\\/:?*^""<>|]", sChar)
    End Function

    ''' <summary>
    ''' Collects the UIDs of selected shapes in search order over the whole extent; unlike
    ''' Count_Shapes, it returns Nothing rather than an empty list when the layer is missing.
    ''' </summary>
    Public Shared Function Selected_Shapes(ByVal Layer As TGIS_LayerVector) As List(Of Integer)
        Dim TransResList As New List(Of Integer)
        Dim j As Integer = 0
        If IsNothing(Layer) Then Return Nothing
        Dim s As TGIS_Shape = Layer.FindFirst(Layer.Extent)
        Do While Not s Is Nothing
            If s.IsSelected Then
                TransResList.Add(s.Uid)
            End If
            s = Layer.FindNext
        Loop
        Return TransResList
    End Function

    ''' <summary>
    ''' Returns the smallest argument by CompareTo, so Min(3, 1, 2) gives 1. A call with no
    ''' arguments throws ArgumentException, and on ties the earliest value wins, since only a
    ''' strictly smaller element replaces it.
    ''' </summary>
    Public Shared Function Min(Of T As IComparable(Of T))(ByVal ParamArray data As T()) As T
        If data.GetUpperBound(0) < 0 Then Throw New ArgumentException
        If data.GetUpperBound(0) = 0 Then Return data(0)
        Dim tmp As T = data(0)
        For i As Integer = 1 To data.GetUpperBound(0)
            If data(i).CompareTo(tmp) < 0 Then tmp = data(i)
        Next

        Return tmp
    End Function


    ''' <summary>
    ''' Walks the layers from LayerV.GetListofQuellenLayer(False) in order and returns the first
    ''' shape whose mapped TRANSP_ID column contains ID; layers where that mapping comes back empty
    ''' are skipped.
    ''' </summary>
    Public Overloads Shared Function FindTransponderID(ByVal ID As String) As TGIS_Shape
        Dim TransponderList As New List(Of String)
        TransponderList = LayerV.GetListofQuellenLayer(False)
        For Each LayerPath As String In TransponderList
            Dim idx As String = LayerV.LayerListe(LayerPath).GetFeldName("TRANSP_ID")
            If idx <> "" Then
                Dim lqv As TatukGIS.NDK.TGIS_LayerVector = DirectCast(Form1.GIS.Get(LayerPath), TatukGIS.NDK.TGIS_LayerVector)
                If Not IsNothing(lqv) Then
                    ' LIKE with % on both sides is a substring match, so ID 12 also finds 123 or
                    ' 512; single quotes in ID are doubled to keep the literal intact, so O'B
                    ' becomes O''B.
                    Dim FindExp As String = idx + " like '%" + Replace(ID, "'", "''") + "%'"
                    Dim s As TGIS_Shape = lqv.FindFirst(lqv.Extent, FindExp)
                    If Not IsNothing(s) Then
                        Return s
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the first shape in LayerName whose mapped UID column equals UID exactly, or Nothing
    ''' when the layer or a match is missing.
    ''' </summary>
    Public Overloads Shared Function FindQuelle(ByVal UID As String, ByVal LayerName As String) As TGIS_Shape
        Dim lqv As TatukGIS.NDK.TGIS_LayerVector = DirectCast(Form1.GIS.Get(LayerName), TatukGIS.NDK.TGIS_LayerVector)
        If Not IsNothing(lqv) Then
            Dim de As String = LayerV.LayerListe(LayerName).GetFeldName("UID")
            Dim fe As String = de + " = '" + Replace(UID, "'", "''") + "'"
            Dim s As TGIS_Shape = lqv.FindFirst(lqv.Extent, fe)
            If Not IsNothing(s) Then Return s
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the shape's value in its layer's mapped SPECT_ID column; any exception during the
    ''' lookup or the read yields an empty string instead.
    ''' </summary>
    Public Shared Function FindQuelle_SpektrenID(ByVal shp As TGIS_Shape) As String
        Dim erg As String
        Try
            Dim de As String = LayerV.LayerListe(shp.Layer.Name).GetFeldName("SPECT_ID")
            erg = shp.GetField(de)
        Catch ex As Exception
            erg = ""
        End Try

        Return erg
    End Function

    ''' <summary>
    ''' Copies the spectrum, RSpektren and directivity records referenced by the shapes of LayerName
    ''' from a chosen MKS archive into the project databases Spek_dB, RSpek_dB and RWirk_dB.
    ''' </summary>
    Public Shared Sub ImportMissing_dBase_Links(ByVal LayerName As String)
        'MAPANDGIS Project OPEN
        Dim OD As New OpenFileDialog
        OD.Title = "Import from MAPANDGIS Project"
        OD.Filter = "MAPANDGIS (.MKS)|*.MKS"
        OD.FileName = ""
        OD.ShowDialog()
        ' Nothing happens unless the chosen file exists.
        If File.Exists(OD.FileName) Then
            Dim FI As New FileInfo(OD.FileName)
            Dim fz As New ICSharpCode.SharpZipLib.Zip.FastZip
            Dim Temp_Pfad As String = FI.DirectoryName + "\Temp"
            ' Strips the extension by text replacement, so Projekt.MKS gives Projekt; this base
            ' name prefixes the XML files read after extraction.
            Dim Fname As String = Replace(FI.Name, FI.Extension, "")
            If Not Directory.Exists(Temp_Pfad) Then Directory.CreateDirectory(Temp_Pfad)
            Dim lqv As TatukGIS.NDK.TGIS_LayerVector = DirectCast(Form1.GIS.Get(LayerName), TatukGIS.NDK.TGIS_LayerVector)
            ' The layer must exist, be registered in LayerV.LayerListe and be a source layer;
            ' otherwise nothing is imported.
            If Not IsNothing(lqv) And LayerV.LayerListe.ContainsKey(LayerName) Then
                If LayerV.LayerListe(LayerName).Get_ist_QuellenLayer Then
                    ' The archive is extracted into the project temp folder, not the Temp folder
                    ' created above, and the XML files are read from there.
                    fz.ExtractZip(OD.FileName, ProjSetup.General.PathToTempFolder, "")
                    ' VB Select Case does not fall through. The empty cases Punktquelle,
                    ' Linienquelle, Flächenquelle and SenkrechteFlächenquelle continue to the
                    ' import, while Strasse, Parkplatz, Schiene and any other kind leave the
                    ' method after extraction.
                    Select Case LayerV.LayerListe(LayerName).Objektart
                        Case Objektarten.Punktquelle
                        Case Objektarten.Linienquelle
                        Case Objektarten.Flächenquelle
                        Case Objektarten.SenkrechteFlächenquelle
                        Case Objektarten.Strasse
                            Exit Sub
                        Case Objektarten.Parkplatz
                            Exit Sub
                        Case Objektarten.Schiene
                            Exit Sub
                        Case Else
                            Exit Sub
                    End Select

                    Dim SL As New SpekternClass.SpektrenListe
                    SL.LoadXML(ProjSetup.General.PathToTempFolder + "\" + Fname + "_Spektren_dB.XML")
                    Dim RSL As New RSpekternClass.RSpektrenListe
                    RSL.LoadXML(ProjSetup.General.PathToTempFolder + "\" + Fname + "_RSpektren_dB.XML")
                    Dim RwL As New RichtWirkungClass.RWirkungListe
                    RwL.LoadXML(ProjSetup.General.PathToTempFolder + "\" + Fname + "_RWirkung_dB.XML")
                    ' Each name is the column this layer uses for that record type; when a name
                    ' comes back empty, that record type is skipped for every shape.
                    Dim RW_ID As String = LayerV.LayerListe(LayerName).GetFeldName("Directivity")
                    Dim r As String = LayerV.LayerListe(LayerName).GetFeldName("R_ID")
                    Dim S_ID As String = LayerV.LayerListe(LayerName).GetFeldName("SPECT_ID")
                    Dim lShp As TGIS_Shape = lqv.FindFirst(lqv.Extent)
                    Do While Not lShp Is Nothing
                        ' The three record types are handled independently per shape. Once an ID
                        ' has been added, later shapes with the same ID find it in the project
                        ' database, so each missing ID is copied only once.
                        If S_ID <> "" Then
                            Dim sid As String = lShp.GetField(S_ID)
                            ' A record is copied only when its ID is missing from the project
                            ' database, so existing entries are never
                            ' overwritten.
                            If IsNothing(Spek_dB.FindSpektrumByID(sid)) Then
                                Dim S As SpekternClass.Spektrum = SL.FindSpektrumByID(sid)
                                If Not IsNothing(S) Then
                                    ' The new spectrum takes the imported comment, the shape's ID,
                                    ' the eight band levels and the measurement conditions; the
                                    ' remaining constructor arguments get fixed empty and zero
                                    ' values.
                                    Dim ms As New SpekternClass.Spektrum(S.Kommentar, sid, S.S63, S.S125, S.S250, S.S500, S.S1000, S.S2000, S.S4000, S.S8000, "", 0, 0, 0, S.Messbedingungen)
                                    Spek_dB.AddSpektrum(ms)
                                End If
                            End If
                        End If

                        If r <> "" Then
                            Dim rspekID As String = lShp.GetField(r)
                            If IsNothing(RSpek_dB.FindSpektrumByID(rspekID)) Then
                                Dim rs As RSpekternClass.RSpektrum = RSL.FindSpektrumByID(rspekID)
                                If Not IsNothing(rs) Then
                                    Dim mrs As New RSpekternClass.RSpektrum(rs.Kommentar, rspekID, rs.S63, rs.S125, rs.S250, rs.S500, rs.S1000, rs.S2000, rs.S4000, rs.S8000, rs.Ges, rs.Messbedingungen)
                                    RSpek_dB.AddSpektrum(mrs)
                                End If
                            End If
                        End If

                        If RW_ID <> "" Then
                            Dim RWirk As String = lShp.GetField(RW_ID)
                            If IsNothing(RWirk_dB.FindRichtwirkungByID(RWirk)) Then
                                Dim rw As RichtWirkungClass.RWirkung = RwL.FindRichtwirkungByID(RWirk)
                                If Not IsNothing(rw) Then
                                    ' The twelve directivity values, D30 to D360 in 30-degree
                                    ' steps, are copied as they are.
                                    Dim mrw As New RichtWirkungClass.RWirkung(rw.Kommentar, RWirk, rw.D30, rw.D60, rw.D90, rw.D120, rw.D150, rw.D180, rw.D210, rw.D240, rw.D270, rw.D300, rw.D330, rw.D360)
                                    RWirk_dB.AddSpektrum(mrw)
                                End If
                            End If
                        End If
                        lShp = lqv.FindNext
                    Loop
                End If
            End If

        End If
    End Sub
End Class
