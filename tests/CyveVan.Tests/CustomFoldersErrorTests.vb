Imports System.IO
Imports System.Windows.Forms
Imports CyveVan
Imports Xunit

' Setup > Custom Folders' save when the folder template cannot be read.
Public Class CustomFoldersErrorTests

    <Fact>
    Public Sub AMissingTemplateIsReportedAndTheProgramGoesOn()
        Dim main = LoadMain()
        main.MySyncContext = New WindowsFormsSynchronizationContext()
        ' Deleting the template file under extPath leaves BuildAllDirectory unable to read it.
        File.Delete(Path.Combine(main.extPath, CustomFolders.FolderConfigFile))
        Dim prompts As New Prompts()
        Try
            Call New CustomFolders().BuildAllDirectory(main.dataPath)
            ' The test passes once Prompts has met any window it had no handler for, so the error
            ' is shown without ending the program.
            WaitFor(Function() prompts.Captions.Count > 0)
        Finally
            prompts.Dispose()
        End Try
    End Sub
End Class
