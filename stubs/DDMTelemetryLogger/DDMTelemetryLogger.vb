' Stand-in for the documents manager's telemetry logger (DDMTelemetryLogger; the telemetry service
' can't be had here), compiled into 017. Each call is recorded as one line
' "<time>\t<call>\t<session>\t<arguments>" appended to the file DDM_TELEMETRY_LOG (else
' ddm-telemetry.log in the temp folder), so the clicks and tags the program reports can be seen.
Imports System.IO

Namespace Global.DDMTelemetryLogger
    Public Class TelemetryLogger
        Public SessionGuid As String
        Public Sub LogButtonClick(session As String, button As String, where As String)
            Record("LogButtonClick", session, button, where)
        End Sub
        Public Sub LogAddTag(tag As String, value As String)
            Record("LogAddTag", SessionGuid, tag, value)
        End Sub
        Private Shared Sub Record(ParamArray fields As String())
            Dim log As String = Environment.GetEnvironmentVariable("DDM_TELEMETRY_LOG")
            If String.IsNullOrEmpty(log) Then log = Path.Combine(Path.GetTempPath(), "ddm-telemetry.log")
            SyncLock GetType(TelemetryLogger)
                File.AppendAllText(log, DateTime.Now.ToString("s") & vbTab & String.Join(vbTab, fields) & Environment.NewLine)
            End SyncLock
        End Sub
    End Class
    Public Class Enumerations
        Public Enum MenuMapper
            Download
            TopMenu_Archive
            TopMenu_Link
            TreeViewSelectedClient
            ScanDocument
            TSB_Backup
            TSB_Drag_Off
            TSB_Drag_On
            TSB_Email
            TSB_Help
            TSB_New_Cabinet
            TSB_New_Drawer
            TSB_New_Folder
            ImportDocumentToolStripMenuItem_Click
            ImportRibbonNavBtn_Click
            Backup_Folder
            Delete_Folder
            Rename_Folder
        End Enum
    End Class
End Namespace
