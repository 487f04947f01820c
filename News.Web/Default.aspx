<%@ Page Inherits="News.DefaultPage" ValidateRequest="false" %>
<%@ Register TagPrefix="news" Namespace="News.Controls" Assembly="NewsControls" %>
<%@ Register TagPrefix="news" TagName="Header" Src="Header.ascx" %>
<html>
<head><title>News</title></head>
<body>
<news:Header id="header" runat="server" />
<news:Form id="frmnews" runat="server">
<asp:PlaceHolder id="ContentHolder" runat="server" />
</news:Form>
</body>
</html>
