' Lists external-calendar appointments so the user can delete or ignore them, sending each change
' back to the main window. CreateListView pairs calendar items with PushPull entries by record
' number, fills a BindingList and binds it to the grid. Column 4 of the grid carries the record
' number, which delete and ignore use to reach mainWindow.items before calling SaveRecord. A
' header checkbox sets every row's check cell, a right-click menu ignores one row, and header
' clicks re-sort the list in alternating directions. Closing asks whether the main window should
' keep rechecking.
Option Explicit On
Imports System.Windows.Forms.Calendar
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.ComponentModel

Public Class FrmExternalAppts
    ''' <summary>
    ''' Owner form resolved from the handle given to the constructor; every delete, ignore and
    ''' recheck setting goes through it.
    ''' </summary>
    Private mainWindow As Form1
    Dim keepChecking As DialogResult
    Dim chkbx As CheckBox
    ''' <summary>
    ''' Backing list for the grid and the source every header-click sort is built from.
    ''' </summary>
    Dim list As BindingList(Of ExtCalendarItems) = New BindingList(Of ExtCalendarItems)
    ''' <summary>
    ''' Direction of the next header sort: True gives ascending; it flips after each header click.
    ''' </summary>
    Dim sort As Boolean = True
    Dim loc As Point
    Dim locX As Integer
    Dim locY As Integer
    Dim dgItem As DataGridView.HitTestInfo
    Dim cm As New ContextMenu
    Public Sub New(pHandle As IntPtr)
        'This form was made so that the user could 'Ignore' and 'Delete' appointments pulled from an external calendar
        InitializeComponent()
        ' Control.FromHandle returns a Control, so this assignment relies on an implicit narrowing
        ' conversion to Form1.
        mainWindow = Control.FromHandle(pHandle)
    End Sub

    Public Sub CreateListView(ci As List(Of CalendarItem), extCalList As List(Of PushPull))
        TextBox1.TextAlign = HorizontalAlignment.Center
        TextBox1.Text = Messages.ExtApptMessageDialog()

        DataGridView1.ClearSelection()

        list = New BindingList(Of ExtCalendarItems)

        AddHeaderCheckBox()
        AddHandler chkbx.MouseClick, AddressOf chkbx_MouseClick

        ' SelectMany pairs every calendar item with every PushPull entry, and Where keeps pairs
        ' whose record numbers match. With 3 items and 2 entries, 6 pairs are tested. An item with
        ' no match is dropped, and one matching two entries is added twice.
        For Each i In ci _
            .SelectMany(Function(item) extCalList, Function(item, pp) New With {item, pp}) _
            .Where(Function(x) x.item.recordNumber = x.pp.recordNumber) _
            .OrderBy(Function(x) x.item.AllNames) _
            .Select(Function(x) New ExtCalendarItems With _
                     {.AllNames = x.item.AllNames, _
                      .StartDate = x.item.StartDate, _
                      .EndDate = x.item.EndDate, _
                      .RecordNumber = x.item.recordNumber
                     })

            list.Add(i)
        Next

        DataGridView1.DataSource = list
        ' Column 4 holds the value that delete and ignore read as the record number, so it stays
        ' in the grid while hidden.
        DataGridView1.Columns(4).Visible = False

        ' GetColumnCount(None) counts all columns; starting at 1 leaves column 0, the row check
        ' column, at its designer width.
        For i = 1 To DataGridView1.Columns.GetColumnCount(DataGridViewElementStates.None) - 1
            DataGridView1.Columns(i).Width = 145
            DataGridView1.Columns(i).SortMode = DataGridViewColumnSortMode.Automatic
            DataGridView1.AllowUserToOrderColumns = True
        Next
    End Sub

    Private Sub AddHeaderCheckBox()
        ' Add the CheckBox into the DataGridView.
        chkbx = New CheckBox()
        chkbx.Size = New Size(15, 15)
        DataGridView1.Controls.Add(chkbx)

        Dim rect As Rectangle = DataGridView1.GetCellDisplayRectangle(0, -1, True)
        ' set checkbox header  location
        loc = New Point()
        ' Fixed offset placing the box over the header of column 0.
        loc.X = 24
        loc.Y = 4
        chkbx.Location = loc
    End Sub

    Private Sub chkbx_KeyUp(sender As Object, e As KeyEventArgs)
        If e.KeyCode = Keys.Space Then
            HeaderCheckBoxClick(DirectCast(sender, CheckBox))
        End If
    End Sub

    Private Sub chkbx_MouseClick(sender As Object, e As MouseEventArgs)
        HeaderCheckBoxClick(DirectCast(sender, CheckBox))
    End Sub

    Private Sub HeaderCheckBoxClick(checkBox As CheckBox)
        For Each Row As DataGridViewRow In DataGridView1.Rows
            ' Copies the header box state to each row's check cell. RefreshEdit then redisplays
            ' the cell being edited, so it shows the new value too.
            DirectCast(Row.Cells("chkBoxSelect"), DataGridViewCheckBoxCell).Value = checkBox.Checked
        Next
        DataGridView1.RefreshEdit()
    End Sub

    ' Handles the event when the user clicks on the "Close" button.
    Private Sub BtnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        'Asks the user if they'd like MibeRex to keep checking the external calendar
        keepChecking = System.Windows.Forms.MessageBox.Show("Would you like MibeRex to keep checking your external calendar for this session?", "MibeRex", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
        ' Yes clears dontRecheck and No sets it; closing the dialog any other way leaves the flag
        ' unchanged.
        Select Case keepChecking
            Case DialogResult.Yes
                mainWindow.dontRecheck = False
            Case DialogResult.No
                mainWindow.dontRecheck = True
        End Select
        Me.Close()
    End Sub

    Private Sub BtnDelete_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelete.Click
        'When the user selects 'Delete', this deletes the selected and the checked appointments

        mainWindow.iAmSaving = True
        ' Both queries are deferred and run in the loops below. A row that is both selected and
        ' checked yields its record number from each query, so DeleteSelections runs twice for it.
        Dim lsRowIndex As IEnumerable(Of Integer) = From r As DataGridViewRow In DataGridView1.SelectedRows.Cast(Of Object)()
                                                    Select Convert.ToInt32(r.Cells(4).Value)

        Dim lsr2 As IEnumerable(Of Integer) = From r As DataGridViewRow In DataGridView1.Rows.Cast(Of Object)()
                                             Where Convert.ToBoolean(r.Cells(0).Value) = True
                                             Select Convert.ToInt32(r.Cells(4).Value)

        For Each i In lsRowIndex
            DeleteSelections(i)
        Next
        For Each i In lsr2
            DeleteSelections(i)
        Next

        ' Cleared only after every deletion has been passed to the main window.
        mainWindow.iAmSaving = False
        Me.Close()
    End Sub

    Private Sub DataGridView1_MouseUp(sender As Object, e As MouseEventArgs) Handles DataGridView1.MouseUp
        Select Case e.Button
            Case MouseButtons.Right
                CreateIgnore(e)
        End Select
    End Sub

    Private Sub CreateIgnore(e As MouseEventArgs)
        Dim menuItem1 As New MenuItem
        menuItem1.Text = "&Ignore"
        AddHandler menuItem1.Click, AddressOf IgnoreAppt_Click
        Me.cm.MenuItems.Clear()
        Me.cm.MenuItems.Add(menuItem1)
        Me.cm.Show(Me.DataGridView1, New Point(e.X, e.Y))
        ' The hit-test result is kept in dgItem so IgnoreAppt_Click knows which row the
        ' right-click hit.
        dgItem = DataGridView1.HitTest(e.X, e.Y)
    End Sub

    Private Sub IgnoreAppt_Click(sender As Object, e As EventArgs)
        ' Only a click on a cell ignores anything; a right-click on a header or on empty grid
        ' space does nothing.
        Select Case dgItem.Type
            Case DataGridViewHitTestType.Cell
                ' The record number is read from column 4 before the row is removed, since
                ' RemoveSelection changes the row indexes.
                IgnoreSelections(DataGridView1.Rows(dgItem.RowIndex).Cells(4).Value)
                RemoveSelection(dgItem.RowIndex)
        End Select
        cm.Dispose()
    End Sub

    Private Sub RemoveSelection(rowIndex As Integer)
        DataGridView1.Rows.RemoveAt(rowIndex)
    End Sub

    ''' <summary>
    ''' The record number is used directly as the key into mainWindow.items, so it must exist there.
    ''' </summary>
    Private Sub IgnoreSelections(recordNumber As Integer)
        'This gets the record number of the external appointment and then sends that to the corresponding event
        'in the mainWindow class that handles that specific 'Ignore' process
        mainWindow.items(recordNumber).IgnoreAppts()
        mainWindow.SaveRecord(recordNumber)
    End Sub

    Private Sub DeleteSelections(recordNumber As Integer)
        'This gets the record number of the external appointment and then sends that to the corresponding event
        'in the mainWindow class that handles that specific 'Delete' process
        mainWindow.items(recordNumber).DeleteAppts()
        mainWindow.SaveRecord(recordNumber)
    End Sub

    ''' <summary>
    ''' Each Case compares sort to bool, which is True, so True sorts ascending and False
    ''' descending. For example, a first click on column 2 sorts StartDate ascending and sets sort
    ''' to False, so the next click sorts descending. The grid is rebound to a new sorted List each
    ''' time.
    ''' </summary>
    Private Sub DataGridView1_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.ColumnHeaderMouseClick
        Dim bool As Boolean = True
        Select Case e.ColumnIndex
            Case 1
                Select Case sort
                    Case False
                        DataGridView1.DataSource = list.OrderByDescending(Function(x) x.AllNames).ToList
                    Case bool
                        DataGridView1.DataSource = list.OrderBy(Function(x) x.AllNames).ToList
                End Select
            Case 2
                Select Case sort
                    Case False
                        DataGridView1.DataSource = list.OrderByDescending(Function(x) x.StartDate).ToList
                    Case bool
                        DataGridView1.DataSource = list.OrderBy(Function(x) x.StartDate).ToList
                End Select
            Case 3
                Select Case sort
                    Case False
                        DataGridView1.DataSource = list.OrderByDescending(Function(x) x.EndDate).ToList
                    Case bool
                        DataGridView1.DataSource = list.OrderBy(Function(x) x.EndDate).ToList
                End Select
        End Select
        ' This also flips on clicks on column 0 or 4, which do not sort, so the next sort runs the
        ' other way.
        sort = Not sort
    End Sub

    Private Sub Help_Btn_Click(sender As Object, e As EventArgs) Handles Help_Btn.Click
        ' Passes this form's handle to the help window, just as this form receives its owner's
        ' handle.
        Dim moreInfo As New ExternalCalHelp(Me.Handle)
        moreInfo.BringToFront()
        moreInfo.Show()
    End Sub

End Class
