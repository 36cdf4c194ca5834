<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.MessageList" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <script type="text/javascript">
        function delMsgs() {
            var ids = [], cs = document.getElementsByName('msgId');
            for (var i = 0; i < cs.length; i++) if (cs[i].checked) ids.push(cs[i].value);
            if (ids.length == 0) { alert('请选择短消息'); return; }
            if (confirm('确定删除所选？')) MessageList.DelMsgs(ids, function (res) { if (res.value) location.reload(); else alert('删除失败！' + (res.error || '')); });
        }
    </script>
    <h3>短消息 (共 <%= count %> 条)</h3>
    <table border="1" cellspacing="0" cellpadding="3">
        <tr><th></th><th></th><th>标题</th><th>发件人</th><th>时间</th></tr>
        <asp:Repeater ID="Repeater1" runat="server">
            <ItemTemplate>
                <tr>
                    <td><input type="checkbox" name="msgId" value="<%# Eval("ID") %>" /></td>
                    <td><span id="icon" runat="server"><%# IIf(Eval("IsReaded"), "已读", "未读") %></span></td>
                    <td><a href="Message.aspx?id=<%# Eval("ID") %>"><%# Server.HtmlEncode(Eval("Title")) %></a></td>
                    <td><%# Eval("SendUserName") %></td>
                    <td><%# Eval("CreationDate") %></td>
                </tr>
            </ItemTemplate>
        </asp:Repeater>
    </table>
    <input type="button" value="删除所选" onclick="delMsgs()" />
    <zv:PageControl ID="Page2" runat="server" />
</asp:Content>
