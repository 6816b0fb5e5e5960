' Adds the sound that reaches one receiver by reflection at each 3D reflector to the running
' per-band and day/evening/night sums, for one source point of a given noise type. For each
' reflector the source is mirrored at the reflector's first triangle, or at its second if the
' first gives no hit. The line from the mirror source to the receiver is then intersected with
' that triangle to find the reflection point. Both legs of the path, source to reflection point
' and reflection point to receiver, are searched for screens into the shared
' HindernisDBSm/HindernisDB arrays, which are merged into one list sorted by distance along the
' unfolded path. Screening, ground, weather and air terms are then combined per noise type.
' Industry adds directly into LogaRInd_1Q_Okt_AlleAb_*, while road and rail hand their terms to
' the RLS/VBUS, NMPB or S03 propagation routines.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.FileIO
Imports System.Math
Imports System.Runtime.InteropServices
Partial Public Class RKern

    'Anzahl der Reflektorobjekte
    'Anzahl der Brücken

    Friend Sub ReflexionAn3DRef(ByVal LarmArt As LArt_Enum, ByVal QuellArt As QArt_Enum, ByVal EMITyp As Integer, ByVal AeroFlag As Boolean, ByVal BruckeID As Integer, ByVal RI As Integer, ByVal AI As Integer, ByVal VorGebKant As Integer, ByVal Qu11X_A As Double, ByVal Qu11Y_A As Double, ByVal Qu11X_E As Double, ByVal Qu11Y_E As Double, ByVal Qu11X_1 As Double, ByVal Qu11Y_1 As Double, ByVal Qu11h_Rel As Double, ByVal Qu11h_Abs As Double, ByVal IP11X_1 As Double, ByVal IP11Y_1 As Double, ByVal IP11h_1Rel As Double, ByVal IP11h_1Abs As Double, ByVal AbdB As Double, ByVal sm2D As Double)

        Dim QuHoheAbs As Double
        Dim QuHoheRel As Double
        Dim QuellPunkt As Geometrie.Vector_3D
        Dim IPPunkt As Geometrie.Vector_3D
        Dim PointBetween As Geometrie.Vector_3D
        Dim LineToReceiver As Geometrie.Vector_3D
        Dim ReflectionPoints As Geometrie.Vector_3D
        ' Intersection parameter from Schnitt_Dreieck_Vector. A positive value means the
        ' mirror-source-to-receiver line hits inside the triangle. The same value gates the whole
        ' reflection block below, so a reflector without a hit adds nothing.
        Dim DReflectionPoint As Double
        Dim Ecke1 As Geometrie.Vector_3D
        Dim Ecke2 As Geometrie.Vector_3D
        Dim Ecke3 As Geometrie.Vector_3D
        Dim lBWNFeld As Geometrie.Vector_3D
        Dim lBWKFeld As Geometrie.Vector_3D
        Dim NewDreieck3D As Geometrie.Dreieck3D
        ' SingledB, SingleX2 and SingleY2 take the x1, y1 and z values of three outline points of
        ' the current reflector. They are used only to get the two edge lengths for the industry
        ' Fresnel limit.
        Dim SingledB(3) As Double
        Dim SingleX2(3) As Double
        Dim SingleY2(3) As Double
        Dim HinderniszaehlerIndex As Integer
        Dim RefX As Double
        Dim RefY As Double
        Dim RefZ As Double
        Dim SpiegelQX As Double
        Dim SpiegelQY As Double
        Dim SourceDist As Double
        Dim DistQR As Double
        Dim DistIR As Double
        Dim DSourceSoundDb As Double
        Dim DirektDist3D As Double
        Dim KantenLaenge As Double
        Dim KantenLaenge2 As Double
        Dim SchirmQIndex As Integer
        Dim SchirmIIndex As Integer
        ' Weight from InterpolVonBis(DistIR). Zero drops this reflector's contribution entirely.
        ' Any other value multiplies the energies added for industry, and is passed on to the road
        ' and rail routines.
        Dim RefFaktor As Double
        Dim DistIR3D As Double
        Dim DistQR3D As Double
        Dim ReflHoheMax As Double
        Dim IndexNREF As Integer
        Dim SchirmQ As Boolean
        Dim SchirmI As Boolean
        Dim HinMaxIndex As Integer
        Dim IndexAb As Integer
        Dim IndexBis As Integer
        Dim AbschirmFlag As Boolean
        Dim Bridge As Boolean
        Dim BrueckeWand As Boolean
        Dim abstandscounter As Integer
        Dim RefWeg3D As Double
        Dim Uber As Boolean
        Dim UmwegD1 As Double
        Dim UmwegD2 As Double
        Dim UmwegD3 As Double
        Dim UmwegZ As Double
        Dim UmwegZ_VBUS As Double
        Dim UmwegE1 As Double
        Dim UmwegE2 As Double
        Dim UmwegE3 As Double
        Dim UmwegE4 As Double
        Dim UmwegE5 As Double
        Dim UmwegE6 As Double
        Dim UmwegE7 As Double
        Dim UmwegE8 As Double
        Dim GrenzQ As Double
        Dim GrenzI As Double
        Dim SchirmZaehlerIndex As Integer
        Dim Abstand As Double
        Dim HoheQ As Double
        Dim AbstQ As Double
        Dim HoheI As Double
        Dim AbstI As Double
        Dim AbstRel As Double
        Dim AbstGes As Double
        Dim HoheLinie As Double
        Dim Dz As Double
        Dim RLWert As Double
        Dim BeugWinkel As Double
        Dim KantenLaengeEff As Double
        Dim FresnelGrenze As Double
        Dim WegRef As Double
        ' Spreading term over the reflected 3D path, combining a constant with BewSchw times log10
        ' of the path length.
        Dim sngLMEE As Double
        Dim GBereichQ As Double
        Dim GBereichI As Double
        Dim GPunktX As Double
        Dim GPunktY As Double
        Dim GPunktX2 As Double
        Dim GPunktY2 As Double
        Dim GTeil1 As Boolean
        Dim GTeil2 As Boolean
        Dim GAnz1 As Integer
        Dim GAnz2 As Integer
        Dim GAnz3 As Integer
        Dim GAnz4 As Integer
        Dim GAnzSumme As Integer
        Dim Gs As Double
        Dim Gs2 As Double
        Dim Gm As Double
        Dim Gm2 As Double
        Dim Gr As Double
        Dim Gr2 As Double
        Dim IndexOkt As Integer
        Dim Winkel As Double
        Dim AzimutGrad As Double
        Dim CmetQ_D As Double
        Dim CmetQ_E As Double
        Dim CmetQ_N As Double
        Dim CmetI_D As Double
        Dim CmetI_E As Double
        Dim CmetI_N As Double
        Dim CmetD As Double
        Dim CmetE As Double
        Dim CmetN As Double
        Dim DOmegaWert As Double
        Dim Dom As Double
        Dim LambdaIndex As Integer
        Dim Aatm As Double
        Dim DIWert As Double
        Dim Lw As Double
        Dim DLFw As Double
        Dim DLFwE As Double
        Dim DLFwN As Double
        Dim dFaktor As Double
        Dim StrIndex As Integer
        Dim Dmet1 As Double
        Dim Dmet2 As Double
        Dim HmQ As Double
        Dim HmI As Double
        Dim HmMittel As Double
        Dim DzMin As Double
        Dim DzRef As Double
        Dim NMPB_Adiv As Double
        Dim NMPB_pD As Double
        Dim NMPB_pE As Double
        Dim NMPB_pN As Double
        ' Filled by AusbreitStrasseNMPB for favourable (_F) and homogeneous (_H) conditions. Only
        ' bands 2 to 7 are read.
        Dim NMPB_Agr_F(8) As Double
        Dim NMPB_Adif_F(8) As Double
        Dim NMPB_Agr_H(8) As Double
        Dim NMPB_Adif_H(8) As Double
        Dim HoehenWert As Double
        Dim NMPBIndex As Integer
        Dim LwRef As Double
        Dim LFav As Double
        Dim LHom As Double
        Dim SpiegelAX As Double
        Dim SpiegelAY As Double
        Dim SpiegelEX As Double
        Dim SpiegelEY As Double
        Dim SpiegelX As Double
        Dim SpiegelY As Double
        Dim WinkelS03 As Double
        Dim DLrefl As Double

        ' The source and receiver points use absolute heights, so mirroring and intersection
        ' happen in real 3D coordinates.
        Uber = False
        QuHoheAbs = Qu11h_Abs
        QuHoheRel = Qu11h_Rel
        QuellPunkt.X = Qu11X_1
        QuellPunkt.Y = Qu11Y_1
        QuellPunkt.Z = Qu11h_Abs
        IPPunkt.X = IP11X_1
        IPPunkt.Y = IP11Y_1
        IPPunkt.Z = IP11h_1Abs

        ' Initialised once before the loop. Its three corners are overwritten for every triangle
        ' tried, so the intersection test always uses the triangle the source was just mirrored
        ' at.
        NewDreieck3D.Initialize()

        'Alle Reflektorobjekte durchlaufen
        For HinderniszaehlerIndex = 0 To Reflector3DAnzahl - 1

            'Erstes Dreieck übernehmen (3 Flächenpunkte)
            Ecke1.X = Reflector3DObject(HinderniszaehlerIndex).Dreieck1.p1.x
            Ecke1.Y = Reflector3DObject(HinderniszaehlerIndex).Dreieck1.p1.y
            Ecke1.Z = Reflector3DObject(HinderniszaehlerIndex).Dreieck1.p1.z

            Ecke2.X = Reflector3DObject(HinderniszaehlerIndex).Dreieck1.p2.x
            Ecke2.Y = Reflector3DObject(HinderniszaehlerIndex).Dreieck1.p2.y
            Ecke2.Z = Reflector3DObject(HinderniszaehlerIndex).Dreieck1.p2.z

            Ecke3.X = Reflector3DObject(HinderniszaehlerIndex).Dreieck1.p3.x
            Ecke3.Y = Reflector3DObject(HinderniszaehlerIndex).Dreieck1.p3.y
            Ecke3.Z = Reflector3DObject(HinderniszaehlerIndex).Dreieck1.p3.z

            ' The corners go into the triangle's S array, which is what Schnitt_Dreieck_Vector
            ' tests against.
            NewDreieck3D.S.SetValue(Ecke1, 0)
            NewDreieck3D.S.SetValue(Ecke2, 1)
            NewDreieck3D.S.SetValue(Ecke3, 2)

            'Quelle am Dreieck spiegeln
            Geometrie.SpiegelAnDreieck(QuellPunkt, Ecke1, Ecke2, Ecke3, PointBetween)
            ' Unnormalised vector from the mirror source to the receiver. The intersection
            ' parameter refers to this vector, and VecAdd uses that parameter with the same vector
            ' to place the reflection point.
            LineToReceiver = Geometrie.VecSub(IPPunkt, PointBetween)

            DReflectionPoint = Geometrie.Schnitt_Dreieck_Vector(PointBetween, LineToReceiver, NewDreieck3D)
            If DReflectionPoint > 0.0 Then
                'Reflexionspunkt liegt innerhalb der Dreiecksfläche
                ReflectionPoints = Geometrie.VecAdd(PointBetween, LineToReceiver, DReflectionPoint)
            End If

            '-------Zweites Dreieck:
            If DReflectionPoint <= 0.0 Then
                ' The second triangle is tried only when the first gives no positive hit. A hit on
                ' the first triangle wins even if the second would also be hit.
                Ecke1.X = Reflector3DObject(HinderniszaehlerIndex).Dreieck2.p1.x
                Ecke1.Y = Reflector3DObject(HinderniszaehlerIndex).Dreieck2.p1.y
                Ecke1.Z = Reflector3DObject(HinderniszaehlerIndex).Dreieck2.p1.z

                Ecke2.X = Reflector3DObject(HinderniszaehlerIndex).Dreieck2.p2.x
                Ecke2.Y = Reflector3DObject(HinderniszaehlerIndex).Dreieck2.p2.y
                Ecke2.Z = Reflector3DObject(HinderniszaehlerIndex).Dreieck2.p2.z

                Ecke3.X = Reflector3DObject(HinderniszaehlerIndex).Dreieck2.p3.x
                Ecke3.Y = Reflector3DObject(HinderniszaehlerIndex).Dreieck2.p3.y
                Ecke3.Z = Reflector3DObject(HinderniszaehlerIndex).Dreieck2.p3.z

                NewDreieck3D.S.SetValue(Ecke1, 0)
                NewDreieck3D.S.SetValue(Ecke2, 1)
                NewDreieck3D.S.SetValue(Ecke3, 2)

                Geometrie.SpiegelAnDreieck(QuellPunkt, Ecke1, Ecke2, Ecke3, PointBetween)
                LineToReceiver = Geometrie.VecSub(IPPunkt, PointBetween)
                DReflectionPoint = Geometrie.Schnitt_Dreieck_Vector(PointBetween, LineToReceiver, NewDreieck3D)

                If DReflectionPoint > 0.0 Then
                    'Reflexionspunkt liegt innerhalb der Dreiecksfläche
                    ReflectionPoints = Geometrie.VecAdd(PointBetween, LineToReceiver, DReflectionPoint)
                End If
            End If

            ' Three outline points of the reflector, taken independently of which triangle was
            ' hit.
            SingledB(0) = Reflector3DObject(HinderniszaehlerIndex).x1(0)
            SingleX2(0) = Reflector3DObject(HinderniszaehlerIndex).y1(0)
            SingleY2(0) = Reflector3DObject(HinderniszaehlerIndex).z(0)
            SingledB(1) = Reflector3DObject(HinderniszaehlerIndex).x1(1)
            SingleX2(1) = Reflector3DObject(HinderniszaehlerIndex).y1(1)
            SingleY2(1) = Reflector3DObject(HinderniszaehlerIndex).z(1)
            SingledB(2) = Reflector3DObject(HinderniszaehlerIndex).x1(2)
            SingleX2(2) = Reflector3DObject(HinderniszaehlerIndex).y1(2)
            SingleY2(2) = Reflector3DObject(HinderniszaehlerIndex).z(2)

            ' The horizontal distance between source and mirror source is twice the source's
            ' distance to the mirror plane. For example, a source 30 m in front of a wall has its
            ' mirror 60 m away, and 60/2 = 30 is compared with ReflRadius. This test runs before
            ' the hit test.
            If Geometrie.Dist(PointBetween.X, PointBetween.Y, Qu11X_1, Qu11Y_1) / 2 > Setup.ReflRadius Then
                'Spiegelquelle zu weit entfernt
                GoTo naechstes_Hindernisobjekt
            End If

            '--------Vektoren berechnen.
            RefX = ReflectionPoints.X
            RefY = ReflectionPoints.Y
            RefZ = ReflectionPoints.Z 'Höhe des Reflexionspunktes

            ' SourceDist is the horizontal distance from mirror source to receiver and is passed
            ' to the road and rail routines.
            SpiegelQX = PointBetween.X
            SpiegelQY = PointBetween.Y
            SourceDist = Geometrie.Dist(IP11X_1, IP11Y_1, SpiegelQX, SpiegelQY)
            DistQR = Geometrie.Dist(Qu11X_1, Qu11Y_1, RefX, RefY)
            DistIR = Geometrie.Dist(IP11X_1, IP11Y_1, RefX, RefY)
            ' DSourceSoundDb is the horizontal unfolded length from source via reflection point to
            ' receiver. For example, legs of 40 and 25 give 65. It serves as the total distance in
            ' the screening and ground terms.
            DSourceSoundDb = DistQR + DistIR
            ' Adds the source-receiver height difference to the unfolded length. For example, 65 m
            ' and a 4 m difference give sqrt(4225 + 16) ≈ 65.12.
            DirektDist3D = System.Math.Sqrt(DSourceSoundDb * DSourceSoundDb + (IP11h_1Abs - QuHoheAbs) * (IP11h_1Abs - QuHoheAbs))

            '------------Reflexion
            If DReflectionPoint > 0.0 AndAlso (DistIR < Setup.ReflRadius Or DistQR < Setup.ReflRadius) Then

                ' Reached only with a hit and with at least one leg shorter than ReflRadius.
                ' KantenLaenge becomes the shorter of the outline edges p0-p1 and p1-p2. For a
                ' reflector 12 m wide and 6 m high, that is 6.
                KantenLaenge = Geometrie.Dist3D(SingledB(0), SingleX2(0), SingleY2(0), SingledB(1), SingleX2(1), SingleY2(1))
                KantenLaenge2 = Geometrie.Dist3D(SingledB(1), SingleX2(1), SingleY2(1), SingledB(2), SingleX2(2), SingleY2(2))
                If KantenLaenge2 < KantenLaenge Then
                    KantenLaenge = KantenLaenge2
                End If

                ' Resets the reflection screening state for this reflector. A screen index of -1
                ' means no screen has been chosen on that side.
                InitRefDz()
                SchirmQIndex = -1
                SchirmIIndex = -1

                ' When the factor is zero, nothing below runs for this reflector.
                RefFaktor = InterpolVonBis(DistIR)

                If RefFaktor <> 0 Then

                    ' 3D leg lengths feed the reflected path length, the Fresnel limit and the
                    ' road and rail routines.
                    DistIR3D = Geometrie.Dist3D(IP11X_1, IP11Y_1, IP11h_1Abs, RefX, RefY, RefZ)
                    DistQR3D = Geometrie.Dist3D(Qu11X_1, Qu11Y_1, QuHoheAbs, RefX, RefY, RefZ)

                    ' Top height of the reflector. If the sight line passes above it at the
                    ' reflection point, the reflector is skipped.
                    ReflHoheMax = Reflector3DObject(HinderniszaehlerIndex).zMaxHoheAbs

                    IndexNREF = 1
                    If IndexNREF = 1 Then
                        'Schallquelle - Reflexionspunkt
                        '-------------------------------
                        Call VoxelAbschirm(Qu11X_1, Qu11Y_1, RefX, RefY)
                        ' The first leg is searched starting at slot 0. HinMaxIndex comes back as
                        ' the last filled slot, so IndexBis is the next free slot, where the
                        ' second leg's entries begin.
                        Call SuchSchirme(False, 0, True, DistQR, Qu11X_1, Qu11Y_1, QuHoheAbs, RefX,
                         RefY, RefZ, SchirmQ, HinMaxIndex, 0, -1, 0, 0, 0, 0, 0)
                        IndexBis = HinMaxIndex + 1
                        '--------------------------------------------------------------
                        'Zweite Abschirmung bei Reflexion: Reflexionspunkt - Immissionsort
                        '--------------------------------------------------------------
                        Call VoxelAbschirm(RefX, RefY, IP11X_1, IP11Y_1)
                        ' IndexAb remembers where the second leg's entries start, so that only
                        ' those entries are shifted to source-based distances below.
                        IndexAb = IndexBis
                        ' The second search appends after the first leg's entries. Afterwards
                        ' HinMaxIndex is the last filled slot of both legs together.
                        Call SuchSchirme(False, IndexBis, True, DistIR, RefX, RefY, RefZ,
                         IP11X_1, IP11Y_1, IP11h_1Abs, SchirmI, HinMaxIndex, 0, -1, 0, 0, 0, 0, 0)
                        IndexBis = HinMaxIndex

                        ' Runs only when bridges exist and this source belongs to one. If
                        ' TribWandAbschirm reports Bridge or BrueckeWand, the reflector
                        ' contributes nothing. AbschirmFlag written here is recomputed from
                        ' SchirmQ and SchirmI further down.
                        If BridgeAnzahl > 0 And BruckeID > -1 Then

                            TribWandAbschirm(BruckeID, sm2D, Qu11X_1, Qu11Y_1, QuHoheAbs, IP11X_1, IP11Y_1, IP11hAbs, AbschirmFlag, Bridge, BrueckeWand)

                            If Bridge Or BrueckeWand Then
                                GoTo naechstes_Hindernisobjekt
                            End If
                        End If

                        'Abstände der zweiten Teilstrecke auf die Quelle beziehen
                        If IndexAb > -1 And IndexBis > -1 Then
                            ' Second-leg distances are counted from the reflection point. Adding
                            ' DistQR makes them distances from the source along the unfolded path.
                            ' For example, with DistQR 40, a screen 5 m past the reflection point
                            ' becomes 45.
                            For abstandscounter = IndexAb To IndexBis
                                HindernisDBSm(abstandscounter) = (HindernisDBSm(abstandscounter) + DistQR)
                            Next abstandscounter
                        End If
                        ' Sorts the distances as keys and the HinDZ entries alongside them over
                        ' the first IndexBis+1 slots. Both arrays stay aligned and hold both legs
                        ' in order of distance from the source.
                        If HinMaxIndex > -1 Then System.Array.Sort(Of Double, HinDZ)(HindernisDBSm, HindernisDB, 0, IndexBis + 1)

                        ' Set true only when both legs have at least one screen.
                        If SchirmQ And SchirmI Then
                            AbschirmFlag = True
                        Else
                            AbschirmFlag = False
                        End If

                        ' Reflected path length in 3D, used by the detour routines.
                        RefWeg3D = DistQR3D + DistIR3D
                        Dz = 0.0

                        ' Screening is evaluated only when at least one screen entry exists.
                        ' Otherwise Dz stays 0.
                        If HinMaxIndex > -1 Then

                            Select Case LarmArt
                                ' Car parks and tennis get no screening here. They leave the
                                ' reflector without any contribution further down.
                                Case LArt_Enum.Parkplatz

                                Case LArt_Enum.Tennis

                                Case LArt_Enum.Indu

                                    ' Computes the detours over the screens along the reflected
                                    ' path and decides whether the path goes over them (Uber).
                                    Call UmwegUber(AbschirmFlag, RefWeg3D, QuHoheAbs,
                                                   IP11h_1Abs, DSourceSoundDb, HinMaxIndex, Uber, UmwegD1, UmwegD2, UmwegD3, UmwegZ, 0)

                                    ' Only screens within sm2D on either side of the reflection
                                    ' point are candidates for the sight-line end points.
                                    GrenzQ = sm2D
                                    GrenzI = sm2D

                                    ' Because the list is sorted, each side keeps the last
                                    ' matching index. With DistQR 40, sm2D 20 and screens at 25,
                                    ' 35, 45 and 70, the source side keeps 35 (25 also matches but
                                    ' comes earlier). The receiver side keeps 45, and 70 lies 30
                                    ' past the point, outside the window.
                                    For SchirmZaehlerIndex = 0 To HinMaxIndex
                                        'Grenzabstand
                                        Abstand = DistQR - HindernisDBSm(SchirmZaehlerIndex)

                                        'Schirme zwischen Quelle und Reflexionspunkt
                                        If Abstand < GrenzQ And Abstand > 0 Then
                                            SchirmQIndex = SchirmZaehlerIndex
                                        End If

                                        'Grenzabstand
                                        Abstand = HindernisDBSm(SchirmZaehlerIndex) - DistQR

                                        If Abstand < GrenzI And Abstand > 0 Then
                                            SchirmIIndex = SchirmZaehlerIndex
                                        End If
                                    Next SchirmZaehlerIndex

                                    ' The sight line runs from the chosen screen top on the source
                                    ' side to the one on the receiver side. Without a screen on a
                                    ' side, it uses the source at distance 0 or the receiver at
                                    ' the full unfolded distance.
                                    If IndexAb > -1 Then
                                        If SchirmQIndex > -1 Then
                                            HoheQ = HindernisDB(SchirmQIndex).HHin
                                            AbstQ = HindernisDBSm(SchirmQIndex)
                                        Else
                                            HoheQ = QuHoheAbs
                                            AbstQ = 0
                                        End If

                                        If SchirmIIndex > -1 Then
                                            HoheI = HindernisDB(SchirmIIndex).HHin
                                            AbstI = HindernisDBSm(SchirmIIndex)
                                        Else
                                            HoheI = IP11h_1Abs
                                            AbstI = DSourceSoundDb
                                        End If

                                        ' Positions are measured from the source-side end point.
                                        ' For example, with AbstQ 35, AbstI 45 and DistQR 40, the
                                        ' reflection point lies 5 m into a 10 m span. HoheLinie is
                                        ' the sight line's height there.
                                        AbstRel = DistQR - AbstQ
                                        AbstGes = AbstI - AbstQ
                                        Geometrie.hAufLinie_inAbst(AbstRel, AbstGes, HoheQ, HoheI, HoheLinie)

                                        If HoheLinie > ReflHoheMax Then
                                            'Hier Abschirmung zwischen Sender und Reflexionspunkt
                                            GoTo naechstes_Hindernisobjekt
                                        End If
                                    End If

                                    'Hindernis im Lw erfassen
                                    InduDzUber(1, 8, AbschirmFlag, Bridge, HinMaxIndex, RefWeg3D,
                                                 UmwegD1, UmwegD2, UmwegD3, UmwegZ, DzRFeld)

                                ' Road: when both legs are screened, Dz stays 0 and the sight-line
                                ' test is not made.
                                Case LArt_Enum.Straße

                                    Dz = 0.0
                                    If AbschirmFlag = True Then Exit Select

                                    ' Returns standard and extended detours. Under VBUS the VBUS
                                    ' detour replaces UmwegZ.
                                    Call UmwegUber_Erweitert(LarmArt, AbschirmFlag, RefWeg3D, QuHoheAbs, IP11h_1Abs, DSourceSoundDb, HinMaxIndex,
                                                        UmwegD1, UmwegD2, UmwegD3, UmwegE1, UmwegE2, UmwegE3, UmwegE4, UmwegE5, UmwegE6, UmwegE7, UmwegE8, UmwegZ, UmwegZ_VBUS)
                                    If (Setup.RegRoad = Road.VBUS) Then UmwegZ = UmwegZ_VBUS

                                    GrenzQ = sm2D
                                    GrenzI = sm2D

                                    ' Indices are reset so that a search from an earlier stage
                                    ' cannot leak in.
                                    SchirmQIndex = -1
                                    SchirmIIndex = -1

                                    ' Same window selection as for industry: the last screen
                                    ' within sm2D before the reflection point and the last one
                                    ' within sm2D after it.
                                    For SchirmZaehlerIndex = 0 To HinMaxIndex
                                        'Schirme zwischen Quelle und Reflexionspunkt
                                        Abstand = DistQR - HindernisDBSm(SchirmZaehlerIndex)

                                        If Abstand < GrenzQ And Abstand > 0 Then
                                            SchirmQIndex = SchirmZaehlerIndex
                                        End If

                                        Abstand = HindernisDBSm(SchirmZaehlerIndex) - DistQR

                                        If Abstand < GrenzI And Abstand > 0 Then
                                            SchirmIIndex = SchirmZaehlerIndex
                                        End If
                                    Next SchirmZaehlerIndex

                                    If IndexAb > -1 Then

                                        If SchirmQIndex > -1 Then
                                            HoheQ = HindernisDB(SchirmQIndex).HHin
                                            AbstQ = HindernisDBSm(SchirmQIndex)
                                        Else
                                            HoheQ = QuHoheAbs
                                            AbstQ = 0
                                        End If

                                        If SchirmIIndex > -1 Then
                                            HoheI = HindernisDB(SchirmIIndex).HHin
                                            AbstI = HindernisDBSm(SchirmIIndex)
                                        Else
                                            HoheI = IP11h_1Abs
                                            AbstI = DSourceSoundDb
                                        End If

                                        AbstRel = DistQR - AbstQ
                                        AbstGes = AbstI - AbstQ
                                        Geometrie.hAufLinie_inAbst(AbstRel, AbstGes, HoheQ, HoheI, HoheLinie)

                                        If HoheLinie > ReflHoheMax Then
                                            GoTo naechstes_Hindernisobjekt
                                        End If
                                    End If

                                    ' Turns the detours into Dz. The third argument is False for
                                    ' road and True for rail.
                                    Call DzUber_Stra_Schie(AbschirmFlag, LarmArt, False, RefWeg3D, UmwegD1, UmwegD2, UmwegD3, UmwegZ, 0, Dz)

                                ' Rail: everything runs only when the legs are not both screened.
                                ' Otherwise Dz stays 0.
                                Case LArt_Enum.Schiene

                                    Dz = 0.0
                                    If AbschirmFlag = False Then

                                        Call UmwegUber_Erweitert(LarmArt, AbschirmFlag, RefWeg3D, QuHoheAbs, IP11h_1Abs, DSourceSoundDb, HinMaxIndex,
                                                UmwegD1, UmwegD2, UmwegD3, UmwegE1, UmwegE2, UmwegE3, UmwegE4, UmwegE5, UmwegE6, UmwegE7, UmwegE8, UmwegZ, UmwegZ_VBUS)

                                        ' Under VBUSCH the VBUS detour replaces UmwegZ, as for
                                        ' road under VBUS.
                                        If (Setup.RegRail = RailRoad.VBUSCH) Then UmwegZ = UmwegZ_VBUS

                                        ' Unlike road, both the screen search and the over-the-top
                                        ' test here depend on IndexAb.
                                        If IndexAb > -1 Then
                                            GrenzQ = sm2D
                                            GrenzI = sm2D

                                            SchirmQIndex = -1
                                            SchirmIIndex = -1

                                            For SchirmZaehlerIndex = 0 To HinMaxIndex
                                                Abstand = DistQR - HindernisDBSm(SchirmZaehlerIndex)

                                                'Grenzabstand
                                                If Abstand < GrenzQ And Abstand > 0 Then
                                                    'Schirme zwischen Quelle und Reflexionspunkt
                                                    SchirmQIndex = SchirmZaehlerIndex
                                                End If

                                                'Grenzabstand
                                                Abstand = HindernisDBSm(SchirmZaehlerIndex) - DistQR

                                                If Abstand < GrenzI And Abstand > 0 Then
                                                    SchirmIIndex = SchirmZaehlerIndex
                                                End If
                                            Next SchirmZaehlerIndex

                                            If SchirmQIndex > -1 Then
                                                HoheQ = HindernisDB(SchirmQIndex).HHin
                                                AbstQ = HindernisDBSm(SchirmQIndex)
                                            Else
                                                HoheQ = QuHoheAbs
                                                AbstQ = 0
                                            End If

                                            If SchirmIIndex > -1 Then
                                                HoheI = HindernisDB(SchirmIIndex).HHin
                                                AbstI = HindernisDBSm(SchirmIIndex)
                                            Else
                                                HoheI = IP11h_1Abs
                                                AbstI = DSourceSoundDb
                                            End If

                                            AbstRel = DistQR - AbstQ
                                            AbstGes = AbstI - AbstQ
                                            Geometrie.hAufLinie_inAbst(AbstRel, AbstGes, HoheQ, HoheI, HoheLinie)

                                            If HoheLinie > ReflHoheMax Then
                                                GoTo naechstes_Hindernisobjekt
                                            End If
                                        End If
                                        ' The rail variant of the Dz calculation.
                                        Call DzUber_Stra_Schie(AbschirmFlag, LarmArt, True, RefWeg3D, UmwegD1, UmwegD2, UmwegD3, UmwegZ, 0, Dz)
                                    End If
                            End Select
                        End If
                    End If

                    ' When RL_TOP and RL_DOWN differ, RL_DOWN is used if the mirror source lies
                    ' higher than the source, and RL_TOP otherwise.
                    RLWert = Reflector3DObject(HinderniszaehlerIndex).RL_TOP

                    If Reflector3DObject(HinderniszaehlerIndex).RL_TOP <> Reflector3DObject(HinderniszaehlerIndex).RL_DOWN Then
                        If QuellPunkt.Z < PointBetween.Z Then
                            RLWert = Reflector3DObject(HinderniszaehlerIndex).RL_DOWN
                        Else
                            RLWert = Reflector3DObject(HinderniszaehlerIndex).RL_TOP
                        End If
                    End If

                    IndexNREF = 1
                    If IndexNREF = 1 Then
                        Select Case LarmArt
                            ' Car parks and tennis add no reflected sound.
                            Case LArt_Enum.Parkplatz
                                GoTo naechstes_Hindernisobjekt
                            Case LArt_Enum.Tennis
                                GoTo naechstes_Hindernisobjekt
                            Case LArt_Enum.Indu

                                '--- Beugungswinkel
                                If SchirmIIndex > -1 Then
                                    ' Vector from the reflection point towards the receiver side:
                                    ' the chosen screen's intersection point, or the receiver.
                                    ' Heights are taken relative to the sight-line height.
                                    lBWNFeld.X = HindernisDB(SchirmIIndex).schnittx - RefX
                                    lBWNFeld.Y = HindernisDB(SchirmIIndex).schnitty - RefY
                                    lBWNFeld.Z = HindernisDB(SchirmIIndex).HHin - HoheLinie
                                Else
                                    lBWNFeld.X = IP11X_1 - RefX
                                    lBWNFeld.Y = IP11Y_1 - RefY
                                    lBWNFeld.Z = IP11h_1Abs - HoheLinie
                                End If

                                ' Vector from the reflection point towards the source side, built
                                ' the same way.
                                If SchirmQIndex > -1 Then
                                    lBWKFeld.X = HindernisDB(SchirmQIndex).schnittx - RefX
                                    lBWKFeld.Y = HindernisDB(SchirmQIndex).schnitty - RefY
                                    lBWKFeld.Z = HindernisDB(SchirmQIndex).HHin - HoheLinie
                                Else
                                    lBWKFeld.X = Qu11X_1 - RefX
                                    lBWKFeld.Y = Qu11Y_1 - RefY
                                    lBWKFeld.Z = QuHoheAbs - HoheLinie
                                End If

                                ' BeugWinkel is half the angle between the two vectors, for
                                ' example 60 degrees for a 120-degree angle. It is updated only
                                ' when the source-side vector has a horizontal component.
                                If lBWKFeld.X <> 0 Or lBWKFeld.Y <> 0 Then
                                    BeugWinkel = Geometrie.Vector3Angle(lBWNFeld, lBWKFeld) / 2
                                End If

                                ' The edge length is projected by the angle. For example, 6 m ×
                                ' cos 60° = 3 m.
                                KantenLaengeEff = KantenLaenge * Cos(BeugWinkel)
                                ' With an effective length of 3, DistQR3D 20 and DistIR3D 30: 2/9
                                ' × 600/50 ≈ 2.67. A band counts only when 1/OktavL exceeds this
                                ' value.
                                FresnelGrenze = 2 / (KantenLaengeEff * KantenLaengeEff) * DistQR3D * DistIR3D / (DistQR3D + DistIR3D)

                                WegRef = DistIR3D + DistQR3D
                                sngLMEE = 10.9920986 + BewSchw * System.Math.Log10(WegRef)

                                ' With valid ground data, GCalc supplies the source (Gs), middle
                                ' (Gm) and receiver (Gr) factors. Otherwise all three take
                                ' Setup.DefaultG.
                                If GValidFlag = True Then

                                    GAnz3 = 0
                                    GAnz4 = 0
                                    ' The source zone is 30 times the relative source height, for
                                    ' example 60 m for 2 m. When GTeil1 comes back true, the
                                    ' remaining length 60 − DistQR is continued on the second leg.
                                    ' The results are averaged by count: Gs 1 over 3 samples and
                                    ' Gs2 0 over 1 give 0.75.
                                    GBereichQ = 30 * QuHoheRel
                                    GCalc(GBereichQ, Qu11X_1, Qu11Y_1, RefX, RefY, GPunktX, GPunktY, GTeil1, GAnz1, Gs)

                                    If GTeil1 = True Then

                                        GCalc(GBereichQ - DistQR, RefX, RefY, IP11X_1, IP11Y_1, GPunktX2, GPunktY2, GTeil2, GAnz2, Gs2)
                                        GAnzSumme = GAnz1 + GAnz2

                                        If GAnzSumme > 0 Then Gs = (Gs * GAnz1 + Gs2 * GAnz2) / GAnzSumme
                                    End If
                                    ' Otherwise GCalc runs with range 10000 from the returned
                                    ' point to the reflection point, giving the middle factor and
                                    ' its count GAnz3.
                                    If GTeil1 = False Then

                                        GCalc(10000, GPunktX, GPunktY, RefX, RefY, GPunktX2, GPunktY2, GTeil2, GAnz3, Gm)
                                    End If

                                    ' Same scheme for the receiver zone, based on the receiver's
                                    ' relative height.
                                    GBereichI = 30 * IP11h_1Rel
                                    GCalc(GBereichI, IP11X_1, IP11Y_1, RefX, RefY, GPunktX, GPunktY, GTeil1, GAnz1, Gr)

                                    If GTeil1 = True Then

                                        GCalc(GBereichI - DistIR, RefX, RefY, Qu11X_1, Qu11Y_1, GPunktX2, GPunktY2, GTeil2, GAnz2, Gr2)
                                        GAnzSumme = GAnz1 + GAnz2

                                        If GAnzSumme > 0 Then Gr = (Gr * GAnz1 + Gr2 * GAnz2) / GAnzSumme
                                    End If

                                    If GTeil1 = False Then

                                        GCalc(10000, GPunktX, GPunktY, RefX, RefY, GPunktX2, GPunktY2, GTeil2, GAnz4, Gm2)
                                    End If

                                    ' The middle factor merges both sides weighted by GAnz3 and
                                    ' GAnz4. It is left unchanged when both counts are 0.
                                    GAnzSumme = GAnz3 + GAnz4

                                    If GAnzSumme > 0 Then Gm = (Gm * GAnz3 + Gm2 * GAnz4) / GAnzSumme
                                Else
                                    Gr = Setup.DefaultG
                                    Gs = Setup.DefaultG
                                    Gm = Setup.DefaultG
                                End If

                                ' The GL10 setting or EMITyp 1 selects AgrKalkGL10, which uses the
                                ' mirror source position. Otherwise AgrKalk uses the three G
                                ' factors.
                                If Setup.GL10Flag = 1 Or EMITyp = 1 Then
                                    AgrKalkGL10(SpiegelQX, SpiegelQY, QuHoheRel, DSourceSoundDb, WegRef, AgrRFeld)
                                Else
                                    AgrKalk(QuHoheRel, Gs, Gm, Gr, IP11h_1Rel, DSourceSoundDb, AgrRFeld)
                                End If

                                ' A positive ground term is subtracted from Dz, and the result is
                                ' floored at 0. For example, Dz 12 with Agr 3 gives 9, and Dz 12
                                ' with Agr −2 gives 12.
                                For IndexOkt = 1 To 8
                                    If AgrRFeld(IndexOkt) > 0 Then
                                        AbarRFeld(IndexOkt) = DzRFeld(IndexOkt) - AgrRFeld(IndexOkt)
                                    Else
                                        AbarRFeld(IndexOkt) = DzRFeld(IndexOkt)
                                    End If

                                    If AbarRFeld(IndexOkt) < 0 Then AbarRFeld(IndexOkt) = 0
                                Next IndexOkt

                                'Azimutbereich
                                '-----------------
                                lBWNFeld.X = 0.0#
                                ' A reference vector along +Y for the bearing of each leg.
                                lBWNFeld.Y = 10.0#
                                lBWNFeld.Z = 0.0#

                                lBWKFeld.X = Qu11X_1 - RefX
                                lBWKFeld.Y = Qu11Y_1 - RefY
                                lBWKFeld.Z = 0.0#

                                ' The angle is taken only for a nonzero horizontal vector. For
                                ' negative X it is mirrored over the full turn: if Vector3Angle
                                ' gives 90 degrees for both (5,0) and (−5,0), the bearings become
                                ' 90 and 270.
                                If lBWKFeld.X <> 0.0# Or lBWKFeld.Y <> 0.0# Then
                                    Winkel = Geometrie.Vector3Angle(lBWNFeld, lBWKFeld)
                                End If

                                If lBWKFeld.X < 0.0# Then
                                    Winkel = 6.2831853071795862 - Winkel
                                End If

                                AzimutGrad = Geometrie.Degrees(Winkel)

                                ' A bearing of exactly 360 is treated as 0.
                                If AzimutGrad >= 360 Then
                                    AzimutGrad = 0
                                End If
                                ' Weather correction for the source leg, using DistQR.
                                CmetKalk(AzimutGrad, DistQR, QuHoheRel, IP11h_1Rel, CmetQ_D, CmetQ_E, CmetQ_N)

                                lBWKFeld.X = IP11X_1 - RefX
                                lBWKFeld.Y = IP11Y_1 - RefY
                                lBWKFeld.Z = 0.0#

                                If lBWKFeld.X <> 0.0# Or lBWKFeld.Y <> 0.0# Then
                                    Winkel = Geometrie.Vector3Angle(lBWNFeld, lBWKFeld)
                                End If

                                If lBWKFeld.X < 0.0# Then
                                    Winkel = 6.2831853071795862 - Winkel
                                End If

                                AzimutGrad = Geometrie.Degrees(Winkel)

                                If AzimutGrad >= 360 Then
                                    AzimutGrad = 0
                                End If
                                ' Weather correction for the receiver leg, using DistIR.
                                CmetKalk(AzimutGrad, DistIR, QuHoheRel, IP11h_1Rel, CmetI_D, CmetI_E, CmetI_N)

                                ' Per period the larger correction is kept, which is the larger
                                ' reduction, since it is subtracted from the level.
                                CmetD = Math.Max(CmetQ_D, CmetI_D)
                                CmetE = Math.Max(CmetQ_E, CmetI_E)
                                CmetN = Math.Max(CmetQ_N, CmetI_N)

                                DOmegaWert = 0.0#

                                ' DOmega applies only with the GL10 setting or EMITyp 1. Otherwise
                                ' Dom is 0.
                                If Setup.GL10Flag = 1 Or EMITyp = 1 Then
                                    DOmega(DSourceSoundDb, QuHoheRel, IP11h_1Rel, DOmegaWert)
                                End If

                                Dom = DOmegaWert

                                For LambdaIndex = 1 To 8

                                    'Keine Reflexion bei zu großen Wellenlängen
                                    If 1 / OktavL(LambdaIndex) > FresnelGrenze Then

                                        ' For example, AlphaL 0.005 over 100 m gives 0.5. The
                                        ' Agr_Aatm_Cmet_0 setting zeroes it.
                                        Aatm = AlphaL(LambdaIndex) * WegRef

                                        If Setup.Agr_Aatm_Cmet_0 Then Aatm = 0.0#

                                        DIWert = 0

                                        ' The third point lies 10 m in +Y from the source, so the
                                        ' angle is the reflection point's bearing as seen from the
                                        ' source. It is shifted into 0 to 360 below.
                                        Winkel = Geometrie.GetAngle123(RefX, RefY, Qu11X_1, Qu11Y_1, Qu11X_1, Qu11Y_1 + 10)

                                        AzimutGrad = Geometrie.Degrees(Winkel)

                                        If AzimutGrad < 0 Then
                                            AzimutGrad = 360 + AzimutGrad
                                        End If

                                        If AzimutGrad < 0 Then
                                            AzimutGrad = 360 + AzimutGrad
                                        End If

                                        If AzimutGrad > 360 Then
                                            AzimutGrad = AzimutGrad - 360
                                        End If

                                        ' Directivity applies only to the three point-source types
                                        ' with a Directivity object. RI indexes PointObject.
                                        If QuellArt = QArt_Enum.PQ Or QuellArt = QArt_Enum.PQ_vor_Geb Or QuellArt = QArt_Enum.Pq_über_Dach Then

                                            'Richtwirkung der Punktquelle
                                            If IsNothing(PointObject(RI).Directivity) = False Then
                                                DIBestimmung(AzimutGrad, PointObject(RI).Directivity, DIWert)
                                            End If

                                        End If

                                        ' The reflection loss, spreading, air, ground and
                                        ' screening terms lower the level, and Dom and the
                                        ' directivity raise it.
                                        Lw = -RLWert - sngLMEE - Aatm - AgrRFeld(LambdaIndex) - AbarRFeld(LambdaIndex) + Dom + DIWert

                                        ' RI indexes the object list of the given source type. For
                                        ' any other type, OktavReferenz keeps its previous value.
                                        Select Case QuellArt
                                            Case QArt_Enum.PQ, QArt_Enum.PQ_vor_Geb, QArt_Enum.Pq_über_Dach
                                                OktavReferenz(LambdaIndex) = PointObject(RI).OktavReferenz(LambdaIndex)
                                            Case QArt_Enum.Linie
                                                OktavReferenz(LambdaIndex) = LineObject(RI).OktavReferenz(LambdaIndex)
                                            Case QArt_Enum.waag_Fq
                                                OktavReferenz(LambdaIndex) = HAreaObject(RI).OktavReferenz(LambdaIndex)
                                            Case QArt_Enum.senkr_Fq
                                                OktavReferenz(LambdaIndex) = VAreaObject(RI).OktavReferenz(LambdaIndex)
                                        End Select

                                        ' The three periods differ only in the weather correction
                                        ' subtracted.
                                        DLFw = OktavReferenz(LambdaIndex) + Lw - CmetD + AbdB
                                        DLFwE = OktavReferenz(LambdaIndex) + Lw - CmetE + AbdB
                                        DLFwN = OktavReferenz(LambdaIndex) + Lw - CmetN + AbdB

                                        'Pegel in Energie wandeln zur Addition
                                        LogaRInd_1Q_Okt_AlleAb_D(LambdaIndex) = (LogaRInd_1Q_Okt_AlleAb_D(LambdaIndex) + 10 ^ (0.1 * (DLFw)) * RefFaktor)
                                        LogaRInd_1Q_Okt_AlleAb_E(LambdaIndex) = (LogaRInd_1Q_Okt_AlleAb_E(LambdaIndex) + 10 ^ (0.1 * (DLFwE)) * RefFaktor)
                                        LogaRInd_1Q_Okt_AlleAb_N(LambdaIndex) = (LogaRInd_1Q_Okt_AlleAb_N(LambdaIndex) + 10 ^ (0.1 * (DLFwN)) * RefFaktor)
                                    End If
                                Next LambdaIndex

                                ' Industry is complete for this reflector.
                                GoTo naechstes_Hindernisobjekt
                            Case LArt_Enum.Straße
                                ' dFaktor is set to 3.01 only for roads wider than 1 and is passed
                                ' to ReflRLSAusbreit.
                                If RoadObject(RI).StrBreite > 1 Then
                                    dFaktor = 3.01
                                End If
                                StrIndex = 0
                                'Berechnung:
                                If (Setup.RegRoad = Road.VBUS) Then
                                    ' VBUS: the weather terms come from DmetKalk.
                                    DmetKalk(QuHoheRel, IP11h_1Rel, DSourceSoundDb, Dmet1, Dmet2)
                                    ' Below 4.8, a minimum is enforced. For example, Hm 2 and 100
                                    ' m give 2/100 × (34 + 6) = 0.8, so DzMin is 4.0 and DzRef =
                                    ' max(Dz, 4.0).
                                    Select Case Dz
                                        Case Is < 4.8
                                            BestimmeHm(DistQR, DistQR3D, RefX, RefY, RefZ, Qu11X_1, Qu11Y_1, Qu11h_Abs, HmQ)
                                            BestimmeHm(DistIR, DistIR3D, RefX, RefY, RefZ, IP11X_1, IP11Y_1, IP11h_1Abs, HmI)
                                            HmMittel = (HmQ * DistQR + HmI * DistIR) / DSourceSoundDb
                                            DzMin = 4.8 - HmMittel / DirektDist3D * (34 + 600 / DirektDist3D)
                                            If DzMin < 0 Then
                                                DzMin = 0
                                            End If
                                            DzRef = Math.Max(Dz, DzMin)
                                        Case Else
                                            DzRef = Dz
                                    End Select
                                    ReflRLSAusbreit(AbdB, RoadObject(RI).LmEReferenz, dFaktor, SourceDist, DistQR3D, DistIR3D, ReflHoheMax, DzRef,
                                                    RLWert, RefFaktor, Dmet1, Dmet2)
                                End If

                                ' RLS90: for Dz ≤ 0 the same example gives 0.8 − 4.8 = −4.0, kept
                                ' at ≤ 0, so DzRef = Dz + 4.0. For a positive Dz, DzRef equals Dz.
                                If (Setup.RegRoad = Road.RLS90) Then
                                    If Dz > 0 Then
                                        DzMin = 0
                                    Else
                                        BestimmeHm(DistQR, DistQR3D, RefX, RefY, RefZ, Qu11X_1, Qu11Y_1, QuHoheAbs, HmQ)
                                        BestimmeHm(DistIR, DistIR3D, RefX, RefY, RefZ, IP11X_1, IP11Y_1, IP11h_1Abs, HmI)
                                        HmMittel = (HmQ * DistQR + HmI * DistIR) / DSourceSoundDb
                                        DzMin = HmMittel / DirektDist3D * (34 + 600 / DirektDist3D) - 4.8
                                        If DzMin > 0 Then
                                            DzMin = 0
                                        End If
                                    End If
                                    DzRef = Dz - DzMin
                                    ReflRLSAusbreit(AbdB, RoadObject(RI).LmEReferenz, dFaktor, SourceDist, DistQR3D, DistIR3D, ReflHoheMax, DzRef,
                                                    RLWert, RefFaktor, Dmet1, Dmet2)
                                End If

                                ' Only NMPBInterim continues to the NMPB propagation.
                                If Setup.RegRoad <> Road.NMPBInterim Then GoTo naechstes_Hindernisobjekt

                                ' Propagation is computed from the mirror source to the reflection
                                ' point.
                                AusbreitStrasseNMPB(True, HinMaxIndex, AbdB, SpiegelQX, SpiegelQY, QuHoheAbs, QuHoheRel, RefX, RefY, HoehenWert, RefZ, RI, AI,
                                                    NMPB_Adiv, NMPB_pD, NMPB_pE, NMPB_pN, NMPB_Agr_F, NMPB_Adif_F, NMPB_Agr_H, NMPB_Adif_H)

                                For NMPBIndex = 2 To 7
                                    ' 10·log10(RefFaktor) folds the weight into the level. For
                                    ' example, 0.5 gives about −3.01.
                                    LwRef = RoadObject(RI).LmEReferenz + NMPBSpek(NMPBIndex) + AbdB - RLWert + 10 * Log10(RefFaktor)
                                    LFav = LwRef - NMPB_Adiv - AatmFeld(NMPBIndex) - NMPB_Agr_F(NMPBIndex) - NMPB_Adif_F(NMPBIndex)
                                    LHom = LwRef - NMPB_Adiv - AatmFeld(NMPBIndex) - NMPB_Agr_H(NMPBIndex) - NMPB_Adif_H(NMPBIndex)
                                    ' Weighted by the share of favourable conditions. For example,
                                    ' pD 0.3 with LFav 40 and LHom 37 adds 0.3 × 10000 + 0.7 ×
                                    ' 5012 ≈ 6508.
                                    LogaVerkehr_1Q_R_1Ab_D = LogaVerkehr_1Q_R_1Ab_D + NMPB_pD * 10 ^ (0.1 * LFav) + (1 - NMPB_pD) * 10 ^ (0.1 * LHom)
                                    LogaVerkehr_1Q_R_1Ab_E = LogaVerkehr_1Q_R_1Ab_E + NMPB_pE * 10 ^ (0.1 * LFav) + (1 - NMPB_pE) * 10 ^ (0.1 * LHom)
                                    LogaVerkehr_1Q_R_1Ab_N = LogaVerkehr_1Q_R_1Ab_N + NMPB_pN * 10 ^ (0.1 * LFav) + (1 - NMPB_pN) * 10 ^ (0.1 * LHom)
                                Next NMPBIndex

                            Case LArt_Enum.Schiene

                                ' Weather terms are computed only under VBUSCH.
                                If (Setup.RegRail = RailRoad.VBUSCH) Then
                                    DmetKalk(QuHoheRel, IP11h_1Rel, DSourceSoundDb, Dmet1, Dmet2)
                                End If

                                ' The same minimum rule as for RLS90 road: it applies only when Dz
                                ' ≤ 0.
                                If Dz > 0 Then
                                    DzMin = 0
                                Else
                                    BestimmeHm(DistQR, DistQR3D, RefX, RefY, RefZ, Qu11X_1, Qu11Y_1, QuHoheAbs, HmQ)
                                    BestimmeHm(DistIR, DistIR3D, RefX, RefY, RefZ, IP11X_1, IP11Y_1, IP11h_1Abs, HmI)
                                    HmMittel = (HmQ * DistQR + HmI * DistIR) / DSourceSoundDb
                                    DzMin = HmMittel / DirektDist3D * (34 + 600 / DirektDist3D) - 4.8
                                    If DzMin > 0 Then
                                        DzMin = 0
                                    End If
                                End If
                                DzRef = Dz - DzMin

                                ' Both ends of the source segment are mirrored at the reflector's
                                ' trace, the line halfway between the source and its mirror
                                ' source, and the one nearer the reflection point sets the
                                ' incidence direction.
                                Geometrie.SpiegelP((Qu11X_1 + SpiegelQX) / 2, (Qu11Y_1 + SpiegelQY) / 2, (Qu11X_1 + SpiegelQX) / 2 + SpiegelQY - Qu11Y_1,
                                     (Qu11Y_1 + SpiegelQY) / 2 - SpiegelQX + Qu11X_1, Qu11X_A, Qu11Y_A, SpiegelAX, SpiegelAY)
                                ' The same reflection, applied to the segment's E end.
                                Geometrie.SpiegelP((Qu11X_1 + SpiegelQX) / 2, (Qu11Y_1 + SpiegelQY) / 2, (Qu11X_1 + SpiegelQX) / 2 + SpiegelQY - Qu11Y_1,
                                     (Qu11Y_1 + SpiegelQY) / 2 - SpiegelQX + Qu11X_1, Qu11X_E, Qu11Y_E, SpiegelEX, SpiegelEY)
                                ' The mirrored end nearer the reflection point is used.
                                If Geometrie.Dist(SpiegelAX, SpiegelAY, RefX, RefY) <
                                    Geometrie.Dist(SpiegelEX, SpiegelEY, RefX, RefY) Then
                                    SpiegelX = SpiegelAX
                                    SpiegelY = SpiegelAY
                                Else
                                    SpiegelX = SpiegelEX
                                    SpiegelY = SpiegelEY
                                End If

                                ' Both vectors start at the mirror source. The first points to the
                                ' receiver in 3D; the second points to the chosen mirrored end and
                                ' is horizontal.
                                lBWNFeld.X = IP11X_1 - SpiegelQX
                                lBWNFeld.Y = IP11Y_1 - SpiegelQY
                                lBWNFeld.Z = IP11h_1Abs - QuHoheAbs

                                lBWKFeld.X = SpiegelX - SpiegelQX
                                lBWKFeld.Y = SpiegelY - SpiegelQY
                                lBWKFeld.Z = 0
                                If lBWKFeld.X <> 0 Or lBWKFeld.Y <> 0 Then
                                    WinkelS03 = Geometrie.Vector3Angle(lBWNFeld, lBWKFeld)
                                End If
                                ' For example, sin = 1 gives 10·log10(1.49) ≈ 1.73, and an angle
                                ' of 0 gives 10·log10(0.22) ≈ −6.58.
                                DLrefl = 10 * Log10(0.22 + 1.27 * Sin(WinkelS03) ^ 2)

                                ' Rail propagation of the reflected path, using the
                                ' angle-dependent term.
                                ReflS03Ausbreit(AbdB, DLrefl, RailObject(RI).LmEReferenz, SourceDist, DistQR3D, DistIR3D, ReflHoheMax, DzRef,
                                                 RLWert, RefFaktor, Dmet1, Dmet2)

                        End Select
                    End If
                End If
            End If
' Every skip jumps here and continues with the next reflector.
naechstes_Hindernisobjekt:
        Next

    End Sub
End Class
