' Placeholders for the windows of the setup, search, client list, status, batch, export and
' calendar-sync work, which are written separately. Each holds only the members its callers in
' this program use, so the program builds and its other windows run; none of them does that work.
Imports System.Windows.Forms.Calendar

Public Class AppointmentSearch
    Inherits Form
    Public Sub New(ByVal pHnd As IntPtr)
    End Sub
End Class

Public Class FrmSettings
    Inherits Form
    Public Sub New(ByVal pHnd As IntPtr)
    End Sub
End Class

Public Class PushAppts
    Inherits Form
    Public Sub New(ByVal pHnd As IntPtr)
    End Sub
    Public Sub PushRecur(ByVal recurrenceGUID As String)
    End Sub
End Class

Public Class PullAppts
    Inherits Form
    Public Sub New(ByVal pHnd As IntPtr)
    End Sub
End Class

Public Class FrmBatchSchedule
    Inherits Form
    Public Overloads Function ShowDialog(ByVal itemsFile As IO.FileInfo, ByVal items As List(Of CalendarItem), ByVal pHnd As IntPtr) As DialogResult
        Return DialogResult.Cancel
    End Function
End Class

Public Class FrmClientList
    Inherits Form
    Public Property SelectedSSN As String
    Public Property SelectedName As String
    Public Property selectedEmail As String
    Public Property selectedRetType As String
    Public Sub New(ByVal pHnd As IntPtr)
    End Sub
End Class

Public Class FrmEditStatus
    Inherits Form
    Public Sub New(ByVal pHnd As IntPtr)
    End Sub
End Class

Public Class CreateExcelFile
    Public Shared Sub CreateExcelDocument(ByVal ds As DataSet, ByVal fileName As String, ByVal title As String)
    End Sub
    Public Shared Sub CreateXMLDocument(ByVal ds As DataSet, ByVal fileName As String, ByVal folder As String, ByVal title As String)
    End Sub
End Class

Partial Public Class Form1
    Public Sub CheckExtCalendarUpdates(ByVal calendarItems As List(Of CalendarItem))
    End Sub
End Class
