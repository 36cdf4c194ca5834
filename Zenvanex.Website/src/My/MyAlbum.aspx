<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.MyAlbum" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <script type="text/javascript">
        function delAlm(id, isHd) {
            if (!confirm('确定删除？')) return;
            MyAlbum.DelAlm(id, isHd, function (res) { if (res.value) location.reload(); else alert('删除失败！专辑中还有视频。' + (res.error || '')); });
        }
    </script>
    <h3>我的专辑</h3>
    <a href="MyAlbum.aspx">普通专辑</a> | <a href="MyAlbum.aspx?isHd=true">高清专辑</a> | <a href="MyAlbumAdd.aspx">添加专辑</a>
    <table border="1" cellspacing="0" cellpadding="3">
        <tr><th>名称</th><th>频道</th><th>视频数</th><th>创建时间</th><th>操作</th></tr>
        <asp:Repeater ID="Repeater1" runat="server">
            <ItemTemplate>
                <tr>
                    <td><%# Eval("Name") %></td>
                    <td><%# getChanNameByID(Eval("ChannelID").ToString()) %></td>
                    <td><%# Eval("FileCount") %></td>
                    <td><%# Eval("CreateDate") %></td>
                    <td>
                        <a href="MyAlbumUpdate.aspx?id=<%# Eval("ID") %>&amp;isHd=<%# isHd.ToString().ToLower() %>">编辑</a>
                        <a href="javascript:delAlm('<%# Eval("ID") %>',<%# isHd.ToString().ToLower() %>)">删除</a>
                    </td>
                </tr>
            </ItemTemplate>
        </asp:Repeater>
    </table>
    <zv:PageControl ID="page2" runat="server" />
</asp:Content>
