<%@ Control Inherits="News.Reporters" %>
<h3><%= Resources.GetString("txtreporterstitle") %></h3>
<asp:DataGrid id="dgreporters" runat="server" AutoGenerateColumns="false" CellPadding="3" EnableViewState="false">
<Columns>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtreportersname") %></HeaderTemplate>
<ItemTemplate><a href="Default.aspx?mode=reporter&amp;id=<%# DataBinder.Eval(Container.DataItem, "Id") %>"><%# DataBinder.Eval(Container.DataItem, "Name") %></a></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtreportersemail") %></HeaderTemplate>
<ItemTemplate><%# DataBinder.Eval(Container.DataItem, "Email") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtreportersphone") %></HeaderTemplate>
<ItemTemplate><%# DataBinder.Eval(Container.DataItem, "Phone") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtreportersstatus") %></HeaderTemplate>
<ItemTemplate><%# DataBinder.Eval(Container.DataItem, "Status") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate>
<a href="Default.aspx?mode=editreporter&amp;id=<%# DataBinder.Eval(Container.DataItem, "Id") %>"><%# Resources.GetString("txtreportersedit") %></a>
</ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate>
<asp:CheckBox id="chkdelete" runat="server" ToolTip='<%# DataBinder.Eval(Container.DataItem, "Id") %>' />
</ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button id="cmdsubmit" runat="server" Text='<%# Resources.GetString("btnreportersdelete") %>' />
