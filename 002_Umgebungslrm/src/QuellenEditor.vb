' Declares the controls and working state of a Windows Forms dialog that uses TatukGIS shapes,
' with disposal handled through the standard Form pattern. Controls are declared WithEvents so
' that Handles clauses in the other parts of this partial class can attach event handlers. The
' constructor calls InitializeComponent before the form is used. Dispose releases the component
' container before the base form cleans up.
Imports TatukGIS.NDK
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports Rulequery
Imports System.ComponentModel
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class QuellenEditor
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend access lets other code in the same assembly read these controls directly, not only
    ''' this form.
    ''' </summary>
    Friend WithEvents Cmb_EMI_TYPE As ComboBox
    Friend WithEvents Label27 As Label
    Friend WithEvents Num_KO_W As NumericUpDown
    Friend WithEvents Label30 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Num_K_I As NumericUpDown
    Friend WithEvents Num_K_T As NumericUpDown
    Friend WithEvents Label28 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label31 As Label
    Friend WithEvents USE_POINT_Z As CheckBox
    Friend WithEvents ChkB_USE_TE As CheckBox
    Friend WithEvents GroupBox_OpTime As GroupBox
    Friend WithEvents Button5 As Button
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents NudZ1Rel As NumericUpDown
    Friend WithEvents NumZ1Abs As NumericUpDown
    Friend WithEvents NumZ2Rel As NumericUpDown
    Friend WithEvents NumZ2Abs As NumericUpDown
    Friend WithEvents Offset_Axis As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents Button7 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents Button6 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Label22 As Label
    Friend WithEvents TxbGROUP As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TbxNR As TextBox
    Friend WithEvents Label35 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Number_D As NumericUpDown
    Friend WithEvents Number_E As NumericUpDown
    Friend WithEvents Number_N As NumericUpDown
    Friend WithEvents Label34 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents NumSTATUS As NumericUpDown
    Friend WithEvents Label39 As Label
    Friend WithEvents Button9 As Button
    Friend WithEvents Label40 As Label
    Friend WithEvents TextBox1 As TextBox

    ''' <summary>
    ''' Working state for the shape being edited, kept as fields so it persists between event
    ''' handler calls on the same form instance.
    ''' </summary>
    Dim AShapeUID As Integer
    Dim ALayerName As String
    Dim aShp As TGIS_Shape
    ''' <summary>
    ''' Starts at 0 until the form's code assigns a measured length.
    ''' </summary>
    Dim Laenge_Linienquelle As Double = 0
    Public Undo_Geometrie As String = ""
    Friend aSpekt As New SpekternClass.Spektrum
    Public _mx As Single
    Public _my As Single
    ''' <summary>
    ''' Starts as True, so a caller reading it after the dialog closes sees a cancellation unless
    ''' the form's code has set it to False.
    ''' </summary>
    Public IsCancel As Boolean = True
    Dim UUID As String
    Dim _NewTabShpInfo As Boolean 'ist die Shapeinfo-Form eine neue Form für einen neuen Layer oder einer bereits bestehenden Form für einen vorhandenen Layer
    Dim paths As List(Of String)

    ''' <summary>
    ''' Calls InitializeComponent so the controls exist before any handler runs.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Form dispose run even if disposing the container throws.
        Try
            ' Only an explicit Dispose call disposes the container. Finalization skips it, and so
            ' does a form whose container was never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
