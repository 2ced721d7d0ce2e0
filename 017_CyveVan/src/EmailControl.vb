' Collects a recipient, subject and body for an email and sends it through ApplicationState, along
' with any attachment paths given at construction. The send button validates the address and picks
' the attachment or plain send call depending on whether attachments exist. It then either shows a
' notification and closes, or shows the returned message. Option Compare Text makes string
' comparisons in this file case-insensitive. Two helpers turn bytes into base64url text and write
' a MailMessage into a MemoryStream by reflection.
Option Compare Text
Imports System.IO
Imports System.Reflection
Public Class EmailControl
    ''' <summary>
    ''' This is Nothing when the parameterless constructor is used, so SendBTN_Click checks for
    ''' Nothing and for an empty list before choosing the attachment send.
    ''' </summary>
    Private AttachFiles As List(Of String)

    Private newmsg As System.Net.Mail.MailMessage
    Private server As String
    Private port As Long
    Private username As String
    Private password As String

    Public Sub New(pAttachFiles As List(Of String))
        InitializeComponent()
        AttachFiles = pAttachFiles
        If (Not AttachFiles Is Nothing) Then
            For Each fl In AttachFiles
                ' Only base names go into the disabled box; for example, C:\docs\report.pdf and
                ' notes.txt give "report; notes; ".
                AttachTXT.Text = AttachTXT.Text & Path.GetFileNameWithoutExtension(fl) & ";" & " "
            Next
        End If
         
        AttachTXT.Enabled = False
    End Sub


    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub SendBTN_Click(sender As Object, e As EventArgs) Handles SendBTN.Click
        Dim bisValid As Boolean
        Dim retVal


        ' Disabled to block repeat sends while this handler runs; it is turned back on before each
        ' exit.
        SendBTN.Enabled = False

        bisValid = ToTXT.Text.IsValidEmail

        If (Not bisValid) Then
            MessageBox.Show("You must enter a valid email address" & Environment.NewLine & _
                            String.Format("You entered {0} ", ToTXT.Text.ToUpper) & Environment.NewLine, _
                            "Contoso DDM", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Hand)
            SendBTN.Enabled = True


            Exit Sub
        Else
            Try
                Dim password As String = ""
                Dim u As String = ApplicationState.PrepName
                Dim p As String = ApplicationState.sSU70
                Dim RetMsg As String
                RetMsg = "    "
                Dim ccc As Integer = RetMsg.Length
                Dim mTo As String = ToTXT.Text
                Dim sssubject As String = SubjectTXT.Text
                Dim bodytext As String = BodyTXT.Text
                If (Not AttachFiles Is Nothing) Then
                    If (AttachFiles.Count > 0) Then
                        Dim af As Integer = AttachFiles.Count
                        Dim fl As String = ""
                        For Each f As String In AttachFiles
                            ' Paths are joined with a trailing separator and their count is passed
                            ' alongside; for example, two files give "a.pdf|b.txt|" with af = 2.
                            fl &= f & "|"
                        Next
                        Dim hwnd As UInteger = CUInt(CInt(Me.Handle))
                        retVal = ApplicationState.SendBelritecEmailAttachments(p, u, fl, af, mTo, password, sssubject, bodytext, RetMsg, CInt(hwnd))

                    Else
                        retVal = ApplicationState.SendBelritecEmail(p, u, mTo, password, sssubject, bodytext, RetMsg)
                    End If
                Else
                    retVal = ApplicationState.SendBelritecEmail(p, u, mTo, password, sssubject, bodytext, RetMsg)
                End If
              
                ' A zero result means success. Otherwise RetMsg is shown, unless it mentions that
                ' no email account is set up, which is matched after lowercasing.
                If (retVal = 0) Then
                    Dim msg As String = "Your Email has been sent to:" & mTo
                    Dim Nmsg = New NotifyMsg
                    With Nmsg
                        .MessageText = msg
                        .timeToDisplay = 2500
                        .Display()
                        .Dispose()
                        Me.Close()
                    End With
                Else
                    Dim msg As String = RetMsg
                    If Not (msg.ToLower.Contains("no email account setup")) Then
                        MsgBox(msg, MsgBoxStyle.Information, "Contoso Documents")
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
            SendBTN.Enabled = True
            Exit Sub
        End If
    End Sub


    Private Function base64UrlEncode(input As Byte()) As String
        ' Standard base64 made URL-safe: the bytes FB FF encode to "+/8=", which becomes "-_8".
        Return Convert.ToBase64String(input).Replace("+", "-").Replace("/", "_").Replace("=", "")
    End Function

    Private Function ConvertMailMessageToMemoryStream(message As System.Net.Mail.MailMessage) As MemoryStream
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim assembly As Assembly = GetType(System.Net.Mail.SmtpClient).Assembly
        Dim mailWriterType As Type = assembly.[GetType]("System.Net.Mail.MailWriter")
        Dim fileStream As MemoryStream = New MemoryStream()
        Dim mailWriterContructor As ConstructorInfo = mailWriterType.GetConstructor(flags, Nothing, New Type() {GetType(System.IO.Stream)}, Nothing)
        ' The internal MailWriter is built over the MemoryStream, so the message is written into
        ' memory instead of being sent.
        Dim mailWriter As Object = mailWriterContructor.Invoke(New Object() {fileStream})
        Dim sendMethod As MethodInfo = GetType(System.Net.Mail.MailMessage).GetMethod("Send", flags)

        ' The internal Send method is called with two or three arguments to match its parameter
        ' count, and each extra flag is passed as True.
        If sendMethod.GetParameters().Count = 2 Then
            sendMethod.Invoke(message, flags, Nothing, New Object() {mailWriter, True}, Nothing)
        Else
            sendMethod.Invoke(message, flags, Nothing, New Object() {mailWriter, True, True}, Nothing)
        End If

        Dim closeMethod As MethodInfo = mailWriter.[GetType]().GetMethod("Close", flags)
        closeMethod.Invoke(mailWriter, flags, Nothing, New Object() {}, Nothing)
        Return fileStream
    End Function

End Class
