''' <summary>Asks the DorteMex job type of a batch (0 to 3).</summary>
Public Class GWBatchJobType
    Inherits Form

    ''' <summary>
    ''' DropDownList keeps the user to the four entries, so SelectedIndex is the job type itself (0
    ''' to 3).
    ''' </summary>
    Private ReadOnly TypeCMB As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(12, 12), .Width = 200}
    Private ReadOnly OKBTN As New Button With {.Text = "&OK", .Location = New Point(137, 44), .DialogResult = DialogResult.OK}

    Public Sub New(currentType As Long)
        Text = "Job Type"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(224, 79)
        TypeCMB.Items.AddRange(New Object() {"Populate", "Organize", "Populate and Trades", "Organize and Trades"})
        ' Clamps before CInt so any Long gives a valid index, e.g. 7 selects 3 and -2 selects 0.
        TypeCMB.SelectedIndex = CInt(Math.Max(0, Math.Min(3, currentType)))
        Controls.AddRange(New Control() {TypeCMB, OKBTN})
        AcceptButton = OKBTN
    End Sub

    Public Function getJobType() As Long
        Return TypeCMB.SelectedIndex
    End Function
End Class
