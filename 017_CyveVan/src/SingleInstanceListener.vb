Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' Keeps the manager to one window per user. The first start listens on a loopback port (written to
''' CyveVan.instance in the temp folder); a later start sends its command line there (IsFirstInstance
''' is then False and the main window closes), and the first raises StartUpNextInstance with those
''' arguments and answers "OK".
''' </summary>
Public Class SingleInstanceListener
    Public Event StartUpNextInstance(sender As Object, e As StartupEventArgs)

    Private ReadOnly listener As TcpListener
    Private Const Answer As String = "OK"

    ''' <summary>False when another start took this one's arguments.</summary>
    Public ReadOnly Property IsFirstInstance As Boolean = True

    ''' <summary>The file that holds the first start's port (CyveVan.instance in the temp folder).</summary>
    Public Shared Property PortFile As String = IO.Path.Combine(IO.Path.GetTempPath(), "CyveVan.instance")

    Public Sub New()
        If SendToFirstInstance(Environment.GetCommandLineArgs().Skip(1).ToArray()) Then
            _IsFirstInstance = False
            Exit Sub
        End If
        listener = New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        IO.File.WriteAllText(PortFile, CType(listener.LocalEndpoint, IPEndPoint).Port.ToString())
        Dim t As New Threading.Thread(AddressOf Listen) With {.IsBackground = True}
        t.Start()
    End Sub

    ''' <summary>Hands args to a running first start; False when there is none.</summary>
    Public Shared Function SendToFirstInstance(args As String()) As Boolean
        Dim port As Integer
        If Not IO.File.Exists(PortFile) OrElse Not Integer.TryParse(IO.File.ReadAllText(PortFile).Trim(), port) Then Return False
        Try
            Using client As New TcpClient()
                client.Connect(IPAddress.Loopback, port)
                client.ReceiveTimeout = 5000
                Dim stream = client.GetStream()
                Dim writer As New IO.StreamWriter(stream, New UTF8Encoding(False)) With {.AutoFlush = True}
                writer.Write(String.Join(ChrW(1), args) & vbLf)
                Dim reader As New IO.StreamReader(stream, Encoding.UTF8)
                Return reader.ReadLine() = Answer
            End Using
        Catch ex As Exception When TypeOf ex Is SocketException OrElse TypeOf ex Is IO.IOException
            Return False
        End Try
    End Function

    Private Sub Listen()
        Do
            Try
                Using client = listener.AcceptTcpClient()
                    Dim stream = client.GetStream()
                    Dim text As String = New IO.StreamReader(stream, Encoding.UTF8).ReadLine()
                    Dim writer As New IO.StreamWriter(stream, New UTF8Encoding(False)) With {.AutoFlush = True}
                    writer.Write(Answer & vbLf)
                    Dim args = If(String.IsNullOrEmpty(text), New String() {}, text.Split(ChrW(1)))
                    Dim e As New StartupEventArgs(New ObjectModel.ReadOnlyCollection(Of String)(args))
                    ' Raised on the windows' thread when there is a window.
                    Dim window As Form = If(Application.OpenForms.Count > 0, Application.OpenForms(0), Nothing)
                    If window IsNot Nothing AndAlso window.IsHandleCreated Then
                        window.BeginInvoke(New Action(Sub() RaiseEvent StartUpNextInstance(Me, e)))
                    Else
                        RaiseEvent StartUpNextInstance(Me, e)
                    End If
                End Using
            Catch ex As ObjectDisposedException
                Exit Do
            Catch ex As Exception
            End Try
        Loop
    End Sub
End Class
