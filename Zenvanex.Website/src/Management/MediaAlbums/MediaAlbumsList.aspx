<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.MediaAlbumsList" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>专辑</title>
    <script type="text/javascript">
        function dels(ids) {
            if (ids.length == 0) { alert('请选择专辑'); return; }
            if (confirm('确定删除？')) MediaAlbumsList.Dels(ids, function (res) { if (res.value && res.value != '0') location.reload(); else alert('操作失败！' + (res.error || '')); });
        }
        function delAlbums() {
            var ids = [], cs = document.getElementsByName('chkId');
            for (var i = 0; i < cs.length; i++) if (cs[i].checked) ids.push(cs[i].value);
            dels(ids);
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h3>专辑</h3>
        <a href="AddMediaAlbums.aspx">添加专辑</a> |
        <asp:DropDownList ID="selectWhere" runat="server"><asp:ListItem Value="0">专辑名</asp:ListItem></asp:DropDownList>
        <asp:TextBox ID="txtWhere" runat="server" />
        <asp:ImageButton ID="ImageButton1" runat="server" AlternateText="搜索" ImageUrl="~/Skins/default/images/nothing.jpg" />
        <table border="1" cellspacing="0" cellpadding="3">
            <tr><th></th><th>名称</th><th>用户</th><th>视频数</th><th>审核</th><th>推荐</th><th>创建时间</th><th>操作</th></tr>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate>
                    <tr>
                        <td><input type="checkbox" name="chkId" value="<%# Eval("ID") %>" /></td>
                        <td><%# Eval("Name") %></td>
                        <td><%# Eval("UserName") %></td>
                        <td><%# Eval("FileCount") %></td>
                        <td><%# IIf(Eval("IsApproved"), "是", "否") %></td>
                        <td><%# IIf(Eval("IsBest"), "是", "否") %></td>
                        <td><%# Eval("CreateDate") %></td>
                        <td>
                            <a href="UpdateMediaAlbums.aspx?id=<%# Eval("ID") %>">编辑</a>
                            <a href="javascript:void(0)" onclick="dels(['<%# Eval("ID") %>'])">删除</a>
                        </td>
                    </tr>
                </ItemTemplate>
            </asp:Repeater>
        </table>
        <input type="button" value="删除所选" onclick="delAlbums()" />
        <zv:PageControl ID="Page2" runat="server" />
    </form>
</body>
</html>
