Imports System
Imports System.Web.UI.WebControls
Imports News.Components

Public Class EditReporter
    Inherits BaseUserControl

    Protected WithEvents message As Label
    Protected WithEvents txtname As TextBox
    Protected WithEvents txtemail As TextBox
    Protected WithEvents txtusername As TextBox
    Protected WithEvents txtpassword As TextBox
    Protected WithEvents txtsignature As TextBox
    Protected WithEvents txtphone As TextBox
    Protected WithEvents txtaddress As TextBox
    Protected WithEvents ddlstatus As DropDownList
    Protected WithEvents ddllanguages As DropDownList
    Protected WithEvents lbreporterzones As ListBox
    Protected WithEvents cmdsubmitsave As Button
    Protected WithEvents cmdsubmitupdate As Button
    Protected WithEvents cmdsubmitdelete As Button

    ''' <summary>
    ''' Runs before Load on every request, including postbacks. It sends users who are not in role
    ''' "1" to the login page, then limits editing to the user's own record unless they are in role
    ''' "3". Finally it sets which buttons show and which fields can be edited.
    ''' </summary>
    Sub Page_Init(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Init
        If (Context.User.IsInRole("1")=False) Then
            Response.Redirect("Default.aspx?mode=login", True)
        End If

        ' Passes only when the "id" parameter equals the signed-in identity's name or the user is
        ' in role "3". A request with no id compares as an empty string, so it passes without role
        ' "3" only if the name is also empty.
        If ((Request.Params("id") = Context.User.Identity.Name) = False And (Context.User.IsInRole("3")=False)) Then
            Response.Redirect("Default.aspx?mode=login", True)
        End If

        ' With no id the form creates a reporter and shows only Save. With an id it edits that
        ' reporter and shows Update and Delete instead.
        If Request.Params("id") Is Nothing Then
            cmdsubmitupdate.Visible=False
            cmdsubmitdelete.Visible=False
        Else
            cmdsubmitsave.Visible=False
        End If

        ' Users outside role "3" may change their own details but not the username, status or zone
        ' assignments, and may not delete.
        If (Context.User.IsInRole("3")=False) Then
            txtusername.Enabled=False
            ddlstatus.Enabled=False
            lbreporterzones.Enabled=False
            cmdsubmitdelete.Visible=False
        End If

        ' The client-side Check() must return true or the postback is cancelled. The Delete button
        ' instead asks the user to confirm with a localized message.
        cmdsubmitsave.Attributes.Add("onClick", "return Check()")
        cmdsubmitupdate.Attributes.Add("onClick", "return Check()")
        cmdsubmitdelete.Attributes.Add("onClick", "javascript:return confirm('" & Resources.GetString("btneditreporterdeletealert") & "');")
        cmdsubmitsave.DataBind()
        cmdsubmitupdate.DataBind()
        cmdsubmitdelete.DataBind()
    End Sub

    Sub Page_Load(Sender As Object, E As EventArgs) Handles MyBase.Load
        ' Fills the form only on the first request, so on postbacks the handlers read the values
        ' the user typed, kept through view state.
        If Not page.IsPostBack Then
            ' A missing or non-numeric id goes to the blank-form branch below.
            If IsNumeric(Request.Params("id")) = True Then
                Dim reporterid As integer = CInt(Request.Params("id"))

                Dim currentReporter as Reporter
                ' For the user's own record, this reuses the Reporter object stored in
                ' Context.Items under "Reporter". Other ids are loaded by constructing Reporter
                ' with the id.
                If Request.Params("id") = Context.User.Identity.Name Then
                    currentReporter = CType(Context.Items("Reporter"), Reporter)
                Else
                    currentReporter = New Reporter(reporterid)
                End If

                txtname.text = currentReporter.Name
                txtemail.text = currentReporter.Email
                txtusername.text = currentReporter.Username
                txtsignature.text = currentReporter.Signature
                txtphone.text = currentReporter.Phone
                txtaddress.text = currentReporter.Address
                ddlstatus.selectedvalue = currentReporter.Status
                ' Languages are bound before SelectedValue is set on the next lines, so the
                ' reporter's language can be matched to a list item.
                ddllanguages.datasource = Resources.GetSupportedLanguages
                ddllanguages.databind()
                ddllanguages.selectedvalue = currentReporter.Language

                Dim zones as ZoneCollection = new ZoneCollection()
                lbreporterzones.datasource = zones
                lbreporterzones.datatextfield="Name"
                lbreporterzones.datavaluefield="Id"
                lbreporterzones.databind()

                Dim item As ListItem
                Dim i as integer
                ' Checks every list item against every assigned zone. For example, with items
                ' valued 1, 2 and 3 and assigned zone Ids 2 and 3, items 2 and 3 end up selected.
                ' The values are compared as numbers through CDbl.
                For Each item In lbreporterzones.Items
                    For i = 0 To currentReporter.ReporterZones.Count-1
                        Dim currentZone As Zone
                        currentZone = currentReporter.ReporterZones(i)

                        If CDbl(item.value) = currentZone.Id Then
                            item.selected = True
                        End If
                    Next
                Next
            Else
                ' New reporter: the language and zone lists are bound with nothing preselected.
                Dim zones as ZoneCollection = new ZoneCollection()

                ddllanguages.datasource = Resources.GetSupportedLanguages
                ddllanguages.databind()

                lbreporterzones.datasource = zones
                lbreporterzones.datatextfield="Name"
                lbreporterzones.datavaluefield="Id"
                lbreporterzones.databind()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The success text is set first so that any exception replaces it with the error text. If a
    ''' zone insert fails, the reporter row already inserted stays in place. Each zone is inserted
    ''' with -1 as the reporter id.
    ''' </summary>
    Sub Save(Sender As Object, E As EventArgs) Handles cmdsubmitsave.Click
        If Page.IsValid Then
            Dim currentReporter As Reporter = New Reporter()

            Try
                message.Text = Resources.GetString("txteditreportermessagesavesuccess")
                currentReporter.InsertReporter(txtname.Text,txtemail.Text,txtusername.Text,txtpassword.Text,ddlstatus.SelectedItem.Value,txtsignature.Text,txtphone.Text,txtaddress.Text,ddllanguages.SelectedItem.Value)

                Dim item As ListItem
                For Each item In lbreporterzones.Items
                    If item.Selected = True Then
                        currentReporter.InsertReporterZones(-1,CInt(item.value))
                    End If
                Next
            Catch ex As Exception
                message.Text = Resources.GetString("txteditreportermessagesaveerror") & " " & ex.ToString()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Zone links are deleted first and then re-added from the current selection, so deselected
    ''' zones drop out. If a later step throws, the deletions stay done.
    ''' </summary>
    Sub Update(Sender As Object, E As EventArgs) Handles cmdsubmitupdate.Click
        If Page.IsValid Then
            Dim reporterid as integer = CInt(Request.Params("id"))

            Dim currentReporter As Reporter = New Reporter()

            Try
                currentReporter.DeleteReporterZones(reporterid)
                ' A blank password box keeps the stored password, which is read by loading the
                ' reporter again by id.
                currentReporter.UpdateReporter(txtname.Text,txtemail.Text,txtusername.Text,If(txtpassword.Text = "", New Reporter(reporterid).Password, txtpassword.Text),ddlstatus.SelectedItem.Value,txtsignature.Text,txtphone.Text,txtaddress.Text,ddllanguages.SelectedItem.Value,reporterid)

                Dim item As ListItem
                For Each item In lbreporterzones.Items
                    If item.Selected = True Then
                        currentReporter.InsertReporterZones(reporterid,CInt(item.value))
                    End If
                Next
                message.Text = Resources.GetString("txteditreportermessageupdatesuccess")
            Catch ex As Exception
                message.Text = Resources.GetString("txteditreportermessageupdateerror") & " " & ex.ToString()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Deletes the reporter named by the "id" parameter and returns to the reporter list.
    ''' </summary>
    Sub Delete(Sender as Object, E As EventArgs) Handles cmdsubmitdelete.Click
        If Page.IsValid Then
            Dim currentReporter As Reporter = New Reporter()
            Dim reporterid as integer = CInt(Request.Params("id"))

            Try
                currentReporter.DeleteReporter(reporterid)
                message.Text = Resources.GetString("txteditreportermessagedeletesuccess")
                ' Passing False to Redirect avoids the ThreadAbortException that ending the
                ' response would raise, which the Catch below would otherwise report as a delete
                ' error.
                Response.redirect("Default.aspx?mode=reporters", false)
            Catch ex As Exception
                message.Text = Resources.GetString("txteditreportermessagedeleteerror") & " " & ex.ToString()
            End Try
        End If
    End Sub
End Class
