''' <summary>
''' Produces a JavaScript snippet that writes a zone's latest news as an HTML table into whatever
''' page includes it. Page_Load loads the zone from the z parameter and formats up to the zone's
''' NewsNumber items with the zone's font settings. Query flags can hide parts of each item. The
''' whole table is then escaped into a single-quoted document.write call and sent with
''' Response.Write. Nothing is written when z is not numeric or the zone has no news.
''' </summary>
Public Class Show
    Inherits BasePage

    Sub Page_Load(Sender As System.Object, E As System.EventArgs) Handles MyBase.Load

        If Not Page.IsPostBack Then
            If IsNumeric(Request.Params("z")) Then

                Dim zoneId, shown As Integer
                Dim n As News
                Dim c As NewsCollection

                zoneId = CType(Request.Params("z"), Integer)
                Dim z As New Zone(zoneId, True)
                c = z.ZoneNews
                Dim strTable As String

                If c.Count > 0 Then


                    shown = c.Count
                    ' Caps the count at the zone's limit, so with 12 items and NewsNumber 5 only
                    ' items 0 to 4 are built.
                    If shown > z.NewsNumber Then shown = z.NewsNumber


                    Dim headline, readMore As String

                    ' Build news.net =====================================================================================
                    For j As Integer = 0 To shown - 1

                        n = c.Item(j)

                        ' add thumb to summary
                        If Len(n.Thumbnail) > 0 Then
                            ' The item's own fields are overwritten with their HTML forms, so the
                            ' code below can join Thumbnail, Summary and Source directly into the
                            ' markup.
                            n.Thumbnail = "<img align=""left"" src=""" & _
                            Settings.ApplicationUrl & "/images/Thumbnail/" & n.Thumbnail & """ width=""65"" alt=""" & _
                            n.Name & """ align=""left"">"
                        End If

                        If Len(n.Summary) > 0 Then
                            n.Summary = "<br><font face=" & z.FontName & " color=" & z.FontColor & " size=" & z.FontSize & ">" & _
                            n.Summary & "</font>"
                        End If

                        If Len(n.Source) > 0 Then
                            n.Source = "<br><font face=" & z.FontName & " color=" & z.FontColor & " size=" & _
                                        z.FontSize & "><i>" & n.Source & "</i></font>"
                        End If

                        ' Each of these flags hides its part only for the exact text "false"; any
                        ' other value, or a missing flag, keeps the part.
                        If Request.Params("ss") = "false" Then ' do not show summary
                            n.Summary = ""
                        End If

                        If Request.Params("ssource") = "false" Then ' do not show sources
                            n.Source = ""
                        End If

                        If Request.Params("st") = "false" Then ' do not show thumbnail
                            n.Thumbnail = ""
                        End If

                        ' Build link
                        If Len(n.Link) > 0 Or Len(n.Description) > 0 Then

                            ' Items with a link or a description get a headline and a read-more
                            ' link, both pointing at the details page for this zone and item;
                            ' other items get plain underlined text and no read-more.
                            headline = "<font face=" & z.FontName & " color=" & z.FontColor & " size=" & z.FontSize & _
                            "><a href=" & _
                            Settings.ApplicationUrl & "/DetailsNews.net.aspx?z=" & zoneId & "&n=" & n.Id & ">" & _
                            n.Thumbnail & _
                            "<u>" & _
                            n.Name & "</u></a></font>" & _
                            n.Source

                            ' build readmore
                            readMore = "<br><font face=" & z.FontName & " color=" & z.FontColor & " size=" & z.FontSize & _
                            "><a href=" & _
                            Settings.ApplicationUrl & "/DetailsNews.net.aspx?z=" & zoneId & "&n=" & n.Id & _
                            "><u>" & Resources.GetString("txtnewsnetreadmore") & "</u></a></font>"

                        Else

                            headline = n.Thumbnail & _
                            "<font face=" & z.FontName & " color=" & z.FontColor & " size=" & z.FontSize & _
                            "><u>" & _
                            n.Name & "</u></font>" & _
                            n.Source

                            readMore = ""

                        End If

                        If Request.Params("rm") = "false" Then ' do not show readmore
                            readMore = ""
                        End If

                        ' List ===========================================================
                        If Request.Params("sh") = "true" Then
                            ' When sh is "true", each item becomes a 20%-wide cell, and the
                            ' wrapping below puts all the cells in a single row so the items sit
                            ' side by side.
                            strTable = strTable & "<td valign=""top"" align=""left"" width=""20%"">" & headline & n.Summary & readMore & "</td>"
                        Else
                            ' In the default layout every item gets a full-width row of its own.
                            strTable = strTable & " <tr>" & vbCrLf
                            strTable = strTable & "<td align=""left"" width=""100%"">" & headline & n.Summary & readMore & "</td>"
                            strTable = strTable & " </tr>" & vbCrLf
                        End If

                    Next j

                    If Request.Params("sh") = "true" Then
                        strTable = "<table cellpadding=""2"" cellspacing=""2"" align=""center"" width=""100%""><tr>" & strTable & "</tr></table>" & vbCrLf
                    Else
                        strTable = "<table cellpadding=""2"" cellspacing=""2"" align=""center"" width=""100%"">" & strTable & "</table>" & vbCrLf
                    End If

                    ' Escapes the table for a single-quoted JavaScript string; backslashes go
                    ' first so the backslashes added by the later replacements are not doubled.
                    strTable = Replace(strTable, "\", "\\")
                    ' Turning / into \/ means no literal "</" reaches the output, so a closing tag
                    ' such as </td> cannot end an enclosing script element.
                    strTable = Replace(strTable, "/", "\/")
                    ' Line breaks from the row markup become \n, which keeps the string literal on
                    ' one line.
                    strTable = Replace(strTable, vbCrLf, "\n")
                    strTable = Replace(strTable, ControlChars.Quote, "\" & ControlChars.Quote)
                    ' Single quotes must be escaped because the literal is delimited by them, so a
                    ' name like O'Brien becomes O\'Brien.
                    strTable = Replace(strTable, Chr(39), "\" & Chr(39))

                    strTable = "document.write('" & strTable & "');"

                    ' The snippet is written during Load, so it comes before the markup produced
                    ' by Render.
                    Response.Write(strTable)

                End If

            End If

        End If

    End Sub

    Protected Overrides Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter)
        writer.WriteLine("")
        writer.WriteLine("<!-- *************************************************** --> ")
        writer.WriteLine("")
        writer.WriteLine("")
        writer.WriteLine("<!-- *************************************************** -->")
        writer.WriteLine("")
        MyBase.Render(writer)
    End Sub
End Class
