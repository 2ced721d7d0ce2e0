' Stand-in for the chat-support validation page (ValidateUserB64.asp) that TelraVel posts to.
' The real page is a sign-in service that can't be had; this small HTTP server answers on
' 127.0.0.1 only. TelraVel reaches it through the HTTP proxy setting Mono's WebClient honours
' (http_proxy=http://127.0.0.1:PORT), so every request for the page's host arrives here.
' Usage: ChatSupportValidation [port] [accounts file]   (defaults 18016, accounts.txt beside the exe)
' Answers: VALID, INVALID, or a message when the request is malformed.
Imports System.Collections.Generic
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Public Module ValidationServer

    Public Const PagePath As String = "/ValidateUserB64.asp"

    Public Sub Main(args As String())
        Dim port As Integer = If(args.Length > 0, Integer.Parse(args(0)), 18016)
        Dim accountsFile As String = If(args.Length > 1, args(1),
            Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "accounts.txt"))
        Dim accounts = LoadAccounts(accountsFile)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("Chat-support validation stand-in on http://127.0.0.1:" & port & " (" & accounts.Count & " accounts)")
        Do
            Using client As TcpClient = listener.AcceptTcpClient()
                Try
                    Serve(client.GetStream(), accounts)
                Catch ex As IOException
                    Console.WriteLine("connection dropped: " & ex.Message)
                End Try
            End Using
        Loop
    End Sub

    Public Function LoadAccounts(file As String) As Dictionary(Of String, String)
        Dim accounts As New Dictionary(Of String, String)
        For Each line In System.IO.File.ReadAllLines(file)
            If line.Trim() = "" OrElse line.StartsWith("#") Then Continue For
            Dim parts = line.Split("|"c)
            accounts(parts(0).Trim()) = parts(1)
        Next
        Return accounts
    End Function

    ' Reads one HTTP request (request line, headers, body of Content-Length) and writes the answer.
    Private Sub Serve(stream As NetworkStream, accounts As Dictionary(Of String, String))
        Dim requestLine = ReadLine(stream)
        If requestLine Is Nothing Then Return
        Dim contentLength = 0
        Do
            Dim header = ReadLine(stream)
            If String.IsNullOrEmpty(header) Then Exit Do
            If header.StartsWith("Content-Length:", StringComparison.OrdinalIgnoreCase) Then
                contentLength = Integer.Parse(header.Substring(15).Trim())
            End If
        Loop
        Dim body(contentLength - 1) As Byte
        Dim got = 0
        While got < contentLength
            Dim n = stream.Read(body, got, contentLength - got)
            If n = 0 Then Exit While
            got += n
        End While

        Dim parts = requestLine.Split(" "c)
        Dim target = If(parts.Length > 1, parts(1), "")
        Dim status = "200 OK", answer As String
        If parts(0) = "POST" AndAlso target.EndsWith(PagePath, StringComparison.OrdinalIgnoreCase) Then
            answer = Validate(Encoding.ASCII.GetString(body, 0, got), accounts)
        Else
            status = "404 Not Found"
            answer = "Not served by the validation stand-in: " & requestLine
        End If
        Console.WriteLine(requestLine & " -> " & answer)
        Dim bytes = Encoding.UTF8.GetBytes(answer)
        Dim head = "HTTP/1.1 " & status & vbCrLf & "Content-Type: text/plain; charset=utf-8" & vbCrLf &
                   "Content-Length: " & bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf
        Dim headBytes = Encoding.ASCII.GetBytes(head)
        stream.Write(headBytes, 0, headBytes.Length)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    ' The page's rule: ACCTNUM in plain text, PWD the password XOR-ed byte by byte with its
    ' 1-based position, then base64. VALID when the pair is in the table, INVALID when not.
    Public Function Validate(formBody As String, accounts As Dictionary(Of String, String)) As String
        Dim fields As New Dictionary(Of String, String)
        For Each pair In formBody.Split("&"c)
            Dim eq = pair.IndexOf("="c)
            If eq > 0 Then fields(WebUtility.UrlDecode(pair.Substring(0, eq))) = WebUtility.UrlDecode(pair.Substring(eq + 1))
        Next
        If Not fields.ContainsKey("ACCTNUM") OrElse Not fields.ContainsKey("PWD") OrElse fields("ACCTNUM") = "" Then
            Return "Malformed request: ACCTNUM and PWD are required."
        End If
        Dim sent As Byte()
        Try
            sent = Convert.FromBase64String(fields("PWD"))
        Catch ex As FormatException
            Return "Malformed request: PWD is not base64."
        End Try
        For i = 0 To sent.Length - 1
            sent(i) = sent(i) Xor CByte((i + 1) And &HFF)
        Next
        Dim expected As String = Nothing
        If accounts.TryGetValue(fields("ACCTNUM").Trim(), expected) AndAlso expected = Encoding.UTF8.GetString(sent) Then
            Return "VALID"
        End If
        Return "INVALID"
    End Function

    Private Function ReadLine(stream As NetworkStream) As String
        Dim sb As New StringBuilder()
        Do
            Dim b = stream.ReadByte()
            If b < 0 Then Return If(sb.Length = 0, Nothing, sb.ToString())
            If b = 10 Then Return sb.ToString().TrimEnd(ChrW(13))
            sb.Append(ChrW(b))
        Loop
    End Function
End Module
