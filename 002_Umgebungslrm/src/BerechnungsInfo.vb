' Runs one noise calculation on a background thread and shows its progress, times and messages in
' this window. initCalculation or initCalculation_Emiss_Tab writes CalcXML.xml, disables Form1's
' calculation menu items and passes a new RKern to the BackgroundWorker. DoWork reloads that file
' into the RKern and chooses the calculation from its CalcArt string. RKern's progress, message
' and error events are marshalled to the UI thread with Invoke. RunWorkerCompleted re-enables the
' menus and sets closeflag; together with closeAfterRun, this lets a close request during a run
' cancel the work first and close the window when it ends.
Imports Rechenkern
Imports TatukGIS.NDK


Public Class BerechnungsInfo

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses follow whichever RKern is assigned. Each start
    ''' assigns a new instance.
    ''' </summary>
    Private WithEvents tRKern As RKern

    ''' <summary>
    ''' True once a run has completed or the BNM save dialog was cancelled. While true, closing
    ''' skips the confirmation prompt.
    ''' </summary>
    Dim closeflag As Boolean = False
    ''' <summary>
    ''' Set when the user confirms closing during a run, so that RunWorkerCompleted closes the
    ''' window afterwards.
    ''' </summary>
    Dim closeAfterRun As Boolean = False
    ''' <summary>
    ''' Copy of the requested calculation type, read in RunWorkerCompleted to decide whether to open
    ''' the building noise map.
    ''' </summary>
    Dim CalcArt As String = ""


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Language As String
        If Module1.Sprache = Sprachen.deutsch Then
            Language = "Berechnung abbrechen?"
        Else
            Language = "Stop Calculation?"
        End If
        If MsgBox(Language, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' Both the RKern flag and the worker cancellation are set. DoWork reports a cancelled
            ' run only if CancellationPending is still set after KalkEnde returns.
            If tRKern IsNot Nothing Then tRKern.ExitCalculation = True
            BackgroundWorker1.CancelAsync()
        End If
    End Sub

    Delegate Sub mydelegate(ByVal Progress As Integer)    'Delegat
    Delegate Sub mydelegate2(ByVal Message As String)    'Delegat
    Public Sub progress(ByVal obj As Object, ByVal data As Integer) Handles tRKern.Progress
        Dim pr As New mydelegate(AddressOf RefreshProgressBar)
        ' Invoke waits until the UI thread has run the delegate, because controls must not be
        ' changed from the worker thread.
        Me.Invoke(pr, data)

    End Sub

    Public Sub Nachricht(ByVal obj As Object, ByVal data As String) Handles tRKern.Message
        Dim pr As New mydelegate2(AddressOf Message)
        Me.Invoke(pr, data)
    End Sub

    Public Sub RefreshProgressBar(ByVal d As Integer)

        ' d must lie between the bar's Minimum and Maximum, or setting Value throws.
        Me.ProgressBar1.Value = d
    End Sub

    Public Sub RK_Fehler(ByVal obj As Object, ByVal data As Integer) Handles tRKern.FehlerMeldung
        Dim pr As New mydelegate2(AddressOf FehMessage)

        ' The integer code is passed as text. FehMessage shows the Info menu item only for code
        ' "1" and hides it for any other code.
        Me.Invoke(pr, data.ToString)

    End Sub

    Public Sub FehMessage(ByVal text As String)

        If Not IsNothing(text) Then
            If text = "1" Then
                Form1.InfoToolStripMenuItem.Visible = True
            Else
                Form1.InfoToolStripMenuItem.Visible = False
            End If
        Else
            Form1.InfoToolStripMenuItem.Visible = False
        End If
    End Sub

    Public Sub Message(ByVal text As String)
        ' Time messages carry seconds after the colon. For example, "Estimated Time (s): 125"
        ' gives Val(" 125") = 125, and the label shows TimeSpan.ToString, "00:02:05". The format
        ' specifier has no effect on the string argument.
        If text.Contains("Estimated Time (s):") Then
            Dim a() As String
            a = Split(text, ":")
            Dim b As Double = Val(a(1))
            Dim t As New TimeSpan
            t = TimeSpan.FromSeconds(b)
            Label4.Text = String.Format("{0:HH:mm:ss}", t.ToString)


        ElseIf text.Contains("Elapsed Time (s):") Then
            Dim a() As String
            a = Split(text, ":")
            Dim b As Double = Val(a(1))
            Dim t As New TimeSpan
            t = TimeSpan.FromSeconds(b)
            Label3.Text = String.Format("{0:HH:mm:ss}", t.ToString)
        Else
            Form1.Notify(text)
        End If

    End Sub

    Private Sub BerechnungsInfo_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Not closeflag Then
            Dim Language As String
            If Module1.Sprache = Sprachen.deutsch Then
                Language = "Berechnung abbrechen?"
            Else
                Language = "Stop Calculation?"
            End If
            If MsgBox(Language, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                ' While the worker is busy, the close is cancelled and deferred: the run is told
                ' to stop, and RunWorkerCompleted closes the window because closeAfterRun is set.
                If tRKern IsNot Nothing AndAlso BackgroundWorker1.IsBusy Then
                    tRKern.ExitCalculation = True
                    BackgroundWorker1.CancelAsync()
                    closeAfterRun = True
                    e.Cancel = True
                Else
                    ' No run is in progress, so the window closes. Only the raster menu item is
                    ' re-enabled here.
                    Form1.RasterToolStripMenuItem.Enabled = True
                    e.Cancel = False
                End If
            Else
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub BerechnungsInfo_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Module1.Sprache = Sprachen.deutsch Then

            Label1.Text = "Verstrichene Zeit:"
            Label2.Text = "Erwartete Zeit:"

            Button2.Text = "Stop Berechnung"
        End If

        ' CancelAsync throws InvalidOperationException unless this is set.
        BackgroundWorker1.WorkerSupportsCancellation = True


    End Sub

    Sub initCalculation(ByVal _CalcArt As String)
        ' For BNM the target file is chosen first; cancelling the dialog closes the window unstarted.
        If _CalcArt = "BNM" Then
            SaveFileDialog1.Filter = ".BNM|*.BNM"
            SaveFileDialog1.InitialDirectory = ProjSetup.General.PathToResultsFolder
            If SaveFileDialog1.ShowDialog = DialogResult.OK Then
                ProjSetup.GebLK.SavePath = SaveFileDialog1.FileName
            Else
                closeflag = True
                Me.Close()
                Exit Sub
            End If
        End If

        Label5.Text = ProjSetup.General.PathToCalculationFolder + "\" + ProjSetup.General.ProjectName
        ProgressBar1.Value = 0
        ' Without a project path nothing starts. For BNM, the save path has already been stored by
        ' this point.
        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub
        Dim CalcSetup = ProjSetup.General.PathToCalculationFolder + "\" + ProjSetup.General.ProjectName + "_Setup.XML"

        ProjSetup.General.CalcArt = _CalcArt
        CalcArt = _CalcArt

        ' When tiles are enabled, this method starts no calculation.
        If Not ProjSetup.Kacheln.UseTiles Then
            ' DoWork reads this same file back, so it has to be written before RunWorkerAsync.
            If Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", Nothing, Nothing, False, Nothing) Then
                Form1.RasterToolStripMenuItem.Enabled = False
                Form1.BuildingNoiseMapToolStripMenuItem.Enabled = False
                Form1.VerticalGridToolStripMenuItem.Enabled = False
                Form1.VBEBBelastetenzahlenToolStripMenuItem.Enabled = False
                If Sprache = Sprachen.deutsch Then
                    Select Case _CalcArt
                        ' "3/Raster" is caught in DoWork by Contains("Raster").
                        Case "3/Raster" : Me.Text = "Berechnung Lärmkarte"
                        Case "VGrid" : Me.Text = "Berechnung vertikale Lärmkarte"
                        Case "BNM" : Me.Text = "Berechnung Gebäudelärmkarte"
                        Case "VBEB" : Me.Text = "VBEB Berechnung"
                        Case "VBEB_LK" : Me.Text = "VBEB Berechnung (aus Lärmkarte)"
                    End Select
                Else
                    Select Case _CalcArt
                        Case "3/Raster" : Me.Text = "Grid Calculation"
                        Case "VGrid" : Me.Text = "Vertical-Grid Calculation"
                        Case "BNM" : Me.Text = "Building-Noise-Map Calculation"
                        Case "VBEB" : Me.Text = "VBEB Calculation"
                        Case "VBEB_LK" : Me.Text = "VBEB Calculation (Noise Map)"
                    End Select
                End If

                Me.Focus()
                Button1.Enabled = False
                Label3.Text = ""
                Label4.Text = ""
                ' A fresh RKern per run rebinds the WithEvents handlers. It is passed as the
                ' worker argument and read back from e.Argument.
                tRKern = New RKern(Nothing)
                BackgroundWorker1.RunWorkerAsync(tRKern)
            Else
                MsgBox("Error writing the calculation-file CalcXML.xml!", MsgBoxStyle.Critical)
            End If
        End If




    End Sub

    ''' <summary>
    ''' Follows the same start sequence as initCalculation but passes the grid view to
    ''' Write_Calc_XML. It has no BNM save dialog and no path label, uses English captions only, and
    ''' shows nothing if writing fails.
    ''' </summary>
    Sub initCalculation_Emiss_Tab(ByVal _CalcArt As String, ByVal dgv As DataGridView)

        ProgressBar1.Value = 0
        If IsNothing(ProjSetup.General.ProjectPath) Then Exit Sub
        Dim CalcSetup = ProjSetup.General.PathToCalculationFolder + "\" + ProjSetup.General.ProjectName + "_Setup.XML"

        ProjSetup.General.CalcArt = _CalcArt
        CalcArt = _CalcArt

        If Not ProjSetup.Kacheln.UseTiles Then

            If Write_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", dgv, Nothing, False, Nothing) Then
                Form1.RasterToolStripMenuItem.Enabled = False
                Form1.BuildingNoiseMapToolStripMenuItem.Enabled = False
                Form1.VerticalGridToolStripMenuItem.Enabled = False
                Form1.VBEBBelastetenzahlenToolStripMenuItem.Enabled = False
                Select Case _CalcArt
                    Case "Raster" : Me.Text = "Grid Calculation"
                    Case "VGrid" : Me.Text = "Vertical-Grid Calculation"
                    Case "BNM" : Me.Text = "Building-Noise-Map Calculation"
                    Case "VBEB" : Me.Text = "VBEB Calculation"
                    Case "VBEB_LK" : Me.Text = "VBEB Calculation (Noise Map)"
                End Select
                Me.Focus()
                Button1.Enabled = False
                Label3.Text = ""
                Label4.Text = ""
                tRKern = New RKern(Nothing)
                BackgroundWorker1.RunWorkerAsync(tRKern)

            End If
        End If


    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        ' Runs on the worker thread. UI updates during the run arrive only through the RKern event
        ' handlers.
        Dim t As RKern = e.Argument
        t.ParaEinstellung()
        If t.Load_Calc_XML(ProjSetup.General.PathToCalculationFolder & "\CalcXML.xml", False, Nothing) Then
            ' Raster, VGrid and BNM are matched with Contains, so a type string holding several of
            ' them runs each matching branch in this order. VBEB and VBEB_LK need exact equality,
            ' so "VBEB_LK" never enters the VBEB branch.
            If t.Setup.CalcArt.Contains("Raster") Then
                t.SAOSBerechnung()
            End If
            If t.Setup.CalcArt.Contains("VGrid") Then
                t.BerechnungsVorbereitung()
                t.CalcVGrid(t.Setup.VGrid_Path, t.Setup.VGrid_Raster_Width)
            End If
            If t.Setup.CalcArt.Contains("BNM") Then
                t.BerechnungsVorbereitung()
                t.CalcGebLK()
            End If

            If t.Setup.CalcArt = "VBEB" Then
                t.BerechnungsVorbereitung()
                t.CalcBelastetenzahlen_VBEB(True)

            End If
            If t.Setup.CalcArt = "VBEB_LK" Then
                t.BerechnungsVorbereitung()
                t.CalcBelastetenzahlen_VBEB(False)
            End If

            ' The protocol is written on both paths, so errors raised while loading the file are
            ' recorded too.
            t.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
            t.KalkEnde()
            ' Marks the result as cancelled so that RunWorkerCompleted shows the cancel message
            ' instead of opening results.
            If BackgroundWorker1.CancellationPending Then e.Cancel = True
        Else
            t.MessageList.WriteXML(ProjSetup.General.PathToResultsFolder & "\" & ProjSetup.General.ProjectName & "_Protokoll.XML")
            MsgBox("Error in the calculation-file Calc_XML.xml!", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        Form1.RasterToolStripMenuItem.Enabled = True
        Form1.BuildingNoiseMapToolStripMenuItem.Enabled = True
        Form1.VerticalGridToolStripMenuItem.Enabled = True
        Form1.VBEBBelastetenzahlenToolStripMenuItem.Enabled = True
        ' Set before any message box, so a later close neither prompts nor tries to cancel again.
        closeflag = True
        Button1.Enabled = True
        ' An exception thrown in DoWork arrives here as e.Error. The building noise map opens only
        ' after a run that was neither cancelled nor failed.
        If e.Error IsNot Nothing Then
            MsgBox(e.Error.Message, MsgBoxStyle.Critical)
        ElseIf e.Cancelled Then
            MsgBox("Berechnug Abgebrochen!", MsgBoxStyle.Information)
        Else
            If CalcArt = "BNM" Then
                Funktionen.ShowBuildingNoiseMap(ProjSetup.GebLK.SavePath)
            End If
        End If
        ' Completes a close that was deferred while the worker was busy.
        If closeAfterRun Then Me.Close()

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub

End Class
