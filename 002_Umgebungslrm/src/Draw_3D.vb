' Builds the Eyeshot 3D scene for receivers, crossings, and vertical and horizontal area sources
' held in RKern, and adds meshes, quads, joints, bars and labels to the viewport layout passed in.
' Every X and Y is shifted by RKern.Setup.ModelMinX and ModelMinY so the scene sits near the
' origin, while heights stay absolute. Drawn entities carry a CustomData with their array index
' and object type, so a picked entity can be traced back to its RKern record. A per-object
' Values_3D string, read through VALUES_3D_Interpreter, can override color or radius and add image
' or text labels. The Option3D check boxes add comment labels on top of that.
Imports devDept
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Entities

Imports devDept.Geometry
Imports devDept.Graphics
Imports Microsoft.VisualBasic.ControlChars
Imports System.Math


Imports devDept.Eyeshot.Entities.Spline
Imports Umgebungslärm.MODUL_BECKENTERRASSIERUNG
Imports Rechenkern


Partial Public Class Draw


    ''' <summary>
    ''' Draws one dodecahedron mesh per receiver, from index 0 to ReceiverAnzahl - 1, with optional
    ''' labels. The label font is read from the settings once and shared by all labels.
    ''' </summary>
    Shared Sub MachReceiver3D(ByRef control As SingleViewportLayout)
        Dim vect2D As New devDept.Geometry.Vector2D

        Dim _ReceiverLabelFont As Font = My.Settings.Set_3D_Label_Font

        Dim V3dInter As VALUES_3D_Interpreter

        For index = 0 To RKern.ReceiverAnzahl - 1

            ' The bound 107 gives a 108-element array (indices 0 to 107) for DodekaederFeld to
            ' fill with triangle points.
            Dim StpZahl = 107
            Dim Receiver3DDodekaeder(StpZahl) As Point3D
            Dim cylinderMesh As Eyeshot.Entities.Mesh
            Dim extrusionRadius As Double = My.Settings.Set_3D_Pq_Radius

            ' The default radius comes from the Set_3D_Pq_Radius setting. A per-receiver radius
            ' from Values_3D may replace it below.
            DodekaederFeld(extrusionRadius, Receiver3DDodekaeder)
            cylinderMesh = New Eyeshot.Entities.Mesh(StpZahl)
            cylinderMesh.FromTriangles(Receiver3DDodekaeder)

            cylinderMesh.ColorMethod = Eyeshot.Entities.colorMethodType.byLayer
            cylinderMesh.Color = My.Settings.Set_3D_Receiver_Color
            cylinderMesh.Selectable = True
            cylinderMesh.EdgeStyle = Eyeshot.Entities.meshEdgeStyleType.HiddenThin
            ' Pairs the receiver index with the Immissionspunkte type, so a picked mesh maps back
            ' to RKern.ReceiverObject(index).
            cylinderMesh.EntityData = New CustomData(index, CStr(Objektarten.Immissionspunkte))
            cylinderMesh.Selectable = True
            ' Moves the mesh to the receiver: X and Y relative to the model minimum, and Z as the
            ' absolute height zAbs.
            cylinderMesh.Translate(RKern.ReceiverObject(index).x1 - RKern.Setup.ModelMinX, RKern.ReceiverObject(index).y1 - RKern.Setup.ModelMinY, RKern.ReceiverObject(index).zAbs)

            control.Entities.Add(cylinderMesh)

            '3D Settings    I.   VALUES_3D_Interpreter
            If (Not IsNothing(RKern.ReceiverObject(index).Values_3D)) Then
                ' Only Values_3D strings longer than three characters are interpreted. Shorter
                ' ones keep the default color, radius and labels.
                If RKern.ReceiverObject(index).Values_3D.Length > 3 Then
                    V3dInter = New VALUES_3D_Interpreter(RKern.ReceiverObject(index).Values_3D)
                    If (Not IsNothing(V3dInter)) Then
                        If V3dInter._IS_Color = True Then cylinderMesh.Color = V3dInter._COLOR
                        If V3dInter._IS_Radius = True Then
                            ' A radius override refills the point array at the new radius,
                            ' rebuilds the mesh triangles and applies the same placement offset
                            ' again.
                            DodekaederFeld(V3dInter._Radius, Receiver3DDodekaeder)
                            cylinderMesh.FromTriangles(Receiver3DDodekaeder)
                            cylinderMesh.Translate(RKern.ReceiverObject(index).x1 - RKern.Setup.ModelMinX, RKern.ReceiverObject(index).y1 - RKern.Setup.ModelMinY, RKern.ReceiverObject(index).zAbs)
                        End If


                        If V3dInter._IS_LABEL_IMAGE = True Then

                            Dim SFpicList As List(Of String)
                            ' Only the first returned picture path is used. An empty list adds no
                            ' image label.
                            SFpicList = Form1.CreatePicPaths(RKern.ReceiverObject(index).UID, RKern.ReceiverObject(index).LayerName)

                            If SFpicList.Count > 0 Then

                                Dim bitmap As System.Drawing.Bitmap = New Bitmap(SFpicList(0))
                                ' Scales the picture to about 200 pixels wide. The Double quotient
                                ' is rounded on assignment to Integer: width 1000 gives 5 and a
                                ' 200-pixel thumbnail, and width 350 gives 1.75, rounded to 2, for
                                ' 175 pixels. Widths of 100 or less round to 0, which is reset to
                                ' 1, so the image keeps full size and no division by zero occurs.
                                Dim scale As Integer = bitmap.Width / 200
                                If scale = 0 Then scale = 1
                                Dim sImage As System.Drawing.Image = bitmap.GetThumbnailImage(bitmap.Width / scale, bitmap.Height / scale, Nothing, Nothing)
                                ' Only the thumbnail is kept. Disposing the source bitmap releases
                                ' the picture file it was loaded from.
                                bitmap.Dispose()

                                Dim v3DLabelIMG As New devDept.Eyeshot.Labels.ImageOnly(RKern.ReceiverObject(index).x1 - RKern.Setup.ModelMinX, RKern.ReceiverObject(index).y1 - RKern.Setup.ModelMinY, RKern.ReceiverObject(index).zAbs, sImage)
                                control.Labels.Add(v3DLabelIMG)

                            End If

                        End If

                        If V3dInter._IS_LABEL_TEXT = True Then

                            ' The text label sits at the receiver position with a leader offset of
                            ' 10,10. vect2D is shared by all labels, so it is set before each use.
                            vect2D.X = 10
                            vect2D.Y = 10

                            control.Labels.Add(New devDept.Eyeshot.Labels.LeaderAndText(RKern.ReceiverObject(index).x1 - RKern.Setup.ModelMinX, RKern.ReceiverObject(index).y1 - RKern.Setup.ModelMinY, RKern.ReceiverObject(index).zAbs, RKern.ReceiverObject(index).Komment, _ReceiverLabelFont, My.Settings.Set_3D_Label_Color, vect2D))
                        End If


                    End If
                End If
            End If

            'Label Receiver
            If Option3D.CheckBox6.Checked = True Then

                ' A receiver whose comment is exactly "-" gets no check-box label.
                If Not RKern.ReceiverObject(index).Komment = "-" Then

                    vect2D.X = 0
                    vect2D.Y = 0
                    ' Anchored at the first vertex of the placed mesh, raised by 2 in Z, instead
                    ' of at the receiver centre.
                    control.Labels.Add(New devDept.Eyeshot.Labels.LeaderAndText(cylinderMesh.Vertices(0).X, cylinderMesh.Vertices(0).Y, cylinderMesh.Vertices(0).Z + 2, RKern.ReceiverObject(index).Komment, _ReceiverLabelFont, My.Settings.Set_3D_Label_Color, vect2D))

                End If

            End If '3D

        Next

    End Sub

    ''' <summary>
    ''' For each crossing, stacks three joints of size ZaunHoehe above a vertical bar. All four
    ''' entities are tagged as Ampel with the crossing index.
    ''' </summary>
    Shared Sub MachCrossing3D(ByRef control As devDept.Eyeshot.SingleViewportLayout) 'Überqueren



        Dim Joint1 As Eyeshot.Entities.Joint
        Dim extrusionHeight As Double
        Dim ZaunHoehe As Double = 0.4
        Dim ZaunRadius As Double = 0.3
        extrusionHeight = 3.0

        Dim Bar1 As Eyeshot.Entities.Bar


        For I5 = 0 To RKern.CrossingAnzahl - 1

            ' With extrusionHeight 3 and ZaunHoehe 0.4, the three joints sit at Z1Gel + 1.8, + 2.2
            ' and + 2.6, each one ZaunHoehe above the last.
            Joint1 = New Joint(RKern.CrossingObject(I5).x1 - RKern.Setup.ModelMinX, RKern.CrossingObject(I5).y1 - RKern.Setup.ModelMinY, RKern.CrossingObject(I5).Z1Gel + extrusionHeight - (3 * ZaunHoehe), ZaunHoehe, ZaunHoehe)
            Joint1.Selectable = True
            Joint1.EntityData = New CustomData(I5, CStr(Objektarten.Ampel))
            control.Entities.Add(Joint1)

            Joint1 = New Joint(RKern.CrossingObject(I5).x1 - RKern.Setup.ModelMinX, RKern.CrossingObject(I5).y1 - RKern.Setup.ModelMinY, RKern.CrossingObject(I5).Z1Gel + extrusionHeight - (2 * ZaunHoehe), ZaunHoehe, ZaunHoehe)
            Joint1.Selectable = True
            Joint1.EntityData = New CustomData(I5, CStr(Objektarten.Ampel))
            control.Entities.Add(Joint1)

            Joint1 = New Joint(RKern.CrossingObject(I5).x1 - RKern.Setup.ModelMinX, RKern.CrossingObject(I5).y1 - RKern.Setup.ModelMinY, RKern.CrossingObject(I5).Z1Gel + extrusionHeight - (1 * ZaunHoehe), ZaunHoehe, ZaunHoehe)
            Joint1.Selectable = True
            Joint1.EntityData = New CustomData(I5, CStr(Objektarten.Ampel))
            control.Entities.Add(Joint1)

            ' The bar runs from ground height Z1Gel up to Z1Gel + 3 - 0.15 - 1.2 = Z1Gel + 1.65,
            ' below the lowest joint. Its radius is ZaunRadius 0.3 and its last argument is 10.
            Bar1 = New Eyeshot.Entities.Bar(RKern.CrossingObject(I5).x1 - RKern.Setup.ModelMinX,
                                            RKern.CrossingObject(I5).y1 - RKern.Setup.ModelMinY, RKern.CrossingObject(I5).Z1Gel,
                                            RKern.CrossingObject(I5).x1 - RKern.Setup.ModelMinX,
                                            RKern.CrossingObject(I5).y1 - RKern.Setup.ModelMinY, RKern.CrossingObject(I5).Z1Gel + extrusionHeight - (ZaunRadius / 2) - (ZaunHoehe * 3), ZaunRadius, 10)
            Bar1.Selectable = True
            Bar1.EntityData = New CustomData(I5, CStr(Objektarten.Ampel))
            control.Entities.Add(Bar1)

        Next

    End Sub
    ''' <summary>
    ''' Finds a label point at distance LabelAbstand along the line from (X1,Y1,Z1) to (X2,Y2,Z2),
    ''' writing it into the ByRef LabelX, LabelY and LabelZ.
    ''' </summary>
    Shared Sub LabelPos(ByVal LabelAbstand As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal Z1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal Z2 As Double, ByRef LabelX As Double, ByRef LabelY As Double, ByRef LabelZ As Double, ByRef farbe As Color)

        Dim LabelZ_In_Abst As Boolean
        Dim LabelKP_In_Abst As Boolean
        Dim Limie1Laenge As Double = Geometrie.Dist(X1, Y1, X2, Y2)

        ' LabelZ comes from the distance, the horizontal line length and both end heights.
        ' KoordInAbstand then fills LabelX and LabelY for the same distance.
        Geometrie.hAufLinie_inAbst(LabelAbstand, Limie1Laenge, Z1, Z2, LabelZ)
        LabelKP_In_Abst = Geometrie.KoordInAbstand(LabelAbstand, X1, Y1, X2, Y2, LabelX, LabelY, LabelZ_In_Abst)

        '        Sonder 
        LabelX = LabelX - RKern.Setup.ModelMinX
        ' X and Y are moved into the model-relative frame of the drawn entities. LabelZ stays
        ' absolute, like every height in this class.
        LabelY = LabelY - RKern.Setup.ModelMinY

    End Sub
    ''' <summary>Tested 23.6.2015</summary>
    Shared Sub MachVArea3D(ByRef control As devDept.Eyeshot.SingleViewportLayout, Optional ByVal _index As Integer = -1)

        ' With _index = -1, every vertical area source from 0 to VAQAnzahl - 1 is drawn. Any other
        ' value draws only that one entry.
        With RKern

            Dim iiv, ei As Integer

            If _index = -1 Then
                iiv = 0
                ei = .VAQAnzahl - 1
            Else
                iiv = _index
                ei = _index
            End If


            Dim VPG1 As New Point3D
            Dim VPG2 As New Point3D
            Dim VPG3 As New Point3D
            Dim VPG4 As New Point3D
            Dim vect2D As New devDept.Geometry.Vector2D
            Dim _ShapeLabelFont As Font = My.Settings.Set_3D_Label_Font


            For I = iiv To ei

                ' Builds a vertical rectangle over the segment from base point 0 to base point 1.
                ' VPG1 and VPG2 sit at top height zoAbs(0) and VPG3 and VPG4 at bottom height
                ' zuAbs(0), ordered around the outline. Only index 0 of the heights is read, so
                ' the top and bottom edges are level.
                VPG1.X = .VAreaObject(I).x1(0) - .Setup.ModelMinX
                VPG1.Y = .VAreaObject(I).y1(0) - .Setup.ModelMinY
                VPG1.Z = .VAreaObject(I).zoAbs(0)

                VPG2.X = .VAreaObject(I).x1(1) - .Setup.ModelMinX
                VPG2.Y = .VAreaObject(I).y1(1) - .Setup.ModelMinY
                VPG2.Z = .VAreaObject(I).zoAbs(0)

                VPG3.X = .VAreaObject(I).x1(1) - .Setup.ModelMinX
                VPG3.Y = .VAreaObject(I).y1(1) - .Setup.ModelMinY
                VPG3.Z = .VAreaObject(I).zuAbs(0)

                VPG4.X = .VAreaObject(I).x1(0) - .Setup.ModelMinX
                VPG4.Y = .VAreaObject(I).y1(0) - .Setup.ModelMinY
                VPG4.Z = .VAreaObject(I).zuAbs(0)

                Dim quad51 As New Eyeshot.Entities.Quad(VPG1, VPG2, VPG3, VPG4)
                quad51.ColorMethod = 0
                quad51.Color = My.Settings.Set_3D_sFq_Color
                quad51.Selectable = True
                quad51.EntityData = New CustomData(I, CStr(Objektarten.SenkrechteFlächenquelle))


                ' The color override is applied here, before the quad is added to the entities.
                If .VAreaObject(I).Values_3D.Length > 3 Then
                    Dim V3dInter As New VALUES_3D_Interpreter(.VAreaObject(I).Values_3D)

                    If (Not IsNothing(V3dInter)) Then
                        If V3dInter._IS_Color = True Then quad51.Color = V3dInter._COLOR
                        If V3dInter._IS_Color = True Then quad51.Color = V3dInter._COLOR

                        If V3dInter._IS_LABEL_IMAGE = True Then

                            Dim SFpicList As List(Of String)
                            SFpicList = Form1.CreatePicPaths(.VAreaObject(I).shpUID, .VAreaObject(I).LayerName)

                            If SFpicList.Count > 0 Then
                                Dim bitmap As System.Drawing.Bitmap = New Bitmap(SFpicList(0))
                                Dim scale As Integer = bitmap.Width / 200
                                If scale = 0 Then scale = 1
                                Dim sImage As System.Drawing.Image = bitmap.GetThumbnailImage(bitmap.Width / scale, bitmap.Height / scale, Nothing, Nothing)
                                bitmap.Dispose()

                                ' Image and text labels of this area are anchored at VPG1, at the
                                ' top height zoAbs(0).
                                Dim v3DLabelIMG As New devDept.Eyeshot.Labels.ImageOnly(VPG1.X, VPG1.Y, .VAreaObject(I).zoAbs(0), sImage)
                                control.Labels.Add(v3DLabelIMG)
                            End If

                        End If

                        If V3dInter._IS_LABEL_TEXT = True Then

                                vect2D.X = 0
                                vect2D.Y = 0
                                control.Labels.Add(New devDept.Eyeshot.Labels.LeaderAndText(VPG1.X, VPG1.Y, .VAreaObject(I).zoAbs(0), .VAreaObject(I).Komment, _ShapeLabelFont, My.Settings.Set_3D_Label_Color, vect2D))

                            End If

                        ' _IS_LABEL_TEXT_NR shows Nr_Komment instead of Komment. Both flags may be
                        ' set, which gives two labels at the same point.
                        If V3dInter._IS_LABEL_TEXT_NR = True Then

                                vect2D.X = 0
                                vect2D.Y = 0
                                control.Labels.Add(New devDept.Eyeshot.Labels.LeaderAndText(VPG1.X, VPG1.Y, .VAreaObject(I).zoAbs(0), .VAreaObject(I).Nr_Komment, _ShapeLabelFont, My.Settings.Set_3D_Label_Color, vect2D))

                            End If

                        End If
                End If

                control.Entities.Add(quad51)


                    'Label 
                    If Option3D.CheckBox5.Checked = True Then
                        ' This check-box label is independent of the Values_3D text label, so the
                        ' same comment can appear twice at VPG1.
                        If Not .VAreaObject(I).Komment = "-" Then

                            vect2D.X = 0
                            vect2D.Y = 0
                            Dim label1 As New devDept.Eyeshot.Labels.LeaderAndText(VPG1.X, VPG1.Y, .VAreaObject(I).zoAbs(0), .VAreaObject(I).Komment, _ShapeLabelFont, My.Settings.Set_3D_Label_Color, vect2D)
                            control.Labels.Add(label1)

                        End If

                    End If

                Next

        End With

    End Sub
    ''' <summary>Tested 11.06.2015</summary>
    Shared Sub MachHArea3D(ByRef control As devDept.Eyeshot.SingleViewportLayout, Optional ByVal _index As Integer = -1)

        ' Uses the same _index rule as MachVArea3D, applied to the HAQAnzahl horizontal area
        ' sources.
        With RKern

            Dim iiv, ei As Integer

            If _index = -1 Then
                iiv = 0
                ei = .HAQAnzahl - 1
            Else
                iiv = _index
                ei = _index
            End If

            Dim coordsNew() As Geometrie.Coord
            Dim I, I2, iia As Integer
            Dim vect2D As New devDept.Geometry.Vector2D
            Dim _ShapeLabelFont As Font = My.Settings.Set_3D_Label_Font


            Dim POffX As Single
            Dim POffY As Single
            Dim PZuAbs As Single


            For I = iiv To ei

                Dim VPG() As Point3D
                ReDim coordsNew(.HAreaObject(I).StpZahl)

                For I3 = 0 To .HAreaObject(I).StpZahl - 1

                    coordsNew(I3 + 1).X = .HAreaObject(I).x1(I3)
                    coordsNew(I3 + 1).Y = .HAreaObject(I).y1(I3)

                Next

                ' iiv and ei are reused as the vertex range of the current area. The outer For
                ' evaluated its bounds once on entry, so this does not change which areas are
                ' drawn.
                iiv = 0
                ei = .HAreaObject(I).StpZahl - 2

                iia = 1

                ' Every vertex takes the first height zAbs(0), so the area becomes a horizontal
                ' polygon.
                PZuAbs = .HAreaObject(I).zAbs(0)
                Dim mesh As Eyeshot.Entities.Mesh = New Eyeshot.Entities.Mesh()
                mesh.Color = My.Settings.Set_3D_Fq_Color


                ' VPG holds StpZahl points: StpZahl - 1 from the loop plus one closing point.
                ' StpZahl must be at least 1 for that closing slot to exist.
                ReDim VPG(.HAreaObject(I).StpZahl - 1)
                I2 = 0

                ' Copies vertices 0 to StpZahl - 2 and skips the last stored vertex. The closing
                ' slot is then filled with vertex 0 again. For example, with StpZahl 5, vertices 0
                ' to 3 go to VPG(0) to VPG(3), and VPG(4) repeats vertex 0.
                For I3 = iiv To ei Step iia

                    POffX = .HAreaObject(I).x1(I3) - .Setup.ModelMinX
                    POffY = .HAreaObject(I).y1(I3) - .Setup.ModelMinY

                    'Default 
                    VPG(I2) = New Point3D(POffX, POffY, PZuAbs)

                    I2 = I2 + 1

                Next

                ' From here on, POffX and POffY hold the first vertex, which is where every label
                ' of this area is placed.
                POffX = .HAreaObject(I).x1(iiv) - .Setup.ModelMinX
                POffY = .HAreaObject(I).y1(iiv) - .Setup.ModelMinY

                VPG(I2) = New Point3D(POffX, POffY, PZuAbs)

                If Option3D.CheckBox5.Checked = True Then
                    If Not .HAreaObject(I).Komment = "-" Then

                        vect2D.X = 0
                        vect2D.Y = 0
                        Dim label1 As New devDept.Eyeshot.Labels.LeaderAndText(POffX, POffY, PZuAbs, .HAreaObject(I).Komment, _ShapeLabelFont, My.Settings.Set_3D_Label_Color, vect2D)
                        control.Labels.Add(label1)


                    End If
                End If


                ' CreatePlanar builds a new flat mesh from the closed outline and replaces the
                ' mesh created earlier. That is why color and edge style are set again afterwards.
                mesh = Eyeshot.Entities.Mesh.CreatePlanar(VPG, Eyeshot.Entities.meshNatureType.Smooth)

                mesh.ColorMethod = 0
                mesh.EdgeStyle = Eyeshot.Entities.meshEdgeStyleType.HiddenThin

                mesh.Color = My.Settings.Set_3D_Fq_Color
                ' Pairs the area index with the Flächenquelle type for picking.
                mesh.EntityData = New CustomData(I, CStr(Objektarten.Flächenquelle))

                control.Entities.Add(mesh)

                '3D Settings    
                If Not IsNothing(.HAreaObject(I).Values_3D) Then
                    ' These overrides run after the mesh was added to the entities and change that
                    ' same mesh object.
                    If .HAreaObject(I).Values_3D.Length > 3 Then
                        Dim V3dInter As New VALUES_3D_Interpreter(.HAreaObject(I).Values_3D)

                        If (Not IsNothing(V3dInter)) Then
                            If V3dInter._IS_Color = True Then mesh.Color = V3dInter._COLOR


                            If V3dInter._IS_LABEL_IMAGE = True Then

                                Dim SFpicList As List(Of String)
                                SFpicList = Form1.CreatePicPaths(.HAreaObject(I).shpUID, .HAreaObject(I).LayerName)

                                If SFpicList.Count > 0 Then
                                    Dim bitmap As System.Drawing.Bitmap = New Bitmap(SFpicList(0))

                                    Dim scale As Integer = bitmap.Width / 200
                                    If scale = 0 Then scale = 1
                                    Dim sImage As System.Drawing.Image = bitmap.GetThumbnailImage(bitmap.Width / scale, bitmap.Height / scale, Nothing, Nothing)
                                    bitmap.Dispose()

                                    Dim v3DLabelIMG As New devDept.Eyeshot.Labels.ImageOnly(POffX, POffY, PZuAbs, sImage)
                                    control.Labels.Add(v3DLabelIMG)
                                End If

                            End If


                            If V3dInter._IS_LABEL_TEXT = True Then

                            vect2D.X = 0
                            vect2D.Y = 0
                            Dim label1 As New devDept.Eyeshot.Labels.LeaderAndText(POffX, POffY, PZuAbs, .HAreaObject(I).Komment, _ShapeLabelFont, My.Settings.Set_3D_Label_Color, vect2D)
                            control.Labels.Add(label1)
                            End If

                        If V3dInter._IS_LABEL_TEXT_NR = True Then

                                vect2D.X = 0
                                vect2D.Y = 0
                                Dim label1 As New devDept.Eyeshot.Labels.LeaderAndText(POffX, POffY, PZuAbs, .HAreaObject(I).Nr_Komment, _ShapeLabelFont, My.Settings.Set_3D_Label_Color, vect2D)
                                control.Labels.Add(label1)
                            End If

                        End If

                    End If
                End If

            Next

        End With

    End Sub


End Class
