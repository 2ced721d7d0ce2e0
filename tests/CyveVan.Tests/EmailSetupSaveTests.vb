Imports System.Windows.Forms
Imports CyveVan
Imports Xunit

' E-mail Setup (Setup > Email) as the user fills it in and saves it.
Public Class EmailSetupSaveTests

    <Fact>
    Public Sub SaveKeepsTheServerLoginAndSender()
        ' The settings object is fetched by reflection from the program's assembly, so the test
        ' needs no compile-time reference to the generated settings class.
        Dim settings As Configuration.ApplicationSettingsBase = GetType(EmailSetup).Assembly.GetType("CyveVan.My.MySettings").GetProperty("Default").GetValue(Nothing)
        Dim names = {"emailserver", "emailport", "emailusername", "emailfromName"}
        ' The four values are read through the settings indexer and written back in the Finally,
        ' so later tests see the settings as they were even when an assertion fails.
        Dim before = names.Select(Function(n) settings(n)).ToArray()
        Try
            Using setup As New EmailSetup()
                ' Showing the form runs its Load code, and PerformClick on the Save button does
                ' nothing unless the button can be selected, which needs a visible form.
                setup.Show()
                ' A common server picked from the list, then the login and sender typed in.
                CType(setup.Controls.Find("CommonSMTPCMB", True).Single(), ComboBox).SelectedIndex = 1
                setup.Controls.Find("UsernameTXT", True).Single().Text = "me@firm.example"
                setup.Controls.Find("FromNameTXT", True).Single().Text = "Demo Firm"
                CType(setup.Controls.Find("SaveBTN", True).Single(), Button).PerformClick()
            End Using
            Using again As New EmailSetup()
                again.Show()
                ' A second, new form must read back what was saved: server and port filled from
                ' the chosen list entry, and login and sender as typed. Find with True searches
                ' nested controls, and Single fails on zero or several matches.
                Assert.Equal({"smtp.gmail.com", "587", "me@firm.example", "Demo Firm"}, {"ServerTXT", "PortTXT", "UsernameTXT", "FromNameTXT"}.Select(Function(n) again.Controls.Find(n, True).Single().Text).ToArray())
            End Using
        Finally
            For i = 0 To names.Length - 1
                settings(names(i)) = before(i)
            Next
        End Try
    End Sub
End Class
