Option Compare Text
Imports System.IO
Imports System.Text
Imports Ionic.Zip
Imports Microsoft.Win32
Imports CyveVan.DorteMex
''' <summary>
''' Form that builds a batch of scan jobs, one per client folder, keeps a running token total
''' against the account balance, and hands the finished batch to the upload form.
''' </summary>
Public Class DorteMexBatch
    ''' <summary>
    ''' Win32 INI reader: copies the key's value, or the given default when the key is absent, into
    ''' the StringBuilder, up to nSize characters.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Int32, ByVal lpFileName As String) As Int32

    ''' <summary>
    ''' Set in the Shown handler to the Clients folder under the main data path, with a trailing
    ''' backslash.
    ''' </summary>
    Dim datapath As String
    ''' <summary>
    ''' Filled in Load from the authorization reply, then used as service credentials by GetTokens
    ''' and passed to the upload form.
    ''' </summary>
    Dim login As String
    Dim pw As String

    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        ' The prompt appears only while jobs remain in the list; No is the default button, and it
        ' keeps the form open.
        If BatchLVW.Items.Count > 0 Then
            If MsgBox("Jobs have not been sent.  Are you sure you want to leave this screen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Unsent Jobs") <> MsgBoxResult.Yes Then
                Exit Sub
            End If
        End If


        Me.Close()
    End Sub
    Private Sub DorteMexBatch_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim strDuplex As String
        Dim tempDuplex As String
        Dim sb As StringBuilder = New StringBuilder(512)
        Dim strNull As String = "0"

        ' The INI value, or "0" when it is missing, becomes the default for the registry lookup.
        ' So the registry value wins when present, and GetValue returns Nothing only when the
        ' registry key itself is absent.
        GetPrivateProfileString("CyveVan", "Duplex", strNull, sb, sb.Capacity, ApplicationState.DMSSetup)
        tempDuplex = Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\BridaVia\Belritec DDM\Scanners", "Duplex", sb.ToString())

        If IsNothing(tempDuplex) = True Then
            DuplexCHK.Checked = False
        Else
            ' Any trimmed value other than "0" turns duplex on.
            If tempDuplex.Trim <> "0" Then
                DuplexCHK.Checked = True
            Else
                DuplexCHK.Checked = False
            End If
        End If

        ' The same StringBuilder is reused, and each call overwrites its contents; the account
        ' number comes from the INI file beside the executable.
        strNull = "" : GetPrivateProfileString("PatchManager", "ACCT", strNull, sb, sb.Capacity, ApplicationState.FrmMain.exeDir & "\PatchManager.INI")
        If sb.ToString.Trim = "" Then strDuplex = "" Else strDuplex = sb.ToString.Trim
        Dim acctNum As String = strDuplex

        ' The stored password is kept encrypted and is decrypted here only when something is
        ' present.
        strNull = "" : GetPrivateProfileString("PatchManager", "PWD", strNull, sb, sb.Capacity, ApplicationState.FrmMain.exeDir & "\PatchManager.INI")
        If sb.ToString.Trim = "" Then
            strDuplex = ""
        Else
            Dim setupOpts As New SetupOptions
            strDuplex = setupOpts.UnencryptPW(sb.ToString.Trim)
        End If
        Dim strPass As String = strDuplex

        ' Val returns 0 for non-numeric text, so an account such as "abc" is rejected along with
        ' an empty one.
        If strPass = "" Or acctNum = "" Or Val(acctNum) = 0 Then
            MsgBox("Missing login information.  Please go to Setup>Options and enter a valid account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
            Exit Sub
        End If

        Dim gwAuth As GWAuthorize.WsOutput
        ' The password is passed through Encode before it is sent. On a connection failure the
        ' form stays open, but login and pw stay empty and the token labels are not refreshed.
        Try
            Dim authorizeService As GWAuthorize.DorteMexAuthorizeServiceClient = New GWAuthorize.DorteMexAuthorizeServiceClient
            Dim passwd As String = Encode(strPass)
            gwAuth = authorizeService.GetGWAuthData(Val(acctNum), passwd, "XML")
            authorizeService.Close()
        Catch ex As Exception
            MsgBox("An error occurred.  Unable to connect to DorteMex Authorization server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            Exit Sub
        End Try

        ' A status code of 0 means success; any other code shows the server's message and closes
        ' the form.
        If gwAuth.Status.Code = 0 Then
            login = gwAuth.GWAuthData.UserID
            pw = gwAuth.GWAuthData.Password
        Else
            MsgBox("An error occurred.  " & gwAuth.Status.Message & "  If you have setup your account with DorteMex at support.example, please go to Setup>Options and verify your account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
            Exit Sub
        End If

        ' Runs only after credentials are obtained, because the token service needs login and pw.
        GetTokens()

    End Sub
    Private Sub DorteMexBatch_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Shown fires after Load, so this runs only when Load did not close the form; TrimEnd
        ' avoids a doubled backslash.
        datapath = ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\Clients\"
        BatchTVW.BeginUpdate()
        BatchTVW.Nodes.Clear()
        If My.Computer.FileSystem.DirectoryExists(datapath) Then
            Dim folderList As DirectoryInfo = New DirectoryInfo(datapath)

            Dim currentFolder As DirectoryInfo
            Dim subdirs() As DirectoryInfo

            Try
                subdirs = folderList.GetDirectories
            Catch ex As Exception
                ' Tree updating is resumed before leaving, so the control repaints.
                BatchTVW.EndUpdate()
                MsgBox(ex.Message)
                Exit Sub
            End Try

            For Each currentFolder In subdirs
                ' Only single-character folders become top-level nodes, and each one's subfolders
                ' become client nodes. Setting Name, and passing the key to Add, lets
                ' selectNodeFromFullPath find the nodes with IndexOfKey.
                If currentFolder.Name.Length = 1 Then
                    Dim currentNode As New TreeNode(currentFolder.Name)
                    currentNode.Name = currentFolder.Name
                    BatchTVW.Nodes.Add(currentNode)
                    Dim clientDirs() As DirectoryInfo = currentFolder.GetDirectories
                    For Each clientDir In clientDirs
                        ' Image index 1 is the folder icon; top-level nodes keep the default index
                        ' 0, the drawer icon.
                        currentNode.Nodes.Add(clientDir.Name, clientDir.Name, 1, 1)
                    Next
                End If
            Next

        End If
        BatchTVW.EndUpdate()
    End Sub
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' The order of these images fixes the indexes used in the Shown handler: 0 is the drawer,
        ' 1 is the folder.
        Dim imgList As New ImageList
        With imgList.Images
            .Add(My.Resources.DRAWER_16x16)
            .Add(My.Resources.FOLDER_16x16)
        End With
        BatchTVW.ImageList = imgList
        BatchTVW.Sorted = True
    End Sub

    Private Sub ScanBTN_Click(sender As Object, e As EventArgs) Handles ScanBTN.Click

        If BatchTVW.SelectedNode Is Nothing Then
            MsgBox("Please select a client folder.", MsgBoxStyle.Critical, "Select Folder")
            Exit Sub
        End If

        ' Level 1 is a client node under a letter node; level 0 letter nodes are refused.
        If BatchTVW.SelectedNode.Level <> 1 Then
            MsgBox("Please select a client folder.", MsgBoxStyle.Critical, "Select Folder")
            Exit Sub
        End If

        ' Duplicates are detected by client name alone, so the same name under two different
        ' letters also counts as a duplicate.
        For Each item As ListViewItem In BatchLVW.Items
            If BatchTVW.SelectedNode.Text = item.Text Then
                MsgBox("A job for this client already exists.  Please remove it before attempting to re-add it.", MsgBoxStyle.Critical, "Already Exists")
                Exit Sub
            End If
        Next

        Dim strTokens As String
        Dim strType As Integer
        ' Job codes: 0 ORGANIZE costs 1 token, 1 ORGANIZE_TRADES costs 2, 2 POPULATE costs 2, 3
        ' POPULATE_TRADES costs 3. For example, Populate on and Trades off gives code 2 at 2
        ' tokens.
        If PopulateCHK.Checked = True Then
            If TradesCHK.Checked = True Then
                strType = 3
                strTokens = "3"
            Else
                strType = 2
                strTokens = "2"
            End If
        Else
            If TradesCHK.Checked = True Then
                strType = 1
                strTokens = "2"
            Else
                strType = 0
                strTokens = "1"
            End If
        End If

        ' The new cost plus the tokens already queued must fit the balance. With 4 queued, 5
        ' available and a cost of 2, the total of 6 exceeds 5 and the job is refused.
        If Val(strTokens) + Val(TokensNeededLBL.Text) > Val(TokensAvailableLBL.Text) Then
            MsgBox("There are not enough tokens available to complete add this job.", MsgBoxStyle.Critical, "Insufficient Tokens")
            Exit Sub
        End If


        Dim client As String = BatchTVW.SelectedNode.Text
        ' The client's folder: Clients\<letter>\<client> under the data path.
        Dim path As String = BuildScanPath("Clients\" & BatchTVW.SelectedNode.FullPath)

        If path = "ERROR" Then
            Exit Sub
        End If

        ' An earlier scan is renamed to the first free gwScan(n), so the new scan does not
        ' overwrite it. If only gwScan(1).pdf exists, the old file becomes gwScan(2).pdf.
        If My.Computer.FileSystem.FileExists(path) Then

            Dim copy As Long = 1
            While My.Computer.FileSystem.FileExists(path.Replace("gwScan", "gwScan(" & copy.ToString & ")"))
                copy += 1
            End While
            Rename(path, path.Replace("gwScan", "gwScan(" & copy.ToString & ")"))
        End If

        ' Converting a Boolean to Long gives -1 for True and 0 for False.
        Dim isDuplex As Long = DuplexCHK.Checked
        Dim myScan As New Scan
        ' When StartScan returns -1, no list entry is added and the token total is unchanged.
        If myScan.StartScan(1, path, isDuplex) = -1 Then
            Exit Sub
        End If
        ScanBTN.Focus()

        ' Column layout used elsewhere: 0 client, 1 job label, 2 PDF path, 3 job code, 4 token
        ' cost.
        Dim newItem As ListViewItem = BatchLVW.Items.Add(client)
        Select Case strType
            Case 0
                newItem.SubItems.Add("ORGANIZE")
            Case 1
                newItem.SubItems.Add("ORGANIZE_TRADES")
            Case 2
                newItem.SubItems.Add("POPULATE")
            Case 3
                newItem.SubItems.Add("POPULATE_TRADES")
        End Select
        newItem.SubItems.Add(path)
        newItem.SubItems.Add(strType.ToString)
        newItem.SubItems.Add(strTokens)
        ' This running total is what the balance check compares, and RemoveBTN and ChangeType
        ' adjust it.
        TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) + Val(strTokens)).ToString

    End Sub

    Private Sub UploadBTN_Click(sender As Object, e As EventArgs) Handles UploadBTN.Click


        If BatchLVW.Items.Count = 0 Then
            MsgBox("You must first scan in documents to be uploaded.", MsgBoxStyle.Critical, "Nothing To Upload")
            Exit Sub
        End If
        Dim gwBatchString As String
        Dim numUploaded As Long = 0
        For Each item As ListViewItem In BatchLVW.Items

            Dim gwJobType As Long
            ' The job code maps to the job type sent: 0 goes to 1, both 1 and 2 go to 2, and 3
            ' goes to 3.
            Select Case Val(item.SubItems(3).Text)
                Case 0
                    gwJobType = 1
                Case 1
                    gwJobType = 2
                Case 2
                    gwJobType = 2
                Case 3
                    gwJobType = 3
            End Select

            Dim gwFilePath As String = item.SubItems(2).Text
            ' Stripping the file name leaves the client's DorteMex folder, which is where the zip
            ' is written; any older zip there is deleted first.
            gwFilePath = gwFilePath.Replace("\gwScan.pdf", "")
            Dim gwSendFile As String = gwFilePath & "\gwtosend.zip"
            If My.Computer.FileSystem.FileExists(gwSendFile) Then Kill(gwSendFile)

            Using gwZip As New ZipFile()
                ' An empty directory argument puts the PDF at the root of the archive.
                gwZip.AddFile(item.SubItems(2).Text, "")
                gwZip.Save(gwSendFile)
            End Using


            ' This leaves a path relative to the data path, such as Clients\A\Smith\DorteMex.
            gwFilePath = Replace(gwFilePath, ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\", "")
            ' Each record is client|relative folder|job code|zip path|job type| and ends with "
            ' <". gwBatchString starts as Nothing, which += treats as an empty string.
            Dim gwSingleString As String = item.Text & "|" & gwFilePath & "|" & item.SubItems(3).Text & "|" & gwSendFile & "|" & gwJobType.ToString & "| <"
            gwBatchString += gwSingleString
            numUploaded += 1
        Next

        ' Only the final "<" is removed, so the last record ends in "| ".
        gwBatchString = gwBatchString.TrimEnd("<")

        Dim gwUploadForm As New GWUpload(gwBatchString, login, pw)
        gwUploadForm.ShowDialog()

        ' The upload form's uploaded collection names the clients that were sent; their rows are
        ' removed by a case-insensitive name match.
        If IsNothing(gwUploadForm.uploaded) = False Then
            For Each client In gwUploadForm.uploaded
                For Each item As ListViewItem In BatchLVW.Items
                    If item.Text.ToUpper = client.ToUpper Then
                        item.Remove()
                    End If
                Next
            Next
        End If


    End Sub

    ''' <summary>
    ''' Returns the full path of the client's gwScan.pdf. Missing folders are created one level at a
    ''' time, so for "Clients\A\Smith" it creates Clients, then A, Smith and DorteMex as needed. On
    ''' failure it shows the error and returns "ERROR", which ScanBTN checks for.
    ''' </summary>
    Public Function BuildScanPath(ByVal passedPath As String) As String
        Dim relPath As String = passedPath & "\DorteMex"

        If My.Computer.FileSystem.DirectoryExists(ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\" & relPath) = False Then
            Try
                Dim PathSoFar As String = ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\"
                ' Any data-path prefix is removed first, so both relative and absolute arguments
                ' give the same list of folder names.
                Dim PathArray() As String = Split(relPath.Replace(ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\", ""), "\")
                For Each PathChunk As String In PathArray
                    PathSoFar += PathChunk
                    If My.Computer.FileSystem.DirectoryExists(PathSoFar) = False Then MkDir(PathSoFar)
                    PathSoFar += "\"
                Next

            Catch myException As Exception
                MsgBox(myException.Message)
                Return "ERROR"
            End Try
        End If

        Return ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\" & relPath.Replace(ApplicationState.FrmMain.dataPath.TrimEnd("\") & "\", "") & "\gwScan.pdf"

    End Function
    ''' <summary>
    ''' Fills the balance, bought and used labels from the token service, using the credentials
    ''' obtained in Load.
    ''' </summary>
    Private Sub GetTokens()
        Dim gwUsageService As New PrimaryServicesClient()
        gwUsageService.ClientCredentials.UserName.UserName = login
        gwUsageService.ClientCredentials.UserName.Password = pw

        Dim rsp As tokenInventoryRsp

        Try
            rsp = gwUsageService.getTokenInfo()
        Catch usageError As Exception
            MsgBox("Unable to connect to DorteMex server.", MsgBoxStyle.Critical, "Connection Error")
            ' Abort is used instead of Close, because a channel whose call threw may be faulted,
            ' and Close can then throw.
            gwUsageService.Abort()
            Exit Sub
        End Try
        gwUsageService.Close()

        If rsp.error = True Then
            MsgBox(rsp.errorDetails)
            Exit Sub
        End If

        Dim gwTokens As tokenInventory = rsp.tokenInventory

        TokensAvailableLBL.Text = gwTokens.balance.ToString
        TokensTotalLBL.Text = gwTokens.bought.ToString
        ' Tokens on hold count as used; for example, 10 spent and 2 on hold shows 12.
        TokensUsedLBL.Text = (gwTokens.spent + gwTokens.onHold).ToString

    End Sub
    ''' <summary>
    ''' Converts the text to ASCII and XORs each byte above 32 with its 1-based position, leaving
    ''' spaces and control characters unchanged. For "AB", 65 Xor 1 gives 64 and 66 Xor 2 gives 64,
    ''' so the result is "@@".
    ''' </summary>
    Public Shared Function Encode(ByVal TmpVar As String) As String
        Dim GuardianEncoding As Byte()
        GuardianEncoding = System.Text.Encoding.ASCII.GetBytes(TmpVar)
        Dim I As Integer = 0
        For I = 0 To GuardianEncoding.Length - 1
            If GuardianEncoding(I) > 32 Then
                GuardianEncoding(I) = CType(GuardianEncoding(I) Xor (I + 1), Byte)
            End If
        Next
        Dim newStr As String = System.Text.Encoding.ASCII.GetString(GuardianEncoding)
        Return newStr

    End Function


    Private Sub RemoveBTN_Click(sender As Object, e As EventArgs) Handles RemoveBTN.Click
        If BatchLVW.SelectedItems.Count = 0 Then
            MsgBox("Please select a client to remove.", MsgBoxStyle.Critical, "Select Client")
            Exit Sub
        End If
        ' The cost stored in column 4 is subtracted, and only the first selected row is removed.
        TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) - Val(BatchLVW.SelectedItems(0).SubItems(4).Text)).ToString
        BatchLVW.SelectedItems(0).Remove()

    End Sub

    Private Sub BatchLVW_DoubleClick(sender As Object, e As EventArgs) Handles BatchLVW.DoubleClick
        If BatchLVW.SelectedItems.Count > 0 Then
            ChangeType()
        End If
    End Sub

    Private Sub SearchBTN_Click(sender As Object, e As EventArgs) Handles SearchBTN.Click
        ' Static locals keep their values between clicks. Pressing the button again with the same
        ' text steps to the next match, while new text rebuilds the match list.
        Static resultNodes(0 To 100) As String
        Dim numResults As Long = 0

        Static strPreviousSearch As String
        Static intSearchResult As Long = 0

        If IsNothing(SearchTXT.Text) = False Then
            If strPreviousSearch <> SearchTXT.Text Then
                ReDim resultNodes(0 To 1000)
                intSearchResult = 0
                strPreviousSearch = SearchTXT.Text
                numResults = 0

                For Each mainNodeChild As TreeNode In BatchTVW.Nodes
                    For Each childNode As TreeNode In mainNodeChild.Nodes
                        ' InStr returns the position of the match, and any nonzero position counts
                        ' as a hit; only client nodes (level 1) are searched.
                        If InStr(childNode.Text.ToUpper, strPreviousSearch.ToUpper) Then
                            ' When the array is full, it grows by 1000 entries, keeping the
                            ' matches already stored.
                            If numResults = UBound(resultNodes) Then
                                ReDim Preserve resultNodes(0 To UBound(resultNodes) + 1000)
                            End If
                            resultNodes(numResults) = childNode.FullPath
                            numResults += 1
                        End If
                    Next
                Next

                If numResults > 0 Then
                    ' The array is trimmed to exactly the number of matches, so UBound marks the
                    ' last match when stepping through them.
                    ReDim Preserve resultNodes(0 To numResults - 1)
                    selectNodeFromFullPath(resultNodes(intSearchResult))
                Else
                    MsgBox("Finished Searching", MsgBoxStyle.Information, "Search")
                    strPreviousSearch = ""
                End If
            Else

                intSearchResult += 1
                ' After the last match, the message appears and the previous search text is
                ' cleared, so the next click starts the search over.
                If intSearchResult > UBound(resultNodes) Then
                    MsgBox("Finished Searching", MsgBoxStyle.Information, "Search")
                    strPreviousSearch = ""
                Else

                    If IsNothing(resultNodes(intSearchResult)) = False Then selectNodeFromFullPath(resultNodes(intSearchResult))
                End If
            End If

        End If

    End Sub

    Private Sub selectNodeFromFullPath(ByVal nodePath As String)
        Dim currentNode As TreeNode
        ' Splits the full path on a backslash into the letter and the client, then looks up each
        ' node by the key set in the Shown handler.
        currentNode = BatchTVW.Nodes(BatchTVW.Nodes.IndexOfKey(nodePath.Split(Chr(92))(0)))
        currentNode = currentNode.Nodes(currentNode.Nodes.IndexOfKey(nodePath.Split(Chr(92))(1)))
        BatchTVW.SelectedNode = currentNode
    End Sub


    Private Sub SearchTXT_KeyDown(sender As Object, e As KeyEventArgs) Handles SearchTXT.KeyDown
        ' Enter runs the same search, so repeated presses step through the matches.
        If e.KeyCode = Keys.Enter Then
            SearchBTN.PerformClick()
        End If
    End Sub

    Private Sub ChangeBTN_Click(sender As Object, e As EventArgs) Handles ChangeBTN.Click
        If BatchLVW.SelectedItems.Count = 0 Then
            MsgBox("Please select a client to change.", MsgBoxStyle.Critical, "Select Client")
            Exit Sub
        End If
        ChangeType()
    End Sub

    ''' <summary>
    ''' Opens the job-type dialog for the selected row and updates its label and job code. The token
    ''' total is adjusted by the difference in cost: changing ORGANIZE (1) to POPULATE_TRADES (3)
    ''' adds 2.
    ''' </summary>
    Private Sub ChangeType()
        Dim initialType As Long = Val(BatchLVW.SelectedItems(0).SubItems(3).Text)
        Dim currentType As Long = initialType
        Dim origBatchSize As Integer

        Select Case currentType
            Case 0
                origBatchSize = 1
            Case 1
                origBatchSize = 2
            Case 2
                origBatchSize = 2
            Case 3
                origBatchSize = 3
        End Select

        Dim jobTypeForm As New GWBatchJobType(currentType)
        jobTypeForm.ShowDialog()
        currentType = jobTypeForm.getJobType

        Dim newBatchSize As Integer

        Select Case currentType
            Case 0
                newBatchSize = 1
            Case 1
                newBatchSize = 2
            Case 2
                newBatchSize = 2
            Case 3
                newBatchSize = 3
        End Select

        TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) - origBatchSize + newBatchSize).ToString

        With BatchLVW.SelectedItems(0)
            Select Case currentType
                Case 0
                    BatchLVW.SelectedItems(0).SubItems(1).Text = "ORGANIZE"
                Case 1
                    BatchLVW.SelectedItems(0).SubItems(1).Text = "ORGANIZE_TRADES"
                Case 2
                    BatchLVW.SelectedItems(0).SubItems(1).Text = "POPULATE"
                Case 3
                    BatchLVW.SelectedItems(0).SubItems(1).Text = "POPULATE_TRADES"
            End Select
        End With
        BatchLVW.SelectedItems(0).SubItems(3).Text = currentType.ToString

    End Sub

End Class
