' Declares the data types that the RKern computation core shares, plus a few geometry and interval
' helpers. Tmp_ObjList holds candidate objects with a minimum and maximum distance, and
' HinAb_Comparer_minD sorts them in ascending MinD order. LiegtImXBereich and StreifenY do point
' and strip tests against a triangle whose corners (V0_*, V1_*, V2_*), test point (XK, YK) and
' edge slopes are class fields, so those fields must be set before either is called.
' Solution.merge collapses overlapping integer intervals. The remaining structures, enums and
' delegates describe model objects, setup values, per-path results and the progress, message,
' error and completion callbacks.
#Region "Imports"

Imports System.Threading.Thread
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Data.Odbc
Imports System.IO
Imports System.Runtime.InteropServices
Imports System
Imports System.Windows.Forms
Imports Rechenkern.Berechnung3D
Imports System.Drawing
Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text.RegularExpressions.Regex
Imports System.Object
Imports System.Double
Imports System.Management


#End Region

Partial Public Class RKern

#Region "Class Fields"

    'Setup Variablen

#End Region

#Region "Tmp_ObjList Class"
    ''' <summary>
    ''' Mutable candidate record whose public fields are filled by the constructor. Sorting relies
    ''' on MinD, through HinAb_Comparer_minD.
    ''' </summary>
    Class Tmp_ObjList
        Public Art As Integer
        Public No As Integer
        Public MinD As Double
        Public MaxD As Double
        Public Gultig As Integer
        Public IndexHLGes As Integer 'Zeiger in HLGes

        ''' <summary>
        ''' Arguments are copied positionally in field order. Swapping _MinD and _MaxD at a call
        ''' site compiles without error but sorts on the wrong bound.
        ''' </summary>
        Public Sub New(ByVal _art As Integer, ByVal _no As Integer, ByVal _MinD As Double, ByVal _MaxD As Double, _
                       ByVal _gultig As Integer, ByVal _IndexHLGes As Integer)
            Art = _art
            No = _no
            MinD = _MinD
            MaxD = _MaxD
            Gultig = _gultig
            IndexHLGes = _IndexHLGes
        End Sub
    End Class
#End Region

#Region "HinAb_Comparer_mimD" 'Sortiert nach min Distanz...
    ''' <summary>
    ''' Orders Tmp_ObjList entries by ascending MinD. Equal values return 0, and List.Sort is not
    ''' stable, so entries with the same MinD may come out in any order.
    ''' </summary>
    Class HinAb_Comparer_minD
        Implements IComparer(Of RKern.Tmp_ObjList)

        Function Compare(x As RKern.Tmp_ObjList, y As RKern.Tmp_ObjList) As Integer Implements IComparer(Of RKern.Tmp_ObjList).Compare
            ' Example: MinD 2.5 against 4.0 gives -1, so the 2.5 entry sorts first. If either MinD
            ' is NaN, both tests are false and the pair counts as equal.
            If x.MinD < y.MinD Then Return -1
            If x.MinD > y.MinD Then Return 1
            Return 0
        End Function
    End Class
#End Region

#Region "Reflektoren Reflektionstestung Herzstück ohne BinBaum-Verfahren"


    ''' <summary>
    ''' Sets Loc1 to 1 when XK lies strictly between the left and right triangle edges at height YK;
    ''' otherwise Loc1 stays 0. Links picks which edge set to use. Each edge X is either a corner X,
    ''' when its slope field equals 5000, or is extrapolated as corner X plus the vertical offset
    ''' times that slope.
    ''' </summary>
    Friend Sub LiegtImXBereich(ByVal Links As Boolean, ByRef Loc1 As Integer)
        ' Loc1 is cleared first, so every path that does not reach an early Return reports 0.
        Loc1 = 0

        Dim dy As Double
        Dim dyK As Double
        ' Links = False: the left edge always starts at V0 using dxleft. The right edge comes from
        ' dxrightO above V1_Y and from dxrightU at or below it.
        If Links = False Then
            dy = YK - V0_Y


            ' YK strictly above V1_Y selects the upper right edge; YK equal to V1_Y falls to the
            ' lower case.
            If YK > V1_Y Then
                Dim dx As Double
                ' The value 5000 selects the corner X directly instead of the slope formula.
                If dxleft = 5000 Then
                    dx = V0_X
                Else
                    dx = V0_X + dy * dxleft
                End If

                ' The test is strict, so a point exactly on the left edge counts as outside.
                If XK > dx Then

                    'Strahl nach rechts
                    Dim dx1 As Double
                    If dxrightO = 5000 Then
                        dx1 = V1_X
                    Else
                        ' Recomputes the same offset already held in dy. The right edge here is
                        ' also measured from V0.
                        dy = YK - V0_Y
                        dx1 = V0_X + dy * dxrightO
                    End If
                    ' Example: V0 = (0,0), V1_Y = 2, YK = 4, dxleft = 0.5, dxrightO = 2 gives the
                    ' range 2 to 8. XK = 5 lies inside, so Loc1 becomes 1.
                    If XK < dx1 Then
                        Loc1 = 1
                        Return
                    End If
                End If
            Else
                'Strahl nach rechts
                Dim dx As Double
                ' Lower part: the left edge is still measured from V0 with the original dy = YK -
                ' V0_Y.
                If dxleft = 5000 Then
                    dx = V0_X
                Else
                    dx = V0_X + dy * dxleft
                End If
                If XK > dx Then
                    ' The lower right edge starts at V1, so dy is rebased on V1_Y. This must
                    ' happen after the left edge is computed, which still needs the V0-based
                    ' offset.
                    dy = YK - V1_Y
                    Dim dx1 As Double
                    If dxrightU = 5000 Then
                        dx1 = V1_X
                    Else
                        ' Example: V1 = (6,2), YK = 1, dxrightU = -1 gives dx1 = 6 + (-1)(-1) = 7.
                        dx1 = V1_X + dy * dxrightU
                    End If
                    If XK < dx1 Then
                        Loc1 = 1
                        Return
                    End If
                End If
            End If
        Else
            'Strahl nach rechts
            dy = YK - V0_Y  '9.1.13

            ' Links = True: the right edge comes from V0 with dxright, or is V2_X. The left edge
            ' comes from V0 with dxleftO above V1_Y, or from V1 with dxleftU otherwise.
            If YK > V1_Y Then
                Dim dx1 As Double
                ' dyK holds the offset for the left edge, while dy keeps the V0-based offset for
                ' the right edge, so both stay available.
                dyK = YK - V0_Y
                ' The value 5000 makes the left edge V1_X here, not V0_X as in the Links = False
                ' case.
                If dxleftO = 5000 Then
                    dx1 = V1_X
                Else
                    dx1 = V0_X + dyK * dxleftO
                End If
                If XK > dx1 Then
                    Dim dx As Double
                    ' The value 5000 makes the right edge V2_X.
                    If dxright = 5000 Then
                        dx = V2_X
                    Else
                        dx = V0_X + dy * dxright
                    End If
                    If XK < dx Then
                        Loc1 = 1
                        Return
                    End If
                End If
            Else
                Dim dx1 As Double
                ' Below V1_Y the left edge starts at V1, so its offset is measured from V1_Y.
                dyK = YK - V1_Y
                If dxleftU = 5000 Then
                    dx1 = V1_X
                Else
                    dx1 = V1_X + dyK * dxleftU
                End If
                If XK > dx1 Then
                    Dim dx As Double
                    If dxright = 5000 Then
                        dx = V2_X
                    Else
                        dx = V0_X + dy * dxright
                    End If
                    ' Strict comparison again, so a point exactly on the right edge is outside.
                    If XK < dx Then
                        Loc1 = 1
                        Return
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the lower and upper Y where the vertical line x = X1 crosses the triangle V0, V1,
    ''' V2. m20, m10 and m21 are used as dx/dy per edge, so y = (X1 - cornerX) / m + cornerY. Only
    ''' X1, the three slopes and the corner fields enter the result.
    ''' </summary>
    Friend Sub StreifenY(ByVal X1 As Double, ByVal m20 As Double, ByVal m10 As Double, ByVal m21 As Double, _
                         ByVal IPDX3 As Double, ByVal IPDY3 As Double, ByVal dx1 As Double, ByVal dy1 As Double, _
                         ByVal DX2 As Double, ByVal DY2 As Double, ByRef YOben As Double, ByRef YUnten As Double)
        'die Dreiecke:
        '   V1
        '
        '   V0          V2

        Dim Y1, y2, YP As Double

        ' First intersects the edge V0-V2.
        y2 = (X1 - V0_X) / m20 + V0_Y
        ' The V0-V2 hit is accepted only if it lies strictly between the Y values of V0 and V2. A
        ' hit exactly at a corner height goes to the Else branch.
        If (y2 > V2_Y And y2 < V0_Y) Or (y2 < V2_Y And y2 > V0_Y) Then
            Y1 = y2
            y2 = (X1 - V0_X) / m10 + V0_Y
            ' With V0-V2 accepted, the second crossing is on V0-V1 if it falls inside that edge's
            ' Y span; otherwise it is on V1-V2.
            If (y2 > V1_Y And y2 < V0_Y) Or (y2 < V1_Y And y2 > V0_Y) Then
                YP = y2
            Else
                y2 = (X1 - V1_X) / m21 + V1_Y
                YP = y2
            End If

        Else
            ' If V0-V2 is not crossed inside its span, the line crosses the other two edges, V0-V1
            ' and V1-V2.
            y2 = (X1 - V0_X) / m10 + V0_Y
            Y1 = y2
            y2 = (X1 - V1_X) / m21 + V1_Y
            YP = y2

        End If


        ' Orders the two crossings. Example: V0 = (0,0), V1 = (2,4), V2 = (6,2) gives m20 = 3 and
        ' m10 = 0.5. X1 = 1 yields 1/3 on V0-V2 and 2 on V0-V1, so YOben = 2 and YUnten ≈ 0.333.
        If Y1 > YP Then
            YOben = Y1
            YUnten = YP
        Else
            YOben = YP
            YUnten = Y1
        End If

    End Sub

    Friend Sub RefProjektion(ByVal x0 As Double, ByVal y0 As Double, ByVal x1 As Double, ByVal y1 As Double, _
                             ByVal dx1 As Double, ByVal dy1 As Double, ByVal DX2 As Double, ByVal DY2 As Double, _
                             ByVal IPDX3 As Double, ByVal IPDY3 As Double)

        Try

        Catch ex As Exception
            'Bildabstand???
            Dim Pro As Coord
            Pro.X = dx1
            Pro.Y = dy1

            Dim Pr As Coord
            Pr.X = DX2
            Pr.Y = DY2

            Dim PP As Coord
            PP.X = x0
            PP.Y = y0
            Dim LotP_AB As Coord
            FindClosestPointOnLineSegment(PP, Pro, Pr, LotP_AB)

            If Dist(LotP_AB.X, LotP_AB.Y, x0, y0) < Setup.ReflRadius Then
                Dim PK As Coord
                Dim dd1, x11, y11 As Double

                'Anfang
                SpiegelP(x0, y0, x1, y1, IPDX3, IPDY3, x11, y11) 'nur die Projektion auf Bildkanten-Boden, linke Kante

                Dim result As Boolean = LINE_INTERSECTION(x11, y11, x0, y0, dx1, dy1, DX2, DY2, PK.X, PK.Y)
                If result = False Then
                    If Dist(x11, y11, x0, y0) < Dist(x11, y11, PK.X, PK.Y) Then
                        '9.6.143
                        'KorrBest
                        Dim PaP1, PaP2, PaP3 As Coord
                        PaP3.X = PK.X
                        PaP3.Y = PK.Y
                        PaP1.X = x11
                        PaP1.Y = y11
                        PaP2.X = x0
                        PaP2.Y = y0

                        'PedalLotPxP auf PaP1 und PaP2
                        If PointIsBetween(PaP1, PaP2, PaP3) = False Then
                            PaP1.X = dx1
                            PaP1.Y = dy1
                            PaP2.X = DX2
                            PaP2.Y = DY2
                            If PointIsBetween(PaP1, PaP2, PaP3) = True Then
                                dd1 = Dist(dx1, dy1, PK.X, PK.Y)
                                ProjStpFeldSm(ProjIndex) = dd1
                                ProjStpFeld(ProjIndex).x = PK.X
                                ProjStpFeld(ProjIndex).y = PK.Y
                                ProjIndex += 1
                            End If
                        End If
                    End If
                End If

                PP.X = x1
                PP.Y = y1
                result = LINE_INTERSECTION(x11, y11, x1, y1, dx1, dy1, DX2, DY2, PK.X, PK.Y)
                If result = False Then
                    If Dist(x11, y11, x1, y1) < Dist(x11, y11, PK.X, PK.Y) Then
                        'KorrBest
                        Dim PaP1, PaP2, PaP3 As Coord
                        PaP3.X = PK.X
                        PaP3.Y = PK.Y
                        PaP1.X = x11
                        PaP1.Y = y11
                        PaP2.X = x1
                        PaP2.Y = y1

                        'PedalLotPxP auf PaP1 und PaP2
                        If PointIsBetween(PaP1, PaP2, PaP3) = False Then
                            PaP1.X = dx1
                            PaP1.Y = dy1
                            PaP2.X = DX2
                            PaP2.Y = DY2
                            If PointIsBetween(PaP1, PaP2, PaP3) = True Then
                                dd1 = Dist(dx1, dy1, PK.X, PK.Y)
                                ProjStpFeldSm(ProjIndex) = dd1
                                ProjStpFeld(ProjIndex).x = PK.X
                                ProjStpFeld(ProjIndex).y = PK.Y
                                ProjIndex += 1
                            End If
                        End If
                    End If
                End If
            End If
        End Try
    End Sub

#End Region
    ''' <summary>
    ''' Closed integer range used by Solution.merge. The parameterless constructor gives the range 0
    ''' to 0.
    ''' </summary>
    Public Class Interval

        Friend start As Integer   ' store the start and end of the interval
        Friend [end] As Integer   '   assume start <= end
        Friend Sub New()
            start = 0
            [end] = 0
        End Sub
        Friend Sub New(ByVal s As Integer, ByVal e As Integer)
            start = s
            [end] = e
        End Sub
    End Class 'Interval
    ''' <summary>
    ''' Merges overlapping intervals into a list of disjoint ones, ordered by start. Intervals that
    ''' only touch, such as [1,3] and [3,5], also merge because the overlap test uses &gt;=.
    ''' Example: [8,10], [1,3], [2,6] becomes [1,6], [8,10].
    ''' </summary>
    Public Class Solution

        ''' <summary>
        ''' A list of null, empty or one element is returned as the same object, not a copy.
        ''' </summary>
        Public Overridable Function merge(ByVal intervals As List(Of Interval)) As List(Of Interval)
            ' /// Check for valid input
            If (intervals Is Nothing OrElse intervals.Count <= 1) Then
                Return intervals
            End If

            ' /// Sort by ascending starting point.
            intervals.Sort(New IntervalComparator)

            ' /// Declare our list of intervals that will serve as a return value.
            Dim result As New List(Of Interval)

            ' /// Take the very first interval as a starting point for comparison
            Dim prev As Interval = intervals(0)

            ' /// From now on only compare & update prev with (cur)ent !!!
            For i As Integer = 1 To intervals.Count - 1
                ' Because the list is sorted by start, only prev's end has to be checked against
                ' cur.
                Dim cur As Interval = intervals(i)

                ' /// Previous interval's end point overlaps the current interval's start point:
                If prev.end >= cur.start Then
                    ' /// Take whichever end point is larger (extends the furthest),
                    '    keep the start point of the previous interval because we know that
                    '    since the list is sorted the previous start point is always smaller:
                    Dim merged As New Interval(prev.start, Math.Max(prev.end, cur.end))
                    ' The merge creates a new Interval, so the caller's Interval objects are not
                    ' changed, although the caller's list itself has already been reordered in
                    ' place by the sort.
                    prev = merged
                Else
                    ' /// Separate interval found, (prev) will never be extended anymore,
                    '    push it to the return list, it's a valid member of the solution:
                    result.Add(prev)
                    ' Intervals that never merge are added to result as the same objects that are
                    ' in the input list.
                    prev = cur
                End If
            Next

            ' /// Don't forget to push the last item in the sorted list, the rest is handled automatically.
            result.Add(prev)

            ' /// Return merged (disjoint) intervals
            Return result

        End Function
    End Class

    ''' <summary>
    ''' Orders intervals by start through integer subtraction: a negative result puts i1 first, and
    ''' equal starts give 0.
    ''' </summary>
    Friend Class IntervalComparator
        Implements IComparer(Of Interval)
        Public Overridable Function Compare(ByVal i1 As Interval, ByVal i2 As Interval) As Integer _
          Implements IComparer(Of Interval).Compare
            Return i1.start - i2.start
        End Function
    End Class

#Region "IP_Calc Results Structure"
    ''' <summary>
    ''' Holds the level sums and the land use label for one result. The two read-only properties
    ''' return rounded copies and leave the stored fields unchanged.
    ''' </summary>
    Public Structure IPCalcResults
        Public LeqGes As Double
        Public LeqDGes As Double
        Public LeqEGes As Double
        Public LeqNGes As Double
        Public LeqDEGes As Double
        Public LeqDENGes As Double
        Public LandUse As String

        Public ReadOnly Property GetLeqDeGes() As Double
            Get
                ' Math.Round with no mode uses round-half-to-even: 55.25 becomes 55.2 and 55.75
                ' becomes 55.8.
                GetLeqDeGes = System.Math.Round(Me.LeqDEGes, 1)
            End Get
        End Property
        Public ReadOnly Property GetLeqNGes() As Double
            Get
                GetLeqNGes = System.Math.Round(Me.LeqNGes, 1)
            End Get
        End Property

    End Structure
#End Region

    ''' <summary>
    ''' Value-type 3D point. Copies are independent because it holds only doubles.
    ''' </summary>
    Public Structure Coord3D
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public Sub New(ByVal _x As Double, ByVal _y As Double, ByVal _z As Double)
            X = _x
            Y = _y
            Z = _z
        End Sub
    End Structure

    ''' <summary>
    ''' Holds the run-wide calculation settings. As a Structure, assigning it copies the scalar
    ''' fields, but TimeDef and any reference-type members stay shared between the copies.
    ''' </summary>
    Public Structure RKern_Setup
        Public Application_Name As String
        Public ProjectName As String
        Public VariantName As String
        Public Calculation_Time As String
        Public Version As String
        Public Temperatur As Double
        Public Feuchte As Double
        Public RefZahl As Integer
        Public RefZahl_S03_12 As Integer
        Public Lateral_Diffraction_Radius As Double
        Public AvoidPenalty As Boolean
        Public Refl_IP_ignore_own_facede As Boolean
        Public ZGrid As Double
        Public WGrid As Double
        Public LminP_L As Double
        Public DBTolerance As Double
        Public DefaultG As Double
        Public GTeilAbstand As Double
        Public SoundReduction As Boolean
        Public XMinNoiseMap As Double
        Public YMinNoiseMap As Double
        Public XMaxNoiseMap As Double
        Public YMaxNoiseMap As Double
        Public ModelMinX As Double
        Public ModelMinY As Double
        Public ModelMaxX As Double
        Public ModelMaxY As Double
        Public Source_IP_MinX As Double
        Public Source_IP_MinY As Double
        Public Source_IP_MaxX As Double
        Public Source_IP_MaxY As Double
        Public XGAusD As Double
        Public YGAusD As Double
        Public ReflRadius As Double
        Public ZOffset3D As Double
        Public ZOffset3DVar As Double
        Public MaxQIPAbst As Double
        Public GOK As Double
        Public GelFlag As Integer
        Public ProjNurPfadName As String
        Public ResultNameOext As String
        Public ResultsTableName As String
        Public SumResultsTableName As String
        Public CalcArt As String
        Public Path_to_Terrain As String
        Public RegIndu As Industry
        Public RegRoad As Road
        Public RegRail As RailRoad
        Public GL10Flag As Integer
        Public Agr_Aatm_Cmet_0 As Boolean
        Public Iso9613 As Integer
        ''' <summary>
        ''' A List reference: if it is left unassigned it is Nothing, and every copy of the setup
        ''' points at the same list.
        ''' </summary>
        Public TimeDef As List(Of Integer)
        Public ReferenceTime_D As Double
        Public ReferenceTime_E As Double
        Public ReferenceTime_N As Double
        Public TimePenalty_D As Double
        Public TimePenalty_E As Double
        Public TimePenalty_N As Double
        Public Time_TALaerm_D As Double
        Public Time_TALaerm_RZ As Double
        Public Time_TALaerm_N As Double
        Public UseCustomReferenceTimes As Boolean
        Public VGrid_Raster_Width As Double
        Public VGrid_Path As String
        Public Language As String
        Public _changeculture As Boolean
        Public OffsetX As Double
        Public OffsetY As Double
        Public CenterPoint As PointZ

        ''' <summary>
        ''' Derives the model extent from the model bounds, so the ModelMin/Max fields must be set
        ''' first. Example: ModelMinX = 100 and ModelMaxX = 350 give XGAusD = 250. Because this is a
        ''' Structure method, it updates only the instance it is called on, not a copy returned by a
        ''' property.
        ''' </summary>
        Public Sub Calc_GausD()
            XGAusD = ModelMaxX - ModelMinX
            YGAusD = ModelMaxY - ModelMinY
        End Sub
    End Structure

    ''' <summary>
    ''' Count reads poly.Length, so the poly array must be assigned before Count is used.
    ''' </summary>
    Public Structure polySet
        Public poly() As RKern.poly
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.poly.Length
            End Get
        End Property
    End Structure

    Public Structure poly
        Public x() As Double
        Public y() As Double
        ''' <summary>
        ''' The corner count comes from x alone; y is not checked against it.
        ''' </summary>
        Public ReadOnly Property corners() As Integer
            Get
                Return x.Length
            End Get
        End Property
    End Structure

    ''' <summary>
    ''' Callback signature for the end of a calculation, carrying a single Boolean.
    ''' </summary>
    Public Delegate Sub BerechnungEndeEventHandler(ByVal data As Boolean)

    ''' <summary>
    ''' Bridge object record. Its coordinate and height arrays are references, so copying the
    ''' structure shares them.
    ''' </summary>
    Public Structure BridgeO
        Public UID As String
        Public Komment As String
        Public LayerName As String
        Public No As Integer
        Public StpZahl As Integer
        Public RL_L As Double
        Public USE_POINT_Z As Boolean
        Public Is_Abs As Boolean
        Public x1() As Double
        Public y1() As Double
        Public zAbs() As Double
        Public zRel() As Double
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Building record with per-corner coordinate and height arrays. A copy of the structure shares
    ''' these arrays with the original.
    ''' </summary>
    Public Structure BuildingO
        Public UID As String
        Public Komment As String
        Public LayerName As String
        Public No As Integer
        Public StpZahl As Integer
        Public StreetNo As String
        Public No_X As Double
        Public No_Y As Double
        Public RL_L As Double
        Public DELTA_Z As Double
        Public GLK As Boolean
        Public hEG As Double
        Public hOG As Double
        Public Is_Abs As Boolean
        Public min_l As Double
        Public x1() As Double
        Public y1() As Double
        Public zAbs() As Double
        Public zRel() As Double
        Public Picture As String
        Public USE_POINT_Z As Boolean
        Public EZ As Double
        Public Status As Integer
        Public Values_3D As String
        Public ZMin_Gel As Double
    End Structure

    ''' <summary>
    ''' Calculation area outline stored as coordinate arrays plus status fields.
    ''' </summary>
    Public Structure CalcAreaO
        Public UID As String
        Public LayerName As String
        Public No As Integer
        Public Komment As String
        Public StpZahl As Integer
        Public x1() As Double
        Public y1() As Double
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Single-point crossing record; every coordinate field is a scalar.
    ''' </summary>
    Public Structure CrossingO
        Public UID As String
        Public LayerName As String
        Public No As Integer
        Public Komment As String
        Public x1 As Double
        Public y1 As Double
        Public Z1Gel As Double
        Public Is_Abs As Boolean
        Public OP_TIME As Integer
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' The only field is the DeltaL array, so copies of this structure share the array.
    ''' </summary>
    Public Structure ErgebnisIndO
        Public DeltaL() As Double
    End Structure

    ''' <summary>
    ''' Per-result values gathered as doubles, plus the integer Anz.
    ''' </summary>
    Public Structure ErgebnisO
        Public ILogaPegel As Double
        Public ILogaPegel_Ref As Double
        Public dp As Double
        Public Abar As Double
        Public Aatm As Double
        Public Agr As Double
        Public CmetWert As Double
        Public DI As Double
        Public DOmega As Double
        Public Adiv As Double
        Public ReflD As Double
        Public ReflN As Double
        Public Anz As Integer
    End Structure

    ''' <summary>
    ''' Callback signature reporting an integer code together with the sender object.
    ''' </summary>
    Public Delegate Sub FehlerMeldungEventHandler(ByVal obj As Object, ByVal data As Integer)

    ''' <summary>
    ''' Foliage record with two coordinate-array pairs (x1/y1 and x2/y2) and an absolute height
    ''' array.
    ''' </summary>
    Public Structure FoliageO
        Public UID As String
        Public LayerName As String
        Public No As Integer
        Public Komment As String
        Public z1Rel As Double
        Public z1Abs As Double
        Public Is_Abs As Boolean
        Public StpZahl As Integer
        Public x1() As Double
        Public y1() As Double
        Public x2() As Double
        Public y2() As Double
        Public zAbs() As Double
        Public ATT_PARAM As Double
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' MaxP_Index is a three-dimensional array of GebLKpMax entries that pair an ID with a level.
    ''' </summary>
    Friend Structure GebLKHelp
        Public Name As String
        Public AnzFassaden As Integer
        Public AnzStockwerke As Integer
        Public MaxP_Index(,,) As GebLKpMax
    End Structure

    Friend Structure GebLKpMax
        Public ID As Integer
        Public Pegel As Double
    End Structure

    ''' <summary>
    ''' Ground area outline carrying the single value G.
    ''' </summary>
    Public Structure GroundO
        Public UID As String
        Public LayerName As String
        Public No As Integer
        Public Komment As String
        Public StpZahl As Integer
        Public G As Double
        Public x1() As Double
        Public y1() As Double
        Public Status As Integer
        Public Values_3D As String
    End Structure

    Public Structure HAreaO
        Public IDGanzeObj As String
        Public No As Integer
        Public StpZahl As Integer
        Public Nr_Komment As String
        Public Komment As String
        Public Group As String
        Public LayerName As String
        Public UID As String
        Public shpUID As Integer
        Public Is_Abs As Boolean
        Public x1() As Double
        Public y1() As Double
        Public zAbs() As Double
        Public zRel() As Double
        Public Bridge As Integer
        Public LwDay As Double
        Public LwEvening As Double
        Public LwNight As Double
        Public ParkType As Integer
        Public SR As Double
        Public OktavReferenz() As Double
        Public NormD As Double
        Public NormE As Double
        Public NormN As Double
        Public EMITYPE As Integer
        Public KT As Double
        Public KI As Double
        Public KO_W As Double
        Public USE_TE As Boolean
        Public TE_D As Double
        Public TE_E As Double
        Public TE_N As Double
        Public TEdB_D As Double
        Public TEdB_E As Double
        Public TEdB_N As Double
        Public RZZuschlag As Double
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Holds one intersection point (schnittx, schnitty, Schnittz) together with an index, a height
    ''' value and MaxOkt.
    ''' </summary>
    Public Structure HinDZ
        Public KIndex As Integer
        Public schnittx As Double
        Public schnitty As Double
        Public Schnittz As Double
        Public HHin As Double
        Public MaxOkt As Integer
    End Structure

    ''' <summary>
    ''' Obstacle edge stored as two end points (x1/y1 and x2/y2) with absolute and ground heights at
    ''' each end.
    ''' </summary>
    Public Structure HindernisK
        Public UID As String
        Public LayerName As String
        Public No As Integer
        Public StpZahl As Integer
        Public Komment As String
        Public Art As Integer
        Public Eigenschaft As String
        Public Steig As Boolean
        Public Is_Abs As Boolean
        Public x1 As Double
        Public y1 As Double
        Public z1Abs As Double
        Public z1Abs_Boden As Double
        Public z1Abs_unten As Double
        Public x2 As Double
        Public y2 As Double
        Public z2Abs As Double
        Public z2Abs_Boden As Double
        Public IDHohe As Boolean
        Public StpPos As Integer
        Public Bridge As Integer
        Public Gekoppelt As Integer
        Public l2D As Double
        Public RL_L As Double
        Public RL_R As Double
        Public Crown As Boolean
        Public Clockwise As Boolean
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Rectangular tile bounds numbered by KachelNr.
    ''' </summary>
    Public Structure Kachel
        Public KachelNr As Integer
        Public XMax As Double
        Public XMin As Double
        Public YMax As Double
        Public YMin As Double
    End Structure

    Public Structure KantenEckO
        Public KantenEckX() As Double
        Public KantenEckY() As Double
    End Structure

    ''' <summary>
    ''' Explicit values starting at 1, so the default Integer 0 is not a member of this enum.
    ''' </summary>
    Friend Enum LArt_Enum As Integer
        Indu = 1
        Straße = 2
        Schiene = 3
        Parkplatz = 4
        Tennis = 5
        Schiene_14 = 6
    End Enum

    ''' <summary>
    ''' Land use area outline with the values IRW_D and IRW_N and a use label.
    ''' </summary>
    Public Structure LandUseO
        Public UID As String
        Public LayerName As String
        Public No As Integer
        Public Komment As String
        Public StpZahl As Integer
        Public Use As String
        Public x1() As Double
        Public y1() As Double
        Public IRW_D As Double
        Public IRW_N As Double
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Line source record. Its coordinate, length, bridge and directivity arrays are shared between
    ''' copies of the structure.
    ''' </summary>
    Public Structure LineO
        Public UID As String
        Public shpUID As Integer
        Public No As Integer
        Public LayerName As String
        Public Group As String
        Public StpZahl As Integer
        Public GesamtLdB As Double
        Public Nr_Komment As String
        Public Komment As String
        Public Is_Abs As Boolean
        Public x1() As Double
        Public y1() As Double
        Public zAbs() As Double
        Public zRel() As Double
        Public l2D() As Double
        Public IsSteig As Boolean
        Public Bridge() As Integer
        Public LwDay As Double
        Public LwEvening As Double
        Public LwNight As Double
        Public SR As Double
        Public OktavReferenz() As Double
        Public EMITYPE As Integer
        Public KT As Double
        Public KI As Double
        Public KO_W As Double
        Public NormD As Double
        Public NormE As Double
        Public NormN As Double
        Public USE_TE As Boolean
        Public TE_D As Double
        Public TE_E As Double
        Public TE_N As Double
        Public TEdB_D As Double
        Public TEdB_E As Double
        Public TEdB_N As Double
        Public Directivity() As Double
        Public OFFSET_AXIS As Double
        Public RZZuschlag As Double
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Callback signature carrying a text message and the sender object.
    ''' </summary>
    Public Delegate Sub MessageEventHandler(ByVal obj As Object, ByVal data As String)

    ''' <summary>
    ''' The x/y position is paired with totalDist and prev; prev stores an Integer index, not a
    ''' reference.
    ''' </summary>
    Public Structure Point
        Public x As Double
        Public y As Double
        Public totalDist As Double
        Public prev As Integer
    End Structure

    ''' <summary>
    ''' Point source record with scalar position and heights and with octave and directivity arrays.
    ''' </summary>
    Public Structure PointO
        Public IDGanzeObj As String
        Public Nr_Komment As String
        Public Komment As String
        Public LayerName As String
        Public UID As String
        Public shpUID As Integer
        Public Group As String
        Public x1 As Double
        Public y1 As Double
        Public z1Rel As Double
        Public z1Abs As Double
        Public Is_Abs As Boolean
        Public Bridge As Integer
        Public VorGebaude As Boolean
        Public AufGebaude As Boolean
        Public EMITYPE As Integer
        Public KT As Double
        Public KI As Double
        Public KO_W As Double
        Public LwDay As Double
        Public LwEvening As Double
        Public LwNight As Double
        Public SR As Double
        Public OktavReferenz() As Double
        Public Directivity() As Double
        Public OFFSET_AXIS As Double
        Public NormD As Double
        Public NormE As Double
        Public NormN As Double
        Public Kante As Integer
        Public USE_TE As Boolean
        Public TE_D As Double
        Public TE_E As Double
        Public TE_N As Double
        Public TEdB_D As Double
        Public TEdB_E As Double
        Public TEdB_N As Double
        Public RZZuschlag As Double
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Callback signature carrying an integer progress value and the sender object.
    ''' </summary>
    Public Delegate Sub ProgressEventHandler(ByVal obj As Object, ByVal data As Integer)

    ''' <summary>
    ''' Plain 2D point with lowercase x and y fields.
    ''' </summary>
    Public Structure ProjStp
        Public x As Double
        Public y As Double
    End Structure

    ''' <summary>
    ''' PQ = 0 is the value a new QArt_Enum variable holds by default.
    ''' </summary>
    Friend Enum QArt_Enum As Integer
        PQ = 0
        PQ_vor_Geb = 1
        Linie = 2
        waag_Fq = 3
        senkr_Fq = 4
        Pq_über_Dach = 5
        Parkplatz = 6
    End Enum

    ''' <summary>
    ''' Segment from X1/Y1 to X2/Y2 with length l and the two integer IDs RID and AID.
    ''' </summary>
    Public Structure QuellenO
        Public RID As Integer
        Public AID As Integer
        Public X1 As Double
        Public Y1 As Double
        Public X2 As Double
        Public Y2 As Double
        Public l As Double
    End Structure

    ''' <summary>
    ''' Rail source record. LwOktDay and LwOktNight are two-dimensional arrays, and FzZahl holds
    ''' integer counts.
    ''' </summary>
    Public Structure RailO
        Public IDGanzeObj As String
        Public No As Integer
        Public LayerName As String
        Public Group As String
        Public UID As String
        Public shpUID As Integer
        Public StpZahl As Integer
        Public Nr_Komment As String
        Public Komment As String
        Public Is_Aero As Boolean
        Public Is_Abs As Boolean
        Public x1() As Double
        Public y1() As Double
        Public zAbs() As Double
        Public zRel() As Double
        Public l2D() As Double
        Public IsSteig As Boolean
        Public Bridge() As Integer
        Public Bonus As Double
        Public LmEDay As Double
        Public LmEEvening As Double
        Public LmENight As Double
        Public LmEDayAe As Double
        Public LmEEveningAe As Double
        Public LmENightAe As Double
        Public LmEReferenz As Double
        Public LwOktDay(,) As Double
        Public LwOktNight(,) As Double
        Public LpAeq() As Double
        Public SR As Double
        Public NormD As Double
        Public NormE As Double
        Public NormN As Double
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
        Public FzZahl() As Integer
    End Structure

    ''' <summary>
    ''' Receiver record made entirely of scalars and strings.
    ''' </summary>
    Public Structure ReceiverO
        Public UID As String
        Public No As Integer
        Public ID As String
        Public Komment As String
        Public LayerName As String
        Public Is_Abs As Boolean
        Public x1 As Double
        Public y1 As Double
        Public zAbs As Double
        Public zRel As Double
        Public Bridge As Integer
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
        Public LandUse As String
    End Structure

    ''' <summary>
    ''' 3D reflector record with coordinate arrays and two Super_Grid_Triangle fields, Dreieck1 and
    ''' Dreieck2.
    ''' </summary>
    Public Structure Reflector3DO
        Public UID As String
        Public ID As String
        Public Name As String
        Public LayerName As String
        Public StpZahl As Integer
        Public RL_TOP As Double
        Public RL_DOWN As Double
        Public AS_BUILDUNG As Boolean
        Public Is_Abs As Boolean
        Public x1() As Double
        Public y1() As Double
        Public z() As Double
        Public zAbs() As Double
        Public zRel() As Double
        Public zMaxHoheAbs As Double
        Public zMinHoheAbs As Double
        Public Dreieck1 As Super_Grid_Triangle
        Public Dreieck2 As Super_Grid_Triangle
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Road record storing separate coordinate arrays for the middle (x1M/y1M), left (x1L/y1L) and
    ''' right (x1R/y1R) lines.
    ''' </summary>
    Public Structure RoadK
        Public IDGanzeObj As String
        Public No As Integer
        Public StpZahl As Integer
        Public LayerName As String
        Public Group As String
        Public UID As String
        Public shpUID As Integer
        Public Nr_Komment As String
        Public Komment As String
        Public x1M() As Double
        Public y1M() As Double
        Public x1L() As Double
        Public y1L() As Double
        Public x1R() As Double
        Public y1R() As Double
        Public zAbs() As Double
        Public zRel() As Double
        Public Is_Abs As Boolean
        Public l2D() As Double
        Public IsSteig As Boolean
        Public Bridge() As Integer
        Public UnderCrown() As Integer
        Public StrBreite As Double
        Public LmEDay As Double
        Public LmEEvening As Double
        Public LmENight As Double
        Public DREFL As Double
        Public SR As Double
        Public LmEReferenz As Double
        Public NormD As Double
        Public NormE As Double
        Public NormN As Double
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Screen record. CrownRect is a two-dimensional array, and the absorption arrays are kept
    ''' separately for the left and right sides.
    ''' </summary>
    Public Structure ScreenO
        Public UID As String
        Public LayerName As String
        Public No As Integer
        Public StpZahl As Integer
        Public Komment As String
        Public Eigenschaft As String
        Public Steig As Boolean
        Public Is_Abs As Boolean
        Public IsSteig As Boolean
        Public x1() As Double
        Public y1() As Double
        Public zoAbs() As Double
        Public IDHohe As Boolean
        Public StpPos As Integer
        Public Bridge As Integer
        Public Gekoppelt As Integer
        Public l2D As Double
        Public RL_L As Double
        Public RL_R As Double
        Public Absorption_L() As Double
        Public Absorption_R() As Double
        Public CrownType As Integer
        Public CrownVert As Double
        Public CrownHor As Double
        Public CrownRect(,) As Double
        Public Picture As String
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Setup values grouped for the GLK processing, including a Path string.
    ''' </summary>
    Public Structure Setup_GLK
        Public Addition As Double
        Public EinIP As Boolean
        Public MindLFassade As Double
        Public AbstVonFassade As Double
        Public StockJa As Boolean
        Public BalkenB As Double
        Public DeltaIP As Double
        Public DeltaHStock As Double
        Public HEGStock As Double
        Public RundenAb As Double
        Public Runden As Boolean
        Public Path As String
    End Structure

    ''' <summary>
    ''' X range of one strip, from XMin to XMax.
    ''' </summary>
    Public Structure StreifenGrenzeO
        Public XMin As Double
        Public XMax As Double
    End Structure

    ''' <summary>
    ''' Vertical area source record with separate lower (zu*) and upper (zo*) height arrays in both
    ''' relative and absolute form.
    ''' </summary>
    Public Structure VAreaO
        Public IDGanzeObj As String
        Public No As Integer
        Public Nr_Komment As String
        Public Komment As String
        Public LayerName As String
        Public Group As String
        Public UID As String
        Public shpUID As Integer
        Public x1() As Double
        Public y1() As Double
        Public zuRel() As Double
        Public zuAbs() As Double
        Public zoRel() As Double
        Public zoAbs() As Double
        Public Is_Abs As Boolean
        Public Bridge As Integer
        Public LwDay As Double
        Public LwEvening As Double
        Public LwNight As Double
        Public SR As Double
        Public OktavReferenz() As Double
        Public NormD As Double
        Public NormE As Double
        Public NormN As Double
        Public EMITYPE As Integer
        Public KT As Double
        Public KI As Double
        Public KO_W As Double
        Public Kante As Integer
        Public USE_TE As Boolean
        Public TE_D As Double
        Public TE_E As Double
        Public TE_N As Double
        Public TEdB_D As Double
        Public TEdB_E As Double
        Public TEdB_N As Double
        Public RZZuschlag As Double
        Public VorGebaude As Boolean
        Public USE_POINT_Z As Boolean
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Grid line record with coordinate arrays, a length value and one relative/absolute height
    ''' pair.
    ''' </summary>
    Public Structure VGridO
        Public UID As String
        Public LayerName As String
        Public ID As Integer
        Public NAME As String
        Public z1Rel As Double
        Public z1Abs As Double
        Public Is_Abs As Boolean
        Public StpZahl As Integer
        Public x1() As Double
        Public y1() As Double
        Public Laenge As Double
        Public Status As Integer
        Public Values_3D As String
    End Structure

    ''' <summary>
    ''' Water area outline stored as coordinate arrays.
    ''' </summary>
    Public Structure WaterO
        Public UID As String
        Public LayerName As String
        Public No As Integer
        Public Komment As String
        Public StpZahl As Integer
        Public x1() As Double
        Public y1() As Double
        Public Status As Integer
        Public Values_3D As String
    End Structure

End Class
