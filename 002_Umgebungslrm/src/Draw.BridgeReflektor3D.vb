' Builds Eyeshot 3D scene content from the calculation core held in Module1.RKern: bridges become
' a flat roof mesh plus vertical wall quads, and 3D reflectors become pairs of triangles with
' optional name and image labels. Both builders read the shared core, subtract Setup.ModelMinX and
' ModelMinY from every X and Y so the scene sits near a local origin while Z stays absolute, and
' tag each entity with a CustomData of object index and kind. Default colours come from
' My.Settings and are overridden per object when its Values_3D string parses with a colour flag.
' Entities go into control.Entities and labels into control.Labels of the layout passed in.
' DodekaederFeld separately fills a caller-supplied array with a fixed table of points scaled by a
' size factor, and MyTriangle is the triangle type the reflector builder uses.
Imports Htmlcode.ClassHTMLCode
Imports Eval
Imports TatukGIS.NDK
Imports System.Math
Imports Umgebungslärm.Calculations


Imports devDept.Eyeshot
Imports devDept.Eyeshot.Entities
Imports devDept.Graphics
Imports devDept.Geometry
Imports devDept.Eyeshot.Labels


Partial Public Class Draw

    ''' <summary>
    ''' Fills indices 0 to 107 of ncp, so the caller must pass an array with at least 108 elements;
    ''' ByRef is not used to reallocate it. Every coordinate is a fixed constant times sz, so sz = 2
    ''' doubles each point's distance from the origin, a negative sz mirrors the set through the
    ''' origin, and sz = 0 collapses all points onto the origin.
    ''' </summary>
    Public Shared Sub DodekaederFeld(ByVal sz As Double, ByRef ncp() As Point3D)
        ncp(0) = New Point3D(0.0 * sz, 0, 1.070466 * sz)
        ncp(1) = New Point3D(0.7136442 * sz, 0, 0.7978784 * sz)
        ncp(2) = New Point3D(0.7978784 * sz, 0.618034 * sz, 0.3568221 * sz)
        ncp(3) = New Point3D(0.7978784 * sz, 0.618034 * sz, 0.3568221 * sz)
        ncp(4) = New Point3D(-0.3568221 * sz, 0.618034 * sz, 0.7978784 * sz)
        ncp(5) = New Point3D(0.0 * sz, 0, 1.070466 * sz)
        ncp(6) = New Point3D(0.7978784 * sz, 0.618034 * sz, 0.3568221 * sz)
        ncp(7) = New Point3D(0.1362939 * sz, 1 * sz, 0.3568221 * sz)
        ncp(8) = New Point3D(-0.3568221 * sz, 0.618034 * sz, 0.7978784 * sz)
        ncp(9) = New Point3D(0.0 * sz, 0, 1.070466 * sz)
        ncp(10) = New Point3D(-0.3568221 * sz, 0.618034 * sz, 0.7978784 * sz)
        ncp(11) = New Point3D(-0.9341724 * sz, 0.381966 * sz, 0.3568221 * sz)
        ncp(12) = New Point3D(-0.9341724 * sz, 0.381966 * sz, 0.3568221 * sz)
        ncp(13) = New Point3D(-0.3568221 * sz, -0.618034 * sz, 0.7978784 * sz)
        ncp(14) = New Point3D(0.0 * sz, 0, 1.070466 * sz)
        ncp(15) = New Point3D(-0.9341724 * sz, 0.381966 * sz, 0.3568221 * sz)
        ncp(16) = New Point3D(-0.9341724 * sz, -0.381966 * sz, 0.3568221 * sz)
        ncp(17) = New Point3D(-0.3568221 * sz, -0.618034 * sz, 0.7978784 * sz)
        ncp(18) = New Point3D(0.0 * sz, 0, 1.070466 * sz)
        ncp(19) = New Point3D(-0.3568221 * sz, -0.618034 * sz, 0.7978784 * sz)
        ncp(20) = New Point3D(0.1362939 * sz, -1 * sz, 0.3568221 * sz)
        ncp(21) = New Point3D(0.1362939 * sz, -1 * sz, 0.3568221 * sz)
        ncp(22) = New Point3D(0.7136442 * sz, 0, 0.7978784 * sz)
        ncp(23) = New Point3D(0.0 * sz, 0, 1.070466 * sz)

        ' From here on the table is written in blocks of nine consecutive indices, with a final
        ' block of three (105 to 107).
        ncp(24) = New Point3D(0.1362939 * sz, -1 * sz, 0.3568221 * sz)
        ncp(25) = New Point3D(0.7978784 * sz, -0.618034 * sz, 0.3568221 * sz)
        ncp(26) = New Point3D(0.7136442 * sz, 0, 0.7978784 * sz)
        ncp(27) = New Point3D(0.7136442 * sz, 0, 0.7978784 * sz)
        ncp(28) = New Point3D(0.7978784 * sz, -0.618034 * sz, 0.3568221 * sz)
        ncp(29) = New Point3D(0.9341724 * sz, -0.381966 * sz, -0.3568221 * sz)
        ncp(30) = New Point3D(0.9341724 * sz, -0.381966 * sz, -0.3568221 * sz)
        ncp(31) = New Point3D(0.7978784 * sz, 0.618034 * sz, 0.3568221 * sz)
        ncp(32) = New Point3D(0.7136442 * sz, 0, 0.7978784 * sz)

        ncp(33) = New Point3D(0.9341724 * sz, -0.381966 * sz, -0.3568221 * sz)
        ncp(34) = New Point3D(0.9341724 * sz, 0.381966 * sz, -0.3568221 * sz)
        ncp(35) = New Point3D(0.7978784 * sz, 0.618034 * sz, 0.3568221 * sz)
        ncp(36) = New Point3D(-0.3568221 * sz, 0.618034 * sz, 0.7978784 * sz)
        ncp(37) = New Point3D(0.1362939 * sz, 1 * sz, 0.3568221 * sz)
        ncp(38) = New Point3D(-0.1362939 * sz, 1 * sz, -0.3568221 * sz)
        ncp(39) = New Point3D(-0.1362939 * sz, 1 * sz, -0.3568221 * sz)
        ncp(40) = New Point3D(-0.9341724 * sz, 0.381966 * sz, 0.3568221 * sz)
        ncp(41) = New Point3D(-0.3568221 * sz, 0.618034 * sz, 0.7978784 * sz)

        ncp(42) = New Point3D(-0.1362939 * sz, 1 * sz, -0.3568221 * sz)
        ncp(43) = New Point3D(-0.7978784 * sz, 0.618034 * sz, -0.3568221 * sz)
        ncp(44) = New Point3D(-0.9341724 * sz, 0.381966 * sz, 0.3568221 * sz)
        ncp(45) = New Point3D(-0.3568221 * sz, -0.618034 * sz, 0.7978784 * sz)
        ncp(46) = New Point3D(-0.9341724 * sz, -0.381966 * sz, 0.3568221 * sz)
        ncp(47) = New Point3D(-0.7978784 * sz, -0.618034 * sz, -0.3568221 * sz)
        ncp(48) = New Point3D(-0.7978784 * sz, -0.618034 * sz, -0.3568221 * sz)
        ncp(49) = New Point3D(0.1362939 * sz, -1 * sz, 0.3568221 * sz)
        ncp(50) = New Point3D(-0.3568221 * sz, -0.618034 * sz, 0.7978784 * sz)

        ncp(51) = New Point3D(-0.7978784 * sz, -0.618034 * sz, -0.3568221 * sz)
        ncp(52) = New Point3D(-0.1362939 * sz, -1 * sz, -0.3568221 * sz)
        ncp(53) = New Point3D(0.1362939 * sz, -1 * sz, 0.3568221 * sz)
        ncp(54) = New Point3D(0.7978784 * sz, 0.618034 * sz, 0.3568221 * sz)
        ncp(55) = New Point3D(0.9341724 * sz, 0.381966 * sz, -0.3568221 * sz)
        ncp(56) = New Point3D(0.3568221 * sz, 0.618034 * sz, -0.7978784 * sz)
        ncp(57) = New Point3D(0.3568221 * sz, 0.618034 * sz, -0.7978784 * sz)
        ncp(58) = New Point3D(0.1362939 * sz, 1 * sz, 0.3568221 * sz)
        ncp(59) = New Point3D(0.7978784 * sz, 0.618034 * sz, 0.3568221 * sz)

        ncp(60) = New Point3D(0.3568221 * sz, 0.618034 * sz, -0.7978784 * sz)
        ncp(61) = New Point3D(-0.1362939 * sz, 1 * sz, -0.3568221 * sz)
        ncp(62) = New Point3D(0.1362939 * sz, 1 * sz, 0.3568221 * sz)
        ncp(63) = New Point3D(0.7978784 * sz, -0.618034 * sz, 0.3568221 * sz)
        ncp(64) = New Point3D(0.1362939 * sz, -1 * sz, 0.3568221 * sz)
        ncp(65) = New Point3D(-0.1362939 * sz, -1 * sz, -0.3568221 * sz)
        ncp(66) = New Point3D(-0.1362939 * sz, -1 * sz, -0.3568221 * sz)
        ncp(67) = New Point3D(0.9341724 * sz, -0.381966 * sz, -0.3568221 * sz)
        ncp(68) = New Point3D(0.7978784 * sz, -0.618034 * sz, 0.3568221 * sz)

        ncp(69) = New Point3D(-0.1362939 * sz, -1 * sz, -0.3568221 * sz)
        ncp(70) = New Point3D(0.3568221 * sz, -0.618034 * sz, -0.7978784 * sz)
        ncp(71) = New Point3D(0.9341724 * sz, -0.381966 * sz, -0.3568221 * sz)
        ncp(72) = New Point3D(-0.9341724 * sz, 0.381966 * sz, 0.3568221 * sz)
        ncp(73) = New Point3D(-0.7978784 * sz, 0.618034 * sz, -0.3568221 * sz)
        ncp(74) = New Point3D(-0.7136442 * sz, 0, -0.7978784 * sz)
        ncp(75) = New Point3D(-0.7136442 * sz, 0, -0.7978784 * sz)
        ncp(76) = New Point3D(-0.9341724 * sz, -0.381966 * sz, 0.3568221 * sz)
        ncp(77) = New Point3D(-0.9341724 * sz, 0.381966 * sz, 0.3568221 * sz)

        ncp(78) = New Point3D(-0.7136442 * sz, 0, -0.7978784 * sz)
        ncp(79) = New Point3D(-0.7978784 * sz, -0.618034 * sz, -0.3568221 * sz)
        ncp(80) = New Point3D(-0.9341724 * sz, -0.381966 * sz, 0.3568221 * sz)
        ncp(81) = New Point3D(0.9341724 * sz, 0.381966 * sz, -0.3568221 * sz)
        ncp(82) = New Point3D(0.9341724 * sz, -0.381966 * sz, -0.3568221 * sz)
        ncp(83) = New Point3D(0.3568221 * sz, -0.618034 * sz, -0.7978784 * sz)
        ncp(84) = New Point3D(0.3568221 * sz, -0.618034 * sz, -0.7978784 * sz)
        ncp(85) = New Point3D(0.3568221 * sz, 0.618034 * sz, -0.7978784 * sz)
        ncp(86) = New Point3D(0.9341724 * sz, 0.381966 * sz, -0.3568221 * sz)

        ncp(87) = New Point3D(0.3568221 * sz, -0.618034 * sz, -0.7978784 * sz)
        ncp(88) = New Point3D(0, 0, -1.070466 * sz)
        ncp(89) = New Point3D(0.3568221 * sz, 0.618034 * sz, -0.7978784 * sz)
        ncp(90) = New Point3D(-0.7978784 * sz, 0.618034 * sz, -0.3568221 * sz)
        ncp(91) = New Point3D(-0.1362939 * sz, 1 * sz, -0.3568221 * sz)
        ncp(92) = New Point3D(0.3568221 * sz, 0.618034 * sz, -0.7978784 * sz)
        ncp(93) = New Point3D(0.3568221 * sz, 0.618034 * sz, -0.7978784 * sz)
        ncp(94) = New Point3D(-0.7136442 * sz, 0, -0.7978784 * sz)
        ncp(95) = New Point3D(-0.7978784 * sz, 0.618034 * sz, -0.3568221 * sz)

        ncp(96) = New Point3D(0.3568221 * sz, 0.618034 * sz, -0.7978784 * sz)
        ncp(97) = New Point3D(0, 0, -1.070466 * sz)
        ncp(98) = New Point3D(-0.7136442 * sz, 0, -0.7978784 * sz)
        ncp(99) = New Point3D(-0.1362939 * sz, -1 * sz, -0.3568221 * sz)
        ncp(100) = New Point3D(-0.7978784 * sz, -0.618034 * sz, -0.3568221 * sz)
        ncp(101) = New Point3D(-0.7136442 * sz, 0, -0.7978784 * sz)
        ncp(102) = New Point3D(-0.7136442 * sz, 0, -0.7978784 * sz)
        ncp(103) = New Point3D(0.3568221 * sz, -0.618034 * sz, -0.7978784 * sz)
        ncp(104) = New Point3D(-0.1362939 * sz, -1 * sz, -0.3568221 * sz)

        ncp(105) = New Point3D(-0.7136442 * sz, 0, -0.7978784 * sz)
        ncp(106) = New Point3D(0, 0, -1.070466 * sz)
        ncp(107) = New Point3D(0.3568221 * sz, -0.618034 * sz, -0.7978784 * sz)


    End Sub
    Partial Public Class MyTriangle
        Inherits Entities.Triangle

        Public ID As Integer

        ''' <summary>
        ''' Hold the corner points, texture index and texture coordinates handed to the protected
        ''' constructor, alongside the copies given to the base Triangle.
        ''' </summary>
        Private _Typ As String
        Private _p1 As Point3D
        Private _p2 As Point3D
        Private _p3 As Point3D
        Private _textureIndex As Integer
        Private _tc1 As System.Drawing.PointF
        Private _tc2 As System.Drawing.PointF
        Private _tc3 As System.Drawing.PointF
        ' Constructors
        Public Sub New(ByVal p1 As Point3D, ByVal p2 As Point3D, ByVal p3 As Point3D, ByVal color As Color)
            ' Sets the geometry through the base constructor, then applies the given colour and
            ' switches the colour method to byEntity so the entity's own Color is drawn instead of
            ' its layer's colour.
            MyBase.New(p1, p2, p3)
            Me.Color = color
            Me.ColorMethod = colorMethodType.byEntity
        End Sub


        '
        ' Zusammenfassung:
        '     Initializes a new instance of the class.
        '
        Public Sub New(ByVal x1W As Single, ByVal y1W As Single, ByVal z1W As Single, ByVal x2W As Single, ByVal y2W As Single, ByVal z2W As Single, ByVal x3W As Single, ByVal y3W As Single, ByVal z3W As Single, ByVal Color As Color)
            MyBase.New(x1W, y1W, z1W, x2W, y2W, z2W, x3W, y3W, z3W)
        End Sub

        ''' <summary>
        ''' Texture-aware constructor: passes the corners to the base and also keeps them, with the
        ''' texture index and the three texture coordinates, in this class's private fields.
        ''' </summary>
        Protected Sub New(ByVal p1 As Point3D, ByVal p2 As Point3D, ByVal p3 As Point3D, ByVal textureIndex As Integer, ByVal tc1 As System.Drawing.PointF, ByVal tc2 As System.Drawing.PointF, ByVal tc3 As System.Drawing.PointF)

            MyBase.New(p1, p2, p3)
            Me._p1 = p1
            Me._p2 = p2
            Me._p3 = p3

            Me._textureIndex = textureIndex
            Me._tc1 = tc1
            Me._tc2 = tc2
            Me._tc3 = tc3

        End Sub
    End Class

    ''' <summary>
    ''' Creates one roof mesh and a run of wall quads for each bridge in the core. Each bridge is a
    ''' slab 0.4 units thick centred on its first absolute height zAbs(0), outlined by its StpZahl
    ''' stored X/Y points.
    ''' </summary>
    Public Shared Sub MachBridge3D(ByRef control As devDept.Eyeshot.SingleViewportLayout)

        ' Local shortcut to the shared core; all bridge data and the model offset are read through
        ' it.
        Dim RKern As Rechenkern.RKern = Module1.RKern

        Dim b As Integer
        For b = 0 To RKern.BridgeAnzahl - 1

            ' Sized StpZahl + 1 and filled from index 1, so poly(1) to poly(StpZahl) hold input
            ' points 0 to StpZahl - 1 and poly(0) stays unused.
            Dim poly(RKern.BridgeObject(b).StpZahl) As Rechenkern.Geometrie.Coord
            ' Bottom and top faces of the slab: for zAbs(0) = 10 these are 9.8 and 10.2.
            Dim Z_BB1 As Single = RKern.BridgeObject(b).zAbs(0) - 0.2
            Dim Z_BB2 As Single = RKern.BridgeObject(b).zAbs(0) + 0.2

            For i = 0 To RKern.BridgeObject(b).StpZahl - 1
                poly(i + 1).X = RKern.BridgeObject(b).x1(i)
                poly(i + 1).Y = RKern.BridgeObject(b).y1(i)
            Next

            Dim I1 As Integer
            Dim I2 As Integer
            I1 = 0
            ' The roof takes input points I1 to I2, that is 0 to StpZahl - 2, leaving out the last
            ' stored point.
            I2 = RKern.BridgeObject(b).StpZahl - 2


            ' Step width for the roof loop and selector for wall vertex order; it is fixed at 1
            ' here.
            Dim IDI As Integer = 1

            Dim MeshDach As New Mesh
            MeshDach.Color = My.Settings.Set_3D_BridgeRoof_Color


            ' Holds StpZahl entries: StpZahl - 1 roof points from the loop plus one closing point.
            ' With StpZahl = 5 the loop fills MP1(0) to MP1(3) and MP1(4) repeats point 0.
            Dim MP1((RKern.BridgeObject(b).StpZahl - 1)) As Point3D
            Dim Counter As Integer = 0
            ' Every roof point lies at the top height Z_BB2 and is shifted by the model minimum so
            ' it matches the wall coordinates.
            For j As Integer = I1 To I2 Step IDI
                Dim xa1 As Single = RKern.BridgeObject(b).x1(j) - RKern.Setup.ModelMinX
                Dim ya1 As Single = RKern.BridgeObject(b).y1(j) - RKern.Setup.ModelMinY
                MP1(Counter) = New Point3D(xa1, ya1, Z_BB2)
                Counter += 1
            Next
            ' Closes the outline by repeating the first point at the last slot.
            Dim xa As Single = RKern.BridgeObject(b).x1(I1) - RKern.Setup.ModelMinX
            Dim ya As Single = RKern.BridgeObject(b).y1(I1) - RKern.Setup.ModelMinY
            MP1(Counter) = New Point3D(xa, ya, Z_BB2)
            ' CreatePlanar returns a new mesh that replaces the one created above, so colour
            ' method, edge style and colour have to be set again on the result.
            MeshDach = Mesh.CreatePlanar(MP1, meshNatureType.Smooth)
            MeshDach.ColorMethod = colorMethodType.byEntity
            MeshDach.EdgeStyle = meshEdgeStyleType.DrawFaceContours
            MeshDach.Color = My.Settings.Set_3D_BridgeRoof_Color


            ' Tags the roof with the bridge index and the Brücke kind; the walls below carry the
            ' same pair, so roof and walls of one bridge share one tag.
            MeshDach.EntityData = New CustomData(b, CStr(Objektarten.Brücke))
            control.Entities.Add(MeshDach)


            MeshDach.EntityData = New CustomData(b, CStr(Objektarten.Brücke))

            ' Per-bridge display options are parsed only for strings longer than three characters;
            ' a colour flag overrides the settings colour on the roof mesh, which has already been
            ' added to the entity list.
            If RKern.BridgeObject(b).Values_3D.Length > 3 Then
                Dim VALUES_3D As VALUES_3D_Interpreter
                VALUES_3D = New VALUES_3D_Interpreter(RKern.BridgeObject(b).Values_3D)
                If Not (IsNothing(VALUES_3D)) Then

                    If VALUES_3D._IS_Color Then
                        MeshDach.Color = VALUES_3D._COLOR
                    End If

                End If
            End If
            ' One wall per pair of neighbouring outline points, poly(j) to poly(j + 1). With
            ' StpZahl = 5 this gives four walls, between input points 0-1, 1-2, 2-3 and 3-4. No
            ' wall joins poly(StpZahl) back to poly(1).
            For j As Integer = 1 To RKern.BridgeObject(b).StpZahl - 1

                Dim xa1 As Single = poly(j).X - RKern.Setup.ModelMinX
                Dim ya1 As Single = poly(j).Y - RKern.Setup.ModelMinY

                Dim xa_2 As Single = poly(j + 1).X - RKern.Setup.ModelMinX
                Dim ya_2 As Single = poly(j + 1).Y - RKern.Setup.ModelMinY

                Dim newtriangle As Entities.Quad

                ' Chooses the corner order of the quad. With IDI = 1 it runs bottom j, bottom j +
                ' 1, top j + 1, top j; the Else branch lists the same four corners in the opposite
                ' order.
                If IDI = 1 Then
                    newtriangle = New Entities.Quad(xa1, ya1, Z_BB1, xa_2, ya_2, Z_BB1, xa_2, ya_2, Z_BB2, xa1, ya1, Z_BB2)
                Else
                    newtriangle = New Entities.Quad(xa1, ya1, Z_BB1, xa1, ya1, Z_BB2, xa_2, ya_2, Z_BB2, xa_2, ya_2, Z_BB1)
                End If
                ' Walls use the wall colour from the settings and are not affected by the
                ' Values_3D colour, which is applied to the roof only.
                newtriangle.Color = My.Settings.Set_3D_BridgeWal_Color
                newtriangle.ColorMethod = colorMethodType.byEntity
                newtriangle.Selectable = True
                newtriangle.EntityData = New CustomData(b, CStr(Objektarten.Brücke))

                control.Entities.Add(newtriangle)

            Next
        Next
        ' Clears only the local variable; Module1.RKern keeps its object.
        RKern = Nothing

    End Sub
    ''' <summary>
    ''' Turns each 3D reflector into two MyTriangle entities built from Dreieck1 and Dreieck2,
    ''' coloured by building or screen setting and optionally overridden by Values_3D. It can add a
    ''' name label at the first triangle's first corner and, through Values_3D, an image label and a
    ''' text label at the reflector's first stored point.
    ''' </summary>
    Public Shared Sub MachReflektor3D(ByRef control As devDept.Eyeshot.SingleViewportLayout)
        Dim RKern As Rechenkern.RKern = Module1.RKern

        ' Zero offset reused for every leader label, so the text is placed at its anchor point.
        Dim zeroPoint As New Vector2D
        Dim P1 As New Point3D
        Dim P2 As New Point3D
        Dim P3 As New Point3D


        ' Scratch corners reused for every reflector; each field is overwritten before it is read
        ' in each pass.
        Dim DreieckW1(2) As Rechenkern.Geometrie.Vector_3D
        Dim DreieckW2(2) As Rechenkern.Geometrie.Vector_3D

        Dim txtF = My.Settings.Set_3D_Label_Font
        For r = 0 To RKern.Reflector3DAnzahl - 1
            Dim VALUES_3D As VALUES_3D_Interpreter

            ' An empty Values_3D string yields Nothing, and every use below checks for Nothing
            ' first. Unlike the bridge code, any non-empty string is parsed.
            If RKern.Reflector3DObject(r).Values_3D = "" Then
                VALUES_3D = Nothing
            Else
                VALUES_3D = New VALUES_3D_Interpreter(RKern.Reflector3DObject(r).Values_3D)
            End If


            ' Fresh Point3D objects for each reflector, so the values written below land in new
            ' instances rather than in those handed to the previous reflector's triangle.
            P1 = New Point3D
            P2 = New Point3D
            P3 = New Point3D

            ' X and Y are shifted by the model minimum like all other scene geometry; Z is used as
            ' stored.
            DreieckW1(0).X = RKern.Reflector3DObject(r).Dreieck1.p1.x - RKern.Setup.ModelMinX
            DreieckW1(0).Y = RKern.Reflector3DObject(r).Dreieck1.p1.y - RKern.Setup.ModelMinY
            DreieckW1(0).Z = RKern.Reflector3DObject(r).Dreieck1.p1.z
            DreieckW1(1).X = RKern.Reflector3DObject(r).Dreieck1.p2.x - RKern.Setup.ModelMinX
            DreieckW1(1).Y = RKern.Reflector3DObject(r).Dreieck1.p2.y - RKern.Setup.ModelMinY
            DreieckW1(1).Z = RKern.Reflector3DObject(r).Dreieck1.p2.z
            DreieckW1(2).X = RKern.Reflector3DObject(r).Dreieck1.p3.x - RKern.Setup.ModelMinX
            DreieckW1(2).Y = RKern.Reflector3DObject(r).Dreieck1.p3.y - RKern.Setup.ModelMinY
            DreieckW1(2).Z = RKern.Reflector3DObject(r).Dreieck1.p3.z


            P1.X = (DreieckW1(0).X)
            P1.Y = (DreieckW1(0).Y)
            P1.Z = (DreieckW1(0).Z)
            P2.X = (DreieckW1(1).X)
            P2.Y = (DreieckW1(1).Y)
            P2.Z = (DreieckW1(1).Z)
            P3.X = (DreieckW1(2).X)
            P3.Y = (DreieckW1(2).Y)
            P3.Z = (DreieckW1(2).Z)
            Dim newtriangle As Entities.Triangle

            ' AS_BUILDUNG picks the building roof colour, otherwise the screen colour; MyTriangle
            ' sets byEntity so this colour is what is drawn.
            If RKern.Reflector3DObject(r).AS_BUILDUNG Then
                newtriangle = New MyTriangle(P1, P2, P3, My.Settings.Set_3D_BuildungRoof_Color)
            Else
                newtriangle = New MyTriangle(P1, P2, P3, My.Settings.Set_3D_Screen_Color)

            End If
            ' Both triangles of reflector r carry the same index and Reflektor3D kind.
            newtriangle.EntityData = New CustomData(r, CStr(Objektarten.Reflektor3D))
            newtriangle.Selectable = True
            If Not IsNothing(VALUES_3D) Then
                If VALUES_3D._IS_Color Then
                    newtriangle.Color = VALUES_3D._COLOR
                End If


            End If
            control.Entities.Add(newtriangle)
            ' Name label for the first triangle, shown only when that option box is ticked and the
            ' name is not "-". It is anchored at the triangle's first shifted corner. Together
            ' with the Values_3D text label below, one reflector can get two name labels.
            If Option3D.CheckBox4.Checked Then
                If RKern.Reflector3DObject(r).Name <> "-" Then

                    zeroPoint.X = 0.0
                    zeroPoint.Y = 0.0
                    control.Labels.Add(New LeaderAndText(DreieckW1(0).X, DreieckW1(0).Y, DreieckW1(0).Z, RKern.Reflector3DObject(r).Name, txtF, My.Settings.Set_3D_Label_Color, zeroPoint))

                End If

            End If
            '-----------------------------

            P1 = New Point3D
            P2 = New Point3D
            P3 = New Point3D
            ' Second triangle, built the same way from Dreieck2 with freshly created points so the
            ' first triangle's points are not overwritten.
            DreieckW2(0).X = (RKern.Reflector3DObject(r).Dreieck2.p1.x - RKern.Setup.ModelMinX)
            DreieckW2(0).Y = (RKern.Reflector3DObject(r).Dreieck2.p1.y - RKern.Setup.ModelMinY)
            DreieckW2(0).Z = (RKern.Reflector3DObject(r).Dreieck2.p1.z)
            DreieckW2(1).X = (RKern.Reflector3DObject(r).Dreieck2.p2.x - RKern.Setup.ModelMinX)
            DreieckW2(1).Y = (RKern.Reflector3DObject(r).Dreieck2.p2.y - RKern.Setup.ModelMinY)
            DreieckW2(1).Z = (RKern.Reflector3DObject(r).Dreieck2.p2.z)
            DreieckW2(2).X = (RKern.Reflector3DObject(r).Dreieck2.p3.x - RKern.Setup.ModelMinX)
            DreieckW2(2).Y = (RKern.Reflector3DObject(r).Dreieck2.p3.y - RKern.Setup.ModelMinY)
            DreieckW2(2).Z = (RKern.Reflector3DObject(r).Dreieck2.p3.z)


            P1.X = (DreieckW2(0).X)
            P1.Y = (DreieckW2(0).Y)
            P1.Z = (DreieckW2(0).Z)
            P2.X = (DreieckW2(1).X)
            P2.Y = (DreieckW2(1).Y)
            P2.Z = (DreieckW2(1).Z)
            P3.X = (DreieckW2(2).X)
            P3.Y = (DreieckW2(2).Y)
            P3.Z = (DreieckW2(2).Z)

            Dim newtriangle2 As Entities.Triangle
            If RKern.Reflector3DObject(r).AS_BUILDUNG Then
                newtriangle2 = New MyTriangle(P1, P2, P3, My.Settings.Set_3D_BuildungRoof_Color)
            Else
                newtriangle2 = New MyTriangle(P1, P2, P3, My.Settings.Set_3D_Screen_Color)
            End If
            newtriangle2.EntityData = New CustomData(r, CStr(Objektarten.Reflektor3D))
            newtriangle2.Selectable = True
            If Not IsNothing(VALUES_3D) Then

                If VALUES_3D._IS_Color Then
                    newtriangle2.Color = VALUES_3D._COLOR
                End If

                If VALUES_3D._IS_LABEL_IMAGE Then
                    ' Only the first path in the returned list is loaded; an empty list adds no
                    ' image label.
                    Dim Liste As List(Of String) = Form1.CreatePicPaths(CInt(Module1.RKern.Reflector3DObject(r).UID), Module1.RKern.Reflector3DObject(r).LayerName)
                    If Liste.Count > 0 Then

                        Dim ImageSmall As Image
                        Dim objImage As Bitmap = New Bitmap(Liste(0))
                        ' Reduction factor aiming at about 200 pixels width, never below 1. CInt
                        ' rounds halves to even: width 1000 gives f = 5 and a 200-pixel thumbnail,
                        ' width 500 gives 2.5 → 2 and 250 pixels, width 150 gives 0.75 → 1 and
                        ' keeps full size.
                        Dim f As Integer = CInt(objImage.Width / 200)
                        If f < 1 Then f = 1
                        ImageSmall = objImage.GetThumbnailImage(objImage.Width / f, objImage.Height / f, Nothing, Nothing)
                        ' The full-size bitmap is released once the thumbnail exists; only the
                        ' thumbnail is passed on to the label.
                        objImage.Dispose()

                        ' The image label is anchored at the reflector's first stored point and
                        ' first absolute height, shifted in X and Y, not at a triangle corner.
                        Dim l As New Labels.ImageOnly(Module1.RKern.Reflector3DObject(r).x1(0) - Module1.RKern.Setup.ModelMinX, Module1.RKern.Reflector3DObject(r).y1(0) - Module1.RKern.Setup.ModelMinY, Module1.RKern.Reflector3DObject(r).zAbs(0), CType(ImageSmall, Bitmap))
                        control.Labels.Add(l)

                    End If
                End If

                ' Text label at the same anchor as the image label, showing the reflector name,
                ' whether or not the option box above is ticked.
                If VALUES_3D._IS_LABEL_TEXT Then

                    zeroPoint.X = 0.0
                    zeroPoint.Y = 0.0
                    control.Labels.Add(New LeaderAndText(Module1.RKern.Reflector3DObject(r).x1(0) - Module1.RKern.Setup.ModelMinX, Module1.RKern.Reflector3DObject(r).y1(0) - Module1.RKern.Setup.ModelMinY, Module1.RKern.Reflector3DObject(r).zAbs(0), Module1.RKern.Reflector3DObject(r).Name, txtF, My.Settings.Set_3D_Label_Color, zeroPoint))

                End If
            End If
            ' Unlike the first triangle, the second one is added after its labels have been
            ' created.
            control.Entities.Add(newtriangle2)

        Next
        ' Drops only the local reference to the core; the shared Module1.RKern is unchanged.
        RKern = Nothing

    End Sub
End Class
