''' <summary>
''' Reads two semicolon-separated CSV files, picked through double-clickable text boxes, and turns
''' their rows into point and line shapes on GIS layers. Button1 can create the point and line
''' layers first, then calls ImportBandanlagen. ImportBandanlagen loads spectra from the second file
''' into Module1.Spek_dB, skipping IDs already there, and then reads the geometry file, making
''' shapes only for spectrum IDs the database can resolve. Each shape gets a name, a group from
''' Check_Group, a Z1_Rel value taken from the spectrum, and a fresh GUID; lines also get their
''' rounded length. Messages go to TextBox4 and progress to ToolStripProgressBar1, and at the end
''' every shape on both layers is passed to Form1.Show_Edit_Window.
''' </summary>
Public Class Imoprt_Bandanlagen

    ''' <summary>
    ''' The box is cleared before the dialog opens, so cancelling the dialog leaves the box empty
    ''' rather than keeping the old path.
    ''' </summary>
    Private Sub TextBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDoubleClick
        TextBox1.Text = ""
        SetTextboxPath(sender)
    End Sub

    ''' <summary>
    ''' The parameter is typed Object, so the Text assignment below is late-bound and works for any
    ''' control passed in with a settable text property.
    ''' </summary>
    Public Sub SetTextboxPath(ByVal TextBoox As Object)
        Dim FFF As New OpenFileDialog

        ' The results folder is offered as the starting directory only when a project name is set;
        ' otherwise the dialog uses its default location.
        If Not IsNothing(ProjSetup.General.ProjectName) Then
            FFF.InitialDirectory = ProjSetup.General.PathToResultsFolder
        End If

        FFF.Filter = "(.csv)|*.csv"
        FFF.FilterIndex = 1
        If FFF.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBoox.text = FFF.FileName
        End If
    End Sub

    ''' <summary>
    ''' Layers are created before the import starts. If the line layer succeeds and the point layer
    ''' then fails, the handler stops, but the line layer it already created stays in place.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        ' An empty name turns that source type off: no layer is created here, and
        ' ImportBandanlagen then skips every shape of that type.
        Dim Linienquellen_LayerName As String = TextBox2.Text
        Dim Punktquellen_LayerName As String = TextBox3.Text

        'Linienquellen Layer erzeugen.
        If Linienquellen_LayerName <> "" Then
            If Form1.CreateNewLayer(Linienquellen_LayerName, TatukGIS.NDK.TGIS_ShapeType.Arc, Objektarten.Linienquelle, LayerVerwaltung.dBFelder.Linienquelle, LayerVerwaltung.dBFelder.LinienquelleErg) = False Then
                MsgBox("Fehler beim Erstellen des Linienquellen-Layers", MsgBoxStyle.Critical)
                Exit Sub
            End If
        End If

        'Punktquellen Layer erzeugen.
        If Punktquellen_LayerName <> "" Then
            If Form1.CreateNewLayer(Punktquellen_LayerName, TatukGIS.NDK.TGIS_ShapeType.Point, Objektarten.Punktquelle, LayerVerwaltung.dBFelder.Punktquelle, LayerVerwaltung.dBFelder.PunktquelleErg) = False Then
                MsgBox("Fehler beim Erstellen des Punktquellen-Layers", MsgBoxStyle.Critical)
                Exit Sub
            End If
        End If

        ' TextBox1 holds the geometry file and TextBox5 the spectra file. The spectra file is read
        ' first even though it comes second in the argument list.
        ImportBandanlagen(TextBox1.Text, TextBox5.Text, Linienquellen_LayerName, Punktquellen_LayerName)
    End Sub

    ''' <summary>
    ''' Reads spectra first and geometry second, because the shapes need spectra that are already
    ''' loaded. Both files are opened before either loop runs, so a missing file aborts the whole
    ''' import before anything is added.
    ''' </summary>
    Public Sub ImportBandanlagen(ByVal Pfad As String, ByVal Pfad_Spektren As String, ByVal _LqLayerName As String, ByVal _PqLayerName As String)
        Dim Datenbasis As IO.StreamReader = Nothing
        Dim Datenbasis_Spektren As IO.StreamReader = Nothing
        Try
            Dim Trennzeichen() As Char = {";"c}

            Dim MyLayer_pq As TatukGIS.NDK.TGIS_LayerSHP
            Dim MyLayer_lq As TatukGIS.NDK.TGIS_LayerSHP

            Dim LayerV As TatukGIS.NDK.TGIS_LayerVector
            '--- Punktquellen Layer auswählen
            If _PqLayerName <> "" Then
                ' The layer variables are only assigned when a name was given. The shape-creation
                ' blocks below check the same layer name, so they never touch an unassigned layer.
                MyLayer_pq = Form1.GIS.Get(_PqLayerName)
            End If

            '--- Linienquellen Layer auswählen
            If _LqLayerName <> "" Then
                MyLayer_lq = Form1.GIS.Get(_LqLayerName)
            End If

            Datenbasis = New IO.StreamReader(Pfad)
            Datenbasis_Spektren = New IO.StreamReader(Pfad_Spektren)

            Dim ZeileDatensatz As String
            Dim ZeileDatensatz_Spektren As String
            Dim ZeilenArray() As String
            Dim ZeilenArray_Spektren() As String
            Dim ZeilenNr As Integer
            Dim ZeileAktuell As Double

            Dim x, y, xe, ye As Double
            Dim Linienquellen_NAME As String
            Dim Spektrum_ID_PQuelle As String
            Dim Spektrum_ID_LQuelle As String
            Dim Spektrum_ID_PQuelletlk As String
            Dim Z1_Quelle1 As Double
            Dim Z1_Quelle2 As Double
            Dim Z1_LQuelle As Double

            ZeilenNr = 0
            ToolStripProgressBar1.Value = 0

            '--- Import Spektren ---'
            Do
                ZeileDatensatz_Spektren = Datenbasis_Spektren.ReadLine()
                ' The first line read is treated as a header and ignored. Even an empty file
                ' (Nothing here) counts as this header, and the loop ends on the next read.
                If ZeilenNr = 0 Then
                    'Titelzeile überlesen.
                Else
                    If IsNothing(ZeileDatensatz_Spektren) Then Exit Do

                    ' Progress is each line's share of the file size, added up. Example: a
                    ' 50-character line in a 10,000-byte file adds 0.5 percent. Line terminators
                    ' are not counted, so the total stays a little under 100.
                    Dim pos_In_DBase As Double = (CDbl(ZeileDatensatz_Spektren.Length) / CDbl(Datenbasis_Spektren.BaseStream.Length)) * 100
                    ZeileAktuell = ZeileAktuell + pos_In_DBase
                    If ToolStripProgressBar1.Value <= 100 Then
                        ToolStripProgressBar1.Value = CInt(ZeileAktuell)
                    End If

                    ZeileDatensatz_Spektren = ZeileDatensatz_Spektren.Trim
                    ZeilenArray_Spektren = ZeileDatensatz_Spektren.Split(Trennzeichen)

                    ' Rows with an empty first column are skipped without a message.
                    If ZeilenArray_Spektren(0) <> "" Then

                        Dim Sis_ID As String = ZeilenArray_Spektren(0)

                        ' A result of -1 means the ID is unknown. Duplicate IDs, whether already
                        ' in the database or repeated in the file, keep the first entry and are
                        ' only reported in TextBox4.
                        If Module1.Spek_dB.FindSpektrumByID(Sis_ID, "s") = -1 Then
                            ' Commas become dots because Val only accepts a dot as the decimal
                            ' point. Val stops at the first character it cannot read, so a
                            ' non-numeric field gives 0. Column 8 is passed without that
                            ' replacement, columns 9–11 are not read, and column 12 is passed as a
                            ' string. Any row with fewer than 13 fields throws and ends up in the
                            ' outer Catch.
                            Module1.Spek_dB.AddSpektrum(New SpekternClass.Spektrum(Sis_ID, Sis_ID, Val(ZeilenArray_Spektren(1).Replace(",", ".")), _
                                                                                                   Val(ZeilenArray_Spektren(2).Replace(",", ".")), _
                                                                                                   Val(ZeilenArray_Spektren(3).Replace(",", ".")), _
                                                                                                   Val(ZeilenArray_Spektren(4).Replace(",", ".")), _
                                                                                                   Val(ZeilenArray_Spektren(5).Replace(",", ".")), _
                                                                                                   Val(ZeilenArray_Spektren(6).Replace(",", ".")), _
                                                                                                   Val(ZeilenArray_Spektren(7).Replace(",", ".")), _
                                                                                                   Val(ZeilenArray_Spektren(8)), _
                                                                                                   "", _
                                                                                                   0, 0, 0, ZeilenArray_Spektren(12).Replace(",", ".")))


                        Else
                            TextBox4.Text = TextBox4.Text & "Spektrum mit der ID: " & Sis_ID & " ist bereits vorhanden!" & vbNewLine
                        End If
                    End If

                End If
                ZeilenNr = ZeilenNr + 1
            Loop

            ' Runs after every spectrum is added and before the geometry loop, which reads values
            ' through GetMessbedingungFromHashlist.
            Module1.Spek_dB.InitHashList()
            ''----------------------------------------------------------------------------------------------------------------------------------------------------------------------'

            '--- Import Daten aus Texdate ---'
            ZeilenNr = 0
            ' Only the accumulator is reset, so this loop's progress is measured against the
            ' geometry file alone.
            ZeileAktuell = 0

            Do
                ZeileDatensatz = Datenbasis.ReadLine()
                If ZeilenNr = 0 Then
                    'Titelzeile überlesen.
                Else
                    If IsNothing(ZeileDatensatz) Then Exit Do

                    Dim pos_In_DBase As Double = (CDbl(ZeileDatensatz.Length) / CDbl(Datenbasis.BaseStream.Length)) * 100
                    ZeileAktuell += pos_In_DBase
                    If ToolStripProgressBar1.Value <= 100 Then
                        ToolStripProgressBar1.Value = CInt(ZeileAktuell)
                        ' Lets the form repaint during the longer geometry loop. The spectra loop
                        ' has no such call.
                        Application.DoEvents()
                    End If

                    ZeileDatensatz = ZeileDatensatz.Trim
                    ZeilenArray = ZeileDatensatz.Split(Trennzeichen)

                    ' Column layout: 0 name, 1 line spectrum ID, 2–3 start point, 4 start-point
                    ' spectrum ID, 5–6 end point, 7 optional end-point spectrum ID. At least seven
                    ' fields are required, or the row throws.
                    Linienquellen_NAME = ZeilenArray(0)
                    Spektrum_ID_LQuelle = ZeilenArray(1)
                    x = Val(ZeilenArray(2).Replace(",", "."))
                    y = Val(ZeilenArray(3).Replace(",", "."))
                    Spektrum_ID_PQuelle = ZeilenArray(4)
                    xe = Val(ZeilenArray(5).Replace(",", "."))
                    ye = Val(ZeilenArray(6).Replace(",", "."))

                    ' Column 7 is optional. A shorter row simply creates no end point.
                    If ZeilenArray.Length >= 8 Then
                        Spektrum_ID_PQuelletlk = ""
                        Spektrum_ID_PQuelletlk = ZeilenArray(7)
                    Else
                        Spektrum_ID_PQuelletlk = ""
                    End If


                    Z1_Quelle1 = 0
                    Z1_Quelle2 = 0
                    Z1_LQuelle = 0

                    ' A point is created only when the ID is filled in, the point layer name is
                    ' set, and the spectrum exists. Example row "BD1;S1;100,5;200;P1;300;400;P2"
                    ' gives P1 at (100.5, 200), P2 at (300, 400), and line S1 between them.
                    If Not Spektrum_ID_PQuelle = "" And Not _PqLayerName = "" Then
                        If Spek_dB.FindSpektrumByID(Spektrum_ID_PQuelle, "s") = -1 Then
                            TextBox4.Text = TextBox4.Text & Spektrum_ID_PQuelle & " nicht gefunden!" & vbNewLine
                        Else
                            ' Z1_Rel comes from the spectrum's hashlist value passed through Val,
                            ' so a non-numeric value is stored as 0.
                            Z1_Quelle1 = Val(Spek_dB.GetMessbedingungFromHashlist(Spektrum_ID_PQuelle))
                            Dim MyPoint_pq = MyLayer_pq.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Point, 1)
                            ' Lock and Unlock bracket all geometry and field edits of the new
                            ' shape.
                            MyPoint_pq.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                            MyPoint_pq.AddPart()
                            MyPoint_pq.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(x, y, 0, 0))
                            MyPoint_pq.SetField("NR", Spektrum_ID_PQuelle)
                            MyPoint_pq.SetField("NAME", Linienquellen_NAME)
                            ' The group comes from the spectrum ID's prefix, not from the name
                            ' column.
                            MyPoint_pq.SetField("Group", Check_Group(Spektrum_ID_PQuelle))
                            MyPoint_pq.SetField("Z1_Rel", Z1_Quelle1)
                            MyPoint_pq.SetField("SPECT_ID", Spektrum_ID_PQuelle)
                            ' A new GUID is made for each shape, so importing the same file twice
                            ' creates distinct shapes rather than matching the earlier ones.
                            MyPoint_pq.SetField("UID", System.Guid.NewGuid.ToString)
                            MyPoint_pq.Unlock()
                        End If

                    End If

                    If Not Spektrum_ID_PQuelletlk = "" And Not _PqLayerName = "" Then
                        If Spek_dB.FindSpektrumByID(Spektrum_ID_PQuelletlk, "s") = -1 Then
                            TextBox4.Text = TextBox4.Text & Spektrum_ID_PQuelletlk & " nicht gefunden!" & vbNewLine
                        Else
                            ' The second point uses the end coordinates (columns 5–6), while the
                            ' first point uses the start.
                            Z1_Quelle2 = Val(Spek_dB.GetMessbedingungFromHashlist(Spektrum_ID_PQuelletlk))
                            Dim MyPoint2_pq = MyLayer_pq.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Point, 1)
                            MyPoint2_pq.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                            MyPoint2_pq.AddPart()
                            MyPoint2_pq.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(xe, ye, 0, 0))
                            MyPoint2_pq.SetField("NR", Spektrum_ID_PQuelletlk)
                            MyPoint2_pq.SetField("NAME", Linienquellen_NAME)
                            MyPoint2_pq.SetField("Group", Check_Group(Spektrum_ID_PQuelletlk))
                            MyPoint2_pq.SetField("Z1_Rel", Z1_Quelle2)
                            MyPoint2_pq.SetField("SPECT_ID", Spektrum_ID_PQuelletlk)
                            MyPoint2_pq.SetField("UID", System.Guid.NewGuid.ToString)
                            MyPoint2_pq.Unlock()
                        End If

                    End If

                    If Not Spektrum_ID_LQuelle = "" And Not _LqLayerName = "" Then
                        If Spek_dB.FindSpektrumByID(Spektrum_ID_LQuelle, "s") = -1 Then
                            TextBox4.Text = TextBox4.Text & Spektrum_ID_LQuelle & " nicht gefunden!" & vbNewLine
                        Else
                            Z1_LQuelle = Val(Spek_dB.GetMessbedingungFromHashlist(Spektrum_ID_LQuelle))
                            Dim MyLine As TatukGIS.NDK.TGIS_Shape
                            ' The line always has exactly two vertices, start and end, and z is
                            ' set to 0.
                            MyLine = MyLayer_lq.CreateShape(TatukGIS.NDK.TGIS_ShapeType.Arc, TatukGIS.NDK.TGIS_DimensionType.XY)
                            MyLine.Lock(TatukGIS.NDK.TGIS_Lock.Extent)
                            MyLine.AddPart()

                            MyLine.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(x, y, 0, 0))
                            MyLine.AddPoint3D(TatukGIS.NDK.TGIS_Utils.GisPoint3D(xe, ye, 0, 0))

                            MyLine.SetField("NR", Spektrum_ID_LQuelle)
                            MyLine.SetField("NAME", Linienquellen_NAME)
                            MyLine.SetField("Group", Check_Group(Spektrum_ID_LQuelle))
                            MyLine.SetField("Z1_Rel", Z1_LQuelle)
                            ' Planar distance between the two endpoints, rounded to one decimal
                            ' and stored in NR_AREA. For the example row: sqrt(199.5² + 200²) ≈
                            ' 282.489, stored as 282.5.
                            Dim LengthFromLine As Double = TatukGIS.NDK.TGIS_Utils.GisLineLength(TatukGIS.NDK.TGIS_Utils.GisPoint(x, y), TatukGIS.NDK.TGIS_Utils.GisPoint(xe, ye))
                            LengthFromLine = Math.Round(LengthFromLine, 1)
                            MyLine.SetField("NR_AREA", LengthFromLine)
                            MyLine.SetField("SPECT_ID", Spektrum_ID_LQuelle)
                            MyLine.SetField("UID", System.Guid.NewGuid.ToString)

                            MyLine.Unlock()
                        End If

                    End If
                End If
                ZeilenNr = ZeilenNr + 1
            Loop

            ' The streams are closed here and disposed again in Finally; disposing a StreamReader
            ' twice has no further effect.
            ToolStripProgressBar1.Value = 100
            Datenbasis.Close()
            Datenbasis.Dispose()
            Datenbasis_Spektren.Close()
            Datenbasis_Spektren.Dispose()

            ' The extent is recalculated after adding shapes so the zoom covers them. When both
            ' layers exist, the line layer is zoomed last, so its view is the one that remains.
            If Not IsNothing(MyLayer_pq) Then
                MyLayer_pq.RecalcExtent()
                Form1.ZoomToLayer(_PqLayerName)
            End If

            If Not IsNothing(MyLayer_lq) Then
                MyLayer_lq.RecalcExtent()
                Form1.ZoomToLayer(_LqLayerName)
            End If


            TextBox4.Text = TextBox4.Text & "Emission Punktquellen wird berechnet!" & vbNewLine
            ' Every shape found in the layer's extent is passed on, not only the ones just
            ' imported, because the walk uses FindFirst/FindNext over the whole extent.
            If Module1.LayerV.Is_Valid_Quellen_Layer(_PqLayerName) Then

                LayerV = Form1.GIS.Get(_PqLayerName)
                Dim MyShape_pq = LayerV.FindFirst(LayerV.Extent)

                Do Until IsNothing(MyShape_pq)
                    Form1.Show_Edit_Window(_PqLayerName, MyShape_pq.Uid, False, True)
                    MyShape_pq = LayerV.FindNext
                Loop

                Application.DoEvents()
            End If


            TextBox4.Text = TextBox4.Text & "Emission Linienquellen wird berechnet!" & vbNewLine
            If Module1.LayerV.Is_Valid_Quellen_Layer(_LqLayerName) Then

                LayerV = Form1.GIS.Get(_LqLayerName)
                Dim MyShape_lq = LayerV.FindFirst(LayerV.Extent)

                Do Until IsNothing(MyShape_lq)
                    Form1.Show_Edit_Window(_LqLayerName, MyShape_lq.Uid, False, True)
                    MyShape_lq = LayerV.FindNext
                Loop

                Application.DoEvents()
            End If

        Catch ex As Exception
            ' Any failure, such as a missing file, a short row or a non-matching layer type, shows
            ' only the message. Shapes created before the failure stay on their layers.
            MsgBox(ex.Message)
        Finally
            ' Runs on success as well, so the bar always goes back to 0 after the 100 set above.
            ToolStripProgressBar1.Value = 0
            If Not IsNothing(Datenbasis) Then Datenbasis.Dispose()
            If Not IsNothing(Datenbasis_Spektren) Then Datenbasis_Spektren.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Matches the start of the name without regard to case and returns the group label; unknown
    ''' prefixes give an empty string. Examples: "BD12" gives Bandanlagen, "Hst3" gives
    ''' Antriebsstation, "BBAG1" gives Großgeräte, "x7" gives "". A Nothing argument would throw on
    ''' ToLower.
    ''' </summary>
    Public Function Check_Group(ByVal _name As String) As String
        If _name.ToLower.StartsWith("bd") Then
            Return "Bandanlagen"
        ElseIf _name.ToLower.StartsWith("ast") Then
            Return "Antriebsstation"
        ElseIf _name.ToLower.StartsWith("hst") Then
            Return "Antriebsstation"
        ElseIf _name.ToLower.StartsWith("vsk") Then
            Return "Antriebsstation"
        ElseIf _name.ToLower.StartsWith("zbl") Then
            Return "Antriebsstation"
        ElseIf _name.ToLower.StartsWith("abs") Then
            Return "Großgeräte"
        ElseIf _name.ToLower.StartsWith("bag") Then
            Return "Großgeräte"
        ElseIf _name.ToLower.StartsWith("bbag") Then
            Return "Großgeräte"
        ElseIf _name.ToLower.StartsWith("bsw") Then
            Return "Großgeräte"
        ElseIf _name.ToLower.StartsWith("ag") Then
            Return "Großgeräte"
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Same clear-then-browse behavior as TextBox1, but this box holds the spectra file.
    ''' </summary>
    Private Sub TextBox5_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox5.MouseDoubleClick
        TextBox5.Text = ""
        SetTextboxPath(sender)
    End Sub
End Class
