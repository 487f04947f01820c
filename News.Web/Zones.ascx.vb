Imports System.Web.UI.WebControls

Public Class Zones
 Inherits BaseUserControl

 '-----------------------------------------------------------------------------------------------

 Protected WithEvents dgzones As DataGrid
 Protected WithEvents cmdsubmit As Button

 '-----------------------------------------------------------------------------------------------

 Public Sub Page_Init(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Init

  ' Users outside role "1" go to login mode, and the True argument ends the response.
  If Not Context.User.IsInRole("1") Then
   Response.Redirect("Default.aspx?mode=login", True)
  End If

  ' Outside role "3", grid columns 2 and 3 and the delete button are hidden before any binding.
  If Not Context.User.IsInRole("3") Then
   dgzones.Columns(2).Visible = False
   dgzones.Columns(3).Visible = False
   cmdsubmit.Visible = False
  End If

  ' If the user cancels the browser confirm, the click returns false and no postback reaches
  ' DeleteZones.
  cmdsubmit.Attributes.Add("onClick", "javascript:return confirm('" & Resources.GetString("btnzonesdeletealert") & "');")
  cmdsubmit.DataBind()

 End Sub
 '-----------------------------------------------------------------------------------------------
 Public Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load

  If Not Page.IsPostBack Then

   Dim zones As New ZoneCollection
   dgzones.DataSource = zones
   dgzones.DataBind

   ' An empty collection hides the button even for role "3".
   If zones.Count = 0 Then
    cmdsubmit.Visible = False
   End If
  End If
 End Sub
 '-----------------------------------------------------------------------------------------------
 Public Sub DeleteZones(ByVal Sender As Object, ByVal E As EventArgs) Handles cmdsubmit.Click

  If Page.IsValid Then

   Dim chkdelete As CheckBox
   Dim currentzone As Zone

   ' Every row must hold a chkdelete checkbox, whose ToolTip carries the zone key; a new Zone
   ' instance performs each deletion.
   For Each dgi As DataGridItem In dgzones.Items
    chkdelete = dgi.FindControl("chkdelete")

    If chkdelete.Checked Then
     currentzone = New Zone
     currentzone.DeleteZone(chkdelete.ToolTip)
    End If

   Next

   ' The redirect runs even when nothing was checked, so the grid is always rebuilt from current
   ' data.
   Response.Redirect("Default.aspx?mode=zones", False)

  End If

 End Sub

 '-----------------------------------------------------------------------------------------------


End Class
