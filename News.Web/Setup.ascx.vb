' Lets a user in role "3" view and change site-wide settings: company and site names, URLs, the
' contact address, mail server credentials and notification flags. Page_Load copies the current
' Settings values into the form on the first request. UpdateSettings sends every field back in a
' single UpdateNewsSettings call and reports success or the exception text in the message label.
Imports System.Web.UI.WebControls

Public Class Setup
    Inherits BaseUserControl

    Protected WithEvents message As Label
    Protected WithEvents txtcompanyname, txtwebsitename, txtwebsiteurl, txtapplicationurl, txtemail, txtmailserver, txtmailusername, txtmailpassword As TextBox
    Protected WithEvents chkmailauthentication, chknotifyeditors, chknotifyadministrators As CheckBox
    Protected WithEvents cmdsubmit As Button

    Public Sub Page_Init(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Init
        ' Only role "3" may continue. The redirect ends the response for everyone else.
        If Not Context.User.IsInRole("3") Then Response.Redirect("Default.aspx?mode=login", True)

        chkmailauthentication.DataBind()
        chknotifyeditors.DataBind()
        chknotifyadministrators.DataBind()
        ' The client-side Check() runs before the postback, and a false result cancels it.
        cmdsubmit.Attributes.Add("onClick", "return Check()")
        cmdsubmit.DataBind()
    End Sub

    Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load
        ' Loading only when not a postback keeps submitted edits from being replaced by the stored
        ' values.
        If Not Page.IsPostBack Then
            txtcompanyname.Text = Settings.CompanyName
            txtwebsitename.Text = Settings.SiteName
            txtwebsiteurl.Text = Settings.SiteUrl
            txtapplicationurl.Text = Settings.ApplicationUrl
            txtemail.Text = Settings.Email

            txtmailserver.Text = Settings.mailServer
            chkmailauthentication.Checked = Settings.RequiresAuthentication
            txtmailusername.Text = Settings.mailUsername
            txtmailpassword.Text = Settings.mailPassword

            chknotifyeditors.Checked = Settings.NotifyEditors
            chknotifyadministrators.Checked = Settings.NotifyAdministrators
        End If
    End Sub

    Public Sub UpdateSettings(ByVal Sender As Object, ByVal E As EventArgs) Handles cmdsubmit.Click
        Try
            ' Values are passed by position, so their order must follow UpdateNewsSettings's
            ' parameters. The Text and Checked values of all eleven controls are sent on each
            ' submit.
            Settings.UpdateNewsSettings(txtcompanyname.Text, txtwebsitename.Text, txtwebsiteurl.Text, txtapplicationurl.Text, txtemail.Text, txtmailserver.Text, chkmailauthentication.Checked, txtmailusername.Text, txtmailpassword.Text, chknotifyeditors.Checked, chknotifyadministrators.Checked)

            message.Text = Resources.GetString("txtsetupmessagesuccess")
        Catch Ex As Exception
            ' The full exception text, stack trace included, is appended to the localized error
            ' message.
            message.Text = Resources.GetString("txtsetupmessageerror") & " " & Ex.ToString
        End Try
    End Sub
End Class
