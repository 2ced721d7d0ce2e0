Imports System.IO
Imports Xunit

''' <summary>
''' Runs RunBatch end to end over Fixture folders. It checks the rewritten current-year appointments
''' file, the backup left beside it and the HTML summary. Each test writes the src, cy and py files
''' before calling NewBatch, because NewBatch reads the cy file at that moment. The cases are:
''' keeping the weekday while rolling forward, keeping the date while rolling back, a week with no
''' open day, and a source with nothing inside the batch range.
''' </summary>
Public Class RunBatchTests

    <Fact>
    Public Sub RunBatch_KeepsTheWeekday_BacksUp_AndReportsConflicts()
        Using f As New Fixture
            Fixture.Write(f.Dir("src") & "Appts.sch",
                Fixture.Appt(0, "P1", "Bob", New Date(2018, 6, 2, 10, 0, 0), 30),
                Fixture.Appt(1, "P1", "Ann", New Date(2018, 5, 7, 9, 0, 0)),
                Fixture.Appt(2, "P2", "Cy", New Date(2019, 3, 5, 14, 0, 0), 45),
                Fixture.Appt(3, "P2", "Old", New Date(2018, 3, 1, 9, 0, 0)))
            Dim gone = Fixture.Appt(4, "P1", "Gone", New Date(2018, 7, 10, 9, 0, 0))
            gone.deleted = True
            ' The deleted record is added by reading the file back and rewriting it with one more
            ' entry. It is then expected not to be carried.
            Fixture.Write(f.Dir("src") & "Appts.sch", Fixture.ReadCY(f.Dir("src") & "Appts.sch").Concat({gone}).ToArray)
            Fixture.Write(f.Dir("cy") & "Appts.sch", Fixture.Appt(0, "P1", "Zed", New Date(2019, 5, 6, 9, 30, 0)))
            Fixture.Write(f.Dir("py") & "Appts.sch", Fixture.Appt(0, "P1", "Py", New Date(2018, 2, 1, 9, 0, 0)))

            Assert.True(f.NewBatch().RunBatch())

            Dim saved = Fixture.ReadCY(f.Dir("cy") & "Appts.sch")
            ' The existing record stays first, followed by the in-range source records in file
            ' order. The record dated before the 04/16/2018 begin date and the deleted record are
            ' left out.
            Assert.Equal({"Zed", "Bob", "Ann", "Cy"}, saved.Select(Function(a) a.firstName.Trim))
            Assert.Equal({0, 1, 2, 3}, saved.Select(Function(a) a.recordNumber))
            ' Keeping the weekday moves each start by 364 days, 52 whole weeks: 2018-06-02 becomes
            ' 2019-06-01, and 2019-03-05 becomes 2020-03-03 because February 2020 has 29 days.
            Assert.Equal(New Date(2019, 6, 1, 10, 0, 0), saved(1).start)   ' Saturday stays Saturday
            Assert.Equal(New Date(2019, 6, 1, 10, 30, 0), saved(1).end)
            ' The moved 9:00–10:00 slot overlaps the existing 9:30 appointment, which accounts for
            ' the single conflict the report counts.
            Assert.Equal(New Date(2019, 5, 6, 9, 0, 0), saved(2).start)    ' Monday, over Zed's 9:30
            Assert.Equal(New Date(2020, 3, 3, 14, 0, 0), saved(3).start)   ' Tuesday, into the leap year
            Assert.True(saved(3).batch)
            Assert.Single(Directory.GetFiles(f.Dir("cy"), "Appts_B*.sch"))
            Dim report = File.ReadAllText(Path.Combine(f.Dir("cy"), "SchBatch.html"))
            Assert.Contains("1 appointments had conflicts", report)
            Assert.Contains("3 new appointments generated successfully", report)
        End Using
    End Sub

    <Fact>
    Public Sub RunBatch_KeepsTheDate_RollingBackPastBlockedAndClosedDays()
        Using f As New Fixture
            Fixture.Write(f.Dir("src") & "Appts.sch",
                Fixture.Appt(0, "P1", "Mon", New Date(2018, 6, 4, 9, 0, 0)),
                Fixture.Appt(1, "P1", "Sat", New Date(2018, 6, 2, 9, 0, 0)))
            Fixture.Write(f.Dir("cy") & "Appts.sch", Fixture.Appt(0, "P2", "Zed", New Date(2019, 1, 7, 9, 0, 0)))
            Fixture.Write(f.Dir("py") & "Appts.sch", Fixture.Appt(0, "P1", "Py", New Date(2018, 2, 1, 9, 0, 0)))
            Dim batch = f.NewBatch()
            batch.KeepDayOfWeek = False
            batch.KeepDates = True
            batch.RollForward = False
            batch.RollBack = True
            batch.Saturday = False
            batch.NotAvailableDates.Add(New Date(2019, 6, 4))

            Assert.True(batch.RunBatch())

            ' Index 0 is the existing record, so the source records sit at 1 and 2. 2018-06-04
            ' keeps its date as Tuesday 2019-06-04, which is blocked. 2018-06-02 becomes Sunday
            ' 2019-06-02, and with Saturday also closed, rolling back reaches Friday.
            Dim saved = Fixture.ReadCY(f.Dir("cy") & "Appts.sch")
            Assert.Equal(New Date(2019, 6, 3, 9, 0, 0), saved(1).start)    ' Tue 4th blocked: Mon 3rd
            Assert.Equal(New Date(2019, 5, 31, 9, 0, 0), saved(2).start)   ' Sun and Sat closed: Fri 31st
        End Using
    End Sub

    <Fact>
    Public Sub RunBatch_WithNoOpenDay_ReportsTheAppointmentNotCreated()
        Using f As New Fixture
            Fixture.Write(f.Dir("src") & "Appts.sch", Fixture.Appt(0, "P1", "Ann", New Date(2018, 5, 7, 9, 0, 0)))
            Fixture.Write(f.Dir("cy") & "Appts.sch", Fixture.Appt(0, "P2", "Zed", New Date(2019, 1, 7, 9, 0, 0)))
            Fixture.Write(f.Dir("py") & "Appts.sch", Fixture.Appt(0, "P1", "Py", New Date(2018, 2, 1, 9, 0, 0)))
            Dim batch = f.NewBatch()
            ' NewBatch never sets Sunday, so turning off the other six days leaves no open day in
            ' any week.
            batch.Monday = False : batch.Tuesday = False : batch.Wednesday = False
            batch.Thursday = False : batch.Friday = False : batch.Saturday = False

            Assert.True(batch.RunBatch())

            Assert.Single(Fixture.ReadCY(f.Dir("cy") & "Appts.sch"))
            Dim report = File.ReadAllText(Path.Combine(f.Dir("cy"), "SchBatch.html"))
            Assert.Contains("1 appointments were not generated", report)
            Assert.Contains("No available day found within a week.", report)
        End Using
    End Sub

    <Fact>
    Public Sub RunBatch_WithNothingInRange_ReturnsFalseAndWritesNoReport()
        Using f As New Fixture
            Fixture.Write(f.Dir("src") & "Appts.sch", Fixture.Appt(0, "P1", "Old", New Date(2017, 5, 7, 9, 0, 0)))
            Fixture.Write(f.Dir("cy") & "Appts.sch", Fixture.Appt(0, "P2", "Zed", New Date(2019, 1, 7, 9, 0, 0)))
            Fixture.Write(f.Dir("py") & "Appts.sch", Fixture.Appt(0, "P1", "Py", New Date(2018, 2, 1, 9, 0, 0)))

            ' The only source record is dated 2017, before the begin date, so nothing is
            ' generated.
            Assert.False(f.NewBatch().RunBatch())

            Assert.False(File.Exists(Path.Combine(f.Dir("cy"), "SchBatch.html")))
        End Using
    End Sub

End Class
