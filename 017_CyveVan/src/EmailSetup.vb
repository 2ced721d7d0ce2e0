''' <summary>
''' A settings form for outgoing e-mail. Load copies the stored values into the fields, and the
''' preset list fills in a server and port. The port box accepts only digit keys. Save writes every
''' field back to My.Settings and closes the form.
''' </summary>
Public Class EmailSetup
    Private Sub SaveBTN_Click(sender As Object, e As EventArgs) Handles SaveBTN.Click
        ' The checkbox choice and the server, login and sender fields are stored here.
        My.Settings.emailusesmtp = SMTPCHK.Checked
        My.Settings.emailserver = ServerTXT.Text
        ' Val reads leading digits only, so "587abc" becomes 587 and empty or non-numeric text
        ' becomes 0.
        My.Settings.emailport = Val(PortTXT.Text)
        My.Settings.emailusername = UsernameTXT.Text
        My.Settings.emailpassword = PasswordTXT.Text
        My.Settings.emailfromName = FromNameTXT.Text
        Me.Close()


    End Sub

    Private Sub EmailSetup_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SMTPCHK.Checked = My.Settings.emailusesmtp
        ServerTXT.Text = My.Settings.emailserver
        PortTXT.Text = My.Settings.emailport


        UsernameTXT.Text = My.Settings.emailusername
        PasswordTXT.Text = My.Settings.emailpassword

        FromNameTXT.Text = My.Settings.emailfromName
    End Sub

    Private Sub CommonSMTPCMB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CommonSMTPCMB.SelectedIndexChanged
        Dim index As Integer = CommonSMTPCMB.SelectedIndex
        ' With nothing selected the index is -1, which matches no case and leaves the fields
        ' unchanged.
        Select Case index
            Case 0 'yahoo
                ServerTXT.Text = "smtp.mail.yahoo.com"
                PortTXT.Text = "587"
            Case 1 'google
                ServerTXT.Text = "smtp.gmail.com"
                PortTXT.Text = "587"
            Case 2 'taxmail
                ServerTXT.Text = "smtp.taxmail.example"
                PortTXT.Text = "587"
            Case 3 'iCloud
                ServerTXT.Text = "smtp.me.com"
                PortTXT.Text = "587"
            Case 4 'Outlook
                ServerTXT.Text = "smtp.live.com"
                PortTXT.Text = "587"
            Case 5 'blank
                ServerTXT.Text = ""
                PortTXT.Text = ""
        End Select

    End Sub


    Private Sub PortTXT_TextChanged(sender As Object, e As KeyEventArgs) Handles PortTXT.KeyDown
        Dim suppressKey As Boolean = False


        ' Anything outside the top-row and keypad digits is suppressed unless it is Backspace, so
        ' Delete and the arrow keys are blocked too.
        If e.KeyCode < Keys.D0 OrElse Keys.D9 < e.KeyCode Then
            If Not ((Keys.NumPad0 <= e.KeyCode) AndAlso (e.KeyCode <= Keys.NumPad9)) Then
                If e.KeyCode <> Keys.Back Then
                    suppressKey = True
                End If
            End If
        End If

        ' Blocks shifted top-row digits such as Shift+5. The exact comparison means Shift combined
        ' with Ctrl is not caught here.
        If Control.ModifierKeys = Keys.Shift Then
            suppressKey = True
        End If

        ' Suppressing the key press keeps the character out of the text box.
        e.SuppressKeyPress = suppressKey
    End Sub
End Class
