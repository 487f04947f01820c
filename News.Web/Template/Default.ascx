<%@ Control Inherits="News.Template" %>
<h2><%= NewsName %></h2>
<p><i><%= Source %></i></p>
<img src="<%= ThumbNail %>" alt="" align="left" />
<p><b><%= Summary %></b></p>
<div><%= description %></div>
<p><%= Resources.GetString("txttemplatereadtimes") %> <%= ReadTimes %> |
<%= Resources.GetString("txttemplatedates") %> <%= StartDate.ToShortDateString() %> - <%= EndDate.ToShortDateString() %></p>
<p><a href="<%= SiteUrl %>"><%= SiteName %></a> | <a href="<%= RssFeed %>">RSS</a> | <a href="mailto:<%= Email %>"><%= Email %></a></p>
