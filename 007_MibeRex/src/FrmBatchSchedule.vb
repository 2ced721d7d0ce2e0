Imports System.IO
Imports System.Windows.Forms.Calendar

''' <summary>
''' Admin batch: the choices for copying last year's appointments of a date range one year forward
''' (open days, blocked dates, how dates that fall on closed days move, where last year's
''' appointment file is). Run hands them to FrmProgress, which runs 026's RunBatch.
''' </summary>
Public Class FrmBatchSchedule
    Private mainWindow As Form1

    ''' <summary>The folder of last year's Appts.sch, ending with a separator.</summary>
    Public Property SelectedPath As String

    Public Overloads Function ShowDialog(ByVal itemsFile As FileInfo, ByVal items As List(Of CalendarItem), ByVal pHnd As IntPtr) As DialogResult
        mainWindow = CType(Control.FromHandle(pHnd), Form1)
        ApplicationState.FrmBatchSchedule = Me
        Dim yy As Integer = CInt(Val(ApplicationState.TaxYearSet))
        BeginDateDTP.Value = New Date(1999 + yy, 4, 16)
        EndDateDTP.Value = New Date(2000 + yy, 4, 15)
        ' Last year's schedule folder is this one with the year of its taxappNN folder one less;
        ' without one, this year's folder.
        Dim folder As String = itemsFile.DirectoryName & Path.DirectorySeparatorChar
        Dim prior As String = System.Text.RegularExpressions.Regex.Replace(folder, "(?i)taxapp" & ApplicationState.TaxYearSet, "taxapp" & (yy - 1).ToString("00"))
        PathTXT.Text = If(Directory.Exists(prior), prior, folder)
        Return MyBase.ShowDialog()
    End Function

    Private Sub BrowseBTN_Click(sender As Object, e As EventArgs) Handles BrowseBTN.Click
        Using fb As New FolderBrowserDialog With {.SelectedPath = PathTXT.Text, .Description = "Folder of last year's appointments (Appts.sch)"}
            If fb.ShowDialog(Me) = DialogResult.OK Then PathTXT.Text = fb.SelectedPath
        End Using
    End Sub

    Private Sub RunBTN_Click(sender As Object, e As EventArgs) Handles RunBTN.Click
        If BeginDateDTP.Value.Date > EndDateDTP.Value.Date Then
            MsgBox("The begin date must come before the end date.", MsgBoxStyle.Exclamation, "MibeRex")
            Exit Sub
        End If
        If Not {chkMonday, chkTuesday, chkWednesday, chkThursday, chkfriday, chkSaturday, chkSunday}.Any(Function(c) c.Checked) Then
            MsgBox("Select at least one day on which your office is open.", MsgBoxStyle.Exclamation, "MibeRex")
            Exit Sub
        End If
        SelectedPath = PathTXT.Text.TrimEnd("\"c, "/"c) & Path.DirectorySeparatorChar
        If Not File.Exists(SelectedPath & "Appts.sch") Then
            MsgBox("There is no appointment file (Appts.sch) in " & SelectedPath, MsgBoxStyle.Exclamation, "MibeRex")
            Exit Sub
        End If
        dgNotAvailableDates.EndEdit()
        Dim progress As New FrmProgress
        If progress.ShowDialog(mainWindow.Handle, "", mainWindow.ItemsFile.DirectoryName & Path.DirectorySeparatorChar) = DialogResult.OK Then
            DialogResult = DialogResult.OK
            Close()
        End If
    End Sub

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub
End Class
