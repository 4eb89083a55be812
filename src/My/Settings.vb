Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Under Mono, Save writes every setting whose value was not assigned as empty, so the
        ''' defaults would read "" after a restart. Assigning each value to itself before saving
        ''' makes Save write the values in force.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each prop As System.Configuration.SettingsProperty In Me.Properties
                Me(prop.Name) = Me(prop.Name)
            Next
        End Sub
    End Class
End Namespace
