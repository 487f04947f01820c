''' <summary>
''' Publishes a zone's news as an RSS feed. On the first request with a numeric z parameter, the
''' page loads that zone and binds its news to the repeater, but only when the zone has RSS enabled.
''' FormatForXML escapes values for XML text, and Render writes a comment banner before the normal
''' output.
''' </summary>
Public Class Rss
    Inherits BasePage
    Protected WithEvents rrss As System.Web.UI.WebControls.Repeater
    Public z As Zone
    Public i As Integer

    Sub Page_Load(Sender As System.Object, E As System.EventArgs) Handles MyBase.Load
        If Not Page.IsPostBack Then

            If IsNumeric(Request.Params("z")) Then
                i = CType(Request.Params("z"), Integer)
                z = New Zone(i, True)
                If z.RssEnabled = True Then
                    rrss.DataSource = z.ZoneNews
                    rrss.DataBind()
                End If
            End If
        End If
    End Sub

    Function FormatForXML(ByVal input As Object) As String
        Dim result As String = input.ToString
        ' Ampersands are escaped first, because done later the & inside &quot;, &lt; and the other
        ' entities would itself become &amp;quot; and so on.
        result = Replace(result, "&", "&amp;")
        result = Replace(result, """", "&quot;")
        result = Replace(result, "'", "&apos;")
        result = Replace(result, "<", "&lt;")
        result = Replace(result, ">", "&gt;")
        Return result
    End Function

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)

        writer.WriteLine("<!-- *************************************************** --> ")
        writer.WriteLine("")
        writer.WriteLine("")
        writer.WriteLine("<!-- *************************************************** -->")
        writer.WriteLine("")
        MyBase.Render(writer)
    End Sub

End Class
