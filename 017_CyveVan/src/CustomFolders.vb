' Adds custom subfolders to every client directory on a background thread, driven by a config file
' whose lines name folders relative to a root tag. Each config line containing the tag becomes a
' path: the tag is replaced with a client folder and "<CURYEAR>" with TAXYEAR, and the folder is
' created if it is missing. SelectedDDM picks the variant. The CAMS variant reads its config from
' extPath and works in each client's "\documents" folder under the digit folders of DataPath. The
' other variant reads its config from DataPath and walks CLIENTS\0 through CLIENTS\Z. Progress,
' completion and errors all go through the shared oCallback to ShowProgress, which posts to the
' main form's sync context.
Imports System.IO

Public Class CustomFolders
    Property DataPath As String = ""
    Property Year As String = ""

    Public Const FolderConfigFile As String = "DDMFLDRS.CFG"
    Public Const TAG_DDMROOTCLIENTNAMEDDM As String = "DDMROOTCLIENTNAMEDDM\"
    Public Const TAG_CURYEAR As String = "<CURYEAR>"
    Public Const DIR_LETTERS As String = "0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZ"
    Public Const DIR_LETTERS_WC As String = "0123456789"
    Public Const ADD_DOCUMENTS As String = "\documents"
    Property BasePath As String = "CLIENTS\"
    ''' <summary>
    ''' Each background worker overwrites this before it calls ReadFolderFile.
    ''' </summary>
    Property FolderConfigFileFullName As String = "\"

    Public Delegate Sub ShowProgressDelegate(ByVal Text As String, ByVal bUpdateList As Boolean)

    ''' <summary>
    ''' This is shared, so the last instance that calls BuildAllDirectory owns it. It is assigned
    ''' before Start so the worker never finds it Nothing.
    ''' </summary>
    Public Shared oCallback As ShowProgressDelegate

    ''' <summary>
    ''' When bUpdateList is True, the list refresh is posted as "update" and the message box opens
    ''' on the calling worker thread. Otherwise only the text is posted.
    ''' </summary>
    Public Shared Sub ShowProgress(ByVal Text As String, ByVal bUpdateList As Boolean)
        If bUpdateList Then
            ApplicationState.FrmMain.MySyncContext.Post(New Threading.SendOrPostCallback(AddressOf ApplicationState.FrmMain.UpdateFromThread), "update")
            MsgBox(Text, MsgBoxStyle.Information)
        Else
            ApplicationState.FrmMain.MySyncContext.Post(New Threading.SendOrPostCallback(AddressOf ApplicationState.FrmMain.UpdateFromThread), Text)
        End If
    End Sub

    Public Sub BuildAllDirectory(datapath As String)
        Me.DataPath = datapath
        Dim oThread As Threading.Thread
        If ApplicationState.SelectedDDM = ApplicationState.DDM_TYPE.CAMS_DDM Then
            ' Start returns at once, so BuildAllDirectory returns before any folder exists.
            oThread = New Threading.Thread(New Threading.ThreadStart(Sub() RunWithErrorReport(AddressOf Me.BuildAllDirectoryBackgroundWC)))
            oCallback = New ShowProgressDelegate(AddressOf ShowProgress)
            oThread.Start()
        Else
            oThread = New Threading.Thread(New Threading.ThreadStart(Sub() RunWithErrorReport(AddressOf Me.BuildAllDirectoryBackground)))
            oCallback = New ShowProgressDelegate(AddressOf ShowProgress)
            oThread.Start()
        End If
    End Sub
    ''' <summary>
    ''' Any exception ends the whole run, so the remaining letter folders are skipped. The message
    ''' is then reported with bUpdateList True.
    ''' </summary>
    Private Sub RunWithErrorReport(work As Action)
        Try
            work()
        Catch ex As Exception
            oCallback.Invoke("Your custom folders could not be added: " + ex.Message, True)
        End Try
    End Sub
    ''' <summary>
    ''' A missing config file throws here, and RunWithErrorReport reports it.
    ''' </summary>
    Private Function ReadFolderFile() As List(Of String)
        Dim FolderList As New List(Of String)
        For Each line In File.ReadLines(Me.FolderConfigFileFullName)
            FolderList.Add(line)
        Next
        Return FolderList
    End Function
    Private Sub BuildAllDirectoryBackground()
        ' TrimEnd leaves exactly one separator, e.g. DataPath "C:\Data\" gives
        ' "C:\Data\DDMFLDRS.CFG".
        FolderConfigFileFullName = Me.DataPath.TrimEnd("\") + "\" + FolderConfigFile

        Dim cfgFolderList As List(Of String) = ReadFolderFile()

        Dim dirLetters As Char() = DIR_LETTERS.ToCharArray()

        Year = ApplicationState.TAXYEAR

        For Each dirLetter As String In dirLetters
            ' Nothing converts to False, so this only posts the text.
            oCallback.Invoke("Customizing folder: " + dirLetter, Nothing)
            ' For example, "C:\Data" and "A" give "C:\Data\CLIENTS\A".
            Dim folderString As String = DataPath.TrimEnd("\") + "\" + BasePath + dirLetter
            If IO.Directory.Exists(folderString) = True Then
                For Each dir As String In IO.Directory.GetDirectories(folderString)
                    For Each line As String In cfgFolderList
                        Dim targetDir As String = dir.TrimEnd("\") + "\"
                        ' Lines without the tag, such as blank lines, are ignored.
                        If line.Contains(TAG_DDMROOTCLIENTNAMEDDM) Then
                            ' For example, line "DDMROOTCLIENTNAMEDDM\Tax" with dir
                            ' "C:\Data\CLIENTS\A\C001" gives "C:\Data\CLIENTS\A\C001\Tax".
                            Dim targetDirString As String = line.Replace(TAG_DDMROOTCLIENTNAMEDDM, targetDir)
                            targetDirString = targetDirString.Replace(TAG_CURYEAR, Me.Year.ToString())
                            If IO.Directory.Exists(targetDirString) = False Then
                                ' CreateDirectory also creates any missing parent folders.
                                IO.Directory.CreateDirectory(targetDirString)
                            End If
                        End If
                    Next
                Next
            End If
        Next

        oCallback.Invoke("Your custom folders have been added to the clients in the DDM.", True)
    End Sub
    Private Sub BuildAllDirectoryBackgroundWC()
        ' The config file comes from extPath here, not from DataPath.
        FolderConfigFileFullName = ApplicationState.FrmMain.extPath.TrimEnd("\") + "\" + FolderConfigFile

        Dim cfgFolderList As List(Of String) = ReadFolderFile()

        Dim dirLetters As Char() = DIR_LETTERS_WC.ToCharArray()

        Year = ApplicationState.TAXYEAR

        For Each dirLetter As String In dirLetters
            oCallback.Invoke("Customizing folder: " + dirLetter, Nothing)
            ' BasePath is not used, and only the digit folders are visited.
            Dim folderString As String = DataPath.TrimEnd("\") + "\" + dirLetter
            If IO.Directory.Exists(folderString) = False Then Continue For
            For Each dir As String In IO.Directory.GetDirectories(folderString)
                ' The tag maps to each client's documents folder, e.g. "...\C001\documents\".
                Dim targetDocDir As String = dir + ADD_DOCUMENTS
                For Each line As String In cfgFolderList
                    Dim targetDir As String = targetDocDir.TrimEnd("\") + "\"
                    If line.Contains(TAG_DDMROOTCLIENTNAMEDDM) Then
                        Dim targetDirString As String = line.Replace(TAG_DDMROOTCLIENTNAMEDDM, targetDir)
                        targetDirString = targetDirString.Replace(TAG_CURYEAR, Me.Year.ToString())
                        If IO.Directory.Exists(targetDirString) = False Then
                            IO.Directory.CreateDirectory(targetDirString)
                        End If
                    End If
                Next
            Next
        Next

        ' This is reached only if no exception occurred, and True also shows the message box.
        oCallback.Invoke("Your custom folders have been added to the clients in the DDM.", True)
    End Sub
End Class
