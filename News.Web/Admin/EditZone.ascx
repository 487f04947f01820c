<%@ Control Inherits="News.EditZone" %>
<script type="text/javascript">
function Check() {
  if (document.getElementById('<%= txtname.ClientID %>').value == '' || isNaN(parseInt(document.getElementById('<%= txtnewsnumber.ClientID %>').value))) {
    alert('<%= Resources.GetString("txteditzonerequired") %>'); return false;
  }
  return true;
}
</script>
<h3><%= Resources.GetString("txteditzonetitle") %></h3>
<table>
<tr><td><%= Resources.GetString("txteditzonename") %></td><td><asp:TextBox id="txtname" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditzonedescription") %></td><td><asp:TextBox id="txtdescription" TextMode="MultiLine" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditzonenewsnumber") %></td><td><asp:TextBox id="txtnewsnumber" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditzonetemplate") %></td><td><asp:DropDownList id="ddltemplate" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditzonefontname") %></td><td><asp:DropDownList id="ddlfontname" runat="server">
<asp:ListItem>Arial</asp:ListItem><asp:ListItem>Verdana</asp:ListItem><asp:ListItem>Tahoma</asp:ListItem>
<asp:ListItem>Georgia</asp:ListItem><asp:ListItem>Times New Roman</asp:ListItem><asp:ListItem>Courier New</asp:ListItem>
</asp:DropDownList></td></tr>
<tr><td><%= Resources.GetString("txteditzonefontsize") %></td><td><asp:DropDownList id="ddlfontsize" runat="server">
<asp:ListItem>1</asp:ListItem><asp:ListItem Selected="True">2</asp:ListItem><asp:ListItem>3</asp:ListItem>
<asp:ListItem>4</asp:ListItem><asp:ListItem>5</asp:ListItem><asp:ListItem>6</asp:ListItem><asp:ListItem>7</asp:ListItem>
</asp:DropDownList></td></tr>
<tr><td><%= Resources.GetString("txteditzonefontcolor") %></td><td><asp:TextBox id="txtfontcolor" runat="server" Text="#000000" /></td></tr>
<tr><td></td><td><asp:CheckBox id="chkrssenabled" runat="server" Text='<%# Resources.GetString("chkeditzonerssenabled") %>' /></td></tr>
<tr><td></td><td>
<asp:Button id="cmdsubmitsave" runat="server" Text='<%# Resources.GetString("btneditzonesave") %>' />
<asp:Button id="cmdsubmitupdate" runat="server" Text='<%# Resources.GetString("btneditzoneupdate") %>' />
<asp:Button id="cmdsubmitdelete" runat="server" Text='<%# Resources.GetString("btneditzonedelete") %>' />
</td></tr>
</table>
<asp:Label id="message" runat="server" />
