' Declares the main window's partial Form1 class: the Windows Forms controls it is built from, and
' the fields that hold its working state. The controls are menus, three tool strips, a split
' container with two tab pages, data grids, a list view, file dialogs and a status strip with a
' progress bar. The state fields are Boolean switches for digitizing, measuring, calibration and
' layer moves, and point lists in pixel and TatukGIS coordinates. They also include the current
' selection shape, an undo object, and table, combo box and copy/paste bookkeeping. Public fields
' can be read and set by any code holding the form; Dim fields are private to Form1 but shared by
' all of its partial parts.
Imports System.Drawing.Printing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' Friend WithEvents lets Handles clauses in Form1 bind to these controls, and assigning
    ''' another control to one of these fields moves those handlers onto it.
    ''' </summary>
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShapeFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents StatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton5 As System.Windows.Forms.ToolStripButton
    Friend WithEvents LblLayerName As System.Windows.Forms.Label
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents CmbObjektarten As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents AuswahlMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ToolStrip2 As System.Windows.Forms.ToolStrip
    Friend WithEvents BtnLine As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripProgressBar1 As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents BtnRectangle As System.Windows.Forms.ToolStripButton
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents TabShpInfo As System.Windows.Forms.DataGridView
    Friend WithEvents BtnPolygon As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnPoint As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LayerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Lbl_Sel_Shp_LayerName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ToolStripButton6 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton7 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton8 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton9 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BtnUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStrip3 As System.Windows.Forms.ToolStrip
    Friend WithEvents TBtnFlash As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmbShpId As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents TBtnCenter As System.Windows.Forms.ToolStripButton
    Friend WithEvents TBtnZoom As System.Windows.Forms.ToolStripButton
    Friend WithEvents btn_ShowAssociated_dB As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton12 As System.Windows.Forms.ToolStripButton
    Friend WithEvents BtnCircle As System.Windows.Forms.ToolStripButton
    Friend WithEvents BusroadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExportLayertocsvToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GebzehToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox8 As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents RecentlyUsedDocumentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Public Booleans like this one start False and can be switched by any code that holds a
    ''' reference to the form.
    ''' </summary>
    Public Messkataster As Boolean
    Private hovPic As Form


    Public ALayerName As String
    Private DeselectLayerName As String
    ''' <summary>
    ''' The flags from here to DigAktiv are separate Booleans that all start False; nothing in the
    ''' declarations stops several from being True at once, so a code path that turns one on has to
    ''' clear any it conflicts with itself.
    ''' </summary>
    Public DigPoint As Boolean
    Public DigLine As Boolean
    Public LineLastL As Double
    Public DigPolygon As Boolean
    Public DigCircle As Boolean
    Public DigRect As Boolean
    Public DigRect2 As Boolean
    Public DigAktiv As Boolean

    Public DigSplitLine As Boolean

    Public Lineal As Boolean
    Public LinealAnf As Boolean

    Public Kalibrierung As Boolean
    Public Kalibrierung_Linie As Boolean
    Public Move_Layer As Boolean
    Public Move_Layer_only_selected_Shapes As Boolean
    Public Ref_Kali As Boolean
    Public Ref_CenterPoint As Boolean
    Public Show_CenterPoint As Boolean
    ''' <summary>
    ''' RefPoints, KalPoints, MovePoints and KalPointsPixel are declared without New, so each is
    ''' Nothing until assigned, and calling Add or Count on it before that throws
    ''' NullReferenceException.
    ''' </summary>
    Public RefPoints As List(Of PointD)

    Public KalPoints As List(Of TatukGIS.NDK.TGIS_Point)
    Public MovePoints As List(Of PointD)
    ''' <summary>
    ''' Holds integer pixel positions as System.Drawing.Point, beside KalPoints, which uses the
    ''' TatukGIS point type; nothing here ties the two lists to equal length or matching order.
    ''' </summary>
    Public KalPointsPixel As List(Of Point)
    Public EditingShape As Boolean
    Public AEditPnt As Integer

    ''' <summary>
    ''' Also Nothing until assigned, unlike CopyShapes and MultiLayerSelectShapes further down,
    ''' which are created with New and start empty.
    ''' </summary>
    Public PointList As List(Of TatukGIS.NDK.TGIS_Point)

    ''' <summary>
    ''' Starts as Nothing, so code reading a member of the selected shape has to check for Nothing
    ''' first.
    ''' </summary>
    Public AuswahlSHP As TatukGIS.NDK.TGIS_Shape

    Public Auswahl As AuswahlArt

    Public Undo As UndoClass

    Public Flag_Paste_Tabelle As Boolean
    Public Tabelle_Fehler As Integer
    Public FarbDefinitionLK As FarbDefinitionLärmkarte
    ''' <summary>
    ''' Typed as the base Form, so any form can be stored here, and members of a specific form class
    ''' need a cast.
    ''' </summary>
    Public GebLK_Table_Form As System.Windows.Forms.Form
    Public ImgGrid As TatukGIS.NDK.TGIS_GridClass
    Public T_Util As TatukGIS.NDK.TGIS_Utils
    ''' <summary>
    ''' Dim at class level makes this and the following Dim fields Private: visible to every partial
    ''' part of Form1, hidden from other classes.
    ''' </summary>
    Dim cmbShpId_AddItems_Flag As Boolean
    Dim NotifyAnz As Integer
    ''' <summary>
    ''' Because it is WithEvents, assigning another DataGridView here detaches the Handles-bound
    ''' TabView handlers from the old grid and attaches them to the new one; while it is Nothing
    ''' those handlers receive no events.
    ''' </summary>
    Private WithEvents TabView As DataGridView
    Public Tabelle As System.Data.DataTable
    Public AktivesProjekt As Boolean
    Public TabFill As Boolean
    Dim LoadDone As Boolean
    Dim CmbObjTypen As ObjektTypListe
    ''' <summary>
    ''' Nothing until assigned; a Graphics object wraps an unmanaged drawing surface that is
    ''' released through Dispose.
    ''' </summary>
    Dim g As Graphics
    ''' <summary>
    ''' sPnt and ePnt are System.Drawing.Point structures in integer pixels and start at (0,0);
    ''' sTPnt and eTPnt below hold a matching pair in the TatukGIS point type.
    ''' </summary>
    Dim sPnt As Point
    Dim ePnt As Point

    Dim sTPnt As TatukGIS.NDK.TGIS_Point
    Dim eTPnt As TatukGIS.NDK.TGIS_Point

    Dim picFocus As Boolean
    Dim GIS_Focus As Boolean
    ''' <summary>
    ''' The copies that Edit > Copy holds for Paste.
    ''' </summary>
    Dim CopyShapes As New List(Of TatukGIS.NDK.TGIS_Shape)

    Dim cmbShpId_MouseIsDown As Boolean
    Dim cmbShpId_DropDownList As Boolean
    Dim initLegend As Boolean
    Dim initListView2 As Boolean


    ''' <summary>
    ''' The hits of the data base search box (layer name and UID), shown one by one by Next/Previous.
    ''' </summary>
    Dim MultiLayerSelectShapes As New List(Of Shp_Selection)
    ''' <summary>
    ''' Nothing keeps this index inside the list. It starts at 0 even while MultiLayerSelectShapes
    ''' is empty, so check it against MultiLayerSelectShapes.Count before indexing, or
    ''' List(Of T) throws ArgumentOutOfRangeException.
    ''' </summary>
    Dim MultiLayerSelectShapesIndex As Integer

    Dim expForm As Viewer.ExportForm
    ''' <summary>
    ''' This field is separate from the designer's SaveFileDialog1, so the two dialogs keep their
    ''' own settings, such as file name and filter.
    ''' </summary>
    Dim dlgFileSave As SaveFileDialog

    ''' <summary>
    ''' Unlike the public digitizing flags above, this Boolean is private, so only Form1's own code
    ''' can switch it.
    ''' </summary>
    Dim SnapToLayer As Boolean

End Class
