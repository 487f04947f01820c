Imports System
Imports System.Web.UI.WebControls
Imports News.Components

Public Class Reporters
    Inherits BaseUserControl
    Protected WithEvents dgreporters As DataGrid
    Protected WithEvents cmdsubmit As Button

    ''' <summary>
    ''' Requires role "1". For users without role "3" it hides grid columns 4 and 5 and the delete
    ''' button, and it adds a confirmation prompt to the button.
    ''' </summary>
    Sub Page_Init(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Init
        If (Context.User.IsInRole("1")=False) Then
            Response.Redirect("Default.aspx?mode=login", True)
        End If

        If (Context.User.IsInRole("3")=False) Then
            dgreporters.Columns(4).Visible = False
            dgreporters.Columns(5).Visible = False
            cmdsubmit.Visible = False
        End If

        cmdsubmit.Attributes.Add("onClick", "javascript:return confirm('" & Resources.GetString("btnreportersdeletealert") & "');")
        cmdsubmit.DataBind()
    End Sub

    ''' <summary>
    ''' Rebinds the full reporter list on every load, postbacks included.
    ''' </summary>
    Sub Page_Load(Sender As Object, E As EventArgs) Handles MyBase.Load
        Dim reporterList as ReporterCollection = New ReporterCollection()
        dgreporters.DataSource = reporterList
        dgreporters.DataBind()

        ' With no rows there is nothing to delete, so the button is hidden.
        If reporterList.Count = 0 Then
            cmdsubmit.Visible = False
        End If
    End Sub

    Sub DeleteReporters(Sender As Object, E As EventArgs) Handles cmdsubmit.Click
        If Page.IsValid Then
            Dim item As DataGridItem
            Dim chkdelete As CheckBox
            ' Each row's "chkdelete" checkbox holds that reporter's id in its ToolTip. Each
            ' checked row is deleted one at a time.
            For Each item In dgreporters.Items
                chkdelete = CType(item.FindControl("chkdelete"),CheckBox)

                If chkdelete.Checked = True Then
                    Dim currentReporter As Reporter = New Reporter()
                    currentReporter.DeleteReporter(CInt(chkdelete.ToolTip))
                End If
            Next
            ' Redirects so the list is reloaded without the deleted reporters.
            Response.Redirect("Default.aspx?mode=reporters", False)
        End If
    End Sub
End Class
