' Edits one preparer's working hours in two grids: a Standard grid with one row per weekday and a
' Detail grid of dated exceptions, each row holding up to four in/out time pairs. Load builds the
' quarter-hour time list that every picker and grid combo column shares and builds both grids.
' ReadSchedule then fills them from the preparer's .dsh file through PrepScheduleWork. The Apply
' buttons copy picker selections into the checked weekday rows, or into every matching date of a
' range. Saving runs SaveSchedule, then SetSaveSchedule (each row to a PrepSchedule, checked by
' ValidateEntry), then WritePrepSchedule, for one preparer or for every listed one.
Option Strict On
Option Explicit On

Imports System.Text
Imports MibeRex.PrepScheduleWork

''' <summary>
''' Must be created through New(pHnd) with the handle of a live Form1, because Load, ReadSchedule,
''' help and every save path read fields of that owner. The handlers share three pieces of state:
''' the selected preparer, its file path and the last built record list.
''' </summary>
Public Class FrmScheduleSetup

    ''' <summary>
    ''' Owner window, resolved from the handle in New. It supplies the logged user, the schedule and
    ''' program directories, the preparer list, and the directory used when saving for all
    ''' preparers.
    ''' </summary>
    Private mainWindow As Form1
    ''' <summary>
    ''' Full path schedDir &amp; name &amp; .dsh of the preparer shown. ReadSchedule reads it, a
    ''' single-preparer save writes it, and cbPrep_SelectedIndexChanged moves it to the newly picked
    ''' preparer.
    ''' </summary>
    Private PrepScheduleFile As String
    ''' <summary>
    ''' 24-hour HH:mm strings, index-aligned with mTimeIntervalsDisplay: entry i is midnight plus 15
    ''' times i minutes in both lists, so index 28 is 07:00.
    ''' </summary>
    Private mTimeIntervals As New List(Of String)
    ''' <summary>
    ''' The am/pm strings offered by every combo box and grid combo column. Grid cells hold these
    ''' exact strings, and ValidateEntry parses them back into hours and minutes by splitting at the
    ''' colon and looking for AM or PM.
    ''' </summary>
    Private mTimeIntervalsDisplay As New List(Of String)
    ''' <summary>
    ''' Name of the preparer whose schedule the grids hold. The save prompt on switching names this
    ''' value before it is replaced by the new selection.
    ''' </summary>
    Private PrepName As String
    ''' <summary>
    ''' True only while Load preselects cbPrep, so that the change handler neither prompts to save
    ''' nor reloads the grids.
    ''' </summary>
    Private bOnLoad As Boolean

#Region "Declarations"
    ''' <summary>
    ''' One date with four in/out pairs as strings, the same shape as a Detail grid row.
    ''' </summary>
    Private Class DetailData
        Public TheDate As Date
        Public In1 As String
        Public Out1 As String
        Public In2 As String
        Public Out2 As String
        Public In3 As String
        Public Out3 As String
        Public In4 As String
        Public Out4 As String
    End Class

    ''' <summary>
    ''' Records from the last successful SetSaveSchedule: the Standard rows first, then the Detail
    ''' rows in grid order. A failed row sets it to Nothing, so WritePrepSchedule may run only after
    ''' SetSaveSchedule has returned True.
    ''' </summary>
    Private scheduleSettingsList As List(Of PrepSchedule)
    ''' <summary>
    ''' Save scope picked by the radio buttons. SaveSchedule casts it by numeric value to
    ''' PrepListDisplayFromSave.SaveType, so the numbers of both enums must stay matched.
    ''' </summary>
    Enum SaveType
        SaveOneprep = 0
        SaveAllPrepsWOScheds = 1
        SaveAllPreps = 2
    End Enum
    ''' <summary>
    ''' Column indexes shared by both grids: 0 is the day or date, odd columns are in times and even
    ''' columns out times, so pair n sits at columns 2n-1 and 2n. ValidateEntry's column walk
    ''' depends on this layout.
    ''' </summary>
    Enum InOutCol
        TheDate = 0
        In1 = 1
        Out1 = 2
        In2 = 3
        Out2 = 4
        In3 = 5
        Out3 = 6
        In4 = 7
        Out4 = 8
    End Enum
    ''' <summary>
    ''' Row order of the Standard grid as InitDataGridStandard inserts it. btnStandard_Click indexes
    ''' rows 0 to 6 in this order.
    ''' </summary>
    Enum DayRow
        Monday = 0
        Tuesday = 1
        Wednesday = 2
        Thursday = 3
        Friday = 4
        Saturday = 5
        Sunday = 6
    End Enum
    ''' <summary>
    ''' Integer result of MsgBoxCustom, mapped to the order of the captions passed to SetButtons.
    ''' With Yes, No the first button is Yes and the second is No.
    ''' </summary>
    Enum DialogBoxResult As Integer
        Button1 = 0 'Yes
        Button2 = 1 'No
        Button3 = 2 'Not in use
        Cancel = 3 'Cancel
    End Enum
    ''' <summary>
    ''' While True, date conflicts inside one Apply on the Detail tab are settled with
    ''' resultChangeAllFutureDates and no prompt. btnDetail_Click resets it after each run.
    ''' </summary>
    Public bChangeAllFutureDates As Boolean = False
    ''' <summary>
    ''' The button, Yes or No, remembered when the user picks the radio option that applies the
    ''' answer to all later conflicts.
    ''' </summary>
    Public resultChangeAllFutureDates As DialogBoxResult

    ''' <summary>
    ''' Reading Me.Handle in a field initializer forces the form's window handle to be created
    ''' during construction.
    ''' </summary>
    Public MainWindowHandle As UInt32 = CUInt(Me.Handle)

    ''' <summary>
    ''' Native help entry point loaded from a DLL at a path relative to the working directory.
    ''' btnHelp_Click passes a subject number and this form's handle as 32-bit integers.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("..\FT\NETTOPB.DLL", EntryPoint:="GetHelp")>
    Public Shared Function GetHelp(<Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.I4)> ByVal lAttachmentCount As Integer,
                                   <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.U4)> ByVal NetWindowHandle As Integer) As Integer
    End Function
#End Region

#Region "Form login, list of preparers, time intervals"
    ''' <summary>
    ''' Control.FromHandle returns Nothing for a handle that belongs to no control in this process,
    ''' and reading loggedUser below would then fail. pHnd must therefore come from a live Form1.
    ''' </summary>
    Public Sub New(ByVal pHnd As System.IntPtr)
        InitializeComponent()
        mainWindow = CType(Control.FromHandle(pHnd), Form1)

        PrepName = mainWindow.loggedUser
        ' The path is plain string concatenation, so schedDir must already end with a directory
        ' separator for the file to land inside that directory.
        PrepScheduleFile = mainWindow.schedDir & PrepName & ".dsh"
    End Sub
    ''' <summary>
    ''' Keyboard shortcuts. With Ctrl held, C cancels, S saves and closes on success, H opens help,
    ''' A and D add or delete Detail rows, and B does nothing. Escape, F1 and Delete are handled
    ''' whether or not Ctrl is held.
    ''' </summary>
    Private Sub FrmScheduleSetup_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If (e.Control = True) Then

            Select Case e.KeyCode
                Case Keys.C
                    CancelBTN_Click(sender, e)
                    Exit Select
                Case Keys.A
                    ' Selects the second tab before AddBTN_Click changes dgPrepDetail, so the user
                    ' is moved off the Standard tab when the new row is added.
                    TabControl1.SelectedTab = TabControl1.TabPages(1)
                    TabControl1.TabPages(1).Focus()
                    TabControl1.TabIndex = 2
                    AddBTN_Click(sender, e)
                    Exit Select
                Case Keys.D
                    TabControl1.SelectedTab = TabControl1.TabPages(1)
                    TabControl1.TabPages(1).Focus()
                    DeleteBTN_Click(sender, e)
                    Exit Select
                Case Keys.S
                    OkBTN_Click(sender, e)
                    Exit Select
                Case Keys.H
                    btnHelp_Click(sender, e)
                    Exit Select
                Case Keys.B
                    Exit Select
            End Select
        End If
        If (e.Alt = True) Then

        End If

        ' This second Select runs after the Ctrl block whatever happened there, so Ctrl+Escape
        ' still closes the form and Ctrl+F1 still opens help.
        Select Case e.KeyCode
            Case Keys.Escape
                CancelBTN_Click(sender, e)
                Exit Select
            Case Keys.F1
                If True = True Then
                    btnHelp_Click(sender, e)
                End If
                Exit Select
            ' The Delete key leads to no action in this handler, whichever control has focus.
            Case Keys.Delete
                If Me.ActiveControl.Name = "dgPrepStandard" Then
                    Exit Select
                End If
                Exit Select
        End Select

    End Sub

    ''' <summary>
    ''' Order matters here. Both time lists must be filled before the Init calls bind grid columns
    ''' to mTimeIntervalsDisplay and the combo boxes copy it, and the grids must exist before
    ''' ReadSchedule writes into their cells.
    ''' </summary>
    Private Sub FrmScheduleSetup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'time intervals; 12:00 am through 11:45 pm at 15 minute increments
        Dim dtStart As New DateTime(1900, 1, 1, 0, 0, 0) '   12:00 am
        Dim dtEnd As New DateTime(1900, 1, 1, 23, 45, 0)

        Dim dtCur As DateTime = dtStart
        ' Runs 96 times, from 00:00 through 23:45. With none appended afterwards, each list ends
        ' up with 97 entries, and index i is i quarter hours after midnight.
        While dtCur <= dtEnd
            'store time intervals as strings in 24 hour format
            mTimeIntervals.Add(dtCur.ToString("HH:mm"))
            'store time intervals for display as strings in am/pm format in combo box
            mTimeIntervalsDisplay.Add(dtCur.ToString("t"))
            ' The short-time format t follows the current culture, so a 12-hour culture shows
            ' 07:00 as 7:00 AM. ValidateEntry adds 12 hours only when the text contains PM.
            dtCur = dtCur.AddMinutes(15)
        End While
        ' none goes last, at index 96. SetSaveSchedule turns a cell holding it into Nothing,
        ' meaning no hours for that pair.
        mTimeIntervals.Add("none")
        mTimeIntervalsDisplay.Add("none")
        InitDataGridStandard()
        InitDataGridDetail()
        'cbIn1
        cbIn1.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        ' Each box gets its own items from an array copy of the display list, so later changes to
        ' one box's items do not reach the others.
        cbOut1.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn2.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut2.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn3.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut3.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn4.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut4.Items.AddRange(mTimeIntervalsDisplay.ToArray)

        cbIn1Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut1Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn2Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut2Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn3Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut3Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbIn4Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)
        cbOut4Stand.Items.AddRange(mTimeIntervalsDisplay.ToArray)

        ' cbPrep receives the owner's preparer names as strings. Cast(Of String) throws if any
        ' item in the owner's list is not a String.
        Dim skinCollection = CType(mainWindow.SelectedPrepCMB.Items, ComboBox.ObjectCollection)
        Me.cbPrep.Items.AddRange(skinCollection.Cast(Of String).ToArray())
        'add admin as a preparer
        Me.cbPrep.Items.Add("admin")

        ' Suppresses the save prompt in cbPrep_SelectedIndexChanged while the logged user is
        ' preselected. The list item matching the name, ignoring case, is selected.
        bOnLoad = True
        ' FindStringExact returns -1 when no item matches PrepName. SelectedIndex -1 then leaves
        ' cbPrep with no selection, while the grids still load that name's file.
        Me.cbPrep.SelectedIndex = cbPrep.FindStringExact(PrepName)
        bOnLoad = False

        ' Fills both grids from PrepScheduleFile. When the file yields nothing, the Standard rows
        ' keep their day names with empty times.
        ReadSchedule()
        'last thing
        lblPrepSelected.Text = "Schedule for: " & mainWindow.loggedUser.ToUpper

    End Sub
#End Region

#Region "Data Grid"
    ''' <summary>
    ''' Rebuilds the Standard grid from nothing: it clears rows and columns, adds a read-only day
    ''' column and eight combo columns bound to the time list, then inserts exactly seven rows,
    ''' Monday through Sunday. Each row index equals its DayRow value, which btnStandard_Click and
    ''' ReadSchedule rely on.
    ''' </summary>
    Sub InitDataGridStandard()
        Dim intcolWidthTime As Integer = 80
        Dim dateCol As New DataGridViewTextBoxColumn
        Dim in1Col As New DataGridViewComboBoxColumn
        Dim out1Col As New DataGridViewComboBoxColumn
        Dim in2Col As New DataGridViewComboBoxColumn
        Dim out2Col As New DataGridViewComboBoxColumn
        Dim in3Col As New DataGridViewComboBoxColumn
        Dim out3Col As New DataGridViewComboBoxColumn
        Dim in4Col As New DataGridViewComboBoxColumn
        Dim out4Col As New DataGridViewComboBoxColumn

        ' Clearing columns as well as rows lets this run again on a preparer switch without piling
        ' up duplicate columns.
        dgPrepStandard.Rows.Clear()
        dgPrepStandard.Columns.Clear()

        dateCol.SortMode = DataGridViewColumnSortMode.NotSortable
        in1Col.SortMode = DataGridViewColumnSortMode.NotSortable
        out1Col.SortMode = DataGridViewColumnSortMode.NotSortable
        in2Col.SortMode = DataGridViewColumnSortMode.NotSortable
        out2Col.SortMode = DataGridViewColumnSortMode.NotSortable
        in3Col.SortMode = DataGridViewColumnSortMode.NotSortable
        out3Col.SortMode = DataGridViewColumnSortMode.NotSortable
        in4Col.SortMode = DataGridViewColumnSortMode.NotSortable
        out4Col.SortMode = DataGridViewColumnSortMode.NotSortable

        ' All eight columns share one list as DataSource, so every time cell offers the same 97
        ' choices. A value written into a cell by code must be one of those strings for the combo
        ' cell to display it.
        in1Col.DataSource = mTimeIntervalsDisplay
        out1Col.DataSource = mTimeIntervalsDisplay
        in2Col.DataSource = mTimeIntervalsDisplay
        out2Col.DataSource = mTimeIntervalsDisplay
        in3Col.DataSource = mTimeIntervalsDisplay
        out3Col.DataSource = mTimeIntervalsDisplay
        in4Col.DataSource = mTimeIntervalsDisplay
        out4Col.DataSource = mTimeIntervalsDisplay

        dgPrepStandard.Columns.Add(dateCol)
        dgPrepStandard.Columns.Add(in1Col)
        dgPrepStandard.Columns.Add(out1Col)
        dgPrepStandard.Columns.Add(in2Col)
        dgPrepStandard.Columns.Add(out2Col)
        dgPrepStandard.Columns.Add(in3Col)
        dgPrepStandard.Columns.Add(out3Col)
        dgPrepStandard.Columns.Add(in4Col)
        dgPrepStandard.Columns.Add(out4Col)

        in1Col.FlatStyle = FlatStyle.Flat
        out1Col.FlatStyle = FlatStyle.Flat
        in2Col.FlatStyle = FlatStyle.Flat
        out2Col.FlatStyle = FlatStyle.Flat
        in3Col.FlatStyle = FlatStyle.Flat
        out3Col.FlatStyle = FlatStyle.Flat
        in4Col.FlatStyle = FlatStyle.Flat
        out4Col.FlatStyle = FlatStyle.Flat

        ' Name, not only the header text, is set here, so code can find columns by these strings.
        dgPrepStandard.Columns(CInt(InOutCol.TheDate)).Name = "Day of Week"
        dgPrepStandard.Columns(CInt(InOutCol.In1)).Name = "In Time(1)"
        dgPrepStandard.Columns(CInt(InOutCol.Out1)).Name = "Out Time(1)"
        dgPrepStandard.Columns(CInt(InOutCol.In2)).Name = "In Time(2)"
        dgPrepStandard.Columns(CInt(InOutCol.Out2)).Name = "Out Time(2)"
        dgPrepStandard.Columns(CInt(InOutCol.In3)).Name = "In Time(3)"
        dgPrepStandard.Columns(CInt(InOutCol.Out3)).Name = "Out Time(3)"
        dgPrepStandard.Columns(CInt(InOutCol.In4)).Name = "In Time(4)"
        dgPrepStandard.Columns(CInt(InOutCol.Out4)).Name = "Out Time(4)"
        'Set Column width
        dgPrepStandard.Columns(CInt(InOutCol.TheDate)).Width = 102
        dgPrepStandard.Columns(CInt(InOutCol.In1)).Width = intcolWidthTime
        dgPrepStandard.Columns(CInt(InOutCol.Out1)).Width = intcolWidthTime
        dgPrepStandard.Columns(CInt(InOutCol.In2)).Width = intcolWidthTime
        dgPrepStandard.Columns(CInt(InOutCol.Out2)).Width = intcolWidthTime
        dgPrepStandard.Columns(CInt(InOutCol.In3)).Width = intcolWidthTime
        dgPrepStandard.Columns(CInt(InOutCol.Out3)).Width = intcolWidthTime
        dgPrepStandard.Columns(CInt(InOutCol.In4)).Width = intcolWidthTime
        dgPrepStandard.Columns(CInt(InOutCol.Out4)).Width = intcolWidthTime

        ' Day names are fixed; users change only the time cells.
        dgPrepStandard.Columns(CInt(InOutCol.TheDate)).ReadOnly = True

        dgPrepStandard.RowHeadersWidth = 20
        ' Inserting at index RowCount appends the row at the end, so after the seventh insert row
        ' 0 is Monday and row 6 is Sunday, matching DayRow.
        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount)
        Dim lngRow = dgPrepStandard.RowCount - 1
        dgPrepStandard.Rows(lngRow).Cells(CInt(InOutCol.TheDate)).Value = "Monday"
        dgPrepStandard.Update()
        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount)
        lngRow = dgPrepStandard.RowCount - 1
        dgPrepStandard.Rows(lngRow).Cells(CInt(InOutCol.TheDate)).Value = "Tuesday"
        dgPrepStandard.Update()
        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount)
        lngRow = dgPrepStandard.RowCount - 1
        dgPrepStandard.Rows(lngRow).Cells(CInt(InOutCol.TheDate)).Value = "Wednesday"
        dgPrepStandard.Update()
        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount)
        lngRow = dgPrepStandard.RowCount - 1
        dgPrepStandard.Rows(lngRow).Cells(CInt(InOutCol.TheDate)).Value = "Thursday"
        dgPrepStandard.Update()
        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount)
        lngRow = dgPrepStandard.RowCount - 1
        dgPrepStandard.Rows(lngRow).Cells(CInt(InOutCol.TheDate)).Value = "Friday"
        dgPrepStandard.Update()
        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount)
        lngRow = dgPrepStandard.RowCount - 1
        dgPrepStandard.Rows(lngRow).Cells(CInt(InOutCol.TheDate)).Value = "Saturday"
        dgPrepStandard.Update()
        dgPrepStandard.Rows.Insert(dgPrepStandard.RowCount)
        lngRow = dgPrepStandard.RowCount - 1
        dgPrepStandard.Rows(lngRow).Cells(CInt(InOutCol.TheDate)).Value = "Sunday"
        dgPrepStandard.Update()
    End Sub
    ''' <summary>
    ''' Both pickers get Now, including the time of day, which the Begin/End order check in Apply
    ''' compares.
    ''' </summary>
    Sub InitDetailScreen()
        ' Resets the Detail tab inputs to defaults. It is called on a preparer switch, not on
        ' Load.
        BeginDateDTP.Value = Now
        EndDateDTP.Value = Now

        ' If the master box was checked, its CheckedChanged handler clears the seven day boxes,
        ' which the following lines also clear directly.
        CheckBoxAllDaysDetail.Checked = False

        chkMonday.Checked = False
        chkTuesday.Checked = False
        chkWednesday.Checked = False
        chkThursday.Checked = False
        chkfriday.Checked = False
        chkSaturday.Checked = False
        chkSunday.Checked = False

        ' SelectedIndex -1 makes SelectedItem Nothing, and GoSet leaves a cell untouched when its
        ' picker has no selection.
        cbIn1.SelectedIndex = -1
        cbOut1.SelectedIndex = -1
        cbIn2.SelectedIndex = -1
        cbOut2.SelectedIndex = -1
        cbIn3.SelectedIndex = -1
        cbOut3.SelectedIndex = -1
        cbIn4.SelectedIndex = -1
        cbOut4.SelectedIndex = -1

    End Sub
    ''' <summary>
    ''' Uses the same nine-column layout as the Standard grid, but column 0 is a CalendarColumn
    ''' named Date and no rows are added. Rows come from ReadSchedule, AddBTN_Click and
    ''' GoSetDetailAll.
    ''' </summary>
    Sub InitDataGridDetail()
        Dim intcolWidthTime As Integer = 80
        Dim dateCol As New CalendarColumn
        Dim in1Col As New DataGridViewComboBoxColumn
        Dim out1Col As New DataGridViewComboBoxColumn
        Dim in2Col As New DataGridViewComboBoxColumn
        Dim out2Col As New DataGridViewComboBoxColumn
        Dim in3Col As New DataGridViewComboBoxColumn
        Dim out3Col As New DataGridViewComboBoxColumn
        Dim in4Col As New DataGridViewComboBoxColumn
        Dim out4Col As New DataGridViewComboBoxColumn

        dgPrepDetail.Rows.Clear()
        dgPrepDetail.Columns.Clear()

        ' Only the date column is sortable, so users can sort by clicking its header. ReadSchedule
        ' and btnDetail_Click also sort by it in code.
        dateCol.SortMode = DataGridViewColumnSortMode.Automatic
        in1Col.SortMode = DataGridViewColumnSortMode.NotSortable
        out1Col.SortMode = DataGridViewColumnSortMode.NotSortable
        in2Col.SortMode = DataGridViewColumnSortMode.NotSortable
        out2Col.SortMode = DataGridViewColumnSortMode.NotSortable
        in3Col.SortMode = DataGridViewColumnSortMode.NotSortable
        out3Col.SortMode = DataGridViewColumnSortMode.NotSortable
        in4Col.SortMode = DataGridViewColumnSortMode.NotSortable
        out4Col.SortMode = DataGridViewColumnSortMode.NotSortable

        in1Col.DataSource = mTimeIntervalsDisplay
        out1Col.DataSource = mTimeIntervalsDisplay
        in2Col.DataSource = mTimeIntervalsDisplay
        out2Col.DataSource = mTimeIntervalsDisplay
        in3Col.DataSource = mTimeIntervalsDisplay
        out3Col.DataSource = mTimeIntervalsDisplay
        in4Col.DataSource = mTimeIntervalsDisplay
        out4Col.DataSource = mTimeIntervalsDisplay

        in1Col.FlatStyle = FlatStyle.Flat
        out1Col.FlatStyle = FlatStyle.Flat
        in2Col.FlatStyle = FlatStyle.Flat
        out2Col.FlatStyle = FlatStyle.Flat
        in3Col.FlatStyle = FlatStyle.Flat
        out3Col.FlatStyle = FlatStyle.Flat
        in4Col.FlatStyle = FlatStyle.Flat
        out4Col.FlatStyle = FlatStyle.Flat

        dgPrepDetail.Columns.Add(dateCol)
        dgPrepDetail.Columns.Add(in1Col)
        dgPrepDetail.Columns.Add(out1Col)
        dgPrepDetail.Columns.Add(in2Col)
        dgPrepDetail.Columns.Add(out2Col)
        dgPrepDetail.Columns.Add(in3Col)
        dgPrepDetail.Columns.Add(out3Col)
        dgPrepDetail.Columns.Add(in4Col)
        dgPrepDetail.Columns.Add(out4Col)

        ' DoesDateExist looks the date cell up by this name, so the column name must stay Date.
        dgPrepDetail.Columns(CInt(InOutCol.TheDate)).Name = "Date"
        dgPrepDetail.Columns(CInt(InOutCol.In1)).Name = "In Time(1)"
        dgPrepDetail.Columns(CInt(InOutCol.Out1)).Name = "Out Time(1)"
        dgPrepDetail.Columns(CInt(InOutCol.In2)).Name = "In Time(2)"
        dgPrepDetail.Columns(CInt(InOutCol.Out2)).Name = "Out Time(2)"
        dgPrepDetail.Columns(CInt(InOutCol.In3)).Name = "In Time(3)"
        dgPrepDetail.Columns(CInt(InOutCol.Out3)).Name = "Out Time(3)"
        dgPrepDetail.Columns(CInt(InOutCol.In4)).Name = "In Time(4)"
        dgPrepDetail.Columns(CInt(InOutCol.Out4)).Name = "Out Time(4)"
        'Set Column width
        dgPrepDetail.Columns(CInt(InOutCol.TheDate)).Width = 102
        dgPrepDetail.Columns(CInt(InOutCol.In1)).Width = intcolWidthTime
        dgPrepDetail.Columns(CInt(InOutCol.Out1)).Width = intcolWidthTime
        dgPrepDetail.Columns(CInt(InOutCol.In2)).Width = intcolWidthTime
        dgPrepDetail.Columns(CInt(InOutCol.Out2)).Width = intcolWidthTime
        dgPrepDetail.Columns(CInt(InOutCol.In3)).Width = intcolWidthTime
        dgPrepDetail.Columns(CInt(InOutCol.Out3)).Width = intcolWidthTime
        dgPrepDetail.Columns(CInt(InOutCol.In4)).Width = intcolWidthTime
        dgPrepDetail.Columns(CInt(InOutCol.Out4)).Width = intcolWidthTime

        dgPrepDetail.RowHeadersWidth = 20
    End Sub
    ''' <summary>
    ''' Appends one Detail row dated with the current date and time and In1 preset to 7:00 AM, then
    ''' selects it and puts the cursor in its date cell.
    ''' </summary>
    Private Sub AddBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddBTN.Click
        'insert a row at the end
        dgPrepDetail.Rows.Insert(dgPrepDetail.RowCount)
        Dim lngRow = dgPrepDetail.RowCount - 1
        ' Now carries the time of day, but DoesDateExist compares short date strings only, so the
        ' time part does not affect conflict checks.
        dgPrepDetail.Rows(lngRow).Cells(CInt(InOutCol.TheDate)).Value = Now
        dgPrepDetail.Update()

        dgPrepDetail.Rows(lngRow).Selected = True
        ' 7:00 AM must match the display text of a time entry, which holds under a culture whose
        ' short time gives that text for 07:00. Out1 stays empty, so saving this row unchanged
        ' fails ValidateEntry with the out(1) message.
        dgPrepDetail.Rows(lngRow).Cells(CInt(InOutCol.In1)).Value = "7:00 AM"
        ' Putting the current cell on column 0 lets the user change the date right away.
        dgPrepDetail.CurrentCell = dgPrepDetail.Rows(lngRow).Cells(0)
    End Sub
    ''' <summary>
    ''' Asks for confirmation with a list of every selected Detail row, then removes those rows.
    ''' With no row selected, it only shows a hint.
    ''' </summary>
    Private Sub DeleteBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBTN.Click
        Dim strDate As String
        Dim thisdate As String
        Dim newRow As New DataGridViewRow()
        Dim introwCount As Integer

        ' GetRowCount with Selected counts whole selected rows, so selecting single cells counts
        ' as zero and leads to the hint.
        introwCount = dgPrepDetail.Rows.GetRowCount(DataGridViewElementStates.Selected)

        If introwCount > 0 Then
            ' create a StringBuilder instance
            Dim selectionMade As DialogResult
            Dim sb As New StringBuilder
            sb.Append("Delete These Detail Schedule Day: ")
            sb.Append(vbCrLf)

            For intCounter As Integer = 0 To introwCount - 1 Step 1
                ' Each line of the prompt shows column 0 and column 1, the date and the first in
                ' time, converted with CStr, so a Date value appears in the culture's date format.
                strDate = CStr(dgPrepDetail.Rows(dgPrepDetail.SelectedRows(intCounter).Index).Cells(0).Value)
                sb.Append("Date: " & strDate)
                sb.Append(" - In Time(1): ")
                thisdate = CStr(dgPrepDetail.Rows(dgPrepDetail.SelectedRows(intCounter).Index).Cells(1).Value)
                sb.Append(thisdate)
                sb.Append(".")
                sb.Append(vbCrLf)
            Next
            ' The box has only Yes and No buttons; any answer but Yes returns before anything is
            ' removed.
            selectionMade = MessageBox.Show(sb.ToString, "Delete Detail Dates", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
            If selectionMade = DialogResult.Cancel Then
                Exit Sub
            ElseIf selectionMade = DialogResult.No Then
                Exit Sub
            ElseIf selectionMade = DialogResult.Yes Then
            End If

            Dim row As DataGridViewRow
            ' Every selected row is removed, and the remaining rows keep their order.
            For Each row In dgPrepDetail.SelectedRows
                'remove only if there is one or more rows in the grid
                If dgPrepDetail.Rows.Count > 0 Then
                    dgPrepDetail.Rows.Remove(row)
                End If

            Next

        Else
            MessageBox.Show("Please select a row (Date) to delete!", "Corvane Preparer Schedule", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
    ''' <summary>
    ''' Closes without writing, so unsaved grid edits are lost.
    ''' </summary>
    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.Close()
    End Sub
#End Region

#Region "Save Schedule, validate data entry, convert to schedule setting object"
    ''' <summary>
    ''' The form stays open when SaveSchedule returns False, after a declined prompt or a failed
    ''' row, so the user can correct the grids.
    ''' </summary>
    Private Sub OkBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBTN.Click
        If SaveSchedule() Then
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Picks the scope from the three radio buttons and asks for confirmation for the two
    ''' all-preparer scopes. It then builds and validates the records once and writes them to one or
    ''' many files. Returns False without writing when the user declines, when no button is checked,
    ''' or when a row fails validation; True means the chosen writes ran.
    ''' </summary>
    Private Function SaveSchedule() As Boolean
        Dim FileName = PrepScheduleFile
        Dim sErrorMessage As String = ""
        'error/state a true
        Dim bValidate As Boolean = True

        Dim Stype As SaveType
        ' The current-preparer scope is not confirmed and writes only PrepScheduleFile.
        If rbSaveForThisPreparer.Checked Then
            Stype = SaveType.SaveOneprep
        ElseIf rbAllPreparersWOScheds.Checked Then
            Dim sMsg = ""
            sMsg = "Schedules will be created for all Preparers without current schedules based on the current view (Standard and Detail views)." & System.Environment.NewLine & "Do you wish to continue?"
            Dim sMsgResult = MsgBox(sMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Corvane Scheduler")
            If sMsgResult = MsgBoxResult.Yes Then
                Stype = SaveType.SaveAllPrepsWOScheds
            Else
                Return False
            End If
        ElseIf rbSaveAllPreparers.Checked Then
            Dim sMsg = ""
            sMsg = "Schedules will be created for all Preparers based on the current view (Standard and Detail views)." & System.Environment.NewLine & "The Existing Preparer schedules will be replaced with this schedule." & System.Environment.NewLine & "Do you wish to continue?"
            Dim sMsgResult = MsgBox(sMsg, MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Corvane Scheduler")
            If sMsgResult = MsgBoxResult.Yes Then
                Stype = SaveType.SaveAllPreps
            Else
                Return False
            End If
        Else
            Return False
        End If

        ' Validation happens once, before any file is written, so one bad row leaves every file as
        ' it was.
        If SetSaveSchedule() Then
            Select Case Stype
                Case Is = SaveType.SaveOneprep
                    'single preparer schedule
                    WritePrepSchedule(FileName)
                    Exit Select
                Case Is = SaveType.SaveAllPrepsWOScheds
                    ' Returns one entry per preparer listed in the owner window, with a flag
                    ' telling whether its file exists. Only preparers without a file are written,
                    ' but the whole list goes to the result dialog. With an empty list, neither
                    ' writes nor the dialog happen.
                    Dim lstListPrepWOSched = LoadPrepListFileCheck()
                    If lstListPrepWOSched.Count > 0 Then
                        For Each PrepFileItem In lstListPrepWOSched
                            If PrepFileItem.PrepFileExist = False Then
                                WritePrepSchedule(PrepFileItem.PrepFileName)
                            End If
                        Next
                        'Show results, preps with WO schedules were created.
                        Dim dlgPrepList = New PrepListDisplayFromSave()
                        ' The cast maps SaveAllPrepsWOScheds by its value, 1, onto the dialog's
                        ' own enum.
                        Dim selectionMade As DialogResult = dlgPrepList.ShowDialog(lstListPrepWOSched, CType(Stype, PrepListDisplayFromSave.SaveType))
                    End If
                    Exit Select
                Case Is = SaveType.SaveAllPreps
                    ' Writes the same records to every listed preparer's file, replacing any
                    ' schedule it held. admin was added only to cbPrep, so it is written here only
                    ' if the owner's list also contains it.
                    Dim lstListPrep = LoadPrepListFileCheck()
                    If lstListPrep.Count > 0 Then
                        For Each PrepFileItem In lstListPrep
                            WritePrepSchedule(PrepFileItem.PrepFileName)
                        Next
                        'Show results, preps were updated with new schedules.
                        Dim dlgPrepList = New PrepListDisplayFromSave()
                        Dim selectionMade As DialogResult = dlgPrepList.ShowDialog(lstListPrep, CType(Stype, PrepListDisplayFromSave.SaveType))
                    End If
                    Exit Select
            End Select

            Return True
        Else
            Return False
        End If

    End Function
    ''' <summary>
    ''' Checks one grid row before it is saved; iGrid 1 is the Standard grid and 2 the Detail grid.
    ''' At the first problem it returns False with sErrorMessage set and the row selected. The
    ''' checks run in order: a parsable date on Detail rows, times never going backwards from one
    ''' column to the next, and each in/out pair either fully filled or fully empty.
    ''' </summary>
    Private Function ValidateEntry(ByRef sErrorMessage As String, ByRef row As DataGridViewRow, ByVal iGrid As Integer, ByRef schedSettingItem As PrepSchedule) As Boolean
        Dim bValid As Boolean = True
        Dim sout As String
        Dim sInTime As String
        Dim sTime As String
        Dim sOldOut As String
        Dim dtOld As Date = CDate("01/01/1900 ")
        Dim st As String = CStr(" on the Regular Schedule.")
        'clear selection if any
        If iGrid = 1 Then dgPrepStandard.ClearSelection()
        ' Detail rows must carry a date that IsDate accepts, and the message suffix switches to
        ' the Detail wording.
        If iGrid = 2 Then
            dgPrepDetail.ClearSelection()
            st = CStr(" on the Detail Schedule.")
            'get DATE
            sTime = CStr(row.Cells(CInt(InOutCol.TheDate)).Value)
            If IsDate(sTime) = False Then
                sErrorMessage = "Please enter valid date" & st
                'find this record and display it to the operator
                row.Selected = True
                row.Cells(CInt(InOutCol.TheDate)).Selected = True
                Return False
            End If
        End If

        ' Compares each column from 2 to 8 with the one to its left, which checks Out against In
        ' inside a pair and also the next In against the previous Out. Both grids have nine
        ' columns, so the Standard grid's count serves for either.
        For intCol As Integer = 2 To dgPrepStandard.ColumnCount - 1 Step 1
            sout = CStr(row.Cells(intCol).Value)
            sInTime = CStr(row.Cells(intCol - 1).Value)
            Dim stypeErrorMsg As String
            ' The label alternates with column parity. The number in the message is Int(intCol /
            ' 2), so columns 2 and 3 both report 1 and column 8 reports 4.
            If (intCol - 1) Mod 2 = 0 Then
                'this is an OUT time
                stypeErrorMsg = "Out Time"
            Else
                stypeErrorMsg = "In Time"
            End If
            'check for nulls
            If IsNothing(sout) = True Then
            ElseIf sout.Trim = "" Then
            Else
                'Ok, convert to times and check for time validity
                If IsNothing(sInTime) = True Then
                    ' A filled column whose left neighbour is empty fails here, for example an
                    ' Out1 without In1, or an In2 picked while Out1 is blank.
                    sErrorMessage = String.Format("Please enter valid {0} ({1}) {2}", stypeErrorMsg, Int(intCol / 2), st)
                    row.Selected = True
                    Return False
                End If
                If sInTime.Trim = "" Then
                    sErrorMessage = String.Format("Please enter valid {0} ({1}) {2}", stypeErrorMsg, Int(intCol / 2), st)
                    row.Selected = True
                    Return False
                End If
                'convert
                Dim intHr = CLng(sout.Substring(0, sout.IndexOf(":")))
                ' The hour is the text before the colon: PM adds 12 except at 12, and 12 AM
                ' becomes 0. The minutes are the two characters after the colon. For example, 1:30
                ' PM gives 13 and 30, and 12:15 AM gives 0 and 15.
                If sout.Contains("PM") And Not intHr = 12 Then intHr = intHr + 12
                If sout.Contains("AM") And intHr = 12 Then intHr = 0
                Dim intMn = CLng(sout.Substring(sout.IndexOf(":") + 1, 2))

                ' Both times are placed on the same fixed day, so only the time of day is
                ' compared.
                Dim sdate As Date = New Date(2016, 1, 1)
                sdate = sdate.AddHours(intHr)
                sdate = sdate.AddMinutes(intMn)

                intHr = CLng(sInTime.Substring(0, sInTime.IndexOf(":")))
                If sInTime.Contains("PM") And Not intHr = 12 Then intHr = intHr + 12
                If sInTime.Contains("AM") And intHr = 12 Then intHr = 0
                intMn = CLng(sInTime.Substring(sInTime.IndexOf(":") + 1, 2))

                Dim sdate2 As Date = New Date(2016, 1, 1)
                sdate2 = sdate2.AddHours(intHr)
                sdate2 = sdate2.AddMinutes(intMn)

                ' Equal times pass; only an earlier right-hand time fails. For example, In1 9:00
                ' AM, Out1 5:00 PM and In2 1:00 PM fail at column 3, because 13:00 is before
                ' 17:00.
                If sdate < sdate2 Then
                    sErrorMessage = String.Format("Please enter valid {0} ({1}) for {3} {2}", stypeErrorMsg, Int((intCol / 2)), st, row.Cells(0).Value)
                    row.Selected = True
                    Return False
                End If

            End If
        Next

        'ok, check for the first in and out
        sTime = CStr(row.Cells(CInt(InOutCol.In1)).Value)
        sOldOut = CStr(row.Cells(CInt(InOutCol.Out1)).Value)
        ' On a Detail row with In1 and Out1 both Nothing, the remaining checks are skipped and the
        ' record's first pair becomes 00:00 to 00:00, a date with no hours. By this point
        ' SetSaveSchedule has already turned none cells into Nothing, so picking none for both
        ' lands here.
        If iGrid = 2 Then
            If sTime Is Nothing And sOldOut Is Nothing Then
                'intentionally blank the row for this date.
                schedSettingItem.in1 = "00:00"
                schedSettingItem.out1 = "00:00"
                Return True
            End If
        End If

        ' Empty or whitespace text counts the same as Nothing for the pair check.
        If Not (sTime Is Nothing) Then
            If sTime.Trim = "" Then sTime = Nothing
        End If
        If Not (sOldOut Is Nothing) Then
            If sOldOut.Trim = "" Then sOldOut = Nothing
        End If
        'both null is ok
        If sTime Is Nothing And sOldOut Is Nothing Then
        ElseIf sTime Is Nothing And Not sOldOut Is Nothing Then
            sErrorMessage = "Please enter valid in(1) time" & st
            row.Selected = True
            Return False
        ElseIf Not sTime Is Nothing And sOldOut Is Nothing Then
            sErrorMessage = "Please enter valid out(1) time" & st
            row.Selected = True
            Return False
        End If
        ' Pairs 2 to 4 repeat the pair 1 rule. The Detail early return above looks only at pair 1.
        sTime = CStr(row.Cells(CInt(InOutCol.In2)).Value)
        sOldOut = CStr(row.Cells(CInt(InOutCol.Out2)).Value)
        If Not (sTime Is Nothing) Then
            If sTime.Trim = "" Then sTime = Nothing
        End If
        If Not (sOldOut Is Nothing) Then
            If sOldOut.Trim = "" Then sOldOut = Nothing
        End If
        If sTime Is Nothing And sOldOut Is Nothing Then
        ElseIf sTime Is Nothing And Not sOldOut Is Nothing Then
            sErrorMessage = "Please enter valid in(2) time" & st
            row.Selected = True
            Return False
        ElseIf Not sTime Is Nothing And sOldOut Is Nothing Then
            sErrorMessage = "Please enter valid out(2) time" & st
            row.Selected = True
            Return False
        End If
        sTime = CStr(row.Cells(CInt(InOutCol.In3)).Value)
        sOldOut = CStr(row.Cells(CInt(InOutCol.Out3)).Value)
        If Not (sTime Is Nothing) Then
            If sTime.Trim = "" Then sTime = Nothing
        End If
        If Not (sOldOut Is Nothing) Then
            If sOldOut.Trim = "" Then sOldOut = Nothing
        End If
        If sTime Is Nothing And sOldOut Is Nothing Then
        ElseIf sTime Is Nothing And Not sOldOut Is Nothing Then
            sErrorMessage = "Please enter valid in(3) time" & st
            row.Selected = True
            Return False
        ElseIf Not sTime Is Nothing And sOldOut Is Nothing Then
            sErrorMessage = "Please enter valid out(3) time" & st
            row.Selected = True
            Return False
        End If

        sTime = CStr(row.Cells(CInt(InOutCol.In4)).Value)
        sOldOut = CStr(row.Cells(CInt(InOutCol.Out4)).Value)
        If Not (sTime Is Nothing) Then
            If sTime.Trim = "" Then sTime = Nothing
        End If
        If Not (sOldOut Is Nothing) Then
            If sOldOut.Trim = "" Then sOldOut = Nothing
        End If
        If sTime Is Nothing And sOldOut Is Nothing Then
        ElseIf sTime Is Nothing And Not sOldOut Is Nothing Then
            sErrorMessage = "Please enter valid in(4) time" & st
            row.Selected = True
            Return False
        ElseIf Not sTime Is Nothing And sOldOut Is Nothing Then
            sErrorMessage = "Please enter valid out(4) time" & st
            row.Selected = True
            Return False
        End If
        ' bValid is never changed, so reaching this line means every check passed.
        Return bValid
    End Function
#End Region

#Region "Read Schedule"
    ''' <summary>
    ''' Loads PrepScheduleFile through PrepScheduleWork. When the read succeeds and the file is not
    ''' all zero times, regular records fill the Standard rows by weekday and special records become
    ''' Detail rows by date. A failed read leaves the grids as they were apart from the final sort,
    ''' and a blank schedule returns before sorting.
    ''' </summary>
    Private Sub ReadSchedule()
        'read current schedule
        Dim psw As New PrepScheduleWork
        Dim aryStruct(0) As PrepSchedule
        Dim FileName = PrepScheduleFile
        Dim row = 0
        Dim lastdate As Date = CDate("01/01/1900")
        Dim lstReg As List(Of PrepDayAvailable) = Nothing
        Dim lstSpecial As List(Of PrepDayAvailable) = Nothing
        Dim bisBlankFile As Boolean = False
        ' After a successful read the records are in aryStruct, which the checks below use.
        If psw.ReadPrepScheduleSettings(aryStruct, FileName, False, bisBlankFile) Then
            ' A file holding only 00:00 times returns here, leaving the freshly built grids with
            ' no times.
            If IsBlankSchedule(aryStruct) = True Then
                Return
            End If
            If aryStruct.Count > -1 Then
                'get regular schedule by day
                lstReg = psw.GetRegularSchedule(aryStruct)
                'special days
                lstSpecial = psw.GetSpecialSchedule(aryStruct)
            End If


            'assign schedule to grid
            Dim lngDayToReplace As Integer
            ' Each regular item carries a day and a pair number InNum from 1 to 4. Its in and out
            ' text goes into that pair's two columns of the day's row, and any other InNum value
            ' is ignored.
            For Each PrepItem In lstReg
                ' Day 0 goes to row 6, Sunday, and any other day d goes to row d - 1, so 1 is
                ' Monday at row 0 and 6 is Saturday at row 5.
                If PrepItem.Day = 0 Then
                    lngDayToReplace = 7
                Else
                    lngDayToReplace = PrepItem.Day
                End If
                Dim strIn = ""
                Dim strOut = ""
                ' An InTime left at its default value shows none in both cells of the pair.
                ' Otherwise both times are shown in short-time format, the same text the combo
                ' columns offer.
                If PrepItem.InTime = Nothing And PrepItem.InTime = Nothing Then
                    strIn = "none"
                    strOut = "none"
                Else
                    strIn = PrepItem.InTime.ToString("t")
                    strOut = PrepItem.OutTime.ToString("t")
                End If

                Select Case PrepItem.InNum
                    Case Is = 1
                        'in time
                        dgPrepStandard.Rows(CInt(lngDayToReplace - 1)).Cells(CInt(InOutCol.In1)).Value = strIn
                        'out time
                        dgPrepStandard.Rows(CInt(lngDayToReplace - 1)).Cells(CInt(InOutCol.Out1)).Value = strOut
                        Exit Select
                    Case Is = 2
                        'in time
                        dgPrepStandard.Rows(CInt(lngDayToReplace - 1)).Cells(CInt(InOutCol.In2)).Value = strIn
                        'out time
                        dgPrepStandard.Rows(CInt(lngDayToReplace - 1)).Cells(CInt(InOutCol.Out2)).Value = strOut
                        Exit Select
                    Case Is = 3
                        'in time
                        dgPrepStandard.Rows(CInt(lngDayToReplace - 1)).Cells(CInt(InOutCol.In3)).Value = strIn
                        'out time
                        dgPrepStandard.Rows(CInt(lngDayToReplace - 1)).Cells(CInt(InOutCol.Out3)).Value = strOut
                        Exit Select
                    Case Is = 4
                        'in time
                        dgPrepStandard.Rows(CInt(lngDayToReplace - 1)).Cells(CInt(InOutCol.In4)).Value = strIn
                        'out time
                        dgPrepStandard.Rows(CInt(lngDayToReplace - 1)).Cells(CInt(InOutCol.Out4)).Value = strOut
                        Exit Select
                End Select
            Next

            ' A special item starts a new Detail row whenever its date differs from the previous
            ' item's, so items for one date must arrive together to share a row. For example, two
            ' items on the same day with InNum 1 and 2 fill pairs 1 and 2 of one row.
            For Each PrepItem In lstSpecial

                ' lastdate starts at 1/1/1900, so the first item always opens a row unless it
                ' carries that date.
                If Not lastdate = PrepItem.DetailDate Then
                    'insert rows
                    dgPrepDetail.Rows.Insert(dgPrepDetail.RowCount)
                    row = dgPrepDetail.RowCount - 1
                    dgPrepDetail.Rows(row).Cells(CInt(InOutCol.TheDate)).Value = PrepItem.DetailDate
                    dgPrepDetail.Update()
                End If

                Select Case PrepItem.InNum
                    Case Is = 1
                        'in time
                        dgPrepDetail.Rows(row).Cells(CInt(InOutCol.In1)).Value = PrepItem.InTime.ToString("t")
                        'out time
                        dgPrepDetail.Rows(row).Cells(CInt(InOutCol.Out1)).Value = PrepItem.OutTime.ToString("t")
                        Exit Select
                    Case Is = 2
                        'in time
                        dgPrepDetail.Rows(row).Cells(CInt(InOutCol.In2)).Value = PrepItem.InTime.ToString("t")
                        'out time
                        dgPrepDetail.Rows(row).Cells(CInt(InOutCol.Out2)).Value = PrepItem.OutTime.ToString("t")
                        Exit Select
                    Case Is = 3
                        'in time
                        dgPrepDetail.Rows(row).Cells(CInt(InOutCol.In3)).Value = PrepItem.InTime.ToString("t")
                        'out time
                        dgPrepDetail.Rows(row).Cells(CInt(InOutCol.Out3)).Value = PrepItem.OutTime.ToString("t")
                        Exit Select
                    Case Is = 4
                        'in time
                        dgPrepDetail.Rows(row).Cells(CInt(InOutCol.In4)).Value = PrepItem.InTime.ToString("t")
                        'out time
                        dgPrepDetail.Rows(row).Cells(CInt(InOutCol.Out4)).Value = PrepItem.OutTime.ToString("t")
                        Exit Select
                End Select
                lastdate = PrepItem.DetailDate
            Next
        End If
        ' Sorting by the date column puts the Detail rows in ascending date order, whatever order
        ' the file had.
        dgPrepDetail.Sort(dgPrepDetail.Columns(CInt(InOutCol.TheDate)), System.ComponentModel.ListSortDirection.Ascending)
    End Sub
    ''' <summary>
    ''' Returns True when every record has all eight times equal to 00:00; the first record with any
    ''' other value makes it False. An empty array returns False, because the loop never runs.
    ''' </summary>
    Private Function IsBlankSchedule(ByRef settings As PrepSchedule()) As Boolean
        'Returns true if the current preparer schedule setting is setup by mistake.
        'If True, that means that there are no schedules in the file and must be setup
        Dim bisBlank = False
        Dim sZero As String = "00:00"
        If settings.Count > -1 Then
            ' For example, two records that are both all 00:00 give True, but if the second has
            ' in1 09:00 the result is False.
            For Each setting In settings
                If setting.in1 = sZero And setting.out1 = sZero And setting.in2 = sZero And setting.out2 = sZero And setting.in3 = sZero And setting.out3 = sZero And setting.in4 = sZero And setting.out4 = sZero Then
                    bisBlank = True
                Else
                    bisBlank = False
                    Exit For
                End If
            Next
        Else
            bisBlank = True
        End If
        Return bisBlank
    End Function
#End Region

#Region "Apply Times to Grid"
    ''' <summary>
    ''' After a Yes answer, copies the Standard tab pickers into every checked weekday row; with no
    ''' day checked it only warns. GoSetStand clears each chosen row first, so pairs left unpicked
    ''' end up empty.
    ''' </summary>
    Private Sub btnStandard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStandard.Click
        Dim sMessage As New StringBuilder
        Dim selectionMade As DialogResult
        sMessage.Append("Are you sure that you want to apply these selections to the standard schedule?")
        selectionMade = MessageBox.Show(sMessage.ToString, "Corvane Preparer Schedule Setup", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
        If selectionMade = DialogResult.Cancel Then
            Exit Sub
        ElseIf selectionMade = DialogResult.No Then
            Exit Sub
        ElseIf selectionMade = DialogResult.Yes Then

        End If

        If chkMondayStand.Checked = False And chkTuesdayStand.Checked = False And chkWednesdayStand.Checked = False And chkThursdayStand.Checked = False And chkFridayStand.Checked = False And chkSaturdayStand.Checked = False And chkSundayStand.Checked = False Then
            MessageBox.Show("Please check the days that you want to apply these times to.", "Corvane Preparer Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If
        ' Rebuilding an empty grid guarantees that rows 0 to 6 exist before they are indexed
        ' below.
        If dgPrepStandard.Rows.Count = 0 Then InitDataGridStandard()
        ' Row indexes follow DayRow, from 0 for Monday through 6 for Sunday.
        If chkMondayStand.Checked Then
            GoSetStand(dgPrepStandard.Rows(0), False, Date.MinValue)
        End If
        If chkTuesdayStand.Checked Then
            GoSetStand(dgPrepStandard.Rows(1), False, Date.MinValue)
        End If
        If chkWednesdayStand.Checked Then
            GoSetStand(dgPrepStandard.Rows(2), False, Date.MinValue)
        End If
        If chkThursdayStand.Checked Then
            GoSetStand(dgPrepStandard.Rows(3), False, Date.MinValue)
        End If
        If chkFridayStand.Checked Then
            GoSetStand(dgPrepStandard.Rows(4), False, Date.MinValue)
        End If
        If chkSaturdayStand.Checked Then
            GoSetStand(dgPrepStandard.Rows(5), False, Date.MinValue)
        End If
        If chkSundayStand.Checked Then
            GoSetStand(dgPrepStandard.Rows(6), False, Date.MinValue)
        End If

    End Sub
    ''' <summary>
    ''' Writes the Standard pickers into one row. Unlike GoSet, it blanks the eight time cells
    ''' first, so an unselected picker empties its cell instead of keeping the old time. The date
    ''' parameters matter only when bDetail is True and TheDate is not Date.MinValue, which
    ''' btnStandard_Click never passes.
    ''' </summary>
    Private Sub GoSetStand(ByRef row As DataGridViewRow, ByVal bDetail As Boolean, ByVal TheDate As Date)

        ClearRow(row)

        If Not (cbIn1Stand.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.In1)).Value = cbIn1Stand.SelectedItem.ToString
        If Not (cbOut1Stand.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.Out1)).Value = cbOut1Stand.SelectedItem.ToString
        If Not (cbIn2Stand.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.In2)).Value = cbIn2Stand.SelectedItem.ToString
        If Not (cbOut2Stand.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.Out2)).Value = cbOut2Stand.SelectedItem.ToString
        If Not (cbIn3Stand.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.In3)).Value = cbIn3Stand.SelectedItem.ToString
        If Not (cbOut3Stand.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.Out3)).Value = cbOut3Stand.SelectedItem.ToString
        If Not (cbIn4Stand.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.In4)).Value = cbIn4Stand.SelectedItem.ToString
        If Not (cbOut4Stand.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.Out4)).Value = cbOut4Stand.SelectedItem.ToString

        If bDetail Then
            If Not TheDate = Date.MinValue Then
                row.Cells(CInt(InOutCol.TheDate)).Value = TheDate
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets columns 1 to 8 to an empty string and keeps column 0, the day name.
    ''' </summary>
    Private Sub ClearRow(ByRef row As DataGridViewRow)
        For intcol = 1 To dgPrepStandard.ColumnCount - 1
            row.Cells(intcol).Value = ""
        Next
    End Sub
    ''' <summary>
    ''' Copies the Detail pickers into a row; a picker with no selection leaves its cell as it was,
    ''' which for a newly inserted row means empty. With bDetail True and a real date, the date cell
    ''' is set to TheDate, including its time of day.
    ''' </summary>
    Private Sub GoSet(ByRef row As DataGridViewRow, ByVal bDetail As Boolean, ByVal TheDate As Date)
        If Not (cbIn1.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.In1)).Value = cbIn1.SelectedItem.ToString
        If Not (cbOut1.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.Out1)).Value = cbOut1.SelectedItem.ToString
        If Not (cbIn2.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.In2)).Value = cbIn2.SelectedItem.ToString
        If Not (cbOut2.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.Out2)).Value = cbOut2.SelectedItem.ToString
        If Not (cbIn3.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.In3)).Value = cbIn3.SelectedItem.ToString
        If Not (cbOut3.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.Out3)).Value = cbOut3.SelectedItem.ToString
        If Not (cbIn4.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.In4)).Value = cbIn4.SelectedItem.ToString
        If Not (cbOut4.SelectedItem Is Nothing) Then row.Cells(CInt(InOutCol.Out4)).Value = cbOut4.SelectedItem.ToString

        If bDetail Then
            If Not TheDate = Date.MinValue Then
                row.Cells(CInt(InOutCol.TheDate)).Value = TheDate
            End If
        End If
    End Sub
    ''' <summary>
    ''' After a Yes answer, applies the Detail pickers to every date from Begin to End whose weekday
    ''' is checked, provided Begin is not after End and at least one day is checked. GoSetDetailAll
    ''' does the row work; afterwards the grid is sorted by date and its first row selected.
    ''' </summary>
    Private Sub btnDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDetail.Click
        Dim newDayList As New List(Of DetailData)
        Dim tempDetailDailyListVar As DetailData = Nothing
        Dim sMessage As New StringBuilder
        Dim selectionMade As DialogResult
        sMessage.Append("Are you sure that you want to apply these selections to the detail schedule?")
        selectionMade = MessageBox.Show(sMessage.ToString, "Corvane Preparer Schedule Setup", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)

        If selectionMade = DialogResult.Cancel Then
            Exit Sub
        ElseIf selectionMade = DialogResult.No Then
            Exit Sub
        ElseIf selectionMade = DialogResult.Yes Then

        End If

        Dim dtBeg = BeginDateDTP.Value
        Dim dtEnd = EndDateDTP.Value
        Dim CurDate As Date = Date.MinValue
        Dim bSuccess As Boolean = True

        ' Full date-and-time values are compared here, while GoSetDetailAll's loop looks only at
        ' calendar dates.
        If dtBeg > dtEnd Then
            MessageBox.Show("The Begin Date must be earlier than the End date.", "Corvane Preparer Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        If chkMonday.Checked = False And chkTuesday.Checked = False And chkWednesday.Checked = False And chkThursday.Checked = False And chkfriday.Checked = False And chkSaturday.Checked = False And chkSunday.Checked = False Then
            MessageBox.Show("Please check the days that you want to apply these times to.", "Corvane Preparer Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' bChangeAllFutureDates is False on entry here, so the first conflict always prompts.
        GoSetDetailAll()

        ' The reset means a remembered choice from the conflict dialog covers only the run just
        ' finished.
        bChangeAllFutureDates = False
        'clean up, sort the grid by date
        dgPrepDetail.Sort(dgPrepDetail.Columns(CInt(InOutCol.TheDate)), System.ComponentModel.ListSortDirection.Ascending)
        'clear the selection highlight and select first date added
        If dgPrepDetail.Rows.Count > 0 Then
            ' After the sort, row 0 holds the earliest date, which is not necessarily one just
            ' added.
            dgPrepDetail.ClearSelection()
            dgPrepDetail.Rows(0).Selected = True
        End If
    End Sub
    ''' <summary>
    ''' Returns the index of the first Detail row whose date has the same short date string as
    ''' sDate, or -1 when none does. The new-row placeholder is skipped and the time of day is
    ''' ignored, so rows at 9:00 and 17:00 on the same day both match.
    ''' </summary>
    Private Function DoesDateExist(ByVal sDate As Date) As Integer
        'this functions checkes if a date already exists before adding another date to the data grid
        Dim listRows As List(Of DataGridViewRow) = (From r As DataGridViewRow In dgPrepDetail.Rows.Cast(Of DataGridViewRow)()
                                                    Where Not r.IsNewRow AndAlso CDate(r.Cells("Date").Value.ToString()).ToShortDateString() = sDate.ToShortDateString()).ToList()
        If Not listRows Is Nothing Then
            If listRows.Count > 0 Then
                Return listRows(0).Index
            Else
                Return -1
            End If
        Else
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Single-weekday form of GoSetDetailAll. Day is compared with CurDate.DayOfWeek, where 0 is
    ''' Sunday and 6 is Saturday, and the date walk, conflict prompt and row insertion work the same
    ''' way.
    ''' </summary>
    Private Sub GoSetDetail(ByVal Day As Integer)
        Try

            Dim dtBeg = BeginDateDTP.Value
            Dim dtEnd = EndDateDTP.Value
            Dim CurDate As Date = Date.MinValue
            Dim bSuccess As Boolean = True
            Dim intDaysGetBeg As Integer
            bSuccess = True
            intDaysGetBeg = 0
            Do While bSuccess
                CurDate = dtBeg.AddDays(intDaysGetBeg)
                If Not (CurDate.Date < dtEnd.Date) Then
                    bSuccess = False
                End If

                ' Only dates falling on weekday Day are acted on; other dates in the range are
                ' passed over.
                If CurDate.DayOfWeek = Day Then
                    Dim indexrowRepl = DoesDateExist(CurDate)
                    If indexrowRepl > -1 Then
                        'Are you sure you want to replace this date?

                        If Not bChangeAllFutureDates Then
                            Dim sText As New StringBuilder
                            sText.Append("Do we replace the existing schedule for ")
                            sText.Append(CurDate.ToShortDateString & "?")

                            Dim sCaption As String = "Conflict Exists"
                            Dim MsgBox As New MsgBoxCustom(sText.ToString, sCaption, MessageBoxIcon.Warning)
                            MsgBox.SetButtons(New String() {"Yes", "No"})
                            MsgBox.SetRadio1("Continue prompting for each conflicting preparer schedule date.", True)
                            MsgBox.SetRadio2("Change all future preparer schedule conflicting dates.", False)
                            MsgBox.SetMinSize(200, 150)
                            ' Call Showdialog on the customized version of MsgBox
                            MsgBox.ShowDialog(CType(Me, IWin32Window))
                            ' Get the value of the DialogBoxResult property.
                            Dim result As DialogBoxResult
                            result = CType(MsgBox.DialogBoxResult, DialogBoxResult)
                            Dim resultRadio = CType(MsgBox.DialogRadioResult, DialogRadioResult)
                            ' Determine which button the user selected
                            Select Case result
                                Case DialogBoxResult.Button1
                                    'Update the current (If exists) record just found
                                    'Yes, remove this record
                                    Select Case resultRadio
                                        Case DialogRadioResult.RadioButton1
                                            bChangeAllFutureDates = False
                                        Case DialogRadioResult.RadioButton2
                                            'Change ALL conflicting dates
                                            bChangeAllFutureDates = True
                                            resultChangeAllFutureDates = result
                                    End Select
                                    dgPrepDetail.Rows.RemoveAt(indexrowRepl)
                                Case DialogBoxResult.Button2
                                    'No, do not remove this row
                                    Select Case resultRadio
                                        Case DialogRadioResult.RadioButton1
                                            bChangeAllFutureDates = False
                                        Case DialogRadioResult.RadioButton2
                                            'Change ALL conflicting dates
                                            bChangeAllFutureDates = True
                                            resultChangeAllFutureDates = result
                                    End Select
                                    'Skip this row.
                                    intDaysGetBeg += 1
                                    Continue Do
                                Case DialogBoxResult.Button3

                            End Select
                        Else
                            'Renew the existing values
                            Select Case resultChangeAllFutureDates
                                Case DialogBoxResult.Button1
                                    'Yes, remove this record
                                    dgPrepDetail.Rows.RemoveAt(indexrowRepl)
                                Case DialogBoxResult.Button2
                                    'No, do not remove this row
                                    intDaysGetBeg += 1
                                    Continue Do
                            End Select
                        End If
                    End If
                    'insert a row for this date
                    dgPrepDetail.Rows.Insert(dgPrepDetail.RowCount)
                    Dim lngRow = dgPrepDetail.RowCount - 1
                    GoSet(dgPrepDetail.Rows(lngRow), True, CurDate)

                End If

                intDaysGetBeg += 1
            Loop

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Walks the range from Begin one day at a time and, for every date whose weekday box is
    ''' checked, appends a Detail row that GoSet fills. A date that already has a row is either
    ''' replaced or skipped, as the conflict dialog or the remembered choice decides. Any exception
    ''' is shown in a message box, and rows inserted before it stay in the grid.
    ''' </summary>
    Private Sub GoSetDetailAll()
        Try

            Dim dtBeg = BeginDateDTP.Value
            Dim dtEnd = EndDateDTP.Value
            Dim CurDate As Date = Date.MinValue
            Dim bSuccess As Boolean = True
            Dim intDaysGetBeg As Integer
            bSuccess = True
            intDaysGetBeg = 0
            ' Runs to the first date not earlier than End's date, and that date is still processed.
            ' Only the calendar date counts, so Begin Mon 9:00 with End Wed 9:00 or Wed 10:00
            ' covers Mon to Wed.
            Do While bSuccess
                ' AddDays keeps Begin's time of day, so every new row's date carries that time.
                CurDate = dtBeg.AddDays(intDaysGetBeg)
                If Not CurDate.Date < dtEnd.Date Then
                    bSuccess = False
                End If

                ' And binds tighter than Or, so each line is one weekday test, and the date
                ' qualifies when any line holds.
                If CurDate.DayOfWeek = DayOfWeek.Monday And chkMonday.Checked = True Or
                    CurDate.DayOfWeek = DayOfWeek.Tuesday And chkTuesday.Checked = True Or
                    CurDate.DayOfWeek = DayOfWeek.Wednesday And chkWednesday.Checked = True Or
                    CurDate.DayOfWeek = DayOfWeek.Thursday And chkThursday.Checked = True Or
                    CurDate.DayOfWeek = DayOfWeek.Friday And chkfriday.Checked = True Or
                    CurDate.DayOfWeek = DayOfWeek.Saturday And chkSaturday.Checked = True Or
                    CurDate.DayOfWeek = DayOfWeek.Sunday And chkSunday.Checked = True Then
                    'check if date exists
                    Dim indexrowRepl = DoesDateExist(CurDate)
                    ' A date already in the grid is a conflict; without a remembered choice, the
                    ' user is asked what to do.
                    If indexrowRepl > -1 Then
                        'Are you sure you want to replace this date?

                        If Not bChangeAllFutureDates Then
                            Dim sText As New StringBuilder
                            sText.Append("Do we replace the existing schedule for ")
                            sText.Append(CurDate.ToShortDateString & "?")

                            Dim sCaption As String = "Conflict Exists"
                            ' The custom box shows Yes and No plus two radio choices. The first
                            ' radio, preselected, keeps prompting for later conflicts; the second
                            ' remembers this answer for the rest of the run.
                            Dim MsgBox As New MsgBoxCustom(sText.ToString, sCaption, MessageBoxIcon.Warning)
                            MsgBox.SetButtons(New String() {"Yes", "No"})
                            MsgBox.SetRadio1("Continue prompting for each conflicting preparer schedule date.", True)
                            MsgBox.SetRadio2("Change all future preparer schedule conflicting dates.", False)
                            MsgBox.SetMinSize(200, 150)
                            ' Call Showdialog on the customized version of MsgBox
                            MsgBox.ShowDialog(CType(Me, IWin32Window))
                            ' Get the value of the DialogBoxResult property.
                            Dim result As DialogBoxResult
                            result = CType(MsgBox.DialogBoxResult, DialogBoxResult)
                            Dim resultRadio = CType(MsgBox.DialogRadioResult, DialogRadioResult)
                            ' Determine which button the user selected
                            Select Case result
                                ' Yes removes the existing row and then falls through to insert a
                                ' fresh one at the end, so the replaced date sits at the bottom
                                ' until the final sort.
                                Case DialogBoxResult.Button1
                                    'Update the current (If exists) record just found
                                    'Yes, remove this record
                                    Select Case resultRadio
                                        Case DialogRadioResult.RadioButton1
                                            bChangeAllFutureDates = False
                                        Case DialogRadioResult.RadioButton2
                                            'Change ALL conflicting dates
                                            bChangeAllFutureDates = True
                                            resultChangeAllFutureDates = result
                                    End Select
                                    dgPrepDetail.Rows.RemoveAt(indexrowRepl)
                                ' No keeps the existing row and skips this date.
                                Case DialogBoxResult.Button2
                                    'No, do not remove this row
                                    Select Case resultRadio
                                        Case DialogRadioResult.RadioButton1
                                            bChangeAllFutureDates = False
                                        Case DialogRadioResult.RadioButton2
                                            'Change ALL conflicting dates
                                            bChangeAllFutureDates = True
                                            resultChangeAllFutureDates = result
                                    End Select
                                    'Skip this row.
                                    intDaysGetBeg += 1
                                    ' Continue Do jumps past the increment at the bottom of the
                                    ' loop, so the skip path advances the day itself; without that
                                    ' increment the same date would be tried again and prompt
                                    ' again.
                                    Continue Do
                                Case DialogBoxResult.Button3

                            End Select
                        Else
                            'Renew the existing values
                            Select Case resultChangeAllFutureDates
                                ' With a remembered Yes, the existing row is removed without
                                ' asking and replaced below.
                                Case DialogBoxResult.Button1
                                    'Yes, remove this record
                                    dgPrepDetail.Rows.RemoveAt(indexrowRepl)
                                Case DialogBoxResult.Button2
                                    'No, do not remove this row
                                    intDaysGetBeg += 1
                                    Continue Do
                            End Select
                        End If
                    End If
                    'insert a row for this date
                    dgPrepDetail.Rows.Insert(dgPrepDetail.RowCount)
                    ' After the append, the new row is the last one, at index RowCount - 1.
                    Dim lngRow = dgPrepDetail.RowCount - 1
                    GoSet(dgPrepDetail.Rows(lngRow), True, CurDate)

                End If

                ' Normal advance to the next day.
                intDaysGetBeg += 1
            Loop

        Catch ex As Exception
            ' An error, such as a date cell that DoesDateExist cannot convert, ends the walk here
            ' with a message.
            MsgBox(ex.Message)
        End Try
    End Sub

#End Region

#Region "Change Preparer Selection and setup screen defaults"
    ''' <summary>
    ''' When the user picks another preparer, offers to save the current one, which PrepName still
    ''' names, and then loads the new one. Cancel, or a save that fails, leaves the grids and
    ''' PrepName on the old preparer even though cbPrep already shows the new name. No discards
    ''' unsaved edits.
    ''' </summary>
    Private Sub cbPrep_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPrep.SelectedIndexChanged
        If bOnLoad = True Then
            Exit Sub
        End If
        Dim sMessage As New StringBuilder
        Dim selectionMade As DialogResult
        sMessage.Append("Would you like to save the preparer schedules for: ")
        sMessage.Append(PrepName & "?")
        selectionMade = MessageBox.Show(sMessage.ToString, "Corvane Preparer Schedule Setup", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation)
        If selectionMade = DialogResult.Cancel Then
            Exit Sub
        ElseIf selectionMade = DialogResult.No Then
            'don't update rows
        ElseIf selectionMade = DialogResult.Yes Then
            ' SaveSchedule follows the scope radio buttons here too, so an all-preparer scope can
            ' be written from this prompt, and the form stays open afterwards.
            If SaveSchedule() Then
            Else
                Exit Sub
            End If
        End If
        'read the next prepare schedule is there is one
        PrepName = cbPrep.Text
        ' The path is rebuilt from schedDir by the same rule New uses.
        PrepScheduleFile = mainWindow.schedDir & PrepName & ".dsh"
        ' Both branches rebuild the grids and reset the Detail inputs. Only an existing file is
        ' read, so a preparer without one starts from an empty schedule.
        If My.Computer.FileSystem.FileExists(PrepScheduleFile) Then
            'read schedule
            InitDataGridStandard()
            InitDataGridDetail()
            ' setup
            InitDetailScreen()
            'read schedule
            ReadSchedule()
        Else
            'setup screen iwth defaults
            InitDataGridStandard()
            InitDataGridDetail()
            ' setup
            InitDetailScreen()
        End If

        ' The label shows the new name in upper case.
        lblPrepSelected.Text = "Schedule for: " & PrepName.ToUpper
        'focus to the first tab.
        TabControl1.SelectedTab = TabControl1.TabPages(0)
        TabControl1.TabPages(0).Focus()
    End Sub
    Private Sub Label23_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label23.Click

    End Sub
#End Region

#Region "Misc Events"
    ''' <summary>
    ''' Builds a help path next to the program folder, then calls the native GetHelp. The native
    ''' call receives only a fixed subject number and this form's handle.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        'help file name and path
        Dim strHLPPath As String = mainWindow.exeDir
        ' InStrRev gives the 1-based position of the last backslash, so Substring(0, lngpos) keeps
        ' everything up to and including it; for C:\App\prog.exe that is C:\App\. With no
        ' backslash the position is 0 and the prefix is empty.
        Dim lngpos As Integer
        'strip off the filename
        lngpos = InStrRev(strHLPPath, "\")
        'add the help file path
        strHLPPath = strHLPPath.Substring(0, lngpos) & "Help\CorvaneHlp.CHM"
        'subject ID to start on
        Dim Subject As Integer = 11405
        ' The handle goes through UInt32 and then Integer to fit the DLL signature. CInt throws
        ' OverflowException for a value above Integer.MaxValue.
        Dim fthWnd As UInt32
        fthWnd = CUInt(Me.Handle)
        Dim RetCodeAssigned = GetHelp(Subject, CInt(fthWnd))
    End Sub
    ''' <summary>
    ''' On Yes, ClearGrid blanks the Standard times and removes every Detail row. Nothing is written
    ''' to disk until a save.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        Dim s As New StringBuilder
        s.Append("Are you sure that you want to clear these selections on the standard schedule?")
        Dim result = MessageBox.Show(s.ToString, "Corvane Preparer Schedule Setup", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        If result = DialogResult.Cancel Then
            Exit Sub
        ElseIf result = DialogResult.No Then
            Exit Sub
        ElseIf result = DialogResult.Yes Then
            ClearGrid()
        End If
    End Sub
    ''' <summary>
    ''' Day names in column 0 survive. The empty strings left in the time cells count as no time in
    ''' ValidateEntry's checks.
    ''' </summary>
    Private Sub ClearGrid()
        For iRow = 0 To dgPrepStandard.RowCount - 1
            For intcol = 1 To dgPrepStandard.ColumnCount - 1
                dgPrepStandard.Rows(iRow).Cells(intcol).Value = ""
            Next
        Next
        dgPrepDetail.Rows.Clear()
    End Sub
#End Region

#Region "Combobox events"


    ''' <summary>
    ''' Opening In1's list always jumps its selection to index 28, 28 quarter hours after midnight,
    ''' replacing whatever was picked before. Each later box, when opened, copies the selection
    ''' index of the box before it, so the chain In1, Out1, In2 through Out4 starts near the
    ''' previous time.
    ''' </summary>
    Private Sub cbIn1Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn1Stand.DropDown
        'set time to 7:00 AM
        cbIn1Stand.SelectedIndex = 28
    End Sub

    Private Sub cbIn1Stand_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn1Stand.SelectedIndexChanged

    End Sub
    ''' <summary>
    ''' Out1 opens at In1's index, for example 36 when In1 shows 9:00 AM, and at -1, no selection,
    ''' when In1 has none.
    ''' </summary>
    Private Sub cbOut1Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut1Stand.DropDown
        cbOut1Stand.SelectedIndex = cbIn1Stand.SelectedIndex
    End Sub

    Private Sub cbIn2Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn2Stand.DropDown
        cbIn2Stand.SelectedIndex = cbOut1Stand.SelectedIndex
    End Sub
    Private Sub cbOut2Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut2Stand.DropDown
        cbOut2Stand.SelectedIndex = cbIn2Stand.SelectedIndex
    End Sub

    Private Sub cbIn3Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn3Stand.DropDown
        cbIn3Stand.SelectedIndex = cbOut2Stand.SelectedIndex
    End Sub
    Private Sub cbOut3Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut3Stand.DropDown
        cbOut3Stand.SelectedIndex = cbIn3Stand.SelectedIndex
    End Sub

    Private Sub cbIn4Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn4Stand.DropDown
        cbIn4Stand.SelectedIndex = cbOut3Stand.SelectedIndex
    End Sub
    Private Sub cbOut4Stand_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut4Stand.DropDown
        cbOut4Stand.SelectedIndex = cbIn4Stand.SelectedIndex
    End Sub

    '<--end standard
    Private Sub cbIn1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn1.DropDown
        'set time to 7:00 AM
        cbIn1.SelectedIndex = 28

    End Sub
    ''' <summary>
    ''' The Detail tab pickers follow the same chain as the Standard ones, starting from index 28 on
    ''' In1.
    ''' </summary>
    Private Sub cbOut1_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut1.DropDown
        cbOut1.SelectedIndex = cbIn1.SelectedIndex
    End Sub
    Private Sub cbIn2_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn2.DropDown
        cbIn2.SelectedIndex = cbOut1.SelectedIndex
    End Sub
    Private Sub cbOut2_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut2.DropDown
        cbOut2.SelectedIndex = cbIn2.SelectedIndex
    End Sub

    Private Sub cbIn3_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn3.DropDown
        cbIn3.SelectedIndex = cbOut2.SelectedIndex
    End Sub
    Private Sub cbOut3_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut3.DropDown
        cbOut3.SelectedIndex = cbIn3.SelectedIndex
    End Sub

    Private Sub cbIn4_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbIn4.DropDown
        cbIn4.SelectedIndex = cbOut3.SelectedIndex
    End Sub
    Private Sub cbOut4_DropDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbOut4.DropDown
        cbOut4.SelectedIndex = cbIn4.SelectedIndex
    End Sub
    '<--end detail
#End Region

#Region "Methods to save schedule"


    ''' <summary>
    ''' Returns one entry per item in the owner's preparer list, in the same order, with its file
    ''' path and whether that file exists. The path uses the directory of the owner's ItemsFile and
    ''' the trimmed name, while Prep keeps the name untrimmed.
    ''' </summary>
    Private Function LoadPrepListFileCheck() As List(Of PrepFileList)
        Dim lstprepFiles As New List(Of PrepFileList)
        Dim prepFile As String = ""
        ' loop through the CMB string list
        ' checking if the file exist in the directory then add to the item array list
        For Each prepList As Object In mainWindow.SelectedPrepCMB.Items

            ' For example, an item " prep1 " maps to the ItemsFile directory plus \prep1.dsh.
            prepFile = mainWindow.ItemsFile.DirectoryName & "\" & prepList.ToString.Trim & ".dsh"
            Dim entry = New PrepFileList
            If My.Computer.FileSystem.FileExists(prepFile) Then
                entry.Prep = prepList.ToString
                entry.PrepFileName = prepFile
                entry.PrepFileExist = True

                lstprepFiles.Add(entry)
            Else
                entry.Prep = prepList.ToString
                entry.PrepFileName = prepFile
                entry.PrepFileExist = False
                lstprepFiles.Add(entry)
            End If
        Next
        Return lstprepFiles
    End Function
    ''' <summary>
    ''' Turns both grids into PrepSchedule records in scheduleSettingsList, validating each row as
    ''' it goes: Standard rows first, Monday to Sunday, then Detail rows in grid order. The first
    ''' invalid row shows its message, sets the list to Nothing and returns False. True means the
    ''' list is complete and ready for WritePrepSchedule.
    ''' </summary>
    Private Function SetSaveSchedule() As Boolean

        Dim FileName = PrepScheduleFile
        Dim strSchedSetting As PrepSchedule
        Dim sErrorMessage As String = ""
        'error/state a true
        Dim bValidate As Boolean = True
        ' A fresh list on each call keeps records from an earlier attempt out of this one.
        scheduleSettingsList = New List(Of PrepSchedule)

        'save the STANDARD schedule first
        For row = 0 To dgPrepStandard.RowCount - 1
            Dim dgridRow As DataGridViewRow = dgPrepStandard.Rows(row)
            'create a new schedule record object
            strSchedSetting = New PrepSchedule
            For col = 0 To dgPrepStandard.ColumnCount - 1
                ' CStr of an empty cell gives Nothing, and a Date in the Detail date cell becomes
                ' text in the current culture's format.
                Dim value As String = CStr(dgPrepStandard.Rows(row).Cells(col).Value)
                If Not value Is Nothing Then
                    ' none, in any letter case, is cleared both in the record and in the grid cell
                    ' itself, so after any save attempt, even a failed one, those cells show
                    ' empty.
                    If value.ToLower = "none" Then
                        'clear the string
                        value = Nothing
                        'this is a Zero entry for a time because a day has no office hours
                        dgPrepStandard.Rows(row).Cells(col).Value = value
                    End If
                End If
                Select Case col
                    ' DayRow.Monday is 0, the same index as InOutCol.TheDate, so this case takes
                    ' column 0, the day name.
                    Case Is = CInt(DayRow.Monday)
                        strSchedSetting.theDate = value
                        Exit Select
                    Case Is = CInt(InOutCol.In1)
                        strSchedSetting.In1 = value
                        Exit Select
                    Case Is = CInt(InOutCol.Out1)
                        strSchedSetting.Out1 = value
                        Exit Select
                    Case Is = CInt(InOutCol.In2)
                        strSchedSetting.In2 = value
                        Exit Select
                    Case Is = CInt(InOutCol.Out2)
                        strSchedSetting.Out2 = value
                        Exit Select
                    Case Is = CInt(InOutCol.In3)
                        strSchedSetting.In3 = value
                        Exit Select
                    Case Is = CInt(InOutCol.Out3)
                        strSchedSetting.Out3 = value
                        Exit Select
                    Case Is = CInt(InOutCol.In4)
                        strSchedSetting.In4 = value
                        Exit Select
                    Case Is = CInt(InOutCol.Out4)
                        strSchedSetting.Out4 = value
                        Exit Select
                End Select
            Next
            'validate entry 
            If ValidateEntry(sErrorMessage, dgridRow, 1, strSchedSetting) Then
                'if valid add to list
                scheduleSettingsList.Add(strSchedSetting)
            Else
                ' Standard rows are checked first, so an error there stops before any Detail row
                ' is read.
                MessageBox.Show(sErrorMessage, "Corvane Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                scheduleSettingsList = Nothing
                Return False
            End If
        Next
        'save the DETAIL schedule
        For row = 0 To dgPrepDetail.RowCount - 1
            ' Detail rows get the same conversion. For a row whose first pair is empty,
            ' ValidateEntry may overwrite in1 and out1 with 00:00.
            Dim dgridRow As DataGridViewRow = dgPrepDetail.Rows(row)
            'create a new schedule record object
            strSchedSetting = New PrepSchedule
            For col = 0 To dgPrepDetail.ColumnCount - 1
                Dim value As String = CStr(dgPrepDetail.Rows(row).Cells(col).Value)

                If Not value Is Nothing Then
                    If value.ToLower = "none" Then
                        'clear the string
                        value = Nothing
                        'this is a Zero entry for a time because a day has no office hours
                        dgPrepDetail.Rows(row).Cells(col).Value = value
                    End If
                End If
                Select Case col
                    Case Is = CInt(InOutCol.TheDate)
                        strSchedSetting.theDate = value
                        Exit Select
                    Case Is = CInt(InOutCol.In1)
                        strSchedSetting.In1 = value
                        Exit Select
                    Case Is = CInt(InOutCol.Out1)
                        strSchedSetting.Out1 = value
                        Exit Select
                    Case Is = CInt(InOutCol.In2)
                        strSchedSetting.In2 = value
                        Exit Select
                    Case Is = CInt(InOutCol.Out2)
                        strSchedSetting.Out2 = value
                        Exit Select
                    Case Is = CInt(InOutCol.In3)
                        strSchedSetting.In3 = value
                        Exit Select
                    Case Is = CInt(InOutCol.Out3)
                        strSchedSetting.Out3 = value
                        Exit Select
                    Case Is = CInt(InOutCol.In4)
                        strSchedSetting.In4 = value
                        Exit Select
                    Case Is = CInt(InOutCol.Out4)
                        strSchedSetting.Out4 = value
                        Exit Select
                End Select
            Next
            'if valid add to list
            If ValidateEntry(sErrorMessage, dgridRow, 2, strSchedSetting) Then
                'if valid add to list
                scheduleSettingsList.Add(strSchedSetting)
            Else
                ' Same failure path as for Standard rows; the list built so far is dropped.
                MessageBox.Show(sErrorMessage, "Corvane Schedule Setup", MessageBoxButtons.OK, MessageBoxIcon.Information)
                scheduleSettingsList = Nothing
                Return False
            End If

        Next
        ' Reaching this line means every Standard and Detail row passed validation.
        Return True
    End Function
    ''' <summary>
    ''' Writes scheduleSettingsList to the given path with FileHelpers, using the record layout
    ''' defined on PrepSchedule, and WriteFile replaces the file's previous contents. The list must
    ''' come from a successful SetSaveSchedule, because a failed one leaves it Nothing.
    ''' </summary>
    Private Sub WritePrepSchedule(ByVal sPrepFileName As String)
        'save the list
        Dim files As New FileHelpers.FileHelperEngine(GetType(PrepSchedule))
        files.WriteFile(sPrepFileName, scheduleSettingsList.ToArray())
    End Sub
#End Region

    ''' <summary>
    ''' The master box sets all seven Standard day boxes to its own state, so unchecking it also
    ''' clears days that were ticked one by one.
    ''' </summary>
    Private Sub CheckBoxAllDaysStandard_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAllDaysStandard.CheckedChanged
        If CheckBoxAllDaysStandard.Checked Then
            chkMondayStand.Checked = True
            chkTuesdayStand.Checked = True
            chkWednesdayStand.Checked = True
            chkThursdayStand.Checked = True
            chkFridayStand.Checked = True
            chkSaturdayStand.Checked = True
            chkSundayStand.Checked = True
        Else
            chkMondayStand.Checked = False
            chkTuesdayStand.Checked = False
            chkWednesdayStand.Checked = False
            chkThursdayStand.Checked = False
            chkFridayStand.Checked = False
            chkSaturdayStand.Checked = False
            chkSundayStand.Checked = False
        End If
    End Sub

    ''' <summary>
    ''' Works the same way for the Detail tab's day boxes. InitDetailScreen unchecks this box on
    ''' each preparer switch, which clears them all.
    ''' </summary>
    Private Sub CheckBoxAllDaysDetail_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBoxAllDaysDetail.CheckedChanged
        If CheckBoxAllDaysDetail.Checked Then
            chkMonday.Checked = True
            chkTuesday.Checked = True
            chkWednesday.Checked = True
            chkThursday.Checked = True
            chkfriday.Checked = True
            chkSaturday.Checked = True
            chkSunday.Checked = True
        Else
            chkMonday.Checked = False
            chkTuesday.Checked = False
            chkWednesday.Checked = False
            chkThursday.Checked = False
            chkfriday.Checked = False
            chkSaturday.Checked = False
            chkSunday.Checked = False
        End If
    End Sub
End Class
