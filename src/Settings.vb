Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' Under Mono the settings provider writes a setting that was never assigned as an empty
        ''' value, so the default font and colours would be lost on the next start. Assigning
        ''' them before each save writes them out as they are.
        ''' </summary>
        Private Sub MySettings_SettingsSaving(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            Me.FontStyle = Me.FontStyle
            Me.FontColor = Me.FontColor
            Me.BackColor = Me.BackColor
        End Sub

    End Class

End Namespace
