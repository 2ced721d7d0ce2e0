Imports System.IO
Imports System.Windows.Forms
Imports Xunit

' The archive utility (018) when a client's archive folder is not given or cannot be made.
Public Class ArchiveTargetTests

    ''' <summary>Archives the lone client Smith (id 263) of a data folder under root; the progress text.</summary>
    Private Shared Function Archive(root As String) As String
        Dim client = Path.Combine(root, "data", "Smith")
        Directory.CreateDirectory(Path.Combine(client, "2024"))
        File.WriteAllText(Path.Combine(client, "letter.txt"), "letter")
        File.WriteAllText(Path.Combine(client, "2024", "return.pdf"), "return")
        Dim tree As New TreeView
        Dim smith = tree.Nodes.Add("2F1", "Smith")
        smith.Tag = client
        smith.Nodes.Add("y", "2024").Tag = Path.Combine(client, "2024")
        Using form As New DDMARCV.DDMARCV(tree.Nodes)
            form.Show()
            CType(Field(form, "OKBTN"), Button).PerformClick()
            WaitFor(Function() CType(Field(form, "CLOSEBTN"), Button).Text = "&Close")
            Return CType(Field(form, "ProgressLBL"), Label).Text
        End Using
    End Function

    <Fact>
    Public Sub ClientWithNoArchivePathIsNotCopiedIntoTheWorkingFolder()
        Dim root = Path.Combine(Path.GetTempPath(), "ddmarcv-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        Dim workingFolder = Directory.GetCurrentDirectory()
        Directory.SetCurrentDirectory(root)
        ' With no archive root set, the path lookup answers "No Path".
        Environment.SetEnvironmentVariable("NETTOPB_ARCHIVE", Nothing)
        Try
            Archive(root)
            Assert.Equal({"data"}, Directory.GetFileSystemEntries(root).Select(Function(e) Path.GetFileName(e)))
        Finally
            Directory.SetCurrentDirectory(workingFolder)
            Directory.Delete(root, True)
        End Try
    End Sub

    <Fact>
    Public Sub ArchiveThatStopsOnACopyErrorIsNotReportedComplete()
        Dim root = Path.Combine(Path.GetTempPath(), "ddmarcv-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(root)
        ' The archive root is a file, so no client folder can be made under it.
        File.WriteAllText(Path.Combine(root, "archive"), "")
        Environment.SetEnvironmentVariable("NETTOPB_ARCHIVE", Path.Combine(root, "archive"))
        Assert.DoesNotContain("Process Complete", Archive(root))
        Directory.Delete(root, True)
    End Sub
End Class
