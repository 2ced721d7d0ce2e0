' Startup deletes a per-user configuration file that fails to load, then turns on single-instance
' mode and registers a process-wide exception logger. Opening the configuration only serves to
' raise a ConfigurationErrorsException, and the file deleted is the one named by that exception or
' by its inner exception.
Imports System.Configuration
Imports System.IO
Imports System.ServiceModel
Imports CommonConfigLib

Namespace My
Partial Friend Class MyApplication

    Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
        Try
            ' The result is unused; the call only checks that the roaming and local user config
            ' files load.
            Dim cfg = ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.PerUserRoamingAndLocal)
        Catch cex As ConfigurationErrorsException
            If Not IsNothing(cex.Filename) Then
                Try
                    Using fsw As New IO.FileSystemWatcher(IO.Path.GetDirectoryName(cex.Filename), IO.Path.GetFileName(cex.Filename))
                        My.Computer.FileSystem.DeleteFile(cex.Filename)
                        ' Returns on a delete notification or after 2000 ms, whichever comes
                        ' first; any error is swallowed so startup continues.
                        fsw.WaitForChanged(IO.WatcherChangeTypes.Deleted, 2000)
                    End Using
                Catch ex As Exception

                End Try
            ElseIf Not IsNothing(cex.InnerException) Then
                Try
                    ' When the outer exception names no file, the inner one is assumed to; a
                    ' failed cast lands in the empty Catch.
                    Dim cexi As ConfigurationErrorsException = CType(cex.InnerException, ConfigurationErrorsException)
                    Using fsw As New FileSystemWatcher(IO.Path.GetDirectoryName(cexi.Filename), IO.Path.GetFileName(cexi.Filename))
                        My.Computer.FileSystem.DeleteFile(cexi.Filename)
                        fsw.WaitForChanged(IO.WatcherChangeTypes.Deleted, 2000)
                    End Using
                Catch ex As Exception

                End Try
            End If
        End Try
        Me.IsSingleInstance = True
        ' AppDomain_UnhandledException has no Handles clause, so it is only called once this line
        ' registers it.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomain_UnhandledException
    End Sub
End Class
End Namespace
