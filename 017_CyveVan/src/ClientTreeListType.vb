''' <summary>
''' Nine values without explicit numbers, so each takes its zero-based position, from General as 0
''' to ClientArchiveNoMatch as 8.
''' </summary>
Public Enum ClientTreeListType
    General
    Client
    Folder
    File
    ClientArchive
    Cabinet
    Drawer
    ClientCabinet
    ClientArchiveNoMatch
End Enum
