<%@ Control Inherits="News.Setup" %>
<script type="text/javascript">
function Check() {
  var ids = ['<%= txtwebsitename.ClientID %>', '<%= txtapplicationurl.ClientID %>', '<%= txtemail.ClientID %>', '<%= txtmailserver.ClientID %>'];
  for (var i = 0; i < ids.length; i++) {
    if (document.getElementById(ids[i]).value == '') { alert('<%= Resources.GetString("txtsetuprequired") %>'); return false; }
  }
  return true;
}
</script>
<h3><%= Resources.GetString("txtsetuptitle") %></h3>
<table>
<tr><td><%= Resources.GetString("txtsetupcompanyname") %></td><td><asp:TextBox id="txtcompanyname" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txtsetupwebsitename") %></td><td><asp:TextBox id="txtwebsitename" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txtsetupwebsiteurl") %></td><td><asp:TextBox id="txtwebsiteurl" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txtsetupapplicationurl") %></td><td><asp:TextBox id="txtapplicationurl" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txtsetupemail") %></td><td><asp:TextBox id="txtemail" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txtsetupmailserver") %></td><td><asp:TextBox id="txtmailserver" runat="server" /></td></tr>
<tr><td></td><td><asp:CheckBox id="chkmailauthentication" runat="server" Text='<%# Resources.GetString("chksetupmailauthentication") %>' /></td></tr>
<tr><td><%= Resources.GetString("txtsetupmailusername") %></td><td><asp:TextBox id="txtmailusername" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txtsetupmailpassword") %></td><td><asp:TextBox id="txtmailpassword" runat="server" /></td></tr>
<tr><td></td><td><asp:CheckBox id="chknotifyeditors" runat="server" Text='<%# Resources.GetString("chksetupnotifyeditors") %>' /></td></tr>
<tr><td></td><td><asp:CheckBox id="chknotifyadministrators" runat="server" Text='<%# Resources.GetString("chksetupnotifyadministrators") %>' /></td></tr>
<tr><td></td><td><asp:Button id="cmdsubmit" runat="server" Text='<%# Resources.GetString("btnsetupsubmit") %>' /></td></tr>
</table>
<asp:Label id="message" runat="server" />
