' Replaces the standard server-side form so that every render writes a fixed HTML comment banner
' before the form's own markup.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Public Class Form

    Inherits HtmlForm
    Public Sub New()
    End Sub

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        writer.WriteLine("<!-- *************************************************** --> ")
        writer.WriteLine("<!--")
        writer.WriteLine("             Copyright (c) 2005")
        writer.WriteLine("             Author :: John Sample")
        writer.WriteLine("             E-mail :: john.sample@mail.example")
        writer.WriteLine("             Web :: http://www.webapps.example")
        writer.WriteLine("-->")
        writer.WriteLine("<!-- *************************************************** -->")
        writer.WriteLine("")
        ' Calling the base renderer last puts the banner ahead of the opening form tag in the page
        ' output.
        MyBase.Render(writer)
    End Sub
End Class
