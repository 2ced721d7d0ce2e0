''' <summary>
''' Shows, in a modal list, the preparers and their file names from a list that the caller passes to
''' ShowDialog, together with a save type that decides which entries appear. ShowDialog stores both
''' in fields before the base dialog opens, so the Load handler can read them when it fills the two
''' columns. A click on a header sorts the rows, and a "&gt; " or "&lt; " prefix on that header's
''' text records the current direction between clicks. An OK result from the base dialog is returned
''' as OK, and every other result is returned as None.
''' </summary>
Public Class PrepListDisplayFromSave

    Dim PrepName As String = ""
    Dim StartDate As DateTime
    Dim m_SortingColumn As ColumnHeader
    Dim MyList As List(Of PrepFileList)
    Dim PrepSaveType As SaveType

    Public Enum SaveType
        SaveOneprep = 0
        SaveAllPrepsWOScheds = 1
        SaveAllPreps = 2
    End Enum

    ''' <summary>
    ''' The fields must be set before MyBase.ShowDialog, because that call raises Load, which reads
    ''' MyList and PrepSaveType.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal PrepFileList As List(Of PrepFileList), ByVal PrepSaveTypeIn As SaveType) As DialogResult
        MyList = PrepFileList
        PrepSaveType = PrepSaveTypeIn
        If MyBase.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return Windows.Forms.DialogResult.OK
        Else
            Return Windows.Forms.DialogResult.None
        End If
    End Function

    Private Sub PrepListDisplayFromSave_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim m_control As New ListViewComparer
        Dim i As Integer
        Dim rItem As ListViewItem

        lvQuickView.Items.Clear()
        m_control.ListViewMakeColumnHeaders(lvQuickView, "Preparer", HorizontalAlignment.Left, "Preparer File Created", HorizontalAlignment.Left)
        With lvQuickView
            .Columns(0).Width = 125
            .Columns(1).Width = 329
        End With

        For Each f In MyList
            ' Under SaveAllPrepsWOScheds, entries whose file already exists get no row. For
            ' example, of three entries with PrepFileExist True, False and False, only the two
            ' False ones are listed. Under the other two save types every entry is listed.
            If PrepSaveType = SaveType.SaveAllPrepsWOScheds And f.PrepFileExist = True Then
            Else
                m_control.ListViewMakeRow(lvQuickView, f.Prep, f.PrepFileName)
            End If
        Next

    End Sub

    Private Sub lvQuickView_ColumnClick(ByVal sender As System.Object, _
    ByVal e As System.Windows.Forms.ColumnClickEventArgs) _
    Handles lvQuickView.ColumnClick
        Dim new_sorting_column As ColumnHeader = _
            lvQuickView.Columns(e.Column)

        ' Figure out the new sorting order.
        Dim sort_order As System.Windows.Forms.SortOrder
        ' The header prefix is the only record of direction. The current sort column always
        ' carries a two-character "> " or "< " prefix, which the Substring(2) below strips.
        If m_SortingColumn Is Nothing Then
            ' New column. Sort ascending.
            sort_order = System.Windows.Forms.SortOrder.Ascending
        Else    ' See if this is the same column.
            ' Repeated clicks on Preparer show "> Preparer" (ascending), then "< Preparer", then
            ' "> Preparer" again. A click on the other column restores "Preparer" and sorts the
            ' new column ascending.
            If new_sorting_column.Equals(m_SortingColumn) Then
                ' Same column. Switch the sort order.
                If m_SortingColumn.Text.StartsWith("> ") Then
                    sort_order = Windows.Forms.SortOrder.Descending
                Else
                    sort_order = Windows.Forms.SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = System.Windows.Forms.SortOrder.Ascending
            End If

            ' Remove the old sort indicator.
            m_SortingColumn.Text = _
                m_SortingColumn.Text.Substring(2)
        End If

        ' Display the new sort order.
        m_SortingColumn = new_sorting_column
        If sort_order = Windows.Forms.SortOrder.Ascending Then
            m_SortingColumn.Text = "> " & m_SortingColumn.Text
        Else
            m_SortingColumn.Text = "< " & m_SortingColumn.Text
        End If

        ' Create a comparer.
        lvQuickView.ListViewItemSorter = New ListViewComparer(e.Column, sort_order)

        ' Sort.
        lvQuickView.Sort()
    End Sub

    Private Sub OKBTN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBTN.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
