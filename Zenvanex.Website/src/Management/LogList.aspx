<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.LogList" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>日志</title>
    <script type="text/javascript">
        function checkedIds() {
            var ids = [], cs = document.getElementsByName('chkId');
            for (var i = 0; i < cs.length; i++) if (cs[i].checked) ids.push(cs[i].value);
            return ids;
        }
        function done(res) { if (res.value) location.reload(); else alert('操作失败！' + (res.error || '')); }
        function delLog(id) { if (confirm('确定删除？')) LogList.DelLog(id, done); }
        function delLogs() { var ids = checkedIds(); if (ids.length == 0) alert('请选择日志'); else if (confirm('确定删除所选？')) LogList.DelLogs(ids, done); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h3>日志</h3>
        <table border="1" cellspacing="0" cellpadding="3">
            <tr><th></th><th>用户</th><th>内容</th><th>时间</th><th>操作</th></tr>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate>
                    <tr>
                        <td><input type="checkbox" name="chkId" value="<%# Eval("ID") %>" /></td>
                        <td><%# Eval("UserName") %></td>
                        <td><%# Server.HtmlEncode(Eval("Message").ToString()) %></td>
                        <td><%# Eval("CreationDate") %></td>
                        <td><a href="javascript:void(0)" onclick="delLog('<%# Eval("ID") %>')">删除</a></td>
                    </tr>
                </ItemTemplate>
            </asp:Repeater>
        </table>
        <input type="button" value="删除所选" onclick="delLogs()" />
        <zv:PageControl ID="Page2" runat="server" />
    </form>
</body>
</html>
