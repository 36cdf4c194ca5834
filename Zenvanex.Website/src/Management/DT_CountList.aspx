<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.DTCountList" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>统计</title>
</head>
<body>
    <form id="Form1" runat="server">
        <h3>统计</h3>
        开始时间: <asp:TextBox ID="txtStartTime" runat="server" />
        结束时间: <asp:TextBox ID="txtEndTime" runat="server" />
        <asp:Button ID="Button1" runat="server" Text="查询" />
        <table border="1" cellspacing="0" cellpadding="3">
            <tr><th>日期</th><th>登录</th><th>注册</th><th>上传</th><th>播放</th><th>评论</th></tr>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate>
                    <tr>
                        <td><%# DTCountList.GetDate(Eval("TodayDate")) %></td>
                        <td><%# Eval("LoginCount") %></td>
                        <td><%# Eval("RegisterCount") %></td>
                        <td><%# Eval("MediaCount") %></td>
                        <td><%# Eval("PlayCount") %></td>
                        <td><%# Eval("CommentCount") %></td>
                    </tr>
                </ItemTemplate>
            </asp:Repeater>
        </table>
    </form>
</body>
</html>
