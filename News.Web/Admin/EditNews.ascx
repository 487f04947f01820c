<%@ Control Inherits="News.EditNews" %>
<%@ Register TagPrefix="ftb" Namespace="FreeTextBoxControls" Assembly="Stubs" %>
<script type="text/javascript">
function Check() {
  if (document.getElementById('<%= txtname.ClientID %>').value == '') { alert('<%= Resources.GetString("txteditnewsrequired") %>'); return false; }
  return true;
}
function getfile(name) { document.getElementById('<%= txtthumbnail.ClientID %>').value = name; }
</script>
<h3><%= Resources.GetString("txteditnewstitle") %></h3>
<table>
<tr><td><%= Resources.GetString("txteditnewsname") %></td><td><asp:TextBox id="txtname" runat="server" Columns="60" /></td></tr>
<tr><td><%= Resources.GetString("txteditnewssource") %></td><td><asp:TextBox id="txtsource" runat="server" Columns="60" /></td></tr>
<tr><td><%= Resources.GetString("txteditnewsstartdate") %></td><td>
<asp:DropDownList id="ddlsday" runat="server" /> / <asp:DropDownList id="ddlsmonth" runat="server" /> / <asp:DropDownList id="ddlsyear" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditnewsenddate") %></td><td>
<asp:DropDownList id="ddleday" runat="server" /> / <asp:DropDownList id="ddlemonth" runat="server" /> / <asp:DropDownList id="ddleyear" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditnewssummary") %></td><td><ftb:FreeTextBox id="txtsummary" runat="server" Rows="5" Columns="60" /></td></tr>
<tr><td><%= Resources.GetString("txteditnewsdescription") %></td><td><ftb:FreeTextBox id="txtdescription" runat="server" Rows="12" Columns="60" /></td></tr>
<tr><td><%= Resources.GetString("txteditnewsthumbnail") %></td><td><asp:TextBox id="txtthumbnail" runat="server" />
<a href="#" onclick="window.open('Default.aspx?mode=upload', 'upload', 'width=450,height=250'); return false;"><%= Resources.GetString("txteditnewsupload") %></a></td></tr>
<tr><td><%= Resources.GetString("txteditnewslink") %></td><td><asp:TextBox id="txtlink" runat="server" Columns="60" /></td></tr>
<tr><td><%= Resources.GetString("txteditnewsactive") %></td><td><asp:DropDownList id="ddlisactive" runat="server">
<asp:ListItem Value="True" /><asp:ListItem Value="False" /></asp:DropDownList></td></tr>
<tr id="trusers" runat="server"><td><%= Resources.GetString("txteditnewsreporter") %></td><td><asp:DropDownList id="ddlusers" runat="server" /></td></tr>
<tr><td><%= Resources.GetString("txteditnewszones") %></td><td><asp:ListBox id="lbzones" SelectionMode="Multiple" runat="server" /></td></tr>
<tr><td></td><td>
<asp:Button id="cmdsubmitsave" runat="server" Text='<%# Resources.GetString("btneditnewssave") %>' />
<asp:Button id="cmdsubmitupdate" runat="server" Text='<%# Resources.GetString("btneditnewsupdate") %>' />
<asp:Button id="cmdsubmitdelete" runat="server" Text='<%# Resources.GetString("btneditnewsdelete") %>' />
</td></tr>
</table>
<asp:Label id="message" runat="server" />
