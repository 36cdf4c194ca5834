<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website._404" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>页面不存在</title>
    <script type="text/javascript" src="<%= ClientScript.GetWebResourceUrl(GetType(Zenvanex.Web.Page), "Zenvanex.js") %>"></script>
</head>
<body>
    <form id="form1" runat="server">
        <h1>404</h1>
        <p><%= OldUrl %></p>
        <p><span id="page-errors-timer">5</span> 秒后返回首页。</p>
    </form>
</body>
</html>
