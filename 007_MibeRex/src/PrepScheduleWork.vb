Imports System.Globalization
Imports System.Windows.Forms.Calendar
Imports FileHelpers

''' <summary>
''' One line of a preparer's schedule file "&lt;preparer&gt;.dsh": theDate is a weekday name
''' (the standard week) or a date (a detail day), then up to four in/out time pairs.
''' A detail day with In1 and Out1 "00:00" has no office hours.
''' </summary>
<DelimitedRecord("|")>
Public Class PrepSchedule
    Public theDate As String
    <FieldOptional()> Public In1 As String
    <FieldOptional()> Public Out1 As String
    <FieldOptional()> Public In2 As String
    <FieldOptional()> Public Out2 As String
    <FieldOptional()> Public In3 As String
    <FieldOptional()> Public Out3 As String
    <FieldOptional()> Public In4 As String
    <FieldOptional()> Public Out4 As String
End Class

''' <summary>The record of "&lt;user&gt;.pls", the preparer-list settings.</summary>
<DelimitedRecord("|")>
Public Class SettingsPrepList
    <FieldOptional()> Public Preparers As String
End Class

''' <summary>One office-hours block of a preparer: Day is the DayOfWeek number, InNum the pair (1 to 4).</summary>
Public Class PrepDayAvailable
    Public Day As Integer
    Public DetailDate As Date
    Public InNum As Integer
    Public InTime As Date
    Public OutTime As Date
End Class

''' <summary>One bookable slot of a preparer found by the find-next search.</summary>
Public Class PreparerTimeSlots
    Public Property StartTime As Date
    Public Property Endtime As Date
    Public Property Preparer As String
    Public Property Occupied As Boolean
    Public Property ItemCount As Integer
End Class

''' <summary>An appointment that already holds a preparer's time.</summary>
Public Class PreparerExistingAppts
    Public iItemIndex As Integer
    Public AStartDateTime As Date
    Public AEndDateTime As Date
End Class

''' <summary>
''' Reads the preparers' schedule files and turns them into office hours: for the find-next
''' search and for the highlighted working hours of the main window's calendar.
''' </summary>
Public Class PrepScheduleWork
    Public Enum eRoundingDirection
        up
        down
        nearest
    End Enum

    ''' <summary>The schedule file whose hours setViewHighLights shows.</summary>
    Public sFileName As String = ""
    ''' <summary>In the preparer view the logged-in preparer's hours are shown.</summary>
    Public isPreparerView As Boolean
    Private mainWindow As Form1

    Public Sub New()
        mainWindow = ApplicationState.Form1
    End Sub

    Public Sub New(ByVal hwnd As IntPtr)
        mainWindow = TryCast(Control.FromHandle(hwnd), Form1)
        If mainWindow Is Nothing Then mainWindow = ApplicationState.Form1
    End Sub

    ''' <summary>
    ''' Reads the schedule file into settings. False when the file is missing or unreadable;
    ''' bIsBlankFile is True when it holds no line.
    ''' </summary>
    Public Function ReadPrepScheduleSettings(ByRef settings() As PrepSchedule, ByVal fileName As String, ByVal bQuickView As Boolean, ByRef bIsBlankFile As Boolean) As Boolean
        bIsBlankFile = False
        If String.IsNullOrEmpty(fileName) OrElse Not IO.File.Exists(fileName) Then Return False
        Try
            Dim engine As New FileHelperEngine(Of PrepSchedule)
            settings = engine.ReadFile(fileName)
        Catch ex As Exception
            Return False
        End Try
        bIsBlankFile = settings.Length = 0
        Return True
    End Function

    ''' <summary>The standard week: one entry per filled in/out pair of each weekday line.</summary>
    Public Function GetRegularSchedule(ByVal settings() As PrepSchedule) As List(Of PrepDayAvailable)
        Dim list As New List(Of PrepDayAvailable)
        For Each s In settings
            Dim day As DayOfWeek
            If s.theDate Is Nothing OrElse Not [Enum].TryParse(s.theDate.Trim, True, day) Then Continue For
            AddPairs(list, s, day, Nothing)
        Next
        Return list
    End Function

    ''' <summary>The detail days: one entry per filled in/out pair of each dated line.</summary>
    Public Function GetSpecialSchedule(ByVal settings() As PrepSchedule) As List(Of PrepDayAvailable)
        Dim list As New List(Of PrepDayAvailable)
        For Each s In settings
            Dim day As DayOfWeek
            If s.theDate Is Nothing OrElse [Enum].TryParse(s.theDate.Trim, True, day) OrElse Not IsDate(s.theDate) Then Continue For
            Dim d As Date = CDate(s.theDate).Date
            AddPairs(list, s, d.DayOfWeek, d)
        Next
        Return list
    End Function

    Private Shared Sub AddPairs(list As List(Of PrepDayAvailable), s As PrepSchedule, day As DayOfWeek, detailDate As Date)
        Dim pairs = {s.In1, s.Out1, s.In2, s.Out2, s.In3, s.Out3, s.In4, s.Out4}
        For n As Integer = 0 To 3
            Dim inT = pairs(n * 2)
            Dim outT = pairs(n * 2 + 1)
            If String.IsNullOrWhiteSpace(inT) OrElse String.IsNullOrWhiteSpace(outT) Then Continue For
            If Not IsDate(inT) OrElse Not IsDate(outT) Then Continue For
            list.Add(New PrepDayAvailable With {.Day = day, .DetailDate = detailDate, .InNum = n + 1,
                     .InTime = Date.MinValue.Add(CDate(inT).TimeOfDay), .OutTime = Date.MinValue.Add(CDate(outT).TimeOfDay)})
        Next
    End Sub

    ''' <summary>Rounds a time to a whole number of minutes, e.g. 10:07 up to 15 gives 10:15.</summary>
    Public Function RoundDateTime(ByVal d As Date, ByVal minutes As Integer, ByVal direction As eRoundingDirection) As Date
        Dim unit As Long = TimeSpan.FromMinutes(minutes).Ticks
        Dim ticks As Long = d.Ticks - d.Date.Ticks
        Dim units As Long
        Select Case direction
            Case eRoundingDirection.up
                units = CLng(Math.Ceiling(ticks / unit))
            Case eRoundingDirection.down
                units = CLng(Math.Floor(ticks / unit))
            Case Else
                units = CLng(Math.Round(ticks / unit, MidpointRounding.AwayFromZero))
        End Select
        Return d.Date.AddTicks(units * unit)
    End Function

    ''' <summary>Clears the calendar's highlighted hours.</summary>
    Public Sub setHighLightsDefaultsOff(ByVal ranges As List(Of CalendarHighlightRange))
        ranges.Clear()
        If mainWindow IsNot Nothing Then mainWindow.Calendar1.HighlightRanges = ranges.ToArray
    End Sub

    ''' <summary>Highlights the standard week of sFileName (or, in the preparer view, of the logged-in preparer).</summary>
    Public Sub setViewHighLights()
        If mainWindow Is Nothing Then Exit Sub
        Dim fileName As String = sFileName
        If isPreparerView Then fileName = mainWindow.ItemsFile.DirectoryName & "\" & mainWindow.loggedUser & ".dsh"
        Dim settings(0) As PrepSchedule
        Dim blank As Boolean
        Dim ranges As New List(Of CalendarHighlightRange)
        If ReadPrepScheduleSettings(settings, fileName, False, blank) Then
            For Each p In GetRegularSchedule(settings)
                ranges.Add(New CalendarHighlightRange With {.DayOfWeek = CType(p.Day, DayOfWeek), .StartTime = p.InTime.TimeOfDay, .EndTime = p.OutTime.TimeOfDay})
            Next
        End If
        mainWindow.Calendar1.HighlightRanges = ranges.ToArray
    End Sub
End Class
