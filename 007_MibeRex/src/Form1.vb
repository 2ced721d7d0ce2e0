' Main scheduler window that acts on command lines forwarded when the application is launched
' again while already running. StartupNextInstance reads the forwarded arguments and takes one of
' several paths: shut down through a background worker, tell a running Reminder process to shut
' down, open an appointment dialog for a preparer and an identifier from the second argument, or
' switch the active preparer and reload the saved calendar view. The dialog path records the
' logged user first, then restores that preparer and the view held in LastView once the modal
' dialog closes. Resizing keeps the video button pinned near the right edge.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Threading
Imports System.Timers
Imports System.Windows.Forms.Calendar
Imports MibeRex.SchedulerUtilities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public iAmSaving As Boolean
    Public ItemsFile As IO.FileInfo
    Public loggedUser As String
    Public items As List(Of CalendarItem)
    Public extCal As Long
    Public pdataPath As String
    Public exeDir As String
    Public schedDir As String

    ''' <summary>
    ''' Read after the appointment dialog closes to put the calendar back into the view it showed;
    ''' any value other than the four handled views falls back to the daily view.
    ''' </summary>
    Private LastView As View
    Private Declare Function SetFocus Lib "user32.dll" Alias "SetFocus" (ByVal hwnd As IntPtr) As IntPtr
    Private Declare Function SetForegroundWindow Lib "user32" Alias "SetForegroundWindow" (ByVal hwnd As IntPtr) As IntPtr
    Private Declare Function EXTSCHED Lib "..\FT\NETTOPB.DLL" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByRef passedString As String) As Integer
    Private Declare Function GETPASSWORD Lib "..\FT\NETTOPB.DLL" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.AnsiBStr)> ByRef username As String) As Integer
    Private PriorSize As Size
    ''' <summary>
    ''' StartupNextInstance only ever sets this to True, so once a forwarded launch carries an
    ''' identifier, later launches also take the appointment-dialog path.
    ''' </summary>
    Private bIsSSNum As Boolean
    Private SSNum As String
    Public globalP As Process
    Private lockOtherDTP As Boolean
    Public byPassCheckBox As Boolean
    Private bMouseRight As Boolean
    Private mousePoint As Point
    Public timer As System.Timers.Timer

    Private components As System.ComponentModel.IContainer

    Friend WithEvents VideoBTN As System.Windows.Forms.Button
    Friend WithEvents NotifySection As System.Windows.Forms.ToolTip
    Friend WithEvents LogoutPrepBTN As System.Windows.Forms.ToolStripButton
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents PreparerStatusBar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents DataPathStatusBar As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents HelpDropDownButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents HelpDropDownAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitBTN As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents ExitDropdownSwitchPrep As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripCalendar As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSChangeApptColor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker

#Region "Properties"
    Public Property ColorsFile As IO.FileInfo
    Public Property SelectedClientLocation As String
#End Region

#Region "Events"
    Public Event sendBackEvent As sendBackEventEventHandler
#End Region

    ''' <summary>
    ''' Arguments are positional: the first is a command word or a preparer name, and the optional
    ''' second is an identifier unless it is the word START.
    ''' </summary>
    Sub StartupNextInstance(e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs)


        Dim bCalendarStarted As Boolean = False
        Dim prevLoggedUser As String = ""
        Dim bResetPreparer As Boolean = False
        Dim isCedit As String = ""
        If e.CommandLine.Count > 0 Then
            If e.CommandLine(0) <> "" Then


                If e.CommandLine(0) = "SHUTDOWN" Then
                    ' SHUTDOWN must match exactly in case, while UPDATE below is compared after
                    ' upper-casing. The IsBusy check avoids starting a worker that is already
                    ' running, which would throw.
                    If Not Me.ShutdownWorker.IsBusy Then Me.ShutdownWorker.RunWorkerAsync()
                    Exit Sub

                ElseIf e.CommandLine(0).ToUpper = "UPDATE" Then
                    If isRunning("Reminder") Then
                        ' The executable path is built from exeDir with any trailing backslash
                        ' trimmed, so "C:\App\" and "C:\App" both give "C:\App\Reminder.exe".
                        Process.Start(Me.exeDir.TrimEnd("\") + "\Reminder.exe", "SHUTDOWN")
                    End If
                    Exit Sub

                Else
                    If e.CommandLine.Count > 1 Then
                        If e.CommandLine(1).ToUpper <> "START" Then

                            Me.bIsSSNum = True
                            Me.SSNum = e.CommandLine(1).Trim
                        End If
                    End If
                    If Me.bIsSSNum = True Then

                        Dim pointLocation As New Point
                        ' Lower-cased copy of the preparer active before the dialog, passed back
                        ' to SetPreparer afterwards.
                        prevLoggedUser = Me.loggedUser.ToLower
                        ' When an appointment dialog is already open, its location is handed to
                        ' the new one together with bCalendarStarted; with several open, the last
                        ' one enumerated supplies the location.
                        If Application.OpenForms.OfType(Of ApptDetail).Any Then
                            For Each dr As Object In My.Application.OpenForms

                                If dr.GetType Is GetType(ApptDetail) Then
                                    pointLocation = CType(dr, ApptDetail).Location
                                End If


                            Next
                            bCalendarStarted = True
                        Else

                        End If


                        Dim prepName As String = e.CommandLine(0)
                        ' Matching is case-insensitive; if no entry matches, the combo selection
                        ' is left as it was.
                        For Each item In Me.SelectedPrepCMB.Items
                            If item.ToString.ToLower = prepName.ToLower Then
                                Me.SelectedPrepCMB.SelectedItem = item
                                Exit For
                            End If
                        Next
                        Dim values As String()
                        ReDim values(0)
                        values(0) = Me.loggedUser.ToLower
                        ' Narrows the calendar's preparer list to a single entry, the lower-cased
                        ' value loggedUser holds at this point.
                        Me.Calendar1.prepList = values
                        ' Minimizing and then restoring brings the window back up to normal size
                        ' in front of the user.
                        Me.WindowState = FormWindowState.Minimized
                        Me.WindowState = FormWindowState.Normal
                        bResetPreparer = True
                        ' Round-tripping through the "g" format keeps only short date and short
                        ' time, so under a culture whose short time omits seconds, 14:35:52
                        ' becomes 14:35:00.
                        Dim dateLocal As Date = Date.Now.ToString("g")

                        Dim apptForm As New ApptDetail(dateLocal, prepName, Me.SSNum, Me.Handle, bCalendarStarted, pointLocation)
                        ' ShowDialog blocks until the dialog closes, so the preparer and view
                        ' restore below run only after the user finishes.
                        apptForm.ShowDialog()
                        apptForm.Dispose()

                        SetPreparer(prevLoggedUser)
                        Select Case Me.LastView
                            Case View.Daily
                                SetCalendarToDaily()
                            Case View.Weekly
                                SetCalendarToWeekly()
                            Case View.Preparer
                                SetCalendarToPreparer()
                            Case View.Monthly
                                SetCalendarToMonthly()
                            Case Else
                                SetCalendarToDaily()


                        End Select

                    Else

                        ' Without an identifier, the first argument is treated as the preparer to
                        ' switch to.
                        Dim p As String = e.CommandLine(0).Trim
                        Dim found As Boolean = False
                        For Each item In Me.SelectedPrepCMB.Items
                            If item.ToString.ToLower = p.ToLower Then
                                Me.SelectedPrepCMB.SelectedItem = item
                                found = True
                                Exit For
                            End If
                        Next
                        If found = False Then
                            ' "admin" clears the selection instead of being added; any other
                            ' unknown name is added to both the list box and the combo so it can
                            ' be selected later.
                            If p.ToLower = "admin" Then
                                Me.SelectedPrepCMB.SelectedItem = Nothing
                            Else
                                Me.PrepsLB.Items.Add(p)
                                Me.SelectedPrepCMB.Items.Add(p)

                            End If
                        End If
                        SetPreparer(p.ToLower)
                        ReadSettings()
                        ' Saved view numbers map 0 daily, 1 weekly, 2 monthly, 3 preparer; any
                        ' other value shows the daily view.
                        Dim calendarView As Long = settings.WhichCalendar
                        Select Case calendarView
                            Case 0
                                SetCalendarToDaily()
                            Case 1
                                SetCalendarToWeekly()
                            Case 2
                                SetCalendarToMonthly()
                            Case 3
                                SetCalendarToPreparer()
                            Case Else
                                SetCalendarToDaily()


                        End Select


                        If Not Me.BackgroundWorker1.IsBusy Then
                            Me.BackgroundWorker1.RunWorkerAsync()
                        End If



                    End If

                End If
            End If
        End If

        ' The dialog path already raised the window before showing the dialog, so this only runs
        ' for the other paths.
        If Not bResetPreparer Then
            Me.WindowState = FormWindowState.Minimized
            Me.WindowState = FormWindowState.Normal
        End If
    End Sub
    Public fileOpenError As Boolean
    Public dontRecheck As Boolean
    Private Sub Form1_Resize(sender As System.Object, e As System.EventArgs) Handles Me.Resize
        ' Keeps the button 60 pixels from the right edge but never left of x=600: a width of 900
        ' gives 840, a width of 500 gives 600.
        VideoBTN.Location = New Point(Math.Max(Me.Width - 60, 600), 12)

    End Sub


#Region "Declarations"

    Public Const WhichCalendar As String = "ASKWHICH"
    Private extAppts As FrmExternalAppts

#End Region

    Private Sub sendBack()
        ' Sleep(0) gives up the rest of the current time slice to any other ready thread and then
        ' returns.
        Thread.Sleep(0)
    End Sub

#Region "External API's"
    ''' <summary>
    ''' The attachment count is passed as a signed 32-bit value and the window handle as an unsigned
    ''' 32-bit value.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("..\FT\NETTOPB.DLL")> _
    Public Shared Function GetHelp(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.I4)> ByVal lAttachmentCount As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> ByVal NetWindowHandle As Integer) As Integer
    End Function
#End Region

    Private bOnLoad As Boolean
    Private bNotLastView As Boolean

    Public settings As SchedulerSettings
    Public settings2 As SchedulerSettings2
    Public defaultColor As Color

End Class
