<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmEditStatus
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
        Me.StatusGrid = New System.Windows.Forms.DataGridView()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colColor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SaveBTN = New System.Windows.Forms.Button()
        Me.CancelBTN = New System.Windows.Forms.Button()
        CType(Me.StatusGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        Me.colName.HeaderText = "Status"
        Me.colName.Width = 180
        Me.colColor.HeaderText = "Colour (click to change)"
        Me.colColor.ReadOnly = True
        Me.colColor.Width = 150
        Me.StatusGrid.Columns.AddRange({Me.colName, Me.colColor})
        Me.StatusGrid.AllowUserToAddRows = False
        Me.StatusGrid.AllowUserToDeleteRows = False
        Me.StatusGrid.RowHeadersVisible = False
        Me.StatusGrid.Location = New System.Drawing.Point(12, 12)
        Me.StatusGrid.Size = New System.Drawing.Size(360, 300)
        Me.SaveBTN.Text = "&Save"
        Me.SaveBTN.Location = New System.Drawing.Point(206, 322)
        Me.SaveBTN.Size = New System.Drawing.Size(80, 26)
        Me.CancelBTN.Text = "Cancel"
        Me.CancelBTN.Location = New System.Drawing.Point(292, 322)
        Me.CancelBTN.Size = New System.Drawing.Size(80, 26)
        Me.CancelButton = Me.CancelBTN
        Me.ClientSize = New System.Drawing.Size(384, 360)
        Me.Controls.AddRange({Me.StatusGrid, Me.SaveBTN, Me.CancelBTN})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmEditStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Appointment Statuses"
        CType(Me.StatusGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents StatusGrid As DataGridView
    Friend WithEvents colName As DataGridViewTextBoxColumn
    Friend WithEvents colColor As DataGridViewTextBoxColumn
    Friend WithEvents SaveBTN As Button
    Friend WithEvents CancelBTN As Button
End Class
