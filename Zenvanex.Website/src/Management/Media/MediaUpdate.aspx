<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.MediaUpdate" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>修改视频</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h3>修改视频</h3>
        <table>
            <tr><td>编号</td><td><%= Server.HtmlEncode(Request.QueryString("id")) %><asp:TextBox ID="txtID" runat="server" Visible="false" /></td></tr>
            <tr><td>标题</td><td><asp:TextBox ID="txtMediaName" runat="server" /></td></tr>
            <tr><td>专辑</td><td><asp:DropDownList ID="rpdAml" runat="server" /></td></tr>
            <tr><td>频道</td><td><asp:DropDownList ID="rpdChan" runat="server" /></td></tr>
            <tr><td>标签</td><td><asp:TextBox ID="txtTag" runat="server" /></td></tr>
            <tr><td>审核</td><td>
                <asp:RadioButtonList ID="IsApproved" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
                    <asp:ListItem Value="1">是</asp:ListItem>
                    <asp:ListItem Value="0">否</asp:ListItem>
                </asp:RadioButtonList></td></tr>
            <tr><td>推荐</td><td>
                <asp:RadioButtonList ID="IsBest" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
                    <asp:ListItem Value="1">是</asp:ListItem>
                    <asp:ListItem Value="0">否</asp:ListItem>
                </asp:RadioButtonList></td></tr>
            <tr><td>允许下载</td><td>
                <asp:RadioButtonList ID="IsLoad" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
                    <asp:ListItem Value="1">是</asp:ListItem>
                    <asp:ListItem Value="0">否</asp:ListItem>
                </asp:RadioButtonList></td></tr>
            <tr><td>介绍</td><td><asp:TextBox ID="txtDetail" runat="server" TextMode="MultiLine" /></td></tr>
        </table>
        <p>
            <asp:ImageButton ID="btnSumbit" runat="server" AlternateText="提交" ImageUrl="~/Skins/default/images/nothing.jpg" />
            <asp:ImageButton ID="imgChong" runat="server" AlternateText="重置" ImageUrl="~/Skins/default/images/nothing.jpg" />
            <a href="MediaList.aspx">返回</a>
        </p>
    </form>
</body>
</html>
