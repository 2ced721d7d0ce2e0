''' <summary>
''' Holds one file's name and a status text; UploadData collects these as upload exceptions.
''' </summary>
Public Class FileExceptionList
    Public Property FileIStatus As String
    Public Property FileName As String
    Public Sub New()
    End Sub
    Public Sub New(ByVal FileName As String, ByVal FileStatus As String)
        Me.FileIStatus = FileStatus
        Me.FileName = FileName
    End Sub
End Class
