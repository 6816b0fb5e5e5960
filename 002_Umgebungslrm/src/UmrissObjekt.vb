' Holds one outline object: its comment, height text, identifier, usage text, coordinate points
' and a row number. Points come from one of two text formats, parsed by addKoordinaten and
' addKoordinaten2. Any instance can serve as the comparer that orders objects by the numeric value
' of their height text.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Public Class UmrissObjekt
  Implements IComparer(Of UmrissObjekt)

  Private myKommentar As String
  Private myKoordinaten As List(Of PointD)
  Private myHöhe As String
  Private myKennung As Integer
  Private myRV_G_Nutz As String
  Private Koord As PointD ' In Gauss-Krüger-Koordinaten
  Public Zeile As Integer ' In Excel-Datenfenstern
  Public Sub New()
    myKoordinaten = New List(Of PointD)
  End Sub

  Public Function Compare(ByVal x As UmrissObjekt, ByVal y As UmrissObjekt) As Integer Implements System.Collections.Generic.IComparer(Of UmrissObjekt).Compare
    ' Val reads the leading number and gives 0 for text without one, so "12.5m" sorts as 12.5 and
    ' an empty height as 0; the order is ascending.
    If Val(x.myHöhe) > Val(y.myHöhe) Then
      Return 1

    ElseIf Val(x.myHöhe) < Val(y.myHöhe) Then
      Return -1

    Else
      Return 0
    End If
  End Function

  Public Property Kommentar() As String
    Get
      Kommentar = myKommentar
    End Get
    Set(ByVal Value As String)
      myKommentar = Value
    End Set
  End Property

  Public Property Höhe() As String
    Get
      Höhe = myHöhe
    End Get
    Set(ByVal Value As String)
      myHöhe = Value
    End Set
  End Property

  Public Property Kennung() As Integer
    Get
      Kennung = myKennung
    End Get
    Set(ByVal Value As Integer)
      myKennung = Value
    End Set
  End Property

  Public Property RV_G_Nutz() As String
    Get
      RV_G_Nutz = myRV_G_Nutz
    End Get
    Set(ByVal Value As String)
      myRV_G_Nutz = Value
    End Set
  End Property

  ''' <summary>
  ''' Returns the stored list itself, so points a caller adds go straight into this object.
  ''' </summary>
  Public ReadOnly Property GetKoordinaten() As List(Of PointD)
    Get
      GetKoordinaten = myKoordinaten
    End Get
  End Property

  ''' <summary>
  ''' Expects "x;y" pairs, each closed by "/", so "1;2/3;4/" yields two points. The segment after
  ''' the final "/" is never read, so a pair without a trailing slash is dropped. A pair lacking ";"
  ''' throws IndexOutOfRangeException.
  ''' </summary>
  Public Sub addKoordinaten(ByVal Koordinaten As String)
    Dim Trennzeichen As Char = "/"
    Dim KoordinatenFeld() As String = Koordinaten.Split(Trennzeichen)
    If KoordinatenFeld.GetUpperBound(0) > 0 Then
      For k As Integer = 0 To KoordinatenFeld.GetUpperBound(0) - 1
        Dim KoordinatenpaarFeld() As String
        Dim Koordinate As New PointD
        Dim Koordinatenpaar As String = KoordinatenFeld(k)
        Dim Trennzeichen2 As Char = ";"
        KoordinatenpaarFeld = Koordinatenpaar.Split(Trennzeichen2)
        Koordinate.X = Val(KoordinatenpaarFeld(0))
        Koordinate.Y = Val(KoordinatenpaarFeld(1))
        myKoordinaten.Add(Koordinate)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Expects space-separated "x,y" pairs after the ends are trimmed, e.g. "1,2 3,4". A lone pair is
  ''' ignored because at least two tokens are needed. Consecutive spaces give an empty token with no
  ''' second part, which throws IndexOutOfRangeException.
  ''' </summary>
  Public Sub addKoordinaten2(ByVal Koordinaten As String)
    Dim Trennzeichen As Char = " "
    Koordinaten = Trim(Koordinaten)
    Dim KoordinatenFeld() As String = Koordinaten.Split(Trennzeichen)
    If KoordinatenFeld.GetUpperBound(0) > 0 Then
      For k As Integer = 0 To KoordinatenFeld.GetUpperBound(0)
        Dim KoordinatenpaarFeld() As String
        Dim Koordinate As New PointD
        Dim Koordinatenpaar As String = KoordinatenFeld(k)
        Dim Trennzeichen2 As Char = ","
        KoordinatenpaarFeld = Koordinatenpaar.Split(Trennzeichen2)
        Koordinate.X = Val(KoordinatenpaarFeld(0))
        Koordinate.Y = Val(KoordinatenpaarFeld(1))
        myKoordinaten.Add(Koordinate)
      Next
    End If
  End Sub


End Class
