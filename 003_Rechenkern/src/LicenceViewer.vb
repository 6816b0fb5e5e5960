''' <summary>
''' Shows the licence state of this machine: holder, validity, demo or full version, modules and
''' the machine fingerprint.
''' </summary>
Public Class LicenceViewer
    Inherits Form

    Public Sub New()
        Me.Text = "Licence"
        Me.Size = New Size(450, 350)
        Me.StartPosition = FormStartPosition.CenterParent
        ' The licence state is read once, when the form is built, so a change only shows after a
        ' new LicenceViewer is created.
        Dim val As New Modul_Validation("/MAPANDGIS")
        Dim sb As New System.Text.StringBuilder
        sb.AppendLine("Company: " & val.Company)
        sb.AppendLine("Licence valid: " & val.Lizenz_OK)
        sb.AppendLine("Demo version: " & val.IS_Demo_Version)
        sb.AppendLine("Expire date: " & val.GetExpireDate)
        For Each name As String In val.get_list_of_Module_names
            ' There is one line for each module name that the validation object lists.
            sb.AppendLine("Module " & name & ": " & val.get_Modul_Status(name).ToString)
        Next
        sb.AppendLine("Fingerprint: " & Security.FingerPrint.Value())
        ' An error line is added only when the validation has reported one.
        If val.Fehlermeldung <> "" Then sb.AppendLine(val.Fehlermeldung)
        Dim text As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Vertical, .Text = sb.ToString}
        Me.Controls.Add(text)
    End Sub
End Class
