Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.Calendar
Imports Microsoft.VisualBasic
Imports MibeRex
Imports Xunit

''' <summary>The scheduler's jobs, each tried from the main window on an Appts.sch made for the test.</summary>
Partial Public Class SchedulerTests

    ''' <summary>
    ''' Names are sorted, so assertions do not depend on the order in which the calendar lays out
    ''' its items.
    ''' </summary>
    Private Shared Function Shown(s As Scheduler) As List(Of String)
        Return s.Main.Calendar1.Items.Cast(Of CalendarItem).Select(Function(i) i.firstName).OrderBy(Function(n) n).ToList
    End Function

    <Fact>
    Public Sub StartAsPreparerShowsTheirDayThenAllPreparersWeekAndMonth()
        Using s As New Scheduler("jane", "START")
            Assert.Equal("jane", s.Main.loggedUser)
            ' The day view opens on today for the logged-in preparer, so only their 9:00
            ' appointment shows.
            Assert.Equal({"Ann"}, Shown(s))
            s.Main.PreparerView.PerformClick()
            ' With every preparer checked, today's appointments of both preparers appear.
            s.Main.CheckBoxAll.Checked = True
            Scheduler.Pump()
            Assert.Equal({"bob", "jane"}, s.Main.Calendar1.prepListFull.OrderBy(Function(p) p).ToArray)
            Assert.Equal({"Ann", "Carl"}, Shown(s))
            s.Main.WeeklyViewTS.PerformClick()
            Scheduler.Pump()
            ' The week view shows only the logged-in preparer's items again. Tomorrow can fall
            ' into the next week, so only today's appointment is checked.
            Assert.Equal(7, s.Main.Calendar1.Days.Count)
            Assert.Contains("Ann", Shown(s))
            Assert.DoesNotContain("Carl", Shown(s))
            s.Main.MonthlyViewTS.PerformClick()
            Scheduler.Pump()
            ' Date.Today.AddDays(1 - Day) is the first of the month: on the 17th it adds -16.
            Assert.Equal(Date.Today.AddDays(1 - Date.Today.Day), s.Main.MonthView1.SelectionStart)
            Assert.Contains("Ann", Shown(s))
            Assert.DoesNotContain("Carl", Shown(s))
        End Using
    End Sub

    <Fact>
    Public Sub ASecondStartSwitchesThePreparerAndShutdownClosesTheWindow()
        Using s As New Scheduler()
            ' A second start is simulated by calling the handler directly, and the upper-case name
            ' is expected to select the lower-case preparer.
            s.Main.StartupNextInstance(New ApplicationServices.StartupEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({"BOB"})))
            Scheduler.Pump(800)
            Assert.Equal("bob", s.Main.loggedUser)
            ' The switch reloads the day for the new preparer, leaving only their 10:00
            ' appointment.
            Assert.Equal({"Carl"}, Shown(s))
            s.Main.StartupNextInstance(New ApplicationServices.StartupEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({"SHUTDOWN"})))
            ' Up to 50 rounds of 200 ms, about ten seconds, stopping as soon as the window is
            ' hidden.
            For i = 1 To 50
                Scheduler.Pump(200)
                If Not s.Main.Visible Then Exit For
            Next
            Assert.False(s.Main.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TopDatePickerAndMonthViewMoveTogether()
        Using s As New Scheduler()
            ' Tomorrow holds only the third seeded appointment, so the day view changes to it.
            s.Main.TopDTP.Value = Date.Today.AddDays(1)
            Scheduler.Pump()
            Assert.Equal(Date.Today.AddDays(1), s.Main.MonthView1.SelectionStart)
            Assert.Equal({"Dora"}, Shown(s))
            ' Both ends are set, so the selection is a single day.
            s.Main.MonthView1.SelectionStart = Date.Today
            s.Main.MonthView1.SelectionEnd = Date.Today
            Scheduler.Pump()
            Assert.Equal(Date.Today, s.Main.TopDTP.Value.Date)
        End Using
    End Sub

    <Fact>
    Public Sub NewSingleAndGroupAppointmentsAreWrittenInPlace()
        Using s As New Scheduler()
            ' Built without a preparer and never shown, its save button still writes to the file.
            Dim d As New ApptDetail(Date.Today.AddHours(13), s.Main.Handle)
            d.FirstNameTXT.Text = "Eve"
            d.LastNameTXT.Text = "Moss"
            d.TBSaveAppt.PerformClick()
            ' Given a preparer, the dialog starts a group whose list can have more preparers
            ' selected.
            Dim g As New ApptDetail(Date.Today.AddHours(15), "jane", s.Main.Handle)
            g.CompanyNameTXT.Text = "Team meeting"
            g.PrepsLB.SetSelected(g.PrepsLB.Items.IndexOf("bob"), True)
            g.TBSaveAppt.PerformClick()
            Dim disk = s.OnDisk
            ' Three records from setup, plus one single appointment, plus one record per preparer
            ' in the group, make 6.
            Assert.Equal(6, disk.Length)
            ' The group's records carry no first name.
            Assert.Equal({"Eve", "", ""}, disk.Skip(3).Select(Function(a) a.firstName).ToArray)
            Assert.Equal(Date.Today.AddHours(13), disk(3).start)
            Assert.Equal({"bob", "jane"}, disk.Skip(4).Select(Function(a) a.preparer).OrderBy(Function(p) p).ToArray)
            Assert.True(disk(4).groupFlag AndAlso disk(4).groupGUID <> "" AndAlso disk(4).groupGUID = disk(5).groupGUID)
            ' New records are appended with the next record numbers, keeping them 0 to 5 in file
            ' order.
            Assert.Equal(Enumerable.Range(0, 6), disk.Select(Function(a) a.recordNumber))
        End Using
    End Sub

    <Fact>
    Public Sub NewRecurringAppointmentFromTheRecurrenceDialogWritesEachWeek()
        Using s As New Scheduler()
            Dim start As Date = Date.Today.AddDays(7).AddHours(11)
            Dim d As New ApptDetail(start, "jane", s.Main.Handle)
            d.LastNameTXT.Text = "Weekly"
            d.Show()
            Dim previewed As Integer
            Dim lastFirst, buttonsShown As Boolean
            ' Preview opens a second modal window from inside the pattern dialog's answer. The
            ' timer keeps ticking in that nested loop and hands the new window to the branch
            ' below.
            Scheduler.Answering(Sub(f)
                                    Dim pattern = TryCast(f, RecurrencePattern)
                                    If pattern IsNot Nothing Then
                                        ' True only if each button's screen rectangle lies inside
                                        ' the dialog's client area, so no button is cut off.
                                        buttonsShown = {pattern.OKBTN, pattern.PreviewBTN, pattern.RemoveBTN, pattern.CancelBTN}.All(Function(b) pattern.RectangleToScreen(pattern.ClientRectangle).Contains(b.RectangleToScreen(b.ClientRectangle)))
                                        pattern.WeeklyRB.Checked = True
                                        ' Weekly until 21 days after the start gives days 0, 7, 14
                                        ' and 21, which is four occurrences.
                                        pattern.EndDTP.Value = start.Date.AddDays(21)
                                        pattern.PreviewBTN.PerformClick()
                                        pattern.OKBTN.PerformClick()
                                    ElseIf TypeOf f Is RecurrenceScreenVerify Then
                                        Dim list = CType(f, RecurrenceScreenVerify).lvQuickView
                                        previewed = list.Items.Count
                                        ' The column click is raised through the protected method,
                                        ' because a ListView offers no public way to simulate a
                                        ' header click.
                                        Dim columnClick = GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                        columnClick.Invoke(list, {New ColumnClickEventArgs(0)})
                                        columnClick.Invoke(list, {New ColumnClickEventArgs(0)})
                                        ' After the second click, the latest date (day 21) is
                                        ' expected at the top, so that click reverses the order.
                                        lastFirst = list.Items(0).Text = start.Date.AddDays(21).ToShortDateString
                                        Scheduler.Click(f, "Ok")
                                    End If
                                End Sub, Sub() d.RecurrenceBTN.PerformClick())
            Assert.Equal(4, previewed)
            Assert.True(lastFirst)
            Assert.True(buttonsShown)
            ' The green caption shows that a recurrence pattern is set on the appointment.
            Assert.Equal(Color.Green, d.RecurrenceBTN.ForeColor)
            d.TBSaveAppt.PerformClick()
            Dim series = s.OnDisk.Where(Function(a) a.lastName = "Weekly").ToList
            ' TimeSpan.Days of each start minus the first start gives the week offsets.
            Assert.Equal({0, 7, 14, 21}, series.Select(Function(a) (a.start - start).Days).OrderBy(Function(n) n))
            Assert.True(series.All(Function(a) a.recurrenceType = "W" AndAlso a.recurrenceGUID = series(0).recurrenceGUID AndAlso a.start.Hour = 11))
        End Using
    End Sub

    <Fact>
    Public Sub AnotherInstancesChangeReloadsThroughTheFileWatcher()
        Using s As New Scheduler()
            Dim appts = s.OnDisk.ToList
            ' Added only to the list; the file is unchanged until it is written below.
            appts.Add(Scheduler.Appt(3, "jane", "Fay", "Other", Date.Today.AddHours(16), 30, ""))
            ' Waits more than a second before a different writer changes the file.
            Scheduler.Pump(1100)
            Scheduler.WriteAppointments(s.Folder, appts)
            Dim watch = Stopwatch.StartNew
            ' Polls for up to eight seconds until the watcher has reloaded the fourth appointment.
            Do While s.Main.items.Count < 4 AndAlso watch.ElapsedMilliseconds < 8000
                Scheduler.Pump(100)
            Loop
            Assert.Contains("Fay", Shown(s))
        End Using
    End Sub

    ''' <summary>
    ''' The program itself, installed beside its schedule folder: another program reads Appts.sch
    ''' and then adds Fay; a second start with her client ID opens her new appointment in the
    ''' running window, Ctrl+S saves it and SHUTDOWN closes the window.
    ''' </summary>
    <Fact>
    Public Sub TheRunningProgramReloadsWhatAnotherProgramReadsAndThenWrites()
        Dim root As String = Path.Combine(Path.GetTempPath, "mibrex-" & Guid.NewGuid.ToString("N"))
        Dim bin As String = Path.Combine(root, "bin"), sch As String = Path.Combine(root, "schedule", "Appts.sch")
        Directory.CreateDirectory(bin)
        Directory.CreateDirectory(Path.GetDirectoryName(sch))
        ' The program and its libraries are copied next to a schedule folder, so a separate
        ' process runs from there.
        For Each f In Directory.GetFiles(Path.GetDirectoryName(GetType(Form1).Assembly.Location))
            File.Copy(f, Path.Combine(bin, Path.GetFileName(f)))
        Next
        Scheduler.WriteAppointments(Path.GetDirectoryName(sch), {Scheduler.Appt(0, "jane", "Ann", "Smith", Scheduler.Today9.AddDays(-1), 60, "")})
        Dim start = Function(args As String)
                        Dim info As New ProcessStartInfo("mono", "MibeRex.exe " & args) With {.WorkingDirectory = bin, .UseShellExecute = False}
                        ' TMPDIR points the child's temporary path into root, so deleting root
                        ' also removes its temporary files; LANG gives US formats.
                        info.EnvironmentVariables("TMPDIR") = root
                        info.EnvironmentVariables("LANG") = "en_US.UTF-8"
                        Return Process.Start(info)
                    End Function
        ' A search is retried every 200 ms until it prints a window or 30 seconds pass; other
        ' commands run once.
        Dim xdotool = Function(args As String)
                          Dim watch = Stopwatch.StartNew
                          Do
                              Using p = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
                                  Dim output As String = p.StandardOutput.ReadToEnd
                                  p.WaitForExit()
                                  If output <> "" OrElse Not args.StartsWith("search") OrElse watch.ElapsedMilliseconds > 30000 Then Return output
                              End Using
                              Threading.Thread.Sleep(200)
                          Loop
                      End Function
        Dim main As Process = start("jane START")
        Try
            ' Blocks until the main window with exactly this title is visible.
            xdotool("search --onlyvisible --name ""^MibeRex - jane$""")
            Threading.Thread.Sleep(2000)
            File.ReadAllBytes(sch) ' under Mono a read is a change notice too: the window reloads and pauses its watcher
            Threading.Thread.Sleep(300)
            ' Record number 1 follows the single seeded record, and its client ID is what the
            ' second start below asks for.
            Dim fay = Scheduler.Appt(1, "jane", "Fay", "Other", Scheduler.Today9.AddDays(1), 30, "987654321")
            ' Appended as one more line, without rewriting the file, as another program would add
            ' it.
            File.AppendAllText(sch, New FileHelpers.FileHelperEngine(Of CYAppointment)().WriteString({fay}), System.Text.Encoding.ASCII)
            Threading.Thread.Sleep(3000)
            ' The second instance passes the client ID to the running window and then exits.
            start("jane 987654321").WaitForExit(30000)
            xdotool("search --onlyvisible --name ""Appointment Detail""")
            Threading.Thread.Sleep(1000)
            ' Ctrl+S goes to the focused detail window and saves it.
            xdotool("key ctrl+s")
            Threading.Thread.Sleep(1000)
            start("SHUTDOWN").WaitForExit(30000)
            main.WaitForExit(30000)
        Finally
            ' A window still open after the waits is killed, so the test never leaves it running.
            If Not main.HasExited Then main.Kill()
        End Try
        Dim disk = New FileHelpers.FileHelperEngine(Of CYAppointment)(System.Text.Encoding.ASCII).ReadFile(sch)
        Directory.Delete(root, True)
        ' The appended record survives the reload, and the save adds one more record with the same
        ' first name.
        Assert.Equal({"Ann", "Fay", "Fay"}, disk.Select(Function(a) a.firstName.Trim))
    End Sub

    <Fact>
    Public Sub EditMoveAndDeleteAnAppointment()
        Using s As New Scheduler()
            Dim ann = s.Main.items(0)
            ' The first calendar item is the first record on disk.
            Dim d As New ApptDetail(ann, s.Main.Handle)
            d.CommentTXT.Text = "Bring W-2"
            d.TBSaveAppt.PerformClick()
            Assert.Equal("Bring W-2", s.OnDisk(0).comment)

            Dim moved = s.Main.items(0)
            moved.StartDate = moved.StartDate.AddHours(2)
            moved.EndDate = moved.EndDate.AddHours(2)
            ' The private handler that the calendar calls after a drag is invoked by reflection
            ' with the shifted item. It writes the new times, so 9:00 becomes 11:00.
            GetType(Form1).GetMethod("Calendar1_ItemDatesChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s.Main, {s.Main.Calendar1, New CalendarItemEventArgs(moved)})
            Assert.Equal(Scheduler.Today9.AddHours(2), s.OnDisk(0).start)

            Dim del As New ApptDetail(s.Main.items(0), s.Main.Handle)
            ' Deleting asks for confirmation, and Yes is clicked.
            Scheduler.Answering(Sub(f) Scheduler.Click(f, "Yes"), Sub() del.TBDeleteAppt.PerformClick())
            ' The record stays in the file, marked deleted, and leaves the calendar.
            Assert.True(s.OnDisk(0).deleted)
            Assert.DoesNotContain("Ann", Shown(s))
        End Using
    End Sub

    <Fact>
    Public Sub DeleteAllOfARecurrenceFromOneOccurrenceOnAndExitTheDialog()
        Using s As New Scheduler()
            ' One recurrence GUID ties the three weekly records together.
            Dim guid As String = System.Guid.NewGuid.ToString
            Dim appts = s.OnDisk.ToList
            For i As Integer = 0 To 2
                ' Records 3 to 5 fall today, in 7 days and in 14 days, each at 8:00; the series
                ' ends on the third.
                Dim a = Scheduler.Appt(3 + i, "jane", "Rita", "Recur", Date.Today.AddDays(7 * i).AddHours(8), 30, "")
                a.recurrenceGUID = guid
                a.recurrenceType = "W"
                a.recurrenceEnd = Date.Today.AddDays(14).AddHours(8)
                appts.Add(a)
            Next
            Scheduler.WriteAppointments(s.Folder, appts)
            ' Reloads so the window's items include the series; items(4) is its second occurrence.
            s.Main.LoadSCH()
            Dim second As New ApptDetail(s.Main.items(4), s.Main.Handle)
            Scheduler.Answering(Sub(f)
                                    If TypeOf f Is MsgBoxCustom Then
                                        ' The custom message box offers its choices as radio
                                        ' buttons, and the one with this text deletes the chosen
                                        ' occurrence and those after it.
                                        Scheduler.Descendants(f).OfType(Of RadioButton).First(Function(r) r.Text.StartsWith("Delete this and all")).Checked = True
                                        Scheduler.Click(f, "OK")
                                    End If
                                End Sub, Sub() second.TBDeleteAppt.PerformClick())
            ' Only the occurrences from the second one on are marked deleted; the first is kept.
            Assert.Equal({False, True, True}, s.OnDisk.Skip(3).Select(Function(a) a.deleted))

            ' Opened on the remaining first occurrence and left unchanged, so Exit closes the
            ' dialog without a prompt.
            Dim viewOnly As New ApptDetail(s.Main.items(3), s.Main.Handle)
            viewOnly.Show()
            viewOnly.TBExit.PerformClick()
            Scheduler.Pump()
            ' Exit disposes the dialog rather than hiding it.
            Assert.True(viewOnly.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub FindNextAvailableAppointmentTakesTheChosenFreeSlot()
        Using s As New Scheduler()
            Dim tomorrow As Date = Date.Today.AddDays(1)
            ' 8:00 tomorrow for the preparer who has office hours of 9:00 to 5:00 and an
            ' appointment at 14:00–14:45.
            Dim d As New ApptDetail(tomorrow.AddHours(8), "jane", s.Main.Handle)
            Dim offered As New List(Of Date)
            Scheduler.Answering(Sub(f)
                                    Dim finder = TryCast(f, FrmFindAvailableAppt)
                                    If finder Is Nothing Then Exit Sub
                                    Dim rows = finder.lvwItemsFound.Items.Cast(Of ListViewItem).ToList
                                    ' Each row's text is a date and time.
                                    offered.AddRange(rows.Select(Function(r) CDate(r.Text)))
                                    rows.First(Function(r) CDate(r.Text) = tomorrow.AddHours(9)).Selected = True
                                    finder.btnSelect.PerformClick()
                                End Sub, Sub() d.TBFindNextAppt.PerformClick())
            ' The chosen slot fills both pickers: the date in one, the time of day in the other.
            Assert.Equal(tomorrow.AddHours(9), d.ApptDateDTP.Value.Date.Add(d.StartTimeDTP.Value.TimeOfDay))
            ' 13:30 is offered, but 14:00 is not, because 14:00 falls inside the existing
            ' appointment.
            Assert.Contains(tomorrow.AddHours(13.5), offered)
            Assert.DoesNotContain(tomorrow.AddHours(14), offered)
        End Using
    End Sub

    <Fact>
    Public Sub ClientIdTakesDigitsOnlyAndAStartWithAClientIdOpensTheirAppointment()
        Using s As New Scheduler()
            Dim d As New ApptDetail(Date.Today.AddHours(12), s.Main.Handle)
            ' OnKeyPress is protected, so it is called by reflection to feed the ID box one key at
            ' a time.
            Dim press = GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim letter As New KeyPressEventArgs("a"c), digit As New KeyPressEventArgs("7"c)
            press.Invoke(d.IDTXT, {letter})
            press.Invoke(d.IDTXT, {digit})
            ' Handled set to True means the letter is rejected, while the digit passes through.
            Assert.True(letter.Handled)
            Assert.False(digit.Handled)
        End Using
        Dim opened As ApptDetail = Nothing
        Dim name As String = ""
        ' The whole second start runs inside Answering, so windows that open while the main window
        ' loads are answered too. Any window other than the detail dialog gets No, wherever it has
        ' such a button.
        Scheduler.Answering(Sub(f)
                                opened = TryCast(f, ApptDetail)
                                If opened Is Nothing Then
                                    Scheduler.Click(f, "No")
                                    Exit Sub
                                End If
                                name = opened.IDTXT.Text & " " & opened.FirstNameTXT.Text & " " & opened.LastNameTXT.Text
                                opened.TBExit.PerformClick()
                            End Sub, Sub()
                                         ' A start with a client ID opens that client's
                                         ' appointment, and the Using block closes the window
                                         ' right after loading.
                                         Using s As New Scheduler("jane", "123456789")
                                         End Using
                                     End Sub)
        ' The ID, first name and last name of the seeded appointment with that client ID.
        Assert.Equal("123456789 Ann Smith", name)
    End Sub

    <Fact>
    Public Sub RightClickOnAnAppointmentOpensTheMenuAndChangesItsColour()
        Using s As New Scheduler()
            Dim ann = s.Main.Calendar1.Items(0)
            ' Integer division gives the middle of the item's bounds.
            Dim center As New Point(ann.Bounds.X + ann.Bounds.Width \ 2, ann.Bounds.Y + ann.Bounds.Height \ 2)
            ' OnMouseUp is raised through reflection, as a right click at that point would raise
            ' it.
            GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(s.Main.Calendar1, {New MouseEventArgs(MouseButtons.Right, 1, center.X, center.Y, 0)})
            Assert.True(s.Main.ContextMenuStripCalendar.Visible)
            Dim red = s.Main.TSChangeApptColor.DropDownItems.Cast(Of ToolStripItem).First(Function(i) i.Text = "Red")
            red.PerformClick()
            ' The colour is stored as its ARGB integer.
            Assert.Equal(Color.Red.ToArgb, s.OnDisk(0).AppointmentColor)
        End Using
    End Sub
End Class
