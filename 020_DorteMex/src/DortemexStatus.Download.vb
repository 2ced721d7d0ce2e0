' Drives the job screens of a status form: it loads clients and pending job files, packs and
' uploads new jobs, downloads finished ones, and shows the remote account's token and money
' balance. A background worker reads the client name index and the job folder, and hands each
' client and each job to the UI thread through progress reports. Downloads and redownloads go
' through a GWDownload dialog, and each file it reports marks its matching record in GW.CFG.
' Submission zips the listed files into the client's folder and passes the job to a GWUpload
' dialog; each job it reports uploaded is renamed with a SENT prefix, so later folder scans skip
' it. ReadTaxSetupFile and getLoginInfo must have filled the paths, account number and credentials
' before the other methods can reach the server or the disk.
Imports System.IO
Imports System.Text
Imports Ionic.Zip
Imports ObroLin
Partial Public Class DortemexStatus
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the last chosen client; ClearJobScreen resets it.
    ''' </summary>
    Dim previousCMBSelection As Object

    Private Sub DownloadBTN_Click(sender As Object, e As EventArgs) Handles DownloadBTN.Click

        ' Only checked rows whose status is COMPLETED set this flag and add their token cost, read
        ' with Val from column 7, to the total checked against the balance.
        Dim jobsToDownload As Boolean = False
        Dim tokensToUse As Long
        For Each thisJob As ListViewItem In JobsLVW.CheckedItems
            If thisJob.SubItems(2).Text.ToUpper = "COMPLETED" Then tokensToUse += Val(thisJob.SubItems(7).Text) : jobsToDownload = True
        Next
        If jobsToDownload = False Then MsgBox("You must check at least one job to download.", vbInformation + vbOKOnly, "No Jobs Selected") : Exit Sub

        ' TokensLeftLBL is filled by GetTokens, so this check uses the balance from the last
        ' successful refresh; Val on an empty label gives 0.
        If tokensToUse > Val(TokensLeftLBL.Text) Then MsgBox("There are not enough tokens to download these jobs.", vbInformation + vbOKOnly, "Insufficient Tokens") : Exit Sub

        ' Jobs are picked here by the checked box (state image 1), not by status; rows whose
        ' state image is 2 are left out. The token total above counts COMPLETED jobs only.
        Dim jobsToDL As ListViewItem() = {}
        For Each item As ListViewItem In JobsLVW.Items
            If item.Checked AndAlso item.StateImageIndex <> 2 Then
                ' The array starts empty, with upper bound -1, so the first match grows it to one
                ' slot at index 0.
                ReDim Preserve jobsToDL(jobsToDL.GetUpperBound(0) + 1)
                jobsToDL(jobsToDL.GetUpperBound(0)) = item
            End If
        Next

        Dim FAD As New GWDownload(jobsToDL, login, pw)
        FAD.ShowDialog()

        Dim updated As Boolean = False
        ' Each string from the dialog has the form key|value: the part before the bar is matched
        ' against field 0 of a GW.CFG line, and the part after it goes into field 6.
        For Each dl As String In FAD.downloaded
            ' The file is read again for each downloaded entry, so every pass starts from the disk
            ' copy rather than from the previous pass's array.
            If My.Computer.FileSystem.FileExists(dbfPath.TrimEnd("\") & "\GW.CFG") Then
                Dim lines() As String = File.ReadAllLines(dbfPath.TrimEnd("\") & "\GW.CFG")
                For i As Integer = 0 To lines.GetUpperBound(0)
                    ' GW.CFG lines are fields joined by "><"; a matching line needs at least seven
                    ' fields, because indexes 2, 4 and 6 are written.
                    Dim parts() As String = Split(lines(i), "><")
                    If parts(0).Trim = dl.Split("|")(0).Trim Then
                        parts(2) = "Downloaded"
                        ' The "d" format gives the short date of the current culture, so the
                        ' stored text depends on the machine's regional settings.
                        parts(4) = Date.Now.Date.ToString("d")
                        parts(6) = dl.Split("|")(1).Trim
                        lines(i) = Join(parts, "><")
                    End If
                Next
                ' iAmSaving stays True until after the list reloads, and is cleared only at the
                ' end of the method.
                iAmSaving = True
                SaveRecord(lines)
            End If
            ' This is set for every downloaded entry, even if GW.CFG is missing, so any download
            ' reloads the list.
            updated = True
        Next

        ' Refreshing the tokens here updates TokensLeftLBL for the next download check.
        GetTokens()
        If updated Then LoadListView()

        iAmSaving = False
    End Sub

    ''' <summary>
    ''' Sends the selected rows to the download dialog again, with no token check, then updates
    ''' GW.CFG the same way DownloadBTN_Click does, except that the value after the bar is stored
    ''' untrimmed.
    ''' </summary>
    Private Sub RedownloadToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RedownloadToolStripMenuItem.Click

        Dim jobsToDL As ListViewItem() = {}
        For Each item As ListViewItem In JobsLVW.Items
            If item.Selected Then
                ReDim Preserve jobsToDL(jobsToDL.GetUpperBound(0) + 1)
                jobsToDL(jobsToDL.GetUpperBound(0)) = item
            End If
        Next

        Dim FAD As New GWDownload(jobsToDL, login, pw)
        FAD.ShowDialog()

        Dim updated As Boolean = False
        For Each dl As String In FAD.downloaded
            If My.Computer.FileSystem.FileExists(dbfPath.TrimEnd("\") & "\GW.CFG") Then
                Dim lines() As String = File.ReadAllLines(dbfPath.TrimEnd("\") & "\GW.CFG")
                For i As Integer = 0 To lines.GetUpperBound(0)
                    Dim parts() As String = Split(lines(i), "><")
                    If parts(0).Trim = dl.Split("|")(0).Trim Then
                        parts(2) = "Downloaded"
                        parts(4) = Date.Now.Date.ToString("d")
                        Dim ssn As String = dl.Split("|")(1)
                        parts(6) = ssn
                        lines(i) = Join(parts, "><")
                    End If
                Next
                iAmSaving = True
                SaveRecord(lines)
            End If
            updated = True
        Next
        If updated Then LoadListView()
        iAmSaving = False

    End Sub

    Private Sub ReDownloadStrip_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ReDownloadStrip.Opening
        ' The menu opens only when the first selected row has the status DOWNLOADED; with no
        ' selection it is always cancelled.
        If JobsLVW.SelectedItems.Count <> 0 Then
            If JobsLVW.SelectedItems(0).SubItems(2).Text.ToUpper <> "DOWNLOADED" Then
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub JobsLVW_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles JobsLVW.ItemSelectionChanged
        ' Selecting a row also checks it, so a selected row takes part in the next download even
        ' if its box was never clicked.
        If e.IsSelected Then e.Item.Checked = True
    End Sub

    Private Sub DortemexStatus_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Ctrl+F2 rebuilds the GW file.
        If e.KeyCode = Keys.F2 And e.Control Then RebuildGWFile()

    End Sub
    Private Sub getLoginInfo()
        Dim gwOutput As GWAuthorize.WsOutput

        Try
            Dim webService As New GWAuthorize.DorteMexAuthorizeServiceClient
            Dim dbspass As String = BBSPass
            ' The password is sent as Base64 of its ASCII bytes; characters outside ASCII become
            ' '?' before encoding.
            dbspass = Convert.ToBase64String(System.Text.Encoding.ASCII.GetBytes(dbspass))
            gwOutput = webService.GetGWAuthDataEncoded(Val(acctNum), dbspass, "XML")
            webService.Close()
        Catch ex As Exception
            MsgBox("An error occured.  Unable to connect to DorteMex Authorization server.  Please check your network connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation + vbOKOnly, "Login Error")
            ' On a connection failure, login, pw and gwLite keep whatever values they had before.
            Exit Sub
        End Try
        ' Status code 0 means success and stores the credentials; any other code shows the
        ' server's message and ends the application.
        If gwOutput.Status.Code = 0 Then
            gwLite = gwOutput.GWAuthData.GWLite
            login = gwOutput.GWAuthData.UserID
            pw = gwOutput.GWAuthData.Password
        Else
            MsgBox(gwOutput.Status.Message & ". To access DorteMex, first set up your account with DorteMex at support.vendor.example. Then, enter your account number and password under Setup>ERO within Belritec Tax Software.", MsgBoxStyle.Exclamation + vbOKOnly, "Login Error")
            Application.Exit()
        End If

    End Sub
    Private Sub GetTokens()
        Dim GWserver As New DorteMex.PrimaryServicesClient
        GWserver.ClientCredentials.UserName.UserName = login
        GWserver.ClientCredentials.UserName.Password = pw

        Dim tokInvery As DorteMex.tokenInventoryRsp
        Dim balRsp As DorteMex.creditBalanceRsp

        Try
            ' Both calls share one Try, so if either throws, none of the labels change.
            balRsp = GWserver.getBalance()
            tokInvery = GWserver.getTokenInfo()
        Catch ex As Exception
            MsgBox("Unable to connect to DorteMex server." & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Connection Error")
            Exit Sub
        End Try
        Try
            ' Close can throw on a faulted channel; Abort then drops it without a graceful
            ' shutdown.
            GWserver.Close()
        Catch
            GWserver.Abort()
        End Try

        ' A token error stops here and leaves every label unchanged, but a balance error only
        ' shows a message and the labels below still get the returned amount.
        If tokInvery.error = True Then
            MsgBox(tokInvery.errorDetails, MsgBoxStyle.Critical, "Connection Error")
            Exit Sub
        End If
        If balRsp.error = True Then
            MsgBox(balRsp.errorDetails, MsgBoxStyle.OkOnly, "Dortemex Error")
        End If
        BalanceLBL.Text = "$" & balRsp.available.ToString
        BalanceLBL2.Text = "$" & balRsp.available.ToString
        BalanceLBL3.Text = "$" & balRsp.available.ToString
        BalanceLBL4.Text = "$" & balRsp.available.ToString
        Dim tokenInfo As DorteMex.tokenInventory = tokInvery.tokenInventory
        ' A positive token balance shows the token groups and relabels the job options with their
        ' token costs; at 0 or below the money balance groups are shown instead.
        If tokenInfo.balance > 0 Then
            BalanceGROUP.Visible = False
            TokenGROUP.Visible = True
            BalanceGROUP2.Visible = False
            TokenGROUP2.Visible = True

            OrgLiteRDO.Text = "Organize Lite (Non-validated PDF Output)"
            PopulateRDO.Text = "Populate (Validated PDF output + Tax Data Import) - 2 tokens"
            OrgRDO.Text = "Organize (Validated PDF) - 1 token"
            TradesCHK.Text = "Trades ADD-ON(Schedule D import file)(Not available with Org Lite) - 25 trades/token"

            TokensAvailableLBL.Text = tokenInfo.balance.ToString
            TokensLeftLBL.Text = tokenInfo.balance.ToString
            TokensTotalLBL.Text = tokenInfo.bought.ToString
            TokensBoughtLBL.Text = tokenInfo.bought.ToString
        Else
            BalanceGROUP.Visible = True
            TokenGROUP.Visible = False
            BalanceGROUP2.Visible = True
            TokenGROUP2.Visible = False
            ' TokensLeftLBL is set in both branches, so the download check always sees the latest
            ' balance.
            TokensLeftLBL.Text = tokenInfo.balance.ToString
        End If

    End Sub
    ''' <summary>
    ''' Runs on the worker thread and touches no controls; each client is sent with progress code 1,
    ''' each pending job file with code 2, and a missing name index with code 9999.
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Dim theClient As WhichClientCMBItem
        Dim sdir As String = dataPath
        Dim ndx As String = "\name_ndx"

        ' A data path ending in a "#" folder is cut back to its parent: "D:\DATA\#\" becomes
        ' "D:\DATA\#" and then "D:\DATA\".
        If sdir.Contains("#") Then
            sdir = sdir.TrimEnd("\")
            sdir = sdir.TrimEnd("#")
        End If

        Dim nameNDX As String = String.Format("{0}{1}", dbfPath, ndx)
        If My.Computer.FileSystem.FileExists(nameNDX) Then

            Try

                ' This makes sure the path ends in one backslash before folder names are appended.
                sdir = sdir.TrimEnd("\") + "\"
                Dim x As Integer = 0

                Dim nameReader As New ReadNameNDX
                namesList = nameReader.ReadNameNDXFile(nameNDX)
                For Each nameEntry As ReadNameNDX In namesList
                    Dim RetType As String = nameEntry.ReturnType
                    Dim ClientLast As String = nameEntry.TaxPayerName.Trim
                    Dim ssn As String = nameEntry.IDNumber

                    Dim ClientEmail As String = nameEntry.Email
                    Dim ClientExtra As String = nameEntry.Extra

                    Dim encSSN As String = GWDownload.encryptSSN(ssn.ToString)
                    Dim TaxYear As String = nameEntry.IDNumberLastFour

                    Dim YearLast As String = String.Format("{0}{1}\{2}\documents", sdir, nameEntry.IDNumberLastFour, encSSN)
                    If Not intOrExt Then
                        ' The folder used here is the last character of IDNumberLastFour: "2023"
                        ' with sdir "D:\DATA\" gives "D:\DATA\3\<encSSN>\documents". A path with
                        ' no drive takes the first two characters of exeDir, such as "C:".
                        YearLast = String.Format("{0}{1}{2}{3}{4}{5}", sdir.TrimEnd("\"), "\", nameEntry.IDNumberLastFour.Last, "\", encSSN, "\documents")
                        If YearLast.StartsWith("\") Then
                            YearLast = exeDir.Substring(0, 2) & YearLast
                        End If
                    Else
                        ' When intOrExt is set, the path is left empty here; SubmitBTN_Click
                        ' resolves it later through GetExternalPath.
                        YearLast = Nothing
                    End If
                    ' The list shows the name with the IDNumberLastFour value in brackets, for
                    ' example "name (2023)", and the item keeps the encrypted key for later
                    ' lookups.
                    theClient = New WhichClientCMBItem(String.Format("{0} ({1})", ClientLast.Trim, TaxYear), YearLast, encSSN)
                    BackgroundWorker2.ReportProgress(1, theClient)
                Next

            Catch ex As Exception
                MsgBox("Unable to read the client name index. The client list may be incomplete." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Client List Error")
            End Try

        Else
            MsgBox("The Tax software has not been setup yet.  Please go into the tax software and choose, Tools>Repair Index Files.  Choose Repair All, and then Replace Current Index.", MsgBoxStyle.Critical, "Setup Error")
            BackgroundWorker2.ReportProgress(9999)
        End If

        ' Every file in the job folder that does not start with SENT, in any case, is a pending
        ' job.
        For Each s As String In My.Computer.FileSystem.GetFiles(dbfPath.TrimEnd("\") & "\DorteMex")
            s = System.IO.Path.GetFileName(s)
            If Not s.ToUpper.StartsWith("SENT") Then
                Dim GWJob As New GWJobToSend(s)
                BackgroundWorker2.ReportProgress(2, GWJob)
            End If
        Next

    End Sub


    Private Sub BackgroundWorker2_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker2.ProgressChanged
        ' Code 9999 stops the worker and closes the form; codes 1 and 2 run here on the UI thread,
        ' where controls may be changed.
        If e.ProgressPercentage = 9999 Then sender.CancelAsync() : Me.Close()
        If e.ProgressPercentage = 1 Then
            WhichClientCMB.Items.Add(e.UserState)
        ElseIf e.ProgressPercentage = 2 Then
            AddJobtoListview(e.UserState)
        End If

    End Sub

    Private Sub ClearJobScreen(JobExists As Boolean)
        OrgLiteRDO.Checked = True
        ' saveNow is held False while the controls are reset, and set True only after the last
        ' one.
        saveNow = False
        edited = False
        TradesCHK.Checked = False
        PopulateRDO.Checked = False
        FilestosubmitLBX.Items.Clear()
        EmailTXT.Text = ""
        ' The client box is blanked only when a job already exists.
        If JobExists Then WhichClientCMB.Text = ""
        previousCMBSelection = vbNull
        NotReorderCHK.Checked = False
        saveNow = True
    End Sub

    Private Sub renameSentJob(encSSN As String)

        Dim JobFilePath As String
        Dim JobFileName As String
        Dim ts As String

        Try
            ' This takes the first saved job whose file name starts with encSSN. If there is none,
            ' the index throws, the error is swallowed, and the screen is still cleared. A failed
            ' rename is shown.
            JobFilePath = My.Computer.FileSystem.GetFiles(dbfPath.TrimEnd("\") & "\DorteMex", FileIO.SearchOption.SearchTopLevelOnly, encSSN & "*")(0)
            JobFileName = System.IO.Path.GetFileName(JobFilePath)
            ' The timestamp goes in front of the original name after SENT, so the job key no
            ' longer begins the file name and the "SENT" check in the scans skips it.
            ts = Date.Now.ToString("MdyyHmm")
            ts = ts.Replace("/", "-")
            My.Computer.FileSystem.RenameFile(JobFilePath, "SENT" & ts & JobFileName)
        Catch ex As Exception
            If Not IsNothing(JobFilePath) Then MsgBox("The job was sent but could not be marked as sent. It still appears as pending; do not submit it again." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Job File Error")
        End Try

        WhichClientCMB.Text = ""
        ClearJobScreen(True)

        ' Pending jobs are added again after the rename, but only those still without the SENT
        ' prefix.
        For Each s As String In My.Computer.FileSystem.GetFiles(dbfPath.TrimEnd("\") & "\DorteMex")
            s = System.IO.Path.GetFileName(s)
            If Not s.ToUpper.StartsWith("SENT") Then
                Dim GWJob As New GWJobToSend(s)
                AddJobtoListview(GWJob)
            End If

        Next
    End Sub
    Private Sub RemoveSavedJob(encSSN As String)
        Dim JobFilePath As String

        Try
            ' Deletes the first job file whose name starts with encSSN; when none exists or the
            ' delete fails, the error is ignored and the list is still rebuilt.
            JobFilePath = My.Computer.FileSystem.GetFiles(dbfPath.TrimEnd("\") & "\DorteMex", FileIO.SearchOption.SearchTopLevelOnly, encSSN & "*")(0)
            My.Computer.FileSystem.DeleteFile(JobFilePath)
        Catch ex As Exception
            encSSN = encSSN 'do nothing.
        End Try

        FilestosubmitLBX.Items.Clear()
        For Each s As String In My.Computer.FileSystem.GetFiles(dbfPath.TrimEnd("\") & "\DorteMex")
            s = System.IO.Path.GetFileName(s)
            If Not s.ToUpper.StartsWith("SENT") Then
                Dim GWJob As New GWJobToSend(s)
                AddJobtoListview(GWJob)
            End If

        Next

    End Sub

    Private Sub SubmitBTN_Click(sender As Object, e As EventArgs) Handles SubmitBTN.Click
        Dim jobSize As Long = 0
        Dim emailAdd As String = ""
        emailAdd = EmailTXT.Text
        ' The address only has to be non-empty and contain "@".
        If emailAdd.Contains("@") = False Or emailAdd = "" Then MsgBox("Please enter valid email address.", MsgBoxStyle.Critical + vbOKOnly, "Invalid Email") : EmailTXT.Focus() : Exit Sub

        Dim myMsg As String
        If PopulateRDO.Checked Then
            myMsg = "You are sending a Populate job.  Tax return data will be extracted to import."
        Else
            myMsg = "You are not sending a Populate job.  No tax return data will be extracted to import."
        End If
        If MsgBoxResult.No = MsgBox(myMsg & vbCrLf & vbCrLf & "Do you want to continue?", MsgBoxStyle.Question + vbYesNo, "Job Type") Then Exit Sub
        Dim FilesToSubmit As New List(Of GWJobToSend)
        Dim jobToSave As GWJobToSend = SaveTheJob(True)
        ' FindString matches by prefix and returns the first item whose text starts with the
        ' client's name, so the client must be in the combo before submitting.
        Dim theClient As WhichClientCMBItem = WhichClientCMB.Items(WhichClientCMB.FindString(getNameFromSSN(jobToSave.encSSN)))

        If IsNothing(theClient.Path) And intOrExt Then theClient.Path = GetExternalPath(theClient.encSSN)

        ' The client's job subfolder is created on first use; if that fails, nothing is zipped or
        ' sent.
        If Not My.Computer.FileSystem.DirectoryExists(theClient.Path & "\DorteMex") Then
            Try
                My.Computer.FileSystem.CreateDirectory(theClient.Path & "\DorteMex")
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
                Exit Sub
            End Try
        End If

        Dim existingZipFile As String = theClient.Path & "\DorteMex\gwtosend.zip"
        Try
            Using zip As ZipFile = New ZipFile()
                For Each addFile As String In FilestosubmitLBX.Items
                    ' The empty folder argument puts each file at the root of the archive, without
                    ' its source folders.
                    zip.AddFile(addFile, "")
                Next
                ' Saving to this fixed name replaces any archive left from an earlier submission
                ' for the client.
                zip.Save(existingZipFile)
            End Using
        Catch ex As Exception
            MsgBox("An error occured creating: " & existingZipFile & ".  " & vbCrLf & vbCrLf & "Error File = " & ex.Message, MsgBoxStyle.Critical + vbOKOnly, "File Access Error")
            Exit Sub
        End Try

        jobToSave.ZipFile = existingZipFile
        jobToSave.clientName = getNameFromSSN(jobToSave.encSSN)
        jobToSave.downloadFolder = getPathFromSSN(jobToSave.encSSN) + "\DorteMex"
        FilesToSubmit.Add(jobToSave)

        Dim GWU As New GWUpload(FilesToSubmit, login, pw, gwLite)
        GWU.ShowDialog()

        ' Each entry in uploaded is used as the encrypted key of a saved job and renamed to SENT.
        If IsNothing(GWU.uploaded) = False Then
            For Each s As String In GWU.uploaded
                renameSentJob(s)
            Next
        End If

    End Sub

    Sub ReadTaxSetupFile(taxsetupPath As String)

        ' The setup file is read as fixed-width text: each value is cut from a set offset, so the
        ' file must hold at least 4412 characters, or the read at offset 4410 throws.
        Dim TaxSetupReader As System.IO.StreamReader = FileIO.FileSystem.OpenTextFileReader(taxsetupPath)
        Dim FileContents As String = TaxSetupReader.ReadToEnd
        TaxSetupReader.Close()

        pdataPath = FileContents.Substring(0, 256).Trim
        If pdataPath.Contains("#") Then
            pdataPath = pdataPath.TrimEnd("\")
            pdataPath = pdataPath.TrimEnd("#")
        End If
        If pdataPath.StartsWith("\") Then
            pdataPath = IO.Path.GetPathRoot(exeDir).TrimEnd("\") & pdataPath
        End If

        ' Two characters at offset 4410 give the root, and the last two digits of TAXYEAR name the
        ' year folder; "2023" gives "23".
        pdbfPath = FileContents.Substring(4410, 2).Trim + "\BELRITEC" & TAXYEAR.Substring(2, 2) & "\DBF\"
        If pdbfPath.StartsWith("\") Then
            pdbfPath = IO.Path.GetPathRoot(exeDir).TrimEnd("\") & pdbfPath
        End If

        ' CType accepts "True", "False" or a digit here: "0" gives False and any other digit gives
        ' True; a blank or other character throws.
        pIntOrExt = CType(FileContents.Substring(3846, 1).Trim, Boolean)

        pExtPath = FileContents.Substring(3847, 66).Trim
        If pExtPath.StartsWith("\") Then
            pExtPath = IO.Path.GetPathRoot(exeDir).TrimEnd("\") & pExtPath
        End If

        acctNum = FileContents.Substring(1226, 10).Trim
        BBSPass = FileContents.Substring(4239, 15).Trim

        'figure out data path for external, might be under drive letter assigned to data path by DDM
        Dim DDMdatapth As StringBuilder = New StringBuilder(512)
        ' If the INI file or key is missing, pExtPath is returned as the default, so the result is
        ' blank only when the stored value is itself blank.
        GetPrivateProfileString("CyveVan", "Data Path", pExtPath, DDMdatapth, DDMdatapth.Capacity, extPath.TrimEnd("\") & "\DMSSetup.INI")
        If DDMdatapth.ToString.Trim = "" Then
            pExtDataPath = pExtPath
        Else
            pExtDataPath = DDMdatapth.ToString.Trim
        End If
        If pExtDataPath.StartsWith("\") Then
            pExtDataPath = IO.Path.GetPathRoot(exeDir).TrimEnd("\") & pExtDataPath
        End If

    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Close()
    End Sub

    Private Sub ADDMBTN_Click(sender As Object, e As EventArgs) Handles ADDMBTN.Click
        Try
            ' The documents manager (017's CyveVan.exe) is installed beside this program.
            Process.Start(IO.Path.Combine(exeDir, "CyveVan.exe"))
        Catch ex As Exception
            MsgBox("Unable to start ZendaTor Manger.", MsgBoxStyle.Critical, "Load DDM")
        End Try
    End Sub

    Sub selectClientInCMB(ssn As String)
        Dim encSSN As String = GWDownload.encryptSSN(ssn)
        ' Clearing the selection first means an SSN with no match leaves no client selected.
        WhichClientCMB.SelectedIndex = -1
        For i As Integer = 0 To WhichClientCMB.Items.Count - 1
            If DirectCast(WhichClientCMB.Items(i), WhichClientCMBItem).encSSN = encSSN Then WhichClientCMB.SelectedIndex = i : Exit For
        Next
    End Sub

    Private Sub TabControl1_TabIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' The status list is reloaded each time its tab is opened.
        If TabControl1.SelectedTab.Equals(StatusPAGE) Then LoadListView()
    End Sub

    Private Sub FilestosubmitLBX_DoubleClick(sender As Object, e As EventArgs) Handles FilestosubmitLBX.DoubleClick
        If FilestosubmitLBX.SelectedItems.Count = 1 Then
            Try
                ' Opens the file with its associated program; errors are ignored.
                Process.Start(FilestosubmitLBX.SelectedItem)
            Catch ex As Exception
                'do nothing
            End Try

        End If

    End Sub

    Private Sub BackgroundWorker2_RunWorkerCompleted(sender As System.Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        ' When the command line has a fifth entry, its first and last words must both appear in an
        ' item's text for that item to be selected; the loop goes on, so the last such item wins.
        If cLine.Count > 4 Then

            Dim names As List(Of String) = cLine(4).Split(" ").ToList
            For Each i As WhichClientCMBItem In WhichClientCMB.Items
                If i.Text.Contains(names.First) And i.Text.Contains(names.Last) Then
                    WhichClientCMB.SelectedIndex = WhichClientCMB.FindString(i.Text)
                End If
            Next
        End If
        ' Called whether or not a name was matched, so the combo always resumes drawing once
        ' loading ends.
        WhichClientCMB.EndUpdate()
    End Sub
End Class
