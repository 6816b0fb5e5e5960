' Imports tabular point data into a module-type vector layer through a grid. Init builds a
' DataTable with X and Y columns plus one column per live layer field and binds it to
' DataGridView1. PasteData fills that grid from tab-separated clipboard text, starting at the
' current cell. Button1_Click then turns each grid row into a point shape, copying the columns
' named by the layer's ID, NAME, ANGLE, MOD_PATH, Picture and STATUS entries into the shape's
' fields. Init must run before pasting or importing, because the grid has no columns until then.
Imports TatukGIS.NDK

Public Class Modul_Import

    Private _tabelle As DataTable
    ''' <summary>
    ''' Counts cells whose value the bound table rejected during the current paste; PasteData resets
    ''' it at the start of each paste.
    ''' </summary>
    Private Tabelle_Fehler As Integer = 0
    ''' <summary>
    ''' Set to True only while PasteData is running.
    ''' </summary>
    Private Flag_Paste_Tabelle As Boolean

    Private Sub Modul_Import_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' Returns False only when the active layer is a vector layer but not a module layer. If the
    ''' active layer is missing or not vector, it returns True without building a table.
    ''' </summary>
    Public Function Init() As Boolean
        Dim layer As TGIS_LayerVector
        layer = TryCast(Form1.GIS.Get(Form1.ALayerName), TGIS_LayerVector)
        If Not IsNothing(layer) Then
            Dim Objektart As Objektarten = LayerV.LayerListe(Form1.ALayerName).Objektart
            If Objektart = Objektarten.Modul Then
                Dim Anzahl_Felder As Integer = 0
                _tabelle = New DataTable()
                DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText 'Beim Copy werden die Headertexte mit copiert
                DataGridView1.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
                DataGridView1.AllowUserToAddRows = False
                ' Indexed by field position, so deleted fields leave a Nothing entry that the
                ' column loop below skips.
                Dim Feldname(layer.Fields.Count - 1) As String


                For i As Integer = 0 To layer.Fields.Count - 1
                    If layer.FieldInfo(i).Deleted = False Then
                        Feldname(i) = layer.FieldInfo(i).NewName
                        Anzahl_Felder = Anzahl_Felder + 1
                    End If
                Next
                'Leerzeilen anfügen und Tabellentyp definieren
                Dim t As New HighSpeedTimeGauge
                t.Start()
                Dim Wert As New Object
                Dim rowCellC(Anzahl_Felder - 1)
                Dim z As Integer = 0
                ' X and Y come first and are typed Double, so any pasted value must convert to a
                ' number.
                _tabelle.Columns.Add("X", GetType(Double))
                _tabelle.Columns.Add("Y", GetType(Double))
                For i As Integer = 0 To layer.Fields.Count - 1
                    If layer.FieldInfo(i).Deleted Then Continue For
                    ' Field types other than the five listed get no column, and Button1_Click can
                    ' only copy fields that have a column here.
                    Select Case layer.FieldInfo(i).FieldType
                        Case TatukGIS.NDK.TGIS_FieldType.Boolean
                            _tabelle.Columns.Add(Feldname(i), GetType(Boolean))
                        Case TatukGIS.NDK.TGIS_FieldType.Date
                            _tabelle.Columns.Add(Feldname(i), GetType(Date))
                        Case TatukGIS.NDK.TGIS_FieldType.Float
                            _tabelle.Columns.Add(Feldname(i), GetType(Double))
                        Case TatukGIS.NDK.TGIS_FieldType.Number
                            _tabelle.Columns.Add(Feldname(i), GetType(Double))
                        Case TatukGIS.NDK.TGIS_FieldType.String
                            _tabelle.Columns.Add(Feldname(i), GetType(String))
                    End Select
                Next i
                ' With z starting at 0 this adds 101 empty rows. Because AllowUserToAddRows is
                ' False, the grid stays at that size, and pasted lines beyond it are dropped.
                For z = z To 100
                    _tabelle.Rows.Add(_tabelle.NewRow)
                Next
                DataGridView1.DataSource = _tabelle
                DataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableWithoutHeaderText 'Beim Copy werden die Headertexte ausgeschlossen
                t.Stop()
            Else
                MsgBox("Bitte wählen Sie einen Modul-Layer aus", MsgBoxStyle.Information)
                Return False
            End If
        End If


        Return True
    End Function

    ''' <summary>
    ''' Both Insert and Ctrl+V paste into the grid at the current cell.
    ''' </summary>
    Private Sub DataGridView1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DataGridView1.KeyDown
        If e.KeyCode = Keys.Insert Then
            PasteData(DataGridView1)
        End If
        If e.Control And e.KeyCode = Keys.V Then
            PasteData(DataGridView1)
        End If
    End Sub

    Sub PasteData(ByRef dgv As DataGridView)

        Tabelle_Fehler = 0
        Flag_Paste_Tabelle = True

        Dim ClipboardContent As String = Clipboard.GetText.TrimEnd 'ClipboardContent: all that is stored in the clipboard
        Dim sLines() As String '-> array of strings (holds every line of the clipboard content)
        Dim sCells() As String
        Dim clnIndex As Integer
        Dim rwIndex As Integer
        Dim sLine As Integer
        Dim currCell As Integer
        Dim nCell As Integer
        Dim MissingRows As Integer
        Dim index As Integer
        Dim TextValue As String
        ' Lines are split first and then cells by tab. The TrimStart applied to each cell later
        ' strips leading line-break characters left over from the split.
        sLines = ClipboardContent.Split(New Char() {Environment.NewLine}) 'Splits the content in lines

        'Find out in which Cell of the datagrid we have to start
        rwIndex = dgv.CurrentCellAddress.Y
        clnIndex = dgv.CurrentCellAddress.X
        ' Without a current cell there is no anchor, so nothing is pasted.
        If rwIndex = -1 Or clnIndex = -1 Then
            Exit Sub
        End If

        ' nCell walks across columns and currCell walks down rows, starting at the current cell.
        nCell = clnIndex
        currCell = rwIndex

        'ensure that there are enough rows
        sLine = sLines.Length
        If sLine > (dgv.Rows.Count - rwIndex) Then
            MissingRows = sLine - (dgv.Rows.Count - rwIndex)
            For index = 0 To MissingRows - 1
            Next
        End If

        For Each S As String In sLines
            ' Blank lines are skipped and do not advance to the next grid row.
            If S = "" Then
                Continue For
            Else
                sCells = S.Split(New Char() {vbTab})
            End If

            nCell = clnIndex

            ' sLine is reused here as the cell index within the current line.
            For sLine = 0 To sCells.Length - 1

                ' Cells past the last grid column are dropped for this line.
                If nCell > dgv.ColumnCount - 1 Then
                    Exit For
                End If
                ' Lines beyond the last grid row are dropped; the error count is still shown
                ' and Flag_Paste_Tabelle is still cleared afterwards.
                If currCell > dgv.Rows.Count - 1 Then
                    Exit For
                End If

                Dim Row As DataGridViewCell = dgv.Item(nCell, currCell)
                Try
                    If sCells(sLine).TrimStart() <> "" Then
                        ' Decimal commas are turned into dots because Val only reads a dot. For
                        ' example, "3,75" becomes "3.75" and is stored as 3.75.
                        TextValue = sCells(sLine).TrimStart().Replace(",", ".")
                        If IsNumeric(TextValue) Then
                            Row.Value = Val(TextValue) 'TEXTVALUE.datatype must match the column type (dgv.datasource = DT)
                        Else
                            ' Non-numeric text is never written into a UID column. In other
                            ' columns, the bound table converts the text to the column type.
                            If dgv.Item(nCell, currCell).OwningColumn.Name <> "UID" Then
                                Row.Value = sCells(sLine).TrimStart 'Automatic Conversion
                            End If
                        End If
                    End If
                Catch ex As Exception
                    Tabelle_Fehler = Tabelle_Fehler + 1 'unprecise error. Happens in datecol and integercol too
                End Try
                Row = Nothing

                nCell = nCell + 1 'by adding +1 to nCell we assure cells stay In same row

            Next
            currCell = currCell + 1

        Next

        If Tabelle_Fehler > 0 Then
            MsgBox(Tabelle_Fehler & " Paste-Error(s) occured.", MsgBoxStyle.Critical)
        End If

        Flag_Paste_Tabelle = False

    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Close()
    End Sub

    ''' <summary>
    ''' Each grid row becomes one point shape in the active module layer. The map is updated and the
    ''' form closes even when the layer check fails.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Import Quellstärken
        Dim layer As TGIS_LayerVector
        layer = TryCast(Form1.GIS.Get(Form1.ALayerName), TGIS_LayerVector)
        If Not IsNothing(layer) Then
            Dim Objektart As Objektarten = LayerV.LayerListe(Form1.ALayerName).Objektart
            If Objektart = Objektarten.Modul Then
                ' These entries hold layer field names. Each non-empty name is used both as the
                ' shape field and as the grid column to read, so a matching column must exist from
                ' Init.
                Dim UID As String = LayerV.LayerListe(Form1.ALayerName)("ID")
                Dim NAME As String = LayerV.LayerListe(Form1.ALayerName)("NAME")
                Dim Winkel As String = LayerV.LayerListe(Form1.ALayerName)("ANGLE")
                Dim Modelpath As String = LayerV.LayerListe(Form1.ALayerName)("MOD_PATH")
                Dim Bild As String = LayerV.LayerListe(Form1.ALayerName)("Picture")
                Dim Status As String = LayerV.LayerListe(Form1.ALayerName)("STATUS")

                For i As Integer = 0 To DataGridView1.Rows.Count - 1
                    Dim x As Double = 0.0
                    Dim y As Double = 0.0
                    ' Empty cells arrive as DBNull and are left at 0.0.
                    If Not IsDBNull(DataGridView1.Rows.Item(i).Cells("X").Value) Then
                        x = Val(DataGridView1.Rows.Item(i).Cells("X").Value)
                    End If
                    If Not IsDBNull(DataGridView1.Rows.Item(i).Cells("Y").Value) Then
                        y = Val(DataGridView1.Rows.Item(i).Cells("Y").Value)
                    End If

                    ' A row is imported only when both coordinates are nonzero. For example, X=0
                    ' and Y=5 is skipped, and so are the empty padding rows.
                    If Not x = 0.0 And Not y = 0.0 Then
                        ' The shape is built as a single part holding one XY point.
                        Dim shp As TGIS_Shape = layer.CreateShape(TGIS_ShapeType.Point, TGIS_DimensionType.XY)
                        shp.Reset()
                        shp.AddPart()
                        shp.AddPoint(New TGIS_Point(x, y))
                        If Not UID = "" Then
                            shp.SetField(UID, DataGridView1.Rows.Item(i).Cells(UID).Value)
                        End If
                        If Not NAME = "" Then
                            shp.SetField(NAME, DataGridView1.Rows.Item(i).Cells(NAME).Value)
                        End If
                        If Not Winkel = "" Then
                            shp.SetField(Winkel, DataGridView1.Rows.Item(i).Cells(Winkel).Value)
                        End If
                        If Not Modelpath = "" Then
                            shp.SetField(Modelpath, DataGridView1.Rows.Item(i).Cells(Modelpath).Value)
                        End If
                        If Not Bild = "" Then
                            shp.SetField(Bild, DataGridView1.Rows.Item(i).Cells(Bild).Value)
                        End If
                        If Not Status = "" Then
                            shp.SetField(Status, DataGridView1.Rows.Item(i).Cells(Status).Value)
                        End If
                    End If
                Next
            End If
        End If

        Form1.GIS.Update()
        Close()

    End Sub

End Class
