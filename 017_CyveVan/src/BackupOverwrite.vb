''' <summary>
''' Asks whether an existing file may be overwritten. The constructor puts the file name into the
''' prompt, and each of the four buttons stores its choice in result and closes the form, so the
''' caller reads result once the form has closed.
''' </summary>
Public Class BackupOverwrite

    Enum OverwriteResult
        Yes
        YesToAll
        No
        NoToAll
    End Enum

    ''' <summary>
    ''' If the form is closed without pressing a button, this keeps its default value, Yes, the
    ''' first enum member.
    ''' </summary>
    Public result As OverwriteResult

    Public Sub New(filename As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Label1.Text = "The file - " & filename & " - already exists would you like to overwrite it?"

    End Sub

    Private Sub YesBTN_Click(sender As Object, e As EventArgs) Handles YesBTN.Click
        result = OverwriteResult.Yes
        Me.Close()
    End Sub

    Private Sub YesToAllBTN_Click(sender As Object, e As EventArgs) Handles YesToAllBTN.Click
        result = OverwriteResult.YesToAll
        Me.Close()
    End Sub

    Private Sub NoBTN_Click(sender As Object, e As EventArgs) Handles NoBTN.Click
        result = OverwriteResult.No
        Me.Close()
    End Sub

    Private Sub NoToAllBTN_Click(sender As Object, e As EventArgs) Handles NoToAllBTN.Click
        result = OverwriteResult.NoToAll
        Me.Close()
    End Sub
End Class
