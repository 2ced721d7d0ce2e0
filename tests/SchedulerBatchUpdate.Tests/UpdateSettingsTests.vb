Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms.Calendar
Imports FileHelpers
Imports SchedulerBatchUpdate
Imports Xunit

''' <summary>
''' Tests UpdateSettings, which carries prior-year appointments and per-preparer settings files into
''' the current-year folder. NewUpdate builds a batch pointing at both folders with prior tax year
''' 2018. The tests then check how many appointments are carried and which ones, how they are
''' renumbered, the backup of the replaced current-year file, and the copied or merged settings
''' files.
''' </summary>
Public Class UpdateSettingsTests

    Private Shared Function Py(n As Integer, first As String, start As Date, Optional deleted As Boolean = False) As PYAppointment
        Dim a As New PYAppointment
        ' ShallowCopy fills the prior-year record from a Fixture.Appt record before deleted is
        ' set, so both appointment types carry the same field values.
        ScheduleBatchAppointments.ShallowCopy(a, Fixture.Appt(n, "P1", first, start))
        a.deleted = deleted
        Return a
    End Function

    ''' <summary>Set up as the Update Settings window does for "UPDATESETTINGS &lt;py&gt; &lt;cy&gt; 2019".</summary>
    Private Shared Function NewUpdate(f As Fixture) As ScheduleBatchAppointments
        Return New ScheduleBatchAppointments With {
            .FilePath = f.Dir("py"), .PYPath = f.Dir("py"), .CYPath = f.Dir("cy"), .TaxYearPY = "2018",
            .ItemsFile = New FileInfo(f.Dir("cy") & "Appts.sch"), .PYItemsFile = New FileInfo(f.Dir("py") & "Appts.sch"),
            .MainCalItems = New List(Of CalendarItem), .Calendar1 = New Calendar()}
    End Function

    <Fact>
    Public Sub UpdateSettings_CarriesPriorYearAppointmentsAndSettingsFiles()
        Using f As New Fixture
            Fixture.Write(f.Dir("py") & "Appts.sch",
                Py(0, "Older", New Date(2017, 11, 4, 9, 0, 0)),
                Py(1, "Gil", New Date(2019, 2, 4, 9, 0, 0)),
                Py(2, "Gone", New Date(2019, 2, 5, 9, 0, 0), deleted:=True),
                Py(3, "Hal", New Date(2018, 6, 1, 9, 0, 0)))
            Fixture.Write(f.Dir("cy") & "Appts.sch", Fixture.Appt(0, "P1", "Stale", New Date(2019, 1, 7, 9, 0, 0)))
            Dim settings As New SchedulerSettings With {.ConfirmedApptColor = "-16711936", .GroupAppointmentColor = Color.Gold, .WhichCalendar = 1}
            Fixture.Write(f.Dir("py") & "admin.set", settings)
            Fixture.Write(f.Dir("py") & "P1.set", settings)
            Fixture.Write(f.Dir("py") & "P1.set2", New SchedulerSettings2 With {.LastFirst = 1, .SSLType = 2})
            File.WriteAllText(f.Dir("py") & "P1.dsh", "hours")
            File.WriteAllText(f.Dir("py") & "P1.pls", "P1|P2")

            ' Of the four prior-year records, the 2017 one and the deleted one are dropped, giving
            ' 2. The stale current-year record is replaced, not kept.
            Assert.Equal(2, NewUpdate(f).UpdateSettings(f.Dir("py")))

            Dim carried = Fixture.ReadCY(f.Dir("cy") & "Appts.sch")
            Assert.Equal({"Gil", "Hal"}, carried.Select(Function(a) a.firstName.Trim))
            Assert.Equal({0, 1}, carried.Select(Function(a) a.recordNumber))
            Assert.Equal(New Date(2019, 2, 4, 9, 0, 0), carried(0).start)
            Assert.Single(Directory.GetFiles(f.Dir("cy"), "Appts_U*.sch"))
            For Each name In {"admin.set", "P1.set2", "P1.dsh", "P1.pls"}
                Assert.True(File.Exists(f.Dir("cy") & name), name)
            Next
            ' P1.set is expected to gain LastFirst and SSLType from P1.set2 while keeping its own
            ' WhichCalendar.
            Dim p1 = New FileHelperEngine(Of SchedulerSettings)().ReadFile(f.Dir("cy") & "P1.set")(0)
            Assert.Equal(1, p1.LastFirst)
            Assert.Equal(2, p1.SSLType)
            Assert.Equal(1, p1.WhichCalendar)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateSettings_WithoutPriorYearAppointments_CarriesNone()
        Using f As New Fixture
            Fixture.Write(f.Dir("cy") & "Appts.sch", Fixture.Appt(0, "P1", "Kept", New Date(2019, 1, 7, 9, 0, 0)))

            ' With no prior-year Appts.sch, the count is 0 and the current-year file is left as it
            ' was.
            Assert.Equal(0, NewUpdate(f).UpdateSettings(f.Dir("py")))

            Assert.Equal("Kept", Fixture.ReadCY(f.Dir("cy") & "Appts.sch")(0).firstName.Trim)
        End Using
    End Sub

End Class
