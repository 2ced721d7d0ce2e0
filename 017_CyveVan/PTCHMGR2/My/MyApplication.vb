Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        ' The callback of the patch engine updates My.Forms.UnvPtchM: the main form is that instance.
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = My.Forms.UnvPtchM
        End Sub

        ' Mono reads the native-library map (PTCHMGR2.EXE.config) by the very path the program was started
        ' by; started as the Update Manager's "<folder>\PTCHMGR2.EXE", it starts again by the real path.
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            Dim self As String = Reflection.Assembly.GetEntryAssembly().Location
            If IO.Path.DirectorySeparatorChar = "/"c AndAlso self.Contains("\") Then
                Process.Start(self.Replace("\"c, "/"c), String.Join(" ", e.CommandLine))
                e.Cancel = True
            End If
        End Sub
    End Class
End Namespace
