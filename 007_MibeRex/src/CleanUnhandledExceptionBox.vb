''' <summary>
''' Shows an exception's message, its first inner exception's message and its stack trace in
''' separate labels, setting each only when it is not Nothing; the exit button closes the form.
''' </summary>
Public Class CleanUnhandledExceptionBox
    Public Sub New(ByVal ex As Exception)
        Me.InitializeComponent()
        If Not IsNothing(ex.Message) Then
            ExMessageLBL.Text = ex.Message
        End If

        If Not IsNothing(ex.InnerException) Then
            ExInnerExceptionLBL.Text = ex.InnerException.Message
        End If

        If Not IsNothing(ex.StackTrace) Then
            ExStackTrace.Text = ex.StackTrace
        End If
    End Sub

    Private Sub ExitBTN_Click(sender As Object, e As EventArgs) Handles ExitBTN.Click
        Me.Close()
    End Sub


End Class
