' Lets the user pick a client, build a job from PDFs and scans, and track submitted jobs. Choosing
' a client in the combo box loads its saved job, and the file, scan and option handlers fill the
' submit list and recompute the token count. The handlers share the flags edited, handleChange,
' saveNow and previousCMBSelection. Edits set edited, and saveNow decides whether a change is
' saved at once. The job list is read from GW.CFG, a file of "><"-separated lines. A background
' worker asks the service about pending jobs, rewrites matching lines in GW.CFG and reloads the
' list when anything changed.
Imports System.ComponentModel
Imports System.IO
Imports System.Math
Partial Public Class DortemexStatus
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the Path of the first combo item whose encSSN matches, or "" when none does.
    ''' RebuildGWFile treats "" as the signal to build a path itself. When intOrExt is True and the
    ''' item has no Path yet, GetExternalPath fills it and the value is kept on the item for later
    ''' calls.
    ''' </summary>
    Function getPathFromSSN(encSSN As String) As String
        For Each itm In WhichClientCMB.Items
            Dim tem As WhichClientCMBItem = CType(itm, WhichClientCMBItem)
            If tem.encSSN = encSSN Then
                If IsNothing(tem.Path) And intOrExt = True Then
                    tem.Path = GetExternalPath(tem.encSSN)
                End If
                Return tem.Path
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Gives the display text of the first matching item, or the placeholder text "No Name Found"
    ''' when no item matches.
    ''' </summary>
    Private Function getNameFromSSN(encSSN As String) As String
        For Each itm In WhichClientCMB.Items
            Dim tem As WhichClientCMBItem = CType(itm, WhichClientCMBItem)
            If tem.encSSN = encSSN Then
                Return tem.Text
            End If
        Next
        Return "No Name Found"
    End Function

    ''' <summary>
    ''' When the user declines to discard edits, handleChange is set False before SelectedItem is
    ''' put back. The re-entrant SelectedIndexChanged event that this raises then skips the body and
    ''' sets handleChange back to True at the end.
    ''' </summary>
    Private Sub WhichClientCMB_SelectedIndexChanged(sender As Object, e As EventArgs) Handles WhichClientCMB.SelectedIndexChanged
        If handleChange Then
            ' The prompt appears only when there are edits and the Enter handler has already
            ' recorded a prior selection to return to.
            If edited And Not IsNothing(previousCMBSelection) Then
                Dim ans = MsgBox("Changes have not been saved/submitted.  Do you wish to continue?  (Changes will be lost.)", vbQuestion + vbYesNo, "Change Client")
                If ans = vbNo Then
                    handleChange = False
                    WhichClientCMB.SelectedItem = previousCMBSelection
                    Exit Sub
                End If
            End If
            Dim client As WhichClientCMBItem = CType(WhichClientCMB.SelectedItem, WhichClientCMBItem)
            ' This is the same lazy path lookup as getPathFromSSN, so an item selected before any
            ' lookup still gets a path.
            If IsNothing(client.Path) And intOrExt = True Then
                client.Path = GetExternalPath(client.encSSN)
            End If
            If Not My.Computer.FileSystem.DirectoryExists(client.Path) Then
                ' Only paths containing \DT\ are rebuilt. They are created from two levels up
                ' downward. For example, C:\X\DT\A\B gives tem = C:\X\DT\A and tem2 = C:\X\DT, and
                ' then B is created last.
                If client.Path.ToUpper.Contains("\DT\") Then
                    Dim idx = client.Path.LastIndexOf("\", StringComparison.Ordinal)
                    Dim tem As String = client.Path.Substring(0, idx)
                    idx = tem.LastIndexOf("\", StringComparison.Ordinal)
                    Dim tem2 As String = tem.Substring(0, idx)
                    ' If creation fails, only a message is shown, and the handler still goes on to
                    ' LoadSavedJob for this client.
                    Try
                        If Not My.Computer.FileSystem.DirectoryExists(tem2) Then Call My.Computer.FileSystem.CreateDirectory(tem2)
                        If Not My.Computer.FileSystem.DirectoryExists(tem) Then Call My.Computer.FileSystem.CreateDirectory(tem)
                        If Not My.Computer.FileSystem.DirectoryExists(client.Path) Then Call My.Computer.FileSystem.CreateDirectory(client.Path)
                    Catch ex As Exception
                        MsgBox("Unable to create the path for " + client.Text + "." & vbCrLf & vbCrLf & "Path = " + client.Path + vbCrLf & vbCrLf + ex.Message, vbOKOnly + vbCritical, "Client Not Found")
                    End Try
                Else
                    MsgBox("The path for " + client.Text + " is not valid." & vbCrLf & vbCrLf & "Path = " + client.Path, vbOKOnly + vbCritical, "Client Not Found")
                    ' Any other missing path drops the client from the list. Setting SelectedIndex
                    ' to 0 raises this event again with handleChange True, so the first client
                    ' goes through this same handler before this run continues.
                    WhichClientCMB.Items.Remove(client)
                    WhichClientCMB.SelectedIndex = 0
                End If
            End If
            ' edited is cleared after LoadSavedJob, so anything set while loading does not count
            ' as an unsaved change.
            LoadSavedJob(CType(WhichClientCMB.SelectedItem, WhichClientCMBItem))
            edited = False
        End If
        ' This runs on every path except the early Exit Sub, so a suppressed re-entrant call
        ' re-arms handling for the next user change.
        handleChange = True
    End Sub
    ''' <summary>
    ''' No Handles clause ties this handler to a control here. It only shows fixed help text about
    ''' the job options.
    ''' </summary>
    Private Sub HelpLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Call MsgBox("Populate add-on: allows you to import a client’s data into Belritec Software. See help text for a list of forms. Cost = 1 token." & vbCrLf & vbCrLf & "Trade add-on: allows you to gather a client’s data from consolidated Forms 1099 and 1099-B and to import that data into Belritec Software. (From Data Entry, click Import>DorteMex " &
                        "Trades).", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Job Options")
    End Sub
    ''' <summary>
    ''' Each click opens a new, non-modal instructions window.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs)
        Dim inst As New GWInstructions
        inst.Show()
    End Sub
    ''' <summary>
    ''' Although the name says DropDown, this handles Enter. It records the selection before the
    ''' user changes it, so a declined change can restore it.
    ''' </summary>
    Private Sub WhichClientCMB_DropDown(sender As Object, e As EventArgs) Handles WhichClientCMB.Enter
        previousCMBSelection = WhichClientCMB.SelectedItem
    End Sub

    ''' <summary>
    ''' The count starts at 1 and adds 1 each for PopulateRDO and TradesCHK, giving 1 to 3. For
    ''' example, Populate on and Trades off gives "2". A change of organize option only refreshes
    ''' the label; it neither saves nor marks the job edited.
    ''' </summary>
    Private Sub SetTokensNeeded() Handles OrgRDO.CheckedChanged, OrgLiteRDO.CheckedChanged
        If PopulateRDO.Checked Then
            If TradesCHK.Checked Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If TradesCHK.Checked Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
    End Sub

    ''' <summary>
    ''' This uses the same token formula as SetTokensNeeded. It then saves when saveNow is set and
    ''' always marks the job edited.
    ''' </summary>
    Private Sub PopulateCHK_CheckedChanged(sender As Object, e As EventArgs) Handles PopulateRDO.CheckedChanged
        If PopulateRDO.Checked Then
            If TradesCHK.Checked Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If TradesCHK.Checked Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
        If saveNow = True Then
            SaveTheJob(False)
        End If
        edited = True
    End Sub

    ''' <summary>
    ''' The formula is the same with the two checks nested the other way round. The save and edited
    ''' handling match the Populate handler.
    ''' </summary>
    Private Sub TradesCHK_CheckedChanged(sender As Object, e As EventArgs) Handles TradesCHK.CheckedChanged
        If TradesCHK.Checked Then
            If PopulateRDO.Checked Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If PopulateRDO.Checked Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
        If saveNow = True Then
            SaveTheJob(False)
        End If
        edited = True
    End Sub

    ''' <summary>
    ''' No Handles clause ties this handler here. It saves only when an address has been typed and
    ''' saveNow is set.
    ''' </summary>
    Private Sub EmailCHK_CheckedChanged(sender As Object, e As EventArgs)
        If EmailTXT.Text <> "" Then
            If saveNow = True Then
                SaveTheJob(False)
            End If
        End If
    End Sub

    Private Sub EmailTXT_Leave(sender As Object, e As EventArgs) Handles EmailTXT.Leave
    End Sub

    ''' <summary>
    ''' A job with no files is refused. Otherwise True is passed to SaveTheJob, and only when
    ''' saveNow is set.
    ''' </summary>
    Private Sub ReadyBTN_Click(sender As Object, e As EventArgs)
        If FilestosubmitLBX.Items.Count = 0 Then
            MsgBox("You must add at least one PDF to the job before marking it as Ready.", vbOKOnly + vbCritical, "No File To Send")
            Exit Sub
        End If
        Dim pleaseNODisplayStatus As Boolean = True
        If saveNow Then
            Call SaveTheJob(pleaseNODisplayStatus)
        End If
    End Sub

    ''' <summary>
    ''' On Error Resume Next makes any runtime error below continue with the next statement instead
    ''' of leaving the handler.
    ''' </summary>
    Private Sub AddFilesBTN_Click(sender As Object, e As EventArgs) Handles AddFilesBTN.Click
        On Error Resume Next
        If IsNothing(WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before adding files.", vbCritical + vbOKOnly, "No client Selected")
            Exit Sub
        End If
        Dim selectedClient As WhichClientCMBItem = CType(WhichClientCMB.SelectedItem, WhichClientCMBItem)
        ' The dialog opens in the selected client's folder.
        AddFilesDLG.InitialDirectory = selectedClient.Path
        AddFilesDLG.ShowDialog()

        For Each itm In AddFilesDLG.FileNames
            ' Files already listed and empty names are skipped before the limit check, so they
            ' never count toward the limit.
            If Not FilestosubmitLBX.Items.Contains(itm) And itm <> "" Then
                ' Count > 9 means ten files are already listed. The loop stops there and drops the
                ' remaining picks.
                If FilestosubmitLBX.Items.Count > 9 Then
                    MsgBox("More than 10 files cannot be submitted in a DorteMex job.  Multiple PDFs can be " &
                           "merged together using the right click menu when two PDFs are selected in the main DDM window.", vbCritical + vbOKOnly,
                           "Too Many Files")
                    Exit For
                End If
                Dim isProtected As Boolean = True
                ' Password-protected PDFs are reported one by one and left out, while the rest of
                ' the selection is still added.
                isProtected = TypePassword.hasPassword(itm, FileType.PDF)
                If Not isProtected Then
                    FilestosubmitLBX.Items.Add(itm)
                    edited = True
                Else
                    MsgBox(itm & " is password protected and cannot be submitted in a DorteMex job.  Please first remove the password and then try to upload.", vbCritical + vbOKOnly, "Password Protected")
                End If
            End If
        Next
        ' This saves whenever the dialog returned a name, whatever saveNow is. Clearing FileName
        ' afterward means a later cancelled dialog leaves "" and does not trigger a save.
        If AddFilesDLG.FileName <> "" Then
            Call SaveTheJob(False)
        End If
        AddFilesDLG.FileName = ""
    End Sub

    Private Sub ScanBTN_Click(sender As Object, e As EventArgs) Handles ScanBTN.Click
        ' StartScan gets 1 when an earlier scan was renamed out of the way and 3 when no scan file
        ' existed.
        Dim userWSName As Long = 1
        If IsNothing(WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before adding files.", vbCritical + vbOKOnly, "No client Selected")
            Exit Sub
        End If
        Dim selectedClient As WhichClientCMBItem = CType(WhichClientCMB.SelectedItem, WhichClientCMBItem)

        ' BuildScanPath reports failure with the text "ERROR", and the handler stops quietly.
        Dim scanPathName As String = DorteMexBatch.BuildScanPath(selectedClient.Path)

        If scanPathName = "ERROR" Then
            Exit Sub
        End If

        ' An existing scan is moved to the first free numbered name, so the new scan can reuse the
        ' base name. For example, if gwScan.pdf and gwScan(1).pdf exist, i ends at 2 and the old
        ' file becomes gwScan(2).pdf.
        If My.Computer.FileSystem.FileExists(scanPathName) Then
            'Find the first filename not already used
            Dim i As Long = 1
            ' The loop tests gwScan(1), gwScan(2) and so on until a name is free.
            While My.Computer.FileSystem.FileExists(scanPathName.Replace("gwScan", "gwScan(" & i.ToString & ")"))
                i += 1
            End While
            Try
                Rename(scanPathName, scanPathName.Replace("gwScan", "gwScan(" & i.ToString & ")"))
                ' If the old scan was already listed, its renamed copy is added too. The base-name
                ' entry then stands for the new scan.
                If FilestosubmitLBX.Items.Contains(scanPathName) Then
                    FilestosubmitLBX.Items.Add(scanPathName.Replace("gwScan", "gwScan(" & i.ToString & ")"))
                End If
            Catch ex As Exception
                MsgBox("Unable to rename " & scanPathName & " the file may locked or in use.", vbExclamation,
                           "Rename Error")
                Exit Sub
            End Try
        Else
            userWSName = 3
        End If

        ' CLng turns True into -1 and False into 0, so StartScan gets -1 or 0 for duplex.
        Dim duplex As Long = CLng(DuplexCHK.Checked)

        Dim delObject As New Scan
        Dim status As Long = delObject.StartScan(userWSName, scanPathName, duplex)

        ' A status of -1 leaves the list and the edited flag untouched. Any rename done above is
        ' not undone.
        If status = -1 Then Exit Sub

        edited = True
        If Not FilestosubmitLBX.Items.Contains(scanPathName) Then
            FilestosubmitLBX.Items.Add(scanPathName)
        End If
        If saveNow = True Then
            Call SaveTheJob(False)
        End If
    End Sub
    Private Sub RemoveFilesBTN_Click(sender As Object, e As EventArgs) Handles RemoveFilesBTN.Click
        Dim i As Integer
        ' Walking from the last index down means RemoveAt never shifts an item that has not been
        ' checked yet.
        For i = FilestosubmitLBX.Items.Count - 1 To 0 Step -1
            If FilestosubmitLBX.SelectedItems.Contains(FilestosubmitLBX.Items(i)) Then
                FilestosubmitLBX.Items.RemoveAt(i)
            End If
        Next i
        If saveNow Then
            Call SaveTheJob(False)
        End If
        edited = True
    End Sub
    Private Sub JobsLVW_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles JobsLVW.ColumnClick
        ' Static locals keep the last column and order between clicks. A second click on the same
        ' column reverses the order.
        Static lastColumn As ColumnHeader
        Static lastOrder As SortOrder

        ' Get the column that was clicked.
        Dim column As ColumnHeader = JobsLVW.Columns(e.Column)

        ' Figure out the new sorting order.
        Dim sort_order As SortOrder
        If lastColumn Is Nothing Then
            ' New column. Sort ascending.
            sort_order = SortOrder.Ascending
        Else
            ' See if this is the same column.
            If column.Equals(lastColumn) Then
                ' Same column. Switch the sort order.
                If lastOrder = SortOrder.Ascending Then
                    sort_order = SortOrder.Descending
                Else
                    sort_order = SortOrder.Ascending
                End If
            Else
                ' New column. Sort ascending.
                sort_order = SortOrder.Ascending
            End If
        End If

        ' Save the new sort column and order.
        lastColumn = column
        lastOrder = sort_order

        ' Create a comparer.
        JobsLVW.ListViewItemSorter =
            New GWLVWSort(e.Column, sort_order)

        ' Sort.
        JobsLVW.Sort()
    End Sub

    ''' <summary>
    ''' The list is owner-drawn, but headers use the default drawing.
    ''' </summary>
    Private Sub JobsLVW_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles JobsLVW.DrawColumnHeader
        e.DrawDefault = True
    End Sub

    ''' <summary>
    ''' SubItems(2) holds the status column. Every row not marked "Completed" gets state image 2
    ''' each time it is drawn.
    ''' </summary>
    Private Sub JobsLVW_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles JobsLVW.DrawItem
        e.DrawDefault = True
        If e.Item.SubItems(2).Text <> "Completed" Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    ''' <summary>
    ''' Checking a row can reset its state image, so the same status rule is applied again here.
    ''' </summary>
    Private Sub JobsLVW_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles JobsLVW.ItemChecked
        If e.Item.SubItems(2).Text <> "Completed" Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    ''' <summary>
    ''' Each item's Checked is set in turn, and each change raises ItemChecked, which reapplies the
    ''' state image.
    ''' </summary>
    Private Sub CheckAllCBK_CheckedChanged(sender As Object, e As EventArgs) Handles CheckAllCBK.CheckedChanged
        For Each item In JobsLVW.Items
            CType(item, ListViewItem).Checked = CheckAllCBK.Checked
        Next
    End Sub

    Private Sub ExitBTN_Click(sender As Object, e As EventArgs) Handles ExitBTN.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds the job list from GW.CFG under dbfPath. When the file is missing, the list is left
    ''' empty.
    ''' </summary>
    Private Sub LoadListView()
        JobsLVW.Items.Clear()
        Dim filerdr As String
        ' When ShowCompleteCHK is checked, lines with status "Downloaded" or "Failed" are hidden.
        Dim hideComplete = ShowCompleteCHK.Checked
        If My.Computer.FileSystem.FileExists(dbfPath.TrimEnd("\") & "\GW.CFG") Then
            filerdr = My.Computer.FileSystem.ReadAllText(dbfPath.TrimEnd("\") & "\GW.CFG")
            Dim fileContents As String()
            ' The lines end in CR LF or, as written under Mono, in LF alone.
            fileContents = filerdr.Split({vbCrLf, vbLf}, StringSplitOptions.None)
            ' gwJobs ends up as the split array itself. It holds every line, including hidden and
            ' blank ones.
            ReDim gwJobs(fileContents.GetUpperBound(0))
            gwJobs = fileContents

            'Id><Path><Status><DateSubmitted><DateCompleted
            For Each itm As String In gwJobs
                ' Blank lines, such as the empty piece after a final line break, are skipped.
                If itm.Trim <> "" Then
                    Dim splitItem As String()
                    ' A line written by RebuildGWFile has nine fields, the last one empty because
                    ' of the trailing "><". For example, "7><C:\A\B><Pending><d1><d2><t><3><><"
                    ' splits into indices 0 to 8.
                    splitItem = Split(itm, "><")
                    If splitItem(2) = "Downloaded" And hideComplete Then
                        'this item isn't displayed if hide complete is checked
                    ElseIf splitItem(2) = "Failed" And hideComplete Then
                        'this item isn't displayed if hide complete is checked
                    Else
                        Dim lvwitm As New ListViewItem
                        lvwitm.Text = splitItem(0)
                        ' Columns are Id, client folder name, then fields 2 onward in order, and
                        ' finally the full path. In the nine-field example, the path becomes
                        ' subitem 9.
                        Dim folderName As String = GetClientFolderFromPath(splitItem(1))
                        lvwitm.SubItems.Add(folderName)
                        Dim ub = splitItem.GetUpperBound(0)
                        For t = 2 To ub
                            lvwitm.SubItems.Add(splitItem(t))
                        Next
                        lvwitm.SubItems.Add(splitItem(1))
                        If lvwitm.SubItems(2).Text <> "Completed" Then
                            lvwitm.StateImageIndex = 2
                        End If
                        JobsLVW.Items.Add(lvwitm)
                    End If
                End If
            Next

        End If
    End Sub
    Private Sub ShowCompleteCHK_CheckedChanged(sender As Object, e As EventArgs) Handles ShowCompleteCHK.CheckedChanged
        ' Nothing is loaded until dataPath has been set.
        If IsNothing(dataPath) Then
            Exit Sub
        End If
        Call LoadListView()
    End Sub
    Private Sub RebuildGWFile()
        Dim timeNow As Date = Date.Now
        Dim year As Integer = timeNow.Year
        ' The expected repair code is built from the current date. The value from
        ' ToBelritecJulianDate is multiplied by year times 133225 and stored as a Long. Its hex
        ' form is then cut to the last eight digits.
        Dim x As Double = timeNow.ToBelritecJulianDate()
        Dim y As Long
        y = x * (year * 133225)
        Dim myHexCode As String
        myHexCode = Hex(y)
        myHexCode = myHexCode.Substring(Max(0, myHexCode.Length - 8))
        Dim myAns = myHexCode.PadLeft(8, "0")
        Dim ans = InputBox("Enter Repair Code", "Repair Code Required", "").ToUpper

        If ans = "" Then Exit Sub

        ' The typed code is upper-cased and compared with the hex string, and an empty entry has
        ' already left the routine. The rebuild goes ahead only after a correct code and an OK on
        ' the warning prompt.
        If ans = myHexCode.ToUpper Then
            Dim myPrompt = "This will rebuild your DorteMex database. " & Environment.NewLine &
                " Are you sure you want to continue?" & Environment.NewLine &
                Environment.NewLine &
                "PERFORM THIS ONLY UNDER THE DIRECTION OF BELRITEC SUPPORT" & Environment.NewLine
            Dim retAns = MsgBox(myPrompt, vbOKCancel + vbCritical + vbQuestion + vbMsgBoxSetForeground, "Rebuild GrubtWorx Database")
            If retAns = vbCancel Then Exit Sub
        Else
            MessageBox.Show("Invalid Code", "Repair Code")
            Exit Sub
        End If

        Dim iUserName As String
        iUserName = dataPath
        ' A dataPath containing "#" loses trailing backslashes and then trailing "#" characters.
        ' For example, D:\Data#\ becomes D:\Data. The result is used only for the fallback path
        ' below.
        If iUserName.Contains("#") Then
            iUserName = iUserName.TrimEnd("\")
            iUserName = iUserName.TrimEnd("#")
        End If

        Dim staticGWInstance As New DorteMex.PrimaryServicesClient


        staticGWInstance.ClientCredentials.UserName.UserName = login

        staticGWInstance.ClientCredentials.UserName.Password = pw

        Dim staticJobQueryCriteria As New DorteMex.jobQueryCriteria
        Dim staticJobStatusQueryRsp As New DorteMex.jobStatusQueryRsp

        ' The criteria object is sent with no fields set, and every job returned is written back
        ' to the file.
        staticJobStatusQueryRsp = staticGWInstance.getJobStatus(staticJobQueryCriteria)

        If staticJobStatusQueryRsp.error = True Then
            MsgBox("Error code: " & staticJobStatusQueryRsp.errorCode.ToString &
                        " Error Summary: " & staticJobStatusQueryRsp.errorSummary.ToString &
                        " Error Detail: " & staticJobStatusQueryRsp.errorDetails.ToString)
        Else
            Dim recJobArray = staticJobStatusQueryRsp.jobs
            MsgBox("Returned " & staticJobStatusQueryRsp.jobs.Count.ToString & " jobs.")
            ' The new file gets exactly one line per returned job.
            Dim newGWchk(recJobArray.GetUpperBound(0)) As String
            Dim ctr As Long = 0
            For Each gwInfo In recJobArray
                Dim incomingClientWithPath As String
                Dim client = gwInfo.clientId
                ' InStr is 1-based, so Substring keeps the text up to and including the first
                ' space, and Trim then removes it. For example, "ABC 12" becomes "ABC".
                If InStr(client, " ") > 0 Then
                    client = client.Substring(0, InStr(client, " "))
                End If

                client = client.Trim
                ' When no combo item matches, the path is built by hand. With intOrExt it goes
                ' under extDataPath, using the first letter of the client name and then the name.
                ' Otherwise it goes under the user data folder, using the last digit of the
                ' decrypted value padded to nine digits.
                incomingClientWithPath = getPathFromSSN(client)
                If incomingClientWithPath = "" Then
                    'try again
                    If intOrExt Then
                        incomingClientWithPath = extDataPath.TrimEnd("\") & "\CLIENTS\" & gwInfo.clientName.Substring(0, 1) & "\" & gwInfo.clientName & "\TAX\2019\DorteMex"

                    Else
                        Dim dfolder As Long = Val(GWDownload.decryptSSN(client))
                        ' For example, 12345 pads to 000012345, giving folder "5". A value Val
                        ' cannot read becomes 0, giving folder "0".
                        incomingClientWithPath = iUserName.TrimEnd("\") & "\" & dfolder.ToString("000000000").Last & "\" & client & "\documents\DORTEMEX"
                    End If
                Else
                    ' A path found in the combo only gets the \DORTEMEX subfolder appended.
                    incomingClientWithPath = incomingClientWithPath.TrimEnd("\") & "\DORTEMEX"
                End If

                Dim incomingStatus = gwInfo.status.ToString
                Dim incomingOSCAR As String = ""

                ' The outstanding amount is cost minus paid when cost is higher. Otherwise it
                ' stays "", so fully paid jobs show an empty field.
                If gwInfo.tokenUsageData.tokensCost > gwInfo.tokenUsageData.tokensPaid Then
                    incomingOSCAR = (gwInfo.tokenUsageData.tokensCost - gwInfo.tokenUsageData.tokensPaid).ToString
                End If

                ' Field 6 holds the token cost when it is nonzero. Otherwise it holds the dollar
                ' cost in currency format. Dates use the short date format.
                If gwInfo.tokenUsageData.tokensCost <> 0 Then
                    newGWchk(ctr) = (gwInfo.id.ToString & "><" & incomingClientWithPath & "><" & incomingStatus & "><" & gwInfo.submittedTime.ToString("d") & "><" &
                                         gwInfo.completedTime.ToString("d") & "><" & gwInfo.type & "><" &
                                         gwInfo.tokenUsageData.tokensCost.ToString & "><" & incomingOSCAR & "><")
                Else
                    newGWchk(ctr) = (gwInfo.id.ToString & "><" & incomingClientWithPath & "><" & incomingStatus & "><" & gwInfo.submittedTime.ToString("d") & "><" &
                                         gwInfo.completedTime.ToString("d") & "><" & gwInfo.type & "><" &
                                         gwInfo.dollarUsageData.cost.ToString("C") & "><" & incomingOSCAR & "><")
                End If
                ctr += 1
            Next
            ' iAmSaving is raised around the write and lowered after both branches, so it never
            ' stays set once the rebuild ends.
            iAmSaving = True
            SaveRecord(newGWchk)
        End If
        iAmSaving = False
        LoadListView()
    End Sub
    ''' <summary>
    ''' Replaces the whole of GW.CFG, writing one array element per line.
    ''' </summary>
    Sub SaveRecord(record As String())
        File.WriteAllLines(dbfPath.TrimEnd("\") & "\GW.CFG", record)
    End Sub
    ''' <summary>
    ''' Runs on the worker thread, with e.Argument being the "id|folder" list built by
    ''' RefreshBTN_Click.
    ''' </summary>
    Private Sub CheckGWStatus(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        getLoginInfo()
        Application.DoEvents()
        ' 101 lies outside the normal 0 to 100 progress range. The ProgressChanged handler treats
        ' it as a request to run GetTokens on the UI thread.
        BackgroundWorker1.ReportProgress(101)
        Dim found As Boolean = False
        Dim queryGW As New DorteMex.PrimaryServicesClient
        queryGW.ClientCredentials.UserName.UserName = login
        queryGW.ClientCredentials.UserName.Password = pw
        For Each Job As String In e.Argument
            Dim qryCriteria As New DorteMex.jobQueryCriteria
            ' The client part is used only in the error message.
            Dim client As String = Job.Split("|")(1)
            qryCriteria.jobId = Job.Split("|")(0)

            Dim qryRespStat As DorteMex.jobStatusQueryRsp
            Try
                ' A job whose query throws is skipped with no message, and the others are still
                ' checked.
                qryRespStat = queryGW.getJobStatus(qryCriteria)
            Catch
                Continue For
            End Try
            If qryRespStat.error Then
                MsgBox("Error code: " & qryRespStat.errorCode.ToString & " Summary: " & qryRespStat.errorSummary.ToString & " Detail: " & qryCriteria.jobId & " " & client & " " & qryRespStat.errorDetails.ToString)
            Else
                Dim gwInfo = qryRespStat.jobs
                For Each item In gwInfo
                    ' Only jobs that have moved past Submitted update the file. Failed jobs also
                    ' show a message first.
                    If Not (item.status = DorteMex.jobStatusType.Submitted) Then
                        If item.status = DorteMex.jobStatusType.Failed Then
                            MsgBox("There was a problem with the document submitted for " & item.clientName & "." &
                                   " They will need to be rescanned and sent again." &
                                   "  No tokens were used for this job.", vbOKOnly + vbCritical, "Job Failed")
                        End If
                        'Id><Path><Status><DateSubmitted><DateCompleted
                        Dim thinOSCAR As String = ""
                        ' The file is read again and rewritten for each changed job, so each
                        ' update builds on the previous one.
                        If My.Computer.FileSystem.FileExists(dbfPath.TrimEnd("\") & "\GW.CFG") Then
                            Dim dbfLines As String() = File.ReadAllLines(dbfPath.TrimEnd("\") & "\GW.CFG")
                            For t = 0 To dbfLines.GetUpperBound(0)
                                Dim dbfFields As String()
                                dbfFields = Split(dbfLines(t), "><")
                                ' The matching line gets the new status in field 2 and the
                                ' outstanding tokens in field 7. Field 6 is replaced with "$" and
                                ' the cost only once costFinal is set.
                                If dbfFields(0).Trim = item.id.Trim Then
                                    dbfFields(2) = item.status.ToString
                                    If item.tokenUsageData.tokensCost > item.tokenUsageData.tokensPaid Then
                                        thinOSCAR = (item.tokenUsageData.tokensCost - item.tokenUsageData.tokensPaid).ToString
                                    End If
                                    If item.dollarUsageData.costFinal Then
                                        dbfFields(6) = "$" & item.dollarUsageData.cost.ToString
                                    End If
                                    dbfFields(7) = thinOSCAR
                                    dbfLines(t) = Join(dbfFields, "><")
                                End If
                            Next
                            iAmSaving = True
                            SaveRecord(dbfLines)
                        End If
                        ' found becomes True for any job past Submitted, even one with no line in
                        ' the file. This makes the completion handler reload the list.
                        found = True
                    End If
                Next
            End If
        Next
        ' If Close throws, Abort releases the client instead.
        Try
            queryGW.Close()
        Catch
            queryGW.Abort()
        End Try
        iAmSaving = False
        e.Result = found
    End Sub
    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        ' Only the 101 marker from CheckGWStatus triggers a token refresh.
        If e.ProgressPercentage = 101 Then
            Call GetTokens()
        End If
    End Sub

    Private Sub backgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted

        'Processing is completed 
        If e.Result Then
            LoadListView()
        End If
        ' OrgLiteRDO is enabled, and saveNow cleared, when gwLite is set or the balance label
        ' shows anything other than "$0.00". Otherwise the option is disabled and relabelled.
        If gwLite = True Or Not BalanceLBL.Text = "$0.00" Then
            OrgLiteRDO.Enabled = True
            saveNow = False
        Else
            OrgLiteRDO.Enabled = False
            OrgLiteRDO.Text = "Organize Lite (Non-validated PDF Output)"
        End If
    End Sub

    Private Sub RefreshBTN_Click(sender As Object, e As EventArgs) Handles RefreshBTN.Click
        Call GetTokens()
        'Get a list of pending jobs from ListView Control -- send to background worker for status checks
        Dim pendingList As New ArrayList
        For Each item As ListViewItem In JobsLVW.Items
            ' Only rows whose status column reads "Pending" are sent. Each is sent as its Id and
            ' client folder name joined by "|".
            If item.SubItems(2).Text = "Pending" Then
                pendingList.Add(item.SubItems(0).Text & "|" & item.SubItems(1).Text)
            End If
        Next
        ' A click while the worker is busy sends nothing, and the pending rows are not queued for
        ' later.
        If Not BackgroundWorker1.IsBusy Then
            BackgroundWorker1.RunWorkerAsync(pendingList)
        End If
        ' Hiding the list, pausing 50 ms on the UI thread and showing it again forces it to
        ' repaint.
        JobsLVW.Visible = False
        System.Threading.Thread.Sleep(50)
        JobsLVW.Visible = True
    End Sub

End Class
