<%@ Page Inherits="News.DetailsNews" %>
<%@ Register TagPrefix="news" Namespace="News.Controls" Assembly="NewsControls" %>
<%@ Register TagPrefix="news" TagName="Mail" Src="Modules/Mail.ascx" %>
<html>
<head><title>News</title></head>
<body>
<news:Form id="frmdetails" runat="server">
<asp:PlaceHolder id="Template" runat="server" />
<news:Mail id="mail" runat="server" />
</news:Form>
</body>
</html>
