Imports System.IO
Imports MibeRex
Imports Xunit

Partial Public Class SchedulerTests

    <Fact>
    Public Sub DetailHoursAppliedUpToAnEndLaterInTheDayStopAtTheEndDate()
        ' This fixes the culture so the time items such as "9:00 AM" match the combo boxes'
        ' entries.
        UsEnglish()
        Using s As New Scheduler()
            ' The handler answers each dialog the setup opens. Settings turns on hours and
            ' confirms, the schedule setup fills its detail tab and saves, and every other dialog
            ' gets Yes and OK.
            Scheduler.Answering(Sub(f)
                                    If TypeOf f Is FrmSettings Then
                                        CType(f, FrmSettings).HoursBTN.PerformClick()
                                        CType(f, FrmSettings).OkBTN.PerformClick()
                                    ElseIf TypeOf f Is FrmScheduleSetup Then
                                        Dim setup = CType(f, FrmScheduleSetup)
                                        setup.TabControl1.SelectedTab = setup.TabPage2
                                        setup.BeginDateDTP.Value = Date.Today.AddHours(9)
                                        ' The end is two days ahead at 10:00, later in the day
                                        ' than the 9:00 start. The detail days are therefore
                                        ' today, tomorrow and the end date: three.
                                        setup.EndDateDTP.Value = Date.Today.AddDays(2).AddHours(10)
                                        setup.CheckBoxAllDaysDetail.Checked = True
                                        setup.cbIn1.SelectedItem = "9:00 AM"
                                        setup.cbOut1.SelectedItem = "5:00 PM"
                                        setup.btnDetail.PerformClick()
                                        Scheduler.Click(f, "Save")
                                    Else
                                        Scheduler.Click(f, "Yes")
                                        Scheduler.Click(f, "OK")
                                    End If
                                End Sub, Sub() s.Main.SetupBTN.PerformClick())
            Dim weekdays = [Enum].GetNames(GetType(DayOfWeek))
            ' Lines whose first "|" field is a weekday name hold the weekly hours. Every other
            ' non-blank line is a per-date detail line.
            Dim detail = File.ReadAllLines(Path.Combine(s.Folder, "jane.dsh")).Where(Function(l) l.Trim <> "" AndAlso Not weekdays.Contains(l.Split("|"c)(0))).ToList
            Assert.Equal(3, detail.Count) ' today to the end date, not the day after
        End Using
    End Sub

End Class
