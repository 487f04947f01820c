''' <summary>
''' Loads one news item from the numeric z and n parameters. It copies the item's fields and the
''' site settings into public fields for the control's markup to display, including the zone's RSS
''' feed address. An item whose Link is longer than 8 characters is redirected to that link; because
''' False lets the request continue, the fields are still filled.
''' </summary>
Public Class Template
    Inherits BaseUserControl

    Public SiteName As String
    Public SiteUrl As String
    Public ApplicationUrl As String
    Public NewsName As String
    Public Source As String
    Public Summary As String
    Public description As String
    Public ReadTimes As Integer
    Public ThumbNail As String
    Public Email As String
    Public RssFeed As String
    Public StartDate As Date
    Public EndDate As Date

    Sub Page_Load(Sender As System.Object, E As System.EventArgs) Handles MyBase.Load

        If IsNumeric(Request.Params("z")) And IsNumeric(Request.Params("n")) Then

            Dim n As New News(CType(Request.Params("z"), Integer), CType(Request.Params("n"), Integer))

            If Len(n.Link) > 8 Then
                Response.Redirect(n.Link, False)
            End If

            SiteName = Settings.SiteName
            SiteUrl = Settings.SiteUrl
            ApplicationUrl = Settings.ApplicationUrl
            NewsName = n.Name
            Source = n.Source
            Summary = n.Summary
            description = n.Description
            ReadTimes = n.Clicks
            ' Thumbnail becomes an absolute address even when the item has no thumbnail.
            ThumbNail = Settings.ApplicationUrl & "/Images/Thumbnail/" & n.Thumbnail
            Email = Settings.Email
            RssFeed = Settings.ApplicationUrl & "/Rss.aspx?z=" & Request.Params("z")
            StartDate = n.StartDate
            EndDate = n.EndDate
        End If
    End Sub
End Class
