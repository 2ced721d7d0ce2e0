' Finds open appointment slots for one or more preparers over a date range. findNextAppt picks the
' preparers from the appointment window's list or from its arguments, then reads each preparer's
' schedule file through PrepScheduleWork. BuildDayTimeSlot, with isValidSlot and isDateOnSpecial,
' lays out 15-minute slots that fit the regular or special working hours. The search then marks
' slots that overlap the preparer's existing items, joins free consecutive slots to cover the
' configured appointment length through checkDurationSpan, and, outside quick view, flags results
' outside the requested dates, times or weekday. mainWindow and apptWindow must be assigned before
' any call, because the search reads the item list, settings, file location and preparer list box
' through them.
Imports MibeRex.PrepScheduleWork
Imports System.Text
Module findNext
    Public mainWindow As Form1
    Public apptWindow As ApptDetail
    Enum eRoundingDirection
        up
        down
        nearest
    End Enum
    ''' <summary>
    ''' Returns the candidate slots for all chosen preparers in build order: preparer by preparer,
    ''' then day by day in time order. Each returned slot's end time is stretched to cover the full
    ''' appointment length. Outside quick view, slots that miss the filters are not removed; they
    ''' get Occupied set instead, so callers must check that flag. Only the time of day of StartTime
    ''' and EndTime is used.
    ''' </summary>
    Public Function findNextAppt(ByVal bQuickView As Boolean, bLoadForm As Boolean, bDay As Boolean, ByVal StartDate As Date, ByVal EndDate As Date, ByVal StartTime As Date, ByVal EndTime As Date, ByVal TheDay As Integer, ByVal Preparer As String, PrepListIn As List(Of String)) As List(Of Miberex.PreparerTimeSlots)
        Dim WStartDate As Date
        Dim wEndDate As Date
        Dim wInTime As String
        Dim wOutTime As String
        Dim wDay As Integer
        Dim sCurDate As Date
        Dim starthr As Integer = 0
        Dim irecnum As Integer = 0
        Dim sInTimeFormat As String = "HH:mm"
        Dim sDateFormat As String = "MM/dd/yyyy HH:mm"
        Dim irepeat As Integer = 0
        Dim prepDaysAvailable As List(Of PrepDayAvailable) = Nothing
        Dim prepDaysAvailableSpecial As List(Of PrepDayAvailable) = Nothing
        Dim prepExistingItems As New List(Of PreparerExistingAppts)
        Dim sSchedSettings(0) As PrepSchedule
        Dim pItemDetail As PreparerExistingAppts
        Dim pw As New PrepScheduleWork(mainWindow.Handle)
        Dim PrepScheduleFile As String

        Dim preparerList As New List(Of String)
        Dim preparerTimeAvailable As New List(Of PreparerTimeSlots)
        Dim theAppts As New List(Of PreparerTimeSlots)
        Dim iSlotCount As Integer = 1

        ' Counts the days in the range including EndDate. For example, StartDate 3/1 00:00 and
        ' EndDate 3/7 00:00 give 7, so seven days of slots are built for each preparer.
        Dim ts As TimeSpan = EndDate.AddDays(1).Subtract(StartDate)

        ' Quick view needs at least one selected preparer. With several selected, all of them take
        ' part; otherwise PrepListIn or the single Preparer argument is used.
        If bQuickView Then
            If apptWindow.PrepsLB.SelectedItems.Count = 0 Then
                MsgBox("Please select one preparer to find their next available appointments.", MsgBoxStyle.Exclamation, "MibeRex")
                Return preparerTimeAvailable
            End If
            If apptWindow.PrepsLB.SelectedItems.Count > 1 Then
                For Each selItem In apptWindow.PrepsLB.SelectedItems
                    preparerList.Add(selItem.ToString)
                Next
            ElseIf PrepListIn IsNot Nothing Then
                For Each listPrep In PrepListIn
                    preparerList.Add(listPrep.ToString)
                Next
            Else
                preparerList.Add(Preparer)
            End If
        Else
            ' A Preparer value containing "any preparer", in any case, searches everyone in the
            ' list box.
            If Preparer.ToLower.Contains("any preparer") Then
                For Each lbPrep As String In apptWindow.PrepsLB.Items
                    preparerList.Add(lbPrep.ToString)
                Next
            ElseIf PrepListIn IsNot Nothing Then
                For Each inPrep In PrepListIn
                    preparerList.Add(inPrep.ToString)
                Next
            Else
                preparerList.Add(Preparer)
            End If
        End If

        For Each Preparer In preparerList
            ' Each preparer's schedule is a .dsh file named after the trimmed preparer name,
            ' stored in the items file's folder.
            PrepScheduleFile = mainWindow.ItemsFile.DirectoryName & "\" & Preparer.Trim & ".dsh"
            If pw.ReadPrepScheduleSettings(sSchedSettings, PrepScheduleFile, bQuickView, False) = True Then  'sets up the active schedule
                If sSchedSettings.Count > -1 Then
                    prepDaysAvailable = pw.GetRegularSchedule(sSchedSettings)
                    prepDaysAvailableSpecial = pw.GetSpecialSchedule(sSchedSettings)
                End If
                prepExistingItems.Clear() 'this will be all the items for the seleted date and filtered on the currently selected peoplewrk

                ' Collects only this preparer's non-deleted items that end after the search start,
                ' comparing names case-insensitively. Items that end earlier cannot block any
                ' slot.
                For Each item In mainWindow.items
                    If item.deleted = False And item.preparer.ToLower = Preparer.ToLower Then 'only process the non-deleted items and only for the current preparer
                        If item.EndDate > StartDate Then 'only process the items when the end date is pass then current date 
                            WStartDate = item.StartDate
                            wEndDate = item.EndDate
                            wInTime = WStartDate.ToLongTimeString
                            wOutTime = wEndDate.ToLongTimeString
                            wDay = WStartDate.DayOfWeek
                            pItemDetail = New PreparerExistingAppts
                            pItemDetail.iItemIndex = irecnum
                            pItemDetail.AStartDateTime = item.StartDate
                            pItemDetail.AEndDateTime = item.EndDate
                            prepExistingItems.Add(pItemDetail)
                        End If
                    End If
                    irecnum += 1
                Next

                Dim weekRange As Integer = ts.Days
                Dim startsettingcell As Integer
                Dim startsettingrow As Integer
                ''''''booksetting''''''''''''''''''''''''''''''''''''
                Dim bStartDate As Boolean = True
                ' arrOptions lists appointment lengths in minutes. arrPosition, at the same index,
                ' gives how many 15-minute slots are needed beyond the first: 30 minutes needs 1
                ' more, 60 needs 3 and 90 needs 5. Lengths that are not multiples of 15 round up,
                ' so 20 minutes takes 2 slots.
                Dim arrOptions As Integer() = {5, 10, 15, 20, 25, 30, 35, 40, 45, 50, 55, 60, 75, 90}
                Dim arrPosition As Integer() = {0, 0, 0, 1, 1, 1, 2, 2, 2, 3, 3, 3, 4, 5}
                Dim TimeScaleInMin = 15
                '''''''calendaroptions''''''''''''''''''''
                Dim sNowDate As Date = Now()
                Dim startDateSaved As Date = StartDate

                ' When the search starts today, the current clock time replaces StartDate's time
                ' so that no past slots are offered. The value is rebuilt by joining strings and
                ' parsed back in the current culture.
                If CDate(StartDate.ToShortDateString) = CDate(sNowDate.ToShortDateString) Then StartDate = StartDate.ToShortDateString & " " & sNowDate.ToShortTimeString

                ' The first day starts at StartDate rounded up to the 15-minute grid; every later
                ' day starts at midnight.
                Dim WStartDate2 As Date = pw.RoundDateTime(StartDate, TimeScaleInMin, PrepScheduleWork.eRoundingDirection.up)
                wDay = WStartDate2.DayOfWeek
                For dayI = 1 To weekRange
                    BuildDayTimeSlot(wDay, preparerTimeAvailable, WStartDate2, bStartDate, prepDaysAvailable, prepDaysAvailableSpecial, iSlotCount, TimeScaleInMin, Preparer)
                    bStartDate = False
                    WStartDate2 = WStartDate2.AddDays(1)
                    WStartDate2 = WStartDate2.ToShortDateString & " " & "00:00"
                    wDay = WStartDate2.DayOfWeek
                Next


                ' Restores the caller's StartDate so the next preparer repeats the same adjustment
                ' for today and the final filter uses the original date.
                If CDate(StartDate.ToShortDateString) = CDate(sNowDate.ToShortDateString) Then StartDate = startDateSaved

                Dim WStartDate4 As Date = StartDate
                ' Marks a slot Occupied when an existing item overlaps it by any amount. Example:
                ' an item from 10:05 to 10:40 marks the 10:00, 10:15 and 10:30 slots. At the 10:45
                ' slot the item has already ended, and because this preparer's slots are in time
                ' order, the inner loop stops there.
                For Each exitem In prepExistingItems
                    Dim existstartTime As Date = exitem.AStartDateTime
                    Dim existendtime As Date = exitem.AEndDateTime
                    For Each adoBK In preparerTimeAvailable
                        ' preparerTimeAvailable still holds the slots of earlier preparers, so
                        ' those are skipped here.
                        If adoBK.Preparer <> Preparer Then Continue For
                        If existstartTime > adoBK.Endtime Then Continue For
                        'CHECK IF THE NEXT SLOT IS AN EXISITING ITEM
                        'SCENARIO - WORK BEFORE THE PREPTIME SLOT BUT DOES NOT END BEFORE THE END TIME
                        If existendtime <= adoBK.StartTime Then
                            Exit For
                        End If
                        If existstartTime <= adoBK.StartTime Then
                            If existendtime > adoBK.StartTime Then
                                adoBK.Occupied = True
                                Continue For
                            End If
                        End If


                        If existstartTime > adoBK.StartTime And existstartTime >= adoBK.Endtime Then
                            Continue For
                        End If
                        If existstartTime.ToString = adoBK.Endtime.ToString AndAlso existstartTime = adoBK.Endtime Then Continue For
                        'sceanrio1 -starts during next slot and ends in middle of slot
                        If existstartTime > adoBK.StartTime And existendtime <= adoBK.Endtime Then
                            adoBK.Occupied = True
                            Continue For
                        End If
                        'scenario2 - starts during the firt one but ends in the next one
                        If existstartTime > adoBK.StartTime And existendtime > adoBK.Endtime Then
                            adoBK.Occupied = True
                            Continue For
                        End If
                    Next
                Next


                'loop thru and show the next available slot for the next 30 days or do 
                '15mindur - do one slot
                '30mindur - check that the next 1 slot is not occupied
                '45mindru - check the next 2 slots not occupied
                '60mindur - check the next 3 slots not occupied
                'else - show slot as disabled
                Dim iApptGapMultiplier As Integer = arrPosition(mainWindow.settings.ApptDuration)
                ' ApptDuration is an index into arrPosition, not a number of minutes, so it must
                ' lie between 0 and 13. A free slot x becomes an appointment start only when slots
                ' x+1 through x+gap are also free and on the same day; its end then moves to the
                ' last of those slots' end. Example with a gap of 3 at x = 10: slots 11 to 13 are
                ' checked, the appointment runs to the end of slot 13, and x becomes 13, so the
                ' loop resumes at 14 and offers never overlap.
                For x = 0 To preparerTimeAvailable.Count - 1

                    If (x + iApptGapMultiplier) > preparerTimeAvailable.Count - 1 Then Exit For
                    If preparerTimeAvailable(x).Preparer <> Preparer Then Continue For
                    If preparerTimeAvailable(x).Occupied = False Then
                        If iApptGapMultiplier > 0 Then
                            If preparerTimeAvailable(x + 1).Occupied = False Then
                                If checkDurationSpan(x + 1, iApptGapMultiplier, wEndDate, preparerTimeAvailable) = True Then
                                    preparerTimeAvailable(x).Endtime = wEndDate
                                    theAppts.Add(preparerTimeAvailable(x))
                                    If x + 2 <= preparerTimeAvailable.Count - 1 AndAlso preparerTimeAvailable(x + 2).Occupied Then
                                        preparerTimeAvailable(x + 1).Occupied = True
                                    End If
                                    x = x + iApptGapMultiplier
                                End If
                            End If
                        Else
                            ' When no extra slots are needed, every free slot is offered on its
                            ' own.
                            theAppts.Add(preparerTimeAvailable(x))
                        End If
                    End If
                Next
            Else
                ' A preparer whose schedule cannot be read is reported only in quick view;
                ' otherwise the search moves on silently.
                If bQuickView Then
                    Dim sMessage As New StringBuilder
                    sMessage.Append("There are no Preparer Schedules set up for: ")
                    sMessage.Append(Preparer)
                    MessageBox.Show(sMessage.ToString, "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Continue For
                End If
            End If
        Next

        If bQuickView = False Then
            For Each apptDetail In theAppts
                ' If StartTime and EndTime equal the fixed 2014 values compared here, the window
                ' is left open at that end, at 00:00:01 or 23:59:59. Otherwise their times are
                ' joined to StartDate and EndDate.
                If StartTime <> "01/01/2014 00:00:01" Then
                    StartDate = StartDate.ToShortDateString & " " & StartTime.ToShortTimeString
                Else
                    StartDate = StartDate.ToShortDateString & " 00:00:01"
                End If
                If EndTime <> "01/01/2014 23:59:59" Then
                    EndDate = EndDate.ToShortDateString & " " & EndTime.ToShortTimeString
                Else
                    EndDate = EndDate.ToShortDateString & " 23:59:59"
                End If

                ' A slot passes only if its start lies inside the combined date-time range and its
                ' time of day lies between StartTime and EndTime. Slots that fail are flagged
                ' Occupied.
                If (apptDetail.StartTime >= StartDate And apptDetail.StartTime <= EndDate) And (CDate(apptDetail.StartTime.ToShortTimeString) >= CDate(StartTime.ToShortTimeString) And CDate(apptDetail.StartTime.ToShortTimeString) <= CDate(EndTime.ToShortTimeString)) Then
                Else
                    apptDetail.Occupied = True
                End If
                ' With bDay set, slots on any weekday other than TheDay are flagged as well;
                ' TheDay follows DayOfWeek numbering, where Sunday is 0.
                If bDay = True Then
                    If apptDetail.StartTime.DayOfWeek <> TheDay Then
                        apptDetail.Occupied = True
                    End If
                End If
            Next
        End If
        Return theAppts
    End Function
    ''' <summary>
    ''' Checks the iCheckAhead slots that start at iIndex. It returns False if any of them is
    ''' occupied or falls on a different day of the month than the slot at iIndex - 1. Otherwise it
    ''' returns True, with sEndDate set to the end of the last slot checked. iIndex must be at least
    ''' 1, because the slot before it supplies the reference day.
    ''' </summary>
    Private Function checkDurationSpan(iIndex As Integer, iCheckAhead As Integer, ByRef sEndDate As Date, ByRef TimeSlots As List(Of PreparerTimeSlots)) As Boolean
        Dim t As Boolean = True
        If iIndex + iCheckAhead > TimeSlots.Count Then
            Return False
        Else
            Dim iDateSave As Integer = TimeSlots(iIndex - 1).StartTime.Day
            For i = iIndex To iIndex + iCheckAhead - 1
                If iDateSave <> TimeSlots(i).StartTime.Day Then
                    Return False
                ElseIf TimeSlots(i).Occupied = True Then
                    Return False
                Else
                    sEndDate = TimeSlots(i).Endtime
                End If
            Next
            Return t
        End If
    End Function
    ''' <summary>
    ''' Walks one day in iTimeScale steps from sRoundedDate and appends a slot for PrepName whenever
    ''' isValidSlot accepts it. iTimeSlotCount is ByRef, so numbering continues across days and
    ''' preparers. At most 1440 / iTimeScale steps run, which is 96 for 15 minutes.
    ''' </summary>
    Private Sub BuildDayTimeSlot(ByVal iDay As Integer, ByRef prepRegularTimeSlots As List(Of PreparerTimeSlots), ByVal sRoundedDate As Date, bFirstDate As Boolean, ByRef prepSchedAvailable As List(Of PrepDayAvailable), ByRef prepDaysAvailableSpecial As List(Of PrepDayAvailable), ByRef iTimeSlotCount As Integer, iTimeScale As Integer, PrepName As String)
        Dim iNoOfSlots As Integer = (1440 / iTimeScale)
        Dim sStartDate As Date = sRoundedDate
        Dim sEndDate As Date = sRoundedDate.AddMinutes(iTimeScale)
        Dim y As Integer
        Dim myAdoBK As PreparerTimeSlots
        For y = 1 To iNoOfSlots
            If isValidSlot(sStartDate, sEndDate, iDay, prepSchedAvailable, prepDaysAvailableSpecial) = True Then
                myAdoBK = New PreparerTimeSlots
                myAdoBK.StartTime = sStartDate
                myAdoBK.Endtime = sEndDate
                myAdoBK.Occupied = False
                myAdoBK.ItemCount = iTimeSlotCount
                myAdoBK.Preparer = PrepName
                prepRegularTimeSlots.Add(myAdoBK)
                iTimeSlotCount = iTimeSlotCount + 1
            End If
            sStartDate = sStartDate.AddMinutes(iTimeScale)
            sEndDate = sStartDate.AddMinutes(iTimeScale)
            ' Stops once the next slot would end on another date. With a 15-minute scale the last
            ' slot of a day is 23:30–23:45, so a slot that ends at midnight is never built.
            If sEndDate.ToShortDateString <> sRoundedDate.ToShortDateString Then Exit Sub
        Next
    End Sub
    ''' <summary>
    ''' A slot is valid when one schedule entry for the same weekday contains it. If the date has
    ''' any special entry, only special entries for that exact date count and the regular schedule
    ''' is ignored for the whole day. Times are compared by time of day only, through short time
    ''' strings parsed back with CDate.
    ''' </summary>
    Private Function isValidSlot(ByVal sStartTimeIn As Date, ByVal sEndTimeIn As Date, ByVal iDay As Integer, ByRef prepSchedAvailable As List(Of PrepDayAvailable), ByRef prepDaysAvailableSpecial As List(Of PrepDayAvailable)) As Boolean
        Dim t As Boolean = False
        Dim bValidSlot As Boolean = False


        Dim sSelectStartTime As String = sStartTimeIn.ToShortTimeString
        Dim sSelectEndTime As String = sEndTimeIn.ToShortTimeString
        'does the date fall on a special day
        If isDateOnSpecial(prepDaysAvailableSpecial, sStartTimeIn) Then
            For Each item In prepDaysAvailableSpecial
                Dim strIntime As String = item.InTime
                Dim strOutTime As String = item.OutTime
                If iDay = item.Day AndAlso CDate(item.DetailDate).Date = sStartTimeIn.Date Then
                    ' The two Continue For checks require InTime <= slot start and slot end <=
                    ' OutTime. The combined test then accepts the slot unless it fills the window
                    ' exactly. Example with a 09:00–17:00 window: 09:00–09:15 passes by the second
                    ' clause and 16:45–17:00 by the first.
                    If CDate(sSelectStartTime) < CDate(strIntime) Then Continue For
                    If CDate(sSelectEndTime) > CDate(strOutTime) Then Continue For
                    If (CDate(sSelectStartTime) > CDate(strIntime) And CDate(sSelectEndTime) <= CDate(strOutTime)) Or _
                        (CDate(sSelectEndTime) > CDate(strIntime) And CDate(sSelectEndTime) < CDate(strOutTime)) Or _
                        (CDate(sSelectStartTime) < CDate(strOutTime) And CDate(sSelectEndTime) > CDate(strOutTime)) Then
                        t = True
                        Return t
                    Else
                    End If
                End If
            Next
        Else
            For Each item In prepSchedAvailable
                Dim strIntime As String = item.InTime
                Dim strOutTime As String = item.OutTime
                If iDay = item.Day Then
                    If CDate(sSelectStartTime) < CDate(strIntime) Then Continue For
                    If CDate(sSelectEndTime) > CDate(strOutTime) Then Continue For
                    If (CDate(sSelectStartTime) > CDate(strIntime) And CDate(sSelectEndTime) <= CDate(strOutTime)) Or _
                        (CDate(sSelectEndTime) > CDate(strIntime) And CDate(sSelectEndTime) < CDate(strOutTime)) Or _
                        (CDate(sSelectStartTime) < CDate(strOutTime) And CDate(sSelectEndTime) > CDate(strOutTime)) Then
                        t = True
                        Return t
                    Else
                    End If
                Else

                    'no scheduled appt for this day
                End If
            Next
        End If

        Return t
    End Function
    ''' <summary>
    ''' Tells whether a time range falls within a schedule entry for iDay. Mode 1 searches the
    ''' regular entries, and mode 2 searches the special entries whose DetailDate is the day of
    ''' sItemStartDate. Any other mode returns False. When the end time is after the start time, it
    ''' returns True at the first entry whose window strictly contains sEndTime.
    ''' </summary>
    Private Function checkInOffice(ByVal iSchedule As Integer, ByRef prepSchedAvailable As List(Of PrepDayAvailable), iDay As Integer, sStartTime As String, sEndTime As String, sItemStartDate As Date) As Boolean
        Dim sdBStart As String
        Dim sdBEnd As String
        Dim sDBRegDate As String
        Dim bOverLap As Boolean = False
        Dim bDetailDates As Boolean = False
        Dim sFormatOut As String = "MM/dd/yyyy"
        Select Case iSchedule
            Case 1
                For Each item In prepSchedAvailable
                    sdBStart = item.InTime
                    sdBEnd = item.OutTime
                    If iDay = item.Day Then
                        'has to be between start and end time
                        If (CDate(sStartTime) > CDate(sdBStart) And CDate(sEndTime) < CDate(sdBEnd)) Or
                           (CDate(sEndTime) > CDate(sdBStart) And CDate(sEndTime) < CDate(sdBEnd)) Or
                            (CDate(sStartTime) < CDate(sdBEnd) And CDate(sdBEnd) > CDate(sdBEnd)) Then
                            bOverLap = True
                            Return bOverLap
                        End If
                    End If
                Next
            Case 2
                ' Formats the date as MM/dd/yyyy and parses it back, dropping the time before each
                ' DetailDate comparison.
                Dim sDT As Date = Date.Parse(sItemStartDate)
                sItemStartDate = sDT.ToString(sFormatOut)
                For Each item In prepSchedAvailable
                    sdBStart = item.InTime
                    sdBEnd = item.OutTime
                    sDBRegDate = item.DetailDate
                    'has to be between start and end time
                    If iDay = item.Day Then
                        If CDate(sDBRegDate) = sItemStartDate Then
                            If (CDate(sStartTime) > CDate(sdBStart) And CDate(sEndTime) < CDate(sdBEnd)) Or
                                (CDate(sEndTime) > CDate(sdBStart) And CDate(sEndTime) < CDate(sdBEnd)) Or
                                (CDate(sStartTime) < CDate(sdBEnd) And CDate(sdBEnd) > CDate(sdBEnd)) Then
                                bOverLap = True
                                Return bOverLap
                            End If
                        End If
                    End If
                Next
            Case Else
        End Select
        Return bOverLap
    End Function
    ''' <summary>
    ''' Returns True if any entry's DetailDate equals the date part of sItemStartDate, and False for
    ''' an empty list. This decides whether isValidSlot uses the special or the regular hours for
    ''' the whole day.
    ''' </summary>
    Private Function isDateOnSpecial(ByRef prepSchedAvailable As List(Of PrepDayAvailable), sItemStartDate As Date) As Boolean
        Dim bOverLap As Boolean = False
        Dim bDetailDates As Boolean = False
        Dim sFormatOut As String = "MM/dd/yyyy"
        Dim sdt As Date = Date.Parse(sItemStartDate)
        sItemStartDate = sdt.Date
        Dim sDBRegDate As Date
        For Each item In prepSchedAvailable
            sDBRegDate = item.DetailDate
            If sDBRegDate = sItemStartDate Then
                bOverLap = True
                Return bOverLap
            End If
        Next
        Return bOverLap
    End Function
End Module
