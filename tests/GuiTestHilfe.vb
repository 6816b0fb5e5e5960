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
    ''' My.Forms.Form1, whose Load runs the start-up).
    ''' </summary>
    Public Function Hauptfenster() As Umgebungslärm.Form1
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

End Module
