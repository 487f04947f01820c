''' <summary>
''' Lists news 25 per page in a grid and lets users who hold role "3" delete the items they check.
''' Page_Init redirects anyone lacking role "1" to the login view and hides the delete column and
''' button from anyone lacking role "3". Page_Load fills the grid for the requested page. DeleteNews
''' removes each checked row's item and then returns to the news view.
''' </summary>
Public Class AllNews
    Inherits BaseUserControl
    Protected WithEvents dgnews As System.Web.UI.WebControls.DataGrid
    Protected WithEvents message As System.Web.UI.WebControls.Label
    Protected WithEvents cmdsubmit As System.Web.UI.WebControls.Button

    Sub Page_Init(Sender As System.Object, E As System.EventArgs) Handles MyBase.Init

        If Not Context.User.IsInRole("1") Then
            ' Passing False lets the request continue, which is why Page_Load and DeleteNews check
            ' role "1" again.
            Response.Redirect("Default.aspx?mode=login", False)
        End If

        ' Security for editing News
        If Not Context.User.IsInRole("3") Then
            dgnews.Columns(5).Visible = False
            cmdsubmit.Visible = False
        End If

        ' The browser's confirm dialog cancels the postback when the user declines.
        cmdsubmit.Attributes.Add("onClick", "javascript:return confirm('" & Resources.GetString("btnnewsdeletealert") & "');")
        cmdsubmit.DataBind()

    End Sub

    Sub Page_Load(Sender As System.Object, E As System.EventArgs) Handles MyBase.Load


        If Not Context.User.IsInRole("1") Then
            Exit Sub
        End If

        Dim p As Integer = 0

        If IsNumeric(Request.Params("page")) Then
            ' The page parameter is 1-based, so page=3 gives index 2.
            p = CType(Request.Params("page"), Double) - 1
        End If

        Dim n As New NewsCollection(p, 25)
        If n.Total = 0 Then
            cmdsubmit.Visible = False
            message.Text = Resources.GetString("txtnewsnonews")
        Else
            message.Text = Resources.GetString("txtnewsnewsnumber") & " :: " & n.Total
            dgnews.DataSource = n
            dgnews.DataBind()
        End If
    End Sub

    Sub DeleteNews(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles cmdsubmit.Click
        Dim Selected As System.Web.UI.WebControls.CheckBox
        Dim Dg As System.Web.UI.WebControls.DataGridItem
        Dim n As News
        If Page.IsValid AndAlso Context.User.IsInRole("1") AndAlso Context.User.IsInRole("3") Then
            For Each Dg In dgnews.Items
                ' Each row's chkdelete checkbox carries its news id in ToolTip.
                Selected = Dg.FindControl("chkdelete")
                If Selected.Checked = True Then
                    n = New News
                    n.DeleteNews(CType(Selected.ToolTip, Integer))
                End If
            Next Dg
            Response.Redirect("Default.aspx?mode=news", False)
        End If
    End Sub
End Class
