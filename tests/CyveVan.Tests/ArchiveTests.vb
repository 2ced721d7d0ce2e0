Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' The archive utility (018): the chosen clients' folders are copied to their archive folders, and a
' changed file already there is kept (the copy goes beside it as name(1)).
Public Class ArchiveTests

    ''' <summary>
    ''' Reads a form's private field by adding a leading underscore to the given name, so "CLOSEBTN"
    ''' reaches _CLOSEBTN. GetField gives Nothing for a wrong name, and GetValue then throws.
    ''' </summary>
    Private Shared Function Control(form As Form, name As String) As Object
        Return form.GetType().GetField("_" & name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    <Fact>
    Public Sub ArchiveCopiesChosenClientsWithoutOverwritingChangedFiles()
        Dim root = Path.Combine(Path.GetTempPath(), "ddmarcv-" & Guid.NewGuid().ToString("N"))
        Dim client = Path.Combine(root, "data", "Smith")
        Directory.CreateDirectory(Path.Combine(client, "2024"))
        File.WriteAllText(Path.Combine(client, "letter.txt"), "new letter")
        File.WriteAllText(Path.Combine(client, "2024", "return.pdf"), "return")
        Dim archive = Path.Combine(root, "archive")
        ' The client's id 263 is kept in the node name as its reversed hex code plus 235 ("2F1").
        Dim target = Path.Combine(archive, "000000263")
        Directory.CreateDirectory(target)
        ' The archived letter gets an old write time so it differs from the client's new letter.
        ' The archive must then keep it, and place the new copy beside it as letter(1).txt.
        File.WriteAllText(Path.Combine(target, "letter.txt"), "old letter")
        File.SetLastWriteTime(Path.Combine(target, "letter.txt"), New Date(2020, 1, 1))
        Environment.SetEnvironmentVariable("NETTOPB_ARCHIVE", archive)

        Dim tree As New TreeView
        Dim smith = tree.Nodes.Add("2F1", "Smith")
        smith.Tag = client
        smith.Nodes.Add("y", "2024").Tag = Path.Combine(client, "2024")
        ' A second root node for the whole root folder puts more than one client in the tree. The
        ' form is then told to start with "Smith".
        tree.Nodes.Add("X", "General").Tag = root
        Using form As New DDMARCV.DDMARCV(tree.Nodes, "Smith")
            form.Show()
            Application.DoEvents()
            Dim closeButton As Button = Control(form, "CLOSEBTN")
            Dim failure As Exception = Nothing
            ' Records the exception the background worker ended with, if any, so an error on the
            ' worker thread fails the test at Assert.Null instead of going unseen.
            AddHandler DirectCast(Control(form, "bkWorker"), System.ComponentModel.BackgroundWorker).RunWorkerCompleted, Sub(s, e) failure = e.Error
            DirectCast(Control(form, "OKBTN"), Button).PerformClick()
            ' Polls for up to 20 seconds, pumping messages so the worker's progress and completion
            ' events run on this thread. The Close button's caption turning to "&Close" marks the
            ' end.
            Dim deadline = Date.Now.AddSeconds(20)
            Do While closeButton.Text <> "&Close" AndAlso Date.Now < deadline
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Assert.Equal("&Close", closeButton.Text)
            Assert.Null(failure)
        End Using

        ' The unchanged old file, the copy beside it and the year subfolder's file together show a
        ' merge into the existing folder, not an overwrite.
        Assert.Equal("old letter", File.ReadAllText(Path.Combine(target, "letter.txt")))
        Assert.Equal("new letter", File.ReadAllText(Path.Combine(target, "letter(1).txt")))
        Assert.Equal("return", File.ReadAllText(Path.Combine(target, "2024", "return.pdf")))
        Directory.Delete(root, True)
    End Sub
End Class
