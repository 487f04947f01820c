Imports System.Web.Security

Public Class Logout
 Inherits BaseUserControl
 '-----------------------------------------------------------------------------------------------
 Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load

  ' This runs on every load: it clears the auth cookie, but the current request keeps its
  ' identity.
  FormsAuthentication.SignOut
  Response.Redirect("Default.aspx?mode=login", False)

 End Sub
End Class
