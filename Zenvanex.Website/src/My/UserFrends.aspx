<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.UserFrends" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <script type="text/javascript">
        function delFriend(name) {
            if (confirm('确定删除好友 ' + name + '？')) UserFrends.Delpa(name, function (res) { if (res.value) location.reload(); else alert('删除失败！' + (res.error || '')); });
        }
    </script>
    <h3>我的好友</h3>
    <ul>
        <asp:Repeater ID="Repeater1" runat="server">
            <ItemTemplate>
                <li><a href="Member.aspx?UserName=<%# Server.UrlEncode(Eval("FriendName")) %>"><%# Eval("FriendName") %></a>
                    <a href="javascript:delFriend('<%# Eval("FriendName") %>')">删除</a></li>
            </ItemTemplate>
        </asp:Repeater>
    </ul>
    <zv:PageControl ID="page2" runat="server" />
</asp:Content>
