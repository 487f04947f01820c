' Stand-in for the FreeTextBox rich text editor, which no registry serves: a multi-line text box
' that keeps the editor settings the news editor gives it and posts its text as typed.
Imports System.Web.UI.WebControls

Namespace Global.FreeTextBoxControls
    Public Class FreeTextBox
        Inherits TextBox

        Public Property ButtonPath As String
        Public Property HelperFilesPath As String
        Public Property ImageGalleryPath As String
        Public Property RemoveServerNameFromUrls As Boolean
        Public Property ToolbarLayout As String

        Public Sub New()
            TextMode = TextBoxMode.MultiLine
        End Sub
    End Class
End Namespace
