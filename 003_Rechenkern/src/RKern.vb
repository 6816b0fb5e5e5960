Imports System.Runtime.InteropServices.ComTypes
Imports System.Xml

<ComClass(RKern.ClassId, RKern.InterfaceId, RKern.EventsId)>
Partial Public Class RKern
    Inherits Geometrie

    ''' <summary>
    ''' Offset drawn once in the constructor: 0.0 for a licensed run, otherwise 0.5 to 4.5 in steps
    ''' of 0.5. Is_DemoMode reads its zero or non-zero state.
    ''' </summary>
    Protected Friend DemoDelta As Double
    ''' <summary>
    ''' Staging lists fill object by object during input. HelpHindernisKList is copied into the
    ''' Kanten array by InitHindernisK and then emptied. Other lists may be consumed the same way
    ''' elsewhere.
    ''' </summary>
    Friend HelpBridgeList As New List(Of BridgeO)
    ''' <summary>
    ''' Receivers are staged by string key, so two receivers with the same key cannot both be held
    ''' here.
    ''' </summary>
    Friend HelpReceiverList As New Dictionary(Of String, ReceiverO)
    Public HelpPqList As New List(Of PointO)
    Public HelpLqList As New List(Of LineO)
    Public HelpFqList As New List(Of HAreaO)
    Public HelpParkList As New List(Of HAreaO)
    Public HelpSFqList As New List(Of VAreaO)
    Public HelpRoadList As New List(Of RoadK)
    Public HelpRailList As New List(Of RailO)
    Public HelpHindernisKList As New List(Of HindernisK)
    Public HelpBuildingList As New List(Of BuildingO)
    Public HelpScreenList As New List(Of ScreenO)
    Public HelpReflector3DList As New List(Of Reflector3DO)
    Public HelpFoliageList As New List(Of FoliageO)
    Public HelpVgridList As New List(Of VGridO)
    ''' <summary>
    ''' Private staging lists mirror the public ones above and are only reachable from inside RKern
    ''' and its partial parts.
    ''' </summary>
    Private HelpLandUseList As New List(Of LandUseO)
    Private HelpCalcList As New List(Of CalcAreaO)
    Private HelpGroundList As New List(Of GroundO)
    Private HelpWaterList As New List(Of WaterO)
    Private HelpCrossingObject As New List(Of CrossingO)

    ''' <summary>
    ''' Backing field filled exactly once, in the constructor, so every RKern instance carries a
    ''' distinct identifier for its whole life.
    ''' </summary>
    Private _CreationID As String
    Public ReadOnly Property CreationID As String
        Get
            Return _CreationID
        End Get
    End Property

    ''' <summary>
    ''' Sets up licence state and the demo offset. Only whether Lic_Path is Nothing matters: its
    ''' text is never passed on. With Nothing, V stays Nothing and reading V.Company throws. The
    ''' empty Catch absorbs that, so test stays False, DemoDelta becomes 0.0, the customer name
    ''' stays Nothing and Fehlermeldung_Lic keeps its initial "".
    ''' </summary>
    Public Sub New(Optional ByVal Lic_Path As String = Nothing)
        ' Guid.NewGuid gives a new random value per construction, so two kernels created in the
        ' same process still get different CreationIDs.
        _CreationID = Guid.NewGuid.ToString()
        Dim test As Boolean
        Dim V As Modul_Validation = Nothing

        ' Any exception from building or reading the validation object ends the block early with
        ' test still False. A failed check therefore yields non-demo values rather than a thrown
        ' constructor.
        Try
            If Not IsNothing(Lic_Path) Then
                V = New Modul_Validation("/LANDALIO")
            End If
            ' Company and Fehlermeldung are copied before the demo check, so a demo licence still
            ' records its error text even though the name is then overwritten with "DEMO".
            _KundenName_aus_Lizenz = V.Company
            Fehlermeldung_Lic = V.Fehlermeldung
            If V.IS_Demo_Version Then
                test = True
                _KundenName_aus_Lizenz = "DEMO"
            Else
                test = False
            End If
        Catch ex As Exception
        End Try

        ' A new Random is seeded per instance, so separate kernels in demo mode can get different
        ' offsets.
        Dim rand As New Random

        If test Then
            ' Random.Next(1, 10) returns 1 to 9 (the upper bound is exclusive). For example, 3
            ' gives DemoDelta = 1.5, and the largest possible value is 9 * 0.5 = 4.5. Because the
            ' result is never 0, demo mode is always detectable through Is_DemoMode.
            DemoDelta = rand.Next(1, 10) * 0.5
        Else
            DemoDelta = 0.0
        End If

    End Sub

    ''' <summary>
    ''' Derived solely from DemoDelta: any non-zero value reports demo mode. Code that changes
    ''' DemoDelta later (it is Protected Friend) also changes this answer.
    ''' </summary>
    Public ReadOnly Property Is_DemoMode As Boolean
        Get
            If DemoDelta = 0.0 Then
                Return False
            Else
                Return True
            End If
        End Get
    End Property


    ''' <summary>
    ''' Stays "" unless a validation object was created and read successfully in the constructor.
    ''' </summary>
    Public Fehlermeldung_Lic As String = ""
    Dim _KundenName_aus_Lizenz As String
    Public ReadOnly Property Get_Kunden_Name_aus_Lic As String
        Get
            Return _KundenName_aus_Lizenz
        End Get
    End Property

    ''' <summary>
    ''' These GUIDs feed the ComClass attribute on the class. Changing any of them gives the class a
    ''' different COM identity for already registered clients.
    ''' </summary>
    Public Const ClassId As String = "4674A86D-3F9F-4b79-AEC6-A43BE467C47F"
    Public Const InterfaceId As String = "B310CD79-E53D-4204-BBD4-F6A6074FFAEC"
    Public Const EventsId As String = "B367BD0A-34DD-4e8e-912D-D6753BEDD5AA"

    ''' <summary>
    ''' Collects all input warnings. AddMessage appends one Info entry per rejected or suspect
    ''' element.
    ''' </summary>
    Public MessageList As New RKern_Messages

    Friend Testwriter As XmlWriter
    Public SuperGrid_rk As Super_Grid
    Friend Testflag As Integer


    ''' <summary>
    ''' Keeps an obstacle edge only when at least one endpoint lies inside the inclusive Source_IP
    ''' box and both endpoints fit into the model extent. Edges outside the box never reach
    ''' SetMIN_MAX, so they leave the model bounds untouched. Rejected edges produce no message
    ''' here, unlike SetGelTriObject.
    ''' </summary>
    <Obsolete()>
    Public Sub SetHindernisK(ByVal HKante As HindernisK)
        ' Each endpoint is tested against all four box limits. Or accepts an edge whose first
        ' endpoint, second endpoint, or both lie inside.
        Dim InBox As Boolean = (HKante.x1 >= Setup.Source_IP_MinX And HKante.x1 <= Setup.Source_IP_MaxX And HKante.y1 >= Setup.Source_IP_MinY And HKante.y1 <= Setup.Source_IP_MaxY) Or (HKante.x2 >= Setup.Source_IP_MinX And HKante.x2 <= Setup.Source_IP_MaxX And HKante.y2 >= Setup.Source_IP_MinY And HKante.y2 <= Setup.Source_IP_MaxY)
        ' 0 stands for outside the box. Since ErgebnisMax is copied from ErgebnisMin, the test
        ' below reduces to ErgebnisMin = 1, the success code of SetMIN_MAX.
        Dim ErgebnisMin As Integer = If(InBox, SetMIN_MAX(New Double() {HKante.x1, HKante.x2}, New Double() {HKante.y1, HKante.y2}), 0)
        Dim ErgebnisMax As Integer = ErgebnisMin

        If ErgebnisMin = 1 And ErgebnisMax = 1 Then
            'Damit ich den Emittionpkt gameint habe darf nur ein punkt innerhalb der box sein 
            If InBox Then
                HelpHindernisKList.Add(HKante)
            End If
        End If


    End Sub

    ''' <summary>
    ''' Single-point form of the bounds update. It returns -1 for a negative coordinate (bounds
    ''' untouched), -2 after undoing a widening that makes XGAusD or YGAusD exceed 40000.0, and 1
    ''' when the point is accepted.
    ''' </summary>
    Private Function SetMIN_MAX(ByVal _x As Double, ByVal _y As Double) As Integer
        If _x < 0.0 Or _y < 0.0 Then
            Return -1
        End If

        ' The old bounds are saved before widening so a rejected point can be rolled back exactly.
        Dim AltMinX As Double = Setup.ModelMinX
        Dim AltMinY As Double = Setup.ModelMinY
        Dim AltMaxX As Double = Setup.ModelMaxX
        Dim AltMaxY As Double = Setup.ModelMaxY

        Setup.ModelMinX = Math.Min(_x, Setup.ModelMinX)
        Setup.ModelMinY = Math.Min(_y, Setup.ModelMinY)
        Setup.ModelMaxX = Math.Max(_x, Setup.ModelMaxX)
        Setup.ModelMaxY = Math.Max(_y, Setup.ModelMaxY)
        ' Calc_GausD is rerun after every bounds change because the 40000.0 test reads XGAusD and
        ' YGAusD, which it recomputes. It runs again after a restore so those values match the
        ' restored bounds.
        Setup.Calc_GausD()

        If Setup.XGAusD > 40000.0 Or Setup.YGAusD > 40000.0 Then
            Setup.ModelMinX = AltMinX
            Setup.ModelMinY = AltMinY
            Setup.ModelMaxX = AltMaxX
            Setup.ModelMaxY = AltMaxY
            Setup.Calc_GausD()

            Return -2
        End If
        Return 1
    End Function

    ''' <summary>
    ''' Array form used by the edge setters. Points are folded into ModelMin/Max one at a time. The
    ''' first failing point rolls back every widening made during this call, not just its own.
    ''' Returns 1 (all accepted), -1 (a negative coordinate), -2 (extent limit) or -3 (length
    ''' mismatch). Empty arrays return 1 with no change.
    ''' </summary>
    Private Function SetMIN_MAX(ByVal _x As Double(), ByVal _y As Double()) As Integer
        'Fehlermeldung-ob es Koordinaten mit negativen Werten gibt
        'Fehler -2: vorhandene Koordination gibt eine größer abmaßung als 40km wieder
        Dim ErgebnisFlag As Integer = 0
        Dim AltMinX As Double
        Dim AltMinY As Double
        Dim AltMaxX As Double
        Dim AltMaxY As Double
        ' Mismatched x and y arrays are rejected before any bound is touched, so -3 never needs a
        ' rollback.
        If _x.Length <> _y.Length Then
            Return -3
        End If
        ' The saved values are the bounds as they stood before the first point, which is what lets
        ' one failure undo all earlier points of the same element.
        AltMinX = Setup.ModelMinX
        AltMinY = Setup.ModelMinY
        AltMaxX = Setup.ModelMaxX
        AltMaxY = Setup.ModelMaxY
        For i As Integer = 0 To _x.Length - 1
            ' A negative coordinate is first merged into the bounds and then undone in the same
            ' pass. For example, x = {5, -2} widens for 5, flags -1 on -2, restores the original
            ' bounds and returns -1.
            If _x(i) < 0.0 Or _y(i) < 0.0 Then
                ErgebnisFlag = -1
            End If
            Setup.ModelMinX = Math.Min(_x(i), Setup.ModelMinX)
            Setup.ModelMinY = Math.Min(_y(i), Setup.ModelMinY)
            Setup.ModelMaxX = Math.Max(_x(i), Setup.ModelMaxX)
            Setup.ModelMaxY = Math.Max(_y(i), Setup.ModelMaxY)
            Setup.Calc_GausD()
            ' -1 takes precedence over -2 when both apply to the same point. Points after the
            ' failing one are never examined.
            If Setup.XGAusD > 40000.0 Or Setup.YGAusD > 40000.0 Or ErgebnisFlag = -1 Then
                Setup.ModelMinX = AltMinX
                Setup.ModelMinY = AltMinY
                Setup.ModelMaxX = AltMaxX
                Setup.ModelMaxY = AltMaxY
                Setup.Calc_GausD()
                If ErgebnisFlag = -1 Then
                    Return ErgebnisFlag
                Else
                    Return -2
                End If
            End If
        Next
        ' Reached only when every point passed, leaving the bounds widened to cover the whole
        ' element.
        Return 1
    End Function

    ''' <summary>
    ''' Moves the staged edges into Kanten and records their number in KantenAbschZahl. Call it
    ''' after all edges have been added. Clearing the staging list afterwards means a second call
    ''' without new edges leaves an empty result.
    ''' </summary>
    Private Sub InitHindernisK()
        KantenAbschZahl = HelpHindernisKList.Count()
        If HelpHindernisKList.Count = 0 Then
            ' With no edges, Kanten still gets one slot (index 0, holding Nothing) while
            ' KantenAbschZahl is 0. Loops must bound themselves by KantenAbschZahl, not by
            ' Kanten.Length.
            ReDim Kanten(0)
        Else
            ReDim Kanten(KantenAbschZahl - 1)
            ' CopyTo needs a target of at least Count elements, which the ReDim to KantenAbschZahl
            ' - 1 provides.
            HelpHindernisKList.CopyTo(Kanten)
        End If
        HelpHindernisKList.Clear()
    End Sub
    ''' <summary>
    ''' Validates one obstacle edge, flags whether it slopes, and stages it in HelpHindernisKList.
    ''' Edges that fall outside the allowed extent are reported through AddMessage instead of being
    ''' staged.
    ''' </summary>
    Private Sub SetGelTriObject(ByVal B As HindernisK)
        ' Status -1 edges are dropped silently: they neither change bounds nor create a message.
        If B.Status = -1 Then Exit Sub
        ' Read before B is added, so GelTriZahl holds the number of edges already staged, not
        ' counting B.
        GelTriZahl = HelpHindernisKList.Count()
        ' Heights closer than 0.1 count as level. For example, z1Abs 10.00 and z2Abs 10.05 differ
        ' by 0.05, so Steig = False, while 10.0 and 10.2 give True.
        If Math.Abs(B.z1Abs - B.z2Abs) < 0.1 Then
            B.Steig = False
        Else
            B.Steig = True
        End If
        ' Steig is set before the extent check, so even a rejected edge leaves this call with its
        ' Steig flag updated.
        Dim ErgebnisMin As Integer = SetMIN_MAX(New Double() {B.x1, B.x2}, New Double() {B.y1, B.y2})
        Dim ErgebnisMax As Integer = ErgebnisMin
        If ErgebnisMin = 1 And ErgebnisMax = 1 Then
            HelpHindernisKList.Add(B)
        Else
            ' Failure codes from SetMIN_MAX are -1, -2 or -3, and each is passed unchanged to
            ' AddMessage. Success code 1 never gets here, so it is not misread as the height
            ' warning that 1 means in AddMessage.
            If ErgebnisMin > 0 Then
                AddMessage(ErgebnisMax, B.LayerName, B.UID)
            Else
                AddMessage(ErgebnisMin, B.LayerName, B.UID)

            End If

        End If
    End Sub


    ''' <summary>
    ''' Turns a numeric code into one English Info entry carrying the element's layer and UID. Note
    ''' that 1 means a height warning here, while SetMIN_MAX returns 1 for success.
    ''' </summary>
    Public Sub AddMessage(ByVal FehlerNr As Integer, ByVal LayerName As String, ByVal UID As String)
        '1   wrong or missing height (Z-Coordinates)
        '-1  element ignored (contains negativ coordinates)
        '-2  element ignored (would cause model dimension > 40km)
        '-3  element ignored (wrong coordinates)
        '-4  receiver ignored (Name already exists)

        Select Case FehlerNr
            Case 1
                MessageList.AddMessage(New RKern_Messages.Info("Wrong or missing height!", LayerName, UID))
            Case -1
                MessageList.AddMessage(New RKern_Messages.Info("Element ignored (contains negativ coordinates)", LayerName, UID))
            Case -2
                MessageList.AddMessage(New RKern_Messages.Info("Element ignored (would cause model dimension > 40km)", LayerName, UID))
            Case -3
                MessageList.AddMessage(New RKern_Messages.Info("Element ignored (wrong coordinates)", LayerName, UID))
            Case -4
                MessageList.AddMessage(New RKern_Messages.Info("Receiver ignored (Name already exists)", LayerName, UID))
            ' Codes outside 1 and -1 to -4 still produce an entry, with a generic text, so no
            ' reported element goes unlogged.
            Case Else
                MessageList.AddMessage(New RKern_Messages.Info("Element ignored (error)", LayerName, UID))
        End Select
    End Sub
    Public ExitCalculation As Boolean = False


    Friend BerechnungsZeit As Double
    Friend ProgressValue As Integer

    Public ErgTab As New EinzelPunktErg
    Friend Gesammt_Erg As New Gesammt_Erg_Class
    Friend ErgDateiEp As String
    Friend PathToGesammtTabelle As String


    Public Ground_xmin As Double
    Public Ground_xmax As Double
    Public Ground_ymin As Double
    Public Ground_ymax As Double
    Public Ground_gridw As Double
    Public Ground_col As Integer
    Public Ground_row As Integer

    Friend AmpelZuschlagDay As Double
    Friend AmpelZuschlagEvening As Double
    Friend AmpelZuschlagNight As Double


    Public Setup As RKern_Setup
    Friend SetupBNM As Setup_GLK


    Public GelEntityNo As Integer
    Public LastEntity As Integer
    ''' <summary>
    ''' Declared with upper bound 3, which gives four coordinates, indices 0 to 3.
    ''' </summary>
    Public F3Koord(3) As Geometrie.Coord


    Friend DGXY As Double
    Friend ModelAktFlag As Integer
    Friend ProgName As String
    Friend ProjDateiName As String
    Friend ProjNurDateiName As String

    Friend AnzGelelemente As Integer
    Public ReceiverAnzahl As Integer
    Public PQAnzahl As Integer
    Public LQAnzahl As Integer
    Public HAQAnzahl As Integer
    Public ParkQAnzahl As Integer
    Public VAQAnzahl As Integer
    ''' <summary>
    ''' Valid entries in Kanten, set by InitHindernisK. It can be 0 while Kanten still has one slot.
    ''' </summary>
    Public KantenAbschZahl As Integer
    ''' <summary>
    ''' Set by SetGelTriObject to the staged count before each add.
    ''' </summary>
    Public GelTriZahl As Integer
    Public InduAnzahl As Integer
    Public LanduseAnzahl As Integer
    Public BuildingAnzahl As Integer
    Public ScreenAnzahl As Integer = 0
    Public Reflector3DAnzahl As Integer
    Public BridgeAnzahl As Integer
    Public CalcAreaAnzahl As Integer
    Public CrossingAnzahl As Integer
    Public FoliageAnzahl As Integer
    Public GroundAnzahl As Integer
    Public WaterAnzahl As Integer
    Public VGRidAnzahl As Integer

    Friend KantenReflex(1) As Integer
    Public RoadAnzahl As Integer
    Public RailAnzahl As Integer

    Friend SBonus As Double
    Friend P11 As Geometrie.Coord
    Friend P22 As Geometrie.Coord
    Friend P33 As Geometrie.Coord

    Friend GGridDName As String
    Friend GArray(,) As Short


    ''' <summary>
    ''' Starts with two slots. InitHindernisK replaces it with an array sized to the staged edges.
    ''' </summary>
    Public Kanten(1) As HindernisK
    Public RailObject(1) As RailO
    Public RoadObject(1) As RoadK


    Public PolyAni As LineO


    ''' <summary>
    ''' Object arrays start with two slots. Their real contents and counts are tracked through the
    ''' matching Anzahl fields, not through their lengths.
    ''' </summary>
    Public ReceiverObject(1) As ReceiverO
    Public BridgeObject(1) As BridgeO
    Public LandUseObject(1) As LandUseO
    Public GroundObject(1) As GroundO
    Public WaterObject(1) As WaterO
    Public CalcAreaObject(1) As CalcAreaO
    Public BuildingObject(1) As BuildingO
    Public ScreenObject(1) As ScreenO
    Public Reflector3DObject(1) As Reflector3DO
    Public CrossingObject(1) As CrossingO
    Public FoliageObject(1) As FoliageO
    Public PointObject(1) As PointO
    Public LineObject(1) As LineO
    Public HAreaObject(1) As HAreaO
    Public ParkObject(1) As HAreaO
    Public VAreaObject(1) As VAreaO
    Public VGRidObject(1) As VGridO


    Public KantenEck() As KantenEckO
    Friend KlassenGrenze() As StreifenGrenzeO

    Friend QuellenSubPegel_D(1) As Double
    Friend QuellenSubPegel_N(1) As Double

    Friend QuellenSub(1) As QuellenO

    Friend QuellenSubOrigI_D(1) As Integer
    Friend QuellenSubOrigI_N(1) As Integer

    Friend ErgebnisPegelRLS_Day(1) As ErgebnisO
    Friend ErgebnisPegelRLS_Evening(1) As ErgebnisO
    Friend ErgebnisPegelRLS_Night(1) As ErgebnisO
    Friend ErgebnisPegelS03_Day(1) As ErgebnisO
    Friend ErgebnisPegelS03_Evening(1) As ErgebnisO
    Friend ErgebnisPegelS03_Night(1) As ErgebnisO

    Friend ErgebnisPegelIndu(1) As ErgebnisIndO

    Friend StreifenZahl As Integer
    Friend StreifenFeld(,) As Byte
    Friend KantenEckIndex() As Integer
    Friend StreifenBreite As Double


    Friend ProjStpFeld(1) As ProjStp
    Friend ProjStpFeldSm(1) As Double

    Friend Proj05StpFeld1(1) As ProjStp
    Friend Proj05StpFeld2(1) As ProjStp


    Friend AbarLoga As Double
    Friend AgrLoga As Double
    Friend CmetDayLoga As Double
    Friend CmetEveningLoga As Double
    Friend CmetNightLoga As Double
    Friend AdivLoga As Double
    Friend AtmLoga As Double


    Friend LwReLoga As Double
    ''' <summary>
    ''' Upper bound 8 gives nine elements, so these per-band arrays hold one value per index 0 to 8.
    ''' </summary>
    Friend LALogaInd_1Q_Okt_AlleAb_D(8) As Double '08022016
    Friend LALogaInd_1Q_Okt_AlleAb_E(8) As Double
    Friend LALogaInd_1Q_Okt_AlleAb_N(8) As Double
    Friend LALogaRail_14_1Q_Okt_AlleAb_D(8) As Double
    Friend LALogaRail_14_Okt_AlleAb_E(8) As Double
    Friend LALogaRail_14_1Q_Okt_AlleAb_N(8) As Double


    Friend LogaRInd_1Q_Okt_AlleAb_D(8) As Double '08022016
    Friend LogaRInd_1Q_Okt_AlleAb_E(8) As Double
    Friend LogaRInd_1Q_Okt_AlleAb_N(8) As Double
    Friend LogaRRail_14_1Q_Okt_AlleAb_D(8) As Double
    Friend LogaRRail_14_1Q_Okt_AlleAb_E(8) As Double
    Friend LogaRRail_14_1Q_Okt_AlleAb_N(8) As Double


    Friend LogaMRInd_1Q_Okt_AlleAb_D(8) As Double '08022016
    Friend LogaMRInd_1Q_Okt_AlleAb_E(8) As Double
    Friend LogaMRInd_1Q_Okt_AlleAb_N(8) As Double
    Friend LogaMRRail_14_1Q_Okt_AlleAb_D(8) As Double
    Friend LogaMRRail_14_1Q_Okt_AlleAb_E(8) As Double
    Friend LogaMRRail_14_1Q_Okt_AlleAb_N(8) As Double

    Friend LogaVerkehr_1Q_R_1Ab_D As Double
    Friend LogaVerkehr_1Q_R_1Ab_E As Double
    Friend LogaVerkehr_1Q_R_1Ab_N As Double


    Private LogaInd_AlleQ_D As Double
    Private LogaInd_AlleQ_E As Double
    Private LogaInd_AlleQ_N As Double
    Private LogaInd_AlleQ_DE As Double
    Private LogaInd_AlleQ_DEN As Double

    Private LogaRoad_AlleQ_D As Double
    Private LogaRoad_AlleQ_E As Double
    Private LogaRoad_AlleQ_N As Double
    Private LogaRoad_AlleQ_DE As Double
    Private LogaRoad_AlleQ_DEN As Double

    Private LogaRail_AlleQ_D As Double
    Private LogaRail_AlleQ_E As Double
    Private LogaRail_AlleQ_N As Double
    Private LogaRail_AlleQ_DE As Double
    Private LogaRail_AlleQ_DEN As Double

    Private LAbschnittGes As Double

    Private OktavReferenz(8) As Double

    ';**************************************************************
    ';* Felder zur Berechnung des Karten-Hauptlärms
    ';**************************************************************

    Private LsFreiLogaGes_D As Double '  konst.Beitrag
    Private LsFreiLogaGes_N As Double
    Private LAIsoLogaGesAlleRoadQD As Double  ' Pegelbeitrag allr Strassen-Quellen gesamt
    Private LAIsoLogaGesAlleRoadQE As Double ' ...  "  ...  "  Evening
    Private LAIsoLogaGesAlleRoadQN As Double  ' ...  "  ...  "  Night
    Private LAIsoLogaGesAlleRailQD As Double  ' Pegelbeitrag allr Schienen-Quellen gesamt
    Private LAIsoLogaGesAlleRailQE As Double  ' ...  "  ...  "  Evening
    Private LAIsoLogaGesAlleRailQN As Double  ' ...  "  ...  "  Night
    Private LogaS03(,) As Double ' Log .-Pegel der S03-Quellen
    Private LAIsoLogaGesAlleInduQD As Double
    Private LAIsoLogaGesAlleInduQE As Double
    Private LAIsoLogaGesAlleInduQN As Double
    '**************************************************************


    Private DzFeld(8) As Double
    Private DzRFeld(8) As Double
    Private DzBrFeld(8) As Double
    Private DzRef3DFeld(8) As Double
    Private DzBrRFeld(8) As Double
    Private AbarFeld(8) As Double
    Private AbarRFeld(8) As Double
    Private AgrFeld(8) As Double
    Private AgrRFeld(8) As Double
    Private DzUmLFeld(8) As Double
    Private DzUmRFeld(8) As Double
    Private DzUmR_LFeld(8) As Double
    Private DzUmR_RFeld(8) As Double
    Private AatmFeld(8) As Double
    Private AatmFeld_S03_14(8) As Double
    Private AatmRFeld_S03_14(8) As Double
    Private BewuchsFeld(8) As Double
    Private S03RDelta_14(8) As Double '08022016

    Private IP11Y As Double
    Private IP11X As Double

    Private IndRMax As Integer
    Private IndRMaxQuad As Integer
    Private MaxIDRLS As Integer
    Private MaxIDS03 As Integer
    Private MaxIDIndu As Integer
    Private MaxNoS03 As Integer
    Private MaxNoRLS As Integer
    Private MaxNoIndu As Integer
    ';IP11: ISO9613-Aufpunkt
    ';MaxIDS03:Variable nnimmt NearestNeighbour-Schritt auf
    ';MaxNoS03;then work vars for getting top three noise contributions
    ';MaxIDIndu: dito for Ind

    Private IP11hRel As Double
    Private IP11hAbs As Double
    Private Nlin As Integer

    Private vx1N(1) As Double
    Private vy1N(1) As Double
    Private vx2N(1) As Double
    Private vy2N(1) As Double
    Private vx3N(1) As Double
    Private vy3N(1) As Double
    Private vx4N(1) As Double
    Private vy4N(1) As Double


    Private SeitPunkteR(1) As Coord3D
    Private SeitPunkteL(1) As Coord3D
    Private SeitPunkte(1) As Coord3D
    Private SeitPIndexR As Integer
    Private SeitPIndexL As Integer
    Private SeitPIndex As Integer
    Private SeitPMax As Integer
    Private Stich As Double
    Private HohenProjektion As Boolean
    Private SAOS_Dat As Boolean
    Private ProjIndex As Integer
    Private sm2dl As Double
    Private sm3dl As Double
    Private Betay As Double
    Private CmetDay As Double
    Private CmetEvening As Double
    Private CmetNight As Double


    Private DIMw0 As Double
    Private KoGl10 As Double
    Private DsWert As Double
    Private Teil05Flag As Boolean
    Private VAreaZRel As Double
    Private VAreaZ As Double
    Private IPNr As Integer
    Private H_EVMax As Double
    Private Const BewSchw As Double = 20.0
    Private IntvonW As Double
    Private IntbisW As Double

    Private AbschKFeld(1) As Integer
    Private ReflexKFeld(1) As Integer
    Private SReflexKFeld(1) As Integer
    Private XAPES() As Double
    Private YAPES() As Double


    Private ReflexKIP As Integer
    Private SchirmHDiff As Double

    Private XDGZahl As Integer
    Private YDGZahl As Integer
    Private YDGZahlAlt As Integer

    ''' <summary>
    ''' Index range 0 to 8, matching the other nine-element per-band arrays so they can share one
    ''' loop index.
    ''' </summary>
    Private OktavF(8) As Double
    Private OktavL(8) As Double
    Private AlphaL(8) As Double
    Private AlphaL_S03_14(8) As Double
    Private NMPBSpek(8) As Double
    ''' <summary>
    ''' Upper bound 36 gives 37 entries for each time period.
    ''' </summary>
    Private WittC0Day(36) As Double
    Private WittC0Evening(36) As Double
    Private WittC0Night(36) As Double
    Private RWW36(,) As Double

    Private ReVIndQIPX(1) As Integer
    Private ReVIndQIPY(1) As Integer
    Private GValidFlag As Boolean
    Private fr0 As Double
    Private frn As Double
    Private SeitBeug As Boolean
    Private Krit05Fakt As Double
    Private StrasseEhohe As Double
    Private hmSchritt As Double
    Private AbstKantMin As Double
    Private SeitLine As Boolean
    Public RadPQ As Double
    Public RadIP As Double

    Private BewuAnzahl As Integer
    Private KantenStrahlIDDz(1) As Long
    Private KantenStrahlIDRef(1) As Long
    Private KantenStrahlIDRefM(1) As Long
    Private KantenStrahlIDProjRef(1) As Long


    Private KStrahlIDSeit(1) As Long
    Private StrahlIDDz As Long
    Private StrahlIDRef As Long
    Private StrahlIDMRef As Long
    Private StrahlIDProjRef As Long
    Private StrahlIDSeit As Long


    Private VoxelInt(,,) As Integer
    Private HindernisDB() As HinDZ
    Private HindernisDBSm() As Double

    Private DreieckX() As Double
    Private DreieckY() As Double
    Private Dreieck_X() As Double
    Private Dreieck_Y() As Double
    Private RastGebIntFeld(,) As Integer
    Private RastFeldB(,) As Byte
    Private ZUFlag As Integer
    Private Prozent As Double
    Private V0X As Double
    Private V0Y As Double
    Private V2X As Double
    Private V2Y As Double
    Private dxleft As Double
    Private dxright As Double
    Private dxrightO As Double
    Private dxleftO As Double
    Private dxrightU As Double
    Private dxleftU As Double
    Private XK As Double
    Private YK As Double

    Private V0_X As Double
    Private V0_Y As Double
    Private V1_X As Double
    Private V1_Y As Double
    Private V2_X As Double
    Private V2_Y As Double

    Private AnzhmStp As Integer
    Private AbFass As Double
    Private GSchrittW As Double

    Public GKartAufl As Double

    Private VertTeil As Integer
    Private VQMinLineScan As Double

    Public GridNoData As Integer

    Private SekRef As Boolean

    ''' <summary>
    ''' Upper bound 18 gives 19 entries per period, kept separately for day, evening and night.
    ''' </summary>
    Private DayF(18) As Double
    Private EveningF(18) As Double
    Private NightF(18) As Double

    Private Const PI2_c As Double = 0.018479956785822312


    Private lftIndex As Integer

    '-----------------------------------
    'Reference reflexion time variables
    '-----------------------------------
    Private RefTime_Traffic_D As Double
    Private RefTime_Traffic_E As Double
    Private RefTime_Traffic_N As Double

    Public RefTime_Indu_D As Double
    Public RefTime_Indu_E As Double
    Public RefTime_Indu_N As Double
    '--------------------------------------------
    'Gesamter Reflexionszeitbedarf in Sekunden
    '--------------------------------------------
    Private TimePenalty_D As Double
    Private TimePenalty_E As Double
    Private TimePenalty_N As Double


    'Event declarations
    Public Event Message As MessageEventHandler
    Public Event Progress As ProgressEventHandler
    Public Event FehlerMeldung As FehlerMeldungEventHandler
    Public Event BerechnungEnde As BerechnungEndeEventHandler

End Class
