<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.AddMessage" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>发短消息</h3>
    <table>
        <tr><td>标题</td><td><asp:TextBox ID="txtTitle" runat="server" /></td></tr>
        <tr><td>内容</td><td><asp:TextBox ID="txtContext" runat="server" TextMode="MultiLine" /></td></tr>
    </table>
    <asp:Button ID="btnSend" runat="server" Text="发送" />
    <a href="MessageList.aspx">返回</a>
</asp:Content>
