Imports System.IO
Imports System.Windows.Forms
Imports CyveVan
Imports Xunit

' The archive cabinet opened while its folder holds no cabinet yet.
Partial Public Class TreeViewsSetupTests

    <Fact>
    Public Sub ArchiveViewOpensOnAnEmptyArchiveWithoutAnError()
        Dim main = LoadMain()
        ' The recursive delete of the CLIENTS folder leaves the archive with no cabinet at all.
        Directory.Delete(Path.Combine(main.extPath, "CLIENTS"), True)
        Dim prompts As New Prompts()
        Try
            Click("ViewArchive")
            Application.DoEvents()
            ' No captured captions means no message box came up while the view opened.
            Assert.Empty(prompts.Captions)
            Assert.Equal(ApplicationState.WhichDDM.ArchiveCabinet, ApplicationState.SelectedDDM)
        Finally
            prompts.Dispose()
            ' This switches back to the working cabinet, since the selected cabinet is kept in
            ' shared ApplicationState.
            Click("ViewWorkingCabinet")
        End Try
    End Sub
End Class
