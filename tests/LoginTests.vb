Imports Xunit

''' <summary>
''' Covers signing in, the stored setup values, and the redirects after signing out.
''' </summary>
Public Class LoginTests
    <Fact>
    Public Sub AdministratorLogsInAndLandsOnSetupWithStoredSettingsAndAdminLinks()
        Dim browser As New Browser("admin", "admin")
        ' An administrator's login is redirected to the setup page.
        Assert.EndsWith("Default.aspx?mode=setup", browser.Url.ToString())
        ' The mail server is read back from the form, showing that setup loads stored settings.
        Assert.Equal("127.0.0.1", browser.Value("ctl00$txtmailserver"))
        Assert.Contains("mode=editzone", browser.Html)
        Assert.Contains("mode=setup", browser.Html)
    End Sub

    <Fact>
    Public Sub WrongPasswordShowsTheLoginError()
        Dim browser As New Browser("admin", "wrong")
        Assert.Equal("Wrong username or password.", browser.Text("ctl00_message"))
    End Sub

    <Fact>
    Public Sub SetupSavesAndReadsBack()
        Dim browser As New Browser("admin", "admin")
        ' Post sends every other field with its current value, so only the company name changes
        ' and the mail server stays as it was.
        browser.Post("cmdsubmit", "ctl00$txtcompanyname", "Example Company")
        Assert.Equal("The settings are saved.", browser.Text("ctl00_message"))
        browser.Get("Default.aspx?mode=setup")
        Assert.Equal("Example Company", browser.Value("ctl00$txtcompanyname"))
        Assert.Equal("127.0.0.1", browser.Value("ctl00$txtmailserver"))
    End Sub

    <Fact>
    Public Sub LogoutReturnsToLoginAndAdminPagesSendBackToIt()
        Dim browser As New Browser("admin", "admin")
        browser.Get("Default.aspx?mode=logout")
        Assert.EndsWith("Default.aspx?mode=login", browser.Url.ToString())
        Assert.Contains("ctl00$txtusername", browser.Html)
        ' Once signed out, an admin page redirects to the login page.
        browser.Get("Default.aspx?mode=setup")
        Assert.EndsWith("Default.aspx?mode=login", browser.Url.ToString())
    End Sub
End Class
