''' <summary>
''' Lists release-note text files found in the SERVPACK\NOTES folder under the executable's
''' directory, and launches external update programs. The constructor fills the list once and then
''' sorts it. Each row holds a title, a release date and, in subitem 2, the note file's full path.
''' Double-clicking a row, or pressing Enter on one, opens that path through the shell. Pressing
''' Enter with nothing selected clicks the update button instead.
''' </summary>
Public Class UpdateManager

    Private Sub UpdateNotes_DoubleClick(sender As System.Object, e As System.EventArgs) Handles UpdateNotes.DoubleClick
        ' Only the first selected row is used, and its stored path is opened.
        System.Diagnostics.Process.Start(Me.UpdateNotes.SelectedItems.Item(0).SubItems(2).Text)
    End Sub

    Private Sub UpdateNotes_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles UpdateNotes.KeyUp
        If e.KeyCode = Keys.Enter Then
            Dim thisArg As New EventArgs
            ' Enter with no selection starts an update; with a selection it acts like a
            ' double-click.
            If IsNothing(UpdateNotes.SelectedItems) Or UpdateNotes.SelectedItems.Count = 0 Then
                UpdateButton.PerformClick()
            Else
                UpdateNotes_DoubleClick(sender, thisArg)
            End If
        End If
    End Sub

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        BuildUpdateListview()
    End Sub

    Private Sub BuildUpdateListview()
        Dim objListViewItem As ListViewItem
        Dim txtFileLine As String

        ' TrimEnd keeps the separator single, so "C:\App\" becomes "C:\App\SERVPACK\NOTES".
        Dim srcFolder As String = ApplicationState.exeDir.TrimEnd("\"c) & "\SERVPACK\NOTES"
        ' The patch manager installs its notes as <patch>.TXT; off Windows the pattern's case counts.
        For Each foundFile As String In My.Computer.FileSystem.GetFiles(srcFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.txt", "*.TXT")
            objListViewItem = New ListViewItem

            Dim sr As System.IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(foundFile)
            ' Only the first two lines are read: a title, then a date.
            txtFileLine = sr.ReadLine ' Release Notes File Title
            ' Any folder and extension in the title line are stripped, so "NOTES\P1.TXT" shows as
            ' "P1".
            objListViewItem.Text = System.IO.Path.GetFileNameWithoutExtension(txtFileLine)
            txtFileLine = sr.ReadLine  ' Release Notes File Date
            sr.Close()
            ' Cuts the first 14 characters, the length of "Release Date: ", leaving only the date
            ' text.
            objListViewItem.SubItems.Add(txtFileLine.Remove(0, "Release Date: ".Length))
            objListViewItem.SubItems.Add(foundFile)
            UpdateNotes.Items.Add(objListViewItem)
        Next
        ' Sorting runs once, after every file has been added.
        SortNotes()
    End Sub

    Private Sub ExitButton_Click(sender As System.Object, e As System.EventArgs) Handles ExitButton.Click
        Me.Close()
    End Sub

    Private Sub HelpBtn_Click(sender As System.Object, e As System.EventArgs) Handles HelpBtn.Click
        ApplicationState.GetHelp(11458, CUInt(Me.Handle))
    End Sub

    Private Sub UpdateManager_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        If e.KeyCode = Keys.Enter Then
            ' At form level, Enter acts only when nothing is selected.
            If IsNothing(UpdateNotes.SelectedItems) Or UpdateNotes.SelectedItems.Count = 0 Then
                UpdateButton.PerformClick()
            End If
        End If
    End Sub

    Private Sub UpdateButton_Click(sender As System.Object, e As System.EventArgs) Handles UpdateButton.Click
        If IsNothing(System.Diagnostics.Process.Start(ApplicationState.exeDir.TrimEnd("\"c) & "\PTCHMGR2.EXE", "MIRONIX.EXE UPDATE")) Then
        End If
    End Sub

    Private Sub Automatic_Click(sender As System.Object, e As System.EventArgs) Handles Automatic.Click
        System.Diagnostics.Process.Start(ApplicationState.exeDir.TrimEnd("\"c) & "\DDMAUUP.EXE", "SHOW")
    End Sub

    Private Sub SortNotes()
        ' The sorter is built with 1 and descending order, then assigned before Sort so the list
        ' uses it.
        Dim sorter As New GWLVWSort(1, ListViewExtensions.SortOrder.Descending)
        Me.UpdateNotes.ListViewItemSorter = sorter
        Me.UpdateNotes.Sort()
    End Sub

End Class
