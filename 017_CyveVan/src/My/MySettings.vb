' Transcodes the emailpassword setting in place, reading its text as UTF-16 after loading and
' reversing that step before saving.
Namespace My

    Partial Friend NotInheritable Class MySettings

        Private Sub MySettings_SettingsLoaded(sender As Object, e As System.Configuration.SettingsLoadedEventArgs) Handles Me.SettingsLoaded
            ' Each two ASCII bytes form one UTF-16 character, so a stored "ab" (0x61, 0x62) loads
            ' as U+6261.
            Dim unicodeBytes As Byte() = System.Text.Encoding.ASCII.GetBytes(MySettings.Default.emailpassword)
            MySettings.Default.emailpassword = System.Text.Encoding.Unicode.GetString(unicodeBytes)
        End Sub

        Private Sub MySettings_SettingsSaving(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.SettingsSaving
            ' Splits each character back into its two bytes, so U+6261 is saved as "ab" again.
            Dim unicodeBytes As Byte() = System.Text.Encoding.Unicode.GetBytes(MySettings.Default.emailpassword)
            MySettings.Default.emailpassword = System.Text.Encoding.ASCII.GetString(unicodeBytes)
        End Sub
    End Class

End Namespace
