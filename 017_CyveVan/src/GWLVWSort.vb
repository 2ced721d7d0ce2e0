' Orders ListView items by the text of one column, as the IComparer a ListView sorter calls. The
' constructor fixes the column index and the direction, and Compare reads both items' cell text
' and picks a numeric, then a date, then a Windows logical string comparison. Column 999 is
' special-cased to compare the items' state image indexes instead of text.
Imports CyveVan.ListViewExtensions

Public Class GWLVWSort
    Implements IComparer

    Private m_ColumnNumber As Integer
    Private m_SortOrder As ListViewExtensions.SortOrder

    ''' <summary>
    ''' StrCmpLogicalW compares runs of digits inside strings by value, so "file2" sorts before
    ''' "file10".
    ''' </summary>
    Public Declare Unicode Function StrCmpLogicalW Lib "shlwapi.dll" (ByVal s1 As String, ByVal s2 As String) As Integer
    Public Sub New(column_number As Integer, sort_order As ListViewExtensions.SortOrder)
        m_ColumnNumber = column_number
        m_SortOrder = sort_order
    End Sub

    ' Compare the items in the appropriate column
    ' for objects x and y.

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim item_x As ListViewItem = x
        Dim item_y As ListViewItem = y
        Dim string_x As String
        ' An item with fewer subitems than the column index compares as an empty string rather
        ' than throwing.
        If item_x.SubItems.Count <= m_ColumnNumber Then
            string_x = ""
        Else
            string_x = item_x.SubItems(m_ColumnNumber).Text
        End If

        Dim string_y As String
        If item_y.SubItems.Count <= m_ColumnNumber Then
            string_y = ""
        Else
            string_y = item_y.SubItems(m_ColumnNumber).Text
        End If

        If m_SortOrder = ListViewExtensions.SortOrder.Ascending Then
            If m_ColumnNumber = 999 Then
                Return item_x.StateImageIndex.CompareTo(item_y.StateImageIndex)
            ElseIf IsNumeric(string_x) And IsNumeric(string_y) Then
                ' Numbers are compared only when both cells parse, so "10" and "9" order as 9 then
                ' 10 rather than by text.
                Return CDbl(string_x).CompareTo(CDbl(string_y))
            ElseIf IsDate(string_x) And IsDate(string_y) Then
                Return DateTime.Parse(string_x).CompareTo(DateTime.Parse(string_y))
            Else
                Return StrCmpLogicalW(string_x, string_y)
            End If
        Else
            ' The descending branch swaps the operands instead of negating the ascending result.
            If m_ColumnNumber = 999 Then
                Return item_y.StateImageIndex.CompareTo(item_x.StateImageIndex)
            ElseIf IsNumeric(string_x) And IsNumeric(string_y) Then
                Return CDbl(string_y).CompareTo(CDbl(string_x))
            ElseIf IsDate(string_x) And IsDate(string_y) Then
                Return DateTime.Parse(string_y).CompareTo(DateTime.Parse(string_x))
            Else
                Return StrCmpLogicalW(string_y, string_x)
            End If
        End If
    End Function

End Class
