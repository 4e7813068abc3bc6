Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono saves a user setting that has not been set in this run as an empty value, which reads
        ''' back as an empty colour or font, so each one is set to its own value before a save.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each setting As System.Configuration.SettingsProperty In Properties
                If setting.Attributes.Contains(GetType(System.Configuration.UserScopedSettingAttribute)) Then Me(setting.Name) = Me(setting.Name)
            Next
        End Sub
    End Class
End Namespace
