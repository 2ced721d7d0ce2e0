Imports System.IO
Imports System.Windows.Forms
Imports MibeRex
Imports Xunit

Partial Public Class SchedulerTests

    ''' <summary>
    ''' Checks that the find-next search offers only times inside the hours listed for a special
    ''' day. The test appends two dated lines to the person's .dsh file. It then opens a detail for
    ''' 8:00 tomorrow, clicks find-next and collects the times shown in the finder before closing
    ''' it.
    ''' </summary>
    <Fact>
    Public Sub FindNextOffersOnASpecialDayOnlyThatDaysHours()
        UsEnglish()
        Using s As New Scheduler()
            Dim tomorrow As Date = Date.Today.AddDays(1)
            File.AppendAllText(Path.Combine(s.Folder, "jane.dsh"), tomorrow.ToString("MM/dd/yyyy") & "|9:00 AM|12:00 PM" & vbLf &
                               tomorrow.AddDays(7).ToString("MM/dd/yyyy") & "|1:00 PM|5:00 PM" & vbLf)
            Dim d As New ApptDetail(tomorrow.AddHours(8), "jane", s.Main.Handle)
            Dim offered As New List(Of Date)
            Scheduler.Answering(Sub(f)
                                    Dim finder = TryCast(f, FrmFindAvailableAppt)
                                    ' Any window other than the finder is ignored by this handler.
                                    If finder Is Nothing Then Exit Sub
                                    offered.AddRange(finder.lvwItemsFound.Items.Cast(Of ListViewItem).Select(Function(r) CDate(r.Text)))
                                    finder.Close()
                                End Sub, Sub() d.TBFindNextAppt.PerformClick())
            Assert.Contains(tomorrow.AddHours(10), offered)
            ' Tomorrow's entry allows 9:00 AM to 12:00 PM, so 10:00 must be offered and nothing at
            ' or after noon. The entry a week later carries 1:00–5:00 PM instead.
            Assert.DoesNotContain(offered, Function(t) t >= tomorrow.AddHours(12))
            d.Dispose()
        End Using
    End Sub
End Class
