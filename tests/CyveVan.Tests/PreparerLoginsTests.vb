Imports CyveVan
Imports Xunit

' The SFP preparer logins (SCODES.DAT) that the portal log-out rewrites.
Public Class PreparerLoginsTests

    <Fact>
    Public Sub PortalLogOutKeepsTheOtherPreparersNonAsciiLogins()
        LoadMain()
        Dim logins As New PreparerSFPXML
        logins.AddSFPPreparer(New SFPPreparer("José Núñez", "jnúñez", "contraseña"))
        logins.AddSFPPreparer(New SFPPreparer("Ann Lee", "alee", "pw"))
        ' The preparer set as current is the one whose login the log-out removes, while the other
        ' preparer's entry must be rewritten unchanged.
        ApplicationState.preparerName = "Ann Lee"
        ApplicationState.FrmTreeView.LogOutPortal()
        ' A new PreparerSFPXML reads the stored logins again, so the check sees what was actually
        ' written, non-ASCII characters included.
        Dim kept As SFPPreparer = New PreparerSFPXML().LookupSFPPreparer("José Núñez")
        Assert.Equal({"jnúñez", "contraseña"}, {kept.login, kept.pwd})
        Assert.Null(New PreparerSFPXML().LookupSFPPreparer("Ann Lee"))
    End Sub
End Class
