''' <summary>
''' Two values: Filetype is 0 and Dirtype is 1.
''' </summary>
Public Enum FileType
    Filetype
    Dirtype
End Enum
