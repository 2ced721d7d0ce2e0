' Converts dates into day-of-year codes as extension methods. Two of them combine the two-digit
' year times 1000 with the day of year; the third adds the day to a table of days before each
' month.
Imports System.Runtime.CompilerServices

Module Extensions
    <Extension()> _
    Public Function ToJulianDate(ByVal [date] As Date) As String
        ' Example: 3 January 2005 gives 5*1000+3 = 5003, padded to "05003".
        Return String.Format("{0:00000}", ([date].Year Mod 100) * 1000 + [date].DayOfYear)
    End Function

    <Extension()>
    Public Function ToIntJulianDate(ByVal [date] As Date) As Integer
        ' The integer form drops the padding, so "05003" becomes 5003.
        Return Convert.ToInt32(String.Format("{0:00000}", ([date].Year Mod 100) * 1000 + [date].DayOfYear))
    End Function


    <Extension()>
    Public Function ToBelritecJulianDate(ByVal InDate As Date) As Integer
        Dim InDay, InMonth, InYear, MonthDays As Integer
        Dim CheckDate As String
        CheckDate = InDate.ToShortDateString()
        InMonth = InDate.Month()
        InDay = InDate.Day()
        InYear = InDate.Year()
        ' The table holds the days before each month in a 365-day year.
        Select Case InMonth
            Case 1
                MonthDays = 0
            Case 2
                MonthDays = 31
            Case 3
                MonthDays = 59
            Case 4
                MonthDays = 90
            Case 5
                MonthDays = 120
            Case 6
                MonthDays = 151
            Case 7
                MonthDays = 181
            Case 8
                MonthDays = 212
            Case 9
                MonthDays = 243
            Case 10
                MonthDays = 273
            Case 11
                MonthDays = 304
            Case 12
                MonthDays = 334
        End Select
        MonthDays = MonthDays + InDay
        ' Years divisible by 4 add one day after February, so 1 March 2024 gives 59+1+1 = 61.
        If (InYear Mod 4 = 0) And (InMonth > 2) Then
            MonthDays += 1
        End If
        Return MonthDays
    End Function
End Module
