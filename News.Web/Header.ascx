<%@ Control Inherits="News.Header" %>
<table>
<tr id="headeradminlinks" runat="server" visible="false"><td>
<asp:HyperLink id="hypnews" runat="server" NavigateUrl="~/Default.aspx?mode=news" Text='<%# Resources.GetString("hypheadernews") %>' /> |
<asp:HyperLink id="hypaddnews" runat="server" NavigateUrl="~/Default.aspx?mode=editnews" Text='<%# Resources.GetString("hypheaderaddnews") %>' /> |
<asp:HyperLink id="hypzones" runat="server" NavigateUrl="~/Default.aspx?mode=zones" Text='<%# Resources.GetString("hypheaderzones") %>' /> |
<asp:HyperLink id="hypaddzone" runat="server" NavigateUrl="~/Default.aspx?mode=editzone" Text='<%# Resources.GetString("hypheaderaddzone") %>' /> |
<asp:HyperLink id="hypreporters" runat="server" NavigateUrl="~/Default.aspx?mode=reporters" Text='<%# Resources.GetString("hypheaderreporters") %>' /> |
<asp:HyperLink id="hypaddreporter" runat="server" NavigateUrl="~/Default.aspx?mode=editreporter" Text='<%# Resources.GetString("hypheaderaddreporter") %>' /> |
<asp:HyperLink id="hypemail" runat="server" NavigateUrl="~/Default.aspx?mode=email" Text='<%# Resources.GetString("hypheaderemail") %>' /> |
<asp:HyperLink id="hyplogs" runat="server" NavigateUrl="~/Default.aspx?mode=logs" Text='<%# Resources.GetString("hypheaderlogs") %>' /> |
<asp:HyperLink id="hypsetup" runat="server" NavigateUrl="~/Default.aspx?mode=setup" Text='<%# Resources.GetString("hypheadersetup") %>' /> |
<asp:HyperLink id="hyplogout" runat="server" NavigateUrl="~/Default.aspx?mode=logout" Text='<%# Resources.GetString("hypheaderlogout") %>' />
</td></tr>
<tr id="headeruserlinks" runat="server" visible="false"><td>
<asp:HyperLink id="hyplogin" runat="server" NavigateUrl="~/Default.aspx?mode=login" Text='<%# Resources.GetString("hypheaderlogin") %>' />
</td></tr>
</table>
