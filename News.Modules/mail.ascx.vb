' Lets a visitor email a news item link: a valid submit reads z and n from the request, loads
' News(n) for its name, builds an HTML body and mails it to the entered address.
Imports System.Web.UI.WebControls

Public Class Mail
	Inherits BaseUserControl

	Protected WithEvents txtname As TextBox
	Protected WithEvents txtemail As TextBox
	Protected WithEvents message As Label
	Protected WithEvents cmdsubmit As Button

    Public Sub Page_Init(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Init
        ' The click posts back only if the client Check() returns true.
        cmdsubmit.Attributes.Add("onClick", "return Check()")
        cmdsubmit.DataBind()
    End Sub

    Public Sub Send(ByVal Sender As Object, ByVal E As EventArgs) Handles cmdsubmit.Click
        If Page.IsValid Then
            Dim z As Integer = CInt(Request.Params("z"))
            Dim n As Integer = CInt(Request.Params("n"))
            Dim msg As String = ""
            Dim c As New News(n)
            ' The typed name is HTML-encoded because the body is HTML.
            msg += Resources.GetString("txtmailhello") + " " + Server.HtmlEncode(txtname.Text) + "<br><br>"
            msg += Resources.GetString("txtmailyourfriend") + " " + c.Name + "<br>"
            ' For z=3 and n=12, both href and link text end in /DetailsNews.NET.aspx?z=3&n=12.
            msg += Resources.GetString("txtmaildetails") + " <a href=""" + Settings.ApplicationUrl + "/DetailsNews.NET.aspx?z=" + CStr(z) + "&n=" + CStr(n) + """>" + Settings.ApplicationUrl + "/DetailsNews.NET.aspx?z=" + CStr(z) + "&n=" + CStr(n) + "</a>"
            Try
                ' Success text is set first, so if SendMail throws, the catch replaces it with the
                ' error text.
                message.Text = Resources.GetString("txtmailsendsuccess")
                Settings.SendMail(txtemail.Text, Settings.SiteName, msg)
            Catch ex As Exception
                message.Text = Resources.GetString("txtmailsenderror")
            End Try
        End If
    End Sub

End Class
