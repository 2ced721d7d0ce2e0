''' <summary>
''' Orders ListView items by the text of one subitem column. Both texts are compared as numbers when
''' both are numeric, otherwise as dates when both parse as dates, otherwise as strings. Descending
''' order swaps the operands rather than negating the result. Two helpers fill a ListView with rows
''' and with column headers.
''' </summary>
Public Class ListViewComparer : Implements System.Collections.IComparer

    Private m_ColumnNumber As Integer
    Private m_SortOrder As SortOrder
    Public Sub New(ByVal column_number As Integer, _
     ByVal sort_order As SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub
    ''' <summary>
    ''' Leaves column 0 and SortOrder.None; Compare treats any order other than Ascending as
    ''' descending.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim item_x, item_y As ListViewItem
        Dim string_x, string_y As String

        ' Get the objects as ListViewItems.
        item_x = DirectCast(x, ListViewItem)
        item_y = DirectCast(y, ListViewItem)

        ' Get the corresponding subitems' text.
        If item_x.SubItems.Count <= m_ColumnNumber Then
            ' Rows with too few subitems compare as empty text instead of throwing.
            string_x = ""
        Else
            string_x = item_x.SubItems(m_ColumnNumber).Text
        End If
        If item_y.SubItems.Count <= m_ColumnNumber Then
            string_y = ""
        Else
            string_y = item_y.SubItems(m_ColumnNumber).Text
        End If


        ' Compare them.
        If m_SortOrder = SortOrder.Ascending Then
            ' And evaluates both tests. For "10" against "9" the numbers 10 and 9 are compared, so
            ' "9" sorts first, whereas as strings "10" would.
            If IsNumeric(string_x) And IsNumeric(string_y) Then
                Return CDbl(string_x).CompareTo(CDbl(string_y))
            ElseIf IsDate(string_x) And IsDate(string_y) Then
                Return DateTime.Parse(string_x).CompareTo(DateTime.Parse(string_y))
            Else
                Return String.Compare(string_x, string_y)
            End If
        Else
            If IsNumeric(string_x) And IsNumeric(string_y) Then
                Return CDbl(string_y).CompareTo(CDbl(string_x))
            ElseIf IsDate(string_x) And IsDate(string_y) Then
                Return DateTime.Parse(string_y).CompareTo(DateTime.Parse(string_x))
            Else
                Return String.Compare(string_y, string_x)
            End If
        End If
    End Function
    ' Add a row.
    Public Sub ListViewMakeRow(ByVal lvw As ListView, _
     ByVal item_title As String, ByVal ParamArray _
     subitem_titles() As String)
        ' The first title becomes the item text in column 0, and each extra title becomes one
        ' subitem in order.
        Dim lvi As ListViewItem = lvw.Items.Add(item_title)
        Dim i As Integer
        For i = subitem_titles.GetLowerBound(0) To _
            subitem_titles.GetUpperBound(0)
            lvi.SubItems.Add(subitem_titles(i))
        Next i
    End Sub
    ' Add column headers.
    Public Sub ListViewMakeColumnHeaders(ByVal lvw As ListView, _
        ByVal ParamArray header_info() As Object)
        Dim i As Integer
        lvw.Columns.Clear()
        ' header_info is read in pairs, a title String then a HorizontalAlignment, e.g. ("Name",
        ' Left, "Size", Right) gives two columns; width -1 sizes each column to its content.
        For i = header_info.GetLowerBound(0) To _
            header_info.GetUpperBound(0) Step 2
            lvw.Columns.Add(DirectCast(header_info(i), String), _
                -1, DirectCast(header_info(i + 1), _
                HorizontalAlignment))
        Next i
    End Sub
End Class
