''' <summary>
''' Exports the appointments shown in the main form's calendar to an .xlsx workbook or to an HTML
''' page that is opened for the user. ExportExcel reads the shared mainForm1 and checks that the
''' current view (1 daily, 2 weekly or multi-week, 3 preparer, 4 monthly) has the preparer selection
''' it needs. It then asks for a time-of-day window through FrmSelectTimes and rebuilds the report
''' title with those times. Next it picks a table builder: the grid builder lays appointments into
''' time-slot rows and day or preparer columns, and the list builder emits one row per appointment.
''' Every time filter moves the time onto one fixed day, so only time of day is compared, and both
''' bounds are inclusive.
''' </summary>
Module exportExcel
    ''' <summary>
    ''' Every method in this module reads the calendar and controls through this field, so it must
    ''' be assigned before ExportExcel or any table builder runs.
    ''' </summary>
    Public mainForm1 As Form1

    ''' <summary>
    ''' bForExcel True writes a workbook through CreateExcelDocument; False writes HTML through
    ''' CreateXMLDocument and opens it.
    ''' </summary>
    Public Sub ExportExcel(ByVal bForExcel As Boolean, ByVal schedDirIn As String)
        Dim strError As New System.Text.StringBuilder
        Dim strErrorPopup As New System.Text.StringBuilder
        Dim sStartTime, sEndTime As String
        ' These Date values are converted implicitly to culture-formatted text and appear only in
        ' the first title draft, which is cleared after the time dialog.
        sStartTime = mainForm1.Calendar1.ViewStart
        sEndTime = mainForm1.Calendar1.ViewEnd
        Dim sH1text As New System.Text.StringBuilder 'this is used in the excel doc
        Dim excelFileName As String = ""
        Dim htmlFileName As String = ""
        Dim tempDir As String = System.IO.Path.GetTempPath 'path name for temp directory
        ' The random name's extension is stripped so the .xlsx and .html paths below share one
        ' base name in the temp folder.
        Dim tempFileName As String = System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetRandomFileName) 'random filename
        ' Nothing in this method sets this to True, so the workbook is left on disk after the
        ' export.
        Dim bDeleteTempFile As Boolean
        bDeleteTempFile = False

        Dim tempFullFileName As String = System.IO.Path.Combine(tempDir, tempFileName & ".xlsx") 'add extension to random file if needed (use .xls if compat is needed)

        excelFileName = tempFullFileName
        Dim tempFullFileNameTXT As String = System.IO.Path.Combine(tempDir, tempFileName & ".html") 'add extension to random file
        htmlFileName = tempFullFileNameTXT

        'Check calendar view and build string to send to the excel doc
        Select Case mainForm1.Calendar1.calendarView
            ' The daily view needs a preparer in the dropdown. strError is built now but is shown
            ' only later, if the calendar holds no items at all.
            Case 1 'view days
                strError.Append("There are no appointments on the DAILY view to export.")
                strError.Append(ControlChars.NewLine)
                strError.Append("Please try again.")
                If mainForm1.SelectedPrepCMB.SelectedIndex = -1 Then
                    strErrorPopup.Append("There are no appointments on the DAILY view to export.")
                    strErrorPopup.Append(ControlChars.NewLine)
                    strErrorPopup.Append("Please select a Preparer from the Preparer dropdown box.")
                    MessageBox.Show(strErrorPopup.ToString, "Belritec Export Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    sH1text.Append("DAILY View for Preparer:")
                    sH1text.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString.ToUpper)
                    sH1text.Append(" - For period: ")
                    sH1text.Append(sStartTime)
                    sH1text.Append(" to ")
                    sH1text.Append(sEndTime)
                End If
            Case 2 ' view weeks

                ' Case 2 serves both layouts: exactly 7 days or preparer mode gets weekly wording,
                ' and any other day count gets monthly wording. VB's Or evaluates both operands.
                If mainForm1.Calendar1.Days.Count = 7 Or mainForm1.Calendar1.PreparerMode = Calendar.Calendar.CalendarPreparerMode.Preparer Then
                    strError.Append("There are no appointments on the WEEKLY view to export.")
                    strError.Append(ControlChars.NewLine)
                    strError.Append("Please try again.")
                    strErrorPopup.Append("There are no appointments on the WEEKLY view to export.")
                    sH1text.Append("WEEKLY View for Preparer:")
                Else
                    strError.Append("There are no appointments on the MONTHLY view to export.")
                    strError.Append(ControlChars.NewLine)
                    strError.Append("Please try again.")
                    strErrorPopup.Append("There are no appointments on the MONTHLY view to export.")
                    sH1text.Append("MONTHLY View for Preparer:")
                End If

                ' The popup already holds its first line from the branch above, so only the
                ' instruction is added before showing it.
                If mainForm1.SelectedPrepCMB.SelectedIndex = -1 Then
                    strErrorPopup.Append(ControlChars.NewLine)
                    strErrorPopup.Append("Please select a Preparer from the Preparer dropdown box.")
                    MessageBox.Show(strErrorPopup.ToString, "Belritec Export Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    sH1text.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString.ToUpper)
                    sH1text.Append(" - For period: ")
                    sH1text.Append(sStartTime)
                    sH1text.Append(" to ")
                    sH1text.Append(sEndTime)
                End If
            Case 3 'view days_Prep
                strError.Append("There are no appointments on the PREPARER view to export.")
                strError.Append(ControlChars.NewLine)
                strError.Append("Please try again.")
                ' The preparer view checks the checked entries in PrepsLB rather than the
                ' dropdown, so an empty checklist stops the export here.
                If mainForm1.PrepsLB.CheckedItems.Count = 0 Then
                    strErrorPopup.Append("There are no appointments on the PREPARER view to export.")
                    strErrorPopup.Append(ControlChars.NewLine)
                    strErrorPopup.Append("Please select a Preparer(s) from the 'Selected For Preparer View' box.")
                    MessageBox.Show(strErrorPopup.ToString, "Belritec Export Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else
                    sH1text.Append("PREPARER View:")
                    ' This uses the combo box's SelectedText, the highlighted edit text, where the
                    ' other views use SelectedItem.
                    sH1text.Append(mainForm1.SelectedPrepCMB.SelectedText)
                    sH1text.Append(" - For period ")
                    sH1text.Append(sStartTime)
                    sH1text.Append(" to ")
                    sH1text.Append(sEndTime)
                End If
            ' A calendarView outside 1 to 4 matches no case, so no preparer check runs and the
            ' title stays empty.
            Case 4 ' view monthsly
                strError.Append("There are no appointments on the MONTHLY view to export.")
                strError.Append(ControlChars.NewLine)
                strError.Append("Please try again.")
                strErrorPopup.Append("There are no appointments on the MONTHLY view to export.")
                sH1text.Append("MONTHLY View for Preparer:")

                If mainForm1.SelectedPrepCMB.SelectedIndex = -1 Then
                    strErrorPopup.Append(ControlChars.NewLine)
                    strErrorPopup.Append("Please select a Preparer from the Preparer dropdown box.")
                    MessageBox.Show(strErrorPopup.ToString, "Belritec Export Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                Else

                    sH1text.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString.ToUpper)
                    sH1text.Append(" - For period: ")
                    sH1text.Append(sStartTime)
                    sH1text.Append(" to ")
                    sH1text.Append(sEndTime)
                End If

        End Select

        ' This runs after the view checks, so a missing-preparer message takes priority.
        ' Items.Count includes items flagged as deleted.
        If mainForm1.Calendar1.Items.Count = 0 Then 'if there are no appointments - leave
            MessageBox.Show(strError.ToString, "Belritec Export Appointments", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Dim sStartTime2, sEndTime2 As Date 'for times only
        ' Nothing makes these Date.MinValue before the dialog runs.
        sStartTime2 = Nothing
        sEndTime2 = Nothing
        Dim objFrmSelectTimes As FrmSelectTimes
        objFrmSelectTimes = New FrmSelectTimes() 'open select times form
        Dim popupAns As DialogResult
        ' The dialog is modal to the main form's handle. Only Cancel ends the export; any other
        ' result goes on with sStartTime2 and sEndTime2 as the time-of-day window.
        popupAns = objFrmSelectTimes.ShowDialog(sStartTime2, sEndTime2, mainForm1.Handle)

        If popupAns = DialogResult.Cancel Then 'only looking for cancel here so we can exit the excel function
            objFrmSelectTimes.Dispose()
            Exit Sub
        End If
        ' The dialog is disposed on both the cancel and continue paths.
        objFrmSelectTimes.Dispose()

        'clear excel title variable so we can change it to include the times
        sH1text.Clear()
        ' Second title pass: the date part comes from the view and the time part from the dialog.
        ' For example, a daily view with a 9:00 AM to 5:00 PM window titles the period as the
        ' view's start day at 9:00 AM to that same day at 5:00 PM.
        Dim sStartTime3, sEndTime3 As String
        Select Case mainForm1.Calendar1.calendarView
            Case 1 'view days
                ' The daily and preparer views cover one day, so both ends use ViewStart's date.
                sStartTime3 = mainForm1.Calendar1.ViewStart.ToShortDateString & " " & sStartTime2.ToShortTimeString
                sEndTime3 = mainForm1.Calendar1.ViewStart.ToShortDateString & " " & sEndTime2.ToShortTimeString
                sH1text.Append("DAILY View for Preparer:")
                sH1text.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString.ToUpper)
                sH1text.Append(" - For period: ")
                sH1text.Append(sStartTime3)
                sH1text.Append(" to ")
                sH1text.Append(sEndTime3)

            Case 2 ' view weeks
                ' The week and month titles take the end date from ViewEnd, so the period spans
                ' the whole visible range.
                sStartTime3 = mainForm1.Calendar1.ViewStart.ToShortDateString & " " & sStartTime2.ToShortTimeString
                sEndTime3 = mainForm1.Calendar1.ViewEnd.ToShortDateString & " " & sEndTime2.ToShortTimeString
                If mainForm1.Calendar1.Days.Count = 7 Or mainForm1.Calendar1.PreparerMode = Calendar.Calendar.CalendarPreparerMode.Preparer Then
                    sH1text.Append("WEEKLY View for Preparer:")
                Else
                    sH1text.Append("MONTHLY View for Preparer:")
                End If
                sH1text.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString.ToUpper)
                sH1text.Append(" - For period: ")
                sH1text.Append(sStartTime3)
                sH1text.Append(" to ")
                sH1text.Append(sEndTime3)

            Case 3 'view preparers/ view days_Prep
                sStartTime3 = mainForm1.Calendar1.ViewStart.ToShortDateString & " " & sStartTime2.ToShortTimeString
                sEndTime3 = mainForm1.Calendar1.ViewStart.ToShortDateString & " " & sEndTime2.ToShortTimeString
                sH1text.Append("PREPARER View:")
                sH1text.Append(mainForm1.SelectedPrepCMB.SelectedText)
                sH1text.Append(" - For period ")
                sH1text.Append(sStartTime3)
                sH1text.Append(" to ")
                sH1text.Append(sEndTime3)
            Case 4 ' view monthly
                sStartTime3 = mainForm1.Calendar1.ViewStart.ToShortDateString & " " & sStartTime2.ToShortTimeString
                sEndTime3 = mainForm1.Calendar1.ViewEnd.ToShortDateString & " " & sEndTime2.ToShortTimeString

                sH1text.Append("MONTHLY View for Preparer:")
                sH1text.Append(mainForm1.SelectedPrepCMB.SelectedItem.ToString.ToUpper)
                sH1text.Append(" - For period: ")
                sH1text.Append(sStartTime3)
                sH1text.Append(" to ")
                sH1text.Append(sEndTime3)


        End Select
        ' This empty DataSet is kept only when calendarView matches none of the cases below.
        Dim DT1 As New DataSet
        ' The daily, weekly and preparer views get the slot grid; the multi-week form of case 2
        ' and the monthly view get the flat appointment list.
        Select Case mainForm1.Calendar1.calendarView '  create datatable based on the time frame
            Case 1 'view days
                DT1 = createAppointmentPrepTable(sH1text.ToString, sStartTime2, sEndTime2)
            Case 2 ' view weeks

                If mainForm1.Calendar1.Days.Count = 7 Or mainForm1.Calendar1.PreparerMode = Calendar.Calendar.CalendarPreparerMode.Preparer Then
                    DT1 = createAppointmentPrepTable(sH1text.ToString, sStartTime2, sEndTime2)
                Else
                    DT1 = createAppointmentTable(sStartTime2, sEndTime2)
                End If

            Case 3 'view preparers/ view days_Prep
                DT1 = createAppointmentPrepTable(sH1text.ToString, sStartTime2, sEndTime2)
            Case 4 ' view Monthly
                DT1 = createAppointmentTable(sStartTime2, sEndTime2)
        End Select

        If bForExcel Then
            Try
                ' The title text is passed along so the workbook carries the same heading built
                ' above.
                CreateExcelFile.CreateExcelDocument(DT1, excelFileName, sH1text.ToString)
            Catch ex As Exception
                MessageBox.Show("Couldn't create Excel file." & ControlChars.NewLine & "Exception: " & ex.Message)
                Exit Sub
            Finally
                ' Finally runs even after the Exit Sub in Catch. The non-short-circuit And
                ' evaluates every test, and deletion also requires the path to sit under the usual
                ' per-user temp folder with an .xlsx name.
                If bDeleteTempFile And excelFileName.ToLower.Contains("appdata\local\temp\") And excelFileName.ToLower.Contains(".xlsx") Then
                    My.Computer.FileSystem.DeleteFile(excelFileName)
                End If
            End Try
        Else
            Try
                ' The directory of the items file is passed with a trailing backslash appended.
                CreateExcelFile.CreateXMLDocument(DT1, htmlFileName, mainForm1.ItemsFile.DirectoryName & "\", sH1text.ToString)
                If IsNothing(Environment.GetEnvironmentVariable("BelritecHosted")) Then
                    ObroLin.Desktop.OpenDocument(htmlFileName)
                Else
                    ' These commands work on the cloud version only
                    Process.Start(Application.StartupPath.TrimEnd("\"c) + "\googleloginbrowser.exe", "file://" & htmlFileName)
                End If
                ' Just added so reports can get created fully
                Threading.Thread.Sleep(2500)

            Catch ex As Exception
                ' A failure to write or open the page shows the exception message. The Finally
                ' block below still runs.
                MessageBox.Show("Couldn't create HTML file." & ControlChars.NewLine & "Exception: " & ex.Message)
                Exit Sub
            Finally
                ' The temp-folder test is made on excelFileName, which shares tempDir with the
                ' HTML path. Because Finally runs after the 2.5-second pause, the launched viewer
                ' has that long before the page is deleted.
                If excelFileName.ToLower.Contains("appdata\local\temp\") And htmlFileName.ToLower.Contains(".html") Then
                    My.Computer.FileSystem.DeleteFile(htmlFileName)
                End If
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Builds a flat table, one row per non-deleted appointment whose start time of day falls
    ''' inside the window, in order of StartDate. The ByRef bounds are only read.
    ''' </summary>
    Function createAppointmentTable(ByRef StartTimeOut As Date, ByRef EndTimeOut As Date) As DataSet
        'creates the data set for creating the excel doc
        Dim tb As New DataTable
        Dim lDisplayItems As New List(Of DisplayItemsTable)
        Dim appt As DisplayItemsTable
        Dim sStartTime As Date
        sStartTime = Nothing
        For Each ci In mainForm1.Calendar1.Items.OrderBy(Function(x) x.StartDate)
            ' The string is parsed with the current culture. For example, an item at 10:30 AM on
            ' any day becomes 10:30 AM on the fixed day, so a 9:00 AM to 5:00 PM window keeps it
            ' and drops a 5:30 PM item.
            sStartTime = "01/01/2014 " & ci.StartDate.ToShortTimeString
            If sStartTime >= StartTimeOut And sStartTime <= EndTimeOut Then
                ' Deleted items are skipped only after passing the time test, and the result is
                ' the same.
                If ci.deleted Then Continue For 'ignore items that are flagged as deleted
                appt = New DisplayItemsTable
                ' Private items keep their dates and preparer but mask names, phone and
                ' description. CompanyName is left unset for them.
                If ci.privateFlag Then
                    appt.EndDate = ci.EndDate
                    appt.StartDate = ci.StartDate
                    appt.FirstName = "Private"
                    appt.LastName = "Private"
                    appt.PhoneDay = "Private"
                    appt.Preparer = ci.preparer
                    appt.Decription = "Private"
                Else
                    appt.EndDate = ci.EndDate
                    appt.StartDate = ci.StartDate
                    appt.FirstName = ci.firstName
                    appt.LastName = ci.lastName
                    appt.CompanyName = ci.companyName
                    appt.PhoneDay = ci.phoneDay
                    appt.Preparer = ci.preparer
                    appt.Decription = ci.comment

                End If

                lDisplayItems.Add(appt)
            End If
        Next

        'now that we have the table we can create the data set
        Dim ds As New DataSet
        ' The column order here must match the argument order of Rows.Add below, because values
        ' are added by position.
        Dim dt As New DataTable("Appointments")
        dt.Columns.Add("Start Date", Type.GetType("System.DateTime"))
        dt.Columns.Add("End Date", Type.GetType("System.DateTime"))
        dt.Columns.Add("First Name", Type.GetType("System.String"))
        dt.Columns.Add("Last Name", Type.GetType("System.String"))
        ' This column receives CompanyName; the Comments column receives the item's comment
        ' through Decription.
        dt.Columns.Add("Desc (Company)", Type.GetType("System.String"))
        dt.Columns.Add("Day Phone", Type.GetType("System.String"))
        dt.Columns.Add("Preparer", Type.GetType("System.String"))
        dt.Columns.Add("Comments", Type.GetType("System.String"))

        'now that we have the data table of appointments we can create the excel document
        For Each disItem In lDisplayItems
            ' One DataRow is added per collected appointment, already in start-time order.
            dt.Rows.Add(disItem.StartDate, disItem.EndDate, disItem.FirstName, disItem.LastName,
                                   disItem.CompanyName, disItem.PhoneDay, disItem.Preparer, disItem.Decription)
        Next

        ds.Tables.Add(dt)
        Return ds
    End Function

    ''' <summary>
    ''' Builds a grid with column 0 holding time-slot labels and one column per visible day, or per
    ''' preparer in view 3. Rows are the first day's time units inside the window. Each appointment
    ''' is recorded as a row/column position, and BlockOutToEndtime adds positions for its later
    ''' slots. All positions are then merged into the cells.
    ''' </summary>
    Function createAppointmentPrepTable(ByVal sH1text As String, ByRef StartTimeOut As Date, ByRef EndTimeOut As Date) As DataSet
        Dim tb As New DataTable
        Dim lDisplayItems As New List(Of DisplayItemsTable)
        Dim ds As New DataSet
        Dim dt As New DataTable("Appointments")
        Dim listPrepTablePositions As New List(Of PrepTablePosition)
        Dim ptp As PrepTablePosition
        Dim lTimeSlots As New List(Of TimeSlots)
        Dim ts As TimeSlots
        Dim timeSlotobj As New TimeSlots

        dt.Columns.Add("Time Slot", Type.GetType("System.String"))

        Dim dr As DataRow
        Dim sStartTime As Date
        Dim iRowIndex As Integer
        ' Column names come from day headers or preparer names. A repeated name makes
        ' DataTable.Columns.Add throw DuplicateNameException.
        If mainForm1.Calendar1.calendarView <> 3 Then
            For Each cd As Calendar.CalendarDay In mainForm1.Calendar1.Days
                dt.Columns.Add(cd.HeaderName, Type.GetType("System.String"))

            Next
        Else
            For Each prepName In mainForm1.Calendar1.prepListFull
                dt.Columns.Add(prepName, Type.GetType("System.String"))
            Next
        End If

        'create dt of time slots
        sStartTime = Nothing
        iRowIndex = 0

        ' Row slots come from Days(0) alone, so Days must hold at least one day, and the other
        ' columns are assumed to share its time units.
        For Each timeUnit As Calendar.CalendarTimeScaleUnit In mainForm1.Calendar1.Days(0).TimeUnits
            sStartTime = "01/01/2014 " & timeUnit.Date.ToShortTimeString
            ' iRowIndex advances only for kept slots, so each TimeSlots.Row equals its DataTable
            ' row index. With 30-minute units and a 9:00 to 10:00 window, the 9:00, 9:30 and 10:00
            ' units become rows 0, 1 and 2.
            If sStartTime >= StartTimeOut And sStartTime <= EndTimeOut Then
                ts = New TimeSlots
                ts.Row = iRowIndex
                iRowIndex += 1
                ts.SlotTime = timeUnit.Date
                lTimeSlots.Add(ts)

                dr = dt.NewRow()

                ' InStrRev returns the 1-based position p of the last dash, so Substring(p + 1)
                ' starts two characters past it. For example, "x - 9:00 AM" yields "9:00 AM".
                Dim displayText As String = timeUnit.ToString.Substring(InStrRev(timeUnit.ToString, "-") + 1)
                dr(0) = displayText
                ' This seeds cells at column indexes 1 through Days.Count - 1 with empty strings,
                ' which the merge loop later appends to.
                For c As Integer = 1 To (mainForm1.Calendar1.Days.Count - 1)
                    dr(c) = ""
                Next c

                dt.Rows.Add(dr)
            End If

        Next


        ' Day views compare every item with every day, so the work grows with days times items.
        If mainForm1.Calendar1.calendarView <> 3 Then
            For Each cd As Calendar.CalendarDay In mainForm1.Calendar1.Days
                For Each ci In mainForm1.Calendar1.Items
                    If ci.deleted Then Continue For 'ignore items that are flagged as deleted
                    ' Days and items are matched by their short-date strings, which use the same
                    ' culture, so the time of day does not matter here.
                    If cd.Date.ToShortDateString = ci.Date.ToShortDateString Then
                        sStartTime = "01/01/2014 " & ci.Date.ToShortTimeString
                        If sStartTime >= StartTimeOut And sStartTime <= EndTimeOut Then
                            ptp = New PrepTablePosition
                            ' The column is offset by one to skip the time-slot label column.
                            ptp.Column = cd.Index + 1
                            ptp.Row = timeSlotobj.FindRowTimeOnly(ci.Date, lTimeSlots)
                            If ci.privateFlag Then
                                ptp.DisplayText = "Private Appointment"
                            Else
                                ' The position is stored before BlockOutToEndtime runs, which
                                ' receives the same column to mark the appointment's remaining
                                ' slots.
                                ptp.DisplayText = "Meet with:" & ci.Text & " From:" & ci.StartDate.ToShortTimeString & " until:" & ci.EndDate.ToShortTimeString & ". "
                            End If
                            listPrepTablePositions.Add(ptp)

                            'mark the file for the total time allotted for that appointment
                            timeSlotobj.BlockOutToEndtime(ci.StartDate, ci.EndDate, lTimeSlots, listPrepTablePositions, ptp.Column, ci.privateFlag, ci.Text)
                        End If

                    End If
                Next

            Next
            'for the preparer view
        Else
            ' The column counter rises once per preparer, whether or not that preparer has items.
            ' This keeps it aligned with the column order created from prepListFull.
            Dim columntoPlace As Integer = 1
            For Each prepName In mainForm1.Calendar1.prepListFull
                ' This view reads mainForm1.items, not Calendar1.Items, and matches preparers
                ' without regard to case.
                For Each ci In mainForm1.items
                    If ci.deleted Then Continue For
                    If ci.preparer.ToLower = prepName.ToLower Then
                        ' Converting the short-date string back to a Date drops the time, so a
                        ' match needs ViewStart to fall exactly at midnight of that day.
                        If CDate(ci.Date.ToShortDateString) = mainForm1.Calendar1.ViewStart Then
                            ptp = New PrepTablePosition
                            ptp.Column = columntoPlace
                            ' Rows here come from FindRow on the item's StartDate, whereas the day
                            ' views call FindRowTimeOnly on ci.Date.
                            ptp.Row = timeSlotobj.FindRow(ci.StartDate, lTimeSlots)
                            If ci.privateFlag Then
                                ptp.DisplayText = "Private Appointment"
                            Else
                                ptp.DisplayText = "Meet with:" & ci.Text & " From:" & ci.StartDate.ToShortTimeString & " until:" & ci.EndDate.ToShortTimeString & ". "
                            End If

                            listPrepTablePositions.Add(ptp)
                            timeSlotobj.BlockOutToEndtime(ci.StartDate, ci.EndDate, lTimeSlots, listPrepTablePositions, ptp.Column, ci.privateFlag, ci.Text)
                        End If
                    End If
                Next
                columntoPlace += 1
            Next
        End If

        For Each tablePos As PrepTablePosition In listPrepTablePositions
            ' A position with row -1 has no cell in the filtered grid and is skipped rather than
            ' written.
            If tablePos.Row = -1 Then
                Continue For
            End If

            ' Text is appended after a space, so appointments sharing a cell join up. Two items at
            ' the same slot give " Meet with:A… Meet with:B…".
            dt.Rows(tablePos.Row)(tablePos.Column) = CStr(dt.Rows(tablePos.Row)(tablePos.Column) + " ") + tablePos.DisplayText
        Next

        'add to data set
        ds.Tables.Add(dt)
        Return ds
    End Function

    ''' <summary>
    ''' Builds a month grid with one row per calendar week and columns Sunday to Saturday after the
    ''' label column. Each item's text goes into the cell for its weekday in the week that contains
    ''' its date.
    ''' </summary>
    Function createAppointmentMonthlyTable() As DataSet
        Dim tb As New DataTable
        Dim lDisplayItems As New List(Of DisplayItemsTable)
        Dim ds As New DataSet
        Dim dt As New DataTable("Appointments")
        Dim listPrepTablePositions As New List(Of PrepTablePosition)
        Dim ptp As PrepTablePosition
        Dim lTimeSlots As New List(Of TimeSlots)
        Dim ts As TimeSlots
        Dim timeSlotobj As New TimeSlots
        ' Row numbering for the week slots starts at 1 here, while DataTable rows are indexed from
        ' 0.
        Dim iRowIndex As Integer = 1
        Dim iColumnIndex As Integer = 1
        'create the columns for year monthly calendar
        dt.Columns.Add("Time Slot", Type.GetType("System.String"))
        dt.Columns.Add("Sunday", Type.GetType("System.String"))
        dt.Columns.Add("Monday", Type.GetType("System.String"))
        dt.Columns.Add("Tuesday", Type.GetType("System.String"))
        dt.Columns.Add("Wednesday", Type.GetType("System.String"))
        dt.Columns.Add("Thursday", Type.GetType("System.String"))
        dt.Columns.Add("Friday", Type.GetType("System.String"))
        dt.Columns.Add("Saturday", Type.GetType("System.String"))
        Dim dr As DataRow
        'create the rows (one row per week) for monthly view
        For Each cWeek As Calendar.CalendarWeek In mainForm1.Calendar1.Weeks
            ts = New TimeSlots
            ts.Row = iRowIndex
            ts.SlotTime = cWeek.StartDate
            lTimeSlots.Add(ts)
            dr = dt.NewRow()
            ' Indexes 0 to 7 cover the label column and all seven weekday columns, so every cell
            ' starts as text.
            For i = 0 To 7
                dr(i) = ""
            Next
            dt.Rows.Add(dr)
            iRowIndex += 1
        Next

        Dim iMonthStart As Date
        Dim iMonthEnd As Date
        Dim iItemCheck As Date
        For Each cWeek As Calendar.CalendarWeek In mainForm1.Calendar1.Weeks
            ' Round-tripping through short-date strings drops the time part, so each week spans
            ' its start day through six days later at the date level.
            iMonthStart = cWeek.StartDate.ToShortDateString
            iMonthEnd = cWeek.StartDate.AddDays(6).ToShortDateString
            'do the rest using notes of the week
            For Each item As Calendar.CalendarItem In mainForm1.Calendar1.Items

                iItemCheck = item.Date.ToShortDateString
                If iItemCheck >= iMonthStart And iItemCheck <= iMonthEnd Then
                    ' Weekdays map to columns 1 to 7 in the same Sunday-first order as the columns
                    ' added above.
                    Select Case iItemCheck.DayOfWeek
                        Case DayOfWeek.Sunday
                            iColumnIndex = 1
                        Case DayOfWeek.Monday
                            iColumnIndex = 2
                        Case DayOfWeek.Tuesday
                            iColumnIndex = 3
                        Case DayOfWeek.Wednesday
                            iColumnIndex = 4
                        Case DayOfWeek.Thursday
                            iColumnIndex = 5
                        Case DayOfWeek.Friday
                            iColumnIndex = 6
                        Case DayOfWeek.Saturday
                            iColumnIndex = 7
                    End Select
                    ptp = New PrepTablePosition
                    ptp.Column = iColumnIndex
                    ptp.Row = timeSlotobj.FindRowMonth(iItemCheck, iMonthStart, iMonthEnd, lTimeSlots)
                    ptp.DisplayText = item.Text
                    listPrepTablePositions.Add(ptp)
                    iColumnIndex += 1
                End If
            Next
        Next


        For Each ptp In listPrepTablePositions
            ' Texts are appended with no separator, so several items on one day run together in a
            ' single cell.
            dt.Rows(ptp.Row)(ptp.Column) &= ptp.DisplayText
        Next

        'add to data set
        ds.Tables.Add(dt)
        Return ds
    End Function

    ''' <summary>
    ''' Reflects over the List object itself rather than its elements, writing each readable
    ''' non-indexed public property, such as Count and Capacity, to the console.
    ''' </summary>
    Sub DisplayAll(ByVal Someobject As List(Of DisplayItemsTable))

        'Gets the type object form the object instance.
        Dim tp As Type = Someobject.GetType()

        'GetProperties returns an array of PropertyInfo object
        'containing information about all the public properties
        'of the Object
        Dim pinfos() As Reflection.PropertyInfo = tp.GetProperties()

        'Iterates through every PropertyInfo object and writes
        'the property names and values
        For Each myPropertyInfo As Reflection.PropertyInfo In pinfos
            ' Indexed properties such as the list's Item indexer are skipped, because GetValue
            ' would need index arguments for them.
            If myPropertyInfo.GetIndexParameters().Length > 0 Then Continue For
            Console.WriteLine("Name: " & myPropertyInfo.Name & ", Value: " +
            myPropertyInfo.GetValue(Someobject, Nothing))
        Next

    End Sub


End Module
