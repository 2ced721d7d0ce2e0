Imports System.IO
Imports MibeRex
Imports Xunit

Partial Public Class SchedulerTests

    <Fact>
    Public Sub ClosingTheClientListWithoutAChoiceKeepsTheTypedId()
        Using s As New Scheduler()
            Dim ndx = Path.Combine(s.Folder, "name_ndx")
            ' With an empty name index, the client list offers nothing to choose.
            File.WriteAllBytes(ndx, {})
            AppSettings()("NameIndexFile") = ndx
            Dim d As New ApptDetail(Date.Today.AddHours(13), s.Main.Handle)
            d.IDTXT.Text = "987654321"
            ' The list dialog is answered with Cancel, and the ID typed before opening it must
            ' survive unchanged.
            Scheduler.Answering(Sub(f) Scheduler.Click(f, "Cancel"), Sub() d.TBFindClient.PerformClick())
            Assert.Equal("987654321", d.IDTXT.Text)
            d.Dispose()
        End Using
    End Sub
End Class
