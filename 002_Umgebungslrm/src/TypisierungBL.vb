Public Structure GebLKpMax
    'Index für den maximalen Schalldruckpegel und ID für die entsprechende Fassade.
    'Wird Richtungsabhängig(Nord,Süd, ...) abgespeichert, um Häuser zu typisieren.
    Dim ID As Integer
    Dim Pegel As Single
End Structure
Public Structure GebLKHelp
    'Datenstruktur für die Typisierung von Gebäuden
    'Die Richtungswerte, definieren die Richtung der FassadenAnstrahlung der Schallwellen.
    'GebLKpMax(,,0) -> Nord
    'GebLKpMax(,,1) -> West
    'GebLKpMax(,,2) -> Süd
    'GebLKpMax(,,3) -> Ost
    'GebLKpMax(,,4) -> NordWest
    'GebLKpMax(,,5) -> SüdWest
    'GebLKpMax(,,6) -> SüdOst
    'GebLKpMax(,,7) -> NordOst
    Dim Name As String 'Gebäudename
    Dim AnzFassaden As Integer 'Anzahl der Fassaden des Gebäudes
    Dim AnzStockwerke As Integer 'Anzahl der akustischen Stockwerke
    ''' <summary>
    ''' Nothing until sized with ReDim; copying a GebLKHelp copies only the array reference, so both
    ''' copies share one array.
    ''' </summary>
    Dim MaxP_Index(,,) As GebLKpMax
End Structure
