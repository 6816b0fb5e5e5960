' Declares plain data holders: a receiver point whose values are all text, an octave band with
' integer centre frequency and double level, and a two-dimensional double point.
Option Strict Off
Option Explicit On 
Imports VB = Microsoft.VisualBasic
Imports System.IO

Public Class Saos_Import

    Public Shared Sub Import_IPs(ByVal Path As String)

    End Sub


End Class

Public Class ImmissionsPunkt

    Public Property Kommentar() As String
    ''' <summary>
    ''' Height, levels and coordinates are stored as strings, so numeric use needs conversion.
    ''' </summary>
    Public Property Höhe() As String
    Public Property Pegel_Tag() As String
    Public Property Pegel_Nacht() As String
    Public Property X() As String
    Public Property Y() As String
    Public Property Zeile() As String

End Class

Public Class Oktave
    Public Frequenz_HZ As Integer 'Frequenzband bei Mittelfrequenzangabe der Oktave
    Public Pegel As Double 'Pegel in dB(A) für erste Oktave
End Class

''' <summary>
''' Being a structure, assigning a PointD copies both coordinates.
''' </summary>
Public Structure PointD
    Public X As Double
    Public Y As Double

    Public Sub New(ByVal _x As Double, ByVal _y As Double)
        X = _x
        Y = _y
    End Sub
End Structure
