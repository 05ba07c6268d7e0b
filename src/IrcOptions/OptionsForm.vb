Namespace IrcOptions
    ''' <summary>
    ''' The options screen: the server's address and port, the nick, the password and the two
    ''' choices, saved in the settings file that LoadSettings and GetConnData read.
    ''' </summary>
    Public Class OptionsForm

        Private Sub form_load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.MinimizeBox = False
            ' Settings are reloaded from the file first, so the fields show its saved values.
            AppState.AppState.LoadSettings()
            ServerText.Text = AppState.AppState.VServerIP
            PortText.Text = AppState.AppState.VServerPort.ToString
            NickText.Text = AppState.AppState.VNick
            PasswordText.Text = AppState.AppState.VPassword
            ClassicStyleCheck.Checked = AppState.AppState.ShowClassicStyle
            RememberUserCheck.Checked = AppState.AppState.RememberUser
        End Sub

        Private Sub ok_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
            ' A port that is not numeric aborts before anything is saved.
            If Not IsNumeric(PortText.Text) Then
                MsgBox("The port must be a number.", MsgBoxStyle.Critical)
                Exit Sub
            End If
            AppState.AppState.SaveValue("ServerIP", ServerText.Text.Trim)
            AppState.AppState.SaveValue("ServerPort", PortText.Text.Trim)
            AppState.AppState.SaveValue(TextDecoder.StringDecoder.passWord_64(""), NickText.Text.Trim)
            ' The password is saved exactly as typed, while the other text fields are trimmed.
            AppState.AppState.SaveValue("Password", PasswordText.Text)
            AppState.AppState.SaveValue("ShowClassicStyle", ClassicStyleCheck.Checked.ToString)
            AppState.AppState.SaveValue("RememberUser", RememberUserCheck.Checked.ToString)
            ' The file is written, then the settings are read back so the AppState values match
            ' what was just saved.
            AppState.AppState.SettingsFile.Save()
            AppState.AppState.LoadSettings()
            Close()
        End Sub

        Private Sub cancel_click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
            Me.Close()
        End Sub

    End Class
End Namespace
