''' <summary>
''' Edits the outgoing-mail settings held in My.Settings. Load copies the stored server, port,
''' username, password and sender name into the text boxes, and a preset picked in the combo box
''' fills only the server and port. Save parses the port, writes every box back to the settings,
''' marks SMTP as in use and closes the form.
''' </summary>
Public Class EmailSetup

    ''' <summary>
    ''' The port box must hold a whole number; with other text nothing is saved and the
    ''' dialog stays open.
    ''' </summary>
    Private Sub SaveBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveBTN.Click
        Dim port As Integer
        If Not Integer.TryParse(PortTXT.Text, port) Then Return
        ' This flag is set to True on every successful save and is never cleared here.
        My.Settings.emailusesmtp = True
        My.Settings.emailserver = ServerTXT.Text
        My.Settings.emailport = port
        My.Settings.emailusername = UsernameTXT.Text
        My.Settings.emailpassword = PasswordTXT.Text
        My.Settings.emailfromName = FromNameTXT.Text
        Me.Close()
    End Sub

    Private Sub EmailSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ServerTXT.Text = My.Settings.emailserver
        ' The stored integer becomes text (587 shows as "587"), which Save parses back.
        PortTXT.Text = My.Settings.emailport
        UsernameTXT.Text = My.Settings.emailusername
        PasswordTXT.Text = My.Settings.emailpassword
        FromNameTXT.Text = My.Settings.emailfromName

    End Sub

    Private Sub CommonSMTPCMB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommonSMTPCMB.SelectedIndexChanged
        ' An index of -1 or above 3 matches no case and leaves both boxes as they were.
        Select Case CommonSMTPCMB.SelectedIndex
            Case 0  'yahoo!
                ServerTXT.Text = "smtp.mail.yahoo.com"
                PortTXT.Text = "587"
            Case 1 'gmail
                ServerTXT.Text = "smtp.gmail.com"
                PortTXT.Text = "587"
            Case 2 '1040.com
                ServerTXT.Text = "email.1040.com"
                PortTXT.Text = "587"
            Case 3 'me.com
                ServerTXT.Text = "smtp.me.com"
                PortTXT.Text = "587"
        End Select
    End Sub
End Class
