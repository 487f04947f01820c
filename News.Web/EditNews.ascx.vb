Imports System.Collections.Specialized
Imports Microsoft.VisualBasic
Imports System.Web.Mail
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls
Imports News.Components


''' <summary>
''' Edits a single news item. With no "id" parameter the page creates an item; with one it loads,
''' updates or deletes that item and its zone links. Access is settled by roles "1", "2" and "3" of
''' the signed-in user, whose Identity.Name holds a reporter id.
''' </summary>
Public Class EditNews
    Inherits BaseUserControl

#Region " Controls "
		
    Protected WithEvents message As Label
	Protected WithEvents txtname As TextBox
	Protected WithEvents txtsource As TextBox
	Protected WithEvents txtthumbnail As TextBox
	Protected WithEvents txtlink As TextBox
	Protected WithEvents cmdsubmitsave As Button
	Protected WithEvents txtsummary As FreeTextBoxControls.FreeTextBox
	Protected WithEvents cmdsubmitupdate As Button
	Protected WithEvents ddlsday As DropDownList
	Protected WithEvents cmdsubmitdelete As Button
	Protected WithEvents ddlsmonth As DropDownList
	Protected WithEvents ddlsyear As DropDownList
	Protected WithEvents ddleday As DropDownList
	Protected WithEvents ddlemonth As DropDownList
	Protected WithEvents ddleyear As DropDownList
    Protected WithEvents ddlisactive As DropDownList
    Protected WithEvents lbzones As ListBox
	Protected WithEvents trusers As HtmlTableRow
	Protected WithEvents ddlusers As DropDownList
	Protected WithEvents txtdescription As FreeTextBoxControls.FreeTextBox
        
#End Region

#Region " Events "
	
    ''' <summary>
    ''' Init runs before Load and before any button click. Users without role "1" are redirected,
    ''' and the response ends here because of the True argument.
    ''' </summary>
    Sub Page_Init(Sender As Object, E As EventArgs) Handles MyBase.Init
	If Not Context.User.IsInRole("1") Then
		Response.Redirect("Default.aspx?mode=login", True)
	End If
	
	' Any "id" value, even a non-numeric one, switches the page to edit mode here. Page_Load,
	' however, only loads an item when the id is numeric.
	If Request.Params("id") Is Nothing
	trusers.Visible = false
	cmdsubmitupdate.Visible = false
	cmdsubmitdelete.Visible = false
	Else
		cmdsubmitsave.Visible = false
	End If
	
	
	 
	' Both editors use the same helper files under ApplicationUrl. The summary gets a short
	' toolbar with no gallery button, while the description can insert images from the gallery.
	txtsummary.ButtonPath = Settings.ApplicationUrl + "/freetextcontrol/images/"   
	txtsummary.HelperFilesPath = Settings.ApplicationUrl + "/freetextcontrol/"
	txtsummary.ImageGalleryPath = "/Images"   
	txtsummary.RemoveServerNameFromUrls = False
	txtsummary.ToolbarLayout = "ParagraphMenu,FontFacesMenu, FontSizesMenu, Bold, Italic, Underline," & _
                           "Superscript, Subscript ; JustifyLeft, JustifyRight, JustifyCenter, JustifyFull ; " & _
                           "CreateLink, Unlink"
                           
	txtdescription.ButtonPath = Settings.ApplicationUrl + "/freetextcontrol/images/"
	txtdescription.HelperFilesPath = Settings.ApplicationUrl + "/freetextcontrol/"
	txtdescription.ImageGalleryPath = "/Images"
	txtdescription.RemoveServerNameFromUrls = False
	txtdescription.ToolbarLayout = "ParagraphMenu, FontFacesMenu, FontSizesMenu, Bold, Italic, " & _
		 "Underline, Strikethrough, Superscript, Subscript|InsertImageFromGallery," & _
		 " CreateLink, Unlink, RemoveFormat, JustifyLeft, JustifyRight, " & _
		 "JustifyCenter, JustifyFull;BulletedList, NumberedList, Indent, Outdent|Cut, Copy," & _
		 " Paste, Delete;Undo, Redo, Print, ieSpellCheck, SymbolsMenu, InsertRule, InsertDate," & _
		 " InsertTime, WordCount" 
	 
	' The click posts back only when the client function Check() returns true.
	cmdsubmitsave.Attributes.Add("onClick", "return Check()")
	cmdsubmitupdate.Attributes.Add("onClick", "return Check()")
	' The confirm text comes from a resource key. Cancelling the dialog makes the handler return
	' false, so no postback happens.
	cmdsubmitdelete.Attributes.Add("onClick", "javascript:return confirm('" & Resources.GetString("btneditnewsdeletealert") & "');")
	
	'Bind controls to datasource
	cmdsubmitsave.DataBind()
	cmdsubmitupdate.DataBind()
	cmdsubmitdelete.DataBind()
	
	End Sub

    ''' <summary>
    ''' There are two paths. With a numeric id the access check runs on every request and the fields
    ''' are filled only on the first one. With no id, only the first request fills the date lists
    ''' with today. On postbacks the posted values are left in place for the click handlers.
    ''' </summary>
    Sub Page_Load(Sender As Object, E As EventArgs) Handles MyBase.Load
		If IsNumeric(Request.Params("id")) Then
		Dim NewsId as Integer = CInt(Request.Params("id"))
			
			
		Dim currentNews As New News(NewsId)
		
		' A user with role "1" but not role "2" is sent to the news list if the item belongs to
		' someone else, or if it is theirs but already active. Because this check also runs on
		' postback, a page opened while the item was inactive can no longer update or delete it
		' once it goes live.
		If (Context.User.IsInRole("1") And Not Context.User.IsInRole("2") And currentNews.ReporterId <> CDbl(Context.User.Identity.Name)) Or (Context.User.IsInRole("1") And Not Context.User.IsInRole("2") And currentNews.ReporterId = CDbl(Context.User.Identity.Name) And currentNews.IsActive) Then
			Response.Redirect("Default.aspx?mode=news", True)
		End If
		
		If Not Page.IsPostBack Then
		Dim currentreporter As Reporter
		' For the user's own item, the reporter is taken from Context.Items("Reporter"). Otherwise
		' the item's owner is loaded by id, so the zone list shows the owner's zones.
		If currentNews.ReporterId = CDbl(Context.User.Identity.Name) Then
			currentreporter = Context.Items("Reporter")
		Else
			currentreporter = New Reporter(currentNews.ReporterId)
		End If
		
		If Context.User.IsInRole("2") And Not Context.User.IsInRole("3") Then
			
		End If
		
		txtname.Text = currentNews.Name
		txtsource.Text = currentNews.Source
		
		'Fill DropDownLists
		ddlsday.DataSource = GetDays()
		' SelectedValue is set before DataBind. The list keeps the value and applies it once the
		' items exist. Binding a NameValueCollection yields its keys, so text and value are both
		' strings such as "3".
		ddlsday.SelectedValue = Day(currentNews.StartDate)
		ddlsday.DataBind()
		
		ddlsmonth.DataSource = GetMonths()
		ddlsmonth.SelectedValue = Month(currentNews.StartDate)
		ddlsmonth.DataBind()
		
			
		ddlsyear.DataSource = GetYears()
		ddlsyear.SelectedValue = Year(currentNews.StartDate)
		ddlsyear.DataBind()
		
		ddleday.DataSource = GetDays()
		ddleday.SelectedValue = Day(currentNews.EndDate)
		ddleday.DataBind()
		
		
		ddlemonth.DataSource = GetMonths()
		ddlemonth.SelectedValue = Month(currentNews.EndDate)
		ddlemonth.DataBind()
		
		
		ddleyear.DataSource = GetYears()
		ddleyear.SelectedValue = Year(currentNews.EndDate)
		ddleyear.DataBind()
		
		' The Boolean becomes "True" or "False", and that text is matched against the list's item
		' values.
		ddlisactive.SelectedValue = currentNews.IsActive
		
		txtsummary.Text = currentNews.Summary
		txtdescription.Text = currentNews.Description
		txtthumbnail.Text = currentNews.Thumbnail
		txtlink.Text = currentNews.Link
		
		' zones
		If Not Context.User.IsInRole("3") Then
			'only admin sees all zones...editor only theirs
			lbZones.DataSource = currentreporter.ReporterZones
		Else
			' This branch applies to role "3". It binds a ZoneCollection created with no
			' arguments.
			Dim zones As New ZoneCollection
			lbZones.DataSource = zones
		End If
		
		
		' The reporter row stays visible only for roles "2" and "3", so they can reassign an item.
		If Not Context.User.IsInRole("2") And Not Context.User.IsInRole("3") Then
			trusers.Visible = false
		Else
			Dim ReporterCol As New ReporterCollection
			Dim reporterFound As Boolean = False
			Dim reporterIndex As Integer
			' The scan checks that the owner is among the reporters before selecting them. Binding
			' a list with a SelectedValue that is not among its items throws.
			For reporterIndex = 0 to ReporterCol.Count - 1
				If ReporterCol(reporterIndex).Id = currentNews.ReporterId Then
					reporterFound = true
				End If
			Next reporterIndex
			ddlusers.DataSource = ReporterCol
			ddlusers.DataTextfield = "name"
			If reporterFound = true Then
				ddlusers.SelectedValue = currentNews.ReporterId
			End If
			' Binding fields may be set after SelectedValue, because nothing is applied until
			' DataBind.
			ddlusers.DataValuefield = "Id"
			ddlusers.DataBind()
		End If
		
		'bind listbox with zones
		lbZones.DataTextfield = "Name"
		lbZones.DataValuefield = "Id"
		lbZones.DataBind()
		
		'Create category-zone associations
		Dim reporterzone As ListItem
		Dim i As Integer
		' Each listbox zone is compared with each of the item's zones by Id. A zone the item has
		' but the listbox lacks is not shown at all.
		For Each reporterzone In lbZones.Items
			Dim zone As Zone
			For i = 0 To currentNews.NewsZones.Count - 1
				zone = currentNews.NewsZones(i)
				If CDbl(reporterzone.Value) = zone.Id Then
					reporterzone.Selected() = True
				End If
			Next
		Next
		End If
		ElseIf Not Page.IsPostBack Then
			'Fill DropDownLists
			ddlsday.DataSource = GetDays()
			' On the first request for a new item, both start and end default to today.
			ddlsday.SelectedValue = Day(Now())
			ddlsday.DataBind()
			
			ddlsmonth.DataSource = GetMonths()
			ddlsmonth.SelectedValue = Month(Now())
			ddlsmonth.DataBind()
			
				
			ddlsyear.DataSource = GetYears()
			ddlsyear.SelectedValue = Year(Now())
			ddlsyear.DataBind()
			
			ddleday.DataSource = GetDays()
			ddleDay.SelectedValue = Day(Now())
			ddleday.DataBind()
			
			
			ddlemonth.DataSource = GetMonths()
			ddlemonth.SelectedValue = Month(Now())
			ddlemonth.DataBind()
			
			
			ddleyear.DataSource = GetYears()
			ddleyear.SelectedValue = Year(Now())
			ddleyear.DataBind()
			
			
			' New items offer the same zone choice by role, always taken from the signed-in
			' reporter.
			If Not Context.User.IsInRole("3") Then
			'only admin sees all zones...editor only theirs
			Dim currentreporter As Reporter
			currentreporter = Context.Items("Reporter")
			lbZones.DataSource = currentreporter.ReporterZones
			Else
				Dim zones As New ZoneCollection
				lbZones.DataSource = zones
			End If
			
		'bind listbox with zones
		lbZones.DataTextfield = "Name"
		lbZones.DataValuefield = "Id"
		lbZones.DataBind()
		End If
		
    End Sub
	
	''' <summary>
	''' This handler creates an item, links it to every ticked zone and then mails editors and
	''' administrators.
	''' </summary>
	Sub Save(Sender As Object, E As EventArgs) Handles cmdsubmitsave.Click
	 
		If Page.IsValid  Then
			
			Dim newsItem As New News
			'Determine IsActive
			Dim isActive As Boolean = false
			
			' Only roles "2" and "3" can set the active flag. Everyone else saves inactive items
			' whatever the list posts.
			If Context.User.IsInRole("2") or Context.User.IsInRole("3") Then
	    	
				isActive = CBool(ddlisactive.SelectedValue)
			
			End If
			
			' The mail body is the name, source, summary and description, each followed by "<br>".
			Dim body as String
			body += txtname.Text & "<br>"
			body += txtsource.Text & "<br>"
			body += txtsummary.Text & "<br>"
			body += txtdescription.Text & "<br>"
			
		Try
			' The date is built as day/month/year and parsed by CDate. An impossible date, such as
			' day 31 of month 2, throws, and the catch then shows the save error.
			Dim StartDate As DateTime = CDate(ddlsday.SelectedValue & "/" & ddlsmonth.SelectedValue & "/" & ddlsyear.SelectedValue & " 00:00:00")
			Dim EndDate As DateTime = CDate(ddleday.SelectedValue & "/" & ddlemonth.SelectedValue & "/" & ddleyear.SelectedValue & " 00:00:00")
			' The owner is the signed-in user, whose Identity.Name is parsed as the reporter id.
			newsItem.InsertNews(txtname.Text, txtsource.Text, StartDate, EndDate, txtsummary.Text, txtdescription.Text, txtthumbnail.Text, txtlink.Text, isActive, CInt(Context.User.Identity.Name))
			message.Text = Resources.GetString("txteditnewsmessagesavesuccess")
			
			'deal with zone collection
			Dim reporterzone As ListItem
			' Zone links are written only after InsertNews succeeds. An exception there skips the
			' zones and the mails.
			For Each reporterzone In lbZones.Items
				If reporterzone.Selected = True Then
				' newscategory(-1...it is doing an insert into the table
					newsitem.InsertNewsZones(-1, CInt(reporterzone.Value))
				End If
			Next reporterzone
			
			' Mail goes out only after the item and its zones are stored.
			NotifyEditors(body)
			NotifyAdministrators(body)
		
		 Catch exc As Exception
				' The localized error is followed by the full exception text.
				message.Text = Resources.GetString("txteditnewsmessagesaveerror") & " " & exc.ToString
			  End Try
			
		End If
		
    End Sub
	
	''' <summary>
	''' This handler rewrites the item named by "id", then replaces its zone links.
	''' </summary>
	Sub Update(Sender As Object, E As EventArgs) Handles cmdsubmitupdate.Click
	
	
	'Update News
		
		If Page.IsValid Then
			
			Dim newsItem As New News
			Dim newsId as Integer = CInt(Request.Params("id"))
		
			
			'Determine IsActive
			Dim isActive As Boolean = false
			' The owner defaults to the signed-in user and the flag to inactive. So for a user
			' without roles "2" and "3", updating always leaves the item inactive and owned by
			' them.
			Dim reporterId As Integer
			
			reporterId = CInt(Context.User.Identity.Name)
	    	
			' Roles "2" and "3" take the owner from the reporter list and the flag from the active
			' list.
			If Context.User.IsInRole("2") or Context.User.IsInRole("3") Then
	    	
				reporterId = CInt(ddlusers.SelectedValue)
				isActive = CBool(ddlisactive.SelectedValue)
			
			End If
			
			Try
				Dim StartDate As DateTime = CDate(ddlsday.SelectedValue & "/" & ddlsmonth.SelectedValue & "/" & ddlsyear.SelectedValue & " 00:00:00")
				Dim EndDate As DateTime = CDate(ddleday.SelectedValue & "/" & ddlemonth.SelectedValue & "/" & ddleyear.SelectedValue & " 00:00:00")
				' The links are replaced rather than merged: all of them are deleted, then each
				' ticked zone is inserted again. For example, ticking only one of two zones leaves
				' that one.
				newsItem.UpdateNews(txtname.Text, txtsource.Text, StartDate, EndDate, txtsummary.Text, txtdescription.Text, txtthumbnail.Text, txtlink.Text, isActive, reporterId, newsId)
				'delete all zone associations so that you can add them back next
				newsItem.DeleteNewsZones(newsId)
				
				
				' If a later zone insert throws, the catch overwrites this success message.
				message.Text = Resources.GetString("txteditnewsmessageupdatesuccess")
				
				'deal with zone collection
				Dim reporterzone As ListItem
				For Each reporterzone In lbZones.Items
					If reporterzone.Selected = True Then
					' newscategory(-1...it is doing an insert into the table
						newsitem.InsertNewsZones(newsId, CInt(reporterzone.Value))
					End If
				Next reporterzone
			
			 Catch exc As Exception
				message.Text = Resources.GetString("txteditnewsmessageupdateerror") & " " & exc.ToString
			  End Try
		End If
		
    
	End Sub

    ''' <summary>
    ''' Page_Load runs its access check before this click, so a blocked user is redirected before
    ''' anything is deleted.
    ''' </summary>
    Sub Delete(Sender As Object, E As EventArgs) Handles cmdsubmitdelete.Click
        
       If Page.IsValid Then
        
		' Request.Params looks names up without regard to case, so "Id" finds the "id" parameter.
		Dim NewsId As Integer = CInt(Request.Params("Id"))
		Dim NewsItem As New News()
        
		Try
			message.Text = Resources.GetString("txteditnewsmessagedeletesuccess")
			' The success text is set before deleting. If DeleteNews throws, the catch replaces
			' it.
			NewsItem.DeleteNews(NewsId)
			' Passing False does not end the response. This keeps the redirect from raising an
			' abort exception inside the Try.
			Response.Redirect("Default.aspx?mode=news", False)
	           
		Catch exc As Exception
			message.Text = Resources.GetString("txteditnewsmessagedeleteerror")
		End Try
        
       End If
	
    End Sub
	
#End Region

#Region " Private Methods "

	''' <summary>
	''' Gives 1 to 31 for every month, with each Integer added as a string key and value. Impossible
	''' days are rejected later by CDate.
	''' </summary>
	Private Function GetDays() As NameValueCollection
	
		Dim days As New NameValueCollection
		Dim i As Integer
		For i = 1 To 31
			days.Add(i, i)
		Next i
		
		Return days
		
	End Function
	
	Private Function GetMonths() As NameValueCollection
	
		Dim months As New NameValueCollection
		Dim i As Integer
		For i = 1 To  12
			months.Add(i, i)
		Next i
		
		Return months
		
	End Function
	
	''' <summary>
	''' Gives 101 years, from 50 before to 50 after the current one. An item dated outside this
	''' range makes DataBind throw, because its year is not among the items.
	''' </summary>
	Private Function GetYears() As NameValueCollection
	
		Dim years As New NameValueCollection
		Dim i As Integer
		For i = Year(Now) - 50 To Year(Now) + 50
			years.Add(i, i)
		Next i
		
		Return Years
		
	End Function
	''' <summary>
	''' Sends mail only when the setting is on. ReporterCollection(False) serves only to call
	''' GetAllEditors, whose result replaces it.
	''' </summary>
	Private Sub NotifyEditors(mailBody as String)
		If Settings.NotifyEditors = true Then
	
			Dim editors As New ReporterCollection(False)
			editors = editors.GetAllEditors
			Dim editor As Reporter
			
			Dim i As Integer
			
			For i = 0 To editors.Count - 1
				editor = editors(i)
				' Each mail has its own Try, so a failing address neither stops the others nor is
				' reported.
				Try
				
				Settings.SendMail(editor.Email, Settings.SiteName, Resources.GetString("txteditnewsmailmessage") & mailBody)

				Catch exc As Exception
				'No email configured or error occured
				End Try
			Next
		
		End If
	End Sub
	''' <summary>
	''' Mirrors NotifyEditors for the collection given by GetAllAdministrators, under its own
	''' setting.
	''' </summary>
	Private Sub NotifyAdministrators(mailBody as String)
		If Settings.NotifyAdministrators = true Then
	
			Dim administrators As New ReporterCollection(False)
			administrators = administrators.GetAllAdministrators
			Dim administrator As Reporter
			
			Dim i As Integer
			
			For i = 0 To administrators.Count - 1
				administrator = administrators(i)
				Try
				
				Settings.SendMail(administrator.Email, Settings.SiteName, Resources.GetString("txteditnewsmailmessage") & mailBody)

				Catch exc As Exception
				'No email configured or error occured
				End Try
			Next
		
		End If
	End Sub
#End Region
End Class
