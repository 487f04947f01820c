Imports System.Web.UI.WebControls

Public Class Email
 Inherits BaseUserControl

 '-----------------------------------------------------------------------------------------------
 Protected r As Reporter
 Protected WithEvents message As Label
 Protected WithEvents lbemails As ListBox
 Protected WithEvents txtmessage As TextBox
 Protected WithEvents cmdsubmitsend As Button

 '-----------------------------------------------------------------------------------------------

 Public Sub Page_Init(ByVal sender As Object, ByVal E As EventArgs) Handles MyBase.Init

  ' Anyone outside role "1" is sent to login mode, and the True argument ends the response, so
  ' nothing after this line runs for them.
  If Not Context.User.IsInRole("1") Then
   Response.Redirect("Default.aspx?mode=login", True)
  End If
  ' Only the button is data-bound, which resolves binding expressions in its own markup without
  ' rebinding the whole control.
  cmdsubmitsend.DataBind

 End Sub
 '-----------------------------------------------------------------------------------------------
 Public Sub Page_load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load

  ' The list is filled only on the first request; on postback the ListBox restores its items and
  ' selections from view state, and Send reads those.
  If Not Page.IsPostBack Then

   r = Context.Items.Item("Reporter")
   Dim reporters As ReporterCollection

   ' Role "3" users get every reporter from the parameterless collection; all others get only what
   ' GetAllAdministrators returns from a collection built with False.
   If Context.User.IsInRole("3") Then
    reporters = New ReporterCollection
    lbemails.DataSource = reporters
   Else
    reporters = New ReporterCollection(False)
    lbemails.DataSource = reporters.GetAllAdministrators
   End If

   ' Each entry shows a Name and carries an Email as its value, which Send uses as the recipient.
   lbemails.DataTextField = "Name"
   lbemails.DataValueField = "Email"
   lbemails.DataBind

  End If

 End Sub
 '-----------------------------------------------------------------------------------------------
 Public Sub Send(ByVal Sender As Object, ByVal E As EventArgs) Handles cmdsubmitsend.Click

  If Page.IsValid Then
   Dim li As ListItem
   r = Context.Items.Item("Reporter")

   Try

    ' One mail is sent per selected entry, from the current reporter's Email; with nothing
    ' selected, no mail is sent but the success text still shows.
    For Each li In lbemails.Items
     If li.Selected Then
      Settings.SendMail(r.Email, li.Value, Settings.SiteName, txtmessage.Text)
     End If
    Next
    message.Text = Resources.GetString("txtemailmessagesendsuccess")
   Catch ex As Exception
    ' A failure stops the loop, so recipients earlier in the list have already been mailed, and
    ' the exception text is appended to the error message.
    message.Text = Resources.GetString("txtemailmessagesenderror") & ex.ToString
   End Try
  End If

 End Sub
End Class
