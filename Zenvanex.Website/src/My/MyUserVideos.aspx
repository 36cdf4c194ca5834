<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.MyUserVideos" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <script type="text/javascript">
        function videoDo(method, id) {
            if (method == 'DelMedia' && !confirm('确定删除？')) return;
            MyUserVideos[method](id, function (res) { if (res.value) location.reload(); else alert('操作失败！' + (res.error || '')); });
        }
    </script>
    <h3>我的视频</h3>
    <a href="Upload2.aspx">上传视频</a>
    <table border="1" cellspacing="0" cellpadding="3">
        <asp:Repeater ID="Repeater1" runat="server">
            <ItemTemplate>
                <tr>
                    <td><a href="<%# getUrl(Eval("ID"), Eval("IsApproved"), Eval("IsConverted")) %>"><img src="<%# getImgUrl(Eval("ID"), Eval("IsApproved")) %>" alt="" width="120" /></a></td>
                    <td><%# Eval("Name") %><br /><%# Eval("UploadDate") %> | 播放 <%# Eval("TotalView") %> | <%# getStatus(Eval("IsApproved"), Eval("IsConverted")) %></td>
                    <td>
                        <a href="MyVideoUpdate.aspx?id=<%# Eval("ID") %>">编辑</a>
                        <a href="javascript:videoDo('DelMedia',<%# Eval("ID") %>)">删除</a>
                        <a href="javascript:videoDo('IsUserBest',<%# Eval("ID") %>)">推荐</a>
                        <a href="javascript:videoDo('IsUserTop',<%# Eval("ID") %>)">置顶</a>
                        <asp:PlaceHolder runat="server" Visible='<%# Eval("MediaType") = 2 %>'><a href="input.aspx?id=<%# Eval("ID") %>&amp;type=<%# Eval("MediaType") %>&amp;ishd=False" target="mediaFrame">封面</a></asp:PlaceHolder>
                        <a href="media_timer_Imgs.aspx?id=<%# Eval("ID") %>&amp;type=<%# Eval("MediaType") %>&amp;ishd=False" target="mediaFrame">截图</a>
                    </td>
                </tr>
            </ItemTemplate>
        </asp:Repeater>
    </table>
    <zv:PageControl ID="page2" runat="server" />
    <iframe name="mediaFrame" width="600" height="300" frameborder="0"></iframe>
</asp:Content>
