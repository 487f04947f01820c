<%@ Control Inherits="News.Logs" %>
<h3><%= Resources.GetString("txtlogstitle") %></h3>
<asp:DataGrid id="dg" runat="server" AutoGenerateColumns="false" CellPadding="3">
<Columns>
<asp:TemplateColumn><ItemTemplate>
<asp:CheckBox id="chkdelete" runat="server" ToolTip='<%# DataBinder.Eval(Container.DataItem, "id") %>' />
</ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtlogserror") %></HeaderTemplate>
<ItemTemplate><%# DataBinder.Eval(Container.DataItem, "error") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtlogsdescription") %></HeaderTemplate>
<ItemTemplate><pre><%# DataBinder.Eval(Container.DataItem, "description") %></pre></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtlogsdate") %></HeaderTemplate>
<ItemTemplate><%# DataBinder.Eval(Container.DataItem, "date") %></ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<asp:Button id="cmdsubmit" runat="server" Visible="false" Text='<%# Resources.GetString("btnlogsdelete") %>' />
<asp:Label id="message" runat="server" />
