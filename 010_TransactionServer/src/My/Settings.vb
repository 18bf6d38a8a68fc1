Namespace My

    Partial Friend NotInheritable Class MySettings

        ' Under Mono the settings provider saves a setting that still holds its default value as an
        ' empty value, which reads back as "" on the next start. Assigning each such value to
        ' itself before saving makes it saved as what it is.
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each value As Global.System.Configuration.SettingsPropertyValue In PropertyValues
                If value.UsingDefaultValue Then Me(value.Name) = value.PropertyValue
            Next
        End Sub
    End Class
End Namespace
