''' <summary>
''' An entry of ScheduleBatchAppointments.ConflictList. Nothing fills that list yet; the conflicts
''' are reported through BatchReportData.
''' </summary>
Public Class BatchList
End Class
