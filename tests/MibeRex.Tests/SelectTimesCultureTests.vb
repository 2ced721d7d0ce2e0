Imports System.Globalization
Imports System.IO
Imports MibeRex
Imports Xunit

Partial Public Class SchedulerTests

    ''' <summary>
    ''' Checks that printing under en-GB, whose short times read like "09:00", still lets the time
    ''' prompts be answered and still writes the HTML report. The original thread culture is
    ''' restored in Finally, so later tests keep their own culture.
    ''' </summary>
    <Fact>
    Public Sub PrintUnderA24HourCultureAsksForTheTimesAndWritesTheReport()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB") ' short times "09:00"
        Environment.SetEnvironmentVariable("DOCUMENT_OPENER", "true")
        Try
            Using s As New Scheduler()
                Dim since = Date.Now.AddSeconds(-1)
                Scheduler.Answering(Sub(f) Scheduler.Click(f, "OK"), Sub() s.Main.PrintBTN.PerformClick())
                ' The report is taken to be the only .html file in the temp folder written since
                ' one second before the click; Single throws if none or several match.
                Dim report = Directory.GetFiles(Path.GetTempPath, "*.html").Where(Function(x) File.GetLastWriteTime(x) >= since).Single
                Assert.Contains("Meet with:Ann Smith", File.ReadAllText(report))
                File.Delete(report)
            End Using
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub

End Class
