<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/Management.Master" Inherits="Zenvanex.Website.UserAdd" %>
<asp:Content ID="Content2" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
    <h3>添加用户</h3>
    <table>
        <tr><td>用户名</td><td><asp:TextBox ID="txtUserName" runat="server" /></td></tr>
        <tr><td>昵称</td><td><asp:TextBox ID="txtNick" runat="server" /></td></tr>
        <tr><td>密码</td><td><asp:TextBox ID="txtPwd" runat="server" TextMode="Password" /></td></tr>
        <tr><td>确认密码</td><td><asp:TextBox ID="txtPwd2" runat="server" TextMode="Password" /></td></tr>
        <tr><td>密码问题</td><td><asp:TextBox ID="txtQus" runat="server" /></td></tr>
        <tr><td>密码答案</td><td><asp:TextBox ID="txtAns" runat="server" /></td></tr>
        <tr><td>Email</td><td><asp:TextBox ID="txtEmail" runat="server" /></td></tr>
        <tr><td>电话</td><td><asp:TextBox ID="txtTEL" runat="server" /></td></tr>
        <tr><td>省份/城市</td><td>
            <asp:DropDownList ID="ctl00_ContentPlaceHolder1_Province" runat="server" ClientIDMode="Static" />
            <asp:DropDownList ID="ctl00_ContentPlaceHolder1_City" runat="server" ClientIDMode="Static" />
        </td></tr>
        <tr><td>真实姓名</td><td><asp:TextBox ID="txtRealName" runat="server" /></td></tr>
        <tr><td>性别</td><td>
            <asp:RadioButtonList ID="radGender" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
                <asp:ListItem Value="1" Selected="True">男</asp:ListItem>
                <asp:ListItem Value="0">女</asp:ListItem>
            </asp:RadioButtonList>
        </td></tr>
        <tr><td>QQ</td><td><asp:TextBox ID="txtIM" runat="server" /></td></tr>
        <tr><td>生日</td><td><asp:TextBox ID="calBirthday" runat="server" /></td></tr>
    </table>
    <p>
        <asp:ImageButton ID="btnSumbit" runat="server" AlternateText="提交" ImageUrl="~/Skins/default/images/nothing.jpg" />
        <asp:ImageButton ID="imgChong" runat="server" AlternateText="重置" ImageUrl="~/Skins/default/images/nothing.jpg" OnClientClick="this.form.reset();return false;" />
        <a href="UserList.aspx">返回</a>
    </p>
</asp:Content>
