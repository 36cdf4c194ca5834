<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.Message" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>短消息</h3>
    <asp:Label ID="lblid" runat="server" Visible="false" />
    <table>
        <tr><td>标题</td><td><asp:Label ID="lblTitle" runat="server" /></td></tr>
        <tr><td>发件人</td><td><asp:Label ID="lblSend" runat="server" /></td></tr>
        <tr><td>时间</td><td><asp:Label ID="lblDate" runat="server" /></td></tr>
        <tr><td>内容</td><td><asp:Label ID="lblContext" runat="server" /></td></tr>
    </table>
    <input type="submit" id="receive" runat="server" value="回复" />
    <input type="submit" id="btnReturn" runat="server" value="返回" />
    <input type="submit" id="btnDel" runat="server" value="删除" onclick="return confirm('确定删除？');" />
</asp:Content>
