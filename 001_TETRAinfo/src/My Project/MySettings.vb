Imports System.Configuration

Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Mono's settings provider writes a setting that still holds its default as an empty value,
        ''' and an empty value reads back as Color.Empty, so every colour would be lost after the
        ''' first start. Each setting is therefore given its value before it is written.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            For Each P As SettingsProperty In Properties
                Me(P.Name) = Me(P.Name)
            Next
        End Sub
    End Class
End Namespace
