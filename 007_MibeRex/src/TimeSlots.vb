''' <summary>Where one appointment's text goes in the exported table: row, column and text.</summary>
Public Class PrepTablePosition
    Public Property Row As Integer = -1
    Public Property Column As Integer
    Public Property DisplayText As String
End Class

''' <summary>
''' One row of the exported table: its row number and the time (or, by month, the week start)
''' it stands for; the Find functions look up the row of a time in a list of them.
''' </summary>
Public Class TimeSlots
    Public Property Row As Integer
    Public Property SlotTime As Date

    ''' <summary>The row of the slot holding the time of day of start, or -1.</summary>
    Public Function FindRow(ByVal start As Date, ByVal slots As List(Of TimeSlots)) As Integer
        Return FindRowTimeOnly(start, slots)
    End Function

    ''' <summary>The row of the last slot starting at or before the time of day of start, or -1 before the first.</summary>
    Public Function FindRowTimeOnly(ByVal start As Date, ByVal slots As List(Of TimeSlots)) As Integer
        Dim row As Integer = -1
        For Each ts In slots
            If ts.SlotTime.TimeOfDay <= start.TimeOfDay Then row = ts.Row
        Next
        Return row
    End Function

    ''' <summary>The table row (0 for the first week) of the week from weekStart to weekEnd holding itemDate, or -1.</summary>
    Public Function FindRowMonth(ByVal itemDate As Date, ByVal weekStart As Date, ByVal weekEnd As Date, ByVal slots As List(Of TimeSlots)) As Integer
        For i As Integer = 0 To slots.Count - 1
            If slots(i).SlotTime.Date = weekStart.Date AndAlso itemDate.Date >= weekStart.Date AndAlso itemDate.Date <= weekEnd.Date Then Return i
        Next
        Return -1
    End Function

    ''' <summary>Marks the later slots an appointment still covers, up to its end, in the same column.</summary>
    Public Sub BlockOutToEndtime(ByVal start As Date, ByVal finish As Date, ByVal slots As List(Of TimeSlots), ByVal positions As List(Of PrepTablePosition), ByVal column As Integer, ByVal privateFlag As Boolean, ByVal text As String)
        For Each ts In slots
            If ts.SlotTime.TimeOfDay > start.TimeOfDay AndAlso ts.SlotTime.TimeOfDay < finish.TimeOfDay Then
                positions.Add(New PrepTablePosition With {.Row = ts.Row, .Column = column,
                              .DisplayText = If(privateFlag, "Private Appointment", "(continued) " & text)})
            End If
        Next
    End Sub
End Class
