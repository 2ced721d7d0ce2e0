<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUpdateSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grpDaysAvail = New System.Windows.Forms.GroupBox()
        Me.chkSunday = New System.Windows.Forms.CheckBox()
        Me.chkSaturday = New System.Windows.Forms.CheckBox()
        Me.chkfriday = New System.Windows.Forms.CheckBox()
        Me.chkThursday = New System.Windows.Forms.CheckBox()
        Me.chkWednesday = New System.Windows.Forms.CheckBox()
        Me.chkTuesday = New System.Windows.Forms.CheckBox()
        Me.chkMonday = New System.Windows.Forms.CheckBox()
        Me.lblMessForDaysAvail = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.rbtnKeepDates = New System.Windows.Forms.RadioButton()
        Me.rbtnKeepDays = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.rbtnRollForward = New System.Windows.Forms.RadioButton()
        Me.rbtnRollPrev = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.EndDateDTP = New System.Windows.Forms.DateTimePicker()
        Me.BeginDateDTP = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonRunBatch = New System.Windows.Forms.Button()
        Me.ButtonUpdateSettings = New System.Windows.Forms.Button()
        Me.grpDaysAvail.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'grpDaysAvail
        '
        Me.grpDaysAvail.Controls.Add(Me.chkSunday)
        Me.grpDaysAvail.Controls.Add(Me.chkSaturday)
        Me.grpDaysAvail.Controls.Add(Me.chkfriday)
        Me.grpDaysAvail.Controls.Add(Me.chkThursday)
        Me.grpDaysAvail.Controls.Add(Me.chkWednesday)
        Me.grpDaysAvail.Controls.Add(Me.chkTuesday)
        Me.grpDaysAvail.Controls.Add(Me.chkMonday)
        Me.grpDaysAvail.Controls.Add(Me.lblMessForDaysAvail)
        Me.grpDaysAvail.Location = New System.Drawing.Point(25, 23)
        Me.grpDaysAvail.Name = "grpDaysAvail"
        Me.grpDaysAvail.Size = New System.Drawing.Size(761, 94)
        Me.grpDaysAvail.TabIndex = 4
        Me.grpDaysAvail.TabStop = False
        Me.grpDaysAvail.Text = "Days Available for Appointments"
        '
        'chkSunday
        '
        Me.chkSunday.AutoSize = True
        Me.chkSunday.Location = New System.Drawing.Point(586, 60)
        Me.chkSunday.Name = "chkSunday"
        Me.chkSunday.Size = New System.Drawing.Size(62, 17)
        Me.chkSunday.TabIndex = 7
        Me.chkSunday.Text = "Sunday"
        Me.chkSunday.UseVisualStyleBackColor = True
        '
        'chkSaturday
        '
        Me.chkSaturday.AutoSize = True
        Me.chkSaturday.Checked = True
        Me.chkSaturday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSaturday.Location = New System.Drawing.Point(498, 60)
        Me.chkSaturday.Name = "chkSaturday"
        Me.chkSaturday.Size = New System.Drawing.Size(68, 17)
        Me.chkSaturday.TabIndex = 6
        Me.chkSaturday.Text = "Saturday"
        Me.chkSaturday.UseVisualStyleBackColor = True
        '
        'chkfriday
        '
        Me.chkfriday.AutoSize = True
        Me.chkfriday.Checked = True
        Me.chkfriday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkfriday.Location = New System.Drawing.Point(415, 60)
        Me.chkfriday.Name = "chkfriday"
        Me.chkfriday.Size = New System.Drawing.Size(54, 17)
        Me.chkfriday.TabIndex = 5
        Me.chkfriday.Text = "Friday"
        Me.chkfriday.UseVisualStyleBackColor = True
        '
        'chkThursday
        '
        Me.chkThursday.AutoSize = True
        Me.chkThursday.Checked = True
        Me.chkThursday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkThursday.Location = New System.Drawing.Point(325, 60)
        Me.chkThursday.Name = "chkThursday"
        Me.chkThursday.Size = New System.Drawing.Size(70, 17)
        Me.chkThursday.TabIndex = 4
        Me.chkThursday.Text = "Thursday"
        Me.chkThursday.UseVisualStyleBackColor = True
        '
        'chkWednesday
        '
        Me.chkWednesday.AutoSize = True
        Me.chkWednesday.Checked = True
        Me.chkWednesday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkWednesday.Location = New System.Drawing.Point(219, 60)
        Me.chkWednesday.Name = "chkWednesday"
        Me.chkWednesday.Size = New System.Drawing.Size(83, 17)
        Me.chkWednesday.TabIndex = 3
        Me.chkWednesday.Text = "Wednesday"
        Me.chkWednesday.UseVisualStyleBackColor = True
        '
        'chkTuesday
        '
        Me.chkTuesday.AutoSize = True
        Me.chkTuesday.Checked = True
        Me.chkTuesday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkTuesday.Location = New System.Drawing.Point(134, 60)
        Me.chkTuesday.Name = "chkTuesday"
        Me.chkTuesday.Size = New System.Drawing.Size(67, 17)
        Me.chkTuesday.TabIndex = 2
        Me.chkTuesday.Text = "Tuesday"
        Me.chkTuesday.UseVisualStyleBackColor = True
        '
        'chkMonday
        '
        Me.chkMonday.AutoSize = True
        Me.chkMonday.Checked = True
        Me.chkMonday.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkMonday.Location = New System.Drawing.Point(47, 60)
        Me.chkMonday.Name = "chkMonday"
        Me.chkMonday.Size = New System.Drawing.Size(64, 17)
        Me.chkMonday.TabIndex = 1
        Me.chkMonday.Text = "Monday"
        Me.chkMonday.UseVisualStyleBackColor = True
        '
        'lblMessForDaysAvail
        '
        Me.lblMessForDaysAvail.AutoSize = True
        Me.lblMessForDaysAvail.Location = New System.Drawing.Point(44, 29)
        Me.lblMessForDaysAvail.Name = "lblMessForDaysAvail"
        Me.lblMessForDaysAvail.Size = New System.Drawing.Size(290, 13)
        Me.lblMessForDaysAvail.TabIndex = 0
        Me.lblMessForDaysAvail.Text = "Select all days of the week in which your office will be open."
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.GroupBox5)
        Me.GroupBox3.Controls.Add(Me.GroupBox4)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Location = New System.Drawing.Point(25, 138)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(761, 150)
        Me.GroupBox3.TabIndex = 6
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Appointment Date Criteria (Keep day/dates does not apply to Recurring Appointment" &
    "s)"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.rbtnKeepDates)
        Me.GroupBox5.Controls.Add(Me.rbtnKeepDays)
        Me.GroupBox5.Location = New System.Drawing.Point(36, 80)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(704, 64)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(180, 39)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(332, 13)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Example:  Thursday 02/02/2012 will update to Saturday 02/01/2013"
        '
        'rbtnKeepDates
        '
        Me.rbtnKeepDates.AutoSize = True
        Me.rbtnKeepDates.Location = New System.Drawing.Point(418, 19)
        Me.rbtnKeepDates.Name = "rbtnKeepDates"
        Me.rbtnKeepDates.Size = New System.Drawing.Size(209, 17)
        Me.rbtnKeepDates.TabIndex = 1
        Me.rbtnKeepDates.Text = "Keep dates (1st, 2nd, etc of the month)"
        Me.rbtnKeepDates.UseVisualStyleBackColor = True
        '
        'rbtnKeepDays
        '
        Me.rbtnKeepDays.AutoSize = True
        Me.rbtnKeepDays.Checked = True
        Me.rbtnKeepDays.Location = New System.Drawing.Point(42, 19)
        Me.rbtnKeepDays.Name = "rbtnKeepDays"
        Me.rbtnKeepDays.Size = New System.Drawing.Size(210, 17)
        Me.rbtnKeepDays.TabIndex = 0
        Me.rbtnKeepDays.TabStop = True
        Me.rbtnKeepDays.Text = "Keep day of the week (Mon, Tues, etc)"
        Me.rbtnKeepDays.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.rbtnRollForward)
        Me.GroupBox4.Controls.Add(Me.rbtnRollPrev)
        Me.GroupBox4.Location = New System.Drawing.Point(39, 36)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(704, 38)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        '
        'rbtnRollForward
        '
        Me.rbtnRollForward.AutoSize = True
        Me.rbtnRollForward.Checked = True
        Me.rbtnRollForward.Location = New System.Drawing.Point(415, 15)
        Me.rbtnRollForward.Name = "rbtnRollForward"
        Me.rbtnRollForward.Size = New System.Drawing.Size(203, 17)
        Me.rbtnRollForward.TabIndex = 1
        Me.rbtnRollForward.TabStop = True
        Me.rbtnRollForward.Text = "Roll forward to the next available date"
        Me.rbtnRollForward.UseVisualStyleBackColor = True
        '
        'rbtnRollPrev
        '
        Me.rbtnRollPrev.AutoSize = True
        Me.rbtnRollPrev.Location = New System.Drawing.Point(39, 15)
        Me.rbtnRollPrev.Name = "rbtnRollPrev"
        Me.rbtnRollPrev.Size = New System.Drawing.Size(213, 17)
        Me.rbtnRollPrev.TabIndex = 0
        Me.rbtnRollPrev.Text = "Roll back to first previous available date"
        Me.rbtnRollPrev.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(36, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(436, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Select your preference for appointment dates that would fall on non-workdays and " &
    "holidays."
        '
        'EndDateDTP
        '
        Me.EndDateDTP.CustomFormat = "MM/dd/yyyy"
        Me.EndDateDTP.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.EndDateDTP.Location = New System.Drawing.Point(419, 306)
        Me.EndDateDTP.Name = "EndDateDTP"
        Me.EndDateDTP.Size = New System.Drawing.Size(200, 20)
        Me.EndDateDTP.TabIndex = 20
        '
        'BeginDateDTP
        '
        Me.BeginDateDTP.CustomFormat = "MM/dd/yyyy"
        Me.BeginDateDTP.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.BeginDateDTP.Location = New System.Drawing.Point(109, 306)
        Me.BeginDateDTP.Name = "BeginDateDTP"
        Me.BeginDateDTP.Size = New System.Drawing.Size(200, 20)
        Me.BeginDateDTP.TabIndex = 19
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(358, 308)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "End Date:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(31, 308)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(63, 13)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "Begin Date:"
        '
        'ButtonRunBatch
        '
        Me.ButtonRunBatch.Location = New System.Drawing.Point(711, 365)
        Me.ButtonRunBatch.Name = "ButtonRunBatch"
        Me.ButtonRunBatch.Size = New System.Drawing.Size(75, 23)
        Me.ButtonRunBatch.TabIndex = 21
        Me.ButtonRunBatch.Text = "Run Batch"
        Me.ButtonRunBatch.UseVisualStyleBackColor = True
        '
        'ButtonUpdateSettings
        '
        Me.ButtonUpdateSettings.Location = New System.Drawing.Point(611, 365)
        Me.ButtonUpdateSettings.Name = "ButtonUpdateSettings"
        Me.ButtonUpdateSettings.Size = New System.Drawing.Size(94, 23)
        Me.ButtonUpdateSettings.TabIndex = 22
        Me.ButtonUpdateSettings.Text = "Update Settings"
        Me.ButtonUpdateSettings.UseVisualStyleBackColor = True
        '
        'FrmUpdateSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(818, 398)
        Me.Controls.Add(Me.ButtonUpdateSettings)
        Me.Controls.Add(Me.ButtonRunBatch)
        Me.Controls.Add(Me.EndDateDTP)
        Me.Controls.Add(Me.BeginDateDTP)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.grpDaysAvail)
        Me.Name = "FrmUpdateSettings"
        Me.Text = "Scheduler - Update Settings"
        Me.grpDaysAvail.ResumeLayout(False)
        Me.grpDaysAvail.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grpDaysAvail As GroupBox
    Friend WithEvents chkSunday As CheckBox
    Friend WithEvents chkSaturday As CheckBox
    Friend WithEvents chkfriday As CheckBox
    Friend WithEvents chkThursday As CheckBox
    Friend WithEvents chkWednesday As CheckBox
    Friend WithEvents chkTuesday As CheckBox
    Friend WithEvents chkMonday As CheckBox
    Friend WithEvents lblMessForDaysAvail As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label7 As Label
    Friend WithEvents rbtnKeepDates As RadioButton
    Friend WithEvents rbtnKeepDays As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents rbtnRollForward As RadioButton
    Friend WithEvents rbtnRollPrev As RadioButton
    Friend WithEvents Label6 As Label
    Friend WithEvents EndDateDTP As DateTimePicker
    Friend WithEvents BeginDateDTP As DateTimePicker
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents ButtonRunBatch As Button
    Friend WithEvents ButtonUpdateSettings As Button
End Class
