<%@ Control Inherits="News.AllNews" %>
<%@ Register TagPrefix="news" Namespace="News.Controls" Assembly="NewsControls" %>
<h3><%= Resources.GetString("txtnewstitle") %></h3>
<asp:Label id="message" runat="server" />
<asp:DataGrid id="dgnews" runat="server" AutoGenerateColumns="false" CellPadding="3" EnableViewState="false">
<Columns>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtnewsname") %></HeaderTemplate>
<ItemTemplate><a href="Default.aspx?mode=editnews&amp;id=<%# DataBinder.Eval(Container.DataItem, "Id") %>"><%# DataBinder.Eval(Container.DataItem, "Name") %></a></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtnewsstartdate") %></HeaderTemplate>
<ItemTemplate><%# DataBinder.Eval(Container.DataItem, "StartDate", "{0:d}") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtnewsenddate") %></HeaderTemplate>
<ItemTemplate><%# DataBinder.Eval(Container.DataItem, "EndDate", "{0:d}") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtnewsactive") %></HeaderTemplate>
<ItemTemplate><%# DataBinder.Eval(Container.DataItem, "IsActive") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><HeaderTemplate><%# Resources.GetString("txtnewsclicks") %></HeaderTemplate>
<ItemTemplate><%# DataBinder.Eval(Container.DataItem, "Clicks") %></ItemTemplate></asp:TemplateColumn>
<asp:TemplateColumn><ItemTemplate>
<asp:CheckBox id="chkdelete" runat="server" ToolTip='<%# DataBinder.Eval(Container.DataItem, "Id") %>' />
</ItemTemplate></asp:TemplateColumn>
</Columns>
</asp:DataGrid>
<news:Pager id="pager" runat="server" />
<br />
<asp:Button id="cmdsubmit" runat="server" Text='<%# Resources.GetString("btnnewsdelete") %>' />
