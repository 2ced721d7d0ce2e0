<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PullAppts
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
        Me.InfoLBL = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FromDTP = New System.Windows.Forms.DateTimePicker()
        Me.PullBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.InfoLBL.Location = New System.Drawing.Point(12, 12)
        Me.InfoLBL.Size = New System.Drawing.Size(330, 36)
        Me.InfoLBL.Text = "Take the events of the external calendar into your schedule."
        Me.Label1.Text = "Appointments from:"
        Me.Label1.Location = New System.Drawing.Point(12, 58)
        Me.Label1.Size = New System.Drawing.Size(115, 18)
        Me.FromDTP.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.FromDTP.Location = New System.Drawing.Point(130, 55)
        Me.FromDTP.Size = New System.Drawing.Size(110, 20)
        Me.PullBTN.Text = "&Pull"
        Me.PullBTN.Location = New System.Drawing.Point(176, 92)
        Me.PullBTN.Size = New System.Drawing.Size(80, 26)
        Me.CancelBTN.Text = "Cancel"
        Me.CancelBTN.Location = New System.Drawing.Point(262, 92)
        Me.CancelBTN.Size = New System.Drawing.Size(80, 26)
        Me.AcceptButton = Me.PullBTN
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(354, 130)
        Me.Controls.AddRange({Me.InfoLBL, Me.Label1, Me.FromDTP, Me.PullBTN, Me.CancelBTN})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PullAppts"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pull Appointments"
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents InfoLBL As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents FromDTP As DateTimePicker
    Friend WithEvents PullBTN As Button
    Friend WithEvents CancelBTN As Button
End Class
