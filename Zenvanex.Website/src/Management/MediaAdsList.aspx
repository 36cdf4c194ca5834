<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.MediaAdsList" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>广告</title>
</head>
<body>
    <form id="form1" runat="server">
        <h3>广告</h3>
        <a href="AddAds.aspx">添加广告</a>
        <table border="1" cellspacing="0" cellpadding="3">
            <tr><th>名称</th><th>路径</th><th>类型</th><th>播放时长</th><th>开始</th><th>结束</th><th>操作</th></tr>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate>
                    <tr>
                        <td><%# Eval("Name") %></td>
                        <td><%# Eval("Path") %></td>
                        <td><%# Choose(Eval("Type") + 1, "默认广告", "频道广告", "文件广告") %></td>
                        <td><%# Eval("ShowTime") %></td>
                        <td><%# MediaAdsList.GetDate(Eval("StartDate")) %></td>
                        <td><%# MediaAdsList.GetDate(Eval("EndDate")) %></td>
                        <td>
                            <a href="UpdateAds.aspx?ID=<%# Eval("ID") %>">编辑</a>
                            <asp:LinkButton ID="lbDel" runat="server" CommandName="myDel" CommandArgument='<%# Eval("ID") %>' OnClientClick="return confirm('确定删除？');">删除</asp:LinkButton>
                        </td>
                    </tr>
                </ItemTemplate>
            </asp:Repeater>
        </table>
        <zv:PageControl ID="Page2" runat="server" />
    </form>
</body>
</html>
