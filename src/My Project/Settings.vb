Namespace My
    ''' <summary>
    ''' Under Mono, a setting that still holds its default is saved as an empty value, which then
    ''' replaces the default at the next start. Assigning each setting its own value before saving
    ''' stores the value itself.
    ''' </summary>
    Partial Friend NotInheritable Class MySettings

        Private Sub MySettings_SettingsSaving(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each Prop As System.Configuration.SettingsProperty In Me.Properties
                Me(Prop.Name) = Me(Prop.Name)
            Next
        End Sub

    End Class
End Namespace
