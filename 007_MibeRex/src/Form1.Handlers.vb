' Handles the scheduler window's user actions: switching calendar views, date selection in the
' month picker, scrolling, tooltips, reordering and checking preparers, toolbar dialogs, undoing
' batch and imported appointments, export, reports and help. Most paths end in the same rebuild
' chain: a SetCalendarTo method for the current or remembered view, LoadSCH to reload data,
' PlaceItems to lay items out and setHighlights for shaded ranges. The shared iAmSaving flag is
' raised while records are written, so the file watcher handler skips reloading the schedule
' mid-save. Per-user settings files in schedDir are read before Form1_Shown picks the first view,
' and read again after Setup closes. The vertical scroll bar holds Calendar1.TimeUnitsOffset
' negated, and several handlers copy that value between the two.
Partial Public Class Form1
    Inherits Form


    ''' <summary>
    ''' Copies name fields from item onto c, depending on c's appointment type and on eventApp. For
    ''' types C, S, P, F, T and E, case 1 takes the company and blanks both personal names, while
    ''' case 2 changes only the company. For type I, case 1 copies first name, last name and
    ''' company, and case 2 again only the company. Any other type or eventApp value leaves c
    ''' unchanged. eventApp is a string compared with numbers, so "1" and "2" are the values that
    ''' select the cases.
    ''' </summary>
    Private Sub SetCompanyName(c As System.Windows.Forms.Calendar.CalendarItem, item As System.Windows.Forms.Calendar.PushPull, eventApp As String)
        Select Case c.apptType
            Case "C", "S", "P", "F", "T", "E"
                Select Case eventApp
                    Case 1
                        c.companyName = item.companyName
                        c.firstName = String.Empty
                        c.lastName = String.Empty
                    Case 2
                        c.companyName = item.companyName
                    Case Else
                End Select
            Case "I"
                Select Case eventApp
                    Case 1
                        c.firstName = item.firstName
                        c.lastName = item.lastName
                        c.companyName = item.companyName

                    Case 2
                        c.companyName = item.companyName

                    Case Else
                End Select
            Case Else
        End Select
    End Sub

    Private Sub FileSystemWatcher1_Changed(sender As Object, e As System.IO.FileSystemEventArgs) Handles FileSystemWatcher1.Changed
        ' A change on disk reloads the schedule unless this form is the one writing, because
        ' batchUndo and importUndo raise iAmSaving around their saves.
        If Not iAmSaving Then
            LoadSCH()
        End If

        ' The pause worker is started only when it is idle, so a burst of change events does not
        ' start it twice.
        If Not FileWatcherPauseBW.IsBusy Then
            FileWatcherPauseBW.RunWorkerAsync()
        End If

    End Sub

    Private Sub MonthView1_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MonthView1.MouseClick

        ' A click may move the selection, so the shaded ranges are rebuilt for the current view.
        setHighlights(Me.Calendar1.calendarView)

    End Sub

    Private Sub MonthView1_SelectionChanged(sender As Object, e As EventArgs) Handles MonthView1.SelectionChanged

        ' A selection whose end is not after its start, or that spans 33 days or more, is ignored
        ' entirely and the calendar keeps its range.
        If MonthView1.SelectionEnd > MonthView1.SelectionStart And MonthView1.SelectionEnd - MonthView1.SelectionStart < New TimeSpan(33, 0, 0, 0) Then

            ' The flag is held raised while TopDTP is set, which marks the change as coming from
            ' here. If the flag is already raised, TopDTP is left alone.
            If Not lockOtherDTP Then
                lockOtherDTP = True
                TopDTP.Value = MonthView1.SelectionStart
                lockOtherDTP = False
            End If

            ' The view range must be set before LoadSCH so that the reload fills the newly
            ' selected dates.
            Calendar1.SetViewRange(MonthView1.SelectionStart, MonthView1.SelectionEnd)

            LoadSCH()

            MonthView1.ResumeLayout()

            ' In views 1 and 3 the selection start is remembered as LastViewDate, unless
            ' bNotLastView is set or the picker is in single-day mode.
            If (Calendar1.calendarView = 1 Or Calendar1.calendarView = 3) And bNotLastView = False Then
                If MonthView1.SelectionMode <> System.Windows.Forms.Calendar.MonthView.MonthViewSelection.One Then
                    MonthView1.LastViewDate = MonthView1.SelectionStart
                End If
            End If

            If Calendar1.calendarView = 2 And bNotLastView = False Then
                If MonthView1.SelectionMode <> System.Windows.Forms.Calendar.MonthView.MonthViewSelection.One Then
                    MonthView1.LastViewDate = MonthView1.SelectionStart
                End If
                ' The week view also sets its horizontal scroll window to seven days from the
                ' selection start. For example, a start on day 3 gives HScrollEnd on day 9. The
                ' scroll bar is then resized to match.
                Calendar1.HScrollStart = MonthView1.SelectionStart
                Calendar1.HScrollEnd = Calendar1.HScrollStart.Date.AddDays(6)
                SetHScrollResize()
            End If

        End If
    End Sub

    Private Sub DailyViewTS_Click(sender As Object, e As EventArgs) Handles DailyViewTS.Click
        SetCalendarToDaily()
    End Sub

    Private Sub WeeklyViewTS_Click(sender As Object, e As EventArgs) Handles WeeklyViewTS.Click
        SetCalendarToWeekly()
    End Sub

    Private Sub MonthlyViewTS_Click(sender As Object, e As EventArgs) Handles MonthlyViewTS.Click
        SetCalendarToMonthly()
    End Sub

    Private Sub TBProforma_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub TBDataEntry_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub TBOrganizer_Click(sender As Object, e As EventArgs)
    End Sub


    Private Sub ExitToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExitBTN.ButtonClick
        Me.Close()
    End Sub

    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs)
    End Sub

    Private Sub PreparerView_Click(sender As Object, e As EventArgs) Handles PreparerView.Click
        SetCalendarToPreparer()
    End Sub

    Private Sub ReadSettings()
#If 1 Then
        ' A fresh object is built on every call, so values from an earlier read are dropped. A
        ' readable file with zero records falls back to SetDefaultSettings.
        settings = New SchedulerSettings()    '1-29-20
#End If
        Dim SettingsFileName As String = schedDir & loggedUser & ".set"
        ' The colors file path is reset on every call, whether or not a settings file exists.
        ColorsFile = New System.IO.FileInfo(String.Format("{0}\{1}", exeDir, "SchColors.cfg"))
        If My.Computer.FileSystem.FileExists(SettingsFileName) Then
            Dim settingsObjects() As SchedulerSettings
            Try
                Dim engine As New FileHelpers.FileHelperEngine(GetType(SchedulerSettings))
                ' Only the first record in the file is used; any further records are ignored.
                settingsObjects = DirectCast(engine.ReadFile(SettingsFileName), SchedulerSettings())
                If Not IsNothing(settingsObjects) Then
                    If settingsObjects.Length > 0 Then
                        settings = settingsObjects(0)
                        ' The color is stored as an ARGB integer in text. For example, "-1"
                        ' converts to 0xFFFFFFFF, which is white. The check ignores alpha, so any
                        ' pure white is replaced with the fixed FromHex color, kept in the same
                        ' integer-text form.
                        Dim ConfirmClr As Color = Color.FromArgb(CInt(Val(settings.ConfirmedApptColor)))
                        If ConfirmClr.R = 255 And ConfirmClr.B = 255 And ConfirmClr.G = 255 Then
                            settings.ConfirmedApptColor = System.Windows.Forms.Calendar.CalendarColorTable.FromHex("#64c878").ToArgb.ToString()
                        End If
                    Else
                        SetDefaultSettings()
                    End If
                Else
                    'there is a file but the records is not valid so we will replace with the default
                    SetDefaultSettings()  'change 1-16-20
                End If
            Catch e As Exception
                ' Any read or parse failure shows this message and then falls back to defaults, so
                ' the form always ends up with a settings object.
                MsgBox("Unable to read settings file for " & loggedUser & ".set.  Default settings will be used.  Settings can be reset by going to Setup.",
                       MsgBoxStyle.Critical,
                       "MibeRex")
                SetDefaultSettings()     'added 1-16-20
            End Try
        Else
            SetDefaultSettings()       ''''added 1-15-2020
        End If
        ' Runs on every path, default or loaded, so the form always applies whichever settings
        ' object is current.
        SetSettings()
    End Sub

    ''' <summary>
    ''' Reads the first record of the user's ".pls" file. The result is Nothing when the file is
    ''' missing, has no records or fails to parse, so callers must supply defaults themselves.
    ''' </summary>
    Private Function ReadPrepListSettings() As SettingsPrepList
        Dim prepListSettings As New SettingsPrepList
        Dim PrepListSettingsFileName As String = schedDir & loggedUser & ".pls"
        Dim PrepListSettingsObject() As SettingsPrepList = Nothing
        ' The new instance above is dropped here, so Nothing is the starting result and stays the
        ' result unless a record is read.
        prepListSettings = Nothing
        If My.Computer.FileSystem.FileExists(PrepListSettingsFileName) Then
            Try
                Dim engine As New FileHelpers.FileHelperEngine(GetType(SettingsPrepList))
                PrepListSettingsObject = DirectCast(engine.ReadFile(PrepListSettingsFileName), SettingsPrepList())
                If Not IsNothing(PrepListSettingsObject) Then
                    If PrepListSettingsObject.Length > 0 Then
                        prepListSettings = PrepListSettingsObject(0)
                    End If
                Else
                End If
            Catch e As Exception
                ' After this message the function still returns Nothing, not a default object.
                MsgBox("Unable to read Prepfile settings file for " & loggedUser & ".pls.  Default settings will be used.",
                       MsgBoxStyle.Critical,
                       "MibeRex")
            End Try
        Else
        End If

        Return prepListSettings
    End Function

    Private Sub Form1_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        ' Resizing only matters in the two preparer modes that use the horizontal scroll bar.
        If (Calendar1.PreparerMode = System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.ScrollColumns) Or (Calendar1.PreparerMode = System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.Normal) Then     ''want it for both
            ' ResizeEnd also fires after a plain move of the window, so the scroll bar is
            ' recomputed only when the size really changed.
            If (Me.Size.Height <> PriorSize.Height) Or (Me.Size.Width <> PriorSize.Width) Then
                Call SetHScrollResize()   '1-23-20 change
            End If
        End If
        ' Stored on every call, so the next comparison is always against the last size the window
        ' ended at.
        PriorSize = Me.Size
    End Sub

#If 1 Then  '1-23-20
    ''' <summary>
    ''' Last mouse position seen over the calendar. Its default (0,0) is treated as "no position
    ''' yet" by the move handler.
    ''' </summary>
    Private bh As Point

    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Settings must be loaded first, because WhichCalendar below comes from them.
        ReadSettings()

        ' Values 0 to 3 map to daily, weekly, monthly and preparer views; any other stored value
        ' falls back to daily.
        Select Case settings.WhichCalendar
            Case 0
                SetCalendarToDaily()
            Case 1
                SetCalendarToWeekly()
            Case 2
                SetCalendarToMonthly()
            Case 3
                SetCalendarToPreparer()
            Case Else
                SetCalendarToDaily()
        End Select
        ' The scroll bar stores the negated offset. For example, an offset of -12 shows as value
        ' 12, and VScrollBar1_Scroll negates it back.
        VScrollBar1.Value = -Calendar1.TimeUnitsOffset

        MonthView1.Font = Font

#If 1 Then 'added on 8-29-2018 to allow GWClient to call Scheduler with ssnum in command line

        ' When the form was started with bIsSSNum set, the appointment dialog opens once at the
        ' current time with no position. The flag is then cleared so the dialog does not reopen.
        If bIsSSNum = True Then
            Dim P As New Point()
            Dim A As New ApptDetail(Date.Now.ToString("g"), loggedUser, SSNum, Me.Handle, False, P)  'asuming no appt since just clicking, non batch, no location

            Call A.ShowDialog()
            Call A.Dispose()
            bIsSSNum = False
        End If
#End If
        ' One tooltip on the calendar as a whole; per-item text is shown by the hover handler
        ' below.
        ItemToolTip.SetToolTip(Calendar1, "Calendar")  ' If I then attach hover to each item..

    End Sub

#End If

    Private Sub VScrollBar1_Scroll(sender As Object, e As ScrollEventArgs) Handles VScrollBar1.Scroll
        Calendar1.TimeUnitsOffset = -VScrollBar1.Value
    End Sub

#If 1 Then  '1-21-20 change
    Private Sub Calendar1_ItemMouseHover(sender As Object, e As System.Windows.Forms.Calendar.CalendarItemEventArgs) Handles Calendar1.ItemMouseHover    '(191104)
        ' If the tooltip already carries this item's text, it is not shown again, which avoids
        ' flicker on repeated hover events.
        If ItemToolTip.GetToolTip(sender) = e.Item.Text Then Exit Sub
        ' The tip is placed 8 pixels right of and 5 below the cursor, in calendar client
        ' coordinates.
        ItemToolTip.Show(e.Item.Text, sender, Calendar1.PointToClient(MousePosition).X + 8, Calendar1.PointToClient(MousePosition).Y + 5)
    End Sub

    ''' <summary>
    ''' Runs on every mouse move over the calendar. Any open tooltip is dismissed once the pointer
    ''' leaves the last recorded point.
    ''' </summary>
    Private Sub Calendar1_MouseClick(sender As Object, e As MouseEventArgs) Handles Calendar1.MouseMove   '(191104)
        If Not IsNothing(bh) Then
            ' Both coordinates must be non-zero, so the first move after startup, while bh is
            ' still (0,0), clears nothing.
            If bh.X <> 0 And bh.Y <> 0 And bh <> e.Location Then
                ItemToolTip.RemoveAll()
            End If
        End If
        bh = e.Location
    End Sub

    Private Sub Calendar1_MouseHover(sender As Object, e As EventArgs) Handles Calendar1.MouseHover

    End Sub

#End If

    Private Sub Calendar1_Scroll(sender As Object, e As MouseEventArgs) Handles Calendar1.MouseWheel
        ' Only updates the scrollbar when within its bounds, since setting Value outside
        ' Minimum..Maximum throws ArgumentOutOfRangeException.
        If -Calendar1.TimeUnitsOffset >= VScrollBar1.Minimum And -Calendar1.TimeUnitsOffset <= VScrollBar1.Maximum Then
            VScrollBar1.Value = -Calendar1.TimeUnitsOffset
        End If
    End Sub

#If 1 Then  '1-23-20 change
    Private Sub CollapseBTN_Click(sender As Object, e As EventArgs) Handles CollapseBTN.Click
        If CollapseBTN.Text = "<" Then
            ' The collapsed width of 22 and the expanded width of 242 are paired with the button's
            ' arrow text, which is the only state the toggle reads.
            SplitContainer1.SplitterDistance = 22
            CollapseBTN.Text = ">"
        Else
            SplitContainer1.SplitterDistance = 242
            CollapseBTN.Text = "<"
        End If

        ' The calendar's width changes with the splitter, so the horizontal scroll bar is
        ' recomputed.
        Call SetHScrollResize()
    End Sub
#End If


    Private Sub SelectedPrepCMB_MouseClick(sender As Object, e As MouseEventArgs) Handles SelectedPrepCMB.MouseClick

    End Sub

#If 1 Then  '1-21-20 Reloads the data after load
    Private Sub SelectedPrepCMB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SelectedPrepCMB.SelectedIndexChanged
        ' Ignored while bOnLoad is set. After that, a new preparer choice rebuilds whichever view
        ' was last shown.
        If Not bOnLoad Then
            Select Case LastView
                Case View.Daily
                    SetCalendarToDaily()
                Case View.Weekly
                    SetCalendarToWeekly()
                Case View.Preparer
                    SetCalendarToPreparer()
                Case View.Monthly
                    SetCalendarToMonthly()
                Case Else
                    SetCalendarToDaily()
            End Select
        End If

    End Sub
#End If

    Private Sub ExitBTN_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub SearchBTN_Click(sender As Object, e As EventArgs) Handles SearchBTN.Click

        ' Opened modally; the view is not refreshed when it closes.
        Dim F As New AppointmentSearch(Me.Handle)
        Call F.ShowDialog()

    End Sub

    Private Sub NewApptBTN_Click(sender As Object, e As EventArgs) Handles NewApptBTN.Click
        Dim dt As Date = Nothing

        ' Timer updates are switched off for the whole time the dialog is open and switched back
        ' on at the end, on every branch.
        Call ActivateTimerUpdates(False)

        If Not IsNothing(Calendar1.SelectedElementStart) Then
            ' A selected start equal to the default Date value counts as no real selection, so the
            ' dialog opens at the current time.
            If Calendar1.SelectedElementStart.Date = dt Then
                Dim F As New ApptDetail(Date.Now.ToString("g"), Me.Handle)
                Call F.ShowDialog()
                Call F.Dispose()
            Else


                ' In view 3 the selected column's header is passed as well as the date, so the
                ' dialog knows which column was chosen.
                If Calendar1.calendarView = 3 Then
                    Dim temp1 As String = Calendar1.SelectedElementHeader
                    Dim P As New ApptDetail(Calendar1.SelectedElementStart.Date, temp1, Me.Handle)
                    Call P.ShowDialog()
                    Call P.Dispose()
                Else

                    Dim F As New ApptDetail(Calendar1.SelectedElementStart.Date, Me.Handle)
                    Call F.ShowDialog()
                    Call F.Dispose()

                End If
            End If

        Else
            Dim dtCalendarBase As Date = Date.Now()
            ' In views 1 and 3 the date comes from the month picker's selection start, combined
            ' with the current time of day.
            If Calendar1.calendarView = 1 Or Calendar1.calendarView = 3 Then dtCalendarBase = CDate(MonthView1.SelectionStart.ToShortDateString & " " & Now.ToLongTimeString) 'prompts with 1st day of month 
            ' Round-tripping through the "g" format drops the seconds. For example, 14:37:52
            ' becomes 14:37.
            dtCalendarBase = dtCalendarBase.ToString("g")
            Dim F As New ApptDetail(dtCalendarBase, Me.Handle)

            Call F.ShowDialog()
            Call F.Dispose()
        End If
        Call ActivateTimerUpdates(True)

    End Sub

    Private Sub SetupBTN_Click(sender As Object, e As EventArgs) Handles SetupBTN.Click

        Dim F As New FrmSettings(Me.Handle)
        Call F.ShowDialog()

        ' The offset is saved before ReadSettings and the view rebuild, both of which can reset
        ' it, and restored afterwards.
        Dim x As Integer = Calendar1.TimeUnitsOffset  '1-23-20

        ReadSettings()
        Select Case LastView
            Case View.Daily
                SetCalendarToDaily()
            Case View.Weekly
                SetCalendarToWeekly()
            Case View.Preparer
                SetCalendarToPreparer()
            Case View.Monthly
                SetCalendarToMonthly()
            Case Else
                SetCalendarToDaily()
        End Select

        Calendar1.TimeUnitsOffset = x  '1-23-20
        VScrollBar1.Value = -Calendar1.TimeUnitsOffset ' Setup may have changed the time scale, and the offset with it
    End Sub

#If 1 Then  '1-4-18 version
    Private Sub PrepsLB_DragDrop(sender As Object, e As DragEventArgs) Handles PrepsLB.DragDrop
        ' Determine the drop location.
        Dim dropPoint As System.Drawing.Point = PrepsLB.PointToClient(New Point(e.X, e.Y))

        ' Determine the target index.
        Dim targetIndex As Long = PrepsLB.IndexFromPoint(dropPoint)
        ' A drop below the last item gives -1, which becomes the last index. For example, with 5
        ' items the target is 4. After the removal leaves 4 items, inserting at 4 appends the item
        ' at the end.
        If targetIndex < 0 Then targetIndex = PrepsLB.Items.Count - 1

        ' Determine the item to drop and remove it temporarily.
        ' Determine whether it is checked.
        Dim item As ListBoxItem = CType(e.Data.GetData(GetType(ListBoxItem)), ListBoxItem)
        ' Items are matched by text, so with duplicate names the first match is removed, not
        ' necessarily the one dragged.
        PrepsLB.Items.Remove(item.Text)

        ' Insert the item at the target index and update its checked state
        ' appropriately.
        PrepsLB.Items.Insert(targetIndex, item.Text)
        Dim newState As CheckState
        ' The enum is tested as a boolean: Unchecked (0) stays unchecked, while Checked (1) and
        ' Indeterminate (2) both become checked.
        If item.CheckState Then
            newState = CheckState.Checked
        Else
            newState = CheckState.Unchecked
        End If
        PrepsLB.SetItemCheckState(targetIndex, newState)
        ' The combo box and Calendar1.prepList are rebuilt from the list's new order. With an
        ' empty list both are left empty.
        SelectedPrepCMB.Items.Clear()
        If PrepsLB.Items.Count > 0 Then
            Calendar1.prepList = PrepsLB.Items.Cast(Of String).ToArray
            SelectedPrepCMB.Items.AddRange(PrepsLB.Items.Cast(Of String).ToArray)
        End If
    End Sub

    Private Sub PrepsLB_DragOver(sender As Object, e As DragEventArgs) Handles PrepsLB.DragOver

        ' Determine whether item is being dropped.
        e.Effect = DragDropEffects.Move

        ' Determine whether ListBox needs to scroll.
        If (PrepsLB.PointToClient(New Point(e.X, e.Y)).Y < 12) Then
            ' Dragging within 12 pixels of the top or bottom edge scrolls the list one row per
            ' DragOver event.
            PrepsLB.TopIndex = PrepsLB.TopIndex - 1
        ElseIf (PrepsLB.PointToClient(New Point(e.X, e.Y)).Y > Math.Abs(PrepsLB.Height - 12)) Then
            PrepsLB.TopIndex = PrepsLB.TopIndex + 1
        End If
    End Sub

    Private Sub PrepsLB_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles PrepsLB.ItemCheck
        ' ItemCheck fires before the list commits the new state. Setting it here first lets
        ' SetCalendarToPreparer see the new checked set.
        Dim checkedList = DirectCast(sender, CheckedListBox)

        ' Switch off event handler
        RemoveHandler checkedList.ItemCheck, AddressOf PrepsLB_ItemCheck
        checkedList.SetItemCheckState(e.Index, e.NewValue)
        ' Switch on event handler
        AddHandler checkedList.ItemCheck, AddressOf PrepsLB_ItemCheck

        If Calendar1.calendarView = 3 Then   'added 10-5-18
            SetCalendarToPreparer()    '1-30-20 change
        End If
    End Sub
#End If

#Region "IMPORT EVENT"
    Private Sub PrepsLB_MouseMove(sender As Object, e As MouseEventArgs) Handles PrepsLB.MouseMove
        ' Determine whether drag-and-drop is enabled
        If ApplicationState.Form1.settings.DragDropOnOff = 0 Then Exit Sub    ''off

        ' A drag starts only with the left button held and an item selected.
        If e.Button = Windows.Forms.MouseButtons.Left And PrepsLB.SelectedIndex > -1 Then
            ' Only allow drop if the mouse moved on an item and not on
            ' empty area of the lsitbox (takes care of lists with no
            ' items, or to far to the right.
            Dim index As Long = PrepsLB.IndexFromPoint(New Point(e.X, e.Y))
            ' Only a press over an actual item starts a drag. The payload carries both the text
            ' and the check state, so the drop handler can restore the state.
            If index > -1 Then
                Dim item As ListBoxItem = New ListBoxItem()
                item.Text = CStr(PrepsLB.Items(index))
                item.CheckState = PrepsLB.GetItemCheckState(index)
                PrepsLB.DoDragDrop(item, DragDropEffects.Move)

            End If
        End If
    End Sub

    Private Sub PrepsLB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PrepsLB.SelectedIndexChanged
        If PrepsLB.CheckedItems.Count < PrepsLB.Items.Count Then
            ' byPassCheckBox is raised before CheckBoxAll is cleared, which marks the clear as
            ' coming from this handler.
            byPassCheckBox = True
            CheckBoxAll.CheckState = System.Windows.Forms.CheckState.Unchecked
            'For whatever reason the list isnt all checked so let this point 

        End If

        ' Only the preparer view depends on which preparers are checked, so only that view is
        ' rebuilt.
        If Calendar1.calendarView = 3 Then SetCalendarToPreparer()

    End Sub
#End Region





    ''' <summary>
    ''' Returns False when the user declines. Otherwise it marks every batch item that is not
    ''' already deleted as deleted, saves each one, reports the count, relays the items and returns
    ''' True.
    ''' </summary>
    Public Function batchUndo() As Boolean
        Dim msg As String = "Are you sure you want to undo appointments previously made through the batch process?"
        If MsgBoxResult.Yes = MsgBox(msg, vbQuestion + vbYesNo, "UNDO Batch") Then
            Dim iCount As Integer = 0
            Dim apptundoCount As Integer = 0
            Dim bDelete As Boolean = False

            Me.Cursor = Cursors.WaitCursor
            ' Raised so that FileSystemWatcher1_Changed does not reload the schedule while records
            ' are being written.
            iAmSaving = True

            ' iCount follows the loop's position, so items(iCount) is the same element as calItem,
            ' and SaveRecord writes that index.
            For Each calItem In items
                If calItem.batch And calItem.deleted = False Then
                    items(iCount).deleted = True
                    ' The group link is cleared along with the deletion, so the removed item no
                    ' longer belongs to any group.
                    items(iCount).groupFlag = False
                    items(iCount).groupGUID = ""
                    SaveRecord(iCount)
                    bDelete = True
                    apptundoCount += 1
                End If
                iCount = iCount + 1
            Next

            ' The count covers only items changed in this run; items that were already deleted are
            ' not counted.
            MsgBox(apptundoCount.ToString & " batch appointments have been removed.", vbInformation, "UNDO Batch")


            ' Items are laid out again after all saves and before iAmSaving is lowered.
            PlaceItems()

            iAmSaving = False

            Me.Cursor = Cursors.Default

            Return True
        Else
            Return False
        End If
    End Function


#Region "UNDOIMPORT EVENT"
    Private Sub importUndo(sender As Object, e As EventArgs) Handles RemoveImportedBTN.Click
        Dim msg As String = "Are you sure you want to remove all imported appointments from everyone's schedule?"
        If MsgBoxResult.Yes = MsgBox(msg, vbQuestion + vbYesNo, "Remove Imported") Then
            Dim iCount As Integer = 0
            Dim bDelete As Boolean = False

            iAmSaving = True

            For Each calItem In items
                ' Every imported item is marked and saved, even if it was already deleted.
                If calItem.imported Then
                    items(iCount).deleted = True
                    items(iCount).groupFlag = False
                    items(iCount).groupGUID = ""
                    SaveRecord(iCount)
                    bDelete = True

                End If
                iCount += 1
            Next

            ' The calendar is relaid only when at least one item changed.
            If bDelete = True Then PlaceItems()

            iAmSaving = False

        End If

    End Sub

#End Region

    Private Sub SendApptsBTN_Click(sender As Object, e As EventArgs) Handles SendApptsBTN.Click
        ' The name is compared without regard to case, so any spelling of "admin" is refused.
        If loggedUser.ToLower = "admin" Then
            Dim sbmsg As New System.Text.StringBuilder
            sbmsg.Append("The 'Admin' user cannot push appointments. Please login as a preparer to push an appointment.")
            Dim ReturnCode As Integer = MessageBox.Show(sbmsg.ToString, "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            Dim PA As New PushAppts(Me.Handle)
            Call PA.ShowDialog()

        End If
    End Sub

#If 1 Then   '5-30-18    moved over from other module
    Private Sub PullApptsBTN_Click(sender As Object, e As EventArgs) Handles PullApptsBTN.Click
        If loggedUser.ToLower = "admin" Then
            Dim sbmsg As New System.Text.StringBuilder
            sbmsg.Append("The 'Admin' user cannot pull appointments. Please login as a preparer to pull an appointment.")
            Dim ReturnCode As Integer = MessageBox.Show(sbmsg.ToString, "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

        Else

            Dim PullAp As New PullAppts(Me.Handle)
            Call PullAp.ShowDialog()
            ' Pulled appointments are placed on the calendar as soon as the dialog closes.
            PlaceItems()
        End If

    End Sub
#End If

    Private Sub ExportBTN_Click(sender As Object, e As EventArgs) Handles ExportBTN.Click

        ' Resolves the Excel COM ProgID; Nothing means the ProgID is not registered on this
        ' machine.
        Dim t As Type = TypeFromProgID("Excel.Application")

        ' check to see if t is valid
        If t Is Nothing Then
            MsgBox("MS Excel will need to be installed in order to export appointments.", vbExclamation,
                   "MibeRex")
        Else
            ' The export routine reads from this form, so the reference is set before each call.
            ' True selects export, and the print button passes False.
            exportExcel.mainForm1 = Me
            Call exportExcel.ExportExcel(True, schedDir)
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the shaded ranges for a view number. Views 1 and 2 read the selected preparer's
    ''' ".dsh" file, found in the items file's directory. View 3 uses no file and the preparer-view
    ''' flag. Each case exits with no change when nothing is selected or checked.
    ''' </summary>
    Private Sub setHighlights(ByVal iView As Integer)
        Dim psw As New PrepScheduleWork(Me.Handle)

        Dim sUsr As String

        Dim calHL As New List(Of System.Windows.Forms.Calendar.CalendarHighlightRange)

        Select Case iView
            Case 1
                ' Without a selected preparer there is no file to read, so nothing changes.
                If SelectedPrepCMB.SelectedIndex = -1 Then Exit Sub
                sUsr = SelectedPrepCMB.SelectedItem.ToString
                Call psw.setHighLightsDefaultsOff(calHL)
                psw.sFileName = ItemsFile.DirectoryName & "\" & sUsr & ".dsh"
                psw.isPreparerView = False
                Call psw.setViewHighLights()
                PlaceItems()
            Case 2
                ' View 2 is highlighted only when seven days are shown or the preparer columns
                ' scroll.
                If Calendar1.Days.Count = 7 Or Calendar1.PreparerMode = System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.ScrollColumns Then
                    If SelectedPrepCMB.SelectedIndex = -1 Then Exit Sub
                    sUsr = SelectedPrepCMB.SelectedItem.ToString
                    Call psw.setHighLightsDefaultsOff(calHL)
                    psw.sFileName = ItemsFile.DirectoryName & "\" & sUsr & ".dsh"
                    psw.isPreparerView = False
                    Call psw.setViewHighLights()
                    PlaceItems()
                End If
            Case 3
                ' View 3 shows highlights only when at least one preparer is checked.
                If PrepsLB.CheckedItems.Count > 0 Then
                    Call psw.setHighLightsDefaultsOff(calHL)
                    psw.sFileName = ""
                    psw.isPreparerView = True
                    Call psw.setViewHighLights()
                    PlaceItems()
                End If
            Case Else
                'no highlights
        End Select

    End Sub



#If 1 Then
    Private Sub GenerateBatchAppointmentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles GenerateBatchAppointmentsToolStripMenuItem.Click

        If loggedUser.ToLower = "admin" Then

            FrmBatchSchedule.ShowDialog(ItemsFile, items, Me.Handle)
            PlaceItems()
        Else
            Dim sbmsg As New System.Text.StringBuilder
            sbmsg.Append("Batch appointment functions can only be performed by the 'Admin' user. Please contact or sign in as the 'Admin' user to perform a batch process.")
            Dim ReturnCode As Integer = MessageBox.Show(sbmsg.ToString, "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)


        End If

    End Sub

    ''' <summary>Batch is the menu of the admin's two batch tools; a click that did not open it opens it.</summary>
    Private Sub BatchBTN_Click(sender As Object, e As EventArgs) Handles BatchBTN.Click
        BatchBTN.ShowDropDown()
    End Sub

    Private Sub UndoBatchGeneratedAppointmentsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UndoBatchGeneratedAppointmentsToolStripMenuItem.Click
        If loggedUser.ToLower = "admin" Then
            batchUndo()
        Else
            Dim sbmsg As New System.Text.StringBuilder
            sbmsg.Append("Batch appointment functions can only be performed by the 'Admin' user. Please contact or sign in as the 'Admin' user to perform a batch process.")
            Dim ReturnCode As Integer = MessageBox.Show(sbmsg.ToString, "MibeRex", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)


        End If
    End Sub

    Private Sub HelpBTN_Click(sender As Object, e As EventArgs) Handles HelpBTN.Click
        Dim nID As Integer

        nID = 10310
        ' The window handle is converted to a 32-bit value before it is passed with the fixed
        ' topic id.
        Dim x As UInt32 = CType(Me.Handle, Int32)

        Call GetHelp(nID, x)
    End Sub
#End If

#Region "Print"

    Private Sub PrintBTN_Click(sender As Object, e As EventArgs) Handles PrintBTN.Click
        exportExcel.mainForm1 = Me
        Call exportExcel.ExportExcel(False, schedDir)

    End Sub

#End Region

#Region "Reports"

    Private Sub ReportsBTN_Click(sender As Object, e As EventArgs) Handles ReportsBTN.Click
        Dim iRes As Long
        Dim sResp As String
        sResp = ""
        ' iRes is fixed at 1, so the first branch always runs and the login argument is always
        ' passed.
        iRes = 1  'just always do it was this code 
        If iRes = 1 Then
            ' The executable's name is built from the tax year, and the relative path resolves
            ' against the current working directory. Double quotes are stripped from the user name
            ' so it cannot break the quoted argument; with sResp empty, the argument ends in "|".
            globalP = System.Diagnostics.Process.Start(String.Format("..\FT\Belritec{0}.exe", ApplicationState.TaxYearSet), Chr(34) & "Reports=Scheduler" & Chr(34) & " " & Chr(34) & "LOGIN=" & loggedUser.Trim.Replace(Chr(34), "") & "|" & sResp & Chr(34))
        Else
            globalP = System.Diagnostics.Process.Start(String.Format("..\FT\Belritec{0}.exe", ApplicationState.TaxYearSet), Chr(34) & "Reports=Scheduler" & Chr(34))
        End If


    End Sub


#End Region

    Private Sub HScrollBar1_ValueChanged(sender As Object, e As EventArgs) Handles HScrollBar1.ValueChanged
        Dim s(0) As String
        s(0) = SelectedPrepCMB.Text
        ' The scroll value marks the end of the visible window. Example: with value 10, 4
        ' preparers in view and 12 in the full list, scrollStart is 6 and scrollEnd is 9, because
        ' 10 does not exceed 12.
        Dim i As Integer = sender.Value


        If Calendar1.PreparerMode = System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.ScrollColumns Then
            Calendar1.scrollStart = i - Calendar1.prepsInView
            If i <= Calendar1.prepListFull.Count Then
                Calendar1.scrollEnd = i - 1
            Else
                Calendar1.scrollEnd = i
            End If
            ' Days follow the same window. Using the example above, the view starts 6 days after
            ' HScrollStart and ends 3 days later. If that end is not before HScrollEnd, the range
            ' is reset to seven days from HScrollStart.
            Dim d1 As Date = Calendar1.HScrollStart.Date.AddDays(i - Calendar1.prepsInView)   'set viewstart
            Dim d2 As Date = d1.Date.AddDays(Calendar1.prepsInView - 1)

            Calendar1.ViewStart = d1

            If d2 < Calendar1.HScrollEnd Then
                Calendar1.ViewEnd = d2
            Else
                Calendar1.HScrollEnd = Calendar1.HScrollStart.Date.AddDays(6)
                Calendar1.ViewEnd = Calendar1.HScrollEnd
            End If
            Calendar1.SetPrepListView(s(0))
        End If


        If Calendar1.PreparerMode = System.Windows.Forms.Calendar.Calendar.CalendarPreparerMode.Normal Then
            ' In normal mode the scroll maximum tracks the full preparer count before the window
            ' is recomputed.
            HScrollBar1.Maximum = Calendar1.prepListFull.Count
            Calendar1.scrollStart = i - Calendar1.prepsInView
            If i <= Calendar1.prepListFull.Count Then
                Calendar1.scrollEnd = i - 1
            Else
                Calendar1.scrollEnd = i
            End If

            Calendar1.SetPrepListView(s(0))

        End If

        ' Assigning the property to itself runs its setter again before the items are laid out.
        Calendar1.ViewStart = Calendar1.ViewStart
        PlaceItems()


        setHighlights(Calendar1.calendarView)

    End Sub

End Class
