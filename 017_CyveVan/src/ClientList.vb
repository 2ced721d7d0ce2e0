''' <summary>
''' Three client record classes hold the same name, id, encrypted SSN and email text. Each builds a
''' lowercase search key from that text. The tree variant also keeps folder paths, its TreeNode,
''' tree level and index, so one object can stand behind a node in a tree view. Because the keys are
''' lowercased, matching against them ignores case only if the query is lowercased too.
''' </summary>
Public Class ClientTreeList
    Public Property ClientName As String = ""
    Public Property ClientId As String = ""
    Public Property ClientFolderPath As String
    Public Property ClientFolderFile As String
    Public Property ClientEncryptSSN() As String
    Public Property ClientEmail() As String
    Public Property ClientTypeReturn As ClientTypeReturn
    Public Property ListType As ClientTreeListType
    Public Property ClientNode As TreeNode
    Public Property RealFullPath As String = ""
    Public Property TreeLevel As Integer
    Public Property IsInClientFolder As Boolean = False
    Public Property Index As Integer

    Public Function ToSearchString() As String
        ' The backing fields give the same values as the properties, and any field left Nothing
        ' becomes empty text. The parts have no separator, so a term can match across two fields:
        ' name "ab" plus id "cd" gives "abcd", which contains "bc".
        Return $"{_ClientName}{_ClientId}{_ClientFolderPath}{_ClientFolderFile}{_ClientEncryptSSN}{_ClientEmail}".ToLower
    End Function

End Class
Public Class ClientList
    Public Property ClientName As String
    Public Property ClientId As String
    Public Property ClientEncryptSSN() As String = ""
    Public Property ClientEmail() As String = ""
    Public Property ClientTypeReturn As ClientTypeReturn

    Public Function ToSearchString() As String
        Return $"{_ClientName}{_ClientId}{_ClientEncryptSSN}{_ClientEmail}".ToLower
    End Function

End Class
Public Class Client
    Public Property ClientName As String
    Public Property ClientId As String
    Public Property IDNum As Long
    Public Property ClientEncryptSSN() As String = ""
    Public Property ClientEmail() As String = ""
    Public Property ClientTypeReturn As ClientTypeReturn
    Public Property ClientNodeName As String

    ''' <summary>The kind of entry in the client drawer.</summary>
    Public Enum ClientType
        Client = 0
    End Enum

    Public Function ToSearchString() As String
        Return $"{_ClientName}{_ClientId}{_ClientEncryptSSN}{_ClientEmail}".ToLower
    End Function

End Class
