<%@ Control Inherits="News.Email" %>
<h3><%= Resources.GetString("txtemailtitle") %></h3>
<table>
<tr><td><%= Resources.GetString("txtemailto") %></td><td><asp:ListBox id="lbemails" SelectionMode="Multiple" Rows="6" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txtemailmessage") %></td><td><asp:TextBox id="txtmessage" TextMode="MultiLine" Rows="8" Columns="60" runat="server" /></td></tr>
<tr><td></td><td><asp:Button id="cmdsubmitsend" runat="server" Text='<%# Resources.GetString("btnemailsend") %>' /></td></tr>
</table>
<asp:Label id="message" runat="server" />
