' Serializable record of one grid column's name, display position, width and visibility;
' DataGridViewHelper builds a list of these when saving and applies them back to columns matched
' by Name when loading.
Imports System.Windows.Forms
Imports System.Xml.Serialization

Namespace DGVColumnState
<Serializable()>
Public NotInheritable Class ColumnInfo

    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to recreate instances during
    ''' deserialization.
    ''' </summary>
    Public Sub New()

    End Sub

    Private m_Name As String
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(value As String)
            m_Name = value
        End Set
    End Property


    Private m_DisplayIndex As Integer
    Public Property DisplayIndex() As Integer
        Get
            Return m_DisplayIndex
        End Get
        Set(value As Integer)
            m_DisplayIndex = value
        End Set
    End Property

    Private m_Width As Integer
    Public Property Width() As Integer
        Get
            Return m_Width
        End Get
        Set(value As Integer)
            m_Width = value
        End Set
    End Property

    Private m_Visible As Boolean
    Public Property Visible() As Boolean
        Get
            Return m_Visible
        End Get
        Set(value As Boolean)
            m_Visible = value
        End Set
    End Property
End Class

End Namespace
