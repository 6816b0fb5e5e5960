' Builds Eyeshot 3D entities for the calculation core's line sources and point sources and adds
' them, with optional text and image labels, to a viewport layout. Mach3D_Line walks each line's
' vertices, offsets every segment into a left and a right edge, and steps along both edges. Each
' step becomes two triangles whose heights come from the line's own vertex heights plus, for
' relative lines, the terrain height from RKern.GelandeHohe. MachPoint3D draws each point either
' as a closed mesh filled by DodekaederFeld or as a vertical bar from its base height to its
' absolute height. Both methods draw every object when the index is -1 and only the given one
' otherwise, shift X and Y by the model minimum, read optional per-object styling through
' VALUES_3D_Interpreter, and tag each entity with its index and object kind.
Imports Rechenkern

Imports System.Drawing
Imports Rechenkern_aeEval3

Imports devDept.Eyeshot
Imports devDept.Eyeshot.Labels
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities


Partial Public Class Draw


    Public Shared Sub Mach3D_Line(ByRef control As SingleViewportLayout, Optional _index As Integer = -1)
        Dim StpL As Double
        Dim ZLQ As Double
        Dim ZLQpegel As Double
        Dim Z_Aktuell As Double
        Dim LQ As Boolean
        Dim Debug_Y As Double
        Dim IS_Mean As Boolean
        Dim IS_Mean_A1 As Boolean
        Dim IS_Mean_A2 As Boolean
        ' Scratch points reused on every step; their coordinates are copied into new Point3D
        ' objects before being stored, so reusing them does not alter vertices already written.
        Dim meanSarterPunkt As Point3D = New Point3D
        Dim meanAktPunkt1 As Point3D
        Dim meanAktPunkt2 As Point3D = New Point3D
        Dim meanSarterPunkt1 As Point3D
        Dim meanSarterPunkt2 As Point3D = New Point3D
        meanAktPunkt1 = New Point3D
        meanSarterPunkt1 = New Point3D
        Dim meanAktPunkt2_BG As Point3D = New Point3D

        ' One offset vector shared by every label this call adds to the layout.
        Dim dunno As Vector2D
        dunno = New Vector2D
        dunno.X = 1
        dunno.Y = 1

        Dim Abstand As Double
        Dim Breite As Double
        Dim STP_Pos_Ende As Double
        Dim StpAnzahl As Integer

        Dim ist_Abstand As Double
        Dim DY As Double

        Dim ostart As Double
        Dim oEnd As Double
        Dim ostart_R As Double
        Dim oEnd_R As Double

        Dim PreGelX As Double
        Dim PreGelY As Double
        Dim posGelX As Double
        Dim posGelY As Double

        Dim PreGelX_R As Double
        Dim PreGelY_R As Double
        Dim posGelX_R As Double
        Dim posGelY_R As Double

        Dim oStartLinksX As Double
        Dim oStartLinksY As Double
        Dim oEndLinksX As Double
        Dim oEndLinksY As Double
        Dim oEndRechtsX As Double
        Dim oEndRechtsY As Double
        Dim oStartRechtsX As Double
        Dim oStartRechtsY As Double

        Dim Vor_X As Double
        Dim Vor_Y As Double
        Dim Vor_X_Mitte As Double
        Dim Vor_Y_Mitte As Double
        Dim Z_vorher As Double

        Dim ist_Line_width As Double = My.Settings.Set_3D_Line_Thickness
        Dim Set_3d_Label_Font = My.Settings.Set_3D_Label_Font

        ist_Abstand = RKern.Setup.GTeilAbstand
        Dim IT_S_End As Integer = RKern.LQAnzahl - 1
        Dim IXS As Integer
        ' With an explicit index, both loop bounds equal _index, so the outer loop runs exactly
        ' once.
        If _index = -1 Then
            IXS = 0
        Else
            IXS = _index
            IT_S_End = _index
        End If


        For IXXS = IXS To IT_S_End

            ' Initial sizes are derived from the vertex count. For example, StpZahl 5 gives a
            ' bound of 23 and 16 for the mesh; the vertex array is replaced further down by one
            ' sized from the line's length.
            Dim piMaxAnzahl As Integer = (RKern.LineObject(IXXS).StpZahl - 1) * 6 - 1
            Dim iMaxAnz As Integer = (RKern.LineObject(IXXS).StpZahl - 1) * 4
            Dim Points(piMaxAnzahl) As Point3D
            Dim Mesh_LQiso As Mesh = New Mesh(piMaxAnzahl, iMaxAnz, meshNatureType.Smooth)
            Mesh_LQiso.ColorMethod = colorMethodType.byEntity
            Mesh_LQiso.Color = My.Settings.Set_3D_Lq_Color
            STP_Pos_Ende = 0
            Dim TS_AbstandSum As Double = 0
            Dim Zaehler As Integer = 0

            ' Reset per line, because a Values_3D width override read for the previous line would
            ' otherwise carry over to this one.
            ist_Line_width = My.Settings.Set_3D_Line_Thickness


            StpL = 0
            StpAnzahl = RKern.LineObject(IXXS).StpZahl
            ' LQ (Is_Abs) chooses absolute heights with no terrain added, and IS_Mean (IsSteig)
            ' chooses heights interpolated along each segment instead of the constant start
            ' height.
            LQ = RKern.LineObject(IXXS).Is_Abs
            IS_Mean = RKern.LineObject(IXXS).IsSteig
            ' Sums the 2D lengths of the StpZahl-1 segments between consecutive vertices.
            For ITrpenStueckNummer = 0 To StpAnzahl - 2
                StpL = StpL + RKern.LineObject(IXXS).l2D(ITrpenStueckNummer)
            Next

            ' Adds a comment label at the first vertex when the option box is ticked and the
            ' comment is not "-". This check is independent of Values_3D, so a line with
            ' _IS_LABEL_TEXT set can get a second label with the same text.
            If My.Forms.Option3D.CheckBox5.Checked = True AndAlso Not RKern.LineObject(IXXS).Komment = "-" Then
                control.Labels.Add(New LeaderAndText(RKern.LineObject(IXXS).x1(0) - RKern.Setup.ModelMinX,
                                             RKern.LineObject(IXXS).y1(0) - RKern.Setup.ModelMinY,
                                             RKern.LineObject(IXXS).zAbs(0),
                                             RKern.LineObject(IXXS).Komment,
                                             Set_3d_Label_Font,
                                             My.Settings.Set_3D_Label_Color, dunno))
            End If

            Dim IFI As VALUES_3D_Interpreter
            ' In VB, comparing with "" is also true for Nothing, so an absent or empty Values_3D
            ' leaves IFI Nothing and skips all the styling below.
            If RKern.LineObject(IXXS).Values_3D = "" Then
                IFI = Nothing
            Else
                IFI = New VALUES_3D_Interpreter(RKern.LineObject(IXXS).Values_3D)
            End If


            ' Styling is applied only when the Values_3D string is longer than three characters.
            If Not IsNothing(IFI) AndAlso RKern.LineObject(IXXS).Values_3D.Length > 3 Then
                IFI = New VALUES_3D_Interpreter(RKern.LineObject(IXXS).Values_3D)
                If Not IsNothing(IFI) Then
                    If IFI._IS_Color Then Mesh_LQiso.Color = IFI._COLOR
                    If IFI._IS_LABEL_IMAGE Then

                        ' An image label uses only the first path returned; when no path is
                        ' returned, no image label is added.
                        Dim picpath As List(Of String) = Form1.CreatePicPaths(RKern.LineObject(IXXS).shpUID, RKern.LineObject(IXXS).LayerName)
                        If picpath.Count > 0 Then
                            Dim bp As Bitmap = New Bitmap(picpath(0))

                            ' The factor scales the thumbnail to roughly 200 pixels wide and never
                            ' enlarges it. For example, width 1000 gives a factor of 5 and a
                            ' 200-wide thumbnail, while width 250 gives CInt(1.25) = 1 and keeps
                            ' the full size.
                            Dim downsamplingfak = CInt(bp.Width / 200)
                            If downsamplingfak < 1 Then downsamplingfak = 1
                            Dim bt As Image = bp.GetThumbnailImage(CInt(bp.Width / downsamplingfak), CInt(bp.Height / downsamplingfak), Nothing, New IntPtr)
                            ' The thumbnail is a separate image, so the source bitmap can be
                            ' released before the label uses the thumbnail.
                            bp.Dispose()

                            Dim IML = New ImageOnly(RKern.LineObject(IXXS).x1(0) - RKern.Setup.ModelMinX, RKern.LineObject(IXXS).y1(0) - RKern.Setup.ModelMinY, RKern.LineObject(IXXS).zAbs(0), bt)
                            control.Labels.Add(IML)
                        End If
                    End If

                    If IFI._IS_LABEL_TEXT Then
                        control.Labels.Add(New LeaderAndText(RKern.LineObject(IXXS).x1(0) - RKern.Setup.ModelMinX,
                                             RKern.LineObject(IXXS).y1(0) - RKern.Setup.ModelMinY,
                                             RKern.LineObject(IXXS).zAbs(0),
                                             RKern.LineObject(IXXS).Komment,
                                             Set_3d_Label_Font,
                                             My.Settings.Set_3D_Label_Color, dunno))

                    End If
                    If IFI._IS_LABEL_TEXT_NR Then
                        control.Labels.Add(New LeaderAndText(RKern.LineObject(IXXS).x1(0) - RKern.Setup.ModelMinX,
                                             RKern.LineObject(IXXS).y1(0) - RKern.Setup.ModelMinY,
                                             RKern.LineObject(IXXS).zAbs(0),
                                             RKern.LineObject(IXXS).Nr_Komment,
                                             Set_3d_Label_Font,
                                             My.Settings.Set_3D_Label_Color, dunno))

                    End If

                    ' An overridden width changes the ribbon width for this line only, because the
                    ' value is reset at the start of the next line.
                    If IFI._Is_Width Then ist_Line_width = IFI._Width

                End If
            End If

            StpL = 0
            For ITrpenStueckNummer = 0 To RKern.LineObject(IXXS).StpZahl - 2
                StpL = StpL + RKern.LineObject(IXXS).l2D(ITrpenStueckNummer)
            Next

            ' Estimates the number of vertices as six per step of GTeilAbstand plus 60 spare. For
            ' example, StpL 100 and GTeilAbstand 10 give 120; the estimate is raised to
            ' StpZahl*6+60 when fewer than six slots per vertex would result.
            Dim ipk As Integer = CInt(StpL / RKern.Setup.GTeilAbstand * 6 + 60)
            If ipk < (RKern.LineObject(IXXS).StpZahl * 6) Then ipk = (RKern.LineObject(IXXS).StpZahl * 6) + 60
            Dim zK(ipk) As Point3D
            ' Placeholder array only; at the end the mesh is filled from Points.
            Mesh_LQiso.Vertices = zK

            ReDim Points(ipk)
            Zaehler = 0
            ' One pass per segment from vertex i to vertex i+1. Zaehler is not reset between
            ' segments, so all segments of the line go into one Points array and one mesh.
            For ITrpenStueckNummer = 0 To StpAnzahl - 2

                PreGelX = RKern.LineObject(IXXS).x1(ITrpenStueckNummer)
                PreGelY = RKern.LineObject(IXXS).y1(ITrpenStueckNummer)
                posGelX = RKern.LineObject(IXXS).x1(ITrpenStueckNummer + 1)
                posGelY = RKern.LineObject(IXXS).y1(ITrpenStueckNummer + 1)

                ' Terrain height at the segment's start (DY) and end (ZLQ), using that segment's
                ' Bridge flag for both.
                Call RKern.GelandeHohe(RKern.LineObject(IXXS).Is_Abs, PreGelX, PreGelY, RKern.LineObject(IXXS).Bridge((ITrpenStueckNummer)), DY)
                Call RKern.GelandeHohe(RKern.LineObject(IXXS).Is_Abs, posGelX, posGelY, RKern.LineObject(IXXS).Bridge((ITrpenStueckNummer)), ZLQ)
                ist_Abstand = RKern.Setup.GTeilAbstand
                ' For a segment whose end terrain heights differ by less than 0.5 on a line that
                ' is not IsSteig, the step is widened to 500. The loop exit condition then ends
                ' segments shorter than 496 after a single step.
                If Math.Abs(ZLQ - DY) < 0.5 Or Math.Abs(DY - ZLQ) < 0.5 Then
                    If Not IS_Mean Then
                        ist_Abstand = 500
                    End If

                End If

                ' Absolute lines step by the total line length, so a segment normally needs only
                ' one step and one quad.
                If LQ Then ist_Abstand = StpL


                ' Offsets the centre segment into a left and a right edge, passing twice the line
                ' width. The step loop below walks both edges in parallel.
                Call Geometrie.ThickLine(PreGelX, PreGelY, posGelX, posGelY, 2 * ist_Line_width, oStartLinksX, oStartLinksY, oEndLinksX, oEndLinksY, oEndRechtsX, oEndRechtsY, oStartRechtsX, oStartRechtsY)

                PreGelX_R = oStartRechtsX
                PreGelY_R = oStartRechtsY
                posGelX_R = oEndRechtsX
                posGelY_R = oEndRechtsY
                PreGelX = oStartLinksX
                PreGelY = oStartLinksY
                posGelX = oEndLinksX
                posGelY = oEndLinksY

                ' The length of the left edge governs how far the steps advance.
                Abstand = Geometrie.Dist(PreGelX, PreGelY, posGelX, posGelY)

                ' The first cross-section sits at the segment start, with height zAbs of the start
                ' vertex plus ZOffset3D, whether the line is relative or absolute.
                Vor_X = PreGelX
                Vor_Y = PreGelY

                Vor_X_Mitte = PreGelX_R
                Vor_Y_Mitte = PreGelY_R

                Z_vorher = RKern.LineObject(IXXS).zAbs(ITrpenStueckNummer) + RKern.Setup.ZOffset3D

                Breite = 0

                ' Each pass advances Breite by one step, finds the new cross-section on both
                ' edges, and emits the quad from the previous cross-section to it. For example,
                ' with Abstand 25 and step 10, Breite runs 10, 20, 30; the loop ends once Breite
                ' exceeds Abstand + 4, here after 30, or earlier on the flag exit below.
                Do
                    Breite = Breite + ist_Abstand

                    ' KoordInAbstand returns the point at distance Breite on the left edge in
                    ' ostart/oEnd and on the right edge in ostart_R/oEnd_R. Because IS_Mean_A2 is
                    ' then set True, only the left-edge flag IS_Mean_A1 decides the clamping and
                    ' the exit below.
                    Dim tmbi = Geometrie.KoordInAbstand(Breite, PreGelX, PreGelY, posGelX, posGelY, ostart, oEnd, IS_Mean_A1)
                    tmbi = Geometrie.KoordInAbstand(Breite, PreGelX_R, PreGelY_R, posGelX_R, posGelY_R, ostart_R, oEnd_R, IS_Mean_A2)
                    IS_Mean_A2 = True


                    STP_Pos_Ende = Breite
                    ' When the flag is set, the height is evaluated at the edge end Abstand
                    ' instead of at Breite.
                    If IS_Mean_A1 And IS_Mean_A2 Then STP_Pos_Ende = Abstand

                    ' Terrain height under the new left point; it is added to the height only for
                    ' relative lines.
                    Call RKern.GelandeHohe(RKern.LineObject(IXXS).Is_Abs, ostart, oEnd, RKern.LineObject(IXXS).Bridge((ITrpenStueckNummer)), Debug_Y)
                    ' With IsSteig, the height is interpolated over the segment's l2D between its
                    ' two vertex heights at distance STP_Pos_Ende. Without it, the start vertex
                    ' height holds for the whole segment.
                    If RKern.LineObject(IXXS).IsSteig = True Then
                        If Not LQ Then
                            Call Geometrie.hAufLinie_inAbst(STP_Pos_Ende, RKern.LineObject(IXXS).l2D(ITrpenStueckNummer), RKern.LineObject(IXXS).zRel(ITrpenStueckNummer), RKern.LineObject(IXXS).zRel(ITrpenStueckNummer + 1), ZLQpegel)
                        Else
                            Call Geometrie.hAufLinie_inAbst(STP_Pos_Ende, RKern.LineObject(IXXS).l2D(ITrpenStueckNummer), RKern.LineObject(IXXS).zAbs(ITrpenStueckNummer), RKern.LineObject(IXXS).zAbs(ITrpenStueckNummer + 1), ZLQpegel)
                        End If
                    Else
                        If Not LQ Then
                            ZLQpegel = RKern.LineObject(IXXS).zRel(ITrpenStueckNummer)
                        Else
                            ZLQpegel = RKern.LineObject(IXXS).zAbs(ITrpenStueckNummer)
                        End If
                    End If
                    ' A relative height sits on top of the terrain, while an absolute height is
                    ' used as is; both get ZOffset3D. For example, relative 3 over terrain 100
                    ' with offset 0.5 gives 103.5.
                    If Not LQ Then Z_Aktuell = ZLQpegel + Debug_Y + RKern.Setup.ZOffset3D
                    If LQ Then Z_Aktuell = ZLQpegel + RKern.Setup.ZOffset3D

                    ' The six points form two triangles per step: (previous left, new left,
                    ' previous right) and (previous right, new left, new right). Together they
                    ' cover the quad between the two cross-sections, and all X/Y values are
                    ' shifted by the model minimum while Z is not.
                    meanSarterPunkt.X = Vor_X - RKern.Setup.ModelMinX
                    meanSarterPunkt.Y = Vor_Y - RKern.Setup.ModelMinY
                    meanSarterPunkt.Z = Z_vorher

                    meanAktPunkt1.X = ostart - RKern.Setup.ModelMinX
                    meanAktPunkt1.Y = oEnd - RKern.Setup.ModelMinY
                    meanAktPunkt1.Z = Z_Aktuell

                    meanSarterPunkt1.X = Vor_X_Mitte - RKern.Setup.ModelMinX
                    meanSarterPunkt1.Y = Vor_Y_Mitte - RKern.Setup.ModelMinY
                    meanSarterPunkt1.Z = Z_vorher

                    meanSarterPunkt2.X = Vor_X_Mitte - RKern.Setup.ModelMinX
                    meanSarterPunkt2.Y = Vor_Y_Mitte - RKern.Setup.ModelMinY
                    meanSarterPunkt2.Z = Z_vorher

                    meanAktPunkt2.X = ostart - RKern.Setup.ModelMinX
                    meanAktPunkt2.Y = oEnd - RKern.Setup.ModelMinY
                    meanAktPunkt2.Z = Z_Aktuell

                    meanAktPunkt2_BG.X = ostart_R - RKern.Setup.ModelMinX
                    meanAktPunkt2_BG.Y = oEnd_R - RKern.Setup.ModelMinY
                    meanAktPunkt2_BG.Z = Z_Aktuell

                    ' Grows Points and the mesh vertex array before the six writes below could run
                    ' past the estimated size ipk. The new upper bound Zaehler+6 leaves room for
                    ' those writes.
                    If (Zaehler + 6 > ipk) Then
                        With Mesh_LQiso
                            ReDim Preserve .Vertices(Zaehler + 6)
                        End With
                        ReDim Preserve Points(Zaehler + 6)
                    End If


                    Points(Zaehler) = New Point3D(meanSarterPunkt.X, meanSarterPunkt.Y, meanSarterPunkt.Z)
                    Zaehler = Zaehler + 1


                    Points(Zaehler) = New Point3D(meanAktPunkt1.X, meanAktPunkt1.Y, meanAktPunkt1.Z)
                    Zaehler = Zaehler + 1

                    Points(Zaehler) = New Point3D(meanSarterPunkt1.X, meanSarterPunkt1.Y, meanSarterPunkt1.Z)
                    Zaehler = Zaehler + 1

                    Points(Zaehler) = New Point3D(meanSarterPunkt2.X, meanSarterPunkt2.Y, meanSarterPunkt2.Z)
                    Zaehler = Zaehler + 1

                    Points(Zaehler) = New Point3D(meanAktPunkt2.X, meanAktPunkt2.Y, meanAktPunkt2.Z)
                    Zaehler = Zaehler + 1

                    Points(Zaehler) = New Point3D(meanAktPunkt2_BG.X, meanAktPunkt2_BG.Y, meanAktPunkt2_BG.Z)
                    Zaehler = Zaehler + 1
                    ' The new cross-section becomes the previous one for the next step.
                    Vor_X = ostart
                    Vor_Y = oEnd

                    Vor_X_Mitte = ostart_R
                    Vor_Y_Mitte = oEnd_R

                    Z_vorher = Z_Aktuell

                    ' Stops at the edge end as soon as the clamped step has been emitted, without
                    ' waiting for the Loop Until test.
                    If IS_Mean_A1 And IS_Mean_A2 Then Exit Do

                Loop Until Breite > Abstand + 4


                TS_AbstandSum = TS_AbstandSum + Abstand
            Next
            ' Trims the array to the Zaehler points actually written, so the spare slots are not
            ' passed to the mesh; every six consecutive points are one step's two triangles.
            ReDim Preserve Points(Zaehler - 1)
            ' Points holds consecutive triangles of three points each, which become the mesh
            ' geometry.
            Mesh_LQiso.FromTriangles(Points)
            Mesh_LQiso.Selectable = True
            ' Tags the mesh with line index IXXS and the line-source kind, so a pick in the
            ' viewport can be traced back to its line.
            Mesh_LQiso.EntityData = New CustomData(IXXS, CStr(Objektarten.Linienquelle))
            control.Entities.Add(Mesh_LQiso)
        Next

    End Sub

    ''' <summary>
    ''' Draws point sources as spheres or bars and adds them to control.Entities; with _index -1 it
    ''' draws points 0 to PQAnzahl-1, otherwise it draws only point _index.
    ''' </summary>
    Public Shared Sub MachPoint3D(ByRef control As SingleViewportLayout, Optional _index As Integer = -1)
        Dim IXS As Integer
        Dim II As Integer
        Dim MaxVertexes As Integer

        Dim Abst_Pq As Double

        Dim dunno As Vector2D = New Vector2D
        Dim Bar1 As Bar
        Dim Set_3d_Label_Font = My.Settings.Set_3D_Label_Font

        'PQ
        MaxVertexes = 107
        ' RechtsLinks has indices 0 to 107, and DodekaederFeld fills it for the configured radius;
        ' the same array is reused for every sphere mesh.
        Dim pqRadius = My.Settings.Set_3D_Pq_Radius
        Dim RechtsLinks As Point3D() = New Point3D(MaxVertexes) {}
        DodekaederFeld(pqRadius, RechtsLinks)
        If _index = -1 Then
            IXS = 0

            II = RKern.PQAnzahl - 1
        Else
            IXS = _index

            II = _index
        End If

        For IX = IXS To II
            ' A closed mesh around the point is drawn when KO_W is at least 3 or the sphere
            ' setting is on; every other point becomes a vertical bar.
            If RKern.PointObject(IX).KO_W >= 3 Or My.Settings.Set_3D_Pq_Sphere Then
                ' Refilled before each mesh is built from the shared array.
                DodekaederFeld(pqRadius, RechtsLinks)
                Dim pq As Mesh = New Mesh(MaxVertexes, meshEdgeStyleType.Sharp)
                pq.FromTriangles(RechtsLinks)
                pq.ColorMethod = colorMethodType.byEntity
                If RKern.PointObject(IX).KO_W >= 3 Then
                    pq.Color = My.Settings.Set_3D_Pq_Dach_Color
                Else
                    pq.Color = My.Settings.Set_3D_Pq_Dach_Color
                End If
                pq.Selectable = True
                pq.EdgeStyle = meshEdgeStyleType.BackVisible

                pq.EntityData = New CustomData(IX, CStr(Objektarten.Punktquelle))
                pq.Selectable = True

                ' Styling needs a non-null Values_3D string longer than three characters.
                If Not IsNothing(RKern.PointObject(IX).Values_3D) AndAlso RKern.PointObject(IX).Values_3D.Length > 3 Then

                    Dim IFI As VALUES_3D_Interpreter = New VALUES_3D_Interpreter(RKern.PointObject(IX).Values_3D)
                    If Not IsNothing(IFI) Then
                        If IFI._IS_Color Then pq.Color = IFI._COLOR
                        If IFI._IS_LABEL_IMAGE Then
                            ' As with lines, only the first image path is used, and the label is
                            ' placed at the point's absolute height.
                            Dim picpath As List(Of String) = Form1.CreatePicPaths(RKern.PointObject(IX).shpUID, RKern.PointObject(IX).LayerName)
                            If picpath.Count > 0 Then
                                Dim bp As Bitmap = New Bitmap(picpath(0))


                                Dim downsamplingfak = CInt(bp.Width / 200)
                                If downsamplingfak < 1 Then downsamplingfak = 1
                                Dim bt As Image = bp.GetThumbnailImage(CInt(bp.Width / downsamplingfak), CInt(bp.Height / downsamplingfak), Nothing, New IntPtr)
                                bp.Dispose()

                                Dim IML = New ImageOnly(RKern.PointObject(IX).x1 - RKern.Setup.ModelMinX, RKern.PointObject(IX).y1 - RKern.Setup.ModelMinY, RKern.PointObject(IX).z1Abs, bt)
                                control.Labels.Add(IML)
                            End If
                        End If

                        If IFI._IS_LABEL_TEXT Then
                            ' Point text labels use a zero offset, in contrast to the (1, 1)
                            ' vector used for line labels.
                            dunno.X = 0
                            dunno.Y = 0
                            control.Labels.Add(New LeaderAndText(RKern.PointObject(IX).x1 - RKern.Setup.ModelMinX,
                                                    RKern.PointObject(IX).y1 - RKern.Setup.ModelMinY,
                                                    RKern.PointObject(IX).z1Abs,
                                                    RKern.PointObject(IX).Komment,
                                                    Set_3d_Label_Font,
                                                    My.Settings.Set_3D_Label_Color, dunno))

                        End If
                        If IFI._IS_LABEL_TEXT_NR Then
                            dunno.X = 0
                            dunno.Y = 0
                            control.Labels.Add(New LeaderAndText(RKern.PointObject(IX).x1 - RKern.Setup.ModelMinX,
                                                    RKern.PointObject(IX).y1 - RKern.Setup.ModelMinY,
                                                    RKern.PointObject(IX).z1Abs,
                                                    RKern.PointObject(IX).Nr_Komment,
                                                    Set_3d_Label_Font,
                                                    My.Settings.Set_3D_Label_Color, dunno))

                        End If
                    End If
                End If

                ' The mesh is built around the origin and then moved to the point's shifted X/Y at
                ' its absolute height.
                pq.Translate(RKern.PointObject(IX).x1 - RKern.Setup.ModelMinX, RKern.PointObject(IX).y1 - RKern.Setup.ModelMinY, RKern.PointObject(IX).z1Abs)
                control.Entities.Add(pq)

            Else

                ' The bar's base is z1Abs minus z1Rel, narrowed through Single. For example, z1Abs
                ' 105 and z1Rel 5 give a bar from 100 up to 105 at the point's X/Y.
                Abst_Pq = CSng(RKern.PointObject(IX).z1Abs - RKern.PointObject(IX).z1Rel)

                Bar1 = New Bar(RKern.PointObject(IX).x1 - RKern.Setup.ModelMinX,
                                     RKern.PointObject(IX).y1 - RKern.Setup.ModelMinY,
                                     Abst_Pq,
                                     RKern.PointObject(IX).x1 - RKern.Setup.ModelMinX,
                                     RKern.PointObject(IX).y1 - RKern.Setup.ModelMinY,
                                     RKern.PointObject(IX).z1Abs,
                                     My.Settings.Set_3D_Pq_Radius,
                                     10)
                Bar1.ColorMethod = colorMethodType.byEntity
                Bar1.Color = My.Settings.Set_3D_Pq_Dach_Color
                Bar1.Selectable = True
                Bar1.EntityData = New CustomData(IX, CStr(Objektarten.Punktquelle))
                If Not IsNothing(RKern.PointObject(IX).Values_3D) AndAlso RKern.PointObject(IX).Values_3D.Length > 3 Then

                    Dim IFI As VALUES_3D_Interpreter = New VALUES_3D_Interpreter(RKern.PointObject(IX).Values_3D)
                    If Not IsNothing(IFI) Then
                        If IFI._IS_Color Then Bar1.Color = IFI._COLOR
                        ' A radius override is applied only in this bar branch, not to the sphere
                        ' mesh.
                        If IFI._IS_Radius Then Bar1.Radius = IFI._Radius
                        If IFI._IS_LABEL_IMAGE Then
                            Dim picpath As List(Of String) = Form1.CreatePicPaths(RKern.PointObject(IX).shpUID, RKern.PointObject(IX).LayerName)
                            If picpath.Count > 0 Then
                                Dim bp As Bitmap = New Bitmap(picpath(0))


                                Dim downsamplingfak = CInt(bp.Width / 200)
                                If downsamplingfak < 1 Then downsamplingfak = 1
                                Dim bt As Image = bp.GetThumbnailImage(CInt(bp.Width / downsamplingfak), CInt(bp.Height / downsamplingfak), Nothing, New IntPtr)
                                bp.Dispose()

                                Dim IML = New ImageOnly(RKern.PointObject(IX).x1 - RKern.Setup.ModelMinX, RKern.PointObject(IX).y1 - RKern.Setup.ModelMinY, RKern.PointObject(IX).z1Abs, bt)
                                control.Labels.Add(IML)
                            End If
                        End If

                        If IFI._IS_LABEL_TEXT Then
                            dunno.X = 0
                            dunno.Y = 0
                            control.Labels.Add(New LeaderAndText(RKern.PointObject(IX).x1 - RKern.Setup.ModelMinX,
                                                    RKern.PointObject(IX).y1 - RKern.Setup.ModelMinY,
                                                    RKern.PointObject(IX).z1Abs,
                                                    RKern.PointObject(IX).Komment,
                                                    Set_3d_Label_Font,
                                                    My.Settings.Set_3D_Label_Color, dunno))

                        End If
                        If IFI._IS_LABEL_TEXT_NR Then
                            dunno.X = 0
                            dunno.Y = 0
                            control.Labels.Add(New LeaderAndText(RKern.PointObject(IX).x1 - RKern.Setup.ModelMinX,
                                                    RKern.PointObject(IX).y1 - RKern.Setup.ModelMinY,
                                                    RKern.PointObject(IX).z1Abs,
                                                    RKern.PointObject(IX).Nr_Komment,
                                                    Set_3d_Label_Font,
                                                    My.Settings.Set_3D_Label_Color, dunno))

                        End If
                    End If
                End If
                control.Entities.Add(Bar1)
            End If
            ' Runs for both branches after the entity is added and independently of Values_3D, so
            ' it can repeat a label already added for _IS_LABEL_TEXT.
            If My.Forms.Option3D.CheckBox5.Checked = True AndAlso Not RKern.PointObject(IX).Komment = "-" Then
                dunno.X = 0
                dunno.Y = 0
                control.Labels.Add(New LeaderAndText(RKern.PointObject(IX).x1 - RKern.Setup.ModelMinX,
                                             RKern.PointObject(IX).y1 - RKern.Setup.ModelMinY,
                                             RKern.PointObject(IX).z1Abs,
                                             RKern.PointObject(IX).Komment,
                                             Set_3d_Label_Font,
                                             My.Settings.Set_3D_Label_Color, dunno))
            End If

        Next

    End Sub

End Class
