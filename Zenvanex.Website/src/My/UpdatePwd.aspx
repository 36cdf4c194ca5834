<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/User.Master" Inherits="Zenvanex.Website.UpdatePwd" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>修改密码</h3>
    <table>
        <tr><td>原密码</td><td><input type="password" id="uopwd" runat="server" /></td></tr>
        <tr><td>新密码</td><td><input type="password" id="upwd" runat="server" /></td></tr>
        <tr><td>确认新密码</td><td><input type="password" id="ucpwd" runat="server" /></td></tr>
        <tr><td>Email</td><td><input type="text" id="uemail" runat="server" /></td></tr>
    </table>
    <asp:ImageButton ID="imgbt_update" runat="server" AlternateText="保存"
        OnClientClick="if (Zenvanex.$(this.id.replace('imgbt_update','upwd')).value != Zenvanex.$(this.id.replace('imgbt_update','ucpwd')).value) { alert('两次输入的新密码不一致'); return false; }" />
</asp:Content>
