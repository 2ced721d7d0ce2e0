''' <summary>
''' Friend limits this enum to its own assembly; its seven values run from Login as 0 to
''' UploadPublic as 6.
''' </summary>
Friend Enum PortalCalledBy
    Login
    UploadClient
    DownloadClient
    DownloadPublic
    DownloadPrivate
    UploadPrivate
    UploadPublic

End Enum
