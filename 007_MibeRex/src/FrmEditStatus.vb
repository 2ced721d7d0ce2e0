Imports FileHelpers

''' <summary>
''' Edits the appointment statuses of the colours file (SchColors.cfg): each entry's name and
''' colour. The first entry is the default (no colour) and stays as it is. Save writes the file,
''' which every appointment dialog reads again.
''' </summary>
Public Class FrmEditStatus
    Private statuses As New List(Of SchedulerColors)

    Public Sub New(ByVal pHnd As IntPtr)
        InitializeComponent()
    End Sub

    Private Sub FrmEditStatus_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim engine As New FileHelperEngine(Of SchedulerColors)
        statuses = engine.ReadFile(ApplicationState.Form1.ColorsFile.FullName).ToList
        StatusGrid.Rows.Clear()
        For i As Integer = 1 To statuses.Count - 1
            Dim r As Integer = StatusGrid.Rows.Add(statuses(i).appointmentColor, "")
            StatusGrid.Rows(r).Cells(1).Style.BackColor = statuses(i).imageRgb
            StatusGrid.Rows(r).Cells(1).Style.SelectionBackColor = statuses(i).imageRgb
        Next
    End Sub

    ''' <summary>A click on a colour cell picks a new colour for that status.</summary>
    Private Sub StatusGrid_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles StatusGrid.CellClick
        If e.RowIndex < 0 OrElse e.ColumnIndex <> 1 Then Exit Sub
        Dim cell = StatusGrid.Rows(e.RowIndex).Cells(1)
        Using cd As New ColorDialog With {.Color = cell.Style.BackColor, .FullOpen = True}
            If cd.ShowDialog(Me) = DialogResult.OK Then
                cell.Style.BackColor = cd.Color
                cell.Style.SelectionBackColor = cd.Color
            End If
        End Using
    End Sub

    Private Sub SaveBTN_Click(sender As Object, e As EventArgs) Handles SaveBTN.Click
        StatusGrid.EndEdit()
        For Each row As DataGridViewRow In StatusGrid.Rows
            Dim name As String = Convert.ToString(row.Cells(0).Value).Replace("|", "").Trim
            If name = "" Then
                MsgBox("Each status needs a name.", MsgBoxStyle.Exclamation, "MibeRex")
                Exit Sub
            End If
            statuses(row.Index + 1).appointmentColor = name
            statuses(row.Index + 1).imageRgb = row.Cells(1).Style.BackColor
        Next
        Dim engine As New FileHelperEngine(Of SchedulerColors)
        engine.WriteFile(ApplicationState.Form1.ColorsFile.FullName, statuses)
        DialogResult = DialogResult.OK
        Close()
    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
