Namespace My

    ''' <summary>
    ''' The program's start: one instance only, main window Form1. A second start hands its
    ''' arguments to the running window (Form1.StartupNextInstance); an unhandled error is shown in
    ''' CleanUnhandledExceptionBox.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = True
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutDownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Global.MibeRex.Form1.StartArguments = Me.CommandLineArgs
            Me.MainForm = Global.MibeRex.Form1
        End Sub

        Private Sub MyApplication_StartupNextInstance(sender As Object, e As ApplicationServices.StartupNextInstanceEventArgs) Handles Me.StartupNextInstance
            e.BringToForeground = False
            Global.MibeRex.Form1.StartupNextInstance(New ApplicationServices.StartupEventArgs(e.CommandLine))
        End Sub

        Private Sub MyApplication_UnhandledException(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            Using box As New CleanUnhandledExceptionBox(e.Exception)
                box.ShowDialog()
            End Using
        End Sub
    End Class

End Namespace
