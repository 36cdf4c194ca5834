<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.MediaList" %>
<!DOCTYPE html>
<html>
<head>
    <meta charset="utf-8" />
    <title>视频</title>
    <script type="text/javascript">
        function checkedIds() {
            var ids = [], cs = document.getElementsByName('chkId');
            for (var i = 0; i < cs.length; i++) if (cs[i].checked) ids.push(cs[i].value);
            if (ids.length == 0) alert('请选择视频');
            return ids;
        }
        function done(res) { if (res.value) location.reload(); else alert('操作失败！' + (res.error || '')); }
        function isappMedia(id, b) { MediaList.isappMedia(id, b, done); }
        function isBest(id, b) { MediaList.isBest(id, b, done); }
        function UserTop(id, b) { MediaList.UserTop(id, b, done); }
        function Converted(id2) { MediaList.Converted(id2, done); }
        function delMedia(id) { if (confirm('确定删除？')) MediaList.DelMedia(id, done); }
        function batch(method, b) { var ids = checkedIds(); if (ids.length > 0) MediaList[method](ids, b, done); }
    </script>
</head>
<body>
    <form id="form1" runat="server">
        <h3>视频</h3>
        <asp:LinkButton ID="LBAll" runat="server">全部</asp:LinkButton> |
        <asp:LinkButton ID="LBIsAppYes" runat="server">已审核</asp:LinkButton> |
        <asp:LinkButton ID="LBIsAppNot" runat="server">未审核</asp:LinkButton> |
        <asp:LinkButton ID="LBIsBest" runat="server">推荐</asp:LinkButton> |
        <asp:LinkButton ID="LBHot" runat="server">热门</asp:LinkButton> |
        <asp:LinkButton ID="LBIsConverted" runat="server">未转换</asp:LinkButton> |
        <asp:LinkButton ID="LBYin" runat="server">音频</asp:LinkButton> |
        <asp:DropDownList ID="rpdHd" runat="server" AutoPostBack="true" />
        <asp:DropDownList ID="DrpWhere" runat="server">
            <asp:ListItem Value="0">标题</asp:ListItem>
            <asp:ListItem Value="1">上传者</asp:ListItem>
        </asp:DropDownList>
        <asp:TextBox ID="txtWhere" runat="server" />
        <asp:ImageButton ID="imgSumbit" runat="server" AlternateText="搜索" ImageUrl="~/Skins/default/images/nothing.jpg" />
        <table border="1" cellspacing="0" cellpadding="3">
            <tr><th></th><th>编号</th><th>标题</th><th>频道</th><th>上传者</th><th>上传时间</th><th>状态</th><th>推荐</th><th>顶置</th><th>操作</th></tr>
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate>
                    <tr>
                        <td><input type="checkbox" name="chkId" value="<%# Eval("ID") %>" /></td>
                        <td><%# Eval("ID") %></td>
                        <td><%# Eval("Name") %></td>
                        <td><%# getChanNameByid(Eval("ChannelID").ToString()) %></td>
                        <td><%# Eval("UserName") %></td>
                        <td><%# Eval("UploadDate") %></td>
                        <td><asp:HyperLink ID="hlAuthent" runat="server" NavigateUrl="javascript:void(0)" /></td>
                        <td><asp:HyperLink ID="lblUserBest" runat="server" NavigateUrl="javascript:void(0)" /></td>
                        <td><asp:HyperLink ID="lblUserTop" runat="server" NavigateUrl="javascript:void(0)" /></td>
                        <td>
                            <a href="MediaUpdate.aspx?id=<%# Eval("ID") %>">编辑</a>
                            <a href="<%# loadDownFile(Eval("ID").ToString()) %>">下载</a>
                            <a href="javascript:void(0)" onclick="delMedia(<%# Eval("ID") %>)">删除</a>
                        </td>
                    </tr>
                </ItemTemplate>
            </asp:Repeater>
        </table>
        <input type="button" value="删除所选" onclick="var ids = checkedIds(); if (ids.length > 0 && confirm('确定删除所选？')) MediaList.DelMedias(ids, done);" />
        <input type="button" value="审核所选" onclick="batch('isappsMedia', true)" />
        <input type="button" value="取消审核" onclick="batch('isappsMedia', false)" />
        <input type="button" value="推荐所选" onclick="batch('isBestsMedia', true)" />
        <input type="button" value="顶置所选" onclick="batch('UserTops', true)" />
        <input type="button" value="重新转换" onclick="batch('Converteds', true)" />
        <zv:PageControl ID="Page2" runat="server" />
    </form>
</body>
</html>
