''' <summary>
''' Rechteckiger Ausschnitt (Ansichten, Gelände, Kacheln). Werttyp: eine Zuweisung kopiert ihn.
''' </summary>
Public Structure Extent_Struct
    Public XMin As Double
    Public YMin As Double
    Public XMax As Double
    Public YMax As Double

    ''' <summary>
    ''' Stores the four bounds exactly as given, without reordering or checking that the minimum
    ''' values are below the maximum values.
    ''' </summary>
    Public Sub Prepare(ByVal _xMin As Double, ByVal _yMin As Double, ByVal _xMax As Double, ByVal _yMax As Double)
        XMin = _xMin
        YMin = _yMin
        XMax = _xMax
        YMax = _yMax
    End Sub

    Public ReadOnly Property X_Lengt() As Double
        Get
            ' Width is XMax minus XMin; for example, 100 to 350 gives 250.
            Return XMax - XMin
        End Get
    End Property

    Public ReadOnly Property Y_Lengt() As Double
        Get
            Return YMax - YMin
        End Get
    End Property
End Structure
