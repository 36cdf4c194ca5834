<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.Login" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>后台登录</title>
</head>
<body>
    <form id="form1" runat="server">
        <h1>后台登录</h1>
        <p>用户名: <asp:TextBox ID="txtUserName" runat="server" /></p>
        <p>密码: <asp:TextBox ID="txtPwd" runat="server" TextMode="Password" /></p>
        <p><asp:ImageButton ID="btnSubmit" runat="server" AlternateText="登录" ImageUrl="~/Skins/default/images/nothing.jpg" /></p>
    </form>
</body>
</html>
