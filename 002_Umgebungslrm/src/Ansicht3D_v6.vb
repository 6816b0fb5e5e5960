' Declares the fields of a Windows Forms window built around an Eyeshot 3D viewport layout: its
' menu, tool strips, status strip, split container, two-column data grid, timer and print
' document, plus state for camera positions, a selected entity and drawing pens. The Dispose
' override releases the designer's component container before letting the base Form free its own
' resources. Controls are declared WithEvents so handler methods can attach to them with Handles
' clauses. The remaining public and private fields keep state for as long as the form instance
' lives.
Imports devDept
Imports devDept.Geometry
Imports devDept.Eyeshot.Entities
Imports devDept.Eyeshot
Imports devDept.Eyeshot.Labels
Imports devDept.Eyeshot.Control
Imports devDept.Eyeshot.Translators
Imports devDept.Eyeshot.Trace

Imports System.Object

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Ansicht3D_v6
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposing is True only for an explicit Dispose call, not for finalization, so managed
        ' components are released only then. The container stays Nothing when no component was
        ' ever registered with it, and the check avoids a NullReferenceException in that case.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' Runs in both branches so the base Form still releases its window handle and child
        ' controls even when there is no component container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind through Handles clauses. Assigning a new control to one of
    ''' these fields moves those handlers from the old instance to the new one.
    ''' </summary>
    Friend WithEvents clearSelectionButton As System.Windows.Forms.Button
    Friend WithEvents statusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents springToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintPreviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PageSetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveBitmapToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuildToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TerainToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PropertiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DrawEdToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents AnimationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can touch controls and
    ''' the viewport directly without marshalling.
    ''' </summary>
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripSplitButton1 As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ReceiverToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PointSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LineSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AreaSourceToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerticalAreaSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuildingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScreenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TerrainToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroundPropertyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DesignatedLandUseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FoliageToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BridgeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EmbankmentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RoadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ParkingLotToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RailwayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CrossingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CalcAreaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' The progress bar sits inside the tool strip rather than on the form, so it is sized and laid
    ''' out by that strip.
    ''' </summary>
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents RetriveViewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetCameraRotationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The grid uses the Field and Value text columns declared below, so each row is a single name
    ''' and value pair.
    ''' </summary>
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton11 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents Field As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Value As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolStripButton13 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton14 As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmbView As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton15 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripLabel1 As System.Windows.Forms.ToolStripLabel
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents ExportSTLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DReflectorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CreateSceneWithModulesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' The Eyeshot layout that hosts the 3D viewport. Its type comes from the devDept.Eyeshot
    ''' namespace imported above.
    ''' </summary>
    Friend WithEvents SingleViewportLayout2 As devDept.Eyeshot.SingleViewportLayout
    ''' <summary>
    ''' The printed output comes from handling this document's PrintPage event, which the WithEvents
    ''' declaration allows.
    ''' </summary>
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents CreateFromCalcXMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents ExportObjToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Public Integer fields start at 0 and can be changed by any code that holds a reference to
    ''' the form.
    ''' </summary>
    Public AniFlag As Integer

    ''' <summary>
    ''' Declared without New, so it stays Nothing until a value is assigned, and any member access
    ''' before that throws.
    ''' </summary>
    Public Plane As devDept.Geometry.Plane
    Public Select3D As Integer
    ''' <summary>
    ''' Both points are created with the parameterless constructor when the form is constructed, so
    ''' unlike Plane they are never Nothing at first. Reassigning them replaces the whole instance
    ''' that other holders may still reference.
    ''' </summary>
    Public eyePos As New Point3D
    Public targetPos As New Point3D

    ''' <summary>
    ''' These private fields start as Nothing and are visible only inside this class.
    ''' </summary>
    Private aUID As String
    Private aLayerName As String
    Private aEntity As Entity

    Private RKern_Start_ID As String                    'ID von Rechenkern1 merken

    ''' <summary>
    ''' A Dim at class level declares a Private field. The second viewport and both views start as
    ''' Nothing until assigned.
    ''' </summary>
    Dim secondViewport As devDept.Eyeshot.Viewport
    Dim hdlView1 As MyHiddenLinesViewPrint
    Dim hdlView2 As MyHiddenLinesViewPrint

    ''' <summary>
    ''' System.Drawing.Pen implements IDisposable. These pens are not added to the components
    ''' container, so the Dispose override above does not release them.
    ''' </summary>
    Dim PenEdge As Drawing.Pen                          'als Windows-Stift
    Dim PenSilho As Drawing.Pen
    Dim PenWire As Drawing.Pen

    ''' <summary>
    ''' Class-level counters shared by every method of the form. Their values carry over between
    ''' calls instead of being reset on each one.
    ''' </summary>
    Dim j As Single
    Dim i As Integer
End Class
