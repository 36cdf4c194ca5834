<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.RoleList" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>角色</title>
    <script type="text/javascript">
        function checkedIds() {
            var ids = [], cs = document.getElementsByName('chkId');
            for (var i = 0; i < cs.length; i++) if (cs[i].checked) ids.push(cs[i].value);
            return ids;
        }
        function done(res) { if (res.value) location.reload(); else alert('操作失败！' + (res.error || '')); }
        function delRole(id) { if (confirm('确定删除？')) RoleList.DelRole(id, done); }
        function delRoles() { var ids = checkedIds(); if (ids.length == 0) alert('请选择角色'); else if (confirm('确定删除所选？')) RoleList.DelRoles(ids, done); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h3>角色</h3>
        <a href="RoleList.aspx">全部</a> | <a href="RoleList.aspx?IsSys=1">系统角色</a> | <a href="RoleList.aspx?IsSys=0">普通角色</a> | <a href="RoleAdd.aspx">添加角色</a>
        <table border="1" cellspacing="0" cellpadding="3">
            <tr><th></th><th>角色名</th><th>系统角色</th><th>操作</th></tr>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate>
                    <tr>
                        <td><input type="checkbox" name="chkId" value="<%# Eval("ID") %>" /></td>
                        <td><%# Eval("RoleName") %></td>
                        <td><asp:Label ID="LblIsSys" runat="server" /></td>
                        <td><a href="javascript:void(0)" onclick="delRole('<%# Eval("ID") %>')">删除</a></td>
                    </tr>
                </ItemTemplate>
            </asp:Repeater>
        </table>
        <input type="button" value="删除所选" onclick="delRoles()" />
        <zv:PageControl ID="Page2" runat="server" />
    </form>
</body>
</html>
