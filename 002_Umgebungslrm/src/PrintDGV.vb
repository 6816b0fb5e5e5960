''' <summary>
''' Prints a table of the GUI with the kernel's routine (Rechenkern.PrintDGV), so GUI and kernel
''' tables print alike.
''' </summary>
Public Module PrintDGV
    Public Sub Print_DataGridView(ByVal dgv As DataGridView, Optional ByVal Titel As String = Nothing)
        Rechenkern.PrintDGV.Print_DataGridView(dgv, , Titel)
    End Sub
End Module
