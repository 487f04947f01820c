<%@ Page Inherits="News.Show" %>
