' Packages the files a user picks or scans into a zip in the selected client's folder and hands a
' job description to an upload dialog, after checking that the token balance covers the job. On
' load, getLoginInfo reads an account number and a stored password from an INI file, exchanges
' them at an authorization web service for a user ID and password, and keeps these in login and
' pw. GetTokens then uses those credentials to fill the balance labels. The two add-on check boxes
' set the tokens needed, which SubmitBTN_Click compares with the balance before zipping the files,
' building a '|'-joined job string and passing it to SubmitGWJob.
Option Compare Text
Imports System.Text
Imports System.ComponentModel
Imports Ionic.Zip

Public Class DorteMexJob
    ''' <summary>
    ''' SaveSettings uses this to store the job e-mail back into the setup INI.
    ''' </summary>
    Private Declare Ansi Function WritePrivateProfileString Lib "kernel32" Alias "WritePrivateProfileStringA" (ByVal AppName As String, ByVal KeyName As String, ByVal keydefault As String, ByVal FileName As String) As Long
    ''' <summary>
    ''' Fills lpReturnedString with the key's value, or with lpDefault when the key or section is
    ''' missing.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String,
                                                          ByVal lpKeyName As String,
                                                          ByVal lpDefault As String,
                                                          ByVal lpReturnedString As StringBuilder,
                                                          ByVal nSize As Integer,
                                                          ByVal lpFileName As String) As Integer
    ''' <summary>
    ''' Credentials returned by the authorization service; login stays empty until getLoginInfo
    ''' succeeds, and the Load handler treats an empty login as a failed sign-in.
    ''' </summary>
    Dim login As String
    Dim pw As String
    ''' <summary>
    ''' Set once on load from the tree's selected node; these become the first and last fields of
    ''' the job string.
    ''' </summary>
    Dim selectedClientFolder As String
    Dim selectedClientID As String
    ''' <summary>
    ''' Set by SubmitGWJob when showing the upload dialog throws, so SubmitBTN_Click keeps the form
    ''' open instead of saving and closing.
    ''' </summary>
    Dim submitFailed As Boolean
    Private Sub ExitBTN_Click(sender As Object, e As EventArgs) Handles ExitBTN.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Token cost is 1 plus 1 for each add-on, so both boxes checked gives 3 and neither gives 1;
    ''' TradesCHK_CheckedChanged holds the same table, and both must stay in step.
    ''' </summary>
    Private Sub PopulateCHK_CheckedChanged(sender As Object, e As EventArgs) Handles PopulateCHK.CheckedChanged
        If PopulateCHK.Checked = True Then
            If TradesCHK.Checked = True Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If TradesCHK.Checked = True Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
    End Sub

    Private Sub SubmitBTN_Click(sender As Object, e As EventArgs) Handles SubmitBTN.Click
        ' Val reads the leading number and gives 0 for text that isn't numeric; for example,
        ' needing 3 with "2" available stops the submission.
        If Val(TokensNeededLBL.Text) > Val(TokensAvailableLBL.Text) Then
            MsgBox("There are not enough tokens available to complete the job.", MsgBoxStyle.Critical, "Insufficient Tokens")
            Exit Sub
        End If
        If FilestosubmitLBX.Items.Count = 0 Then
            MsgBox("You must add files to submit by clicking the 'Add Files' or 'Scan' button.", MsgBoxStyle.Critical, "No Files to Submit")
            Exit Sub
        End If

        Dim jobEmail As String = ""
        ' When the box is unchecked, jobEmail stays empty and goes into the job string as an empty
        ' field.
        If EmailCHK.Checked = True Then
            jobEmail = EmailTXT.Text
            If Not jobEmail.Contains("@") Or jobEmail = "" Then
                MsgBox("Please enter valid email address.", MsgBoxStyle.Critical, "Invalid Email")
                EmailTXT.Focus()
                Exit Sub
            End If
        End If

        ' Add-on code counts Populate as 2 and Trades as 1 and adds them: both gives 3, Populate
        ' only 2, Trades only 1, neither 0. Unlike the token count, it has no base of 1.
        Dim gwItems As Long
        If PopulateCHK.Checked Then
            If TradesCHK.Checked Then
                gwItems = 3
            Else
                gwItems = 2
            End If
        Else
            If TradesCHK.Checked Then
                gwItems = 1
            Else
                gwItems = 0
            End If
        End If

        ' Joins the listed paths with '<' and drops the last separator, so two files "a" and "b"
        ' give "a<b".
        Dim filesToZip As String = ""
        For Each itm In FilestosubmitLBX.Items
            filesToZip = filesToZip & itm.ToString & "<"
        Next
        filesToZip = filesToZip.TrimEnd("<")

        Dim gwPath As String
        gwPath = ApplicationState.FrmTreeView.DdmTree1.SelectedNode.FullPath
        gwPath = ApplicationState.FrmTreeView.DdmTree1.GetClientFoldersPathFromNode(ApplicationState.FrmTreeView.DdmTree1.SelectedNode) & "\DorteMex"
        ' Makes the path relative to dataPath, ignoring case (Option Compare Text). For example,
        ' with dataPath "C:\Data" and folder "C:\Data\Smith\DorteMex", this gives "\Smith\DorteMex",
        ' and the next line gives "Smith\DorteMex".
        gwPath = Replace(gwPath, ApplicationState.FrmMain.dataPath, "")
        gwPath = gwPath.TrimStart("\")

        'create the directory if it doesn't exist
        Dim chkPath As String

        ' chkPath starts at the data root with exactly one trailing backslash, whether or not
        ' dataPath already ended with one.
        chkPath = ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\"
        If Not My.Computer.FileSystem.DirectoryExists(ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\" & gwPath) Then
            Try
                ' Creates each level in turn, e.g. "Smith" and then "Smith\DorteMex", adding the
                ' separator after each level so the next name is appended to a complete path.
                Dim tmp() As String = Split(gwPath, "\")
                For Each fld In tmp
                    chkPath = chkPath & fld
                    If Not My.Computer.FileSystem.DirectoryExists(chkPath) Then
                        MkDir(chkPath)
                    End If
                    chkPath = chkPath & "\"
                Next
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try
        End If

        Dim zipPath As String
        ' The zip has a fixed name inside the client's folder, so every job for the same client
        ' uses the same path.
        zipPath = ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\" & gwPath & "\gwtosend.zip"
        Try
            Using zip As New ZipFile
                For Each itm In FilestosubmitLBX.Items
                    ' An empty directory argument puts each file at the root of the zip, dropping
                    ' its original folders.
                    zip.AddFile(itm, "")
                Next
                zip.Save(zipPath)
            End Using
        Catch ex As Exception
            MsgBox("An error occurred creating: " & zipPath & ".  " & ex.Message, MsgBoxStyle.Critical, "File Access Error")
            Exit Sub
        End Try

        Dim gwinfo As String
        gwinfo = ""
        ' The job is sent as one '|'-joined string in a fixed order: client folder, relative
        ' DorteMex path, add-on code, zip path, tokens needed, e-mail, client ID. No value may
        ' contain '|', or every field after it shifts.
        gwinfo = selectedClientFolder & "|" & gwPath & "|" & gwItems.ToString & "|" & zipPath & "|" & TokensNeededLBL.Text & "|" & jobEmail & "|" & selectedClientID
        ' SubmitGWJob shows the upload dialog modally; if it reports a failure, the e-mail is not
        ' saved and the form stays open for another try.
        SubmitGWJob(gwinfo)
        If submitFailed Then Exit Sub
        SaveSettings()
        Me.Close()
    End Sub

    Private Sub AddFilesBTN_Click(sender As Object, e As EventArgs) Handles AddFilesBTN.Click
        ' With this in effect, any error in the handler, including one from the dialog or the
        ' password check, moves on to the next statement instead of stopping.
        On Error Resume Next
        AddFilesDLG.InitialDirectory = ApplicationState.FrmTreeView.DdmTree1.getPathFromNode(ApplicationState.FrmTreeView.DdmTree1.SelectedNode)
        AddFilesDLG.ShowDialog()

        For Each fn In AddFilesDLG.FileNames
            ' Skips names already listed and empty names.
            If Not FilestosubmitLBX.Items.Contains(fn) And fn <> "" Then
                ' More than 9 means 10 are already listed, so the list never holds more than 10
                ' files; the loop stops at the first file that would exceed that.
                If FilestosubmitLBX.Items.Count > 9 Then
                    MsgBox("More than 10 files cannot be submitted in a DorteMex job.  Multiple PDFs can be merged together using the right click menu when two PDFs are selected in the main DDM window.", MsgBoxStyle.Critical, "Too Many Files")
                    Exit For
                End If
                ' Each file is checked as a PDF, whatever its extension.
                If TypePassword.hasPassword(fn, ApplicationState.FileType.PDF) Then
                    MsgBox(fn & " is password protected and cannot be submitted in a DorteMex job.  Please first remove the password and then try to upload.", MsgBoxStyle.Critical, "Password Protected")
                    Continue For
                End If
                FilestosubmitLBX.Items.Add(fn)
            End If
        Next
        ' Clearing the name keeps the previous selection from carrying into the next time the
        ' dialog opens.
        AddFilesDLG.FileName = ""
    End Sub

    ''' <summary>
    ''' Same cost table as PopulateCHK_CheckedChanged.
    ''' </summary>
    Private Sub TradesCHK_CheckedChanged(sender As Object, e As EventArgs) Handles TradesCHK.CheckedChanged
        If TradesCHK.Checked = True Then
            If PopulateCHK.Checked = True Then
                TokensNeededLBL.Text = "3"
            Else
                TokensNeededLBL.Text = "2"
            End If
        Else
            If PopulateCHK.Checked = True Then
                TokensNeededLBL.Text = "2"
            Else
                TokensNeededLBL.Text = "1"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Reads the account and stored password, decrypts the password with SetupOptions, encodes it
    ''' again with DorteMexBatch.Encode for the authorization call, and sets login and pw on
    ''' success. On missing settings or a rejected login it closes the form, and login stays empty
    ''' either way.
    ''' </summary>
    Private Sub getLoginInfo()
        Dim sRtn As System.Text.StringBuilder = New System.Text.StringBuilder(512)
        Dim tPW As String

        tPW = ""
        Dim gwAcct As String
        Dim gwPW As String
        ' tPW is an empty default, so a missing key reads as an empty string; sRtn is reused, and
        ' each read overwrites the previous value.
        GetPrivateProfileString("PatchManager", "ACCT", tPW, sRtn, sRtn.MaxCapacity, ApplicationState.FrmMain.exeDir & "\PatchManager.INI")
        If sRtn.ToString.Trim = "" Then
            gwAcct = ""
        Else
            gwAcct = sRtn.ToString.Trim
        End If

        tPW = ""
        GetPrivateProfileString("PatchManager", "PWD", tPW, sRtn, sRtn.MaxCapacity, ApplicationState.FrmMain.exeDir & "\PatchManager.INI")
        If sRtn.ToString.Trim = "" Then
            gwPW = ""
        Else
            Dim sso As New SetupOptions
            gwPW = sso.UnencryptPW(sRtn.ToString.Trim)
        End If
        ' Val of 0 also rejects an account that isn't numeric, such as "abc", as well as "0"
        ' itself.
        If gwPW = "" Or gwAcct = "" Or Val(gwAcct) = 0 Then
            MsgBox("Missing login information.  Please go to Setup>Options and enter a valid account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
            Exit Sub
        End If

        tPW = ""
        ' Loads the last e-mail used from the same section and key that SaveSettings writes.
        GetPrivateProfileString("CyveVan", "GWEmail", tPW, sRtn, sRtn.MaxCapacity, ApplicationState.DMSSetup)
        If sRtn.ToString.Trim = "" Then
            EmailTXT.Text = ""
        Else
            EmailTXT.Text = sRtn.ToString.Trim
        End If

        Dim gwResult As GWAuthorize.WsOutput

        Try
            Dim gwws As New GWAuthorize.DorteMexAuthorizeServiceClient

            Dim batch As New DorteMexBatch
            Dim encPW As String = DorteMexBatch.Encode(gwPW)

            ' The account text is converted with Val and then CInt, so "12345" is sent as the
            ' integer 12345.
            gwResult = gwws.GetGWAuthData(CInt(Val(gwAcct)), encPW, "XML")
            gwws.Close()
        Catch ex As Exception

            MsgBox("An error occurred.  Unable to connect to DorteMex Authorization server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            ' The form is not closed here, but login stays empty, so the Load handler skips the
            ' client and token setup.
            Exit Sub
        End Try

        ' A status code of 0 marks success; any other code shows the service's own message.
        If gwResult.Status.Code = 0 Then
            login = gwResult.GWAuthData.UserID
            pw = gwResult.GWAuthData.Password
        Else
            MsgBox("An error occurred.  " & gwResult.Status.Message & "  If you have setup your account with DorteMex at support.bridavia.example, please go to Setup>Options and verify your account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Credentials must be loaded first, because GetTokens signs in with login and pw; the client
    ''' details and token balance are loaded only when sign-in produced a login.
    ''' </summary>
    Private Sub DorteMexJob_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        getLoginInfo()
        If login <> "" Then
            selectedClientFolder = ApplicationState.FrmTreeView.DdmTree1.selectedClientFolder()
            selectedClientID = ApplicationState.FrmTreeView.DdmTree1.GetClientEncSSNFromNode(ApplicationState.FrmTreeView.DdmTree1.SelectedNode)
            Me.Text = "DorteMex Job For " & selectedClientFolder
            FilestosubmitLBX.Items.Clear()
            GetTokens()
        End If
    End Sub

    Private Sub RemoveFilesBTN_Click(sender As Object, e As EventArgs) Handles RemoveFilesBTN.Click
        FilestosubmitLBX.Items.Remove(FilestosubmitLBX.SelectedItem)
    End Sub

    ''' <summary>
    ''' Clears submitFailed, signs in again if no login is held, and passes the job string with the
    ''' credentials to GWUpload. Only an exception raised while creating or showing that dialog
    ''' marks the job as failed.
    ''' </summary>
    Public Sub SubmitGWJob(passedS As String)
        submitFailed = False
        Try
            If login = "" Then getLoginInfo()
            Dim dlgNewGWJob As New GWUpload(passedS, login, pw)
            dlgNewGWJob.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message & "7")
            submitFailed = True
        End Try
    End Sub
    ''' <summary>
    ''' Signs in with user-name credentials and reads the token inventory; on a failed call the
    ''' client is aborted rather than closed, and the labels keep their previous text.
    ''' </summary>
    Private Sub GetTokens()
        Dim gwSys As New DorteMex.PrimaryServicesClient
        gwSys.ClientCredentials.UserName.UserName = login
        gwSys.ClientCredentials.UserName.Password = pw
        Dim sysInv As DorteMex.tokenInventoryRsp
        Try
            sysInv = gwSys.getTokenInfo()
        Catch ex As Exception
            MsgBox("Unable to connect to DorteMex server.", MsgBoxStyle.Critical, "Connection Error")
            gwSys.Abort()
            Exit Sub
        End Try
        gwSys.Close()
        If sysInv.error = True Then
            MsgBox(sysInv.errorDetails)
            Exit Sub
        End If

        Dim aTokens As DorteMex.tokenInventory
        aTokens = sysInv.tokenInventory
        TokensAvailableLBL.Text = aTokens.balance.ToString
        TokensBoughtLBL.Text = aTokens.bought.ToString
        ' Used shows spent plus on hold, e.g. 5 spent and 2 on hold shows 7.
        TokensUsedLBL.Text = (aTokens.spent + aTokens.onHold).ToString
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Builds the scan file path, and if BuildScanPath returns "ERROR" nothing else happens. If
    ''' that file is already listed, StartScan is called with page 3 instead of 1. If the file
    ''' exists but is not listed, it is first moved aside under a numbered name.
    ''' </summary>
    Private Sub ScanBTN_Click(sender As Object, e As EventArgs) Handles ScanBTN.Click
        Dim currPage As Long = 1
        Dim gw As DorteMexBatch = New DorteMexBatch()
        ' The scan goes to the client's DorteMex folder, as the job's zip does.
        Dim gwScan As String = gw.BuildScanPath(ApplicationState.FrmTreeView.DdmTree1.GetClientFoldersPathFromNode(ApplicationState.FrmTreeView.DdmTree1.SelectedNode))

        If gwScan = "ERROR" Then
            Exit Sub
        End If

        If FilestosubmitLBX.Items.Contains(gwScan) Then
            currPage = 3
        Else
            If My.Computer.FileSystem.FileExists(gwScan) = True Then
                Dim cntr As Long = 1
                ' Finds the first free number, so when "gwScan(1)" exists but "gwScan(2)" doesn't,
                ' the old file becomes "gwScan(2)"; String.Replace here is case-sensitive despite
                ' Option Compare Text.
                Do Until My.Computer.FileSystem.FileExists(gwScan.Replace("gwScan", "gwScan(" & cntr.ToString & ")")) = False
                    cntr += 1
                Loop
                Try
                    Rename(gwScan, gwScan.Replace("gwScan", "gwScan(" & cntr.ToString & ")"))
                Catch ex As Exception
                    MsgBox("Unable to rename " & gwScan & " the file may locked or in use.", MsgBoxStyle.Exclamation, "Rename Error")
                    Exit Sub
                End Try

            End If

        End If
        Dim doDuplex As Long
        ' CLng of a Boolean gives -1 for True and 0 for False.
        doDuplex = CLng(DuplexCHK.Checked)

        Dim useScan = New Scan
        Dim rtn As Long = useScan.StartScan(currPage, gwScan, doDuplex)
        ' A return of -1 is treated as a failed scan; otherwise the file is added to the list, but
        ' only once.
        If rtn <> -1 AndAlso Not FilestosubmitLBX.Items.Contains(gwScan) Then
            FilestosubmitLBX.Items.Add(gwScan)
        End If

    End Sub

    ''' <summary>
    ''' Called only after a successful submission; it writes the key that getLoginInfo reads on the
    ''' next load.
    ''' </summary>
    Private Sub SaveSettings()
        WritePrivateProfileString("CyveVan", "GWEmail", EmailTXT.Text, ApplicationState.DMSSetup)
    End Sub

    Private Sub HelpLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles HelpLink.LinkClicked
        MsgBox("Populate add-on: allows you to import a client’s data into Belritec Software. See help text for a list of forms. Cost = 1 token." & vbCrLf & vbCrLf & "Trade add-on: allows you to gather a client’s data from consolidated Forms 1099 and 1099-B and to import that data into Belritec Software. (From the Data Entry, click Import>DorteMex Trades).", MsgBoxStyle.Information, "Job Information")
    End Sub
End Class
