<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.UserList" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>用户</title>
    <script type="text/javascript">
        function checkedIds() {
            var ids = [], cs = document.getElementsByName('chkId');
            for (var i = 0; i < cs.length; i++) if (cs[i].checked) ids.push(cs[i].value);
            return ids;
        }
        function done(res) { if (res.value) location.reload(); else alert('操作失败！' + (res.error || '')); }
        function lockUser(id, b) { UserList.LockUser(id, b, done); }
        function authentUser(id, b) { UserList.AuthentUser(id, b, done); }
        function delUser(id) { if (confirm('确定删除？')) UserList.DelUser(id, done); }
        function delUsers() { var ids = checkedIds(); if (ids.length == 0) alert('请选择用户'); else if (confirm('确定删除所选？')) UserList.DelUsers(ids, done); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h3>用户</h3>
        <a href="UserList.aspx">全部</a> | <a href="UserList.aspx?IsLock=1">已锁定</a> | <a href="UserList.aspx?IsLock=0">未锁定</a> | <a href="UserAdd.aspx">添加用户</a>
        | 用户名: <asp:TextBox ID="txtUserName" runat="server" />
        <asp:ImageButton ID="imgSumbit" runat="server" AlternateText="搜索" ImageUrl="~/Skins/default/images/nothing.jpg" />
        <table border="1" cellspacing="0" cellpadding="3">
            <tr><th></th><th>用户名</th><th>昵称</th><th>Email</th><th>注册时间</th><th>操作</th></tr>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate>
                    <tr>
                        <td><input type="checkbox" name="chkId" value="<%# Eval("ID") %>" /></td>
                        <td><%# Eval("UserName") %></td>
                        <td><%# Eval("Nick") %></td>
                        <td><%# Eval("Email") %></td>
                        <td><%# Eval("CreationDate") %></td>
                        <td>
                            <asp:HyperLink ID="hlLock" runat="server" NavigateUrl="javascript:void(0)" />
                            <asp:HyperLink ID="hlAuthent" runat="server" NavigateUrl="javascript:void(0)" />
                            <a href="UserInfoUpdate.aspx?ID=<%# Eval("ID") %>">编辑</a>
                            <a href="javascript:void(0)" onclick="delUser('<%# Eval("ID") %>')">删除</a>
                        </td>
                    </tr>
                </ItemTemplate>
            </asp:Repeater>
        </table>
        <input type="button" value="删除所选" onclick="delUsers()" />
        <zv:PageControl ID="Page2" runat="server" />
    </form>
</body>
</html>
