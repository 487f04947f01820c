<%@ Control Inherits="News.Logout" %>
