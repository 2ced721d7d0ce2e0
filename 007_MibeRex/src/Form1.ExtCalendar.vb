Imports System.Windows.Forms.Calendar

''' <summary>
''' The main window's external calendar work (pushing one appointment, the periodic check for
''' events deleted on the external side) and its login, about and help-video entries.
''' </summary>
Partial Public Class Form1

    ''' <summary>The push/pull arguments of the logged-in preparer's settings.</summary>
    Public Function PushPullArguments() As PushPullArgs
        Return New PushPullArgs With {.loggedInUser = loggedUser, .colorsFile = ColorsFile, .product = settings.ExportCal,
                                      .groupApptColor = settings.GroupAppointmentColor, .googleCalendarId = settings.PreferredGoogleCalendar}
    End Function

    ''' <summary>
    ''' Sends one appointment to the external calendar chosen in Setup and saves it with its link;
    ''' when that fails it is saved as changed but not pushed. Returns whether it was sent.
    ''' </summary>
    Public Function PushToExternal(ByVal ci As CalendarItem) As Boolean
        Dim pp As New PushPull(PushPullArguments(), ci)
        Dim pushed As Boolean
        Select Case settings.ExportCal
            Case CYApp.OutlookApp
                pushed = pp.UpdateOutlookAppt(ci)
            Case CYApp.GoogleApp
                pushed = pp.UpdateGoogleAppt(ci)
        End Select
        ci.changedButNotPushed = Not pushed
        SaveRecord(ci.recordNumber)
        Return pushed
    End Function

    ''' <summary>
    ''' Looks up the external event of each of the logged-in preparer's linked appointments; those
    ''' whose event is gone are listed in FrmExternalAppts, to be deleted or kept unlinked. Skipped
    ''' once the preparer chose not to be asked again this session, or while that list is open.
    ''' </summary>
    Public Sub CheckExtCalendarUpdates(ByVal calendarItems As List(Of CalendarItem))
        If dontRecheck OrElse settings Is Nothing OrElse settings.ExportCal = 0 Then Exit Sub
        If extAppts IsNot Nothing AndAlso Not extAppts.IsDisposed AndAlso extAppts.Visible Then Exit Sub
        Dim args As PushPullArgs = PushPullArguments()
        Dim lookup As New PushPull(args, Nothing)
        Dim gone As New List(Of PushPull)
        For Each ci In calendarItems.Where(Function(x) Not x.deleted AndAlso x.exported AndAlso Not String.IsNullOrWhiteSpace(x.EventId) AndAlso
                                                If(x.preparer, "").Trim.ToLower = loggedUser)
            If Not lookup.ApptExists(ci.EventApp, ci.EventId.Trim) Then gone.Add(New PushPull(args, ci))
        Next
        If gone.Count = 0 Then Exit Sub
        extAppts = New FrmExternalAppts(Handle)
        extAppts.CreateListView(calendarItems, gone)
        extAppts.ShowDialog(Me)
        PlaceItems()
    End Sub

    ''' <summary>Logout/In and Switch Preparer: the login screen's preparer becomes the logged-in one.</summary>
    Private Sub LogoutPrepBTN_Click(sender As Object, e As EventArgs) Handles LogoutPrepBTN.Click, ExitDropdownSwitchPrep.Click
        Using login As New LoginScreen
            If login.ShowDialog(Me) <> DialogResult.OK OrElse login.IDTXT.Text.Trim = "" Then Exit Sub
            SavePriorSettings()
            Dim user As String = login.IDTXT.Text.Trim.ToLower
            FillPreparerLists(user)
            SetPreparer(user)
        End Using
        dontRecheck = False
        ReadSettings()
        Select Case settings.WhichCalendar
            Case 1
                SetCalendarToWeekly()
            Case 2
                SetCalendarToMonthly()
            Case 3
                SetCalendarToPreparer()
            Case Else
                SetCalendarToDaily()
        End Select
        LoadSCH()
    End Sub

    Private Sub HelpDropDownAbout_Click(sender As Object, e As EventArgs) Handles HelpDropDownAbout.Click
        Using about As New FrmAbout
            about.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>The help videos and manuals page.</summary>
    Private Sub VideoBTN_Click(sender As Object, e As EventArgs) Handles VideoBTN.Click
        Process.Start(HelpScreenUrl.SoftwareManual())
    End Sub
End Class
