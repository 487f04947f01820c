<%@ Control Inherits="News.Upload" %>
<h3><%= Resources.GetString("txtuploadtitle") %></h3>
<input id="file" type="file" runat="server" />
<asp:Button id="cmdsubmitsave" runat="server" Text='<%# Resources.GetString("btnuploadsave") %>' />
<br /><asp:Label id="message" runat="server" />
