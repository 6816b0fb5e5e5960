' Computes path-geometry terms between a source point and a receiver point. It collects crossings
' of the source-receiver line with raised edges into SeitPunkte, turns the length of that line
' over water polygons into a negative correction, keeps the largest detour around a side edge
' point per side, and computes a height-based term. The methods do not call each other, but they
' share class state: SeitPunkte/SeitPIndex/SeitPMax, WaterObject/WaterAnzahl and the receiver
' fields IP11X, IP11Y and IP11hAbs. Agr_WasserKalk and K0Bestimmung read those receiver fields
' instead of parameters, so the fields must hold the current receiver before the calls. Several
' ByRef results are only set or raised under a condition, so callers must initialise them.
Option Strict Off
Option Explicit On
Imports System
Imports System.Math
Imports ClipperLib

Partial Public Class RKern

    ''' <summary>
    ''' Adds the 2D point where the source-receiver line meets the plane through DP, P1 and P2 to
    ''' SeitPunkte, but only when PunktAufSegment returns 1 for that point and the segment P1-P2.
    ''' IPZ is passed ByRef but is not changed here.
    ''' </summary>
    Sub SammelSchnittMitOberkanten(ByVal SeitKX1 As Double, ByVal SeitKY1 As Double, ByVal SeitKZ1 As Double, ByVal SeitKX2 As Double, ByVal SeitKY2 As Double, ByVal SeitKZ2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal z3 As Double, ByVal QuelleX As Double, ByVal QuelleY As Double, ByVal hQ1 As Double, ByVal IPX As Double, ByVal IPY As Double, ByRef IPZ As Double)

        ' Schnitte mit Laermschuetzen und Gelaenderkanten

        Dim PunktateSchnitt As Integer
        ' The skip needs both conditions: the first edge end lower than the source and the second
        ' lower than the receiver. An edge with either end high enough is still tested.
        If SeitKZ1 < hQ1 And SeitKZ2 < IPZ Then Exit Sub

        Dim LQuelle As Geometrie.Vector_3D
        Dim LZiel As Geometrie.Vector_3D
        Dim DP As Geometrie.Vector_3D
        Dim P1 As Geometrie.Vector_3D
        Dim P2 As Geometrie.Vector_3D

        LQuelle.X = QuelleX : LQuelle.Y = QuelleY : LQuelle.Z = hQ1
        LZiel.X = IPX : LZiel.Y = IPY : LZiel.Z = IPZ
        DP.X = x3 : DP.Y = y3 : DP.Z = z3
        P1.X = SeitKX1 : P1.Y = SeitKY1 : P1.Z = SeitKZ1
        P2.X = SeitKX2 : P2.Y = SeitKY2 : P2.Z = SeitKZ2
        Dim Schnitt As Geometrie.Vector_3D

        ' Schnitt zw. Abpop-Ebene und der Linie Quelle-Zielpunkt
        Schnitt = Geometrie.SPLinieEbene(LQuelle, LZiel, DP, P1, P2)

        ' Only X and Y of the plane intersection are tested against the segment; its height is not
        ' used afterwards.
        PunktateSchnitt = Geometrie.PunktAufSegment(Schnitt.X, Schnitt.Y, P1.X, P1.Y, P2.X, P2.Y)

        If PunktateSchnitt = 1 Then
            If SeitPIndex > SeitPMax - 3 Then
                'Quellpkt + Empfaengerpunkte + 1 Verdeckungspunkt: u.U. mehrere Schirm- + Ausblendkanten auf einer Vertikalen
                Exit Sub
            End If
            SeitPIndex = SeitPIndex + 1
            SeitPunkte(SeitPIndex).X = Schnitt.X
            SeitPunkte(SeitPIndex).Y = Schnitt.Y
            ' Z receives the fixed value 3, not the height of the intersection.
            SeitPunkte(SeitPIndex).Z = 3
        End If
    End Sub
    ''' <summary>
    ''' Sums the source-receiver line length over water objects and returns AgrW = -3 * DWaterGes /
    ''' sm2D1; e.g. 40 over water with sm2D1 = 100 gives -1.2. Each WSegm row holds the distance
    ''' from the source, the object index and the point's X and Y. After sorting, consecutive rows
    ''' are paired as the two ends of a wet stretch. If no row is recorded, DWaterGes and AgrW keep
    ''' their incoming values.
    ''' </summary>
    Friend Sub Agr_WasserKalk(ByVal sm2D1 As Double, ByVal QuelleX As Double, ByVal QuelleY As Double, ByVal IPX As Double, ByVal IPY As Double, ByRef DWaterGes As Double, ByRef AgrW As Double)
        Dim i As Integer
        Dim j As Integer
        Dim InsideFlag As Integer
        Dim SchnittFlag As Integer
        Dim WaterSchnttOK As Boolean
        Dim SegmentAnz As Integer
        Dim Entf As Double
        Dim WSegm(100, 4) As Double 'Liste: (x_Schn1,y_SchnK1,X_KoordSchn1,Y_KoordSchn1, x_Schn2,y_SchnK2,X_KoordSchn2,Y_KoordSchn2,...)
        Dim WsegmIndex As Integer
        Dim X_Seg As Double
        Dim Y_Seg As Double
        Dim NumBer As Integer
        Dim Ges_Wax As Double
        Dim Ges_Way As Double
        Dim hGelMitte As Double
        WsegmIndex = 0
        NumBer = 0
        SchnittFlag = -1

        For wo1 As Integer = 0 To WaterAnzahl - 1
            InsideFlag = 0
            For ws As Integer = 0 To WaterObject(wo1).StpZahl - 1
                ' Boundary segment ws runs from vertex ws to ws+1, so x1 and y1 need StpZahl+1
                ' entries for the last segment.
                WaterSchnttOK = Geometrie.SegmentsIntersect(WaterObject(wo1).x1(ws), WaterObject(wo1).y1(ws), WaterObject(wo1).x1(ws + 1), WaterObject(wo1).y1(ws + 1), QuelleX, QuelleY, IPX, IPY, X_Seg, Y_Seg)
                If WaterSchnttOK = True Then
                    ' The distance from the source orders the crossings along the line when the
                    ' rows are sorted.
                    WSegm(WsegmIndex, 0) = Geometrie.Dist(QuelleX, QuelleY, X_Seg, Y_Seg)
                    WSegm(WsegmIndex, 1) = wo1
                    WSegm(WsegmIndex, 2) = X_Seg
                    WSegm(WsegmIndex, 3) = Y_Seg
                    SchnittFlag = WsegmIndex
                    WsegmIndex = WsegmIndex + 1
                    InsideFlag = InsideFlag + 1
                End If
            Next
            ' Exactly one crossing with this object leaves an unpaired row, so an end point inside
            ' the polygon has to supply its partner.
            If InsideFlag = 1 Then 'Quelle und/oder IP im Wasserobjekt
                Dim Stuetz_X(WaterObject(wo1).StpZahl) As Double 'Stuetzst.-Vektor 
                Dim Stuetz_Y(WaterObject(wo1).StpZahl) As Double
                For ws As Integer = 0 To WaterObject(wo1).StpZahl - 1
                    Stuetz_X(ws) = WaterObject(wo1).x1(ws) 'Wasser-Grenz-Stützstellen
                    Stuetz_Y(ws) = WaterObject(wo1).y1(ws)
                Next
                SegmentAnz = 1
                ' SegmentAnz is reset to 1 before each INSIDE call; only a result of 4 makes the
                ' code record the tested point as a row.
                Geometrie.INSIDE(Stuetz_X, Stuetz_Y, WaterObject(wo1).StpZahl, QuelleX, QuelleY, SegmentAnz) ' Quelle
                ' A source inside the polygon gets distance 0, so it sorts ahead of every crossing
                ' recorded with a positive distance.
                If SegmentAnz = 4 Then
                    WSegm(WsegmIndex, 0) = 0
                    WSegm(WsegmIndex, 1) = wo1 ' Nr. des Wasserobjektes 
                    WSegm(WsegmIndex, 2) = QuelleX '  Schnittpkt
                    WSegm(WsegmIndex, 3) = QuelleY
                End If
                ' The receiver is tested only when the source was not recorded, and it is read
                ' from IP11X/IP11Y rather than IPX/IPY.
                If SegmentAnz = 1 Then
                    SegmentAnz = 1
                    Geometrie.INSIDE(Stuetz_X, Stuetz_Y, WaterObject(wo1).StpZahl, IP11X, IP11Y, SegmentAnz) ' IP
                    If SegmentAnz = 4 Then
                        WSegm(WsegmIndex, 0) = Geometrie.Dist(QuelleX, QuelleY, IP11X, IP11Y)
                        WSegm(WsegmIndex, 1) = wo1 ' Nr. des Wasserobjektes 
                        WSegm(WsegmIndex, 2) = IP11X '  4.Schnittpkt liefert IP
                        WSegm(WsegmIndex, 3) = IP11Y
                    End If
                End If
                Dim Wasser As WaterO

                ' With an inside point, the new row is kept and the index advances. Otherwise the
                ' index steps back, so the lone crossing is overwritten by the next record.
                If SegmentAnz <> 1 Then ' Quelle oder IP im Wasserobjekt
                    SchnittFlag = WsegmIndex
                    WsegmIndex = WsegmIndex + 1
                Else
                    SchnittFlag = WsegmIndex - 1
                    WsegmIndex = WsegmIndex - 1
                End If
            End If
        Next

        If SchnittFlag > -1 Then
            ' Rows 0 to SchnittFlag are passed to ShellSortNumbers4D before they are paired.
            ShellSortNumbers4D(WSegm, SchnittFlag)
            'Wasserweg auf Maximalstrecke beguenstigen
            Ges_Wax = 0
            Ges_Way = 0
            DWaterGes = 0
            ' Rows kk and kk+1 form one stretch; e.g. points 10 and 30 along the line from the
            ' source add 20.
            For kk As Integer = 0 To SchnittFlag Step 2 '1-Keilfall: nur zweimal OFFEN: Segmentweise sich kreuzende Strecken aufsummieren
                Entf = Geometrie.Dist(WSegm(kk, 2), WSegm(kk, 3), WSegm(kk + 1, 2), WSegm(kk + 1, 3))
                DWaterGes = DWaterGes + Entf ' Gesamtlänge Wasserwege
            Next
            AgrW = -3.0 * DWaterGes / sm2D1
        End If
    End Sub

    ''' <summary>
    ''' Measures how much longer the path via edge point (SeitKX, SeitKY) is than the straight 3D
    ''' source-receiver line, and keeps the larger value per side. The side is chosen by whether
    ''' segment Punkt1-SeitK crosses the 2D source-receiver line. BerSeitUmwegFlag is set to 1 on
    ''' every call.
    ''' </summary>
    Friend Sub BerSeitUmweg(ByVal sm2D1 As Double, ByVal Punkt1X As Double, ByVal Punkt1Y As Double, ByVal SeitKX As Double, ByVal SeitKY As Double, ByVal QuelleX As Double, ByVal QuelleY As Double, ByVal hQ1 As Double, ByVal IPX As Double, ByVal IPY As Double, ByVal HIP As Double, ByRef SeitUwR As Double, ByRef SeitUwL As Double, ByRef BerSeitUmwegFlag As Integer)

        'für alle weiteren Abstellanlagen
        Dim LsK_Quelle As Double
        Dim x_Quelle As Double
        Dim y_Quelle As Double
        Dim LsK_IP As Double
        Dim x_IP As Double
        Dim y_IP As Double
        Dim OberWegR As Double
        Dim LsK_DeltaR As Double
        Dim DeltaWegR As Double
        Dim DeltaWegkorrR As Double
        Dim OberWegL As Double
        Dim LsK_DeltaL As Double
        Dim DeltaWegL As Double
        Dim DeltaWegkorrL As Double
        Dim LsK_Punkt1 As Double
        Dim x_Punkt1 As Double
        Dim y_Punkt1 As Double
        Dim DeltaW_kor As Double
        Dim x_schn As Double
        Dim y_Schn As Double
        Dim Schnittpkt As Boolean
        '-----------------
        BerSeitUmwegFlag = 1
        Schnittpkt = Geometrie.SegmentsIntersect(Punkt1X, Punkt1Y, SeitKX, SeitKY, QuelleX, QuelleY, IPX, IPY, x_schn, y_Schn) 'Segment schneidet Gele4ndekante?
        '--------------RECHTE SEITE------------------
        If Schnittpkt = True Then '-----Rechte Kante des Abstellkorridors in linker Seite des Sammelstreifens
            ' LsK_Punkt1 comes back from hAufAbschnitt_anKoord and serves as the Z of the edge
            ' point in both 3D distances.
            hAufAbschnitt_anKoord(sm2D1, QuelleX, QuelleY, hQ1, IPX, IPY, HIP, SeitKX, SeitKY, LsK_Punkt1)
            LsK_Quelle = (Geometrie.Dist3D(QuelleX, QuelleY, hQ1, SeitKX, SeitKY, LsK_Punkt1))
            LsK_IP = (Geometrie.Dist3D(IPX, IPY, HIP, SeitKX, SeitKY, LsK_Punkt1))
            OberWegR = (LsK_Quelle + LsK_IP)
            DeltaWegkorrR = Geometrie.Dist3D(QuelleX, QuelleY, hQ1, IPX, IPY, HIP)
            ' Example: source (0,0,0), receiver (10,0,0) and edge point (5,5) at height 0 give
            ' 7.07 + 7.07 - 10 ≈ 4.14.
            DeltaW_kor = OberWegR - DeltaWegkorrR
            ' Only a larger detour replaces the stored value, so across calls SeitUwR holds the
            ' maximum.
            If DeltaW_kor > SeitUwR Then
                SeitUwR = DeltaW_kor
            End If
            '-----LINKE SEITE-------LEfte KANTE DES korridors ENTSPRICHT DEN GELÄNDEKANTENDATEN 
        Else '-----Linke Kante des Abstellkorridors in Rechter Seite des Sammelstreifens
            ' Same computation as the crossing branch; only the result goes to SeitUwL instead.
            hAufAbschnitt_anKoord(sm2D1, QuelleX, QuelleY, hQ1, IPX, IPY, HIP, SeitKX, SeitKY, LsK_Punkt1)
            LsK_Quelle = (Geometrie.Dist3D(QuelleX, QuelleY, hQ1, SeitKX, SeitKY, LsK_Punkt1))
            LsK_IP = (Geometrie.Dist3D(IPX, IPY, HIP, SeitKX, SeitKY, LsK_Punkt1))
            OberWegL = (LsK_Quelle + LsK_IP)
            DeltaWegkorrL = Geometrie.Dist3D(QuelleX, QuelleY, hQ1, IPX, IPY, HIP)
            DeltaW_kor = OberWegL - DeltaWegkorrL
            If DeltaW_kor > SeitUwL Then
                SeitUwL = DeltaW_kor
            End If
        End If
    End Sub

    '### NEU 7.08
    Friend Sub K0Bestimmung(ByRef Ko1 As Double, ByVal Qu11X_1 As Double, ByVal Qu11Y_1 As Double, ByVal Qu11h_1 As Double)
        ' Ko1 = 10*log10(1 + r). Here r is the squared 3D source-receiver distance divided by the
        ' squared distance to the receiver mirrored at height 0. The receiver comes from the
        ' fields IP11X, IP11Y and IP11hAbs.
        Dim d2 As Double
        d2 = (IP11Y - Qu11Y_1) * (IP11Y - Qu11Y_1) + (IP11X - Qu11X_1) * (IP11X - Qu11X_1)

        ' If both heights have the same sign, r is at most 1, so Ko1 is at most about 3.01. For
        ' example, a source height of 0 gives r = 1 and Ko1 ≈ 3.01.
        Ko1 = 10 * Log10(1 + (d2 + (Qu11h_1 - IP11hAbs) * (Qu11h_1 - IP11hAbs)) / (d2 + (Qu11h_1 + IP11hAbs) * (Qu11h_1 + IP11hAbs)))

    End Sub

End Class
