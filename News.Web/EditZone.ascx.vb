' Lets a user in role "3" create, edit or delete a zone's display settings. Page_Init gates access
' and chooses which buttons appear from whether an "id" is present. Page_Load fills the form from
' a Zone on the first request only. Save, Update and Delete pass the form values to the matching
' Zone method and report the outcome in the message label. GetTemplates supplies the template list
' from the .ascx files in the Template folder.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Web.UI.WebControls

Public Class EditZone
    Inherits BaseUserControl

    Protected WithEvents message As Label
    Protected WithEvents txtname, txtdescription, txtnewsnumber As TextBox
    Protected WithEvents ddltemplate, ddlfontname, ddlfontsize As DropDownList
    Protected WithEvents txtfontcolor As TextBox
    Protected WithEvents chkrssenabled As CheckBox
    Protected WithEvents cmdsubmitsave As Button
    Protected WithEvents cmdsubmitupdate As Button
    Protected WithEvents cmdsubmitdelete As Button

    Public Sub Page_Init(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Init
        ' Global.asax grants role "3" only to reporters with Administrator status. Passing True
        ' ends the response, so none of the code below runs for other users.
        If Not Context.User.IsInRole("3") Then Response.Redirect("Default.aspx?mode=login", True)

        ' Only the presence of id is tested here. A present id shows Update and Delete, and a
        ' missing id shows Save alone.
        If Request.Params("id") Is Nothing Then
            cmdsubmitupdate.Visible = False
            cmdsubmitdelete.Visible = False
        Else
            cmdsubmitsave.Visible = False
        End If

        ' Save and Update first run the client-side Check(). A false result cancels the postback.
        cmdsubmitsave.Attributes.Add("onClick", "return Check()")
        cmdsubmitupdate.Attributes.Add("onClick", "return Check()")
        ' Choosing Cancel in the confirm dialog stops the delete postback.
        cmdsubmitdelete.Attributes.Add("onClick", "javascript:return confirm('" & Resources.GetString("btneditzonedeletealert") & "');")

        ' Binding runs in Init on every request, including postbacks, so these controls' binding
        ' expressions are resolved before Load.
        chkrssenabled.DataBind()
        cmdsubmitsave.DataBind()
        cmdsubmitupdate.DataBind()
        cmdsubmitdelete.DataBind()
    End Sub

    Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load
        ' Filling the form only on the first request keeps the user's posted edits from being
        ' overwritten.
        If Not Page.IsPostBack Then
            ' IsNumeric guards the CInt below. A non-numeric id leaves the form blank with only
            ' the template list bound.
            If IsNumeric(Request.Params("id")) Then
                Dim Zoneid As Integer
                Zoneid = CInt(Request.Params("id"))

                Dim myZone As New Zone(Zoneid)

                txtname.Text = myZone.Name
                txtdescription.Text = myZone.Description
                txtnewsnumber.Text = myZone.NewsNumber
                ' The value is assigned before the list has items. ListControl holds it and
                ' applies it at DataBind, which throws if no bound item matches.
                ddltemplate.SelectedValue = myZone.Template

                ' Binding a NameValueCollection enumerates its keys, so each item's text and value
                ' are both the file name.
                ddltemplate.DataSource = GetTemplates()
                ddltemplate.DataBind()

                ddlfontname.SelectedValue = myZone.FontName
                ddlfontsize.SelectedValue = myZone.FontSize
                txtfontcolor.Text = myZone.FontColor

                chkrssenabled.Checked = myZone.RssEnabled
            Else
                ddltemplate.DataSource = GetTemplates()
                ddltemplate.DataBind()
            End If
        End If
    End Sub

    Public Sub Save(ByVal Sender As Object, ByVal E As EventArgs) Handles cmdsubmitsave.Click
        If Page.IsValid Then
            Dim myZone As New Zone
            Try
                myZone.InsertZone(txtname.Text, txtdescription.Text, txtnewsnumber.Text, ddltemplate.SelectedValue, ddlfontname.SelectedValue, ddlfontsize.SelectedValue, txtfontcolor.Text, chkrssenabled.Checked)

                message.Text = Resources.GetString("txteditzonemessagesavesuccess")
            Catch Ex As Exception
                message.Text = Resources.GetString("txteditzonemessagesaveerror") & " " & Ex.ToString
            End Try
        End If
    End Sub

    Public Sub Update(ByVal Sender As Object, ByVal E As EventArgs) Handles cmdsubmitupdate.Click
        If Page.IsValid Then
            Dim myZone As New Zone
            Dim Zoneid As Integer
            ' This conversion sits outside the Try, so a missing or non-numeric id raises an
            ' unhandled exception instead of setting the message.
            Zoneid = CInt(Request.Params("id"))

            Try
                myZone.UpdateZone(txtname.Text, txtdescription.Text, txtnewsnumber.Text, ddltemplate.SelectedValue, ddlfontname.SelectedValue, ddlfontsize.SelectedValue, txtfontcolor.Text, chkrssenabled.Checked, Zoneid)

                message.Text = Resources.GetString("txteditzonemessageupdatesuccess")
            Catch Ex As Exception
                message.Text = Resources.GetString("txteditzonemessageupdateerror") & " " & Ex.ToString
            End Try
        End If
    End Sub

    Public Sub Delete(ByVal Sender As Object, ByVal E As EventArgs) Handles cmdsubmitdelete.Click
        If Page.IsValid Then
            Dim myZone As New Zone
            Dim Zoneid As Integer
            Zoneid = CInt(Request.Params("id"))

            Try
                myZone.DeleteZone(Zoneid)

                message.Text = Resources.GetString("txteditzonemessagedeletesuccess")
                ' False lets the page finish, but the browser then goes to the zones list, so the
                ' success text is never seen.
                Response.Redirect("Default.aspx?mode=zones", False)
            Catch Ex As Exception
                message.Text = Resources.GetString("txteditzonemessagedeleteerror") & " " & Ex.ToString
            End Try
        End If
    End Sub

    Private Function GetTemplates() As NameValueCollection
        ' The relative "Template/" path is mapped against the requesting page's folder, because
        ' the control runs inside that page.
        Dim myDirInfo As New DirectoryInfo(Server.MapPath("Template/"))
        Dim myCol As New NameValueCollection
        Dim myFile As FileInfo

        For Each myFile In myDirInfo.GetFiles("*.ascx")
            myCol.Add(myFile.Name, myFile.Name)
        Next

        Return myCol
    End Function
End Class
