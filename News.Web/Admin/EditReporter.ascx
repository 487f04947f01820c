<%@ Control Inherits="News.EditReporter" %>
<script type="text/javascript">
function Check() {
  var ids = ['<%= txtname.ClientID %>', '<%= txtemail.ClientID %>', '<%= txtusername.ClientID %>'];
  // An update keeps the stored password when the box is left empty.
  if (document.getElementById('<%= cmdsubmitsave.ClientID %>')) ids.push('<%= txtpassword.ClientID %>');
  for (var i = 0; i < ids.length; i++) {
    var box = document.getElementById(ids[i]);
    if (!box.disabled && box.value == '') { alert('<%= Resources.GetString("txteditreporterrequired") %>'); return false; }
  }
  return true;
}
</script>
<h3><%= Resources.GetString("txteditreportertitle") %></h3>
<table>
<tr><td><%= Resources.GetString("txteditreportername") %></td><td><asp:TextBox id="txtname" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditreporteremail") %></td><td><asp:TextBox id="txtemail" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditreporterusername") %></td><td><asp:TextBox id="txtusername" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditreporterpassword") %></td><td><asp:TextBox id="txtpassword" TextMode="Password" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditreporterstatus") %></td><td><asp:DropDownList id="ddlstatus" runat="server">
<asp:ListItem>Reporter</asp:ListItem><asp:ListItem>Editor</asp:ListItem><asp:ListItem>Administrator</asp:ListItem>
</asp:DropDownList></td></tr>
<tr><td><%= Resources.GetString("txteditreportersignature") %></td><td><asp:TextBox id="txtsignature" TextMode="MultiLine" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditreporterphone") %></td><td><asp:TextBox id="txtphone" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditreporteraddress") %></td><td><asp:TextBox id="txtaddress" TextMode="MultiLine" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditreporterlanguage") %></td><td><asp:DropDownList id="ddllanguages" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditreporterzones") %></td><td><asp:ListBox id="lbreporterzones" SelectionMode="Multiple" runat="server" /></td></tr>
<tr><td></td><td>
<asp:Button id="cmdsubmitsave" runat="server" Text='<%# Resources.GetString("btneditreportersave") %>' />
<asp:Button id="cmdsubmitupdate" runat="server" Text='<%# Resources.GetString("btneditreporterupdate") %>' />
<asp:Button id="cmdsubmitdelete" runat="server" Text='<%# Resources.GetString("btneditreporterdelete") %>' />
</td></tr>
</table>
<asp:Label id="message" runat="server" />
