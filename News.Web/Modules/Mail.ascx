<%@ Control Inherits="News.Modules.Mail" %>
<script type="text/javascript">
function Check() {
  if (document.getElementById('<%= txtname.ClientID %>').value == '' || document.getElementById('<%= txtemail.ClientID %>').value.indexOf('@') < 1) {
    alert('<%= Resources.GetString("txtmailrequired") %>'); return false;
  }
  return true;
}
</script>
<h4><%= Resources.GetString("txtmailtitle") %></h4>
<table>
<tr><td><%= Resources.GetString("txtmailname") %></td><td><asp:TextBox id="txtname" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txtmailemail") %></td><td><asp:TextBox id="txtemail" runat="server" /></td></tr>
<tr><td></td><td><asp:Button id="cmdsubmit" runat="server" Text='<%# Resources.GetString("btnmailsubmit") %>' /></td></tr>
</table>
<asp:Label id="message" runat="server" />
