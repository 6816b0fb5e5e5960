Imports System.Reflection
Imports System.Windows.Forms

' The GUI tests open the main window (a default instance, as the program does); they run one after another.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the GUI tests share: the main window started as the program starts it, and a control found by name.
''' </summary>
Public Module GuiTestHilfe

    ''' <summary>
    ''' The main window, started as the program starts it (My.Application shows the default instance
    ''' My.Forms.Form1, whose Load runs the start-up), with visual styles on as My.Application turns them on.
    ''' </summary>
    Public Function Hauptfenster() As Umgebungslärm.Form1
        Application.EnableVisualStyles()
        Dim MyProject As Type = GetType(Umgebungslärm.Form1).Assembly.GetType("Umgebungslärm.My.MyProject")
        Dim Formulare As Object = MyProject.GetProperty("Forms", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing)
        Dim Form1 As Umgebungslärm.Form1 = CType(Formulare.GetType.GetProperty("Form1").GetValue(Formulare), Umgebungslärm.Form1)
        Form1.Show()
        Application.DoEvents()
        Return Form1
    End Function

    Public Function Steuerelement(Of T As Control)(ByVal Formular As Control, ByVal Name As String) As T
        Return CType(Formular.Controls.Find(Name, True)(0), T)
    End Function

    ''' <summary>
    ''' A right-click on a cell of a grid, sent as the window messages of the mouse button (Mono then
    ''' moves to the cell, or begins its edit if it is the current one, and opens the grid's menu).
    ''' </summary>
    Public Sub Rechtsklick(ByVal Tabelle As DataGridView, ByVal Spalte As String, ByVal Zeile As Integer)
        Application.DoEvents()
        Dim Zelle As System.Drawing.Rectangle = Tabelle.GetCellDisplayRectangle(Tabelle.Columns(Spalte).Index, Zeile, False)
        Dim Ort As New IntPtr((Zelle.X + 5) Or ((Zelle.Y + 5) << 16))
        Dim WndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        WndProc.Invoke(Tabelle, {Message.Create(Tabelle.Handle, &H204, New IntPtr(2), Ort)}) ' WM_RBUTTONDOWN, MK_RBUTTON
        WndProc.Invoke(Tabelle, {Message.Create(Tabelle.Handle, &H205, IntPtr.Zero, Ort)}) ' WM_RBUTTONUP
    End Sub

    ''' <summary>
    ''' Runs Aktion on the next modal dialog of type T (one that the code under test is about
    ''' to open), from a timer of the dialog's message loop. A failing Aktion closes the dialog.
    ''' </summary>
    Public Sub Bedienen(Of T As Form)(ByVal Aktion As Action(Of T))
        Dim Uhr As New Timer With {.Interval = 50}
        AddHandler Uhr.Tick, Sub()
                                 Dim Dialog As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                 If Dialog Is Nothing Then Exit Sub
                                 Uhr.Stop()
                                 Try
                                     Aktion(Dialog)
                                 Finally
                                     If Dialog.Visible Then Dialog.Close()
                                 End Try
                             End Sub
        Uhr.Start()
    End Sub

    ''' <summary>
    ''' Presses Taste in the control Ziel as the message loop hands a key on: the key-down goes through
    ''' the control's key preprocessing (where a grid takes Enter and Tab) and, if left there, to the
    ''' control; the key-up goes to the control (and a form with KeyPreview), or to its parent once the
    ''' key has closed it (a grid's cell editor).
    ''' </summary>
    Public Sub Druecken(ByVal Ziel As Control, ByVal Taste As Keys)
        Dim Elter As Control = Ziel.Parent
        Dim Unten As Message = Message.Create(Ziel.Handle, &H100, New IntPtr(Taste), IntPtr.Zero) ' WM_KEYDOWN
        If Ziel.PreProcessControlMessage(Unten) <> PreProcessControlState.MessageProcessed Then Ziel.WindowTarget.OnMessage(Unten)
        If Ziel.IsDisposed Then Ziel = Elter
        Dim Oben As Message = Message.Create(Ziel.Handle, &H101, New IntPtr(Taste), IntPtr.Zero) ' WM_KEYUP
        Ziel.WindowTarget.OnMessage(Oben)
    End Sub

    ''' <summary>
    ''' Answers the next message box (MsgBox) that the code under test shows, from a timer (returned, to be
    ''' stopped where a box may not come).
    ''' </summary>
    Public Function Antworten(ByVal Antwort As MsgBoxResult) As Timer
        Dim Uhr As New Timer With {.Interval = 50}
        AddHandler Uhr.Tick, Sub()
                                 Dim Box As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.GetType.Name = "MessageBoxForm")
                                 If Box Is Nothing Then Exit Sub
                                 Uhr.Stop()
                                 Box.DialogResult = CType(Antwort, DialogResult)
                             End Sub
        Uhr.Start()
        Return Uhr
    End Function

End Module
