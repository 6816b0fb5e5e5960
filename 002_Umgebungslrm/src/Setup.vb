' Holds the designer-maintained half of the Setup settings form: it releases the form's component
' container on disposal, declares the controls that the designer's initialisation code creates and
' lays out, and keeps a few fields of form-level state. Every control is declared Friend
' WithEvents, so any handler in the class can attach to it through a Handles clause and other code
' in the same assembly can read its value directly. The imported OleDb and SharpZipLib namespaces
' let the class's code name their types without qualification.
Imports System.Data.OleDb
Imports ICSharpCode.SharpZipLib.Zip

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Setup
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Form cleanup still runs when disposing the
        ' component container throws, so the window handle and child controls are released either
        ' way.
        Try
            ' Components are released only on an explicit Dispose (disposing True), not on a call
            ' from a finalizer; the Nothing check covers a form whose designer added no non-visual
            ' components, in which case the container is never created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Runs after the components are gone and passes the same flag, so the base class frees
            ' its own resources under the same disposing mode.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents means that assigning a new control to this field moves any Handles-clause
    ''' handlers from the old control to the new one; the same holds for each control field below.
    ''' </summary>
    Friend WithEvents LminP As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents DbTolerance As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents DefaultG As System.Windows.Forms.NumericUpDown
    Friend WithEvents Radius As System.Windows.Forms.NumericUpDown
    Friend WithEvents TimePenalty_D As System.Windows.Forms.NumericUpDown
    Friend WithEvents TimePenalty_E As System.Windows.Forms.NumericUpDown
    Friend WithEvents TimePenalty_N As System.Windows.Forms.NumericUpDown
    Friend WithEvents C0_Konst_Val As System.Windows.Forms.NumericUpDown
    Friend WithEvents Minderung As System.Windows.Forms.CheckBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents C0_Konst_Val_N As System.Windows.Forms.NumericUpDown
    Friend WithEvents C0_Konst_Val_E As System.Windows.Forms.NumericUpDown
    Friend WithEvents Interpolation_to As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Interpolation_from As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents UseTerrain As System.Windows.Forms.CheckBox
    Friend WithEvents Chk_GL10Flag As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Time_TALaerm_N As System.Windows.Forms.NumericUpDown
    Friend WithEvents Time_TALaerm_RZ As System.Windows.Forms.NumericUpDown
    Friend WithEvents Time_TALaerm_D As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents UseDayFactors As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents NumericUpDown2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents VGrid_Palette As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents cmbView As System.Windows.Forms.ComboBox
    Friend WithEvents GridWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents GridH As System.Windows.Forms.NumericUpDown
    Friend WithEvents YMax As System.Windows.Forms.TextBox
    Friend WithEvents YMin As System.Windows.Forms.TextBox
    Friend WithEvents XMin As System.Windows.Forms.TextBox
    Friend WithEvents XMax As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Runden_Aktiv As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents UseCustomReferenceTimes As System.Windows.Forms.CheckBox
    Friend WithEvents OffsetY As System.Windows.Forms.NumericUpDown
    Friend WithEvents OffsetX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents TabPage8 As System.Windows.Forms.TabPage
    Friend WithEvents AlternativPicturePath As System.Windows.Forms.TextBox
    Friend WithEvents Label50 As System.Windows.Forms.Label
    Friend WithEvents Agr_Aatm_Cmet_0 As System.Windows.Forms.CheckBox
    Friend WithEvents Label51 As System.Windows.Forms.Label
    Friend WithEvents NumericUpDown3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NumericUpDown4 As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label52 As System.Windows.Forms.Label

#Region " private / internal / GLOBAL VARs"

    ''' <summary>
    ''' Has no initializer, so it stays Nothing until code assigns it, and any read before that must
    ''' allow for Nothing.
    ''' </summary>
    Private _TempSetup As SetupClass2
    ''' <summary>
    ''' Both integers start at 0 when the form is constructed.
    ''' </summary>
    Private _mx, _my As Integer
    Private _mDblC As Boolean
    Private C0CellFlag As Integer
    ''' <summary>
    ''' Both focus flags start False when the form is constructed.
    ''' </summary>
    Private picFocus As Boolean
    Private picFocus2 As Boolean
    ''' <summary>
    ''' Public and uninitialised: it is Nothing until assigned, so the list must be created or set
    ''' before Times entries are added.
    ''' </summary>
    Public _TimeDef As List(Of Times)
    ''' <summary>
    ''' Public and starts False, so code outside the form can both set and read it.
    ''' </summary>
    Public InitSetupFlag As Boolean

#End Region

End Class
