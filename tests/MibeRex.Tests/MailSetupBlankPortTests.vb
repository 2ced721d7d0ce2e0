Imports MibeRex
Imports Xunit

Partial Public Class SchedulerTests

    <Fact>
    Public Sub MailSetupSavedWithABlankPortStaysOpenAndChangesNothing()
        ' The server is read first, so the test can show that a save with a blank port writes
        ' nothing.
        Dim server = AppSettings()("emailserver")
        Using f As New EmailSetup
            f.Show()
            f.ServerTXT.Text = "smtp.example.com"
            f.PortTXT.Text = ""
            f.SaveBTN.PerformClick()
            ' The form staying visible shows the save was refused, not completed.
            Assert.True(f.Visible)
            Assert.Equal(server, AppSettings()("emailserver"))
        End Using
    End Sub
End Class
