Imports System.Configuration
Imports System.IO
Imports System.Windows.Forms
Imports System.Windows.Forms.Calendar
Imports FileHelpers
Imports MibeRex

''' <summary>
''' A schedule folder made for one test (Appts.sch with three appointments for jane and bob,
''' their office hours) and the main window started on it as a preparer would start it.
''' </summary>
Public NotInheritable Class Scheduler
    Implements IDisposable

    ''' <summary>
    ''' Each instance gets its own temporary folder, so tests never share a schedule file, and
    ''' Dispose removes it.
    ''' </summary>
    Public ReadOnly Folder As String
    Public Main As Form1

    ''' <summary>
    ''' Worked out once, when the class is first used, so every appointment built from it shares one
    ''' base time.
    ''' </summary>
    Public Shared ReadOnly Today9 As Date = Date.Today.AddHours(9)

    Public Sub New(ParamArray args As String())
        Folder = Path.Combine(Path.GetTempPath, "mibrex-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        ' Record numbers 0 to 2 follow file order: one preparer has today 9:00–10:00 (with a
        ' client ID) and tomorrow 14:00–14:45, and the other has today 10:00–10:30.
        WriteAppointments(Folder, {Appt(0, "jane", "Ann", "Smith", Today9, 60, "123456789"),
                                   Appt(1, "bob", "Carl", "Jones", Today9.AddHours(1), 30, ""),
                                   Appt(2, "jane", "Dora", "Lee", Today9.AddDays(1).AddHours(5), 45, "")})
        For Each p In {"jane", "bob"}
            ' Each of the seven day names gets a line "Day|9:00 AM|5:00 PM", joined by line feeds
            ' with one more at the end.
            File.WriteAllText(Path.Combine(Folder, p & ".dsh"), String.Join(vbLf, [Enum].GetNames(GetType(DayOfWeek)).Select(Function(d) d & "|9:00 AM|5:00 PM")) & vbLf)
        Next
        ' The settings object is reached by reflection on the program's assembly, and the folder
        ' must be set before Form1 is built so the window loads this schedule.
        Dim settings = CType(GetType(Form1).Assembly.GetType("MibeRex.My.MySettings").GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        settings("ScheduleFolder") = Folder
        ' With no arguments the window starts as if given the first preparer and START.
        Main = New Form1 With {.StartArguments = If(args.Length = 0, {"jane", "START"}, args)}
        Main.Show()
        ' Lets the window finish loading before the test touches it.
        Pump()
    End Sub

    ''' <summary>
    ''' The end is start plus minutes: Today9 with 60 gives 9:00 to 10:00.
    ''' </summary>
    Public Shared Function Appt(n As Integer, prep As String, first As String, last As String, start As Date, minutes As Integer, ssn As String) As CYAppointment
        Return New CYAppointment With {.preparer = prep, .apptType = "I", .firstName = first, .lastName = last, .companyName = "",
            .clientStat = "E", .ssn = ssn, .phoneDay = "5551234567", .extDay = "", .phoneEve = "", .extEve = "", .phoneCell = "",
            .comment = "", .street = "1 Main St", .city = "Springfield", .st = "IL", .zip = "62701", .email = "c@example.com",
            .groupGUID = "", .recordNumber = n, .recurrenceGUID = "", .recurrenceType = "", .start = start, .end = start.AddMinutes(minutes),
            .showedUp = "F", .crtByName = prep, .eventId = "", .eventApp = "", .GoogleColorId = ""}
    End Function

    Public Shared Sub WriteAppointments(folder As String, appts As IEnumerable(Of CYAppointment))
        Dim engine As New FileHelperEngine(Of CYAppointment)(Text.Encoding.ASCII)
        ' Writes the whole file anew, replacing everything it held.
        engine.WriteFile(Path.Combine(folder, "Appts.sch"), appts)
    End Sub

    ''' <summary>The appointments as the file now holds them.</summary>
    Public Function OnDisk() As CYAppointment()
        Dim engine As New FileHelperEngine(Of CYAppointment)(Text.Encoding.ASCII)
        ' The file is read afresh on each call, so an assertion sees what the program saved last.
        Return engine.ReadFile(Path.Combine(Folder, "Appts.sch"))
    End Function

    ''' <summary>
    ''' Runs the message loop for at least ms milliseconds, so the forms' timers, layout and posted
    ''' calls get to run.
    ''' </summary>
    Public Shared Sub Pump(Optional ms As Integer = 300)
        Dim watch = Stopwatch.StartNew
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While watch.ElapsedMilliseconds < ms
    End Sub

    ''' <summary>
    ''' Runs action while every modal window that opens is handed to answer (message boxes,
    ''' choices, pickers), as a user at the screen would answer them.
    ''' </summary>
    Public Shared Sub Answering(answer As Action(Of Form), action As Action)
        ' Forms that are already open are marked as seen, so only windows opened by action are
        ' answered, and each of them only once.
        Dim seen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim timer As New Timer With {.Interval = 150}
        ' The tick fires only while a message loop runs, which for a modal window is that window's
        ' own loop. BeginInvoke places the answer after the tick, inside that loop, and a window
        ' opened by an answer is caught by a later tick.
        AddHandler timer.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form).ToList
                                       Dim shownForm = f
                                       If f.Visible AndAlso seen.Add(f) Then f.BeginInvoke(Sub() answer(shownForm))
                                   Next
                               End Sub
        timer.Start()
        Try
            action()
        Finally
            ' Stopping in Finally keeps the timer from answering windows of later code, even when
            ' action throws.
            timer.Stop()
            timer.Dispose()
        End Try
    End Sub

    ''' <summary>Clicks the button of f whose caption (without the accelerator) is text.</summary>
    Public Shared Sub Click(f As Control, text As String)
        ' Searches all nested controls depth first and clicks the first match; when nothing
        ' matches, nothing is clicked.
        Dim b = Descendants(f).OfType(Of Button).FirstOrDefault(Function(x) x.Text.Replace("&", "") = text)
        If b IsNot Nothing Then b.PerformClick()
    End Sub

    Public Shared Function Descendants(c As Control) As IEnumerable(Of Control)
        ' Each control comes before its own children, in the order of each Controls collection.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Descendants(x)))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Close()
        Main.Dispose()
        ' Lets the closing messages run before the folder is deleted.
        Pump(100)
        ' A delete that fails with IOException leaves the folder in place and does not fail the
        ' test.
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
