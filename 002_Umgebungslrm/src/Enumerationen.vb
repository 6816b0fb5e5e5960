''' <summary>
''' Declares the shared enumerations used to pick options such as guideline, language, object kind,
''' rail, road and industry method, time period, layer format and undo kind. Six of the nine enums
''' give every member an explicit value, so those numbers stay fixed if members are reordered.
''' RailRoad, Road and Industry rely wholly or partly on implicit numbering from 0.
''' </summary>
Public Enum Guidline
    EU = 0
    Germany_TALärm = 1
    Germany_VDI = 2
End Enum
Public Enum Sprachen
    english = 0
    deutsch = 1
End Enum
Public Enum Objektarten
    ''' <summary>
    ''' Nicht_Zugewiesen is 0, which is the value an uninitialised Objektarten variable holds.
    ''' </summary>
    Nicht_Zugewiesen = 0
    Immissionspunkte = 1
    Punktquelle = 2
    Linienquelle = 3
    Flächenquelle = 4
    SenkrechteFlächenquelle = 5
    Strasse = 6
    Parkplatz = 7
    Schiene = 8
    Gebäude = 9
    Schallschirme = 10
    Höhenlinien = 11
    Bodeneigenschaften = 12
    Nutzung = 13
    Berechnungsgebiet = 14
    Bewuchs = 15
    Brücke = 16
    Böschung = 17
    Gelände = 18
    Ampel = 19
    Lärmkarte = 20
    AUSTAL_Pq = 21
    Isolinien = 22
    Hoehenpunkte = 23
    VGrid = 24
    Reflektor3D = 25
    Modul = 26
    Messpunkt = 27
    Schall_03_2012 = 28
End Enum
Public Enum RailRoad
    ''' <summary>
    ''' SCHALL03 is 0 and VBUSCH is 1 implicitly; SCHALL03_12 is pinned to 3, so no member has the
    ''' value 2.
    ''' </summary>
    SCHALL03
    VBUSCH
    SCHALL03_12 = 3
End Enum
Public Enum Road
    ''' <summary>
    ''' Members take implicit values 0 to 3 in declaration order, so inserting a member shifts the
    ''' numbers of those after it.
    ''' </summary>
    RLS90
    NMPB_Routes_96
    VBUS
    NMPB_Interim
End Enum
Public Enum Industry
    ''' <summary>
    ''' Implicit values run from 0 to 2 in declaration order.
    ''' </summary>
    ISO9613
    VDI2714
    EU_Interim
End Enum
Public Enum Times
    ''' <summary>
    ''' Empty is -1, below the real periods DAY 0 to NIGHT 2, so it never collides with a period
    ''' value.
    ''' </summary>
    Empty = -1
    DAY = 0
    EVENING = 1
    NIGHT = 2
End Enum
Public Enum TatukLayerTypes

    ''' <summary>
    ''' Unknown is 0, the default for an unassigned variable of this type, and the formats run from
    ''' 1 to 53 without gaps.
    ''' </summary>
    Unknown = 0
    LayerADF = 1
    LayerBIL = 2
    LayerBMP = 3
    LayerBT = 4
    LayerCADRG = 5
    LayerCSV = 6
    LayerDEM = 7
    LayerDGN = 8
    LayerDLG = 9
    LayerDTED = 10
    LayerDXF = 11
    LayerE00 = 12
    LayerECW = 13
    LayerFLT = 14
    LayerGDF = 15
    LayerGIF = 16
    LayerGML = 17
    LayerGPX = 18
    LayerGRD = 19
    LayerIMG = 20
    LayerJPG = 21
    LayerKML = 22
    LayerMIF = 23
    LayerMrSID = 24
    LayerPixel = 25
    LayerPixelStore = 26
    LayerPixelStoreAbstract2 = 27
    LayerPixelStoreAdo2 = 28
    LayerPixelStoreDbx2 = 29
    LayerPNG = 30
    LayerSDTS_RPE = 31
    LayerSDTS_TVP = 32
    LayerSHP = 33
    LayerSqlAbstract = 34
    LayerSqlAdo = 35
    LayerSqlDbx = 36
    LayerSqlEvents = 37
    LayerSqlGmAbstract = 38
    LayerSqlGmAdo = 39
    LayerSqlGmDbx = 40
    LayerSqlOgisAbstract = 41
    LayerSqlOgisAdo = 42
    LayerSqlOgisDbx = 43
    LayerSqlSdoAbstract = 44
    LayerSqlSdoOci = 45
    IXGIS_LayerTAB = 46
    LayerTIFF = 47
    LayerTiger = 48
    LayerVector = 49
    LayerVectorEvents = 50
    LayerVPF = 51
    LayerWMS = 52
    LayerDWG = 53

End Enum
Public Enum enmUndoArt
    clearShp = 0
    dBField = 1
    RestoreDeletedShps = 2
    dBFields = 3
    RestoreGeometry = 4
    dBFieldsOfShapes = 5
    dBFields_Geometrie = 6
    RestoreGeometries = 7
End Enum
