''' <summary>
''' Describes one file or directory entry tied to a client, along with its build and client
''' directories. ToSearchString joins the full path, file name and client name into one lowercase
''' string, so a query can hit the path or the client.
''' </summary>
Public Class DirectoryStructure
    Public Property FullName As String
    Public Property FileType As FileType
    Public Property FileName As String
    Public Property FileExt As String
    Public Property DirName As String
    Public Property ClientName As String
    Public Property ClientNameSearch As String
    Public Property encSSN As String
    Public Property IDNum As Long
    Public Property BuildDirectory As String
    Public Property ClientDirectory As String

    Public Function ToSearchString() As String
        Return $"{FullName}{FileName}{ClientName}".ToLower
    End Function
End Class
