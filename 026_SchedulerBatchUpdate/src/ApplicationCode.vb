Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Windows.Forms.Calendar
Imports FileHelpers

''' <summary>
''' Writes one appointment back into the fixed-width schedule file, in place.
''' </summary>
Public Module ApplicationCode

    ''' <summary>
    ''' Writes items(recordNumber) at byte recordNumber × record length, so the record number must
    ''' be the item's index and its place in the file. A file in use is retried 20 times, 100 ms
    ''' apart, then an IOException is thrown.
    ''' </summary>
    Public Sub SaveRecord(ByVal recordNumber As Integer, ByVal items As List(Of CalendarItem), ByVal itemsFile As FileInfo)
        Dim singleAppt(0) As CYAppointment
        singleAppt(0) = items(recordNumber).GetAppointment
        Dim singleApptAsString As String = New FileHelperEngine(Of CYAppointment)().WriteString(singleAppt)
        Dim bytes As Byte() = Encoding.ASCII.GetBytes(singleApptAsString)

        For attempts As Integer = 0 To 20
            Try
                Using fileStream As FileStream = itemsFile.Open(FileMode.OpenOrCreate, FileAccess.Write, FileShare.Read)
                    fileStream.Seek(CLng(recordNumber) * bytes.Length, SeekOrigin.Begin)
                    fileStream.Write(bytes, 0, bytes.Length)
                End Using
                Exit Sub
            Catch ex As IOException
                If attempts = 20 Then Throw New IOException("Appointment file is in use: " & itemsFile.FullName, ex)
                Thread.Sleep(100)
            End Try
        Next
    End Sub

End Module
