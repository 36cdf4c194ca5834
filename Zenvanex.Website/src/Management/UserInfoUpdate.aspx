<%@ Page Language="VB" AutoEventWireup="false" Inherits="Zenvanex.Website.UserUpdate" %>
<!DOCTYPE html>
<html>
<head id="Head1" runat="server">
    <meta charset="utf-8" />
    <title>修改用户</title>
    <script type="text/javascript">
        function updateRoles() {
            var ids = [], cs = document.getElementsByName('chkRole');
            for (var i = 0; i < cs.length; i++) if (cs[i].checked) ids.push(cs[i].value);
            UserUpdate.UpdateRoles(document.getElementById('lblID').innerHTML, ids, function (res) {
                if (res.value) location.reload(); else alert('操作失败！' + (res.error || ''));
            });
        }
    </script>
</head>
<body>
    <form id="Form1" runat="server">
        <h3>修改用户 <asp:Label ID="lblID" runat="server" /></h3>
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
                <asp:DropDownList ID="ctl00_ContentPlaceHolder1_Province" runat="server" />
                <asp:DropDownList ID="ctl00_ContentPlaceHolder1_City" runat="server" />
            </td></tr>
            <tr><td>真实姓名</td><td><asp:TextBox ID="txtRealName" runat="server" /></td></tr>
            <tr><td>性别</td><td>
                <asp:RadioButtonList ID="radGender" runat="server" RepeatDirection="Horizontal" RepeatLayout="Flow">
                    <asp:ListItem Value="1">男</asp:ListItem>
                    <asp:ListItem Value="0">女</asp:ListItem>
                </asp:RadioButtonList>
            </td></tr>
            <tr><td>QQ</td><td><asp:TextBox ID="txtIM" runat="server" /></td></tr>
            <tr><td>生日</td><td><asp:TextBox ID="calBirthday" runat="server" /></td></tr>
        </table>
        <p>
            <asp:ImageButton ID="btnSumbit" runat="server" AlternateText="提交" ImageUrl="~/Skins/default/images/nothing.jpg" />
            <asp:ImageButton ID="imgChong" runat="server" AlternateText="重置" ImageUrl="~/Skins/default/images/nothing.jpg" OnClientClick="this.form.reset();return false;" />
            <input type="button" id="addFriend" runat="server" value="返回" onclick="location.href='UserList.aspx'" />
        </p>
        <h4>角色</h4>
        <p>已有角色:
            <asp:Repeater ID="Repeater2" runat="server">
                <ItemTemplate><label><input type="checkbox" name="chkRole" value="<%# Eval("ID") %>" checked="checked" /><%# Eval("RoleName") %></label></ItemTemplate>
            </asp:Repeater>
        </p>
        <p>其他角色:
            <asp:Repeater ID="Repeater1" runat="server">
                <ItemTemplate><label><input type="checkbox" name="chkRole" value="<%# Eval("ID") %>" /><%# Eval("RoleName") %></label></ItemTemplate>
            </asp:Repeater>
        </p>
        <input type="button" value="保存角色" onclick="updateRoles()" />
    </form>
</body>
</html>
