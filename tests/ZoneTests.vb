Imports System.Text.RegularExpressions
Imports Xunit

Public Class ZoneTests
    ''' <summary>Adds a zone through the zone editor and gives its id from the zones list.</summary>
    Friend Shared Function AddZone(ByVal admin As Browser, ByVal name As String, Optional ByVal newsNumber As String = "5", Optional ByVal rss As Boolean = True) As String
        admin.Get("Default.aspx?mode=editzone")
        admin.Post("cmdsubmitsave", "ctl00$txtname", name, "ctl00$txtnewsnumber", newsNumber, "ctl00$chkrssenabled", If(rss, "on", Nothing))
        Return ZoneId(admin, name)
    End Function

    ''' <summary>The id of the named zone, from the zones list.</summary>
    Friend Shared Function ZoneId(ByVal admin As Browser, ByVal name As String) As String
        admin.Get("Default.aspx?mode=zones")
        ' Singleline lets .*? cross line breaks, and the lazy match takes the first edit link
        ' after the name's cell. The name is not regex-escaped, and no match gives an empty
        ' string.
        Return Regex.Match(admin.Html, "<td>" & name & "</td>.*?editzone&amp;id=(\d+)", RegexOptions.Singleline).Groups(1).Value
    End Function

    <Fact>
    Public Sub EditZoneAddsEditsAndDeletesAZone()
        Dim admin As New Browser("admin", "admin")
        admin.Get("Default.aspx?mode=editzone")
        ' The template and font are set as well, so the edit page can be checked for holding saved
        ' dropdown values.
        admin.Post("cmdsubmitsave", "ctl00$txtname", "Weather", "ctl00$txtnewsnumber", "4", "ctl00$ddltemplate", "Default.ascx", "ctl00$ddlfontname", "Verdana")
        Assert.Equal("The zone is saved.", admin.Text("ctl00_message"))

        Dim id As String = ZoneId(admin, "Weather")
        admin.Get("Default.aspx?mode=editzone&id=" & id)
        Assert.Equal("4", admin.Value("ctl00$txtnewsnumber"))
        Assert.Equal("Verdana", admin.Value("ctl00$ddlfontname"))
        ' Only the name is posted. Reloading shows whether the update kept it.
        admin.Post("cmdsubmitupdate", "ctl00$txtname", "Weather today")
        Assert.Equal("The zone is updated.", admin.Text("ctl00_message"))
        admin.Get("Default.aspx?mode=editzone&id=" & id)
        Assert.Equal("Weather today", admin.Value("ctl00$txtname"))

        ' Deleting from the edit page should return to the zones list.
        admin.Post("cmdsubmitdelete")
        Assert.EndsWith("mode=zones", admin.Url.ToString())
        Assert.DoesNotContain("Weather today", admin.Html)
    End Sub

    <Fact>
    Public Sub ANewsNumberThatIsNoNumberShowsTheSaveError()
        Dim admin As New Browser("admin", "admin")
        admin.Get("Default.aspx?mode=editzone")
        ' "five" cannot be read as a number, so the save should fail. The message only has to
        ' start with the fixed text, because more may follow it.
        admin.Post("cmdsubmitsave", "ctl00$txtname", "Broken", "ctl00$txtnewsnumber", "five")
        Assert.StartsWith("The zone could not be saved.", admin.Text("ctl00_message"))
    End Sub

    <Fact>
    Public Sub ZonesListsTheZonesAndDeletesTheTickedOnes()
        Dim admin As New Browser("admin", "admin")
        AddZone(admin, "Kept zone")
        Dim gone As String = AddZone(admin, "Gone zone")
        ' Ticking the gone zone's delete box and posting the list should remove only that zone.
        admin.Post("cmdsubmit", admin.CheckBox(gone), "on")
        Assert.Contains("<td>Kept zone</td>", admin.Html)
        Assert.DoesNotContain("Gone zone", admin.Html)
    End Sub
End Class
