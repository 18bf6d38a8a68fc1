Namespace My

    Partial Friend NotInheritable Class MySettings

        ' Under Mono the settings provider saves a setting that still holds its default value, or
        ' that was not read yet, as an empty value, which reads back as "" on the next start.
        ' Reading each setting and assigning it to itself before saving makes it saved as what it is.
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each setting As Global.System.Configuration.SettingsProperty In Properties
                Me(setting.Name) = Me(setting.Name)
            Next
        End Sub
    End Class
End Namespace
