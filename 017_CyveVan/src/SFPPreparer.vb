''' <summary>
''' Plain holder for one preparer's name, login and pwd, filled by the three-argument constructor or
''' by its setters.
''' </summary>
Public Class SFPPreparer

    Sub New(ByVal paramName As String, ByVal paramLogin As String, ByVal paramPWD As String)
        name = paramName
        login = paramLogin
        pwd = paramPWD
    End Sub

    Public Sub New()
    End Sub
    Public Property name As String
    Public Property login As String
    Public Property pwd As String
End Class
