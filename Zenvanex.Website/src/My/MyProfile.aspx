<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.MyProfile" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <script type="text/javascript">
        function delPa(id) {
            if (confirm('确定删除？')) MyProfile.Delpa(id, function (res) { if (res.value) location.reload(); else alert('删除失败！' + (res.error || '')); });
        }
    </script>
    <h3>我的收藏</h3>
    <table border="1" cellspacing="0" cellpadding="3">
        <asp:Repeater ID="Repeater1" runat="server">
            <ItemTemplate>
                <tr>
                    <td><a href="<%# Eval("Url") %>"><%# Eval("Title") %></a></td>
                    <td><%# Eval("Tag") %></td>
                    <td><%# Eval("CreationDate") %></td>
                    <td><a href="javascript:delPa('<%# Eval("ID") %>')">删除</a></td>
                </tr>
            </ItemTemplate>
        </asp:Repeater>
    </table>
    <zv:PageControl ID="page2" runat="server" />
</asp:Content>
