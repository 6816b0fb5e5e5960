' Runs a noise calculation for each active module placed on the map and writes a CSV of day and
' night levels, with and without screens, at every active receiver point. Receivers are read first
' from the receiver layers. Then each module shape is turned into a Modul_Berechnung, with the
' offset that moves the module file's centre onto the shape's position. For each module in turn, a
' calculation file is written and loaded for that module alone, and every receiver is calculated
' twice, once with the screen edges and once without. Each result row is appended to
' Modulberechnung.csv. The remaining helpers format shape and array data as strings or XML, and
' handle keys in the picture viewer.
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Collections.Generic
Imports TatukGIS.NDK
Imports TatukGIS.RTL

Imports Rechenkern
Imports Rechenkern.Geometrie
Imports devDept.Eyeshot
Imports devDept.Geometry


Partial Module Module1




#Region "Projektklasse"

#End Region


#Region "Modulberechnung"

    Public Sub Modul_Berechnung()

        Dim LayerName As String
        Dim AllShapeID As String
        ' Both lists come from LayerV; the receiver list feeds every module run below, so it is
        ' built only once.
        Dim ModulLayer As List(Of String) = LayerV.GetListofLayer(Objektarten.Modul, True)
        Dim ReceivLayer As List(Of String) = LayerV.GetListofLayer(Objektarten.Immissionspunkte, True)
        Dim Modul_BerechnungsListe As New List(Of Modul_Berechnung)
        Dim Receiver As New List(Of RKern.ReceiverO)
        'Holen der Immissionsorte

        For Each LayerName In ReceivLayer

            Dim Layer As TGIS_LayerVector = CType(Form1.GIS.Get(LayerName), TGIS_LayerVector)

            Dim ID As String = LayerV.LayerListe(LayerName).GetFeldName("NAME")
            Dim zRel As String = LayerV.LayerListe(LayerName).GetFeldName("Z1_Rel")
            Dim zAbs As String = LayerV.LayerListe(LayerName).GetFeldName("Z1_Abs")
            Dim Status As String = LayerV.LayerListe(LayerName).GetFeldName("STATUS")
            ' Sicherung der Immissionspunkte
            For Each shp As TGIS_Shape In Layer.Loop()
                Dim IP As New RKern.ReceiverO
                ' A missing STATUS field leaves the status at 0, so the receiver is kept; only a
                ' status of -1 excludes it.
                Dim IMPSTAT As Integer = 0
                If Not Status = "" Then IMPSTAT = CInt(shp.GetField(Status))
                If Not IMPSTAT = -1 Then
                    If Not ID = "" Then
                        IP.Komment = CStr(shp.GetField(ID))
                    End If
                    If Not zRel = "" AndAlso IsNumeric(shp.GetField(zRel)) Then
                        IP.zRel = CDbl(shp.GetField(zRel))
                    End If
                    ' zAbs keeps its default unless the field holds a number; the receiver counts
                    ' as absolute-height only when that value is non-zero, so an absolute height
                    ' of exactly 0.0 falls back to the relative height.
                    If Not zAbs = "" Then
                        If IsNumeric(shp.GetField(zAbs)) Then IP.zAbs = CDbl(shp.GetField(zAbs))
                        If Not IP.zAbs = 0.0 Then IP.Is_Abs = True
                    End If
                    ' Only the first vertex is used, so a receiver is treated as a point even if
                    ' its shape has more vertices.
                    IP.x1 = shp.GetFirstPoint.X
                    IP.y1 = shp.GetFirstPoint.Y

                    ' Immission point_O wird der Liste hinzugefügt
                    Receiver.Add(IP)
                End If
            Next


        Next

        Dim saveText As String
        Dim ResPath = ProjSetup.General.PathToResultsFolder & "\" & "Modulberechnung.csv"
        saveText = "Modul_ID;Modul_Name;Immissionsort;Gebietsausweisung;RW_Tag;RW_Nacht;Abstand;Ls_Tag_ohne_Schirm;Ls_Nacht_ohne_Schirm;Ls_Tag;Ls_Nacht;Winkel;Modul_Pfad" & vbCrLf

        Try
            ' The old file is deleted before the header is appended, so each run starts a fresh
            ' CSV; if the file cannot be written, the whole calculation is aborted.
            If My.Computer.FileSystem.FileExists(ResPath) Then My.Computer.FileSystem.DeleteFile(ResPath)
            My.Computer.FileSystem.WriteAllText(ResPath, saveText, True)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
            Exit Sub
        End Try
        'Aufbereitung der Modul_Berechnungen

        For Each LayerName In ModulLayer
            Dim Layer As TGIS_LayerVector = CType(Form1.GIS.Get(LayerName), TGIS_LayerVector)

            If IsNothing(Layer) Then
                Continue For
            End If

            Dim Modul_Path_Field As String = LayerV.LayerListe(LayerName).GetFeldName("MOD_PATH")
            Dim Modul_ANGLE As String = LayerV.LayerListe(LayerName).GetFeldName("ANGLE")
            Dim Modul_ID_Field As String = LayerV.LayerListe(LayerName).GetFeldName("NAME")
            Dim Modul_ID As String = LayerV.LayerListe(LayerName).GetFeldName("ID")
            Dim Modul_STATUS As String = LayerV.LayerListe(LayerName).GetFeldName("STATUS")

            For Each shp As TGIS_Shape In Layer.Loop()
                ' Any exception for a shape (bad status value, missing field, unreadable module
                ' file) is swallowed, so that module is silently left out of the list.
                Try
                    Dim Modul_Status_Wert As Double = CDbl(shp.GetField(Modul_STATUS))

                    'Only selected Modules will be calculated
                    If Not Modul_Path_Field = "" And Not Modul_Status_Wert = -1 Then
                        Dim Mod_Berechnung As New Modul_Berechnung


                        Dim _pfad As String = CStr(shp.GetField(Modul_Path_Field))
                        ' A bare file name is resolved against the shape folder, e.g. "a.xml"
                        ' becomes PathToShpFolder\a.xml; any path containing a backslash is used
                        ' unchanged.
                        If Not _pfad.Contains("\") Then
                            _pfad = ProjSetup.General.PathToShpFolder & "\" & _pfad
                        End If
                        Dim Center As TGIS_Point = shp.GetFirstPoint
                        Mod_Berechnung.Modul_Name = CStr(shp.GetField(Modul_ID_Field))
                        Mod_Berechnung.Modul_ID = CStr(shp.GetField(Modul_ID))
                        Mod_Berechnung.Modul_Path = _pfad
                        Mod_Berechnung.Modul_Center_X = Center.X
                        Mod_Berechnung.Modul_Center_Y = Center.Y
                        Mod_Berechnung.Modul_Angle = Val(shp.GetField(Modul_ANGLE))
                        'Rechenkern wird erstellt
                        Dim rk_modul As New RKern(Nothing)

                        If File.Exists(Mod_Berechnung.Modul_Path) Then

                            Center.X = Mod_Berechnung.Modul_Center_X
                            Center.Y = Mod_Berechnung.Modul_Center_Y
                            rk_modul.ParaEinstellung()
                            If rk_modul.Load_Calc_XML(Mod_Berechnung.Modul_Path, False, Nothing) Then
                                'Center des Moduls wird festgelegt
                                Dim ModC As Coord
                                ' A centre point of (0,0) is treated as unset, and the middle of
                                ' the model's bounding box is used instead, e.g. MinX 100 and MaxX
                                ' 300 give X = 200.
                                If rk_modul.Setup.CenterPoint.x = 0.0 And rk_modul.Setup.CenterPoint.y = 0.0 Then

                                    ModC.X = rk_modul.Setup.ModelMinX + (rk_modul.Setup.ModelMaxX - rk_modul.Setup.ModelMinX) / 2
                                    ModC.Y = rk_modul.Setup.ModelMinY + (rk_modul.Setup.ModelMaxY - rk_modul.Setup.ModelMinY) / 2
                                Else
                                    ModC.X = rk_modul.Setup.CenterPoint.x
                                    ModC.Y = rk_modul.Setup.CenterPoint.y
                                End If
                                ' The offset moves the module from its own coordinates onto the
                                ' map shape, e.g. shape X 1000 and module centre X 200 give _dx =
                                ' 800.
                                Mod_Berechnung._dx = Center.X - ModC.X
                                Mod_Berechnung._dy = Center.Y - ModC.Y
                                Modul_BerechnungsListe.Add(Mod_Berechnung)
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try
            Next

        Next
        Dim LeerExtent As TGIS_Extent
        Dim LeerKachel As RKern.Kachel


        ' The progress bar is set only after each module finishes, so it stays at 0 while the
        ' first module is being calculated.
        Form1.ToolStripProgressBar1.Value = 0



        For i = 0 To Modul_BerechnungsListe.Count - 1
            ' A fresh calculation core per module keeps edge and status changes from one module
            ' out of the next.
            Dim rk As New RKern(Nothing)
            rk.ParaEinstellung()
            rk.SetErgTabPath = ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Res.xml"

            Dim SetupPath As String = ProjSetup.General.PathToCalculationFolder & "\" & ProjSetup.General.ProjectName & "_Setup.XML"
            'Berechnung und Sortierung der Schirmkanten
            ProjSetup.General.CalcArt = "1/Einzelpunkt"
            ProjSetup.General.ResultsTableName = ""
            ProjSetup.General.SumResultsTableName = ""

            If Not IsNothing(EinzelPunkt_Erg_Form) Then
                EinzelPunkt_Erg_Form.Close()
                EinzelPunkt_Erg_Form = Nothing
            End If



            ' The calculation file is rewritten on every iteration, with an empty extent and tile,
            ' and loaded right after with a one-element module list, so each pass calculates
            ' module i alone.
            Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, LeerExtent, False, LeerKachel)

            Dim temp_ber_liste As New List(Of Modul_Berechnung)
            temp_ber_liste.Add(Modul_BerechnungsListe.Item(i))
            If rk.Load_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", False, temp_ber_liste) Then
                rk.BerechnungsVorbereitung()
                ' Indices of the edges on the module screen layer; their status is toggled below
                ' to get the unscreened level.
                Dim SchirmListe As New List(Of Integer)
                For j = 0 To rk.Kanten.Length - 1
                    If rk.Kanten(j).LayerName = "Modul_Schirme_KS" Then
                        SchirmListe.Add(j)
                    End If
                Next

                For Each ReceiverO As RKern.ReceiverO In Receiver



                    Dim erg As RKern.IPCalcResults
                    Dim erg_ohne_schirm As RKern.IPCalcResults

                    If ReceiverO.Is_Abs Then
                        ' The last IPCalc flag is True only when exactly one module is being
                        ' calculated.
                        If Modul_BerechnungsListe.Count = 1 Then
                            erg = rk.IPCalc(ReceiverO.x1, ReceiverO.y1, ReceiverO.zAbs, True, True)
                        Else
                            erg = rk.IPCalc(ReceiverO.x1, ReceiverO.y1, ReceiverO.zAbs, True, False)
                        End If


                        ' Setting the screen edges to status -1 and calculating again gives the
                        ' level without screens; the statuses are reset to 0 afterwards, so the
                        ' next receiver starts with the screens active.
                        For Each SchirmNr In SchirmListe
                            rk.Kanten(SchirmNr).Status = -1
                        Next

                        erg_ohne_schirm = rk.IPCalc(ReceiverO.x1, ReceiverO.y1, ReceiverO.zAbs, True, False)

                        For Each SchirmNr In SchirmListe
                            rk.Kanten(SchirmNr).Status = 0
                        Next

                    Else

                        If Modul_BerechnungsListe.Count = 1 Then
                            erg = rk.IPCalc(ReceiverO.x1, ReceiverO.y1, ReceiverO.zAbs, False, True)
                        Else
                            erg = rk.IPCalc(ReceiverO.x1, ReceiverO.y1, ReceiverO.zAbs, False, False)
                        End If

                        ' In the relative-height branch, erg ends up holding this result at zRel,
                        ' and that is the value written to the CSV.
                        erg = rk.IPCalc(ReceiverO.x1, ReceiverO.y1, ReceiverO.zRel, False, False)
                        For Each SchirmNr In SchirmListe
                            rk.Kanten(SchirmNr).Status = -1
                        Next

                        erg_ohne_schirm = rk.IPCalc(ReceiverO.x1, ReceiverO.y1, ReceiverO.zRel, False, False)

                        For Each SchirmNr In SchirmListe
                            rk.Kanten(SchirmNr).Status = 0
                        Next
                    End If

                    Dim ReceiverCoordinate As New TGIS_Point(ReceiverO.x1, ReceiverO.y1)
                    Dim Modulcoordinate As New TGIS_Point(Modul_BerechnungsListe(i).Modul_Center_X, Modul_BerechnungsListe(i).Modul_Center_Y)

                    ' The distance is measured to the module's map position (the shape's first
                    ' point), rounded to 2 decimals and formatted in the installed UI culture, so
                    ' the decimal separator depends on the machine.
                    Dim Distance As String = Math.Round(TatukGIS.NDK.TGIS_Utils.GisLineLength(ReceiverCoordinate, Modulcoordinate), 2).ToString(My.Computer.Info.InstalledUICulture)
                    Dim RW_Tag As String = ""
                    Dim RW_Nacht As String = ""

                    ' Each land-use code is mapped to its day and night reference values; any code
                    ' not listed leaves both columns empty.
                    Select Case erg.LandUse

                        Case "WR"
                            RW_Tag = "50"
                            RW_Nacht = "35"
                        Case "WA"
                            RW_Tag = "55"
                            RW_Nacht = "40"
                        Case "MI", "MD", "MK"
                            RW_Tag = "60"
                            RW_Nacht = "45"
                        Case "MU"
                            RW_Tag = "63"
                            RW_Nacht = "45"
                        Case "GE"
                            RW_Tag = "65"
                            RW_Nacht = "50"
                        Case "GI"
                            RW_Tag = "70"
                            RW_Nacht = "70"
                    End Select

                    ' The column order matches the header written above. Every row ends with an
                    ' extra ";" before the line break.
                    saveText = Modul_BerechnungsListe(i).Modul_ID & ";" & Modul_BerechnungsListe(i).Modul_Name & ";" & ReceiverO.Komment & ";" & erg.LandUse & ";" _
                               & RW_Tag & ";" & RW_Nacht & ";" & Distance & ";" _
                               & erg_ohne_schirm.GetLeqDeGes.ToString(My.Computer.Info.InstalledUICulture) & ";" & erg_ohne_schirm.GetLeqNGes.ToString(My.Computer.Info.InstalledUICulture) & ";" _
                               & erg.GetLeqDeGes.ToString(My.Computer.Info.InstalledUICulture) & ";" _
                               & erg.GetLeqNGes.ToString(My.Computer.Info.InstalledUICulture) & ";" _
                               & Modul_BerechnungsListe(i).Modul_Angle & ";" _
                               & Modul_BerechnungsListe(i).Modul_Path & ";" & vbCrLf


                    ' Rows are appended one at a time, so a run that stops early still leaves the
                    ' rows written so far.
                    My.Computer.FileSystem.WriteAllText(ResPath, saveText, True)


                Next


                rk.KalkEnde()
                If Modul_BerechnungsListe.Count = 1 Then
                    Form1.ToolStripProgressBar1.Value = 100
                Else
                    ' The progress bar runs from 0 to 100 over the modules, e.g. with 3 modules it
                    ' shows 0, 50 and 100; a single module is handled separately, which avoids
                    ' dividing by zero.
                    Form1.ToolStripProgressBar1.Value = i / (Modul_BerechnungsListe.Count - 1) * 100
                End If

            End If


        Next

        Try
            ' Opens the CSV with the program associated with its file type in the shell.
            If File.Exists(ResPath) Then Process.Start(ResPath)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try

    End Sub

    ''' <summary>
    ''' Joins the values with ";" by appending a separator after each value and then removing the
    ''' last character, e.g. {1.5, 2} gives "1.5;2". An empty array makes Remove get index -1, which
    ''' throws.
    ''' </summary>
    Public Function ArrayToString(_array() As Double) As String
        Dim sBuilder As New System.Text.StringBuilder
        For Each Wert In _array
            sBuilder.Append(Wert.ToString)
            sBuilder.Append(";")
        Next
        sBuilder.Remove(sBuilder.Length - 1, 1)

        Return sBuilder.ToString

    End Function

#End Region


    ''' <summary>
    ''' Same as the overload above, but with a caller-chosen separator; an empty array throws in the
    ''' same way.
    ''' </summary>
    Public Function ArrayToString(_array() As Double, _delemiter As Char) As String
        Dim sBuilder As New System.Text.StringBuilder
        For Each Wert In _array
            sBuilder.Append(Wert.ToString)
            sBuilder.Append(_delemiter)
        Next
        sBuilder.Remove(sBuilder.Length - 1, 1)

        Return sBuilder.ToString

    End Function

    ''' <summary>
    ''' Writes an "all" element with one child per layer field, named after the field's newname and
    ''' holding the shape's value for it. The field names must be valid XML element names, or the
    ''' writer throws.
    ''' </summary>
    Public Sub write_all_dB_Fields(_writer As Xml.XmlWriter, _shp As TGIS_Shape)
        _writer.WriteStartElement("all")
        For i As Integer = 0 To _shp.Layer.Fields.Count - 1
            Dim strg As String = _shp.Layer.Fields.Items(i).newname
            _writer.WriteElementString(strg, _shp.GetField(strg))
        Next
        _writer.WriteEndElement()

    End Sub

    Public Function GetShapeValue(FieldName As String, _shp As TGIS_Shape) As String
        ' Returns "" when the field value is Nothing, so callers never receive a null string.
        If Not IsNothing(_shp.GetField(FieldName)) Then
            Return _shp.GetField(FieldName).ToString
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Formats the first part of a shape as "x y" or "x y z" vertices joined by
    ''' KoordinatenSeparator. The shape type is taken from the layer's supported shapes, not from
    ''' the shape itself.
    ''' </summary>
    Public Function CoordinatesToString(_shp As TGIS_Shape, Optional UsePointZ As Boolean = False) As String
        Dim sBuilder As New System.Text.StringBuilder
        Dim ShapeType = _shp.Layer.SupportedShapes

        Select Case ShapeType
            Case TGIS_ShapeType.MultiPoint
                ' For multipoint layers, only the first point is returned, and no separator
                ' handling takes place.
                If UsePointZ Then
                    Return (_shp.GetPoint(0, 0).X & " " & _shp.GetPoint(0, 0).Y & " " & _shp.GetPoint3D(0, 0).Z)
                Else
                    Return (_shp.GetPoint(0, 0).X & " " & _shp.GetPoint(0, 0).Y)
                End If
            Case TGIS_ShapeType.Polygon
                For i As Integer = 0 To _shp.GetPartSize(0) - 1
                    sBuilder.Append(_shp.GetPoint(0, i).X)
                    sBuilder.Append(" ")
                    sBuilder.Append(_shp.GetPoint(0, i).Y)
                    If UsePointZ Then
                        sBuilder.Append(" ")
                        sBuilder.Append(_shp.GetPoint3D(0, i).Z)
                    End If
                    sBuilder.Append(KoordinatenSeparator)
                Next
            Case TGIS_ShapeType.MultiPatch
                For j As Integer = 0 To _shp.GetPartSize(0) - 1
                    sBuilder.Append(_shp.GetPoint(0, j).X)
                    sBuilder.Append(" ")
                    sBuilder.Append(_shp.GetPoint(0, j).Y)
                    If UsePointZ Then
                        sBuilder.Append(" ")
                        sBuilder.Append(_shp.GetPoint3D(0, j).Z)
                    End If
                    sBuilder.Append(KoordinatenSeparator)
                Next
            Case Else
                For i As Integer = 0 To _shp.GetPartSize(0) - 1
                    sBuilder.Append(_shp.GetPoint(0, i).X)
                    sBuilder.Append(" ")
                    sBuilder.Append(_shp.GetPoint(0, i).Y)
                    If UsePointZ Then
                        sBuilder.Append(" ")
                        sBuilder.Append(_shp.GetPoint3D(0, i).Z)
                    End If
                    sBuilder.Append(KoordinatenSeparator)
                Next
        End Select
        ' Drops the separator after the last vertex; a first part with no vertices makes Remove
        ' get index -1.
        sBuilder.Remove(sBuilder.Length - 1, 1)
        ' Multi-part shapes return "" even though their first part was formatted, so callers only
        ' get text for single-part geometry.
        If _shp.GetNumParts <= 1 Then
            Return sBuilder.ToString
        Else
            Return ""
        End If

    End Function

#Region "Picture Form"

    ''' <summary>
    ''' Despite its name, this runs on KeyUp. Escape closes the viewer, plus and minus scale the
    ''' window by 10 percent, and PageUp and PageDown step through the image paths held in the
    ''' "CBox" combo box.
    ''' </summary>
    Public Sub PicForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Picform.KeyUp

        If e.KeyCode = Keys.Escape Then
            Picform.Close()
        End If

        If e.KeyCode = Keys.Oemplus Then
            ' The scaling compounds, e.g. 500 px becomes 550, then 605 after a second press.
            Picform.Width = Picform.Width * 1.1
            Picform.Height = Picform.Height * 1.1
            Picform.Update()
        End If

        If e.KeyCode = Keys.OemMinus Then
            Picform.Width = Picform.Width * 0.9
            Picform.Height = Picform.Height * 0.9
            Picform.Update()
        End If

        If e.KeyCode = Keys.PageUp Then
            Try
                ' Stepping forward stops at the last entry, so the index never goes past the end
                ' of the list.
                If CType(Picform.Controls("CBox"), ComboBox).SelectedIndex < CType(Picform.Controls("CBox"), ComboBox).Items.Count - 1 Then
                    CType(Picform.Controls("CBox"), ComboBox).SelectedIndex += 1

                    Dim Path As String = CType(Picform.Controls("CBox"), ComboBox).SelectedItem
                    ' The combo index has already moved at this point, so for a missing file the
                    ' selection changes but the picture and title stay as they were.
                    If Not My.Computer.FileSystem.FileExists(Path) Then Exit Sub

                    Dim OldImage As System.Drawing.Image = CType(Picform.Controls("PicBox"), PictureBox).Image
                    CType(Picform.Controls("PicBox"), PictureBox).Image = Bitmap.FromFile(Path)
                    ' The old image is disposed only after the new one is assigned, so the picture
                    ' box never points at a disposed image.
                    If OldImage IsNot Nothing Then OldImage.Dispose()
                    ' The title shows the 1-based position, e.g. index 2 of 5 items gives "(3/5) -
                    ' path".
                    Picform.Text = "(" & CType(Picform.Controls("CBox"), ComboBox).SelectedIndex + 1 & "/" & CType(Picform.Controls("CBox"), ComboBox).Items.Count & ") - " & Path
                    Picform.Update()
                End If

            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try

        End If

        If e.KeyCode = Keys.PageDown Then

            Try

                ' Stepping back stops at index 0; the rest mirrors the PageUp branch.
                If CType(Picform.Controls("CBox"), ComboBox).SelectedIndex > 0 Then
                    CType(Picform.Controls("CBox"), ComboBox).SelectedIndex -= 1

                    Dim Path As String = CType(Picform.Controls("CBox"), ComboBox).SelectedItem
                    If Not My.Computer.FileSystem.FileExists(Path) Then Exit Sub

                    Dim OldImage As System.Drawing.Image = CType(Picform.Controls("PicBox"), PictureBox).Image
                    CType(Picform.Controls("PicBox"), PictureBox).Image = Bitmap.FromFile(Path)
                    If OldImage IsNot Nothing Then OldImage.Dispose()
                    Picform.Text = "(" & CType(Picform.Controls("CBox"), ComboBox).SelectedIndex + 1 & "/" & CType(Picform.Controls("CBox"), ComboBox).Items.Count & ") - " & Path
                    Picform.Update()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
            End Try
        End If


    End Sub

#End Region

End Module
