' Declares fixed-width record layouts for FileHelpers: BatchSettings holds one line of schedule
' settings, and ExclusionList holds one dated entry with a day name and a description. FileHelpers
' maps fields in declaration order, so reordering fields or changing a width shifts every later
' column in existing files.
Imports FileHelpers
Imports FileHelpers.DataLink
Imports System.Windows.Forms
Imports System.Windows.Forms.Calendar
Imports Microsoft.Win32
Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

''' <summary>
''' Each line is 35 characters: two flags, the drive, start and end dates, seven weekday flags, then
''' four one-character options.
''' </summary>
<FixedLengthRecord()>
Public Class BatchSettings
    <FieldFixedLength(1)>
    Public MasterCode As String
    <FieldFixedLength(1)>
    Public RunBefore As String

    <FieldFixedLength(2), FieldTrim(TrimMode.Right)>
    Public drive As String

    <FieldFixedLength(10), FieldConverter(ConverterKind.Date, "MM/dd/yyyy")>
    Public startDate As Date

    <FieldFixedLength(10), FieldConverter(ConverterKind.Date, "MM/dd/yyyy")>
    Public endDate As Date

    <FieldFixedLength(1)>
    Public Monday As String
    <FieldFixedLength(1)> Public Tuesday As String
    <FieldFixedLength(1)> Public Wednesday As String
    <FieldFixedLength(1)> Public Thursday As String
    <FieldFixedLength(1)> Public Friday As String
    <FieldFixedLength(1)> Public Saturday As String
    <FieldFixedLength(1)> Public Sunday As String

    <FieldFixedLength(1)>
    Public RollForward As String
    <FieldFixedLength(1)>
    Public RollBack As String
    <FieldFixedLength(1)>
    Public KeepDay As String
    <FieldFixedLength(1)>
    Public KeepDates As String


    Friend Class TwoDecimalConverter
        Inherits ConverterBase

        ''' <summary>
        ''' Reads a value with two implied decimals, so "1234" becomes 12.34; non-numeric text makes
        ''' Convert.ToDecimal throw.
        ''' </summary>
        Public Overrides Function StringToField(ByVal from As String) As Object
            Dim outValue As String = from
            Dim toDecimal As Decimal = Convert.ToDecimal(outValue)
            Return toDecimal / 100
        End Function

        ''' <summary>
        ''' Reverses StringToField, so 12.34 times 100 gives "1234"; Math.Round on a Decimal rounds
        ''' halves to even, so 12.345 is written as "1234".
        ''' </summary>
        Public Overrides Function FieldToString(ByVal from As Object) As String
            Dim fromDecimal As Decimal = from
            Dim toString As String
            toString = System.Math.Round(fromDecimal * 100).ToString
            Return toString
        End Function
    End Class


End Class

''' <summary>
''' Each line is 120 characters, and the day name and description are right-trimmed on read.
''' </summary>
<FixedLengthRecord()>
Public Class ExclusionList
    <FieldFixedLength(10), FieldConverter(ConverterKind.Date, "MM/dd/yyyy")>
    Public theDate As Date

    <FieldFixedLength(10), FieldTrim(TrimMode.Right)>
    Public DayOfWeek As String

    <FieldFixedLength(100), FieldTrim(TrimMode.Right)>
    Public Description As String

End Class
