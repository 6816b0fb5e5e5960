' Turns screens, foliage, vertical grids, land-use and calculation areas, ground and water areas,
' and crossings into validated model objects, and prepares the buffers and strip lists the
' calculation reads. Each Set method rejects objects with Status -1 or too few points, runs the
' extent check SetMIN_MAX, derives heights from terrain through GelandeHohe where needed, appends
' the object to a staging list, and registers its layer name. The matching Init method then copies
' the staging list into a fixed array, records the count, and clears the list, so all Set calls
' for a type must come before its Init call. Screens are also split into one HindernisK per
' segment with interpolated top heights. CreateCrownRect reads ScreenObject and so needs
' InitScreenObjects first. KantenInStreifen sorts edge end points into x strips and drops
' duplicates through a unit cell grid.
Option Explicit On
Option Strict On
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Partial Public Class RKern
#Region "IO-Coding"

    ''' <summary>
    ''' Splits a screen polyline into per-segment obstacles in HelpHindernisKList and stores the
    ''' screen itself in HelpScreenList. Heights are either per-point values, or a start and end
    ''' height interpolated linearly over the whole polyline length, taken as absolute or relative
    ''' to the terrain.
    ''' </summary>
    Public Sub SetScreenObject(ByVal S As ScreenO, ByVal Z1_Abs As Double, ByVal Z2_Abs As Double, _
        ByVal Z1_rel As Double, ByVal Z2_Rel As Double)

        ' Status -1 marks an object to skip without any message.
        If S.Status = -1 Then

            Exit Sub

        End If


        Dim zo As Double

        Dim Z1 As Double

        Dim Z2 As Double

        Dim z_Diff_Rel As Double

        Dim z_Diff_Abs As Double

        Dim l As Double

        Dim zAbsAkt As Double

        Dim max1 As Double

        Dim zoAbs As Double

        Dim ISall As Integer

        Dim StpZahl As Integer

        StpZahl = S.x1.Length

        ' Crown geometry is cleared here and filled later by CreateCrownRect, which writes rows 0
        ' to 5 of columns 0 and 1.
        ReDim S.CrownRect(6, 4)

        ' -1 means no bridge; PointOnBridge may set a bridge index below for relative screens.
        S.Bridge = -1

        StpZahl = S.x1.Length

        'Länge des Hindernisses bestimmen..

        ISall = S.x1.Length - 1

        ' A screen needs at least two points, that is one segment.
        If ISall <= 0 Then

            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (no line element)", S.LayerName, S.UID))

            Exit Sub

        End If

        ' -1 asks for absorption data; if none is attached, full reflection 1 is used instead.
        If S.RL_L = -1 And IsNothing(S.Absorption_L) Then

            MessageList.AddMessage(New RKern_Messages.Info("Wrong absorption -> RL_L=1 is used instead.", S.LayerName, S.UID))

            S.RL_L = 1.0#

        End If

        If S.RL_R = -1 And IsNothing(S.Absorption_R) Then

            MessageList.AddMessage(New RKern_Messages.Info("Wrong absorption -> RL_R=1 is used instead.", S.LayerName, S.UID))

            S.RL_R = 1.0#

        End If

        ' SetMIN_MAX returns a value below 1 on failure; that value is passed on as the message
        ' code.
        Dim i As Integer = SetMIN_MAX(S.x1, S.y1)

        If i < 1 Then

            AddMessage(i, S.LayerName, S.UID)

            Exit Sub

        End If

        Try

            ' Without per-point heights the array is created here with one slot per point and
            ' filled with the derived top heights in the segment loop.
            If S.USE_POINT_Z = False Then

                ReDim S.zoAbs(ISall)

            End If

            ' No is the index the screen will have in HelpScreenList and later in ScreenObject;
            ' each segment copies it to link back.
            S.No = HelpScreenList.Count

            S.StpZahl = StpZahl

            l = 0.0#

            max1 = 0.0#

            ' Total 2D length l is the denominator of the height interpolation below.
            For iAkt = 0 To ISall - 1

                max1 = Geometrie.Dist(S.x1(iAkt), S.y1(iAkt), S.x1(iAkt + 1), S.y1(iAkt + 1))

                l = l + max1

            Next

            If S.USE_POINT_Z = True Then

                S.Is_Abs = True

                'Absolute Höhen

                zoAbs = S.zoAbs(0)

                For iAkt = 1 To ISall

                    ' IsSteig turns True as soon as any point height differs from the first; it is
                    ' never reset to False here.
                    If S.zoAbs(iAkt) <> zoAbs Then S.IsSteig = True : Exit For

                Next

            Else

                'Absolute oder relative Angabe

                Z1 = Z1_Abs

                ' A positive start height selects absolute mode; otherwise S.Is_Abs keeps whatever
                ' it already held.
                If Z1 > 0.0# Then S.Is_Abs = True

                Z2 = Z2_Abs

                z_Diff_Rel = Z1_rel

                ' The relative start height comes from Z1_rel and the relative end height from
                ' Z2_Rel.
                z_Diff_Abs = Z2_Rel

                ' A zero end height means a constant height along the whole screen.
                If S.Is_Abs = True Then

                    'Falls absolute Angabe

                    If Z2 = 0 Then Z2 = Z1

                Else

                    ' In relative mode a zero end height likewise repeats the start height.
                    If z_Diff_Abs = 0 Then z_Diff_Abs = z_Diff_Rel

                End If

            End If

            ' zAbsAkt is the distance already walked along the polyline; it drives the
            ' interpolation at each segment start and end.
            zAbsAkt = 0.0#

            ' Segment i runs from point i to point i+1, so ISall segments come from ISall+1
            ' points.
            For i = 0 To ISall - 1

                Dim h As New HindernisK

                h.Komment = S.Komment

                h.UID = S.UID

                h.LayerName = S.LayerName

                h.No = S.No

                h.StpZahl = StpZahl

                h.StpPos = i

                ' Bridge lookup is done only for relative screens, which stand on the ground or
                ' bridge height; the end point is tried only if the start point is not on a
                ' bridge.
                If S.Is_Abs = False Then

                    PointOnBridge(-1, S.x1(i), S.y1(i), S.Bridge)

                    If S.Bridge < 0 Then

                        PointOnBridge(-1, S.x1(i + 1), S.y1(i + 1), S.Bridge)

                    End If

                End If

                h.Bridge = S.Bridge

                h.x1 = S.x1(i)

                h.y1 = S.y1(i)

                h.x2 = S.x1(i + 1)

                h.y2 = S.y1(i + 1)

                h.l2D = Geometrie.Dist(h.x1, h.y1, h.x2, h.y2)

                ' Art 8 marks a two-ended edge; KantenInStreifen enters both of its end points.
                h.Art = 8

                ' A reflection value of 0 is replaced by 1, and the result is written back to the
                ' screen so all segments and the screen agree.
                If S.RL_L = 0 Then

                    h.RL_L = 1

                Else

                    h.RL_L = S.RL_L

                End If

                If S.RL_R = 0 Then

                    h.RL_R = 1

                Else

                    h.RL_R = S.RL_R

                End If

                S.RL_L = h.RL_L

                S.RL_R = h.RL_R

                'Künstliches Hindernis

                h.Is_Abs = S.Is_Abs

                ' Terrain height at the segment start; the bottom edge takes it only on a bridge,
                ' otherwise the bottom stays 0.
                GelandeHohe(S.Is_Abs, h.x1, h.y1, h.Bridge, zo)

                h.z1Abs_Boden = zo

                If h.Bridge > -1 Then

                    h.z1Abs_unten = zo

                Else

                    h.z1Abs_unten = 0.0#

                End If


                GelandeHohe(S.Is_Abs, h.x2, h.y2, h.Bridge, zo)

                h.z2Abs_Boden = zo

                If S.Is_Abs = True Then

                    If S.USE_POINT_Z = True Then

                        h.z1Abs = S.zoAbs(i)

                        h.z2Abs = S.zoAbs(i + 1)

                    Else

                        ' Example: Z1=10, Z2=14, l=40, first segment 10 long gives z1Abs=10 and
                        ' z2Abs=11; the next segment starts at 11.
                        h.z1Abs = Z1 + ((Z2 - Z1) / l * zAbsAkt)

                        zAbsAkt = zAbsAkt + h.l2D

                        h.z2Abs = Z1 + ((Z2 - Z1) / l * zAbsAkt)

                        S.zoAbs(i) = h.z1Abs

                        S.zoAbs(i + 1) = h.z2Abs


                    End If

                Else

                    ' Example: relative 3 to 5, l=20, segment 5 long on terrain 100 to 101 gives
                    ' z1Abs=103 and z2Abs=101+3.5=104.5.
                    Z1 = z_Diff_Rel + ((z_Diff_Abs - z_Diff_Rel) / l * zAbsAkt)

                    zAbsAkt = zAbsAkt + h.l2D

                    Z2 = z_Diff_Rel + ((z_Diff_Abs - z_Diff_Rel) / l * zAbsAkt)

                    h.z1Abs = Z1 + h.z1Abs_Boden

                    h.z2Abs = Z2 + h.z2Abs_Boden

                    S.zoAbs(i) = h.z1Abs

                    S.zoAbs(i + 1) = h.z2Abs


                End If

                ' A zero end height falls back to the start height.
                If h.z2Abs = 0.0# Then h.z2Abs = h.z1Abs

                ' Ends differing by less than 0.1 count as level.
                If Math.Abs(h.z1Abs - h.z2Abs) < 0.1 Then

                    h.Steig = False

                Else

                    h.Steig = True

                End If

                ' With a crown type, the crown itself carries the geometry; without one, a
                ' positive CrownVert lowers the bottom edge to the top height minus CrownVert.
                If S.CrownType > 0 Then

                    h.Crown = True

                Else

                    If S.CrownVert > 0 Then

                        h.z1Abs_unten = S.zoAbs(i) - S.CrownVert

                    End If

                End If

                HelpHindernisKList.Add(h)

                If MessageList.LayerNameList.ContainsKey(h.LayerName) = False Then

                    MessageList.LayerNameList.Add(h.LayerName, "Screen; " + h.LayerName)

                End If

            Next

            ' The screen is stored only after all of its segments; ScreenAnzahl counts up here and
            ' is recomputed by InitScreenObjects.
            HelpScreenList.Add(S)

            ScreenAnzahl = ScreenAnzahl + 1

        Catch ex As Exception

            ' If an exception occurs mid-loop, the segments already added remain in
            ' HelpHindernisKList, but the screen is not added.
            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Shift Buildings to an array.
    ''' </summary>
    Public Sub InitBuildingObjects()

        ' Moves staged buildings into BuildingObject and records their count.
        BuildingAnzahl = HelpBuildingList.Count

        MessageList.ElementCountList.Add("Building", BuildingAnzahl)

        If HelpBuildingList.Count = 0 Then

            ' With no buildings the array still gets two default slots, so it is never Nothing
            ' while BuildingAnzahl stays 0.
            ReDim BuildingObject(1)

        Else

            ReDim BuildingObject(BuildingAnzahl - 1)

            HelpBuildingList.CopyTo(BuildingObject)

        End If

        ' Clearing lets the staging list be filled again for the next run.
        HelpBuildingList.Clear()

    End Sub

    ''' <summary>
    ''' Moves staged screens into ScreenObject; ScreenAnzahl becomes the list count, replacing the
    ''' increments from SetScreenObject.
    ''' </summary>
    Public Sub InitScreenObjects()

        ScreenAnzahl = HelpScreenList.Count

        MessageList.ElementCountList.Add("Screen", ScreenAnzahl)

        If HelpScreenList.Count = 0 Then

            ReDim ScreenObject(1)

        Else

            ReDim ScreenObject(ScreenAnzahl - 1)

            HelpScreenList.CopyTo(ScreenObject)

        End If

        HelpScreenList.Clear()

    End Sub

    ''' <summary>
    ''' Fills CrownRect for each screen with a crown type, using a band of width CrownHor around
    ''' each segment from Geometrie.ThickLine.
    ''' </summary>
    Private Sub CreateCrownRect()

        For i As Integer = 0 To ScreenAnzahl - 1

            If ScreenObject(i).CrownType > 0 Then

                Dim rx2, ry2, lx2, ly2, rx1, ry1, lx1, ly1 As Double

                ' CrownRect holds one set of values per screen, so each segment overwrites it;
                ' after the loop it holds the last segment.
                For j As Integer = 0 To ScreenObject(i).StpZahl - 2

                    Geometrie.ThickLine(ScreenObject(i).x1(j), ScreenObject(i).y1(j), _
                            ScreenObject(i).x1(j + 1), ScreenObject(i).y1(j + 1), _
                            ScreenObject(i).CrownHor, lx1, rx1, ly1, ry1, lx2, rx2, ly2, ry2)

                    ScreenObject(i).CrownRect(0, 0) = ScreenObject(i).x1(j)

                    ScreenObject(i).CrownRect(0, 1) = ScreenObject(i).y1(j)

                    ScreenObject(i).CrownRect(1, 0) = ScreenObject(i).x1(j + 1)

                    ScreenObject(i).CrownRect(1, 1) = ScreenObject(i).y1(j + 1)

                    ' Type 1 fills rows 2 and 3 from the first ThickLine end, type 2 fills rows 4
                    ' and 5 from the second, and type 3 fills both.
                    Select Case ScreenObject(i).CrownType

                        Case 1

                            ScreenObject(i).CrownRect(2, 0) = ly1

                            ScreenObject(i).CrownRect(2, 1) = ry1

                            ScreenObject(i).CrownRect(3, 0) = lx1

                            ScreenObject(i).CrownRect(3, 1) = rx1

                        Case 2

                            ScreenObject(i).CrownRect(4, 0) = lx2

                            ScreenObject(i).CrownRect(4, 1) = rx2

                            ScreenObject(i).CrownRect(5, 0) = ly2

                            ScreenObject(i).CrownRect(5, 1) = ry2

                        Case 3

                            ScreenObject(i).CrownRect(2, 0) = ly1

                            ScreenObject(i).CrownRect(2, 1) = ry1

                            ScreenObject(i).CrownRect(3, 0) = lx1

                            ScreenObject(i).CrownRect(3, 1) = rx1

                            ScreenObject(i).CrownRect(4, 0) = lx2

                            ScreenObject(i).CrownRect(4, 1) = rx2

                            ScreenObject(i).CrownRect(5, 0) = ly2

                            ScreenObject(i).CrownRect(5, 1) = ry2

                    End Select


                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' Stores a foliage polygon with one height for the whole area, taken at its first point, and
    ''' builds successor point arrays.
    ''' </summary>
    Public Sub SetFoliageObject(ByVal f As FoliageO, ByRef z_Rel As Double)

        If f.Status = -1 Then

            Exit Sub

        End If

        Dim zo As Double

        Dim ISall As Integer

        Try

            f.StpZahl = f.x1.Length

            ISall = f.x1.Length - 1

            ' A polygon needs at least three points.
            If ISall < 2 Then

                MessageList.AddMessage(New RKern_Messages.Info("Element ignored (no polygon element)", f.LayerName, f.UID))

                Exit Sub

            End If

            Dim i As Integer = SetMIN_MAX(f.x1, f.y1)

            If i < 1 Then

                AddMessage(i, f.LayerName, f.UID)

                Exit Sub

            End If

            f.No = HelpFoliageList.Count

            ReDim f.x2(ISall)

            ReDim f.y2(ISall)

            ' Terrain height at the first point is the reference for converting between absolute
            ' and relative height.
            GelandeHohe(False, f.x1(0), f.y1(0), -1, zo)

            ' With per-point heights only the first value is used; otherwise z_Rel is added to the
            ' terrain.
            If f.USE_POINT_Z = True Then

                f.z1Abs = f.zAbs(0)

                f.z1Rel = f.z1Abs - zo

            Else

                f.z1Abs = zo + z_Rel

                f.z1Rel = z_Rel

            End If

            ' A relative height of zero or below is reported with code 1 and clamped to 0.
            If f.z1Rel <= 0 Then AddMessage(1, f.LayerName, f.UID) : f.z1Rel = 0

            f.Is_Abs = False

            ' x2(i) and y2(i) hold point i+1; the last slot is left at 0.
            For i = 0 To ISall - 1

                f.x2(i) = f.x1(i + 1)

                f.y2(i) = f.y1(i + 1)

            Next

            HelpFoliageList.Add(f)

            If MessageList.LayerNameList.ContainsKey(f.LayerName) = False Then

                MessageList.LayerNameList.Add(f.LayerName, "Foliage; " + f.LayerName)

            End If

        Catch ex As Exception

            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Moves staged foliage into FoliageObject and records the count.
    ''' </summary>
    Public Sub InitFoliage()

        FoliageAnzahl = HelpFoliageList.Count

        MessageList.ElementCountList.Add("Foliage", FoliageAnzahl)

        If HelpFoliageList.Count = 0 Then

            ReDim FoliageObject(1)

        Else

            ' The array gets FoliageAnzahl+1 slots, so the last one stays default after the copy.
            ReDim FoliageObject(FoliageAnzahl)

            HelpFoliageList.CopyTo(FoliageObject)

        End If

        HelpFoliageList.Clear()

    End Sub

    ''' <summary>
    ''' Stores a vertical grid defined by its first two points, with a height above the terrain at
    ''' the first point.
    ''' </summary>
    Public Sub SetVGridObject(ByVal f As VGridO, ByRef z_Rel As Double)

        If f.Status = -1 Then

            Exit Sub

        End If

        Dim zo As Double

        Dim ISall As Integer

        f.StpZahl = f.x1.Length

        ISall = f.x1.Length - 1

        ' At least two points are needed, because Laenge uses points 0 and 1.
        If ISall < 1 Then

            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (no polygon element)", f.LayerName, f.UID))

            Exit Sub

        End If

        Dim i As Integer = SetMIN_MAX(f.x1, f.y1)

        If i < 1 Then

            AddMessage(i, f.LayerName, f.UID)

            Exit Sub

        End If

        Try

            f.Laenge = Geometrie.Dist(f.x1(0), f.y1(0), f.x1(1), f.y1(1))

            GelandeHohe(False, f.x1(0), f.y1(0), -1, zo)

            f.z1Abs = zo + z_Rel

            f.z1Rel = z_Rel

            ' z1Abs already includes the terrain height, so the object is flagged absolute.
            f.Is_Abs = True

            HelpVgridList.Add(f)

        Catch ex As Exception

            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Moves staged grids into VGRidObject; as with foliage, the array has one slot more than the
    ''' list.
    ''' </summary>
    Public Sub InitVGrid()

        VGRidAnzahl = HelpVgridList.Count

        MessageList.ElementCountList.Add("VGrid", VGRidAnzahl)

        If HelpVgridList.Count = 0 Then

            ReDim VGRidObject(1)

        Else

            ReDim VGRidObject(VGRidAnzahl)

            HelpVgridList.CopyTo(VGRidObject)

        End If

        HelpVgridList.Clear()

    End Sub

    ''' <summary>
    ''' Stores a land-use polygon and fills its day and night values IRW_D and IRW_N from the Use
    ''' code.
    ''' </summary>
    Public Sub SetLandUseObject(ByVal L As LandUseO)

        If L.Status = -1 Then

            Exit Sub

        End If

        Dim ISall As Integer = L.x1.Length - 1

        L.StpZahl = L.x1.Length

        ' Fewer than two points rejects the area.
        If ISall <= 0 Then

            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (no polygon element)", L.LayerName, L.UID))

            Exit Sub

        End If

        ' With no code and no values, the defaults 55 and 40 apply.
        If L.Use = "" And L.IRW_D = 0.0# And L.IRW_N = 0.0# Then

            L.IRW_D = 55

            L.IRW_N = 40

        Else

            ' A known code overrides any given values; an unknown code, or an empty code with
            ' values given, keeps the values as supplied.
            If Not L.Use = "" Then

                Select Case L.Use

                    Case "WR"

                        L.IRW_D = 50

                        L.IRW_N = 35

                    Case "WA", "WS"

                        L.IRW_D = 55

                        L.IRW_N = 40

                    Case "GI"

                        L.IRW_D = 70

                        L.IRW_N = 70

                    Case "GE"

                        L.IRW_D = 65

                        L.IRW_N = 50

                    Case "MI", "MD", "MK"

                        L.IRW_D = 60

                        L.IRW_N = 45

                    Case "MU"

                        L.IRW_D = 63

                        L.IRW_N = 45

                End Select

            End If

        End If

        Try

            Dim i As Integer = SetMIN_MAX(L.x1, L.y1)

            If i < 1 Then

                AddMessage(i, L.LayerName, L.UID)

                Exit Sub

            End If

            L.No = HelpLandUseList.Count

            HelpLandUseList.Add(L)

            If MessageList.LayerNameList.ContainsKey(L.LayerName) = False Then

                MessageList.LayerNameList.Add(L.LayerName, "Landuse; " + L.LayerName)

            End If


        Catch ex As Exception

            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Moves staged land-use areas into LandUseObject and records the count.
    ''' </summary>
    Public Sub InitLandUseObjects()

        LanduseAnzahl = HelpLandUseList.Count

        MessageList.ElementCountList.Add("Landuse", LanduseAnzahl)

        If HelpLandUseList.Count = 0 Then

            ReDim LandUseObject(1)

        Else

            ReDim LandUseObject(LanduseAnzahl - 1)

            HelpLandUseList.CopyTo(LandUseObject)

        End If

        HelpLandUseList.Clear()

    End Sub

    ''' <summary>
    ''' Set calculation object.
    ''' </summary>
    Public Sub SetCalcObject(ByVal C As CalcAreaO)

        If C.Status = -1 Then

            Exit Sub

        End If

        Dim ISall As Integer = C.x1.Length - 1

        C.StpZahl = C.x1.Length

        Try

            ' A calculation area needs at least three points.
            If ISall < 2 Then

                MessageList.AddMessage(New RKern_Messages.Info("Element ignored (no polygon element)", C.LayerName, C.UID))

                Exit Sub

            End If

            Dim i As Integer = SetMIN_MAX(C.x1, C.y1)

            ' A failed extent check is only reported here; the area is still registered and added.
            If i < 1 Then

                AddMessage(i, C.LayerName, C.UID)

            End If

            If MessageList.LayerNameList.ContainsKey(C.LayerName) = False Then

                MessageList.LayerNameList.Add(C.LayerName, "CalcArea; " + C.LayerName)

            End If

            C.No = HelpCalcList.Count

            HelpCalcList.Add(C)

        Catch ex As Exception

            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Initialize calculation objects.
    ''' </summary>
    Public Sub InitCalcObjects()

        ' Moves staged calculation areas into CalcAreaObject and records the count.
        CalcAreaAnzahl = HelpCalcList.Count

        MessageList.ElementCountList.Add("CalcArea", CalcAreaAnzahl)

        If HelpCalcList.Count = 0 Then

            ReDim CalcAreaObject(1)

        Else

            ReDim CalcAreaObject(CalcAreaAnzahl - 1)

            HelpCalcList.CopyTo(CalcAreaObject)

        End If

        HelpCalcList.Clear()

    End Sub

    ''' <summary>
    ''' Stores a ground polygon; Status 2 instead turns it into a water object with the same
    ''' geometry.
    ''' </summary>
    Public Sub SetGroundObject(ByVal g As GroundO)

        If g.Status = -1 Then

            Exit Sub

        End If

        Dim ISall As Integer = g.x1.Length - 1

        ' StpZahl here is the point count minus one, unlike the other object types.
        g.StpZahl = g.x1.Length - 1

        If ISall < 2 Then

            MessageList.AddMessage(New RKern_Messages.Info("Element ignored (no a polygon element)", g.LayerName, g.UID))

            Exit Sub

        End If

        Dim i As Integer = SetMIN_MAX(g.x1, g.y1)

        If i < 1 Then

            AddMessage(i, g.LayerName, g.UID)

            Exit Sub

        End If

        Try

            g.No = HelpGroundList.Count

            ' The water object takes No from the ground list count, and the point arrays are
            ' assigned to it, not copied element by element.
            If g.Status = 2 Then

                Dim w As New WaterO

                w.Komment = g.Komment

                w.LayerName = g.LayerName

                w.No = g.No

                w.Status = g.Status

                w.StpZahl = g.StpZahl

                w.UID = g.UID

                w.Values_3D = g.Values_3D

                w.x1 = g.x1

                w.y1 = g.y1

                HelpWaterList.Add(w)

            Else

                HelpGroundList.Add(g)

            End If


            ' Water areas are registered under the Ground label as well.
            If MessageList.LayerNameList.ContainsKey(g.LayerName) = False Then

                MessageList.LayerNameList.Add(g.LayerName, "Ground; " + g.LayerName)

            End If

        Catch ex As Exception

            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Moves ground areas and water areas into their arrays; both counts come from these lists.
    ''' </summary>
    Public Sub InitGroundObjects()

        GroundAnzahl = HelpGroundList.Count

        MessageList.ElementCountList.Add("Ground", GroundAnzahl)

        If HelpGroundList.Count = 0 Then

            ReDim GroundObject(1)

        Else

            ReDim GroundObject(GroundAnzahl - 1)

            HelpGroundList.CopyTo(GroundObject)

        End If

        HelpGroundList.Clear()

        WaterAnzahl = HelpWaterList.Count

        MessageList.ElementCountList.Add("Water", WaterAnzahl)

        If HelpWaterList.Count = 0 Then

            ReDim WaterObject(1)

        Else

            ReDim WaterObject(WaterAnzahl - 1)

            HelpWaterList.CopyTo(WaterObject)

        End If

        HelpWaterList.Clear()


    End Sub

    ''' <summary>
    ''' Set crossing object.
    ''' </summary>
    Public Sub SetCrossingObject(ByVal a As CrossingO)

        ' Stores a crossing given by a single point, with its terrain height and a default
        ' OP_TIME.
        If a.Status = -1 Then

            Exit Sub

        End If

        Try

            Dim i As Integer = SetMIN_MAX(a.x1, a.y1)

            ' Only the result 1 from SetMIN_MAX is accepted; any other value is passed to
            ' AddMessage.
            If i = 1 Then

                Dim zo As Double

                GelandeHohe(False, a.x1, a.y1, -1, zo)

                a.Z1Gel = zo

                ' An OP_TIME of 0 is replaced by 7.
                If a.OP_TIME = 0 Then

                    a.OP_TIME = 7

                End If

                HelpCrossingObject.Add(a)

                If MessageList.LayerNameList.ContainsKey(a.LayerName) = False Then

                    MessageList.LayerNameList.Add(a.LayerName, "Crossing; " + a.LayerName)

                End If


            Else

                AddMessage(i, a.LayerName, a.UID)

            End If

        Catch ex As Exception

            MessageList.AddMessage(New RKern_Messages.Exception_Info(ex))

        End Try

    End Sub

    ''' <summary>
    ''' Initialize crossing objects.
    ''' </summary>
    Public Sub InitCrossingObjects()

        ' Moves staged crossings into CrossingObject and records the count.
        CrossingAnzahl = HelpCrossingObject.Count

        MessageList.ElementCountList.Add("Crossing", CrossingAnzahl)

        If HelpCrossingObject.Count = 0 Then

            ReDim CrossingObject(1)

        Else

            ReDim CrossingObject(CrossingAnzahl - 1)

            HelpCrossingObject.CopyTo(CrossingObject)

        End If

        HelpCrossingObject.Clear()

    End Sub
    ''' <summary>
    ''' Set corners in strips.
    ''' </summary>
#End Region

#Region "Limits of Models"
    ''' <summary>
    ''' Collects edge end points per x strip, from Kanten and, under SCHALL03_14, from water
    ''' corners, and copies them into KantenEck(i).
    ''' </summary>
    Private Sub KantenInStreifen()

        ' Arrays sized StreifenZahl give StreifenZahl+1 lists, indices 0 to StreifenZahl.
        Dim ekx(StreifenZahl) As List(Of Double)

        Dim eky(StreifenZahl) As List(Of Double)

        Dim j As Integer

        For i = 0 To ekx.Length - 1

            ekx(i) = New List(Of Double)

            eky(i) = New List(Of Double)

        Next

        'Zugehörigkeit von Hinernis- und Bahnpunkten zu Streifen bestimmen
        'Eintragen (nur, wenn Punkt innerhalb eines Streifens liegt!)

        If KantenAbschZahl > 0 Then

            With Me

                For Each h In Kanten

                    With h

                        Select Case .Art

                            Case 3

                                ' Only points with both coordinates positive are entered; Art 3
                                ' contributes its first point, Art 8 both ends.
                                If .x1 > 0 And .y1 > 0 Then

                                    If IstStreifenBelegt(.x1, .y1) = False Then

                                        ' Strip index is floor((x-ModelMinX)/StreifenBreite);
                                        ' example: ModelMinX=1000, width 50, x=1120 gives j=2.
                                        j = CInt(Int((.x1 - Setup.ModelMinX) / StreifenBreite))

                                        ekx(j).Add(.x1)

                                        eky(j).Add(.y1)

                                    End If

                                End If

                            Case 8

                                'Kante 1

                                If .x1 > 0 And .y1 > 0 Then

                                    If IstStreifenBelegt(.x1, .y1) = False Then

                                        j = CInt(Int((.x1 - Setup.ModelMinX) / StreifenBreite))

                                        ekx(j).Add(.x1)

                                        eky(j).Add(.y1)

                                    End If

                                End If

                                'Kante 2

                                If .x2 > 0 And .y2 > 0 Then

                                    If IstStreifenBelegt(.x2, .y2) = False Then

                                        j = CInt(Int((.x2 - Setup.ModelMinX) / StreifenBreite))

                                        ekx(j).Add(.x2)

                                        eky(j).Add(.y2)

                                    End If

                                End If

                        End Select

                    End With

                Next

            End With

        End If

        ' Water corners count as possible edge reflection points only under the SCHALL03_14
        ' railway setting.
        If WaterAnzahl > 0 And Setup.RegRail = RailRoad.SCHALL03_14 Then


            For l = 0 To WaterAnzahl - 1

                'Eintragspunkte von potentiellen Kantenreflexionspunkten hinzunehmen

                For k = 0 To WaterObject(l).StpZahl - 1

                    If WaterObject(l).x1(k) > 0 And WaterObject(l).y1(k) > 0 Then

                        ' IstStreifenBelegt drops a point whose unit cell already holds an earlier
                        ' point, across all sources.
                        If IstStreifenBelegt(WaterObject(l).x1(k), WaterObject(l).y1(k)) = False Then

                            j = CInt(Int((WaterObject(l).x1(k) - Setup.ModelMinX) / StreifenBreite))

                            ekx(j).Add(WaterObject(l).x1(k))

                            eky(j).Add(WaterObject(l).y1(k))

                        End If

                    End If

                Next

            Next

        End If

        ' Without edge objects, the collected lists, including any water points, are discarded.
        If KantenAbschZahl > 0 Then

            ReDim KantenReflex(KantenAbschZahl)

            With Me

                'Streifenweiser Durchlauf

                For i = 0 To StreifenZahl

                    'Kantenobjekt verteilen...

                    If KantenAbschZahl > 0 Then

                        ' KantenEck must already have StreifenZahl+1 entries; an empty strip gets
                        ' a single zero element.
                        If ekx(i).Count = 0 Then

                            ReDim KantenEck(i).KantenEckX(0)

                            ReDim KantenEck(i).KantenEckY(0)

                        Else

                            ReDim KantenEck(i).KantenEckX(ekx(i).Count - 1)

                            ReDim KantenEck(i).KantenEckY(ekx(i).Count - 1)

                            If ekx(i).Count > 0 Then

                                ekx(i).CopyTo(KantenEck(i).KantenEckX)

                                eky(i).CopyTo(KantenEck(i).KantenEckY)


                            End If

                        End If

                    End If


                Next

            End With

        End If

    End Sub

    ''' <summary>
    ''' Uses StreifenFeld as a 1-by-1 occupancy grid over the model: it marks the cell on first use
    ''' and returns False, and returns True afterwards.
    ''' </summary>
    Private Function IstStreifenBelegt(ByVal X As Double, ByVal y As Double) As Boolean

        'Ist Punkt im belegten Streifen vorhanden,

        'dann TRUE sonst FALSE -> und eintragen

        Dim i, j As Integer

        ' Cell indices are the floored offsets from the model minimum; example: x=1005.3 with
        ' ModelMinX=1000 gives i=5, so StreifenFeld must cover the whole model extent.
        i = CInt(Int(X - Setup.ModelMinX))

        j = CInt(Int(y - Setup.ModelMinY))

        If StreifenFeld(i, j) = 0 Then

            StreifenFeld(i, j) = 1

            IstStreifenBelegt = False

        Else

            IstStreifenBelegt = True

        End If

    End Function

    ''' <summary>
    ''' Set of params.
    ''' </summary>
    Public Sub ParaEinstellung()

        ' Preallocates the working arrays with fixed capacities and sets the calculation defaults.
        ReDim ProjStpFeld(10000)

        ReDim ProjStpFeldSm(10000)

        ReDim Proj05StpFeld1(10000)

        ReDim Proj05StpFeld2(10000)

        ReDim XAPES(1000)

        ReDim YAPES(1000)

        ReDim AbschKFeld(50000)

        ReDim ReflexKFeld(50000)

        ReDim QuellenSub(50000)

        ReDim QuellenSubOrigI_D(50000)

        ReDim QuellenSubOrigI_N(50000)

        ReDim QuellenSubPegel_D(50000)

        ReDim QuellenSubPegel_N(50000)

        'Initialisierungen

        ModelAktFlag = 0

        ' SeitPMax sets the size of the three SeitPunkte arrays allocated next.
        SeitPMax = 2000

        ReDim SeitPunkteR(SeitPMax), SeitPunkteL(SeitPMax), SeitPunkte(SeitPMax)

        Stich = 2.0#

        HohenProjektion = False

        ' The minimum edge distance follows BewSchw.
        AbstKantMin = BewSchw

        hmSchritt = 5.0#

        AbFass = 0.05

        SeitBeug = True

        Setup.ZOffset3D = 0.5

        Krit05Fakt = 0.5

        StrasseEhohe = 0.5

        StrahlIDDz = 1

        StrahlIDRef = 1

        StrahlIDMRef = 1

        StrahlIDSeit = 1

        Setup.GTeilAbstand = 10.0#

        GSchrittW = 5.0#

        GKartAufl = 5.0#

        AnzhmStp = 10

        VertTeil = 5

        VQMinLineScan = 1.0#

        GridNoData = -9999

        ' Bounds start inverted so any real coordinate replaces them in a min/max comparison;
        ' calling this after objects are set discards the collected extent.
        Setup.ModelMinX = Double.MaxValue

        Setup.ModelMinY = Double.MaxValue

        Setup.ModelMaxX = Double.MinValue

        Setup.ModelMaxY = Double.MinValue

        RadPQ = 2.0#

        RadIP = 1.0#

    End Sub
#End Region

End Class
