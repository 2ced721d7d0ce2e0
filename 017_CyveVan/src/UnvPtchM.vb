Option Compare Text
Imports System.Net
Imports System.Text
Imports System.IO
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports System.Windows.Forms

''' <summary>
''' Deals with pulling patch data from the server and applying it.
''' </summary>
Public Class UnvPtchM

    ''' <value>
    ''' Connection info
    ''' </value>

    Public Structure connectionInfo
        ''' <value>
        ''' server app
        ''' </value>
        Public serverApp As String
        ''' <value>
        ''' server dir
        ''' </value>
        Public serverDir As String
        ''' <value>
        ''' server log
        ''' </value>
        Public serverLog As String
        ''' <value>
        ''' efin
        ''' </value>
        Public efin As String
        ''' <value>
        ''' encrypted pass
        ''' </value>
        Public encPass As String
    End Structure

    Private Delegate Function callBackDelegate(ByVal id As Integer,
                                                ByVal lparam As IntPtr) As IntPtr

    Private hostEXEName As String
    Private comp() As String
    Private connectInfo As connectionInfo
    Private filesToGet() As String

    ' The patch server: the setting PatchSite in PTCHMGR2.exe.config, else the site the code names.
    Private Shared ReadOnly defaultSite As String = If(System.Configuration.ConfigurationManager.AppSettings("PatchSite"), "http://patches.example")
    Const port As Long = 80
    Const Max_Buffer As Long = 4096

    Private reboot As Long

    Private fileUpdating As String = ""
    Public calledExternal As Long = 0 '1 = 1st time only prompt for updates but autoexit, 2 = auto download updates, 999 =called but failed to load

    Public Declare Ansi Function lstrcpy Lib "kernel32" Alias "lstrcpyA" (ByVal lpDest As String, ByVal lpSource As IntPtr) As Integer

    Public Declare Ansi Sub CopyMemory Lib "kernel32" Alias "RtlMoveMemory" (ByRef pdst As Integer, ByVal pSrc As IntPtr, ByVal nBytes As Integer)

    Public Declare Ansi Function lstrlenByNum Lib "kernel32" Alias "lstrlenA" (ByVal lpString As IntPtr) As Integer

    Private Declare Ansi Function RTPatchApply32 Lib "patchw32.dll" Alias "RTPatchApply32@12" (ByVal cmdline As String, ByVal callback As callBackDelegate, ByVal WaitFlag As Integer) As Integer

    Private Declare Auto Function GetPrivateProfileString Lib "kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As StringBuilder, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    ''' <summary>
    ''' gets ini file information
    ''' </summary>

    Private Sub GetGlobals()
        Dim buff As New StringBuilder(255)
        Dim strTemp As String
        Dim INIPath As String
        Dim strError As String = "" 'used with error logic after inifile read

        INIPath = Application.StartupPath & "\PtchMgr12.INI"
        If My.Computer.FileSystem.FileExists(INIPath) Then
            strTemp = "" 'just in case empty string not properly handled
            GetPrivateProfileString("PatchManager", "WindowTitle", strTemp, buff, buff.Capacity, INIPath)
            If buff.ToString <> "" Then
                Me.Text = buff.ToString
                TitleLbl.Text = buff.ToString & " Updates"
            Else
                strError = "Missing WindowTitle"
            End If
            GetPrivateProfileString("PatchManager", "HostEXEName", strTemp, buff, buff.Capacity, INIPath)
            If buff.ToString <> "" Then
                hostEXEName = buff.ToString
            Else
                strError = "Missing HostEXEName"
            End If
            GetPrivateProfileString("PatchManager", "Components", strTemp, buff, buff.Capacity, INIPath)
            If buff.ToString <> "" Then
                comp = buff.ToString.Split(",")
            Else
                strError = "Missing Components"
            End If
            GetPrivateProfileString("PatchManager", "ServerApp", strTemp, buff, buff.Capacity, INIPath)
            If buff.ToString <> "" Then
                connectInfo.serverApp = buff.ToString
            Else
                strError = "Missing ServerApp"
            End If
            GetPrivateProfileString("PatchManager", "ServerDir", strTemp, buff, buff.Capacity, INIPath)
            If buff.ToString <> "" Then
                connectInfo.serverDir = buff.ToString
            Else
                strError = "Missing ServerDir"
            End If
            GetPrivateProfileString("PatchManager", "ServerLog", strTemp, buff, buff.Capacity, INIPath)
            If buff.ToString <> "" Then
                connectInfo.serverLog = buff.ToString
            Else
                strError = "Missing ServerLog"
            End If
            GetPrivateProfileString("PatchManager", "EFIN", strTemp, buff, buff.Capacity, INIPath)
            If buff.ToString <> "" Then
                connectInfo.efin = buff.ToString
            Else
                strError = "Missing EFIN"
            End If
            GetPrivateProfileString("PatchManager", "PWD", strTemp, buff, buff.Capacity, INIPath)
            If buff.ToString <> "" Then
                connectInfo.encPass = buff.ToString
            Else
                strError = "Missing Password"
            End If
        Else
            If calledExternal = 0 Then
                MsgBox("Missing " & INIPath & ".  Patch Manager cannot continue.", vbExclamation, "Missing INI File")
            Else
                calledExternal = 999
            End If
            ExitBtn.PerformClick()
        End If

        'invalid ini data is error - exit program
        If strError <> "" Then
            If calledExternal = 0 Then
                MsgBox("Invalid startup data.  " & strError & ".  Patch manager cannot continue", vbExclamation, "Missing INI Information")
            Else
                calledExternal = 999
            End If
            ExitBtn.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' exit button action
    ''' </summary>

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles ExitBtn.Click
        'no need to log exiting and being here doesn't mean they did
        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\" & hostEXEName.Replace(" UPDATE", "")) Then
            If InStr(hostEXEName, "UPDATE", CompareMethod.Text) Then
                System.Diagnostics.Process.Start(Application.StartupPath & "\" & hostEXEName.Replace(" UPDATE", ""), "UPDATE")
            Else
                System.Diagnostics.Process.Start(hostEXEName)
            End If
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' update button action
    ''' </summary>

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles UpdateBtn.Click
        UpdateBtn.Enabled = False
        If GetUpdates() = 70 Then
            Exit Sub
        End If
        PatchFiles()
        Exit Sub
    End Sub


    ''' <summary>
    ''' Applies the downloaded rtp files and archives them.
    ''' </summary>

    Private Sub PatchFiles()
        Dim strArch As String = Application.StartupPath & "\SERVPACK" 'location of rtp files waiting to be patched
        Dim strArchOld As String = strArch & "\Archive" 'location of patched rtp files
        Dim CompRTP As New Specialized.StringCollection 'list of rtp files already patched
        Dim FileName As String
        Dim FullFileNm As String
        Dim X As Long = 1
        Dim FileCnt As Long = 0
        Dim PatchCnt As Long = 0
        Dim Ret As Long = 0
        Dim CmdLine As String
        Dim log As String = ""
        Dim patchError As String = ""

        UpdatesNeededLbl.Text = "Applying updates.  Please wait..."

        'get patched rtp files and compare to the ones we want to patch
        My.Computer.FileSystem.CreateDirectory(strArchOld)
        For Each FullFileNm In My.Computer.FileSystem.GetFiles(strArchOld, FileIO.SearchOption.SearchTopLevelOnly, "*.RTP")
            CompRTP.Add(Path.GetFileName(FullFileNm))
        Next

        'start creating patches from the rtp files available in the servpack dir
        For Each FullFileNm In My.Computer.FileSystem.GetFiles(strArch, FileIO.SearchOption.SearchTopLevelOnly, "*.RTP")
            If CompRTP.Contains(Path.GetFileName(FullFileNm)) Then
                Kill(FullFileNm) 'it was already patched so lets get rid of it
            Else
                FileCnt = FileCnt + 1
                ' The first 2 characters of the rtp name are its series;
                ' add the series to the components if it is missing.
                If Not comp.Contains(Path.GetFileName(FullFileNm).Substring(0, 2)) Then
                    ReDim Preserve comp(UBound(comp) + 1)
                    comp(UBound(comp)) = Path.GetFileName(FullFileNm).Substring(0, 2)
                End If
            End If
        Next

        'loop; check to see if file applies to a series not currently patched; resume regular patching;
        For Each strEXEName As String In comp

            For Each FullFileNm In My.Computer.FileSystem.GetFiles(strArch, FileIO.SearchOption.SearchTopLevelOnly, strEXEName & "*.RTP")
                FileName = Path.GetFileName(FullFileNm)
                'skip the rest of a series that failed to patch
                If FileName.Substring(0, 2) = patchError Then
                    Exit For
                End If
                If My.Computer.FileSystem.FileExists(strArchOld & "\" & FileName) Then
                    Kill(FullFileNm) 'it was already patched so lets get rid of it
                    Continue For
                End If

                'ok so now we are going to put together the command line to call into the rt store which should
                'update the file for us
                CmdLine = "-u -nopdelaycopy " & Application.StartupPath & " " & FullFileNm
                X = 1
                FileOpen(X, Application.StartupPath & "\SERVPACK\" & strEXEName & "patch.log", OpenMode.Output)
                PatchCnt = PatchCnt + 1
                TopStatusLbl.Text = "Installing " & PatchCnt.ToString & " of " & FileCnt.ToString & " update(s)" 'show how many files have been process
                ProgressBar1.Value = PatchCnt / FileCnt * ProgressBar1.Maximum 'show how many files have been process
                'call to rt patch here
                For errCnt As Integer = 1 To 3
                    Ret = RTPatchApply32(CmdLine, AddressOf RTPCallBack, &HFFFFFFFF)
                    If Ret <> 38 Then
                        Exit For
                    End If
                    'wait a second before we try again
                    System.Threading.Thread.Sleep(1000)
                Next
                FileClose(X)

                'add or take away any returned value not in this list.  24 is file already patched so not an issue.
                If (Ret <> 0) And Not (Ret = 24) Then
                    'log error
                    Select Case Ret
                        Case 4, 5
                            log = "Directory does not exist"

                        Case 6
                            log = "Cannot locate patch file"

                        Case 7, 9
                            log = "File may be corrupt"

                        Case 10
                            log = "Unable to create backup directory"

                        Case 11
                            log = "Unable to create Backup log file"

                        Case 12
                            log = "Unable to open backup source file"

                        Case 13
                            log = "Unable to open destination backup file"

                        Case 14
                            log = "Unable to write to destination backup file"

                        Case 15
                            log = "The original file is missing"

                        Case 16
                            log = "New file already exists"

                        Case 17, 18
                            log = "Could not open file to be patched"

                        Case 19
                            log = "Error writing bytes to new file"

                        Case 20
                            log = "Error reading bytes from new file"

                        Case 21
                            log = "Unable to seek to position in file"

                        Case 22
                            log = "File Locked - possibly in use"

                        Case 23
                            log = "Unable to locate patch information for file"

                        Case 24
                            log = "File already patched"

                        Case 25
                            log = "New filed failed verification"

                        Case 29
                            log = "Insufficient disk space to apply patch"

                        Case 32
                            log = "Failure setting Date/Time stamp"

                        Case 36
                            log = "File found, but is not the expected version"

                        Case 38
                            log = "File may be locked, in use, or there is a permissions issue. A reboot may be required."

                        Case Else
                            log = "General Failure. Contact Belritec Support"
                    End Select

                    patchError = FileName.Substring(0, 2)

                    MsgBox("File " & Application.StartupPath & "\" & fileUpdating & " cannot be updated." & vbCrLf &
                           "Reason = " & Ret.ToString & ": " & log & vbCrLf & vbCrLf & "Patch " &
                           FileName & " cannot be installed.  Update will contine to install other patches.",
                           vbExclamation, "Update Error!")

                    FileClose(X)
                Else
                    'ok so everything is fine cause we got no errors
                    'so we are going to do some file maintenance

                    'remove old archive file if present
                    If My.Computer.FileSystem.FileExists(strArchOld & "\" & FileName) Then
                        Kill(strArchOld & "\" & FileName)
                    End If

                    'remove an older log file if present
                    If My.Computer.FileSystem.FileExists(strArchOld & "\" &
                        Path.GetFileNameWithoutExtension(FileName) & ".log") Then
                        Kill(strArchOld & "\" &
                             Path.GetFileNameWithoutExtension(FileName) & ".log")
                    End If

                    'make sure archive dir is present
                    My.Computer.FileSystem.CreateDirectory(strArchOld)

                    'file management
                    Try
                        'move patch to archive
                        My.Computer.FileSystem.MoveFile(strArch & "\" & FileName, strArchOld & "\" & FileName)
                        'rename patch.log to the name of the rtp file then move it to archive dir
                        My.Computer.FileSystem.MoveFile(strArch & "\" & strEXEName & "patch.log",
                                                        strArchOld & "\" &
                                                        Path.GetFileNameWithoutExtension(FileName) & ".log")

                        'if there is a release note file then move it to the release notes dir
                        'but first make sure it is there
                        If My.Computer.FileSystem.GetFiles(Application.StartupPath, FileIO.SearchOption.SearchTopLevelOnly, "RN*.TXT").Count <> 0 Then
                            'if existing RN is there with same name as new one then delete it.
                            If My.Computer.FileSystem.FileExists(strArch & "\NOTES\" & Path.GetFileNameWithoutExtension(FileName) & ".TXT") Then
                                Kill(strArch & "\NOTES\" & Path.GetFileNameWithoutExtension(FileName) & ".TXT")
                            End If
                            My.Computer.FileSystem.MoveFile(My.Computer.FileSystem.GetFiles(Application.StartupPath, FileIO.SearchOption.SearchTopLevelOnly, "RN*.TXT")(0).ToString,
                                                            strArch & "\NOTES\" & Path.GetFileNameWithoutExtension(FileName) & ".TXT")
                        End If
                    Catch ex As Exception
                        MsgBox(ex.Message)
                    End Try

                End If
            Next
        Next

    End Sub

    Public Shared Function RTPCallBack(ByVal id As Integer,
                                        ByVal lparam As IntPtr) _
                                        As IntPtr
        Static LastFileName As String = ""
        Static FileCnt As Long = 0
        Dim FNLen As Integer
        Dim FileNameOb As String
        Dim TSize As Integer
        Dim fNum As Long = 1 ' output file number used to store data.

        Dim empty As IntPtr = Marshal.StringToHGlobalAnsi("")

        ' Select Case actions depending on the id returned by the ASCIIZ.VTL INT file.
        If (id = 7) Then
            FNLen = lstrlenByNum(lparam)
            FileNameOb = New String(Chr(0), FNLen)
            lstrcpy(FileNameOb, lparam)
            'the file name being updated is at the end of the line so we can just write it to the screen
            My.Forms.UnvPtchM.fileUpdating = FileNameOb
            If FileNameOb <> LastFileName Then
                FileCnt += 1
                My.Forms.UnvPtchM.ProgressBar1.Value = FileCnt
            End If
            LastFileName = FileNameOb
        End If

        Select Case id
            Case 2, 4, 7, 9, 12

                FNLen = lstrlenByNum(lparam)
                FileNameOb = New String(Chr(0), FNLen)
                lstrcpy(FileNameOb, lparam)
                PrintLine(fNum, id.ToString & " = " & FileNameOb)

            Case 6
                ' This next line is used to return the overall length of the file.
                CopyMemory(TSize, lparam, 4)
                My.Forms.UnvPtchM.ProgressBar1.Maximum = TSize
                FileCnt = 0 'reset the file count to make sure we catch the last file info
        End Select

        Return empty
    End Function

    ''' <summary>
    ''' Checks that the host program is not in use, then downloads the files that need to be updated.
    ''' </summary>

    Private Function GetUpdates() As Long
        ''Requests to the server can not have spaces, commas or quotes in them since they have to be converted/encoded for the server
        Dim ProgressCnt As Long = 0

        'lets see if the main exe is being used if so open and close it won't do it.
        Dim HostPath As String = (Application.StartupPath & "\" & hostEXEName).Replace(" UPDATE", "")
        Try
            Using fs As FileStream = New FileStream(HostPath, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
            End Using
        Catch ex As Exception
            MsgBox(HostPath & " is open (Possible from another computer).  Please close this program on all machines before updating.",
                   vbExclamation, "Belritec Program Open!")
            Return 70
        End Try

        If filesToGet(0) <> "" Then
            StatusLbl.Text = "Getting Update Data..."
            ProgressBar1.Value = 1

            For Each fil As String In filesToGet
                ProgressCnt = ProgressCnt + CDbl(Mid(fil, fil.IndexOf(" ") + 2))
            Next

            StatusLbl.Text = "Downloading " & (UBound(filesToGet) + 1).ToString & " files (" & ProgressCnt.ToString & " bytes)..."
            GetFiles(Application.StartupPath, filesToGet)
        End If

        Return 1

    End Function

    ' event to track the progress
    Private Sub DownloadProgressCallback(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs)
        ' handle progress here
        ProgressBar1.Value = e.ProgressPercentage * ProgressBar1.Maximum / 100
        StatusLbl.Text = e.ProgressPercentage.ToString & " % Complete..."
    End Sub


    ''' <summary>
    ''' Downloads the rtp file to the ServPack dir using a WebClient.
    ''' Then it creates a log entry in server log for the file.
    ''' </summary>
    ''' <param name="sPath">The path where files will downloaded to</param>
    ''' <param name="FilestoGet">Array of files to get, each element contains the rtp name followed with a space then the file size</param>

    Public Sub GetFiles(ByVal sPath As String, FilestoGet() As String)
        Dim X As Long = 1
        Dim fileSize As String
        Dim filename As String

        ' [[ trace declarations
        Dim fullLogName As String = Application.StartupPath & "\servpack\getfiles.txt"
        Dim tracer As New TextWriterTraceListener(fullLogName)
        Trace.Listeners.Add(tracer)
        Trace.WriteLine("Filestoget = " & (UBound(FilestoGet) + 1).ToString)
        ' ]]

        UpdatesNeededLbl.Text = "Retrieving updates.  Please wait..."

        X = 1
        For Each fil As String In FilestoGet
            TopStatusLbl.Text = "Retrieving file " & X.ToString & " of " & (UBound(FilestoGet) + 1).ToString & "..."
            X = X + 1
            fileSize = Mid(fil, InStr(fil, " ") + 1)
            filename = Mid(fil, 1, InStr(fil, " ") - 1)

            ' [[ trace
            Trace.WriteLine("filename = " & filename & ".  fileSize = " & fileSize & ".")
            ' ]]

            Dim servPackDir As String = Application.StartupPath & "\SERVPACK"
            Dim localFileName As String = servPackDir & "\" & Mid(filename, filename.IndexOf("/") + 2).Trim
            If Not IsInsideFolder(servPackDir, localFileName) Then
                ' [[ trace
                Trace.WriteLine("Skipping " & filename & ", target is outside " & servPackDir & ".")
                ' ]]
                TopStatusLbl.Text = ""
                Continue For
            End If

            'request used to log the file on the server
            Dim resRequest As HttpWebRequest = WebRequest.Create(defaultSite.Trim() & "/" & connectInfo.serverLog)

            'downloads the program updates here from the update server
            Try
                Using localFile As New WebClient
                    ' [[ trace
                    Trace.WriteLine("Opening WebClient")
                    ' ]]
                    ' download here
                    Dim uri As New Uri(defaultSite.Trim() & "/" & connectInfo.serverDir.Trim & "/" & filename.Trim)
                    AddHandler localFile.DownloadProgressChanged, AddressOf DownloadProgressCallback
                    localFile.DownloadFile(uri, localFileName)
                    ' [[ trace
                    Trace.WriteLine(localFileName & " created.")
                    ' ]]
                End Using
            Catch
                MsgBox("And error occurred during the download process.", vbExclamation, "Download Error")
            End Try

            ' [[ trace
            Trace.WriteLine("Creating log request")
            ' ]]

            Dim strPostData As String = "EFIN=" & connectInfo.efin & "&FILENAME=" & filename 'data sent to the server to log the file
            resRequest.Method = "Post"
            resRequest.ProtocolVersion = HttpVersion.Version10
            resRequest.ContentType = "application/x-www-form-urlencoded"
            resRequest.ContentLength = strPostData.Length
            Dim bytePostData() As Byte = Encoding.ASCII.GetBytes(strPostData)
            Dim strmPost As IO.Stream = resRequest.GetRequestStream()
            strmPost.Write(bytePostData, 0, strPostData.Length)
            strmPost.Close()

            ' [[ trace
            Trace.WriteLine("Get Log Response")
            ' ]]

            Dim resStream As Stream = CType(resRequest.GetResponse(), HttpWebResponse).GetResponseStream()
            Dim resReader As New StreamReader(resStream, True)
            Dim sResponse As String = resReader.ReadToEnd()

            resStream.Close()
            resReader.Close()

            ' [[ trace
            Trace.WriteLine("Close Connection sResponse = " & sResponse)
            ' ]]

            TopStatusLbl.Text = ""
        Next
        ' [[ trace
        tracer.Flush()
        tracer.Close()
        ' ]]
    End Sub

    Private Shared Function IsInsideFolder(baseDir As String, target As String) As Boolean
        Try
            Dim basePath As String = Path.GetFullPath(baseDir).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) & Path.DirectorySeparatorChar
            Return Path.GetFullPath(target).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Determines what files may need installed or if there is a need to update the program.
    ''' </summary>
    ''' <param name="calledEx">1 = 1st time only prompt for updates but autoexit, 2 = auto download updates, 999 =called but failed to load</param>
    ''' <returns>0 when there is nothing to update, 1 if updates are available, or the number of files to download when called with 2</returns>
    Public Function GetUpdateInfo(calledEx As Long) As Long
        'determine if called from UP or if called/run directly
        If calledEx = 1 Or calledEx = 2 Then
            calledExternal = calledEx
            GetGlobals()
        End If

        Dim statusMessage As String = ""

        ProgressBar1.Value = 1
        UpdatesNeededLbl.Text = "Contacting Belritec Server for available updates.  Please wait..."

        Dim strPostData As String = "Efin=" & connectInfo.efin & "&PWD=" & connectInfo.encPass & "&" 'data sent to the server to get update data
        DetectGaps(comp, Application.StartupPath, strPostData)
        BuildPostData(comp, Application.StartupPath, strPostData)
        ReDim filesToGet(0)
        GetAvailableUpdates(strPostData, filesToGet)

        If UBound(filesToGet) = 0 Then
            Select Case filesToGet(0)
                Case "INVALID"
                    statusMessage = "Invalid login to Belritec Server.  Check Efin and Password."
                    UpdateBtn.Enabled = False
                Case ""
                    statusMessage = "No updates are needed at this time."
                    UpdateBtn.Enabled = False
                Case "NOXMITS"
                    statusMessage = "Electronic Updates are not allowed.  Contact Belritec Support for more information."
                    UpdateBtn.Enabled = False
                Case Else
                    UpdateBtn.Enabled = True
                    UpdatesNeededLbl.Text = "1 update available.  Click Get Updates to update now."
                    GetUpdateInfo = 1
            End Select

            If statusMessage <> "" Then
                UpdatesNeededLbl.Text = statusMessage
                GetUpdateInfo = 0
            End If
        Else
            UpdateBtn.Enabled = True
            UpdatesNeededLbl.Text = (UBound(filesToGet) + 1).ToString & " update available.  Click Get Updates to update now."
            GetUpdateInfo = 1
        End If

        If (calledEx = 2) And (GetUpdateInfo = 1) Then
            UpdateBtn.PerformClick()
            GetUpdateInfo = UBound(filesToGet) + 1
        End If

    End Function

    ''' <summary>
    ''' Sends a Post to the server to determine what files need to be updated or if files are missing or if the program needs to be updated.
    ''' </summary>
    ''' <param name="postData">Contains all the postdata</param>
    ''' <param name="filesToGet">Return data from the server which has all the files to get in the format of rtp_name file_size</param>
    ''' <remarks>
    ''' see also <see cref="GetUpdateInfo"/> for other Globals
    ''' </remarks>

    Private Sub GetAvailableUpdates(postData As String, ByRef filesToGet() As String)
        ' trace
        Static times As Long

        ' [[ try to trace
        Dim fullLogName As String = Application.StartupPath & "\servpack\getupd.txt"
        Using tracer As New TextWriterTraceListener(fullLogName)
            Dim responseData As String = "" 'server repsonse data after sent postdata
            Dim errorStrPos As Long 'character position of "<" from start, to find error messages from the server in responseData

            Dim byteArray() As Byte = Encoding.ASCII.GetBytes(postData)

            Trace.Listeners.Add(tracer)
            ' ]]
            times += 1
            Trace.WriteLine("times here = " & times.ToString)

            Dim request As HttpWebRequest = WebRequest.Create(defaultSite.Trim() & "/" & connectInfo.serverApp.Trim())
            Trace.WriteLine("Building request")
            request.Method = "POST"
            request.ProtocolVersion = HttpVersion.Version10
            request.ContentType = "application/x-www-form-urlencoded"
            request.ContentLength = postData.Length

            Try

                'send data and recieve response from server
                Dim dataStream As Stream = request.GetRequestStream()
                dataStream.Write(byteArray, 0, postData.Length)
                dataStream.Close()

                Trace.WriteLine("Get Response")

                Dim resStream As Stream = CType(request.GetResponse(), HttpWebResponse).GetResponseStream()
                Dim resReader As New StreamReader(resStream, True)
                responseData = resReader.ReadToEnd()

                resStream.Close()
                resReader.Close()

                Trace.WriteLine("Close Connection")

            Catch ex As Exception
                MsgBox("An error occurred trying to connect to the internet.", vbCritical, "Connection Error")
            End Try

            'wants to know error data start char
            errorStrPos = InStr(responseData, "<", CompareMethod.Text)

            If errorStrPos >= responseData.Length Then
                Trace.WriteLine("Files To Get:0")
                Exit Sub '(in case there are no files needed to update then quit again, this should be covered in the prev step, but just in case it's not)
            Else
                responseData = responseData.Substring(errorStrPos)
            End If

            If responseData.Substring(0, 7) = "INVALID" Or
                responseData.Substring(0, 7) = "NOXMITS" Then

                If responseData.Substring(0, 7) = "INVALID" Then
                    Trace.WriteLine("Invalid Login received")
                    Trace.WriteLine("stemp = " & responseData)
                Else
                    Trace.WriteLine("Transmissions disallowed")
                End If
                ReDim filesToGet(1)
                filesToGet(1) = responseData.Substring(0, 7)
            End If
            filesToGet = Split(responseData, ",", , CompareMethod.Text)
        End Using

        Trace.WriteLine("Exiting")
        Trace.Close()
    End Sub

    ''' <summary>
    ''' Adds to postData data for all available rtp files for each component in comp
    ''' </summary>
    ''' <param name="comp">String array of component</param>
    ''' <param name="filePath">application path which is used to determine where the files are (SERVPACK and Archive)</param>
    ''' <param name="postData">Contains all the postdata</param>
    ''' <returns>The post data with the biggest rtp number of each component added.</returns>

    Private Function BuildPostData(comp() As String, ByVal filePath As String, ByRef postData As String) As String
        Dim strPath As String = Application.StartupPath & "\ServPack" 'path to servpack
        Dim FullFileNm As String 'full file name including path of the current rtp file
        Dim bigRTP As Long 'largest rtp file in servpack or archive dir for a componenet
        Dim sep As String 'used to determine if a "&" needs to be added to the end of each element
        Dim X As Long 'looping index in the comp array

        For X = 0 To UBound(comp)
            strPath = Application.StartupPath & "\ServPack"
            bigRTP = 0
            'first see if there any rtp files that apply to the component, if not set the path to the archived files
            If My.Computer.FileSystem.GetFiles(strPath, FileIO.SearchOption.SearchTopLevelOnly, comp(X) & "*.RTP").Count = 0 Then
                strPath = Application.StartupPath & "\ServPack\Archive"
            End If
            'get the biggest rtp number for each component
            For Each FullFileNm In My.Computer.FileSystem.GetFiles(strPath, FileIO.SearchOption.SearchTopLevelOnly, comp(X) & "*.RTP")
                If CDbl(Path.GetFileName(FullFileNm).Substring(4, 5)) > bigRTP Then
                    bigRTP = CLng(Path.GetFileName(FullFileNm).Substring(4, 5))
                End If
            Next
            If X = UBound(comp) Then sep = "" Else sep = "&"
            postData = postData & comp(X) & "=" & bigRTP.ToString.Trim & sep
        Next
        Return postData
    End Function

    ''' <summary>
    ''' Creates a sorted array with rtp names that should exist for each component from existing rtp files in both servpack and archive dirs.  Then looks at the array to see if any numbers are missing.  Number Missing = to a rtp file that does not exists.
    ''' </summary>
    ''' <param name="comp">String array of component</param>
    ''' <param name="filePath">application path which is used to determine where the files are (SERVPACK and Archive)</param>
    ''' <param name="postData">Contains the files that are missing, there is a file to fill the gap</param>
    ''' <returns>-1 when gaps are found, otherwise 0</returns>

    Private Function DetectGaps(comp() As String, filePath As String, ByRef postData As String) As Long
        ' [[ try to trace
        Dim fullLogName As String = filePath.TrimEnd("\") & "\servpack\detectgaps.txt"
        Dim tracer As New TextWriterTraceListener(fullLogName)
        Dim error_Inc As Long

        Try
            Trace.Listeners.Add(tracer)
            Trace.WriteLine("paramater testing")
            If comp.GetUpperBound(0) < 0 Then
                Trace.WriteLine("Invalid parameter 1 = " & comp.GetUpperBound(0).ToString)
                Return 0
            End If
            If filePath = "" Then
                Trace.WriteLine("Invalid parameter 2 = " & filePath)
                Return 0
            End If

            Dim X As Long
            Dim yStr As String
            Dim seqArray() As Long 'array to compare with rtp file numbers for each component
            Dim currentRTP As String 'current rtp found in servpack or archive

            My.Computer.FileSystem.CreateDirectory(filePath.TrimEnd("\") & "\servpack\archive")
            'each Component
            For X = 0 To comp.GetUpperBound(0)
                ' [[ trace
                Trace.WriteLine("X = " & X.ToString)
                ' ]]


                'get all the files from each component that are in servpack
                ' [[ trace
                Trace.WriteLine("add update files to array")
                ReDim seqArray(0)
                Trace.WriteLine("adding patch files to sequence array")
                For Each currentRTP In My.Computer.FileSystem.GetFiles(filePath.TrimEnd("\") & "\servpack", FileIO.SearchOption.SearchTopLevelOnly, comp(X) & "*.RTP")
                    'add the file number to the sequence array

                    ReDim Preserve seqArray(seqArray.GetUpperBound(0) + 1)
                    seqArray(seqArray.GetUpperBound(0)) = CLng(Path.GetFileName(currentRTP).Substring(4, 5))

                Next

                'add to the Sequence Array any archived files
                ' [[ trace
                Trace.WriteLine("checking archive")

                'get all the files from each component that are in archive
                ' [[ trace
                Trace.WriteLine("adding archive files to sequence array")
                For Each currentRTP In My.Computer.FileSystem.GetFiles(filePath.TrimEnd("\") & "\servpack\archive", FileIO.SearchOption.SearchTopLevelOnly, comp(X) & "*.RTP")

                    ReDim Preserve seqArray(seqArray.GetUpperBound(0) + 1)
                    seqArray(seqArray.GetUpperBound(0)) = CLng(Path.GetFileName(currentRTP).Substring(4, 5))

                Next

                'sort and look for Error Gaps
                If seqArray.GetUpperBound(0) >= 0 Then
                    ' [[ trace
                    Trace.WriteLine("sorting sequence array")
                    Array.Sort(seqArray)

                    Trace.WriteLine("perform gap test")
                    If seqArray.GetUpperBound(0) = 0 Then

                        If seqArray(0) > 1 Then
                            Trace.WriteLine("Gap found Ubound = 0")
                            error_Inc = -1
                            For Y As Long = 1 To seqArray(0) - 1
                                yStr = Y.ToString.Trim.PadLeft(5, "0")
                                postData = postData & "XX=" & comp(X) & "9" & yStr & ".RTP&"
                            Next
                        End If

                    Else

                        Dim arraybIndex As Long = 0
                        Dim gapTest As Long

                        For Y As Long = 0 To UBound(seqArray) - 1

                            If arraybIndex = 0 Then
                                If seqArray(0) > 1 Then
                                    'this will pick up a gap at the beginning of the list before it got squashed.
                                    gapTest = seqArray(0) - 1 'removes the -1
                                Else
                                    gapTest = seqArray(arraybIndex + 1) - seqArray(arraybIndex) - 1 'removes the -1
                                End If
                            Else
                                gapTest = seqArray(arraybIndex + 1) - seqArray(arraybIndex) - 1 'removes the -1
                            End If

                            If gapTest > 0 Then 'ok we have a gap
                                ' [[ trace
                                Trace.WriteLine("gap found")
                                error_Inc = -1
                                For Y2 As Long = 1 To gapTest
                                    If arraybIndex = 0 And seqArray(0) > 1 Then
                                        yStr = Y2.ToString.Trim.PadLeft(5, "0")
                                    Else
                                        yStr = (seqArray(arraybIndex) + Y2).ToString.Trim.PadLeft(5, "0")
                                    End If
                                    postData = postData & "XX=" & comp(X) & "9" & yStr & ".RTP&"
                                Next

                            End If
                            arraybIndex += 1

                        Next

                    End If
                End If

            Next

            ' [[ trace
            Trace.WriteLine("exit")
            Trace.WriteLine("")
            Trace.Listeners.Remove(tracer)
            Trace.Close()

            DetectGaps = error_Inc
        Finally
            tracer?.Dispose()
        End Try
    End Function

    ' event add
    ''' <summary>
    ''' load event of unvptchm.vb
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub UnvPtchM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        GetGlobals()
    End Sub

    ''' <summary>
    ''' shown event of unvptchm.vb
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub UnvPtchM_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If My.Computer.FileSystem.GetFiles(Application.StartupPath & "\servpack", FileIO.SearchOption.SearchTopLevelOnly, "*.RTP").Count <> 0 Then
            UpdatesNeededLbl.Text = "Unisntalled updates found.  Click Install below."
            InstallBtn.Visible = True
            Exit Sub
        End If
        GetUpdateInfo(0)
    End Sub

    ''' <summary>
    ''' install button action
    ''' </summary>

    Private Sub InstallBtn_Click(sender As Object, e As EventArgs) Handles InstallBtn.Click
        InstallBtn.Enabled = False
        PatchFiles()
        InstallBtn.Visible = False
        GetUpdateInfo(0)
    End Sub

End Class
