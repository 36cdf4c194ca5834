<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.FrameTop" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>后台管理</title>
</head>
<body>
    <form id="form1" runat="server" target="_top">
        <b>后台管理</b> | <%= HttpUtility.HtmlEncode(User.Identity.Name) %>
        | <asp:LinkButton ID="LinkButton1" runat="server">退出</asp:LinkButton>
    </form>
</body>
</html>
