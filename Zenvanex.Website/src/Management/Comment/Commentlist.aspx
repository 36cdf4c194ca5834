<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.CommentList" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>评论</title>
    <script type="text/javascript">
        function done(res) { if (res.value) location.reload(); else alert('操作失败！' + (res.error || '')); }
        function reviewComment(id, b) { CommentList.AuthentComment(id, b, done); }
        function delComment(id) { if (confirm('确定删除？')) CommentList.DelComment(id, done); }
        function delComments() {
            var ids = [], cs = document.getElementsByName('chkId');
            for (var i = 0; i < cs.length; i++) if (cs[i].checked) ids.push(cs[i].value);
            if (ids.length == 0) alert('请选择评论'); else if (confirm('确定删除所选？')) CommentList.DelComments(ids, done);
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h3>评论</h3>
        <asp:LinkButton ID="LBAll" runat="server">全部</asp:LinkButton> |
        <asp:LinkButton ID="LBNotHd" runat="server">普通视频</asp:LinkButton> |
        <asp:LinkButton ID="LBIsHd" runat="server">高清视频</asp:LinkButton> |
        <a href="CommentList.aspx?sele=2">未审核</a>
        <table border="1" cellspacing="0" cellpadding="3">
            <tr><th></th><th>标题</th><th>用户</th><th>内容</th><th>时间</th><th>操作</th></tr>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate>
                    <tr>
                        <td><input type="checkbox" name="chkId" value="<%# Eval("ID") %>" /></td>
                        <td><%# Server.HtmlEncode(Eval("Title").ToString()) %></td>
                        <td><%# Eval("UserName") %></td>
                        <td><%# Server.HtmlEncode(Eval("Context").ToString()) %></td>
                        <td><%# Eval("CreationDate") %></td>
                        <td>
                            <asp:HyperLink ID="hlReView" runat="server" NavigateUrl="javascript:void(0)" />
                            <a href="javascript:void(0)" onclick="delComment('<%# Eval("ID") %>')">删除</a>
                        </td>
                    </tr>
                </ItemTemplate>
            </asp:Repeater>
        </table>
        <input type="button" value="删除所选" onclick="delComments()" />
        <zv:PageControl ID="Page2" runat="server" />
    </form>
</body>
</html>
