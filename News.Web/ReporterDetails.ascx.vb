Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class ReporterDetails
 Inherits BaseUserControl

 '-----------------------------------------------------------------------------

 Protected r As Reporter

 '-----------------------------------------------------------------------------

 Public Sub Page_Init(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Init

  If Not Context.User.IsInRole("1") Then
   Response.Redirect("Default.aspx?mode=login", True)
  End If

  ' This is a string comparison with the identity name, so anyone outside role "3" may open only
  ' their own id; a missing id never matches and redirects.
  If Request.Params("id") <> Context.User.Identity.Name And Not Context.User.IsInRole("3") Then
   Response.Redirect("Default.aspx?mode=login", True)
  End If

 End Sub
 '-----------------------------------------------------------------------------
 Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load

  If Not Page.IsPostBack Then

   ' A non-numeric id leaves r as Nothing.
   If IsNumeric(Request.Params("id")) Then
    ' For the user's own id, the reporter already in Context.Items is reused; any other id builds
    ' a new Reporter from the id string.
    If Request.Params("id") = Context.User.Identity.Name Then

     r = Context.Items.Item("Reporter")
    Else
     r = New Reporter(Request.Params("id"))
    End If
   End If


  End If

 End Sub
 '-----------------------------------------------------------------------------

End Class
