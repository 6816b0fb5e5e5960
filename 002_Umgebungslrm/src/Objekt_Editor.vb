' Shows one shape from a shapefile layer for editing, and InitObjekt must be called before the
' form is used. InitObjekt finds the shape by UID, stores its geometry as WKT, and fills the grid
' with editable mapped fields followed by grayed read-only fields. Save_Changes first records an
' undo entry, then writes the grid values back through the layer's alias-to-field mapping. The
' Cancel button and Escape rebuild the geometry from the WKT snapshot, and IsCancel records which
' way the form was closed.
Imports TatukGIS.NDK
Public Class Objekt_Editor
    Dim AShapeUID As Integer
    Dim ALayerName As String
    Dim aShp As TGIS_Shape
    ''' <summary>
    ''' WKT snapshot taken in InitObjekt before any geometry editing; cancel restores from it and
    ''' Save_Changes stores it in the undo entry.
    ''' </summary>
    Public Undo_Geometrie As String = ""
    ''' <summary>
    ''' Set to False by Save_Changes and to True by both cancel paths, so it can be read after the
    ''' form has closed.
    ''' </summary>
    Public IsCancel As Boolean = False

    Public Sub InitObjekt(ByVal shpUID As Integer, ByVal LayerName As String, ByVal ObjArt As Objektarten)

        'lade Layer 
        Dim aLayer As New TGIS_LayerSHP
        Dim aUtils As New TGIS_Utils

        AShapeUID = shpUID
        ALayerName = LayerName
        ' Cleared first so that when any lookup below fails, the geometry button and the cancel
        ' paths find no shape and do nothing.
        aShp = Nothing
        Me.Label40.Text = ""
        If LayerV.LayerListe.ContainsKey(LayerName) Then
            aLayer = Form1.GIS.Get(LayerName)
            If IsNothing(aLayer) Then Exit Sub
            ' Only TGIS_LayerSHP layers fill the form; for any other type the grid and picture are
            ' not rebuilt.
            If aLayer.GetType.Name = "TGIS_LayerSHP" Then
                'hole sich das aktive Objekt
                Dim ashape As TGIS_Shape = aLayer.GetShape(shpUID)
                If IsNothing(ashape) Then Exit Sub
                aShp = ashape
                Undo_Geometrie = ashape.ExportToWKT
                'trage alle beschreibenden Felder ein 

                PictureBox1.Image = Form1.ImageList2.Images(Int(LayerV.LayerListe(LayerName).Objektart))
                Label1.Text = LayerName
                DataGridView1.Rows.Clear()
                ' Each entry is an alias name; GetFeldName maps it to the shape's real field, and
                ' the row holds the alias in column 0 and the field value in column 1.
                Dim Feldliste() As String = LayerV.LayerListe(LayerName).GetBelegteFelder
                For Each alias_name As String In Feldliste ' For All Geography Table
                    Dim aFeldwert As Object = ashape.GetField(LayerV.LayerListe(LayerName).GetFeldName(alias_name))
                    DataGridView1.Rows.Add(alias_name, aFeldwert)
                Next
                'Read-Only Felder werden ausgegraut dargestellt und eingetragen 
                Dim ReadOnlyFeldliste() As String = LayerV.LayerListe(LayerName).GetVerfügbareFelder
                For Each AV_Name As String In ReadOnlyFeldliste ' For All Geography Table
                    ' Entries equal to "<-" get no row.
                    If AV_Name = "<-" Then Continue For
                    Dim aRwert As Object = ashape.GetField(LayerV.LayerListe(LayerName).GetFeldName(AV_Name))
                    ' Rows.Add returns the new row's index, which is used to lock and gray both of
                    ' its cells.
                    Dim x As Integer = DataGridView1.Rows.Add(AV_Name, aRwert)
                    DataGridView1.Rows(x).Cells(0).ReadOnly = True
                    DataGridView1.Rows(x).Cells(0).Style.BackColor = Color.LightGray
                    DataGridView1.Rows(x).Cells(1).ReadOnly = True
                    DataGridView1.Rows(x).Cells(1).Style.BackColor = Color.LightGray
                Next
                'Info wenn das Objekt Multi Polygone enthält !
                If ashape.GetNumParts > 1 Then
                    If Sprache = Sprachen.english Then
                        Me.Label40.Text = "MultiPart Poylgons are not allowed in the calculation!"
                    Else
                        Me.Label40.Text = "Achtung: MultiPart Polygone werden in der Berechnung nicht unterstützt!"
                    End If
                Else
                    Me.Label40.Text = ""
                End If
            End If
        End If
    End Sub

    Private Sub DataGridView1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellEnter
        Dim s As String = ""
        ' Entering any cell shows the attribute text for the row's alias; an alias that maps to an
        ' empty field name also gets the "not assigned" note.
        s = LayerV.LayerListe(ALayerName).GetAttribut(DataGridView1.Rows(e.RowIndex).Cells(0).Value)
        Me.TextBox1.Text = s
        If LayerV.LayerListe(ALayerName).GetFeldName(DataGridView1.Rows(e.RowIndex).Cells(0).Value) = "" Then
            Me.TextBox1.Text &= vbNewLine & "Key ist nicht zugeordnet!"
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsNothing(aShp) Then Exit Sub
        ' The geometry editor receives the same shape object, so its changes act on aShp directly
        ' and only the WKT snapshot can revert them.
        Geometrie_Editor.InitGeometrie(aShp)
        Geometrie_Editor.ShowDialog()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Save_Changes()
    End Sub

    Public Sub Save_Changes()
        'Orginal Shape laden und die Änderungen dort eintragen 
        Dim aUtils As New TGIS_Utils
        ' The shape is fetched again by its stored UID instead of reusing aShp.
        If Form1.GIS.Get(ALayerName).GetType.Name = "TGIS_LayerSHP" Then
            Dim aLayer As New TGIS_LayerSHP
            aLayer = Form1.GIS.Get(ALayerName)
            If Not IsNothing(aLayer) Then
                Dim s As String = ""
                Dim ashape As TGIS_Shape = aLayer.GetShape(AShapeUID)
                If Not IsNothing(ashape) Then
                    ' The undo entry is added before any field is written; it holds a copy of the
                    ' shape as it is now, including geometry edits, plus the WKT from before
                    ' editing.
                    Dim UndoItem As New UndoItem
                    UndoItem.UndoArt = enmUndoArt.dBFields_Geometrie

                    UndoItem.shpUID = AShapeUID
                    UndoItem.LayerName = ALayerName
                    UndoItem.Shape = ashape.CreateCopy
                    UndoItem.ShapeWTK = Undo_Geometrie
                    Form1.Undo.AddUndo = UndoItem

                    ashape = ashape.MakeEditable
                    ' Every grid row is written back, read-only rows included, whenever its alias
                    ' maps to a field. For example, an alias mapped to "NAME" becomes
                    ' SetField("NAME", cell value), while an alias mapped to "" is skipped.
                    For Each Zeile As DataGridViewRow In DataGridView1.Rows
                        s = LayerV.LayerListe(ALayerName).GetFeldName(Zeile.Cells(0).Value)
                        If s <> "" Then
                            Try
                                ashape.SetField(s, Zeile.Cells(1).Value)
                            Catch ex As Exception
                                ' A failed write shows the error, and the loop continues with the
                                ' next row.
                                MsgBox(ex.Message, MsgBoxStyle.Critical)
                            End Try
                        End If
                    Next
                    ' Refreshes the info display for the shape that was just saved.
                    Form1.SetInfo(ashape.Layer.Name, ashape.Uid)
                End If
            End If
        End If
        ' Reached even when the layer or shape could not be found, so the form always closes as a
        ' save.
        IsCancel = False
        Me.Close()
    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The geometry, if a shape was loaded, is cleared and rebuilt from the snapshot, then passed
        ' through Topo.FixShape. Attribute values are not touched because only Save writes them.
        If Not IsNothing(aShp) Then
            aShp = aShp.MakeEditable
            aShp.Reset()
            aShp.ImportFromWKT(Undo_Geometrie)
            Dim Topo As New TGIS_Topology
            aShp = Topo.FixShape(aShp)
        End If
        ' Attribute edits in the grid are discarded simply by closing without Save_Changes.
        IsCancel = True
        Me.Close()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' If the shape has linked picture paths they are shown in the viewer; otherwise a notice
        ' is given in the current language.
        Dim Pics As List(Of String) = Form1.CreatePicPaths(AShapeUID, ALayerName)
        If Pics.Count > 0 Then
            Funktionen.ShowPicForm(Pics.ToArray)
        Else
            If Sprache = Sprachen.deutsch Then
                Form1.Notify("Keine Bilder gefunden!")
            Else
                Form1.Notify("No Picture(s) found!")
            End If
        End If
    End Sub


    Private Sub Objekt_Editor_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        ' Escape repeats the Cancel button's geometry restore and close.
        If e.KeyCode = Keys.Escape Then
            If Not IsNothing(aShp) Then
                aShp = aShp.MakeEditable
                aShp.Reset()
                aShp.ImportFromWKT(Undo_Geometrie)
                Dim Topo As New TGIS_Topology
                aShp = Topo.FixShape(aShp)
            End If
            IsCancel = True
            Me.Close()
        End If
        ' Enter saves exactly as Button2 does; the two key checks are independent.
        If e.KeyCode = Keys.Enter Then
            Save_Changes()
        End If
    End Sub

    Private Sub Objekt_Editor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Only the German setting replaces these button texts, so any other language keeps the
        ' designer texts.
        If Sprache = Sprachen.deutsch Then
            Button1.Text = "Edit Geometrie"
            Button3.Text = "Abbrechen"
        End If
    End Sub
End Class
