Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Sets every setting to its own value before it is saved: Mono writes a setting that still
        ''' holds its default as an empty value, and the next start reads that instead.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each Einstellung As System.Configuration.SettingsProperty In Me.Properties
                Me(Einstellung.Name) = Me(Einstellung.Name)
            Next
        End Sub

    End Class

End Namespace
