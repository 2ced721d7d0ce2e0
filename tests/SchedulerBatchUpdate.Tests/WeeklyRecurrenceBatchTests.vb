Imports Xunit

''' <summary>
''' Checks that a weekly series keeps its weekday when batched a year on. The Tuesday 2018-06-05
''' start, moved 364 days, is expected on Tuesday 2019-06-04 as the record after the existing one.
''' </summary>
Public Class WeeklyRecurrenceBatchTests

    <Fact>
    Public Sub RunBatch_KeepsTheWeekdayOfAWeeklySeries()
        Using f As New Fixture
            Dim weekly = Fixture.Appt(0, "P1", "Wes", New Date(2018, 6, 5, 9, 0, 0)) ' a Tuesday
            weekly.recurrenceGUID = Guid.NewGuid.ToString
            weekly.recurrenceType = "W"
            weekly.recurrenceEnd = New Date(2018, 12, 31)
            Fixture.Write(f.Dir("src") & "Appts.sch", weekly)
            Fixture.Write(f.Dir("cy") & "Appts.sch", Fixture.Appt(0, "P2", "Zed", New Date(2019, 1, 7, 9, 0, 0)))

            Assert.True(f.NewBatch().RunBatch())

            Assert.Equal(New Date(2019, 6, 4, 9, 0, 0), Fixture.ReadCY(f.Dir("cy") & "Appts.sch")(1).start)
        End Using
    End Sub

End Class
