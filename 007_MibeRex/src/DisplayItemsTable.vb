''' <summary>
''' Plain data holder for a start and end date plus name, company, preparer, phone and description
''' text, with no behaviour.
''' </summary>
Public Class DisplayItemsTable
    Public StartDate As DateTime
    Public EndDate As DateTime
    Public FirstName As String
    Public LastName As String
    Public CompanyName As String
    Public Preparer As String
    Public PhoneDay As String
    Public Decription As String
End Class
