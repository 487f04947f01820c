' Gives user controls the same Resources accessor and request-scoped NewsSettings lookup that
' BasePage gives pages.
Imports System.Web.UI

Public Class BaseUserControl
    Inherits UserControl

    Public ReadOnly Property Resources() As Resources
        Get
            Return New Resources
        End Get
    End Property

    Public ReadOnly Property Settings() As NewsSettings
        Get
            Return CType(Context.Items("NewsSettings"), NewsSettings)
        End Get
    End Property

End Class
