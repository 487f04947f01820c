' Base page offering a Resources accessor, the per-request NewsSettings, and helpers to load a
' user control and place it, with view state bound to the user name.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class BasePage
    Inherits Page

    Public ReadOnly Property Resources() As Resources
        Get
            ' A new Resources object is built on every access.
            Return New Resources
        End Get
    End Property

    Public ReadOnly Property Settings() As NewsSettings
        Get
            ' Yields Nothing unless NewsSettings was stored in this request's Items earlier.
            Return CType(Context.Items("NewsSettings"), NewsSettings)
        End Get
    End Property

#Region "Protected Methods"

    Protected Overrides Sub OnInit(ByVal e As System.EventArgs)
        MyBase.OnInit(e)

        'Security 
        ViewStateUserKey = User.Identity.Name

    End Sub

    ' LoadModule
    Public Function LoadModule(ByVal strpath As String) As UserControl
        Return CType(Me.LoadControl(strpath), UserControl)
    End Function

    ' AddModule
    Public Sub AddModule(ByVal TemplatePlaceHolder As PlaceHolder, ByVal TemplateUserControl As UserControl)
        TemplatePlaceHolder.Controls.Add(TemplateUserControl)
    End Sub

#End Region

End Class
