Imports System.ComponentModel
Imports System.Runtime.InteropServices

''' <summary>
''' What the whole program shares: the main window, the two-digit tax year of the tax program
''' (..\FT\Belritec{yy}.exe) and the open batch dialog.
''' </summary>
Public Class ApplicationState
    Public Shared Form1 As Form1
    Public Shared TaxYearSet As String
    Public Shared FrmBatchSchedule As FrmBatchSchedule
End Class

''' <summary>
''' The logged-in preparer and the tax program's user code, as the e-mail call of the tax
''' program's NETTOPB.DLL takes them.
''' </summary>
Public Module SchedulerUtilities
    Public PrepName As String = ""
    Public sSU70 As String = ""

    ''' <summary>
    ''' Sends one e-mail through the tax program's mail account; 0 means sent, else
    ''' sPassStringToDLL holds the reason. NETTOPB.DLL takes ANSI BSTRs, which Mono cannot
    ''' marshal; under Mono the strings go as char** instead (to its native stand-in).
    ''' </summary>
    Public Function SendBelritecEmail(ByRef SU70 As String, ByRef PrepName As String, ByRef EmailTo As String, ByRef EmailFrom As String, ByRef EmailSubject As String, ByRef EmailText As String, ByRef sPassStringToDLL As String) As Integer
        If Type.GetType("Mono.Runtime") Is Nothing Then
            Return SendBelritecEmailBStr(SU70, PrepName, EmailTo, EmailFrom, EmailSubject, EmailText, sPassStringToDLL)
        End If
        Return SendBelritecEmailLPStr(SU70, PrepName, EmailTo, EmailFrom, EmailSubject, EmailText, sPassStringToDLL)
    End Function

    ''' <summary>
    ''' The class registered under a COM ProgId. There is no COM registry here: it is the class of
    ''' the program, or of an assembly beside it, whose ProgId attribute fits; Nothing when none does.
    ''' </summary>
    Public Function TypeFromProgID(ByVal progId As String) As Type
        Dim exe As String = GetType(Form1).Assembly.Location
        For Each f In {exe}.Concat(IO.Directory.GetFiles(IO.Path.GetDirectoryName(exe), "*.dll"))
            Try
                For Each t In Reflection.Assembly.LoadFrom(f).GetExportedTypes()
                    Dim a = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
                    If a IsNot Nothing AndAlso String.Equals(a.Value, progId, StringComparison.OrdinalIgnoreCase) Then Return t
                Next
            Catch ex As Exception When TypeOf ex Is BadImageFormatException OrElse TypeOf ex Is IO.IOException OrElse TypeOf ex Is TypeLoadException
            End Try
        Next
        Return Nothing
    End Function

    <DllImport("..\FT\NETTOPB.DLL", EntryPoint:="SendBelritecEmail")>
    Private Function SendBelritecEmailBStr(<MarshalAs(UnmanagedType.AnsiBStr)> ByRef SU70 As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef PrepName As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailTo As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailFrom As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailSubject As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef EmailText As String, <MarshalAs(UnmanagedType.AnsiBStr)> ByRef sPassStringToDLL As String) As Integer
    End Function

    <DllImport("..\FT\NETTOPB.DLL", EntryPoint:="SendBelritecEmail")>
    Private Function SendBelritecEmailLPStr(<MarshalAs(UnmanagedType.LPStr)> ByRef SU70 As String, <MarshalAs(UnmanagedType.LPStr)> ByRef PrepName As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailTo As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailFrom As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailSubject As String, <MarshalAs(UnmanagedType.LPStr)> ByRef EmailText As String, <MarshalAs(UnmanagedType.LPStr)> ByRef sPassStringToDLL As String) As Integer
    End Function
End Module

Public Delegate Sub sendBackEventEventHandler()

''' <summary>The calendar views, as Calendar.calendarView numbers them.</summary>
Public Enum View
    Daily = 1
    Weekly = 2
    Preparer = 3
    Monthly = 4
End Enum

''' <summary>Appointment types, stored by name (one letter) in Appts.sch; values run from 1 for EnumComboBox.</summary>
Public Enum apptType
    <Description("Individual")> I = 1
    <Description("Corporation")> C
    <Description("S Corporation")> S
    <Description("Partnership")> P
    <Description("Fiduciary")> F
    <Description("Exempt organization")> E
    <Description("Other")> O
End Enum

''' <summary>Client status, stored by name (one letter) in Appts.sch; values run from 1 for EnumComboBox.</summary>
Public Enum clientStat
    <Description("Not set")> X = 1
    <Description("Existing client")> E
    <Description("Prospective client")> P
End Enum

''' <summary>The external calendar an appointment was sent to (CalendarItem.EventApp, SchedulerSettings.ExportCal).</summary>
Public Enum EventAppType
    Outlook = 1
    Google = 2
End Enum

Public Enum CYApp
    OutlookApp = 1
    GoogleApp = 2
End Enum

''' <summary>Which button of MsgBoxCustom closed it.</summary>
Public Enum DialogBoxResult
    Button1 = 0
    Button2 = 1
    Button3 = 2
    Cancel = 3
End Enum

''' <summary>Which radio button of MsgBoxCustom was checked.</summary>
Public Enum DialogRadioResult
    RadioButton1 = 0
    RadioButton2 = 1
    RadioButton3 = 2
End Enum

''' <summary>A preparer dragged within the preparer list, with its check state.</summary>
Public Class ListBoxItem
    Public Property Text As String
    Public Property CheckState As CheckState
End Class
