<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmClientList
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
        Me.FindTXT = New System.Windows.Forms.TextBox()
        Me.ClientsLV = New System.Windows.Forms.ListView()
        Me.OkBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.Label1.Text = "Find (name or ID):"
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Size = New System.Drawing.Size(110, 18)
        Me.FindTXT.Location = New System.Drawing.Point(125, 12)
        Me.FindTXT.Size = New System.Drawing.Size(250, 20)
        Me.ClientsLV.View = System.Windows.Forms.View.Details
        Me.ClientsLV.FullRowSelect = True
        Me.ClientsLV.MultiSelect = False
        Me.ClientsLV.HideSelection = False
        Me.ClientsLV.Columns.Add("Name", 200)
        Me.ClientsLV.Columns.Add("Type", 45)
        Me.ClientsLV.Columns.Add("ID", 85)
        Me.ClientsLV.Columns.Add("E-mail", 160)
        Me.ClientsLV.Location = New System.Drawing.Point(12, 42)
        Me.ClientsLV.Size = New System.Drawing.Size(510, 260)
        Me.OkBTN.Text = "OK"
        Me.OkBTN.Location = New System.Drawing.Point(356, 312)
        Me.OkBTN.Size = New System.Drawing.Size(80, 26)
        Me.CancelBTN.Text = "Cancel"
        Me.CancelBTN.Location = New System.Drawing.Point(442, 312)
        Me.CancelBTN.Size = New System.Drawing.Size(80, 26)
        Me.AcceptButton = Me.OkBTN
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(534, 350)
        Me.Controls.AddRange({Me.Label1, Me.FindTXT, Me.ClientsLV, Me.OkBTN, Me.CancelBTN})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmClientList"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Client List"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents FindTXT As TextBox
    Friend WithEvents ClientsLV As ListView
    Friend WithEvents OkBTN As Button
    Friend WithEvents CancelBTN As Button
End Class
