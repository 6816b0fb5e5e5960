' Finds the screening edges that cross the plan line from a source point to a receiver point,
' decides for each crossing whether the straight 3D ray passes below the edge top, and records
' each crossing that passes its filters into the shared HindernisDB tables. Each record holds the
' crossing point, the heights and an octave index derived from the obstacle's width across the
' ray. Edges of one kind hand off to Abschirm3DRef, which tests the ray against the triangle pairs
' of every 3D reflector and writes per-octave values into DzRef3DFeld from the shortest detour
' over the reflector outline. SuchSchirme relies on the shared counter StrahlIDDz to visit each
' edge once per call and advances it on exit, so every call starts with all edges unvisited.
' Triangulate builds a Delaunay triangulation of 1-based vertices by repeated insertion, using
' InCircle for the circumcircle test, and HAufSchraegSchirm sums plan distances along a chain of
' edges up to a crossing point.
Option Strict Off
Option Explicit On

Partial Public Class RKern

	
	''' <summary>
	''' HNr_0 is the first free slot in HindernisDB; on return HNr is the index of the last slot
	''' written, or HNr_0 - 1 when nothing was stored. SichtV starts True and turns False once any
	''' crossed edge reaches the ray height. sm2D1 is the plan length used to interpolate the ray
	''' height along the source-receiver line, and LambdaMax is both raised and overwritten from the
	''' octave index of crossed objects. The TempBruck outputs receive only edges of Art 13, which
	''' are kept out of HindernisDB.
	''' </summary>
	Friend Sub SuchSchirme(ByVal CrownFlag As Boolean, ByVal HNr_0 As Integer, ByVal PrufLambda As Boolean, ByVal sm2D1 As Double, ByVal QX As Double, ByVal QY As Double, ByVal QZ As Double, ByVal IOX As Double, ByVal IOY As Double, ByVal IOZ As Double, ByRef SichtV As Boolean, ByRef HNr As Integer, Optional ByRef TempBruck_Sm As Double = 0, Optional ByRef TempBruck_KIndex As Integer = CInt(-1), Optional ByRef TempBruck_schnittx As Double = 0, Optional ByRef TempBruck_schnitty As Double = 0, Optional ByRef TempBruck_schnittz As Double = 0, Optional ByRef TempBruck_HHin As Double = 0, Optional ByRef LambdaMax As Integer = 0)
        'Sucht alle Kanten, die den 3D-Strahl Quelle - Immissionsort schneiden und prüft,
        'ob der Punkt nahe des IO's über der Abschirmkante liegt

        Dim Schnitt As Boolean

        ' AktSchi holds the last object whose width was measured, so the width loop runs only when
        ' the crossed edge belongs to a different object than the one measured before it.
        Dim AktSchi As Integer = -1
        Dim lmin2 As Double
        Dim lmax2 As Double
        Dim lamda As Integer
        Dim KIndex As Integer, StpZahl As Double
        Dim HH, L2D, AktKg As Double
        Dim StaP As Integer
        Dim iOkt As Integer

        Dim PRi As Integer
        Dim WP1x, WP1y As Double

        Dim AktGeb As Integer
        Dim RefZ As Double

        Dim TempZabs As Double
        Dim PP1 As Integer

        Dim b As Double

        Dim zhvorh As Double

        'Ursprüngliche 2D-Kantensuche

        Dim AktCrownPoint(4) As Double
        Dim AktCrownPointj(4) As Double
        Dim Cx As Double
        Dim Cy As Double
        Dim RT As Double

        SichtV = True

        HNr = HNr_0
        AktKg = -1

        ' b remembers the UID of the last Art 14 edge that started Abschirm3DRef; an Art 14 edge
        ' with that same UID is not processed again until an edge with a different UID resets it.
        b = -1

        Dim dist1, dist2 As Double

        Dim PostImmit As Integer

        ' AbschKFeld(0) holds the count of candidate edge indices stored from slot 1 upward, and
        ' the list is walked from the last entry back to the first. Every GoTo SuchSchirmeAbbruch
        ' jumps to the end of the loop body and so acts as a skip to the next candidate.
        For PostImmit = AbschKFeld(0) To 1 Step -1
            KIndex = AbschKFeld(PostImmit)
            ' An edge already stamped with the current StrahlIDDz was handled earlier in this
            ' call; stamping it now keeps duplicate entries in AbschKFeld from being counted
            ' twice.
            If KantenStrahlIDDz(KIndex) <> StrahlIDDz Then
                KantenStrahlIDDz(KIndex) = StrahlIDDz

                'Gesamte Kantenliste durchsuchen
                If Kanten(KIndex).Status <> -1 Then
                    ' Art 5 edges whose z1Abs lies below both the receiver height and the source
                    ' height are skipped before any intersection test.
                    If Kanten(KIndex).Art = 5 Then 'Dieser Abschnitt liegt unter dem Boden? Dann kein Schirm, überspringen
                        If Kanten(KIndex).z1Abs < IOZ And Kanten(KIndex).z1Abs < QZ Then
                            GoTo SuchSchirmeAbbruch
                        End If
                    End If

                    ' Art 14 edges do no 2D test themselves; they start the 3D reflector check,
                    ' with the receiver coordinates passed first. Edges with z1Abs of 0 or less
                    ' fall through both branches and are ignored.
                    If Kanten(KIndex).Art = 14 And Kanten(KIndex).UID <> b Then
                        'ermittele Abschirmung durch Reflektoren.
                        Abschirm3DRef(IOX, IOY, IOZ, QX, QY, QZ)
                        b = Kanten(KIndex).UID
                    ElseIf Kanten(KIndex).z1Abs > 0 Then
                        'Während der Berechnung mit Crowns, die Punkte für Überprüfung benutzen
                        '(Kantenpunkte werden später bereits in crowns umgewandelt)
                        Schnitt = False
                        ' With CrownFlag set, only crown edges are tested, and against a crown
                        ' segment instead of the edge itself; a non-crown edge leaves Schnitt
                        ' False and is not recorded.
                        If CrownFlag = True Then
                            'testet nur die aktuell vorhandene Oberkante des Gebäudes, bei der Berechnung der Spiegelreflexion genau !!!
                            If Kanten(KIndex).Crown = True Then
                                AktGeb = Kanten(KIndex).No
                                'Im Falle eines dreiecksförmige Crowns, nur die Teile prüfen, die vertikal vom Quellpunkt zu sehen sind
                                Select Case ScreenObject(AktGeb).CrownType
                                    ' CrownType 1 takes corners 0 to 3 of CrownRect and type 2
                                    ' takes corners 0, 1, 4 and 5; only the pair placed in slots 2
                                    ' and 3 enters the intersection test below.
                                    Case 1
                                        AktCrownPoint(0) = ScreenObject(AktGeb).CrownRect(0, 0)
                                        AktCrownPointj(0) = ScreenObject(AktGeb).CrownRect(0, 1)
                                        AktCrownPoint(1) = ScreenObject(AktGeb).CrownRect(1, 0)
                                        AktCrownPointj(1) = ScreenObject(AktGeb).CrownRect(1, 1)
                                        AktCrownPoint(2) = ScreenObject(AktGeb).CrownRect(2, 0)
                                        AktCrownPointj(2) = ScreenObject(AktGeb).CrownRect(2, 1)
                                        AktCrownPoint(3) = ScreenObject(AktGeb).CrownRect(3, 0)
                                        AktCrownPointj(3) = ScreenObject(AktGeb).CrownRect(3, 1)
                                    Case 2
                                        AktCrownPoint(0) = ScreenObject(AktGeb).CrownRect(0, 0)
                                        AktCrownPointj(0) = ScreenObject(AktGeb).CrownRect(0, 1)
                                        AktCrownPoint(1) = ScreenObject(AktGeb).CrownRect(1, 0)
                                        AktCrownPointj(1) = ScreenObject(AktGeb).CrownRect(1, 1)
                                        AktCrownPoint(2) = ScreenObject(AktGeb).CrownRect(4, 0)
                                        AktCrownPointj(2) = ScreenObject(AktGeb).CrownRect(4, 1)
                                        AktCrownPoint(3) = ScreenObject(AktGeb).CrownRect(5, 0)
                                        AktCrownPointj(3) = ScreenObject(AktGeb).CrownRect(5, 1)
                                    Case 3
                                        ' For type 3 the segment 2-3 or 4-5 that lies nearer to
                                        ' the source in plan is chosen, and a tie picks 4-5.
                                        ' Whatever these calls write to Schnitt is replaced by the
                                        ' intersection test that follows.
                                        dist1 = Geometrie.DistToSegmentAE(QX, QY, ScreenObject(AktGeb).CrownRect(2, 0), ScreenObject(AktGeb).CrownRect(2, 1), ScreenObject(AktGeb).CrownRect(3, 0), ScreenObject(AktGeb).CrownRect(3, 1), Schnitt)
                                        dist2 = Geometrie.DistToSegmentAE(QX, QY, ScreenObject(AktGeb).CrownRect(4, 0), ScreenObject(AktGeb).CrownRect(4, 1), ScreenObject(AktGeb).CrownRect(5, 0), ScreenObject(AktGeb).CrownRect(5, 1), Schnitt)
                                        If dist1 < dist2 Then
                                            AktCrownPoint(0) = ScreenObject(AktGeb).CrownRect(0, 0)
                                            AktCrownPointj(0) = ScreenObject(AktGeb).CrownRect(0, 1)
                                            AktCrownPoint(1) = ScreenObject(AktGeb).CrownRect(1, 0)
                                            AktCrownPointj(1) = ScreenObject(AktGeb).CrownRect(1, 1)
                                            AktCrownPoint(2) = ScreenObject(AktGeb).CrownRect(2, 0)
                                            AktCrownPointj(2) = ScreenObject(AktGeb).CrownRect(2, 1)
                                            AktCrownPoint(3) = ScreenObject(AktGeb).CrownRect(3, 0)
                                            AktCrownPointj(3) = ScreenObject(AktGeb).CrownRect(3, 1)
                                        Else
                                            AktCrownPoint(0) = ScreenObject(AktGeb).CrownRect(0, 0)
                                            AktCrownPointj(0) = ScreenObject(AktGeb).CrownRect(0, 1)
                                            AktCrownPoint(1) = ScreenObject(AktGeb).CrownRect(1, 0)
                                            AktCrownPointj(1) = ScreenObject(AktGeb).CrownRect(1, 1)
                                            AktCrownPoint(2) = ScreenObject(AktGeb).CrownRect(4, 0)
                                            AktCrownPointj(2) = ScreenObject(AktGeb).CrownRect(4, 1)
                                            AktCrownPoint(3) = ScreenObject(AktGeb).CrownRect(5, 0)
                                            AktCrownPointj(3) = ScreenObject(AktGeb).CrownRect(5, 1)
                                        End If
                                End Select
                                ' Cx, Cy receive the plan crossing of the chosen crown segment
                                ' with the source-receiver line.
                                Schnitt = Geometrie.SegmentsIntersect(AktCrownPoint(2), AktCrownPointj(2), AktCrownPoint(3), AktCrownPointj(3), QX, QY, IOX, IOY, Cx, Cy)
                            End If
                        Else
                            ' Without crowns the edge's own endpoints form the segment tested
                            ' against the plan line from source to receiver.
                            Schnitt = Geometrie.SegmentsIntersect(Kanten(KIndex).x1, Kanten(KIndex).y1, Kanten(KIndex).x2, Kanten(KIndex).y2, QX, QY, IOX, IOY, Cx, Cy)
                        End If

                        If Schnitt = True Then
                            ' RT is later stored as the distance of the obstacle from the source,
                            ' so it must be measured from the source and not from the receiver.
                            RT = Geometrie.Dist(QX, QY, Cx, Cy) 'Entfernung des Schnittpunktes von der Quelle
                            ' Crossings closer than 1 cm in plan to the source or to the receiver
                            ' are dropped, so an edge touching either end point does not count as
                            ' a screen.
                            If RT < 0.01 Then
                                GoTo SuchSchirmeAbbruch
                            End If
                            zhvorh = Geometrie.Dist(IOX, IOY, Cx, Cy) 'Entfernung des Schnittpunktes vom IO
                            If zhvorh < 0.01 Then
                                GoTo SuchSchirmeAbbruch
                            End If



                            If IOZ > QZ Then
                                zhvorh = QZ
                            Else
                                zhvorh = IOZ
                            End If
                            'Höhe des Reflexionspunktes auf Verbindung zwischen Quelle und Empfänger. H = hY for Z = RT
                            Geometrie.hAufLinie_inAbst(RT, sm2D1, QZ, IOZ, RefZ)

                            PP1 = 1
                            ' For sloped edges the top height is interpolated at the crossing Cx,
                            ' Cy between z1Abs and z2Abs over the plan length l2D; level edges use
                            ' z1Abs directly. AktKg thus holds the obstacle height where the ray
                            ' passes it.
                            If Kanten(KIndex).Steig = True Then
                                hAufAbschnitt_anKoord(Kanten(KIndex).l2D, Kanten(KIndex).x1, Kanten(KIndex).y1, Kanten(KIndex).z1Abs, Kanten(KIndex).x2, Kanten(KIndex).y2, Kanten(KIndex).z2Abs, Cx, Cy, HH)
                                AktKg = HH
                            Else
                                AktKg = Kanten(KIndex).z1Abs
                            End If

                            ' An edge at or above the ray height RefZ blocks sight. For an edge
                            ' whose underside z1Abs_unten is above 0, a ray passing below that
                            ' underside goes under the object, and the edge is skipped without
                            ' being stored.
                            If AktKg >= RefZ Then 'Hinderniskante über gedachter Strahlenhöhe? 
                                If Kanten(KIndex).z1Abs_unten > 0 Then 'Hindernis ist Oberkante eines Gebäudes mit Unterkante > 0. Strahl liegt unter dem Gebäude
                                    If RefZ < Kanten(KIndex).z1Abs_unten Then GoTo SuchSchirmeAbbruch 'Gebäude nicht berücksichtigen
                                End If
                                SichtV = False
                                PP1 = 0
                            Else 'Strahl liegt unter oberkante Hinderniss
                                ' When the ray passes above the edge, an Art 5 edge is kept only
                                ' if an earlier edge in this call already blocked sight and
                                ' GelTriZahl is at most 100. Edges of other kinds are recorded
                                ' even when the ray clears them.
                                If Kanten(KIndex).Art = 5 Then
                                    If SichtV = True Then
                                        GoTo SuchSchirmeAbbruch
                                    End If
                                    If GelTriZahl > 100 Then
                                        GoTo SuchSchirmeAbbruch
                                    End If
                                End If
                            End If


                            'Lambda ermitteln

                            lamda = 0
                            ' The octave index is computed only for Art 3 and Art 8 edges, and
                            ' only for the first of consecutive edges of the same object; a
                            ' following edge of that object keeps lamda at 0.
                            If PrufLambda = True Then
                                If Kanten(KIndex).Art = 3 Or Kanten(KIndex).Art = 8 Then
                                    AktGeb = Kanten(KIndex).No
                                    If AktGeb <> AktSchi Then
                                        AktSchi = AktGeb
                                        L2D = 0
                                        lmin2 = 0
                                        lmax2 = 0
                                        ' The last point index for Art 3 objects is two below
                                        ' their point count, and for Art 8 objects one below.
                                        If Kanten(KIndex).Art = 3 Then
                                            StpZahl = BuildingObject(AktGeb).StpZahl - 2
                                        Else
                                            StpZahl = ScreenObject(AktGeb).StpZahl - 1
                                        End If
                                        For StaP = 0 To StpZahl
                                            If Kanten(KIndex).Art = 3 Then
                                                WP1x = BuildingObject(AktGeb).x1(StaP)
                                                WP1y = BuildingObject(AktGeb).y1(StaP)
                                            Else
                                                WP1x = ScreenObject(AktGeb).x1(StaP)
                                                WP1y = ScreenObject(AktGeb).y1(StaP)
                                            End If
                                            ' TempZabs is the distance of the object point from
                                            ' the source-receiver line. The walk stops with lamda
                                            ' reset as soon as a point or the width summed so far
                                            ' exceeds OktavL(1). The octave loop below still runs
                                            ' on the width accumulated up to then.
                                            TempZabs = Geometrie.LINE_DISTANCE(WP1x, WP1y, QX, QY, IOX, IOY)
                                            If TempZabs > OktavL(1) Or L2D > OktavL(1) Then
                                                lamda = 0
                                                Exit For
                                            End If
                                            ' The largest distance is kept separately for points
                                            ' on each side of the line as reported by WhichSide,
                                            ' and points for which it returns neither -1 nor 1
                                            ' change nothing. Their sum L2D is the object's width
                                            ' across the ray; for example, points 3 m to one side
                                            ' and 2 m to the other give L2D = 5.
                                            If (TempZabs > lmin2) Or (TempZabs > lmax2) Then
                                                PRi = Geometrie.WhichSide(WP1x, WP1y, QX, QY, IOX, IOY)
                                                If (PRi = -1) And (TempZabs > lmin2) Then
                                                    lmin2 = TempZabs
                                                End If
                                                If (PRi = 1) And (TempZabs > lmax2) Then
                                                    lmax2 = TempZabs
                                                End If
                                                L2D = lmin2 + lmax2
                                            End If
                                        Next StaP

                                        ' lamda becomes the highest octave index whose OktavL lies
                                        ' below L2D, counting up from 1 and stopping at the first
                                        ' OktavL that is not below it. If L2D exceeds OktavL(1)
                                        ' and OktavL(2) but not OktavL(3), lamda ends at 2; if L2D
                                        ' does not exceed OktavL(1), lamda stays 0.
                                        For iOkt = 1 To 8 'Test, welches Lambda passt
                                            If Not (L2D > OktavL(iOkt)) Then
                                                Exit For
                                            End If
                                            lamda = iOkt
                                            If lamda > LambdaMax Then
                                                LambdaMax = lamda
                                            End If
                                        Next iOkt
                                    End If
                                End If
                            End If

                            'Doppelpunkte verhindern, im Berechnungsfall
                            If Geometrie.Dist(Cx, Cy, QX, QY) < 0.001 Then GoTo SuchSchirmeAbbruch
                            If Geometrie.Dist(Cx, Cy, IOX, IOY) < 0.001 Then GoTo SuchSchirmeAbbruch


                            'Folgende Schirme nicht für Reflexionsermittlungen erlauben
                            If Kanten(KIndex).Art <> 13 Then
                                If lamda > 0 Then
                                    LambdaMax = lamda 'Lambda 3.1.1: Für Mehrfachreflektion muß sicher sein, dass über alle Reflexionen LambdaMax vorhanden ist, da mit wachsendem Abstand geringere Frequenzanteile
                                End If
                                ' HindernisDBSm holds the plan distance of the crossing from the
                                ' source and runs parallel to HindernisDB by index.
                                HindernisDB(HNr).MaxOkt = lamda
                                HindernisDBSm(HNr) = RT
                                HindernisDB(HNr).KIndex = KIndex

                                HindernisDB(HNr).schnittx = Cx
                                HindernisDB(HNr).schnitty = Cy
                                HindernisDB(HNr).Schnittz = RefZ
                                ' Schnittz is set to 0 while no edge so far, this one included,
                                ' has blocked sight; only entries recorded after a blocking edge
                                ' keep the ray height RefZ.
                                If SichtV Then
                                    HindernisDB(HNr).Schnittz = 0
                                End If
                                HindernisDB(HNr).HHin = AktKg

                                HNr = HNr + 1
                            Else
                                ' Art 13 edges overwrite the TempBruck outputs, so when there are
                                ' several such crossings only the last one visited remains, which
                                ' is the one lowest in AbschKFeld.
                                TempBruck_Sm = RT
                                TempBruck_KIndex = KIndex
                                TempBruck_schnittx = Cx
                                TempBruck_schnitty = Cy
                                TempBruck_schnittz = RefZ
                                TempBruck_HHin = AktKg
                            End If

                        End If

                    End If
                End If
            End If
SuchSchirmeAbbruch:

        Next PostImmit
        ' HNr was advanced past each stored entry, so stepping back by one leaves it on the last
        ' written slot; with no entries it ends at HNr_0 - 1.
        HNr = HNr - 1
        ' Advancing StrahlIDDz invalidates all edge stamps, so the next call revisits every edge.
        StrahlIDDz = StrahlIDDz + 1


    End Sub

    ''' <summary>
    ''' For each reflector whose triangle pair is pierced by the straight ray well away from both
    ''' ends, this finds the shortest path from the source over the reflector outline to the
    ''' receiver. It then turns the extra length into per-octave values in DzRef3DFeld. A later
    ''' qualifying reflector overwrites the entries written for an earlier one.
    ''' </summary>
    Public Sub Abschirm3DRef(ByVal IOX As Double, ByVal IOY As Double, ByVal IOZ As Double, ByVal QX As Double, ByVal QY As Double, ByVal QZ As Double)

        Dim n As Integer
        Dim quellcoord As Geometrie.Vector_3D
        Dim IOcoord As Geometrie.Vector_3D
        Dim Kante_3D As Geometrie.Dreieck3D
        Kante_3D = New Geometrie.Dreieck3D
        Dim d3D_QI As Geometrie.Vector_3D
        Dim p1 As Geometrie.Vector_3D
        Dim p2 As Geometrie.Vector_3D
        Dim p3 As Geometrie.Vector_3D
        Dim Schnittpunkt As Double
        Dim schnittpunktRef As New Geometrie.Vector_3D

        Dim x1(3), x2 As Double
        Dim y1(3), y2 As Double
        Dim z1(3), z2 As Double

        Dim schnitt_x, schnitt_y, schnitt_z As Double

        Dim weg1, weg2 As Double
        Dim i As Double
        Dim weg_quellcoord_speg_punkt As Double

        Dim ziel_quellcoord, ziel_speg_punkt, plus_speg As Double
        Dim ziel_speg_punkt_io As Double


        Dim Z_gespiegelt As Boolean

        Dim weg_quellcoord_schnittpunkt As Double
        Dim inc_ziel As Double
        Dim b0 As Double
        Dim MehrfachReflFaktor2 As Double
        Dim Dz2 As Double
        Dim iOkt As Integer

        Kante_3D.Initialize()

        'Ermittelt die Verlängerung der Abschirmung zwischen Quelle - Immissionsort

        For n = 0 To Reflector3DAnzahl - 1 'Gesamte 3DKantenliste durchsuchen
            'Ermittlung des Schnittpunktes mit den Dreiecken

            quellcoord.x = IOX
            ' quellcoord receives the receiver point and IOcoord the source point; the ray tested
            ' below starts at IOcoord with the direction d3D_QI that VecSub forms from the two.
            quellcoord.y = IOY
            quellcoord.z = IOZ


            IOcoord.x = QX
            IOcoord.y = QY
            IOcoord.z = QZ
            d3D_QI = Geometrie.VecSub(quellcoord, IOcoord)


            p1.X = Reflector3DObject(n).Dreieck1.p1.x 'P1 aus Orginal
            p1.y = Reflector3DObject(n).Dreieck1.p1.y
            p1.z = Reflector3DObject(n).Dreieck1.p1.z

            p2.X = Reflector3DObject(n).Dreieck1.p2.x
            p2.y = Reflector3DObject(n).Dreieck1.p2.y
            p2.z = Reflector3DObject(n).Dreieck1.p2.z

            p3.X = Reflector3DObject(n).Dreieck1.p3.x
            p3.y = Reflector3DObject(n).Dreieck1.p3.y
            p3.z = Reflector3DObject(n).Dreieck1.p3.z

            ' Kante_3D is reused for both triangles, and its three corners are overwritten before
            ' each test.
            Kante_3D.S(0) = p1
            Kante_3D.S(1) = p2
            Kante_3D.S(2) = p3

            ' Schnitt_Dreieck_Vector returns the ray parameter of the hit. A value above 0 counts
            ' as a hit, and VecAdd turns it into the 3D point schnittpunktRef. The second triangle
            ' is tried only when the first gives no positive parameter.
            Schnittpunkt = Geometrie.Schnitt_Dreieck_Vector(IOcoord, d3D_QI, Kante_3D)
            If Schnittpunkt > 0 Then
                schnittpunktRef = Geometrie.VecAdd(IOcoord, d3D_QI, Schnittpunkt)
            End If

            'Dreieck 1 Ende
            If Schnittpunkt <= 0 Then 'Wenn nicht Dreieck1, dann teste Dreieck 2

                p1.X = Reflector3DObject(n).Dreieck2.p1.x 'P1 aus Orginal
                p1.y = Reflector3DObject(n).Dreieck2.p1.y
                p1.z = Reflector3DObject(n).Dreieck2.p1.z

                p2.X = Reflector3DObject(n).Dreieck2.p2.x
                p2.y = Reflector3DObject(n).Dreieck2.p2.y
                p2.z = Reflector3DObject(n).Dreieck2.p2.z

                p3.X = Reflector3DObject(n).Dreieck2.p3.x
                p3.y = Reflector3DObject(n).Dreieck2.p3.y
                p3.z = Reflector3DObject(n).Dreieck2.p3.z

                Kante_3D.S(0) = p1
                Kante_3D.S(1) = p2
                Kante_3D.S(2) = p3
                Schnittpunkt = Geometrie.Schnitt_Dreieck_Vector(IOcoord, d3D_QI, Kante_3D)
                If Schnittpunkt > 0 Then
                    schnittpunktRef = Geometrie.VecAdd(IOcoord, d3D_QI, Schnittpunkt)
                End If
            End If

            'Dreieck 2 Ende

            'Abfrage, ob nahe IO oder nahe Schallquelle, weil sonst nicht wirksam

            If Schnittpunkt > 0 And Geometrie.Dist3D(IOX, IOY, IOZ, schnittpunktRef.X, schnittpunktRef.Y, schnittpunktRef.Z) > 0.1 And Geometrie.Dist3D(QX, QY, QZ, schnittpunktRef.X, schnittpunktRef.Y, schnittpunktRef.Z) > 0.1 Then
                ' Reached only for a hit more than 0.1 away in 3D from both the receiver and the
                ' source. The reflector's four corners are copied with their absolute heights, and
                ' weg1 and weg2 are the lengths of sides 0-1 and 1-2.
                x1(0) = Reflector3DObject(n).x1(0)
                y1(0) = Reflector3DObject(n).y1(0)
                z1(0) = Reflector3DObject(n).zAbs(0)
                x1(1) = Reflector3DObject(n).x1(1)
                y1(1) = Reflector3DObject(n).y1(1)
                z1(1) = Reflector3DObject(n).zAbs(1)
                x1(2) = Reflector3DObject(n).x1(2)
                y1(2) = Reflector3DObject(n).y1(2)
                z1(2) = Reflector3DObject(n).zAbs(2)
                x1(3) = Reflector3DObject(n).x1(3)
                y1(3) = Reflector3DObject(n).y1(3)
                z1(3) = Reflector3DObject(n).zAbs(3)

                weg1 = Geometrie.Dist3D(x1(0), y1(0), z1(0), x1(1), y1(1), z1(1))
                weg2 = Geometrie.Dist3D(x1(1), y1(1), z1(1), x1(2), y1(2), z1(2))

                ' ziel_speg_punkt_io starts high so the first sampled point becomes the minimum.
                ' The four loops share it, so the result is the shortest source-point-receiver
                ' path over all four sides.
                ziel_speg_punkt_io = 999999
                'Ermittie den Punkt an der Reflektorfläche mit wo der Gesamtweg kürzes ist
                i = 1
                ' Each pass asks KoordInAbstand3D for the point at step i along side 0-1 and gets
                ' it in x2, y2, z2. The loop ends when that call sets Z_gespiegelt or after 100
                ' steps, whichever comes first.
                Do
                    'Geht entlang der Fläche und prüft an welcher Stelle die Gesamtstrecke zwischen Emittent-Oberfläche-Immissionsort minimal ist
                    weg_quellcoord_speg_punkt = Geometrie.KoordInAbstand3D(i, x1(0), y1(0), z1(0), x1(1), y1(1), z1(1), x2, y2, z2, Z_gespiegelt)
                    ziel_quellcoord = Geometrie.Dist3D(IOcoord.x, IOcoord.y, IOcoord.z, x2, y2, z2)
                    ziel_speg_punkt = Geometrie.Dist3D(x2, y2, z2, IOX, IOY, IOZ)
                    plus_speg = ziel_quellcoord + ziel_speg_punkt
                    If plus_speg < ziel_speg_punkt_io Then
                        ziel_speg_punkt_io = plus_speg
                        schnitt_x = x2
                        schnitt_y = y2
                        schnitt_z = z2
                    End If
                    i = i + 1
                    If i > 100 Then
                        Exit Do
                    End If
                Loop Until Z_gespiegelt = True
                'Ermittle auf der Reflektoroberlinie den Punkt wo gesamte Weglänge minimal
                i = 1
                ' The same sampling runs along side 1-2. Z_gespiegelt is only checked after the
                ' call in the loop body, so the flag left by the previous side does not cut this
                ' one short.
                Do
                    weg_quellcoord_speg_punkt = Geometrie.KoordInAbstand3D(i, x1(1), y1(1), z1(1), x1(2), y1(2), z1(2), x2, y2, z2, Z_gespiegelt)
                    ziel_quellcoord = Geometrie.Dist3D(IOcoord.x, IOcoord.y, IOcoord.z, x2, y2, z2)
                    ziel_speg_punkt = Geometrie.Dist3D(x2, y2, z2, IOX, IOY, IOZ)
                    plus_speg = ziel_quellcoord + ziel_speg_punkt
                    If plus_speg < ziel_speg_punkt_io Then
                        ziel_speg_punkt_io = plus_speg
                        schnitt_x = x2
                        schnitt_y = y2
                        schnitt_z = z2
                    End If
                    i = i + 1
                    If i > 100 Then
                        Exit Do
                    End If
                Loop Until Z_gespiegelt = True
                'Ermittle auf der Reflektoroberlinie den Punkt wo gesamte Weglänge minimal
                i = 1
                ' The same sampling runs along side 2-3.
                Do
                    weg_quellcoord_speg_punkt = Geometrie.KoordInAbstand3D(i, x1(2), y1(2), z1(2), x1(3), y1(3), z1(3), x2, y2, z2, Z_gespiegelt)
                    ziel_quellcoord = Geometrie.Dist3D(IOcoord.x, IOcoord.y, IOcoord.z, x2, y2, z2)
                    ziel_speg_punkt = Geometrie.Dist3D(x2, y2, z2, IOX, IOY, IOZ)
                    plus_speg = ziel_quellcoord + ziel_speg_punkt
                    If plus_speg < ziel_speg_punkt_io Then
                        ziel_speg_punkt_io = plus_speg
                        schnitt_x = x2
                        schnitt_y = y2
                        schnitt_z = z2
                    End If
                    i = i + 1
                    If i > 100 Then
                        Exit Do
                    End If
                Loop Until Z_gespiegelt = True
                'Ermittle auf der Reflektoroberlinie den Punkt wo gesamte Weglänge minimal
                i = 1
                ' Side 3-0 closes the outline.
                Do
                    weg_quellcoord_speg_punkt = Geometrie.KoordInAbstand3D(i, x1(3), y1(3), z1(3), x1(0), y1(0), z1(0), x2, y2, z2, Z_gespiegelt)
                    ziel_quellcoord = Geometrie.Dist3D(IOcoord.x, IOcoord.y, IOcoord.z, x2, y2, z2)
                    ziel_speg_punkt = Geometrie.Dist3D(x2, y2, z2, IOX, IOY, IOZ)
                    plus_speg = ziel_quellcoord + ziel_speg_punkt
                    If plus_speg < ziel_speg_punkt_io Then
                        ziel_speg_punkt_io = plus_speg
                        schnitt_x = x2
                        schnitt_y = y2
                        schnitt_z = z2
                    End If
                    i = i + 1
                    If i > 100 Then
                        Exit Do
                    End If
                Loop Until Z_gespiegelt = True

                'Jetzt wieder gesamte Weglänge
                weg_quellcoord_schnittpunkt = Geometrie.Dist3D(IOcoord.x, IOcoord.y, IOcoord.z, IOX, IOY, IOZ)
                'Jetzt die reine Verzögerungsstrecke (ohne Richtende)

                '----Berechnung der Verzögerungsstrecken----

                inc_ziel = ziel_speg_punkt_io - weg_quellcoord_schnittpunkt
                ' inc_ziel is the detour, the shortest path over the outline minus the direct
                ' source-receiver distance. b0 is fixed at 1, so MehrfachReflFaktor2 is BewSchw
                ' times the detour.
                b0 = 1
                MehrfachReflFaktor2 = BewSchw * inc_ziel * b0
                For iOkt = 1 To 8
                    ' The logarithm is taken only for a positive argument, and octaves where the
                    ' argument is not positive keep their previous DzRef3DFeld value. For example,
                    ' a ratio MehrfachReflFaktor2 / OktavL of 7 gives 10 * log10(10) = 10, and a
                    ' zero detour gives 10 * log10(3), about 4.8, before clipping.
                    If 3 + (MehrfachReflFaktor2 / OktavL(iOkt)) > 0 Then
                        Dz2 = 10 * Math.Log10(3 + (MehrfachReflFaktor2 / OktavL(iOkt)))
                        'Begrenzung der Mehrfachreflexionen auf den Maximalwert der Quelle
                        If Dz2 > BewSchw Then
                            Dz2 = BewSchw
                        End If
                        If Dz2 < 0 Then
                            Dz2 = 0
                        End If
                        DzRef3DFeld(iOkt) = Dz2
                        ' When sides 0-1 and 1-2 together are shorter than this octave's OktavL,
                        ' the entry is forced to 0.
                        If weg1 + weg2 < OktavL(iOkt) Then
                            DzRef3DFeld(iOkt) = 0
                        End If
                    End If
                Next iOkt
            End If
        Next n


    End Sub

    ''' <summary>
    ''' Works by incremental insertion. Vertices and triangles are 1-based; Vertex must have room
    ''' for three extra entries after nvert for the enclosing triangle, and Triangle must hold every
    ''' intermediate triangle. Returns the number of triangles left in Triangle(1 to count) after
    ''' those touching the helper vertices are removed.
    ''' </summary>
    Friend Function Triangulate(ByRef nvert As Integer, ByRef Vertex() As Coord3D, ByRef Triangle() As dTriangle) As Integer
        Dim Edges(,) As Integer
        Dim cflag() As Boolean
        'Returns the number of triangle generated

        Dim circle As Boolean

        ' cflag has room for 1000 triangles and Edges for 3000 edges collected around one inserted
        ' point; Edges(1, n) and Edges(2, n) are the start and end vertex of edge n.
        Dim MAXCONTOURS As Integer = 1000
        ReDim cflag(MAXCONTOURS)
        ReDim Edges(2, MAXCONTOURS * 3)
        Dim i, j, k As Integer
        Dim mini As Integer
        Dim maxi As Integer
        Dim minj As Integer
        Dim maxj As Integer
        Dim midi As Integer
        Dim midj As Integer
        Dim xmax As Double
        Dim xMidDist As Double
        Dim yMidDist As Double
        Dim ntria As Integer
        Dim nedge As Integer
        Dim xc As Double
        Dim yc As Double
        Dim r As Double


        ' Bounds use rounded coordinates: mini and maxi are the smallest and largest X, minj and
        ' maxj the smallest and largest Y.
        mini = CInt(Vertex(1).X)
        maxi = mini
        minj = CInt(Vertex(1).Y)
        maxj = minj
        For i = 2 To nvert
            If Vertex(i).X < mini Then
                mini = CInt(Vertex(i).X)
            End If
            If Vertex(i).X > maxi Then
                maxi = CInt(Vertex(i).X)
            End If
            If Vertex(i).Y < minj Then
                minj = CInt(Vertex(i).Y)
            End If
            If Vertex(i).Y > maxj Then
                maxj = CInt(Vertex(i).Y)
            End If
        Next i


        ' The larger of the rounded x and y extents sizes the enclosing triangle.
        xMidDist = maxi - mini
        yMidDist = maxj - minj

        'Creation of the triangle
        If xMidDist > yMidDist Then
            xmax = xMidDist
        Else
            xmax = yMidDist
        End If
        midi = CInt(((maxi + mini) / 2))
        midj = CInt(((maxj + minj) / 2))

        ' Three helper vertices around the rounded centre enclose all points. With x spanning 0 to
        ' 10 and y spanning 0 to 4, xmax = 10, midi = 5 and midj = 2 give (-15, -8), (5, 22) and
        ' (25, -8). If all points share one rounded position, xmax is 0 and the three helpers
        ' coincide.
        Vertex(nvert + 1).X = midi - 2 * xmax
        Vertex(nvert + 1).y = midj - xmax
        Vertex(nvert + 2).X = midi
        Vertex(nvert + 2).y = midj + 2 * xmax
        Vertex(nvert + 3).X = midi + 2 * xmax
        Vertex(nvert + 3).y = midj - xmax
        Triangle(1).vv0 = nvert + 1
        Triangle(1).vv1 = nvert + 2
        Triangle(1).vv2 = nvert + 3
        cflag(1) = False
        ntria = 1

        ' Each vertex is inserted in turn: every triangle whose circumcircle holds it is removed,
        ' and its three edges are collected. cflag is only ever set to False here, so every live
        ' triangle is tested on each pass.
        For k = 1 To nvert
            nedge = 0
            i = 0
            Do
                i = i + 1
                If Not cflag(i) Then

                    circle = InCircle(Vertex(k).X, Vertex(k).Y, Vertex(Triangle(i).vv0).X, Vertex(Triangle(i).vv0).Y, Vertex(Triangle(i).vv1).X, Vertex(Triangle(i).vv1).Y, Vertex(Triangle(i).vv2).X, Vertex(Triangle(i).vv2).Y, xc, yc, r)

                    If circle = True Then
                        'store triangle edges then remove triangle
                        Edges(1, nedge + 1) = Triangle(i).vv0
                        Edges(2, nedge + 1) = Triangle(i).vv1
                        Edges(1, nedge + 2) = Triangle(i).vv1
                        Edges(2, nedge + 2) = Triangle(i).vv2
                        Edges(1, nedge + 3) = Triangle(i).vv2
                        Edges(2, nedge + 3) = Triangle(i).vv0
                        nedge = nedge + 3
                        ' Removal copies the last triangle into slot i and shrinks ntria, and i is
                        ' stepped back so the copied triangle is tested too.
                        Triangle(i).vv0 = Triangle(ntria).vv0
                        Triangle(i).vv1 = Triangle(ntria).vv1
                        Triangle(i).vv2 = Triangle(ntria).vv2
                        cflag(i) = cflag(ntria)
                        i = i - 1
                        ntria = ntria - 1
                    End If
                End If
            Loop Until i >= ntria
            'Tag Duplicate Edges
            For i = 1 To nedge - 1
                ' An edge shared by two removed triangles appears once as (a, b) and once as (b,
                ' a). Only such reversed pairs are matched, and both are zeroed. Zeroed entries
                ' count as deleted in both edge loops, which relies on vertex index 0 never being
                ' used.
                If Edges(1, i) <> 0 And Edges(2, i) <> 0 Then
                    For j = i + 1 To nedge
                        If Edges(1, j) <> 0 And Edges(2, j) <> 0 Then
                            If Edges(1, i) = Edges(2, j) Then
                                If Edges(2, i) = Edges(1, j) Then
                                    Edges(1, i) = 0
                                    Edges(2, i) = 0
                                    Edges(1, j) = 0
                                    Edges(2, j) = 0
                                End If
                            End If
                        End If
                    Next j
                End If
            Next i

            'Form new triangles for current point
            'Skipping all intriangulation edges
            For i = 1 To nedge
                ' Each surviving edge bounds the hole left by the removed triangles and is joined
                ' to the new vertex k, keeping the edge's direction.
                If Edges(1, i) <> 0 And Edges(2, i) <> 0 Then
                    ntria = ntria + 1
                    Triangle(ntria).vv0 = Edges(1, i)
                    Triangle(ntria).vv1 = Edges(2, i)
                    Triangle(ntria).vv2 = k
                    cflag(ntria) = False
                End If
            Next i
        Next k

        'that destroy used vertexes(only if triangle used external vertexes)

        k = 0
        ' Triangles that use any helper vertex, meaning an index above nvert, are removed with the
        ' same copy-last scheme.
        Do
            k = k + 1
            If Triangle(k).vv0 > nvert Or Triangle(k).vv1 > nvert Or Triangle(k).vv2 > nvert Then
                Triangle(k).vv0 = Triangle(ntria).vv0
                Triangle(k).vv1 = Triangle(ntria).vv1
                Triangle(k).vv2 = Triangle(ntria).vv2
                k = k - 1
                ntria = ntria - 1
            End If
        Loop Until k >= ntria

        Triangulate = ntria


        Return Triangulate
    End Function
    ''' <summary>
    ''' Computes the circumcircle of (x1, y1), (x2, y2), (x3, y3) from the crossing of two side
    ''' bisectors and returns the centre and radius in xc, yc and r. It reports True when (xp, yp)
    ''' lies inside or on that circle. The coordinates are Integer parameters, so Double arguments
    ''' are converted under Option Strict Off.
    ''' </summary>
    Private Function InCircle(ByRef xp As Integer, ByRef yp As Integer, ByRef x1 As Integer, ByRef y1 As Integer, ByRef x2 As Integer, ByRef y2 As Integer, ByRef x3 As Integer, ByRef y3 As Integer, ByRef xc As Object, ByRef yc As Object, ByRef r As Object) As Boolean
        Dim m2 As Double
        Dim m1 As Double
        Dim mx2 As Double
        Dim mx1 As Double
        Dim my2 As Double
        Dim my1 As Double
        Dim dx As Double
        Dim dy As Double
        Dim rsqr As Double
        Dim drsqr As Double
        Dim epsilon As Double


        Dim circumcenter_incircle As Boolean
        ' With integer inputs the epsilon tests amount to exact equality checks.
        epsilon = 0.000001
        circumcenter_incircle = False
        ' When all three y values are equal, no bisector slope can be formed, and the function
        ' returns False with xc, yc and r unchanged.
        If System.Math.Abs(y1 - y2) < epsilon And System.Math.Abs(y2 - y3) < epsilon Then
            GoTo InCircleExit
        End If

        ' When y1 equals y2, the bisector of side 1-2 is vertical, so xc is the midpoint of x1 and
        ' x2 and yc follows from the bisector of side 2-3. For (0, 0), (4, 0), (0, 4) this gives
        ' m2 = 1, xc = 2, yc = 2 and r = sqrt(8); the point (1, 1) lies at squared distance 2 from
        ' the centre and so is inside.
        If Math.Abs(y2 - y1) < epsilon Then
            m2 = (-(x3 - x2) / (y3 - y2))
            mx2 = (x2 + x3) / 2.0
            my2 = (y2 + y3) / 2.0
            xc = (x2 + x1) / 2.0
            yc = m2 * (xc - mx2) + my2
        ElseIf Math.Abs(y3 - y2) < epsilon Then
            'Calculate circumcenter using the points (x1,y1),(x2,y2),(x3,y3) 
            m1 = (-(x2 - x1) / (y2 - y1))
            mx1 = (x1 + x2) / 2.0
            my1 = (y1 + y2) / 2.0
            xc = (x3 + x2) / 2.0
            yc = m1 * (xc - mx1) + my1
        Else
            ' In the general case the slopes m1 and m2 of the bisectors of sides 1-2 and 2-3 pass
            ' through the side midpoints, and their intersection gives the centre.
            m1 = (-(x2 - x1) / (y2 - y1))
            m2 = (-(x3 - x2) / (y3 - y2))
            mx1 = (x1 + x2) / 2.0
            mx2 = (x2 + x3) / 2.0
            my1 = (y1 + y2) / 2.0
            my2 = (y2 + y3) / 2.0
            xc = (m1 * mx1 - m2 * mx2 + my2 - my1) / (m1 - m2)
            yc = m1 * (xc - mx1) + my1
        End If
        dx = x2 - xc
        dy = y2 - yc
        rsqr = dx * dx + dy * dy

        r = System.Math.Sqrt(rsqr)
        dx = xp - xc
        dy = yp - yc
        drsqr = dx * dx + dy * dy

        ' Points exactly on the circle count as inside.
        If drsqr <= rsqr Then
            circumcenter_incircle = True
        End If
InCircleExit:
        InCircle = circumcenter_incircle
    End Function

    ''' <summary>
    ''' StpPos is the position of edge K11 within its chain of consecutive Kanten entries; the
    ''' StpPos - 1 entries before K11 belong to the same chain.
    ''' </summary>
    Friend Sub HAufSchraegSchirm(ByVal K11 As Integer, ByVal schnitt1x As Double, ByVal schnitt1y As Double, ByRef H11Hin As Double)

        Dim StpZahl As Integer
        Dim j As Integer
        Dim StpPos As Integer
        Dim L2D As Double

        StpPos = Kanten(K11).StpPos
        StpZahl = Kanten(K11).StpZahl

        L2D = 0
        ' Sums the plan lengths of the chain entries before K11; after this loop j equals K11, so
        ' j - 1 in the next step refers to K11 - 1.
        For j = K11 - StpPos + 1 To K11 - 1
            L2D = L2D + Geometrie.Dist(Kanten(j).x1, Kanten(j).y1, Kanten(j).x2, Kanten(j).y2)
        Next j
        ' For the first edge of a chain, where StpPos is 1, the distance is measured from that
        ' edge's own start point to the crossing.
        If StpPos > 1 Then
            L2D = L2D + Geometrie.Dist(Kanten(j - 1).x1, Kanten(j - 1).y1, schnitt1x, schnitt1y)
        Else
            L2D = Geometrie.Dist(Kanten(K11 - StpPos + 1).x1, Kanten(K11 - StpPos + 1).y1, schnitt1x, schnitt1y)
        End If

    End Sub

End Class
