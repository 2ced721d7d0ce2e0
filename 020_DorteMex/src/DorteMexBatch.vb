Imports System.IO
Imports Ionic.Zip
Imports Microsoft.Win32
Public Class DorteMexBatch
    ''' <summary>
    ''' Root of the client folder tree, set when the form is first shown and ending in "\Clients\";
    ''' ScanBTN_Click adds a selected node's FullPath to it to reach that client's folder.
    ''' </summary>
    Private datapath As String
    ''' <summary>
    ''' User ID and password returned by the authorization service in DorteMexBatch_Load; GetTokens
    ''' and UploadBTN_Click pass them on, so both depend on the load having succeeded.
    ''' </summary>
    Private login As String
    Private pw As String

    ''' <summary>
    ''' Win32 INI reader: it writes the value of a key into the StringBuilder, or the given default
    ''' when the key or file is missing, and the load handler reuses one buffer across all reads.
    ''' </summary>
    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer
    Private Sub CancelBTN_Click(sender As Object, e As EventArgs) Handles CancelBTN.Click
        ' Only asks for confirmation while the batch list still holds jobs; DefaultButton2 makes
        ' No the default, so pressing Enter keeps the form open.
        If BatchLVW.Items.Count > 0 Then
            Dim result As MsgBoxResult = MsgBox("Jobs have not been sent.  Are you sure you want to leave this screen?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Unsent Jobs")
            If result = MsgBoxResult.No Then Exit Sub
        End If
        Me.Close()
    End Sub
    Private Sub DorteMexBatch_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim retValue As New System.Text.StringBuilder(512)
        Dim duplex As String
        Dim acct As String
        Dim psw As String
        Dim DefaultValue As String
        DefaultValue = "0"

        ' The INI value only becomes the default for the registry read below, so a Duplex value in
        ' the registry takes priority over the INI file.
        GetPrivateProfileString("CyveVan", "Duplex", DefaultValue, retValue, retValue.Capacity, DortemexStatus.exeDir + "\DMSSetup.INI")

        ' Registry.GetValue returns the supplied default when the key exists but the value does
        ' not, and Nothing when the key itself is missing, which is why both cases are handled;
        ' any value other than "0" turns duplex on.
        duplex = Registry.GetValue("HKEY_CURRENT_USER\SOFTWARE\BridaVia\Belritec DDM\Scanners", "Duplex", retValue.ToString)
        If IsNothing(duplex) Then
            DuplexCHK.Checked = False
        ElseIf duplex.Trim <> "0" Then
            DuplexCHK.Checked = True
        Else
            DuplexCHK.Checked = False
        End If
        DefaultValue = ""
        ' retValue is overwritten by each call, so the trimmed text must be captured before the
        ' next read.
        GetPrivateProfileString("PatchManager", "ACCT", DefaultValue, retValue, retValue.Capacity, DortemexStatus.exeDir + "\PatchManager.INI")
        If retValue.ToString.Trim = "" Then
            acct = ""
        Else
            acct = retValue.ToString.Trim
        End If
        DefaultValue = ""
        GetPrivateProfileString("PatchManager", "PWD", DefaultValue, retValue, retValue.Capacity, DortemexStatus.exeDir + "\PatchManager.INI")
        If retValue.ToString.Trim = "" Then
            psw = ""
        Else
            psw = retValue.ToString.Trim
        End If

        ' Val of a non-numeric account gives 0, so an account such as "ABC" is rejected here the
        ' same way as a blank one.
        If psw = "" Or acct = "" Or Val(acct) = 0 Then
            MsgBox("Missing login information.  Please go to Setup>Options and enter a valid account number and password.", MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
            Exit Sub
        End If

        Dim outputHeader As GWAuthorize.WsOutput

        Try
            Dim GetAuth As New GWAuthorize.DorteMexAuthorizeServiceClient
            Dim header As String
            ' The password is sent in the form produced by Encode, not as plain text, and the
            ' account is sent as an integer.
            header = Encode(psw)
            outputHeader = GetAuth.GetGWAuthData(CInt(Val(acct)), header, "XML")
        Catch ex As Exception
            MsgBox("An error occured.  Unable to connect to DorteMex Authorization server.  Please check your netowrk connection and any security software that may be preventing communication.", MsgBoxStyle.Exclamation, "Login Error")
            ' On a connection failure the form stays open but login and pw stay unset and
            ' GetTokens is never called, so the token labels keep their starting values.
            Exit Sub
        End Try
        ' Status code 0 means success; these credentials are what the token and upload services
        ' use, which is why GetTokens runs only after they are stored.
        If outputHeader.Status.Code = 0 Then
            login = outputHeader.GWAuthData.UserID
            pw = outputHeader.GWAuthData.Password
        Else
            MsgBox(outputHeader.Status.Message + ". To access DorteMex, first set up your account with DorteMex at support.ledgerline.example. Then, enter your account number and password under Setup>ERO within Ledgerline Suite.", MsgBoxStyle.Exclamation, "Login Error")
            Me.Close()
            Exit Sub
        End If
        GetTokens()


    End Sub
    Private Sub DorteMexBatch_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim parentNode As TreeNode
        ' TrimEnd avoids a doubled backslash whether or not dataPath ends with one.
        datapath = DortemexStatus.dataPath.TrimEnd("\") & "\Clients\"
        ' BeginUpdate/EndUpdate suspend redrawing while the tree is rebuilt, so every exit path
        ' below must reach EndUpdate.
        BatchTVW.BeginUpdate()
        BatchTVW.Nodes.Clear()
        If My.Computer.FileSystem.DirectoryExists(datapath) Then
            Dim diName As DirectoryInfo
            Dim diChild As DirectoryInfo
            Dim diChildInfo As DirectoryInfo()
            Dim diInfo As DirectoryInfo()

            diName = New DirectoryInfo(datapath)

            'Assign all the sub-directories to a directory information object.
            Try
                diInfo = diName.GetDirectories()
            Catch ex As Exception
                BatchTVW.EndUpdate()
                MsgBox(ex.Message)
                Exit Sub
            End Try


            'Loop through each directory and create a new node.
            For Each diChild In diInfo
                ' Only one-character folder names, such as "S", become top-level nodes; each of
                ' their subfolders becomes a level-1 client node such as "S\Smith", and node names
                ' are set so selectNodeFromFullPath can look them up by key.
                If diChild.Name.Length = 1 Then
                    parentNode = New TreeNode(diChild.Name)
                    parentNode.Name = diChild.Name
                    Me.BatchTVW.Nodes.Add(parentNode)
                    diChildInfo = diChild.GetDirectories
                    For Each diClient As DirectoryInfo In diChildInfo
                        parentNode.Nodes.Add(diClient.Name, diClient.Name, 1, 1)
                    Next
                End If
            Next

        End If
        BatchTVW.EndUpdate()
    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim imagelst As New ImageList
        Dim imgCollection As ImageList.ImageCollection = imagelst.Images
        imgCollection = Nothing
        BatchTVW.ImageList = imagelst
        ' With sorting on, letter nodes and client nodes show alphabetically regardless of
        ' directory order.
        BatchTVW.Sorted = True
    End Sub
    Private Sub ScanBTN_Click(sender As Object, e As EventArgs) Handles ScanBTN.Click
        Dim tokensNeeded As String
        Dim intTokensNeeded As Integer
        Dim clientName As String
        Dim fullPath As String
        Dim isDuplex As Long
        If BatchTVW.SelectedNode Is Nothing Then
            MsgBox("Please select a client folder.", MsgBoxStyle.Critical, "Select Folder")
            Exit Sub
        Else
            ' Level 1 is a client node; level-0 letter nodes cannot be scanned into.
            If BatchTVW.SelectedNode.Level <> 1 Then
                MsgBox("Please select a client folder.", MsgBoxStyle.Critical, "Select Folder")
                Exit Sub
            End If
        End If

        ' Matching is by client name in column 0, so one job per client is allowed in the batch.
        For Each item As ListViewItem In BatchLVW.Items
            If BatchTVW.SelectedNode.Text = item.Text Then
                MsgBox("A job for this client already exists.  Please remove it before attempting to re-add it.", MsgBoxStyle.Critical, "Already Exists")
                Exit Sub
            End If
        Next

        ' intTokensNeeded holds the job type code (0 organize, 1 organize with trades, 2 populate,
        ' 3 populate with trades) and tokensNeeded the token cost, so codes 0 to 3 cost 1, 2, 2
        ' and 3 tokens, the same table ChangeType uses.
        If PopulateCHK.Checked = True Then
            If TradesCHK.Checked = True Then
                intTokensNeeded = 3
                tokensNeeded = "3"
            Else
                intTokensNeeded = 2
                tokensNeeded = "2"
            End If
        Else
            If TradesCHK.Checked = True Then
                intTokensNeeded = 1
                tokensNeeded = "2"
            Else
                intTokensNeeded = 0
                tokensNeeded = "1"
            End If
        End If

        ' The new cost plus tokens already committed to listed jobs must not exceed the balance;
        ' for example, with 5 available and 4 pending, a 2-token job gives 6 > 5 and is refused.
        If Val(tokensNeeded) + Val(TokensNeededLBL.Text) > Val(TokensAvailableLBL.Text) Then
            MsgBox("There are not enough tokens available to complete add this job.", MsgBoxStyle.Critical, "Insufficient Tokens")
            Exit Sub
        End If
        '***MAIN BODY***'

        clientName = BatchTVW.SelectedNode.Text
        ' For node "S\Smith" this becomes ...\Clients\S\Smith, and BuildScanPath appends
        ' "\DorteMex\gwScan.pdf".
        fullPath = BuildScanPath(datapath & BatchTVW.SelectedNode.FullPath)
        If fullPath = "ERROR" Then
            Exit Sub
        End If
        ' An earlier scan is kept by renaming it to the first free numbered name; if gwScan.pdf
        ' and gwScan(1).pdf exist, Counter reaches 2 and the old file becomes gwScan(2).pdf.
        If My.Computer.FileSystem.FileExists(fullPath) Then
            Dim Counter As Long = 1
            Do While My.Computer.FileSystem.FileExists(fullPath.Replace("gwScan", "gwScan(" & Counter.ToString & ")"))
                Counter = Counter + 1
            Loop
            FileSystem.Rename(fullPath, fullPath.Replace("gwScan", "gwScan(" & Counter.ToString & ")"))
        End If

        ' CLng of a Boolean gives -1 for True and 0 for False.
        isDuplex = CLng(DuplexCHK.Checked)
        Dim scanner As New Scan
        Dim errCode As Long = scanner.StartScan(1, fullPath, isDuplex)

        ' A result of -1 leaves the batch and the token total unchanged.
        If errCode = -1 Then Exit Sub

        ScanBTN.Focus()
        Dim itemAdd As ListViewItem
        ' Columns are: client name, job type label, scan file path, job type code, token cost;
        ' UploadBTN_Click, RemoveBTN_Click and ChangeType read them by these positions.
        itemAdd = BatchLVW.Items.Add(clientName)
        Select Case intTokensNeeded
            Case 0
                itemAdd.SubItems.Add("ORGANIZE")
            Case 1
                itemAdd.SubItems.Add("ORGANIZE_TRADES")
            Case 2
                itemAdd.SubItems.Add("POPULATE")
            Case 3
                itemAdd.SubItems.Add("POPULATE_TRADES")
        End Select
        itemAdd.SubItems.Add(fullPath)
        itemAdd.SubItems.Add(intTokensNeeded.ToString)
        itemAdd.SubItems.Add(tokensNeeded)
        TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) + Val(tokensNeeded)).ToString

    End Sub

    Private Sub UploadBTN_Click(sender As Object, e As EventArgs) Handles UploadBTN.Click
        Dim xmlParams As String
        Dim i As Long
        Dim theLevel As String
        Dim myItem As ListViewItem
        Dim JobType As Long
        Dim folderName As String
        Dim zipPath As String

        If BatchLVW.Items.Count = 0 Then
            MsgBox("You must first scan in documents to be uploaded.", MsgBoxStyle.Critical, "Nothing To Upload")
            Exit Sub
        End If

        i = 0
        For Each myItem In BatchLVW.Items


            ' Column 3 is the job type code; it maps to the job type sent to the upload (0 to 1, 1
            ' and 2 to 2, 3 to 3).
            Select Case Val(myItem.SubItems.Item(3).Text)
                Case 0
                    JobType = 1
                Case 1
                    JobType = 2
                Case 2
                    JobType = 2
                Case 3
                    JobType = 3
            End Select

            ' Removing the file name from the scan path gives the client's scan folder, where the
            ' zip is rebuilt from scratch each time.
            folderName = myItem.SubItems.Item(2).Text.Replace("\gwScan.pdf", "")
            zipPath = folderName + "\gwtosend.zip"
            If My.Computer.FileSystem.FileExists(zipPath) Then
                Kill(zipPath)
            End If

            Using zip As ZipFile = New ZipFile
                zip.AddFile(myItem.SubItems.Item(2).Text, "")
                zip.Save(zipPath)
            End Using

            ' The folder is made relative to the data path and upper-cased; for example
            ' ...\Clients\S\Smith\DorteMex becomes "CLIENTS\S\SMITH\DORTEMEX".
            folderName = folderName.ToUpper.Replace(DortemexStatus.dataPath.ToUpper.TrimEnd("\") & "\", "")

            ' Each job becomes "name|folder|code|zip|jobtype| <"; xmlParams starts as Nothing,
            ' which VB concatenation treats as an empty string.
            theLevel = CStr(myItem.Text & "|" & folderName & "|" & myItem.SubItems.Item(3).Text & "|" & zipPath & "|" & JobType.ToString + "| <")
            xmlParams = xmlParams & theLevel
            i = i + 1
        Next

        ' Removes the marker after the last job, so "<" only separates jobs and the string ends in
        ' "| ".
        xmlParams = xmlParams.TrimEnd("<")
        Using upload As New GWUpload(xmlParams, login, pw, False)
            upload.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Creates the client's DorteMex folder one path segment at a time and returns the scan file
    ''' path inside it, or the text "ERROR" after showing the message if a folder cannot be made.
    ''' </summary>
    Public Function BuildScanPath(passedPath As String) As String
        Dim tmpFullPath As String = passedPath & "\DorteMex"
        If Not My.Computer.FileSystem.DirectoryExists(tmpFullPath) Then
            Try
                Dim path As String = ""
                For Each tmpD As String In Split(tmpFullPath, "\")
                    path &= tmpD
                    ' Drive segments such as "C:" are skipped because they are not directories to
                    ' create; for C:\Data\Clients\S\Smith\DorteMex, C:\Data, C:\Data\Clients and
                    ' so on are each created if missing.
                    If Not path.EndsWith(":") And Not My.Computer.FileSystem.DirectoryExists(path) Then
                        MkDir(path)
                    End If
                    path &= "\"
                Next
            Catch ex As Exception
                MsgBox(ex.Message)
                Return "ERROR"
            End Try
        End If

        Return tmpFullPath & "\gwScan.pdf"
    End Function

    ''' <summary>
    ''' Fills the token labels from the token service using the stored credentials; the available
    ''' balance is what ScanBTN_Click checks new jobs against.
    ''' </summary>
    Private Sub GetTokens()
        Dim wsGW As New DorteMex.PrimaryServicesClient
        wsGW.ClientCredentials.UserName.UserName = login
        wsGW.ClientCredentials.UserName.Password = pw

        Dim tknStr As DorteMex.tokenInventoryRsp
        Dim tokens As DorteMex.tokenInventory

        Try
            tknStr = wsGW.getTokenInfo
        Catch ex As Exception
            MsgBox("Unable to connect to DorteMex server.", MsgBoxStyle.Critical, "Connection Error")
            Exit Sub
        End Try
        If tknStr.error Then
            MsgBox(tknStr.errorDetails)
            Exit Sub
        End If
        tokens = tknStr.tokenInventory
        TokensAvailableLBL.Text = tokens.balance.ToString
        TokensTotalLBL.Text = tokens.bought.ToString
        ' Tokens on hold count as used together with those already spent.
        TokensUsedLBL.Text = (tokens.spent + tokens.onHold).ToString

    End Sub
    ''' <summary>
    ''' Each byte above 32 is XORed with its 1-based position, while spaces and control bytes pass
    ''' through; for example "ab" gives 97 Xor 1 = 96 and 98 Xor 2 = 96, so "``". Non-ASCII
    ''' characters become "?" before encoding.
    ''' </summary>
    Public Function Encode(ByVal TmpVar As String) As String
        Dim B() As Byte
        Dim N As Integer
        B = System.Text.Encoding.ASCII.GetBytes(TmpVar)
        For N = 0 To B.Length - 1
            If B(N) > 32 Then
                B(N) = CByte(B(N) Xor (N + 1))
            End If
        Next N
        Return System.Text.Encoding.ASCII.GetString(B)
    End Function
    Private Sub RemoveBTN_Click(sender As Object, e As EventArgs) Handles RemoveBTN.Click
        If BatchLVW.SelectedItems.Count = 0 Then
            MsgBox("Please select a client to remove.", MsgBoxStyle.Critical, "Select Client")
            Exit Sub
        End If
        ' Column 4 holds the token cost recorded when the job was added, and it is taken off the
        ' pending total before the row is dropped.
        TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) - Val(BatchLVW.SelectedItems(0).SubItems.Item(4).Text)).ToString
        BatchLVW.SelectedItems(0).Remove()
    End Sub

    ''' <summary>
    ''' Double-clicking a job opens the same job type change as ChangeBTN.
    ''' </summary>
    Private Sub BatchLVW_DoubleClick(sender As Object, e As EventArgs) Handles BatchLVW.DoubleClick
        If Not IsNothing(BatchLVW.SelectedItems(0)) Then
            ChangeType()
        End If
    End Sub

    Private Sub SearchBTN_Click(sender As Object, e As EventArgs) Handles SearchBTN.Click
        ' Static variables keep the match list, the search text and the current position between
        ' clicks, so repeated clicks with the same text step through the matches.
        Static foundArray(100) As String
        Dim foundPos As Long = 0
        Static textFound As String
        Static foundItem As Long = 0


        If IsNothing(SearchTXT.Text) Then
            Exit Sub
        End If
        ' New text rebuilds the list from a case-insensitive substring match on client names and
        ' selects the first match; the array grows by 1000 when full and is trimmed to the match
        ' count.
        If textFound <> SearchTXT.Text Then
            'Reset finder
            ReDim foundArray(1000)
            foundItem = 0
            textFound = SearchTXT.Text
            'loop through l1s
            For Each l1Node As TreeNode In BatchTVW.Nodes
                'loop through L2s
                For Each l2Node As TreeNode In l1Node.Nodes
                    If InStr(l2Node.Text.ToUpper, textFound.ToUpper) Then
                        'add node to found array
                        If foundPos = UBound(foundArray) Then
                            ReDim Preserve foundArray(UBound(foundArray) + 1000)
                        End If
                        foundArray(foundPos) = l2Node.FullPath
                        foundPos = foundPos + 1
                    End If
                Next
            Next
            If foundPos > 0 Then
                ReDim Preserve foundArray(foundPos - 1)
                selectNodeFromFullPath(foundArray(foundItem))
            Else
                MsgBox("Finished Searching", MsgBoxStyle.Information, "Search")
                textFound = ""
            End If
        Else
            ' Same text moves to the next match; going past the last one shows the message and
            ' clears textFound so the next click starts the search over.
            foundItem = foundItem + 1
            If foundItem > UBound(foundArray) Then
                MsgBox("Finished Searching", MsgBoxStyle.Information, "Search")
                textFound = ""
            Else
                If Not IsNothing(foundArray(foundItem)) Then
                    selectNodeFromFullPath(foundArray(foundItem))
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Expects a "letter\client" path such as "S\Smith" and finds each level by the node Name keys
    ''' set in DorteMexBatch_Shown.
    ''' </summary>
    Private Sub selectNodeFromFullPath(nodePath As String)
        Dim l1Ndx As Integer
        Dim l2Ndx As Integer
        l1Ndx = BatchTVW.Nodes.IndexOfKey(nodePath.Split("\")(0))
        Dim l1Node As TreeNode
        l1Node = BatchTVW.Nodes(l1Ndx)
        l2Ndx = l1Node.Nodes.IndexOfKey(nodePath.Split("\")(1))
        BatchTVW.SelectedNode = l1Node.Nodes(l2Ndx)
    End Sub
    Private Sub SearchTXT_KeyDown(sender As Object, e As KeyEventArgs) Handles SearchTXT.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter acts as the Search button, so pressing it again moves to the next match.
            SearchBTN.PerformClick()
        End If
    End Sub

    Private Sub ChangeBTN_Click(sender As Object, e As EventArgs) Handles ChangeBTN.Click
        If BatchLVW.SelectedItems.Count = 0 Then
            MsgBox("Please select a client to change.", MsgBoxStyle.Critical, "Select Client")
            Exit Sub
        End If
        ChangeType()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Shows the job type dialog seeded with the selected job's code, then moves the pending token
    ''' total by the difference between the old and new cost; for example changing code 0 (1 token)
    ''' to 3 (3 tokens) with 4 pending gives 4 - 1 + 3 = 6.
    ''' </summary>
    Private Sub ChangeType()
        Dim jobType As Long = Val(BatchLVW.SelectedItems(0).SubItems.Item(3).Text)
        Dim oldTokens As Integer
        Dim newTokens As Integer

        Select Case jobType
            Case 0
                oldTokens = 1
            Case 1
                oldTokens = 2
            Case 2
                oldTokens = 2
            Case 3
                oldTokens = 3
        End Select

        Dim GWJT As New GWBatchJobType(jobType)
        GWJT.ShowDialog()
        jobType = GWJT.getJobType


        Select Case jobType
            Case 0
                newTokens = 1
            Case 1
                newTokens = 2
            Case 2
                newTokens = 2
            Case 3
                newTokens = 3
        End Select

        TokensNeededLBL.Text = (Val(TokensNeededLBL.Text) - (oldTokens) + newTokens).ToString
        With BatchLVW.SelectedItems(0)
            Select Case jobType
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
        ' Column 3 is what UploadBTN_Click reads to pick the upload job type.
        BatchLVW.SelectedItems(0).SubItems(3).Text = jobType.ToString
    End Sub
End Class
