<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AppointmentSearch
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ClientTXT = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FromDTP = New System.Windows.Forms.DateTimePicker()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ToDTP = New System.Windows.Forms.DateTimePicker()
        Me.SearchBTN = New System.Windows.Forms.Button()
        Me.ResultsLV = New System.Windows.Forms.ListView()
        Me.StatusLBL = New System.Windows.Forms.Label()
        Me.OpenBTN = New System.Windows.Forms.Button()
        Me.CloseBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Text = "Client (name, company or ID):"
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Size = New System.Drawing.Size(170, 18)
        Me.ClientTXT.Location = New System.Drawing.Point(185, 12)
        Me.ClientTXT.Size = New System.Drawing.Size(220, 20)
        Me.Label2.Text = "From:"
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Size = New System.Drawing.Size(40, 18)
        Me.FromDTP.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.FromDTP.ShowCheckBox = True
        Me.FromDTP.Location = New System.Drawing.Point(55, 42)
        Me.FromDTP.Size = New System.Drawing.Size(120, 20)
        Me.Label3.Text = "To:"
        Me.Label3.Location = New System.Drawing.Point(185, 45)
        Me.Label3.Size = New System.Drawing.Size(30, 18)
        Me.ToDTP.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.ToDTP.ShowCheckBox = True
        Me.ToDTP.Location = New System.Drawing.Point(215, 42)
        Me.ToDTP.Size = New System.Drawing.Size(120, 20)
        Me.SearchBTN.Text = "&Search"
        Me.SearchBTN.Location = New System.Drawing.Point(420, 10)
        Me.SearchBTN.Size = New System.Drawing.Size(80, 26)
        Me.ResultsLV.View = System.Windows.Forms.View.Details
        Me.ResultsLV.FullRowSelect = True
        Me.ResultsLV.MultiSelect = False
        Me.ResultsLV.HideSelection = False
        Me.ResultsLV.Columns.Add("Start", 120)
        Me.ResultsLV.Columns.Add("End", 70)
        Me.ResultsLV.Columns.Add("Client", 170)
        Me.ResultsLV.Columns.Add("Preparer", 80)
        Me.ResultsLV.Columns.Add("Day Phone", 90)
        Me.ResultsLV.Location = New System.Drawing.Point(12, 72)
        Me.ResultsLV.Size = New System.Drawing.Size(560, 250)
        Me.ResultsLV.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.StatusLBL.Location = New System.Drawing.Point(12, 335)
        Me.StatusLBL.Size = New System.Drawing.Size(300, 18)
        Me.StatusLBL.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.OpenBTN.Text = "&Open"
        Me.OpenBTN.Location = New System.Drawing.Point(406, 330)
        Me.OpenBTN.Size = New System.Drawing.Size(80, 26)
        Me.OpenBTN.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.CloseBTN.Text = "&Close"
        Me.CloseBTN.Location = New System.Drawing.Point(492, 330)
        Me.CloseBTN.Size = New System.Drawing.Size(80, 26)
        Me.CloseBTN.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.AcceptButton = Me.SearchBTN
        Me.CancelButton = Me.CloseBTN
        Me.ClientSize = New System.Drawing.Size(584, 365)
        Me.Controls.AddRange({Me.Label1, Me.ClientTXT, Me.Label2, Me.FromDTP, Me.Label3, Me.ToDTP, Me.SearchBTN,
                              Me.ResultsLV, Me.StatusLBL, Me.OpenBTN, Me.CloseBTN})
        Me.MinimizeBox = False
        Me.Name = "AppointmentSearch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Search Appointments"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents ClientTXT As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents FromDTP As DateTimePicker
    Friend WithEvents Label3 As Label
    Friend WithEvents ToDTP As DateTimePicker
    Friend WithEvents SearchBTN As Button
    Friend WithEvents ResultsLV As ListView
    Friend WithEvents StatusLBL As Label
    Friend WithEvents OpenBTN As Button
    Friend WithEvents CloseBTN As Button
End Class
