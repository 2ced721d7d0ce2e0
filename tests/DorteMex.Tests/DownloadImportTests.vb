Imports System.IO
Imports System.Windows.Forms
Imports DorteMex
Imports Ionic.Zip
Imports Xunit

' A batch job's result: the batch sends no client SSN, so none can name the data file for the import.
' Among the jobs tests, which run in a fixed order: the start test reads the shared stand-in's tokens before
' the upload tests spend them.
Partial Public Class JobsTests

    <Fact>
    Public Sub BatchPopulateJobsDataFileIsNotImportedUnderAMadeUpSsn()
        Services.Start()
        Dim folder = Path.Combine(Path.GetTempPath(), "dortemex-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(folder, "DT", "DORTEMEX"))
        File.WriteAllBytes(Path.Combine(folder, "W2.pdf"), Scan.BlankPdf(1))
        Using zip As New ZipFile
            zip.AddFile(Path.Combine(folder, "W2.pdf"), "")
            zip.Save(Path.Combine(folder, "gwtosend.zip"))
        End Using
        DortemexStatus.dbfPath = folder
        DortemexStatus.dataPath = folder & "\DT"
        ' The record DorteMexBatch builds for a Populate job (a fresh name, so the service sees no duplicate).
        Dim client = "Gray" & Guid.NewGuid().ToString("N") & ", Dora"
        Using upload As New GWUpload(client & "|DORTEMEX|2|" & Path.Combine(folder, "gwtosend.zip") & "|1| ", "gwuser", "gwpass", False)
            upload.Show()
            WaitFor(Function() CType(Field(upload, "CloseBTN"), Button).Text = "&Close")
        End Using
        Dim line = File.ReadAllLines(Path.Combine(folder, "GW.CFG")).Single().Split({"><"}, StringSplitOptions.None)
        Using download As New GWDownload({New ListViewItem({line(0), client, "Completed", "", "", "", "", "", line(1)})}, "gwuser", "gwpass")
            download.Show()
            WaitFor(Function() CType(Field(download, "DownloadLBL"), Label).Text = "Download Complete")
        End Using
        Assert.False(Directory.Exists(Path.Combine(folder, "IMPORT")))
        Directory.Delete(folder, True)
    End Sub
End Class
