<%@ Page Inherits="News.Rss" ContentType="text/xml" %>
<rss version="2.0">
<channel>
<title><%= FormatForXML(Settings.SiteName) %></title>
<link><%= FormatForXML(Settings.ApplicationUrl) %></link>
<description><%= FormatForXML(Settings.CompanyName) %></description>
<asp:Repeater id="rrss" runat="server"><ItemTemplate>
<item>
<title><%# FormatForXML(DataBinder.Eval(Container.DataItem, "Name")) %></title>
<link><%# FormatForXML(Settings.ApplicationUrl) %>/DetailsNews.net.aspx?z=<%# i %>&amp;n=<%# DataBinder.Eval(Container.DataItem, "Id") %></link>
<description><%# FormatForXML(DataBinder.Eval(Container.DataItem, "Summary")) %></description>
<pubDate><%# DataBinder.Eval(Container.DataItem, "StartDate", "{0:R}") %></pubDate>
</item>
</ItemTemplate></asp:Repeater>
</channel>
</rss>
