' A form that combines up to six grid files into one result grid, each with its own operation and
' number, and writes the result to the project's results folder. All operation buttons share one
' context menu. MouseDown records which button was pressed, MouseClick opens the menu, Opening
' fills it with the choices for that button, and ItemClicked copies the chosen text onto the
' button. BtnCalc_Click then reads the button texts, file paths and numbers from the form's
' controls. It copies the existing files to the temp folder, hands them to a GrdOperation and runs
' CalculateGrid3.
Imports System.IO
Imports System.Math

Public Class GridOperations

    Private Sub GridOperations_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Only the German setting changes these captions; for any other language the texts already
        ' on the controls stay as they are.
        If Sprache = Sprachen.deutsch Then
            Me.Text = "Grid-Operationen"
            GroupBox1.Text = "Ausgabe-Grid:"
            Label4.Text = "Raster:"
            Label49.Text = "Auswahl aus View"

            Label3.Text = "Wert"
            Label9.Text = "Runden:"
        End If

        ' This is the only place where Button8 is made visible, and it happens only when the
        ' validation module reports one particular company name.
        Dim Mod1 As New Rechenkern.Modul_Validation("/MAPANDGIS")
        If Mod1.Company = "Telvilor-Schalltechnik GmbH" Then
            Button8.Visible = True
        End If

        ' "Current View" must stay at index 0, because cmbView_SelectedIndexChanged treats index 0
        ' as the map's visible extent. It treats every other index as a key into
        ' ProjSetup.ViewList.
        cmbView.Items.Clear()
        cmbView.Items.Add("Current View")
        For Each key As KeyValuePair(Of String, ViewClass) In ProjSetup.ViewList
            cmbView.Items.Add(key.Key)
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub


    Private Sub Button1_ContextMenuChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.ContextMenuChanged
        Button1.Text = ContextMenuStrip1.ToString
    End Sub

    Private Sub ContextMenuStrip1_ItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ContextMenuStrip1.ItemClicked
        ' The item text itself becomes the operation that BtnCalc_Click passes on, so texts such
        ' as " -" (with a leading space) reach GrdOperation exactly as written.
        Operationsknopf.Text = e.ClickedItem.Text
    End Sub

    ''' <summary>
    ''' The operation button last pressed, on which the menu opens (the source control where the menu
    ''' opened from the keyboard): under Mono, ContextMenuStrip1.Show of a left click leaves
    ''' SourceControl empty (only a right click sets it).
    ''' </summary>
    Private Operationsknopf As Control

    Private Sub Operationsknopf_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Button1.MouseDown, Button2.MouseDown, Button3.MouseDown, Button4.MouseDown, Button5.MouseDown, Button6.MouseDown, BtnGesammt.MouseDown
        Operationsknopf = sender
    End Sub

    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening
        ' SourceControl is used only when no MouseDown has set the field yet.
        If Operationsknopf Is Nothing Then Operationsknopf = ContextMenuStrip1.SourceControl
        Dim sourceControl As Control = Operationsknopf
        Dim ownerItem As ToolStripDropDownItem = CType(ContextMenuStrip1.OwnerItem, ToolStripDropDownItem)
        ' The menu is rebuilt on every opening, so its items always match the button that opened
        ' it and never pile up from earlier openings.
        ContextMenuStrip1.Items.Clear()

        ' Buttons are compared by Name. BtnGesammt gets the operations that combine the files, and
        ' every other button gets the operations for a single file.
        If sourceControl.Name = BtnGesammt.Name Then
            ContextMenuStrip1.Items.Add("n.o.")
            ContextMenuStrip1.Items(0).ToolTipText = "No Operation"
            ContextMenuStrip1.Items.Add("+")
            ContextMenuStrip1.Items(1).ToolTipText = "Arithmetic Addition"
            ContextMenuStrip1.Items.Add(" -")
            ContextMenuStrip1.Items(2).ToolTipText = "Arithmetic Subtraction"
            ContextMenuStrip1.Items.Add("++")
            ContextMenuStrip1.Items(3).ToolTipText = "Energetic Addition"
            ContextMenuStrip1.Items.Add("--")
            ContextMenuStrip1.Items(4).ToolTipText = "Energetic Subtraction"
            ContextMenuStrip1.Items.Add("max")
            ContextMenuStrip1.Items(5).ToolTipText = "Max Value"
        Else
            ContextMenuStrip1.Items.Add("n.o.")
            ContextMenuStrip1.Items(0).ToolTipText = "No Operation"
            ContextMenuStrip1.Items.Add("*")
            ContextMenuStrip1.Items(1).ToolTipText = "Multiplicate"
            ContextMenuStrip1.Items.Add("*(-1)")
            ContextMenuStrip1.Items(2).ToolTipText = "Reverse Sign"
            ContextMenuStrip1.Items.Add("+")
            ContextMenuStrip1.Items(3).ToolTipText = "Arithmetic Addition"
            ContextMenuStrip1.Items.Add("++")
            ContextMenuStrip1.Items(4).ToolTipText = "Energetic Addition"
            ' The four comparison items get no tooltip.
            ContextMenuStrip1.Items.Add(">")
            ContextMenuStrip1.Items.Add(">=")
            ContextMenuStrip1.Items.Add("<")
            ContextMenuStrip1.Items.Add("<=")
        End If

        e.Cancel = False
    End Sub

    Private Sub Button1_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button1.MouseClick
        ' The shared menu opens at the click point, measured relative to the clicked button; every
        ' operation button handles its click the same way.
        Me.ContextMenuStrip1.Show(sender, e.Location)
    End Sub


    Private Sub Button2_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button2.MouseClick
        Me.ContextMenuStrip1.Show(sender, e.Location)
    End Sub

    Private Sub Button3_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button3.MouseClick
        Me.ContextMenuStrip1.Show(sender, e.Location)
    End Sub

    Private Sub Button4_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button4.MouseClick
        Me.ContextMenuStrip1.Show(sender, e.Location)
    End Sub

    Private Sub Button5_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button5.MouseClick
        Me.ContextMenuStrip1.Show(sender, e.Location)
    End Sub

    Private Sub Button6_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Button6.MouseClick
        Me.ContextMenuStrip1.Show(sender, e.Location)
    End Sub

    Private Sub BtnGesammt_MouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BtnGesammt.MouseClick
        Me.ContextMenuStrip1.Show(sender, e.Location)
    End Sub

    ''' <summary>
    ''' TextBoox is late-bound, so any control with a Text property works. If the dialog is
    ''' cancelled, the existing text stays unchanged.
    ''' </summary>
    Sub SetTextboxPath(ByVal TextBoox As Object)

        Dim OpenDialog As New OpenFileDialog
        ' The dialog starts in the results folder only when a project is loaded; otherwise it uses
        ' its default folder.
        If Not IsNothing(ProjSetup.General.ProjectName) Then
            OpenDialog.InitialDirectory = ProjSetup.General.PathToResultsFolder
        End If

        OpenDialog.Filter = "(.grd)|*.grd"
        OpenDialog.FilterIndex = 1
        If OpenDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            TextBoox.text = OpenDialog.FileName
        End If
    End Sub

    Private Sub TextBox1_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox1.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub

    Private Sub TextBox2_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox2.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub

    Private Sub TextBox3_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox3.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub

    Private Sub TextBox4_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox4.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub

    Private Sub TextBox5_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox5.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub

    Private Sub TextBox6_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TextBox6.MouseDoubleClick
        SetTextboxPath(sender)
    End Sub
    Private Sub BtnCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCalc.Click

        ' Without a loaded project, nothing is calculated and no message is shown.
        If IsNothing(ProjSetup.General.ProjectName) Then
            Exit Sub
        End If

        Dim Path As String
        Try

            Dim Grid As New GrdOperation

            Dim FileInfo As System.IO.FileInfo
            Dim GrdErgebnis As String = ""
            ' Six slots, index 0 to 5, hold one input row each: operation, file path and number.
            Dim GrdParameter(5) As GrdOperation.GrdDateiEigenschaft

            ' CDbl reads the decimal separator of the current culture, as IsNumeric does. Any
            ' field that is not numeric leaves the matching property unset here.
            If IsNumeric(GridBreite.Text) Then
                Grid.GrdBreite = CDbl(GridBreite.Text)
            End If

            If IsNumeric(XMax.Text) Then
                Grid.XErgMax = CDbl(XMax.Text)
            End If
            If IsNumeric(YMax.Text) Then
                Grid.YErgMax = CDbl(YMax.Text)
            End If
            If IsNumeric(XMin.Text) Then
                Grid.XErgMin = CDbl(XMin.Text)
            End If
            If IsNumeric(YMin.Text) Then
                Grid.YErgMin = CDbl(YMin.Text)
            End If

            ' Only the form's direct child controls are visited. A control's type must match
            ' Button, TextBox or NumericUpDown exactly, because the full type names are compared
            ' as strings. The Select Case then maps each control by name to its row.
            For Each cntrl As Control In Me.Controls
                If cntrl.GetType.ToString = GetType(Button).ToString Then
                    Select Case cntrl.Name
                        Case Button1.Name
                            GrdParameter(0).Operation = Button1.Text
                        Case Button2.Name
                            GrdParameter(1).Operation = Button2.Text
                        Case Button3.Name
                            GrdParameter(2).Operation = Button3.Text
                        Case Button4.Name
                            GrdParameter(3).Operation = Button4.Text
                        Case Button5.Name
                            GrdParameter(4).Operation = Button5.Text
                        Case Button6.Name
                            GrdParameter(5).Operation = Button6.Text
                    End Select

                End If
                If cntrl.GetType.ToString = GetType(TextBox).ToString Then
                    Select Case cntrl.Name
                        Case TextBox1.Name
                            GrdParameter(0).DateiName = TextBox1.Text
                        Case TextBox2.Name
                            GrdParameter(1).DateiName = TextBox2.Text
                        Case TextBox3.Name
                            GrdParameter(2).DateiName = TextBox3.Text
                        Case TextBox4.Name
                            GrdParameter(3).DateiName = TextBox4.Text
                        Case TextBox5.Name
                            GrdParameter(4).DateiName = TextBox5.Text
                        Case TextBox6.Name
                            GrdParameter(5).DateiName = TextBox6.Text
                    End Select
                End If
                If cntrl.GetType.ToString = GetType(NumericUpDown).ToString Then
                    Select Case cntrl.Name
                        Case NumericUpDown1.Name
                            ' NumericUpDown.Value is a Decimal and is converted to Double for the
                            ' operation.
                            GrdParameter(0).OpNumwert = Convert.ToDouble(NumericUpDown1.Value)
                        Case NumericUpDown2.Name
                            GrdParameter(1).OpNumwert = Convert.ToDouble(NumericUpDown2.Value)
                        Case NumericUpDown3.Name
                            GrdParameter(2).OpNumwert = Convert.ToDouble(NumericUpDown3.Value)
                        Case NumericUpDown4.Name
                            GrdParameter(3).OpNumwert = Convert.ToDouble(NumericUpDown4.Value)
                        Case NumericUpDown5.Name
                            GrdParameter(4).OpNumwert = Convert.ToDouble(NumericUpDown5.Value)
                        Case NumericUpDown6.Name
                            GrdParameter(5).OpNumwert = Convert.ToDouble(NumericUpDown6.Value)
                    End Select
                End If
            Next

            ' Rows with an empty path are skipped, and a path whose file does not exist is skipped
            ' silently. Each remaining file is copied into the temp folder with its extension
            ' swapped to .grd and its row index put in front (e.g. "L_day.asc" in the first row
            ' becomes "0_L_day.grd"), overwriting any earlier copy. Two inputs with the same file
            ' name from different folders therefore end up at separate temp paths.
            For i = 0 To 5
                If GrdParameter(i).DateiName <> "" Then
                    FileInfo = New System.IO.FileInfo(GrdParameter(i).DateiName)


                    If FileInfo.Exists Then
                        Path = ProjSetup.General.PathToTempFolder & "\" & i.ToString & "_" & System.IO.Path.ChangeExtension(FileInfo.Name, ".grd")
                        FileInfo.CopyTo(Path, True)
                        ' This is assigned once per copied file, in row order. Each assignment
                        ' carries the temp path rather than the user's path, together with that
                        ' row's operation and number.
                        Grid.AddFileOperation = New GrdOperation.GrdDateiEigenschaft(Path, GrdParameter(i).Operation, GrdParameter(i).OpNumwert)

                    End If
                End If
            Next


            ' The output name is TextBox7's text plus ".grd" in the results folder. For example,
            ' "Sum" becomes "<results folder>\Sum.grd".
            FileInfo = New System.IO.FileInfo(ProjSetup.General.PathToResultsFolder & "\" & TextBox7.Text & ".grd")
            ' BtnGesammt's text is the operation chosen for combining the files.
            Grid.GesOperation = BtnGesammt.Text
            Grid.GrdErgName = FileInfo.FullName
            ' The Decimal from NumericUpDown7 is converted implicitly to the type of Runden.
            Grid.Runden = NumericUpDown7.Value
            ' Every property and file is set before this call, so the calculation sees the
            ' complete setup.
            Grid.CalculateGrid3()
            Path = ProjSetup.General.PathToResultsFolder & "\" & FileInfo.Name


        Catch ex As Exception
            ' Any failure shows only its message. Temp copies already made by the loop stay in the
            ' temp folder.
            MsgBox(ex.Message)
        End Try

    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        XMin.Text = Form1.GIS.VisibleExtent.XMin
        YMin.Text = Form1.GIS.VisibleExtent.YMin
        XMax.Text = Form1.GIS.VisibleExtent.XMax
        YMax.Text = Form1.GIS.VisibleExtent.YMax

    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        ' The export goes to the grid folder, named after TextBox7's text with ".ert". Only the
        ' paths in the first two rows are passed.
        Dim ExpPath As String = ProjSetup.General.PathToGridFolder & "\" & TextBox7.Text & ".ert"
        Funktionen.ExportGrid_to_Ert(ExpPath, TextBox1.Text, TextBox2.Text)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

    End Sub

    Private Sub cmbView_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbView.SelectedIndexChanged
        Dim Ext As Extent_Struct
        ' Index 0 takes the map's current visible extent, and any other index takes the stored
        ' extent of the named view. Both are rounded to whole units with Math.Round's default
        ' to-even rule, so 1234.5 becomes 1234 and 1235.5 becomes 1236.
        If cmbView.SelectedIndex = 0 Then
            XMin.Text = Round(Form1.GIS.VisibleExtent.XMin, 0)
            XMax.Text = Round(Form1.GIS.VisibleExtent.XMax, 0)
            YMin.Text = Round(Form1.GIS.VisibleExtent.YMin, 0)
            YMax.Text = Round(Form1.GIS.VisibleExtent.YMax, 0)

        Else
            ' SelectedItem is looked up as a key. This works because every entry after index 0
            ' came from ProjSetup.ViewList's keys when the form loaded.
            Ext = ProjSetup.ViewList.Item(cmbView.SelectedItem).Extent
            XMin.Text = Round(Ext.XMin, 0)
            XMax.Text = Round(Ext.XMax, 0)
            YMin.Text = Round(Ext.YMin, 0)
            YMax.Text = Round(Ext.YMax, 0)

        End If

    End Sub

End Class
