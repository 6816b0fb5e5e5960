' Builds Eyeshot 3D geometry for every road held in RKern: a triangle mesh spanning the road's
' left and right edge polylines, an optional leader label with the road comment, and centre lines
' for wider roads, all added to the given viewport. For a relative road, each polyline segment is
' cut into steps, with heights taken from the terrain plus the road's relative height. For an
' absolute road (Is_Abs), each segment is one quad at its stored heights. Vertices are collected
' six per step into one array, which is turned into triangles once the road's last segment is
' done. All X/Y values are shifted by ModelMinX/ModelMinY.
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot

Imports devDept.Eyeshot.Labels
Partial Public Class Draw

#Region "3D zeichnen"

    ''' <summary>
    ''' Reads road data from RKern.RoadObject and settings from RKern.Setup and My.Settings. The
    ''' only output is the entities and labels added to control, with one mesh per road.
    ''' </summary>
    Public Shared Sub MachRoad3D(ByRef control As SingleViewportLayout)
        Dim Linie As Integer, ZielL As Double = 0, GesamtL As Double
        Dim TeilAbstand As Double
        Dim xaL As Double, yaL As Double, xaR As Double, yaR As Double
        Dim xeL As Double, yeL As Double, xeR As Double, yeR As Double
        Dim zAbs As Double, zRelK As Double, zAbsN As Double, zAbsK As Double, LBoden As Double
        ' Konstruiert alle 3D-Bildelemente aus den "gestrichelten" Linien
        Dim pg As Point3D = New Point3D()
        Dim pg1 As Point3D = New Point3D()
        Dim pg2 As Point3D = New Point3D()
        Dim pg3 As Point3D = New Point3D()
        Dim pg4 As Point3D = New Point3D()
        Dim pg5 As Point3D = New Point3D()
        Dim ZOffset As Double
        Dim vTail As New devDept.Geometry.Vector2D
        Dim Label3D As devDept.Eyeshot.Entities.Line
        Dim LabelFont As Font = My.Settings.Set_3D_Label_Font
        Dim CustomData As CustomData
        Dim SepResult As Integer
        Dim SchlangenFlagL As Boolean, SchlangenFlagR As Boolean
        Dim SegmentLength As Double
        Dim ControlPointCount As Integer
        Dim FaceCount As Integer

        Dim FacVertex As devDept.Geometry.Point3D()
        Dim FaceMesh As devDept.Eyeshot.Entities.Mesh
        Dim NewFaceVerticesCount As Integer
        Dim xmL As Double, ymL As Double, xmR As Double, ymR As Double
        Dim xc As Double, yc As Double, pX As Double, pY As Double
        Dim MiddleOffset As Double
        Dim cXN, cYN, cXK, cYK As Double
        Dim cXNR, cYNR, cXKR, cYKR As Double
        Dim LinienAbstand As Double

        'Zeichnet alle Punkte im Straßenreferenzmodell im Abstand TeilAbstand
        MiddleOffset = 2
        TeilAbstand = RKern.Setup.GTeilAbstand
        For Straße As Integer = 0 To RKern.RoadAnzahl - 1
            Dim i As Integer
            Dim aktLinie As Double
            ' These only seed the Mesh constructor, because the vertex arrays are resized further
            ' down. Example: StpZahl 5 gives 4 segments, so ControlPointCount is 4*6-1 = 23 and
            ' FaceCount is 16.
            ControlPointCount = (RKern.RoadObject(Straße).StpZahl - 1) * 2 * 3 - 1 ' 2 Streifen/ 3 Punkte pro abstand
            FaceCount = (RKern.RoadObject(Straße).StpZahl - 1) * 2 * 2
            ReDim FacVertex(ControlPointCount)

            FaceMesh = New devDept.Eyeshot.Entities.Mesh(ControlPointCount, FaceCount, meshNatureType.Smooth)
            ZielL = 0
            aktLinie = 0
            'Zurechtfeilen für Faces
            Linie = 0
            GesamtL = 0
            For i = 0 To RKern.RoadObject(Straße).StpZahl - 1
                GesamtL = GesamtL + RKern.RoadObject(Straße).l2D(i)
            Next
            SegmentLength = 0
            For i = 0 To RKern.RoadObject(Straße).StpZahl - 2
                SegmentLength = SegmentLength + (RKern.RoadObject(Straße).l2D(i))
            Next

            ' Estimates six vertices per step, with one step per GTeilAbstand of summed segment
            ' length, plus 60 spare. Example: 100 with GTeilAbstand 5 gives 20*6+60 = 180.
            NewFaceVerticesCount = CInt(SegmentLength / RKern.Setup.GTeilAbstand * 2 * 3 + 60)

            ' Guarantees six vertices per support point plus the spare. This covers nearly flat
            ' segments, whose step is widened so far that each one takes about a single step.
            If NewFaceVerticesCount < (RKern.RoadObject(Straße).StpZahl) * 2 * 3 Then
                NewFaceVerticesCount = (RKern.RoadObject(Straße).StpZahl) * 2 * 3 + 60
            End If

            ReDim FaceMesh.Vertices(NewFaceVerticesCount)

            ReDim FacVertex(NewFaceVerticesCount)
            ' A leader label with the road comment is placed at the first left-edge point and its
            ' stored absolute height, unless the comment is "-".
            If My.Forms.Option3D.CheckBox5.Checked Then
                If Not RKern.RoadObject(Straße).Komment = "-" Then
                    vTail.X = 0
                    vTail.Y = 0

                    control.Labels.Add(New devDept.Eyeshot.Labels.LeaderAndText(RKern.RoadObject(Straße).x1L(0) - RKern.Setup.ModelMinX, RKern.RoadObject(Straße).y1L(0) - RKern.Setup.ModelMinY, RKern.RoadObject(Straße).zAbs(0),
                                                                        RKern.RoadObject(Straße).Komment, LabelFont,
                                                                   My.Settings.Set_3D_Label_Color, vTail))
                End If
            End If

            Linie = 0
            For i = 0 To RKern.RoadObject(Straße).StpZahl - 2
                xaL = RKern.RoadObject(Straße).x1L(i)
                yaL = RKern.RoadObject(Straße).y1L(i)
                xeL = RKern.RoadObject(Straße).x1L(i + 1)
                yeL = RKern.RoadObject(Straße).y1L(i + 1)
                '--
                xaR = RKern.RoadObject(Straße).x1R(i)
                yaR = RKern.RoadObject(Straße).y1R(i)
                xeR = RKern.RoadObject(Straße).x1R(i + 1)
                yeR = RKern.RoadObject(Straße).y1R(i + 1)

                ' Terrain heights at the start and end of the left edge decide how finely this
                ' segment is subdivided.
                RKern.GelandeHohe(RKern.RoadObject(Straße).Is_Abs, xaL, yaL, RKern.RoadObject(Straße).Bridge(i), zAbs)
                RKern.GelandeHohe(RKern.RoadObject(Straße).Is_Abs, xeL, yeL, RKern.RoadObject(Straße).Bridge(i), zAbsN)
                TeilAbstand = RKern.Setup.GTeilAbstand
                ' The two tests are equivalent. When the height changes by less than 0.5, a 500
                ' step leaves at most one step on most segments, since flat ground needs no
                ' intermediate points.
                If Math.Abs(zAbsN - zAbs) < 0.5 Or Math.Abs(zAbs - zAbsN) < 0.5 Then
                    TeilAbstand = 500.0F
                End If


                ' For a road width of 1 or less, the right edge is replaced by an offset line from
                ' ThickLine at width 2*MiddleOffset, so that narrow roads still get a visible
                ' band.
                If RKern.RoadObject(Straße).StrBreite <= 1 Then
                    Call Rechenkern.Geometrie.ThickLine(xaL, yaL, xeL, yeL, 2 * MiddleOffset,
                                                  cXN, cYN, cXK, cYK, cXNR, cYNR, cXKR, cYKR)
                    xaR = cXKR
                    yaR = cYKR
                    xeR = cXNR
                    yeR = cYNR
                End If

                ' This is the left edge's own 2D length, which limits the stepping below. It
                ' overwrites the road-wide sum used for sizing.
                SegmentLength = Rechenkern.Geometrie.Dist(xaL, yaL, xeL, yeL)


                ' Anfangspunkt eintragen
                xc = xaL
                yc = yaL

                pX = xaR
                pY = yaR

                ' Height of the first step's previous edge. Later steps carry the previous step's
                ' zAbsK forward in ZOffset.
                ZOffset = RKern.RoadObject(Straße).zAbs(i) + RKern.Setup.ZOffset3D 'zeile 371 evtl offset nicht dazurechnen

                LinienAbstand = 0
                ' Relative roads are walked step by step along both edges. Absolute roads use only
                ' the two segment end points.
                If RKern.RoadObject(Straße).Is_Abs = False Then
                    Do
                        LinienAbstand = LinienAbstand + TeilAbstand
                        ' Gets the point at LinienAbstand along each edge. The flag is what the
                        ' loop uses to decide that the segment end has been reached.
                        SepResult = Rechenkern.Geometrie.KoordInAbstand(LinienAbstand, xaL, yaL, xeL, yeL, xmL, ymL, SchlangenFlagL)
                        SepResult = Rechenkern.Geometrie.KoordInAbstand(LinienAbstand, xaR, yaR, xeR, yeR, xmR, ymR, SchlangenFlagR)
                        ' On a narrow road the synthetic right edge must not hold up the end test,
                        ' so only the left edge decides.
                        If RKern.RoadObject(Straße).StrBreite <= 1 Then
                            SchlangenFlagR = True
                        End If
                        aktLinie = LinienAbstand
                        ' On the final step the height is interpolated at the full segment length
                        ' rather than beyond it.
                        If SchlangenFlagL = True And SchlangenFlagR Then aktLinie = SegmentLength
                        RKern.GelandeHohe(RKern.RoadObject(Straße).Is_Abs, xmL, ymL, RKern.RoadObject(Straße).Bridge(i), LBoden)


                        'Gelände höhe bestimmen
                        If RKern.RoadObject(Straße).IsSteig Then
                            ' On a sloped road the relative height is interpolated between zRel(i)
                            ' and zRel(i+1) at the current distance. Otherwise it stays at the
                            ' segment's start value.
                            Rechenkern.Geometrie.hAufLinie_inAbst(aktLinie, RKern.RoadObject(Straße).l2D(i), RKern.RoadObject(Straße).zRel(i), RKern.RoadObject(Straße).zRel(i + 1), zRelK)
                        Else
                            zRelK = RKern.RoadObject(Straße).zRel(i)
                        End If
                        ' Final height is the relative road height plus the terrain under the new
                        ' left point plus the global 3D offset. The right edge reuses this height.
                        zAbsK = zRelK + LBoden + RKern.Setup.ZOffset3D

                        ' pg1/pg2/pg form the triangle previous-left, new-left, previous-right.
                        ' pg4/pg5/pg3 form previous-right, new-left, new-right. Together they
                        ' cover the quad between the previous and new step.
                        pg1.X = xc - RKern.Setup.ModelMinX
                        pg1.Y = yc - RKern.Setup.ModelMinY
                        pg1.Z = ZOffset

                        pg2.X = xmL - RKern.Setup.ModelMinX
                        pg2.Y = ymL - RKern.Setup.ModelMinY
                        pg2.Z = zAbsK


                        pg.X = pX - RKern.Setup.ModelMinX
                        pg.Y = pY - RKern.Setup.ModelMinY
                        pg.Z = ZOffset

                        pg4.X = pX - RKern.Setup.ModelMinX
                        pg4.Y = pY - RKern.Setup.ModelMinY
                        pg4.Z = ZOffset

                        pg5.X = xmL - RKern.Setup.ModelMinX
                        pg5.Y = ymL - RKern.Setup.ModelMinY
                        pg5.Z = zAbsK

                        'linienAbstände!!!!!
                        pg3.X = xmR - RKern.Setup.ModelMinX
                        pg3.Y = ymR - RKern.Setup.ModelMinY
                        pg3.Z = zAbsK

                        ' The array keeps six free slots past Linie, so indices Linie to Linie+5
                        ' always fit even when the size estimate was too low.
                        If (Linie + 6 > NewFaceVerticesCount) Then

                            ReDim Preserve FaceMesh.Vertices(Linie + 6)

                            ReDim Preserve FacVertex(Linie + 6)

                        End If

                        ' The order matters: the triangle conversion reads the array in
                        ' consecutive groups of three.
                        FacVertex(Linie) = New devDept.Geometry.Point3D(pg1.X, pg1.Y, pg1.Z)
                        Linie = Linie + 1
                        FacVertex(Linie) = New devDept.Geometry.Point3D(pg2.X, pg2.Y, pg2.Z)
                        Linie = Linie + 1
                        FacVertex(Linie) = New devDept.Geometry.Point3D(pg.X, pg.Y, pg.Z)
                        Linie = Linie + 1
                        FacVertex(Linie) = New devDept.Geometry.Point3D(pg4.X, pg4.Y, pg4.Z)
                        Linie = Linie + 1
                        FacVertex(Linie) = New devDept.Geometry.Point3D(pg5.X, pg5.Y, pg5.Z)
                        Linie = Linie + 1
                        FacVertex(Linie) = New devDept.Geometry.Point3D(pg3.X, pg3.Y, pg3.Z)
                        Linie = Linie + 1


                        ' Wider roads also get a centre line from the midpoint of the previous
                        ' edge pair to the midpoint of the new pair, climbing from ZOffset to
                        ' zAbsK.
                        If RKern.RoadObject(Straße).StrBreite > 1 Then
                            ' Midpoint of the previous left and right points. Example: xc 0 and pX
                            ' 10 give 0-(0-10)/2 = 5.
                            Dim xm1 As Double = xc - (xc - pX) / 2
                            Dim ym1 As Double = yc - (yc - pY) / 2

                            Dim xm2 As Double = xmL - (xmL - xmR) / 2
                            Dim ym2 As Double = ymL - (ymL - ymR) / 2

                            Label3D = New Line(New devDept.Geometry.Point3D(CSng(xm1 - RKern.Setup.ModelMinX), CSng(ym1 - RKern.Setup.ModelMinY), ZOffset),
                                  New devDept.Geometry.Point3D(CSng(xm2 - RKern.Setup.ModelMinX), CSng(ym2 - RKern.Setup.ModelMinY), zAbsK))
                            Label3D.Selectable = False

                            control.Entities.Add(Label3D)
                        End If



                        ' The new points become the previous edge for the next step, so
                        ' consecutive quads share their edge.
                        xc = xmL
                        yc = ymL
                        pX = xmR
                        pY = ymR
                        ZOffset = zAbsK

                        ' Leaves once both edges report their end. The Loop Until bound stops the
                        ' walk at the latest when the distance exceeds SegmentLength plus twice
                        ' the width. Example: length 12, width 3, step 5 stops after the step at
                        ' 20, since 20 > 18.
                        If (SchlangenFlagL = True And SchlangenFlagR = True) Then Exit Do
                    Loop Until LinienAbstand > SegmentLength + 2 * RKern.RoadObject(Straße).StrBreite
                Else ' abs2
                    ' Absolute roads use their stored heights raised by 1 at both segment ends
                    ' instead of terrain sampling.
                    Dim LabelPosiZ As Double = RKern.RoadObject(Straße).zAbs(i) + 1
                    Dim LabelPosiZ2 As Double = RKern.RoadObject(Straße).zAbs(i + 1) + 1
                    pg1.X = xaL - RKern.Setup.ModelMinX
                    pg1.Y = yaL - RKern.Setup.ModelMinY
                    pg1.Z = LabelPosiZ
                    pg2.X = xeL - RKern.Setup.ModelMinX
                    pg2.Y = yeL - RKern.Setup.ModelMinY
                    pg2.Z = LabelPosiZ2
                    'additional pg
                    pg.X = xaR - RKern.Setup.ModelMinX
                    pg.Y = yaR - RKern.Setup.ModelMinY
                    pg.Z = LabelPosiZ
                    pg4.X = xaR - RKern.Setup.ModelMinX
                    pg4.Y = yaR - RKern.Setup.ModelMinY
                    pg4.Z = LabelPosiZ
                    pg5.X = xeL - RKern.Setup.ModelMinX
                    pg5.Y = yeL - RKern.Setup.ModelMinY
                    pg5.Z = LabelPosiZ2
                    pg3.X = xeR - RKern.Setup.ModelMinX
                    pg3.Y = yeR - RKern.Setup.ModelMinY
                    pg3.Z = LabelPosiZ2

                    ' Same six-slot growth rule as in the stepped branch, applied here to the mesh
                    ' vertex array.
                    If (Linie + 6 > NewFaceVerticesCount) Then
                        ReDim Preserve FaceMesh.Vertices(Linie + 6)
                    End If
                    FacVertex(Linie) = New devDept.Geometry.Point3D(pg1.X, pg1.Y, pg1.Z)
                    Linie = Linie + 1
                    FacVertex(Linie) = New devDept.Geometry.Point3D(pg2.X, pg2.Y, pg2.Z)
                    Linie = Linie + 1
                    FacVertex(Linie) = New devDept.Geometry.Point3D(pg.X, pg.Y, pg.Z)
                    Linie = Linie + 1
                    FacVertex(Linie) = New devDept.Geometry.Point3D(pg4.X, pg4.Y, pg4.Z)
                    Linie = Linie + 1
                    FacVertex(Linie) = New devDept.Geometry.Point3D(pg5.X, pg5.Y, pg5.Z)
                    Linie = Linie + 1
                    FacVertex(Linie) = New devDept.Geometry.Point3D(pg3.X, pg3.Y, pg3.Z)
                    Linie = Linie + 1

                    'Fahrstreifen !!!!!!!!!!

                    If RKern.RoadObject(Straße).StrBreite > 1 Then

                        ' The centre line uses the stored middle polyline points x1M/y1M instead
                        ' of computed midpoints.
                        Dim xm1 As Double = RKern.RoadObject(Straße).x1M(i)
                        Dim ym1 As Double = RKern.RoadObject(Straße).y1M(i)

                        Dim xm2 As Double = RKern.RoadObject(Straße).x1M(i + 1)
                        Dim ym2 As Double = RKern.RoadObject(Straße).y1M(i + 1)

                        Label3D = New Line(New devDept.Geometry.Point3D(CSng(xm1 - RKern.Setup.ModelMinX), CSng(ym1 - RKern.Setup.ModelMinY), LabelPosiZ),
                              New devDept.Geometry.Point3D(CSng(xm2 - RKern.Setup.ModelMinX), CSng(ym2 - RKern.Setup.ModelMinY), LabelPosiZ2))
                        Label3D.Color = Color.White
                        Label3D.Selectable = False

                        control.Entities.Add(Label3D)
                    End If
                End If 'abs

                ZielL = ZielL + SegmentLength
            Next i


            ' Trims the array to exactly the Linie vertices written, so the triangle conversion
            ' gets no trailing empty points.
            ReDim Preserve FacVertex(Linie - 1)
            FaceMesh.FromTriangles(FacVertex)
            FaceMesh.Selectable = True

            ' Tags the mesh with its road index and the road object kind, so a selected mesh can
            ' be traced back to RoadObject(Straße).
            CustomData = New CustomData(Straße, CStr(Objektarten.Strasse))
            FaceMesh.EntityData = CustomData

            ' byEntity makes the whole mesh use the single configured road colour.
            FaceMesh.ColorMethod = devDept.Eyeshot.Entities.colorMethodType.byEntity
            FaceMesh.Color = My.Settings.Set_3D_Road_Color
            control.Entities.Add(FaceMesh)

        Next Straße

    End Sub

#End Region

End Class
