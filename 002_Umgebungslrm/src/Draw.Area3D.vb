' Builds Eyeshot 3D entities from polygon and edge objects held in RKern: area sources, parking
' areas and foliage as meshes, and type-8 edges as vertical quads. Each Mach routine handles
' either one index or every object, and shifts world coordinates by Setup.ModelMinX/ModelMinY into
' model-local space before adding entities and labels to the control. Terrain heights come from
' SuperGrid_rk.Get_Super_Z, and Setup.GOK is used wherever the grid returns GridNoData. Most
' entities carry a CustomData with the object index and an Objektarten kind, so a picked entity
' can be traced back to its source array.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Math
Imports System.IO.File
Imports devDept
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot.Translators
Imports devDept.Geometry
Imports devDept.Graphics
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Rechenkern
Imports Rechenkern.Geometrie

Partial Public Class Draw


    ''' <summary>
    ''' Builds the area-source surface for one index, or for all when _index is -1. Boundary
    ''' vertices and an interior 10-unit grid are Delaunay-triangulated, then each output vertex is
    ''' lifted to grid height plus zRel(0), so the mesh drapes over the terrain. Black point markers
    ''' are also placed at the boundary vertices.
    ''' </summary>
    Public Shared Sub MachHArea3D_Triangulation(ByRef control As Eyeshot.SingleViewportLayout, Optional _index As Integer = -1)
        Dim i, n1, n2, n3, von, bis As Integer
        Const MIN_NVAL_DIFF As Double = 1D
        Dim Kp(-1) As Coord
        Dim insideFlag As Integer

        Dim xmin As Double
        Dim ymin As Double
        Dim xmax As Double
        Dim ymax As Double

        With RKern

            If _index = -1 Then
                von = 0
                bis = .HAQAnzahl - 1
            Else
                von = _index
                bis = _index
            End If

            For j As Integer = von To bis

                ' Kp is used 1-based: Kp(i+1) holds vertex i and Kp(0) stays unused, so StpZahl+1
                ' slots are needed.
                ReDim Kp(.HAreaObject(j).StpZahl)

                ' The names run opposite to the values. xmin and ymin start at MinValue and
                ' collect the largest coordinates, while xmax and ymax start at MaxValue and
                ' collect the smallest. The grid loops below depend on this.
                xmin = Double.MinValue
                ymin = Double.MinValue
                xmax = Double.MaxValue
                ymax = Double.MaxValue


                ' These are plain copies of the boundary, passed to INSIDE for the
                ' point-in-polygon test.
                Dim xa(.HAreaObject(j).StpZahl) As Double
                Dim ya(.HAreaObject(j).StpZahl) As Double

                For i = 0 To .HAreaObject(j).StpZahl - 1
                    xa(i) = .HAreaObject(j).x1(i)
                    ya(i) = .HAreaObject(j).y1(i)
                Next i


                For i = 0 To .HAreaObject(j).StpZahl - 1

                    Kp(i + 1).X = .HAreaObject(j).x1(i)
                    Kp(i + 1).Y = .HAreaObject(j).y1(i)


                    If Kp(i + 1).X < xmax Then xmax = Kp(i + 1).X
                    If Kp(i + 1).Y < ymax Then ymax = Kp(i + 1).Y
                    If Kp(i + 1).X > xmin Then xmin = Kp(i + 1).X
                    If Kp(i + 1).Y > ymin Then ymin = Kp(i + 1).Y
                Next

                ' The loop covers vertices 0 to StpZahl-2, and slot StpZahl-1 of KpP3 is filled
                ' afterwards with vertex 0 again, closing the ring. Example with StpZahl = 5: the
                ' loop fills KpP3(0..3) and KpP3(4) repeats vertex 0.
                n1 = 0  ' first triangle vertex idx - 1
                n3 = .HAreaObject(j).StpZahl - 2 ' from second triangle vertex
                Dim schritt As Integer = 1 ' 10 'step size



                Dim dum As Double = 0D

                Dim xCoord As Single, yCoord As Single


                Dim KpP3(.HAreaObject(j).StpZahl - 1) As Point3D


                Dim msh As New Mesh()
                msh.Color = My.Settings.Set_3D_Fq_Color

                n2 = 0

                'Aussenbereich aufspannen:
                For i = n1 To n3 Step schritt


                    ' Subtracting the model minimum before CSng keeps the numbers small, so the
                    ' Single conversion loses less. The grid lookup adds the offset back to query
                    ' in world coordinates.
                    xCoord = CSng(Kp(i + 1).X - .Setup.ModelMinX)
                    yCoord = CSng(Kp(i + 1).Y - .Setup.ModelMinY)


                    Dim gz As Double = 0D
                    Dim nx As Double = 0D
                    Dim ny As Double = 0D


                    If Not .SuperGrid_rk Is Nothing Then
                        gz = .SuperGrid_rk.Get_Super_Z(xCoord + .Setup.ModelMinX, yCoord + .Setup.ModelMinY)
                    End If
                    ' A missing grid value falls back to the ground level GOK.
                    If gz = .GridNoData Then gz = .Setup.GOK 'wenn kein gültiger Z-Wert, dann GOK verwenden
                    gz = gz + .HAreaObject(j).zRel(i)

                    gz = 0

                    KpP3(n2) = New Point3D(xCoord, yCoord, gz)
                    Dim p As New Eyeshot.Entities.Point(KpP3(n2))
                    control.Entities.Add(p, 0, Color.Black)
                    n2 = n2 + 1
                Next


                ' After the loop, n2 equals StpZahl-1, so this closing copy of vertex 0 lands in
                ' the last original slot.
                xCoord = CSng(Kp(n1 + 1).X - .Setup.ModelMinX)
                yCoord = CSng(Kp(n1 + 1).Y - .Setup.ModelMinY)


                Dim gz2 As Double = 0D
                Dim nx2 As Double = 0D
                Dim ny2 As Double = 0D


                If Not .SuperGrid_rk Is Nothing Then
                    gz2 = .SuperGrid_rk.Get_Super_Z(xCoord + .Setup.ModelMinX, yCoord + .Setup.ModelMinY)
                End If
                If gz2 = .GridNoData Then gz2 = .Setup.GOK 'wenn kein gültiger Z-Wert, dann GOK verwenden
                gz2 = gz2 + .HAreaObject(j).zRel(0)


                KpP3(n2) = New Point3D(xCoord, yCoord, gz2)




                ' Point counts come from the span divided by 10. Example: an X span of 95 gives
                ' 9.5, which CInt rounds to even (10), and a Y span of 40 gives 4. The array then
                ' grows to StpZahl+40+1 elements.
                Dim xAnz As Integer = CInt((xmin - xmax) / 10)  'Anzahl der Punkte nach X und Y 
                Dim yAnz As Integer = CInt((ymin - ymax) / 10)


                'Array für Punkte vergrößern
                ReDim Preserve KpP3(.HAreaObject(j).StpZahl + (xAnz * yAnz))

                ' Walks from the smallest to the largest coordinate in steps of 10. Only grid
                ' points for which INSIDE sets insideFlag to 4 are appended after the closing
                ' point.
                For hx As Double = xmax To xmin Step 10

                    For hy As Double = ymax To ymin Step 10
                        INSIDE(xa, ya, .HAreaObject(j).StpZahl, hx, hy, insideFlag)
                        If insideFlag = 4 Then
                            Try

                                Dim gz As Double = 0D
                                Dim nx As Double = 0D
                                Dim ny As Double = 0D

                                If Not .SuperGrid_rk Is Nothing Then
                                    gz = .SuperGrid_rk.Get_Super_Z(hx, hy)
                                End If
                                If gz = .GridNoData Then gz = .Setup.GOK 'wenn kein gültiger Z-Wert, dann GOK verwenden
                                gz = gz + .HAreaObject(j).zRel(0)
                                ' n2 is incremented before writing, so the first interior point
                                ' lands at index StpZahl, just after the closing vertex. Any
                                ' exception in this block, including a write past the grown array,
                                ' is swallowed and that point is dropped.
                                n2 += 1
                                KpP3(n2) = New Point3D(hx - .Setup.ModelMinX, hy - .Setup.ModelMinY, gz)
                            Catch
                            End Try
                        End If
                    Next
                Next

                ' Only the last collected point gets a marker here.
                Dim pp As New Eyeshot.Entities.Point(KpP3(n2))
                control.Entities.Add(pp, 0, My.Settings.Set_3D_Fq_Color)
                ' Trims the array to the n2+1 filled entries, so the triangulation sees no empty
                ' slots.
                ReDim Preserve KpP3(n2)

                Dim dtr As New Eyeshot.Triangulation.Delaunay(KpP3)
                Dim tmpmsh As Eyeshot.Entities.Mesh

                Dim out1() As Point3D, out2() As IndexTriangle
                dtr.Triangulate(out1, out2)

                dtr.OutputType = CType(5, meshNatureType)

                ' The Z values passed to Delaunay are discarded. Each output vertex is looked up
                ' in the grid again and raised by zRel(0), the offset of the first vertex, for the
                ' whole surface.
                Dim arrPunkte(out1.Length - 1) As Point3D
                Dim idx As Integer
                For idx = 0 To out1.Length - 1
                    Dim gz As Double = 0D
                    Dim nx As Double = 0D
                    Dim ny As Double = 0D


                    If Not .SuperGrid_rk Is Nothing Then
                        gz = .SuperGrid_rk.Get_Super_Z(out1(idx).X + .Setup.ModelMinX, out1(idx).Y + .Setup.ModelMinY)
                    End If
                    If gz = .GridNoData Then gz = .Setup.GOK 'wenn kein gültiger Z-Wert, dann GOK verwenden

                    arrPunkte(idx) = New Point3D(out1(idx).X, out1(idx).Y, gz + .HAreaObject(j).zRel(0))
                Next
                tmpmsh = New Mesh(arrPunkte, out2)


                tmpmsh.Color = My.Settings.Set_3D_Fq_Color
                ' Index j and the Flächenquelle kind let a picked mesh be mapped back to
                ' HAreaObject(j).
                tmpmsh.EntityData = New CustomData(j, CStr(Objektarten.Flächenquelle))
                tmpmsh.EdgeStyle = meshEdgeStyleType.Smooth
                control.Entities.Add(tmpmsh, 0, My.Settings.Set_3D_Fq_Color)

            Next j

        End With

    End Sub

    ''' <summary>
    ''' Zeichnen der Parksysteme
    ''' </summary>
    ''' <param name="control"></param>
    ''' <param name="_index">Wenn index=-1 dann alle parkSysteme anzeigen</param>
    ''' <remarks></remarks>
    Public Shared Sub MachPark3D(ByRef control As Eyeshot.SingleViewportLayout, Optional _index As Integer = -1)
        ' Draws each parking polygon as a flat planar mesh at the height zAbs(0) of its first
        ' vertex. Optional labels come from the 3D options form and from the Values_3D string.
        Dim i, n1, n2, n3, von, bis As Integer
        Dim Kp(-1) As Coord
        Dim RotationAngle As Vector2D = New Vector2D()
        Dim fontLabel As System.Drawing.Font = My.Settings.Set_3D_Label_Font
        Dim j As Integer

        With RKern

            If _index = -1 Then
                von = 0
                bis = .ParkQAnzahl - 1
            Else
                von = _index
                bis = _index
            End If

            For j = von To bis

                ReDim Kp(.ParkObject(j).StpZahl)
                ' The whole parking area is flat at this height, held as Single.
                Dim dtM_Top As Single = .ParkObject(j).zAbs(0)

                For i = 0 To .ParkObject(j).StpZahl - 1

                    Kp(i + 1).X = .ParkObject(j).x1(i)
                    Kp(i + 1).Y = .ParkObject(j).y1(i)

                Next

                n1 = 0  ' first triangle vertex idx - 1
                n3 = .ParkObject(j).StpZahl - 2 ' from second triangle vertex
                Dim schritt As Integer = 1 ' 10 'step size

                Dim msh As New Mesh()

                Dim xCoord, yCoord, zTopCoord As Single


                Dim KpP3(.ParkObject(j).StpZahl - 1) As Point3D

                n2 = 0

                'Aussenbereich aufspannen:
                For i = n1 To n3 Step schritt


                    xCoord = CSng(.ParkObject(j).x1(i) - .Setup.ModelMinX)
                    yCoord = CSng(.ParkObject(j).y1(i) - .Setup.ModelMinY)

                    KpP3(n2) = New Point3D(xCoord, yCoord, dtM_Top)
                    n2 = n2 + 1

                Next

                'Add last point
                xCoord = CSng(.ParkObject(j).x1(n1) - .Setup.ModelMinX)
                yCoord = CSng(.ParkObject(j).y1(n1) - .Setup.ModelMinY)
                KpP3(n2) = New Point3D(xCoord, yCoord, dtM_Top)

                'Label
                If My.Forms.Option3D.CheckBox5.Checked Then
                    If .ParkObject(j).Komment <> "-" Then
                        RotationAngle.X = 0
                        RotationAngle.Y = 0
                        control.Labels.Add(New LeaderAndText(xCoord, yCoord, dtM_Top, .ParkObject(j).Komment,
                                                             fontLabel, My.Settings.Set_3D_Label_Color, RotationAngle))
                    End If
                End If

                ' The closed flat ring is filled as a planar mesh, and only its boundary edges are
                ' shown.
                msh = Mesh.CreatePlanar(KpP3, CType(1, meshNatureType))
                msh.ColorMethod = colorMethodType.byEntity
                msh.EdgeStyle = meshEdgeStyleType.Boundary
                msh.Color = My.Settings.Set_3D_Park_Color


                msh.EntityData = New CustomData(j, CStr(Objektarten.Parkplatz))

                control.Entities.Add(msh)


                'Parkplatz Values for Z
                If Not IsNothing(.ParkObject(j).Values_3D) Then

                    If .ParkObject(j).Values_3D.Length > 3 Then

                        Dim ParkValuesGlobal As New VALUES_3D_Interpreter(.ParkObject(j).Values_3D)

                        If Not IsNothing(ParkValuesGlobal) Then

                            ' Set the color
                            If (ParkValuesGlobal._IS_Color) Then
                                msh.Color = ParkValuesGlobal._COLOR
                            End If

                            ' Set the label
                            If (ParkValuesGlobal._IS_LABEL_TEXT) Then
                                RotationAngle.X = 0
                                RotationAngle.Y = 0
                                control.Labels.Add(New LeaderAndText(xCoord, yCoord, dtM_Top, .ParkObject(j).Komment,
                                                                   fontLabel, My.Settings.Set_3D_Label_Color, RotationAngle))
                            End If

                            ' Set the label
                            If (ParkValuesGlobal._IS_LABEL_TEXT_NR) Then
                                RotationAngle.X = 0
                                RotationAngle.Y = 0
                                control.Labels.Add(New LeaderAndText(xCoord, yCoord, dtM_Top, .ParkObject(j).Nr_Komment,
                                                                     fontLabel, My.Settings.Set_3D_Label_Color, RotationAngle))
                            End If


                        End If
                    End If
                End If

                control.Entities.Add(msh)
            Next j

        End With

    End Sub

    ''' <summary>
    ''' Zeichnen der HindernisPolygone basieren auf Foliage maschine
    ''' </summary>
    ''' <param name="control"></param>
    ''' <param name="_index">Wenn index=-1 dann alle Hindernse anzeigen</param>
    ''' <remarks>der Standard Z-value ist +0.2m von der DGM Fläche</remarks>
    Public Shared Sub MachFoliage3D_Triangulation(ByRef control As Eyeshot.SingleViewportLayout, Optional _index As Integer = -1)

        ' Draws each foliage polygon as a top surface plus side walls. The top ring follows the
        ' terrain plus z1Rel, and the walls are extruded from the lowest ground height up to the
        ' highest top vertex.
        Dim i, n1, n2, n3, von, bis As Integer

        Const MIN_NVAL_DIFF As Double = 1D
        Dim Kp(-1) As Coord

        With RKern

            If _index = -1 Then
                von = 0
                bis = .FoliageAnzahl - 1
            Else
                von = _index
                bis = _index
            End If

            For j As Integer = von To bis

                ReDim Kp(.FoliageObject(j).StpZahl)

                For i = 0 To .FoliageObject(j).StpZahl - 1

                    Kp(i + 1).X = .FoliageObject(j).x1(i)
                    Kp(i + 1).Y = .FoliageObject(j).y1(i)

                Next

                n1 = 0  ' first triangle vertex idx - 1
                n3 = .FoliageObject(j).StpZahl - 2 ' from second triangle vertex
                Dim schritt As Integer = 1 ' 10 'step size

                Dim dum As Double = 0D

                Dim xCoord As Single, yCoord As Single


                Dim KpP3(.FoliageObject(j).StpZahl - 1) As Point3D


                Dim msh As New Mesh()
                msh.Color = My.Settings.Set_3D_Fq_Color

                n2 = 0

                'Aussenbereich aufspannen:
                For i = n1 To n3 Step schritt

                    ' Each boundary vertex gets the ground height (or GOK) plus the object's
                    ' single offset z1Rel.
                    xCoord = CSng(Kp(i + 1).X - .Setup.ModelMinX)
                    yCoord = CSng(Kp(i + 1).Y - .Setup.ModelMinY)


                    ' Get the Z
                    Dim gz As Double = 0
                    Dim dx As Double = 0
                    Dim dy As Double = 0

                    If Not .SuperGrid_rk Is Nothing Then
                        gz = .SuperGrid_rk.Get_Super_Z(xCoord + .Setup.ModelMinX, yCoord + .Setup.ModelMinY)
                    End If
                    If gz = .GridNoData Then gz = .Setup.GOK 'wenn kein gültiger Z-Wert, dann GOK verwenden


                    'Add Z offset
                    gz += .FoliageObject(j).z1Rel


                    KpP3(n2) = New Point3D(xCoord, yCoord, gz)
                    Dim p As New Eyeshot.Entities.Point(KpP3(n2))
                    control.Entities.Add(p, 0, Color.Black)
                    n2 = n2 + 1
                Next


                ' Closing vertex: vertex 0 is repeated in slot StpZahl-1, with the same height
                ' rule, and marked in foliage colour.
                xCoord = CSng(Kp(n1 + 1).X - .Setup.ModelMinX)
                yCoord = CSng(Kp(n1 + 1).Y - .Setup.ModelMinY)


                Dim gz2 As Double = 0D
                Dim nx2 As Double = 0D
                Dim ny2 As Double = 0D


                If Not .SuperGrid_rk Is Nothing Then
                    gz2 = .SuperGrid_rk.Get_Super_Z(xCoord + .Setup.ModelMinX, yCoord + .Setup.ModelMinY)
                End If
                If gz2 = .GridNoData Then gz2 = .Setup.GOK 'wenn kein gültiger Z-Wert, dann GOK verwenden
                'Add z
                gz2 = gz2 + .FoliageObject(j).z1Rel

                KpP3(n2) = New Point3D(xCoord, yCoord, gz2)
                Dim p2 As New Eyeshot.Entities.Point(KpP3(n2))
                control.Entities.Add(p2, 0, My.Settings.Set_3D_Foliage_Color)

                ' Only the boundary ring is triangulated, with no interior points, and the output
                ' Z values are kept as computed above.
                Dim dtr As New Eyeshot.Triangulation.Delaunay(KpP3)

                Dim out1() As Point3D, out2() As IndexTriangle
                dtr.Triangulate(out1, out2)

                Dim arrPunkte(out1.Length - 1) As Point3D
                Dim idx As Integer
                For idx = 0 To out1.Length - 1
                    arrPunkte(idx) = New Point3D(out1(idx).X, out1(idx).Y, out1(idx).Z)
                Next
                Dim tmpmsh As New Mesh(arrPunkte, out2)


                tmpmsh.Color = My.Settings.Set_3D_Foliage_Color
                tmpmsh.EntityData = New CustomData(j, CStr(Objektarten.Bewuchs))
                tmpmsh.EdgeStyle = meshEdgeStyleType.Smooth
                control.Entities.Add(tmpmsh, 0, My.Settings.Set_3D_Foliage_Color)

                'Extrude the Object
                Dim LP As New LinearPath(arrPunkte.Length)
                Dim SurfaceMesh As New Mesh()
                Dim MinZ, MaxZ As Double

                MinZ = Double.MaxValue
                MaxZ = Double.MinValue


                ' Stops at Length-2 because the last path vertex is set to vertex 0 below.
                For idx = 0 To arrPunkte.Length - 2


                    Dim dtM_S As Double = 0

                    If Not .SuperGrid_rk Is Nothing Then
                        dtM_S = .SuperGrid_rk.Get_Super_Z(arrPunkte(idx).X + .Setup.ModelMinX, arrPunkte(idx).Y + .Setup.ModelMinY)
                    End If
                    If dtM_S = .GridNoData Then dtM_S = .Setup.GOK


                    If MinZ > dtM_S Then
                        MinZ = dtM_S
                    End If

                    If MaxZ < arrPunkte(idx).Z Then
                        MaxZ = arrPunkte(idx).Z
                    End If

                Next
                ' These fallbacks apply only when the loop ran zero times, that is, with fewer
                ' than two output vertices.
                If MinZ = Double.MaxValue Then MinZ = 0.0
                If MaxZ = Double.MinValue Then MaxZ = 0.0


                For idx = 0 To arrPunkte.Length - 2


                    LP.Vertices(idx) = New Point3D(arrPunkte(idx).X, arrPunkte(idx).Y, MinZ)
                Next
                ' Repeating vertex 0 at ground height closes the path before extrusion.
                LP.Vertices(arrPunkte.Length - 1) = New Point3D(arrPunkte(0).X, arrPunkte(0).Y, MinZ)


                'Surface mesh
                SurfaceMesh = LP.Extrude(0D, 0D, MaxZ - MinZ, 0.5, CType(5, meshNatureType))

                SurfaceMesh.EntityData = New CustomData(j, CStr(Objektarten.Bewuchs))
                control.Entities.Add(SurfaceMesh, 0, My.Settings.Set_3D_Foliage_Color)


            Next j

        End With

    End Sub


    ''' <summary>
    ''' For each foliage object in range (all when _index is -1), creates a mesh coloured and tagged
    ''' as Bewuchs and adds it to the control.
    ''' </summary>
    Public Shared Sub MachFoliage3D(ByRef control As Eyeshot.SingleViewportLayout, Optional _index As Integer = -1)


        Dim i, n1, n2, n3, von, bis As Integer

        Const MIN_NVAL_DIFF As Double = 1D
        Dim Kp(-1) As Coord


        With RKern


            If _index = -1 Then
                von = 0
                bis = .FoliageAnzahl - 1
            Else
                von = _index
                bis = _index
            End If

            For j As Integer = von To bis


                Dim msh As New Mesh()
                ' ReDim with upper bound StpZahl*18 gives StpZahl*18+1 slots. For example, StpZahl
                ' 4 gives 73.
                ReDim msh.Vertices(.FoliageObject(j).StpZahl * 3 * 3 * 2)
                ReDim Kp(.FoliageObject(j).StpZahl)

                For i = 0 To .FoliageObject(j).StpZahl - 1

                    Kp(i + 1).X = .FoliageObject(j).x1(i)
                    Kp(i + 1).Y = .FoliageObject(j).y1(i)

                Next

                n1 = 0  ' first triangle vertex idx - 1
                n3 = .FoliageObject(j).StpZahl - 2 ' from second triangle vertex
                Dim schritt As Integer = 1 ' 10 'step size


                Dim mshBtm As Mesh

                Dim xCoord, yCoord, zTopCoord As Single
                Dim KpP3(.FoliageObject(j).StpZahl - 1) As Point3D

                mshBtm = New Mesh()
                mshBtm.Color = My.Settings.Set_3D_Foliage_Color

                n2 = 0

                'Aussenbereich aufspannen:
                For i = n1 To n3 Step schritt

                    xCoord = CSng(Kp(i + 1).X - .Setup.ModelMinX)
                    yCoord = CSng(Kp(i + 1).Y - .Setup.ModelMinY)

                    KpP3(n2) = New Point3D(xCoord, yCoord, 0.0)
                    n2 = n2 + 1

                Next
                'Add last point
                xCoord = CSng(Kp(n1 + 1).X - .Setup.ModelMinX)
                yCoord = CSng(Kp(n1 + 1).Y - .Setup.ModelMinY)
                KpP3(n2) = New Point3D(xCoord, yCoord, 0.0)



                mshBtm = Mesh.CreatePlanar(KpP3, CType(1, meshNatureType))
                mshBtm.EntityData = New CustomData(j, CStr(Objektarten.Bewuchs))


                n1 = 0 ' now build sides

                'wenn gültig
                msh.Color = My.Settings.Set_3D_Foliage_Color
                msh.EntityData = New CustomData(j, CStr(Objektarten.Bewuchs))

                control.Entities.Add(msh)


            Next


        End With

    End Sub


    ''' <summary>
    ''' Draws edges of Art 8 as vertical quads between their two endpoints, tagged as reflector or
    ''' screen, with optional labels.
    ''' </summary>
    Public Shared Sub MachScreen3D(ByRef control As Eyeshot.SingleViewportLayout, Optional _von As Integer = -1, Optional _bis As Integer = -1)

        Dim i, von, bis, kf_Z As Integer
        Dim RotationAngle As Vector2D = New Vector2D()

        Dim screenQuad As Quad
        Dim dgmX, dgmY, xR, yR, x3, y3, Zab, Zai As Double

        Dim fontLabel As System.Drawing.Font = My.Settings.Set_3D_Label_Font

        With RKern

            ' Both -1 means all edges. Otherwise both bounds are used as given, so passing only
            ' one of them leaves the other at -1.
            If _von = -1 And _bis = -1 Then
                von = 0
                bis = .KantenAbschZahl - 1
            Else
                von = _von
                bis = _bis
            End If


            'Kantenspeicher schreiben
            For i = von To bis
                If .Kanten(i).Art = 8 Then


                    x3 = CSng(.Kanten(i).x1 - .Setup.ModelMinX)
                    y3 = CSng(.Kanten(i).y1 - .Setup.ModelMinY)
                    xR = CSng(.Kanten(i).x2 - .Setup.ModelMinX)
                    yR = CSng(.Kanten(i).y2 - .Setup.ModelMinY)


                    ' A positive z1Abs_unten gives a flat bottom edge at that height at both ends.
                    ' Otherwise each end uses its own floor height z1Abs_Boden or z2Abs_Boden.
                    If .Kanten(i).z1Abs_unten > 0 Then

                        Zab = .Kanten(i).z1Abs_unten
                        Zai = Zab

                    Else

                        Zab = .Kanten(i).z1Abs_Boden
                        Zai = .Kanten(i).z2Abs_Boden

                    End If


                    ' Corner order: top at end 1 (z1Abs), top at end 2 (z2Abs), bottom at end 2
                    ' (Zai), bottom at end 1 (Zab). This keeps the quad a non-crossing outline.
                    screenQuad = New Eyeshot.Entities.Quad(x3, y3, .Kanten(i).z1Abs, xR, yR, .Kanten(i).z2Abs, xR, yR, Zai, x3, y3, Zab)

                    screenQuad.ColorMethod = colorMethodType.byEntity
                    screenQuad.Color = My.Settings.Set_3D_Screen_Color


                    ' Only the exact layer name "Reflector3D" marks a reflector. Every other
                    ' type-8 edge is tagged as a screen.
                    If .Kanten(i).LayerName = "Reflector3D" Then
                        screenQuad.EntityData = New CustomData(i, CStr(Objektarten.Reflektor3D))
                    Else
                        screenQuad.EntityData = New CustomData(i, CStr(Objektarten.Schallschirme))

                    End If


                    control.Entities.Add(screenQuad)

                    'Label
                    If My.Forms.Option3D.CheckBox10.Checked Then

                        ' The label sits at end 1 but uses the top height of end 2. It is drawn
                        ' only when CheckBox10 is checked and Komment is not "-".
                        If .Kanten(i).Komment <> "-" Then

                            RotationAngle.X = 0
                            RotationAngle.Y = 0
                            control.Labels.Add(New LeaderAndText(x3, y3, .Kanten(i).z2Abs, .Kanten(i).Komment,
                                                                 fontLabel, My.Settings.Set_3D_Label_Color, RotationAngle))

                        End If
                    End If
                End If
            Next

        End With

    End Sub

End Class
