' Groups outline objects into fourteen public lists, one per category. The constructor creates all
' of them empty, so callers can add to any category without a null check. The lists are plain
' public fields, so callers can also replace them.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Public Class UmrissObjektVerwaltung

  ''' <summary>
  ''' Each list holds UmrissObjekt instances of one category; the class sets no rule on what goes
  ''' into which list.
  ''' </summary>
  Public Gebäude As List(Of UmrissObjekt)
  Public Höhenlinie As List(Of UmrissObjekt)
  Public Bewuchs As List(Of UmrissObjekt)
  Public Schallschirm As List(Of UmrissObjekt)
  Public Böschungskante As List(Of UmrissObjekt)
  Public Brücke As List(Of UmrissObjekt)
  Public Berechnungsgebiet As List(Of UmrissObjekt)
  Public Bodeneigenschaften As List(Of UmrissObjekt)
  Public Gebietsausweisung As List(Of UmrissObjekt)
  Public Geländeeinschnitt As List(Of UmrissObjekt)
  Public Kreuzung As List(Of UmrissObjekt)
  Public Linienquelle As List(Of UmrissObjekt)
  Public SenkrechteFq As List(Of UmrissObjekt)
  Public WaagerechteFQ As List(Of UmrissObjekt)

  Public Sub New()
    Gebäude = New List(Of UmrissObjekt)
    Höhenlinie = New List(Of UmrissObjekt)
    Bewuchs = New List(Of UmrissObjekt)
    Schallschirm = New List(Of UmrissObjekt)
    Böschungskante = New List(Of UmrissObjekt)
    Brücke = New List(Of UmrissObjekt)
    Berechnungsgebiet = New List(Of UmrissObjekt)
    Bodeneigenschaften = New List(Of UmrissObjekt)
    Gebietsausweisung = New List(Of UmrissObjekt)
    Geländeeinschnitt = New List(Of UmrissObjekt)
    Kreuzung = New List(Of UmrissObjekt)
    Linienquelle = New List(Of UmrissObjekt)
    SenkrechteFq = New List(Of UmrissObjekt)
    WaagerechteFQ = New List(Of UmrissObjekt)
  End Sub
End Class
