Partial Public Class Form1

    ''' <summary>
    ''' The entries MenuFile1..4 of the four last opened projects in the File menu.
    ''' </summary>
    Private MenuFiles As New List(Of ToolStripMenuItem)

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Sprache aus den Benutzereinstellungen
        Sprache = CType(My.Settings.Sprache, Sprachen)
        If Sprache = Sprachen.deutsch Then InitForm1Deutsch()
        My.Settings.CurrAppFolder = My.Computer.FileSystem.SpecialDirectories.CurrentUserApplicationData
        InitLayerStyles()

        CmbObjTypen = New ObjektTypListe(Sprache)
        Undo = New UndoClass
        FarbDefinitionLK = New FarbDefinitionLärmkarte
        FarbDefinitionLK.LoadXML()
        RefPoints = New List(Of PointD)
        KalPoints = New List(Of TatukGIS.NDK.TGIS_Point)
        KalPointsPixel = New List(Of Point)
        MovePoints = New List(Of PointD)

        'Symbolleisten wie zuletzt eingestellt
        StandardToolStripMenuItem.Checked = My.Settings.ToolStandard
        ToolStrip2.Visible = My.Settings.ToolStandard
        ViewToolStripMenuItem1.Checked = My.Settings.ToolView
        ToolStrip5.Visible = My.Settings.ToolView
        BuildingNoiseMapToolStripMenuItem1.Checked = My.Settings.ToolStrip6
        ToolStrip6.Visible = My.Settings.ToolStrip6

        'Mono gives a text box in a tool bar only the width of its text
        For Each Feld As ToolStripTextBox In {TransformTBox1, TransformTBox2, SelectionQuery, TSTBx_CircleX, TSTBx_CircleY, TSTBx_Circle_Rad, ToolStripTextBox1, ToolStripTextBox2}
            Feld.TextBox.MinimumSize = New Size(100, 0)
        Next
        'Mono keeps a grid's cells in the font the grid had when it was made; the object grid's
        'own font (Form1.resx) is the one its 15 px rows draw text in
        TabShpInfo.DefaultCellStyle.Font = TabShpInfo.Font

        Add_File_Menu()
    End Sub

    ''' <summary>
    ''' Fills "Recently used documents" from My.Settings.Recently_Used (newest first) and puts the
    ''' four last opened projects (My.Settings.OpendFile1..4) into the File menu above Exit.
    ''' </summary>
    Sub Add_File_Menu()
        RecentlyUsedDocumentsToolStripMenuItem.DropDownItems.Clear()
        For Each Pfad As String In My.Settings.Recently_Used.Split(";"c).Reverse()
            If Pfad <> "" Then
                Dim Eintrag As ToolStripItem = RecentlyUsedDocumentsToolStripMenuItem.DropDownItems.Add(Pfad, Nothing, AddressOf RecentFile_click)
                AddHandler Eintrag.MouseEnter, AddressOf RecentFile_Image
                AddHandler Eintrag.MouseLeave, AddressOf RecentFile_Image_off
            End If
        Next

        For Each Eintrag As ToolStripMenuItem In MenuFiles
            FileToolStripMenuItem.DropDownItems.Remove(Eintrag)
        Next
        MenuFiles.Clear()
        Dim Pfade() As String = {My.Settings.OpendFile1, My.Settings.OpendFile2, My.Settings.OpendFile3, My.Settings.OpendFile4}
        Dim Klick() As EventHandler = {AddressOf MenuFile1_Click, AddressOf MenuFile2_Click, AddressOf MenuFile3_Click, AddressOf MenuFile4_Click}
        Dim Hover() As EventHandler = {AddressOf MenuFile1_MouseHover, AddressOf MenuFile2_MouseHover, AddressOf MenuFile3_MouseHover, AddressOf MenuFile4_MouseHover}
        Dim Verlassen() As EventHandler = {AddressOf MenuFile1_MouseLeave, AddressOf MenuFile2_MouseLeave, AddressOf MenuFile3_MouseLeave, AddressOf MenuFile4_MouseLeave}
        For i As Integer = 0 To 3
            If Pfade(i) <> "" Then
                Dim Eintrag As New ToolStripMenuItem((i + 1) & " " & Pfade(i), Nothing, Klick(i), "MenuFile" & (i + 1))
                AddHandler Eintrag.MouseHover, Hover(i)
                AddHandler Eintrag.MouseLeave, Verlassen(i)
                FileToolStripMenuItem.DropDownItems.Insert(FileToolStripMenuItem.DropDownItems.IndexOf(ExitToolStripMenuItem), Eintrag)
                MenuFiles.Add(Eintrag)
            End If
        Next
    End Sub

End Class
