Namespace My

    Partial Friend NotInheritable Class MySettings

        ' Mono's settings provider writes every setting not changed in this run as an empty
        ' value, which would replace its default at the next start; setting each to its own
        ' value before a save writes them all.
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each p As System.Configuration.SettingsProperty In Me.Properties
                Me(p.Name) = Me(p.Name)
            Next
        End Sub
    End Class
End Namespace
