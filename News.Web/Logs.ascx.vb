Imports System.Web.UI.WebControls

Public Class Logs
 Inherits BaseUserControl

 '-----------------------------------------------------------------------------

 Protected WithEvents message As Label
 Protected WithEvents dg As DataGrid
 Protected WithEvents cmdsubmit As Button


 Public Sub Page_Init(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Init

  ' Users outside role "1" go to login mode, and the response ends there.
  If Not Context.User.IsInRole("1") Then
   Response.Redirect("Default.aspx?mode=login", True)
  End If
  cmdsubmit.DataBind
  ' If the user cancels the browser confirm, onclick returns false, so no postback happens and
  ' DeleteLog runs only after a confirmation.
  cmdsubmit.Attributes.Add("onClick", "javascript:return confirm('" & Resources.GetString("btnlogsdeletealert") & "');")

 End Sub


 '------------------------------------------------------------------------------------------
 Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load

  If Not Page.IsPostBack Then

   ' LoadLog is called twice with the same name; the grid and button appear only when it returns
   ' something.
   If Log.LoadLog("Log.xml.resources") IsNot Nothing Then
    dg.DataSource = Log.LoadLog("Log.xml.resources")
    dg.DataBind
    cmdsubmit.Visible = True
   End If

   ' Outside role "3", the button and the first grid column are hidden, whether or not a log
   ' loaded.
   If Not Context.User.IsInRole("3") Then
    cmdsubmit.Visible = False
    dg.Columns(0).Visible = False
   End If
  End If


 End Sub

 Public Sub DeleteLog(ByVal Sender As Object, ByVal E As EventArgs) Handles cmdsubmit.Click
  Dim chkdelete As CheckBox
  Dim i As Int32 = 0

  Dim dgi As DataGridItem
  For Each dgi In dg.Items
   ' Every row must hold a chkdelete checkbox, and its ToolTip carries the key passed to
   ' Log.DeleteLog.
   chkdelete = dgi.FindControl("chkdelete")
   If chkdelete.Checked Then
    Log.DeleteLog(chkdelete.ToolTip)
    i = i + 1
   End If
  Next

  ' The page reloads only after at least one deletion; the fresh request rebinds the grid, since
  ' Page_Load binds only on first load.
  If i > 0 Then
   Response.Redirect("Default.aspx?mode=logs", False)
  End If

 End Sub
 '------------------------------------------------------------------------------------------
End Class
