Namespace Global.DDMTelemetryLogger
    Public Class TelemetryLogger
        Public SessionGuid As String
        Public Sub LogButtonClick(session As String, button As String, where As String)
        End Sub
        Public Sub LogAddTag(tag As String, value As String)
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
