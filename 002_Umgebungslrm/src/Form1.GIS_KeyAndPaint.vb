' Turns key releases on the map viewer GIS or its legend into selection, clipboard, digitizing,
' editing and toolbar actions. While digitizing, or in Edit, Select or Zoom mode, the arrow and
' numpad keys pan the view by a fifth of its size. The Paint handler hands drawing to the viewer.
' The AfterPaint handler then draws overlays onto the form's graphics g: a measuring ruler, the
' vertex picked in Geometrie_Editor, numbered reference, calibration and move points, and a centre
' crosshair. Busy events from the viewer open, update and close the Busy dialog. All of these read
' shared form state such as Lineal, DigAktiv, DigSplitLine, Show_CenterPoint and the point lists.
Imports System.Drawing.Drawing2D
Imports TatukGIS.NDK
Imports TatukGIS.NDK.TGIS_Utils
Imports System.Data.OleDb

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    '#########################[ Kartenbedienung Start ]################################################################################
    Private Sub GIS_OnKeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles GIS.KeyUpEx, GIS_Legend.KeyUpEx
        Dim isShift As Boolean = Control.ModifierKeys And Keys.Shift
        Dim isCntrl As Boolean = Control.ModifierKeys And Keys.Control
        Dim isAlt As Boolean = Control.ModifierKeys And Keys.Alt

        Dim re As New TGIS_Extent

        Dim hShift As Double = 0
        Dim vShift As Double = 0
        ' Ctrl+D clears every selection: it deselects all vector layers in the viewer and then
        ' empties the shape table through ClearShpTab.
        If e.Control = True And e.KeyCode = Keys.D Then
            Dim si As Integer
            Dim u As New TGIS_Utils
            For si = 0 To GIS.Items.Count - 1
                ' The layer is looked up by name through GIS.Get, and only vector layers are
                ' deselected; other layer types in Items are skipped.
                If TypeOf GIS.Get(GIS.Items.Items(si).Name) Is TGIS_LayerVector Then
                    GIS.Items.Items(si).DeselectAll()
                End If
            Next
            ' The table is cleared after the loop, so it is emptied even when no vector layer is
            ' loaded.
            ClearShpTab()
        End If
        If e.Control = True And e.KeyCode = Keys.A Then
            AuswahlAlles()
        End If
        If e.Control = True And e.KeyCode = Keys.C Then
            Shape_Copy()
        End If
        If e.Control = True And e.KeyCode = Keys.V Then
            Shape_Paste()
        End If

        ' D is tested without Control, so this does not run after Ctrl+D. Every enabled digitize
        ' button is clicked in turn, point first, then line, then polygon.
        If e.KeyCode = Keys.D And Not e.Control Then
            If BtnPoint.Enabled = True Then BtnPoint.PerformClick()
            If BtnLine.Enabled = True Then BtnLine.PerformClick()
            If BtnPolygon.Enabled = True Then BtnPolygon.PerformClick()
        End If

        ' These single-letter shortcuts test only KeyCode and ignore modifiers. Ctrl+S, for
        ' example, clicks ToolStripButton3 just as plain S does.
        If e.KeyCode = Keys.S Then
            ToolStripButton3.PerformClick()
        End If

        If e.KeyCode = Keys.M Then
            ToolStripButton4.PerformClick()
        End If

        If e.KeyCode = Keys.E Then
            btn_show_Edit_Window.PerformClick()
        End If

        If e.KeyCode = Keys.Z Then
            ToolStripButton1.PerformClick()
        End If

        If e.KeyCode = Keys.L Then
            ToolStripButton5.PerformClick()
        End If


        If e.KeyCode = Keys.G Then
            ToolStripButton19.PerformClick()
        End If


        ' Plus and minus accept both the main keyboard and the numpad variants. Enter and Escape
        ' end or cancel whatever operation is running.
        Select Case e.KeyCode
            'Plus
            Case Keys.Oemplus, Keys.Add
                Taste_Plus()
                'Minus
            Case Keys.OemMinus, Keys.Subtract
                Taste_Minus()
                'Entf
            Case Keys.Delete
                Taste_Entf()
                'Enter
            Case Keys.Enter
                ' Enter finishes a split line only while split-line digitizing is active. It ends
                ' geometry editing only when nothing is being digitized. In any other digitizing
                ' state, Enter does nothing here.
                If DigSplitLine = True And DigAktiv = True Then
                    digitizeSplitLine(DigStatus.Ende, Nothing, False)
                ElseIf DigAktiv = False Then
                    end_GeometrieBearbeiten()
                End If
                'Escape
            Case Keys.Escape
                Escape()
            Case Else    'ignore other keys.
        End Select


        ' Plain C combines shapes, while Ctrl+C only copies through Shape_Copy above, because
        ' Control is excluded here. Q splits shape parts whether or not a modifier is held.
        If e.KeyCode = Keys.C And Not e.Control Then CombineShapes()
        If e.KeyCode = Keys.Q Then SplitShapeParts()

        ' Panning runs only in these states. In any other viewer mode, the arrow, Home, End and
        ' Page keys and the numpad digits change nothing here.
        If DigAktiv = True Or GIS.Mode = TGIS_ViewerMode.Edit Or GIS.Mode = TGIS_ViewerMode.Select Or GIS.Mode = TGIS_ViewerMode.Zoom Then

            Select Case e.KeyCode
                Case Keys.Left, Keys.NumPad4
                    ' The step is 20% of the visible width. For an extent with X from 1000 to
                    ' 1500, deltaX is 100, and Left moves the extent to 900–1400, showing the area
                    ' to the west.
                    Dim deltaX As Double = (GIS.VisibleExtent.XMax - GIS.VisibleExtent.XMin) * 0.2
                    re.XMax = GIS.VisibleExtent.XMax - deltaX
                    re.XMin = GIS.VisibleExtent.XMin - deltaX
                    re.YMax = GIS.VisibleExtent.YMax
                    re.YMin = GIS.VisibleExtent.YMin
                    ' The shifted extent is assigned first, and the same extent is then
                    ' invalidated so the viewer redraws the newly shown area.
                    GIS.VisibleExtent = re
                    GIS.InvalidateExtent(re)
                ' Home pans diagonally left and up, matching the position of numpad 7. Both axes
                ' move by 20% of their own span.
                Case Keys.Home, Keys.NumPad7
                    Dim deltaX As Double = (GIS.VisibleExtent.XMax - GIS.VisibleExtent.XMin) * 0.2
                    Dim deltaY As Double = (GIS.VisibleExtent.YMax - GIS.VisibleExtent.YMin) * 0.2
                    re.XMax = GIS.VisibleExtent.XMax - deltaX
                    re.XMin = GIS.VisibleExtent.XMin - deltaX
                    re.YMax = GIS.VisibleExtent.YMax + deltaY
                    re.YMin = GIS.VisibleExtent.YMin + deltaY
                    GIS.VisibleExtent = re
                    GIS.InvalidateExtent(re)
                Case Keys.Up, Keys.NumPad8
                    Dim deltaY As Double = (GIS.VisibleExtent.YMax - GIS.VisibleExtent.YMin) * 0.2
                    re.XMax = GIS.VisibleExtent.XMax
                    re.XMin = GIS.VisibleExtent.XMin
                    re.YMax = GIS.VisibleExtent.YMax + deltaY
                    re.YMin = GIS.VisibleExtent.YMin + deltaY
                    GIS.VisibleExtent = re
                    GIS.InvalidateExtent(re)
                ' PageUp and numpad 9 pan right and up: X and Y both grow by a fifth of their
                ' spans.
                Case Keys.PageUp, Keys.NumPad9
                    Dim deltaX As Double = (GIS.VisibleExtent.XMax - GIS.VisibleExtent.XMin) * 0.2
                    Dim deltaY As Double = (GIS.VisibleExtent.YMax - GIS.VisibleExtent.YMin) * 0.2
                    re.XMax = GIS.VisibleExtent.XMax + deltaX
                    re.XMin = GIS.VisibleExtent.XMin + deltaX
                    re.YMax = GIS.VisibleExtent.YMax + deltaY
                    re.YMin = GIS.VisibleExtent.YMin + deltaY
                    GIS.VisibleExtent = re
                    GIS.InvalidateExtent(re)
                Case Keys.Right, Keys.NumPad6
                    Dim deltaX As Double = (GIS.VisibleExtent.XMax - GIS.VisibleExtent.XMin) * 0.2
                    re.XMax = GIS.VisibleExtent.XMax + deltaX
                    re.XMin = GIS.VisibleExtent.XMin + deltaX
                    re.YMax = GIS.VisibleExtent.YMax
                    re.YMin = GIS.VisibleExtent.YMin
                    GIS.VisibleExtent = re
                    GIS.InvalidateExtent(re)
                ' PageDown and numpad 3 pan right and down: X grows while Y shrinks.
                Case Keys.PageDown, Keys.NumPad3
                    Dim deltaX As Double = (GIS.VisibleExtent.XMax - GIS.VisibleExtent.XMin) * 0.2
                    Dim deltaY As Double = (GIS.VisibleExtent.YMax - GIS.VisibleExtent.YMin) * 0.2
                    re.XMax = GIS.VisibleExtent.XMax + deltaX
                    re.XMin = GIS.VisibleExtent.XMin + deltaX
                    re.YMax = GIS.VisibleExtent.YMax - deltaY
                    re.YMin = GIS.VisibleExtent.YMin - deltaY
                    GIS.VisibleExtent = re
                    GIS.InvalidateExtent(re)
                Case Keys.Down, Keys.NumPad2
                    Dim deltaY As Double = (GIS.VisibleExtent.YMax - GIS.VisibleExtent.YMin) * 0.2
                    re.XMax = GIS.VisibleExtent.XMax
                    re.XMin = GIS.VisibleExtent.XMin
                    re.YMax = GIS.VisibleExtent.YMax - deltaY
                    re.YMin = GIS.VisibleExtent.YMin - deltaY
                    GIS.VisibleExtent = re
                    GIS.InvalidateExtent(re)
                ' End and numpad 1 pan left and down: both axes shrink by a fifth of their spans.
                Case Keys.End, Keys.NumPad1
                    Dim deltaX As Double = (GIS.VisibleExtent.XMax - GIS.VisibleExtent.XMin) * 0.2
                    Dim deltaY As Double = (GIS.VisibleExtent.YMax - GIS.VisibleExtent.YMin) * 0.2
                    re.XMax = GIS.VisibleExtent.XMax - deltaX
                    re.XMin = GIS.VisibleExtent.XMin - deltaX
                    re.YMax = GIS.VisibleExtent.YMax - deltaY
                    re.YMin = GIS.VisibleExtent.YMin - deltaY
                    GIS.VisibleExtent = re
                    GIS.InvalidateExtent(re)
            End Select

        End If

    End Sub
    Private Sub GIS_OnPaint(ByVal sender As Object, ByVal e As TatukGIS.NDK.TGIS_PaintEventArgs) Handles GIS.Paint
        ' Each viewer paint is handed to the viewer's own Draw. Overlays are added afterwards in
        ' GIS_OnAfterPaint.
        GIS.Draw()
    End Sub
    Private Sub GIS_OnAfterPaint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GIS.AfterPaint
        ' The ruler is drawn only while ruler mode Lineal is on.
        If Lineal = True Then
            ' The ruler is drawn only when both endpoints are set; the editor point, the reference
            ' and calibration labels and the centre mark are drawn either way.
            If Not (IsNothing(sTPnt) Or IsNothing(eTPnt)) Then

            Dim p1 As New Pen(Color.MidnightBlue, 2)
            p1.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
            ' The dashed line joins the screen points sPnt and ePnt, while the printed distance
            ' comes from the map points sTPnt and eTPnt. Both pairs must describe the same two
            ' points.
            g.DrawLine(p1, sPnt, ePnt)

            ' The length is rounded to two decimals, so 12.3456 is shown as 12.35.
            Dim Distanz As Double = Math.Round(GisLineLength(sTPnt, eTPnt), 2)
            Dim font_style As New Font("Arial", 10, FontStyle.Bold)
            Dim solidBrush As New SolidBrush(Color.Red)

            Dim textSize As New SizeF

            'Drawing background rectangle for first string
            Dim substringAreaSize As New SizeF
            Dim fitPointsAmount As Integer
            Dim linesFilled As Integer

            Dim stringFormat As New StringFormat()
            stringFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft ' This line solve you problem

            ' Measuring with an empty layout size gives the full size of the text. That size is
            ' then used for the white background box.
            textSize = g.MeasureString(Distanz.ToString(), font_style, substringAreaSize, stringFormat, fitPointsAmount, linesFilled)
            Dim Solid_white As New SolidBrush(Color.White)

            ' The box and the text share the same origin, 10 pixels right of the ruler's end
            ' point, so the label always sits on white.
            Dim backgroundRectangleF As New RectangleF(CSng(ePnt.X + 10), CSng(ePnt.Y), textSize.Width, textSize.Height)
            g.FillRectangle(Solid_white, backgroundRectangleF)

            'Drawing second string on back ground rectangle
            g.DrawString(Distanz.ToString(), font_style, solidBrush, CSng(ePnt.X + 10), CSng(ePnt.Y))

            ' The font, brushes and pen are created on every paint and released here. The stock
            ' Brushes and Pens used elsewhere are not disposed.
            font_style.Dispose()
            solidBrush.Dispose()
            Solid_white.Dispose()
            p1.Dispose()
            End If

        End If

        ' The vertex chosen in the geometry editor is marked with a red dot and labelled with its
        ' PointID. Its map position is converted to screen pixels first.
        If Geometrie_Editor.ShowPoint = True Then
            Dim font_style As New Font("Arial", 10, FontStyle.Bold)
            Dim solidBrush As New SolidBrush(Color.Red)

            Dim textSize As New SizeF

            'Drawing background rectangle for first string
            Dim substringAreaSize As New SizeF
            Dim fitPointsAmount As Integer
            Dim linesFilled As Integer

            Dim stringFormat As New StringFormat()

            Dim Solid_white As New SolidBrush(Color.White)

            stringFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft ' This line solve you problem
            textSize = g.MeasureString(Geometrie_Editor.PointID.ToString(), font_style, substringAreaSize, stringFormat, fitPointsAmount, linesFilled)
            'markierte Koordinate berechnen
            Dim MyPnt As Point = GIS.MapToScreen(Geometrie_Editor.DrawingPnt)

            ' The label starts 4 pixels right of the point, which is just past the 3-pixel radius
            ' of the red circle.
            Dim backgroundRectangleF As New RectangleF(CSng(MyPnt.X + 4), CSng(MyPnt.Y), textSize.Width, textSize.Height)
            g.FillRectangle(Solid_white, backgroundRectangleF)


            'This is point circle
            g.FillEllipse(Brushes.Red, MyPnt.X - 3, MyPnt.Y - 3, 6, 6)
            'This is center point inside point circle
            g.FillEllipse(Brushes.Black, MyPnt.X - 1, MyPnt.Y - 1, 2, 2)

            'Drawing second string on back ground rectangle
            g.DrawString(Geometrie_Editor.PointID.ToString(), font_style, solidBrush, CSng(MyPnt.X + 4), CSng(MyPnt.Y))

            ' ShowPoint is reset after drawing, so the vertex appears for one paint only. It shows
            ' again only when the editor sets the flag again.
            Geometrie_Editor.ShowPoint = False
            font_style.Dispose()
            solidBrush.Dispose()
            Solid_white.Dispose()


        End If
        ' All three point lists share one font, brush and format, so these are created once and
        ' disposed after the last list is drawn.
        If RefPoints.Count > 0 Or KalPoints.Count > 0 Or MovePoints.Count > 0 Then
            Dim font_style As New Font("Arial", 10, FontStyle.Bold)
            Dim solidBrush As New SolidBrush(Color.Red)
            Dim textSize As New SizeF
            Dim substringAreaSize As New SizeF
            Dim fitPointsAmount As Integer
            Dim linesFilled As Integer
            Dim stringFormat As New StringFormat()

            Dim Solid_white As New SolidBrush(Color.White)

            stringFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft ' This line solve you problem
            ' Reference points are labelled "R. 1", "R. 2" and so on in list order. Their X and Y
            ' are map coordinates wrapped by GisPoint before conversion.
            For i As Integer = 0 To RefPoints.Count - 1
                'Drawing background rectangle for first string
                textSize = g.MeasureString("R. " & (i + 1).ToString(), font_style, substringAreaSize, stringFormat, fitPointsAmount, linesFilled)
                'markierte Koordinate berechnen
                Dim MyPnt As Point = GIS.MapToScreen(GisPoint(RefPoints(i).X, RefPoints(i).Y))
                Dim backgroundRectangleF As New RectangleF(CSng(MyPnt.X + 4), CSng(MyPnt.Y), textSize.Width, textSize.Height)
                g.FillRectangle(Solid_white, backgroundRectangleF)
                'This is point circle
                g.FillEllipse(Brushes.Red, MyPnt.X - 3, MyPnt.Y - 3, 6, 6)
                'This is center point inside point circle
                g.FillEllipse(Brushes.Black, MyPnt.X - 1, MyPnt.Y - 1, 2, 2)
                g.DrawString("R. " & (i + 1).ToString(), font_style, solidBrush, CSng(MyPnt.X + 4), CSng(MyPnt.Y))
            Next
            ' Calibration points are labelled "P. 1" onward.
            For i As Integer = 0 To KalPoints.Count - 1
                'Drawing background rectangle for first string
                textSize = g.MeasureString("P. " & (i + 1).ToString(), font_style, substringAreaSize, stringFormat, fitPointsAmount, linesFilled)
                'markierte Koordinate berechnen
                Dim MyPnt As Point = GIS.MapToScreen(GisPoint(KalPoints(i).X, KalPoints(i).Y))
                Dim backgroundRectangleF As New RectangleF(CSng(MyPnt.X + 4), CSng(MyPnt.Y), textSize.Width, textSize.Height)
                g.FillRectangle(Solid_white, backgroundRectangleF)
                'This is point circle
                g.FillEllipse(Brushes.Red, MyPnt.X - 3, MyPnt.Y - 3, 6, 6)
                'This is center point inside point circle
                g.FillEllipse(Brushes.Black, MyPnt.X - 1, MyPnt.Y - 1, 2, 2)
                g.DrawString("P. " & (i + 1).ToString(), font_style, solidBrush, CSng(MyPnt.X + 4), CSng(MyPnt.Y))
            Next
            ' Move points are also labelled "P." with numbering that restarts at 1. When both
            ' lists are filled, a calibration point and a move point can carry the same label.
            For i As Integer = 0 To MovePoints.Count - 1
                'Drawing background rectangle for first string
                textSize = g.MeasureString("P. " & (i + 1).ToString(), font_style, substringAreaSize, stringFormat, fitPointsAmount, linesFilled)
                'markierte Koordinate berechnen
                Dim MyPnt As Point = GIS.MapToScreen(GisPoint(MovePoints(i).X, MovePoints(i).Y))
                Dim backgroundRectangleF As New RectangleF(CSng(MyPnt.X + 4), CSng(MyPnt.Y), textSize.Width, textSize.Height)
                g.FillRectangle(Solid_white, backgroundRectangleF)
                'This is point circle
                g.FillEllipse(Brushes.Red, MyPnt.X - 3, MyPnt.Y - 3, 6, 6)
                'This is center point inside point circle
                g.FillEllipse(Brushes.Black, MyPnt.X - 1, MyPnt.Y - 1, 2, 2)
                g.DrawString("P. " & (i + 1).ToString(), font_style, solidBrush, CSng(MyPnt.X + 4), CSng(MyPnt.Y))
            Next
            font_style.Dispose()
            solidBrush.Dispose()
            Solid_white.Dispose()
        End If
        If Show_CenterPoint = True Then
            ' The centre comes from the project settings and is drawn as a 20-pixel circle with a
            ' cross whose arms reach 14 pixels from the centre.
            Dim MyPnt As Point = GIS.MapToScreen(GisPoint(ProjSetup.Misc.Center_Point.X, ProjSetup.Misc.Center_Point.Y))
            g.DrawEllipse(Pens.Red, MyPnt.X - 10, MyPnt.Y - 10, 20, 20)
            g.DrawLine(Pens.Red, MyPnt.X - 14, MyPnt.Y, MyPnt.X + 14, MyPnt.Y)
            g.DrawLine(Pens.Red, MyPnt.X, MyPnt.Y - 14, MyPnt.X, MyPnt.Y + 14)
        End If
    End Sub
    Private Sub GIS_OnBusy(ByVal sender As Object, ByVal e As TGIS_BusyEventArgs) Handles GIS.Busy
        ' Position 1 opens the Busy dialog and shows the viewer's current BusyText. It then falls
        ' through to the percentage update below.
        If e.Pos = 1 Then
            Busy.Show()
            Busy.Label1.Text = GIS.BusyText
        End If

        ' A position of -1 closes the dialog. Every other position only updates the percentage.
        If e.Pos = (-1) Then
            Busy.Close()
        Else
            ' The division by 1000 cancels out, so the percentage is Pos / EndPos × 100. For
            ' example, Pos 250 of EndPos 1000 shows "Busy 25%".
            Dim percent As Double = e.Pos / 1000
            Dim endValue As Double = e.EndPos / 1000
            Busy.Label2.Text = String.Format("Busy {0}%", Math.Round(percent * 100 / endValue, 0))
        End If
        Busy.Update()

        ' Pending window messages are processed so that the dialog repaints while the viewer's
        ' long operation keeps the UI thread busy.
        My.Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Layer parameter changes raised by the legend reach this handler but trigger no action.
    ''' </summary>
    Private Sub AxXGIS_ControlLegend1_OnLayerParamsChange(ByVal sender As Object, ByVal e As TatukGIS.NDK.TGIS_LayerEventArgs) Handles GIS_Legend.LayerParamsChange
    End Sub
End Class
