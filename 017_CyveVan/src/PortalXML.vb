' Wraps a service reply rooted at ServiceInfo and exposes its values through read-only properties.
' The constructor parses the text once, and LoadXml throws on malformed input. Each property then
' runs a fixed XPath query on every access. A missing single value gives "" or a negative number.
' The list properties give Nothing when the attribute is missing and otherwise an array in
' document order. Option Compare Text makes string comparisons such as the "True" test ignore
' case.
Option Compare Text
Imports CyveVan.ImportExportTag
Imports System.Xml

Public Class PortalXML
    ' Tag Doc
    Private xdoc As XmlDocument


    Public Sub New(ByVal xmlInput As String)
        xdoc = New XmlDocument
        xdoc.LoadXml(xmlInput)
    End Sub

    ''' <summary>
    ''' When the node is absent the Boolean False is converted to the string "False".
    ''' </summary>
    Public ReadOnly Property CreateClient() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/CreateClient/Return") Is Nothing Then
                Return False
            Else
                Return xdoc.SelectSingleNode("/ServiceInfo/CreateClient/Return").InnerText
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns 1 when PassFail equals "True" in any case, -1 for any other value, and -3 when the
    ''' attribute is missing.
    ''' </summary>
    Public ReadOnly Property AuthenPassed() As Long
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/Authorization/Login/@PassFail") Is Nothing Then
                Return -3
            End If
            If xdoc.SelectSingleNode("/ServiceInfo/Authorization/Login/@PassFail").Value = "True" Then
                Return 1
            Else
                Return -1
            End If

        End Get
    End Property

    Public ReadOnly Property Status() As String
        Get
            ' An XPath ending in @Status selects the attribute node itself, so .Value is the
            ' attribute text.
            If xdoc.SelectSingleNode("/ServiceInfo/Authorization/Status/@Status") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/Authorization/Status/@Status").Value
        End Get
    End Property

    Public ReadOnly Property DomainName() As String
        Get
            ' Absent nodes give "" here and in the other string properties, so callers cannot tell
            ' a missing value from an empty one.
            If xdoc.SelectSingleNode("/ServiceInfo/DomainName/Domain/@Name") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/DomainName/Domain/@Name").Value
        End Get
    End Property

    Public ReadOnly Property StorageLocation() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/StorageLocation/Storage/@Name") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/StorageLocation/Storage/@Name").Value
        End Get
    End Property

    Public ReadOnly Property S3Bucket() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/S3Bucket/Bucket/@Name") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/S3Bucket/Bucket/@Name").Value
        End Get
    End Property

    Public ReadOnly Property S3TempCredentials() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/S3TempCredentials/Credentials/@Name") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/S3TempCredentials/Credentials/@Name").Value
        End Get
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/ErrorMessage/Message/@Name") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/ErrorMessage/Message/@Name").Value
        End Get
    End Property

    Public ReadOnly Property PortalSize() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalSize/@Total") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalSize/@Total").Value
        End Get
    End Property

    Public ReadOnly Property PortalUsed() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalUsed/@Used") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalUsed/@Used").Value
        End Get
    End Property

    Public ReadOnly Property PortalRemaining() As Long
        Get
            ' Val reads the leading number and stops at the first other character, so "512MB"
            ' gives 512 and "abc" gives 0. This keeps 0 apart from the -1 used for a missing
            ' attribute.
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalRemaining/@Remaining") Is Nothing Then
                Return -1
            End If
            Return Val(xdoc.SelectSingleNode("/ServiceInfo/PortalData/PortalRemaining/@Remaining").Value)
        End Get
    End Property

    Public ReadOnly Property MaxFileSize() As Long
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/PortalData/MaxFileSize/@MaxFileSize") Is Nothing Then
                Return -1
            End If
            ' The attribute is scaled by 1024, so "2048" gives 2,097,152; -1 still means absent.
            Return 1024 * Val(xdoc.SelectSingleNode("/ServiceInfo/PortalData/MaxFileSize/@MaxFileSize").Value)
        End Get
    End Property

    Public ReadOnly Property ClientListPath() As String
        Get
            ' The path is an attribute of the ClientList element itself, not of its Client
            ' children.
            If xdoc.SelectSingleNode("/ServiceInfo/ClientList/@Path") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/ClientList/@Path").Value
        End Get
    End Property

    Public ReadOnly Property ClientList() As String()
        Get
            ' The empty array has upper bound -1, so the first ReDim creates index 0 and each
            ' later node adds one slot.
            Dim result() As String = {}
            ' This query finds the Folder attribute on any Client, so Nothing here means no Client
            ' has one.
            If xdoc.SelectSingleNode("/ServiceInfo/ClientList/Client/@Folder") Is Nothing Then
                Return Nothing
            End If
            For Each listNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/ClientList/Client")
                ReDim Preserve result(0 To result.GetUpperBound(0) + 1)
                If listNode.SelectSingleNode("@Folder") Is Nothing Then
                    ' One Client without Folder discards everything collected so far; with three
                    ' clients and the second lacking it, the result is Nothing.
                    Return Nothing
                End If
                result(result.GetUpperBound(0)) = listNode.SelectSingleNode("@Folder").Value
            Next

            Return result
        End Get
    End Property

    Public ReadOnly Property FolderList() As String()
        Get
            Dim result() As String = {}
            ' Follows the ClientList pattern over UploadFolder elements and their Path attribute.
            If xdoc.SelectSingleNode("/ServiceInfo/UploadFolders/UploadFolder/@Path") Is Nothing Then
                Return Nothing
            End If
            For Each listNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/UploadFolders/UploadFolder")
                ReDim Preserve result(0 To result.GetUpperBound(0) + 1)
                If listNode.SelectSingleNode("@Path") Is Nothing Then
                    Return Nothing
                End If
                result(result.GetUpperBound(0)) = listNode.SelectSingleNode("@Path").Value
            Next

            Return result
        End Get
    End Property

    Public ReadOnly Property S3PublicPath() As String
        Get
            ' The public, private and client S3 paths each read one Path attribute and give ""
            ' when it is missing.
            If xdoc.SelectSingleNode("/ServiceInfo/S3PublicPath/S3PublicFolder/@Path") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/S3PublicPath/S3PublicFolder/@Path").Value
        End Get
    End Property

    Public ReadOnly Property S3PrivatePath() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/S3PrivatePath/S3PrivateFolder/@Path") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/S3PrivatePath/S3PrivateFolder/@Path").Value
        End Get
    End Property

    Public ReadOnly Property S3ClientPath() As String
        Get
            If xdoc.SelectSingleNode("/ServiceInfo/S3ClientPath/S3ClientFolder/@Path") Is Nothing Then
                Return ""
            End If
            Return xdoc.SelectSingleNode("/ServiceInfo/S3ClientPath/S3ClientFolder/@Path").Value
        End Get
    End Property

    Public ReadOnly Property ExcludedExtensions() As String()
        Get
            Dim result() As String = {}
            ' Collects the Extension attribute of each Type; one Type without it makes the whole
            ' list Nothing.
            If xdoc.SelectSingleNode("/ServiceInfo/NotAllowedExts/Type/@Extension") Is Nothing Then
                Return Nothing
            End If
            For Each listNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/NotAllowedExts/Type")
                ReDim Preserve result(0 To result.GetUpperBound(0) + 1)
                If listNode.SelectSingleNode("@Extension") Is Nothing Then
                    Return Nothing
                End If
                result(result.GetUpperBound(0)) = listNode.SelectSingleNode("@Extension").Value
            Next

            Return result
        End Get
    End Property

    Public ReadOnly Property PublicFolderList() As String()
        Get
            Dim result() As String = {}
            ' Reads the Path of each PublicFolders Folder, all or nothing like the lists above.
            If xdoc.SelectSingleNode("/ServiceInfo/PublicFolders/Folder/@Path") Is Nothing Then
                Return Nothing
            End If
            For Each listNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/PublicFolders/Folder")
                ReDim Preserve result(0 To result.GetUpperBound(0) + 1)
                If listNode.SelectSingleNode("@Path") Is Nothing Then
                    Return Nothing
                End If
                result(result.GetUpperBound(0)) = listNode.SelectSingleNode("@Path").Value
            Next

            Return result
        End Get
    End Property

    Public ReadOnly Property PrivateFolderList() As String()
        Get
            Dim result() As String = {}
            ' Reads the Path of each PrivateFolders Folder, which is distinct from the
            ' PublicFolders list above.
            If xdoc.SelectSingleNode("/ServiceInfo/PrivateFolders/Folder/@Path") Is Nothing Then
                Return Nothing
            End If
            For Each listNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/PrivateFolders/Folder")
                ReDim Preserve result(0 To result.GetUpperBound(0) + 1)
                If listNode.SelectSingleNode("@Path") Is Nothing Then
                    Return Nothing
                End If
                result(result.GetUpperBound(0)) = listNode.SelectSingleNode("@Path").Value
            Next

            Return result
        End Get
    End Property

    Public ReadOnly Property DownloadFilesList() As String()
        Get
            Dim result() As String = {}
            ' Each File's Path is collected in document order, and a File with no Path makes the
            ' result Nothing.
            If xdoc.SelectSingleNode("/ServiceInfo/DownloadFiles/File/@Path") Is Nothing Then
                Return Nothing
            End If
            For Each listNode As XmlNode In xdoc.SelectNodes("/ServiceInfo/DownloadFiles/File")
                ReDim Preserve result(0 To result.GetUpperBound(0) + 1)
                If listNode.SelectSingleNode("@Path") Is Nothing Then
                    Return Nothing
                End If
                result(result.GetUpperBound(0)) = listNode.SelectSingleNode("@Path").Value
            Next

            Return result
        End Get
    End Property

End Class
