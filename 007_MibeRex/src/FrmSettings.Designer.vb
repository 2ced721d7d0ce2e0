<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmSettings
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
        Me.ApptDurationCMB = New System.Windows.Forms.ComboBox()
        Me.IncrementsCMB = New System.Windows.Forms.ComboBox()
        Me.ExportCalCMB = New System.Windows.Forms.ComboBox()
        Me.GoogleCalTXT = New System.Windows.Forms.TextBox()
        Me.SubjectTXT = New System.Windows.Forms.TextBox()
        Me.ConfirmedColorBTN = New System.Windows.Forms.Button()
        Me.GroupColorBTN = New System.Windows.Forms.Button()
        Me.DragDropCHK = New System.Windows.Forms.CheckBox()
        Me.PrivateCHK = New System.Windows.Forms.CheckBox()
        Me.RemindersCHK = New System.Windows.Forms.CheckBox()
        Me.ZipCHK = New System.Windows.Forms.CheckBox()
        Me.NoScreenCHK = New System.Windows.Forms.CheckBox()
        Me.LastFirstCHK = New System.Windows.Forms.CheckBox()
        Me.HoursBTN = New System.Windows.Forms.Button()
        Me.EmailBTN = New System.Windows.Forms.Button()
        Me.OkBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        For Each cb In {Me.ApptDurationCMB, Me.IncrementsCMB, Me.ExportCalCMB}
            cb.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Next
        Me.ExportCalCMB.Items.AddRange(New Object() {"None", "Outlook", "Google"})
        Me.ConfirmedColorBTN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GroupColorBTN.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Dim rows As New List(Of KeyValuePair(Of String, System.Windows.Forms.Control)) From {
            New KeyValuePair(Of String, System.Windows.Forms.Control)("Appointment length:", Me.ApptDurationCMB),
            New KeyValuePair(Of String, System.Windows.Forms.Control)("Calendar time scale:", Me.IncrementsCMB),
            New KeyValuePair(Of String, System.Windows.Forms.Control)("Confirmed appointment colour:", Me.ConfirmedColorBTN),
            New KeyValuePair(Of String, System.Windows.Forms.Control)("Group appointment colour:", Me.GroupColorBTN),
            New KeyValuePair(Of String, System.Windows.Forms.Control)("External calendar:", Me.ExportCalCMB),
            New KeyValuePair(Of String, System.Windows.Forms.Control)("Google calendar ID:", Me.GoogleCalTXT),
            New KeyValuePair(Of String, System.Windows.Forms.Control)("E-mail subject:", Me.SubjectTXT)}
        Dim y As Integer = 12
        For Each r In rows
            Me.Controls.Add(New System.Windows.Forms.Label() With {.Text = r.Key, .Location = New System.Drawing.Point(12, y + 3), .Size = New System.Drawing.Size(180, 18)})
            r.Value.Location = New System.Drawing.Point(195, y)
            r.Value.Size = New System.Drawing.Size(220, 22)
            Me.Controls.Add(r.Value)
            y += 28
        Next
        Dim checks = {Me.DragDropCHK, Me.PrivateCHK, Me.RemindersCHK, Me.ZipCHK, Me.NoScreenCHK, Me.LastFirstCHK}
        Dim texts = {"Drag and drop appointments on the calendar", "New appointments are private", "Reminders on",
                     "Fill city and state from the ZIP code", "Send e-mail without showing it first", "Show names last name first"}
        For i As Integer = 0 To checks.Length - 1
            checks(i).Text = texts(i)
            checks(i).Location = New System.Drawing.Point(12, y)
            checks(i).Size = New System.Drawing.Size(400, 20)
            Me.Controls.Add(checks(i))
            y += 22
        Next
        y += 8
        Me.HoursBTN.Text = "Preparer &Hours..."
        Me.HoursBTN.Location = New System.Drawing.Point(12, y)
        Me.HoursBTN.Size = New System.Drawing.Size(130, 26)
        Me.EmailBTN.Text = "&E-mail Setup..."
        Me.EmailBTN.Location = New System.Drawing.Point(150, y)
        Me.EmailBTN.Size = New System.Drawing.Size(120, 26)
        y += 40
        Me.OkBTN.Text = "OK"
        Me.OkBTN.Location = New System.Drawing.Point(249, y)
        Me.OkBTN.Size = New System.Drawing.Size(80, 26)
        Me.CancelBTN.Text = "Cancel"
        Me.CancelBTN.Location = New System.Drawing.Point(335, y)
        Me.CancelBTN.Size = New System.Drawing.Size(80, 26)
        Me.Controls.AddRange({Me.HoursBTN, Me.EmailBTN, Me.OkBTN, Me.CancelBTN})
        Me.AcceptButton = Me.OkBTN
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(430, y + 38)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmSettings"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Setup"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents ApptDurationCMB As ComboBox
    Friend WithEvents IncrementsCMB As ComboBox
    Friend WithEvents ExportCalCMB As ComboBox
    Friend WithEvents GoogleCalTXT As TextBox
    Friend WithEvents SubjectTXT As TextBox
    Friend WithEvents ConfirmedColorBTN As Button
    Friend WithEvents GroupColorBTN As Button
    Friend WithEvents DragDropCHK As CheckBox
    Friend WithEvents PrivateCHK As CheckBox
    Friend WithEvents RemindersCHK As CheckBox
    Friend WithEvents ZipCHK As CheckBox
    Friend WithEvents NoScreenCHK As CheckBox
    Friend WithEvents LastFirstCHK As CheckBox
    Friend WithEvents HoursBTN As Button
    Friend WithEvents EmailBTN As Button
    Friend WithEvents OkBTN As Button
    Friend WithEvents CancelBTN As Button
End Class
