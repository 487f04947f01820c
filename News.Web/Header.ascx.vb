Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class Header
 Inherits BaseUserControl

 '-----------------------------------------------------------------------------------------------

 Protected WithEvents headeradminlinks As HtmlTableRow
 Protected WithEvents headeruserlinks As HtmlTableRow
 Protected WithEvents hypnews As HyperLink
 Protected WithEvents hypaddnews As HyperLink
 Protected WithEvents hypzones As HyperLink
 Protected WithEvents hypaddzone As HyperLink
 Protected WithEvents hypreporters As HyperLink
 Protected WithEvents hypaddreporter As HyperLink
 Protected WithEvents hypemail As HyperLink
 Protected WithEvents hyplogs As HyperLink
 Protected WithEvents hypsetup As HyperLink
 Protected WithEvents hyplogout As HyperLink
 Protected WithEvents hyplogin As HyperLink

 '-----------------------------------------------------------------------------------------------

 Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load

  ' Binding and role-based changes happen only on the first request; on postback, link text and
  ' visibility come back from view state.
  If Not Page.IsPostBack Then

   ' Each link is bound on its own so that the binding expressions in its markup resolve.
   hypnews.DataBind
   hypaddnews.DataBind
   hypzones.DataBind
   hypaddzone.DataBind
   hypreporters.DataBind
   hypaddreporter.DataBind
   hypemail.DataBind
   hyplogs.DataBind
   hypsetup.DataBind
   hyplogout.DataBind
   hyplogin.DataBind

   ' Stays 0 for anonymous visitors, so their profile link ends in id=0.
   Dim reporterid As Int32 = 0

   If Request.IsAuthenticated Then
    headeradminlinks.Visible = True
    ' CInt needs Identity.Name to be numeric; a non-numeric name throws here.
    reporterid = CInt(Context.User.Identity.Name)
   Else
    headeruserlinks.Visible = True
   End If

   ' This covers anyone outside role "3", including anonymous visitors: they get personal link
   ' texts, a reporters link to their own page, and no add-zone, add-reporter or setup links.
   If Not Context.User.IsInRole("3") Then
    hypnews.Text = Resources.GetString("hypheadermynews")
    hypreporters.Text = Resources.GetString("hypheadermyprofile")
    hypreporters.NavigateUrl = "~/Default.aspx?mode=reporter&id=" & reporterid
    hypemail.Text = Resources.GetString("hypheaderemailadmins")
    hypaddzone.Visible = False
    hypaddreporter.Visible = False
    hypsetup.Visible = False
   End If

  End If

 End Sub
 '-----------------------------------------------------------------------------------------------

End Class
