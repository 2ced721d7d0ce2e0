' Keeps per-client DorteMex jobs on disk and on the form. The shared properties hold paths,
' account and preparer values that every instance of the form sees. LoadSavedJob reads a saved job
' from dbfPath\DorteMex and sets the file list, job-type controls and e-mail box from it.
' SaveTheJob turns those controls back into a GWJobToSend with a type code from 0 to 4, and
' AddJobtoListview maps that code to a label and a second number in list-view subitems. The
' list-view handlers give state image 2 to items whose ready subitem is not "True", and
' GetClientFolderFromPath derives a client name from a document path in either of two layouts.
Imports System.ComponentModel
Imports System.IO
Imports Ionic.Zip
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports DorteMex.CLIENTDATALib
Imports DorteMex.GCCCustomManagerClient
Imports System.ServiceModel
Imports System.Drawing.Printing


Partial Public Class DortemexStatus
    Inherits System.Windows.Forms.Form

    Dim handleChange As Boolean
    Dim edited As Boolean
    Dim saveNow As Boolean

    ''' <summary>
    ''' These properties are Shared, so a value set through one form instance is read by all of
    ''' them.
    ''' </summary>
    Public Shared Property extPath As String
        Get
            Return pExtPath
        End Get
        Set(value As String)
            pExtPath = value
        End Set
    End Property

    Public Shared Property extDataPath As String
        Get
            Return pExtDataPath
        End Get
        Set(value As String)
            pExtDataPath = value
        End Set
    End Property

    Public Shared Property intOrExt As Boolean
        Get
            Return pIntOrExt
        End Get
        Set(value As Boolean)
            pIntOrExt = value
        End Set
    End Property

    Public Shared Property dataPath As String
        Get
            Return pdataPath
        End Get
        Set(value As String)
            pdataPath = value
        End Set
    End Property

    Public Shared Property preparerName As String
        Get
            Return pPreparerName
        End Get
        Set(value As String)
            pPreparerName = value
        End Set
    End Property

    Public Shared Property dbfPath As String
        Get
            Return pdbfPath
        End Get
        Set(value As String)
            pdbfPath = value
        End Set
    End Property

    Public Shared Property acctNum As String
        Get
            Return pacctNum
        End Get
        Set(value As String)
            pacctNum = value
        End Set
    End Property

    Public Shared Property BBSPass As String
        Get
            Return pBBSPass
        End Get
        Set(value As String)
            pBBSPass = value
        End Set
    End Property

    Public Sub New()

        ' This call is designed by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        exeDir = Application.StartupPath
        EZTwain.SetVendorKey("YOUR_VENDOR_NAME", 0)
    End Sub

    ''' <summary>
    ''' GetDMPath gets the decrypted SSN and a four-space string, and thePath takes whatever
    ''' prepender holds afterwards. If GetDMPath throws, a message box is shown and thePath stays
    ''' empty.
    ''' </summary>
    Private Function GetExternalPath(ByVal encSSN As String) As String

        Dim theSSN As String = GWDownload.decryptSSN(encSSN)
        Dim thePath As String = ""
        Try

            Dim prepender As String = "    "
            Dim rval As Integer = GetDMPath(theSSN, prepender)
            thePath = prepender
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Path Error")

        End Try
        ' A path starting with a backslash names no drive, so the drive of exeDir is put in front:
        ' "\Data\X" with exeDir "C:\Apps" becomes "C:\Data\X".
        If thePath.StartsWith("\") Then
            thePath = exeDir.Substring(0, 2) + thePath
        End If
        Return thePath

    End Function

    ''' <summary>
    ''' DrawDefault lets the control paint as usual; owner drawing is only used to adjust state
    ''' images.
    ''' </summary>
    Private Sub SavedJobsLVW_DrawColumnHeader(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs)
        e.DrawDefault = True
    End Sub

    Private Sub SavedJobsLVW_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs)
        e.DrawDefault = True
        ' Subitem 2 holds readyToSend as text, as written by AddJobtoListview; Boolean.ToString
        ' gives "True", and anything else counts as not ready.
        If Not e.Item.SubItems(2).Text = "True" Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    Private Sub SavedJobsLVW_ItemChecked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs)
        If Not e.Item.SubItems(2).Text = "True" Then
            e.Item.StateImageIndex = 2
        End If
    End Sub

    Private Sub LoadSavedJob(wci As WhichClientCMBItem)
        ' Saved jobs live in dbfPath\DorteMex with file names that start with the client's encSSN;
        ' only the first match is loaded.
        Dim savedJobDirectory As String = dbfPath.TrimEnd("\") + "\DorteMex"
        ' The pattern encSSN + "*" matches any top-level file whose name begins with the encrypted
        ' SSN. The folder is listed again below, and the first match is taken.
        If My.Computer.FileSystem.GetFiles(savedJobDirectory, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN + "*").Count > 0 Then
            ClearJobScreen(True)

            Dim savedJobFilename As String = My.Computer.FileSystem.GetFiles(savedJobDirectory, FileIO.SearchOption.SearchTopLevelOnly, wci.encSSN + "*")(0)

            Dim sJob As New GWJobToSend(Path.GetFileName(savedJobFilename))
            FilestosubmitLBX.Items.Clear()
            ' The file is reopened under the name sJob.toFilename() produces, not under
            ' savedJobFilename itself.
            Dim objReader As StreamReader = My.Computer.FileSystem.OpenTextFileReader(dbfPath.TrimEnd("\") + "\DorteMex\" + sJob.toFilename())
            ' Each line of the file becomes one entry in FilestosubmitLBX.
            Do While objReader.EndOfStream = False
                FilestosubmitLBX.Items.Add(objReader.ReadLine)
            Loop
            objReader.Close()
            ' Codes match SaveTheJob: populate adds 2 and trades adds 1, so "3" sets both. "4"
            ' only checks OrgLiteRDO and leaves the other two controls as they were; any other
            ' value changes nothing.
            Select Case sJob.jobType
                Case "0"
                    PopulateRDO.Checked = False
                    TradesCHK.Checked = False
                Case "1"
                    PopulateRDO.Checked = False
                    TradesCHK.Checked = True
                Case "2"
                    PopulateRDO.Checked = True
                    TradesCHK.Checked = False
                Case "3"
                    PopulateRDO.Checked = True
                    TradesCHK.Checked = True
                Case "4"
                    OrgLiteRDO.Checked = True
                Case Else

            End Select
            EmailTXT.Text = sJob.emailAddress

            ' A job marked ready goes through SaveTheJob with isReady True, which also copies the
            ' e-mail box into My.Settings.
            If sJob.readyToSend Then
                SaveTheJob(True)
            End If
        Else
            ' With no saved file, the screen is cleared and the e-mail box falls back to the
            ' stored setting.
            ClearJobScreen(False)
            EmailTXT.Text = My.Settings.emailAddress
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing, after a message box, when no client is selected.
    ''' </summary>
    Private Function SaveTheJob(ByVal isReady As Boolean) As GWJobToSend
        If IsNothing(WhichClientCMB.SelectedItem) Then
            MsgBox("You must select a client to build a job for before saving.", MsgBoxStyle.Critical, "No Client Selected")
            Exit Function
        End If
        Dim wci As WhichClientCMBItem = WhichClientCMB.SelectedItem
        Dim savedJob As GWJobToSend
        Dim jobType As Long

        ' OrgLiteRDO wins over the other controls and gives 4. Otherwise populate adds 2 and
        ' trades adds 1, e.g. populate without trades gives 2.
        If OrgLiteRDO.Checked = True Then
            jobType = 4
        ElseIf PopulateRDO.Checked Then
            If TradesCHK.Checked Then
                jobType = 3
            Else
                jobType = 2
            End If
        Else
            If TradesCHK.Checked Then
                jobType = 1
            Else
                jobType = 0
            End If
        End If

        Dim emailAddy As String = ""
        emailAddy = EmailTXT.Text
        My.Settings.emailAddress = EmailTXT.Text
        My.Settings.sendEmail = True
        ' The short date of the current culture with slashes replaced by dashes, so m/d/yyyy
        ' becomes m-d-yyyy.
        Dim currDate As String = Date.Today.ToString("d")
        currDate = currDate.Replace("/", "-")
        Dim newJob As New GWJobToSend()
        newJob.encSSN = wci.encSSN
        newJob.jobType = jobType.ToString()
        newJob.emailAddress = emailAddy
        newJob.userName = Environment.UserName
        newJob.PageReorder = Not NotReorderCHK.Checked
        If Not IsNothing(savedJob) Then
            newJob.createdDate = savedJob.createdDate
            newJob.readyToSend = savedJob.readyToSend
        Else
            newJob.createdDate = currDate
            newJob.readyToSend = False
        End If
        ' isReady replaces whatever readyToSend was given just above.
        newJob.readyToSend = isReady
        Return newJob

    End Function

    ''' <summary>
    ''' Item layout: the item text is empty, then name, ready flag (index 2, read by the draw
    ''' handlers), type label, created date, user, type number and full file path; Name holds
    ''' encSSN.
    ''' </summary>
    Private Sub AddJobtoListview(savedJob As GWJobToSend)
        Dim gwj As GWJobToSend = savedJob
        Dim jTypeI As Long = 0
        Dim jType As String = ""
        Dim jTnum As String = ""
        Dim newClient As New ListViewItem
        newClient.SubItems.Add(getNameFromSSN(gwj.encSSN))
        newClient.Name = gwj.encSSN
        newClient.SubItems.Add(gwj.readyToSend.ToString) '2
        ' Val turns an empty or non-numeric jobType into 0, giving ORGANIZE. The second number
        ' follows the codes 0 to 4 as 1, 2, 2, 3, 0.
        Select Case Val(gwj.jobType)
            Case 0
                jType = "ORGANIZE"
                jTnum = "1"
            Case 1
                jType = "ORGANIZE_TRADES"
                jTnum = "2"
            Case 2
                jType = "POPULATE"
                jTnum = "2"
            Case 3
                jType = "POPULATE_TRADES"
                jTnum = "3"
            Case 4
                jType = "ORGANIZE_LITE"
                jTnum = "0"
            Case Else

        End Select
        newClient.SubItems.Add(jType)
        newClient.SubItems.Add(gwj.createdDate)
        newClient.SubItems.Add(gwj.userName)
        newClient.SubItems.Add(jTnum)
        newClient.SubItems.Add(dbfPath.TrimEnd("\") + "\DorteMex\" + gwj.toFilename())
        If Not gwj.readyToSend Then
            newClient.StateImageIndex = 2
        End If
    End Sub


    ''' <summary>
    ''' Paths containing "CLIENTS\" (any case) use the new layout; all others use the legacy one.
    ''' Any failure while cutting the path returns "No Name Found".
    ''' </summary>
    Public Function GetClientFolderFromPath(pPath As String) As String
        Dim retName As String
        Dim retFolder As String
        Dim docCLIENTS As String
        docCLIENTS = "CLIENTS\"

        If Not pPath.ToUpper.Contains(docCLIENTS) Then 'legacy path
            Try

                ' If "\DOCUMENTS\DORTEMEX" is absent, IndexOf gives -1, Substring throws, and the
                ' Catch returns "No Name Found". The last folder before it is taken as the
                ' encrypted SSN.
                pPath = pPath.ToUpper.Substring(0, pPath.ToUpper.IndexOf("\DOCUMENTS\DORTEMEX"))
                Dim ssn As String = pPath.Substring(pPath.LastIndexOf("\") + 1)
                retFolder = getNameFromSSN(ssn)
                ' An SSN with no known name returns "No Name For " followed by the decrypted SSN.
                If retFolder = "No Name Found" Then
                    retFolder = "No Name For " + GWDownload.decryptSSN(ssn)
                End If
            Catch
                Return "No Name Found"
            End Try
        Else
            'new path
            Try
                ' Skips "CLIENTS\" plus two more characters, then takes the text up to the next
                ' backslash: "D:\CLIENTS\S\Smith\f.pdf" gives "Smith". The search is
                ' case-insensitive but the result keeps its case. With no later backslash, IndexOf
                ' gives -1 and Substring throws.
                pPath = pPath.Substring(pPath.ToUpper.LastIndexOf(docCLIENTS) + (docCLIENTS.Length + 2))
                retFolder = pPath.Substring(0, pPath.IndexOf("\"))
            Catch
                Return "No Name Found"
            End Try
        End If
        retName = retFolder

        If Not IsNothing(retFolder) Then
            Return retName
        End If
        Return "No Name Found"
    End Function
End Class
