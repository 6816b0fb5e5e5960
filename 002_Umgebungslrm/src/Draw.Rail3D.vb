' Builds a flat ribbon mesh in the 3D view for each line source or rail object, following its
' support points and lifting it to the object's height. For every selected object it sizes a
' vertex array and an Eyeshot Mesh, and can place the object's comment as a label at the first
' support point. It then walks each segment between support points in steps, appending two
' triangles per step between the previous and the current cross-section. Heights come from
' RKern.GelandeHohe terrain lookups plus relative or absolute object heights and the global 3D Z
' offset, and X/Y are shifted by the model minimum. The collected vertices are trimmed, turned
' into triangles and added to the control's entities in the configured colour.
Imports Umgebungslärm.Module1
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.Graphics
Imports devDept.Eyeshot.Labels

Partial Public Class Draw
#Region "3D Linien"
    ''' <summary>
    ''' LArt picks the object collection read throughout (line sources or rails) and its colour;
    ''' _index of -1 draws every object, any other value draws just that one object.
    ''' </summary>
    Public Shared Sub MachRail3D_Line(ByRef control As devDept.Eyeshot.SingleViewportLayout, ByVal LArt As Objektarten, Optional ByVal _index As Integer = -1)
        Dim temp1 As Double
        Dim is_abs As Boolean
        Dim ZHelp, Abst As Double
        Dim n, i As Integer
        Dim thick As Double
        Dim ZC As Double
        Dim hr As Boolean
        Dim Isteig As Boolean
        Dim label_inserted As Boolean
        Dim ColR As System.Drawing.Color
        Dim ent As Mesh
        Dim Punkt() As Point3D
        Dim rz1, rz2 As Double
        Dim KXY As Double
        Dim pos2d As Integer
        Dim Teilung As Integer
        Dim AnzPunkte, AnzDreiecke As Integer
        Dim ln1 As Double
        Dim lx1, lx2, ly1, ly2 As Double
        Dim lx1s, ly1s, lx2s, ly2s As Double
        Dim lx1n, ly1n, lx2n, ly2n, lx1t, ly1t, lx2t, ly2t As Double
        Dim x1_old, y1_old, xs_old, ys_old As Double
        Dim PVektor As New Vector2D
        Dim NewPointA, NewPointB, NewPointC, NewPointD, NewPointE, NewPointF As New Point3D
        Dim ZLevel, ZLevel_Helper, ZAuf, Abschnitt, L2D, LGesamt, LinieX, LinieY As Double

        'Hier sollen die Linien als 3D-Mesh DWG aufbereitet werden
        thick = My.Settings.Set_3D_Line_Thickness
        Dim fo As System.Drawing.Font
        fo = My.Settings.Set_3D_Label_Font

        Abst = RKern.Setup.GTeilAbstand
        Dim Last As Integer
        ' Last is the highest object index of the chosen collection, so the loop below covers
        ' indices 0 to count-1.
        Select Case LArt
            Case Objektarten.Linienquelle
                Last = RKern.LQAnzahl - 1
                ColR = My.Settings.Set_3D_Lq_Color
            Case Objektarten.Schiene
                Last = RKern.RailAnzahl - 1
                ColR = My.Settings.Set_3D_Rail_Color
        End Select
        'für gezielte Kontrolle _index wählen
        Dim First As Integer
        Dim Anz As Integer
        ' With a given _index, First and Last are equal and the loop body runs once for that
        ' object.
        If _index = -1 Then
            First = 0
        Else
            First = _index
            Last = _index
        End If
        For i = First To Last
            ln1 = 0
            LGesamt = 0
            n = 0
            'Anzahl der Stützstellen je nach Linienobjektart erfragen
            Select Case LArt
                Case Objektarten.Linienquelle
                    ' Initial sizing gives six vertex slots per segment; e.g. StpZahl = 3 gives
                    ' AnzPunkte = 11, i.e. 12 slots, and AnzDreiecke = 6. Extra steps per segment
                    ' grow the arrays later.
                    AnzPunkte = (RKern.LineObject(i).StpZahl - 1) * 6 - 1
                    'Anzahl der Dreiecke
                    AnzDreiecke = (RKern.LineObject(i).StpZahl - 1) * 3
                Case Objektarten.Schiene
                    AnzPunkte = (RKern.RailObject(i).StpZahl - 1) * 6 - 1
                    'Anzahl der Dreiecke
                    AnzDreiecke = (RKern.RailObject(i).StpZahl - 1) * 3
            End Select
            '2D Entity Pointarray
            Punkt = New Point3D(AnzPunkte) {}
            'das 3D Entity
            ent = New Mesh(AnzPunkte, AnzDreiecke, meshNatureType.Smooth)
            L2D = 0
            Select Case LArt
                Case Objektarten.Linienquelle
                    Anz = RKern.LineObject(i).StpZahl
                    is_abs = RKern.LineObject(i).Is_Abs
                    Isteig = RKern.LineObject(i).IsSteig
                    ' L2D is the summed 2D length of all segments; for absolute-height objects it
                    ' becomes the step width further down.
                    For stuetz As Integer = 0 To Anz - 2
                        L2D = L2D + RKern.LineObject(i).l2D(stuetz)
                    Next
                    ' The comment label is placed only when the 3D option checkbox is set and the
                    ' comment is not "-", at the first support point with its absolute height and
                    ' a zero leader vector.
                    If My.Forms.Option3D.CheckBox5.Checked Then
                        If RKern.LineObject(i).Komment <> "-" Then
                            PVektor.X = 0
                            PVektor.Y = 0
                            control.Labels.Add(New devDept.Eyeshot.Labels.LeaderAndText(RKern.LineObject(i).x1(0) - RKern.Setup.ModelMinX, RKern.LineObject(i).y1(0) - RKern.Setup.ModelMinY, RKern.LineObject(i).zAbs(0), RKern.LineObject(i).Komment, fo, My.Settings.Set_3D_Label_Color, PVektor))
                        End If
                    End If
                Case Objektarten.Schiene
                    Anz = RKern.RailObject(i).StpZahl
                    is_abs = RKern.RailObject(i).Is_Abs
                    Isteig = RKern.RailObject(i).IsSteig
                    For stuetz As Integer = 0 To Anz - 2
                        L2D = L2D + RKern.RailObject(i).l2D(stuetz)
                    Next
                    If My.Forms.Option3D.CheckBox5.Checked Then
                        If RKern.RailObject(i).Komment <> "-" Then
                            PVektor.X = 0
                            PVektor.Y = 0
                            control.Labels.Add(New devDept.Eyeshot.Labels.LeaderAndText(RKern.RailObject(i).x1(0) - RKern.Setup.ModelMinX, RKern.RailObject(i).y1(0) - RKern.Setup.ModelMinY, RKern.RailObject(i).zAbs(0), RKern.RailObject(i).Komment, fo, My.Settings.Set_3D_Label_Color, PVektor))
                        End If
                    End If
            End Select
            Abschnitt = 0
            'Länge der Linie berechnen
            Select Case LArt
                Case Objektarten.Linienquelle
                    For stuetz As Integer = 0 To RKern.LineObject(i).StpZahl - 2
                        Abschnitt = Abschnitt + RKern.LineObject(i).l2D(stuetz)
                    Next
                    ' Teilung scales the 2D length by six per split distance plus 60, e.g. length
                    ' 100 and GTeilAbstand 10 give 120, with StpZahl * 6 + 60 as a lower bound.
                    ' The rail branch computes it on the running sum inside the loop, ending with
                    ' the same value.
                    Teilung = CInt(Abschnitt / RKern.Setup.GTeilAbstand * 6 + 60)
                    If Teilung < RKern.LineObject(i).StpZahl * 6 Then Teilung = RKern.LineObject(i).StpZahl * 6 + 60
                Case Objektarten.Schiene
                    For stuetz As Integer = 0 To RKern.RailObject(i).StpZahl - 2
                        Abschnitt = Abschnitt + RKern.RailObject(i).l2D(stuetz)
                        Teilung = CInt(Abschnitt / RKern.Setup.GTeilAbstand * 6 + 60)
                        If Teilung < RKern.RailObject(i).StpZahl * 6 Then Teilung = RKern.RailObject(i).StpZahl * 6 + 60
                    Next
            End Select
            'hier muss die Stützstellenreihenfolge beachtet werden, *Abs!!
            n = 0
            ' Each pass handles one segment from support point stuetz to stuetz + 1 and appends
            ' its triangles to Punkt, continuing the shared counter n.
            For stuetz As Integer = 0 To Anz - 2
                Select Case LArt
                    Case Objektarten.Linienquelle
                        lx1 = RKern.LineObject(i).x1(stuetz)
                        ly1 = RKern.LineObject(i).y1(stuetz)
                        lx2 = RKern.LineObject(i).x1(stuetz + 1)
                        ly2 = RKern.LineObject(i).y1(stuetz + 1)
                        ' Terrain heights at both segment ends, both taken with the start point's
                        ' Bridge flag; they are used only to choose the step width below.
                        RKern.GelandeHohe(RKern.LineObject(i).Is_Abs, lx1, ly1, RKern.LineObject(i).Bridge(stuetz), ZAuf)
                        RKern.GelandeHohe(RKern.LineObject(i).Is_Abs, lx2, ly2, RKern.LineObject(i).Bridge(stuetz), ZLevel_Helper)

                    Case Objektarten.Schiene
                        lx1 = RKern.RailObject(i).x1(stuetz)
                        ly1 = RKern.RailObject(i).y1(stuetz)
                        lx2 = RKern.RailObject(i).x1(stuetz + 1)
                        ly2 = RKern.RailObject(i).y1(stuetz + 1)
                        RKern.GelandeHohe(RKern.RailObject(i).Is_Abs, lx1, ly1, RKern.RailObject(i).Bridge(stuetz), ZAuf)
                        RKern.GelandeHohe(RKern.RailObject(i).Is_Abs, lx2, ly2, RKern.RailObject(i).Bridge(stuetz), ZLevel_Helper)
                End Select

                Abst = RKern.Setup.GTeilAbstand
                ' Non-sloped segments whose terrain differs by less than 0.5 between the ends are
                ' walked in steps of 500 instead of the split distance.
                If (Math.Abs(ZLevel_Helper - ZAuf) < 0.5 Or Math.Abs(ZAuf - ZLevel_Helper) < 0.5) AndAlso Not (Isteig) Then
                    Abst = 500
                End If

                ' For absolute-height objects the step is the whole 2D length, so a segment
                ' usually finishes in a single step.
                If is_abs = True Then Abst = L2D
                'Feinauflösung oder grobe Linienteile
                Rechenkern.Geometrie.ThickLine(lx1, ly1, lx2, ly2, thick * 2, lx1n, ly1n, lx2n, ly2n, lx2t, ly2t, lx1t, ly1t)

                lx1s = lx1t : ly1s = ly1t
                lx2s = lx2t : ly2s = ly2t
                lx1 = lx1n : ly1 = ly1n
                lx2 = lx2n : ly2 = ly2n

                ' Abschnitt now holds the offset edge's length, which bounds the walk along this
                ' segment.
                Abschnitt = Rechenkern.Geometrie.Dist(lx1, ly1, lx2, ly2)

                ' The "old" cross-section starts at the offset start points and is replaced after
                ' each step.
                x1_old = lx1
                y1_old = ly1
                xs_old = lx1s
                ys_old = ly1s

                '3D Entitiy aufbauen!
                Select Case LArt
                    Case Objektarten.Linienquelle
                        ' The start height always uses zAbs, even for relative-height objects;
                        ' later steps carry ZLevel forward in ZC.
                        ZC = RKern.LineObject(i).zAbs(stuetz) + RKern.Setup.ZOffset3D
                    Case Objektarten.Schiene
                        ZC = RKern.RailObject(i).zAbs(stuetz) + RKern.Setup.ZOffset3D
                End Select

                KXY = 0
                ' KXY advances by Abst until it passes Abschnitt + 4; e.g. Abst 10 and Abschnitt
                ' 25 give steps at 10, 20 and 30 unless hr ends the walk earlier.
                Do
                    KXY = KXY + Abst
                    pos2d = Rechenkern.Geometrie.KoordInAbstand(KXY, lx1, ly1, lx2, ly2, LinieX, LinieY, hr)
                    pos2d = Rechenkern.Geometrie.KoordInAbstand(KXY, lx1s, ly1s, lx2s, ly2s, rz1, rz2, label_inserted)
                    ' label_inserted is forced to True here, so the exit tests below depend on hr
                    ' alone.
                    label_inserted = True
                    ln1 = KXY
                    ' When hr is set, the height is taken at the segment length instead of the
                    ' overshooting step distance.
                    If hr And label_inserted Then ln1 = Abschnitt
                    'Höhe des Punktes auf der Linie KXY
                    '     --------------------
                    Select Case LArt
                        Case Objektarten.Linienquelle
                            ' ZHelp is the terrain height under the current main-edge point, added
                            ' only for relative heights.
                            RKern.GelandeHohe(RKern.LineObject(i).Is_Abs, LinieX, LinieY, RKern.LineObject(i).Bridge(stuetz), ZHelp)
                            ' Sloped objects interpolate the height at distance ln1 between the
                            ' two support heights over the segment's 2D length; flat ones keep the
                            ' start point's height.
                            If RKern.LineObject(i).IsSteig Then
                                If Not (is_abs) Then
                                    Rechenkern.Geometrie.hAufLinie_inAbst(ln1, RKern.LineObject(i).l2D(stuetz), RKern.LineObject(i).zRel(stuetz), RKern.LineObject(i).zRel(stuetz + 1), temp1)
                                Else
                                    Rechenkern.Geometrie.hAufLinie_inAbst(ln1, RKern.LineObject(i).l2D(stuetz), RKern.LineObject(i).zAbs(stuetz), RKern.LineObject(i).zAbs(stuetz + 1), temp1)
                                End If
                            Else
                                If Not (is_abs) Then
                                    temp1 = RKern.LineObject(i).zRel(stuetz)
                                Else
                                    temp1 = RKern.LineObject(i).zAbs(stuetz)
                                End If
                            End If
                            ' Relative heights sit on the terrain at the current point; absolute
                            ' heights ignore the terrain; both get the global Z offset.
                            If Not (is_abs) Then
                                ZLevel = temp1 + ZHelp + RKern.Setup.ZOffset3D
                            Else
                                ZLevel = temp1 + RKern.Setup.ZOffset3D
                            End If
                        Case Objektarten.Schiene
                            RKern.GelandeHohe(RKern.RailObject(i).Is_Abs, LinieX, LinieY, RKern.RailObject(i).Bridge(stuetz), ZHelp)
                            If RKern.RailObject(i).IsSteig Then
                                If Not (is_abs) Then
                                    Rechenkern.Geometrie.hAufLinie_inAbst(ln1, RKern.RailObject(i).l2D(stuetz), RKern.RailObject(i).zRel(stuetz), RKern.RailObject(i).zRel(stuetz + 1), temp1)
                                Else
                                    Rechenkern.Geometrie.hAufLinie_inAbst(ln1, RKern.RailObject(i).l2D(stuetz), RKern.RailObject(i).zAbs(stuetz), RKern.RailObject(i).zAbs(stuetz + 1), temp1)
                                End If
                            Else
                                If Not (is_abs) Then
                                    temp1 = RKern.RailObject(i).zRel(stuetz)
                                Else
                                    temp1 = RKern.RailObject(i).zAbs(stuetz)
                                End If
                            End If
                            If Not (is_abs) Then
                                ZLevel = temp1 + ZHelp + RKern.Setup.ZOffset3D
                            Else
                                ZLevel = temp1 + RKern.Setup.ZOffset3D
                            End If
                    End Select

                    'Viereckpunkte
                    NewPointA.X = x1_old - RKern.Setup.ModelMinX
                    ' A, B, C form one triangle and D, E, F the second; D repeats C and E repeats
                    ' B, so the pair covers the quad between the previous cross-section (A, C at
                    ' ZC) and the current one (B, F at ZLevel).
                    NewPointA.Y = y1_old - RKern.Setup.ModelMinY
                    NewPointA.Z = ZC
                    NewPointB.X = LinieX - RKern.Setup.ModelMinX
                    NewPointB.Y = LinieY - RKern.Setup.ModelMinY
                    NewPointB.Z = ZLevel
                    NewPointC.X = xs_old - RKern.Setup.ModelMinX
                    NewPointC.Y = ys_old - RKern.Setup.ModelMinY
                    NewPointC.Z = ZC
                    NewPointD.X = xs_old - RKern.Setup.ModelMinX
                    NewPointD.Y = ys_old - RKern.Setup.ModelMinY
                    NewPointD.Z = ZC
                    NewPointE.X = LinieX - RKern.Setup.ModelMinX
                    NewPointE.Y = LinieY - RKern.Setup.ModelMinY
                    NewPointE.Z = ZLevel
                    NewPointF.X = rz1 - RKern.Setup.ModelMinX
                    NewPointF.Y = rz2 - RKern.Setup.ModelMinY
                    NewPointF.Z = ZLevel

                    'Test Punkte alle vorhanden?
                    If (n + 6) > Punkt.Length Then
                        ' When fewer than six free slots remain, both the mesh vertices and Punkt
                        ' grow to n + 61 entries, enough for ten more steps; surplus is trimmed
                        ' after the last segment.
                        ReDim Preserve ent.Vertices(n + 60)
                        ReDim Preserve Punkt(n + 60)
                    End If

                    'Geometrie aufbauen
                    Punkt(n) = New Point3D(NewPointA.X, NewPointA.Y, NewPointA.Z)
                    n = n + 1
                    Punkt(n) = New Point3D(NewPointB.X, NewPointB.Y, NewPointB.Z)
                    n = n + 1
                    Punkt(n) = New Point3D(NewPointC.X, NewPointC.Y, NewPointC.Z)
                    n = n + 1
                    Punkt(n) = New Point3D(NewPointD.X, NewPointD.Y, NewPointD.Z)
                    n = n + 1
                    Punkt(n) = New Point3D(NewPointE.X, NewPointE.Y, NewPointE.Z)
                    n = n + 1
                    Punkt(n) = New Point3D(NewPointF.X, NewPointF.Y, NewPointF.Z)
                    n = n + 1

                    ' The current cross-section and height become the start of the next step's
                    ' quad.
                    x1_old = LinieX
                    y1_old = LinieY
                    xs_old = rz1
                    ys_old = rz2
                    ZC = ZLevel

                    ' Leaves the walk after writing the final quad once hr is set, even if KXY has
                    ' not passed Abschnitt + 4.
                    If hr And label_inserted Then Exit Do

                Loop Until KXY > Abschnitt + 4
                LGesamt = LGesamt + Abschnitt
            Next

            ent.ColorMethod = colorMethodType.byLayer
            'Mesh einfügen
            Select Case LArt
                Case Objektarten.Linienquelle
                    ' EntityData stores the object index and kind so a picked mesh can be traced
                    ' back to its object.
                    ent.EntityData = New CustomData(i, CStr(Objektarten.Linienquelle))
                Case Objektarten.Schiene
                    ent.EntityData = New CustomData(i, CStr(Objektarten.Schiene))
            End Select
            ' Trims Punkt to the n written vertices; with fewer than two support points nothing is
            ' written and the array becomes empty.
            ReDim Preserve Punkt(n - 1)
            ' FromTriangles reads Punkt in consecutive triples, matching the six-point groups
            ' written per step.
            ent.FromTriangles(Punkt)
            ent.EdgeStyle = CType(2, meshEdgeStyleType)
            ent.Selectable = True
            ent.Color = ColR
            control.Entities.Add(ent)

        Next
    End Sub

#End Region

End Class
