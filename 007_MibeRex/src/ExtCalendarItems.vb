' Holds one calendar entry's name, start and end dates, and record number as plain properties.
Imports System.ComponentModel

Class ExtCalendarItems
    ''' <summary>
    ''' DisplayName gives the caption that descriptor-based views, such as grids, show instead of
    ''' the property name.
    ''' </summary>
    <DisplayName("Name")>
    Public Property AllNames As String
    <DisplayName("Start Date")>
    Public Property StartDate As Date
    <DisplayName("End Date")>
    Public Property EndDate As Date
    <DisplayName("Record Number")>
    Public Property RecordNumber As Integer
End Class
