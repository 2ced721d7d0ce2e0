''' <summary>
''' Seven auto-implemented integer properties, each with its own preset default; FullName alone
''' starts at zero.
''' </summary>
Public Class PersistColWidth
    Property Name As Integer = 220
    Property Extension As Integer = 75
    Property FileSize As Integer = 75
    Property LastWriteTime As Integer = 146
    Property Description As Integer = 200
    Property Status As Integer = 75
    Property FullName As Integer = 0
End Class
