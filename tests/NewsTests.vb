Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

''' <summary>
''' Drives the news editor, list, notifications and upload through a signed-in browser.
''' </summary>
Public Class NewsTests
    ''' <summary>Saves a news item through the news editor, running today and a year on; gives its id.</summary>
    Friend Shared Function AddNews(ByVal browser As Browser, ByVal name As String, ByVal zones() As String, ParamArray changes() As Object) As String
        ' Post takes its pairs in order and each pair replaces earlier values of the same name. So
        ' the caller's changes override the defaults set here.
        browser.Get("Default.aspx?mode=editnews")
        browser.Post("cmdsubmitsave", New Object() {"ctl00$txtname", name, "ctl00$lbzones", zones, "ctl00$ddleyear", CStr(Today.Year + 1)}.Concat(changes).ToArray())
        Return NewsId(browser, name)
    End Function

    ''' <summary>The id of the named item, from the first page of the news list.</summary>
    Private Shared Function NewsId(ByVal browser As Browser, ByVal name As String) As String
        browser.Get("Default.aspx?mode=news")
        ' Returns an empty string when the named item is not linked on the first list page.
        Return Regex.Match(browser.Html, "editnews&amp;id=(\d+)"">" & Regex.Escape(name) & "<").Groups(1).Value
    End Function

    <Fact>
    Public Sub EditNewsSavesAnItemWithDatesAndZonesThenEditsAndDeletesIt()
        Dim admin As New Browser("admin", "admin")
        Dim front As String = ZoneTests.AddZone(admin, "Editor front")
        Dim sport As String = ZoneTests.AddZone(admin, "Editor sport")
        admin.Get("Default.aspx?mode=editnews")
        ' The start is the 3rd of month 11, and the list must show it as 03/11, so the day is
        ' written first.
        admin.Post("cmdsubmitsave", "ctl00$txtname", "Harbour opens", "ctl00$txtsummary", "<p>The <b>new</b> harbour</p>",
                   "ctl00$ddlsday", "3", "ctl00$ddlsmonth", "11", "ctl00$ddlsyear", CStr(Today.Year + 1), "ctl00$ddleday", "20", "ctl00$ddlemonth", "1", "ctl00$ddleyear", CStr(Today.Year + 2),
                   "ctl00$lbzones", {front, sport})
        Assert.Equal("The news item is saved.", admin.Text("ctl00_message"))
        Dim id As String = NewsId(admin, "Harbour opens")
        Assert.Contains("Harbour opens</a></td><td>03/11/" & (Today.Year + 1) & "</td><td>20/01/" & (Today.Year + 2) & "</td>", admin.Html)

        admin.Get("Default.aspx?mode=editnews&id=" & id)
        Assert.Equal("<p>The <b>new</b> harbour</p>", admin.Value("ctl00$txtsummary"))
        ' Both zones saved with the item must come back selected.
        Assert.Equal({front, sport}, admin.FormValues().Where(Function(v) v.Key = "ctl00$lbzones").Select(Function(v) v.Value))
        ' Updating with only sport ticked must drop front.
        admin.Post("cmdsubmitupdate", "ctl00$txtname", "Harbour opened", "ctl00$lbzones", {sport})
        Assert.Equal("The news item is updated.", admin.Text("ctl00_message"))
        admin.Get("Default.aspx?mode=editnews&id=" & id)
        Assert.Equal("Harbour opened", admin.Value("ctl00$txtname"))
        Assert.Equal(sport, admin.Value("ctl00$lbzones"))
        ' The start day was not posted in the update, yet it stays 3, because Post resends the
        ' form's current values.
        Assert.Equal("3", admin.Value("ctl00$ddlsday"))

        ' Deleting redirects to the news list, where the item is gone.
        admin.Post("cmdsubmitdelete")
        Assert.EndsWith("mode=news", admin.Url.ToString())
        Assert.DoesNotContain("Harbour opened", admin.Html)
    End Sub

    <Fact>
    Public Sub NewsListsTwentyFiveItemsAPageAndDeletesTheTickedOnes()
        Dim admin As New Browser("admin", "admin")
        Dim zone As String = ZoneTests.AddZone(admin, "Paged zone")
        Dim gone As String = AddNews(admin, "Paged item gone", {zone})
        ' Twenty-six items are added. The first page holds 25 tick boxes, which pushes the
        ' earliest item onto page 2.
        For i As Integer = 1 To 25
            AddNews(admin, "Paged item " & i, {zone})
        Next
        Dim total As Integer = CInt(Regex.Match(admin.Html, "Number of news :: (\d+)").Groups(1).Value)
        Assert.True(total >= 26)
        Assert.Equal(25, Regex.Matches(admin.Html, "chkdelete""").Count)
        Assert.Contains("<a href=Default.aspx?mode=news&page=2>2</a>", admin.Html)

        admin.Get("Default.aspx?mode=news&page=2")
        Assert.Contains(">Paged item gone<", admin.Html)
        ' The item's tick box is found by its id tooltip and posted as ticked.
        admin.Post("cmdsubmit", admin.CheckBox(gone), "on")
        admin.Get("Default.aspx?mode=news")
        Assert.Contains("Number of news :: " & (total - 1), admin.Html)
        Assert.DoesNotContain(">Paged item gone<", admin.Html)
    End Sub

    <Fact>
    Public Sub AReportersItemIsSavedInactiveAndClosedToThemOnceAnEditorActivatesIt()
        Dim admin As New Browser("admin", "admin")
        Dim zone As String = ZoneTests.AddZone(admin, "Reporter zone")
        ReporterTests.AddReporter(admin, "ron", "Reporter", zone)
        ReporterTests.AddReporter(admin, "edna", "Editor", zone)
        Dim ron As New Browser("ron", "ronpw")
        ' The reporter posts "True", yet the list must show the item as inactive.
        Dim id As String = AddNews(ron, "Ron's scoop", {zone}, "ctl00$ddlisactive", "True")
        Assert.Matches("Ron's scoop</a></td><td>[^<]*</td><td>[^<]*</td><td>False<", ron.Html)
        ron.Get("Default.aspx?mode=editnews&id=" & id)
        ' No redirect happens, so a reporter can reopen their own inactive item.
        Assert.Null(ron.Location)

        Dim edna As New Browser("edna", "ednapw")
        edna.Get("Default.aspx?mode=editnews&id=" & id)
        ' An editor may set the active flag on an item that is not theirs.
        edna.Post("cmdsubmitupdate", "ctl00$ddlisactive", "True")
        Assert.Equal("The news item is updated.", edna.Text("ctl00_message"))

        ' The page Ron opened before the item went live no longer deletes it.
        ron.Post("cmdsubmitdelete")
        ' The delete post is redirected to the list, where the item is still there and now active.
        Assert.Matches("Ron's scoop</a></td><td>[^<]*</td><td>[^<]*</td><td>True<", ron.Html)
        ron.Get("Default.aspx?mode=editnews&id=" & id)
        ' Once the item is active, its owner is redirected away from the editor.
        Assert.Equal("/Default.aspx?mode=news", ron.Location)
    End Sub

    <Fact>
    Public Sub SavingAnItemMailsEachEditorAndAdministratorWhenTheSettingsAskForIt()
        Dim admin As New Browser("admin", "admin")
        ReporterTests.AddReporter(admin, "nora", "Editor")
        ReporterTests.AddReporter(admin, "adam", "Administrator")
        admin.Get("Default.aspx?mode=setup")
        ' Both notifications are turned on only for this save.
        admin.Post("cmdsubmit", "ctl00$chknotifyeditors", "on", "ctl00$chknotifyadministrators", "on")
        ' An empty array posts no zones.
        AddNews(admin, "Notified item", {})
        admin.Get("Default.aspx?mode=setup")
        ' Nothing leaves the boxes out of the post, which unticks them.
        admin.Post("cmdsubmit", "ctl00$chknotifyeditors", Nothing, "ctl00$chknotifyadministrators", Nothing)

        ' The new editor, the new administrator and the built-in admin must each receive exactly
        ' one mail about the item.
        For Each address As String In {"nora@localhost", "adam@localhost", "admin@localhost"}
            Assert.Single(Browser.MailsTo(address, "Notified item"))
        Next
    End Sub

    <Fact>
    Public Sub UploadSavesGifAndJpegThumbnailsAndRefusesText()
        Dim admin As New Browser("admin", "admin")
        admin.Get("Default.aspx?mode=upload")
        ' A tiny GIF is uploaded and must be readable back unchanged from the thumbnail folder.
        Dim gif() As Byte = Convert.FromBase64String("R0lGODlhAQABAIAAAAAAAP///yH5BAEAAAAALAAAAAABAAEAAAIBRAA7")
        admin.PostFile("cmdsubmitsave", "ctl00$file", "Sea View!.gif", "image/gif", gif)
        ' The stored name is lowercased, with the space and "!" each replaced by "_".
        Assert.Contains("opener.getfile('sea_view_.gif')", admin.Html)
        Assert.Equal(gif, New Browser().Bytes("Images/Thumbnail/sea_view_.gif"))

        admin.Get("Default.aspx?mode=upload")
        ' A JPEG keeps its name as given.
        admin.PostFile("cmdsubmitsave", "ctl00$file", "harbour.jpg", "image/jpeg", {255, 216, 255, 217})
        Assert.Contains("opener.getfile('harbour.jpg')", admin.Html)

        admin.Get("Default.aspx?mode=upload")
        ' A plain text file is refused, with no file handed back to the opener.
        admin.PostFile("cmdsubmitsave", "ctl00$file", "notes.txt", "text/plain", {65, 66})
        Assert.Equal("Only GIF, BMP and JPEG images can be uploaded.", admin.Text("ctl00_message"))
        Assert.DoesNotContain("getfile", admin.Html)
    End Sub
End Class
