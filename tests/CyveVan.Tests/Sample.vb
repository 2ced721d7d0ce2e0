Imports System.IO
Imports CyveVan

' A fresh copy of the sample tax program folder (stubs/CyveVanSample) with the main window's setup read
' from it, as the program's start does.
Public Module Sample
    Public Function RepoRoot() As String
        Dim dir As String = Path.GetDirectoryName(GetType(Sample).Assembly.Location)
        Do Until Directory.Exists(Path.Combine(dir, "stubs", "CyveVanSample"))
            dir = Path.GetDirectoryName(dir)
        Loop
        Return dir
    End Function

    Public Function CopySample() As String
        Dim target = Path.Combine(Path.GetTempPath(), "cyvevan-" & Guid.NewGuid().ToString("N"))
        Dim source = Path.Combine(RepoRoot(), "stubs", "CyveVanSample")
        ' cp keeps the sample's folder links (the patch manager names SERVPACK in three cases).
        Process.Start("cp", "-r """ & source & """ """ & target & """").WaitForExit()
        Return target
    End Function

    ''' <summary>Runs xdotool on the tests' display (the other programs' windows); returns what it prints.</summary>
    Public Function XDoTool(args As String) As String
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit(5000)
            Return output
        End Using
    End Function

    ''' <summary>The main window (not shown) with the sample's setup read and its panes loaded.</summary>
    Public Function LoadMain() As FrmMain
        Dim main As FrmMain = ApplicationState.FrmMain
        main.taxDir = CopySample()
        main.exeDir = Path.Combine(main.taxDir, "DDM") & Path.DirectorySeparatorChar
        ApplicationState.exeDir = main.exeDir
        ApplicationState.DocumentStatus = Path.Combine(main.exeDir, "DOCSTAT.CFG")
        main.LoadTaxSetup(True)
        main.LoadPanels(ApplicationState.UserViewPrior, True)
        QuietPortal()
        Return main
    End Function

    ''' <summary>
    ''' Turns off the notification poll of the portal pane shown. The poll runs every 8 s on a pool thread and
    ''' works on the pane's windows, which under Mono races the tests' own window work (the tests pump window
    ''' messages only now and then, the program's window thread always). The LanraFen tests cover the poll.
    ''' </summary>
    Public Sub QuietPortal()
        Dim pane As LanraFen.FrmLanraFen = ApplicationState.FrmLanraFen
        If pane Is Nothing Then Return
        GetType(LanraFen.FrmLanraFen).GetField("IntervalTimer", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(pane, Threading.Timeout.Infinite)
        pane.notificationTimer?.Change(Threading.Timeout.Infinite, Threading.Timeout.Infinite)
    End Sub
End Module
