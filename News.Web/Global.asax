<%@ Application Inherits="News.Global" %>
