<%@ Control Inherits="News.Zones" %>
<h3><%= Resources.GetString("txtzonestitle") %></h3>
<asp:DataGrid id="dgzones" runat="server" AutoGenerateColumns="false" CellPadding="3">
<Columns>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtzonesname") %></HeaderTemplate>
<ItemTemplate><%# DataBinder.Eval(Container.DataItem, "Name") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate>
<a href="Show.aspx?z=<%# DataBinder.Eval(Container.DataItem, "Id") %>"><%# Resources.GetString("txtzonesscript") %></a>
<a href="Rss.aspx?z=<%# DataBinder.Eval(Container.DataItem, "Id") %>"><%# Resources.GetString("txtzonesrss") %></a>
</ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate>
<a href="Default.aspx?mode=editzone&amp;id=<%# DataBinder.Eval(Container.DataItem, "Id") %>"><%# Resources.GetString("txtzonesedit") %></a>
</ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate>
<asp:CheckBox id="chkdelete" runat="server" ToolTip='<%# DataBinder.Eval(Container.DataItem, "Id") %>' />
</ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button id="cmdsubmit" runat="server" Text='<%# Resources.GetString("btnzonesdelete") %>' />
