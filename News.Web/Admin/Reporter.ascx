<%@ Control Inherits="News.ReporterDetails" %>
<h3><%= r.Name %></h3>
<table>
<tr><td><%= Resources.GetString("txteditreporteremail") %></td><td><%= r.Email %></td></tr>
<tr><td><%= Resources.GetString("txteditreporterusername") %></td><td><%= r.Username %></td></tr>
<tr><td><%= Resources.GetString("txteditreporterstatus") %></td><td><%= r.Status %></td></tr>
<tr><td><%= Resources.GetString("txteditreportersignature") %></td><td><%= r.Signature %></td></tr>
<tr><td><%= Resources.GetString("txteditreporterphone") %></td><td><%= r.Phone %></td></tr>
<tr><td><%= Resources.GetString("txteditreporteraddress") %></td><td><%= r.Address %></td></tr>
<tr><td><%= Resources.GetString("txteditreporterlanguage") %></td><td><%= r.Language %></td></tr>
</table>
<a href="Default.aspx?mode=editreporter&amp;id=<%= r.Id %>"><%= Resources.GetString("txtreportersedit") %></a>
