' Shows and edits a document's properties: name and path labels, a description, a status picked
' from a shared list, and the history records kept in a .dat file beside the document. The
' constructor loads the status list before calling FillListview, because the stored status is an
' index into that list. OKButton_Click rewrites the description record in the same .dat file and
' appends any new status to the list file. Option Compare Text makes the "Description" comparisons
' case-insensitive.
Option Compare Text
Imports System.IO
Public Class DisplayProperties
    ''' <summary>
    ''' True only when the .dat file was read without error; it is set at the end of the
    ''' constructor.
    ''' </summary>
    Public bStatus As Boolean = False
    Public Sub New(filetoOpen As String)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim Allow4Change As Boolean
        If My.Computer.FileSystem.FileExists(ApplicationState.DocumentStatus) Then
            Dim mystat() As String = Split(My.Computer.FileSystem.ReadAllText(ApplicationState.DocumentStatus), vbCrLf)
            ' Slot 0 is left blank and the last split piece is dropped, so a file holding "Draft"
            ' CrLf "Final" CrLf gives blank, Draft, Final; a stored index of 1 then means Draft
            ' and 0 means no status.
            Dim tempstat(mystat.GetUpperBound(0)) As String
            tempstat(0) = ""
            Array.Copy(mystat, 0, tempstat, 1, mystat.Length - 1)
            StatusCombo.Items.AddRange(tempstat)
        End If
        FileNameLbl.Text = Path.GetFileName(filetoOpen)
        PathNameLbl.Text = Path.GetDirectoryName(filetoOpen)
        FullPathLbl.Text = filetoOpen
        ' The .dat file has the document's path and name with the extension replaced.
        Allow4Change = FillListview(Path.ChangeExtension(filetoOpen, ".dat"))
        bStatus = Allow4Change
    End Sub

    Private Function FillListview(datFile As String) As Boolean
        Dim filNum As Integer
        Dim ActionStr As String = ""
        Dim WhenStr As String = ""
        Dim whomstr As String = ""
        Dim DescSet As Boolean = False
        Dim lvi As ListViewItem
        Dim returnValue As Boolean = True
        Try
            filNum = FreeFile()
            FileOpen(filNum, datFile, OpenMode.Input)
            Do Until EOF(filNum)
                Input(filNum, ActionStr)
                Input(filNum, WhenStr)
                Input(filNum, whomstr)
                ' True when this is a Description record or one has already been seen, so every
                ' record before the first Description record, such as a leading password line, is
                ' skipped.
                If Not (ActionStr <> "Description" And Not DescSet) Then
                    If ActionStr = "Description" Then
                        ' Quotes were stored as char(32) so they could sit inside a quoted Input
                        ' field; this turns them back into quotes.
                        DescRTB.Text = WhenStr.Replace("char(32)", """") 'Inserts the text back into the string
                        ' A stored index outside the loaded list is ignored, leaving no status
                        ' selected.
                        If StatusCombo.Items.Count > Val(whomstr) Then
                            StatusCombo.SelectedIndex = CInt(Val(whomstr))
                        End If
                        DescSet = True 'Sentinal
                    Else
                        lvi = New ListViewItem()
                        lvi.Text = ActionStr
                        lvi.SubItems.Add(WhenStr)
                        lvi.SubItems.Add(whomstr)
                        ListView1.Items.Add(lvi)
                    End If
                End If
            Loop
            FileClose(filNum)
            Return returnValue
        Catch ex As Exception
            ' Any read failure is reported and makes the function return False, which becomes
            ' bStatus.
            MsgBox("Unable to open " & datFile & ".  Error: " & ex.Message, vbCritical, "Access Error")
            FileClose(filNum)
            returnValue = False
            Return returnValue
        End Try
    End Function

    Private Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        Dim logfile As Long
        Dim LineNum As Long
        Dim lines() As String = New String() {} 'However many
        Dim datFile As String = Path.ChangeExtension(FullPathLbl.Text, ".dat")
        ' A typed status not yet in the list is added, selected and appended to the shared list
        ' file so its index still means the same entry next time.
        If Not StatusCombo.Items.Contains(StatusCombo.Text) Then
            Dim newItem As Integer = StatusCombo.Items.Add(StatusCombo.Text)
            StatusCombo.SelectedIndex = newItem
            If My.Computer.FileSystem.FileExists(ApplicationState.DocumentStatus) Then
                Dim wrtLine As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(ApplicationState.DocumentStatus, True)
                wrtLine.WriteLine(StatusCombo.Text)
                wrtLine.Close()
            Else
                Dim wrtLine As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(ApplicationState.DocumentStatus, True)
                wrtLine.WriteLine(StatusCombo.Text)
                wrtLine.Close()
            End If
        End If
        logfile = FreeFile()
        FileOpen(CInt(logfile), datFile, OpenMode.Input)
        Do Until EOF(CInt(logfile))
            ' The array grows by one slot for each line read.
            ReDim Preserve lines(UBound(lines) + 1)
            lines(UBound(lines)) = LineInput(CInt(logfile))
        Loop
        FileClose(CInt(logfile))
        ' The description record sits on the first line, or on the second when the first line
        ' holds the password key.
        If lines(CInt(LineNum)).StartsWith(ApplicationState.filePasswordStartKey) Then
            LineNum += 1
        End If
        If LineNum > lines.GetUpperBound(0) Then
            ReDim Preserve lines(CInt(LineNum))
        End If
        'Now compose the new entry
        Dim statusval As Long
        If StatusCombo.SelectedIndex < 0 Then
            statusval = 0
        Else
            statusval = StatusCombo.SelectedIndex
        End If
        ' Reverses the decoding done in FillListview.
        Dim descStr As String = DescRTB.Text.Replace("""", "char(32)")
        ' The line at LineNum is overwritten, not inserted, so whatever record was there is
        ' replaced.
        lines(CInt(LineNum)) = "Description, """ & descStr & """, """ & statusval.ToString & """"
        logfile = FreeFile()
        ' Rewrites the whole file; other processes can read it but not write it meanwhile.
        FileOpen(CInt(logfile), datFile, OpenMode.Output, , OpenShare.LockWrite)
        For lineIdx As Integer = 0 To UBound(lines)
            PrintLine(CInt(logfile), lines(lineIdx))
        Next
        FileClose(CInt(logfile))
        Me.Close()
    End Sub

    Private Sub DescRTB_TextChanged(sender As Object, e As EventArgs)
        'Do nothing
    End Sub

    Private Sub DescRTB_TextChanged_1(sender As Object, e As EventArgs) Handles DescRTB.TextChanged

    End Sub
End Class
