Namespace My

    ''' <summary>The program's start: the status window is the main form.</summary>
    Partial Friend Class MyApplication

        ''' <summary>
        ''' Multiple copies may run at once, user settings are written back when the program exits,
        ''' and the program ends as soon as the main form closes, even if other forms are still
        ''' open.
        ''' </summary>
        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        ''' <summary>
        ''' The default instance of DortemexStatus becomes the main form, so closing it ends the
        ''' program.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DorteMex.DortemexStatus
        End Sub
    End Class
End Namespace
