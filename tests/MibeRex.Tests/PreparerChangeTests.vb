Imports MibeRex
Imports Xunit

Partial Public Class SchedulerTests

    <Fact>
    Public Sub AnotherPreparerChosenForAnAppointmentIsSavedOnExit()
        Using s As New Scheduler()
            Dim d As New ApptDetail(s.Main.items(0), s.Main.Handle)
            d.Show()
            ' Clearing first leaves the new preparer as the only selection in the list.
            d.PrepsLB.ClearSelected()
            d.PrepsLB.SelectedItem = "bob"
            ' Exiting after a change asks whether to save, and answering Yes is what writes the
            ' file.
            Scheduler.Answering(Sub(f) Scheduler.Click(f, "Yes"), Sub() d.TBExit.PerformClick())
            Assert.Equal("bob", s.OnDisk(0).preparer)
        End Using
    End Sub
End Class
