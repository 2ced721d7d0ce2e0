' Form that fills in a notification email and sends it. The two-argument constructor fills the To,
' subject and body fields, and can send right away when settings ask to skip the screen; otherwise
' the Send button starts SendEmail. SendEmail passes the recipient, subject and body text to
' SendBelritecEmail. It then shows a brief notice on success or the returned error text, and
' closes the form. Both constructors read ApplicationState.Form1.settings, and two helpers handle
' URL-safe base64 and writing a MailMessage into a memory stream.
Imports System.Net.Mail
Imports System.IO


Public Class EmailControl

    Private AttachFiles() As String
    Private newmsg As MailMessage
    Private server As String
    Private port As Long
    Private username As String
    Private password As String
    Public Sub New(ByVal toEmail As String, ByVal body As String)

        ' This call is required by the designer.
        InitializeComponent()
        ToTXT.Text = toEmail
        If Not IsNothing(ApplicationState.Form1.settings) Then
            SubjectTXT.Text = ApplicationState.Form1.settings.EmailSubject
        End If

        ' The body is loaded as RTF, but SendEmail sends BodyTXT.Text, so only the plain text goes
        ' out.
        BodyTXT.Rtf = body
        Dim sTmp As String
        sTmp = ""
        If Not IsNothing(ApplicationState.Form1.settings) Then sTmp = ApplicationState.Form1.settings.EmailSubject
        ' A missing, blank or whitespace-only subject setting falls back to the default text.
        If IsNothing(sTmp) OrElse sTmp.Trim = "" Then
            SubjectTXT.Text = "Appointment notification from your preparer"
        Else
            SubjectTXT.Text = sTmp
        End If

        ' When this setting is on, the email is sent from inside the constructor before the form
        ' is ever shown.
        If Not IsNothing(ApplicationState.Form1.settings) AndAlso ApplicationState.Form1.settings.SendEmailShowNoScreen Then 'We don't want to display our email screen and just send the email.
            SendEmail(toEmail)
        End If
    End Sub
    ''' <summary>
    ''' This constructor reads settings without a null check, so settings must already exist, and
    ''' CLng throws if EmailPort is not numeric.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        server = ApplicationState.Form1.settings.EmailServer
        port = CLng(ApplicationState.Form1.settings.EmailPort)
        username = ApplicationState.Form1.settings.EmailUserName
        password = ApplicationState.Form1.settings.EmailPassword

    End Sub
    Private Sub SendBTN_Click(sender As Object, e As EventArgs) Handles SendBTN.Click
        Dim ToEmail As String
        ToEmail = ToTXT.Text
        ' Sending disables the button to stop double sends, and only the empty-address path turns
        ' it back on.
        SendBTN.Enabled = False
        SendEmail(ToEmail)
    End Sub
    Private Sub SendEmail(ByVal ToEmail As String)


        ' A blank or whitespace-only address returns early and leaves the form open for
        ' correction.
        If ToEmail.Trim = "" Then
            MsgBox("Please enter a valid email address.", MsgBoxStyle.Information, "MibeRex")
            SendBTN.Enabled = True
            Return
        End If
        Try


            Dim iReturnVal As Integer
            Dim sErrMsg As String
            Dim sTmp As String
            Dim sTmp1 As String
            Dim sTmp2 As String
            sTmp = ""
            Dim sBody As String
            Dim sSubject As String

            sTmp1 = PrepName
            sTmp2 = sSU70
            sErrMsg = "    "
            Dim lLen As Integer

            lLen = sErrMsg.Length
            sTmp = ToEmail
            sSubject = SubjectTXT.Text
            sBody = BodyTXT.Text
            ' A return of zero means success; for any other value, sErrMsg is read back as the
            ' error text.
            iReturnVal = SendBelritecEmail(sTmp2, sTmp1, sTmp, "", sSubject, sBody, sErrMsg)


            If iReturnVal = 0 Then
                Dim Msg As String
                Msg = "Your Email has been sent to:" & sTmp

                Dim n As New NotifyMsg
                n.MessageText = Msg
                ' The success notice shows for 2500 milliseconds.
                n.timeToDisplay = 2500
                n.Display()
                n.Dispose()
                Me.Close()
            Else
                sTmp = sErrMsg
                ' The check ignores case, and errors containing this phrase are dropped with no
                ' message box.
                If sTmp.ToLower.Contains("no email account setup") Then


                Else
                    MsgBox(sTmp, MsgBoxStyle.Information, "Belritec Document Manager")
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "MibeRex Email")
        End Try
        ' Any attempt that gets past the address check closes the form, whether or not it
        ' succeeded.
        Me.Close()
    End Sub
    Private Function base64UrlEncode(ByVal input As Byte()) As String
        'converts and returns a base64String and urlEncodes it for use in a URL
        Return Convert.ToBase64String(input).Replace("+", "-").Replace("/", "_").Replace("=", "")
    End Function
    Private Function ConvertMailMessageToMemoryStream(ByVal message As MailMessage) As MemoryStream
        Dim assembly = GetType(System.Net.Mail.SmtpClient).Assembly
        Dim mailWriterType = assembly.GetType("System.Net.Mail.MailWriter")

        Dim memoryStream = New System.IO.MemoryStream()
        ' MailWriter is an internal framework type, so reflection builds it over the memory
        ' stream.
        Dim mailWriter = mailWriterType.GetConstructor(System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New System.Type() {GetType(System.IO.Stream)}, Nothing).Invoke(New Object() {memoryStream})

        ' The internal Send's parameter count decides the call: with two parameters it passes
        ' (writer, True), otherwise (writer, True, True).
        If GetType(System.Net.Mail.MailMessage).GetMethod("Send", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).GetParameters().Count = 2 Then
            GetType(System.Net.Mail.MailMessage).GetMethod("Send", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).Invoke(message, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New Object() {mailWriter, True}, Nothing)
        Else
            GetType(System.Net.Mail.MailMessage).GetMethod("Send", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).Invoke(message, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New Object() {mailWriter, True, True}, Nothing)
        End If

        ' Closing the writer flushes the message into the stream before the stream is returned.
        mailWriter.GetType().GetMethod("Close", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).Invoke(mailWriter, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic, Nothing, New Object() {}, Nothing)

        Return memoryStream

    End Function

    Private Sub SetupBTN_Click(sender As Object, e As EventArgs)
        Dim fm As New EmailSetup
        ' The setup dialog is shown modally, so this handler waits until it closes.
        fm.ShowDialog()


    End Sub

End Class
