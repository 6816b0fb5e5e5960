' Hosts a standard NumericUpDown inside a ToolStripControlHost so that it can sit on any
' ToolStrip, including in the designer, and exposes the hosted control under its own type. The
' inherited Text property is hidden and always reads as an empty string.
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

<ToolStripItemDesignerAvailability(ToolStripItemDesignerAvailability.All)> _
Public Class ToolStripNumericUpDown
    Inherits ToolStripControlHost

    Public Sub New()
        ' The control must exist before the base constructor runs, so a shared factory method
        ' creates it.
        MyBase.New(CreateControlInstance())
    End Sub

    Private Shared Function CreateControlInstance() As Control
        Return New NumericUpDown()
    End Function

    Public ReadOnly Property NumericUpDown() As NumericUpDown
        Get
            Return DirectCast(Control, NumericUpDown)
        End Get
    End Property

    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Public Overrides Property Text() As String
        Get
            Return String.Empty
        End Get
        Set
            MyBase.Text = String.Empty
        End Set
    End Property
End Class
