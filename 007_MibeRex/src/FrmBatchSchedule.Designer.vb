<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmBatchSchedule
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.grpDaysAvail = New System.Windows.Forms.GroupBox()
        Me.chkMonday = New System.Windows.Forms.CheckBox()
        Me.chkTuesday = New System.Windows.Forms.CheckBox()
        Me.chkWednesday = New System.Windows.Forms.CheckBox()
        Me.chkThursday = New System.Windows.Forms.CheckBox()
        Me.chkfriday = New System.Windows.Forms.CheckBox()
        Me.chkSaturday = New System.Windows.Forms.CheckBox()
        Me.chkSunday = New System.Windows.Forms.CheckBox()
        Me.grpDayDates = New System.Windows.Forms.GroupBox()
        Me.rbtnKeepDays = New System.Windows.Forms.RadioButton()
        Me.rbtnKeepDates = New System.Windows.Forms.RadioButton()
        Me.grpRoll = New System.Windows.Forms.GroupBox()
        Me.rbtnRollForward = New System.Windows.Forms.RadioButton()
        Me.rbtnRollPrev = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.BeginDateDTP = New System.Windows.Forms.DateTimePicker()
        Me.EndDateDTP = New System.Windows.Forms.DateTimePicker()
        Me.dgNotAvailableDates = New System.Windows.Forms.DataGridView()
        Me.colNotAvailable = New CalendarColumn()
        Me.PathTXT = New System.Windows.Forms.TextBox()
        Me.BrowseBTN = New System.Windows.Forms.Button()
        Me.RunBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.grpDaysAvail.SuspendLayout()
        Me.grpDayDates.SuspendLayout()
        Me.grpRoll.SuspendLayout()
        CType(Me.dgNotAvailableDates, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grpDaysAvail
        '
        Dim days = {Me.chkMonday, Me.chkTuesday, Me.chkWednesday, Me.chkThursday, Me.chkfriday, Me.chkSaturday, Me.chkSunday}
        Dim names = {"Monday", "Tuesday", "Wednesday", "Thursday", "Friday", "Saturday", "Sunday"}
        For i As Integer = 0 To 6
            days(i).Name = "chk" & names(i)
            days(i).Text = names(i)
            days(i).Location = New System.Drawing.Point(12, 20 + i * 22)
            days(i).Size = New System.Drawing.Size(100, 20)
            days(i).Checked = i < 5
            Me.grpDaysAvail.Controls.Add(days(i))
        Next
        Me.chkfriday.Name = "chkfriday"
        Me.grpDaysAvail.Location = New System.Drawing.Point(12, 12)
        Me.grpDaysAvail.Size = New System.Drawing.Size(205, 180)
        Me.grpDaysAvail.Text = "Days Available for Appointments"
        '
        'grpDayDates
        '
        Me.rbtnKeepDays.Location = New System.Drawing.Point(12, 20)
        Me.rbtnKeepDays.Size = New System.Drawing.Size(300, 20)
        Me.rbtnKeepDays.Text = "Keep day of the week (Mon, Tues, etc)"
        Me.rbtnKeepDays.Checked = True
        Me.rbtnKeepDates.Location = New System.Drawing.Point(12, 42)
        Me.rbtnKeepDates.Size = New System.Drawing.Size(300, 20)
        Me.rbtnKeepDates.Text = "Keep dates (1st, 2nd, etc of the month)"
        Me.grpDayDates.Controls.AddRange({Me.rbtnKeepDays, Me.rbtnKeepDates})
        Me.grpDayDates.Location = New System.Drawing.Point(230, 12)
        Me.grpDayDates.Size = New System.Drawing.Size(330, 70)
        Me.grpDayDates.Text = "Appointment Date Criteria"
        '
        'grpRoll
        '
        Me.rbtnRollForward.Location = New System.Drawing.Point(12, 20)
        Me.rbtnRollForward.Size = New System.Drawing.Size(300, 20)
        Me.rbtnRollForward.Text = "Roll forward to the next available date"
        Me.rbtnRollForward.Checked = True
        Me.rbtnRollPrev.Location = New System.Drawing.Point(12, 42)
        Me.rbtnRollPrev.Size = New System.Drawing.Size(300, 20)
        Me.rbtnRollPrev.Text = "Roll back to first previous available date"
        Me.grpRoll.Controls.AddRange({Me.rbtnRollForward, Me.rbtnRollPrev})
        Me.grpRoll.Location = New System.Drawing.Point(230, 90)
        Me.grpRoll.Size = New System.Drawing.Size(330, 70)
        Me.grpRoll.Text = "Appointments falling on non-workdays"
        '
        'dates
        '
        Me.Label1.Text = "Begin Date:"
        Me.Label1.Location = New System.Drawing.Point(230, 172)
        Me.Label1.Size = New System.Drawing.Size(75, 20)
        Me.BeginDateDTP.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.BeginDateDTP.Location = New System.Drawing.Point(305, 170)
        Me.BeginDateDTP.Size = New System.Drawing.Size(100, 20)
        Me.Label2.Text = "End Date:"
        Me.Label2.Location = New System.Drawing.Point(415, 172)
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.EndDateDTP.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.EndDateDTP.Location = New System.Drawing.Point(475, 170)
        Me.EndDateDTP.Size = New System.Drawing.Size(100, 20)
        '
        'dgNotAvailableDates
        '
        Me.Label3.Text = "Dates the office is closed:"
        Me.Label3.Location = New System.Drawing.Point(12, 200)
        Me.Label3.Size = New System.Drawing.Size(200, 18)
        Me.colNotAvailable.HeaderText = "Closed on"
        Me.colNotAvailable.Width = 120
        Me.dgNotAvailableDates.Columns.Add(Me.colNotAvailable)
        Me.dgNotAvailableDates.Location = New System.Drawing.Point(12, 220)
        Me.dgNotAvailableDates.Size = New System.Drawing.Size(180, 120)
        Me.dgNotAvailableDates.RowHeadersWidth = 24
        '
        'path
        '
        Me.Label4.Text = "Last year's appointments folder:"
        Me.Label4.Location = New System.Drawing.Point(260, 200)
        Me.Label4.Size = New System.Drawing.Size(300, 18)
        Me.PathTXT.Location = New System.Drawing.Point(260, 220)
        Me.PathTXT.Size = New System.Drawing.Size(250, 20)
        Me.BrowseBTN.Location = New System.Drawing.Point(515, 218)
        Me.BrowseBTN.Size = New System.Drawing.Size(60, 24)
        Me.BrowseBTN.Text = "Browse"
        Me.RunBTN.Location = New System.Drawing.Point(395, 310)
        Me.RunBTN.Size = New System.Drawing.Size(85, 28)
        Me.RunBTN.Text = "Run Batch"
        Me.CancelBTN.Location = New System.Drawing.Point(490, 310)
        Me.CancelBTN.Size = New System.Drawing.Size(85, 28)
        Me.CancelBTN.Text = "Cancel"
        '
        'FrmBatchSchedule
        '
        Me.ClientSize = New System.Drawing.Size(590, 352)
        Me.Controls.AddRange({Me.grpDaysAvail, Me.grpDayDates, Me.grpRoll, Me.Label1, Me.BeginDateDTP, Me.Label2, Me.EndDateDTP,
                              Me.Label3, Me.dgNotAvailableDates, Me.Label4, Me.PathTXT, Me.BrowseBTN, Me.RunBTN, Me.CancelBTN})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBatchSchedule"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Generate Batch Appointments"
        Me.grpDaysAvail.ResumeLayout(False)
        Me.grpDayDates.ResumeLayout(False)
        Me.grpRoll.ResumeLayout(False)
        CType(Me.dgNotAvailableDates, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents grpDaysAvail As GroupBox
    Friend WithEvents chkMonday As CheckBox
    Friend WithEvents chkTuesday As CheckBox
    Friend WithEvents chkWednesday As CheckBox
    Friend WithEvents chkThursday As CheckBox
    Friend WithEvents chkfriday As CheckBox
    Friend WithEvents chkSaturday As CheckBox
    Friend WithEvents chkSunday As CheckBox
    Friend WithEvents grpDayDates As GroupBox
    Friend WithEvents rbtnKeepDays As RadioButton
    Friend WithEvents rbtnKeepDates As RadioButton
    Friend WithEvents grpRoll As GroupBox
    Friend WithEvents rbtnRollForward As RadioButton
    Friend WithEvents rbtnRollPrev As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents BeginDateDTP As DateTimePicker
    Friend WithEvents EndDateDTP As DateTimePicker
    Friend WithEvents dgNotAvailableDates As DataGridView
    Friend WithEvents colNotAvailable As CalendarColumn
    Friend WithEvents PathTXT As TextBox
    Friend WithEvents BrowseBTN As Button
    Friend WithEvents RunBTN As Button
    Friend WithEvents CancelBTN As Button
End Class
