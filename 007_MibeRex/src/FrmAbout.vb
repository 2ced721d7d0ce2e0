' About dialog that fills its labels once on load from the running program file's version resource
' and disk timestamp, plus the user and folder values held by ApplicationState.Form1. Escape or
' the exit button closes it.
Option Explicit On
Option Strict On

Public Class FrmAbout
    Private Sub FrmAbout_KeyDown(ByVal sender As Object, _
                        ByVal e As System.Windows.Forms.KeyEventArgs) _
                        Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()

        If e.Control = True AndAlso e.KeyCode = Keys.Escape Then
            Me.Close()
            e.Handled = False
        End If
    End Sub
    Private Sub FrmAbout_Load(sender As Object, e As EventArgs) _
        Handles MyBase.Load
        Dim fv As System.Diagnostics.FileVersionInfo = _
            System.Diagnostics.FileVersionInfo.GetVersionInfo( _
                System.Reflection.Assembly.GetExecutingAssembly.Location _
                )
        ' The build date is the executable's file creation time, so it reflects when the file was
        ' created at its current location.
        Dim d As Date = System.IO.File.GetCreationTime(System.Reflection. _
                    Assembly.GetExecutingAssembly.Location)
        ' FileVersionInfo.FileName is the full path of the executable, not just its name.
        Me.lblTitle.Text = "Program: " & fv.FileName
        Me.lblDescription.Text = "Description: " & fv.FileDescription
        Me.lblVersion.Text = "Version: " & fv.ProductVersion
        ' CStr formats the date using the current culture's settings.
        Me.lblBuildDate.Text = "Built on: " & CStr(d)
        Me.lblPreparer.Text = "Logged-in Preparer: " & ApplicationState.Form1.loggedUser
        Me.lblDriveData.Text = "Data Location: " & ApplicationState.Form1.schedDir
        Me.lblDriveExe.Text = "Program Run Location: " & ApplicationState.Form1.exeDir
        Me.lblWinVer.Text = "Windows Version: " & My.Computer.Info.OSFullName
    End Sub

    Private Sub ButtonExit_Click(sender As Object, e As EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub
End Class
