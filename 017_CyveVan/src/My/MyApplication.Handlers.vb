' Forwards a later launch's startup arguments to the open main form and appends details of
' unhandled exceptions to DDMLogs.log. Two handlers write the same record: one for the application
' framework's UnhandledException event, and one for the AppDomain-wide event that Startup
' subscribes. Both append to a path relative to the current working directory, so records
' accumulate across runs.
Imports System.IO

Namespace My
Partial Friend Class MyApplication

    ''' <summary>
    ''' WithEvents lets the Handles clause below bind to this listener's StartUpNextInstance event.
    ''' </summary>
    Public WithEvents singleInst As New SingleInstanceListener

    Private Sub singleInst_StartUpNextInstance(sender As Object, ev As ApplicationServices.StartupEventArgs) Handles singleInst.StartUpNextInstance
        ' Only the first FrmMain found receives the arguments; if none is open, they are dropped.
        For Each frm As Form In My.Application.OpenForms
            If TypeOf frm Is FrmMain Then
                CType(frm, FrmMain).StartupNextInstance(ev)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' No Handles clause here; Startup attaches it to AppDomain.CurrentDomain.UnhandledException,
    ''' and ExceptionObject is cast to Exception for each field written.
    ''' </summary>
    Private Sub AppDomain_UnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        Using w As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter("DDMLogs.log", True)
            w.WriteLine(Now.ToString)
            w.WriteLine("Message: " & CType(e.ExceptionObject, Exception).Message.ToString)
            w.WriteLine()
            w.WriteLine()
            If Not CType(e.ExceptionObject, Exception).InnerException Is Nothing Then
                w.WriteLine("InnerException: " & CType(e.ExceptionObject, Exception).InnerException.ToString)
                w.WriteLine()
                w.WriteLine()
            End If
            If Not CType(e.ExceptionObject, Exception).StackTrace Is Nothing Then
                w.WriteLine("StackTrace: " & CType(e.ExceptionObject, Exception).StackTrace.ToString)
                w.WriteLine()
                w.WriteLine()
            End If
            w.Close()
        End Using

    End Sub

    ''' <summary>
    ''' Writes a timestamp and the message, then the inner exception and stack trace only when they
    ''' are present, each followed by two blank lines.
    ''' </summary>
    Private Sub MyHandler(sender As Object, e As Microsoft.VisualBasic.ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
        Using w As StreamWriter = My.Computer.FileSystem.OpenTextFileWriter("DDMLogs.log", True)
            w.WriteLine(Now.ToString)
            w.WriteLine("Message: " & e.Exception.Message.ToString)
            w.WriteLine()
            w.WriteLine()
            If e.Exception.InnerException IsNot Nothing Then
                w.WriteLine("InnerException: " & e.Exception.InnerException.ToString)
                w.WriteLine()
                w.WriteLine()
            End If
            If e.Exception.StackTrace IsNot Nothing Then
                w.WriteLine("StackTrace: " & e.Exception.StackTrace.ToString)
                w.WriteLine()
                w.WriteLine()
            End If
            w.Close()
        End Using
    End Sub

End Class


End Namespace
