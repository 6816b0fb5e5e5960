' Builds Eyeshot 3D entities for the land-use, ground and building objects held in the shared
' RKern instance and adds them to a SingleViewportLayout. Every routine shifts world coordinates
' by Setup.ModelMinX and ModelMinY, so the scene is drawn near the origin. Heights come from the
' super grid (with GOK as the fallback), from terrain sampling through GelandeHohe, or from each
' building's stored zAbs values. Most entities carry a CustomData with the object index and its
' Objektarten kind, which ties a picked entity back to its RKern list entry. The routines share no
' state apart from RKern and its Setup, so they can be called in any order.
Imports devDept.Graphics
Imports devDept.Eyeshot
Imports devDept
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Triangulation
Imports devDept.Geometry
Imports devDept.Eyeshot.Labels
Imports Rechenkern.Konstanten
Imports TatukGIS.NDK
Imports Rechenkern
Imports Rechenkern.modCommon


Partial Public Class Draw

    ''' <summary>
    ''' Draws each land-use polygon as one flat planar mesh lying 0.5 above the super-grid height
    ''' sampled at its first vertex, or 0.5 above Setup.GOK when there is no grid, no points, or a
    ''' no-data value.
    ''' </summary>
    Public Shared Sub MachLanduse3D(ByRef control As SingleViewportLayout)
        Dim RKern As Rechenkern.RKern
        RKern = Module1.RKern

        Dim i, StpZahl, aktObj As Integer
        Dim SCoord() As Rechenkern.Geometrie.Coord
        Dim GSuper_Z As Double


        Dim x, y As Single

        Dim ptr As Integer = 1 ' 0=beachte isConnected  | 1 = immer ein Punkt auch bei isConnected 

        ' GSuper_Z is reset for every object, so a no-data result for one polygon does not carry
        ' over to the next.
        For a = 0 To RKern.LanduseAnzahl - 1

            GSuper_Z = RKern.GridNoData
            If (Not RKern.SuperGrid_rk Is Nothing) AndAlso RKern.LandUseObject(a).StpZahl > 0 Then
                GSuper_Z = RKern.SuperGrid_rk.Get_Super_Z(RKern.LandUseObject(a).x1(0), RKern.LandUseObject(a).y1(0))
            End If

            If GSuper_Z = RKern.GridNoData Then
                GSuper_Z = RKern.Setup.GOK + 0.5
            Else
                GSuper_Z = GSuper_Z + 0.5
            End If

            aktObj = 0

            StpZahl = RKern.LandUseObject(a).StpZahl - 1

            ' StpZahl here is the point count minus one, so only polygons with at least three
            ' points are meshed.
            If StpZahl > 1 Then ' vorher >2 , dann wurden sehr kleine Flächen nicht versehen

                ' The array has StpZahl+1 slots: StpZahl outline points plus one closing copy of
                ' the first. For example, with 4 points the loop fills slots 0 to 3 and slot 4
                ' gets point 0 again.
                ReDim SCoord(RKern.LandUseObject(a).StpZahl)
                Dim mesh1 As devDept.Eyeshot.Entities.Mesh = New devDept.Eyeshot.Entities.Mesh()

                mesh1.Color = My.Settings.Set_3D_LandUse_Color

                Dim vertices(RKern.LandUseObject(a).StpZahl) As Point3D

                Dim z As Integer = 0
                For i = aktObj To StpZahl Step ptr

                    x = (RKern.LandUseObject(a).x1(i) - RKern.Setup.ModelMinX)
                    y = (RKern.LandUseObject(a).y1(i) - RKern.Setup.ModelMinY)

                    vertices(z) = New Point3D(x, y, GSuper_Z)
                    z = z + 1

                Next i

                ' Letztes Element = erstes Element füge es einfach hinzu

                x = (RKern.LandUseObject(a).x1(aktObj) - RKern.Setup.ModelMinX)
                y = (RKern.LandUseObject(a).y1(aktObj) - RKern.Setup.ModelMinY)

                vertices(z) = New Point3D(x, y, GSuper_Z)

                mesh1 = devDept.Eyeshot.Entities.Mesh.CreatePlanar(vertices, devDept.Eyeshot.Entities.meshNatureType.Plain)

                mesh1.ColorMethod = devDept.Eyeshot.Entities.colorMethodType.byEntity

                mesh1.EdgeStyle = devDept.Eyeshot.Entities.meshEdgeStyleType.IsoParametric

                mesh1.Color = My.Settings.Set_3D_LandUse_Color

                ' The index a and the land-use kind let selection code find the source
                ' LandUseObject.
                mesh1.EntityData = New CustomData(a, CStr(Objektarten.Nutzung)) 'landuse data

                control.Entities.Add(mesh1)

            End If
        Next

        RKern = Nothing
    End Sub

    ''' <summary>
    ''' Builds a filled ground surface for each ground object. It adds a regular grid of interior
    ''' points to the outline, runs a 2D Delaunay triangulation, and lifts the flat mesh to the
    ''' super-grid height at the first outline point plus 0.5.
    ''' </summary>
    Public Shared Sub MachGround3D_Triang(ByRef control As SingleViewportLayout)
        Dim RKern As Rechenkern.RKern
        RKern = Module1.RKern

        Dim i, StpZahl, aktObj As Integer
        Dim SCoord() As Rechenkern.Geometrie.Coord
        Dim xx, yy, GSuper_Z As Double


        Dim x, y As Single
        Dim z As Integer

        Dim pts_Triang As Delaunay
        Dim triangles As IndexTriangle()
        Dim Points_2D() As Point2D
        Dim a, b As Integer

        For a = 0 To RKern.GroundAnzahl - 1

            ReDim SCoord(RKern.GroundObject(a).StpZahl)

            StpZahl = RKern.GroundObject(a).StpZahl - 1
            aktObj = 0

            Dim ptr As Integer = 1 ' 0=beachte isConnected  | 1 = immer ein Punkt auch bei isConnected 

            Dim vertices As List(Of Point2D) = New List(Of Point2D)

            Dim d As Integer

            ' The bounding box is collected in world coordinates, not shifted ones, because the
            ' scanline intersections below are computed against the raw x1 and y1 values.
            Dim YMIN As Double = 9999999
            Dim xmin As Double = 99999999
            Dim YMAX As Double = -9999999
            Dim XMAX As Double = -99999999

            For b = 0 To StpZahl
                xmin = Math.Min(RKern.GroundObject(a).x1(b), xmin)
                YMIN = Math.Min(RKern.GroundObject(a).y1(b), YMIN)

                xmax = Math.Max(RKern.GroundObject(a).x1(b), xmax)
                ymax = Math.Max(RKern.GroundObject(a).y1(b), ymax)

                ' Outline points go in first, so the triangle indices returned by Delaunay address
                ' these same positions in the list.
                vertices.Add(New Point2D(RKern.GroundObject(a).x1(b) - RKern.Setup.ModelMinX, RKern.GroundObject(a).y1(b) - RKern.Setup.ModelMinY))
            Next

            Dim List_Schnitt As List(Of Point2D) = New List(Of Point2D)
            Dim MyComp As New Point2D_Comparer_X

            Dim sx As Double
            Dim sy As Double
            Dim vx As Double
            Dim vy As Double
            Dim px As Double
            Dim py As Double

            ' Horizontal scanlines run every 5 units across the bounding box. d is an Integer, so
            ' the limits are rounded. For example, YMIN 100 and YMAX 112 give scanlines at 100,
            ' 105 and 110.
            For d = YMIN To YMAX Step 5

                List_Schnitt.Clear()
                ' Each edge runs from point b to point b+1, so x1 and y1 must hold an entry at
                ' index StpZahl+1, which is the point count.
                For b = 0 To StpZahl

                    vx = RKern.GroundObject(a).x1(b)
                    vy = RKern.GroundObject(a).y1(b)
                    sx = RKern.GroundObject(a).x1(b + 1)
                    sy = RKern.GroundObject(a).y1(b + 1)

                    If SegmentsIntersectP(vx, vy, sx, sy, XMIN, d, xmax, d, px, py) Then
                        List_Schnitt.Add(New Point2D(px, py))
                    End If

                Next b

                ' The sorted crossings are used in pairs, as inside spans from the first X to the
                ' second. A scanline with an odd crossing count leaves its last crossing unpaired.
                If List_Schnitt.Count > 1 Then
                    List_Schnitt.Sort(MyComp)
                    For b = 0 To List_Schnitt.Count - 2 Step 2
                        ' fx is an Integer, so the span ends are rounded and points are placed
                        ' every 10 units. For example, a span from 20.0 to 43.7 gives fill points
                        ' at 20, 30 and 40.
                        For fx As Integer = List_Schnitt(b).X To List_Schnitt(b + 1).X Step 10
                            vertices.Add(New Point2D(fx - RKern.Setup.ModelMinX, List_Schnitt(b).Y - RKern.Setup.ModelMinY))
                        Next
                    Next
                End If

            Next d

            Dim mesh1 As devDept.Eyeshot.Entities.Mesh = New devDept.Eyeshot.Entities.Mesh()

            mesh1.Color = My.Settings.Set_3D_Ground_Color

            ' Points_2D is taken after all fill points have been added, so it matches the array
            ' passed to Delaunay index for index.
            Points_2D = vertices.ToArray 'Punkte in Einer Ebene

            z = 0
            ' This loop only leaves x and y behind. The statements after it then set them to the
            ' first outline point, which is used for the height lookup.
            For i = aktObj To StpZahl Step ptr

                x = (RKern.GroundObject(a).x1(i) - RKern.Setup.ModelMinX)
                y = (RKern.GroundObject(a).y1(i) - RKern.Setup.ModelMinY)

                z = z + 1
            Next i

            ' Letztes Element = erstes Element füge es einfach hinzu

            x = (RKern.GroundObject(a).x1(aktObj) - RKern.Setup.ModelMinX)
            y = (RKern.GroundObject(a).y1(aktObj) - RKern.Setup.ModelMinY)


            Dim ZAbs As Double
            pts_Triang = New Delaunay(vertices.ToArray, Nothing)
            pts_Triang.Triangulate(Nothing, triangles)


            Dim meshNeu As devDept.Eyeshot.Entities.Mesh = New devDept.Eyeshot.Entities.Mesh()

            meshNeu.Color = System.Drawing.Color.Green

            z = vertices.Count - 1

            ' Every vertex is placed at ZAbs, which is never assigned and so stays 0; the real
            ' height is applied by the Translate call below.
            ReDim meshNeu.Vertices(z)
            For I3 As Integer = 0 To z
                meshNeu.Vertices(I3) = New Point3D(Points_2D(I3).X, Points_2D(I3).Y, ZAbs)
            Next I3

            meshNeu.Triangles = triangles
            For Each pts As IndexTriangle In triangles

            Next

            ' The super grid is sampled at the first outline point, converted back to world
            ' coordinates by adding ModelMinX and ModelMinY.
            GSuper_Z = RKern.GridNoData
            If (Not RKern.SuperGrid_rk Is Nothing) Then
                GSuper_Z = RKern.SuperGrid_rk.Get_Super_Z(x + RKern.Setup.ModelMinX, y + RKern.Setup.ModelMinY)
            End If

            If GSuper_Z = RKern.GridNoData Then
                GSuper_Z = RKern.Setup.GOK + 0.5
            Else
                GSuper_Z = GSuper_Z + 0.5
            End If
            meshNeu.Translate(0, 0, GSuper_Z)

            meshNeu.EntityData = New CustomData(a, CStr(Objektarten.Gelände))

            control.Entities.Add(meshNeu)

        Next

        RKern = Nothing

    End Sub

    ''' <summary>
    ''' Draws each ground object's outline as one 3D polyline draped over the terrain. It subdivides
    ''' every segment and samples GelandeHohe at each sub-point, adding Setup.ZOffset3D.
    ''' </summary>
    Public Shared Sub MachGround3D_2(ByRef control As SingleViewportLayout)

        Dim i As Integer

        Dim xs As Double
        Dim ys As Double
        Dim xv As Double
        Dim yv As Double
        Dim IstGleich As Boolean
        Dim z1 As Double
        Dim ZAbs As Double
        Dim gh2 As Double
        Dim ZAbs_ As Double
        Dim POS_ZA As Integer
        Dim AktAbstand As Double
        Dim TransAbstand As Double
        Dim i4 As Integer
        Dim istkomplett As Boolean

        Dim font1 As System.Drawing.Font = My.Settings.Set_3D_Label_Font

        Dim x3, y3 As Double
        Dim AktAbstandFix As Double
        AktAbstandFix = 2

        ' The step is reassigned for each segment below; this value only initialises it.
        AktAbstandFix = RKern.Setup.GTeilAbstand

        For a = 0 To RKern.GroundAnzahl - 1

            Dim StpNeu As Integer = 0
            Dim LauflSum As Double = 0

            Dim ZAbs_Las_Punkt As Double

            Dim vertices As List(Of devDept.Geometry.Point3D) = New List(Of devDept.Geometry.Point3D)

            For i3 = 0 To RKern.GroundObject(a).StpZahl - 1

                xs = RKern.GroundObject(a).x1(i3)
                ys = RKern.GroundObject(a).y1(i3)
                xv = RKern.GroundObject(a).x1(i3 + 1)
                yv = RKern.GroundObject(a).y1(i3 + 1)

                ' Terrain heights at both ends of the segment decide how finely it is subdivided.
                RKern.GelandeHohe(False, xs, ys, -1, z1)
                RKern.GelandeHohe(False, xv, yv, -1, ZAbs_)

                AktAbstandFix = RKern.Setup.GTeilAbstand
                ' When the ends differ by less than 0.5 in height, the step grows to 500. A
                ' shorter segment then gets only one sample at its far end instead of points every
                ' GTeilAbstand.
                If Math.Abs(ZAbs_ - z1) < 0.5 Or Math.Abs(z1 - ZAbs_) < 0.5 Then
                    AktAbstandFix = 500
                End If

                LauflSum = Geometrie.Dist(xs, ys, xv, yv)

                Dim LaufuSumme As Double
                ZAbs = z1 + RKern.Setup.ZOffset3D

                LaufuSumme = 0
                ' Only the first segment contributes its start point. Later segments start where
                ' the previous one ended, so adding their start would duplicate a vertex.
                If vertices.Count = 0 Then 'Erster muss hinein!
                    Dim x_ As Double
                    Dim y_ As Double
                    Dim z_ As Double

                    x_ = RKern.GroundObject(a).x1(i3) - RKern.Setup.ModelMinX
                    y_ = RKern.GroundObject(a).y1(i3) - RKern.Setup.ModelMinY
                    z_ = z1 + RKern.Setup.ZOffset3D

                    vertices.Add(New devDept.Geometry.Point3D(x_, y_, z_))
                End If

                ' The loop advances along the segment by the step and asks KoordInAbstand for the
                ' point at that distance. It stops once KoordInAbstand sets IstGleich or the
                ' distance exceeds the length. For example, with length 12 and step 5, it asks for
                ' distances 5, 10 and 15.
                Do
                    LaufuSumme = LaufuSumme + AktAbstandFix
                    POS_ZA = Rechenkern.Geometrie.KoordInAbstand(LaufuSumme, xs, ys, xv, yv, x3, y3, IstGleich)
                    AktAbstand = LaufuSumme
                    If IstGleich = True Then
                        AktAbstand = LauflSum
                    End If
                    RKern.GelandeHohe(False, x3, y3, -1, gh2)
                    ZAbs = gh2 + RKern.Setup.ZOffset3D

                    Dim x_ As Double
                    Dim y_ As Double
                    Dim z_ As Double

                    x_ = x3 - RKern.Setup.ModelMinX
                    y_ = y3 - RKern.Setup.ModelMinY
                    z_ = ZAbs

                    vertices.Add(New devDept.Geometry.Point3D(x_, y_, z_))

                    ZAbs_Las_Punkt = ZAbs

                    If IstGleich = True Then Exit Do

                Loop Until LaufuSumme > LauflSum

            Next


            ' A LinearPath needs at least two vertices, so objects that produced only one point
            ' are skipped.
            If vertices.Count > 1 Then
                Dim lin As LinearPath = New LinearPath(vertices.ToArray)
                lin.Selectable = True
                lin.EntityData = New CustomData(a, CStr(Objektarten.Gelände))

                control.Entities.Add(lin)

            End If

        Next

    End Sub


    ''' <summary>
    ''' Erstellt Strecken/Linienelemente 3D
    ''' </summary>
    ''' <param name="control"></param>
    ''' <param name="PXArray">X-Koordinaten in Array</param>
    ''' <param name="PYArray"></param>
    ''' <param name="Farbe"></param>
    ''' <param name="_Thickness">Dicke in Meter!</param>
    ''' <remarks></remarks>

    Public Shared Sub Mach3D_Line_Auf_Gelände(ByRef control As SingleViewportLayout, PXArray() As Double, PYArray() As Double, Farbe As System.Drawing.Color, _Thickness As Single)

        Dim ZAbs As Double
        Dim ZAbs_ As Double = 0

        Dim AktAbstandFix As Double
        AktAbstandFix = 2


        Dim AktAbstand As Double
        Dim GanzeStrecke As Double = 0
        Dim LaufuSumme As Double
        Dim istkomplett As Boolean
        Dim zAbs_Las_Punkt As Double
        Dim IstGleich As Boolean

        Dim z1 As Double
        Dim gh2 As Double
        Dim xs, ys, xv, yv As Double
        Dim POS_ZA As Integer
        Dim x3, y3 As Double

        AktAbstandFix = RKern.Setup.GTeilAbstand
        GanzeStrecke = 0
        POS_ZA = 0

        Dim vertices As List(Of devDept.Geometry.Point3D) = New List(Of devDept.Geometry.Point3D)

        ' Each pass handles the segment from point i3 to point i3+1. An array with fewer than two
        ' points produces no segments and no entity.
        For i3 = 0 To PXArray.Length - 2

            xs = PXArray(i3)
            ys = PYArray(i3)
            xv = PXArray(i3 + 1)
            yv = PYArray(i3 + 1)

            RKern.GelandeHohe(False, xs, ys, -1, z1)
            RKern.GelandeHohe(False, xv, yv, -1, ZAbs_)

            AktAbstandFix = RKern.Setup.GTeilAbstand
            ' A height change below 0.5 between the segment ends switches to a 500-unit step, so
            ' nearly level segments get few samples.
            If Math.Abs(ZAbs_ - z1) < 0.5 Or Math.Abs(z1 - ZAbs_) < 0.5 Then
                AktAbstandFix = 500
            End If

            GanzeStrecke = Geometrie.Dist(xs, ys, xv, yv)

            ZAbs = z1 + RKern.Setup.ZOffset3D
            zAbs_Las_Punkt = ZAbs

            LaufuSumme = 0
            ' The start point is added only for the very first segment, so each shared corner
            ' appears once in the path.
            If vertices.Count = 0 Then 'Erster muss hinein!
                Dim x_ As Double
                Dim y_ As Double
                Dim z_ As Double

                x_ = PXArray(i3) - RKern.Setup.ModelMinX
                y_ = PYArray(i3) - RKern.Setup.ModelMinY
                z_ = z1 + RKern.Setup.ZOffset3D

                vertices.Add(New devDept.Geometry.Point3D(x_, y_, z_))
            End If

            ' The sampled points are appended in order along the segment. The last sample, at the
            ' end reported through IstGleich, becomes the start of the next segment.
            Do
                LaufuSumme = LaufuSumme + AktAbstandFix
                POS_ZA = Rechenkern.Geometrie.KoordInAbstand(LaufuSumme, xs, ys, xv, yv, x3, y3, IstGleich)
                AktAbstand = LaufuSumme
                If IstGleich = True Then
                    AktAbstand = GanzeStrecke
                End If
                RKern.GelandeHohe(False, x3, y3, -1, gh2)
                ZAbs = gh2 + RKern.Setup.ZOffset3D

                Dim x_ As Double
                Dim y_ As Double
                Dim z_ As Double

                x_ = x3 - RKern.Setup.ModelMinX
                y_ = y3 - RKern.Setup.ModelMinY
                z_ = ZAbs

                vertices.Add(New devDept.Geometry.Point3D(x_, y_, z_))

                zAbs_Las_Punkt = ZAbs

                If IstGleich = True Then Exit Do

            Loop Until LaufuSumme > GanzeStrecke

        Next

        ' No CustomData is attached here, unlike the ground outlines, so these lines cannot be
        ' mapped back to an RKern object.
        If vertices.Count > 1 Then
            Dim lin As LinearPath = New LinearPath(vertices.ToArray)
            lin.Selectable = True

            control.Entities.Add(lin)
        End If

    End Sub


    Private Function ThumbNailAbort() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' Erzeugt das mesh Gebäude 3D nach ZAVG; es erhält typischerweise einen gesamten 3D - Viewport
    ''' </summary>
    ''' <param name="control"></param>
    ''' <remarks>Typischer Aufruf: 1 x durch manu Betätigung des button2 aus Options3D oder durch manu change entsprechenden Wertes der Inputbox</remarks>
    Public Shared Sub MachBuilding3D(ByRef control As SingleViewportLayout, Optional _index As Integer = -1)

        Dim centroidText As Vector2D = New Vector2D()
        centroidText.X = 1
        centroidText.Y = 1

        Dim font1 As System.Drawing.Font = My.Settings.Set_3D_Label_Font
        Dim font_R As System.Drawing.Font = My.Settings.Set_3D_Label_Font


        ' All edges in shaded mode use one colour, not per-entity colours.
        control.Shaded.EdgeColorMethod = devDept.Eyeshot.edgeColorMethodType.SingleColor

        With Module1.RKern

            Dim von As Integer
            Dim bis As Integer

            If _index = -1 Then
                von = 0
                bis = .BuildingAnzahl - 1
            Else
                von = _index
                bis = _index
            End If

            For iCount As Integer = von To bis
                Try

                    Dim VAL3D As VALUES_3D_Interpreter
                    ' Only outlines with more than three stored points are drawn; smaller ones are
                    ' skipped without a message.
                    If .BuildingObject(iCount).StpZahl > 3 Then
                        Dim aktObj As Integer = 0
                        ' The roof takes stored points 0 to StpZahl-2 and then point 0 again,
                        ' while the walls below use every edge up to point StpZahl-1. For example,
                        ' with 5 points the roof is 0,1,2,3,0 and the walls are 0-1, 1-2, 2-3 and
                        ' 3-4.
                        Dim StpZahl As Integer = .BuildingObject(iCount).StpZahl - 2
                        Dim ptr As Integer = 1

                        Dim mesh1 As devDept.Eyeshot.Entities.Mesh = New devDept.Eyeshot.Entities.Mesh()
                        Dim vertices(.BuildingObject(iCount).StpZahl - 1) As Point3D

                        Dim x As Single
                        Dim y As Single
                        Dim z As Single
                        Dim z2 As Single
                        Dim ZAbs As Single
                        Dim zGel As Single

                        Dim z3 As Integer = 0
                        ' With a nonzero DELTA_Z, the wall foot is the roof height minus DELTA_Z;
                        ' for example, zAbs(0) 120 and DELTA_Z 8 give 112. Otherwise the stored
                        ' ZMin_Gel is used.
                        If Math.Abs(.BuildingObject(iCount).DELTA_Z) > 0 Then
                            zGel = .BuildingObject(iCount).zAbs(0) - .BuildingObject(iCount).DELTA_Z
                        Else
                            zGel = .BuildingObject(iCount).ZMin_Gel ' Wäre richtig wenn Reset über UI funkt
                        End If

                        ' Every roof vertex uses zAbs(0), so the roof is always horizontal even if
                        ' later zAbs entries differ.
                        ZAbs = .BuildingObject(iCount).zAbs(0) 'Zwang auf Gleiche Höhe

                        For i As Integer = aktObj To StpZahl Step ptr

                            x = (.BuildingObject(iCount).x1(i) - .Setup.ModelMinX)
                            y = (.BuildingObject(iCount).y1(i) - .Setup.ModelMinY)

                            vertices(z3) = New Point3D(x, y, ZAbs)
                            z3 = z3 + 1

                        Next i

                        ' After this, x and y hold the first outline point, which is also where
                        ' the comment label is anchored.
                        x = (.BuildingObject(iCount).x1(aktObj) - .Setup.ModelMinX)
                        y = (.BuildingObject(iCount).y1(aktObj) - .Setup.ModelMinY)

                        vertices(z3) = New Point3D(x, y, ZAbs)

                        ' An empty Values_3D string means no per-building overrides; a non-empty
                        ' string is parsed into colour and label switches.
                        If .BuildingObject(iCount).Values_3D = "" Then
                            VAL3D = Nothing
                        Else
                            VAL3D = New VALUES_3D_Interpreter(.BuildingObject(iCount).Values_3D)
                        End If

                        ' A text label is added only when the option checkbox is on and the
                        ' comment is not the placeholder "-".
                        If Option3D.CheckBox4.Checked = True AndAlso .BuildingObject(iCount).Komment <> "-" Then

                            control.Labels.Add(New devDept.Eyeshot.Labels.LeaderAndText(x, y, ZAbs, .BuildingObject(iCount).Komment, font1, My.Settings.Set_3D_Label_Color, centroidText))

                        End If

                        mesh1 = devDept.Eyeshot.Entities.Mesh.CreatePlanar(vertices, devDept.Eyeshot.Entities.meshNatureType.Plain)

                        mesh1.ColorMethod = devDept.Eyeshot.Entities.colorMethodType.byEntity

                        mesh1.EdgeStyle = devDept.Eyeshot.Entities.meshEdgeStyleType.IsoParametric

                        mesh1.Color = My.Settings.Set_3D_BuildungRoof_Color


                        mesh1.EntityData = New CustomData(iCount, CStr(Objektarten.Gebäude))

                        If IsNothing(VAL3D) = False Then
                            ' The optional second colour replaces the default roof colour.
                            If VAL3D._IS_Color2 = True Then
                                mesh1.Color = VAL3D._COLOR2
                            End If

                            If VAL3D._IS_LABEL_IMAGE = True Then
                                Dim sList As List(Of String) = Form1.CreatePicPaths(CInt(Module1.RKern.BuildingObject(iCount).UID), Module1.RKern.BuildingObject(iCount).LayerName)
                                If sList.Count > 0 Then


                                    Dim dPic As New System.Drawing.Bitmap(sList(0))
                                    ' The scale factor is rounded to an Integer and kept at least
                                    ' 1, so only wide images shrink. For example, width 1000 gives
                                    ' 5 (a 200-pixel thumbnail), while width 250 gives 1 and stays
                                    ' unscaled.
                                    Dim imagescale As Integer = dPic.Width / 200
                                    If imagescale < 1 Then imagescale = 1
                                    Dim imnew As System.Drawing.Image = dPic.GetThumbnailImage(dPic.Width / imagescale, dPic.Height / imagescale, Nothing, New System.IntPtr())
                                    ' The source bitmap is released once the thumbnail copy
                                    ' exists, which frees the file it was loaded from.
                                    dPic.Dispose()

                                    Dim obj As New devDept.Eyeshot.Labels.ImageOnly(Module1.RKern.BuildingObject(iCount).x1(0) - Module1.RKern.Setup.ModelMinX, Module1.RKern.BuildingObject(iCount).y1(0) - Module1.RKern.Setup.ModelMinY, Module1.RKern.BuildingObject(iCount).zAbs(0), imnew)



                                    control.Labels.Add(obj)
                                End If

                            End If

                            If VAL3D._IS_LABEL_TEXT = True Then
                                control.Labels.Add(New devDept.Eyeshot.Labels.LeaderAndText(Module1.RKern.BuildingObject(iCount).x1(0) - Module1.RKern.Setup.ModelMinX, Module1.RKern.BuildingObject(iCount).y1(0) - Module1.RKern.Setup.ModelMinY, Module1.RKern.BuildingObject(iCount).zAbs(0), Module1.RKern.BuildingObject(iCount).Komment, font_R, My.Settings.Set_3D_Label_Color, centroidText))
                            End If
                        End If

                        control.Entities.Add(mesh1)
                        'Wand: Jetzt etwas Aufwendiges und Rechenintensives!

                        For I2 As Integer = 1 To .BuildingObject(iCount).StpZahl - 1

                            x = (.BuildingObject(iCount).x1(I2 - 1) - .Setup.ModelMinX)
                            y = (.BuildingObject(iCount).y1(I2 - 1) - .Setup.ModelMinY)
                            z = (.BuildingObject(iCount).x1(I2) - .Setup.ModelMinX)
                            z2 = (.BuildingObject(iCount).y1(I2) - .Setup.ModelMinY)

                            Dim Wand As devDept.Eyeshot.Entities.Quad

                            ' ptr is fixed at 1 above, so the walls always use the first corner
                            ' order: foot start, foot end, top end, top start.
                            If ptr = 1 Then
                                Wand = New devDept.Eyeshot.Entities.Quad(x, y, zGel, z, z2, zGel, z, z2, ZAbs, x, y, ZAbs)
                            Else
                                Wand = New devDept.Eyeshot.Entities.Quad(x, y, zGel, x, y, ZAbs, z, z2, ZAbs, z, z2, zGel)
                            End If

                            Wand.ColorMethod = devDept.Eyeshot.Entities.colorMethodType.byEntity
                            Wand.LineTypeMethod = devDept.Eyeshot.Entities.colorMethodType.byEntity
                            Wand.Color = My.Settings.Set_3D_BuildingWal_Color

                            If IsNothing(VAL3D) = False Then
                                ' The optional first colour replaces the default wall colour on
                                ' every wall of this building.
                                If VAL3D._IS_Color = True Then
                                    Wand.Color = VAL3D._COLOR
                                End If
                            End If

                            Wand.EntityData = New CustomData(iCount, CStr(Objektarten.Gebäude))

                            control.Entities.Add(Wand)
                        Next
                    End If
                Catch ex As Exception
                    'Bunte Liste mit Problemen für den Benutzer aufzeichnen und mit Benutzer kommuni-zieren!
                    RKern.AddMessage(1, RKern.BuildingObject(iCount).LayerName, RKern.BuildingObject(iCount).UID)

                End Try

            Next

        End With

    End Sub
End Class
