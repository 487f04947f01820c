Imports System.Text.RegularExpressions
Imports Xunit

Public Class PublicTests
    ''' <summary>
    ''' Flattens the start and end dates into name/value pairs for the six day, month and year
    ''' dropdowns, in the form AddNews takes after the zones. CStr writes each part without padding,
    ''' so day 5 is sent as "5".
    ''' </summary>
    Private Shared Function Dates(ByVal start As Date, ByVal finish As Date) As Object()
        Return {"ctl00$ddlsday", CStr(start.Day), "ctl00$ddlsmonth", CStr(start.Month), "ctl00$ddlsyear", CStr(start.Year),
                "ctl00$ddleday", CStr(finish.Day), "ctl00$ddlemonth", CStr(finish.Month), "ctl00$ddleyear", CStr(finish.Year)}
    End Function

    ''' <summary>A zone showing two items, with an old, a newer and a newest item, and others that are not shown; gives the zone's id.</summary>
    Private Shared Function ZoneWithNews(ByVal admin As Browser, ByVal name As String, ByVal rss As Boolean) As String
        Dim zone As String = ZoneTests.AddZone(admin, name, "2", rss)
        Dim later As Date = Today.AddYears(1)
        NewsTests.AddNews(admin, name & " old", {zone}, Dates(Today.AddDays(-9), later))
        ' Only the newer item carries a source, summary, description and thumbnail, so the tests
        ' can check each optional part on a single shown item.
        NewsTests.AddNews(admin, name & " newer", {zone}, Dates(Today.AddDays(-5), later).Concat({"ctl00$txtsource", "Wire service", "ctl00$txtsummary", "Short summary", "ctl00$txtdescription", "Story", "ctl00$txtthumbnail", "pic.gif"}).ToArray())
        NewsTests.AddNews(admin, name & " newest", {zone}, Dates(Today.AddDays(-1), later))
        ' The inactive item gets no dates, so it keeps whatever the form defaults to; only the
        ' active flag is meant to hide it.
        NewsTests.AddNews(admin, name & " inactive", {zone}, "ctl00$ddlisactive", "False")
        NewsTests.AddNews(admin, name & " future", {zone}, Dates(Today.AddDays(3), later))
        NewsTests.AddNews(admin, name & " expired", {zone}, Dates(Today.AddDays(-30), Today.AddDays(-2)))
        Return zone
    End Function

    ''' <summary>
    ''' Takes capture group 1 of every match in document order, so comparing against an array checks
    ''' the order as well as which titles appear.
    ''' </summary>
    Private Shared Function Titles(ByVal html As String, ByVal pattern As String) As String()
        Return Regex.Matches(html, pattern).Select(Function(m) m.Groups(1).Value).ToArray()
    End Function

    <Fact>
    Public Sub ShowWritesTheCurrentActiveNewsNewestFirstUpToTheZonesNumber()
        Dim zone As String = ZoneWithNews(New Browser("admin", "admin"), "Shown", True)
        Dim script As String = New Browser().Get("Show.aspx?z=" & zone)
        ' The page answers with a document.write script, which is why the patterns below expect
        ' escaped slashes such as <\/u> and escaped quotes such as \".
        Assert.StartsWith("document.write('<table", script)
        ' In the pattern, the regex \\ matches the literal backslash in "<\/u>".
        Assert.Equal({"Shown newest", "Shown newer"}, Titles(script, "<u>(Shown [a-z]+)<\\/u>"))
        Assert.Contains("<img align=\""left\"" src=\""http:\/\/localhost:8080\/images\/Thumbnail\/pic.gif\""", script)
        Assert.Contains("<i>Wire service<\/i>", script)
        Assert.Contains("Short summary", script)
        Assert.Contains("DetailsNews.net.aspx?z=" & zone & "&n=", script)
        Assert.Contains("<u>Read more<\/u>", script)
    End Sub

    <Fact>
    Public Sub ShowLeavesOutWhatItsOptionsTurnOff()
        Dim zone As String = ZoneWithNews(New Browser("admin", "admin"), "Options", True)
        ' The four options given as false are expected to hide the summary, source, image and
        ' "Read more" parts. Titles and their order must stay as in the default output.
        Dim script As String = New Browser().Get("Show.aspx?z=" & zone & "&ss=false&ssource=false&st=false&rm=false&sh=true")
        Assert.Equal({"Options newest", "Options newer"}, Titles(script, "<u>(Options [a-z]+)<\\/u>"))
        Assert.DoesNotContain("Short summary", script)
        Assert.DoesNotContain("Wire service", script)
        Assert.DoesNotContain("<img", script)
        Assert.DoesNotContain("Read more", script)
        ' One top-aligned cell per shown item gives a count of 2. The regex \\ and the doubled
        ' quote match the escaped \" in the script.
        Assert.Equal(2, Regex.Matches(script, "<td valign=\\""top\\""").Count)
        ' VB strings have no escapes, so "\n" here is a backslash followed by n, as it would
        ' appear inside the script text.
        Assert.DoesNotContain("<tr>\n<td", script)
    End Sub

    <Fact>
    Public Sub RssListsTheZonesCurrentNewsAndNoItemsWhenTheFeedIsOff()
        Dim admin As New Browser("admin", "admin")
        Dim zone As String = ZoneWithNews(admin, "Feed", True)
        Dim feed As String = New Browser().Get("Rss.aspx?z=" & zone)
        ' The feed is XML, not script, so titles are matched unescaped. The same two items are
        ' expected, newest first.
        Assert.Equal({"Feed newest", "Feed newer"}, Titles(feed, "<title>(Feed [a-z]+)</title>"))
        ' The & in the item link must appear as &amp; in XML. The item id is not known here, so it
        ' is matched as \d+.
        Assert.Matches("<link>http://localhost:8080/DetailsNews.net.aspx\?z=" & zone & "&amp;n=\d+</link>", feed)

        ' For a zone with the feed off, the channel is still expected but it should hold no item
        ' elements.
        Dim closed As String = ZoneWithNews(admin, "Closed", False)
        feed = New Browser().Get("Rss.aspx?z=" & closed)
        Assert.Contains("<channel>", feed)
        Assert.DoesNotContain("<item>", feed)
    End Sub

    <Fact>
    Public Sub DetailsShowAnItemThroughTheTemplateCountingReadsAndRedirectLinks()
        Dim admin As New Browser("admin", "admin")
        Dim zone As String = ZoneTests.AddZone(admin, "Details zone")
        Dim item As String = NewsTests.AddNews(admin, "Details item", {zone}, "ctl00$txtdescription", "<p>Whole story</p>", "ctl00$txtsource", "Desk")
        ' An item with a link should send the reader to that address instead of rendering its
        ' details.
        Dim linked As String = NewsTests.AddNews(admin, "Linked item", {zone}, "ctl00$txtlink", "http://localhost:8080/Default.aspx?mode=login")

        Dim reader As New Browser()
        ' The first request uses ".NET" and the second ".net". The count of 2 expects both to
        ' reach the same page and add to the same item's read counter.
        reader.Get("DetailsNews.NET.aspx?z=" & zone & "&n=" & item)
        Assert.Contains("<h2>Details item</h2>", reader.Html)
        ' The description's HTML is expected to be written into the div as is, not encoded.
        Assert.Contains("<div><p>Whole story</p></div>", reader.Html)
        Assert.Contains("Read times: 1", reader.Html)
        reader.Get("DetailsNews.net.aspx?z=" & zone & "&n=" & item)
        Assert.Contains("Read times: 2", reader.Html)

        reader.Get("DetailsNews.net.aspx?z=" & zone & "&n=" & linked)
        Assert.Equal("http://localhost:8080/Default.aspx?mode=login", reader.Location)
    End Sub

    <Fact>
    Public Sub MailSendsTheItemsLinkToAFriendOrShowsTheError()
        Dim admin As New Browser("admin", "admin")
        Dim zone As String = ZoneTests.AddZone(admin, "Mail zone")
        Dim item As String = NewsTests.AddNews(admin, "Mailed item", {zone})
        Dim reader As New Browser()
        ' The details page must be loaded first, so the form posted next is the mail form on it.
        reader.Get("DetailsNews.net.aspx?z=" & zone & "&n=" & item)
        reader.Post("cmdsubmit", "mail$txtname", "Alice", "mail$txtemail", "friend@localhost")
        Assert.Equal("The news is sent to your friend.", reader.Text("mail_message"))
        ' Assert.Single fails unless exactly one mail matches both the friend's address and the
        ' item title, and it returns that mail for the checks below.
        Dim mail As String = Assert.Single(Browser.MailsTo("friend@localhost", "Mailed item"))
        Assert.Contains("From: <news@localhost>", mail)
        Assert.Contains("Alice", mail)
        Assert.Contains("<a href=""http://localhost:8080/DetailsNews.NET.aspx?z=" & zone & "&n=" & item & """>", mail)

        ' An address with no @ should make the send fail and show the error in the same message
        ' label.
        reader.Post("cmdsubmit", "mail$txtname", "Alice", "mail$txtemail", "no address")
        Assert.Equal("The news could not be sent.", reader.Text("mail_message"))
    End Sub
End Class
