Imports System.Text.RegularExpressions
Imports Xunit

Public Class ReporterTests
    ''' <summary>Adds a reporter whose username is the name and password the name and "pw"; gives the id.</summary>
    Friend Shared Function AddReporter(ByVal admin As Browser, ByVal name As String, ByVal status As String, ByVal ParamArray zones() As String) As String
        admin.Get("Default.aspx?mode=editreporter")
        admin.Post("cmdsubmitsave", "ctl00$txtname", name, "ctl00$txtemail", name & "@localhost", "ctl00$txtusername", name,
                   "ctl00$txtpassword", name & "pw", "ctl00$ddlstatus", status, "ctl00$lbreporterzones", zones)
        admin.Get("Default.aspx?mode=reporters")
        ' The id comes from the list link whose text is exactly the name. The name goes into the
        ' regex unescaped, and the result is an empty string when nothing matches.
        Return Regex.Match(admin.Html, "mode=reporter&amp;id=(\d+)"">" & name & "<").Groups(1).Value
    End Function

    <Fact>
    Public Sub EditReporterAddsAReporterWhoLogsInWithTheRoleOfTheStatus()
        Dim admin As New Browser("admin", "admin")
        Dim zone As String = ZoneTests.AddZone(admin, "Eddie zone")
        Dim id As String = AddReporter(admin, "eddie", "Editor", zone)

        Dim eddie As New Browser("eddie", "eddiepw")
        ' An Editor's start page is expected to show "My news" but no setup link.
        Assert.Contains(">My news<", eddie.Html)
        Assert.DoesNotContain("mode=setup", eddie.Html)
        eddie.Get("Default.aspx?mode=editreporter&id=" & id)
        ' The regex can only capture "Editor", so the equality means exactly one selected option,
        ' and that it is Editor.
        Assert.Equal({"Editor"}, Regex.Matches(eddie.Html, "selected=""selected"" value=""(Editor)""").Select(Function(m) m.Groups(1).Value))
        Assert.Contains("value=""" & zone & """>Eddie zone", eddie.Html)

        admin.Get("Default.aspx?mode=editreporter&id=" & id)
        ' Only the phone is sent. The status and zone checks after reloading expect every other
        ' field to survive the update.
        admin.Post("cmdsubmitupdate", "ctl00$txtphone", "555 0100")
        Assert.Equal("The reporter is updated.", admin.Text("ctl00_message"))
        admin.Get("Default.aspx?mode=editreporter&id=" & id)
        Assert.Equal("555 0100", admin.Value("ctl00$txtphone"))
        Assert.Equal("Editor", admin.Value("ctl00$ddlstatus"))
        Assert.Equal(zone, admin.Value("ctl00$lbreporterzones"))

        ' Deleting from the edit page should return to the reporters list without the deleted
        ' name.
        admin.Post("cmdsubmitdelete")
        Assert.EndsWith("mode=reporters", admin.Url.ToString())
        Assert.DoesNotContain(">eddie<", admin.Html)
    End Sub

    <Fact>
    Public Sub ReportersListsTheReportersAndDeletesTheTickedOnes()
        Dim admin As New Browser("admin", "admin")
        AddReporter(admin, "kept", "Reporter")
        Dim gone As String = AddReporter(admin, "gone", "Reporter")
        ' CheckBox gives the field name of that reporter's delete box, and posting it as "on"
        ' ticks it.
        admin.Post("cmdsubmit", admin.CheckBox(gone), "on")
        Assert.Contains(">kept<", admin.Html)
        Assert.DoesNotContain(">gone<", admin.Html)
    End Sub

    <Fact>
    Public Sub AReporterEditsAndSeesOnlyTheirOwnProfile()
        Dim admin As New Browser("admin", "admin")
        Dim other As String = AddReporter(admin, "otto", "Reporter")
        Dim id As String = AddReporter(admin, "rita", "Reporter", ZoneTests.AddZone(admin, "Rita zone"))
        Dim rita As New Browser("rita", "ritapw")

        rita.Get("Default.aspx?mode=reporter&id=" & id)
        Assert.Contains("<h3>rita</h3>", rita.Html)
        rita.Get("Default.aspx?mode=editreporter&id=" & id)
        ' A reporter sees the status dropdown disabled, so they cannot change their own role.
        Assert.Contains("disabled", Regex.Match(rita.Html, "<select[^>]*ddlstatus[^>]*>").Value)
        Assert.DoesNotContain("ritapw", rita.Html)
        ' The page never shows the password. A fresh login with the old password after the update
        ' checks that the password is left unchanged.
        rita.Post("cmdsubmitupdate", "ctl00$txtphone", "555 0199")
        Assert.Contains(">My news<", New Browser("rita", "ritapw").Html)
        admin.Get("Default.aspx?mode=editreporter&id=" & id)
        Assert.Equal("555 0199", admin.Value("ctl00$txtphone"))
        Assert.Equal("Reporter", admin.Value("ctl00$ddlstatus"))

        ' Another reporter's profile, its edit page and the zone editor should all redirect to the
        ' login page.
        rita.Get("Default.aspx?mode=reporter&id=" & other)
        Assert.Equal("/Default.aspx?mode=login", rita.Location)
        rita.Get("Default.aspx?mode=editreporter&id=" & other)
        Assert.Equal("/Default.aspx?mode=login", rita.Location)
        rita.Get("Default.aspx?mode=editzone")
        Assert.Equal("/Default.aspx?mode=login", rita.Location)
        ' The zones list stays readable, but it should offer no edit links and no delete boxes.
        rita.Get("Default.aspx?mode=zones")
        Assert.Contains("<td>Rita zone</td>", rita.Html)
        Assert.DoesNotContain("mode=editzone&amp;id=", rita.Html)
        Assert.DoesNotContain("chkdelete", rita.Html)
    End Sub
End Class
