Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Checks the email page for administrators and reporters, and the log page's listing and deletion.
''' </summary>
Public Class AdminMailAndLogTests
    ''' <summary>
    ''' Opens the log page and returns each entry's 36-character id taken from the title attributes.
    ''' The page stays loaded for the caller's later assertions.
    ''' </summary>
    Private Shared Function LogIds(ByVal browser As Browser) As String()
        browser.Get("Default.aspx?mode=logs")
        Return Regex.Matches(browser.Html, "title=""([0-9a-f-]{36})""").Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub EmailSendsTheMessageToEachPickedReporterFromTheSender()
        Dim admin As New Browser("admin", "admin")
        ReporterTests.AddReporter(admin, "mia", "Reporter")
        ReporterTests.AddReporter(admin, "max", "Editor")
        admin.Get("Default.aspx?mode=email")
        ' Passing an array picks both addresses in the listbox.
        admin.Post("cmdsubmitsend", "ctl00$lbemails", {"mia@localhost", "max@localhost"}, "ctl00$txtmessage", "Meeting at noon")
        Assert.Equal("The message is sent.", admin.Text("ctl00_message"))
        For Each address As String In {"mia@localhost", "max@localhost"}
            ' Each address must have received exactly one mail that holds the message.
            Dim mail As String = Assert.Single(Browser.MailsTo(address, "Meeting at noon"))
            Assert.Contains("From: <admin@localhost>", mail)
            Assert.Contains("Subject: News", mail)
        Next
    End Sub

    <Fact>
    Public Sub AReporterMailsOnlyAdministratorsFromTheirOwnAddress()
        Dim admin As New Browser("admin", "admin")
        ReporterTests.AddReporter(admin, "lou", "Reporter")
        ReporterTests.AddReporter(admin, "liz", "Editor")
        Dim lou As New Browser("lou", "loupw")
        lou.Get("Default.aspx?mode=email")
        Assert.Contains("value=""admin@localhost""", lou.Html)
        ' A reporter's address list offers the administrator but not the editor.
        Assert.DoesNotContain("liz@localhost", lou.Html)
        lou.Post("cmdsubmitsend", "ctl00$lbemails", {"admin@localhost"}, "ctl00$txtmessage", "Question from Lou")
        Assert.Contains("From: <lou@localhost>", Assert.Single(Browser.MailsTo("admin@localhost", "Question from Lou")))
    End Sub

    <Fact>
    Public Sub LogsShowTheApplicationStartAndEachError()
        Dim admin As New Browser("admin", "admin")
        Dim before As Integer = LogIds(admin).Length
        Assert.Contains("<td>Application starting</td>", admin.Html)
        ' An anonymous request for an unknown zone number makes DetailsNews.Page_Load fail, which
        ' should add exactly one log entry.
        Call New Browser().Get("DetailsNews.net.aspx?z=999999&n=1")
        Assert.Equal(before + 1, LogIds(admin).Length)
        ' The search starts at the last "Application error" row, so only the newest error's stack
        ' text is checked.
        Assert.Contains("at News.DetailsNews.Page_Load", admin.Html.Substring(admin.Html.LastIndexOf("<td>Application error</td>")))
    End Sub

    <Fact>
    Public Sub AnAdministratorDeletesJustTheTickedEntriesAndOthersCannot()
        Dim admin As New Browser("admin", "admin")
        Call New Browser().Get("DetailsNews.net.aspx?z=999998&n=1")
        Dim ids() As String = LogIds(admin)
        ' The last id on the page is ticked, and every other id must remain in order.
        Dim gone As String = ids.Last()
        admin.Post("cmdsubmit", admin.CheckBox(gone), "on")
        Assert.Equal(ids.Where(Function(id) id <> gone), LogIds(admin))

        ReporterTests.AddReporter(admin, "lee", "Editor")
        Dim lee As New Browser("lee", "leepw")
        ' An editor sees the log rows but no ids to tick and no delete button.
        Assert.Equal({}, LogIds(lee))
        Assert.Contains("<td>Application starting</td>", lee.Html)
        Assert.DoesNotContain("cmdsubmit", lee.Html)
    End Sub
End Class
