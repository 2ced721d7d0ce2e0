''' <summary>
''' Lists the dates from recurDates for the caller to confirm, with one row per date in ascending
''' order, each showing the weekday, the time and the preparer name passed to ShowDialog. ShowDialog
''' stores its arguments in fields before the base dialog opens, so the Load handler can build the
''' four columns from them. In view-only mode the cancel button is hidden and the confirm button
''' reads Ok. A "&gt; " or "&lt; " prefix on the sorted header records the sort direction between
''' clicks. On an OK result the StartDate field is copied back through the ByRef argument; any other
''' result returns None and leaves that argument untouched.
''' </summary>
Public Class RecurrenceScreenVerify

    Dim CalItem As Windows.Forms.Calendar.CalendarItem
    Dim PrepName As String = ""
    Dim StartDate As DateTime
    Dim m_SortingColumn As ColumnHeader
    Dim recurDates As List(Of DateTime)

    Public Shadows Function ShowDialog(ByVal calI As Windows.Forms.Calendar.CalendarItem, ByVal sPrepName As String, ByRef sStartDate As DateTime, ByVal ViewOnly As Boolean, ByVal recurDatesIn As List(Of DateTime)) As DialogResult
        CalItem = calI
        PrepName = sPrepName
        StartDate = sStartDate
        recurDates = recurDatesIn
        ' ViewOnly changes only the buttons. The OK return path and the write-back of sStartDate
        ' work the same either way.
        If ViewOnly Then
            OKBTN.Text = "Ok"
            CancelBTN.Visible = False
        End If
        If MyBase.ShowDialog() = Windows.Forms.DialogResult.OK Then
            sStartDate = StartDate
            Return Windows.Forms.DialogResult.OK
        Else
            Return Windows.Forms.DialogResult.None
        End If
    End Function

    Private Sub RecurrenceScreenVerify_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim m_control As New ListViewComparer
        Dim i As Integer
        Dim rItem As ListViewItem
        ' The query is deferred and is evaluated by the loop below. Equal dates are kept, so
        ' duplicate dates give duplicate rows.
        Dim sortedDates = From t In recurDates Order By t Ascending Select t

        lvQuickView.Items.Clear()
        m_control.ListViewMakeColumnHeaders(lvQuickView, "Appointment Date", HorizontalAlignment.Left, "Day of Week", HorizontalAlignment.Left, "Start Time", HorizontalAlignment.Left, "Preparer", HorizontalAlignment.Left)
        For i = 0 To lvQuickView.Columns.Count - 1
            lvQuickView.Columns(i).Width = 105
        Next

        For Each d In sortedDates
            ' "dddd" gives the full weekday name. The short date and short time strings follow the
            ' current culture's formats.
            m_control.ListViewMakeRow(lvQuickView, d.ToShortDateString, d.ToString("dddd"), d.ToShortTimeString, Me.PrepName)
        Next

        lvQuickView.LabelEdit = False
        ' The headers sort the list (lvQuickView_ColumnClick), so they take clicks.
        lvQuickView.HeaderStyle = ColumnHeaderStyle.Clickable

    End Sub

    ''' <summary>A click on a header sorts by that column; a second click on it reverses the order.</summary>
    Private Sub lvQuickView_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvQuickView.ColumnClick
        Dim new_sorting_column As ColumnHeader = lvQuickView.Columns(e.Column)
        Dim sort_order As System.Windows.Forms.SortOrder
        If m_SortingColumn Is Nothing Then
            sort_order = System.Windows.Forms.SortOrder.Ascending
        Else
            ' The order is descending only when the same header is clicked while it shows "> ". A
            ' header showing "< ", or any other header, sorts ascending, so repeated clicks on
            ' Start Time go "> ", "< ", "> ".
            If new_sorting_column.Equals(m_SortingColumn) AndAlso m_SortingColumn.Text.StartsWith("> ") Then
                sort_order = Windows.Forms.SortOrder.Descending
            Else
                sort_order = System.Windows.Forms.SortOrder.Ascending
            End If
            ' The previous sort header always carries the two-character prefix added on the last
            ' click, so Substring(2) restores its plain text before the new header gets its
            ' prefix.
            m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
        End If
        m_SortingColumn = new_sorting_column
        m_SortingColumn.Text = If(sort_order = Windows.Forms.SortOrder.Ascending, "> ", "< ") & m_SortingColumn.Text
        lvQuickView.ListViewItemSorter = New ListViewComparer(e.Column, sort_order)
        lvQuickView.Sort()
    End Sub

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub CancelBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBTN.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
