''' <summary>
''' One row of the SchBatch.html report. The dates are kept as text, since a conflict row has no
''' prior date ("").
''' </summary>
Public Class BatchReportData
    Public Property RecordNumber As String
    Public Property ClientName As String
    Public Property Phone As String
    Public Property Email As String
    Public Property Preparer As String
    Public Property PriorApptDate As String
    Public Property CurrentApptDate As String
    Public Property ApptTime As String
    Public Property ApptEnd As String
    Public Property RecurType As String
    Public Property RecurEndDate As String
    ''' <summary>The report's sort key: preparer, then yyyyMMdd.</summary>
    Public Property PrepYearMonthDay As String
    Public Property Explanation As String
End Class
