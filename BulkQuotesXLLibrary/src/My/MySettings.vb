Namespace My

    ''' <summary>
    ''' Mono's settings provider writes a setting that still holds its default value as an empty
    ''' text, and a string setting then reads back empty. Each setting is given its own value again
    ''' just before a save, so every one is written as it stands.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each setting As Global.System.Configuration.SettingsProperty In Me.Properties
                Me(setting.Name) = Me(setting.Name)
            Next
        End Sub

    End Class

End Namespace
