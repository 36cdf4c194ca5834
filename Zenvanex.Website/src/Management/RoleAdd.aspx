<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/Management.Master" Inherits="Zenvanex.Website.RoleAdd" %>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>添加角色</h3>
    <p>角色名: <asp:TextBox ID="txtRoleName" runat="server" /></p>
    <p><asp:CheckBox ID="chkIsSys" runat="server" Text="系统角色 (管理员)" /></p>
    <p>
        <asp:ImageButton ID="btnSumbit" runat="server" AlternateText="提交" ImageUrl="~/Skins/default/images/nothing.jpg" />
        <asp:ImageButton ID="imgChong" runat="server" AlternateText="重置" ImageUrl="~/Skins/default/images/nothing.jpg" OnClientClick="this.form.reset();return false;" />
        <a href="RoleList.aspx">返回</a>
    </p>
</asp:Content>
