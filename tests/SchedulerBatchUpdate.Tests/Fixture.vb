Imports System.IO
Imports System.Text
Imports System.Windows.Forms.Calendar
Imports FileHelpers
Imports SchedulerBatchUpdate

''' <summary>
''' Schedule folders in a temp directory: src (appointments to batch), py (prior year) and cy
''' (current year), and a batch set up the way the Update Settings window sets it up.
''' </summary>
Public Class Fixture
    Implements IDisposable

    ''' <summary>
    ''' Builds a throwaway tree of src, py and cy schedule folders, with helpers to write and read
    ''' appointment files through FileHelpers engines. Each instance gets its own folder under the
    ''' temp path: the constructor creates it and Dispose deletes it recursively, so tests wrap the
    ''' fixture in Using. NewBatch seeds the batch's calendar items from the cy appointments file
    ''' only if that file already exists. Tests therefore write it before calling NewBatch.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New()
        For Each folder In {"src", "py", "cy"}
            Directory.CreateDirectory(Dir(folder))
        Next
    End Sub

    Public Function Dir(name As String) As String
        ' The trailing separator lets callers build file paths by plain concatenation, as in
        ' Dir("cy") & "Appts.sch".
        Return Path.Combine(Root, name) & Path.DirectorySeparatorChar
    End Function

    ''' <summary>
    ''' n becomes the record number and the end is start plus minutes, 60 by default. Every other
    ''' field gets a fixed placeholder, so records differ only in what the caller passes.
    ''' </summary>
    Public Shared Function Appt(n As Integer, prep As String, first As String, start As Date, Optional minutes As Integer = 60) As CYAppointment
        Return New CYAppointment With {.preparer = prep, .apptType = "I", .firstName = first, .lastName = "Client", .companyName = "",
            .ssn = "", .phoneDay = "5551234567", .email = first.ToLower & "@example.com", .groupGUID = "", .recurrenceGUID = "",
            .recordNumber = n, .recurrenceEnd = New Date(2000, 1, 1), .start = start, .end = start.AddMinutes(minutes)}
    End Function

    Public Shared Sub Write(Of T As Class)(file As String, ParamArray records As T())
        ' ASCII encoding writes one byte per character, so file sizes follow the record text
        ' directly.
        Dim engine As New FileHelperEngine(Of T) With {.Encoding = Encoding.ASCII}
        engine.WriteFile(file, records)
    End Sub

    Public Shared Function ReadCY(file As String) As CYAppointment()
        Return New FileHelperEngine(Of CYAppointment)().ReadFile(file)
    End Function

    ''' <summary>Mon–Sat open, roll forward, keep the weekday, 04/16/2018 to 04/15/2019.</summary>
    Public Function NewBatch() As ScheduleBatchAppointments
        Dim batch As New ScheduleBatchAppointments With {
            .Monday = True, .Tuesday = True, .Wednesday = True, .Thursday = True, .Friday = True, .Saturday = True,
            .RollForward = True, .KeepDayOfWeek = True,
            .BeginDate = New Date(2018, 4, 16), .EndDate = New Date(2019, 4, 15),
            .NotAvailableDates = New List(Of Date) From {New Date(2015, 12, 25)},
            .FilePath = Dir("src"),
            .MainCalItems = New List(Of CalendarItem),
            .Calendar1 = New Calendar(),
            .ItemsFile = New FileInfo(Dir("cy") & "Appts.sch"),
            .PYItemsFile = New FileInfo(Dir("py") & "Appts.sch")}
        If batch.ItemsFile.Exists Then
            For Each a In ReadCY(batch.ItemsFile.FullName)
                batch.MainCalItems.Add(New CalendarItem(batch.Calendar1, a))
            Next
        End If
        Return batch
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub
End Class
