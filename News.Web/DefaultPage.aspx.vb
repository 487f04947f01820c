' Works as a single host page that picks one admin user control from the "mode" request value and
' hands it to AddModule together with ContentHolder. Page_Load decides whether a mode is present,
' and ProcessQueryMode maps each known mode to an .ascx path under Admin. An absent or unknown
' mode falls back to the login control. LoadModule and AddModule come from BasePage.
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class DefaultPage
    Inherits BasePage

    Protected WithEvents ContentHolder As PlaceHolder

    Sub Page_Load(ByVal Sender As Object, ByVal E As EventArgs) Handles MyBase.Load

        ' Request.Params also searches form, cookie and server values besides the query string.
        ' With no mode at all, the login control is shown.
        If Request.Params("mode") IsNot Nothing Then
            ProcessQueryMode(Request.Params("mode").ToString)
        Else
            'Default user control
            Dim myControl As Control = LoadModule("Admin/Login.ascx")
            AddModule(ContentHolder, CType(myControl, UserControl))
        End If
    End Sub

    Private Sub ProcessQueryMode(ByVal Query As String)
        Dim mycontrol As Control
        ' Matching is exact and, under the default Option Compare Binary, case-sensitive, so
        ' "EditNews" reaches Case Else and shows login.
        Select Case Query
            Case "editnews"
                mycontrol = LoadModule("Admin/EditNews.ascx")
            Case "editzone"
                mycontrol = LoadModule("Admin/EditZone.ascx")
            Case "editreporter"
                mycontrol = LoadModule("Admin/EditReporter.ascx")
            Case "zones"
                mycontrol = LoadModule("Admin/Zones.ascx")
            Case "reporters"
                mycontrol = LoadModule("Admin/Reporters.ascx")
            Case "setup"
                mycontrol = LoadModule("Admin/Setup.ascx")
            Case "login"
                mycontrol = LoadModule("Admin/Login.ascx")
            Case "logout"
                mycontrol = LoadModule("Admin/Logout.ascx")
            Case "email"
                mycontrol = LoadModule("Admin/Email.ascx")
            Case "reporter"
                mycontrol = LoadModule("Admin/Reporter.ascx")
            Case "logs"
                mycontrol = LoadModule("Admin/Logs.ascx")
            Case "news"
                mycontrol = LoadModule("Admin/News.ascx")
            Case "upload"
                mycontrol = LoadModule("Admin/Upload.ascx")
            Case Else
                mycontrol = LoadModule("Admin/Login.ascx")
        End Select

        ' CType throws InvalidCastException if the loaded control is not a UserControl.
        AddModule(ContentHolder, CType(mycontrol, UserControl))
    End Sub
End Class
