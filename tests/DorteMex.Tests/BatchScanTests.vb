Imports System.IO
Imports System.Windows.Forms
Imports DorteMex
Imports Xunit

' The batch dialog's scan, through its own handlers short of its sign-in.
Public Class BatchScanTests

    <Fact>
    Public Sub BatchScanLandsInTheClientsFolder()
        Services.Start()
        Dim folder = Path.Combine(Path.GetTempPath(), "dortemex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "Clients", "G", "GREEN, BOB"))
        DortemexStatus.dataPath = folder
        Dim workingFolder = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(folder)
        ' A scan that can't be saved says so in a message box; closing it lets the test end.
        Dim closer As New Timer With {.Interval = 500, .Enabled = True}
        AddHandler closer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(f) f.Text = "Scan").ToList().ForEach(Sub(f) f.Close())
        Using batch As New DorteMexBatch
            ScanInBatchDialog(batch, "G", "GREEN, BOB")
        End Using
        closer.Dispose()
        Directory.SetCurrentDirectory(workingFolder)
        ' The window's start reads the job list early once a data path is set.
        DortemexStatus.dataPath = Nothing
        Assert.True(File.Exists(Path.Combine(folder, "Clients", "G", "GREEN, BOB", "DorteMex", "gwScan.pdf")))
        Directory.Delete(folder, True)
    End Sub
End Class
