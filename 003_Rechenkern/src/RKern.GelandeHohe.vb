#Region "Imports"
Imports System
Imports System.Math
#End Region

Partial Public Class RKern


  ' ReSharper disable InconsistentNaming
  ' ReSharper disable NotAccessedField.Global
  ' ReSharper disable FieldCanBeMadeReadOnly.Global
  ' ReSharper disable MemberCanBePrivate.Global
  ' ReSharper disable ConvertToConstant.Global

#Region "Variablen Deklaration"

  '	Bridge-Measures
	'	Boundary-Polygons
  ' 1D Classification-Boundary
  '	Grid-NoData value
#End Region

#Region "Allgemeine Funktionen"

	Public Sub GelandeHohe(ByVal Is_Abs As Boolean, ByVal x1 As Double, ByVal y1 As Double, ByVal BridgeIndex As Integer, ByRef GelWert1 As Double)
    'Bestimmung der Geländehöhe abhängig vom ___Basisgelände:____

		GelWert1 = 0.0# '___Wenn Rechteck-Grid definiert-->Interpolation aus Grid____

		' With GelFlag 0 and no bridge, the height stays 0.
		If (Setup.GelFlag = 0) Then 'Geländehöhen aus Grid Interpolation

			If (BridgeIndex > -1) Then '___Bei Bridge und Absolute-Ausgabe-Option = Geländehöhe aus |Flagge=1|___

				If (Not Is_Abs) Then GelWert1 = BridgeObject(BridgeIndex).zAbs(0) 'Geländehöhe aus Bridge Beginn
				Exit Sub
			End If
		Else 'Geländehöhe aus Dateneingabe Finite Punktwolke
			GelWert1 = SuperGrid_rk.Get_Super_Z(x1, y1) '___Geländehöhe aus Grid-Interpolation
      ' NoData or -1 from the grid falls back to the global GOK.
      If ((GelWert1 = GridNoData) Or (GelWert1 = -1)) Then GelWert1 = Setup.GOK 'Wenn Grid-Interpolation NotANumber --> Geländehöhe = globale GOK
			If ((BridgeIndex > -1) AndAlso (Not Is_Abs)) Then GelWert1 = BridgeObject(BridgeIndex).zAbs(0)
		End If

	End Sub


  ''' <summary>
  ''' The loop runs 0 To StreifenZahl inclusive, so KantenEck and KlassenGrenze need StreifenZahl +
  ''' 1 entries.
  ''' </summary>
  Private Sub SortEckStreifen()
    ' Grenzpunkte der Streifen werden aufsteigend(nach Y) sortiert
    Dim i As Integer
    '*****************************************************************************************************************************
    ' Grenzpunkte der Streifen werden aufsteigend(nach Y) sortiert
    ' Array-Reference werden nach Schlüsselparameter ursprüngliches Array X sortiert Array.Sort(Y,X)
    '*****************************************************************************************************************************

    For i = 0 To StreifenZahl 'Sortierung der XY-Werte (X-intern,Y halbautom.) nach Y-Wert
      ' Sorting by Y also reorders the X array in step, so each X stays paired with its Y; both
      ' arrays must be the same length.
      Array.Sort(Of Double, Double)(KantenEck(i).KantenEckY, KantenEck(i).KantenEckX)
      KlassenGrenze(i).XMin = Setup.ModelMinX + (i * StreifenBreite)
      ' Each strip's XMax equals the next strip's XMin, so strips adjoin without gaps. With
      ' ModelMinX = 100 and StreifenBreite = 50, strip 2 spans 200 to 250.
      KlassenGrenze(i).XMax = (Setup.ModelMinX + StreifenBreite) + (i * StreifenBreite)
    Next i
  End Sub
#End Region

End Class
