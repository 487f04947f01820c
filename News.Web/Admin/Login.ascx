<%@ Control Inherits="News.Login" %>
<h3><%= Resources.GetString("txtlogintitle") %></h3>
<table>
<tr><td><%= Resources.GetString("txtloginusername") %></td><td><asp:TextBox id="txtusername" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txtloginpassword") %></td><td><asp:TextBox id="txtpassword" TextMode="Password" runat="server" /></td></tr>
<tr><td></td><td><asp:CheckBox id="chkremember" runat="server" Text='<%# Resources.GetString("chkloginremember") %>' /></td></tr>
<tr><td></td><td><asp:Button id="cmdsubmit" runat="server" Text='<%# Resources.GetString("btnloginsubmit") %>' /></td></tr>
</table>
<asp:Label id="message" runat="server" />
