''' <summary>
''' Accepts an image upload from a popup window and saves it as a thumbnail. Page_Init sends users
''' without role "1" to the login view. Save checks the file's MIME type and extension and stores
''' the file under images/thumbnail, using a name cleaned by StripBadCharacters. It then registers a
''' script that hands that name to the opener window and closes the popup.
''' </summary>
Public Class Upload
    Inherits BaseUserControl
    Protected WithEvents cmdsubmitsave As System.Web.UI.WebControls.Button
    Protected message As System.Web.UI.WebControls.Label
    Protected file As System.Web.UI.HtmlControls.HtmlInputFile


    Sub Page_Init(Sender As System.Object, E As System.EventArgs) Handles MyBase.Init
        ' Security check
        If Not Context.User.IsInRole("1") Then
            Response.Redirect("Default.aspx?mode=login", False)
        End If
        cmdsubmitsave.DataBind()
    End Sub

    Public Sub Save(ByVal Sender As System.Object, ByVal E As System.EventArgs) Handles cmdsubmitsave.Click

        If Page.IsValid AndAlso Context.User.IsInRole("1") Then

            ' Image Types
            If (file.PostedFile.ContentType <> "image/pjpeg" And file.PostedFile.ContentType <> "image/jpeg" And file.PostedFile.ContentType <> "image/gif" And file.PostedFile.ContentType <> "image/bmp") Or Array.IndexOf(New String() {".jpg", ".jpeg", ".gif", ".bmp"}, System.IO.Path.GetExtension(StripBadCharacters(file.PostedFile.FileName))) < 0 Then
                message.Text = Resources.GetString("txtuploadmessageerror")
            Else
                Dim Script As String
                ' The script calls getfile on the opener, so this control expects to run in a
                ' window opened by a page that defines that function.
                Script = "<script language=""JavaScript"">opener.getfile('" & StripBadCharacters(file.PostedFile.FileName) & "');self.close();</script>"
                ' The saved name matches the one passed to getfile because both come from the same
                ' cleaning.
                file.PostedFile.SaveAs(Server.MapPath("images/thumbnail/") & StripBadCharacters(file.PostedFile.FileName))
                Page.RegisterClientScriptBlock("script", Script)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Keeps only the part after the last backslash, turns spaces into underscores and lowercases
    ''' the result. It then replaces &amp; with "and" and each listed symbol or accented letter with
    ''' "_". Dots survive, so the extension stays. For example, "C:\Docs\Tom &amp; Jerry (1).GIF"
    ''' gives "tom_and_jerry__1_.gif".
    ''' </summary>
    Private Function StripBadCharacters(ByVal strFileName As String) As String
        Dim fix As String


        'seperate filename from path
        fix = LCase(Replace(Mid(strFileName, InStrRev(strFileName, "\") + 1), " ", "_"))

        'replace chars here
        fix = Replace(fix, "&", "and")
        fix = Replace(fix, "č", "_")
        fix = Replace(fix, "ć", "_")
        fix = Replace(fix, "ž", "_")
        fix = Replace(fix, "đ", "_")
        fix = Replace(fix, "š", "_")
        fix = Replace(fix, "!", "_")
        fix = Replace(fix, """", "_")
        fix = Replace(fix, "#", "_")
        fix = Replace(fix, "$", "_")
        fix = Replace(fix, "%", "_")
        fix = Replace(fix, "/", "_")
        fix = Replace(fix, "(", "_")
        fix = Replace(fix, ")", "_")
        fix = Replace(fix, "=", "_")
        fix = Replace(fix, "?", "_")
        fix = Replace(fix, "*", "_")
        fix = Replace(fix, "'", "_")
        fix = Replace(fix, "\", "_")
        fix = Replace(fix, "|", "_")
        fix = Replace(fix, "[", "_")
        fix = Replace(fix, "]", "_")
        fix = Replace(fix, "ł", "_")
        fix = Replace(fix, "ß", "_")
        fix = Replace(fix, "¤", "_")
        fix = Replace(fix, "÷", "_")
        fix = Replace(fix, "×", "_")
        fix = Replace(fix, "€", "_")
        fix = Replace(fix, "@", "_")
        fix = Replace(fix, "{", "_")
        fix = Replace(fix, "}", "_")
        fix = Replace(fix, "§", "_")
        fix = Replace(fix, "~", "_")
        fix = Replace(fix, "ˇ", "_")
        fix = Replace(fix, "^", "_")
        fix = Replace(fix, "˘", "_")
        fix = Replace(fix, "°", "_")
        fix = Replace(fix, "˛", "_")
        fix = Replace(fix, "`", "_")
        fix = Replace(fix, "˙", "_")
        fix = Replace(fix, "´", "_")
        fix = Replace(fix, "˝", "_")
        fix = Replace(fix, "¨", "_")
        fix = Replace(fix, "¸", "_")
        fix = Replace(fix, "Ł", "_")
        fix = Replace(fix, "ł", "_")

        StripBadCharacters = fix
    End Function

End Class
