' Extends the Eyeshot triangle and mesh entities with an object type that is kept in a backing
' field and read back as an Objektarten value. It also adds a serializable record that carries an
' ID, type, UID and layer name. A parser turns a semicolon-separated display setting string into
' colours, radius, width, label and fit flags. The parser is used by constructing it with the
' string and then reading its public fields, where each _IS flag tells whether the matching value
' was given.
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Translators
Imports devDept.Graphics
Imports devDept.Eyeshot.Entities
Imports devDept.Geometry
Imports devDept.CommandLine
Imports System.Math
Imports Umgebungslärm.GlobaleTypen
Imports Umgebungslärm.Utilities
Imports Umgebungslärm.Calculate
Imports System.Drawing

Partial Public Class Draw

    ''' <summary>
    ''' Zusätzliche Daten zum Zeichnen/Punkten (Farben, Linienbreiten)
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class MyTriangle
        Inherits Triangle
        ''' <summary>
        ''' The getter routes the stored value through Integer, so it comes back as the enumeration
        ''' member with that numeric value.
        ''' </summary>
        Public Property ObjektTyp As Objektarten
            Get
                Dim I As Integer = _Typ
                Return I
            End Get
            Set(ByVal value As Objektarten)
                _Typ = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Zusätzliche Daten zum Zeichnen/Punkten und Prüfen (Auswerten der Flächen) 
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MyMesh
        Inherits Mesh
        Public ID As Integer = 0

        Private _Typ As String


        Sub New()

        End Sub

        ''' <summary>
        ''' Serialization constructor; all stored state is restored by the base Mesh constructor.
        ''' </summary>
        Public Sub New(info As System.Runtime.Serialization.SerializationInfo, ctxt As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, ctxt)

        End Sub

        ''' <summary>
        ''' Overriding with an empty body means the base class draws no edges for this mesh.
        ''' </summary>
        Protected Overrides Sub DrawEdges()

        End Sub
        ''' <summary>
        ''' _Typ is text here, so the setter stores the enum's number as a string and the getter
        ''' converts that text back to Integer, e.g. value 3 is kept as "3" and read back as 3.
        ''' </summary>
        Public Property ObjektTyp As Objektarten
            Get
                Dim I As Integer = _Typ
                Return I
            End Get
            Set(ByVal value As Objektarten)
                _Typ = value
            End Set
        End Property
    End Class

End Class

<System.Serializable()>
Structure CustomData
    Dim ID As Integer
    Dim Typ As Objektarten
    Dim UID As String
    ''' <summary>
    ''' Typ arrives as text and is converted to the enumeration, so it has to hold a number; UID and
    ''' LayerName stay Nothing here.
    ''' </summary>
    Public Sub New(ID As Integer, Typ As String)
        Me.ID = ID
        Me.Typ = Typ
    End Sub
    ''' <summary>
    ''' The dummy argument is not read; this overload fills only UID and LayerName and leaves ID at
    ''' 0.
    ''' </summary>
    Public Sub New(ByVal _uid As String, ByVal _LayerName As String, dummy As Integer)
        LayerName = _LayerName
        UID = _uid
    End Sub
    Public LayerName As String
End Structure

Class VALUES_3D_Interpreter
    ''' <summary>
    ''' Interpretiert z.B. POI-Layer (Values_3D) #RAD=...,LAB=IMAGE...,Data, Data;... um Werte für Drawlayer-PUnkte zu bekommen
    ''' </summary>
    ''' <param name="_values_3d"></param>
    Public Sub New(ByVal _values_3d As String)
        ' With no string, every flag stays False and every value keeps its default.
        If IsNothing(_values_3d) Then Exit Sub
        Dim SS As String = _values_3d

        Dim itmp(), itmp2(), itmp4() As String 'Name, Wert, Farbe 0-255,0-255,0-255
        Dim I As Integer
        itmp = SS.Split(";")


        _fit = False
        For I = 0 To itmp.Length - 1
            ' Only the first three characters, upper-cased, choose the key, so keys are
            ' case-insensitive and longer words such as COLOR also match; a later entry with the
            ' same key overrides an earlier one.
            Select Case Mid(itmp(I).ToUpper, 1, 3)
                Case "COL"
                    itmp2 = Split(itmp(I), "=")
                    If itmp2.Length > 1 Then
                        itmp4 = itmp2(1).Split(",")
                        ' Three parts are read as red, green and blue, with Val taking the leading
                        ' number of each, e.g. COL=255,0,0 gives pure red; any other count is
                        ' treated as a colour name.
                        If itmp4.Length = 3 Then
                            Try
                                _COLOR = Color.FromArgb(Val(itmp4(0)), Val(itmp4(1)), Val(itmp4(2)))
                            Catch ex As Exception
                                ' A component outside 0 to 255 makes FromArgb throw, so the entry
                                ' is skipped and does not set _IS_Color.
                                Continue For
                            End Try
                        Else
                            _COLOR = Color.FromName(itmp2(1))
                        End If
                        _IS_Color = True
                    End If
                Case "ROO"
                    itmp2 = Split(itmp(I), "=")
                    If itmp2.Length > 1 Then
                        ' This second colour accepts only a name, not RGB parts.
                        _COLOR2 = Color.FromName(itmp2(1))
                        _IS_Color2 = True
                    End If
                Case "RAD"
                    itmp2 = Split(itmp(I), "=")
                    If itmp2.Length > 1 Then
                        _Radius = Val(itmp2(1))
                        ' Radius is clamped to at least 1, e.g. RAD=0.5 becomes 1.
                        If _Radius < 1 Then _Radius = 1
                        _IS_Radius = True
                    End If
                Case "LAB"
                    itmp2 = Split(itmp(I), "=")
                    ' Needs exactly one '=', and the value is matched case-insensitively; an
                    ' unknown value sets no flag.
                    If itmp2.Length = 2 Then
                        Select Case itmp2(1).ToUpper
                            Case "IMAGE"
                                _IS_LABEL_IMAGE = True
                            Case "TEXT"
                                _IS_LABEL_TEXT = True
                            Case "NR"
                                _IS_LABEL_TEXT_NR = True
                        End Select
                    End If
                Case "WID"
                    itmp2 = Split(itmp(I), "=")
                    If itmp2.Length > 1 Then
                        _Width = Val(itmp2(1))
                        ' Width is clamped to at least 0.1, e.g. WID=0 becomes 0.1.
                        If _Width < 0.1 Then _Width = 0.1
                        _Is_Width = True
                    End If
                Case "FIT"
                    ' FIT is a bare flag and needs no value.
                    _fit = True
            End Select
        Next I

    End Sub
    ''' <summary>
    ''' Each value field is meaningful only when its matching _IS flag is True.
    ''' </summary>
    Public _COLOR As System.Drawing.Color
    Public _IS_Color As Boolean

    Public _COLOR2 As System.Drawing.Color
    Public _IS_Color2 As Boolean

    Public _Radius As Double
    Public _IS_Radius As Boolean

    Public _LABEL As String
    Public _IS_LABEL_TEXT As Boolean
    Public _IS_LABEL_TEXT_NR As Boolean
    Public _IS_LABEL_IMAGE As Boolean

    Public _Width As Double
    Public _Is_Width As Boolean
    Public _fit As Boolean
End Class

Class VertexIndices

End Class
