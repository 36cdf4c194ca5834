<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.MediaChannelsList" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>频道</title>
    <script type="text/javascript">
        function delChans() {
            var ids = [], cs = document.getElementsByName('chkId');
            for (var i = 0; i < cs.length; i++) if (cs[i].checked) ids.push(cs[i].value);
            if (ids.length == 0) { alert('请选择频道'); return; }
            if (confirm('确定删除所选？')) MediaChannelsList.Dels(ids, function (res) { if (res.value) location.reload(); else alert('操作失败！' + (res.error || '')); });
        }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h3>频道</h3>
        <a href="AddMediaChannels.aspx">添加频道</a>
        <table border="1" cellspacing="0" cellpadding="3">
            <tr><th></th><th>名称</th><th>上级</th><th>首页显示</th><th>推荐</th><th>排序</th><th>操作</th></tr>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate>
                    <tr>
                        <td><input type="checkbox" name="chkId" value="<%# Eval("ID") %>" /></td>
                        <td><%# Eval("Name") %></td>
                        <td><%# MediaChannelsList.getNameByParentId(Eval("ParentID")) %></td>
                        <td><%# MediaChannelsList.getYesOrNo(Eval("ShowHome")) %></td>
                        <td><%# MediaChannelsList.getYesOrNo(Eval("IsBest")) %></td>
                        <td><%# Eval("Number") %></td>
                        <td>
                            <a href="UpdateMediaChannels.aspx?ID=<%# Eval("ID") %>">编辑</a>
                            <asp:LinkButton ID="lbDel" runat="server" CommandName="myDel" CommandArgument='<%# Eval("ID") %>' OnClientClick="return confirm('确定删除？');">删除</asp:LinkButton>
                        </td>
                    </tr>
                </ItemTemplate>
            </asp:Repeater>
        </table>
        <input type="button" value="删除所选" onclick="delChans()" />
        <zv:PageControl ID="Page2" runat="server" />
    </form>
</body>
</html>
