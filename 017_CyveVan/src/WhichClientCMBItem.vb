''' <summary>
''' Pairs display text with a path and encSSN value; ToString returns only Text, so a list showing
''' items by ToString hides the other two.
''' </summary>
Public Class WhichClientCMBItem
    Public Property Text As String
    Public Property Path As String
    Public Property encSSN As String
    Public Overrides Function ToString() As String
        Return Text
    End Function
    Public Sub New(cFName As String, cFPath As String, cEncSSN As String)
        Text = cFName
        Path = cFPath
        encSSN = cEncSSN
    End Sub

End Class
