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
        For Each f In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim t = Path.Combine(target, f.Substring(source.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(t))
            File.Copy(f, t)
        Next
        Return target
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
        Return main
    End Function
End Module
