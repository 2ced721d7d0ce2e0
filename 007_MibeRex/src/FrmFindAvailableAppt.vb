' Lets the user pick a free appointment slot, either from a quick list of the slots passed in or
' from a search filtered by date range, weekday, time window and preparers. The caller opens the
' form through the shadowing ShowDialog, which stores the slot list, the preparer name and the
' appointment list box before Load runs. Load fills the time and preparer choices, runs a first
' search through FindByPrepsSelected and fills the quick list. Each search replaces myItemsMainLV
' with the result of findNext.findNextAppt and redraws lvwItemsFound. Whichever list the pick
' comes from, the item number in the row's hidden fifth column becomes the dialog's return value.
#Region " Option Statements "

Option Explicit On

#End Region

#Region "imports statements"
Imports System.Data
Imports System.Text
#End Region

Public Class FrmFindAvailableAppt
#Region "Class Level Variables"

    ''' <summary>
    ''' Slot list from the caller. It fills the quick list. A pick from the search list replaces it
    ''' with the search results, so ShowDialog passes those back instead.
    ''' </summary>
    Private myItems As List(Of PreparerTimeSlots)
    ''' <summary>
    ''' Results of the latest search. FindByPrepsSelected replaces the whole list each time.
    ''' </summary>
    Private myItemsMainLV As New List(Of PreparerTimeSlots)

    Private iStart As Integer
    Private iRealStartCount As Integer
    Private iRealEndCount As Integer
    Private PrepName As String = ""
    Private AppointmentPrepsLB As ListBox
    ''' <summary>
    ''' Header of the quick-list column now sorted. Its text carries a "&gt; " prefix for ascending
    ''' or "&lt; " for descending, and the sort routines read that prefix back to decide the next
    ''' order.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' The same marker scheme for the search-results list, kept apart so each list remembers its
    ''' own sort.
    ''' </summary>
    Private m_SortingColumn_ItemFound As ColumnHeader
    Private bOnLoad As Boolean
    Private mainWindow As Form1
    ''' <summary>
    ''' Item number of the chosen row, parsed from the hidden column. ShowDialog returns it cast to
    ''' a DialogResult.
    ''' </summary>
    Private ItemCountSelect As Int32 = 0
    ''' <summary>
    ''' Index of the hidden Item Number column in both list views. Rows are built as the first text
    ''' plus four sub-items, so the item count lands at sub-item index 4.
    ''' </summary>
    Private ItemCountSelectColumn As Int32 = 4

    ''' <summary>
    ''' Times of day at 15-minute steps in 24-hour form, plus "none". It is built in Load alongside
    ''' the display list, so equal indexes name the same time.
    ''' </summary>
    Private mTimeIntervals As New List(Of String)
    Private mTimeIntervalsDisplay As New List(Of String)
#End Region
    ''' <summary>
    ''' Stores the inputs, shows the form modally and, on OK, returns the chosen item number cast to
    ''' DialogResult and passes the chosen list back through items. Casting the result back to an
    ''' integer recovers the number, e.g. item 12 comes back as 12.
    ''' </summary>
    Public Shadows Function ShowDialog(ByRef items As List(Of PreparerTimeSlots), ByVal sPrepName As String, _
                                       ByVal pHnd As IntPtr, ByVal PrepsLB As ListBox) As System.Windows.Forms.DialogResult

        ' Load reads SelectedPrepCMB and ItemsFile from this window, so the handle must belong to
        ' a Form1.
        mainWindow = CType(Control.FromHandle(pHnd), Form1)
        bOnLoad = True
        myItems = items
        PrepName = sPrepName
        AppointmentPrepsLB = PrepsLB
        bOnLoad = False

        ' MyBase.ShowDialog raises Load, so every field set above is ready when Load reads it.
        If MyBase.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim sx As Int32 = 0
            sx = ItemCountSelect
            items = myItems
            Return CType(sx, System.Windows.Forms.DialogResult)
        Else
            ' Cancel, Escape and closing the window all end here, and items is left as it was
            ' passed in.
            Return Windows.Forms.DialogResult.None
        End If

    End Function


#Region " Private Functions "
    ''' <summary>
    ''' Adds one quick-list row per unoccupied slot in myItems, with the short date as the row text
    ''' and from, to, preparer and item number as sub-items. It does not clear the list; Load clears
    ''' it first and calls this once.
    ''' </summary>
    Private Sub setTimeSlots()

        Dim i As Int32 = 1
        Dim iCount As Int32 = 1
        Dim sValue As New StringBuilder
        Dim lvc As New ListViewComparer
        If myItems.Count > 0 Then
            For Each item As PreparerTimeSlots In myItems
                If item.Occupied = False Then
                    lvc.ListViewMakeRow(lvQuickView, item.StartTime.ToShortDateString, New String() {item.StartTime.ToShortTimeString, item.Endtime.ToShortTimeString, item.Preparer, CStr(item.ItemCount)})
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds lvwItemsFound from myItemsMainLV, with the full start date-time as row text
    ''' followed by weekday name, start time, preparer and item number. Occupied slots are skipped.
    ''' </summary>
    Private Sub setTimeSlotsMain()
        Dim i As Int32 = 1
        Dim iCount As Int32 = 1
        Dim sValue As New StringBuilder
        Dim lvc As New ListViewComparer
        lvwItemsFound.Items.Clear()
        If myItemsMainLV.Count > 0 Then
            For Each item As PreparerTimeSlots In myItemsMainLV
                If item.Occupied = False Then
                    lvc.ListViewMakeRow(lvwItemsFound, CStr(item.StartTime), New String() {item.StartTime.ToString("dddd"), item.StartTime.ToShortTimeString, item.Preparer, CStr(item.ItemCount)})
                End If
            Next
        Else
            ' The message appears only when the search returned no slots at all. If every returned
            ' slot is occupied, the list ends up empty without a message.
            If lvwItemsFound.Items.Count <= 0 Then
                MsgBox("There are no available time slots for this search.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "MibeRex")
            End If
        End If

    End Sub

#End Region

#Region " Form Events "


    ''' <summary>
    ''' Only Escape has an effect here. It cancels the dialog through btnExit_Click.
    ''' </summary>
    Private Sub FrmFindAvailableAppt_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.Control Then
            Select Case e.KeyCode
                Case System.Windows.Forms.Keys.C

                Case System.Windows.Forms.Keys.A

                Case System.Windows.Forms.Keys.D

                Case System.Windows.Forms.Keys.O

                Case System.Windows.Forms.Keys.H

                Case System.Windows.Forms.Keys.B

            End Select
        End If
        If e.Alt Then
        End If
        Select Case e.KeyCode

            Case System.Windows.Forms.Keys.Escape

                Call btnExit_Click(sender, e)
            Case System.Windows.Forms.Keys.F1

        End Select

    End Sub

    ''' <summary>
    ''' Prepares both tabs. It fills the time combos and the preparer list and preselects preparers
    ''' from the caller's list box. It then builds the hidden-column layouts, runs the first search
    ''' and fills and sorts the quick list. The search must come after the preselection, because
    ''' FindByPrepsSelected needs at least one selected preparer.
    ''' </summary>
    Private Sub FrmFindAvailableAppt_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim lvc As New ListViewComparer

        ' Only the time of day in these bounds matters. 00:00 to 23:45 in 15-minute steps gives 96
        ' entries, indexes 0 to 95.
        Dim dStartTime As DateTime = New DateTime(1900, 1, 1, 0, 0, 0)
        Dim dEndTime As DateTime = New DateTime(1900, 1, 1, 23, 45, 0)

        Dim date1 As DateTime
        date1 = dStartTime
        cbDay.Enabled = False
        'build the time intervals for 1 day in 15 minute intervals
        While date1 <= dEndTime
            mTimeIntervals.Add(date1.ToString("HH:mm"))
            ' The "t" format follows the current culture's short time pattern. FindByPrepsSelected
            ' parses this displayed text back with CDate.
            mTimeIntervalsDisplay.Add(date1.ToString("t"))
            date1 = date1.AddMinutes(15)
        End While

        ' "none" sits at index 96 in both lists. FindByPrepsSelected treats it as no bound:
        ' 00:00:01 for the start, 23:59:59 for the end.
        mTimeIntervals.Add("none")
        mTimeIntervalsDisplay.Add("none")


        cbIn1.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut1.Items.AddRange(mTimeIntervalsDisplay.ToArray)

        ' "Any Preparer" is always entry 0. After it come only those preparers from the main
        ' window's combo that have a "<name>.dsh" file beside ItemsFile.
        Dim preps As New List(Of String)
        preps.Add("Any Preparer")
        For Each s As Object In mainWindow.SelectedPrepCMB.Items
            Dim strFilename As String = mainWindow.ItemsFile.DirectoryName & "\" & s.ToString().Trim & ".dsh"
            If My.Computer.FileSystem.FileExists(strFilename) Then
                preps.Add(s.ToString)
            End If
        Next


        ' The end date defaults to tomorrow. Changing the begin date later overwrites it through
        ' BeginDateDTP_ValueChanged.
        EndDateDTP.Value = Today.AddDays(1)


        PrepsLB.Items.AddRange(preps.Cast(Of String).ToArray)

        For Each s As Object In mainWindow.SelectedPrepCMB.Items
            Dim strFilename As String = mainWindow.ItemsFile.DirectoryName & "\" & s.ToString().Trim & ".dsh"
            If My.Computer.FileSystem.FileExists(strFilename) Then
                preps.Add(s.ToString)
            End If
        Next

        ' Each item selected in the caller's list box selects the first entry with an equal value
        ' here. Names missing from PrepsLB are ignored.
        For I As Int32 = 0 To AppointmentPrepsLB.SelectedItems.Count - 1
            For x As Int32 = 0 To PrepsLB.Items.Count - 1
                If PrepsLB.Items(x) = AppointmentPrepsLB.SelectedItems(I) Then

                    PrepsLB.SetSelected(x, True)
                    Exit For
                End If
            Next
        Next

        lblPrep.Text = PrepName.ToUpper()
        lvwItemsFound.Items.Clear()
        lvc.ListViewMakeColumnHeaders(lvwItemsFound, New Object() {"Appointment Date", HorizontalAlignment.Left, "Day of Week", HorizontalAlignment.Left, "Start Time", _
                                                               HorizontalAlignment.Left, "Preparer", HorizontalAlignment.Left, "Item Number", HorizontalAlignment.Left})

        ' Width 0 hides the Item Number column while keeping its text for the selection handlers.
        ' The loop stops at Count - 2 so that hidden last column is not widened again.
        lvwItemsFound.Columns(ItemCountSelectColumn).Width = 0
        For x As Int32 = 0 To lvwItemsFound.Columns.Count - 2
            lvwItemsFound.Columns(x).Width = 129
        Next
        FindByPrepsSelected()

        lvQuickView.Items.Clear()
        lvc.ListViewMakeColumnHeaders(lvQuickView, New Object() {"Date", HorizontalAlignment.Left, "From", HorizontalAlignment.Left, "To", HorizontalAlignment.Left, _
                                                               "Preparer", HorizontalAlignment.Left, "Item Number", HorizontalAlignment.Left})
        lvQuickView.Columns(ItemCountSelectColumn).Width = 0
        For x As Int32 = 0 To lvQuickView.Columns.Count - 2
            lvQuickView.Columns(x).Width = 128
        Next

        ' The quick list then sorts by its Date column ascending, which also sets up its "> "
        ' header marker.
        setTimeSlots()
        SortlvwQuickView(0)
        bOnLoad = True
        ' The entry matching the name, ignoring case, is selected; when none matches, the
        ' selections made above stay. This runs after the first search, so that search used the earlier
        ' selections.
        Dim prepIndex As Integer = PrepsLB.FindStringExact(PrepName)
        If prepIndex <> ListBox.NoMatches Then PrepsLB.SelectedIndex = prepIndex
        bOnLoad = False
        TabControl1.SelectedTab = TabControl1.TabPages(0)
        TabControl1.TabPages(0).Focus()
    End Sub
    Private Sub TabPage1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TabPage1.Click

    End Sub
    Private Sub lvQuickView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvQuickView.ColumnClick
        SortlvwQuickView(e.Column)
    End Sub
    ''' <summary>
    ''' Sorts the quick list by the clicked column. A new column starts ascending; clicking the same
    ''' column flips the order read from its marker. Example: the first click on Date shows "&gt;
    ''' Date" ascending, the next shows "&lt; Date" descending, and the third shows "&gt; Date"
    ''' again.
    ''' </summary>
    Private Sub SortlvwQuickView(ByVal iColumn As Int32)
        Dim new_sorting_column As ColumnHeader = Me.lvQuickView.Columns(iColumn)

        Dim sort_order As SortOrder
        If m_SortingColumn Is Nothing Then
            sort_order = SortOrder.Ascending
        Else
            If new_sorting_column.Equals(m_SortingColumn) Then
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = System.Windows.Forms.SortOrder.Descending
                Else
                    sort_order = System.Windows.Forms.SortOrder.Ascending
                End If
            Else
                sort_order = System.Windows.Forms.SortOrder.Ascending
            End If

            ' The old header's two-character marker is removed before the new one is set.
            ' Otherwise clicking the same column would stack prefixes.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If
        m_SortingColumn = new_sorting_column
        If sort_order = Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn.Text = "> " + m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " + m_SortingColumn.Text
        End If

        Me.lvQuickView.ListViewItemSorter = New ListViewComparer(iColumn, sort_order)
        Me.lvQuickView.Sort()
    End Sub

    Private Sub lvwItemsFound_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvwItemsFound.ColumnClick
        SortlvwItemsFound(e.Column)
    End Sub
    ''' <summary>
    ''' Works like SortlvwQuickView but for the search results, tracked in
    ''' m_SortingColumn_ItemFound.
    ''' </summary>
    Private Sub SortlvwItemsFound(ByVal iColumn As Int32)

        Dim new_sorting_column As ColumnHeader = Me.lvwItemsFound.Columns(iColumn)
        Dim sort_order As SortOrder ' should refer to sort order 
        If m_SortingColumn_ItemFound Is Nothing Then ' if the sortout column is not selected
            sort_order = SortOrder.Ascending 'set the sort order to ascending 
        Else
            If new_sorting_column.Equals(m_SortingColumn_ItemFound) Then
                If m_SortingColumn_ItemFound.Text.StartsWith("> ") Then
                    sort_order = System.Windows.Forms.SortOrder.Descending
                Else
                    sort_order = System.Windows.Forms.SortOrder.Ascending

                End If
            Else
                sort_order = System.Windows.Forms.SortOrder.Ascending

            End If

            m_SortingColumn_ItemFound.Text = m_SortingColumn_ItemFound.Text.Substring(2)

        End If
        m_SortingColumn_ItemFound = new_sorting_column
        ' A newly chosen header that already starts with a marker loses it here, so only one
        ' prefix is ever shown.
        If m_SortingColumn_ItemFound.Text.StartsWith(">") Or m_SortingColumn_ItemFound.Text.StartsWith("<") Then

            m_SortingColumn_ItemFound.Text = m_SortingColumn_ItemFound.Text.Substring(2)
        End If

        If sort_order = System.Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn_ItemFound.Text = "> " + m_SortingColumn_ItemFound.Text
        Else

            m_SortingColumn_ItemFound.Text = "< " + m_SortingColumn_ItemFound.Text

        End If

        Me.lvwItemsFound.ListViewItemSorter = New ListViewComparer(iColumn, sort_order)
        Me.lvwItemsFound.Sort()
    End Sub
    ''' <summary>
    ''' Reapplies the current column and order after a fresh search, taking the order from the
    ''' header marker. Callers must ensure m_SortingColumn_ItemFound is set; FindByPrepsSelected
    ''' checks this.
    ''' </summary>
    Private Sub SortlvwItemsSameSort()
        Dim sort_order As SortOrder ' should refer to sort order 


        If m_SortingColumn_ItemFound.Text.StartsWith("> ") Then
            sort_order = System.Windows.Forms.SortOrder.Ascending

        Else
            sort_order = System.Windows.Forms.SortOrder.Descending
        End If

        Dim intIndex As Integer = m_SortingColumn_ItemFound.Index
        Me.lvwItemsFound.ListViewItemSorter = New ListViewComparer(intIndex, sort_order)
        Me.lvwItemsFound.Sort()
    End Sub
    ''' <summary>
    ''' Sets Cancel so ShowDialog's OK test fails and the caller gets None.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub btnFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFind.Click
        FindByPrepsSelected()

    End Sub
    ''' <summary>
    ''' Reads every filter, asks findNext.findNextAppt for matching slots and redraws the results in
    ''' the previous sort order. With no preparer selected, it only shows a message and leaves the
    ''' results unchanged.
    ''' </summary>
    Private Sub FindByPrepsSelected()
        ' The round trip through ToShortDateString drops the time of day, so both bounds start at
        ' midnight.
        Dim dBeginDate As Date = CDate(BeginDateDTP.Value.ToShortDateString)
        Dim dEndDate As Date = CDate(EndDateDTP.Value.ToShortDateString)
        ' -1 when no weekday is picked, which is the state ckDay leaves when it is unchecked.
        Dim iDay As Int32 = cbDay.SelectedIndex
        Dim bIsDayChecked As Boolean = False
        If ckDay.Checked = True Then
            bIsDayChecked = True
        End If

        Dim dStartTime As DateTime

        Dim dEndTime As DateTime

        ' Times are attached to a fixed date so that both bounds fall on the same day and differ
        ' only by time of day. A missing selection or "none" widens the window to almost the full
        ' day.
        If cbIn1.SelectedItem IsNot Nothing Then
            If cbIn1.SelectedItem.tolower <> "none" Then
                dStartTime = CDate("01/01/2014 " + cbIn1.SelectedItem)
            Else
                dStartTime = CDate("01/01/2014 " & "00:00:01")
            End If
        Else
            dStartTime = CDate("01/01/2014 " & "00:00:01")
        End If
        If cbOut1.SelectedItem IsNot Nothing Then
            If cbOut1.SelectedItem.tolower <> "none" Then
                dEndTime = CDate("01/01/2014 " + cbOut1.SelectedItem)
            Else
                dEndTime = CDate("01/01/2014 " & "23:59:59")
            End If
        Else
            dEndTime = CDate("01/01/2014 " & "23:59:59")
        End If


        If PrepsLB.SelectedIndex = -1 Then
            MsgBox("Please select a preparer from 'Select Preparer' list.", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "MibeRex")

        Else
            Dim PreparersSelected As New List(Of String)

            For Each s As Object In PrepsLB.SelectedItems
                PreparersSelected.Add(s.ToString)
            Next

            ' In a multi-select list, SelectedItem is the first selected entry, so PrepName
            ' follows it, while PreparersSelected carries all of them.
            PrepName = CStr(PrepsLB.SelectedItem)

            lvwItemsFound.BeginUpdate()

            ' Removing the sorter keeps the view from re-sorting on every inserted row. One of the
            ' sort routines below sets it again after the list is filled.
            lvwItemsFound.ListViewItemSorter = Nothing

            myItemsMainLV.Clear()
            myItemsMainLV = findNext.findNextAppt(False, False, bIsDayChecked, dBeginDate, dEndDate, dStartTime, dEndTime, iDay, PrepName, PreparersSelected)
            setTimeSlotsMain()
            ' The first search sorts by Appointment Date ascending. Later searches keep whatever
            ' column and order the user last chose.
            If lvwItemsFound.Columns.Count > 0 Then
                If m_SortingColumn_ItemFound Is Nothing Then
                    SortlvwItemsFound(0)
                Else
                    SortlvwItemsSameSort()

                End If

            End If


            lvwItemsFound.EndUpdate()

        End If
    End Sub
    ''' <summary>
    ''' Checks in order for a selected preparer, a non-empty result list and one selected row, and
    ''' shows a message at the first failure. Setting DialogResult to None keeps the form open.
    ''' </summary>
    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click

        If PrepsLB.SelectedItems.Count = 0 Then
            MsgBox("Please select a preparer.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "MibeRex")
            Me.DialogResult = Windows.Forms.DialogResult.None
        Else
            If lvwItemsFound.Items.Count = 0 Then
                MsgBox("Please select your search options and press the 'Find' button.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "MibeRex")
                Me.DialogResult = Windows.Forms.DialogResult.None
            Else
                If lvwItemsFound.SelectedItems.Count = 0 Then
                    MsgBox("Please select an 'Appointment Date' from the list.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "MibeRex")
                    Me.DialogResult = Windows.Forms.DialogResult.None
                Else
                    ' With more than one row selected, nothing happens.
                    If lvwItemsFound.SelectedItems.Count = 1 Then
                        ' Val reads the leading number in the hidden column's text and gives 0 if
                        ' there is none.
                        ItemCountSelect = CInt(Val(lvwItemsFound.SelectedItems(0).SubItems(ItemCountSelectColumn).Text))
                        ' The caller receives the search results, since the item number refers to
                        ' a slot in that list.
                        myItems = myItemsMainLV
                        Me.DialogResult = Windows.Forms.DialogResult.OK
                        Me.Close()
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub cbPrep_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    ''' <summary>
    ''' Quick-list picks leave myItems as the caller's own list, since the rows came from it.
    ''' </summary>
    Private Sub lvQuickView_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvQuickView.MouseDoubleClick
        If lvQuickView.SelectedItems.Count = 1 Then
            ItemCountSelect = CInt(Val(lvQuickView.SelectedItems(0).SubItems(ItemCountSelectColumn).Text))
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The same pick as a double-click on the quick list, reached through a button with a message
    ''' when nothing is selected.
    ''' </summary>
    Private Sub btnOkQuickList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOkQuickList.Click
        If lvQuickView.SelectedItems.Count = 0 Then
            MsgBox("Please select an 'Appointment Time' from the list.", MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, "MibeRex")
            Me.DialogResult = Windows.Forms.DialogResult.None
        Else
            If lvQuickView.SelectedItems.Count = 1 Then
                ItemCountSelect = CInt(Val(lvQuickView.SelectedItems(0).SubItems(ItemCountSelectColumn).Text))
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub
    Private Sub btnExitQuickView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExitQuickView.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    ''' <summary>
    ''' Same as btnSelect's single-row path, without its checks.
    ''' </summary>
    Private Sub lvwItemsFound_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwItemsFound.MouseDoubleClick
        If lvwItemsFound.SelectedItems.Count = 1 Then
            ItemCountSelect = CInt(Val(lvwItemsFound.SelectedItems(0).SubItems(ItemCountSelectColumn).Text))
            myItems = myItemsMainLV
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
#End Region

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click

    End Sub

    ''' <summary>
    ''' Any change to the begin date copies it into the end date, so a new range starts as a single
    ''' day.
    ''' </summary>
    Private Sub BeginDateDTP_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BeginDateDTP.ValueChanged
        EndDateDTP.Value = CType(sender, DateTimePicker).Value
    End Sub

    Private Sub PrepsLB_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrepsLB.SelectedIndexChanged

    End Sub

    Private Sub lblPreparers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblPreparers.Click

    End Sub



    ''' <summary>
    ''' Opening the start-time list jumps to index 28, which is 28 × 15 = 420 minutes, i.e. 07:00.
    ''' This happens on every drop-down, replacing any earlier choice.
    ''' </summary>
    Private Sub cbIn1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn1.DropDown
        cbIn1.SelectedIndex = 28

    End Sub

    ''' <summary>
    ''' Checking the box only enables the weekday combo. Unchecking clears and disables it, then
    ''' searches again at once so the results lose the weekday filter.
    ''' </summary>
    Private Sub ckDay_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ckDay.CheckedChanged
        Dim bitset As Boolean = True
        Select Case ckDay.Checked
            Case True
                cbDay.Enabled = True
            Case False
                cbDay.SelectedIndex = -1
                cbDay.Enabled = False
                FindByPrepsSelected()
        End Select

    End Sub


    ''' <summary>
    ''' Opening the end-time list starts it at the chosen start time, or at no selection if none is
    ''' chosen.
    ''' </summary>
    Private Sub cbOut1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut1.DropDown
        cbOut1.SelectedIndex = cbIn1.SelectedIndex
    End Sub

    ''' <summary>
    ''' Points CancelButton at the visible tab's exit button, so the form's cancel key always acts
    ''' through the button on screen.
    ''' </summary>
    Private Sub TabControl1_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControl1.Selected
        Select Case e.TabPageIndex
            Case 0
                Me.CancelButton = btnExit
                Exit Select
            Case 1
                Me.CancelButton = btnExitQuickView
        End Select

    End Sub
End Class
