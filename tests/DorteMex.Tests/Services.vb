Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Xml.Linq
Imports Xunit

' Starts the services stand-in (stubs/DorteMexServices) on a free port for the tests, and points the
' program's configured endpoints at it (the tests run in the test host's AppDomain, so the program's
' .config is loaded here). The program is the test assembly's name without ".Tests" (DorteMex, and
' CyveVan, whose tests link this file).
' One stand-in serves all the tests (the configuration is loaded once); it stops with the test host.
Public Class Services

    Public ReadOnly Port As Integer
    Private ReadOnly process As Process
    Public Shared ReadOnly Folder As String = Path.GetDirectoryName(GetType(Services).Assembly.Location)
    Private Shared instance As Services

    Public Shared Sub Start()
        If instance Is Nothing Then instance = New Services()
    End Sub

    ''' <summary>A port on this machine that nothing listens on.</summary>
    Public Shared Function FreePort() As Integer
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    Private Sub New(Optional tokens As Integer = 20)
        Port = FreePort()
        process = Diagnostics.Process.Start(New ProcessStartInfo("mono", String.Format("""{0}"" --port {1} --tokens {2} --process-seconds 0",
            Path.Combine(Folder, "DorteMexServices.exe"), Port, tokens)) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        process.StandardOutput.ReadLine()
        AddHandler AppDomain.CurrentDomain.ProcessExit, Sub(sender, e) If Not process.HasExited Then process.Kill()
        UseConfig(Port)
    End Sub

    ''' <summary>
    ''' Adds the program's .config (with the stand-in's port) to the test host's configuration (whose
    ''' binding redirects stay) and loads it as this AppDomain's configuration.
    ''' </summary>
    Private Shared Sub UseConfig(port As Integer)
        Dim exeName = GetType(Services).Assembly.GetName().Name.Replace(".Tests", "")
        Dim config = Path.Combine(Folder, exeName & ".test.config")
        Dim setup = CType(GetType(AppDomain).GetProperty("SetupInformationNoCopy", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(AppDomain.CurrentDomain), AppDomainSetup)
        Dim host = If(File.Exists(setup.ConfigurationFile), XDocument.Load(setup.ConfigurationFile), New XDocument(New XElement("configuration")))
        Dim program = XDocument.Parse(File.ReadAllText(Path.Combine(Folder, exeName & ".exe.config")).Replace("127.0.0.1:8795", "127.0.0.1:" & port))
        host.Root.Add(program.Root.Elements().Where(Function(e) (e.Name = "system.serviceModel" AndAlso host.Root.Element(e.Name) Is Nothing) OrElse e.Name = "dllmap"))
        host.Save(config)
        ' Mono reads the file name from the domain's own setup (SetupInformation hands out a copy).
        setup.ConfigurationFile = config
        AppDomain.CurrentDomain.SetData("APP_CONFIG_FILE", config)
        Dim manager = GetType(System.Configuration.ConfigurationManager)
        For Each name In {"s_initState", "initState"}
            Dim f = manager.GetField(name, BindingFlags.NonPublic Or BindingFlags.Static)
            If f IsNot Nothing Then f.SetValue(Nothing, 0)
        Next
        For Each name In {"s_configSystem", "configSystem"}
            Dim f = manager.GetField(name, BindingFlags.NonPublic Or BindingFlags.Static)
            ' Mono keeps the loaded configuration in its config system: a new one loads the file again.
            If f IsNot Nothing AndAlso f.GetValue(Nothing) IsNot Nothing Then f.SetValue(Nothing, Activator.CreateInstance(f.GetValue(Nothing).GetType(), True))
        Next
        ' Mono finds a configured contract by loading the types of every loaded assembly, and some of the
        ' test host's fail to load; it skips an assembly it has tried once, so the first lookups may fail.
        Dim clients = Assembly.Load(exeName).GetTypes().
            Where(Function(t) t.Name = "DorteMexAuthorizeServiceClient" OrElse t.Name = "PrimaryServicesClient").ToArray()
        For i = 1 To 50
            Try
                For Each t In clients
                    Activator.CreateInstance(t)
                Next
                Exit For
            Catch ex As TargetInvocationException When TypeOf ex.InnerException Is ReflectionTypeLoadException
            End Try
        Next
    End Sub

End Class

''' <summary>Reaches a dialog's controls (their WithEvents fields) and waits for its workers.</summary>
Public Module DialogAccess
    Public Function Field(form As Object, name As String) As Object
        Return form.GetType().GetField("_" & name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    Public Sub WaitFor(condition As Func(Of Boolean))
        Dim deadline = Date.Now.AddSeconds(30)
        Do While Not condition() AndAlso Date.Now < deadline
            System.Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
        Assert.True(condition())
    End Sub

    ''' <summary>The batch dialog's start short of its sign-in (the client list and the tokens), then Scan for a client.</summary>
    Public Sub ScanInBatchDialog(batch As System.Windows.Forms.Form, letter As String, client As String)
        Dim run = Sub(name As String, args As Object()) batch.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(batch, args)
        run("DorteMexBatch_Shown", {batch, EventArgs.Empty})
        run("GetTokens", {})
        Dim clients = CType(Field(batch, "BatchTVW"), System.Windows.Forms.TreeView)
        clients.SelectedNode = clients.Nodes(letter).Nodes(client)
        run("ScanBTN_Click", {Nothing, EventArgs.Empty})
    End Sub
End Module
