Imports System.Collections.Specialized
Public Class Form1
    Private Declare Function UrlMkSetSessionOption Lib "urlmon.dll" (
      ByVal dwOption As Integer, ByVal pBuffer As String, ByVal dwBufferLength As Integer,
      ByVal dwReserved As Integer) As Integer
    Const URLMON_OPTION_USERAGENT = &H10000001

    ''' <summary>
    ''' Sets the user agent that urlmon sends for this process's session, which includes requests
    ''' made by the WebBrowser control; the length passed is the string's character count.
    ''' </summary>
    Public Sub ChangeUserAgent(ByVal Agent As String)
        UrlMkSetSessionOption(URLMON_OPTION_USERAGENT, Agent, Agent.Length, 0)
    End Sub

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' CommandLineArgs leaves out the program name, so index 0 must hold the account number and
        ' index 1 the password; with fewer than two arguments the form closes without contacting
        ' the server.
        If My.Application.CommandLineArgs.Count < 2 Then
            MsgBox("Invalid arguments passed.  Arguments = " & Command(), MsgBoxStyle.Critical, "Invalid Arguments")
            Me.Close()
        Else
            Using oWebClient As System.Net.WebClient = New System.Net.WebClient
                Dim PWDVar As String
                Dim FromStr As System.Byte()
                Dim ResultByes() As Byte
                Dim postParameters As NameValueCollection
                PWDVar = My.Application.CommandLineArgs(1)
                ' The password is XOR-encoded, trimmed, UTF-8 encoded and then sent as Base64 in
                ' the PWD field.
                PWDVar = Encode(PWDVar).Trim()
                FromStr = System.Text.Encoding.UTF8.GetBytes(PWDVar)
                postParameters = New NameValueCollection()
                postParameters.Add("ACCTNUM", My.Application.CommandLineArgs(0))
                postParameters.Add("PWD", Convert.ToBase64String(FromStr))
                ResultByes = oWebClient.UploadValues("http://rtpatch.fabrikam.example/ValidateUserB64.asp", postParameters)
                ' The reply is decoded as UTF-8 and compared exactly: "INVALID" gives a fixed
                ' login message, and any text other than "VALID" is shown to the user as the
                ' error.
                If System.Text.Encoding.UTF8.GetString(ResultByes) = "INVALID" Then
                    MsgBox("An invalid Account Number and/or e-File Password has been entered in Setup ERO. You must correct this before you can access Chat Support.", MsgBoxStyle.Critical, "Invalid Login")
                    Me.Close()
                    ' Exit Sub skips the navigation after the Using block, so a rejected login
                    ' never opens the chat page.
                    Exit Sub
                ElseIf System.Text.Encoding.UTF8.GetString(ResultByes) <> "VALID" Then
                    MsgBox(System.Text.Encoding.UTF8.GetString(ResultByes), MsgBoxStyle.Critical, "Fabrikam Chat")
                    Me.Close()
                    Exit Sub
                End If
            End Using
            ' The user agent must be set before Navigate so the first chat request already carries
            ' it.
            ChangeUserAgent("Mozilla/5.0 (IE 11.0; Windows NT 6.3; Trident/7.0; .NET4.0E; .NET4.0C; rv:11.0) like Gecko")
            WebBrowser1.Navigate("https://chatlink.fabrikam.example")
        End If
    End Sub

    Private Sub WebBrowser1_ProgressChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserProgressChangedEventArgs) Handles WebBrowser1.ProgressChanged

    End Sub

    ''' <summary>
    ''' Adds a script to the page head that defines CallThis, then runs it to clear
    ''' window.onbeforeunload so leaving the page raises no prompt; does nothing when no document or
    ''' head exists yet.
    ''' </summary>
    Private Sub injectAlertBlocker()
        If WebBrowser1.Document IsNot Nothing AndAlso WebBrowser1.Document.GetElementsByTagName("head").Count > 0 Then
            Dim head As HtmlElement = Me.WebBrowser1.Document.GetElementsByTagName("head")(0)
            Dim scriptEl As HtmlElement = Me.WebBrowser1.Document.CreateElement("script")
            scriptEl.SetAttribute("type", "text/javascript")
            Dim script As String = "function CallThis(){window.onbeforeunload = function() {};};"
            scriptEl.SetAttribute("text", script)
            head.AppendChild(scriptEl)
            Me.WebBrowser1.Document.InvokeScript("CallThis")
        End If
    End Sub

    ''' <summary>
    ''' The same injection runs on several browser events, so a page that sets onbeforeunload again
    ''' is cleared again later.
    ''' </summary>
    Private Sub WebBrowser1_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs) Handles WebBrowser1.DocumentCompleted
        injectAlertBlocker()
    End Sub

    Private Sub WebBrowser1_DocumentTitleChanged(sender As Object, e As EventArgs) Handles WebBrowser1.DocumentTitleChanged
        injectAlertBlocker()
    End Sub

    Private Sub WebBrowser1_StatusTextChanged(sender As Object, e As EventArgs) Handles WebBrowser1.StatusTextChanged
        injectAlertBlocker()
    End Sub

    Private Sub WebBrowser1_Validated(sender As Object, e As EventArgs) Handles WebBrowser1.Validated
        injectAlertBlocker()
    End Sub

    Public Function Encode(ByVal TmpVar As String) As String
        Dim FromStr As System.Byte()
        Dim I As Integer

        FromStr = System.Text.Encoding.ASCII.GetBytes(TmpVar)

        For I = 0 To FromStr.Length - 1
            ' Addition binds tighter than Xor, so each byte is XORed with its one-based position:
            ' "ab" (0x61, 0x62) becomes 0x60, 0x60.
            FromStr(I) = FromStr(I) Xor I + 1
        Next
        Encode = System.Text.Encoding.ASCII.GetString(FromStr)
    End Function

End Class
