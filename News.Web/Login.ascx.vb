Imports System.Web.UI.WebControls
Imports System.Web.HttpResponse
Imports System.Web.Security

Public Class Login
 Inherits BaseUserControl

 '-----------------------------------------------------------------------------------------------
 Protected WithEvents cmdsubmit As Button
 Protected WithEvents message As Label
 Protected WithEvents txtpassword As TextBox
 Protected WithEvents txtusername As TextBox
 Protected WithEvents chkremember As CheckBox

 '-----------------------------------------------------------------------------------------------
 Public Sub Page_Init(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Init

  ' Users already in role "1" go to news mode; False leaves the response open, so the bindings
  ' below still run.
  If Context.User.IsInRole("1") Then
   Response.Redirect("Default.aspx?mode=news", False)
  End If

  cmdsubmit.DataBind
  chkremember.DataBind

 End Sub
 '-----------------------------------------------------------------------------------------------
 Public Sub LoginReporter(ByVal Sender As Object, ByVal E As EventArgs) Handles cmdsubmit.Click

  If Page.IsValid Then
   Dim reporterid As Int32
   Dim r As New Reporter
   ' LoginReporter returns an id: any value above zero means success, and zero or less shows the
   ' error text.
   reporterid = r.LoginReporter(txtusername.Text, txtpassword.Text)

   If reporterid > 0 Then
    ' The cookie name joins the username, a hyphen and the id, so "ann" with id 7 gives "ann-7";
    ' the checkbox makes the cookie persistent.
    FormsAuthentication.SetAuthCookie(txtusername.Text & "-" & reporterid, chkremember.Checked)
    Response.Redirect("Default.aspx?mode=setup", False)
   Else
    message.Text = Resources.GetString("txtloginmessageloginerror")
   End If


  End If

 End Sub

 '-----------------------------------------------------------------------------------------------


End Class
