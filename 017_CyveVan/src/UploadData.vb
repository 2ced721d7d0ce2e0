''' <summary>
''' Collects the outcome of an upload for display: the constructor records a success message, the
''' first uploaded file name, the server location and a numeric result, AddFile appends further
''' names and AddException stores name-status pairs as FileExceptionList entries. AddXMLData must
''' run before the space and domain properties are read, since they derive from the strings it
''' stores. FreeSpace and TotalSpace parse a megabyte count with Val and switch to gigabytes above
''' 1024, so 2048 gives 2GB, 1536 gives 1.5GB and 1024 stays 1024MB. PercentAvailable is 100 times
''' free over total, so 50 of 200 gives 25.
''' </summary>
Public Class UploadData
    Private successOrNot As String
    Private fileName As New ArrayList
    Private FileList As New ArrayList
    Private serverLocation As String
    Private spaceRemaining As String
    Private spaceTotal As String
    Private domainName As String
    Private resultStatus As Long
    Public Sub New(ByVal SuccessMessage As String, ByVal FileUploadedName As String, ByVal locationOnServer As String, ByVal lResult As Long)
        successOrNot = SuccessMessage
        fileName.Add(FileUploadedName)
        serverLocation = locationOnServer
        resultStatus = lResult
    End Sub
    Public Sub AddXMLData(ByVal freeSpace As String, ByVal totalSpace As String, ByVal UsersDomain As String)
        spaceRemaining = freeSpace
        spaceTotal = totalSpace
        domainName = UsersDomain
    End Sub
    Public Sub AddFile(ByVal fname As String, Optional ByRef FileStatus As String = "")
        fileName.Add(fname)
    End Sub
    Public Sub AddException(ByVal FileName As String, ByVal FileStatus As String)
        FileList.Add(New FileExceptionList(FileName, FileStatus))
    End Sub
    Public ReadOnly Property Status() As String
        Get
            Return CStr(resultStatus)
        End Get

    End Property
    Public ReadOnly Property Success() As String
        Get
            Return successOrNot
        End Get
    End Property
    Public ReadOnly Property FilesUploaded() As IList
        Get
            Return fileName
        End Get
    End Property
    Public ReadOnly Property FilesExceptionList As IList
        Get
            Return FileList
        End Get
    End Property
    Public ReadOnly Property UploadedTo() As String
        Get
            Return serverLocation
        End Get
    End Property
    Public ReadOnly Property FreeSpace() As String
        Get
            Dim freesize As Double
            Dim result As String
            freesize = Val(spaceRemaining)
            If freesize / 1024 > 1 Then
                result = Math.Round(freesize / 1024, 2).ToString & "GB"
            Else
                result = spaceRemaining & "MB"
            End If
            Return result
        End Get
    End Property
    Public ReadOnly Property PercentAvailable() As Long
        Get
            Return 100 * Val(spaceRemaining) / Val(spaceTotal)
        End Get
    End Property
    Public ReadOnly Property TotalSpace() As String
        Get
            Dim freesize As Double
            Dim result As String
            freesize = Val(spaceTotal)
            If freesize / 1024 > 1 Then
                result = Math.Round(freesize / 1024, 2).ToString & "GB"
            Else
                result = spaceTotal & "MB"
            End If
            Return result
        End Get
    End Property
    Public ReadOnly Property Domain() As String
        Get
            Return domainName
        End Get
    End Property
End Class
