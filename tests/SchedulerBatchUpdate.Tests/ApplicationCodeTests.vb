Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms.Calendar
Imports SchedulerBatchUpdate
Imports Xunit

''' <summary>
''' Exercises two batch-update helpers against Fixture temp folders. SaveRecord takes the whole item
''' list, an index and the target file. An index that already exists is expected to overwrite that
''' record where it stands, and an index one past the end to append a record. ConvertConfColor reads
''' a pipe-separated colour table and is expected to return the entry nearest the given colour. When
''' the table file is missing, it is expected to return the given colour unchanged.
''' </summary>
Public Class ApplicationCodeTests

    <Fact>
    Public Sub SaveRecord_RewritesOneRecordInPlaceAndAppendsNewOnes()
        Using f As New Fixture
            Dim file = New FileInfo(f.Dir("cy") & "Appts.sch")
            Fixture.Write(file.FullName,
                Fixture.Appt(0, "P1", "Ann", New Date(2019, 3, 4, 9, 0, 0)),
                Fixture.Appt(1, "P1", "Bob", New Date(2019, 3, 4, 10, 0, 0)),
                Fixture.Appt(2, "P1", "Cy", New Date(2019, 3, 4, 11, 0, 0)))
            Dim items = Fixture.ReadCY(file.FullName).Select(Function(a) New CalendarItem(Nothing, a)).ToList
            Dim length = file.Length

            items(1).StartDate = New Date(2019, 3, 5, 15, 0, 0)
            ApplicationCode.SaveRecord(1, items, file)
            items.Add(New CalendarItem(Nothing, Fixture.Appt(3, "P2", "Dee", New Date(2019, 3, 6, 9, 0, 0))))
            ApplicationCode.SaveRecord(3, items, file)

            file.Refresh()
            ' The test relies on each record taking the same number of bytes, so three records
            ' growing to four means length × 4 ÷ 3. The rewrite of record 1 must therefore not add
            ' a line.
            Assert.Equal(length * 4 \ 3, file.Length)
            Dim saved = Fixture.ReadCY(file.FullName)
            Assert.Equal({"Ann", "Bob", "Cy", "Dee"}, saved.Select(Function(a) a.firstName.Trim))
            Assert.Equal(New Date(2019, 3, 5, 15, 0, 0), saved(1).start)
            Assert.Equal(New Date(2019, 3, 4, 11, 0, 0), saved(2).start)
        End Using
    End Sub

    <Fact>
    Public Sub ConvertConfColor_TakesTheNearestTableColour()
        Using f As New Fixture
            Dim table = Path.Combine(f.Root, "SchColors.cfg")
            File.WriteAllText(table, "Gold|FFFFD700|1" & vbLf & "Green|FF64C878|2" & vbLf)
            Dim conversion As New ColorConversion

            ' (0,190,110) lies nearer the table's FF64C878, which is (100,200,120), than its
            ' FFFFD700, which is (255,215,0), so the green entry is expected with full alpha.
            Assert.Equal(Color.FromArgb(255, 100, 200, 120).ToArgb, conversion.ConvertConfColor(Color.FromArgb(0, 190, 110), table).ToArgb)
            Assert.Equal(Color.Red, conversion.ConvertConfColor(Color.Red, Path.Combine(f.Root, "missing.cfg")))
        End Using
    End Sub

End Class
